' A form that imports charge documents from a chosen file type into a checkable grid, then creates
' a document for each checked row through the JK_Module_Optima session and CDN COM objects. The
' company selected in TSCB_Wielofirmowosc decides the database connection, the config keys and
' which file types ComboBox_TypPliku lists. The run goes: Load, then Wczytaj_PLIK fills the shared
' ___Dokumenty_HA_Czynsze_Class list, which the grid displays. Button_Zapisz_Click then logs in,
' maps the sixteen "Kod usługi …" settings to item IDs and writes the documents. The _load flag
' controls whether changing the file type selection is saved back to the config.
Imports System.Data.SqlClient
Imports JK_Bibliotekax_4.JKDGV_Class.Kolumny_Class.Kolumna_Class

''' <summary>
''' The constructor must finish without ending the process before Load runs, because Load depends on
''' the connection and status strip it sets up.
''' </summary>
Public Class Form31
    Inherits JK_Bibliotekax_4.Form_Pusta
    ''' <summary>
    ''' Holds the index of the chosen file type, as returned by Oddaj_Numer_Formatu. The combo
    ''' handler keeps it current, and Wczytaj_PLIK passes it to Dekodowanie_Dokumentu.
    ''' </summary>
    Public _Wybrany_Format As Integer = 0
    ''' <summary>
    ''' Created once by Ustaw_Grid. Every handler that refreshes the grid checks it for Nothing
    ''' first, because a combo selection change can fire before Load has built it.
    ''' </summary>
    Public JKDGV_Pozycje As JK_Bibliotekax_4.JKDGV_Class

    ''' <summary>
    ''' The order matters here: service parameters are registered, then license and connection setup
    ''' run, then the process may be ended, and only after that are the status strip button and the
    ''' company handler wired.
    ''' </summary>
    Public Sub New()
        MyBase.New
        InitializeComponent()
        ' Each call registers one service-mapping parameter in group "Mapowanie usług" with
        ' default "BRAK". Button_Zapisz_Click reads values back under exactly these key texts, so
        ' any key changed here, spelling included, must be changed identically there.
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Ogrzewanie", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Woda", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Monitoring", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Sprzątanie", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Śmieci", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Koszty utrzymania", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Koszty Wspólne Zryczałtowane", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Energia elektryczna", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Czynsz", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Marketing", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Miejce parkingowe", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Fundusz remontowy", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Internet", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi TV kablowa", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Klimatyzacja", "BRAK", "Mapowanie usług")
        JK_Bibliotekax_4.JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Kod usługi Koszty wezwań", "BRAK", "Mapowanie usług")
        ' This flag is set before Ustal_Connection is called with modules "KB;KP", so that call
        ' already sees it.
        JK_Bibliotekax_4.Module_JK_Licencja._Wymus_Pobranie_Licencji = True
        JK_Bibliotekax_4.Module_JK_Tabele.Ustal_Connection(Me, Modul:="KB;KP")
        ' If the base form's Tag compares equal to False after Ustal_Connection, End stops the
        ' whole application immediately, before the form is shown.
        If MyBase.Tag = False Then End
        SS_Dolny.Visible = True
        ' Adds an icon-only button to the bottom status strip. Its click runs Konfiguracja_Call.
        SS_Dolny.Items.Add("", My.Resources.Resources.KONFIGURACJA_16x16,
                           Sub() Konfiguracja_Call()
                          )
        ' The company handler is attached by hand at this point rather than with Handles, so it
        ' does not run for anything that happens earlier in the constructor.
        AddHandler TSCB_Wielofirmowosc.SelectedIndexChanged, AddressOf TSCB_WielofirmowoscSelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Load fixes the company first, then the file type selection, then builds the grid, because
    ''' both later steps read TSCB_Wielofirmowosc.SelectedItem.value.
    ''' </summary>
    Private Sub Form31_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        JK_Bibliotekax_4.Module_JK_Licencja._Czy_Wersja_Demo = JK_Bibliotekax_4.Module_JK_Licencja._Czy_Wersja_Demo
        JK_Bibliotekax_4.Module_JK_Licencja._Licencja_WersjaNr = JK_Bibliotekax_4.Module_JK_Licencja._Licencja_WersjaNr
        ' Runs before any code below reads TSCB_Wielofirmowosc.SelectedItem.value for the config.
        JK_Bibliotekax_4.JK_Wielofirmowosc_Module.JK_OPT_Wielofirmowosc(Me) 'Najpierw zapyaj o wielofirmowość
        Button_Zapisz.Enabled = False
        ' Clearing the selection fires ComboBox_TypPliku_SelectedIndexChanged with empty Text.
        ' Oddaj_Numer_Formatu("") falls to its default, so _Wybrany_Format becomes 0. Because
        ' _load is still True at this point, no config value is written.
        ComboBox_TypPliku.SelectedIndex = -1
        ' From here on _load is False, so the next selection change writes "Wybrany typ pliku"
        ' back to the config for this company.
        _load = False
        ' Restores the saved file type index for the selected company database, but only when at
        ' least one type is listed.
        If ComboBox_TypPliku.Items.Count > 0 Then ComboBox_TypPliku.SelectedIndex = JK_Bibliotekax_4.JK_CFG.JK_CFG_Odczytaj_Wartosc("Wybrany typ pliku", TSCB_Wielofirmowosc.SelectedItem.value)
        ' Builds JKDGV_Pozycje. Until this line it is Nothing.
        Ustaw_Grid()
        TSL_Status.Visible = True : TSL_Status.Text = ""
    End Sub

    ''' <summary>
    ''' Opens the configuration dialog modally for the selected company database. It then rebuilds
    ''' the file type list, so a format switched on or off in the dialog shows up without
    ''' restarting.
    ''' </summary>
    Public Sub Konfiguracja_Call()
        With New Form4
            ._Baza = TSCB_Wielofirmowosc.SelectedItem.value
            .ShowDialog(Me)
        End With
        ' Runs only after ShowDialog returns, so it reads whatever the dialog left in the config.
        Odczytaj_Dostepne_Formaty_Plikow(TSCB_Wielofirmowosc.SelectedItem.value)
    End Sub

    ''' <summary>
    ''' Rebuilds ComboBox_TypPliku from the "Ustawienia formatów" flag string stored for _Baza. A
    ''' format is listed only when the flag at its Oddaj_Numer_Formatu index is "1".
    ''' </summary>
    Private Sub Odczytaj_Dostepne_Formaty_Plikow(_Baza As String)
        ' A Form4 instance is created and told to load data for _Baza but is never shown; only
        ' Wczytaj_Dane runs on it.
        Dim Konfiguracja As New Form4 : Konfiguracja._Baza = _Baza : Konfiguracja.Wczytaj_Dane(_Baza)
        ' The config value is converted with ToString, so the Split below always works on text.
        Dim ustawieniaLista_Tekst As String = JK_Bibliotekax_4.JK_CFG.JK_CFG_Odczytaj_Wartosc("Ustawienia formatów", _Baza).ToString
        ' The setting is a "^"-separated list of flags indexed by Oddaj_Numer_Formatu, and "1"
        ' enables that format. For "1^0", entry 0 is "1", so RENTEREN_SUMA.xlsm is listed.
        Dim ustawieniaLista As String() = ustawieniaLista_Tekst.Split("^"c)
        ' Pads or cuts the array to 101 entries, indices 0 to 100. For "1^0", two entries exist
        ' and indices 2 to 100 start as Nothing. A string with more than 101 parts loses
        ' everything after index 100.
        ReDim Preserve ustawieniaLista(100)
        ' Turns each padded Nothing entry into "0", so a format index with no stored flag counts
        ' as switched off instead of failing the comparison below.
        For i As Integer = 0 To ustawieniaLista.Length - 1 : If IsNothing(ustawieniaLista(i)) Then ustawieniaLista(i) = "0"
        Next i

        ' Items are cleared before the check. If every flag is off, the combo stays empty, and
        ' Load and the company handler then skip restoring an index.
        ComboBox_TypPliku.Items.Clear()
        Try
            ' The index comes from Oddaj_Numer_Formatu, which returns 0 for "RENTEREN_SUMA.xlsm".
            ' So this tests ustawieniaLista(0), which is always within the 101 padded entries.
            If ustawieniaLista(Oddaj_Numer_Formatu("RENTEREN_SUMA.xlsm")) = "1" Then ComboBox_TypPliku.Items.Add("RENTEREN_SUMA.xlsm")
            oo()
        Catch ex As Exception : oo()
        End Try
    End Sub

    ''' <summary>
    ''' Binds JKDGV_Pozycje to the document list and sets which columns are shown. Of the totals,
    ''' only RazemNetto is visible.
    ''' </summary>
    Private Sub Ustaw_Grid()
        ' The same Kolumny instance is handed to the grid helper below and then changed column by
        ' column. Both refer to one column set.
        Dim Kolumny As New JK_Bibliotekax_4.JKDGV_Class.Kolumny_Class
        ' The arguments in order are: the grid, its column set, the edit checkbox, the filter and
        ' clear-filter buttons, the search text box, a new checkbox named CheckBox_AutoSzukanie
        ' that starts checked, and the refresh button. The remaining optional arguments are
        ' skipped up to the last one, which is the document list shown in the grid.
        JKDGV_Pozycje = New JK_Bibliotekax_4.JKDGV_Class(DGV_Pozycje,
                                             Kolumny,
                                             CheckBox_EditOnGrid,
                                             Button_Towary_Filtruj,
                                             Button_Towary_FiltrujKasuj,
                                             TextBox2,
                                             New CheckBox With {.Name = "CheckBox_AutoSzukanie",
                                                                .Checked = True},
                                             Button_Odswiez,
                                             , , , , , , , , , , , , , ,
                                             ___Dokumenty_HA_Czynsze_Class.Dokumenty_HA_Czynsze
                                            )

        '-------------------- USTAW KOLUMNY TABELI
        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje, "Nazwa", , , False, , , , , , ,
                                        SQL_DataColumn_Typ_Danych_Enum.Tekst
                                       )

        ' As with "Nazwa", the positional False and the text data type are set for "Opis". Other
        ' arguments keep their defaults.
        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje, "Opis", , , False, , , , , , ,
                                        SQL_DataColumn_Typ_Danych_Enum.Tekst
                                       )

        ' The three preview columns for buyer, recipient and seller are hidden. The dates,
        ' currency and duplicate totals follow the same way.
        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Nabywca_Podglad",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Odbiorca_Podglad",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Sprzedawca_Podglad",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Data_Wystawienia",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Data_Operacji",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Data_Dokumentu",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Waluta",
                                        Widoczna:=False
                                       )

        ' Both the _Z_Pozycji_WWD and the _Z_Pozycji families of net, VAT and gross totals are
        ' hidden.
        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="RazemNetto_Z_Pozycji_WWD",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="RazemVAT_Z_Pozycji_WWD",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="RazemBrutto_Z_Pozycji_WWD",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="RazemNetto_Z_Pozycji",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="RazemVAT_Z_Pozycji",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="RazemBrutto_Z_Pozycji",
                                        Widoczna:=False
                                       )

        ' RazemNetto is the value Button_Zapisz_Click tests to skip zero documents, so the user
        ' sees the same figure that decides whether a document is created.
        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="RazemNetto",
                                        Widoczna:=True
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="RazemVAT",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="RazemBrutto",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="NumerPelny",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Termin",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Atrybuty",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Pokaz_Pozycje_Jako_Kolumne",
                                        Widoczna:=False
                                       )

        Kolumny.Zmien_Parametry_Kolumny(DGV_Pozycje,
                                        NazwaKolumny:="Pokaz_Pozycje_Jako_Kolumne_Z_Atrybutami",
                                        Widoczna:=False
                                       )


        '-------------------- USTAW PARAMETRY TABELI
        JKDGV_Pozycje.Ukryj_Menu_Tylko_Odczyt_Danych()
        ' No line in this class sets Button_Zapisz.Enabled to True; every line that touches it
        ' sets False. The button is handed to the grid helper here.
        JKDGV_Pozycje.Dodaj_Control_Do_EnabledAfterCheck(Button_Zapisz)
        ' Fills the grid once, then hides the totals row.
        JKDGV_Pozycje.Odswiez_DGV(True) : JKDGV_Pozycje.WierszSumowania_Ukryj()

    End Sub

    ''' <summary>
    ''' The import runs on the checked grid rows. It logs in, resolves each configured service code
    ''' to an item ID once, then creates one header document per checked row with a nonzero
    ''' RazemNetto, keeps only lines that have a positive CenaT and a mapped service, saves, and
    ''' counts the saved documents for the license report.
    ''' </summary>
    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click
        ' The form status error flag is reset before anything is written for this run.
        Module_Form_Status.Form_Status_Status_Blad = False
        ' The whole import is nested inside this check and runs only when
        ' _Czy_Wersja_Ograniczona_Przekroczona() returns True. If it returns False, nothing below
        ' happens.
        If JK_Bibliotekax_4.JK_Komunikacja._Czy_Wersja_Ograniczona_Przekroczona() Then
            JK_Bibliotekax_4.Module_JK_Licencja._Czy_Wersja_Demo = JK_Bibliotekax_4.Module_JK_Licencja._Czy_Wersja_Demo

            ' Logs in with modules "KB;FA" for the company selected in TSCB_Wielofirmowosc, using
            ' a fresh CDNBase.Application and the shared JK_OPT_Login. The result decides both the
            ' import and the logout at the end.
            Dim re = JK_Bibliotekax_4.JK_Module_Optima.JK_CDN_Logowanie_OPT("KB;FA", TSCB_Wielofirmowosc, New CDNBase.Application, JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Login, , , False)
            If re = True Then
                ' Creates the first session. Every later object is created from JK_OPT_Sesja,
                ' which is replaced after each document.
                JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Sesja = JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Login.CreateSession

                ' The item collection is created once from the first session and used only for the
                ' code lookups that follow, all before any document is written.
                Dim ServiceCodes_serv As CDNTwrb1.Towary = JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Sesja.CreateObject("CDN.Towary")

                ' Each of the sixteen blocks reads its mapping, trims and upper-cases it, and
                ' keeps the item's ID as text. "BRAK", an empty value, or a code the collection
                ' cannot find all become -1, and a "#P" status line is added in the last case. For
                ' example, " ab01 " becomes "AB01" before the lookup.
                Dim item_Ogrzewanie As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Ogrzewanie").ToString.Trim.ToUpper
                ' "BRAK" is compared after ToUpper, so "brak" in the settings also counts as
                ' unmapped.
                If item_Ogrzewanie <> "BRAK" AndAlso item_Ogrzewanie <> "" Then
                    Try
                        ' The code is embedded in a Twr_Kod filter with each single quote doubled,
                        ' so O'X is looked up as 'O''X'. If the lookup throws, the Catch logs it
                        ' and sets the mapping to -1.
                        item_Ogrzewanie = ServiceCodes_serv(" Twr_Kod = '" & item_Ogrzewanie.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Ogrzewanie & "] w Optimie! Pozycja NIE będzie importowana!") : item_Ogrzewanie = -1 : End Try
                Else
                    ' Unmapped services get -1. Lines for that service are dropped later by the
                    ' TwrID <= -1 test.
                    item_Ogrzewanie = -1
                End If

                Dim item_Woda As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Woda").ToString.Trim.ToUpper
                If item_Woda <> "BRAK" AndAlso item_Woda <> "" Then
                    Try
                        item_Woda = ServiceCodes_serv(" Twr_Kod = '" & item_Woda.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Woda & "] w Optimie! Pozycja NIE będzie importowana!") : item_Woda = -1 : End Try
                Else
                    item_Woda = -1
                End If

                Dim item_Monitoring As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Monitoring").ToString.Trim.ToUpper
                If item_Monitoring <> "BRAK" AndAlso item_Monitoring <> "" Then
                    Try
                        item_Monitoring = ServiceCodes_serv(" Twr_Kod = '" & item_Monitoring.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Monitoring & "] w Optimie! Pozycja NIE będzie importowana!") : item_Monitoring = -1 : End Try
                Else
                    item_Monitoring = -1
                End If

                Dim item_Sprzątanie As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Sprzątanie").ToString.Trim.ToUpper
                If item_Sprzątanie <> "BRAK" AndAlso item_Sprzątanie <> "" Then
                    Try
                        item_Sprzątanie = ServiceCodes_serv(" Twr_Kod = '" & item_Sprzątanie.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Sprzątanie & "] w Optimie! Pozycja NIE będzie importowana!") : item_Sprzątanie = -1 : End Try
                Else
                    item_Sprzątanie = -1
                End If

                Dim item_Śmieci As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Śmieci").ToString.Trim.ToUpper
                If item_Śmieci <> "BRAK" AndAlso item_Śmieci <> "" Then
                    Try
                        item_Śmieci = ServiceCodes_serv(" Twr_Kod = '" & item_Śmieci.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Śmieci & "] w Optimie! Pozycja NIE będzie importowana!") : item_Śmieci = -1 : End Try
                Else
                    item_Śmieci = -1
                End If

                ' The registry key is "Kod usługi Koszty utrzymania", while the line kind it feeds
                ' is Koszty_utrzymania_przedmiotu_najmu.
                Dim item_Koszty_utrzymania_przedmiotu_najmu As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Koszty utrzymania").ToString.Trim.ToUpper
                If item_Koszty_utrzymania_przedmiotu_najmu <> "BRAK" AndAlso item_Koszty_utrzymania_przedmiotu_najmu <> "" Then
                    Try
                        item_Koszty_utrzymania_przedmiotu_najmu = ServiceCodes_serv(" Twr_Kod = '" & item_Koszty_utrzymania_przedmiotu_najmu.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Koszty_utrzymania_przedmiotu_najmu & "] w Optimie! Pozycja NIE będzie importowana!") : item_Koszty_utrzymania_przedmiotu_najmu = -1 : End Try
                Else
                    item_Koszty_utrzymania_przedmiotu_najmu = -1
                End If

                Dim item_Koszty_Wspólne_Zryczałtowane As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Koszty Wspólne Zryczałtowane").ToString.Trim.ToUpper
                If item_Koszty_Wspólne_Zryczałtowane <> "BRAK" AndAlso item_Koszty_Wspólne_Zryczałtowane <> "" Then
                    Try
                        item_Koszty_Wspólne_Zryczałtowane = ServiceCodes_serv(" Twr_Kod = '" & item_Koszty_Wspólne_Zryczałtowane.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Koszty_Wspólne_Zryczałtowane & "] w Optimie! Pozycja NIE będzie importowana!") : item_Koszty_Wspólne_Zryczałtowane = -1 : End Try
                Else
                    item_Koszty_Wspólne_Zryczałtowane = -1
                End If

                Dim item_Internet As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Internet").ToString.Trim.ToUpper
                If item_Internet <> "BRAK" AndAlso item_Internet <> "" Then
                    Try
                        item_Internet = ServiceCodes_serv(" Twr_Kod = '" & item_Internet.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Internet & "] w Optimie! Pozycja NIE będzie importowana!") : item_Internet = -1 : End Try
                Else
                    item_Internet = -1
                End If

                Dim item_Energia_Elektryczna As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Energia elektryczna").ToString.Trim.ToUpper
                If item_Energia_Elektryczna <> "BRAK" AndAlso item_Energia_Elektryczna <> "" Then
                    Try
                        item_Energia_Elektryczna = ServiceCodes_serv(" Twr_Kod = '" & item_Energia_Elektryczna.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Energia_Elektryczna & "] w Optimie! Pozycja NIE będzie importowana!") : item_Energia_Elektryczna = -1 : End Try
                Else
                    item_Energia_Elektryczna = -1
                End If

                Dim item_Czynsz As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Czynsz").ToString.Trim.ToUpper
                If item_Czynsz <> "BRAK" AndAlso item_Czynsz <> "" Then
                    Try
                        item_Czynsz = ServiceCodes_serv(" Twr_Kod = '" & item_Czynsz.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Czynsz & "] w Optimie! Pozycja NIE będzie importowana!") : item_Czynsz = -1 : End Try
                Else
                    item_Czynsz = -1
                End If

                Dim item_Marketing As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Marketing").ToString.Trim.ToUpper
                If item_Marketing <> "BRAK" AndAlso item_Marketing <> "" Then
                    Try
                        item_Marketing = ServiceCodes_serv(" Twr_Kod = '" & item_Marketing.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Marketing & "] w Optimie! Pozycja NIE będzie importowana!") : item_Marketing = -1 : End Try
                Else
                    item_Marketing = -1
                End If

                Dim item_TV_kablowa As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi TV kablowa").ToString.Trim.ToUpper
                If item_TV_kablowa <> "BRAK" AndAlso item_TV_kablowa <> "" Then
                    Try
                        item_TV_kablowa = ServiceCodes_serv(" Twr_Kod = '" & item_TV_kablowa.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_TV_kablowa & "] w Optimie! Pozycja NIE będzie importowana!") : item_TV_kablowa = -1 : End Try
                Else
                    item_TV_kablowa = -1
                End If

                ' The key text "Kod usługi Miejce parkingowe" must match the AddNew call in the
                ' constructor character for character.
                Dim item_Miejsce_parkingowe As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Miejce parkingowe").ToString.Trim.ToUpper
                If item_Miejsce_parkingowe <> "BRAK" AndAlso item_Miejsce_parkingowe <> "" Then
                    Try
                        item_Miejsce_parkingowe = ServiceCodes_serv(" Twr_Kod = '" & item_Miejsce_parkingowe.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Miejsce_parkingowe & "] w Optimie! Pozycja NIE będzie importowana!") : item_Miejsce_parkingowe = -1 : End Try
                Else
                    item_Miejsce_parkingowe = -1
                End If

                Dim item_Fundusz_remontowy As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Fundusz remontowy").ToString.Trim.ToUpper
                If item_Fundusz_remontowy <> "BRAK" AndAlso item_Fundusz_remontowy <> "" Then
                    Try
                        item_Fundusz_remontowy = ServiceCodes_serv(" Twr_Kod = '" & item_Fundusz_remontowy.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Fundusz_remontowy & "] w Optimie! Pozycja NIE będzie importowana!") : item_Fundusz_remontowy = -1 : End Try
                Else
                    item_Fundusz_remontowy = -1
                End If

                Dim item_Klimatyzacja As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Klimatyzacja").ToString.Trim.ToUpper
                If item_Klimatyzacja <> "BRAK" AndAlso item_Klimatyzacja <> "" Then
                    Try
                        item_Klimatyzacja = ServiceCodes_serv(" Twr_Kod = '" & item_Klimatyzacja.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Klimatyzacja & "] w Optimie! Pozycja NIE będzie importowana!") : item_Klimatyzacja = -1 : End Try
                Else
                    item_Klimatyzacja = -1
                End If

                Dim item_Koszty_wezwan As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kod usługi Koszty wezwań").ToString.Trim.ToUpper
                If item_Koszty_wezwan <> "BRAK" AndAlso item_Koszty_wezwan <> "" Then
                    Try
                        item_Koszty_wezwan = ServiceCodes_serv(" Twr_Kod = '" & item_Koszty_wezwan.Replace("'", "''") & "' ").ID
                    Catch ex As Exception : JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Brak definicji usługi [" & item_Koszty_wezwan & "] w Optimie! Pozycja NIE będzie importowana!") : item_Koszty_wezwan = -1 : End Try
                Else
                    item_Koszty_wezwan = -1
                End If

                ' Only checked rows are imported. Each value carries the GUID used to find that
                ' row's document in the loaded list.
                Dim zaznaczone As Dictionary(Of Integer, JK_Bibliotekax_4.JKDGV_Class.JK_Dictionary_DataGridViewRow.DataGridViewRow_DataRow_Class) = JKDGV_Pozycje.GetChecked_Dictionary()
                ' Counts documents actually saved, which is not the same as documents processed.
                ' Only this count is reported to the license service after the loop.
                Dim ile_Dokumentow_Zaksiegowane As Integer = 0

                ' Each document has its own Try, so a failure logs an error, opens a new session
                ' and moves on to the next checked row.
                For Each item In zaznaczone
                    ' This check runs again before every document. Once it returns True, the
                    ' remaining checked rows are not processed.
                    If JK_Bibliotekax_4.JK_Komunikacja._Czy_Wersja_Ograniczona_Przekroczona(True) Then Exit For
                    '------------------------------------------------------------------------------------------------------------------------
                    ___Dokument_HA_Czynsze_Class = ___Dokumenty_HA_Czynsze_Class.Oddaj_Dokument_By_GUID(item.Value.Column_Guid_Value)
                    Try
                        ' Only a RazemNetto of exactly zero is skipped. Negative totals still go
                        ' on to document creation.
                        If ___Dokument_HA_Czynsze_Class.RazemNetto <> 0D Then 'nie zakładaj dokumentów na zero 
