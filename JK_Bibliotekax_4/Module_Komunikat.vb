''' <summary>Backgrounds, icons and button icons of the library's messages.</summary>
Public Module JK_Funkcje_Graficzne

    ''' <summary>
    ''' Only Biale and T05 change the background in JK_Komunikat (white and AliceBlue); Nie_ keeps
    ''' the system control colour.
    ''' </summary>
    Public Enum _Tlo
        Nie_
        Biale
        T05
    End Enum

    Public Enum _Ikona
        [Error]
        Info_Blue
        Ikona_23_Blad
    End Enum

    Public Enum _Button_Ikona
        Button_Komunikat
        Button_Komunikat_1
    End Enum
End Module

Public Module Module_Komunikat

    ''' <summary>
    ''' Shows a modal message: Tytul as the window's title, Tekst with "||" as a line break, and one
    ''' button (Przycisk1, "OK" when empty). The further parameters are accepted as callers pass them.
    ''' </summary>
    Public Function JK_Komunikat(Tlo As JK_Funkcje_Graficzne._Tlo, Ikona As JK_Funkcje_Graficzne._Ikona,
                                 Optional Tytul As String = "", Optional Tekst As String = "",
                                 Optional Przycisk1 As String = "", Optional Przycisk1_Ikona As JK_Funkcje_Graficzne._Button_Ikona = 0,
                                 Optional Przycisk2 As String = "", Optional Przycisk2_Ikona As JK_Funkcje_Graficzne._Button_Ikona = 0,
                                 Optional Czy_Modalny As Boolean = True, Optional Szerokosc As Integer = -1,
                                 Optional Domyslny As DialogResult = DialogResult.OK, Optional Czas_Zamkniecia As Integer = -1,
                                 Optional Przycisk3 As String = "", Optional Przycisk3_Ikona As JK_Funkcje_Graficzne._Button_Ikona = 0,
                                 Optional Wlasciciel As Form = Nothing) As DialogResult
        ' Only Info_Blue gives the information icon; Error, Ikona_23_Blad and any other value all
        ' show the system error icon.
        Dim ikonka = If(Ikona = JK_Funkcje_Graficzne._Ikona.Info_Blue, SystemIcons.Information, SystemIcons.Error)
        ' The title falls back to "Komunikat" when Tytul is empty. AutoSize with GrowAndShrink
        ' sizes the window to its content, so the text length decides the window size. Using
        ' disposes the form only after ShowDialog has returned its result.
        Using okno As New Form With {.Name = "JK_Komunikat", .Text = If(Tytul = "", "Komunikat", Tytul),
                                     .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False,
                                     .StartPosition = FormStartPosition.CenterScreen, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                                     .BackColor = If(Tlo = JK_Funkcje_Graficzne._Tlo.Biale, Color.White, If(Tlo = JK_Funkcje_Graficzne._Tlo.T05, Color.AliceBlue, SystemColors.Control))}
            ' The TopDown flow stacks the icon, text and button in the order they are added below.
            Dim uklad As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(10)}
            ' Giving the button DialogResult.OK closes the modal form and makes ShowDialog return
            ' OK. Closing by the title bar returns Cancel instead.
            Dim ok As New Button With {.Text = If(Przycisk1 = "", "OK", Przycisk1), .DialogResult = DialogResult.OK}
            uklad.Controls.Add(New PictureBox With {.Image = ikonka.ToBitmap, .Size = ikonka.Size})
            ' A MaximumSize of 500 wide and 0 high wraps long text at 500 pixels while the height
            ' grows freely. For example, "Zapisano||Koniec" shows as two lines.
            uklad.Controls.Add(New Label With {.Name = "Tekst", .AutoSize = True, .MaximumSize = New Size(500, 0), .Text = Tekst.Replace("||", vbCrLf)})
            uklad.Controls.Add(ok)
            okno.Controls.Add(uklad)
            ' AcceptButton makes Enter press the button.
            okno.AcceptButton = ok
            Return okno.ShowDialog()
        End Using
    End Function
End Module
