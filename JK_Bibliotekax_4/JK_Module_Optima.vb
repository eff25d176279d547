''' <summary>Login to Optima and the documents created through its COM API.</summary>
Public Module JK_Module_Optima

    Public JK_OPT_Login As CDNBase.ILogin
    Public JK_OPT_Sesja As CDNBase.AdoSession

    ''' <summary>
    ''' Logs into Optima's company selected in Firma (its name as shown) for the modules Moduly, as
    ''' the operator and password of the settings unless given. Returns True when logged in;
    ''' otherwise tells the user why and returns False.
    ''' </summary>
    Public Function JK_CDN_Logowanie_OPT(Moduly As String, Firma As ToolStripComboBox, Aplikacja As CDNBase.Application, ByRef Login As CDNBase.ILogin,
                                         Optional Kod_Operatora As String = Nothing, Optional Haslo As String = Nothing,
                                         Optional Czy_Okno_Logowania As Boolean = False) As Boolean
        Try
            Login = Aplikacja.Login(If(Kod_Operatora, _Optima_Operator), If(Haslo, _Optima_Haslo), Firma.SelectedItem.Key, Moduly)
            Return True
        Catch ex As Exception
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Biale, JK_Funkcje_Graficzne._Ikona.Error, "Logowanie do Optimy",
                         "Nie udało się zalogować do firmy [" & Firma.Text & "]||" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>Adds to the document one position per position given.</summary>
    Public Sub JK_OPT_Dodaj_Pozycje_HA2(Sesja As CDNBase.AdoSession, Dokument As CDNHlmn.DokumentHaMag,
                                        Pozycje As List(Of JK_Struktury.Dokumenty_HA_Czynsze_Class.Dokument_HA_Czynsze_Class.Pozycja_HA_Czynsze))
        For Each poz In Pozycje
            Dim element As CDNHlmn.ElementHaMag = CType(Dokument.Elementy, CDNBase.IAdoCollection).AddNew()
            element.TwrID = poz.TwrID
            element.Ilosc = poz.Ilosc
            element.CenaT = poz.CenaT
            element.StawkaVAT = poz.StawkaVAT
            element.Flaga = poz.StawkaVAT_FLAGA
            element.Opis = poz.Opis
        Next
    End Sub

    Public Sub Wylogowanie()
        If JK_OPT_Login IsNot Nothing Then JK_OPT_Login.Logout()
        JK_OPT_Sesja = Nothing : JK_OPT_Login = Nothing
    End Sub
End Module
