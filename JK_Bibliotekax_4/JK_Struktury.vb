''' <summary>
''' Plain data holders for an import. A Podmiot keeps a contractor's code, three name lines, tax ID
''' with its country prefix and address, and has helpers that fit a raw name and tax ID into those
''' fields. JK_OPT_Dodaj_KNT copies its fields onto a new ERP contractor, with Kod going to Akronim.
''' Dokumenty_EDK_Class gathers documents, each with its own Podmiot, warehouses, dates, amount and
''' extra debit/credit amounts, in the order they are added.
''' </summary>
Public Module JK_Struktury
    Public Class Podmiot
        Public Kod As String
        Public Nazwa1 As String
        Public Nazwa2 As String
        Public Nazwa3 As String
        Public NIP As String
        Public NIP_Kraj As String
        Public Adres As New Adres_Class

        Public Class Adres_Class
            Public KodPocztowy As String
            Public Miasto As String
            Public Ulica As String
        End Class

        ''' <summary>Splits the name over Nazwa1-3, 50 characters a line at most, between words.</summary>
        Public Sub Nazwa_rozbij_na_123(Nazwa As String)
            Dim linie() As String = {"", "", ""}
            Dim n As Integer = 0
            For Each slowo In Nazwa.Trim.Split(" "c)
                If n < 2 AndAlso linie(n) <> "" AndAlso (linie(n) & " " & slowo).Length > 50 Then n += 1
                ' Trim drops the space added in front of an empty line's first word. It also makes
                ' the empty words from double spaces vanish: "a  b" gives "a", then "a", then "a
                ' b".
                linie(n) = Trim(linie(n) & " " & slowo)
            Next
            Nazwa1 = Left(linie(0), 50)
            Nazwa2 = Left(linie(1), 50)
            Nazwa3 = Left(linie(2), 50)
        End Sub

        ''' <summary>Splits a two-letter country prefix off the tax ID: "PL1234567890" gives "PL" and "1234567890".</summary>
        Public Sub NIP_rozbij_na_NIP_i_kraj(Numer As String)
            ' A prefix is taken only when there are more than two characters and the first two are
            ' letters. "PL" alone or "1234567890" stays whole in NIP with an empty NIP_Kraj.
            If Numer.Length > 2 AndAlso Char.IsLetter(Numer(0)) AndAlso Char.IsLetter(Numer(1)) Then
                NIP_Kraj = Numer.Substring(0, 2)
                NIP = Numer.Substring(2)
            Else
                NIP_Kraj = ""
                NIP = Numer
            End If
        End Sub
    End Class

    Public Class KwotyDodatkowe_Class
        Public Class KwotaDodatkowa_Class
            Public Konto_WN As String
            Public Konto_MA As String
            Public Kwota As Decimal
        End Class
    End Class

    Public Class Dokumenty_EDK_Class
        Public Dokumenty As New List(Of Dokument_EDK_Class)

        Public Sub AddNew(Dokument As Dokument_EDK_Class)
            Dokumenty.Add(Dokument)
        End Sub

        Public Class Dokument_EDK_Class
            Public Podmiot As New Podmiot
            Public NrDokumentu As String
            Public Magazyn_Zrodlowy As String
            Public Magazyn_Docelowy As String
            Public TypRejestru As Integer
            Public DataDokumentu As Date
            Public DataWystawienia As Date
            Public DataOperacji As Date
            Public Platnosci As Integer
            Public Kwota As Decimal
            Public KwotyDodatkowe As New List(Of KwotyDodatkowe_Class.KwotaDodatkowa_Class)

            Public Sub Add_KwotaDodatkowa(Kwota_Dodatkowa As KwotyDodatkowe_Class.KwotaDodatkowa_Class)
                KwotyDodatkowe.Add(Kwota_Dodatkowa)
            End Sub
        End Class
    End Class
End Module
