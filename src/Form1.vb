' Holds the form's controls and timers, a cancel flag that other code can reset, and the handler
' that lets the user choose an installation folder. The text of the lang label acts as a language
' switch: "1" selects English strings and any other value selects German. A chosen folder is
' normalised to end in a backslash and written to TextBox1. LinkLabel2 is then enabled, TextBox1
' is made visible and Label9 is relabelled for a user-defined path.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "design-code"

    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents Step1 As Panel
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents Button2 As Button
    Friend WithEvents Step2 As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents Step3 As Panel
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents Label5 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Timer2 As Timer
    Friend WithEvents Step0 As Panel
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents LinkLabel2 As LinkLabel
    Friend WithEvents Label9 As Label
    Friend WithEvents lang As Label
    Friend WithEvents focusPanel As Panel
    Friend WithEvents LinkLabel3 As LinkLabel
    Friend WithEvents Label4 As Label
    Friend WithEvents Timer3 As Timer
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents Timer4 As Timer
    Friend WithEvents Label10 As Label
    Friend WithEvents OCx64_Logo As PictureBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents LinkLabel4 As LinkLabel
    Friend WithEvents Label12 As Label
    Friend WithEvents marginCalc As Label
    Friend WithEvents colorPanel As Panel
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Timer5 As Timer
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Timer6 As Timer
    Friend WithEvents dpiMeasure As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents LogoNoZoom As PictureBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Tafel As Panel
    Friend WithEvents Label8 As Label
    Friend WithEvents Timer7 As Timer
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents dekorGrid As PictureBox
    Friend WithEvents dpiDekorMeasure As PictureBox

    ''' <summary>
    ''' Declared without a type, so the field is an Object that starts as Nothing until
    ''' unsetCancelInst stores the Integer 0 in it.
    ''' </summary>
    Dim cancelInst
    Public Sub unsetCancelInst()
        cancelInst = 0
    End Sub


    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        ' An exception in any statement below is ignored, and execution continues with the next
        ' statement.
        On Error Resume Next

        ' Only a left click opens the dialog; clicks with other buttons do nothing.
        If e.Button = Windows.Forms.MouseButtons.Left Then

            Label15.Visible = False

            If lang.Text = "1" Then
                FolderBrowserDialog1.Description = "Where should the application be installed?"
            Else
                FolderBrowserDialog1.Description = "Wohin soll die Anwendung installiert werden?"
            End If

            Dim folder As String

            ' Opening the dialog at the path already in TextBox1 lets the user adjust the current
            ' choice instead of starting over.
            FolderBrowserDialog1.SelectedPath = TextBox1.Text

            ' On Cancel nothing changes, so TextBox1, LinkLabel2 and Label9 keep their previous
            ' state.
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                folder = FolderBrowserDialog1.SelectedPath

                ' This guarantees exactly one trailing separator: "C:\Apps" becomes "C:\Apps\",
                ' and a drive root such as "C:\" stays as it is.
                If Strings.Right(folder, 1) = "\" Then
                Else
                    folder = folder & "\"
                End If

                TextBox1.Text = folder

                ' These updates run only after a folder is accepted, so LinkLabel2 stays disabled
                ' until the user has picked a custom path.
                LinkLabel2.Enabled = True
                TextBox1.Visible = True

                If lang.Text = "1" Then
                    Label9.Text = "Install the application on a user-defined path:"
                Else
                    Label9.Text = "Die Anwendung in einen benutzerdefinierten Installationspfad installieren:"
                End If

            End If
        End If
    End Sub

#End Region

End Class
