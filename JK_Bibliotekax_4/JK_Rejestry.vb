''' <summary>
''' The program's values under HKEY_CURRENT_USER\Software\(product name).
''' </summary>
Public Module JK_Rejestry
    Friend Function Klucz() As Microsoft.Win32.RegistryKey
        Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & Application.ProductName)
    End Function

    Public Sub Rejestr_Zapisz(Nazwa As String, Wartosc As String, Wspolny As Boolean)
        Using k = Klucz()
            k.SetValue(Nazwa, Wartosc)
        End Using
    End Sub

    ''' <summary>The stored value, "" when there is none.</summary>
    Public Function Rejestr_Odczytaj(Nazwa As String, Wspolny As Boolean) As String
        Using k = Klucz()
            Return k.GetValue(Nazwa, "")
        End Using
    End Function
End Module

Public Module MyApp_Par_Dodatkowe
    ''' <summary>Registers a parameter: its default is written only when no value is stored yet.</summary>
    Public Sub AddNew(Nazwa As String, Domyslna As String)
        Using k = Klucz()
            If k.GetValue(Nazwa) Is Nothing Then k.SetValue(Nazwa, Domyslna)
        End Using
    End Sub
End Module
