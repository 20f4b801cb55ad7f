' Carries out the install step of a setup wizard and handles the clicks on its pages. Timer1_Tick
' first removes an older installation found through the stored Boot\Dir setting, using removeOCx64
' and removeOC16. It then unpacks sixty MD5-checked files from one package file into the chosen
' folder and stores the folder, version and language as application settings. The form-level
' arrays flen, md5 and dn, the offset beginL, and the values pats, isUpdate and write_pa must
' already be filled when Timer1 is enabled. decpats rebuilds pats_chk from a stored record, and
' the other handlers open pages or tools, store the chosen design, play a start sound, fade the
' form in and let it be dragged.
Imports System.Threading
Imports Microsoft.Win32
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All three are late-bound Objects. fadeStep counts the fade-in ticks of Timer7. oldX and oldY
    ''' hold the mouse-down point, or -99 when a drag must not start.
    ''' </summary>
    Dim fadeStep, oldX, oldY As Object
    ''' <summary>
    ''' With On Error Resume Next, a shortcut that is already missing is simply skipped and the next
    ''' Delete still runs.
    ''' </summary>
    Public Sub removeOC16()
        On Error Resume Next
        Dim profileDir = ""
        Dim iLen As Integer
        For iLen = Len(FileIO.SpecialDirectories.MyDocuments) To 1 Step -1
            If Strings.Right(Strings.Left(FileIO.SpecialDirectories.MyDocuments, iLen), 1) = "\" Then
                profileDir = Strings.Left(FileIO.SpecialDirectories.MyDocuments, iLen)
                Exit For
            End If
        Next iLen

        System.IO.File.Delete((My.Computer.FileSystem.SpecialDirectories.Desktop) & "\Operation Center 16 Premium.lnk")
        System.IO.File.Delete((My.Computer.FileSystem.SpecialDirectories.Desktop) & "\Operation Center 16 Premium (as Administrator).lnk")
        System.IO.File.Delete((My.Computer.FileSystem.SpecialDirectories.Desktop) & "\Operation Center 16 Premium (als Administrator).lnk")
        System.IO.File.Delete((My.Computer.FileSystem.SpecialDirectories.Desktop) & "\SELRINO Tools.lnk")

        System.IO.File.Delete(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center\Operation Center 16 Premium.lnk")
        System.IO.File.Delete(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center\Operation Center 16 Premium (als Administrator).lnk")
        System.IO.File.Delete(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center\Operation Center 16 Premium (as Administrator).lnk")
        System.IO.File.Delete(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center\Wartung des PCs.lnk")
        System.IO.File.Delete(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center\Maintenance of the PC.lnk")
        System.IO.File.Delete(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center\Operation Center 16 Premium deinstallieren.lnk")
        System.IO.File.Delete(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center\Uninstall Operation Center 16 Premium.lnk")
    End Sub

    ''' <summary>
    ''' p must end in a backslash, because file names are appended to it directly. Every step
    ''' ignores errors, so files that are missing or locked are passed over and removal goes on.
    ''' </summary>
    Public Sub removeOCx64(p As String)
        On Error Resume Next
        ' Each group first clears read-only and other attributes on the matching files, because
        ' Kill fails on read-only files.
        For Each f As String In IO.Directory.GetFiles(p & "Example Images\", "*.jpg") : SetAttr(f, vbNormal) : Next
        Kill(p & "Example Images\*.jpg")

        For Each f As String In IO.Directory.GetFiles(p, "OC*.exe") : SetAttr(f, vbNormal) : Next
        Kill(p & "OC*.exe")

        For Each f As String In IO.Directory.GetFiles(p, "OC*.exe.manifest") : SetAttr(f, vbNormal) : Next
        Kill(p & "OC*.exe.manifest")

        For Each f As String In IO.Directory.GetFiles(p, "File_ext*") : SetAttr(f, vbNormal) : Next
        Kill(p & "File_ext*")

        SetAttr(p & "Folder.ico", vbNormal)
        Kill(p & "Folder.ico")

        SetAttr(p & "OCx64.ico", vbNormal)
        Kill(p & "OCx64.ico")

        SetAttr(p & "OCx64.och", vbNormal)
        Kill(p & "OCx64.och")

        SetAttr(p & "OCx64.pa", vbNormal)
        Kill(p & "OCx64.pa")

        For Each f As String In IO.Directory.GetFiles(p, "Sound*") : SetAttr(f, vbNormal) : Next
        Kill(p & "Sound*")

        SetAttr(p & "zip", vbNormal)
        Kill(p & "zip")

        ' ThrowIfDirectoryNonEmpty leaves a folder in place if anything else is still in it. The
        ' sub-folder goes first so that p itself can become empty.
        My.Computer.FileSystem.DeleteDirectory(p & "Example Images\", FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)
        My.Computer.FileSystem.DeleteDirectory(p, FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)

        System.IO.File.SetAttributes((My.Computer.FileSystem.SpecialDirectories.Desktop) & "\Operation Center x64 Professional.lnk", FileAttribute.Normal)
        My.Computer.FileSystem.DeleteFile((My.Computer.FileSystem.SpecialDirectories.Desktop) & "\Operation Center x64 Professional.lnk")
        System.IO.File.SetAttributes((My.Computer.FileSystem.SpecialDirectories.Desktop) & "\Operation Center x64 Prof. (as Administrator).lnk", FileAttribute.Normal)
        My.Computer.FileSystem.DeleteFile((My.Computer.FileSystem.SpecialDirectories.Desktop) & "\Operation Center x64 Prof. (as Administrator).lnk")
        System.IO.File.SetAttributes((My.Computer.FileSystem.SpecialDirectories.Desktop) & "\Operation Center x64 Prof. (als Administrator).lnk", FileAttribute.Normal)
        My.Computer.FileSystem.DeleteFile((My.Computer.FileSystem.SpecialDirectories.Desktop) & "\Operation Center x64 Prof. (als Administrator).lnk")

        ' Same profile-folder derivation as in removeOC16.
        Dim profileDir = ""
        Dim iLen As Integer
        For iLen = Len(FileIO.SpecialDirectories.MyDocuments) To 1 Step -1
            If Strings.Right(Strings.Left(FileIO.SpecialDirectories.MyDocuments, iLen), 1) = "\" Then
                profileDir = Strings.Left(FileIO.SpecialDirectories.MyDocuments, iLen)
                Exit For
            End If
        Next iLen
        ' Without a backslash in MyDocuments, profileDir stays empty and the Start Menu entries
        ' are not touched.
        If Len(profileDir) > 0 Then
            System.IO.File.SetAttributes(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\Operation Center x64 Professional.lnk", FileAttribute.Normal)
            System.IO.File.SetAttributes(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\Operation Center x64 Prof. (as Administrator).lnk", FileAttribute.Normal)
            System.IO.File.SetAttributes(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\Operation Center x64 Prof. (als Administrator).lnk", FileAttribute.Normal)
            System.IO.File.SetAttributes(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\Operation Center x64 Prof. deinstallieren.lnk", FileAttribute.Normal)
            System.IO.File.SetAttributes(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\Uninstall Operation Center x64 Prof..lnk", FileAttribute.Normal)
            My.Computer.FileSystem.DeleteFile(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\Operation Center x64 Professional.lnk")
            My.Computer.FileSystem.DeleteFile(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\Operation Center x64 Prof. (as Administrator).lnk")
            My.Computer.FileSystem.DeleteFile(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\Operation Center x64 Prof. (als Administrator).lnk")
            My.Computer.FileSystem.DeleteFile(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\Operation Center x64 Prof. deinstallieren.lnk")
            My.Computer.FileSystem.DeleteFile(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\Uninstall Operation Center x64 Prof..lnk")
            My.Computer.FileSystem.DeleteDirectory(profileDir & "AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Operation Center x64 Professional\", FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)
        End If
        ' Deleting the whole Boot section also drops the language, so the language is rewritten
        ' from the current UI choice, where lang.Text "1" means English.
        DeleteSetting("Operation Center x64 Platform", "Boot")
        If lang.Text = "1" Then
            SaveSetting("Operation Center x64 Platform", "Boot", "Language", "EN")
        Else
            SaveSetting("Operation Center x64 Platform", "Boot", "Language", "DE")
        End If
    End Sub

    ''' <summary>
    ''' Installs the package into TextBox1.Text & verinfo, the folder that Button2 later starts the
    ''' application from, and shows the finish page.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        On Error Resume Next
        ' Switching the timer off first makes the install run once. It also stops a second tick
        ' from re-entering while DoEvents pumps messages inside the loop.
        Timer1.Enabled = False
        Dim target As String = TextBox1.Text & verinfo
        ' An older OCx64.exe version in the stored folder is removed first. removeOCx64 clears the
        ' Boot settings, so they are written anew below.
        Dim oldInst As String = GetSetting("Operation Center x64 Platform", "Boot", "Dir", "")
        ' Only a folder that still holds OCx64.exe counts as an older installation. The flag also
        ' decides whether the migration offer appears on the finish page.
        Dim replaced As Boolean = My.Computer.FileSystem.FileExists(oldInst & "OCx64.exe")
        If replaced Then
            removeOCx64(oldInst)
            removeOC16()
        End If
        My.Computer.FileSystem.CreateDirectory(target)

        ' The files follow the manifest from byte beginL on, flen(i) bytes each, in its order.
        Dim package() As Byte = My.Computer.FileSystem.ReadAllBytes(My.Application.Info.DirectoryPath & "\OCx64-x86-package")
        ' pos is the running byte offset into the package. Each pass advances it by flen(i), so
        ' the entries must lie back to back in the manifest's order.
        Dim pos As Long = beginL
        For i As Integer = 1 To 60
            ' The buffer has exactly flen(i) bytes, because VB array bounds are inclusive of the
            ' upper index.
            Dim part(flen(i) - 1) As Byte
            Array.Copy(package, pos, part, 0, flen(i))
            pos = pos + flen(i)
            ' BitConverter gives uppercase pairs such as "AB-CD-…". Removing the dashes and
            ' lowercasing gives "abcd…", so each md5(i) must be stored as 32 lowercase hex digits.
            If LCase(BitConverter.ToString(Security.Cryptography.MD5.Create().ComputeHash(part)).Replace("-", "")) <> md5(i) Then
                If lang.Text = "1" Then
                    MsgBox("The installation package is damaged. Setup will be aborted.", MsgBoxStyle.Critical, Me.Text)
                Else
                    MsgBox("Das Installationspaket ist beschädigt. Setup wird abgebrochen.", MsgBoxStyle.Critical, Me.Text)
                End If
                ' One bad part stops setup. Files written on earlier passes stay in the target
                ' folder.
                readyToQuit = 1
                Application.Exit()
                Exit Sub
            End If
            ' Names such as "Example Images\x.jpg" need their sub-folder first.
            My.Computer.FileSystem.CreateDirectory(target & Strings.Left(dn(i), InStrRev(dn(i), "\")))
            ' Append False overwrites any file of the same name left from before.
            My.Computer.FileSystem.WriteAllBytes(target & dn(i), part, False)
            ProgressBar1.Value = i
            ' Lets the progress bar repaint and the window respond while the large copy runs on
            ' the UI thread.
            Application.DoEvents()
        Next

        ' The privacy record is written on a fresh install, or when the stored one failed its check;
        ' decpats reads it back on the next update.
        If isUpdate <> 1 Or write_pa = 1 Then
            ' File number 2 is used and closed again right away. Output mode truncates any
            ' existing record, and PrintLine adds a line break after pats.
            FileOpen(2, target & "OCx64-x86.pa", OpenMode.Output)
            PrintLine(2, pats)
            FileClose(2)
        End If
        ' The next run's removeOCx64 appends file names straight to this stored folder, so it has
        ' to end in a backslash.
        SaveSetting("Operation Center x64 Platform", "Boot", "Dir", target)
        SaveSetting("Operation Center x64 Platform", "Boot", "Version", ver)
        SaveSetting("Operation Center x64 Platform", "Boot", "Update", datum)
        If lang.Text = "1" Then
            SaveSetting("Operation Center x64 Platform", "Boot", "Language", "EN")
        Else
            SaveSetting("Operation Center x64 Platform", "Boot", "Language", "DE")
        End If

        ' The finish page. With no design stored, Button2 keeps its Next caption, so its first press
        ' offers the design choice.
        If lang.Text = "1" Then
            Label5.Text = "The installation is complete."
            Label4.Text = "Find out more about Operation Center:"
            LinkLabel3.Text = "Show information"
        Else
            Label5.Text = "Die Installation ist abgeschlossen."
            ' LinkLabel3 starts the migration tool when its text begins with "Ja,".
            If replaced Then
                Label4.Text = "Möchten Sie Ihre Daten aus der älteren Version übernehmen?"
                LinkLabel3.Text = "Ja, den Migrationsassistenten starten"
            End If
        End If
        Label4.Visible = True : LinkLabel3.Visible = True
        ' Any stored design, whatever its name, counts as already chosen. The design is written by
        ' the PictureBox handlers below.
        If GetSetting("Operation Center x64 Platform", "Settings", "Design", "_notset") <> "_notset" Then
            If lang.Text = "1" Then Button2.Text = "Finish" Else Button2.Text = "Beenden"
            CheckBox2.Visible = True
        End If
        Button2.Enabled = True
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        On Error Resume Next
        Timer2.Enabled = False
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        On Error Resume Next

        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        ' The link works once. It swaps the free folder entry for a fixed sub-folder of Documents.
        LinkLabel2.Enabled = False

        TextBox1.Visible = False

        TextBox1.Text = FileIO.SpecialDirectories.MyDocuments & "\Operation Center x64 Platform\"

        If lang.Text = "1" Then
            ' The first two characters of the Documents path, such as "c:", become "C:" in the
            ' label text.
            Label9.Text = "Install the application on Drive " & UCase(Strings.Left(FileIO.SpecialDirectories.MyDocuments, 2)) & "."
        Else
            Label9.Text = "Die Anwendung auf Laufwerk " & UCase(Strings.Left(FileIO.SpecialDirectories.MyDocuments, 2)) & " installieren."
        End If

    End Sub

    Private Sub LinkLabel3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        On Error Resume Next
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Cursor = Cursors.WaitCursor

        ' Otherwise the link opens an information page in the UI language through explorer.
        If Strings.Left(LinkLabel3.Text, 3) = "Ja," Then
            Shell(My.Application.Info.DirectoryPath & "\Migration.exe", AppWinStyle.NormalFocus)
        Else
            If lang.Text = "1" Then
                Shell("explorer " & Chr(34) & "http://goto.vendor.example/120.html" & Chr(34), AppWinStyle.NormalFocus)
            Else
                Shell("explorer " & Chr(34) & "http://goto.vendor.example/119.html" & Chr(34), AppWinStyle.NormalFocus)
            End If
        End If
        Cursor = Cursors.Arrow
    End Sub

    Private Sub RichTextBox1_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        ' Quotes inside the link text are removed first, so the whole link stays one quoted
        ' argument to explorer.
        Shell("explorer " & Chr(34) & Replace(e.LinkText, Chr(34), "") & Chr(34), AppWinStyle.NormalFocus)
        Cursor = Cursors.Arrow
    End Sub


    Private Sub RichTextBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles RichTextBox1.MouseDown
        On Error Resume Next
        If lang.Text = "1" Then
            ' And binds tighter than Or, so this reads as (360..385) Or (532..562). A click with
            ' SelectionStart 370 falls in the first range.
            If RichTextBox1.SelectionStart >= 360 And RichTextBox1.SelectionStart <= 385 Or RichTextBox1.SelectionStart >= 532 And RichTextBox1.SelectionStart <= 562 Then
                RichTextBox1.LoadFile(My.Application.Info.DirectoryPath & "\EULA_DE.rtf")
                RichTextBox1.SelectionStart = 0
                RichTextBox1.SelectionLength = 0
                ' Loading the other EULA text clears the acceptance, so the user has to tick
                ' CheckBox1 again.
                CheckBox1.Checked = False
            End If
        End If
    End Sub

    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        On Error Resume Next
        Timer3.Enabled = False
    End Sub

    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        On Error Resume Next
        Timer4.Enabled = False
    End Sub

    ''' <summary>
    ''' Picks single characters of ipats at widening gaps and shifts each pick's code by one. The
    ''' result is left in pats_chk for the caller to compare. An empty input leaves pats_chk empty.
    ''' </summary>
    Public Sub decpats(ipats As String)
        On Error Resume Next
        Dim sw, pos, picks, extra As Integer
        Dim chk As String
        sw = 0
        chk = ""
        picks = 0
        ' Changing pos inside the For body is allowed in VB; Next then adds its own 1, so after
        ' the 1st pick at 1 the next read is at 1 + 1 + 1 = 3.
        For pos = 1 To Len(ipats)
            extra = 0
            ' sw flips after every pick, so consecutive picks alternate between -1 and +1
            ' regardless of how far apart they are.
            If sw = 1 Then
                ' Left then Right takes the single character at position pos.
                chk = chk & Chr(Asc(Strings.Right(Strings.Left(ipats, pos), 1)) - 1)

                picks = picks + 1
                pos = pos + picks
                ' The +12 replaces the +7 rather than adding to it, because extra is reset to 0 at
                ' the top of each pass.
                If picks > 4 Then extra = 7
                If picks > 8 Then extra = 12
                pos = pos + extra
                sw = 0
            Else
                ' sw starts at 0, so the first pick is shifted up by one and the second down by
                ' one.
                chk = chk & Chr(Asc(Strings.Right(Strings.Left(ipats, pos), 1)) + 1)

                picks = picks + 1
                pos = pos + picks
                If picks > 4 Then extra = 7
                If picks > 8 Then extra = 12
                pos = pos + extra
                sw = 1
            End If
        Next
        pats_chk = chk
    End Sub
    Private Sub LinkLabel4_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        On Error Resume Next

        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Cursor = Cursors.WaitCursor

        If lang.Text = "1" Then
            Shell("explorer " & Chr(34) & "https://www.vendor.example/privacy.php" & Chr(34), AppWinStyle.NormalFocus)
        Else
            Shell("explorer " & Chr(34) & "https://www.vendor.example/datenschutz.php" & Chr(34), AppWinStyle.NormalFocus)
        End If

        Cursor = Cursors.Arrow
    End Sub

    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        On Error Resume Next
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        ' Each PictureBox stores its design name under Settings\Design on a left click. The finish
        ' page in Timer1_Tick then treats the design as chosen.
        SaveSetting("Operation Center x64 Platform", "Settings", "Design", "Dunkelgrau")
    End Sub

    Private Sub PictureBox2_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox2.MouseDown
        On Error Resume Next
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        SaveSetting("Operation Center x64 Platform", "Settings", "Design", "Blau")
    End Sub

    Private Sub PictureBox3_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseDown
        On Error Resume Next
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        SaveSetting("Operation Center x64 Platform", "Settings", "Design", "Hellgrau")
    End Sub

    Private Sub Timer5_Tick(sender As Object, e As EventArgs) Handles Timer5.Tick
        On Error Resume Next
        Timer5.Enabled = False
        ' The sound plays when the setting is missing, because the default is 1. The stored string
        ' "1" also compares equal to 1 through implicit conversion.
        If GetSetting("Operation Center x64 Platform", "Settings", "Sound", 1) = 1 Then
            My.Computer.Audio.Play(My.Application.Info.DirectoryPath & "\Setup0")
        End If
    End Sub

    Private Sub Panel2_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel2.MouseDown
        On Error Resume Next
        ' A press on the panel closes the form, unless the form is minimized.
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        Me.Close()
    End Sub

    Private Sub Timer6_Tick(sender As Object, e As EventArgs) Handles Timer6.Tick
        On Error Resume Next
        Timer6.Enabled = False
    End Sub

    ''' <summary>
    ''' Has no Handles clause and is reached only through the dekorGrid handlers. Presses at or
    ''' below Step0's top store -99, which blocks dragging.
    ''' </summary>
    Private Sub Form1_MouseDown(sender As Object, e As MouseEventArgs)
        On Error Resume Next
        If e.Y >= Step0.Top Then
            oldX = -99
            oldY = -99
        Else
            oldX = e.X
            oldY = e.Y
        End If
    End Sub

    Private Sub Form1_MouseMove(sender As Object, e As MouseEventArgs)
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If oldX = -99 And oldY = -99 Then Exit Sub
            ' Moves the form by the mouse offset since the press. A press at X 50 followed by a
            ' move to X 60 shifts Left by 10.
            Me.Left -= (oldX - e.X)
            Me.Top -= (oldY - e.Y)
        End If
    End Sub

    Private Sub Label6_Click(sender As Object, e As EventArgs) Handles Label6.Click

    End Sub

    Private Sub Label6_MouseDown(sender As Object, e As MouseEventArgs) Handles Label6.MouseDown
        On Error Resume Next
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        ' An empty label ignores the click, so it opens the support page only while it shows text.
        If Label6.Text = "" Then Exit Sub
        Cursor = Cursors.WaitCursor

        If lang.Text = "1" Then
            Shell("explorer.exe " & Chr(34) & "https://www.vendor.example/support/en.php" & Chr(34), AppWinStyle.NormalFocus)
        Else
            Shell("explorer.exe " & Chr(34) & "https://www.vendor.example/support/" & Chr(34), AppWinStyle.NormalFocus)
        End If
        Cursor = Cursors.Arrow

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        On Error Resume Next
        Me.Close()
    End Sub

    Private Sub Timer7_Tick(sender As Object, e As EventArgs) Handles Timer7.Tick
        On Error Resume Next
        ' fadeStep starts as Nothing, which late-bound addition treats as 0, so opacity rises 0.1
        ' per tick and the timer stops at full opacity after 10 ticks.
        fadeStep = fadeStep + 1
        Me.Opacity = fadeStep / 10
        If fadeStep = 10 Then Timer7.Enabled = False
    End Sub

    Private Sub dekorGrid_MouseDown(sender As Object, e As MouseEventArgs) Handles dekorGrid.MouseDown
        On Error Resume Next
        ' Passes dekorGrid's mouse events on, so the form can be dragged by that grid as well.
        Form1_MouseDown(Me, e)
    End Sub

    Private Sub dekorGrid_MouseMove(sender As Object, e As MouseEventArgs) Handles dekorGrid.MouseMove
        On Error Resume Next
        Form1_MouseMove(Me, e)
    End Sub

End Class
