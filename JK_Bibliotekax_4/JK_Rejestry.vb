Imports Microsoft.Win32

''' <summary>Values of the application's parameters, in the registry under the program's key.</summary>
Public Module JK_Rejestry

    ''' <summary>HKCU\Software\(program)[\Podklucz].</summary>
    Public Function Klucz_Programu(Optional Podklucz As String = "") As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\" & Application.ProductName & If(Podklucz = "", "", "\" & Podklucz))
    End Function

    ''' <summary>The saved value, else the default registered in MyApp_Par_Dodatkowe, else "".</summary>
    Public Function Rejestr_Odczytaj(Nazwa As String) As Object
        Dim par As String() = Nothing
        MyApp_Par_Dodatkowe.Lista.TryGetValue(Nazwa, par)
        Using klucz = Klucz_Programu()
            Return klucz.GetValue(Nazwa, If(par Is Nothing, "", par(0)))
        End Using
    End Function

    Public Sub Rejestr_Zapisz(Nazwa As String, Wartosc As String)
        Using klucz = Klucz_Programu()
            klucz.SetValue(Nazwa, Wartosc)
        End Using
    End Sub
End Module

''' <summary>The program's settings, one value per name and per database, under the program's key.</summary>
Public Module JK_CFG

    Public Sub JK_CFG_Zapisz(Nazwa As String, Wartosc As Object, Baza As String)
        Using klucz = Klucz_Bazy(Baza)
            klucz.SetValue(Nazwa, CStr(Wartosc))
        End Using
    End Sub

    ''' <summary>A name never saved reads as Domyslna.</summary>
    Public Function JK_CFG_Odczytaj_Wartosc(Nazwa As String, Baza As String, Optional Domyslna As Object = 0) As Object
        Using klucz = Klucz_Bazy(Baza)
            Return klucz.GetValue(Nazwa, Domyslna)
        End Using
    End Function

    Private Function Klucz_Bazy(Baza As String) As RegistryKey
        Return Klucz_Programu("CFG\" & Baza)
    End Function
End Module
