Imports JK_Serwer_Licencji

''' <summary>
''' The licence: Ustal_Connection asks the maker's licence server for it. Without a licence the
''' program is the demo, which may create _Licencja_Limit_Pozycji_DEMO documents; a refusal leaves
''' it none.
''' </summary>
Public Module Module_JK_Licencja

    Public _Wymus_Pobranie_Licencji As Boolean = False
    Public _Czy_Wersja_Demo As Boolean = True
    Public _Licencja_WersjaNr As String = ""
    Public _Licencja_Ile_Pozycji_DEMO As Integer = 0
    Public _Licencja_Limit_Pozycji_DEMO As Integer = 0
    ''' <summary>Why there is no licence, as the server said.</summary>
    Public _Licencja_Komunikat As String = ""

    Public Sub Pobierz_Licencje(Moduly As String)
        Try
            _Licencja_WersjaNr = New Serwer_Licencji().Pobierz_Licencje(Moduly)
            _Czy_Wersja_Demo = False
        Catch ex As Exception
            _Czy_Wersja_Demo = True : _Licencja_Limit_Pozycji_DEMO = 0 : _Licencja_Komunikat = ex.Message
        End Try
    End Sub
End Module

Public Module JK_Komunikacja

    ''' <summary>
    ''' Called bare before a run: True lets it start; False, when the demo's limit is used up, after
    ''' telling the user why. With Czy_Po_Cichu, before each document: True when the limit is reached.
    ''' </summary>
    Public Function _Czy_Wersja_Ograniczona_Przekroczona(Optional Czy_Po_Cichu As Boolean = False) As Boolean
        Dim przekroczona = _Czy_Wersja_Demo AndAlso _Licencja_Ile_Pozycji_DEMO >= _Licencja_Limit_Pozycji_DEMO
        If Czy_Po_Cichu Then Return przekroczona
        If przekroczona Then
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Biale, JK_Funkcje_Graficzne._Ikona.Error, "Licencja",
                         "Wersja demonstracyjna: wykorzystano limit dokumentów (" & _Licencja_Limit_Pozycji_DEMO & ").||" & _Licencja_Komunikat)
        End If
        Return Not przekroczona
    End Function

    ''' <summary>Tells the licence server how many documents were created.</summary>
    Public Sub JK_Komunikacja_Zapisz_Zmiany_Licencja_Ile_Pozycji_DEMO(Rodzaj As Integer, Ile As Integer)
        Try
            Call New Serwer_Licencji().Zapisz_Ile_Pozycji_DEMO(Rodzaj, Ile)
        Catch ex As Exception
            Form_Status_Dodaj_Opis("#P " & ex.Message)
        End Try
    End Sub
End Module
