Public Module JK_Module1

    ''' <summary>The application's extra parameters, registered by the program at its start.</summary>
    Public MyApp_Par_Dodatkowe As New Par_Dodatkowe_Class

    ''' <summary>Does nothing: the code calls it where a breakpoint may go.</summary>
    Public Sub oo()
    End Sub

    ''' <summary>Reports a caught exception in the status list and marks the run as failed.</summary>
    Public Sub _Bledy_Obsluga_Komunikatow_Catch(Opis As String, ex As Exception,
                                                Optional Tlo As JK_Funkcje_Graficzne._Tlo = JK_Funkcje_Graficzne._Tlo.Biale,
                                                Optional Ikona As JK_Funkcje_Graficzne._Ikona = JK_Funkcje_Graficzne._Ikona.Error)
        Form_Status_Dodaj_Opis(Opis & ": " & ex.Message)
        Form_Status_Status_Blad = True
    End Sub
End Module

''' <summary>Parameters by name, each with its default value and its group.</summary>
Public Class Par_Dodatkowe_Class

    ''' <summary>Name -> {default, group}.</summary>
    Public ReadOnly Lista As New Dictionary(Of String, String())

    Public Sub AddNew(Czy_Systemowy As Boolean, Nazwa As String, Domyslna As String, Grupa As String)
        Lista(Nazwa) = {Domyslna, Grupa}
    End Sub
End Class

Public Module JK_Reduktor_Pamieci

    ''' <summary>Frees what it can: a full garbage collection.</summary>
    Public Sub JK_Redukuj_Pamiec()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub
End Module

''' <summary>Progress window of the library; the program only creates it.</summary>
Public Class JK_Progress
End Class
