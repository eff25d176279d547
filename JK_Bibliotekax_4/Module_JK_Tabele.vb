Imports System.Data.SqlClient

''' <summary>
''' The connection to the SQL Server that holds Optima's databases. The server settings come from
''' the program's settings file, JK_Ustawienia.ini beside the program (name=value lines).
''' </summary>
Public Module Module_JK_Tabele

    Public _Serwer As String = ""
    Public _Serwer_User As String = ""
    Public _Serwer_Haslo As String = ""
    Public _Serwer_Integrated_Security As Boolean = False
    Public _Serwer_Baza_Konfiguracyjna As String = ""
    Public _Optima_Operator As String = ""
    Public _Optima_Haslo As String = ""

    Public Connection_Baza As SqlConnection
    Public Tabela_WykonajPolecenie_Baza_Command As SqlCommand

    ''' <summary>
    ''' Reads the settings and connects to Optima's configuration database: Tag is True when
    ''' connected; otherwise the user is told why and Tag is False. With _Wymus_Pobranie_Licencji
    ''' it then asks for the licence of the modules in Modul (";"-separated).
    ''' </summary>
    Public Sub Ustal_Connection(form As Form, Modul As String)
        Try
            Dim ust As New Dictionary(Of String, String)
            For Each linia In IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "JK_Ustawienia.ini"))
                Dim znak = linia.IndexOf("="c)
                If znak > 0 Then ust(linia.Substring(0, znak).Trim) = linia.Substring(znak + 1).Trim
            Next
            _Serwer = ust("_Serwer") : _Serwer_User = ust("_Serwer_User") : _Serwer_Haslo = ust("_Serwer_Haslo")
            _Serwer_Integrated_Security = CBool(ust("_Serwer_Integrated_Security"))
            _Serwer_Baza_Konfiguracyjna = ust("_Serwer_Baza_Konfiguracyjna")
            _Optima_Operator = ust("_Optima_Operator") : _Optima_Haslo = ust("_Optima_Haslo")
            Connection_Baza = New SqlConnection("Data Source=" & _Serwer & ";Initial Catalog=" & _Serwer_Baza_Konfiguracyjna & ";" &
                                                If(_Serwer_Integrated_Security, "Integrated Security=True", "user id=" & _Serwer_User & ";password=" & _Serwer_Haslo))
            Connection_Baza.Open()
        Catch ex As Exception
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Biale, JK_Funkcje_Graficzne._Ikona.Error, "Brak połączenia z serwerem",
                         "Nie można połączyć się z serwerem SQL [" & _Serwer & "]||" & ex.Message)
            form.Tag = False
            Return
        End Try
        form.Tag = True
        If _Wymus_Pobranie_Licencji Then Pobierz_Licencje(Modul)
    End Sub

    ''' <summary>Makes sure that the program's table STAT exists in the connected database.</summary>
    Public Sub Tabeal_STAT()
        Utworz_Tabele("STAT", "CREATE TABLE STAT (STAT_Nazwa NVARCHAR(100), STAT_Wartosc NVARCHAR(1000), STAT_Data DATETIME)")
    End Sub

    ''' <summary>Makes sure that the program's table Komunikaty exists in the connected database.</summary>
    Public Sub Tabeal_Komunikaty()
        Utworz_Tabele("Komunikaty", "CREATE TABLE Komunikaty (Kom_Data DATETIME, Kom_Tekst NVARCHAR(1000))")
    End Sub

    Private Sub Utworz_Tabele(Tabela As String, Polecenie As String)
        Try
            Tabela_WykonajPolecenie_Baza_Command.CommandText = "SELECT COUNT(*) FROM " & Tabela
            Tabela_WykonajPolecenie_Baza_Command.ExecuteScalar()
        Catch ex As SqlException
            Tabela_WykonajPolecenie_Baza_Command.CommandText = Polecenie
            Tabela_WykonajPolecenie_Baza_Command.ExecuteNonQuery()
        End Try
    End Sub
End Module

Public Module JK_Wielofirmowosc_Module

    ''' <summary>
    ''' Lists in TSCB_Wielofirmowosc the companies of Optima's configuration database (the name
    ''' shown, the database's name as value), shows SS_Gorny and selects the first company.
    ''' </summary>
    Public Sub JK_OPT_Wielofirmowosc(form As Form_Pusta)
        form.TSCB_Wielofirmowosc.ComboBox.DisplayMember = "Key"
        Using polecenie As New SqlCommand("SELECT Baz_Nazwa, Baz_NazwaBazy FROM CDN.Bazy ORDER BY Baz_BazID", Connection_Baza),
              czytnik = polecenie.ExecuteReader()
            While czytnik.Read()
                form.TSCB_Wielofirmowosc.Items.Add(New KeyValuePair(Of String, String)(czytnik.GetString(0), czytnik.GetString(1)))
            End While
        End Using
        form.SS_Gorny.Visible = True
        If form.TSCB_Wielofirmowosc.Items.Count > 0 Then form.TSCB_Wielofirmowosc.SelectedIndex = 0
    End Sub
End Module
