''' <summary>
''' Checks how ticking rows in the payer grid switches the import button on and off, which documents
''' the ticks select, and how the name filter hides rows. Zaznaczeni maps each ticked row's GUID
''' back to its document and returns that document's payer code.
''' </summary>
<Collection("Program")>
Public Class Testy_Lista

    Private Shared Function Zaznaczeni(Okno As Form31) As String()
        Return Okno.JKDGV_Pozycje.GetChecked_Dictionary.Values.Select(Function(w) ___Dokumenty_HA_Czynsze_Class.Oddaj_Dokument_By_GUID(w.Column_Guid_Value).Platnik.Kod).ToArray
    End Function

    <Fact>
    Public Sub Zaznaczenie_platnikow_wlacza_import_i_daje_ich_dokumenty()
        Dim okno = Uruchom_Z_Formatem()
        Wczytaj(okno, Skoroszyt)
        Dim dgv = Kontrolka(Of DataGridView)(okno, "DGV_Pozycje"), import = Kontrolka(Of Button)(okno, "Button_Zapisz")
        Assert.False(import.Enabled)
        Kliknij_Komorke(dgv, 0, 0) : Kliknij_Komorke(dgv, 0, 2)
        Assert.True(import.Enabled)
        Assert.Equal({"L001", "L002"}, Zaznaczeni(okno))
        Kliknij_Komorke(dgv, 0, 0) : Kliknij_Komorke(dgv, 0, 2)
        Assert.False(import.Enabled)
        ' A row is ticked before the workbook is read again, so the test can see that the reload
        ' clears the ticks.
        Kliknij_Komorke(dgv, 0, 1)
        Wczytaj(okno, Skoroszyt)
        Assert.Empty(Zaznaczeni(okno))
        Assert.False(import.Enabled)
    End Sub

    <Fact>
    Public Sub Filtr_zostawia_pasujacych_a_kasowanie_przywraca_wszystkich()
        Dim okno = Uruchom_Z_Formatem()
        Wczytaj(okno, Skoroszyt)
        Dim widoczne = Function() Kontrolka(Of DataGridView)(okno, "DGV_Pozycje").Rows.Cast(Of DataGridViewRow).Where(Function(w) w.Visible).Select(Function(w) CStr(w.Cells("Nazwa").Value)).ToArray
        ' The upper-case fragment matches Jan Kowalski, so the filter is expected to ignore case.
        Kontrolka(Of TextBox)(okno, "TextBox2").Text = "KOWAL"
        Assert.Equal({"Jan Kowalski"}, widoczne())
        Kontrolka(Of Button)(okno, "Button_Towary_FiltrujKasuj").PerformClick()
        Assert.Equal(3, widoczne().Length)
    End Sub
End Class
