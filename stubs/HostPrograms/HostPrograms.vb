' Stand-in for the Windows host programs notepad.exe and explorer.exe, which the program starts with
' Shell("notepad.exe ""file""") to show a report and Shell("explorer.exe ""folder""") to show a
' folder. It is neither an editor nor a file manager: started as notepad it prints the file's text,
' started as explorer it lists the folder, on standard output, then exits. A Windows path's \ is read
' as /. README's start command puts its folder on the PATH.
Module HostPrograms
    Function Main(ByVal sArgs() As String) As Integer
        Dim sProgram As String = IO.Path.GetFileNameWithoutExtension(Environment.GetCommandLineArgs()(0)).ToLowerInvariant()
        Dim sPath As String = String.Join(" ", sArgs).Trim().Trim(""""c).Replace("\", "/")
        Console.WriteLine(sProgram & ".exe stand-in: " & sPath)
        If sProgram = "explorer" Then
            If IO.Directory.Exists(sPath) Then
                For Each sEntry As String In IO.Directory.GetFileSystemEntries(sPath)
                    Console.WriteLine(IO.Path.GetFileName(sEntry))
                Next
            End If
        ElseIf IO.File.Exists(sPath) Then
            Console.Write(IO.File.ReadAllText(sPath))
        End If
        Return 0
    End Function
End Module
