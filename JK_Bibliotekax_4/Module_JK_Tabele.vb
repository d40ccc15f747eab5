Imports System.Configuration
Imports System.Data.Common

''' <summary>
''' The connection to the company database. The server, the databases and the user come from the
''' program's settings (its .config file); the server is PostgreSQL, reached through Npgsql.
''' </summary>
Public Module Module_JK_Tabele
    Public Connection_Baza As DbConnection
    Public Tabela_WykonajPolecenie_Baza_Command As DbCommand
    Public _Serwer As String
    Public _Serwer_User As String
    Public _Serwer_Haslo As String
    Public _Serwer_Integrated_Security As Boolean
    Private Forma_Glowna As Form_Pusta

    ''' <summary>A new, closed connection to the database Baza on the configured server.</summary>
    Public Function Polaczenie(Baza As String) As DbConnection
        Return New Npgsql.NpgsqlConnection("Host=" & _Serwer & ";Port=" & ConfigurationManager.AppSettings("Port") & ";Database=" & Baza &
                                           ";Username=" & _Serwer_User & ";Password=" & _Serwer_Haslo)
    End Function

    ''' <summary>
    ''' Opens the company database and sets Forma.Tag True, or shows the error and sets it False.
    ''' </summary>
    Public Sub Ustal_Connection(Forma As Form_Pusta, Pokaz_Blad As Boolean, Moduly As String, Pokaz_Status As Boolean)
        Forma_Glowna = Forma
        Try
            _Serwer = ConfigurationManager.AppSettings("Serwer")
            _Serwer_User = ConfigurationManager.AppSettings("Serwer_User")
            _Serwer_Haslo = ConfigurationManager.AppSettings("Serwer_Haslo")
            _Serwer_Integrated_Security = ConfigurationManager.AppSettings("Serwer_Integrated_Security")
            Connection_Baza = Polaczenie(ConfigurationManager.AppSettings("Baza"))
            Connection_Baza.Open()
            Tabela_WykonajPolecenie_Baza_Command = Connection_Baza.CreateCommand
            Forma.Tag = True
            Tabela_STAT()
        Catch ex As Exception
            Forma.Tag = False
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Wykrzyknik, "Błąd połączenia z bazą danych", ex.Message, "", JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
        End Try
    End Sub

    Public Function Tabela_Select(Kolumny As String, Tabela As String, Warunek As String, Sortowanie As String, Distinct As Boolean, Top As Integer) As DataTable
        Return Tabela_Wczytaj(Tabela_WykonajPolecenie_Baza_Command, "SELECT " & Kolumny & " FROM " & Tabela &
                              IIf(Warunek = "", "", " WHERE " & Warunek) & IIf(Sortowanie = "", "", " ORDER BY " & Sortowanie))
    End Function

    Friend Function Tabela_Wczytaj(Polecenie As DbCommand, Sql As String) As DataTable
        Dim tbl As New DataTable
        Polecenie.CommandText = Sql
        Using czytnik = Polecenie.ExecuteReader
            tbl.Load(czytnik)
        End Using
        Return tbl
    End Function

    ''' <summary>Shows the connected server and database in the form's top status strip.</summary>
    Public Sub Tabela_STAT()
        Forma_Glowna.SS_Gorny.Items.Clear()
        Forma_Glowna.SS_Gorny.Items.Add("Serwer: " & Connection_Baza.DataSource & "   Baza: " & Connection_Baza.Database)
    End Sub
End Module

Public Module JK_Wielofirmowosc_Module
    ''' <summary>
    ''' Fills the form's ComboBox_Bazy_Wielofirmowosc with "(company name);(database)" from cdn.Bazy
    ''' of the configuration database and selects the connected company.
    ''' </summary>
    Public Sub JK_OPT_Wielofirmowosc(Forma As Form, Tylko_Biezaca As Boolean)
        Dim lista As ComboBox = Forma.Controls("ComboBox_Bazy_Wielofirmowosc")
        Dim tbl As DataTable
        Using c = Polaczenie(ConfigurationManager.AppSettings("Baza_Konfiguracyjna"))
            c.Open()
            tbl = Tabela_Wczytaj(c.CreateCommand, "SELECT Baz_Nazwa, Baz_NazwaBazy FROM cdn.Bazy ORDER BY Baz_Nazwa")
        End Using
        lista.Items.Clear()
        For Each wiersz As DataRow In tbl.Rows
            lista.Items.Add(wiersz(0) & ";" & wiersz(1))
            If wiersz(1) = Connection_Baza.Database Then lista.SelectedIndex = lista.Items.Count - 1
        Next
    End Sub
End Module
