''' <summary>
''' The base form of the programs: a status strip on top (server and database, see Tabela_STAT) and
''' one at the bottom holding TSL_Status.
''' </summary>
Public Class Form_Pusta
    Inherits Form

    Public SS_Gorny As New StatusStrip With {.Dock = DockStyle.Top, .Visible = False}
    Public SS_Dolny As New StatusStrip With {.Visible = False}
    Public TSL_Status As New ToolStripStatusLabel
    Public _Form_Opcje As New PictureBox With {.Size = New Size(16, 16)}

    Public Sub New()
        SS_Dolny.Items.Add(TSL_Status)
        Controls.Add(_Form_Opcje)
        Controls.Add(SS_Gorny)
        Controls.Add(SS_Dolny)
    End Sub
End Class
