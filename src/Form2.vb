''' <summary>
''' Language dialog of a fresh install: Deutsch or English. Only OK lets the setup go on; closing
''' it any other way leaves cancelInst at 1 and ends the setup.
''' </summary>
Public Class Form2
    Inherits System.Windows.Forms.Form

    Friend WithEvents RadioButton1 As New RadioButton With {.Text = "Deutsch", .Checked = True, .Location = New Point(30, 50), .AutoSize = True}
    Friend WithEvents RadioButton2 As New RadioButton With {.Text = "English", .Location = New Point(30, 75), .AutoSize = True}
    Friend WithEvents Label1 As New Label With {.Text = "Sprache wählen / Choose language:", .Location = New Point(20, 20), .AutoSize = True}
    Friend WithEvents Button1 As New Button With {.Text = "OK", .Location = New Point(180, 110)}
    Friend WithEvents Timer2 As New Timer With {.Interval = 100}

    Public Sub New()
        Text = "Setup"
        ClientSize = New Size(270, 145)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False : MinimizeBox = False
        AcceptButton = Button1
        Controls.AddRange(New Control() {Label1, RadioButton1, RadioButton2, Button1})
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        On Error Resume Next
        If RadioButton2.Checked Then Form1.lang.Text = "1" Else Form1.lang.Text = "0"
        Form1.unsetCancelInst()
        Close()
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        On Error Resume Next
        ' One-shot: brings the dialog to the front once, then stops.
        Timer2.Enabled = False
        Activate()
    End Sub
End Class
