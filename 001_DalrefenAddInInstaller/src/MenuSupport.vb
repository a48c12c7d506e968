Imports System.IO
Imports DalrefenAddInInstaller.MsgErrorHandler

Module MenuSupport

    ''' <summary>
    ''' Runs an executable file and returns the output of the process that was called to execute the file
    ''' </summary>
    ''' <param name="ExcutableFileName">Executable file path </param>
    ''' <param name="Argumants">Argumants string for the process</param>
    ''' <param name="WorkingDirectory">Process working directory</param>
    ''' <returns>Returns a string of the process output</returns>
    Public Function RunCommand(ByVal ExcutableFileName As String, ByVal Argumants As String, ByVal WorkingDirectory As String) As String
        Dim proc As New Process
        Try
            proc.StartInfo.FileName = ExcutableFileName
            proc.StartInfo.Arguments = Argumants
            proc.StartInfo.WorkingDirectory = WorkingDirectory
            ' UseShellExecute must be False for standard output and error to be redirected.
            proc.StartInfo.UseShellExecute = False
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.RedirectStandardError = True
            proc.StartInfo.CreateNoWindow = True

            If (proc.Start()) Then
                ' Both pipes are read while the process runs, so a full one cannot stall it.
                Dim ErrorReading As System.Threading.Tasks.Task(Of String) = proc.StandardError.ReadToEndAsync()
                Dim Output As String = proc.StandardOutput.ReadToEnd
                proc.WaitForExit()
                Dim ErrorOutput As String = ErrorReading.Result

                ' When standard output is empty, only standard error is returned. Otherwise both
                ' are returned, joined by CRLF.
                If String.IsNullOrEmpty(Output) Then
                    Return ErrorOutput
                Else
                    Return Output & vbCrLf & ErrorOutput
                End If
            Else
                ' A failed start returns a message string, which callers cannot tell apart from
                ' process output.
                Return MsgErrorHandler.GetErrorMsg(ErrorMsgEnum.failed_to_run_executable, IO.Path.GetFileName(ExcutableFileName))
            End If
        Catch ex As Exception
            ' Exceptions, such as a missing executable, return Nothing.
            Return Nothing
        Finally
            proc.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deletes a directory and his all content 
    ''' </summary>
    ''' <param name="DirectoryPath">Directory Path</param>
    Public Sub DeleteDirectoryRecursive(ByVal DirectoryPath As String)
        Try
            ' An empty path or a missing directory is a no-op. Passing True deletes all contents.
            If Not String.IsNullOrEmpty(DirectoryPath) Then
                If Directory.Exists(DirectoryPath) Then
                    Directory.Delete(DirectoryPath, True)
                End If
            End If
        Catch ex As Exception
            ' HandleException does nothing, so a failed delete is silently ignored.
            HandleException(ex, "Failed to delete dirctory '" & DirectoryPath & "'")
        End Try
    End Sub

End Module
