' Stand-in for the maker's licence server, which can't be had here. It refuses every request:
' the program stays the demo, and the demo has no documents left.
Namespace JK_Serwer_Licencji

    Public Class Serwer_Licencji

        ''' <summary>The licence's version number for the modules (";"-separated): always refused.</summary>
        Public Function Pobierz_Licencje(Moduly As String) As String
            Throw New UnauthorizedAccessException("Serwer licencji odmówił licencji dla modułów " & Moduly & ".")
        End Function

        ''' <summary>Records the documents that the demo used: always refused.</summary>
        Public Sub Zapisz_Ile_Pozycji_DEMO(Rodzaj As Integer, Ile As Integer)
            Throw New UnauthorizedAccessException("Serwer licencji odmówił zapisu liczby dokumentów.")
        End Sub
    End Class
End Namespace
