' Stand-in for the ERP's CDNHeal COM library, not the ERP itself: contractors (cdn.Kontrahenci)
' and payment forms (cdn.FormyPlatnosci) of the company database.
Namespace Global.CDNHeal

    Public Class Kontrahenci
        Friend Sesja As CDNBase.AdoSession

        ''' <summary>The contractor that the filter (a WHERE on cdn.Kontrahenci) selects; throws when none does.</summary>
        Public Function Item(Filtr As String) As Kontrahent
            Dim wiersz = Sesja.Wiersz("Knt_KntID, Knt_PodmiotTyp, Knt_NipE", "cdn.Kontrahenci", Filtr)
            Return New Kontrahent With {.ID = wiersz(0), .PodmiotTyp = wiersz(1), .NipE = wiersz(2)}
        End Function

        Public Function AddNew() As Kontrahent
            Dim kontrahent As New Kontrahent
            Sesja.Obiekty.Add(kontrahent)
            Return kontrahent
        End Function
    End Class

    Public Class Kontrahent
        Implements CDNBase.IObiekt

        Public ID As Integer
        Public PodmiotTyp As Integer = 1
        Public Akronim As String
        Public Nazwa1 As String
        Public Nazwa2 As String
        Public Nazwa3 As String
        Public Nip As String
        Public NipKraj As String
        ''' <summary>The tax ID without separators, with its country prefix when it has one.</summary>
        Public NipE As String
        Public Adres As New Adres

        Sub Zapisz(Sesja As CDNBase.AdoSession) Implements CDNBase.IObiekt.Zapisz
            NipE = (NipKraj & Nip).Replace("-", "").Replace(" ", "")
            ID = Sesja.Zapisz("cdn.Kontrahenci", "Knt_KntID", ID,
                              {"Knt_PodmiotTyp", "Knt_Kod", "Knt_Nazwa1", "Knt_Nazwa2", "Knt_Nazwa3", "Knt_Nip", "Knt_NipKraj", "Knt_NipE", "Knt_KodPocztowy", "Knt_Miasto", "Knt_Ulica"},
                              {PodmiotTyp, Akronim, Nazwa1, Nazwa2, Nazwa3, Nip, NipKraj, NipE, Adres.KodPocztowy, Adres.Miasto, Adres.Ulica})
        End Sub
    End Class

    Public Class Adres
        Public KodPocztowy As String
        Public Miasto As String
        Public Ulica As String
    End Class

    Public Class FormyPlatnosci
        Friend Sesja As CDNBase.AdoSession

        Public Function Item(Filtr As String) As FormaPlatnosci
            Return New FormaPlatnosci With {.ID = Sesja.Wiersz("FPl_FPlID", "cdn.FormyPlatnosci", Filtr)(0)}
        End Function
    End Class

    Public Class FormaPlatnosci
        Public ID As Integer
    End Class

End Namespace
