''' <summary>
''' Drives the import button against the company database and compares document counts before and
''' after. Przygotuj reads the workbook and ticks payer rows, and Dokumenty counts header rows in
''' CDN.TraNag. Statusy reads the status list, turning each item's colour into a text prefix. With
''' Module_JK_Licencja._Czy_Wersja_Demo left as it is, the import is refused, so the tests that
''' expect documents set it to False first.
''' </summary>
<Collection("Program")>
Public Class Testy_Import

    ''' <summary>The workbook read and the payers in Wiersze ticked, ready for "Rozpocznij import".</summary>
    Private Shared Function Przygotuj(ParamArray Wiersze As Integer()) As Form31
        Dim okno = Uruchom_Z_Formatem()
        Wczytaj(okno, Skoroszyt)
        For Each w In Wiersze
            Kliknij_Komorke(Kontrolka(Of DataGridView)(okno, "DGV_Pozycje"), 0, w)
        Next
        Return okno
    End Function

    Private Shared Function Dokumenty() As Long
        Return Zapytanie("CDN_Lipowa", "SELECT COUNT(*) FROM CDN.TraNag")
    End Function

    Private Shared Function Statusy() As String()
        ' Red items get the prefix #C and dark orange ones #P, so an assertion can tell an error
        ' from a warning by text alone.
        Return Form_Status_Lista.Items.Cast(Of ListViewItem).Select(Function(s) If(s.ForeColor = Color.Red, "#C", If(s.ForeColor = Color.DarkOrange, "#P", "")) & s.Text).ToArray
    End Function

    <Fact>
    Public Sub Bez_licencji_import_konczy_sie_komunikatem_i_nic_nie_zaklada()
        Dim okno = Przygotuj(0, 2)
        Dim przed = Dokumenty()
        Using New Komunikaty
            Kontrolka(Of Button)(okno, "Button_Zapisz").PerformClick()
        End Using
        Assert.StartsWith("Licencja: Wersja demonstracyjna", Komunikaty.Teksty.Single)
        Assert.Equal(przed, Dokumenty())
        Assert.Null(JK_Module_Optima.JK_OPT_Login)
    End Sub

    <Fact>
    Public Sub Import_zaklada_dokument_dla_kazdego_zaznaczonego_platnika()
        Dim okno = Przygotuj(0, 2)
        Rejestr_Zapisz("Kod usługi Czynsz", "czynsz")
        Rejestr_Zapisz("Kod usługi Woda", "NIE-MA")
        Module_JK_Licencja._Czy_Wersja_Demo = False
        Dim przed = Dokumenty()
        Kontrolka(Of Button)(okno, "Button_Zapisz").PerformClick()
        ' Woda maps to a code the database lacks, so only a warning is expected for that item, and
        ' both documents are still created.
        Assert.Contains("#PBrak definicji usługi [NIE-MA] w Optimie! Pozycja NIE będzie importowana!", Statusy)
        Assert.Equal(przed + 2, Dokumenty())
        ' Each element is listed as payer id and net price, in order. Payer 1's 20.5 and 100 add
        ' up to the 120,50 shown for the first row, and payer 2's 1234.5 matches the third row.
        Assert.Equal("1:20.5/1:100/2:1234.5", Zapytanie("CDN_Lipowa", "SELECT GROUP_CONCAT(p, '/') FROM (SELECT TrN_PodID || ':' || TrE_CenaT AS p " &
            "FROM CDN.TraElem JOIN CDN.TraNag ON TrN_TrNID = TrE_TrNID WHERE TrN_TrNID > " & przed & " ORDER BY TrN_PodID, TrE_CenaT)"))
        Assert.Null(JK_Module_Optima.JK_OPT_Login)
    End Sub

    <Fact>
    Public Sub Platnik_ktorego_Optima_nie_zna_daje_blad_a_import_idzie_dalej()
        Dim okno = Przygotuj(1, 2)
        Module_JK_Licencja._Czy_Wersja_Demo = False
        Dim przed = Dokumenty()
        Kontrolka(Of Button)(okno, "Button_Zapisz").PerformClick()
        ' Row 1 is the payer the database does not know, so exactly one red status is expected.
        ' Only row 2's document, for payer id 2, is created.
        Assert.StartsWith("#CBłąd zakładania dokumentu: ", Statusy.Single(Function(s) s.StartsWith("#C")))
        Assert.Equal(przed + 1, Dokumenty())
        Assert.Equal(2L, Zapytanie("CDN_Lipowa", "SELECT TrN_PodID FROM CDN.TraNag WHERE TrN_TrNID > " & przed))
    End Sub
End Class

''' <summary>
''' Checks that a service code edited and saved in the Form_Par_Dodatkowe grid ends up in the
''' registry, where the import reads it.
''' </summary>
<Collection("Program")>
Public Class Testy_Kody_Uslug

    <Fact>
    Public Sub Kod_zapisany_w_oknie_konfiguracji_czyta_import()
        Dim okno = Uruchom()
        Dim przed As String = Nothing
        Using New Gdy_Otwarte(Function(o) TypeOf o Is Form_Par_Dodatkowe,
                              Sub(o)
                                  Dim dgv = CType(o, Form_Par_Dodatkowe).DGV
                                  Dim wiersz = dgv.Rows.Cast(Of DataGridViewRow).Single(Function(w) CStr(w.Cells("Nazwa").Value) = "Kod usługi Monitoring")
                                  przed = wiersz.Cells("Wartosc").Value
                                  wiersz.Cells("Wartosc").Value = "MON-1"
                                  CType(o, Form_Par_Dodatkowe).Button_Zapisz.PerformClick()
                              End Sub)
            okno.TSMI_Konfiguracja.PerformClick()
        End Using
        Assert.Equal("BRAK", przed)
        Assert.Equal("MON-1", Rejestr_Odczytaj("Kod usługi Monitoring"))
    End Sub
End Class
