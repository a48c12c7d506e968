' Stand-in for the ucdbData tool, which reads UCDB files for the add-in. Called as
'   ucdbData -testplan|-coverage|-links|-bins -output "OUT" "FILE.ucdb"
' on the stand-ins' own UCDB format (see UcdbFile.vb). -bins then reads commands on standard
' input until "exit": getbinlinks -path "SCOPE", getbinlinks -du "DU", closefiles, report "FILE".
Imports System.Globalization
Imports System.IO

Public Module UcdbData
    Private ReadOnly RS As String = ChrW(30)
    Private ReadOnly CoverageTypes As String() = {"Assertion", "Branch", "Condition", "CoverGroup", "CoverPoint", "Cross", "Directive", "DU", "Expression", "FSM", "Instance", "Test", "Toggle"}

    Public Function Main(ByVal Args As String()) As Integer
        Dim OutputAt = Array.IndexOf(Args, "-output")
        If Args.Length < 4 OrElse OutputAt < 0 Then
            Console.WriteLine("usage: ucdbData -testplan|-coverage|-links|-bins -output OUT FILE.ucdb")
            Return 2
        End If
        Dim Output = Args(OutputAt + 1)
        Dim Ucdb As UcdbFile
        Try
            Ucdb = UcdbFile.Read(Args(Args.Length - 1))
        Catch ex As Exception
            Console.WriteLine("Error: can not read UCDB file " & Args(Args.Length - 1) & ": " & ex.Message)
            Return 1
        End Try
        Select Case Args(0)
            Case "-testplan"
                If Ucdb.Fields.Count = 0 Then
                    Console.WriteLine("Error: no test plan found in " & Args(Args.Length - 1))
                    Return 1
                End If
                File.WriteAllLines(Output, {String.Join(RS, Ucdb.Fields)}.Concat(Ucdb.Rows.Select(Function(r) String.Join(RS, r.Select(Function(v) v.Replace(vbLf, "}"))))))
                Console.WriteLine("Testplan extraction completed successfully.")
            Case "-coverage"
                If Ucdb.Fields.Count = 0 Then
                    Console.WriteLine("Error: no test plan found in " & Args(Args.Length - 1))
                    Return 1
                End If
                File.WriteAllLines(Output, CoverageRecords(Ucdb))
                Console.WriteLine("Coverage extraction completed successfully.")
            Case "-links"
                Console.WriteLine(WriteLinks(Ucdb, Output))
            Case "-bins"
                BinsLoop(Ucdb, Output)
            Case Else
                Console.WriteLine("Error: unknown mode " & Args(0))
                Return 2
        End Select
        Return 0
    End Function

    ''' <summary>The coverage of each object a row's Link and Type cells name (one type may serve all links).</summary>
    Private Function RowObjects(ByVal Ucdb As UcdbFile, ByVal Row As String()) As List(Of Double)
        Dim Found As New List(Of Double)
        Dim LinkAt = Ucdb.Fields.FindIndex(Function(f) f.ToLower() = "link")
        Dim TypeAt = Ucdb.Fields.FindIndex(Function(f) f.ToLower() = "type")
        If LinkAt < 0 OrElse TypeAt < 0 OrElse LinkAt >= Row.Length OrElse TypeAt >= Row.Length Then Return Found
        Dim Links = Row(LinkAt).Split(CChar(vbLf)).Where(Function(l) l <> "").ToArray()
        Dim Types = Row(TypeAt).Split(CChar(vbLf))
        For Index = 0 To Links.Length - 1
            Dim LinkType = If(Types.Length = 1, Types(0), If(Index < Types.Length, Types(Index), ""))
            Dim Link = Links(Index)
            If LinkType.ToLower() = "bin" Then
                For Each Item In Ucdb.Objects
                    For Each Bin In Item.Bins.Where(Function(b) Item.FullPath & "/" & b.Key = Link)
                        Found.Add(If(Val(Bin.Value) > 0, 100, 0))
                    Next
                Next
            Else
                Found.AddRange(Ucdb.Objects.Where(Function(o) String.Equals(o.Type, LinkType, StringComparison.OrdinalIgnoreCase) AndAlso (o.FullPath = Link OrElse o.ShortName = Link)).Select(Function(o) o.Coverage))
            End If
        Next
        Return Found
    End Function

    ''' <summary>
    ''' The plan's totals first, then a record per section: section, title, coverage (the mean of
    ''' its objects and those of its subsections), number of objects.
    ''' </summary>
    Private Function CoverageRecords(ByVal Ucdb As UcdbFile) As List(Of String)
        Dim Own = Ucdb.Rows.Select(Function(r) RowObjects(Ucdb, r)).ToList()
        Dim Record = Function(Section As String, Title As String, Values As List(Of Double)) _
            String.Join(RS, Section, Title, If(Values.Count = 0, 0, Values.Average()).ToString("0.##", CultureInfo.InvariantCulture), Values.Count.ToString())
        Dim Records As New List(Of String) From {Record("Testplan", Ucdb.Title, Own.SelectMany(Function(o) o).ToList())}
        For Index = 0 To Ucdb.Rows.Count - 1
            Dim Section = Ucdb.Rows(Index)(0)
            If Section = "" OrElse Section = "!" Then Continue For
            Dim Values As New List(Of Double)
            For Other = 0 To Ucdb.Rows.Count - 1
                If Ucdb.Rows(Other)(0) = Section OrElse Ucdb.Rows(Other)(0).StartsWith(Section & ".") Then Values.AddRange(Own(Other))
            Next
            Records.Add(Record(Section, If(Ucdb.Rows(Index).Length > 1, Ucdb.Rows(Index)(1), ""), Values))
        Next
        Return Records
    End Function

    ''' <summary>
    ''' A file per coverage type: full path, RS, short name a line (tests, design units and
    ''' instances by their one name); and for the rule dialog Test_NAME, AllTestAttr and GlobalAttr.
    ''' </summary>
    Private Function WriteLinks(ByVal Ucdb As UcdbFile, ByVal Folder As String) As String
        Folder = Folder.TrimEnd("\"c, "/"c)
        Directory.CreateDirectory(Folder)
        Dim Count As Integer = 0
        For Each CoverageType In CoverageTypes
            Dim Items = Ucdb.Objects.Where(Function(o) o.Type.ToLower() = CoverageType.ToLower()).ToList()
            Dim Lines As List(Of String)
            If CoverageType = "Test" Then
                Lines = Items.Select(Function(o) o.ShortName).Concat(Ucdb.Objects.SelectMany(Function(o) o.Tests)).Distinct().ToList()
            ElseIf CoverageType = "DU" OrElse CoverageType = "Instance" Then
                Lines = Items.Select(Function(o) o.FullPath).ToList()
            Else
                Lines = Items.Select(Function(o) o.FullPath & RS & o.ShortName).ToList()
            End If
            File.WriteAllLines(Path.Combine(Folder, CoverageType), Lines)
            Count += Lines.Count
        Next
        For Each TestItem In Ucdb.Objects.Where(Function(o) o.Type.ToLower() = "test")
            File.WriteAllLines(Path.Combine(Folder, "Test_" & TestItem.ShortName), TestItem.Bins.Select(Function(b) b.Key))
        Next
        File.WriteAllLines(Path.Combine(Folder, "AllTestAttr"), Ucdb.Objects.Where(Function(o) o.Type.ToLower() = "test").SelectMany(Function(o) o.Bins.Select(Function(b) b.Key)).Distinct())
        File.WriteAllLines(Path.Combine(Folder, "GlobalAttr"), Ucdb.AttributeNames)
        Return "Links extraction completed successfully: " & Count & " links written to " & Folder
    End Function

    ''' <summary>Answers the link dialog's commands until "exit" or the end of its input.</summary>
    Private Sub BinsLoop(ByVal Ucdb As UcdbFile, ByVal Folder As String)
        Directory.CreateDirectory(Folder)
        Dim Written As Integer = 0
        Dim Line = Console.ReadLine()
        While Line IsNot Nothing AndAlso Line.Trim() <> "exit"
            Dim Words = Line.Trim().Split(New Char() {" "c}, 3)
            Select Case Words(0)
                Case "getbinlinks"
                    Dim Scope = Words(2).Trim().Trim(""""c)
                    Dim Scopes = {Scope}
                    If Words(1) = "-du" Then
                        Dim Units = Ucdb.Objects.Where(Function(o) o.Type.ToLower() = "du" AndAlso o.FullPath = Scope).Select(Function(o) o.ShortName).ToList()
                        Scopes = Ucdb.Objects.Where(Function(o) o.Type.ToLower() = "instance" AndAlso Units.Contains(o.ShortName)).Select(Function(o) o.FullPath).ToArray()
                    End If
                    For Each Item In Ucdb.Objects.Where(Function(o) Scopes.Any(Function(s) o.FullPath = s OrElse o.FullPath.StartsWith(s & "/")))
                        File.AppendAllLines(Path.Combine(Folder, Item.Type), Item.Bins.Select(Function(b) Item.FullPath & "/" & b.Key))
                        Written += Item.Bins.Count
                    Next
                Case "closefiles"
                Case "report"
                    File.WriteAllText(Words(1).Trim().Trim(""""c), "Bin links written: " & Written & vbLf)
            End Select
            Line = Console.ReadLine()
        End While
    End Sub
End Module
