Option Explicit On

Imports System.IO
Imports CyroNex.TestplanSupport

Module ExportXML
    ''' <summary>
    ''' This stream is shared by every writer in this module and is only valid between its creation
    ''' and Close in ExportToXML.
    ''' </summary>
    Dim XMLStream As StreamWriter

    ''' <summary>
    ''' For example, 3 gives three tab characters; 0 or less gives an empty string.
    ''' </summary>
    Private Function AddTabs(ByVal NumberOfTabs As Integer) As String
        Dim Tabs As String
        Tabs = ""
        For TabIndex As Integer = 1 To NumberOfTabs
            Tabs = Tabs & vbTab
        Next
        AddTabs = Tabs
    End Function

    Private Function AddXMLComment(CommentString As String) As String
        AddXMLComment = " <!-- " & CommentString & " -->"
    End Function

    Private Sub WriteStartComments()
        Dim WBOpenPath As String

        WBOpenPath = GetWorkbookFullName()

        ' In Visual Basic, comparing a string with Nothing treats Nothing as "", so an empty path
        ' is skipped too.
        If WBOpenPath <> Nothing Then
            XMLStream.WriteLine(AddXMLComment("WorkBook Path: " & WBOpenPath))
        End If

        XMLStream.WriteLine(AddXMLComment("Date: " & Now.ToString()))
    End Sub

    Private Sub WriteStartTags()
        XMLStream.WriteLine("<Workbook>")
        XMLStream.WriteLine(AddTabs(1) & "<Worksheet>")
        XMLStream.WriteLine(AddTabs(2) & "<Table>")
    End Sub

    Private Sub WriteEndTags()
        XMLStream.WriteLine(AddTabs(2) & "</Table>")
        XMLStream.WriteLine(AddTabs(1) & "</Worksheet>")
        XMLStream.WriteLine("</Workbook>")
    End Sub

    Private Sub WriteSection(ByVal SheetName As String, ByVal RowLoc As Long, ByVal LinkColumnPos As Integer, _
                            ByVal TypeColumnPos As Integer, ByVal WeightColumnPos As Integer, _
                            ByVal GoalColumnPos As Integer, Optional ByVal WriteColumnNameComment As Boolean = False, _
                            Optional ByVal ReplaceRelativePaths As Boolean = False)
        Dim ColIndex As Integer
        Dim CellValue As String
        Dim CellStr As String
        Dim RelativePath As String
        'check for a non-formatted line
        If GetCellValue(SheetName, RowLoc, TPStartColumn) = CommentChar Then
            'It is not a formatted line so skip it
            Exit Sub
        End If

        ' The Row and Cell tags match the -sectiontags Row and -datatags Cell options passed to
        ' xml2ucdb.
        XMLStream.WriteLine(AddTabs(3) & "<Row>") 'Add an extra tab because of the Root tags

        For ColIndex = TPStartColumn To TPLastColumn
            CellValue = GetCellValue(SheetName, RowLoc, ColIndex)

            'If the value is empty for the Weight and Goal columns, then write the default values
            If CellValue = "" Then
                If ColIndex = WeightColumnPos Then
                    ' These defaults match the sample rows, which use weight 1 and goal 100.
                    CellValue = CStr(DefaultWeightValues)
                ElseIf ColIndex = GoalColumnPos Then
                    CellValue = CStr(DefaultGoalValues)
                End If
            End If

            'in case of relative links, we need to update them to point to the right path
            Try
                ' Only Link cells on rows whose Type contains "xml" (any case) are rewritten. Any
                ' exception here is swallowed, and the cell is written with the value it had
                ' reached.
                If ReplaceRelativePaths AndAlso (ColIndex = LinkColumnPos) _
                    AndAlso GetCellValue(SheetName, RowLoc, TypeColumnPos).ToLower().Contains("xml") Then

                    RelativePath = Path.GetDirectoryName(GetWorkbookFullName())

                    If Not (String.IsNullOrEmpty(RelativePath)) Then
                        'Replace any relative paths to point to full absolute path
                        ' Parent paths go first, since "../" holds "./".
                        CellValue = CellValue.Replace("../", Path.GetDirectoryName(RelativePath) & "\")
                        CellValue = CellValue.Replace("..\", Path.GetDirectoryName(RelativePath) & "\")
                        CellValue = CellValue.Replace("./", RelativePath & "\")
                        CellValue = CellValue.Replace(".\", RelativePath & "\")
                    End If

                    'Adding the root option if not defined in the link
                    If Not (CellValue.Contains("-root")) Then
                        ' For example, section "1.2" with link "a.xml" becomes "-root 1.2 a.xml".
                        CellValue = "-root" & " " & _
                                    GetCellValue(SheetName, RowLoc, TPStartColumn) & " " & CellValue
                    End If

                End If
            Catch e As Exception
            End Try

            CellStr = AddTabs(4) & "<Cell>" & _
                             Convert2XMLstring(CellValue) & "</Cell>"

            'if the top first line has the columns names insert it as a comment
            If WriteColumnNameComment Then
                ' The column title is added as a comment only on the first data row of each sheet.
                CellStr &= (" " & AddXMLComment(Convert2XMLstring(GetCellValue(SheetName, TPStartRow, _
                                                                             ColIndex))))
            End If

            XMLStream.WriteLine(CellStr)
        Next
        XMLStream.WriteLine(AddTabs(3) & "</Row>") 'Add an extra tab because of the Root tags

    End Sub

    ' special character translation to be compatant with xml tags strings
    Public Function Convert2XMLstring(ByVal StringToConvert As String) As String
        ' Nothing and empty strings are returned unchanged.
        If Not (String.IsNullOrEmpty(StringToConvert)) Then

            ' The ampersand must be escaped first; otherwise the "&" inside the entities added
            ' below would be escaped again, turning "<" into "&amp;lt;".
            Convert2XMLstring = StringToConvert.Replace("&", "&amp;")
            'some text editing programs replace ' char by the char code
            Convert2XMLstring = Convert2XMLstring.Replace("'", "&#39;")
            ' The typographic apostrophe is written as the same entity as a plain apostrophe.
            Convert2XMLstring = Convert2XMLstring.Replace("’", "&#39;")
            Convert2XMLstring = Convert2XMLstring.Replace("""", "&quot;")
            Convert2XMLstring = Convert2XMLstring.Replace(">", "&gt;")
            Convert2XMLstring = Convert2XMLstring.Replace("<", "&lt;")
        Else
            Convert2XMLstring = StringToConvert
        End If
    End Function

    ''' <summary>
    ''' Any existing file at XMLFilePath is overwritten.
    ''' </summary>
    Public Sub ExportToXML(ByVal XMLFilePath As String, ByVal StartingSheet As String, _
                          Optional ByVal ReplaceRelativePaths As Boolean = False)
        'Open a file to write to
        XMLStream = New StreamWriter(XMLFilePath, False)

        Dim TabID As TabDataT

        TabID.TPName = StartingSheet
        TabID.TabNum = 0

        Dim RowIndex As Long
        Dim LinkColumnPos As Integer
        Dim GoalColumnPos As Integer
        Dim AddComment As Boolean
        Dim SheetName As String = StartingSheet

        'Write the needed start comments
        WriteStartComments()

        'Write the start tags
        WriteStartTags()

        ' Sheets are visited from StartingSheet onward (tab 0 is StartingSheet itself). The loop
        ' stops at the first tab with no name or no test plan. The row bounds read below are
        ' globals and must describe the current sheet.
        Do While SheetName <> Nothing And LocateTestPlan(SheetName)
            ' This resets for every sheet, so each sheet's first data row carries the title
            ' comments.
            AddComment = True
            LinkColumnPos = FindColumnNumber(SheetName, "Link", TPStartRow)
            Dim TypeColumnPos As Integer = FindColumnNumber(SheetName, "Type", TPStartRow)
            Dim WeightColumnPos As Integer = FindColumnNumber(SheetName, "Weight", TPStartRow)
            GoalColumnPos = FindColumnNumber(SheetName, "Goal", TPStartRow)

            'add the sheet name as a comment
            XMLStream.WriteLine(AddTabs(3) & AddXMLComment(SheetName)) 'Add an extra tab because of the Root tags

            For RowIndex = TPStartRow + 1 To TPLastRow
                Call WriteSection(SheetName, RowIndex, LinkColumnPos, TypeColumnPos, _
                                  WeightColumnPos, GoalColumnPos, AddComment, ReplaceRelativePaths)
                AddComment = False
            Next

            'go to the next tab in the work book
            TabID.TabNum += 1
            SheetName = GetTabName(TabID)
        Loop

        'Write the end tags
        WriteEndTags()

        'close the xml file
        XMLStream.Close()
    End Sub
End Module
