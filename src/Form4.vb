' Lets the user choose which import formats are enabled and, in test mode, check a chosen file
' against each format. Load calls Wczytaj_Dane, which reads caret-separated 1/0 flags from the
' "Ustawienia formatów" setting for the database in _Baza, builds the grid rows and writes the
' flags straight back. Ticks change through column-0 clicks or the check/uncheck-all buttons, and
' Zapisz saves them in row order. _Baza and Czy_Testowanie are read in Load, so they must be set
' before the form is shown.
Imports JK_Bibliotekax_4

Public Class Form4

    ''' <summary>
    ''' Starts True and is set False only at the end of Load.
    ''' </summary>
    Private _load As Boolean = True


    Private JK_Progres As New JK_Progress

    ''' <summary>
    ''' When True at load time, the test button and the test result column are shown.
    ''' </summary>
    Public Czy_Testowanie As Boolean = False
    Public _Baza As String = ""


    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load

        SS_Dolny.Visible = True
        SS_Gorny.Visible = True
        TSMI_Konfiguracja.Visible = False

        ' The grid keeps its designer columns, and Wczytaj_Dane adds every row by hand.
        DGV.AutoGenerateColumns = False
        DGV.DataSource = Nothing


        Wczytaj_Dane(_Baza)

        If Czy_Testowanie Then
            Button_Testuj_Plik.Visible = True
            DGV.Columns("DGV_Formaty_Test").Visible = True
        End If

        DGV.ClearSelection()

        _load = False

    End Sub

    Private Sub Button_Zamknij_Click(sender As Object, e As EventArgs) Handles Button_Zamknij.Click

        Me.Close()

    End Sub

    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click


        Dim Wartosc_Pole As String = ""

        For Each rowitem As DataGridViewRow In DGV.Rows
            ' A caret goes before every value except the first, so rows ticked, unticked, ticked
            ' give "1^0^1".
            If Wartosc_Pole.Trim <> "" Then Wartosc_Pole &= "^"
            ' Reads the first column by index, not by name.
            Wartosc_Pole &= IIf(CBool(rowitem.Cells(0).Value), "1", "0")
        Next

        ' With no rows the saved value is "1".
        If Wartosc_Pole.Trim = "" Then Wartosc_Pole = "1"

        JK_CFG.JK_CFG_Zapisz("Ustawienia formatów", Wartosc_Pole, _Baza)

        Me.Close()

    End Sub


    ' zdarzenie kliknięcia na komórkę
    Private Sub DGV_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGV.CellClick


        ' RowIndex >= 0 leaves out clicks on the column header.
        If e.ColumnIndex = 0 And e.RowIndex >= 0 Then
            DGV.Rows(e.RowIndex).Cells(0).Value = Not DGV.Rows(e.RowIndex).Cells(0).Value
        End If

    End Sub

    Public Sub Wczytaj_Dane(_baza As String)

        ' przetworzenie danych
        Dim tab_wartosci(-1) As String

        ' A missing or empty setting splits into one empty item, and the row's tick is then False
        ' because "" is not "1".
        tab_wartosci = JK_CFG.JK_CFG_Odczytaj_Wartosc("Ustawienia formatów", _baza, "").ToString.Split("^"c)



        ' Grows or cuts the array to 201 items. Any stored flags past index 200 are dropped, and
        ' the new empty slots become "0".
        ReDim Preserve tab_wartosci(200)

        For i = 0 To tab_wartosci.Length - 1
            If IsNothing(tab_wartosci(i)) Then
                tab_wartosci(i) = "0"
            End If
        Next

        DGV.Rows.Clear()

        ' The grid was just cleared, so the new row's index is 0, and it lines up with flag 0.
        Dim nr_row As Integer = DGV.Rows.Add(1)

        DGV.Rows(nr_row).Cells("DGV_Check_Lic").Value = (tab_wartosci(nr_row) = "1")
        DGV.Rows(nr_row).Cells("DGV_Formaty_Nazwa").Value = "INBAP_SUMA.xlsm"



        ' Writes the flags back at once, so the stored value is reduced to one flag per row;
        ' "1^0^1" becomes "1" with a single row.
        Try

            Dim _wartosci As String = ""

            For Each rowitem As DataGridViewRow In DGV.Rows
                If CBool(rowitem.Cells("DGV_Check_Lic").Value) Then
                    _wartosci &= "^1"
                Else
                    _wartosci &= "^0"
                End If
            Next

            ' Drops the leading caret that the loop adds before every flag.
            _wartosci = Mid(_wartosci, 2)

            JK_CFG.JK_CFG_Zapisz("Ustawienia formatów", _wartosci, _baza)

        Catch ex As Exception
            oo()
        End Try

    End Sub


    Private Sub Button_Testuj_Plik_Click(sender As Object, e As EventArgs) Handles Button_Testuj_Plik.Click

        Dim ofd As New OpenFileDialog()

        ' The file name starts as "*.*". If the dialog is cancelled it stays that way, and the
        ' test is skipped.
        Dim Wybrany_plik As String = "*.*"

        ofd.Filter = "Wszystkie pliki|*.*"
        ofd.FileName = Wybrany_plik

        ofd.ShowDialog()

        If ofd.FileName <> Wybrany_plik Then

            ' Clears earlier results and colours before a new run.
            For Each rowitem As DataGridViewRow In DGV.Rows
                rowitem.Cells("DGV_Formaty_Test").Value = ""
                rowitem.Cells("DGV_Formaty_Test").Style.BackColor = Color.White
                rowitem.Cells("DGV_Formaty_Test").Style.SelectionBackColor = Color.FromArgb(255, 192, 128)
                rowitem.Cells("DGV_Formaty_Test").Style.ApplyStyle(rowitem.Cells("DGV_Formaty_Test").Style)
            Next
            Application.DoEvents()

            ' The file is read once, as UTF-8, and the same text is passed to every format test.
            Dim sr As New System.IO.StreamReader(ofd.FileName, System.Text.Encoding.UTF8)


            Dim dok As String = sr.ReadToEnd
            sr.Close()

            ' The form is disabled during the run, while DoEvents keeps the grid repainting.
            Me.Enabled = False

            Dim czy_jest As Boolean = False

            For Each rowitem As DataGridViewRow In DGV.Rows
                rowitem.Cells("DGV_Formaty_Test").Value = "Testuję ..."
                ' Scrolls to and selects each row as it is tested, so progress can be seen.
                DGV.FirstDisplayedScrollingRowIndex = rowitem.Index
                DGV.Rows(rowitem.Index).Selected = True
                Application.DoEvents()

                If Testuj_Plik(dok, ofd.FileName, ofd.SafeFileName, CStr(rowitem.Cells("DGV_Formaty_Nazwa").Value)) Then
                    oo()
                    rowitem.Cells("DGV_Formaty_Test").Value = "OK"
                    rowitem.Cells("DGV_Formaty_Test").Style.BackColor = Color.LightGreen
                    rowitem.Cells("DGV_Formaty_Test").Style.SelectionBackColor = Color.LightGreen
                    rowitem.Cells("DGV_Formaty_Test").Style.ApplyStyle(rowitem.Cells("DGV_Formaty_Test").Style)
                    Application.DoEvents()

                    czy_jest = True

                Else
                    oo()
                    rowitem.Cells("DGV_Formaty_Test").Value = "Błąd struktury!"
                    Application.DoEvents()
                End If

                oo()
            Next

            Me.Enabled = True

            ' One matching format is enough for the success message.
            If czy_jest Then
                JK_Komunikat(_Tlo.T05, _Ikona.Info_Blue, , "||Status testu pliku: OK||NIE oznacza, że plik będzie odczytany w całości poprawnie!||Należy sprawdzić dokładnie wczytane dane tym formatem!")
            Else
                JK_Komunikat(_Tlo.T05, _Ikona.Info_Blue, , "||NIE znalezono formatu, który może być użyty do importu danych z tego pliku!|||Możesz przesłać plik do GarlaTo w celu analizy możliwości importu danych.")
            End If


        End If

    End Sub

    Private Function Testuj_Plik(dok As String, FileName As String, SafeFileName As String, TypPliku As String) As Boolean

        Testuj_Plik = False

        Try


            ' This changes only the local copy, so every format test gets the same original text.
            dok = dok.Replace("&amp;", " ") ' trzeba usunać żeby nie było problemu z XML

            ' Clears the shared field before each format is tried.
            JK_Module_Towary.___Dokumenty_HA_Czynsze_Class = Nothing

            Dim _czy As Boolean = False

            ' The match is on the file name shown in the DGV_Formaty_Nazwa cell. Unknown names
            ' return False.
            Select Case TypPliku
                Case "INBAP_SUMA.xlsm"
                    ' miesięczna suma obciążeń dla gospodarzy budynków

                Case Else
                    oo()
                    _czy = False
            End Select

            Return _czy

        Catch ex As Exception
            oo()
            Return False
        End Try

    End Function

    Sub New() ' Konstruktor

        InitializeComponent()


    End Sub

    Private Sub Button_CheckAll_Click(sender As Object, e As EventArgs) Handles Button_CheckAll.Click

        ' Only the grid changes here. Nothing is saved until Zapisz is clicked.
        For Each rowitem As DataGridViewRow In DGV.Rows
            rowitem.Cells("DGV_Check_Lic").Value = True
        Next

    End Sub

    Private Sub Button_UnCheckAll_Click(sender As Object, e As EventArgs) Handles Button_UnCheckAll.Click

        For Each rowitem As DataGridViewRow In DGV.Rows
            rowitem.Cells("DGV_Check_Lic").Value = False
        Next

    End Sub
End Class
