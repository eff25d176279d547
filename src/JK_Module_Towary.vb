' Imports rent-billing records from an Excel worksheet into the module-level document collection,
' using Form31's progress bar and save button while it runs. INBAP_SUMA builds an identity column
' map F1..F21 and calls Wczytaj___XLS on the Fakturowanie sheet. Wczytaj___XLS reads the range
' through the ACE OLEDB provider into a DataTable, then turns each row whose F1 cell is non-blank
' into one document whose payer fields and position items come from mapped columns. The workbook
' path is pOpenFileDialog.FileName, so it must hold a real file before the call. Results land in
' ___Dokumenty_HA_Czynsze_Class, while ___Dokument_HA_Czynsze_Class serves as the per-row working
' document.
Imports System.Data.OleDb
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne._Ikona
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne._Tlo
Imports JK_Bibliotekax_4.JK_Struktury
Imports JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class
Imports JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class

Public Module JK_Module_Towary

    ''' <summary>
    ''' Shared dialog whose FileName is the workbook path read by Wczytaj___XLS; it has to point at
    ''' a real file before INBAP_SUMA is called.
    ''' </summary>
    Public pOpenFileDialog As New OpenFileDialog


    Dim czy_blad As Boolean = False


    Public Domyslna_JM As String

    ''' <summary>
    ''' Output collection filled by Wczytaj___XLS; it is set to Nothing at the start of parsing and
    ''' again when parsing fails.
    ''' </summary>
    Public ___Dokumenty_HA_Czynsze_Class As New Dokumenty_HA_Czynsze_Class         '  Obiekt dokumentu
    ''' <summary>
    ''' Working document rebuilt for each imported row and then handed to AddNew; being
    ''' module-level, its last row's state remains after an import.
    ''' </summary>
    Public ___Dokument_HA_Czynsze_Class As New Dokument_HA_Czynsze_Class         '  Obiekt dokumentu


