' Drives the setup wizard's button-driven flow, in which Button2 either moves through the panels
' Step0 to Step3 or, once labelled Finish or Beenden, saves a default design, optionally starts
' the installed program and exits. The untyped fields curStep, isUpdate, repair, readyToQuit and
' quitting act as flags shared with the rest of the form: curStep picks the next panel, and
' isUpdate sends step 0 straight to step 3. The form-closing handler reads readyToQuit, which is
' set before each deliberate Application.Exit so that no abort prompt appears. encpats fills pats
' with a time-stamped string whose characters are shifted and padded with random letters.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Dim curStep, isUpdate, repair As Object
    Dim verinfo As String, datum As String, pats As String
    Dim quitting, readyToQuit As Object

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        On Error Resume Next
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        If Button2.Text = "Beenden" Or Button2.Text = "Finish" Then
            Me.Cursor = Cursors.WaitCursor
            If CheckBox2.Visible Then
                ' A default design is written only when none is stored yet, so a design picked on
                ' the colour panel is kept.
                If GetSetting("Operation Center x64 Platform", "Settings", "Design", "_notset") = "_notset" Then
                    SaveSetting("Operation Center x64 Platform", "Settings", "Design", "Dunkelgrau")
                End If
            End If
            If CheckBox2.Checked And CheckBox2.Visible Then
                CheckBox2.Enabled = False : Label4.Enabled = False : LinkLabel3.Enabled = False
                If lang.Text = "1" Then Label7.Text = "Operation Center will be started immediately..."
                Label7.Visible = True
                ' DoEvents keeps the UI responsive while waiting for Timer6 to switch itself off,
                ' and only then is the program started or the application exited.
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop While Timer6.Enabled = True
                ' The first two characters of the install path, for example "C:", select the drive
                ' before the working directory is set to the program folder.
                ChDrive(Microsoft.VisualBasic.Left(TextBox1.Text, 2))
                ChDir(Me.TextBox1.Text & verinfo)
                Shell(Me.TextBox1.Text & verinfo & "OCx64-x86.exe", AppWinStyle.NormalFocus)
            Else
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop While Timer6.Enabled = True
            End If
            System.Windows.Forms.Application.Exit()
            End
        Else
            If LinkLabel3.Visible = True Then
                ' On the first click with no stored design, the link is swapped for the design
                ' pictures and the start checkbox, and the button becomes Finish. The click then
                ' returns so that a second click finishes.
                If GetSetting("Operation Center x64 Platform", "Settings", "Design", "_notset") = "_notset" Then
                    Label4.Visible = False : LinkLabel3.Visible = False : PictureBox1.Visible = True
                    PictureBox2.Visible = True : PictureBox3.Visible = True : colorPanel.Top = Label4.Top
                    colorPanel.Visible = True : CheckBox2.Visible = True
                    ' Label16 moves by the gap between the bottom of LinkLabel3 and the bottom of
                    ' PictureBox2, so it keeps its place relative to the new controls.
                    Label16.Top += (LinkLabel3.Top + LinkLabel3.Height) - (PictureBox2.Top + PictureBox2.Height)
                    Label16.Visible = True
                    If lang.Text = "1" Then Button2.Text = "Finish" Else Button2.Text = "Beenden"
                    Exit Sub
                End If
            End If
            If curStep = 0 Then
                ' A RichTextBox1 text shorter than this limit (6500 characters in German, 6800 in
                ' English) is treated as a damaged package.
                Dim minTextLength As Integer = 6500
                If lang.Text = "1" Then minTextLength = 6800
                If Len(RichTextBox1.Text) < minTextLength Then
                    If lang.Text = "1" Then
                        MsgBox("The installation package is damaged. Setup will be aborted.", MsgBoxStyle.Critical, Me.Text)
                    Else
                        MsgBox("Das Installationspaket ist beschädigt. Setup wird abgebrochen.", MsgBoxStyle.Critical, Me.Text)
                    End If
                    readyToQuit = 1
                    System.Windows.Forms.Application.Exit()
                    Exit Sub
                End If
                OCx64_Logo.Visible = False : Label12.Visible = False : LinkLabel4.Visible = False
                Label13.Visible = False
                Call encpats()
                ' The Tafel panel stays hidden only when a stored 17.x version exists and
                ' OCx64-x86.exe is found in its stored folder.
                If Microsoft.VisualBasic.Left(GetSetting("Operation Center x64 Platform", "Boot", "Version", ""), 3) = "17." Then
                    Dim folder As String = GetSetting("Operation Center x64 Platform", "Boot", "Dir", "")
                    If Not My.Computer.FileSystem.FileExists(folder & "OCx64-x86.exe") Then Tafel.Visible = True
                Else
                    Tafel.Visible = True
                End If
                If isUpdate = 1 Then
                    If Len(GetSetting("Operation Center x64 Platform", "Boot", "Dir", "")) > 0 Then
                        Dim sfolder As String = GetSetting("Operation Center x64 Platform", "Boot", "Dir", "")
                        ' Stripping verinfo from the end of the stored Dir gives the base folder:
                        ' for example, a 20-character Dir and a 6-character verinfo leave the
                        ' first 14 characters. If that folder is missing, the update path is
                        ' dropped and the normal wizard runs.
                        If My.Computer.FileSystem.DirectoryExists(Microsoft.VisualBasic.Left(sfolder, Len(sfolder) - Len(verinfo))) Then
                            TextBox1.Text = Microsoft.VisualBasic.Left(sfolder, Len(sfolder) - Len(verinfo))
                        Else
                            isUpdate = 0
                        End If
                    Else
                        isUpdate = 0
                    End If
                    If isUpdate = 1 Then GoTo installUpdate
                End If
                ' Button2 stays disabled on step 1 until CheckBox1 is ticked.
                Step0.Visible = False : Step1.Visible = True : Button2.Enabled = False : curStep = 1
            ElseIf curStep = 1 Then
                Step1.Visible = False : Step2.Visible = True : curStep = 2
            ElseIf curStep = 2 Then
                Step2.Visible = False : Step3.Visible = True : Timer1.Enabled = True : Button2.Enabled = False : curStep = 3
            End If
            Exit Sub
