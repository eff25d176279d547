''' <summary>
''' The application's extra parameters (MyApp_Par_Dodatkowe) by group, with their values; Zapisz
''' saves the values in the registry under the program's key, where Rejestr_Odczytaj reads them.
''' </summary>
Public Class Form_Par_Dodatkowe
    Inherits Form

    Public DGV As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .RowHeadersVisible = False,
                                         .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Public WithEvents Button_Zapisz As New Button With {.Text = "Zapisz", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Konfiguracja" : Size = New Size(700, 450)
        DGV.Columns.Add("Grupa", "Grupa") : DGV.Columns.Add("Nazwa", "Parametr") : DGV.Columns.Add("Wartosc", "Wartość")
        DGV.Columns("Grupa").ReadOnly = True : DGV.Columns("Nazwa").ReadOnly = True
        For Each par In MyApp_Par_Dodatkowe.Lista.OrderBy(Function(p) p.Value(1))
            DGV.Rows.Add(par.Value(1), par.Key, Rejestr_Odczytaj(par.Key))
        Next
        Controls.Add(DGV) : Controls.Add(Button_Zapisz)
    End Sub

    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click
        DGV.EndEdit()
        For Each wiersz As DataGridViewRow In DGV.Rows
            Rejestr_Zapisz(wiersz.Cells("Nazwa").Value, CStr(wiersz.Cells("Wartosc").Value))
        Next
        Close()
    End Sub
End Class
