''' <summary>
''' Checks that the file formats offered in the type combo box follow what is saved in the Form4
''' configuration window, and that the chosen format is remembered for each company and after a
''' restart. Each test reopens the program through Uruchom and changes settings through
''' Konfiguracja, which drives the window while it is open. It then reads the combo box items back
''' through Formaty.
''' </summary>
<Collection("Program")>
Public Class Testy_Formaty

    Private Shared Function Formaty(Okno As Form31) As String()
        Return Kontrolka(Of ComboBox)(Okno, "ComboBox_TypPliku").Items.Cast(Of String).ToArray
    End Function

    <Fact>
    Public Sub Format_wlaczony_w_Form4_jest_na_liscie_a_wylaczony_znika()
        Dim okno = Uruchom()
        ' The stored format setting is removed between two starts, so the second start reads none
        ' and is expected to offer an empty list.
        Klucz_Programu("CFG\CDN_Lipowa").DeleteValue("Ustawienia formatów", False)
        okno = Uruchom()
        Assert.Empty(Formaty(okno))
        Konfiguracja(okno, Sub(o)
                               Kliknij_Komorke(Kontrolka(Of DataGridView)(o, "DGV"), 0, 0)
                               Kontrolka(Of Button)(o, "Button_Zapisz").PerformClick()
                           End Sub)
        Assert.Equal({"RENTEREN_SUMA.xlsm"}, Formaty(okno))
        Dim zaznaczony = False
        ' Closing with Button_Zamknij instead of saving must leave the list as it was, while
        ' zaznaczony confirms that the saved tick was loaded back into the grid.
        Konfiguracja(okno, Sub(o)
                               zaznaczony = CBool(Kontrolka(Of DataGridView)(o, "DGV").Rows(0).Cells(0).Value)
                               Kontrolka(Of Button)(o, "Button_UnCheckAll").PerformClick()
                               Kontrolka(Of Button)(o, "Button_Zamknij").PerformClick()
                           End Sub)
        Assert.True(zaznaczony)
        Assert.Equal({"RENTEREN_SUMA.xlsm"}, Formaty(okno))
        Konfiguracja(okno, Sub(o)
                               Kontrolka(Of Button)(o, "Button_UnCheckAll").PerformClick()
                               Kontrolka(Of Button)(o, "Button_Zapisz").PerformClick()
                           End Sub)
        Assert.Empty(Formaty(okno))
    End Sub

    <Fact>
    Public Sub Wybrany_format_wraca_po_zmianie_firmy_i_po_ponownym_starcie()
        Dim okno = Uruchom()
        Dim typ = Kontrolka(Of ComboBox)(okno, "ComboBox_TypPliku")
        ' Both companies get the format switched on and chosen, index 1 first. The restart below
        ' opens the first company, so it also finds a stored choice.
        For Each firma In {1, 0}
            okno.TSCB_Wielofirmowosc.SelectedIndex = firma
            Konfiguracja(okno, Sub(o)
                                   Kontrolka(Of Button)(o, "Button_CheckAll").PerformClick()
                                   Kontrolka(Of Button)(o, "Button_Zapisz").PerformClick()
                               End Sub)
            typ.SelectedIndex = 0
        Next
        okno.TSCB_Wielofirmowosc.SelectedIndex = 1
        Assert.Equal("RENTEREN_SUMA.xlsm", typ.Text)
        okno = Uruchom()
        Assert.Equal("RENTEREN_SUMA.xlsm", Kontrolka(Of ComboBox)(okno, "ComboBox_TypPliku").Text)
    End Sub
End Class
