''' <summary>The "please wait" window shown while a program works.</summary>
Public Class JK_Progress
    Inherits Form

    Public Sub New()
        Text = "Proszę czekać..."
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False
        ControlBox = False
        ClientSize = New Size(260, 60)
        Controls.Add(New Label With {.Text = "Trwa wczytywanie, proszę czekać...", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub
End Class

Public Module Module_JK_Progress
    ''' <summary>Shows the window centred over the form.</summary>
    Public Sub JK_Progres_Pokaz_Center_Form(Forma As Form, Progres As JK_Progress)
        ' Centring uses integer division on outer sizes: a form at Left 100 and Width 600 with a
        ' window 300 wide gives Left 100 + 150 = 250.
        Progres.Location = New Point(Forma.Left + (Forma.Width - Progres.Width) \ 2, Forma.Top + (Forma.Height - Progres.Height) \ 2)
        ' As an owned window it stays in front of the form and goes when the form closes.
        Progres.Owner = Forma
        Progres.Show()
        ' Refresh paints it now, because the caller's work may keep the message loop busy.
        Progres.Refresh()
    End Sub

    Public Sub JK_Progres_Ukryj(Progres As JK_Progress)
        ' Hide keeps the window, so it can be shown again.
        Progres.Hide()
    End Sub
End Module