installUpdate:
            ' A stored Update value equal to datum means this same update is already installed.
            If datum = GetSetting("Operation Center x64 Platform", "Boot", "Update", "") Then
                Dim question As String = "Dieses Update ist bereits installiert. Möchten Sie die vorhandene Installation reparieren?"
                If lang.Text = "1" Then question = "This update is already installed. Do you want to repair the existing installation?"
                Dim answer As MsgBoxResult = MsgBox(question, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text)
                If answer = MsgBoxResult.No Then
                    readyToQuit = 1
                    System.Windows.Forms.Application.Exit()
                    Exit Sub
                Else
                    repair = 1
                End If
            End If
            ' The message names the drive letter of the user's Documents folder, taken from its
            ' first two characters.
            If lang.Text = "1" Then
                Label9.Text = "Install the application on Drive " & UCase(Microsoft.VisualBasic.Left(FileIO.SpecialDirectories.MyDocuments, 2)) & "."
            Else
                Label9.Text = "Die Anwendung auf Laufwerk " & UCase(Microsoft.VisualBasic.Left(FileIO.SpecialDirectories.MyDocuments, 2)) & " installieren."
            End If
            Step0.Visible = False : Step3.Visible = True : Timer1.Enabled = True : Button2.Enabled = False : curStep = 3
        End If
    End Sub

    ''' <summary>
    ''' Button2 is enabled exactly while the box is ticked.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        On Error Resume Next
        If CheckBox1.Checked Then Button2.Enabled = True Else Button2.Enabled = False
    End Sub

    ''' <summary>
    ''' Each character of the timestamp is shifted down by one at odd positions and up by one at
    ''' even positions. It is then followed by i + k random characters with codes 65 to 122. k
    ''' counts as 0 up to position 4, is 7 from position 5 and 12 from position 9. So positions 1, 5
    ''' and 9 add 1, 12 and 21 random characters.
    ''' </summary>
    Sub encpats()
        On Error Resume Next
        Dim out As String, i As Integer, k As Object, j As Object, cout As String, sw As Integer = 0
        cout = Now.ToLongDateString & " " & Now.ToLongTimeString & " PA_OK"
        For i = 1 To Len(cout)
            If sw = 1 Then out = out & Chr(Asc(Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(cout, i), 1)) + 1) Else out = out & Chr(Asc(Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(cout, i), 1)) - 1)
            If sw = 0 Then sw = 1 Else sw = 0
            If i > 4 Then k = 7
            If i > 8 Then k = 12
            For j = 1 To i + k
                out = out & Chr(65 + Fix(Rnd() * 58))
            Next
        Next
        pats = out
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs)
        On Error Resume Next
        ' A deliberate exit skips the prompt. Once the progress bar is past 1, closing is refused
        ' without asking.
        If readyToQuit = 1 Then quitting = 1 : Exit Sub
        If ProgressBar1.Value > 1 Then e.Cancel = True : Exit Sub
        Dim answer As Object
        If lang.Text = "1" Then
            answer = MsgBox("Do you really want to abort the installation?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text)
        Else
            answer = MsgBox("Möchten Sie die Installation wirklich abbrechen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text)
        End If
        If answer = MsgBoxResult.No Then e.Cancel = True : Exit Sub
        quitting = 1
    End Sub
End Class
