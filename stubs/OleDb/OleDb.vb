' Stand-in for the three System.Data.OleDb classes that the program reads workbooks with: the
' ACE OLE DB provider (Microsoft.ACE.OLEDB.12.0) is Windows-only and Mono's OleDb is not
' implemented. Built into the program where it is not built on Windows; the reading is handed on
' to ExcelDataReader. As ACE with HDR=No: the workbook from Data Source, sheet and range from
' "SELECT * FROM [Sheet$a7:v1000]", columns F1, F2, ... from the range's first column, empty
' cells DBNull, numbers as Double and text as String.
Imports System.Text.RegularExpressions
Imports ExcelDataReader

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Plik As String

        Public Sub New(ConnectionString As String)
            Plik = Regex.Match(ConnectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value
        End Sub

        ''' <summary>Fails, as ACE does, when the file is missing or is not a workbook.</summary>
        Public Sub Open()
            Using strumien = IO.File.OpenRead(Plik), czytnik = ExcelReaderFactory.CreateReader(strumien)
            End Using
        End Sub

        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Friend ReadOnly Polecenie As String
        Friend ReadOnly Polaczenie As OleDbConnection

        Public Sub New(Polecenie As String, Polaczenie As OleDbConnection)
            Me.Polecenie = Polecenie : Me.Polaczenie = Polaczenie
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly _Polecenie As OleDbCommand

        Public Sub New(Polecenie As OleDbCommand)
            _Polecenie = Polecenie
        End Sub

        ''' <summary>Fills the table with the range's rows; gives their count.</summary>
        Public Function Fill(Tabela As DataTable) As Integer
            Dim zakres = Regex.Match(_Polecenie.Polecenie, "\[(.+)\$([A-Za-z]+)(\d+):([A-Za-z]+)(\d+)\]")
            If Not zakres.Success Then Throw New ArgumentException("Nieobsługiwane polecenie: " & _Polecenie.Polecenie)
            Dim kol_od = Numer_Kolumny(zakres.Groups(2).Value), kol_do = Numer_Kolumny(zakres.Groups(4).Value)
            Dim wiersz_od = CInt(zakres.Groups(3).Value), wiersz_do = CInt(zakres.Groups(5).Value)
            For k = kol_od To kol_do
                Tabela.Columns.Add("F" & (k - kol_od + 1), GetType(Object))
            Next
            Using strumien = IO.File.OpenRead(_Polecenie.Polaczenie.Plik), czytnik = ExcelReaderFactory.CreateReader(strumien)
                While czytnik.Name <> zakres.Groups(1).Value
                    If Not czytnik.NextResult() Then Throw New ArgumentException("'" & zakres.Groups(1).Value & "$' nie jest prawidłową nazwą arkusza.")
                End While
                Dim nr = 0
                While czytnik.Read() AndAlso nr < wiersz_do
                    nr += 1
                    If nr < wiersz_od Then Continue While
                    Tabela.Rows.Add(Enumerable.Range(kol_od, kol_do - kol_od + 1).Select(
                        Function(k) If(k - 1 < czytnik.FieldCount AndAlso czytnik.GetValue(k - 1) IsNot Nothing, czytnik.GetValue(k - 1), DBNull.Value)).ToArray)
                End While
            End Using
            Return Tabela.Rows.Count
        End Function

        ''' <summary>"a" is 1, "v" is 22.</summary>
        Private Shared Function Numer_Kolumny(Litery As String) As Integer
            Return Litery.ToUpper.Aggregate(0, Function(n, z) n * 26 + Asc(z) - 64)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
