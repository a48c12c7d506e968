' Helpers shared by the menu commands: unique temporary names, running external tools, and parsing
' their output. CallUCDBData builds the reader's command line and runs it through RunCommand,
' which returns the tool's console text; ParseDataFile then splits each line of the output file
' with GetValuesSepFromString and passes the fields to a CallBack that can stop the read.
' FilterStr builds save-dialog filters whose 1-based positions match indexes into a version array.
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.IO


Module MenuSupport

    ''' <summary>
    ''' Lets PathAppendNum test either files or directories.
    ''' </summary>
    Private Delegate Function Exists(ByVal Path As String) As Boolean
    ''' <summary>
    ''' Appends 1, 2, ... to the original base, not to the previous try, until Path &amp; extension
    ''' does not exist; Path comes back without the extension. E.g. base C:\t\tmp with .xml: if
    ''' tmp.xml is taken it tries tmp1, then tmp2.
    ''' </summary>
    Private Sub PathAppendNum(ByRef Path As String, ByVal CheckExistFunction As Exists, Optional ByVal extension As String = Nothing)
        Dim file_num As Integer
        Dim filename As String
        filename = Path
        file_num = 1
        While (CheckExistFunction(Path & extension))
            Path = filename & file_num
            file_num += 1
        End While
    End Sub

    Public Sub DirectoryNameAppendNum(ByRef DirectoryPath As String)
        PathAppendNum(DirectoryPath, AddressOf Directory.Exists)
    End Sub

    Public Sub FileNameAppendNum(ByRef FilePath As String)
        Dim i, extension_loc As Integer
        Dim filename As String
        extension_loc = -1
        ' Searches backward for the extension dot, starting one before the end so a trailing dot
        ' is ignored, and stopping at a backslash so dots in folder names are not taken.
        For i = FilePath.Length - 2 To 0 Step -1
            If (FilePath(i) = ".") Then
                extension_loc = i
                Exit For
            ElseIf (FilePath(i) = "\") Then
                Exit For
            End If
        Next i
        ' No dot, or a dot at index 0, gets the number appended to the whole path.
        If (extension_loc < 1) Then
            PathAppendNum(FilePath, AddressOf File.Exists)
        Else
            Dim extention As String
            ' Mid is 1-based, so C:\t\tmp.xml (dot at index 8) splits into C:\t\tmp and .xml, and
            ' a taken name becomes C:\t\tmp1.xml.
            filename = Mid(FilePath, 1, extension_loc)
            extention = Mid(FilePath, extension_loc + 1, Len(FilePath) - extension_loc)
            PathAppendNum(filename, AddressOf File.Exists, extention)
            FilePath = filename & extention
        End If
    End Sub


    Public Function CallUCDBData(ByVal ucdbDataFilePath As String, ByVal UCDBFilePath As String, ByVal OutputFilePath As String, ByVal Options As String) As String
        Dim CommandLine As String
        Try
            SetCursorShape(XlMousePointer.xlWait)
            ' E.g. -coverage -output "out.txt" "in.ucdb"; both paths are quoted so spaces survive.
            CommandLine = Options & " -output " & """" & OutputFilePath & """" & " " & """" & UCDBFilePath & """"
            ' Returns the tool's console text, or Nothing when running it throws.
            CallUCDBData = RunCommand(ucdbDataFilePath, CommandLine, TmpPath)
        Catch exp As Exception
            HandleException(exp, GetErrorMsg(ErrorMsgEnum.failed_to_run_ucdb_data_reader_executable, Nothing, Nothing, Nothing))
            Return Nothing
        Finally
            SetCursorShape(XlMousePointer.xlDefault)
        End Try
    End Function

    Public Function GetValuesSepFromString(ByVal Str As String, ByVal Sep As Char) As String()
        Dim StartLoc, NextSepLoc As Integer
        Dim i As Integer
        Dim Results() As String
        Dim SepLocArr() As Integer

        ' VB treats an empty string as equal to Nothing, so both return Nothing.
        If Str = Nothing Then
            Return Nothing
        End If

        ' First records every separator index, then cuts the text between them.
        ReDim SepLocArr(-1)
        For i = 0 To Str.Length - 1
            If (Str.Chars(i) = Sep) Then
                AddToIntDynamicArray(i, SepLocArr)
            End If
        Next i
        ReDim Results(UBound(SepLocArr))
        StartLoc = 1
        For i = LBound(SepLocArr) To UBound(SepLocArr)
            NextSepLoc = SepLocArr(i) + 1
            ' Adjacent separators give a Nothing field: a||b yields a, Nothing, b.
            If (NextSepLoc <> StartLoc) Then
                Results(i) = Mid(Str, StartLoc, NextSepLoc - StartLoc)
            Else
                Results(i) = Nothing
            End If
            StartLoc = NextSepLoc + 1
        Next i
        ' The text after the last separator becomes a final field, so a|b|c gives three fields, a
        ' trailing separator adds no empty field, and text with no separator (NextSepLoc still 0)
        ' comes back whole.
        If (NextSepLoc <> Str.Length) Then
            ReDim Preserve Results(UBound(Results) + 1)
            Results(UBound(Results)) = Mid(Str, NextSepLoc + 1, Str.Length - NextSepLoc + 1)
        End If

        GetValuesSepFromString = Results
    End Function

    Public Function CountCharacter(ByVal SearchStr As String, ByVal ch As Char) As Integer
        Dim com_num As Integer = 0
        Dim scanChars As Char
        For Each scanChars In SearchStr
            If (scanChars = ch) Then
                com_num += 1
            End If
        Next scanChars
        CountCharacter = com_num
    End Function

    Public Function FilterStr(ByVal StartOfStr As String, ByVal Extension As String, ByVal VersionArr() As String) As String
        If (VersionArr Is Nothing) Then
            Return Nothing
        End If
        Dim FilterString As String = ""
        Dim VerI As Integer
        For VerI = 0 To UBound(VersionArr)
            If (VerI <> 0) Then
                FilterString &= "|"
            End If
            ' Versions {a, b} with .ucdb give "UCDB File Ver a|*.ucdb|UCDB File Ver b|*.ucdb";
            ' filter n stands for VersionArr(n - 1).
            FilterString &= StartOfStr & " " & "Ver" & " " & VersionArr(VerI) & "|*" & Extension
        Next VerI

        FilterStr = FilterString
    End Function

    ''' <summary>
    ''' Returning False stops ParseDataFile early; UserData is shared across calls.
    ''' </summary>
    Public Delegate Function CallBack(ByRef UserData As Object, ByRef ParserData() As String) As Boolean

    ''' <summary>
    ''' Returns True when reading ends, whether at end of file or by the callback stopping it; False
    ''' only when opening, reading or the callback throws.
    ''' </summary>
    Public Function ParseDataFile(ByVal DataFilePath As String, ByVal CallBackFunc As CallBack, ByRef UserData As Object) As Boolean
        Dim file As System.IO.StreamReader = Nothing
        Dim TmpStringArr() As String
        Dim ALineRead As String

        Try
            file = New System.IO.StreamReader(DataFilePath)

            While (file.EndOfStream = False)
                ALineRead = file.ReadLine
                TmpStringArr = GetValuesSepFromString(ALineRead, Chr(30))
                If (CallBackFunc(UserData, TmpStringArr) = False) Then
                    Return True
                End If
            End While
            Return True
        Catch
            Return False
        Finally
            ' Closes the file on every way out, the callback's early stop and a failed read too.
            If file IsNot Nothing Then file.Close()
        End Try

    End Function

    ''' <summary>
    ''' Writes the command into cmd.bat under TmpPath, runs it minimised and waits with no timeout,
    ''' then deletes the script.
    ''' </summary>
    Public Sub RunShellCommand(ByVal CommandLine As String, ByVal WorkingDirectory As String, Optional ByVal RedirectOutputFile As String = Nothing)
        Try
            Dim RunScriptFilePath As String
            Dim file As System.IO.StreamWriter
            RunScriptFilePath = TmpPath & "\cmd.bat"
            file = New StreamWriter(RunScriptFilePath)
            ' The process-wide current directory is changed and stays changed after this returns.
            IO.Directory.SetCurrentDirectory(WorkingDirectory)
            If Not String.IsNullOrEmpty(RedirectOutputFile) Then
                CommandLine &= " > " & RedirectOutputFile
            End If
            file.Write(CommandLine)
            file.Close()
            Shell(RunScriptFilePath, AppWinStyle.MinimizedNoFocus, True, -1)
            IO.File.Delete(RunScriptFilePath)
        Catch e As Exception
            HandleException(e, GetErrorMsg(ErrorMsgEnum.failed_to_run_executable, "shell", Nothing, Nothing))
        End Try
    End Sub

    Public Function RunCommand(ByVal ExcutableFileName As String, ByVal Argumants As String, ByVal WorkingDirectory As String) As String
        Dim myapp As New Process()
        Dim StdOut, StdErr As String
        Try
            myapp.StartInfo.FileName = ExcutableFileName
            myapp.StartInfo.Arguments = Argumants
            myapp.StartInfo.WorkingDirectory = WorkingDirectory
            ' UseShellExecute must be False for the output redirection below.
            myapp.StartInfo.UseShellExecute = False
            myapp.StartInfo.RedirectStandardOutput = True
            myapp.StartInfo.RedirectStandardError = True
            myapp.StartInfo.CreateNoWindow = True
            If (myapp.Start = True) Then
                ' Returns standard output followed by standard error, or only standard error when
                ' there is no output. Callers search this text for result messages. Both pipes are
                ' read while the tool runs, so a full one cannot stall it.
                Dim StdErrReading As System.Threading.Tasks.Task(Of String) = myapp.StandardError.ReadToEndAsync()
                StdOut = myapp.StandardOutput.ReadToEnd()
                myapp.WaitForExit()
                StdErr = StdErrReading.Result
                If Not String.IsNullOrEmpty(StdOut) Then
                    Return StdOut & vbCrLf & StdErr
                Else
                    Return StdErr
                End If
            Else
                Return GetErrorMsg(ErrorMsgEnum.failed_to_run_executable, Path.GetFileName(ExcutableFileName), Nothing, Nothing)
            End If
        Catch Exp As Exception
            Return Nothing
        Finally
            myapp.Dispose()
        End Try
    End Function

    Public Sub DeleteDirectoryRecursive(ByVal DirectoryPath As String)
        Try
            ' Deletes the whole tree; a missing or empty path is ignored and a failure is reported
            ' instead of thrown.
            If Not String.IsNullOrEmpty(DirectoryPath) AndAlso Directory.Exists(DirectoryPath) Then
                Directory.Delete(DirectoryPath, True)
            End If
        Catch ex As Exception
            HandleException(ex, "Failed to delete dirctory '" & DirectoryPath & "'")
        End Try
    End Sub

End Module
