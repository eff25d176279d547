''' <summary>
''' Base of the program's windows: the strip at the bottom (SS_Dolny: status text and progress
''' bar), the strip at the top (SS_Gorny: the list of companies), both hidden until a form shows
''' them, and the form's options menu (_Form_Opcje), opened with the right mouse button.
''' </summary>
Public Class Form_Pusta
    Inherits Form

    Public SS_Dolny As New StatusStrip With {.Visible = False}
    Public TSL_Status As New ToolStripStatusLabel
    Public TS_ProgressBar As New ToolStripProgressBar With {.Visible = False}
    Public SS_Gorny As New StatusStrip With {.Dock = DockStyle.Top, .Visible = False}
    Public TSCB_Wielofirmowosc As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 300}
    Public _Form_Opcje As New ContextMenuStrip
    Public WithEvents TSMI_Konfiguracja As New ToolStripMenuItem("Konfiguracja")

    Public Sub New()
        SS_Dolny.Items.AddRange({TSL_Status, TS_ProgressBar})
        SS_Gorny.Items.Add(TSCB_Wielofirmowosc)
        _Form_Opcje.Items.Add(TSMI_Konfiguracja)
        Controls.AddRange({SS_Gorny, SS_Dolny})
        ContextMenuStrip = _Form_Opcje : SS_Dolny.ContextMenuStrip = _Form_Opcje : SS_Gorny.ContextMenuStrip = _Form_Opcje
    End Sub

    Private Sub TSMI_Konfiguracja_Click(sender As Object, e As EventArgs) Handles TSMI_Konfiguracja.Click
        Using okno As New Form_Par_Dodatkowe
            okno.ShowDialog(Me)
        End Using
    End Sub
End Class
