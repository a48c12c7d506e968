Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Enum
Imports System.String
Imports System.Windows.Forms
Imports Office = Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports Microsoft.Win32

Module GeneralSupportFunctions

    ' ======================================================================================================================
    '       DESCRIPTION 
    '           - Function to set selection variables.
    '
    '       INPUT 
    '           - TestplanInSheet: (Boolean) True if testplan is located in current selection, False o.w.
    '
    '=====================================================================================================================
    Private Sub SetSelectionVar(ByVal TestplanInSheet As Boolean)

        ' The -1 and Nothing values mark that there is no usable selection. SetButtonsEnableFalg
        ' reads these variables only in its TestplanInCurrentSheet branch, the same flag that is
        ' passed in here.
        If TestplanInSheet Then
            SelectedRow = ExcelObjectsHandlers.GetSelectedRow()
            SelectedColumn = ExcelObjectsHandlers.GetSelectedColumn()
            SelectedRows = ExcelObjectsHandlers.GetSelectedRows()
            SelectedColumns = ExcelObjectsHandlers.GetSelectedColumns()
        Else
            SelectedRow = -1
            SelectedColumn = -1
            SelectedRows = Nothing
            SelectedColumns = Nothing
        End If
    End Sub

    ' *=============================================================================
    ' * NAME: AddToLongDynamicArray 
    ' *=============================================================================
    '   Purpose:    - Resizes a dynamic array to hold a given input variable
    '
    '   Inputs:     - toAdd: variable to add to the test
    '               - DynamicArray(): dynamic array 
    '=============================================================================
    Public Sub AddToLongDynamicArray(ByVal toAdd As Long, ByRef DynamicArray As Long())
        Dim ArraySize As Integer
        ' Increase the number of points in the dynamic array
        ' UBound return -1 if the dynamic array is empty
        If DynamicArray Is Nothing Then
            ArraySize = 0
        Else
            ' UBound gives the last index. A 3-element array (UBound 2) gives ArraySize 3, grows
            ' to 4 elements, and takes the new value at index 3. Nothing needs its own branch
            ' because UBound throws on Nothing.
            ArraySize = UBound(DynamicArray) + 1
        End If
        ' ReDim Preserve allocates a new array and copies into it, so n appends copy about n²/2
        ' elements in total. ByRef hands the new array back to the caller.
        ReDim Preserve DynamicArray(ArraySize)
        DynamicArray(ArraySize) = toAdd
    End Sub

    ' *=============================================================================
    ' * NAME: AddToIntDynamicArray 
    ' *=============================================================================
    '   Purpose:    - Resizes a dynamic array to hold a given input variable
    '
    '   Inputs:     - toAdd: variable to add to the test
    '               - DynamicArray(): dynamic array 
    '=============================================================================
    Public Sub AddToIntDynamicArray(ByVal toAdd As Int32, ByRef DynamicArray As Int32())
        Dim ArraySize As Integer
        ' Increase the number of points in the dynamic array
        ' UBound return -1 if the dynamic array is empty
        If DynamicArray Is Nothing Then
            ArraySize = 0
        Else
            ' Same sizing rule as AddToLongDynamicArray.
            ArraySize = UBound(DynamicArray) + 1
        End If
        ReDim Preserve DynamicArray(ArraySize)
        DynamicArray(ArraySize) = toAdd
    End Sub

    ' *=============================================================================
    ' * NAME: AddToStrDynamicArray 
    ' *=============================================================================
    '   Purpose:    - Resizes a dynamic array to hold a given input variable
    '
    '   Inputs:     - toAdd: variable to add to the test
    '               - DynamicArray(): dynamic array 
    '=============================================================================
    Public Sub AddToStrDynamicArray(ByVal toAdd As String, ByRef DynamicArray As String())
        Dim ArraySize As Integer
        ' Increase the number of points in the dynamic array
        ' UBound return -1 if the dynamic array is empty
        If DynamicArray Is Nothing Then
            ArraySize = 0
        Else
            ' Same sizing rule as AddToLongDynamicArray.
            ArraySize = UBound(DynamicArray) + 1
        End If
        ReDim Preserve DynamicArray(ArraySize)
        DynamicArray(ArraySize) = toAdd
    End Sub

    ' ======================================================================================================================
    '       DESCRIPTION:
    '           - Return Environment variable value
    '
    '       INPUTS:
    '           - VarName: Variable Name
    '
    ' ======================================================================================================================
    Public Function GetEnvVariable(ByVal VarName As String) As String

        Try ' Try to extract the variable value if an exception is raised then the variable does not have a value
            ' An unset variable returns Nothing without throwing. The Catch covers a Nothing name
            ' or denied access, so callers get Nothing in all of these cases.
            GetEnvVariable = System.Environment.GetEnvironmentVariable(VarName)
        Catch ex As Exception
            GetEnvVariable = Nothing
        End Try

    End Function

    ' =======================================================================================================
    ' DESCRIPTION:
    '   - Setup Utilities functions / procedures
    ' ======================================================================================================

    ' ======================================================================================================
    '   DESCRIPTION:
    '       - Sets dalrefen ribbon buttons enable flags
    ' 
    '   INPUT:
    '       - DisableAll: If True all buttons will be disabled
    '       - WorkbookClosing: Flag used to enable/disable add-in buttons that should be 
    '         available if too workbooks are open one is getting closed and another can be 
    '         still active
    '
    ' ======================================================================================================
    Private Sub SetButtonsEnableFalg(ByVal DisableAll As Boolean, ByVal WorkbookClosing As Boolean)

        If DisableAll Then
            ButtonsEnableFalg = &H0 ' Dummy Entry so that the add-in buttons are set to enable = False
        ElseIf Not (ExcelObjectsHandlers.IsThereAWorkBook() = True) Or (WorkbookClosing = True And ExcelObjectsHandlers.GetWorkbookCount() = 1) Then ' No work book is open / Active window is not workbook
            ' &H603 is a subset of the &H1C07FF base, and &H100603 keeps the same bits, so these
            ' buttons stay on in every state except DisableAll.
            ButtonsEnableFalg = &H603 ' Dummy Entry that is only enabled if all sheets are opened (Run Simulation)
        Else
            ' This function is called whenever a button is clicked so that we can handle addin buttons visibility
            If TestplanInCurrentSheet = True Then
                ' Each later addend is a bit that is absent from this base and from the other
                ' addends, so + behaves as a bitwise OR here. With every branch taken the value is
                ' &H1C07FF + &HD800 + &H10000 + &H2000 + &H20000 = &H1FFFFF, which is bits 0 to
                ' 20. A new addend that overlaps a bit already set would carry into another bit
                ' instead.
                ButtonsEnableFalg = &H1C07FF ' Dummy Entry that is disabled only if no Bin or sheet is not selected
                ' Add Testplan Option
                If (SelectedRow = TPStartRow) Then
                    ButtonsEnableFalg = ButtonsEnableFalg + ButtonEnableMask.InsertSectionButton ' Add Section
                ElseIf (SelectedRow > TPStartRow And SelectedRow <= TPLastRow) Then
                    ' Validate / Validate Adjust / Add Row / Add Column / Multi Rows / Cols / Modify Col / Modify Col type
                    ButtonsEnableFalg = ButtonsEnableFalg + &HD800
                End If
                ' Valid Coverage Col Vars
                If (SelectedColumn >= TPStartColumn And SelectedColumn <= TPLastColumn) Then
                    ButtonsEnableFalg = ButtonsEnableFalg + ButtonEnableMask.InsertUserColumnButton      ' Modify Column Name/Type
                End If

                If SelectedRows IsNot Nothing Then ' Multiple Rows Selected
                    ButtonsEnableFalg = ButtonsEnableFalg + ButtonEnableMask.DeleteSectionButton      ' Move Row/Section Up / Down / Delete Rows or Sections (Enabled the same way)
                End If

                If SelectedColumns IsNot Nothing Then ' Multiple Columns Selected
                    ButtonsEnableFalg = ButtonsEnableFalg + ButtonEnableMask.DeleteUserColumnButton      ' Delete Column
                End If

            Else
                ButtonsEnableFalg = &H100603 ' Dummy Entry that is disabled only if no UCDB or Sheet is not selected
            End If
        End If

    End Sub

    ' ======================================================================================================
    '   DESCRIPTION:
    '       - Validates/Invalidates the ribbon group buttons
    '
    ' ======================================================================================================
    Public Sub UpdateAddInButtonsEnable(Optional ByVal DisableAll As Boolean = False, Optional ByVal WorkbookClosing As Boolean = False)

        ' The selection state must be refreshed before SetButtonsEnableFalg reads it. With
        ' DisableAll the old values are kept but never read, because that flag is tested first.
        If Not DisableAll Then
            TestplanInCurrentSheet = TestplanSupport.LocateTestPlan(ExcelObjectsHandlers.GetActiveSheetName(), False)
            SetSelectionVar(TestplanInCurrentSheet)
        End If

        SetButtonsEnableFalg(DisableAll, WorkbookClosing)

        ' Invalidate makes the ribbon query its control callbacks again, which is how new flag
        ' values reach the ribbon buttons. Without a ribbon, the command bar and the menu are
        ' updated directly.
        If ExcelVersion >= 12.0 And Not ExcelRibbon Is Nothing Then
            ExcelRibbon.Invalidate()
        Else
            DalrefenCommandBar.UpdateDalrefenEditorButtonsEnable()
            DalrefenMenu.UpdateDalrefenMenuButtonsEnable()
        End If

    End Sub

    ' ======================================================================================================
    '   DESCRIPTION:
    '       - Sets the enabled value of a command bar button
    '
    ' ======================================================================================================
    Public Sub SetCommandBarButtonEnabledValue(ByRef CommandBarButton As Office.CommandBarButton, ByVal EnabledValue As Boolean)
        Try
            ' A Nothing button is skipped, and errors from setting Enabled are ignored rather than
            ' passed to the caller.
            If CommandBarButton IsNot Nothing Then
                CommandBarButton.Enabled = EnabledValue
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' ======================================================================================================
    '   DESCRIPTION:
    '       - Shows an open file dialog and returns the selected file (Nothing if cancelled)
    '
    ' ======================================================================================================
    Public Function OpenFile(ByVal FileFilter As String) As String
        Dim FileDialog As New OpenFileDialog()
        ' Filter must be "Description|Pattern" pairs joined by "|". A malformed string makes this
        ' setter throw ArgumentException.
        FileDialog.Filter = FileFilter
        ' Any result other than Cancel returns FileName.
        If FileDialog.ShowDialog() = DialogResult.Cancel Then
            Return Nothing
        End If
        Return FileDialog.FileName
    End Function

    ' ======================================================================================================
    '   DESCRIPTION:
    '       - Shows a save file dialog and returns the selected file (Nothing if cancelled)
    '
    ' ======================================================================================================
    Public Function SaveFile(ByVal FileFilter As String, Optional ByRef FilterIndex As Integer = 1) As String
        Dim FileDialog As New SaveFileDialog()
        FileDialog.Filter = FileFilter
        ' FilterIndex is 1-based. Zero or a negative value keeps the dialog's default of 1.
        If FilterIndex > 0 Then
            FileDialog.FilterIndex = FilterIndex
        End If
        If FileDialog.ShowDialog() = DialogResult.Cancel Then
            Return Nothing
        End If
        ' The chosen filter is written back to the caller only when the dialog is not cancelled.
        FilterIndex = FileDialog.FilterIndex
        Return FileDialog.FileName
    End Function
End Module
