''' <summary>
''' Documents read from the rent workbook: Structures, so that "= Nothing" empties one; their lists
''' are made when first used.
''' </summary>
Public Class JK_Struktury

    ''' <summary>
    ''' Its only member, NB, is also its zero value, so a new document's Typ_NB reads NB until set.
    ''' </summary>
    Public Enum Dokument_Typ_NB_Enum
        NB
    End Enum

    ''' <summary>
    ''' NP is the only member and the zero value; JK_OPT_Dodaj_Pozycje_HA2 passes a position's
    ''' StawkaVAT_FLAGA unchanged to the Optima element's Flaga.
    ''' </summary>
    Public Enum StawkaVAT_Flaga_Enum
        NP
    End Enum

    ''' <summary>The documents, one per payer.</summary>
    Public Structure Dokumenty_HA_Czynsze_Class

        Private _Dokumenty As List(Of Dokument_HA_Czynsze_Class)

        ''' <summary>
        ''' The getter stores the new list only in this instance, so a list made on a copy (a
        ''' ReadOnly field, a property's result) is lost. Once the list exists, copies of the
        ''' structure share it.
        ''' </summary>
        Public ReadOnly Property Dokumenty_HA_Czynsze As List(Of Dokument_HA_Czynsze_Class)
            Get
                If _Dokumenty Is Nothing Then _Dokumenty = New List(Of Dokument_HA_Czynsze_Class)
                Return _Dokumenty
            End Get
        End Property

        ''' <summary>Adds the document, giving it its GUID.</summary>
        Public Sub AddNew(Dokument As Dokument_HA_Czynsze_Class)
            ' Dokument is a copy passed by value: the GUID goes to the copy that is added, and the
            ' caller's variable keeps its old GUID.
            Dokument.GUID = System.Guid.NewGuid.ToString
            Dokumenty_HA_Czynsze.Add(Dokument)
        End Sub

        Public Function Oddaj_Dokument_By_GUID(GUID As String) As Dokument_HA_Czynsze_Class
            ' With no match, Find returns an empty document (GUID Nothing). A match is a copy:
            ' field changes stay in it, but positions added to it reach the stored document if its
            ' list already exists.
            Return Dokumenty_HA_Czynsze.Find(Function(d) d.GUID = GUID)
        End Function

        ''' <summary>One payer's document: the grid shows Nazwa, Opis and RazemNetto.</summary>
        Public Structure Dokument_HA_Czynsze_Class

            Public Typ_NB As Dokument_Typ_NB_Enum
            Public Platnik As Platnik_Struktura
            Public GUID As String
            Private _Pozycje As List(Of Pozycja_HA_Czynsze)

            ''' <summary>The payer's name.</summary>
            Public ReadOnly Property Nazwa As String
                Get
                    Return Platnik.Nazwa
                End Get
            End Property

            ''' <summary>The charges, each with its amount.</summary>
            Public ReadOnly Property Opis As String
                Get
                    ' Ilosc is left out, and CenaT uses the current culture's format: Czynsz at
                    ' 500 and Woda at 40.5 give "Czynsz 500; Woda 40.5" with that culture's
                    ' decimal separator. A document with no positions gives "".
                    Return String.Join("; ", Pozycje.Select(Function(p) p.RodzajCzynszu.ToString & " " & p.CenaT))
                End Get
            End Property

            ''' <summary>Sum of Ilosc x CenaT over the positions.</summary>
            Public ReadOnly Property RazemNetto As Decimal
                Get
                    ' For example, 2 × 12.50 plus 1 × 40 gives 65, and no positions give 0. This
                    ' is the only Decimal property, so it is the one JKDGV_Class sums in its Razem
                    ' line.
                    Return Pozycje.Sum(Function(p) p.Ilosc * p.CenaT)
                End Get
            End Property

            Public ReadOnly Property Pozycje As List(Of Pozycja_HA_Czynsze)
                Get
                    If _Pozycje Is Nothing Then _Pozycje = New List(Of Pozycja_HA_Czynsze)
                    Return _Pozycje
                End Get
            End Property

            ''' <summary>Adds the position, giving it its GUID.</summary>
            Public Sub DodajPozycje(Pozycja As Pozycja_HA_Czynsze)
                ' As in AddNew, the GUID is set on the copy that goes into the list, not on the
                ' caller's variable.
                Pozycja.GUID = System.Guid.NewGuid.ToString
                Pozycje.Add(Pozycja)
            End Sub

            Public Sub Remove_By_GUID(GUID As String)
                ' Removes every position with that GUID and does nothing when none matches; a
                ' Nothing GUID also matches positions added without DodajPozycje.
                Pozycje.RemoveAll(Function(p) p.GUID = GUID)
            End Sub

            ''' <summary>The payer: its code and its name over the three lines of an Optima contractor.</summary>
            Public Structure Platnik_Struktura
                Public Kod As String
                Public Nazwa1 As String
                Public Nazwa2 As String
                Public Nazwa3 As String

                ''' <summary>Spreads the name over Nazwa1..3 at spaces, 50 characters a line; the rest stays in Nazwa3.</summary>
                Public Sub Nazwa_rozbij_na_123(Tekst As String)
                    ' Tekst must not be Nothing. Lines that are never reached stay Nothing, which
                    ' the checks below treat as empty.
                    Dim linie(2) As String
                    Dim nr = 0
                    For Each slowo In Tekst.Trim.Split(" "c)
                        ' A word moves on only when the current line is non-empty and the word
                        ' would push it past 50 characters, so one longer word still fills a line
                        ' alone. The third line is never left. Example: a 40-character word, then
                        ' a 15-character one: 40 + 1 + 15 = 56 > 50, so the second word opens
                        ' Nazwa2.
                        If nr < 2 AndAlso linie(nr) <> "" AndAlso (linie(nr) & " " & slowo).Length > 50 Then nr += 1
                        linie(nr) = If(linie(nr) = "", slowo, linie(nr) & " " & slowo)
                    Next
                    Nazwa1 = linie(0) : Nazwa2 = linie(1) : Nazwa3 = linie(2)
                End Sub

                ''' <summary>The whole name.</summary>
                Public ReadOnly Property Nazwa As String
                    Get
                        ' Empty or Nothing lines are dropped, so a one-line name gets no trailing
                        ' spaces.
                        Return String.Join(" ", {Nazwa1, Nazwa2, Nazwa3}.Where(Function(n) n <> ""))
                    End Get
                End Property
            End Structure

            Public Structure Okres_Struktura
                Public Data_Od As Date
                Public Data_Do As Date
            End Structure

            ''' <summary>
            ''' Opis prints these names with ToString, so renaming a member changes the document's
            ''' text.
            ''' </summary>
            Public Enum Pozycja_HA_Czynsze_RodzajCzynszu
                Kaucja
                Odsetki
                KaucjaNaPoczetekKontynuacji
                FundseWlasne
                Subkontocionalna
                ZalegleNaleznosci
                WplatyCzesciowe
                Dodatki_BiezaceMZ
                Ogrzewanie
                Woda
                Monitoring
                Sprzątanie
                Śmieci
                Koszty_utrzymania_przedmiotu_najmu
                Koszty_Wspólne_Zryczałtowane
                Energia_Elektryczna
                Czynsz
                Marketing
                Miejce_parkingowe
                Fundusz_remontowy
                Internet
                TV_kablowa
                Klimatyzacja
                Koszty_wezwan
            End Enum

            ''' <summary>One charge of the document.</summary>
            Public Structure Pozycja_HA_Czynsze
                Public RodzajCzynszu As Pozycja_HA_Czynsze_RodzajCzynszu
                Public Ilosc As Decimal
                Public StawkaVAT As Decimal
                Public StawkaVAT_FLAGA As StawkaVAT_Flaga_Enum
                Public CenaT As Decimal
                Public Okres As Okres_Struktura
                Public Opis As String
                ''' <summary>
                ''' JK_OPT_Dodaj_Pozycje_HA2 copies this unchanged into the Optima element.
                ''' </summary>
                Public TwrID As Integer
                Public GUID As String
                Private _Okres_rozliczeniowy As String

                ''' <summary>The settlement period; "" when never set.</summary>
                Public Property Okres_rozliczeniowy As String
                    Get
                        ' Setting Nothing also reads back as "".
                        Return If(_Okres_rozliczeniowy, "")
                    End Get
                    Set(value As String)
                        _Okres_rozliczeniowy = value
                    End Set
                End Property
            End Structure
        End Structure
    End Structure
End Class
