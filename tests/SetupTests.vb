Imports System.Reflection
Imports Setup

''' <summary>
''' Drives the real Form1 default instance as the program does. A timer answers the dialogs that
''' the setup shows: Form2 with the language, a message box with the button in answer.
''' </summary>
Public Class SetupTests
    Implements IDisposable

    ''' <summary>
    ''' Every setting the tests write, read or delete lives under this application name, the same
    ''' one Form1 passes to GetSetting and SaveSetting.
    ''' </summary>
    Const Key = "Operation Center x64 Platform"
    Private ReadOnly home As String = Environment.GetEnvironmentVariable("HOME")
    ''' <summary>
    ''' MakePackage writes the package into this folder, and PackageFiles reads it back from here.
    ''' </summary>
    Private ReadOnly setupDir As String = Global.Setup.My.MyProject.Application.Info.DirectoryPath
    Private ReadOnly defaultDir As String = IO.Path.Combine(home, "Operation Center x64 Platform")
    ''' <summary>
    ''' The setup shows its dialogs modally, so this timer's ticks run inside their message loops
    ''' and can answer them every 50 ms.
    ''' </summary>
    Private WithEvents dialogs As New Timer With {.Interval = 50}
    ''' <summary>
    ''' A language of Nothing makes the timer close Form2 without OK; answer is the caption of the
    ''' message box button to press; boxes counts the message boxes answered so far.
    ''' </summary>
    Private language As String = "Deutsch", answer As String = "OK", boxes As Integer

    Public Sub New()
        ' The culture is fixed so culture-dependent text, such as the long date and time strings
        ' built from Now, comes out the same on every machine.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        ' DeleteSetting throws when the key does not exist yet, which the empty Catch absorbs.
        Try : DeleteSetting(Key) : Catch : End Try
        If IO.Directory.Exists(defaultDir) Then IO.Directory.Delete(defaultDir, True)
        ' The package is rewritten for every test because some tests damage it on disk.
        StandIn.MakePackage(setupDir, "01.12.2026", "17.3.0")
        dialogs.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        dialogs.Stop()
        ' Drains the quit that the setup's Application.Exit leaves, which would end the next dialog.
        Application.DoEvents()
        ' Setting the default instances to Nothing makes the next access to My.Forms build fresh
        ' forms, so no state leaks into the next test.
        Global.Setup.My.MyProject.Forms.Form1 = Nothing
        Global.Setup.My.MyProject.Forms.Form2 = Nothing
    End Sub

    Private Sub dialogs_Tick(sender As Object, e As EventArgs) Handles dialogs.Tick
        ' The list is copied first because closing a form changes OpenForms while it is being
        ' walked.
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf f Is Form2 And language Is Nothing Then
                f.Close()
            ElseIf TypeOf f Is Form2 Then
                ' Only "English" checks RadioButton2; any other non-Nothing value leaves Deutsch
                ' selected.
                DirectCast(f, Form2).RadioButton2.Checked = (language = "English")
                DirectCast(f, Form2).Button1.PerformClick()
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                boxes += 1
                ' First throws when no button carries the answer caption, so answer must match the
                ' box shown, for example "Yes" or "No" on a question.
                f.Controls.OfType(Of Button)().First(Function(b) b.Text = answer).PerformClick()
            End If
        Next
    End Sub

    Private Function Start() As Form1
        ' Reading the default instance creates it when it is Nothing, which is why Dispose and the
        ' record test clear it.
        Dim f = Global.Setup.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    Private Sub Pump(done As Func(Of Boolean))
        ' The wait ends after 20 seconds even when done never turns true, so callers still assert
        ' afterwards.
        Dim until = Now.AddSeconds(20)
        Do Until done() Or Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Sub Raise(c As Control, name As String, e As EventArgs)
        ' This calls the control's non-public On method by name, which raises the event just as
        ' user input would.
        c.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Private Sub ClickLink(l As LinkLabel)
        ' The first link of the label is clicked with the left button.
        Raise(l, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(l.Links(0), MouseButtons.Left))
    End Sub

    Private Function Boot(name As String) As String
        ' A missing value comes back as an empty string, so asserting "" means nothing was stored.
        Return GetSetting(Key, "Boot", name, "")
    End Function

    ''' <summary>An install of this application in home/name, stored as the setup stores it.</summary>
    Private Function StoredInstall(name As String, update As String) As String
        ' The folder gets a trailing "/" because Form1 appends file names straight onto the stored
        ' folder.
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(home, name)).FullName & "/"
        ' The content "old" lets tests see whether the setup overwrote this file.
        IO.File.WriteAllText(dir & "OCx64-x86.exe", "old")
        SaveSetting(Key, "Boot", "Dir", dir)
        ' When Update equals the package date, the setup asks whether to repair.
        SaveSetting(Key, "Boot", "Update", update)
        Return dir
    End Function

    ''' <summary>Welcome → licence → folder → install, then waits for the finish page or the end.</summary>
    Private Sub InstallFresh(f As Form1)
        ' The first press leaves the welcome page and disables Button2; checking CheckBox1
        ' re-enables it, the second press opens the folder page and the third starts the install.
        f.Button2.PerformClick()
        f.CheckBox1.Checked = True
        f.Button2.PerformClick()
        f.Button2.PerformClick()
        ' Button2 is disabled during the install and enabled again at the end, and an aborted
        ' setup disposes the form, so either ends the wait.
        Pump(Function() f.IsDisposed OrElse f.Button2.Enabled)
    End Sub

    ''' <summary>The package's files as its manifest lists them: name and bytes.</summary>
    Private Function PackageFiles() As List(Of KeyValuePair(Of String, Byte()))
        Dim data = IO.File.ReadAllBytes(IO.Path.Combine(setupDir, "OCx64-x86-package"))
        Dim lines = Text.Encoding.ASCII.GetString(data).Split({vbCrLf}, StringSplitOptions.None)
        ' The header is one line, the date and version take two more, and each of the 60 files
        ' takes three (name, length, MD5), so 3 + 180 = 183 lines come before the data; each adds
        ' its length plus 2 for CR LF, giving the first file's byte offset because ASCII text is
        ' one byte per character.
        Dim pos = lines.Take(183).Sum(Function(l) l.Length + 2)
        Dim files As New List(Of KeyValuePair(Of String, Byte()))
        For i = 0 To 59
            Dim len = CInt(lines(4 + i * 3))
            ' Backslashes in manifest names become "/" so they combine with paths on this system.
            files.Add(New KeyValuePair(Of String, Byte())(lines(3 + i * 3).Replace("\", "/"), data.Skip(pos).Take(len).ToArray()))
            pos += len
        Next
        Return files
    End Function

    <Fact>
    Sub WelcomePageOpensInTheChosenLanguageWithTheManifestRead()
        language = "English"
        Dim f = Start()
        Assert.True(f.Step0.Visible)
        Assert.False(f.Step1.Visible Or f.Step2.Visible Or f.Step3.Visible)
        Assert.Equal("1", f.lang.Text)
        Assert.Equal("Welcome to ""Operation Center"" Setup.", f.Label10.Text)
        Assert.Equal("Next", f.Button2.Text)
        ' The private fields datum and ver are read by reflection to show the manifest's date and
        ' version lines were loaded.
        Assert.Equal("01.12.2026", GetType(Form1).GetField("datum", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
        Assert.Equal("17.3.0", GetType(Form1).GetField("ver", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Sub

    <Fact>
    Sub ClosingTheLanguageDialogEndsTheSetup()
        language = Nothing
        Dim f = Start()
        ' Closing Form2 without OK leaves the setup invisible and already disposed.
        Assert.Equal(0, f.Opacity)
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Sub LinksOpenThroughTheShell()
        Dim log = IO.Path.Combine(home, "stand-ins.log")
        IO.File.Delete(log)
        ' The stubs folder, four levels above setupDir, is put first on PATH so the shell command
        ' the setup runs resolves there and logs what it was given.
        Environment.SetEnvironmentVariable("PATH", IO.Path.GetFullPath(IO.Path.Combine(setupDir, "../../../../stubs")) & ":" & Environment.GetEnvironmentVariable("PATH"))
        Dim f = Start()
        ClickLink(f.LinkLabel4)
        ' A line counts only once it ends with the line feed StandIn appends.
        Pump(Function() IO.File.Exists(log) AndAlso IO.File.ReadAllText(log).EndsWith(vbLf))
        Assert.Contains("https://www.vendor.example/datenschutz.php", IO.File.ReadAllText(log))
    End Sub

    <Fact>
    Sub NextGoesFromWelcomeToLicenceAndOnlyWithTheAgreementToTheFolder()
        Dim f = Start()
        f.Button2.PerformClick()
        Assert.True(f.Step1.Visible)
        Assert.False(f.Step0.Visible)
        Assert.StartsWith("ENDBENUTZER-LIZENZVEREINBARUNG", f.RichTextBox1.Text)
        Assert.False(f.Button2.Enabled)
        f.CheckBox1.Checked = True
        f.Button2.PerformClick()
        Assert.True(f.Step2.Visible)
        Assert.False(f.Step1.Visible)
        ' The default folder is built with backslashes regardless of the platform.
        Assert.Equal(home & "\Operation Center x64 Platform\", f.TextBox1.Text)
    End Sub

    <Fact>
    Sub FolderResetRestoresTheDefaultPathAndLabel()
        Dim f = Start()
        Dim label = f.Label9.Text
        ' This puts the folder page into its custom-path state so the reset link has something to
        ' undo.
        f.TextBox1.Text = "/elsewhere/" : f.TextBox1.Visible = True : f.LinkLabel2.Enabled = True
        f.Label9.Text = "Die Anwendung in einen benutzerdefinierten Installationspfad installieren:"
        ClickLink(f.LinkLabel2)
        Assert.Equal(home & "\Operation Center x64 Platform\", f.TextBox1.Text)
        Assert.Equal(label, f.Label9.Text)
        Assert.False(f.LinkLabel2.Enabled Or f.TextBox1.Visible)
    End Sub

    <Fact>
    Sub PackageWithWrongHeaderStopsTheStart()
        Dim path = IO.Path.Combine(setupDir, "OCx64-x86-package")
        Dim data = IO.File.ReadAllBytes(path)
        ' Replacing the second byte breaks the header line, so the start shows one message box and
        ' stays hidden.
        data(1) = AscW("X")
        IO.File.WriteAllBytes(path, data)
        Dim f = Start()
        Assert.Equal(1, boxes)
        Assert.Equal(0, f.Opacity)
        Assert.False(f.Visible)
    End Sub

    <Fact>
    Sub ClosingAsksBeforeTheInstallAndIsRefusedDuringIt()
        Dim f = Start()
        answer = "No"
        f.Close()
        Assert.Equal(1, boxes)
        Assert.False(f.IsDisposed)
        ' With progress above 1, FormClosing cancels without asking, so boxes stays at 1.
        f.ProgressBar1.Value = 2
        f.Close()
        Assert.Equal(1, boxes)
        Assert.False(f.IsDisposed)
        f.ProgressBar1.Value = 0
        answer = "Yes"
        f.Close()
        Assert.Equal(2, boxes)
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Sub FreshInstallWritesTheFilesTheRecordAndTheSettings()
        Dim f = Start()
        InstallFresh(f)
        For Each file In PackageFiles()
            ' Every manifest file must appear byte for byte in the default folder.
            Assert.Equal(file.Value, IO.File.ReadAllBytes(IO.Path.Combine(defaultDir, file.Key)))
        Next
        Assert.Equal(home & "\Operation Center x64 Platform\", Boot("Dir"))
        Assert.Equal("17.3.0", Boot("Version"))
        Assert.Equal("01.12.2026", Boot("Update"))
        Assert.Equal("DE", Boot("Language"))
        Assert.Equal("Die Installation ist abgeschlossen.", f.Label5.Text)
        Assert.True(f.LinkLabel3.Visible)
        Assert.Equal("Weiter", f.Button2.Text)
        ' The next start reads the record back: it passes its check, so the privacy sentence hides.
        Global.Setup.My.MyProject.Forms.Form1 = Nothing
        f = Start()
        Assert.Equal("Wählen Sie ""Weiter"", um das Update vom 01.12.2026 zu installieren.", f.Label11.Text)
        Assert.False(f.Label12.Visible)
    End Sub

    <Fact>
    Sub PackageChangedAfterItsChecksumIsRefused()
        Dim path = IO.Path.Combine(setupDir, "OCx64-x86-package")
        Dim data = IO.File.ReadAllBytes(path)
        ' Flipping the lowest bit of the last byte alters only the last file, OCx64-x86.exe, so
        ' the earlier files are written and the exe and the Dir record are not.
        data(data.Length - 1) = CByte(data(data.Length - 1) Xor 1)
        IO.File.WriteAllBytes(path, data)
        Dim f = Start()
        InstallFresh(f)
        Assert.Equal(1, boxes)
        Assert.True(f.IsDisposed)
        Assert.True(IO.File.Exists(IO.Path.Combine(defaultDir, "File_ext.ico")))
        Assert.False(IO.File.Exists(IO.Path.Combine(defaultDir, "OCx64-x86.exe")))
        Assert.Equal("", Boot("Dir"))
    End Sub

    <Fact>
    Sub StoredInstallUpdatesInEnglishWithoutLicenceAndFolderPages()
        Dim dir = StoredInstall("stored", "01.06.2026")
        SaveSetting(Key, "Boot", "Language", "EN")
        Dim f = Start()
        Assert.Equal("1", f.lang.Text)
        Assert.Equal("Choose ""Next"" to install the update of 01.12.2026.", f.Label11.Text)
        Dim pages = 0
        ' Counting visibility changes of Step1 and Step2 shows the update path jumps past both
        ' pages.
        AddHandler f.Step1.VisibleChanged, Sub() pages += 1
        AddHandler f.Step2.VisibleChanged, Sub() pages += 1
        f.Button2.PerformClick()
        Pump(Function() f.Button2.Enabled)
        Assert.Equal(0, pages)
        ' The stored Update differs from the package date, so no repair question appears.
        Assert.Equal(0, boxes)
        Assert.Equal("The installation is complete.", f.Label5.Text)
        Assert.Equal(PackageFiles().Last().Value, IO.File.ReadAllBytes(dir & "OCx64-x86.exe"))
        Assert.Equal(dir, Boot("Dir"))
        Assert.Equal("EN", Boot("Language"))
    End Sub

    <Fact>
    Sub RefusedRepairEndsTheSetup()
        Dim dir = StoredInstall("repair", "01.12.2026")
        ' The stored Update equals the package date, so the repair question comes and "No" ends
        ' the setup before any file is touched.
        answer = "No"
        Dim f = Start()
        f.Button2.PerformClick()
        Assert.Equal(1, boxes)
        Assert.True(f.IsDisposed)
        Assert.Equal("old", IO.File.ReadAllText(dir & "OCx64-x86.exe"))
    End Sub

    <Fact>
    Sub PendingFolderInstallsThereWithItsRecord()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(home, "pending")).FullName & "/"
        ' A stored InstDir and PATS make the setup open directly on the install page.
        SaveSetting(Key, "Temporary", "InstDir", dir)
        SaveSetting(Key, "Temporary", "PATS", "stored record")
        Dim f = Start()
        Assert.False(f.Step0.Visible)
        Assert.True(f.Step3.Visible)
        Pump(Function() f.Button2.Enabled)
        Assert.Equal(0, boxes)
        Assert.True(IO.File.Exists(dir & "Example Images/Example 1.jpg"))
        Assert.Equal("stored record", IO.File.ReadAllLines(dir & "OCx64-x86.pa")(0))
        ' Both temporary values are removed once the install has finished.
        Assert.Equal("", GetSetting(Key, "Temporary", "InstDir", ""))
        Assert.Equal("", GetSetting(Key, "Temporary", "PATS", ""))
        Assert.Equal(dir, Boot("Dir"))
    End Sub

    <Fact>
    Sub OlderVersionIsRemovedAndItsDataOffered()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(home, "old")).FullName & "/"
        IO.Directory.CreateDirectory(dir & "Example Images")
        ' An OCx64.exe with no stored Version is what the setup treats as an older install to
        ' remove.
        IO.File.WriteAllText(dir & "OCx64.exe", "old")
        IO.File.WriteAllText(dir & "Example Images/Old.jpg", "old")
        SaveSetting(Key, "Boot", "Dir", dir)
        SaveSetting(Key, "Boot", "Language", "DE")
        IO.File.Delete(IO.Path.Combine(home, "stand-ins.log"))
        Dim f = Start()
        InstallFresh(f)
        Assert.Equal(0, boxes)
        Assert.False(IO.Directory.Exists(dir))
        Assert.True(IO.File.Exists(IO.Path.Combine(defaultDir, "OCx64-x86.exe")))
        Assert.Equal(home & "\Operation Center x64 Platform\", Boot("Dir"))
        Assert.StartsWith("Ja,", f.LinkLabel3.Text)
        ' The link starts Migration.exe, which MakePackage also wrote into the setup folder.
        ClickLink(f.LinkLabel3)
        Pump(Function() IO.File.Exists(IO.Path.Combine(home, "stand-ins.log")) AndAlso IO.File.ReadAllText(IO.Path.Combine(home, "stand-ins.log")).EndsWith(vbLf))
        Assert.StartsWith("Migration.exe", IO.File.ReadAllText(IO.Path.Combine(home, "stand-ins.log")))
    End Sub

    <Fact>
    Sub DesignPicturesStoreTheirDesign()
        Dim f = Start()
        InstallFresh(f)
        ' With no Design stored, this press swaps the link for the colour pictures and the start
        ' checkbox and changes the caption to "Beenden".
        f.Button2.PerformClick()
        Assert.True(f.colorPanel.Visible And f.CheckBox2.Visible)
        Assert.Equal("Beenden", f.Button2.Text)
        Dim picked As New List(Of String)
        For Each p In {f.PictureBox1, f.PictureBox2, f.PictureBox3}
            ' After each press the stored Design is read, so the list shows which design each
            ' picture saves.
            Raise(p, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            picked.Add(GetSetting(Key, "Settings", "Design", ""))
        Next
        Assert.Equal({"Dunkelgrau", "Blau", "Hellgrau"}, picked)
    End Sub
End Class
