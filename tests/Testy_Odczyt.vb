''' <summary>
''' Checks what reading a workbook puts in the payer grid. A valid workbook gives one row per payer
''' with its net total, and a file that is not a workbook gives an empty grid and one error message.
''' Wiersze renders each row as its name and total.
''' </summary>
<Collection("Program")>
Public Class Testy_Odczyt

    Private Shared Function Wiersze(Okno As Form31) As String()
        ' The total is formatted with the current culture, so the expected comma decimals need a
        ' culture that uses a comma separator.
        Return Kontrolka(Of DataGridView)(Okno, "DGV_Pozycje").Rows.Cast(Of DataGridViewRow).Select(
            Function(w) CStr(w.Cells("Nazwa").Value) & " = " & CDec(w.Cells("RazemNetto").Value).ToString("0.00")).ToArray
    End Function

    <Fact>
    Public Sub Otworz_plik_pokazuje_jeden_wiersz_na_platnika_z_suma_netto()
        Dim okno = Uruchom_Z_Formatem()
        Wczytaj(okno, Skoroszyt)
        Assert.Equal({"Jan Kowalski = 120,50",
                      "Płatnik Nieznany = 315,00",
                      "Wspólnota Mieszkaniowa Lipowa 12 Spółka z ograniczoną odpowiedzialnością = 1234,50"}, Wiersze(okno))
        Dim dlugi = ___Dokumenty_HA_Czynsze_Class.Dokumenty_HA_Czynsze(2).Platnik
        ' The long name is split at a word boundary into two fields, while the grid shows it
        ' whole.
        Assert.Equal({"L002", "Wspólnota Mieszkaniowa Lipowa 12 Spółka z", "ograniczoną odpowiedzialnością"}, {dlugi.Kod, dlugi.Nazwa1, dlugi.Nazwa2})
        Assert.Equal(Kontrolka(Of DataGridView)(okno, "DGV_Pozycje").Columns.Cast(Of DataGridViewColumn).Where(Function(k) k.Visible).Select(Function(k) k.Name),
                     {"Zaznacz", "Nazwa", "Opis", "RazemNetto"})
    End Sub

    <Fact>
    Public Sub Plik_ktory_nie_jest_skoroszytem_daje_komunikat_i_pusta_liste()
        Dim okno = Uruchom_Z_Formatem()
        ' The valid workbook is read first so the grid has rows, which shows that the failed read
        ' clears them.
        Wczytaj(okno, Skoroszyt)
        Dim zly = IO.Path.GetTempFileName() & ".xlsm"
        IO.File.WriteAllText(zly, "to nie jest skoroszyt")
        Using New Komunikaty
            Wczytaj(okno, zly)
        End Using
        Assert.StartsWith("Błąd: ", Komunikaty.Teksty.Single)
        Assert.Empty(Wiersze(okno))
    End Sub
End Class
