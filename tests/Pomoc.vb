Imports JK_ImportEDK_rVAT
Imports JK_Bibliotekax_4

''' <summary>What the tests share: the program's form, its dialogs answered, rVAT files and the register read back.</summary>
Public Module Pomoc
    ''' <summary>Form1 opened as the program opens it.</summary>
    Public Function Program() As Form1
        Okno_Status?.Close()
        Dim forma As New Form1
        forma.Show()
        Application.DoEvents()
        Return forma
    End Function

    Public Sub Zamknij(forma As Form1)
        forma.Close()
        Application.DoEvents()
    End Sub

    Public Function Kontrolka(forma As Form, nazwa As String) As Object
        Return forma.Controls.Find(nazwa, True)(0)
    End Function

    Private Function Wszystkie(kontrolka As Control) As IEnumerable(Of Control)
        Return kontrolka.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(Wszystkie(k)))
    End Function

    ''' <summary>
    ''' Runs the action and answers each window that has an OK button meanwhile: the file dialog
    ''' with the file (cancelled when there is none), a message with OK. Returns the messages.
    ''' </summary>
    Public Function Odpowiadaj(akcja As Action, Optional plik As String = Nothing) As List(Of String)
        Dim komunikaty As New List(Of String)
        Dim znane = Application.OpenForms.Cast(Of Form).ToList
        Dim zegar As New Timer With {.Interval = 100}
        AddHandler zegar.Tick,
            Sub()
                For Each okno In Application.OpenForms.Cast(Of Form).Except(znane).ToList
                    znane.Add(okno)
                    If okno.AcceptButton Is Nothing Then Continue For
                    Dim nazwa_pliku = Wszystkie(okno).OfType(Of ComboBox).FirstOrDefault(Function(k) k.Text = "*.txt")
                    If nazwa_pliku Is Nothing Then
                        komunikaty.Add(okno.Text & ": " & String.Join(" ", Wszystkie(okno).OfType(Of Label).Select(Function(k) k.Text)))
                    ElseIf plik Is Nothing Then
                        CType(okno.CancelButton, Button).PerformClick()
                        Continue For
                    Else
                        nazwa_pliku.Text = plik
                    End If
                    CType(okno.AcceptButton, Button).PerformClick()
                Next
            End Sub
        zegar.Start()
        akcja()
        zegar.Stop()
        Return komunikaty
    End Function

    ''' <summary>An rVAT file in Windows-1250: the [INFO] line of the given program version, then the sections.</summary>
    Public Function Plik_rVAT(wersja As String, ParamArray sekcje() As String) As String
        Dim sciezka = IO.Path.Combine(IO.Path.GetTempPath, "rVAT_" & Guid.NewGuid.ToString("N") & ".txt")
        IO.File.WriteAllText(sciezka, "[INFO]" & vbCrLf & """" & wersja & """,3,1250,""Subiekt GT"",""Pra"",""FIRMA"",""Firma Demo"",""Kraków"",""30-001"",""Długa 5"",""1234567890"",""MAG"",""Magazyn główny"","""",""""" &
                             vbCrLf & vbCrLf & String.Join("", sekcje), Text.Encoding.GetEncoding(1250))
        Return sciezka
    End Function

    ''' <summary>A document section: header columns 0, 6, 10, 13-17, 21, 22 (yyyyMMdd), 29 and 30, then its item lines.</summary>
    Public Function Dokument(typ As String, numer As String, magazyn As String, nazwa As String, nip As String, data As String, kwota As String, ParamArray pozycje() As String) As String
        Dim pola = Enumerable.Repeat("", 36).ToArray
        pola(0) = """" & typ & """"
        pola(6) = """" & numer & """"
        pola(10) = """" & magazyn & """"
        pola(13) = """" & nazwa & """"
        pola(14) = """Kraków"""
        pola(15) = """30-001"""
        pola(16) = """Długa 5"""
        pola(17) = """" & nip & """"
        pola(21) = data.Substring(0, 6) & "01000000"
        pola(22) = data & "120000"
        pola(29) = kwota
        pola(30) = kwota
        Return "[NAGLOWEK]" & vbCrLf & String.Join(",", pola) & vbCrLf & vbCrLf & "[ZAWARTOSC]" & vbCrLf & String.Join("", pozycje.Select(Function(p) p & vbCrLf)) & vbCrLf
    End Function

    ''' <summary>The register entries written after the entry Od, read back from the company database.</summary>
    Public Function Zapisy(Od As Integer) As List(Of String)
        Return Tabela_Select("*", "cdn.EwidencjaDodatkowa LEFT JOIN cdn.FormyPlatnosci ON FPl_FPlID = Edk_FPlID", "Edk_EdkID > " & Od, "Edk_EdkID", False, 0).Rows.Cast(Of DataRow).Select(
            Function(w) String.Join("|", CStr(w("Edk_NumerObcy")).Replace("(" & w("Edk_NumerNr") & ")", "(Nr)"), w("Edk_Rejestr"), w("Edk_Typ"), w("Edk_MagazynZrodlowy"), w("Edk_MagazynDocelowy"),
                                    Format(w("Edk_DataDok"), "yyyy-MM-dd"), Format(w("Edk_DataOpe"), "yyyy-MM-dd"), Format(w("Edk_DataWys"), "yyyy-MM-dd"),
                                    Format(w("Edk_KwotaRazem"), "0.00"), w("Edk_PodmiotTyp"), w("Edk_PodmiotID"), w("FPl_Nazwa"))).ToList
    End Function

    Public Function Ostatni_Zapis() As Integer
        Return Tabela_Select("COALESCE(MAX(Edk_EdkID), 0)", "cdn.EwidencjaDodatkowa", "", "", False, 0).Rows(0)(0)
    End Function
End Module
