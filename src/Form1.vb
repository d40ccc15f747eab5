' Imports a text export file, in which each document is a [NAGLOWEK] header followed by a
' [ZAWARTOSC] block of item lines, and turns its documents into additional-register
' (EwidencjaDodatkowa) records through the CDN COM session. Wczytaj_PLIK reads the chosen file in
' Windows-1250 and keeps only documents whose type code is in the incoming or outgoing lists
' loaded at startup. It fills tbl_Faktury with header lines and their item lines, and it also sets
' typ_pliku_EPP and _Magazyn_Z. Zapisz_PLIK logs in, runs Dekoduj_EDK to build in-memory EDK
' objects in pDokumenty_EDK, and then writes either one record per document (Dodaj_EDK) or one
' record per type, month and warehouse (Dodaj_EDK_Sumarycznie). The import button stays disabled
' until a file has loaded, so typ_pliku_EPP is set before the writers switch on it, and in demo
' mode each pass stops after ten attempts.
Imports JK_Bibliotekax_4.JK_Struktury.Dokumenty_EDK_Class
Imports JK_Bibliotekax_4
Imports System.Runtime.InteropServices

Public Class Form1
    Public GenerujDokumenty_BLAD As Boolean = False
    ''' <summary>
    ''' Progress window that is shown while a file loads and hidden again when loading ends, on
    ''' success or failure.
    ''' </summary>
    Public JK_Progres As New JK_Bibliotekax_4.JK_Progress
    ''' <summary>
    ''' Replaced by a new empty table at the start of every file load.
    ''' </summary>
    Public _DataTable As New DataTable

    Dim Podmioty

    ''' <summary>
    ''' True only until Form1_Load has finished.
    ''' </summary>
    Public _load As Boolean = True
    Dim sesja_KNT As CDNBase.AdoSession
    ''' <summary>
    ''' Set in Form1_Load from the company setting row fir_numer=1494; it keeps its default True
    ''' when that row is missing.
    ''' </summary>
    Dim sprawdzanie_NIP As Boolean = True
    ''' <summary>
    ''' One entry per kept document: an Object() whose item 0 is the cleaned header line and whose
    ''' item 1 is an ArrayList of raw item lines. Wczytaj_PLIK replaces it on each load, and
    ''' Dekoduj_EDK and both writers read it.
    ''' </summary>
    Dim tbl_Faktury As New System.Collections.ArrayList
    ''' <summary>
    ''' Same shape as tbl_Faktury, used for sections whose header's first field is TOWARY.
    ''' </summary>
    Dim tbl_Towary As New System.Collections.ArrayList
    Public _Uzyj_Kodu_Jako_Akronimu As Boolean = False
    ''' <summary>
    ''' Type codes from the 'Dokumenty przychodowe' setting. A document whose code is found here
    ''' gets Typ 101 and register PRZYCHODY; any other code gets Typ 102 and KOSZTY. Together with
    ''' _Rozchodowe it also decides which documents Wczytaj_PLIK keeps.
    ''' </summary>
    Public _Przychodowe As New System.Collections.ArrayList()
    Public _Rozchodowe As New System.Collections.ArrayList()
    ''' <summary>
    ''' Source warehouse text, built in Wczytaj_PLIK as "[field 11] field 12" and copied into every
    ''' record and EDK object.
    ''' </summary>
    Public _Magazyn_Z As String

    ''' <summary>
    ''' Set by Wczytaj_PLIK; item 0 selects the program group and item 1 the version in the Select
    ''' Case blocks of the three processing methods.
    ''' </summary>
    Public typ_pliku_EPP() As String

    ''' <summary>
    ''' Collects the Dokument_EDK_Class objects built by Dekoduj_EDK.
    ''' </summary>
    Public pDokumenty_EDK As New JK_Bibliotekax_4.JK_Struktury.Dokumenty_EDK_Class
    ''' <summary>
    ''' Registers defaults for the two type-code settings, adds mouse enter/leave handlers to the
    ''' form's controls, and prepares the database connection before the form loads.
    ''' </summary>
    Public Sub New()
        ' To wywołanie metody jest wymagane przez projektanta.
        InitializeComponent()

        ' Dodaj wszelkie inicjowanie po wywołaniu InitializeComponent().
        MyApp_Par_Dodatkowe.AddNew("Dokumenty przychodowe", "PZ;PW;PX;MMP")
        ' Semicolon-separated code lists; Form1_Load later reads these same keys with
        ' Rejestr_Odczytaj and splits them on ';'.
        MyApp_Par_Dodatkowe.AddNew("Dokumenty rozchodowe", "RX;RW;WZ;VWZ;MMW;ZW")

        'Sets Up Handlers
        JK_Bibliotekax_4.JK_Funkcje_Graficzne.JK_Dodaj_Handler_MouseEnter_Leave(Me)

        _Wspolpraca_Z_Optima = True
        _Sprawdzac_Wersje = True
        ' The Tag check right after this call depends on what Ustal_Connection leaves in the
        ' form's Tag.
        JK_Bibliotekax_4.Module_JK_Tabele.Ustal_Connection(Me, True, "KB;KP", True)
        ' A Tag of False after connection setup ends the whole application at once with End,
        ' before the form is shown.
        If Me.Tag = False Then
            End
        End If
    End Sub
    ''' <summary>
    ''' Shows the status strips, sets the title, lets the multi-company setup run, then loads the
    ''' type-code lists and the NIP-check flag.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SS_Gorny.Visible = True
        SS_Dolny.Visible = True

        _Czy_Wersja_Demo = _Czy_Wersja_Demo
        JK_Rejestry.Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)

        Me.Text = "Import EDK z rVAT [" & _Licencja_Wersja & " ver." & My.Application.Info.Version.ToString & "]"
        Call JK_Bibliotekax_4.JK_Wielofirmowosc_Module.JK_OPT_Wielofirmowosc(Me, False)
        My.Application.DoEvents()

        ' Only the whole setting is trimmed, not each code. So 'PZ; PW' yields ' PW', which never
        ' equals a trimmed document code in IndexOf.
        _Przychodowe.AddRange(JK_Rejestry.Rejestr_Odczytaj("Dokumenty przychodowe", False).ToString.Trim.Split(";"))
        _Rozchodowe.AddRange(JK_Rejestry.Rejestr_Odczytaj("Dokumenty rozchodowe", False).ToString.Trim.Split(";"))

        ' Reads one company setting; with no matching row sprawdzanie_NIP keeps its default.
        Dim tbl As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select("Fir_Wartosc", "cdn.Firma", "fir_numer=1494", "", False, 0)
        If tbl.Rows.Count > 0 Then
            ' Only the exact text '1' gives True.
            sprawdzanie_NIP = IIf(tbl.Rows(0).Item("Fir_Wartosc") = "1", True, False)
        End If
        ' Cleared only here, after all start-up reads are done.
        _load = False
        TSL_Status.Visible = True
        TSL_Status.Text = ""
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes one record per group of documents that share type code, month and target warehouse,
    ''' carrying the group's summed amount and document count. It needs tbl_Faktury and
    ''' typ_pliku_EPP from a completed Wczytaj_PLIK and the login made in Zapisz_PLIK.
    ''' </summary>
    Sub Dodaj_EDK_Sumarycznie()
        Dim IncludeColumns(), IncludeColumns_Pozycje(), NumericColumns_Pozycje() As Integer

        ' Chooses column index arrays by program name (item 0) and version (item 1). An unknown
        ' version shows a warning and falls back to default arrays. A program name matching
        ' neither group leaves the arrays Nothing, so the month lookup below throws for each
        ' document and is logged.
        Select Case typ_pliku_EPP(0)
            Case "IAI-Shop.com", "IdoSell Shop"
                Dim Str_Wersja As String = typ_pliku_EPP(1)
                Select Case Str_Wersja
                    Case "1.05.1"
                        IncludeColumns = New Integer() {13, 17, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {15, 16, 17}
                    Case Else
                        Call JK_Bibliotekax_4.Module_Komunikat.JK_Komunikat(JK_Bibliotekax_4.JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Bibliotekax_4.JK_Funkcje_Graficzne._Ikona.Wykrzyknik, "Uwaga!", "|Plik pochodzi z IAI-Shop / IdoSell Shop  wersja " & typ_pliku_EPP(1) & "||" & _
                        "Wersja ta nie była testowana z aplikacją!" & "|" & _
                        "Podczas importu mogą wystąpić nieprawidłowości odczytu danych." & "||" & _
                        "Aby dostosować aplikację do tej wersji pliku, prześlij przykładowy plik na adres wsparcie@dostawca.example", "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {15, 16, 17}
                End Select

            Case "Subiekt GT", "Kancelaria Komornika - VAT", "Pakiet firmy InsERT", "Nexo", "PYXIS"
                Dim Str_Wersja As String = typ_pliku_EPP(1)
                Select Case Str_Wersja
                    Case "1.05.4", "1.05.1"
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {1, 2, 3}
                    Case "1.04", "1.05", "1.08"
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {57}
                        NumericColumns_Pozycje = New Integer() {15, 16, 17}
                    Case Else
                        Call JK_Bibliotekax_4.Module_Komunikat.JK_Komunikat(JK_Bibliotekax_4.JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Bibliotekax_4.JK_Funkcje_Graficzne._Ikona.Wykrzyknik, "Uwaga!", "|Plik pochodzi z Subiekta GT wersja " & typ_pliku_EPP(1) & "||" & _
                        "Wersja ta nie była testowana z aplikacją!" & "|" & _
                        "Podczas importu mogą wystąpić nieprawidłowości odczytu danych." & "||" & _
                        "Aby dostosować aplikację do tej wersji pliku, prześlij przykładowy plik na adres wsparcie@dostawca.example", "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {1, 2, 3}
                End Select
        End Select
        ' Counts aggregated records attempted, for the demo limit.
        Dim i As Integer = 0
        ' With an empty document list nothing is written and no logout call is made.
        If tbl_Faktury.Count > 0 Then

            Call Form_Status_Dodaj_Opis("Liczba dokumentów do przeniesienia: " & tbl_Faktury.Count, False, "", False, False)
            ' Announces the demo cap up front; the cap itself is enforced in the second pass.
            If _Czy_Wersja_Demo = True Then Call Form_Status_Dodaj_Opis("#CWersja DEMO przenosi max 10 dokumentów.", False, "", False, False)

            Dim tmp_dokument() As String = Nothing
            Dim zapisy_zagregowane As New ArrayList
            ' First pass only groups documents in memory; nothing is written yet.
            For Each row_dokument In tbl_Faktury
                Try
                    ' The header was already unquoted during loading; stripping apostrophes and
                    ' quotes again and splitting on commas gives the positional fields.
                    tmp_dokument = row_dokument(0).ToString.Replace("'", "").Replace("""", "").Split(",")

                    Dim Strona_dokumentu As String = tmp_dokument(0).Trim
                    ' IncludeColumns(3) is 22 in every branch, so the month key comes from field
                    ' 22: its first four characters, a dash, then characters five and six. For
                    ' example, a value starting 123456 gives '1234-56'.
                    Dim Miesiac_dokumentu As String = Mid(tmp_dokument(IncludeColumns(3)).ToString.Trim, 1, 4) & "-" & Mid(tmp_dokument(IncludeColumns(3)).ToString.Trim, 5, 2)
                    ' Field 29 uses '.' as the decimal point, and swapping it for ',' lets the
                    ' implicit Double conversion read it under a comma-decimal culture, e.g.
                    ' '150.25' becomes 150.25. A value that does not parse throws, so the document
                    ' is logged and left out of every total.
                    Dim Kwota_dok_EDK As Double = tmp_dokument(29).Trim.Replace(".", ",")
                    Dim Faktura_dodana As Boolean = False

                    Dim Magazyn_docelowy As String = tmp_dokument(10).Trim.Replace("""", "")
                    ' Each group is an Object() {type code, month, amount, count, target
                    ' warehouse}. Arrays are references, so adding to items 2 and 3 updates the
                    ' stored group directly.
                    For Each row_zap_zagr As Object() In zapisy_zagregowane
                        ' All three keys must match. For example, two WZ documents in the same
                        ' month and target warehouse worth 100.50 and 49.50 become one group with
                        ' amount 150 and count 2. A third WZ document in another warehouse starts
                        ' its own group.
                        If row_zap_zagr(0) = Strona_dokumentu And row_zap_zagr(1) = Miesiac_dokumentu And row_zap_zagr(4) = Magazyn_docelowy Then
                            row_zap_zagr(2) += Kwota_dok_EDK
                            row_zap_zagr(3) += 1
                            Faktura_dodana = True
                        End If
                    Next
                    ' No existing group matched, so a new one starts with this document's amount
                    ' and a count of 1.
                    If Faktura_dodana = False Then _
                    zapisy_zagregowane.Add(New Object() {Strona_dokumentu, Miesiac_dokumentu, Kwota_dok_EDK, 1, Magazyn_docelowy})
                Catch ex As Exception
                    ' A broken document is only reported; the loop carries on with the next one.
                    Call Form_Status_Dodaj_Opis("#CBłąd! => " & row_dokument(0).ToString, False, "", False, False)

                End Try


            Next

            ' Second pass writes one accounting record per group, in the order the groups were
            ' first seen.
            For Each row_dokument In zapisy_zagregowane

                Try
                    i += 1
                    Call Form_Status_Dodaj_Opis("Generuję zapisy EDK - dokument: " & row_dokument(0).Trim & " " & row_dokument(1).Trim, False, "", False, False)
                    TSL_Status.Text = row_dokument(0).Trim & " " & row_dokument(1).Trim & vbNewLine

                    ' Work runs on the UI thread, so this lets the status text repaint between
                    ' records.
                    My.Application.DoEvents()

                    Try
                        ' Each record gets a fresh session and is saved on its own. A failure
                        ' therefore leaves only that record unsaved, while records saved earlier
                        ' stay.
                        JK_OPT_Sesja = JK_OPT_Login.CreateSession
                        Dim ObiektZapisuEdk As CDNRVAT.EwidencjaDodatkowa = JK_OPT_Sesja.CreateObject("CDN.EwidencjeDodatkowe").AddNew
                        ' Summary records use the contractor with Knt_KntID = 1, whatever
                        ' contractors the grouped documents named.
                        Dim pKontr As CDNHeal.Kontrahent = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(" Knt_KntID = 1 ")
                        With ObiektZapisuEdk
                            .PodmiotTyp = pKontr.PodmiotTyp
                            .PodmiotTyp = pKontr.ID
                            .Podmiot = pKontr
                            .NipE = pKontr.NipE
                            ' External number is '<type code> <month>'; it is extended after the
                            ' first save.
                            .NumerObcy = row_dokument(0).Trim & " " & row_dokument(1).Trim
                            .MagazynZrodlowy = _Magazyn_Z
                            .MagazynDocelowy = row_dokument(4)
                            ' Exact, case-sensitive match against the incoming list decides type
                            ' and register; every code not in _Przychodowe gets Typ 102 and
                            ' KOSZTY.
                            If _Przychodowe.IndexOf(row_dokument(0).Trim) = -1 Then
                                .Typ = 102
                                .Rejestr = "KOSZTY"
                            Else
                                .Typ = 101
                                .Rejestr = "PRZYCHODY"
                            End If
                            Try
                                ' All three dates are the month's last day. The month text plus
                                ' '-01' parses as the first day, then one month is added and one
                                ' day taken off, which covers months of any length. If parsing
                                ' fails, the error is logged and the record continues without
                                ' these dates being set here.
                                .DataDok = CType(row_dokument(1) & "-01", Date).AddMonths(1).AddDays(-1)
                                .DataOpe = CType(row_dokument(1) & "-01", Date).AddMonths(1).AddDays(-1)
                                .DataWys = CType(row_dokument(1) & "-01", Date).AddMonths(1).AddDays(-1)
                            Catch ex As Exception
                                Call Form_Status_Dodaj_Opis("#CBłąd! => " & row_dokument(0).ToString, False, "", False, False)
                            End Try

                            ' Payment form is looked up by its name 'gotówka'.
                            .FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa='gotówka'")
                            .KwotaRazem = row_dokument(2)
                        End With
                        JK_OPT_Sesja.Save()
                        ' NumerNr is read after the first save and appended together with the
                        ' group's document count. The second Save then stores the longer external
                        ' number.
                        ObiektZapisuEdk.NumerObcy &= " [liczba dok.:" & row_dokument(3) & "] (" & ObiektZapisuEdk.NumerNr & ")"
                        JK_OPT_Sesja.Save()
                    Catch ex As Exception
                        ' Both branches log the message and the group's type code; the inner
                        ' exception's message is added only when one exists.
                        If Not IsNothing(ex.InnerException) Then
                            Call Form_Status_Dodaj_Opis("#CBłąd generowania zapisu EDK! " & vbNewLine & ex.Message & vbNewLine & ex.InnerException.Message & vbNewLine & row_dokument(0).ToString, False, "", False, False)

                        Else
                            Call Form_Status_Dodaj_Opis("#CBłąd generowania zapisu EDK! " & vbNewLine & ex.Message & vbNewLine & row_dokument(0).ToString, False, "", False, False)

                        End If
                    End Try


                    ' The demo limit is checked after every attempt, successful or not, so ten
                    ' attempts end the pass in demo mode.
                    If i >= 10 And _Czy_Wersja_Demo = True Then
                        Call Form_Status_Dodaj_Opis("#CWersja DEMO przenosi max 10 dokumentów!", False, "", False, False)
                        Exit For
                    End If
                Catch ex As Exception
                    Call Form_Status_Dodaj_Opis("#CBłąd! => " & row_dokument(0).ToString, False, "", False, False)
                End Try

            Next
            ' Logout runs once after the loop, and only when there was at least one document.
            Call JK_Bibliotekax_4.JK_Module_Optima.Wylogowanie(Nothing, False)
            My.Application.DoEvents()
        End If

        TSL_Status.Visible = True
        TSL_Status.Text = ""

        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes one record per loaded document, finding or creating its contractor first. It has the
    ''' same preconditions as the summary variant: a loaded file and an active login.
    ''' </summary>
    Sub Dodaj_EDK()

        Dim IncludeColumns(), IncludeColumns_Pozycje(), NumericColumns_Pozycje() As Integer

        ' Same program/version selection as the other two methods, so for an untested version the
        ' warning dialog appears again during the same import.
        Select Case typ_pliku_EPP(0)
            Case "IAI-Shop.com", "IdoSell Shop"
                Dim Str_Wersja As String = typ_pliku_EPP(1)
                Select Case Str_Wersja
                    Case "1.05.1"
                        IncludeColumns = New Integer() {13, 17, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {15, 16, 17}
                    Case Else
                        Call JK_Bibliotekax_4.Module_Komunikat.JK_Komunikat(JK_Bibliotekax_4.JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Bibliotekax_4.JK_Funkcje_Graficzne._Ikona.Wykrzyknik, "Uwaga!", "|Plik pochodzi z IAI-Shop / IdoSell Shop  wersja " & typ_pliku_EPP(1) & "||" & _
                        "Wersja ta nie była testowana z aplikacją!" & "|" & _
                        "Podczas importu mogą wystąpić nieprawidłowości odczytu danych." & "||" & _
                        "Aby dostosować aplikację do tej wersji pliku, prześlij przykładowy plik na adres wsparcie@dostawca.example", "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {15, 16, 17}
                End Select

            Case "Subiekt GT", "Kancelaria Komornika - VAT", "Pakiet firmy InsERT", "Nexo", "PYXIS"
                Dim Str_Wersja As String = typ_pliku_EPP(1)
                Select Case Str_Wersja
                    Case "1.05.4", "1.05.1"
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {1, 2, 3}
                    Case "1.04", "1.05", "1.08"
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {57}
                        NumericColumns_Pozycje = New Integer() {15, 16, 17}
                    Case Else
                        Call JK_Bibliotekax_4.Module_Komunikat.JK_Komunikat(JK_Bibliotekax_4.JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Bibliotekax_4.JK_Funkcje_Graficzne._Ikona.Wykrzyknik, "Uwaga!", "|Plik pochodzi z Subiekta GT wersja " & typ_pliku_EPP(1) & "||" & _
                        "Wersja ta nie była testowana z aplikacją!" & "|" & _
                        "Podczas importu mogą wystąpić nieprawidłowości odczytu danych." & "||" & _
                        "Aby dostosować aplikację do tej wersji pliku, prześlij przykładowy plik na adres wsparcie@dostawca.example", "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {1, 2, 3}
                End Select
        End Select
        Dim i As Integer = 0
        If tbl_Faktury.Count > 0 Then

            Call Form_Status_Dodaj_Opis("Liczba dokumentów do przeniesienia: " & tbl_Faktury.Count, False, "", False, False)
            If _Czy_Wersja_Demo = True Then Call Form_Status_Dodaj_Opis("#CWersja DEMO przenosi max 10 dokumentów.", False, "", False, False)

            Dim tmp_dokument() As String = Nothing

            ' Total used in the '(i z liczba)' progress text.
            Dim liczba As Integer = tbl_Faktury.Count
            For Each row_dokument In tbl_Faktury
                ' The split happens outside the Try, so only the later steps are caught per
                ' document.
                tmp_dokument = row_dokument(0).ToString.Replace("'", "").Replace("""", "").Split(",")

                Try
                    i += 1
                    ' Field 13 is shown as the counterparty. An empty field is shown as 'Paragon',
                    ' and with RadioButton_Nieokreslony checked the text '!NIEOKREŚLONY!' is shown
                    ' instead.
                    Call Form_Status_Dodaj_Opis("Generuję zapisy EDK (" & i & " z " & liczba & ") dokument: " & tmp_dokument(0).ToString.Trim & " " & tmp_dokument(6).ToString.Trim & vbNewLine & IIf(tmp_dokument(13).Trim = "", "Paragon", IIf(RadioButton_Nieokreslony.Checked, "!NIEOKREŚLONY!", tmp_dokument(13))), False, "", False, False)
                    TSL_Status.Text = "(" & i & " z " & liczba & ") " & tmp_dokument(0).ToString.Trim & " " & tmp_dokument(6).ToString.Trim & vbNewLine & IIf(tmp_dokument(13).Trim = "", "Paragon", IIf(RadioButton_Nieokreslony.Checked, "!NIEOKREŚLONY!", tmp_dokument(13)))

                    My.Application.DoEvents()

                    Try
                        JK_OPT_Sesja = JK_OPT_Login.CreateSession
                        Dim ObiektZapisuEdk As CDNRVAT.EwidencjaDodatkowa = JK_OPT_Sesja.CreateObject("CDN.EwidencjeDodatkowe").AddNew
                        Dim pKontr As CDNHeal.Kontrahent
                        ' CheckBox1 picks the lookup key: field 17 as NIP when checked, field 11
                        ' as contractor code otherwise.
                        If CheckBox1.Checked Then
                            Try
                                ' Field 17 loses its dashes and spaces, e.g. '123-456-78-90'
                                ' becomes '1234567890'. An empty result is replaced by the text
                                ' 'Pusta wartość', so the query never searches for an empty NIP.
                                ' When nothing matches, the exception leads into the fallback
                                ' below.
                                pKontr = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(" Knt_NipE = '" & IIf(tmp_dokument(17).Trim.Replace("-", "").Replace(" ", "").Trim = "", "Pusta wartość", tmp_dokument(17).Trim.Replace("-", "").Replace(" ", "").Trim) & "' ")
                            Catch ex As Exception
                                ' Fallback order: with RadioButton_Nieokreslony, the contractor
                                ' with Knt_KntID = 1. Otherwise a new contractor is built from the
                                ' document when it has a NIP, or Knt_KntID = 1 is used when it has
                                ' none.
                                If RadioButton_Nieokreslony.Checked Then
                                    pKontr = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(" Knt_KntID = 1 ")
                                Else
                                    If tmp_dokument(17).Trim.Replace("-", "").Replace(" ", "").Trim <> "" Then
                                        Try
                                            ' New contractor: code and NIP both come from the
                                            ' cleaned field 17, the name from field 13, and city,
                                            ' postcode and street from fields 14, 15 and 16.
                                            Dim tmp_podmiot As New JK_Bibliotekax_4.JK_Struktury.Podmiot
                                            tmp_podmiot.Kod = tmp_dokument(17).Trim.Replace("-", "").Replace(" ", "").Trim
                                            tmp_podmiot.Nazwa_rozbij_na_123(tmp_dokument(13))
                                            tmp_podmiot.NIP_rozbij_na_NIP_i_kraj(tmp_dokument(17).Trim.Replace("-", "").Replace(" ", "").Trim)
                                            tmp_podmiot.Adres.KodPocztowy = tmp_dokument(15)
                                            tmp_podmiot.Adres.Miasto = tmp_dokument(14)
                                            tmp_podmiot.Adres.Ulica = tmp_dokument(16)
                                            pKontr = JK_OPT_Dodaj_KNT(JK_OPT_Login, JK_OPT_Sesja, tmp_podmiot, True, True)
                                            JK_Bibliotekax_4.Module_JK_Funkcje.JK_DoEvents()
                                        Catch ex_kontr As Exception
                                            JK_Bibliotekax_4.Module_JK_Funkcje.JK_DoEvents()
                                        End Try
                                    Else
                                        pKontr = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(" Knt_KntID = 1 ")
                                    End If

                                End If
                            End Try


                        Else
                            Try
                                ' Lookup by contractor code from field 11, with the same 'Pusta
                                ' wartość' substitution for an empty value.
                                pKontr = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(" Knt_Kod = '" & IIf(tmp_dokument(11).Trim = "", "Pusta wartość", tmp_dokument(11).Trim) & "' ")
                            Catch ex As Exception
                                If RadioButton_Nieokreslony.Checked Then
                                    pKontr = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(" Knt_KntID = 1 ")
                                Else
                                    ' Even in code-lookup mode, a newly created contractor is
                                    ' keyed by the NIP from field 17, not by field 11.
                                    If tmp_dokument(17).Trim.Replace("-", "").Replace(" ", "").Trim <> "" Then
                                        Try
                                            Dim tmp_podmiot As New JK_Bibliotekax_4.JK_Struktury.Podmiot
                                            tmp_podmiot.Kod = tmp_dokument(17).Trim.Replace("-", "").Replace(" ", "").Trim
                                            tmp_podmiot.Nazwa_rozbij_na_123(tmp_dokument(13))
                                            tmp_podmiot.NIP_rozbij_na_NIP_i_kraj(tmp_dokument(17).Trim.Replace("-", "").Replace(" ", "").Trim)
                                            tmp_podmiot.Adres.KodPocztowy = tmp_dokument(15)
                                            tmp_podmiot.Adres.Miasto = tmp_dokument(14)
                                            tmp_podmiot.Adres.Ulica = tmp_dokument(16)
                                            pKontr = JK_OPT_Dodaj_KNT(JK_OPT_Login, JK_OPT_Sesja, tmp_podmiot, True, True)
                                            JK_Bibliotekax_4.Module_JK_Funkcje.JK_DoEvents()
                                        Catch ex_kontr As Exception
                                            JK_Bibliotekax_4.Module_JK_Funkcje.JK_DoEvents()
                                        End Try
                                    Else
                                        pKontr = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(" Knt_KntID = 1 ")
                                    End If


                                End If
                            End Try
                        End If


                        With ObiektZapisuEdk

                            .PodmiotTyp = pKontr.PodmiotTyp
                            .PodmiotTyp = pKontr.ID
                            .Podmiot = pKontr
                            .NipE = pKontr.NipE
                            ' External number is '<type code> <field 6>', the same text
                            ' Dekoduj_EDK stores as NrDokumentu.
                            .NumerObcy = tmp_dokument(0).ToString.Trim & " " & tmp_dokument(6).ToString.Trim
                            .MagazynZrodlowy = _Magazyn_Z
                            .MagazynDocelowy = tmp_dokument(10).ToString.Trim
                            If _Przychodowe.IndexOf(tmp_dokument(0).ToString.Trim) = -1 Then
                                .Typ = 102
                                .Rejestr = "KOSZTY"
                            Else
                                .Typ = 101
                                .Rejestr = "PRZYCHODY"
                            End If
                            Try
                                ' The first eight characters of field 22 become an integer, and
                                ' Format inserts dashes (12345678 becomes '1234-56-78') for CDate
                                ' to parse. Field 21 feeds DataWys the same way. A non-numeric or
                                ' invalid value is logged as a date error, and the record is still
                                ' saved.
                                .DataDok = CDate(Format(CInt(Mid(tmp_dokument(22).ToString.Trim, 1, 8)), "0000-00-00"))
                                .DataOpe = CDate(Format(CInt(Mid(tmp_dokument(22).ToString.Trim, 1, 8)), "0000-00-00"))
                                .DataWys = CDate(Format(CInt(Mid(tmp_dokument(21).ToString.Trim, 1, 8)), "0000-00-00"))
                            Catch ex As Exception
                                Call Form_Status_Dodaj_Opis("#CBłąd daty! => " & row_dokument(0).ToString, False, "", False, False)
                            End Try

                            .Platnosci = 0
                            ' Total amount comes from field 30, with the decimal point swapped to
                            ' ','.
                            .KwotaRazem = tmp_dokument(30).ToString.Trim.Replace(".", ",")
                        End With

                        JK_OPT_Sesja.Save()
                        Call JK_Bibliotekax_4.Module_JK_Funkcje.JK_DoEvents()
                    Catch ex As Exception
                        If Not IsNothing(ex.InnerException) Then
                            Call Form_Status_Dodaj_Opis("#CBłąd generowania zapisu EDK! " & vbNewLine & ex.Message & vbNewLine & ex.InnerException.Message & vbNewLine & row_dokument(0).ToString(), False, "", False, False)

                        Else
                            Call Form_Status_Dodaj_Opis("#CBłąd generowania zapisu EDK! " & vbNewLine & ex.Message & vbNewLine & row_dokument(0).ToString(), False, "", False, False)

                        End If
                    End Try


                    ' Demo cap counts attempted documents, including failed ones.
                    If i >= 10 And _Czy_Wersja_Demo = True Then
                        Call Form_Status_Dodaj_Opis("#CWersja DEMO przenosi max 10 dokumentów!", False, "", False, False)
                        Exit For
                    End If
                Catch ex As Exception
                    Call Form_Status_Dodaj_Opis("#CBłąd! => " & row_dokument(0).ToString, False, "", False, False)
                End Try

            Next
            ' Single logout after all documents have been tried.
            Call JK_Bibliotekax_4.JK_Module_Optima.Wylogowanie(Nothing, False)
            My.Application.DoEvents()
        End If

        TSL_Status.Visible = True
        TSL_Status.Text = ""

        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads a file in two passes. The first pass copies the leading section and every kept
    ''' document into a temporary file, with each header flattened to one line. The second pass
    ''' reads that copy line by line into tbl_Faktury and tbl_Towary. The import button is enabled
    ''' only when the whole read succeeds.
    ''' </summary>
    Private Sub Wczytaj_PLIK()
        Button_Zapisz.Text = "Rozpocznij import"

        _DataTable = New DataTable
        ' Kept disabled until loading succeeds, so Zapisz_PLIK cannot run on a missing or
        ' half-read file.
        Button_Zapisz.Enabled = False

        OpenFileDialog1.Filter = "plik rVAT|*.txt"
        ' FileName is preset to the filter mask. If it is still '*.txt' after the dialog, the user
        ' cancelled and nothing is loaded.
        OpenFileDialog1.FileName = "*.txt"
        OpenFileDialog1.ShowDialog()
        Me.Refresh()

        ' The previous document list is dropped even when the dialog is cancelled.
        tbl_Faktury = New ArrayList
        Dim tbl_Faktury_Rejestr As New ArrayList

        ' A document is kept when its type code is in either list.
        tbl_Faktury_Rejestr.AddRange(_Przychodowe)
        tbl_Faktury_Rejestr.AddRange(_Rozchodowe)


        Call JK_Bibliotekax_4.Module_JK_Funkcje.JK_DoEvents()

        If Not OpenFileDialog1.FileName = "*.txt" Then


            'Pokazuję okno postępu.
            Call JK_Progres_Pokaz_Center_Form(Me, JK_Progres)
            Dim reader As System.IO.StreamReader = Nothing
            Dim writer As System.IO.StreamWriter = Nothing
            Try
                ' The same encoding is used for reading the original and for writing and rereading
                ' the temporary copy, so characters survive the round trip.
                Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("Windows-1250")

                reader = New System.IO.StreamReader(OpenFileDialog1.FileName, encoding)

                Dim tbl_Faktury_pos As New ArrayList
                Dim tbl_Towary_pos As New ArrayList
                Dim txtLine As String
                Dim tmp_pozycja As New ArrayList

                ' The whole file is read at once and the reader closed, because this pass splits
                ' on markers rather than reading by line.
                txtLine = reader.ReadToEnd()
                reader.Close()

                writer = New System.IO.StreamWriter(System.IO.Path.GetTempPath & OpenFileDialog1.SafeFileName & "_tmp", False, encoding)

                ' Item 0 is everything before the first [NAGLOWEK] and is copied unchanged; each
                ' later item is one document section.
                Dim retStrArr() As String = txtLine.Split(New String() {"[NAGLOWEK]"}, StringSplitOptions.None)
                writer.WriteLine(retStrArr(0))
                writer.Flush()


                'Zapisuję do pliku tymczasowego tylko dokumenty wybranych rodzajów
                For i As Integer = 1 To retStrArr.Length - 1
                    Dim dokumenty() As String = retStrArr(i).Split(New String() {"[ZAWARTOSC]"}, StringSplitOptions.None)
                    Try
                        ' The type code is the header's first comma field, unquoted and trimmed. A
                        ' section without [ZAWARTOSC] makes dokumenty(1) throw, and the empty
                        ' Catch skips just that document.
                        If tbl_Faktury_Rejestr.IndexOf(dokumenty(0).Replace("""", "").Split(",")(0).Trim) > -1 Then
                            ' Line breaks inside the header are removed, so the second pass can
                            ' read the whole header with one ReadLine.
                            writer.WriteLine(vbNewLine & "[NAGLOWEK]" & vbNewLine & dokumenty(0).Replace(vbNewLine, " ").Replace(vbCr, "").Replace(vbLf, ""))
                            ' Item text is written as found, so item lines keep their own line
                            ' breaks and the blank line that ends them.
                            writer.WriteLine(vbNewLine & "[ZAWARTOSC]" & dokumenty(1))
                            writer.Flush()
                        End If
                    Catch ex As Exception
                    End Try
                Next
                writer.Flush()
                writer.Close()

                ' The second pass reads the filtered temporary copy, not the original.
                reader = New System.IO.StreamReader(System.IO.Path.GetTempPath & OpenFileDialog1.SafeFileName & "_tmp", encoding)

                Try
                    ' Source warehouse comes from the 12th and 13th comma fields of the whole
                    ' original text. If there are fewer fields, the error is ignored and
                    ' _Magazyn_Z keeps its previous value.
                    _Magazyn_Z = "[" & txtLine.Split(",")(11).Replace("""", "") & "] " & txtLine.Split(",")(12).Replace("""", "")
                Catch ex As Exception
                End Try

                ' The first line is skipped; the second is the leading section's info record.
                txtLine = reader.ReadLine()
                txtLine = reader.ReadLine()

                Dim Nazwa_koduje() As String = txtLine.ToString.Split(",")

                ' Item 0 is field 3, item 1 is field 0 and item 2 is field 1, all unquoted. The
                ' Select Case blocks compare item 0 with program names and item 1 with versions
                ' such as '1.05.1'.
                typ_pliku_EPP = New String() {Nazwa_koduje(3).Replace("""", ""), Nazwa_koduje(0).Replace("""", ""), Nazwa_koduje(1).Replace("""", "")}
                ' One more line is skipped before scanning for [NAGLOWEK] markers.
                txtLine = reader.ReadLine()

                While True
                    txtLine = reader.ReadLine()

                    ' End of file ends parsing, even in the middle of a document.
                    If IsNothing(txtLine) Then
                        Exit While
                    End If


                    ' Lines other than [NAGLOWEK] outside a document are ignored.
                    If txtLine = "[NAGLOWEK]" Then
                        txtLine = reader.ReadLine()
                        ' Nazwy keeps the raw split so the TOWARY test below sees the original
                        ' first field.
                        Dim Nazwy() As String = txtLine.ToString.Split(",")
                        ' Collapses a comma-quote-comma-quote sequence into quote-comma-quote
                        ' before field boundaries are marked.
                        txtLine = txtLine.ToString.Replace(",""," & """", """," & """")
                        ' Marks quoted-field boundaries: quote-comma becomes quote-#, and
                        ' comma-quote becomes #-quote. For example, "FZ","Nazwa, Sp",12 becomes
                        ' "FZ"#"Nazwa, Sp"#12.
                        txtLine = txtLine.ToString.Replace("""" & ",", """#").Replace("," & """", "#" & """")

                        Dim tmp_text() As String = txtLine.ToString.Split("#")
                        txtLine = ""
                        For Each str As String In tmp_text
                            ' A piece with both a quote and a comma is a quoted value with an
                            ' embedded comma, and its commas become spaces so later comma splits
                            ' keep field positions. Unquoted runs such as 12,13 have no quote and
                            ' keep their commas. The example above rejoins as FZ,Nazwa  Sp,12,
                            ' with a trailing comma once quotes are removed.
                            If InStr(str, """", CompareMethod.Binary) > 0 And _
                                InStr(str, ",", CompareMethod.Binary) > 0 Then
                                str = str.Replace(",", " ")
                            End If

                            txtLine = txtLine & str & ","
                        Next

                        txtLine = txtLine.ToString.Replace("""", "")

                        'wczytuję nagłówek dokumentu
                        tbl_Faktury_pos.Add(New Object() {txtLine, New ArrayList})
                        ' The header was stored with an empty item list that the [ZAWARTOSC] block
                        ' replaces; this ReadLine skips the blank line written before [ZAWARTOSC].
                        txtLine = reader.ReadLine()

                        If IsNothing(txtLine) Then
                            Exit While
                        End If

                        'Zapełniam zawartością.
                        While True
                            ' Reads up to [ZAWARTOSC], then collects item lines until the first
                            ' blank line; that blank line also ends this loop.
                            txtLine = reader.ReadLine()

                            If IsNothing(txtLine) Then
                                Exit While
                            End If


                            If txtLine = "[ZAWARTOSC]" Then
                                While True
                                    txtLine = reader.ReadLine()
                                    If IsNothing(txtLine) Then
                                        Exit While
                                    End If

                                    If txtLine <> "" Then
                                        tmp_pozycja.Add(txtLine)
                                    Else
                                        ' tmp_pozycja is shared across documents: it is handed to
                                        ' the current entry and then replaced by a new list, so
                                        ' each document keeps its own items. If the file ends
                                        ' without a blank line, the items collected last are not
                                        ' attached.
                                        tbl_Faktury_pos(tbl_Faktury_pos.Count - 1)(1) = tmp_pozycja
                                        tmp_pozycja = New ArrayList
                                        Exit While
                                    End If
                                End While
                            End If

                            If txtLine = "" Then
                                Exit While
                            End If
                        End While


                        ' For a header whose first field is TOWARY, a following [ZAWARTOSC] block
                        ' is also read into a new tbl_Towary entry, with the same blank-line
                        ' rules.
                        If Nazwy(0).Replace("""", "") = "TOWARY" Then
                            'wczytuję nagłówek dokumentu
                            tbl_Towary_pos.Add(New Object() {txtLine, New ArrayList})
                            txtLine = reader.ReadLine()

                            If IsNothing(txtLine) Then
                                Exit While
                            End If

                            'Zapełniam zawartością.
                            While True
                                txtLine = reader.ReadLine()


                                If IsNothing(txtLine) Then
                                    Exit While
                                End If

                                If txtLine = "[ZAWARTOSC]" Then
                                    While True
                                        txtLine = reader.ReadLine()
                                        If IsNothing(txtLine) Then
                                            Exit While
                                        End If

                                        If txtLine <> "" Then
                                            tmp_pozycja.Add(txtLine)
                                        Else
                                            tbl_Towary_pos(tbl_Towary_pos.Count - 1)(1) = tmp_pozycja
                                            tmp_pozycja = New ArrayList
                                            Exit While
                                        End If
                                    End While
                                End If

                                If txtLine = "" Then
                                    Exit While
                                End If
                            End While

                        End If

                    End If

                End While

                reader.Close()

                ' Lists are published only after the whole file has been read. A failure earlier
                ' leaves tbl_Faktury as the empty list created above.
                tbl_Faktury = tbl_Faktury_pos
                tbl_Towary = tbl_Towary_pos
                ' Button text shows how many documents were kept.
                Button_Zapisz.Text = "Rozpocznij import, liczba dokumentów: " & tbl_Faktury.Count
                Button_Zapisz.Refresh()
                Button_Zapisz.Enabled = True

                My.Application.DoEvents()

            Catch ex As Exception
                ' On any error, whichever streams exist are closed, the progress window is hidden
                ' and the message is shown; the button stays disabled.
                If Not IsNothing(writer) Then writer.Close()
                If Not IsNothing(reader) Then reader.Close()
                Call JK_Progres_Ukryj(JK_Progres)

                Call JK_Bibliotekax_4.Module_Komunikat.JK_Komunikat(JK_Bibliotekax_4.JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Bibliotekax_4.JK_Funkcje_Graficzne._Ikona.Wykrzyknik, "Błąd", ex.Message, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
                Button_Zapisz.Text = "Rozpocznij import"
            End Try
            ' The temporary file is removed after success and after failure; a delete error is
            ' ignored.
            Try
                If System.IO.File.Exists(System.IO.Path.GetTempPath() & OpenFileDialog1.SafeFileName & "_tmp") = True Then
                    System.IO.File.Delete(System.IO.Path.GetTempPath() & OpenFileDialog1.SafeFileName & "_tmp")
                End If
            Catch ex As Exception
            End Try
            Call JK_Progres_Ukryj(JK_Progres)
        End If

    End Sub

    Private Sub Button_Wczytaj_Click(sender As Object, e As EventArgs) Handles Button_Wczytaj.Click
        Call Wczytaj_PLIK()
        Exit Sub
    End Sub

    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click

        Call Zapisz_PLIK()

    End Sub

    ''' <summary>
    ''' Logs in to the company chosen in ComboBox_Bazy_Wielofirmowosc and continues only on success.
    ''' Dekoduj_EDK runs first, then RadioButton_Osobno picks per-document or summary writing. The
    ''' button is then disabled, so the same load cannot be imported twice until Wczytaj_PLIK
    ''' enables it again.
    ''' </summary>
    Private Sub Zapisz_PLIK()
        If JK_Bibliotekax_4.JK_Module_Optima.JK_CDN_Logowanie_OPT("KB;KP", ComboBox_Bazy_Wielofirmowosc, New CDNBase.Application, JK_OPT_Login, False, Nothing, False) = True Then

            Call Dekoduj_EDK()


            If RadioButton_Osobno.Checked Then
                Call Dodaj_EDK()
            Else
                Call Dodaj_EDK_Sumarycznie()
            End If

            Button_Zapisz.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Switches the shared SQL connection to the database named after the ';' in the selected item,
    ''' e.g. 'X;DB1' gives Initial Catalog=DB1. This happens only when _Licencja_WersjaNr is above
    ''' 1, and _Serwer_Integrated_Security picks integrated security or the stored user and
    ''' password.
    ''' </summary>
    Private Sub ComboBox_Bazy_Wielofirmowosc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Bazy_Wielofirmowosc.SelectedIndexChanged
        If _Licencja_WersjaNr > 1 Then
            Dim connString As String = "Data Source=" & _Serwer & ";Initial Catalog=" & ComboBox_Bazy_Wielofirmowosc.Text.Split(";")(1) & ";" & IIf(_Serwer_Integrated_Security = True,
                                                                                                                                                "Integrated Security=True",
                                                                                                                                                "user id=" & _Serwer_User & ";password=" & _Serwer_Haslo).ToString
            Try
                ' Closing an already closed or unset connection may throw; that is ignored so the
                ' new connection can still be opened.
                Connection_Baza.Close()
            Catch ex As Exception
            End Try

            Connection_Baza = New SqlClient.SqlConnection(connString)
            Connection_Baza.Open()
            ' The shared command is rebuilt on the new connection with a 15-second timeout before
            ' Tabela_STAT runs.
            Tabela_WykonajPolecenie_Baza_Command = New SqlClient.SqlCommand
            Tabela_WykonajPolecenie_Baza_Command.Connection = Connection_Baza
            Tabela_WykonajPolecenie_Baza_Command.CommandTimeout = 15
            Tabela_WykonajPolecenie_Baza_Command.CommandType = CommandType.Text
            Call JK_Bibliotekax_4.Module_JK_Tabele.Tabela_STAT()
        End If

        Exit Sub
    End Sub


    ''' <summary>
    ''' Both radio handlers apply the same rule: GroupBox1 is enabled only in per-document mode,
    ''' whichever button raised the event.
    ''' </summary>
    Private Sub RadioButton_Osobno_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Osobno.CheckedChanged
        GroupBox1.Enabled = RadioButton_Osobno.Checked

    End Sub

    Private Sub RadioButton_Sumaryczny_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Sumaryczny.CheckedChanged
        GroupBox1.Enabled = RadioButton_Osobno.Checked

    End Sub

    ''' <summary>
    ''' Builds one Dokument_EDK_Class per loaded document and adds it to pDokumenty_EDK, without
    ''' writing to the database. Each object holds the contractor, number, warehouses, type, dates,
    ''' item amounts and total, using the same file fields as Dodaj_EDK.
    ''' </summary>
    Public Sub Dekoduj_EDK()

        Dim IncludeColumns(), IncludeColumns_Pozycje(), NumericColumns_Pozycje() As Integer

        Select Case typ_pliku_EPP(0)
            Case "IAI-Shop.com", "IdoSell Shop"
                Dim Str_Wersja As String = typ_pliku_EPP(1)
                Select Case Str_Wersja
                    Case "1.05.1"
                        IncludeColumns = New Integer() {13, 17, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {15, 16, 17}
                    Case Else
                        Call JK_Bibliotekax_4.Module_Komunikat.JK_Komunikat(JK_Bibliotekax_4.JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Bibliotekax_4.JK_Funkcje_Graficzne._Ikona.Wykrzyknik, "Uwaga!", "|Plik pochodzi z IAI-Shop / IdoSell Shop  wersja " & typ_pliku_EPP(1) & "||" & _
                        "Wersja ta nie była testowana z aplikacją!" & "|" & _
                        "Podczas importu mogą wystąpić nieprawidłowości odczytu danych." & "||" & _
                        "Aby dostosować aplikację do tej wersji pliku, prześlij przykładowy plik na adres wsparcie@dostawca.example", "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {15, 16, 17}
                End Select

            Case "Subiekt GT", "Kancelaria Komornika - VAT", "Pakiet firmy InsERT", "Nexo", "PYXIS"
                Dim Str_Wersja As String = typ_pliku_EPP(1)
                Select Case Str_Wersja
                    Case "1.05.4", "1.05.1"
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {1, 2, 3}
                    Case "1.04", "1.05", "1.08"
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {57}
                        NumericColumns_Pozycje = New Integer() {15, 16, 17}
                    Case Else
                        Call JK_Bibliotekax_4.Module_Komunikat.JK_Komunikat(JK_Bibliotekax_4.JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Bibliotekax_4.JK_Funkcje_Graficzne._Ikona.Wykrzyknik, "Uwaga!", "|Plik pochodzi z Subiekta GT wersja " & typ_pliku_EPP(1) & "||" & _
                        "Wersja ta nie była testowana z aplikacją!" & "|" & _
                        "Podczas importu mogą wystąpić nieprawidłowości odczytu danych." & "||" & _
                        "Aby dostosować aplikację do tej wersji pliku, prześlij przykładowy plik na adres wsparcie@dostawca.example", "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Bibliotekax_4.JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
                        IncludeColumns = New Integer() {13, 11, 6, 22, 21, 33, 34, 7}
                        IncludeColumns_Pozycje = New Integer() {33}
                        NumericColumns_Pozycje = New Integer() {1, 2, 3}
                End Select
        End Select
        Dim i As Integer = 0
        If tbl_Faktury.Count > 0 Then

            Call Form_Status_Dodaj_Opis("Liczba dokumentów do przeniesienia: " & tbl_Faktury.Count, False, "", False, False)
            If _Czy_Wersja_Demo = True Then Call Form_Status_Dodaj_Opis("#CWersja DEMO przenosi max 10 dokumentów.", False, "", False, False)

            Dim tmp_dokument() As String = Nothing
            Dim liczba As Integer = tbl_Faktury.Count
            For Each row_dokument In tbl_Faktury
                tmp_dokument = row_dokument(0).ToString.Replace("'", "").Replace("""", "").Split(",")

                Try
                    i += 1
                    Call Form_Status_Dodaj_Opis("Generuję zapisy EDK (" & i & " z " & liczba & ") dokument: " & tmp_dokument(0).ToString.Trim & " " & tmp_dokument(6).ToString.Trim & vbNewLine & IIf(tmp_dokument(13).Trim = "", "Paragon", IIf(RadioButton_Nieokreslony.Checked, "!NIEOKREŚLONY!", tmp_dokument(13))), False, "", False, False)
                    TSL_Status.Text = "(" & i & " z " & liczba & ") " & tmp_dokument(0).ToString.Trim & " " & tmp_dokument(6).ToString.Trim & vbNewLine & IIf(tmp_dokument(13).Trim = "", "Paragon", IIf(RadioButton_Nieokreslony.Checked, "!NIEOKREŚLONY!", tmp_dokument(13)))

                    My.Application.DoEvents()

                    Try
                        ' Contractor data comes straight from the file (NIP from the cleaned field
                        ' 17, name from 13, address from 14 to 16), without any database lookup.
                        Dim Ob_EDK As New JK_Bibliotekax_4.JK_Struktury.Dokumenty_EDK_Class.Dokument_EDK_Class
                        Ob_EDK.Podmiot.Kod = tmp_dokument(17).Trim.Replace("-", "").Replace(" ", "").Trim
                        Ob_EDK.Podmiot.Nazwa_rozbij_na_123(tmp_dokument(13))
                        Ob_EDK.Podmiot.NIP_rozbij_na_NIP_i_kraj(tmp_dokument(17).Trim.Replace("-", "").Replace(" ", "").Trim)
                        Ob_EDK.Podmiot.Adres.KodPocztowy = tmp_dokument(15)
                        Ob_EDK.Podmiot.Adres.Miasto = tmp_dokument(14)
                        Ob_EDK.Podmiot.Adres.Ulica = tmp_dokument(16)
                        Ob_EDK.NrDokumentu = tmp_dokument(0).ToString.Trim & " " & tmp_dokument(6).ToString.Trim
                        Ob_EDK.Magazyn_Zrodlowy = _Magazyn_Z
                        Ob_EDK.Magazyn_Docelowy = tmp_dokument(10).ToString.Trim
                        If _Przychodowe.IndexOf(tmp_dokument(0).ToString.Trim) = -1 Then
                            ' Same rule as the writers: 101 for incoming codes, 102 for all
                            ' others.
                            Ob_EDK.TypRejestru = 102
                        Else
                            Ob_EDK.TypRejestru = 101
                        End If
                        Try
                            ' Same eight-digit date rule as Dodaj_EDK; a bad date is logged and
                            ' the object is still added.
                            Ob_EDK.DataDokumentu = CDate(Format(CInt(Mid(tmp_dokument(22).ToString.Trim, 1, 8)), "0000-00-00"))
                            Ob_EDK.DataOperacji = CDate(Format(CInt(Mid(tmp_dokument(22).ToString.Trim, 1, 8)), "0000-00-00"))
                            Ob_EDK.DataWystawienia = CDate(Format(CInt(Mid(tmp_dokument(21).ToString.Trim, 1, 8)), "0000-00-00"))
                        Catch ex As Exception
                            Call Form_Status_Dodaj_Opis("#CBłąd daty! => " & row_dokument(0).ToString, False, "", False, False)
                        End Try

                        ' Each item line is split on commas, and fields 1 to 4 must parse as
                        ' numbers after the decimal-point swap. Otherwise the whole document is
                        ' logged as a generation error and not added.
                        If row_dokument(1).count > 0 Then
                            Call JK_Bibliotekax_4.Module_JK_Funkcje.JK_DoEvents()
                            For Each pozyc_doc As String In row_dokument(1)
                                Dim tmp_c_pozyc() As String = pozyc_doc.Split(",")
                                Dim Ob_EDK_Kwota_pozycji As New JK_Bibliotekax_4.JK_Struktury.KwotyDodatkowe_Class.KwotaDodatkowa_Class
                                Dim Przychod_Nr_Rejestru As Double = tmp_c_pozyc(1).Replace(".", ",")
                                Dim Przychod_Kwota_netto As Double = tmp_c_pozyc(2).Replace(".", ",")
                                Dim Przychod_Kwota_VAT As Double = tmp_c_pozyc(3).Replace(".", ",")
                                Dim Przychod_Kwota_razem As Double = tmp_c_pozyc(4).Replace(".", ",")
                                Ob_EDK_Kwota_pozycji.Konto_WN = 0
                                Ob_EDK_Kwota_pozycji.Konto_MA = 0
                                Ob_EDK_Kwota_pozycji.Kwota = 0

                                Ob_EDK.Add_KwotaDodatkowa(Ob_EDK_Kwota_pozycji)
                                Call JK_Bibliotekax_4.Module_JK_Funkcje.JK_DoEvents()
                            Next
                        End If

                        Ob_EDK.Platnosci = 0
                        ' Total comes from field 30, as in Dodaj_EDK.
                        Ob_EDK.Kwota = tmp_dokument(30).ToString.Trim.Replace(".", ",")

                        ' Added only when every step above succeeded.
                        pDokumenty_EDK.AddNew(Ob_EDK)
                        Call JK_Bibliotekax_4.Module_JK_Funkcje.JK_DoEvents()

                    Catch ex As Exception
                        If Not IsNothing(ex.InnerException) Then
                            Call Form_Status_Dodaj_Opis("#CBłąd generowania zapisu EDK! " & vbNewLine & ex.Message & vbNewLine & ex.InnerException.Message & vbNewLine & row_dokument(0).ToString(), False, "", False, False)

                        Else
                            Call Form_Status_Dodaj_Opis("#CBłąd generowania zapisu EDK! " & vbNewLine & ex.Message & vbNewLine & row_dokument(0).ToString(), False, "", False, False)

                        End If
                    End Try


                    ' Demo cap counts attempted documents, as in the writers.
                    If i >= 10 And _Czy_Wersja_Demo = True Then
                        Call Form_Status_Dodaj_Opis("#CWersja DEMO przenosi max 10 dokumentów!", False, "", False, False)
                        Exit For
                    End If
                Catch ex As Exception
                    Call Form_Status_Dodaj_Opis("#CBłąd! => " & row_dokument(0).ToString, False, "", False, False)

                End Try


            Next

            My.Application.DoEvents()
        End If

        TSL_Status.Visible = True
        TSL_Status.Text = ""

        Exit Sub

    End Sub



End Class