#Region "Tworzenie dokumentu nagłówka"
                            ' Adds a status line naming the payer's code and name before the
                            ' document is built.
                            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Zakładam dokument: [" & ___Dokument_HA_Czynsze_Class.Platnik.Kod & "] " & ___Dokument_HA_Czynsze_Class.Platnik.Nazwa)
                            Dim DokumentNagl As CDNHlmn.DokumentyHaMag

                            ' Comes from the current session, which is new for every document
                            ' after the first.
                            DokumentNagl = JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Sesja.CreateObject("CDN.DokumentyHaMag")

                            ' AddNew is reached through the IAdoCollection interface and its
                            ' result is cast back to DokumentHaMag, so the header can be filled
                            ' with typed properties.
                            Dim ZmaDok_Dodaj As CDNHlmn.DokumentHaMag = CType(CType(DokumentNagl, CDNBase.IAdoCollection).AddNew(), CDNHlmn.DokumentHaMag)
                            'zakładam dokumnet nagłówka
                            'definiujemy typ dokumentu, na jakiej podstawie  należy go dodać
                            ZmaDok_Dodaj.Rodzaj = 302000
                            ' Rodzaj and TypDokumentu are fixed to these numbers for every
                            ' document this form creates.
                            ZmaDok_Dodaj.TypDokumentu = 302
                            ZmaDok_Dodaj.DataDok = Now
                            ZmaDok_Dodaj.DataSprzedazy = Now
                            ZmaDok_Dodaj.DataWys = Now

                            ' The payer is found by Knt_Kod with quotes doubled, the same way as
                            ' the item codes. If no contractor matches, the resulting exception
                            ' goes to this document's Catch.
                            Dim Knt As CDNHeal.Kontrahent = JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item((" Knt_Kod = '" & ___Dokument_HA_Czynsze_Class.Platnik.Kod.Replace("'", "''") & "' "))
                            ' PodID takes the contractor's ID through IKontrahent, and Podmiot
                            ' takes the same object through IPodmiot.
                            ZmaDok_Dodaj.PodID = CType(Knt, CDNHeal.IKontrahent).ID
                            ZmaDok_Dodaj.Podmiot = CType(Knt, CDNHeal.IPodmiot)