#Region "xls"
    ''' <summary>
    ''' Reads a sheet range into a DataTable and converts rows into documents. kolumny is a
    ''' ^-separated list of source~target pairs such as F3~F3, where source is the column name as
    ''' OLEDB reports it and target picks the Select Case branch. Returns True once every row is
    ''' processed; returns False for a wildcard path, a failure opening or reading the workbook, or
    ''' an exception while mapping rows. Czy_Test only suppresses the message box for row-mapping
    ''' errors.
    ''' </summary>
    Private Function Wczytaj___XLS(nazwa_arkusza As String,
                                   kolumny As String,
                                   Czy_Naglowki As Boolean,
                                   zakres_danych As String,
                                   Czy_Test As Boolean
                                  ) As Boolean
        ' False is the default, so every path that misses the success branch returns False.
        Wczytaj___XLS = False
        Dim norm_inb As Integer

        Form31.Button_Zapisz.Enabled = False
        Form31.TS_ProgressBar.Visible = True

        Dim dt As New DataTable
        ' A FileName still equal to one of the wildcard filter patterns means no file was chosen;
        ' the whole import is then skipped and False returned with no message.
        If pOpenFileDialog.FileName <> "*.xls" And pOpenFileDialog.FileName <> "*.xlsx" And pOpenFileDialog.FileName <> "*.xlsm" Then
            Form31.TS_ProgressBar.Visible = True
            Try
                Dim connectionString As String
                ' HDR=No makes the provider name columns F1, F2, ... in range order instead of
                ' taking names from the first row; with HDR=YES the first row of the range
                ' supplies names, and the dictionary keys would have to match those.
                connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pOpenFileDialog.FileName & ";Extended Properties='Excel 12.0;HDR=" & IIf(Czy_Naglowki = True, "YES", "No") & "';"
                ' Sheet name and range form a query such as SELECT * FROM [Fakturowanie$a7:v1000],
                ' so only that rectangle is read.
                Dim sql As String = "SELECT * FROM [" & nazwa_arkusza & "$" & zakres_danych & "]"
                Dim connection As New OleDbConnection(connectionString)
                Try
                    connection.Open()
                    Dim command As New OleDbCommand(sql, connection)
                    Dim adapter As New OleDbDataAdapter(command)
                    adapter.Fill(dt)
                    adapter.Dispose()
                    command.Dispose()
                Finally
                    ' Runs even if Fill throws, so the connection is closed before the exception
                    ' reaches the outer Catch.
                    connection.Close()
                    connection.Dispose()
                End Try

                ' Maps uppercase source column name to target name; a duplicate source or a pair
                ' without ~ throws while this is built and is reported by the outer Catch.
                Dim _Dictionary = New Dictionary(Of String, String)
                Dim _Kolumny As String() = kolumny.Trim.ToUpper.Split("^")
                Dim temp_s() As String
                For Each l As String In _Kolumny
                    temp_s = l.Split("~")
                    ' Dots in source names are stored as #, matching how the OLEDB Excel provider
                    ' renders a dot in a column header.
                    _Dictionary.Add(temp_s(0).Replace(".", "#"), temp_s(1))
                Next
                Dim Czy_Wczytano As Boolean = False
                Try
                    Dim _nazwa As String = ""
                    ___Dokumenty_HA_Czynsze_Class = Nothing
                    Dim Value As String
                    Dim Czynsz_ As New Pozycja_HA_Czynsze
                    ' Only rows whose F1 cell holds non-blank text become documents; DBNull,
                    ' Nothing and whitespace-only cells are skipped, so blank rows inside the
                    ' range add nothing. F1 is looked up by name, which relies on HDR=No or a
                    ' header literally called F1.
                    For Each rFat As DataRow In dt.Rows
                        If Not IsDBNull(rFat("f1")) Then
                            If Not IsNothing(rFat("f1")) Then
                                If (rFat("f1") & "").ToString.Trim <> "" Then
                                    ' Each document starts from Nothing and is marked as type NB
                                    ' before its mapped columns are applied.
                                    ___Dokument_HA_Czynsze_Class = Nothing
                                    ___Dokument_HA_Czynsze_Class.Typ_NB = Dokument_Typ_NB_Enum.NB
                                    For Each kolPowiazane As DataColumn In dt.Columns
                                        ' The lookup uses the uppercase column name to match the
                                        ' uppercased keys; columns missing from the map are
                                        ' ignored.
                                        If _Dictionary.ContainsKey(kolPowiazane.ColumnName.ToUpper) Then
                                            _Dictionary.TryGetValue(kolPowiazane.ColumnName.ToUpper, _nazwa)
                                            ' Concatenating with "" turns DBNull into an empty
                                            ' string, and the result is trimmed, so the Value <>
                                            ' "" checks below skip empty and blank cells.
                                            Value = (rFat(kolPowiazane.ColumnName) & "").ToString.Trim
                                            ' F3 and F4 set the payer's code and, through
                                            ' Nazwa_rozbij_na_123, its name; the remaining handled
                                            ' targets each add one position of their own kind.
                                            Select Case _nazwa.ToUpper
                                                Case "F3"
                                                    ___Dokument_HA_Czynsze_Class.Platnik.Kod = Value
                                                Case "F4"
                                                    ___Dokument_HA_Czynsze_Class.Platnik.Nazwa_rozbij_na_123(Value)
                                                Case "F6"
                                                    ' Every position gets quantity 1, VAT rate 0 and
                                                    ' flag NP; CenaT takes the cell text with its dot
                                                    ' turned into a comma, so 12.50 is assigned as
                                                    ' 12,50.
                                                    If Value <> "" Then
                                                        Czynsz_ = Nothing
                                                        Czynsz_.RodzajCzynszu = Pozycja_HA_Czynsze_RodzajCzynszu.Kaucja
                                                        Czynsz_.Ilosc = 1
                                                        Czynsz_.StawkaVAT = 0
                                                        Czynsz_.StawkaVAT_FLAGA = StawkaVAT_Flaga_Enum.NP
                                                        Czynsz_.CenaT = Value.Replace(".", ",")
                                                        ' Periods differ by kind: F6 sets both ends to the
                                                        ' import moment, F8 only the end, F10 only the
                                                        ' start, and the later kinds set no period.
                                                        Czynsz_.Okres.Data_Od = Now
                                                        Czynsz_.Okres.Data_Do = Now
                                                        ___Dokument_HA_Czynsze_Class.DodajPozycje(Czynsz_)
                                                    End If
                                                Case "F8"
                                                    If Value <> "" Then
                                                        Czynsz_ = Nothing
                                                        Czynsz_.RodzajCzynszu = Pozycja_HA_Czynsze_RodzajCzynszu.Odsetki
                                                        Czynsz_.Ilosc = 1
                                                        Czynsz_.StawkaVAT = 0
                                                        Czynsz_.StawkaVAT_FLAGA = StawkaVAT_Flaga_Enum.NP
                                                        Czynsz_.CenaT = Value.Replace(".", ",")
                                                        Czynsz_.Okres.Data_Do = Now
                                                        ___Dokument_HA_Czynsze_Class.DodajPozycje(Czynsz_)
                                                    End If
                                                Case "F10"
                                                    If Value <> "" Then
                                                        Czynsz_ = Nothing
                                                        Czynsz_.RodzajCzynszu = Pozycja_HA_Czynsze_RodzajCzynszu.KaucjaNaPoczetekKontynuacji
                                                        Czynsz_.Ilosc = 1
                                                        Czynsz_.StawkaVAT = 0
                                                        Czynsz_.StawkaVAT_FLAGA = StawkaVAT_Flaga_Enum.NP
                                                        Czynsz_.CenaT = Value.Replace(".", ",")
                                                        Czynsz_.Okres.Data_Od = Now
                                                        ___Dokument_HA_Czynsze_Class.DodajPozycje(Czynsz_)
                                                    End If
                                                Case "F12"
                                                    If Value <> "" Then
                                                        Czynsz_ = Nothing
                                                        Czynsz_.RodzajCzynszu = Pozycja_HA_Czynsze_RodzajCzynszu.FundseWlasne
                                                        Czynsz_.Ilosc = 1
                                                        Czynsz_.StawkaVAT = 0
                                                        Czynsz_.StawkaVAT_FLAGA = StawkaVAT_Flaga_Enum.NP
                                                        Czynsz_.CenaT = Value.Replace(".", ",")
                                                        ___Dokument_HA_Czynsze_Class.DodajPozycje(Czynsz_)
                                                    End If
                                                Case "F14"
                                                    If Value <> "" Then
                                                        Czynsz_ = Nothing
                                                        Czynsz_.RodzajCzynszu = Pozycja_HA_Czynsze_RodzajCzynszu.Subkontocionalna
                                                        Czynsz_.Ilosc = 1
                                                        Czynsz_.StawkaVAT = 0
                                                        Czynsz_.StawkaVAT_FLAGA = StawkaVAT_Flaga_Enum.NP
                                                        Czynsz_.CenaT = Value.Replace(".", ",")
                                                        ___Dokument_HA_Czynsze_Class.DodajPozycje(Czynsz_)
                                                    End If
                                                Case "F16"
                                                    If Value <> "" Then
                                                        Czynsz_ = Nothing
                                                        Czynsz_.RodzajCzynszu = Pozycja_HA_Czynsze_RodzajCzynszu.ZalegleNaleznosci
                                                        Czynsz_.Ilosc = 1
                                                        Czynsz_.StawkaVAT = 0
                                                        Czynsz_.StawkaVAT_FLAGA = StawkaVAT_Flaga_Enum.NP
                                                        Czynsz_.CenaT = Value.Replace(".", ",")
                                                        ___Dokument_HA_Czynsze_Class.DodajPozycje(Czynsz_)
                                                    End If
                                                Case "F18"
                                                    If Value <> "" Then
                                                        Czynsz_ = Nothing
                                                        Czynsz_.RodzajCzynszu = Pozycja_HA_Czynsze_RodzajCzynszu.WplatyCzesciowe
                                                        Czynsz_.Ilosc = 1
                                                        Czynsz_.StawkaVAT = 0
                                                        Czynsz_.StawkaVAT_FLAGA = StawkaVAT_Flaga_Enum.NP
                                                        Czynsz_.CenaT = Value.Replace(".", ",")
                                                        ___Dokument_HA_Czynsze_Class.DodajPozycje(Czynsz_)
                                                    End If
                                                Case "F21"
                                                    If Value <> "" Then
                                                        Czynsz_ = Nothing
                                                        Czynsz_.RodzajCzynszu = Pozycja_HA_Czynsze_RodzajCzynszu.Dodatki_BiezaceMZ
                                                        Czynsz_.Ilosc = 1
                                                        Czynsz_.StawkaVAT = 0
                                                        Czynsz_.StawkaVAT_FLAGA = StawkaVAT_Flaga_Enum.NP
                                                        Czynsz_.CenaT = Value.Replace(".", ",")
                                                        ___Dokument_HA_Czynsze_Class.DodajPozycje(Czynsz_)
                                                    End If
                                                ' Every other mapped target, such as F1, F2, F5 or
                                                ' F20 from INBAP_SUMA's map, goes to oo().
                                                Case Else
                                                    oo()
                                            End Select

                                        End If
                                    Next
                                    ' One document is added per qualifying row, and only after all
                                    ' of its columns have been applied.
                                    ___Dokumenty_HA_Czynsze_Class.AddNew(___Dokument_HA_Czynsze_Class)
                                    norm_inb = norm_inb + 1
                                    ' Yields to the UI every tenth document: for 25, / gives 2.5
                                    ' but \ gives 2, so the two match only on multiples of ten,
                                    ' e.g. 20 gives 2 and 2.
                                    If norm_inb / 10 = norm_inb \ 10 Then Application.DoEvents()
                                End If
                            End If
                        End If
                    Next
                    Czy_Wczytano = True
                    ' Czy_Wczytano is always True at this point, so a completed read returns True
                    ' whether or not Czy_Test is set.
                    Wczytaj___XLS = IIf(Czy_Test = True, Czy_Wczytano, True)
                    Exit Function
                Catch ex As Exception
                    ' A failure while mapping rows hides the progress bar, shows the message only
                    ' outside test mode, and discards the partly built collection by setting it to
                    ' Nothing.
                    Form31.TS_ProgressBar.Visible = False
                    If Czy_Test = False Then
                        JK_Komunikat(Nie_, Ikona_23_Blad,
                         "Błąd dekodowania danych pliku XLS", ex.Message,
                         "", Button_Komunikat_1, "",
                         Button_Komunikat, True, -1, DialogResult.OK,
                         -1, "", Button_Komunikat, Nothing)
                    End If
                    ___Dokumenty_HA_Czynsze_Class = Nothing
                    Wczytaj___XLS = False
                    Exit Function
                End Try

            Catch ex As Exception
                ' Errors from opening or querying the workbook, or from building the column map,
                ' land here and are reported even in test mode; the result stays False.
                Form31.TS_ProgressBar.Visible = False
                JK_Komunikat(Nie_, Ikona_23_Blad,
                         "Błąd", ex.Message,
                         "", Button_Komunikat_1, "",
                         Button_Komunikat, True, -1, DialogResult.OK,
                         -1, "", Button_Komunikat, Nothing)
            End Try
            Form31.TS_ProgressBar.Visible = False
        End If
    End Function
#End Region

    ''' <summary>
    ''' Imports the Fakturowanie sheet with an identity map F1~F1 through F21~F21, so each target
    ''' equals the provider's own column name, and returns Wczytaj___XLS's result; Czy_Test
    ''' suppresses the row-mapping error message.
    ''' </summary>
    Public Function INBAP_SUMA(dok As String, Optional Czy_Test As Boolean = False) As Boolean

        Dim kolumny As String = ""

        For i = 1 To 21
            ' Each pass appends one pair, building ^F1~F1^F2~F2 and so on up to ^F21~F21.
            kolumny = kolumny & "^F" & CStr(i) & "~F" & CStr(i)
        Next

        ' Drops the leading ^ so the first split piece is F1~F1 rather than an empty string, which
        ' has no ~ and would fail on temp_s(1).
        If Mid(kolumny, 1, 1) = "^" Then kolumny = Mid(kolumny, 2)

        ' With headers off, the range a7:v1000 reads rows 7 to 1000 of columns A to V; A becomes
        ' F1, so F21 is column U, and column V (F22) has no mapping.
        INBAP_SUMA = Wczytaj___XLS("Fakturowanie", kolumny, False, "a7:v1000", Czy_Test)

    End Function

End Module
