''' <summary>The login to the ERP and the work done there through its API.</summary>
Public Module JK_Module_Optima
    Public JK_OPT_Login As CDNBase.Login
    Public JK_OPT_Sesja As CDNBase.AdoSession

    ''' <summary>
    ''' Logs in to the company whose database follows the ';' of the list's text: True, or a message
    ''' and False.
    ''' </summary>
    Public Function JK_CDN_Logowanie_OPT(Moduly As String, Lista As ComboBox, Aplikacja As CDNBase.Application, ByRef Login As CDNBase.Login,
                                         Pokaz_Okno As Boolean, Forma As Form, Wymus As Boolean) As Boolean
        Try
            Login = Aplikacja.Login(_Serwer_User, _Serwer_Haslo, Lista.Text.Split(";")(1))
            Return True
        Catch ex As Exception
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Wykrzyknik, "Błąd logowania", ex.Message, "", JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
            Return False
        End Try
    End Function

    Public Sub Wylogowanie(Aplikacja As CDNBase.Application, Zamknij As Boolean)
        JK_OPT_Sesja = Nothing
        JK_OPT_Login = Nothing
    End Sub

    ''' <summary>Creates the contractor from the Podmiot, saves it and returns it.</summary>
    Public Function JK_OPT_Dodaj_KNT(Login As CDNBase.Login, Sesja As CDNBase.AdoSession, Podmiot As JK_Struktury.Podmiot, Zapisz As Boolean, Nowa_Sesja As Boolean) As CDNHeal.Kontrahent
        If Nowa_Sesja Then Sesja = Login.CreateSession
        Dim kontrahent As CDNHeal.Kontrahent = Sesja.CreateObject("CDN.Kontrahenci").AddNew
        kontrahent.Akronim = Podmiot.Kod
        kontrahent.Nazwa1 = Podmiot.Nazwa1
        kontrahent.Nazwa2 = Podmiot.Nazwa2
        kontrahent.Nazwa3 = Podmiot.Nazwa3
        kontrahent.Nip = Podmiot.NIP
        kontrahent.NipKraj = Podmiot.NIP_Kraj
        kontrahent.Adres.KodPocztowy = Podmiot.Adres.KodPocztowy
        kontrahent.Adres.Miasto = Podmiot.Adres.Miasto
        kontrahent.Adres.Ulica = Podmiot.Adres.Ulica
        If Zapisz Then Sesja.Save()
        Return kontrahent
    End Function
End Module