#End Region
#Region "Tworzenie pozycji dokumnetu"
                            ' Lines are visited from last to first. If Remove_By_GUID takes a line
                            ' out of Pozycje, counting down keeps the indices still to be visited
                            ' pointing at the same lines.
                            For tmp As Integer = ___Dokument_HA_Czynsze_Class.Pozycje.Count - 1 To 0 Step -1
                                ' Pozycja_ is changed below and then stored back at index tmp.
                                Dim Pozycja_ As JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze = ___Dokument_HA_Czynsze_Class.Pozycje(tmp)

                                ' A line with a zero or negative CenaT is dropped before any
                                ' service mapping is tried.
                                If Pozycja_.CenaT <= 0 Then
                                    ___Dokument_HA_Czynsze_Class.Remove_By_GUID(Pozycja_.GUID)
                                Else
                                    '-----------------------------------
                                    Select Case Pozycja_.RodzajCzynszu
                                        ' Each rent kind takes the ID resolved for its service
                                        ' code before the loop, so the registry and item lookups
                                        ' happen once per run, not once per line.
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Ogrzewanie
                                            Pozycja_.TwrID = item_Ogrzewanie
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Woda
                                            Pozycja_.TwrID = item_Woda
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Monitoring
                                            Pozycja_.TwrID = item_Monitoring
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Sprzątanie
                                            Pozycja_.TwrID = item_Sprzątanie
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Śmieci
                                            Pozycja_.TwrID = item_Śmieci
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Koszty_utrzymania_przedmiotu_najmu
                                            Pozycja_.TwrID = item_Koszty_utrzymania_przedmiotu_najmu
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Koszty_Wspólne_Zryczałtowane
                                            Pozycja_.TwrID = item_Koszty_Wspólne_Zryczałtowane
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Energia_Elektryczna
                                            Pozycja_.TwrID = item_Energia_Elektryczna
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Czynsz
                                            Pozycja_.TwrID = item_Czynsz
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Marketing
                                            Pozycja_.TwrID = item_Marketing
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Miejce_parkingowe
                                            Pozycja_.TwrID = item_Miejsce_parkingowe
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Fundusz_remontowy
                                            Pozycja_.TwrID = item_Fundusz_remontowy
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Internet
                                            Pozycja_.TwrID = item_Internet
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.TV_kablowa
                                            Pozycja_.TwrID = item_TV_kablowa
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Klimatyzacja
                                            Pozycja_.TwrID = item_Klimatyzacja
                                        Case JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze_RodzajCzynszu.Koszty_wezwan
                                            Pozycja_.TwrID = item_Koszty_wezwan
                                        Case Else : oo()
                                    End Select

                                    If Pozycja_.Okres_rozliczeniowy.Trim <> "" Then Pozycja_.Opis = "okres rozliczeniowy:" + Pozycja_.Okres_rozliczeniowy
                                    ' An unmapped or not-found service, which carries -1, drops
                                    ' the line here. Its document is still created if any other
                                    ' line remains.
                                    If Pozycja_.TwrID <= -1 Then
                                        ___Dokument_HA_Czynsze_Class.Remove_By_GUID(Pozycja_.GUID)
                                    Else
                                        ' The changed Pozycja_ is written back to its slot. If
                                        ' Pozycja_HA_Czynsze is a value type, TwrID and Opis would
                                        ' otherwise stay only in the local copy.
                                        ___Dokument_HA_Czynsze_Class.Pozycje(tmp) = Pozycja_
                                    End If
                                End If
                            Next
