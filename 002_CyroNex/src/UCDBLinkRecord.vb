' Keeps a table on a sheet named _LINK_DETAILS that links a worksheet name to a UCDB file, one row
' per name in columns 4 to 7, with rows packed from row 1 down to the first blank name cell.
' GetUCDBLinkRecord looks up a row and copies it into the instance fields. AddUCDBLinkRecord gets
' a file path through OpenFile, overwrites or appends the row, creates a cache directory and runs
' the links extraction into it. The shared RemoverUCDBLinkData deletes that cache and shifts later
' rows up. All three scan the same way, so a gap in the name column hides every row below it.
Imports Microsoft.Office.Interop

<System.Runtime.InteropServices.ComVisible(False)> _
Class UCDBLinkRecord

    ''' <summary>
    ''' Columns 4 to 7 of each row hold the name, the UCDB path, the cache directory and the
    ''' last-modified text; no other column is read or written here.
    ''' </summary>
    Private Const LinkDetailsSheetName As String = "_LINK_DETAILS"
    Const UntabedSheetNameColumn As Integer = 4
    Const UCDBFilePathColumn As Integer = 5
    Const LinkDirectoryPathColumn As Integer = 6
    Const UCDBFileLastModifiedColumn As Integer = 7


    ' These fuelds only have a meaning if a "link record" value is retrieved 
    ' By calling the public "GetUCDBLinkRecord' method
    Private _LastModifiedDate As String
    Private _UCDBFilePath As String
    Private _LinkDirectory As String

    ReadOnly Property LastModifiedDate() As String
        Get
            LastModifiedDate = _LastModifiedDate
        End Get
    End Property

    ReadOnly Property UCDBFilePath() As String
        Get
            UCDBFilePath = _UCDBFilePath
        End Get
    End Property

    ReadOnly Property LinkDirectory() As String
        Get
            LinkDirectory = _LinkDirectory
        End Get
    End Property


    ''' <summary>
    ''' Resets all three cached values, so a failed lookup or a cancelled add never leaves an
    ''' earlier record visible through the properties.
    ''' </summary>
    Public Sub Clear()

        _LastModifiedDate = Nothing
        _LinkDirectory = Nothing
        _UCDBFilePath = Nothing

    End Sub

    ' This method tries to search the CachedLink detailssheet (LinkDirectorysheetName) for a specific UntabedsheetName,
    ' It returns whether the sheet name was fount or not
    ' If the sheet name was found, it assigns the fields (last modifie, cashedfilepath, linkFilePath)
    Function GetUCDBLinkRecord(ByVal UntabedSheetName As String) As Boolean

        Clear()

        Dim CurrCell_UntabedSheetName As String

        Dim FoundLinkRecord As Boolean

        FoundLinkRecord = False

        ' An empty name compares equal to Nothing under VB string rules, so both an empty name and
        ' a missing sheet return the default False without scanning.
        If (UntabedSheetName = Nothing) Or Not SheetExists(LinkDetailsSheetName) Then
            Exit Function
        End If

        Dim CurrRow As Integer
        CurrRow = 0

        ' Scans from row 1 and stops at a match or at the first name cell that reads as empty.
        ' Example: with names A and B in rows 1 and 2, looking up C reads rows 1, 2 and 3, stops
        ' on blank row 3 and leaves FoundLinkRecord False.
        Do
            CurrRow = CurrRow + 1
            CurrCell_UntabedSheetName = GetCellValue(LinkDetailsSheetName, CurrRow, UntabedSheetNameColumn)

            If CurrCell_UntabedSheetName = UntabedSheetName Then
                FoundLinkRecord = True
                Exit Do
            End If

        Loop Until CurrCell_UntabedSheetName = Nothing

        If FoundLinkRecord Then
            _LastModifiedDate = GetCellValue(LinkDetailsSheetName, CurrRow, UCDBFileLastModifiedColumn)
            _LinkDirectory = GetCellValue(LinkDetailsSheetName, CurrRow, LinkDirectoryPathColumn)
            _UCDBFilePath = GetCellValue(LinkDetailsSheetName, CurrRow, UCDBFilePathColumn)
        End If

        GetUCDBLinkRecord = FoundLinkRecord

    End Function

    ' This method requriest a user to add a legal file path for a Link file
    ' It then updates the link record
    Sub AddUCDBLinkRecord(ByVal UntabedSheetName As String)

        Dim NewRecordRowIndex As Long
        Dim tmpUntabedSheetName As String
        Dim OldLinkDirectory As String = Nothing

        ' If the details sheet is missing, it is created and the record goes to row 1. Otherwise
        ' the scan leaves NewRecordRowIndex on the matching row, so an existing link is
        ' overwritten, or on the first blank row, so a new link is appended.
        If (UntabedSheetName = Nothing) Or Not SheetExists(LinkDetailsSheetName) Then
            NewRecordRowIndex = 1
            Call AddSheet(LinkDetailsSheetName, True)
        Else
            NewRecordRowIndex = 0
            Do
                NewRecordRowIndex = NewRecordRowIndex + 1
                tmpUntabedSheetName = GetCellValue(LinkDetailsSheetName, NewRecordRowIndex, UntabedSheetNameColumn)

                If tmpUntabedSheetName = UntabedSheetName Then
                    ' The old cache directory is deleted once a new file is chosen, so a cancelled
                    ' choice leaves the record and its cache as they were.
                    OldLinkDirectory = GetCellValue(LinkDetailsSheetName, NewRecordRowIndex, LinkDirectoryPathColumn)
                    Exit Do
                End If

            Loop Until tmpUntabedSheetName = Nothing
        End If

        ' Nothing has been written to the sheet yet, so an empty path from OpenFile leaves the
        ' sheet unchanged.
        _UCDBFilePath = OpenFile("UCDB files (*.ucdb)|*.ucdb|All files (*.*)|*.*")

        If String.IsNullOrEmpty(_UCDBFilePath) Then
            ' No file was selected. Exit the procedure
            Clear()
            Exit Sub
        End If
        DeleteDirectoryRecursive(OldLinkDirectory)

        SetCellValue(LinkDetailsSheetName, NewRecordRowIndex, UntabedSheetNameColumn, UntabedSheetName)
        SetCellValue(LinkDetailsSheetName, NewRecordRowIndex, UCDBFilePathColumn, _UCDBFilePath)

        ' The cache directory is placed under TmpPath and named from the active workbook and the
        ' sheet name, e.g. workbook Book1 and sheet Plan give TmpPath\Book1.Plan, before
        ' DirectoryNameAppendNum is applied to it.
        _LinkDirectory = TmpPath & "\" & GetActiveWorkbookName() & "." & UntabedSheetName
        DirectoryNameAppendNum(_LinkDirectory)

        SetCellValue(LinkDetailsSheetName, NewRecordRowIndex, LinkDirectoryPathColumn, _LinkDirectory)

        ' The last write time is stored as text in both the field and the sheet, so a later
        ' GetUCDBLinkRecord returns the same string.
        _LastModifiedDate = System.IO.File.GetLastWriteTime(UCDBFilePath)
        SetCellValue(LinkDetailsSheetName, NewRecordRowIndex, UCDBFileLastModifiedColumn, _LastModifiedDate.ToString)

        ' The directory exists before CallUCDBData runs with -links. Its path is passed with a
        ' trailing separator, and the text the call returns is shown in a message box.
        System.IO.Directory.CreateDirectory(_LinkDirectory)

        ' Calling the "links" utility
        MsgBox(MenuSupport.CallUCDBData(ucdbDataPath, _UCDBFilePath, _LinkDirectory & "\\", "-links"), MsgBoxStyle.Information, "UCDB Links Extraction")

    End Sub

    ''' <summary>
    ''' Shared, so it needs no looked-up instance. When ReportStatus is set, it tells the user
    ''' whether a record was found and removed.
    ''' </summary>
    Public Shared Sub RemoverUCDBLinkData(ByVal UntabedSheetName As String, Optional ByVal ReportStatus As Boolean = False)

        If Not SheetExists(LinkDetailsSheetName) Then
            Exit Sub
        End If

        Dim CurrCell_UntabedSheetName As String

        Dim CurrRow As Long
        Dim UCDBFilePath As String
        Dim FoundLinkRecord As Boolean

        CurrRow = 0

        FoundLinkRecord = False

        Do
            CurrRow = CurrRow + 1
            CurrCell_UntabedSheetName = GetCellValue(LinkDetailsSheetName, CurrRow, UntabedSheetNameColumn)

            If CurrCell_UntabedSheetName = UntabedSheetName Then
                FoundLinkRecord = True
                Exit Do
            End If
        Loop Until CurrCell_UntabedSheetName = Nothing

        If Not FoundLinkRecord Then
            If ReportStatus Then MsgBox("No link record found for the current testplan")
            Exit Sub
        End If

        UCDBFilePath = GetCellValue(LinkDetailsSheetName, CurrRow, UCDBFilePathColumn)

        ' The cache directory is deleted before the row is overwritten, because its path is read
        ' from that row.
        DeleteDirectoryRecursive(GetCellValue(LinkDetailsSheetName, CurrRow, LinkDirectoryPathColumn))

        Dim OverwriteFlag As Boolean
        ' Copies each later row up by one until the row below has an empty name, then blanks the
        ' current row. Example: with rows A, B and C and B removed, C is copied into row 2 and row
        ' 3 is blanked, so the table stays gap-free for the scans.
        Do
            CurrCell_UntabedSheetName = GetCellValue(LinkDetailsSheetName, CurrRow + 1, UntabedSheetNameColumn)

            If String.IsNullOrEmpty(CurrCell_UntabedSheetName) Then
                SetCellValue(LinkDetailsSheetName, CurrRow, UntabedSheetNameColumn, "")
                SetCellValue(LinkDetailsSheetName, CurrRow, UCDBFilePathColumn, "")
                SetCellValue(LinkDetailsSheetName, CurrRow, LinkDirectoryPathColumn, "")
                SetCellValue(LinkDetailsSheetName, CurrRow, UCDBFileLastModifiedColumn, "")
                OverwriteFlag = False
            Else
                SetCellValue(LinkDetailsSheetName, CurrRow, UntabedSheetNameColumn, CurrCell_UntabedSheetName)
                SetCellValue(LinkDetailsSheetName, CurrRow, UCDBFilePathColumn, GetCellValue(LinkDetailsSheetName, CurrRow + 1, UCDBFilePathColumn))
                SetCellValue(LinkDetailsSheetName, CurrRow, LinkDirectoryPathColumn, GetCellValue(LinkDetailsSheetName, CurrRow + 1, LinkDirectoryPathColumn))
                SetCellValue(LinkDetailsSheetName, CurrRow, UCDBFileLastModifiedColumn, GetCellValue(LinkDetailsSheetName, CurrRow + 1, UCDBFileLastModifiedColumn))
                OverwriteFlag = True
            End If

            CurrRow = CurrRow + 1

        Loop Until Not OverwriteFlag

        If ReportStatus Then MsgBox("Link to '" & UCDBFilePath & "' and cached files were removed successfully")

    End Sub

End Class
