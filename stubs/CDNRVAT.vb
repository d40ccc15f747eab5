' Stand-in for the ERP's CDNRVAT COM library, not the ERP itself: entries of the additional
' register ("ewidencja dodatkowa") kept in the table cdn.EwidencjaDodatkowa.
Namespace Global.CDNRVAT

    Public Class EwidencjeDodatkowe
        Friend Sesja As CDNBase.AdoSession

        Public Function AddNew() As EwidencjaDodatkowa
            Dim zapis As New EwidencjaDodatkowa
            Sesja.Obiekty.Add(zapis)
            Return zapis
        End Function
    End Class

    Public Class EwidencjaDodatkowa
        Implements CDNBase.IObiekt

        Public ID As Integer
        Public Typ As Integer
        Public Rejestr As String
        ''' <summary>The next number in its register, given at the first Save.</summary>
        Public NumerNr As Integer
        Public NumerObcy As String
        Public PodmiotTyp As Integer
        Public NipE As String
        Public MagazynZrodlowy As String
        Public MagazynDocelowy As String
        Public DataDok As Date
        Public DataOpe As Date
        Public DataWys As Date
        Public FormaPlatnosci As CDNHeal.FormaPlatnosci
        Public KwotaRazem As Decimal
        Public Platnosci As Object
        Private mPodmiot As CDNHeal.Kontrahent

        ''' <summary>The entry's subject; its type follows the subject given.</summary>
        Public Property Podmiot As CDNHeal.Kontrahent
            Get
                Return mPodmiot
            End Get
            Set(value As CDNHeal.Kontrahent)
                mPodmiot = value
                PodmiotTyp = value.PodmiotTyp
            End Set
        End Property

        Sub Zapisz(Sesja As CDNBase.AdoSession) Implements CDNBase.IObiekt.Zapisz
            If ID = 0 Then NumerNr = Sesja.Wykonaj("SELECT COALESCE(MAX(Edk_NumerNr), 0) + 1 FROM cdn.EwidencjaDodatkowa WHERE Edk_Rejestr = @p0", Rejestr).Rows(0)(0)
            ID = Sesja.Zapisz("cdn.EwidencjaDodatkowa", "Edk_EdkID", ID,
                              {"Edk_Typ", "Edk_Rejestr", "Edk_NumerNr", "Edk_NumerObcy", "Edk_PodmiotTyp", "Edk_PodmiotID", "Edk_NipE", "Edk_MagazynZrodlowy", "Edk_MagazynDocelowy", "Edk_DataDok", "Edk_DataOpe", "Edk_DataWys", "Edk_FPlID", "Edk_KwotaRazem"},
                              {Typ, Rejestr, NumerNr, NumerObcy, PodmiotTyp, mPodmiot?.ID, NipE, MagazynZrodlowy, MagazynDocelowy, DataDok, DataOpe, DataWys, FormaPlatnosci?.ID, KwotaRazem})
        End Sub
    End Class

End Namespace
