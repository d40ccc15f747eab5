''' <summary>The status window beside the program's form: a line for each step.</summary>
Public Class Form_Status
    Inherits Form

    Public Opis As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}

    Public Sub New()
        Text = "Status"
        StartPosition = FormStartPosition.Manual
        ClientSize = New Size(460, 332)
        Controls.Add(Opis)
    End Sub
End Class

Public Module Module_Status
    Public Okno_Status As Form_Status

    ''' <summary>
    ''' Appends the line to the status window, shown beside the program's form; a line starting
    ''' "#C" is shown red, without the marker.
    ''' </summary>
    Public Sub Form_Status_Dodaj_Opis(Opis As String, Wyczysc As Boolean, Plik As String, Zapisz As Boolean, Ukryj As Boolean)
        If Okno_Status Is Nothing OrElse Okno_Status.IsDisposed Then
            Okno_Status = New Form_Status
            Okno_Status.Location = New Point(Application.OpenForms(0).Right, Application.OpenForms(0).Top)
            Okno_Status.Show()
        End If
        With Okno_Status.Opis
            .SelectionStart = .TextLength
            .SelectionColor = If(Opis.StartsWith("#C"), Color.Red, Color.Black)
            .SelectedText = If(Opis.StartsWith("#C"), Opis.Substring(2), Opis) & vbNewLine
        End With
    End Sub
End Module
