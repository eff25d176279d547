Imports System.Data.SqlClient
Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' What every test shares: the SQL Server stand-in, started on the port of the program's settings
''' with a new data folder filled by its seed script, and an empty program key in the registry
''' (under a test host, the library's own name stands for the program's).
''' </summary>
Public Class Srodowisko
    Implements IDisposable

    Public Shared Serwer As Serwer_SQL
    Public Shared Port As Integer

    Public Sub New()
        Dim ini = IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "JK_Ustawienia.ini"))
        Port = CInt(ini.First(Function(l) l.StartsWith("_Serwer=")).Split(","c).Last)
        Serwer = New Serwer_SQL(IO.Path.Combine(IO.Path.GetTempPath, "jk_testy_" & Guid.NewGuid.ToString("N")),
                                IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed.sql"))
        Serwer.Start(Port)
        Dim klucz = Klucz_Programu().Name
        Registry.CurrentUser.DeleteSubKeyTree(klucz.Substring(klucz.IndexOf("\"c) + 1), False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Serwer.Zatrzymaj()
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class Kolekcja_Program
    Implements ICollectionFixture(Of Srodowisko)
End Class

Public Module Pomocnicy

    ''' <summary>The program's window as the program opens it: Form31's default instance, shown.</summary>
    Public Function Uruchom() As Form31
        For Each okno In Application.OpenForms.Cast(Of Form).ToList
            okno.Dispose()
        Next
        Dim moj = GetType(Form31).Assembly.GetType("JK_Import_Czynszow.My.MyProject")
        Dim formy = moj.GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim form31 As Form31
        Using New Komunikaty
            form31 = formy.GetType.GetProperty("Form31").GetValue(formy)
            form31.Show()
            Application.DoEvents()
        End Using
        Assert.Empty(Komunikaty.Teksty)
        Return form31
    End Function

    ''' <summary>Konfiguracja_Call as the blank-icon button opens it, with Akcja done in Form4.</summary>
    Public Sub Konfiguracja(Okno As Form31, Akcja As Action(Of Form))
        Using New Gdy_Otwarte(Function(o) TypeOf o Is Form4, Akcja)
            Okno.SS_Dolny.Items.Cast(Of ToolStripItem).Last.PerformClick()
        End Using
    End Sub

    ''' <summary>The program started with its one format switched on and chosen.</summary>
    Public Function Uruchom_Z_Formatem() As Form31
        Dim okno = Uruchom()
        Konfiguracja(okno, Sub(o)
                               Kontrolka(Of Button)(o, "Button_CheckAll").PerformClick()
                               Kontrolka(Of Button)(o, "Button_Zapisz").PerformClick()
                           End Sub)
        Kontrolka(Of ComboBox)(okno, "ComboBox_TypPliku").SelectedIndex = 0
        Return okno
    End Function

    Public Function Kontrolka(Of T As Control)(Okno As Control, Nazwa As String) As T
        Return CType(Okno.Controls.Find(Nazwa, True)(0), T)
    End Function

    ''' <summary>A click in a grid's cell, as the user makes it.</summary>
    Public Sub Kliknij_Komorke(DGV As DataGridView, Kolumna As Integer, Wiersz As Integer)
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(DGV, {New DataGridViewCellEventArgs(Kolumna, Wiersz)})
    End Sub

    ''' <summary>Reads the workbook of the tests as Otwórz plik does, choosing it in the file dialog.</summary>
    Public Sub Wczytaj(Okno As Form31, Plik As String)
        Using New Gdy_Otwarte(Function(o) o.GetType.Name = "DialogForm", Sub(o)
                                                                                    pOpenFileDialog.FileName = Plik
                                                                                    o.Close()
                                                                                End Sub)
            Kontrolka(Of Button)(Okno, "Button_Wczytaj").PerformClick()
        End Using
    End Sub

    Public ReadOnly Skoroszyt As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "czynsze.xlsm")

    Public Function Zapytanie(Baza As String, Polecenie As String) As Object
        Using pol As New SqlConnection("Data Source=127.0.0.1," & Srodowisko.Port & ";Initial Catalog=" & Baza & ";user id=sa;password=x"),
              cmd As New SqlCommand(Polecenie, pol)
            pol.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function
End Module

''' <summary>While it lives, runs Akcja on each window that Warunek picks once the window is open (a modal one too).</summary>
Public Class Gdy_Otwarte
    Implements IDisposable

    Private WithEvents _Zegar As New Timer With {.Interval = 100}
    Private ReadOnly _Warunek As Func(Of Form, Boolean)
    Private ReadOnly _Akcja As Action(Of Form)

    Public Sub New(Warunek As Func(Of Form, Boolean), Akcja As Action(Of Form))
        _Warunek = Warunek : _Akcja = Akcja
        _Zegar.Start()
    End Sub

    Private Sub Zegar_Tick(sender As Object, e As EventArgs) Handles _Zegar.Tick
        For Each okno In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Visible AndAlso _Warunek(o)).ToList
            _Akcja(okno)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Zegar.Dispose()
    End Sub
End Class

''' <summary>Closes the library's messages as they open and keeps their title and text.</summary>
Public Class Komunikaty
    Inherits Gdy_Otwarte

    Public Shared Teksty As New List(Of String)

    Public Sub New()
        MyBase.New(Function(o) o.Name = "JK_Komunikat", Sub(o)
                                                            Teksty.Add(o.Text & ": " & Kontrolka(Of Label)(o, "Tekst").Text)
                                                            o.Close()
                                                        End Sub)
        Teksty.Clear()
    End Sub
End Class
