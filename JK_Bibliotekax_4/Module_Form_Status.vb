''' <summary>
''' The status list: messages shown to the user as they come, "#P" marking a warning and "#C" an
''' error.
''' </summary>
Public Module Module_Form_Status

    ''' <summary>Set when a run reported an error.</summary>
    Public Form_Status_Status_Blad As Boolean = False
    Public Form_Status_Okno As Form
    Public Form_Status_Lista As ListView

    Public Sub Form_Status_Dodaj_Opis(Opis As String)
        If Form_Status_Okno Is Nothing OrElse Form_Status_Okno.IsDisposed Then
            Form_Status_Lista = New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .HeaderStyle = ColumnHeaderStyle.None, .FullRowSelect = True}
            Form_Status_Lista.Columns.Add("Opis", 860)
            Form_Status_Okno = New Form With {.Text = "Status", .Size = New Size(900, 400)}
            Form_Status_Okno.Controls.Add(Form_Status_Lista)
        End If
        Dim kolor = Color.Black
        If Opis.StartsWith("#P") Then kolor = Color.DarkOrange
        If Opis.StartsWith("#C") Then kolor = Color.Red
        If kolor <> Color.Black Then Opis = Opis.Substring(2).Trim
        Form_Status_Lista.Items.Add(Opis).ForeColor = kolor
        Form_Status_Okno.Show()
        Application.DoEvents()
    End Sub

    Public Sub Form_Status_Kasuj_Poprzedne_Statusy()
        If Form_Status_Lista IsNot Nothing Then Form_Status_Lista.Items.Clear()
    End Sub
End Module
