''' <summary>
''' Stand-in, not the real programs: it stands in for the installed application (OCx64-x86.exe),
''' the migration tool (Migration.exe) and, through stubs/explorer, the Windows shell that opens
''' links. Each start appends one line to stand-ins.log in the home folder: its own file name, the
''' current directory and what it was given. With "--make-package FOLDER DATE VERSION" it writes
''' a stand-in installation package instead (stubs/make-package).
''' </summary>
Public Module StandIn
    Sub Main(args As String())
        If args.Length = 4 AndAlso args(0) = "--make-package" Then
            MakePackage(args(1), args(2), args(3))
        Else
            IO.File.AppendAllText(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "stand-ins.log"),
                IO.Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location) & " " & Environment.CurrentDirectory & " " & String.Join(" ", args) & vbLf)
        End If
    End Sub

    ''' <summary>
    ''' Writes FOLDER/OCx64-x86-package the way the setup reads it: header, date and version lines,
    ''' then name, length and MD5 of 60 files, every line ended with CR LF, then the files' bytes.
    ''' The last file is this program as OCx64-x86.exe; it is also put beside as Migration.exe.
    ''' </summary>
    Public Sub MakePackage(folder As String, datum As String, ver As String)
        Dim self As Byte() = IO.File.ReadAllBytes(Reflection.Assembly.GetExecutingAssembly().Location)
        Dim names As New List(Of String), files As New List(Of Byte())
        For i = 1 To 59
            If i <= 50 Then
                names.Add("Example Images\Example " & i & ".jpg")
            ElseIf i <= 57 Then
                names.Add("Sound" & i & ".wav")
            Else
                names.Add(If(i = 58, "Folder.ico", "File_ext.ico"))
            End If
            Dim data(100 + i * 13) As Byte
            For j = 0 To data.Length - 1
                data(j) = CByte((i * 31 + j * 7) Mod 256)
            Next
            files.Add(data)
        Next
        names.Add("OCx64-x86.exe") : files.Add(self)

        Dim head As New Text.StringBuilder()
        head.Append("#Operation Center x64-x86 Platform 1 - Package" & vbCrLf & datum & vbCrLf & ver & vbCrLf)
        For i = 0 To 59
            Dim hash = Security.Cryptography.MD5.Create().ComputeHash(files(i))
            head.Append(names(i) & vbCrLf & files(i).Length & vbCrLf & BitConverter.ToString(hash).Replace("-", "").ToLowerInvariant() & vbCrLf)
        Next
        Using out As New IO.FileStream(IO.Path.Combine(folder, "OCx64-x86-package"), IO.FileMode.Create)
            Dim bytes = Text.Encoding.ASCII.GetBytes(head.ToString())
            out.Write(bytes, 0, bytes.Length)
            For Each f In files
                out.Write(f, 0, f.Length)
            Next
        End Using
        IO.File.WriteAllBytes(IO.Path.Combine(folder, "Migration.exe"), self)
    End Sub
End Module
