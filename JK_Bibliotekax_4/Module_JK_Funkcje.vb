Public Module Module_JK_Funkcje
    Private Const Klucz_Biblioteki As String = "JK_Bibliotekax_4"

    ''' <summary>Lets the window process its messages.</summary>
    Public Sub JK_DoEvents()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Encodes the text: each character XOR the key's ("" takes the library's own key), as Base64
    ''' of its UTF-8. Only the encoding direction is written here.
    ''' </summary>
    Public Function JK_Kr(Tekst As String, Koduj As Boolean, Klucz As String) As String
        If Klucz = "" Then Klucz = Klucz_Biblioteki
        Dim znaki = Tekst.Select(Function(znak, i) ChrW(AscW(znak) Xor AscW(Klucz(i Mod Klucz.Length)))).ToArray
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(znaki))
    End Function
End Module
