' Stand-in for the xml2ucdb tool: reads a test plan exported as XML (Workbook/Worksheet/Table,
' one section element a row and one data element a cell) and writes it as a UCDB in the
' stand-ins' own format (see ../ucdbData/UcdbFile.vb), printing its progress as the log.
Imports System.Xml

''' <summary>
''' Takes each listed option's following argument as its value and the last bare argument as input,
''' loads that XML, gathers each row element's cell texts into a UcdbFile and writes it; exit codes:
''' 2 usage, 1 unreadable XML, 0 done.
''' </summary>
Public Module Xml2Ucdb
    Private ReadOnly ValueOptions As String() = {"-datafields", "-tagseparators", "-root", "-sectiontags", "-datatags", "-rowcomments", "-cfgfilename", "-searchpath", "-title", "-ucdbfilename"}

    Public Function Main(ByVal Args As String()) As Integer
        Dim Options As New Dictionary(Of String, String)
        Dim Input As String = Nothing
        Dim Index As Integer = 0
        While Index < Args.Length
            If ValueOptions.Contains(Args(Index)) AndAlso Index + 1 < Args.Length Then
                Options(Args(Index)) = Args(Index + 1)
                Index += 1
            ElseIf Args(Index).StartsWith("-") Then
                Options(Args(Index)) = ""
            Else
                Input = Args(Index)
            End If
            Index += 1
        End While
        If Input Is Nothing OrElse Not Options.ContainsKey("-ucdbfilename") Then
            Console.WriteLine("xml2ucdb: usage: xml2ucdb [options] -ucdbfilename OUT.ucdb IN.xml")
            Return 2
        End If
        Console.WriteLine("xml2ucdb: options " & String.Join(" ", Options.Keys))
        Console.WriteLine("xml2ucdb: reading " & Input)
        Dim Document As New XmlDocument()
        Try
            Document.Load(Input)
        Catch ex As Exception
            Console.WriteLine("xml2ucdb: error: can not read " & Input & ": " & ex.Message)
            Return 1
        End Try
        Dim Separator = If(Options.ContainsKey("-tagseparators"), Options("-tagseparators"), ",")
        Dim Ucdb As New UcdbFile With {.Title = If(Options.ContainsKey("-title"), Options("-title"), "Testplan")}
        If Options.ContainsKey("-datafields") Then Ucdb.Fields.AddRange(Options("-datafields").Split(New String() {Separator}, StringSplitOptions.None))
        Dim RowTag = If(Options.ContainsKey("-sectiontags"), Options("-sectiontags"), "Row")
        Dim CellTag = If(Options.ContainsKey("-datatags"), Options("-datatags"), "Cell")
        For Each Row As XmlElement In Document.GetElementsByTagName(RowTag)
            Ucdb.Rows.Add(Row.ChildNodes.OfType(Of XmlElement)().Where(Function(c) c.Name = CellTag).Select(Function(c) c.InnerText).ToArray())
            If Options.ContainsKey("-verbose") Then Console.WriteLine("xml2ucdb: section " & Ucdb.Rows.Last().FirstOrDefault())
        Next
        Ucdb.Write(Options("-ucdbfilename"))
        Console.WriteLine("xml2ucdb: " & Ucdb.Rows.Count & " sections, data fields " & String.Join(",", Ucdb.Fields))
        Console.WriteLine("xml2ucdb: wrote " & Options("-ucdbfilename"))
        Return 0
    End Function
End Module
