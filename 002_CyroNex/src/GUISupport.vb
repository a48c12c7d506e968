' Supports the add-in's Windows Forms side of an Excel test plan: modal dialogs that return a
' user-entered name or color, a unique sheet name generator, a conversion from an Excel color
' number, and the routine that appends chosen links to a test plan row. AddLinkToCell does most of
' the work. It finds the Link and Type header columns on row TPStartRow and checks that the
' selection is one cell in the Link column below that header and not past TPLastRow. It then
' appends the links and matching type entries as line-feed-separated text, writes both cells,
' widens the columns and moves the selection down.
Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.Drawing

Module GUISupport
    Public Const Update_Links_in_Progress As String = "Updating links in progress ..."
    Public Const Cant_Find_Cache_File As String = "Couldn't find cache link files. Try to remove coverage link and relink your testplan."
    Public Const Search_In_Progress As String = "Searching in progress ..."
    Public Const Links_Updated As String = "Links Updated."
    Public Const No_Links_For_Selected_Type As String = "No Links Available for selected Type."

    ''' <summary>
    ''' The dialog is shown modally, so NewColumnName is read only after the form closes; what comes
    ''' back on cancel is whatever the form leaves in that property.
    ''' </summary>
    Public Function NewColumnNameFunction() As String
        Dim NewColumnForm As New NewColumnNameForm()

        NewColumnForm.ShowDialog()
        Return NewColumnForm.NewColumnName
    End Function

    Public Function NewTabNameFunction() As String
        Dim NewTabForm As New NewTabForm()

        NewTabForm.ShowDialog()
        Return NewTabForm.NewTabName
    End Function

    ''' <summary>
    ''' DefaultColor both seeds the dialog and is the result unless the user confirms with OK; it is
    ''' not modified despite being ByRef.
    ''' </summary>
    Public Function SelectColor(ByRef DefaultColor As Color) As Color
        Dim ColorDialog As New ColorDialog
        Dim OutputColor As Color

        ColorDialog.Color = DefaultColor
        OutputColor = DefaultColor
        If (ColorDialog.ShowDialog = DialogResult.OK) Then
            OutputColor = ColorDialog.Color
        End If

        SelectColor = OutputColor
    End Function

    ''' <summary>
    ''' Tries "Testplan", then "Testplan1", "Testplan2" and so on until SheetExists is false; with
    ''' no workbook open the bare prefix is returned unchecked.
    ''' </summary>
    Public Function NewTPName() As String
        Const TPPrefix As String = "Testplan"
        Dim TPIndex As Integer
        Dim NewTPNameStr As String

        NewTPNameStr = TPPrefix
        TPIndex = 0

        'Find unique name
        If IsThereAWorkBook() Then
            Do While (SheetExists(NewTPNameStr))
                TPIndex += 1
                NewTPNameStr = TPPrefix & CStr(TPIndex)
            Loop
        End If

        NewTPName = NewTPNameStr
    End Function

    ''' <summary>
    ''' Excel packs colors as R + G*256 + B*65536, e.g. 33023 gives R = 33023 Mod 256 = 255, then
    ''' 128 Mod 256 = 128 for G and 0 for B.
    ''' </summary>
    Public Function ExcelColor2DrawingColor(ByVal ExcelColor As Double) As Color
        Dim R As Integer
        Dim G As Integer
        Dim B As Integer

        R = CInt(ExcelColor Mod 256)

        ExcelColor = ExcelColor \ 256
        G = CInt(ExcelColor Mod 256)

        ExcelColor = ExcelColor \ 256
        B = CInt(ExcelColor Mod 256)

        Return Color.FromArgb(R, G, B)
    End Function

    ''' <summary>
    ''' Each selected item's text is handed to AddToStrDynamicArray in selection order.
    ''' </summary>
    Public Sub SelectedItemsToStrArray(ByRef SelectedItems As System.Windows.Forms.ListBox.SelectedObjectCollection, ByRef StrArray As String())
        Dim Index As Integer

        For Index = 0 To SelectedItems.Count - 1
            AddToStrDynamicArray(SelectedItems(Index).ToString, StrArray)
        Next Index
    End Sub

    ''' <summary>
    ''' Both cells hold parallel line-feed-separated lists, one line per link, unless a single type
    ''' covers every link in the row.
    ''' </summary>
    Public Sub AddLinkToCell(ByVal SheetName As String, ByVal SelectedLinks As String(), ByVal SelectedType As String)
        Dim LinkColumnNumber As Integer
        Dim MaxLinkNameLength As Integer = 0
        Dim TypeColumnNumber As Integer
        Dim MaxTypeLength As Integer = 0
        Dim TypeTmpStr As String
        Dim NextRowNumber As Long
        Dim RowTypeParts As Integer
        Dim RowLinkParts As Integer
        Dim ColumnNumber As Integer
        Dim RowNumberLong As Long
        Dim LinkName As String
        Dim SelectedCellRange As Range
        Dim RowType As String
        Dim TmpIndex As Integer
        Dim FirstType As Boolean = False

        Try
            ' Every early Exit Sub still runs the Finally block, so screen updating is always
            ' restored.
            SetExcelScreenUpdating(False)

            LinkColumnNumber = FindColumnNumber(SheetName, "Link", TPStartRow)

            If (LinkColumnNumber < 0) Then
                MsgBox(GetErrorMsg(ErrorMsgEnum.link_column_not_found), vbInformation, GetErrorTitle(ErrorMsgTitleEnum.Add_Link_Failed))
                Exit Sub
            End If

            TypeColumnNumber = FindColumnNumber(SheetName, "Type", TPStartRow)

            If (TypeColumnNumber < 0) Then
                MsgBox(GetErrorMsg(ErrorMsgEnum.type_column_not_found), vbInformation, GetErrorTitle(ErrorMsgTitleEnum.Add_Link_Failed))
                Exit Sub
            End If

            ColumnNumber = -1
            RowNumberLong = -1

            SelectedCellRange = GetSelection()
            ' Any multi-area or multi-cell selection leaves row and column at -1, which the next
            ' check rejects.
            If (SelectedCellRange.Areas.Count = 1 And SelectedCellRange.Rows.Count = 1 And SelectedCellRange.Columns.Count = 1) Then
                RowNumberLong = SelectedCellRange.Row
                ColumnNumber = SelectedCellRange.Column
            End If

            If ((RowNumberLong = -1) Or (ColumnNumber = -1)) Then
                MsgBox(GetErrorMsg(ErrorMsgEnum.check_selection) & vbNewLine & GetErrorMsg(ErrorMsgEnum.only_single_cell_selection_allowed), vbInformation, GetErrorTitle(ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If

            If ((RowNumberLong < TPStartRow) Or (RowNumberLong > TPLastRow)) Then
                MsgBox(GetErrorMsg(ErrorMsgEnum.check_selection) & vbNewLine & GetErrorMsg(ErrorMsgEnum.row_selection_out_of_test_plan_range), vbInformation, GetErrorTitle(ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If

            ' TPStartRow is the header row that FindColumnNumber searched, so it can't receive
            ' links.
            If (RowNumberLong = TPStartRow) Then
                MsgBox(GetErrorMsg(ErrorMsgEnum.check_selection) & vbNewLine & GetErrorMsg(ErrorMsgEnum.title_row_selection_not_allowed), vbInformation, GetErrorTitle(ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If

            If ColumnNumber <> LinkColumnNumber Then
                MsgBox(GetErrorMsg(ErrorMsgEnum.check_selection) & vbNewLine & GetErrorMsg(ErrorMsgEnum.link_column_not_selected), vbInformation, GetErrorTitle(ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If

            LinkName = GetCellValue(SheetName, RowNumberLong, LinkColumnNumber)
            RowType = GetCellValue(SheetName, RowNumberLong, TypeColumnNumber)

            ' An empty Link cell means a fresh row, so any old Type text is replaced by the single
            ' selected type.
            If String.IsNullOrEmpty(LinkName) Then
                FirstType = True
                RowType = SelectedType
            Else
                RowTypeParts = CountCharacter(RowType, ControlChars.Lf) + 1
                ' A single type equal to the selected one stays as one shared entry, and no type
                ' lines are added per link.
                If RowTypeParts = 1 And SelectedType = RowType Then
                    FirstType = True
                Else
                    FirstType = False
                    ' A single differing type is repeated once per existing link so lines stay
                    ' aligned; e.g. links "a\nb" with type "X", adding one "Y" link, gives
                    ' "X\nX\nY".
                    If (RowTypeParts = 1) Then
                        RowLinkParts = CountCharacter(LinkName, ControlChars.Lf) + 1
                        TypeTmpStr = RowType
                        For TmpIndex = 2 To RowLinkParts
                            RowType = RowType & ControlChars.Lf & TypeTmpStr
                        Next TmpIndex
                    End If
                End If
            End If

            For Each NewLink As String In SelectedLinks
                ' Blank entries are skipped, so they add neither a link line nor a type line.
                If NewLink = vbNullString Then
                    Continue For
                End If

                ' Widths come from the longest new link and type plus one; existing cell text is
                ' not measured.
                If (MaxLinkNameLength < (NewLink.Length + 1)) Then
                    MaxLinkNameLength = NewLink.Length + 1
                End If

                If (MaxTypeLength < (SelectedType.Length + 1)) Then
                    MaxTypeLength = SelectedType.Length + 1
                End If

                If (Not FirstType) Then
                    RowType = RowType & ControlChars.Lf & SelectedType
                End If

                If (String.IsNullOrEmpty(LinkName)) Then
                    LinkName = NewLink
                Else
                    LinkName = LinkName & ControlChars.Lf & NewLink
                End If

                ' 32767 characters is Excel's per-cell limit; the check aborts before either cell
                ' is written, so the row is left untouched.
                If LinkName.Length > 32767 Then
                    MsgBox(GetErrorMsg(ErrorMsgEnum.cell_value_text_exceeds_excel_limit), vbInformation, GetErrorTitle(ErrorMsgTitleEnum.Add_Link_Failed))
                    Exit Sub
                End If
            Next

            SetCellValue(SheetName, RowNumberLong, LinkColumnNumber, LinkName)
            SetCellValue(SheetName, RowNumberLong, TypeColumnNumber, RowType)

            SetColumnWidth(LinkColumnNumber, MaxLinkNameLength, True)
            SetColumnWidth(TypeColumnNumber, MaxTypeLength, True)

            'Select Next Cell
            If ((RowNumberLong <> TPLastRow)) Then
                NextRowNumber = RowNumberLong + 1
                Do While (GetCellValue(SheetName, NextRowNumber, TPStartColumn) = CommentChar)
                    NextRowNumber = NextRowNumber + 1
                Loop
                SelectCell(SheetName, NextRowNumber, LinkColumnNumber)
            End If
        Finally
            SetExcelScreenUpdating(True)
        End Try
    End Sub

End Module
