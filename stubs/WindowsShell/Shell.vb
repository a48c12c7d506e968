' Stand-in for Windows' cmd running a batch file through Visual Basic's Shell, which Mono cannot
' do (there is no cmd here and Mono's Shell does not start a .bat). Being a module of the global
' namespace, this Shell is found before the imported Interaction.Shell. Each line of the batch
' file runs as cmd would run it: the (quoted) program, its arguments and a "> file" redirect.
Imports System.Diagnostics
Imports System.IO

Public Module WindowsShell
    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        Dim Id As Integer = 0
        Dim Lines = If(PathName.EndsWith(".bat", StringComparison.OrdinalIgnoreCase), File.ReadAllLines(PathName), {PathName})
        For Each Line In Lines.Where(Function(l) l.Trim() <> "")
            Dim Command = Line.Trim()
            Dim Redirect As String = Nothing
            Dim Quoted As Boolean = False
            For Index = 0 To Command.Length - 1
                If Command(Index) = """"c Then Quoted = Not Quoted
                If Command(Index) = ">"c AndAlso Not Quoted Then
                    Redirect = Command.Substring(Index + 1).Trim().Trim(""""c)
                    Command = Command.Substring(0, Index).Trim()
                    Exit For
                End If
            Next
            Dim Program As String, Arguments As String
            If Command.StartsWith("""") Then
                Program = Command.Substring(1, Command.IndexOf(""""c, 1) - 1)
                Arguments = Command.Substring(Program.Length + 2).Trim()
            Else
                Program = Command.Split(" "c)(0)
                Arguments = Command.Substring(Program.Length).Trim()
            End If
            If Not File.Exists(Program) Then Program = Program.Replace("\", "/")
            Dim Info As New ProcessStartInfo(Program, Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = Redirect IsNot Nothing}
            Using Started = Process.Start(Info)
                Id = Started.Id
                If Redirect IsNot Nothing Then
                    File.WriteAllText(Redirect, Started.StandardOutput.ReadToEnd())
                End If
                If Wait Then Started.WaitForExit()
            End Using
        Next
        Return Id
    End Function
End Module
