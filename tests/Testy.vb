Imports JK_ImportEDK_rVAT
Imports JK_Bibliotekax_4

Public Class Start
    <Fact>
    Public Sub Otwiera_sie_polaczony_z_baza_firmy_z_rodzajami_dokumentow_z_ustawien()
        ' Removing both values makes the program store its defaults, since AddNew writes a default
        ' only when nothing is stored yet.
        Using klucz = JK_Rejestry.Klucz()
            klucz.DeleteValue("Dokumenty przychodowe", False)
            klucz.DeleteValue("Dokumenty rozchodowe", False)
        End Using
        Dim forma = Program()
        Try
            Assert.StartsWith("Import EDK z rVAT [DEMO ver.", forma.Text)
            Assert.Contains("Baza: firma_demo", forma.SS_Gorny.Items(0).Text)
            ' Items come from cdn.Bazy ordered by Baz_Nazwa, so "Druga" sorts before "Firma".
            Assert.Equal({"Druga Firma S.A.;firma_druga", "Firma Demo Sp. z o.o.;firma_demo"}, forma.ComboBox_Bazy_Wielofirmowosc.Items.Cast(Of String))
            ' The selected item is the one whose database equals the connected one.
            Assert.Equal("Firma Demo Sp. z o.o.;firma_demo", forma.ComboBox_Bazy_Wielofirmowosc.Text)
            Assert.Equal({"PZ", "PW", "PX", "MMP"}, forma._Przychodowe.Cast(Of String))
            Assert.Equal({"RX", "RW", "WZ", "VWZ", "MMW", "ZW"}, forma._Rozchodowe.Cast(Of String))
        Finally
            Zamknij(forma)
        End Try
        ' A stored value wins over the default: the next start must show only PZ and PW.
        Rejestr_Zapisz("Dokumenty przychodowe", "PZ;PW", False)
        forma = Program()
        Try
            Assert.Equal({"PZ", "PW"}, forma._Przychodowe.Cast(Of String))
        Finally
            Zamknij(forma)
            ' The value written back is the default list, so later tests see the same kinds as a
            ' fresh start.
            Rejestr_Zapisz("Dokumenty przychodowe", "PZ;PW;PX;MMP", False)
        End Try
    End Sub

    <Fact>
    Public Sub Bez_bazy_pokazuje_blad_polaczenia()
        ' ConfigurationManager reads the config file of its own AppDomain. A copy with the port
        ' "55432" replaced by "1" in a new domain makes the connection fail there, while this
        ' domain stays connected.
        Dim ustawienia = IO.Path.GetTempFileName
        IO.File.WriteAllText(ustawienia, IO.File.ReadAllText(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile).Replace("""55432""", """1"""))
        Dim domena = AppDomain.CreateDomain("Bez bazy", Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = ustawienia})
        Try
            ' Results come back through the domain's data slots, since Polacz runs in the other
            ' domain.
            domena.DoCallBack(AddressOf Polacz)
            Assert.Equal(False, domena.GetData("Tag"))
            ' Odpowiadaj records the message as its title and text, and the title is the one
            ' Ustal_Connection's catch shows.
            Assert.StartsWith("Błąd połączenia z bazą danych", Assert.Single(domena.GetData("Komunikaty")))
        Finally
            AppDomain.Unload(domena)
        End Try
    End Sub

    Private Shared Sub Polacz()
        Dim forma As New Form_Pusta
        ' Odpowiadaj clicks OK on the modal message, so Ustal_Connection can return.
        AppDomain.CurrentDomain.SetData("Komunikaty", Odpowiadaj(Sub() Ustal_Connection(forma, True, "KB;KP", True)).ToArray)
        AppDomain.CurrentDomain.SetData("Tag", forma.Tag)
    End Sub
End Class

