Imports System.Data.SqlClient

<Collection("Program")>
Public Class Testy_Start

    <Fact>
    Public Sub Start_laczy_z_serwerem_wymienia_firmy_i_laczy_pierwsza()
        Dim okno = Uruchom()
        Assert.Equal({"Wspólnota Lipowa", "Wspólnota Klonowa"}, okno.TSCB_Wielofirmowosc.Items.Cast(Of KeyValuePair(Of String, String)).Select(Function(f) f.Key))
        Assert.Equal("Wspólnota Lipowa", okno.TSCB_Wielofirmowosc.Text)
        Assert.Equal("CDN_Lipowa", Module_JK_Tabele.Connection_Baza.Database)
        ' A zero count shows that the Komunikaty table exists and holds no messages after start.
        Assert.Equal(0L, Zapytanie("CDN_Lipowa", "SELECT COUNT(*) FROM Komunikaty"))
    End Sub

    <Fact>
    Public Sub Zmiana_firmy_laczy_z_jej_baza_i_zaklada_tabele()
        Dim okno = Uruchom()
        okno.TSCB_Wielofirmowosc.SelectedIndex = 1
        Assert.Equal("CDN_Klonowa", Module_JK_Tabele.Connection_Baza.Database)
        Assert.Equal(0L, Zapytanie("CDN_Klonowa", "SELECT COUNT(*) FROM STAT"))
    End Sub

    <Fact>
    Public Sub Brak_serwera_mowi_dlaczego_i_nie_laczy()
        Srodowisko.Serwer.Zatrzymaj()
        ' Pools are cleared so that no pooled connection from earlier tests can hide that the
        ' server is down.
        SqlConnection.ClearAllPools()
        Dim okno As New Form_Pusta
        Try
            Using New Komunikaty
                Module_JK_Tabele.Ustal_Connection(okno, "KB;KP")
            End Using
            ' Ustal_Connection is expected to report the failure through the form's Tag as well as
            ' through one message.
            Assert.False(CBool(okno.Tag))
            Assert.Contains("Nie można połączyć się z serwerem SQL", Komunikaty.Teksty.Single)
        Finally
            ' The server is restarted on the same port and the pools are cleared again, so later
            ' tests in the collection connect normally.
            Srodowisko.Serwer.Start(Srodowisko.Port)
            SqlConnection.ClearAllPools()
        End Try
    End Sub
End Class
