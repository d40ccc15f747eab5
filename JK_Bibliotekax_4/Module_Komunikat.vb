Public Module Module_Komunikat
    ''' <summary>
    ''' Shows a modal message: the title, the text with '|' as a line break, and an OK button. The
    ''' other arguments choose looks and buttons that the programs here don't use.
    ''' </summary>
    Public Function JK_Komunikat(Tlo As JK_Funkcje_Graficzne._Tlo, Ikona As JK_Funkcje_Graficzne._Ikona, Tytul As String, Tekst As String,
                                 Przycisk1_Tekst As String, Przycisk1_Ikona As JK_Funkcje_Graficzne._Button_Ikona,
                                 Przycisk2_Tekst As String, Przycisk2_Ikona As JK_Funkcje_Graficzne._Button_Ikona,
                                 Modalny As Boolean, Czas As Integer, Wynik_Domyslny As DialogResult, Szerokosc As Integer,
                                 Przycisk3_Tekst As String, Przycisk3_Ikona As JK_Funkcje_Graficzne._Button_Ikona, Wlasciciel As Form) As DialogResult
        Using okno As New Form With {.Text = Tytul, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterScreen,
                                       .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False, .AutoSize = True,
                                       .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Padding = New Padding(0, 0, 12, 12)}
            Dim tresc As New Label With {.Text = Tekst.Replace("|", vbNewLine), .AutoSize = True, .Location = New Point(12, 12)}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            okno.Controls.Add(tresc)
            okno.Controls.Add(ok)
            ok.Location = New Point(12, tresc.PreferredHeight + 24)
            okno.AcceptButton = ok
            Return okno.ShowDialog()
        End Using
    End Function
End Module
