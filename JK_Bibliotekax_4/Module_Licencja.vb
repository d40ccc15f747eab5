''' <summary>
''' The licence state. No licence can be had here, so the programs run as DEMO.
''' </summary>
Public Module Module_Licencja
    Public _Czy_Wersja_Demo As Boolean = True
    Public _Licencja_Wersja As String = "DEMO"
    Public _Licencja_WersjaNr As Integer = 0
    Public _Wspolpraca_Z_Optima As Boolean
    Public _Sprawdzac_Wersje As Boolean
End Module
