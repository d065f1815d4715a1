''' <summary>
''' Base window of the library's programs: status strips at the top and at the bottom, with the
''' status label, hidden until the program shows them.
''' </summary>
Public Class Form_Pusta
    Inherits Form
    Public SS_Gorny As New StatusStrip With {.Dock = DockStyle.Top, .Visible = False}
    Public SS_Dolny As New StatusStrip With {.Visible = False}
    Public TSL_Status As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
    Public _Form_Opcje As New Panel With {.Visible = False}

    Public Sub New()
        SS_Dolny.Items.Add(TSL_Status)
        Controls.AddRange({_Form_Opcje, SS_Gorny, SS_Dolny})
    End Sub
End Class

''' <summary>Progress window shown over a form while it works.</summary>
Public Class JK_Progress
    Inherits Form

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False
        Size = New Size(240, 24)
        Controls.Add(New ProgressBar With {.Dock = DockStyle.Fill, .Style = ProgressBarStyle.Marquee})
    End Sub
End Class

''' <summary>Status window beside the main form that lists, line by line, what the work did.</summary>
Public Class Form_Status
    Inherits Form
    Public Opis As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}

    Public Sub New()
        Text = "Status"
        StartPosition = FormStartPosition.Manual
        Size = New Size(500, 375)
        Controls.Add(Opis)
    End Sub
End Class

''' <summary>Message window: a coloured background, the message and an OK button.</summary>
Public Class Form_Komunikat
    Inherits Form

    Public Sub New(Tlo As Color, Tytul As String, Tresc As String)
        Text = Tytul
        BackColor = Tlo
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(400, 180)
        Dim OK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom, .BackColor = SystemColors.Control}
        Controls.Add(New Label With {.Text = Tresc, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
        Controls.Add(OK)
        AcceptButton = OK
    End Sub
End Class
