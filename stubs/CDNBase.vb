' Stand-in for the ERP's CDNBase COM library, not the ERP itself: it logs in to a company database
' on the PostgreSQL server that stubs/start_db.sh starts (host and port from the program's settings
' Serwer and Port) and keeps the objects of a session until Save writes them.
Imports Npgsql

Namespace Global.CDNBase

    Public Class Application
        ''' <summary>Logs in to the company database Firma; throws when it can't be reached.</summary>
        Public Function Login(Uzytkownik As String, Haslo As String, Firma As String) As Login
            Dim ustawienia = System.Configuration.ConfigurationManager.AppSettings
            Dim pLogin As New Login With {.Polaczenie = "Host=" & ustawienia("Serwer") & ";Port=" & ustawienia("Port") & ";Database=" & Firma & ";Username=" & Uzytkownik & ";Password=" & Haslo}
            Using c As New NpgsqlConnection(pLogin.Polaczenie)
                c.Open()
            End Using
            Return pLogin
        End Function
    End Class

    Public Class Login
        Friend Polaczenie As String

        Public Function CreateSession() As AdoSession
            Return New AdoSession With {.Polaczenie = Polaczenie}
        End Function
    End Class

    Public Interface IObiekt
        Sub Zapisz(Sesja As AdoSession)
    End Interface

    Public Class AdoSession
        Friend Polaczenie As String
        Friend Obiekty As New List(Of IObiekt)

        Public Function CreateObject(ProgId As String) As Object
            Select Case ProgId
                Case "CDN.EwidencjeDodatkowe" : Return New CDNRVAT.EwidencjeDodatkowe With {.Sesja = Me}
                Case "CDN.Kontrahenci" : Return New CDNHeal.Kontrahenci With {.Sesja = Me}
                Case "CDN.FormyPlatnosci" : Return New CDNHeal.FormyPlatnosci With {.Sesja = Me}
            End Select
            Throw New ArgumentException("Nieznany obiekt: " & ProgId)
        End Function

        ''' <summary>Writes the objects added in this session: new ones are inserted, saved ones updated.</summary>
        Public Sub Save()
            For Each obiekt In Obiekty
                obiekt.Zapisz(Me)
            Next
        End Sub

        ''' <summary>The first row that the caller's filter selects, as the ERP's Item: throws when none does.</summary>
        Friend Function Wiersz(Kolumny As String, Tabela As String, Filtr As String) As DataRow
            Dim tbl = Wykonaj("SELECT " & Kolumny & " FROM " & Tabela & " WHERE " & Filtr)
            If tbl.Rows.Count = 0 Then Throw New Exception("Nie znaleziono obiektu: " & Filtr)
            Return tbl.Rows(0)
        End Function

        ''' <summary>Inserts the row (ID 0) or updates it; returns its ID.</summary>
        Friend Function Zapisz(Tabela As String, Klucz As String, ID As Integer, Kolumny() As String, Wartosci() As Object) As Integer
            Dim parametry = "@p" & String.Join(", @p", Enumerable.Range(0, Kolumny.Length))
            Dim sql = If(ID = 0, "INSERT INTO " & Tabela & " (" & String.Join(", ", Kolumny) & ") VALUES (" & parametry & ")",
                                 "UPDATE " & Tabela & " SET (" & String.Join(", ", Kolumny) & ") = ROW(" & parametry & ") WHERE " & Klucz & " = @p" & Kolumny.Length)
            Return Wykonaj(sql & " RETURNING " & Klucz, Wartosci.Concat({ID}).ToArray).Rows(0)(0)
        End Function

        Friend Function Wykonaj(Sql As String, ParamArray Wartosci() As Object) As DataTable
            Dim tbl As New DataTable
            Using c As New NpgsqlConnection(Polaczenie)
                c.Open()
                Using polecenie As New NpgsqlCommand(Sql, c)
                    For i = 0 To Wartosci.Length - 1
                        polecenie.Parameters.AddWithValue("p" & i, If(Wartosci(i), DBNull.Value))
                    Next
                    Using czytnik = polecenie.ExecuteReader
                        tbl.Load(czytnik)
                    End Using
                End Using
            End Using
            Return tbl
        End Function
    End Class

End Namespace
