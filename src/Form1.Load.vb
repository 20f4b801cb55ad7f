' Prepares the setup window when it loads. It reads earlier installs from the registry to decide
' between a fresh install and an update, and stops on an old Windows version, a conflicting
' install or a bad package file. It then localises the labels, reads the package header into the
' dn, flen and md5 arrays, and works out beginL. If a path chosen earlier is still stored in the
' registry and can be written to, it jumps straight to step 2 through Button2_Click. Otherwise it
' lays out the welcome page. Every branch that does not quit ends in the fade-in block. With On
' Error Resume Next, a failing line does not stop the sequence.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ends as the total character count of every header line read from the package, counting two
    ''' characters per line break.
    ''' </summary>
    Dim beginL
    Dim write_pa
    Dim notSupportedCountry
    Dim bringOnTop
    Dim ver As String
    Dim pats_chk As String
    ''' <summary>
    ''' Filled at indices 1 to 60 from the package header: for each entry, its first and third
    ''' lines.
    ''' </summary>
    Dim dn(60), md5(60) As String
    ''' <summary>
    ''' Holds each entry's second header line, converted with CLng.
    ''' </summary>
    Dim flen(60)

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs)
        On Error Resume Next
        Form4.checkContrast()
        Panel5.Width = 1
        Panel6.Width = 1
        Panel3.Height = 1
        Panel4.Height = 1
        dekorGrid.Top = Panel3.Height
        dekorGrid.Height = dpiDekorMeasure.Height - 1

        Dim orgInst As String

        ' The stored folder is joined straight to file names, so it is expected to end with a path
        ' separator.
        orgInst = GetSetting("Operation Center x64 Platform", "Boot", "Dir", "")
        If My.Computer.FileSystem.FileExists(orgInst & "OCx64.exe") = True Then TextBox1.Text = ""

        'If Operation Center is already installed, use its install path and language
        If orgInst <> "" Then
            If My.Computer.FileSystem.FileExists(orgInst & "OCx64-x86.exe") = True Then
                ' An update is assumed only when the x86-capable executable exists in the stored
                ' folder; a folder holding only OCx64.exe keeps the fresh-install flow.
                isUpdate = 1
                TextBox1.Text = orgInst
                If GetSetting("Operation Center x64 Platform", "Boot", "Language", "") = "EN" Then lang.Text = "1"
                Dim patsFile As String
                ' If this file is missing, the error is skipped, patsFile stays empty and decpats
                ' still runs with it.
                FileOpen(19, orgInst & "\OCx64-x86.pa", OpenMode.Input)
                patsFile = LineInput(19)
                FileClose(19)
                decpats(patsFile)
                ' write_pa is set when pats_chk does not end in PA_OK after the call; later this
                ' keeps the privacy notice visible even during an update.
                If Strings.Right(pats_chk, 5) <> "PA_OK" Then write_pa = 1
            End If
            If My.Computer.FileSystem.FileExists(orgInst & "OCx64.exe") = True Then
                If GetSetting("Operation Center x64 Platform", "Boot", "Language", "") = "EN" Then lang.Text = "1"
            End If
        End If

        'Avoid installation when Windows has unsupported language and locale setting
        If isUpdate = 0 Then
            ' Culture names end in a region such as "en-US" or "fr-CA", so the last three
            ' characters are lowercased and compared. Both the formatting culture and the UI
            ' culture are checked.
            If LCase(Strings.Right(System.Globalization.CultureInfo.CurrentCulture.ToString, 3)) = "-us" Then notSupportedCountry = 1
            If LCase(Strings.Right(System.Globalization.CultureInfo.CurrentCulture.ToString, 3)) = "-ca" Then notSupportedCountry = 1
            If LCase(Strings.Right(System.Globalization.CultureInfo.CurrentUICulture.ToString, 3)) = "-us" Then notSupportedCountry = 1
            If LCase(Strings.Right(System.Globalization.CultureInfo.CurrentUICulture.ToString, 3)) = "-ca" Then notSupportedCountry = 1

            ' This only warns; loading continues whatever the user answers.
            If notSupportedCountry = 1 Then MsgBox("This application is not available in the USA and Canada. Please make sure that your region is set correctly in Windows settings. By using this app, you confirm that you do not live in one of these countries.", MsgBoxStyle.Exclamation, Me.Text)
        End If

        'Check if Windows is new enough
        If Strings.Left(My.Computer.Info.OSVersion.ToString, 3) = "6.0" Or Strings.Left(My.Computer.Info.OSVersion.ToString, 2) = "5." Or Strings.Left(My.Computer.Info.OSVersion.ToString, 2) = "4." Then
            ' The language is read from the registry here because lang.Text is not yet set on
            ' every path.
            If GetSetting("Operation Center x64 Platform", "Boot", "Language", "") = "EN" Then
                MsgBox("Operation Center requires Windows 7 or higher to be executed.", MsgBoxStyle.Critical, "Error")
            Else
                MsgBox("Operation Center benötigt Windows 7 oder höher um ausgeführt zu werden.", MsgBoxStyle.Critical, "Fehler")
            End If
            readyToQuit = 1
            Application.Exit()
            Exit Sub
        End If

        ' Form2 is shown only for a fresh install with no pending custom path. If a path is
        ' pending or the main executable exists, only the stored language is applied.
        If GetSetting("Operation Center x64 Platform", "Temporary", "InstDir", "") = "" And My.Computer.FileSystem.FileExists(orgInst & "OCx64.exe") = False Then
            If isUpdate = 1 Then GoTo skipForm2
            ' Only Form2's OK resets it, so closing the dialog any other way ends the setup.
            cancelInst = 1
            Form2.Timer2.Enabled = True
            Form2.ShowDialog()
            If cancelInst = 1 Then
                Me.Opacity = 0
                readyToQuit = 1
                Application.Exit()
                Exit Sub
            End If
        Else
            If GetSetting("Operation Center x64 Platform", "Boot", "Language", "") = "EN" Then lang.Text = "1"
        End If
skipForm2:
        'Check if a newer version is already installed
        If My.Computer.FileSystem.FileExists(orgInst & "OC-all-CPUs.exe") = True Then
            If lang.Text = "1" Then
                MsgBox("A newer version is already installed. Uninstall this version first if you want to install ""Operation Center 2024 Premium"".", MsgBoxStyle.Critical, Me.Text)
            Else
                MsgBox("Es ist bereits eine neuere Version installiert. Deinstallieren Sie diese zuerst, wenn Sie ""Operation Center 2024 Premium"" installieren möchten.", MsgBoxStyle.Critical, Me.Text)
            End If
            readyToQuit = 1
            Application.Exit()
            Exit Sub
        End If

        If My.Computer.FileSystem.FileExists(orgInst & "OCARM.exe") = True Then
            If lang.Text = "1" Then
                MsgBox("An ARM64 version of Operation Center has been found. Remove it first before you install the x64/x86 version.", MsgBoxStyle.Critical, Me.Text)
            Else
                MsgBox("Es wurde eine ARM64-Version von Operation Center gefunden. Entfernen Sie diese erst, bevor Sie die x64/x86-Version installieren.", MsgBoxStyle.Critical, Me.Text)
            End If
            readyToQuit = 1
            Application.Exit()
            Exit Sub
        End If

        Panel1.Padding = New Padding(1, 1, 1, 1)

        Dim ToolTip1 As New ToolTip()
        If lang.Text = "1" Then
            Label2.Text = "Read the following end-user license agreement carefully." & vbNewLine & "Its acceptance is required to continue the installation:"
            Label8.Text = "With Operation Center you manage your files intuitively and comfortably." & vbNewLine & "Optimised program code and state-of-the-art technologies" & vbNewLine & "ensure very high speed in file operations." & vbNewLine & vbNewLine & "Operation Center has ZIP support on board. You can also use it to unpack other" & vbNewLine & "archive formats if certain packing programs are installed on your PC." & vbNewLine & vbNewLine & "Operation Center contains tools for different purposes. Such as an editor for" & vbNewLine & "text files, documents and images, a photo manager, various wizards and" & vbNewLine & "functions for maintaining your PC."
            Label10.Text = "Welcome to ""Operation Center"" Setup."
            Label11.Text = "Choose ""Next"" to continue."
            Label15.Text = "You can also install ""Operation Center"" portable on a USB stick." & vbNewLine & "In this case, you will need an unlock code."
            Label16.Text = "Note: You can uninstall Operation Center via the program group" & vbNewLine & "of the same name in the Windows Start menu."
            CheckBox1.Text = "I accept the agreement"
            LinkLabel1.Text = "Change installation path"
            Dim LinkLabel2Right As Integer
            ' The right edge is stored before the text changes, so the link stays right-aligned if
            ' its width changes. For example, a right edge of 300 and a new width of 90 give Left
            ' 210.
            LinkLabel2Right = (LinkLabel2.Left + LinkLabel2.Width)
            LinkLabel2.Text = "Reset standard"
            LinkLabel2.Left = LinkLabel2Right - LinkLabel2.Width
            If isUpdate = 1 Then
                Label5.Text = "Installing the update – Please wait a moment."
            Else
                Label5.Text = "Installing the application – Please wait a moment."
            End If
            Label12.Text = "By clicking on ""Next"" you agree to our"
            LinkLabel4.Text = "privacy statement"
            Label13.Text = "."
            CheckBox2.Text = "Run Operation Center now"
            Label14.Text = "Which design do you want to use?" & vbNewLine & "Choose ""Extras - Settings - Look && Feel"" to find more designs."
            RichTextBox1.LoadFile(My.Application.Info.DirectoryPath & "\EULA_EN.rtf")
            ' Resets the caret so the agreement is shown from its start.
            RichTextBox1.SelectionStart = 0
            RichTextBox1.SelectionLength = 0
            ToolTip1.SetToolTip(Panel2, "Close")
        Else
            If isUpdate = 1 Then
                Label5.Text = "Das Update wird installiert – bitte haben Sie einen Augenblick Geduld."
            End If
            RichTextBox1.LoadFile(My.Application.Info.DirectoryPath & "\EULA_DE.rtf")
            RichTextBox1.SelectionStart = 0
            RichTextBox1.SelectionLength = 0
            ToolTip1.SetToolTip(Panel2, "Schließen")
        End If
        ' Centres each control in its step panel. A width of 501 and a control of 120 give 250 -
        ' 60 = 190.
        CheckBox1.Left = Fix(Step1.Width / 2) - Fix(CheckBox1.Width / 2)
        CheckBox2.Left = Fix(Step3.Width / 2) - Fix(CheckBox2.Width / 2)
        Label15.Left = Fix(Step2.Width / 2) - Fix(Label15.Width / 2)

        FileOpen(1, My.Application.Info.DirectoryPath & "\OCx64-x86-package", OpenMode.Input)
        Dim chk As String
        ' If the package file is missing, the open and read fail silently and chk stays empty, so
        ' the signature test below treats it as damaged.
        chk = LineInput(1)

        If chk <> "#Operation Center x64-x86 Platform 1 - Package" Then
            FileClose(1)
            If lang.Text = "1" Then
                MsgBox("The installation package is damaged. Setup will be aborted.", MsgBoxStyle.Critical, Me.Text)
            Else
                MsgBox("Das Installationspaket ist beschädigt. Setup wird abgebrochen.", MsgBoxStyle.Critical, Me.Text)
            End If
            Me.Opacity = 0
            readyToQuit = 1
            Application.Exit()
            Exit Sub
        End If

        ' The 2 added per line covers a two-character line break, so beginL counts everything up
        ' to the end of the header block. For example, a 10-character date line adds 12.
        beginL = Len(chk) + 2
        datum = LineInput(1)
        ver = LineInput(1)
        beginL = beginL + Len(datum) + 2 + Len(ver) + 2
        For i As Integer = 1 To 60
            dn(i) = LineInput(1)
            beginL = beginL + Len(dn(i)) + 2
            flen(i) = CLng(LineInput(1))
            ' The length is recomputed from the parsed number, so sizes must be stored without
            ' padding or leading zeros for the offset to stay aligned.
            beginL = beginL + Len(flen(i).ToString) + 2
            md5(i) = LineInput(1)
            beginL = beginL + Len(md5(i)) + 2
        Next
        FileClose(1)

        If lang.Text = "1" Then
            If isUpdate = 1 Then
                If datum = "07.09.2023" Then
                    Label11.Text = "Choose ""Next"" to install version 2024."
                Else
                    Label11.Text = "Choose ""Next"" to install the update of " & datum & "."
                End If
            End If
        Else
            If isUpdate = 1 Then
                If datum = "07.09.2023" Then
                    Label11.Text = "Wählen Sie ""Weiter"", um Version 2024 zu installieren."
                Else
                    Label11.Text = "Wählen Sie ""Weiter"", um das Update vom " & datum & " zu installieren."
                End If
            End If
        End If

        ' Default target under the user's Documents folder. Label9 shows its first two characters
        ' as the drive, for example "C:".
        TextBox1.Text = FileIO.SpecialDirectories.MyDocuments & "\Operation Center x64 Platform\"
        If lang.Text = "1" Then
            Label9.Text = "Install the application on Drive " & UCase(Strings.Left(FileIO.SpecialDirectories.MyDocuments, 2)) & "."
        Else
            Label9.Text = "Die Anwendung auf Laufwerk " & UCase(Strings.Left(FileIO.SpecialDirectories.MyDocuments, 2)) & " installieren."
        End If

        If GetSetting("Operation Center x64 Platform", "Temporary", "InstDir", "") = "" Then GoTo skipCustomPath
        Dim instCustomPath As String
        instCustomPath = GetSetting("Operation Center x64 Platform", "Temporary", "InstDir", "")

        ' Clearing first means only errors from this write test can trigger the skip below. A
        ' failure in any of the open, print, attribute or delete steps leaves Err.Number set.
        Err.Clear()
        FileOpen(1, instCustomPath & "~write_test", OpenMode.Output)
        PrintLine(1, "___")
        FileClose(1)
        IO.File.SetAttributes(instCustomPath & "~write_test", FileAttribute.Normal)
        My.Computer.FileSystem.DeleteFile(instCustomPath & "~write_test")

        If Err.Number > 0 Then GoTo skipCustomPath

        TextBox1.Text = GetSetting("Operation Center x64 Platform", "Temporary", "InstDir", "")
        ' The stored value is moved into pats and removed, so it is used for this run only.
        If GetSetting("Operation Center x64 Platform", "Temporary", "PATS", "") <> "" Then
            pats = GetSetting("Operation Center x64 Platform", "Temporary", "PATS", "")
            DeleteSetting("Operation Center x64 Platform", "Temporary", "PATS")
        End If
        LinkLabel2.Enabled = True
        TextBox1.Visible = True
        If lang.Text = "1" Then
            Label9.Text = "Install the application on a user-defined path:"
        Else
            Label9.Text = "Die Anwendung in einen benutzerdefinierten Installationspfad installieren:"
        End If
        Step0.Visible = False
        ' The board stays hidden only when the stored version starts with "17." and the
        ' x86-capable executable is present.
        If (Strings.Left(GetSetting("Operation Center x64 Platform", "Boot", "Version", ""), 3) = "17.") Then
            If Not My.Computer.FileSystem.FileExists(orgInst & "OCx64-x86.exe") = True Then Tafel.Visible = True
        Else
            Tafel.Visible = True
        End If
        curStep = 2
        ' Removing the pending path means a later launch starts again from the welcome page.
        DeleteSetting("Operation Center x64 Platform", "Temporary", "InstDir")
        bringOnTop = 1
        ' curStep is set first so that Button2_Click advances from step 2. The jump then skips the
        ' welcome-page layout.
        Call Button2_Click(Me, e)
        GoTo fadeIn

skipCustomPath:
        If lang.Text = "1" Then Button2.Text = "Next"
        ' Lays the privacy sentence out right to left from the panel's right edge. It then shifts
        ' all three parts left by half the gap left over, so the gaps are equal. For example, if
        ' Label12.Left comes out at 200, every part moves 100 left, leaving 100 on each side.
        Label13.Left = Step0.Width - Label13.Width
        If lang.Text = "1" Then
            LinkLabel4.Left = Label13.Left + Label13.Width - LinkLabel4.Width
        Else
            LinkLabel4.Left = Label13.Left - LinkLabel4.Width + marginCalc.Width - 1
        End If
        Label12.Left = (LinkLabel4.Left - Label12.Width) + marginCalc.Width - 1
        Dim midPos As Double
        midPos = Fix(Label12.Left / 2)
        Label12.Left = Label12.Left - midPos
        LinkLabel4.Left = LinkLabel4.Left - midPos
        Label13.Left = Label13.Left - midPos
        ' For an update, the privacy notice is hidden unless write_pa was set earlier.
        If isUpdate = 1 And write_pa = 0 Then
            Label12.Visible = False
            LinkLabel4.Visible = False
            Label13.Visible = False
        End If
        If Form4.isOn.Text = "1" Then RichTextBox1.BackColor = Form4.BackColor
        If dpiMeasure.Width = 100 Then OCx64_Logo.Image = LogoNoZoom.Image

        Timer5.Enabled = True
        Step0.Focus()
fadeIn:
        ' With fading turned off, the window appears at once. Otherwise it is made fully
        ' transparent, pending messages are processed, and Timer7 is enabled.
        If GetSetting("Operation Center x64 Platform", "Settings", "Main_Windows_no_Fading", 0) = 1 Then Exit Sub
        Me.Opacity = 0
        Application.DoEvents()
        Timer7.Enabled = True
    End Sub

End Class
