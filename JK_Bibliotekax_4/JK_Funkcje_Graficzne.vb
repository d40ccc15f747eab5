Public Module JK_Funkcje_Graficzne
    Public Enum _Tlo
        Czerwony
    End Enum

    Public Enum _Ikona
        Wykrzyknik
    End Enum

    Public Enum _Button_Ikona
        Brak
        OK
    End Enum

    ''' <summary>
    ''' Hover effect on the form's buttons: a button is flat, showing its FlatAppearance border, while
    ''' the mouse is over it.
    ''' </summary>
    Public Sub JK_Dodaj_Handler_MouseEnter_Leave(Forma As Form)
        For Each przycisk In Forma.Controls.OfType(Of Button)()
            AddHandler przycisk.MouseEnter, Sub(sender, e) sender.FlatStyle = FlatStyle.Flat
            AddHandler przycisk.MouseLeave, Sub(sender, e) sender.FlatStyle = FlatStyle.Standard
        Next
    End Sub
End Module