#End Region
                            'Wstawiam pozycje do dokumentu
                            If ___Dokument_HA_Czynsze_Class.Pozycje.Count > 0 Then
                                ' The remaining lines are added to the new header, and then the
                                ' session is saved.
                                JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Dodaj_Pozycje_HA2(JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Sesja, ZmaDok_Dodaj, ___Dokument_HA_Czynsze_Class.Pozycje)
                                ' Only a saved document increases ile_Dokumentow_Zaksiegowane.
                                JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Sesja.Save() : ile_Dokumentow_Zaksiegowane += 1
                            Else
                                ' Reached when every line was dropped for a non-positive price or
                                ' a missing mapping. No header is saved, yet the demo counter
                                ' below is still increased.
                                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P Z powodu braku zdefiniowanych kodów w konfiguracji pomijam dokument: [" & ___Dokument_HA_Czynsze_Class.Platnik.Kod & "] " & ___Dokument_HA_Czynsze_Class.Platnik.Nazwa)
                            End If

                            '===========odejmowanie DEMO
                            JK_Bibliotekax_4.Module_JK_Licencja._Licencja_Ile_Pozycji_DEMO += 1
                            '============

                            JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Sesja = JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Login.CreateSession
                            ' The line above opens a new session after every nonzero document,
                            ' saved or skipped (the Catch below does it after a failed one), so the
                            ' next document does not share the previous one's session objects.
                            JK_Bibliotekax_4.JK_Reduktor_Pamieci.JK_Redukuj_Pamiec()
                        End If
                    Catch ex As Exception
                        ' The error is reported with a white background and an error icon, and
                        ' includes the exception.
                        JK_Bibliotekax_4.JK_Module1._Bledy_Obsluga_Komunikatow_Catch("#CBłąd zakładania dokumentu", ex,
                                                                                     JK_Bibliotekax_4.JK_Funkcje_Graficzne._Tlo.Biale, JK_Bibliotekax_4.JK_Funkcje_Graficzne._Ikona.Error
                                                                                    )
                        ' A failed document also gets a new session, so its unsaved objects are
                        ' not carried into the next checked row.
                        JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Sesja = JK_Bibliotekax_4.JK_Module_Optima.JK_OPT_Login.CreateSession
                    End Try
                Next
                ' The license service is told the number of saved documents only when at least one
                ' was saved.
                If ile_Dokumentow_Zaksiegowane > 0 Then JK_Bibliotekax_4.JK_Komunikacja.JK_Komunikacja_Zapisz_Zmiany_Licencja_Ile_Pozycji_DEMO(1, ile_Dokumentow_Zaksiegowane)
            End If
            ' Logs out whenever the login succeeded, including when the loop ended early because
            ' of the limit check.
            If re = True Then JK_Bibliotekax_4.JK_Module_Optima.Wylogowanie()
        End If
    End Sub

    ''' <summary>
    ''' Clears earlier status entries and the loaded list, reads a file of the selected type, then
    ''' shows the result in the grid.
    ''' </summary>
    Private Sub Button_Wczytaj_Click(sender As Object, e As EventArgs) Handles Button_Wczytaj.Click
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Kasuj_Poprzedne_Statusy()
        ' The list is cleared before reading, so if the read fails the grid shows no stale
        ' documents.
        ___Dokumenty_HA_Czynsze_Class = Nothing
        ' Wczytaj_PLIK itself returns without reading when the file dialog is cancelled.
        Wczytaj_PLIK()
        JK_Bibliotekax_4.JK_Reduktor_Pamieci.JK_Redukuj_Pamiec()

        ' JKDGV_Pozycje is Nothing until Ustaw_Grid has run in Load.
        If Not IsNothing(JKDGV_Pozycje) Then JKDGV_Pozycje.Odswiez_DGV(True, ___Dokumenty_HA_Czynsze_Class.Dokumenty_HA_Czynsze)
    End Sub

    ''' <summary>
    ''' Starts True and is switched to False in Load. While it is True, a file type selection change
    ''' does not write "Wybrany typ pliku", which stops programmatic restores from saving themselves
    ''' back.
    ''' </summary>
    Dim _load As Boolean = True

    ''' <summary>
    ''' Any change of file type discards loaded data and disables the import button, so documents
    ''' read as one type are never imported under another.
    ''' </summary>
    Private Sub ComboBox_TypPliku_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_TypPliku.SelectedIndexChanged
        Button_Zapisz.Text = "Rozpocznij import" : Button_Zapisz.Enabled = False
        ___Dokumenty_HA_Czynsze_Class = Nothing
        If Not IsNothing(JKDGV_Pozycje) Then JKDGV_Pozycje.Odswiez_DGV(True, ___Dokumenty_HA_Czynsze_Class.Dokumenty_HA_Czynsze)
        Button_Zapisz.Enabled = False
        ' Only user-driven changes after Load, while _load is False, are saved for the selected
        ' company.
        If Not _load Then
            JK_Bibliotekax_4.JK_CFG.JK_CFG_Zapisz("Wybrany typ pliku", ComboBox_TypPliku.SelectedIndex, TSCB_Wielofirmowosc.SelectedItem.value)
        End If
        ' An unknown or empty type name returns the default index 0.
        _Wybrany_Format = Oddaj_Numer_Formatu(ComboBox_TypPliku.Text)
    End Sub


    ''' <summary>
    ''' Switching company drops loaded data, reopens the shared database connection on that
    ''' company's database, rebuilds the shared command object, and reloads that company's file
    ''' types and saved selection.
    ''' </summary>
    Private Sub TSCB_WielofirmowoscSelectedIndexChanged(sender As Object, e As EventArgs)
        ___Dokumenty_HA_Czynsze_Class = Nothing
        If Not IsNothing(JKDGV_Pozycje) Then JKDGV_Pozycje.Odswiez_DGV(True, ___Dokumenty_HA_Czynsze_Class.Dokumenty_HA_Czynsze)

        ' For example, with server SRV, database FIRMA1 and integrated security, the result is
        ' "Data Source=SRV;Initial Catalog=FIRMA1;Integrated Security=True". Otherwise the user id
        ' and password are appended instead.
        Dim StringConnect As String = "Data Source=" + _Serwer + ";Initial Catalog=" + TSCB_Wielofirmowosc.SelectedItem.value + ";" + IIf(_Serwer_Integrated_Security, "Integrated Security=True", "user id=" & _Serwer_User & ";password=" & _Serwer_Haslo).ToString
        ' Any error from closing the previous connection is swallowed, so a connection that was
        ' never opened does not stop the switch.
        Try : JK_Bibliotekax_4.Module_JK_Tabele.Connection_Baza.Close() : Catch ex As Exception : End Try
        ' The shared Connection_Baza is replaced, so every module that uses it works against the
        ' newly selected database from here on.
        JK_Bibliotekax_4.Module_JK_Tabele.Connection_Baza = New SqlConnection(StringConnect)
        JK_Bibliotekax_4.Module_JK_Tabele.Connection_Baza.Open()
        ' The shared command is rebuilt on the new connection with a 15-second timeout and plain
        ' text commands.
        JK_Bibliotekax_4.Module_JK_Tabele.Tabela_WykonajPolecenie_Baza_Command = New SqlClient.SqlCommand
        JK_Bibliotekax_4.Module_JK_Tabele.Tabela_WykonajPolecenie_Baza_Command.Connection = JK_Bibliotekax_4.Module_JK_Tabele.Connection_Baza
        JK_Bibliotekax_4.Module_JK_Tabele.Tabela_WykonajPolecenie_Baza_Command.CommandTimeout = 15
        JK_Bibliotekax_4.Module_JK_Tabele.Tabela_WykonajPolecenie_Baza_Command.CommandType = CommandType.Text
        JK_Bibliotekax_4.Module_JK_Tabele.Tabeal_STAT()
        JK_Bibliotekax_4.Module_JK_Tabele.Tabeal_Komunikaty()
        ' The caller's _load value is saved so it can be restored at the end. During Load this
        ' handler may run while _load is still True.
        Dim temp_load As Boolean = _load
        ' Forcing True stops the index restore below from writing the config it has just read.
        _load = True
        Odczytaj_Dostepne_Formaty_Plikow(TSCB_Wielofirmowosc.SelectedItem.value)
        ' This is the same restore as in Load, for the newly selected company.
        If ComboBox_TypPliku.Items.Count > 0 Then ComboBox_TypPliku.SelectedIndex = JK_Bibliotekax_4.JK_CFG.JK_CFG_Odczytaj_Wartosc("Wybrany typ pliku", TSCB_Wielofirmowosc.SelectedItem.value)
        ' Restoring the saved value means later user changes are saved only if they would have
        ' been saved before this switch.
        _load = temp_load
    End Sub

    ''' <summary>
    ''' Asks for a file matching the selected type and, unless the dialog is cancelled, clears the
    ''' list and reads the file. Excel types go through INBAP_SUMA, other types are read as UTF-8
    ''' text. Dekodowanie_Dokumentu then runs on the shared list.
    ''' </summary>
    Public Sub Wczytaj_PLIK()
        Button_Zapisz.Text = "Rozpocznij import" : Button_Zapisz.Enabled = False
        ' XML is the default filter. Only the "RENTEREN_SUMA.xlsm" case switches to Excel.
        Dim _FilterKomunikat As String = "Plik XML|*.xml"
        Dim _FilterPliku As String = "*.xml"
        Dim _Wybor_Czy_EXCEL As Boolean = False

        ' The Excel case offers three filter pairs, xlsm, xlsx and xls, and pre-fills "*.xlsm".
        Select Case ComboBox_TypPliku.Text
            Case "RENTEREN_SUMA.xlsm"
                _Wybor_Czy_EXCEL = True
                _FilterKomunikat = "Excel xlsm|*.xlsm|Excel 2007|*.xlsx|Excel 97-2003|*.xls"
                _FilterPliku = "*.xlsm"
        End Select

        pOpenFileDialog.Filter = _FilterKomunikat
        pOpenFileDialog.FileName = _FilterPliku
        pOpenFileDialog.ShowDialog()
        Me.Refresh()
        ' After a cancel, FileName still equals the pattern, for example "*.xlsm", so nothing is
        ' loaded and the existing list stays as it is.
        If pOpenFileDialog.FileName <> _FilterPliku Then
            ' Application.DoEvents lets the status label and progress bar paint before the read
            ' blocks the UI thread.
            TSL_Status.Visible = True : TSL_Status.Text = "Wczytywanie danych..." : TS_ProgressBar.Visible = True : Application.DoEvents()
            Dim XMLfile_Sting As String = ""
            Try
                ' The list is cleared and the grid refreshed again inside the Try, so a failed
                ' read leaves an empty grid.
                ___Dokumenty_HA_Czynsze_Class = Nothing
                If Not IsNothing(JKDGV_Pozycje) Then JKDGV_Pozycje.Odswiez_DGV(True, ___Dokumenty_HA_Czynsze_Class.Dokumenty_HA_Czynsze)
                TSL_Status.Visible = True : TSL_Status.Text = "Wczytywanie danych..." : TS_ProgressBar.Visible = True : Application.DoEvents()

                ' The Excel branch never opens a StreamReader. Reading is handed entirely to
                ' INBAP_SUMA.
                If _Wybor_Czy_EXCEL Then
                    'jeżeli plik jest EXCEL-em
                    Select Case ComboBox_TypPliku.Text
                        ' INBAP_SUMA is called with an empty string and False. The chosen file
                        ' name is not passed to it here.
                        Case "RENTEREN_SUMA.xlsm" : INBAP_SUMA("", False)
                        Case Else
                            oo()
                    End Select
                Else
                    ' The whole file is read as UTF-8 into memory.
                    Dim sr As New IO.StreamReader(pOpenFileDialog.FileName, System.Text.Encoding.UTF8)
                    ' "&amp;" is replaced by a single space before decoding, so "A &amp; B"
                    ' becomes "A   B".
                    XMLfile_Sting = sr.ReadToEnd() : XMLfile_Sting = XMLfile_Sting.Replace("&amp;", " ") : sr.Close()

                    Select Case ComboBox_TypPliku.Text
                        Case Else : oo()
                    End Select
                End If
                ' Runs for both branches with the format index chosen in the combo. It is passed
                ' True for DGV_Pozycje_Visible.
                Dekodowanie_Dokumentu(___Dokumenty_HA_Czynsze_Class, _Wybrany_Format, True)

            Catch ex As Exception
                ' Any exception from reading or decoding ends up here. The status text and a
                ' message box both suggest the wrong file type and show ex.Message.
                TSL_Status.Text = "Błąd odczytu pliku. Może wybrany jest zły typ pliku?" : TS_ProgressBar.Visible = False
                JK_Bibliotekax_4.Module_Komunikat.JK_Komunikat(JK_Bibliotekax_4.JK_Funkcje_Graficzne._Tlo.Biale, JK_Bibliotekax_4.JK_Funkcje_Graficzne._Ikona.Error,
                                                               "", "Błąd odczytu pliku ||Może wybrany jest zły typ pliku? ||" & ex.Message)
                Button_Zapisz.Text = "Rozpocznij import"
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The _Wybrany_Format parameter hides the field of the same name inside this method.
    ''' </summary>
    Public Sub Dekodowanie_Dokumentu(_pDokumenty As JK_Bibliotekax_4.JK_Struktury.Dokumenty_HA_Czynsze_Class, _Wybrany_Format As Integer, DGV_Pozycje_Visible As Boolean)
        oo()
    End Sub

    ''' <summary>
    ''' Maps a file type name to its index in the "Ustawienia formatów" flag list. Only
    ''' "RENTEREN_SUMA.xlsm" is listed, and it maps to 0.
    ''' </summary>
    Public Function Oddaj_Numer_Formatu(pom As String) As Integer
        Dim _Wybrany_Format As Integer = 0
        ' Any other name, including "", matches no case and keeps the starting value 0.
        Select Case pom
            Case "RENTEREN_SUMA.xlsm" : _Wybrany_Format = 0

        End Select
        Return _Wybrany_Format
    End Function
End Class
