' Stand-in for Optima's COM API (CDNBase, CDNTwrb1, CDNHeal, CDNHlmn), which needs Optima itself
' and can't be had here; it holds only what the program calls. It logs an operator into a company
' of the configuration database, finds items and contractors in that company's database, and
' Save writes the session's new documents with their positions to CDN.TraNag and CDN.TraElem
' there. The SQL Server is the one in the program's settings file, JK_Ustawienia.ini.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace CDNBase

    Public Class Application

        ''' <summary>Logs the operator in to the company Firma (its name in CDN.Bazy).</summary>
        Public Function Login(Kod_Operatora As String, Haslo As String, Firma As String, Moduly As String) As ILogin
            ' Login never uses Moduly: this stub checks only the operator's code and password
            ' against CDN.Operatorzy. Optima's login takes the licences of the modules it is asked
            ' for.
            Dim ust = IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "JK_Ustawienia.ini")) _
                        .Where(Function(l) l.Contains("=")).ToDictionary(Function(l) l.Split("="c)(0).Trim, Function(l) l.Substring(l.IndexOf("="c) + 1).Trim)
            Dim serwer = "Data Source=" & ust("_Serwer") & ";user id=" & ust("_Serwer_User") & ";password=" & ust("_Serwer_Haslo") & ";Initial Catalog="
            Using pol As New SqlConnection(serwer & ust("_Serwer_Baza_Konfiguracyjna"))
                pol.Open()
                If CInt(Sesja.Zapytanie(pol, "SELECT COUNT(*) FROM CDN.Operatorzy WHERE Ope_Kod = @p0 AND Ope_Haslo = @p1", Kod_Operatora, Haslo)) = 0 Then
                    Throw New UnauthorizedAccessException("Nieprawidłowy operator lub hasło: " & Kod_Operatora)
                End If
                Dim baza = Sesja.Zapytanie(pol, "SELECT Baz_NazwaBazy FROM CDN.Bazy WHERE Baz_Nazwa = @p0", Firma)
                If baza Is Nothing Then Throw New ArgumentException("Brak firmy " & Firma & " w bazie konfiguracyjnej.")
                Return New Sesja(serwer & baza)
            End Using
        End Function
    End Class

    Public Interface ILogin
        Function CreateSession() As AdoSession
        Sub Logout()
    End Interface

    Public Interface IAdoCollection
        Function AddNew() As Object
    End Interface

    ''' <summary>The login and its sessions: objects by their names, and Save of new documents.</summary>
    Public Class AdoSession
        Friend ReadOnly Polaczenie As String
        Friend ReadOnly Dokumenty As New List(Of CDNHlmn.DokumentHaMag)

        Friend Sub New(Polaczenie As String)
            Me.Polaczenie = Polaczenie
        End Sub

        Public Function CreateObject(Nazwa As String) As Object
            Select Case Nazwa
                Case "CDN.Towary" : Return New CDNTwrb1.Towary(Me)
                Case "CDN.Kontrahenci" : Return New CDNHeal.Kontrahenci(Me)
                Case "CDN.DokumentyHaMag" : Return New CDNHlmn.DokumentyHaMag(Me)
            End Select
            Throw New ArgumentException("Nieznany obiekt " & Nazwa)
        End Function

        Public Sub Save()
            Using pol As New SqlConnection(Polaczenie)
                pol.Open()
                For Each dok In Dokumenty
                    Sesja.Zapytanie(pol, "INSERT INTO CDN.TraNag (TrN_TrNID, TrN_Rodzaj, TrN_TypDokumentu, TrN_DataDok, TrN_DataSprzedazy, TrN_DataWys, TrN_PodID) " &
                                         "SELECT COALESCE(MAX(TrN_TrNID), 0) + 1, @p0, @p1, @p2, @p3, @p4, @p5 FROM CDN.TraNag",
                                    dok.Rodzaj, dok.TypDokumentu, dok.DataDok, dok.DataSprzedazy, dok.DataWys, dok.PodID)
                    For Each el In dok.Elementy.Lista
                        Sesja.Zapytanie(pol, "INSERT INTO CDN.TraElem (TrE_TrNID, TrE_TwrID, TrE_Ilosc, TrE_CenaT, TrE_StawkaVAT, TrE_Flaga, TrE_Opis) " &
                                             "SELECT MAX(TrN_TrNID), @p0, @p1, @p2, @p3, @p4, @p5 FROM CDN.TraNag",
                                        el.TwrID, el.Ilosc, el.CenaT, el.StawkaVAT, el.Flaga, If(el.Opis, ""))
                    Next
                Next
            End Using
            Dokumenty.Clear()
        End Sub

        ''' <summary>
        ''' The ID in Tabela of the record that the filter (" Kolumna = 'value' ") names; an
        ''' unknown one fails.
        ''' </summary>
        Friend Function Znajdz_ID(Tabela As String, Kolumna_ID As String, Kolumna_Kod As String, Filtr As String) As Integer
            Dim f = Regex.Match(Filtr, "^\s*(\w+)\s*=\s*'((?:[^']|'')*)'\s*$")
            If Not f.Success OrElse Not f.Groups(1).Value.Equals(Kolumna_Kod, StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Nieobsługiwany filtr: " & Filtr)
            Using pol As New SqlConnection(Polaczenie)
                pol.Open()
                Dim id = Sesja.Zapytanie(pol, "SELECT " & Kolumna_ID & " FROM " & Tabela & " WHERE " & Kolumna_Kod & " = @p0", f.Groups(2).Value.Replace("''", "'"))
                If id Is Nothing Then Throw New KeyNotFoundException("Nie znaleziono rekordu w " & Tabela & " dla warunku [" & Filtr.Trim & "].")
                Return CInt(id)
            End Using
        End Function
    End Class

    Friend Class Sesja
        Inherits AdoSession
        Implements ILogin

        Private _Aktywna As Boolean = True

        Public Sub New(Polaczenie As String)
            MyBase.New(Polaczenie)
        End Sub

        Public Function CreateSession() As AdoSession Implements ILogin.CreateSession
            If Not _Aktywna Then Throw New InvalidOperationException("Operator jest wylogowany.")
            Return New AdoSession(Polaczenie)
        End Function

        ''' <summary>
        ''' Here Logout only stops CreateSession from giving new sessions, and sessions given before
        ''' keep working. Optima's logout ends the operator's login.
        ''' </summary>
        Public Sub Logout() Implements ILogin.Logout
            _Aktywna = False
        End Sub

        ''' <summary>Runs a command with the values as @p0, @p1, ...; gives the first value or Nothing.</summary>
        Friend Shared Function Zapytanie(Pol As SqlConnection, Polecenie As String, ParamArray Wartosci As Object()) As Object
            Using cmd As New SqlCommand(Polecenie, Pol)
                For i = 0 To Wartosci.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, Wartosci(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Function
    End Class
End Namespace

Namespace CDNTwrb1

    Public Class Towary
        Private ReadOnly _Sesja As CDNBase.AdoSession

        Friend Sub New(Sesja As CDNBase.AdoSession)
            _Sesja = Sesja
        End Sub

        ''' <summary>The item that the filter (" Twr_Kod = 'X' ") names.</summary>
        Default Public ReadOnly Property Item(Filtr As String) As Towar
            Get
                Return New Towar With {.ID = _Sesja.Znajdz_ID("CDN.Towary", "Twr_TwrId", "Twr_Kod", Filtr)}
            End Get
        End Property
    End Class

    Public Class Towar
        Public Property ID As Integer
    End Class
End Namespace

Namespace CDNHeal

    Public Interface IKontrahent
        ReadOnly Property ID As Integer
    End Interface

    Public Interface IPodmiot
    End Interface

    Public Class Kontrahent
        Implements IKontrahent, IPodmiot

        Friend _ID As Integer

        Public ReadOnly Property ID As Integer Implements IKontrahent.ID
            Get
                Return _ID
            End Get
        End Property
    End Class

    Public Class Kontrahenci
        Private ReadOnly _Sesja As CDNBase.AdoSession

        Friend Sub New(Sesja As CDNBase.AdoSession)
            _Sesja = Sesja
        End Sub

        ''' <summary>The contractor that the filter (" Knt_Kod = 'X' ") names.</summary>
        Public Function Item(Filtr As String) As Kontrahent
            Return New Kontrahent With {._ID = _Sesja.Znajdz_ID("CDN.Kontrahenci", "Knt_KntId", "Knt_Kod", Filtr)}
        End Function
    End Class
End Namespace

Namespace CDNHlmn

    ''' <summary>Documents of the session: AddNew gives a new document that the session's Save writes.</summary>
    Public Class DokumentyHaMag
        Implements CDNBase.IAdoCollection

        Private ReadOnly _Sesja As CDNBase.AdoSession

        Friend Sub New(Sesja As CDNBase.AdoSession)
            _Sesja = Sesja
        End Sub

        Public Function AddNew() As Object Implements CDNBase.IAdoCollection.AddNew
            Dim dok As New DokumentHaMag
            _Sesja.Dokumenty.Add(dok)
            Return dok
        End Function
    End Class

    Public Class DokumentHaMag
        Public Property Rodzaj As Integer
        Public Property TypDokumentu As Integer
        Public Property DataDok As Date
        Public Property DataSprzedazy As Date
        Public Property DataWys As Date
        Public Property PodID As Integer
        ''' <summary>
        ''' Save never writes Podmiot; it stores only PodID as the document's contractor. In Optima,
        ''' setting Podmiot makes that contractor the document's own.
        ''' </summary>
        Public Property Podmiot As CDNHeal.IPodmiot
        Public ReadOnly Property Elementy As New ElementyHaMag
    End Class

    Public Class ElementyHaMag
        Implements CDNBase.IAdoCollection

        Friend ReadOnly Lista As New List(Of ElementHaMag)

        Public Function AddNew() As Object Implements CDNBase.IAdoCollection.AddNew
            Lista.Add(New ElementHaMag)
            Return Lista.Last
        End Function
    End Class

    Public Class ElementHaMag
        Public Property TwrID As Integer
        Public Property Ilosc As Decimal
        Public Property CenaT As Decimal
        Public Property StawkaVAT As Decimal
        Public Property Flaga As Integer
        Public Property Opis As String
    End Class
End Namespace
