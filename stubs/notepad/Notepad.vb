' Stand-in for Windows' notepad: shows the file it is given by printing it.
Imports System.IO
Imports System.Linq

Public Module Notepad
    Public Sub Main(ByVal Args As String())
        For Each Given In Args
            Dim FilePath = If(File.Exists(Given), Given, Locate(If(Given.StartsWith("/"), "/", "."), Given.TrimStart("/"c)))
            System.Console.WriteLine("notepad: " & If(FilePath, Given))
            If FilePath IsNot Nothing Then System.Console.Write(File.ReadAllText(FilePath))
        Next
    End Sub

    ''' <summary>
    ''' Mono reads an unquoted Windows path as a shell would and drops its backslashes, so the
    ''' file is found whose path below Dir, without its separators, is Rest.
    ''' </summary>
    Private Function Locate(ByVal Dir As String, ByVal Rest As String) As String
        If Rest = "" Then Return If(File.Exists(Dir), Dir, Nothing)
        If Not Directory.Exists(Dir) Then Return Nothing
        For Each Entry In Directory.GetFileSystemEntries(Dir).OrderByDescending(Function(e) e.Length)
            Dim Name = Path.GetFileName(Entry)
            If Rest.StartsWith(Name) Then
                Dim Found = Locate(Entry, Rest.Substring(Name.Length).TrimStart("/"c))
                If Found IsNot Nothing Then Return Found
            End If
        Next
        Return Nothing
    End Function
End Module
