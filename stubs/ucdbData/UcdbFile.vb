' The UCDB stand-in format: a plain text format of the stand-ins' own (no UCDB library can be had
' here). The xml2ucdb stand-in writes it from an exported test plan; the ucdbData stand-in reads
' it. One record a line, its fields separated by tabs; inside a field a backslash escapes
' \t (tab), \n (line feed) and \\ (backslash):
'   ucdb                            first line
'   title   TITLE                   the test plan's title
'   fields  NAME  NAME ...          the test plan's data-field names (Section, Title, ...)
'   row     VALUE VALUE ...         one test-plan row, its values in field order
'   object  TYPE  FULLPATH  SHORTNAME  COVERAGE  BINS  TESTS
'       a coverage object: TYPE is one of the add-in's coverage types (Assertion, Branch,
'       Condition, CoverGroup, CoverPoint, Cross, Directive, DU, Expression, FSM, Instance,
'       Test, Toggle); COVERAGE in percent; BINS as name=count joined by ";" (for a Test
'       object, its attributes as name=value); TESTS, the tests that hit it, joined by ";".
'       An Instance object's SHORTNAME is the SHORTNAME of its design unit (DU object), and the
'       design unit's objects are those whose FULLPATH lies under its instances.
'   attribute  NAME  VALUE          a global attribute of the UCDB
' No simulator is here, so the object lines come from a file a user or test writes: append
' them to a UCDB that the xml2ucdb stand-in wrote.
Imports System.Globalization
Imports System.IO
Imports System.Text

Public Class CoverageObject
    Public Type As String
    Public FullPath As String
    Public ShortName As String
    Public Coverage As Double
    Public Bins As New List(Of KeyValuePair(Of String, String))
    Public Tests As New List(Of String)
End Class

Public Class UcdbFile
    Public Title As String
    Public ReadOnly Fields As New List(Of String)
    Public ReadOnly Rows As New List(Of String())
    Public ReadOnly Objects As New List(Of CoverageObject)
    Public ReadOnly AttributeNames As New List(Of String)

    Public Shared Function Read(ByVal FilePath As String) As UcdbFile
        Dim Lines = File.ReadAllLines(FilePath)
        If Lines.Length = 0 OrElse Lines(0) <> "ucdb" Then Throw New InvalidDataException("not a UCDB file: " & FilePath)
        Dim Result As New UcdbFile()
        For Each Line In Lines.Skip(1)
            Dim Parts = Line.Split(CChar(vbTab)).Select(AddressOf Unescape).ToArray()
            Select Case Parts(0)
                Case "title" : Result.Title = Parts(1)
                Case "fields" : Result.Fields.AddRange(Parts.Skip(1))
                Case "row" : Result.Rows.Add(Parts.Skip(1).ToArray())
                Case "attribute" : Result.AttributeNames.Add(Parts(1))
                Case "object"
                    Dim Item As New CoverageObject With {.Type = Parts(1), .FullPath = Parts(2), .ShortName = Parts(3),
                        .Coverage = Double.Parse(Parts(4), CultureInfo.InvariantCulture)}
                    For Each Bin In Parts(5).Split(";"c).Where(Function(b) b <> "")
                        Dim NameValue = Bin.Split("="c)
                        Item.Bins.Add(New KeyValuePair(Of String, String)(NameValue(0), If(NameValue.Length > 1, NameValue(1), "")))
                    Next
                    If Parts.Length > 6 Then Item.Tests.AddRange(Parts(6).Split(";"c).Where(Function(t) t <> ""))
                    Result.Objects.Add(Item)
            End Select
        Next
        Return Result
    End Function

    Public Sub Write(ByVal FilePath As String)
        Dim Text As New StringBuilder("ucdb" & vbLf)
        If Title IsNot Nothing Then Text.Append("title" & vbTab & Escape(Title) & vbLf)
        If Fields.Count > 0 Then Text.Append("fields" & vbTab & String.Join(vbTab, Fields.Select(AddressOf Escape)) & vbLf)
        For Each Row In Rows
            Text.Append("row" & vbTab & String.Join(vbTab, Row.Select(AddressOf Escape)) & vbLf)
        Next
        For Each Item In Objects
            Text.Append(String.Join(vbTab, "object", Item.Type, Escape(Item.FullPath), Escape(Item.ShortName), Item.Coverage.ToString(CultureInfo.InvariantCulture),
                String.Join(";", Item.Bins.Select(Function(b) b.Key & "=" & b.Value)), String.Join(";", Item.Tests)) & vbLf)
        Next
        File.WriteAllText(FilePath, Text.ToString())
    End Sub

    Public Shared Function Escape(ByVal Value As String) As String
        Return If(Value, "").Replace("\", "\\").Replace(vbTab, "\t").Replace(vbLf, "\n").Replace(vbCr, "")
    End Function

    Public Shared Function Unescape(ByVal Value As String) As String
        Dim Text As New StringBuilder()
        Dim Index As Integer = 0
        While Index < Value.Length
            If Value(Index) = "\"c AndAlso Index + 1 < Value.Length Then
                Index += 1
                Text.Append(If(Value(Index) = "t"c, vbTab, If(Value(Index) = "n"c, vbLf, Value(Index).ToString())))
            Else
                Text.Append(Value(Index))
            End If
            Index += 1
        End While
        Return Text.ToString()
    End Function
End Class