Public Class Wczytywanie
    <Fact>
    Public Sub Wczytuje_dokumenty_skonfigurowanych_rodzajow_do_ostatniego()
        ' FV is not among the configured kinds, so only the PZ and the item-less WZ count.
        Dim plik = Plik_rVAT("1.05.1",
                             Dokument("PZ", "PZ 1/2026", "MAG1", "Hurtownia, Spółka z o.o.", "", "20261115", "100.50", "1,23.00,100.50,23.12,123.62"),
                             Dokument("FV", "FV 1/2026", "MAG1", "Klient", "", "20261115", "10.00", "1,23.00,10.00,2.30,12.30"),
                             Dokument("WZ", "WZ 1/2026", "MAG1", "Odbiorca", "", "20261116", "7.10"))
        Dim forma = Program()
        Dim pokazany As Integer = 0
        ' This counts each time the wait window becomes visible.
        AddHandler forma.JK_Progres.VisibleChanged, Sub() If forma.JK_Progres.Visible Then pokazany += 1
        Try
            Assert.Empty(Odpowiadaj(AddressOf forma.Button_Wczytaj.PerformClick, plik))
            Assert.True(forma.Button_Zapisz.Enabled)
            Assert.Equal("Rozpocznij import, liczba dokumentów: 2", forma.Button_Zapisz.Text)
            ' Loading again must show the same window once more, making two shows in all, and hide
            ' it afterwards.
            Assert.Empty(Odpowiadaj(AddressOf forma.Button_Wczytaj.PerformClick, plik))
            Assert.Equal(2, pokazany)
            Assert.False(forma.JK_Progres.Visible)
        Finally
            Zamknij(forma)
        End Try
    End Sub

    <Fact>
    Public Sub Anulowanie_nic_nie_zmienia_a_plik_nie_do_odczytu_pokazuje_blad()
        Dim pusty = Plik_rVAT("1.05.1")
        ' Emptying the file leaves it without even an [INFO] section.
        IO.File.WriteAllText(pusty, "")
        Dim forma = Program()
        Try
            ' With no file given, the file dialog is cancelled: no message appears and nothing
            ' changes.
            Assert.Empty(Odpowiadaj(AddressOf forma.Button_Wczytaj.PerformClick))
            Assert.StartsWith("Błąd", Assert.Single(Odpowiadaj(AddressOf forma.Button_Wczytaj.PerformClick, pusty)))
            ' After the failed read, the import button stays disabled and shows no count.
            Assert.False(forma.Button_Zapisz.Enabled)
            Assert.Equal("Rozpocznij import", forma.Button_Zapisz.Text)
        Finally
            Zamknij(forma)
        End Try
    End Sub
End Class

Public Class Import
    ''' <summary>Opens the file in the program, sets the options and imports: the messages and the entries written.</summary>
    Private Function Importuj(plik As String, ParamArray opcje() As String) As (Komunikaty As List(Of String), Zapisy As List(Of String))
        Dim forma = Program()
        Try
            ' Only entries with a higher ID than the last one before the import belong to it.
            Dim od = Ostatni_Zapis()
            Assert.Empty(Odpowiadaj(AddressOf forma.Button_Wczytaj.PerformClick, plik))
            For Each opcja In opcje
                ' Kontrolka returns Object, so Checked is set late-bound.
                Kontrolka(forma, opcja).Checked = True
            Next
            ' Every call that passes options includes RadioButton_Osobno, so GroupBox1 is expected
            ' enabled exactly when options were given.
            Assert.Equal(opcje.Length > 0, Kontrolka(forma, "GroupBox1").Enabled)
            ' Tuple elements are evaluated in order, so the entries are read after the import's
            ' messages, while the form is still open.
            Return (Odpowiadaj(AddressOf forma.Button_Zapisz.PerformClick), Zapisy(od))
        Finally
            Zamknij(forma)
        End Try
    End Function

    <Fact>
    Public Sub Sumarycznie_jeden_zapis_na_rodzaj_miesiac_i_magazyn()
        Dim plik = Plik_rVAT("1.05.1",
                             Dokument("PZ", "PZ 1/11/2026", "MAG1", "A", "", "20261103", "100.50", "1,23.00,100.50,23.12,123.62"),
                             Dokument("PZ", "PZ 2/11/2026", "MAG1", "B", "", "20261120", "20.25"),
                             Dokument("PZ", "PZ 3/11/2026", "MAG2", "C", "", "20261121", "10.00"),
                             Dokument("PZ", "PZ 1/12/2026", "MAG1", "D", "", "20261202", "5.00"),
                             Dokument("WZ", "WZ 1/11/2026", "MAG1", "E", "", "20261105", "7.10"),
                             Dokument("WZ", "WZ 2/11/2026", "MAG1", "F", "", "20261106", "abc"))
        ' The MAG1 November PZs sum to 100.50 + 20.25 = 120.75. MAG2 and December get entries of
        ' their own, each dated the last day of its month. The WZ with amount "abc" is not
        ' written.
        Dim import = Importuj(plik)
        Assert.Empty(import.Komunikaty)
        ' Zapisy replaces the register number by "(Nr)" because it depends on earlier runs. The
        ' decimal comma comes from formatting in the current culture.
        Assert.Equal({"PZ 2026-11 [liczba dok.:2] (Nr)|PRZYCHODY|101|[MAG] Magazyn główny|MAG1|2026-11-30|2026-11-30|2026-11-30|120,75|1|1|gotówka",
                      "PZ 2026-11 [liczba dok.:1] (Nr)|PRZYCHODY|101|[MAG] Magazyn główny|MAG2|2026-11-30|2026-11-30|2026-11-30|10,00|1|1|gotówka",
                      "PZ 2026-12 [liczba dok.:1] (Nr)|PRZYCHODY|101|[MAG] Magazyn główny|MAG1|2026-12-31|2026-12-31|2026-12-31|5,00|1|1|gotówka",
                      "WZ 2026-11 [liczba dok.:1] (Nr)|KOSZTY|102|[MAG] Magazyn główny|MAG1|2026-11-30|2026-11-30|2026-11-30|7,10|1|1|gotówka"}, import.Zapisy)
        Dim status = Okno_Status.Opis
        ' Split yields one more part than the occurrences, so Skip(1) being single means the error
        ' line appears exactly once.
        Assert.Single(Split(status.Text, "Błąd generowania zapisu EDK!").Skip(1))
        Assert.DoesNotContain("#C", status.Text)
        ' The "#C" marker is stripped, but the line after it stays red.
        status.Select(status.Text.IndexOf("Błąd! => "), 5)
        Assert.Equal(Drawing.Color.Red, status.SelectionColor)
    End Sub

    <Fact>
    Public Sub Nieznana_wersja_ostrzega_i_importuje_wedlug_mapy_zastepczej()
        ' An unknown version 1.09 gives two messages, yet the document is still imported as a
        ' 1.05.1 file would be.
        Dim import = Importuj(Plik_rVAT("1.09", Dokument("PZ", "PZ 1/10/2026", "MAG1", "A", "", "20261003", "1.50")))
        Assert.Equal(2, import.Komunikaty.Count)
        Assert.All(import.Komunikaty, Sub(k) Assert.Contains("wersja 1.09", k))
        Assert.Equal({"PZ 2026-10 [liczba dok.:1] (Nr)|PRZYCHODY|101|[MAG] Magazyn główny|MAG1|2026-10-31|2026-10-31|2026-10-31|1,50|1|1|gotówka"}, import.Zapisy)
    End Sub

    <Fact>
    Public Sub Wersja_DEMO_przenosi_najwyzej_10_zapisow()
        ' Each document has its own warehouse, so even summary mode would make 11 entries; DEMO
        ' writes 10.
        Dim plik = Plik_rVAT("1.05.1", Enumerable.Range(1, 11).Select(Function(n) Dokument("PZ", "PZ " & n, "MAG" & n, "A", "", "20260901", "1.00")).ToArray)
        Assert.Equal(10, Importuj(plik).Zapisy.Count)
        Assert.Contains("Wersja DEMO przenosi max 10 dokumentów!", Okno_Status.Opis.Text)
    End Sub

    <Fact>
    Public Sub Osobno_kontrahent_znaleziony_po_NIP_zalozony_albo_nieokreslony()
        ' Nine random digits plus "1" make a ten-digit NIP that differs between runs, so a new
        ' contractor is needed. The space after "PL" is absent from the stored NipE.
        Dim nip = "PL " & New Random().Next(100000000, 999999999) & "1"
        Dim plik = Plik_rVAT("1.05.1",
                             Dokument("PZ", "PZ 1/2026", "MAG1", "Hurtownia", "525-000-11-22", "20261115", "123.62", "1,23.00,100.50,23.12,123.62"),
                             Dokument("WZ", "WZ 7/2026", "MAG2", "Przedsiębiorstwo Handlowo-Usługowe ABC, Spółka Komandytowa z siedzibą w Krakowie przy ulicy Długiej 5", nip, "20261116", "50.00"),
                             Dokument("PZ", "PZ 2/2026", "MAG1", "", "", "20261117", "1.00"))
        Dim import = Importuj(plik, "RadioButton_Osobno")
        Assert.Empty(import.Komunikaty)
        Dim kontrahent = Tabela_Select("Knt_KntID, Knt_Kod, Knt_Nazwa1, Knt_Nazwa2, Knt_Nazwa3, Knt_NipKraj, Knt_Nip, Knt_KodPocztowy, Knt_Miasto, Knt_Ulica", "cdn.Kontrahenci",
                                       "Knt_NipE = '" & nip.Replace(" ", "") & "'", "", False, 0).Rows.Cast(Of DataRow).Single
        ' Skip(1) drops the ID. The name splits into 46-, 44- and 9-character lines, because
        ' adding "Komandytowa" to line one gives 58 and adding "Długiej" to line two gives 52.
        Assert.Equal({nip.Replace(" ", ""), "Przedsiębiorstwo Handlowo-Usługowe ABC Spółka", "Komandytowa z siedzibą w Krakowie przy ulicy", "Długiej 5", "PL", nip.Substring(3), "30-001", "Kraków", "Długa 5"},
                     kontrahent.ItemArray.Skip(1))
        ' In this mode each document gets its own entry, numbered by type and number without a
        ' count. The issue date is the first of the month and there is no payment form. A document
        ' without a NIP gets subject 1.
        Dim zapisy = {"PZ PZ 1/2026|PRZYCHODY|101|[MAG] Magazyn główny|MAG1|2026-11-15|2026-11-15|2026-11-01|123,62|1|2|",
                      "WZ WZ 7/2026|KOSZTY|102|[MAG] Magazyn główny|MAG2|2026-11-16|2026-11-16|2026-11-01|50,00|1|" & kontrahent(0) & "|",
                      "PZ PZ 2/2026|PRZYCHODY|101|[MAG] Magazyn główny|MAG1|2026-11-17|2026-11-17|2026-11-01|1,00|1|1|"}
        Assert.Equal(zapisy, import.Zapisy)

        ' A second import finds the contractor by NIP and writes the same entries with the same
        ' subject ID.
        import = Importuj(plik, "RadioButton_Osobno")
        Assert.Empty(import.Komunikaty)
        Assert.Equal(zapisy, import.Zapisy)

        ' With RadioButton_Nieokreslony, a new NIP gives subject 1 instead of creating a
        ' contractor.
        import = Importuj(Plik_rVAT("1.05.1", Dokument("PZ", "PZ 3/2026", "MAG1", "Nowy", "PL" & New Random().Next(100000000, 999999999) & "2", "20261118", "2.00")),
                          "RadioButton_Osobno", "RadioButton_Nieokreslony")
        Assert.Empty(import.Komunikaty)
        Assert.Equal({"PZ PZ 3/2026|PRZYCHODY|101|[MAG] Magazyn główny|MAG1|2026-11-18|2026-11-18|2026-11-01|2,00|1|1|"}, import.Zapisy)
    End Sub
End Class
