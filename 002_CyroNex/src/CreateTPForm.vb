Imports System.Drawing

''' <summary>
''' Keeps this form out of the add-in's COM exposure.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class CreateTPForm

    'variables to store user selected options
    Private _ColumnsNames() As String
    Private _TestPlanSheetName As String
    Private _OkPressed As Boolean
    Private _ColorOne, _ColorTwo As Color

    Public Sub New()
        InitializeComponent()
    End Sub

    'Option Intializations if Dialog closed w/o ok press
    Private Sub CreateTPForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' These defaults stay in the fields if the form closes without Ok, but the properties
            ' hide them while _OkPressed is False.
            _ColumnsNames = Nothing
            _TestPlanSheetName = GUISupport.NewTPName()
            _ColorOne = AddInGlobalVariables.ColorOneDefault
            _ColorTwo = AddInGlobalVariables.ColorTwoDefault
            _OkPressed = False

            TPNameTextBox.Text = _TestPlanSheetName
            CreateTP_TPColumnListBoxFill(Me)          'list of columns in TP
            CreateTP_ExColumnNamesListBoxFill(Me)     'list of columns NOT in TP
            ColorOneTextBox.BackColor = AddInGlobalVariables.ColorOneDefault
            ColorTwoTextBox.BackColor = AddInGlobalVariables.ColorTwoDefault

            ErrorLabel.Text = ""
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    ' when keys are pressed in a color textbox
    Private Sub ColorOneTextBox_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ColorOneTextBox.KeyPress
        Try
            ' The box is ReadOnly, so the key changes nothing. This only tells the user to use the
            ' colour button.
            ReportError(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.enter_text_into_color_box))
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub
    ' when keys are pressed in a color textbox
    Private Sub ColorTwoTextBox_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ColorTwoTextBox.KeyPress
        Try
            ReportError(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.enter_text_into_color_box))
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    ' color one button click
    Private Sub ColorOneButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorOneButton.Click
        Try
            ColorOneTextBox.BackColor = GUISupport.SelectColor(ColorOneTextBox.BackColor)
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    ' color two button click
    Private Sub ColorTwoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorTwoButton.Click
        Try
            ColorTwoTextBox.BackColor = GUISupport.SelectColor(ColorTwoTextBox.BackColor)
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    'Button should move item(s) from col names not in Test Plan to col names in Test Plan's list
    Private Sub AddColumnButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddColumnButton.Click
        Try
            AdjustLists(TPColumnsListBox, ExColumnsListBox)
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    'Button should move item(s) from col names in test plan to col names not in Test Plan's list
    Private Sub RemoveColumnButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveColumnButton.Click
        Try
            ' StartIndex 2 leaves Section at 0 and Title at 1 out of the scan, so they can never
            ' leave the testplan list.
            AdjustLists(ExColumnsListBox, TPColumnsListBox, 2) 'dont allow title/section col's to be moved
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    Private Sub UpColumnOrderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpColumnOrderButton.Click
        Try
            If TPColumnsListBox.SelectedItems Is Nothing Then
                ReportError(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.no_item_selected_list_box))
                Exit Sub
            End If
            ' Indexes 0 and 1 are Section and Title. The fill order puts them first and every
            ' other move keeps them there.
            If TPColumnsListBox.GetSelected(0) Or TPColumnsListBox.GetSelected(1) = True Then
                ReportError(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.can_not_move_title_section_up_down))
                Exit Sub
            End If
            ' Moving index 2 up would put it at index 1 and push Title out of its fixed place.
            If TPColumnsListBox.GetSelected(2) = True Then
                ReportError(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.can_not_replace_section_column))
                Exit Sub
            End If
            UpdateColumnsOrder(TPColumnsListBox, -1)
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    Private Sub DownColumnOrderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownColumnOrderButton.Click
        Try
            If TPColumnsListBox.SelectedItems Is Nothing Then
                ReportError(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.no_item_selected_list_box))
                Exit Sub
            End If
            ' The last item has no place below it to move to.
            If TPColumnsListBox.GetSelected(TPColumnsListBox.Items.Count - 1) Then
                ReportError(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.can_not_move_last_list_element_down))
                Exit Sub
            End If
            If TPColumnsListBox.GetSelected(0) Or TPColumnsListBox.GetSelected(1) = True Then
                ReportError(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.can_not_move_title_section_up_down))
                Exit Sub
            End If
            UpdateColumnsOrder(TPColumnsListBox, 1)
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    'Creates a new column for the test plan
    Private Sub CreateNewColumnButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewColumnButton.Click
        Try
            Dim Index As Integer
            Dim NewColName As String

            ' Clearing first leaves only the new or found column selected, including after the
            ' jump to SelectItem.
            TPColumnsListBox.ClearSelected()
            NewColName = GUISupport.NewColumnNameFunction() 'get input from user
            If String.IsNullOrEmpty(NewColName) Then Exit Sub 'check that they didnt hit/cancel

            ' check if new name is in either list
            ' if it is in the TP's list select it
            If NewColName <> "-" Then                                                   ' do not check for Column "-", that is a legal column value
                ' "-" skips this check so several "-" columns can exist. Any other existing name
                ' is only reselected, never added twice.
                Index = InList(TPColumnsListBox, NewColName)                            ' check if its already in our polist
                If Index <> -1 Then                                                     ' if it is select it
                    GoTo SelectItem
                End If
            End If

            ' move the column name to the TP names
            Index = InList(ExColumnsListBox, NewColName)
            If Index <> -1 Then
                ExColumnsListBox.Items.RemoveAt(Index)
            End If
            TPColumnsListBox.Items.Add(NewColName)
            Index = TPColumnsListBox.Items.Count - 1

SelectItem:
            TPColumnsListBox.SetSelected(Index, True)  'select the item
            TPColumnsListBox.SelectedIndex = Index
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    ' close the form without keeping the options
    Private Sub CancelTPButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelOpButton.Click
        Try
            Me.Close()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    'Ok button is clicked so copy info to private variables for retrieval by AddIn
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Try
            ' weed out invalid inputs
            If TPNameTextBox.Text = "" Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.invalid_test_plan_name), MsgBoxStyle.Critical, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Value))
                Exit Sub
            End If

            ' The array follows the list's top-to-bottom order, so Section and Title are always
            ' entries 0 and 1.
            ReDim _ColumnsNames(TPColumnsListBox.Items.Count - 1)
            For index = 0 To TPColumnsListBox.Items.Count - 1
                _ColumnsNames(index) = TPColumnsListBox.Items.Item(index).ToString
            Next

            _TestPlanSheetName = TPNameTextBox.Text
            ' Until Ok, the chosen colours are held only in the colour boxes' BackColor.
            _ColorOne = ColorOneTextBox.BackColor
            _ColorTwo = ColorTwoTextBox.BackColor
            _OkPressed = True
            Me.Close()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    'Error label functions. Sets the label on the form and a timer to erase it after set time
    Private Sub ReportError(ByVal ErrorMsg As String)
        ' ErrorLabelTimer clears the message after its 20000 ms interval.
        ErrorLabel.Text = ErrorMsg
        Me.ErrorLabelTimer.Start()
    End Sub
    Private Sub ErrorLabelTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles ErrorLabelTimer.Elapsed
        Try
            ' The timer repeats by default, so it is stopped here to clear the label once.
            ' SynchronizingObject = Me runs this handler on the form's thread, so ErrorLabel can
            ' be changed here.
            ErrorLabelTimer.Stop()
            ErrorLabel.Text = ""
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    ' on a selection, update which buttons are visible 
    Private Sub TPColumnsListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPColumnsListBox.SelectedIndexChanged
        Try
            If TPColumnsListBox.SelectedIndex = -1 Then
                UpdateTPColumnsButtons(False)
            Else
                ' Selecting on this side clears the other list, so Add and Remove always act on
                ' one list only. ClearSelected raises the other list's handler, which turns its
                ' buttons off.
                ExColumnsListBox.ClearSelected()
                UpdateExColumnsButtons(False)
                AddColumnButton.Enabled = False

                ' if it's a section or title column, disable controls
                Dim NoEnableBufButtons As Boolean = False
                If TPColumnsListBox.GetSelected(0) = True Or TPColumnsListBox.GetSelected(1) = True Then
                    NoEnableBufButtons = True
                End If
                ' The remove and order buttons are enabled only when neither Section nor Title is
                ' selected.
                UpdateTPColumnsButtons(NoEnableBufButtons = False)
                ' Count > 2 guards GetSelected(2), which would throw on a two-item list.
                If TPColumnsListBox.Items.Count > 2 AndAlso TPColumnsListBox.GetSelected(2) Then
                    UpColumnOrderButton.Enabled = False
                End If
                If TPColumnsListBox.GetSelected(TPColumnsListBox.Items.Count - 1) Then
                    DownColumnOrderButton.Enabled = False
                End If

                If NoEnableBufButtons Then
                    ErrorLabel.Text = "Section and Title Columns can't be removed or re-ordered."
                Else
                    ErrorLabel.Text = ""
                End If
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    ' on a selection, update which buttons are visible
    Private Sub ExColumnsListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExColumnsListBox.SelectedIndexChanged
        Try
            If ExColumnsListBox.SelectedIndex = -1 Then
                UpdateExColumnsButtons(False)
                Exit Sub
            Else
                UpdateExColumnsButtons(True)
                TPColumnsListBox.ClearSelected()
                UpdateTPColumnsButtons(False)
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.create_TP_Dialog_exception))
        End Try
    End Sub

    ' when the user enters the name of a testplan, check its length
    Private Sub TPNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPNameTextBox.TextChanged
        ' This also runs when Load sets the name. A valid name clears whatever message the label
        ' holds.
        If TPNameTextBox.Text().Length() > AddInGlobalVariables.MaximumSheetNameLen Then
            ReportError(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.testplan_name_exceeds_MximumSheetNameLen_characters))
            OkButton.Enabled = False
        Else
            OkButton.Enabled = True
            ErrorLabel.Text = ""
        End If
    End Sub

    ' Public functions for other modules to access
    Public ReadOnly Property ColumnsNames() As String()
        Get
            ' Callers should check OkPressed first. Without Ok every property returns Nothing,
            ' even though Load set defaults.
            If _OkPressed Then
                Return _ColumnsNames
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Nothing for a Color structure gives its default value, not a null reference.
    ''' </summary>
    Public ReadOnly Property ColorOne() As Color
        Get
            If _OkPressed Then
                Return _ColorOne
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property ColorTwo() As Color
        Get
            If _OkPressed Then
                Return _ColorTwo
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property TestPlanSheetName() As String
        Get
            If _OkPressed Then
                Return _TestPlanSheetName
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property OkPressed() As Boolean
        Get
            Return _OkPressed
        End Get
    End Property

    ' Helper Functions for the form

    'Moves items from one Select List to the other and updates buttons avaiable 
    Private Sub AdjustLists(ByRef AddToList As ListBox, ByRef RemoveFromList As ListBox, Optional ByVal StartIndex As Integer = 0)
        Dim Index As Integer
        Dim Selections As Integer
        Dim LastIndex As Integer
        LastIndex = RemoveFromList.Items.Count - 1
        Index = StartIndex
        Selections = 0
        ' Walks from StartIndex. Removing an item slides the next one into the same Index, so
        ' Index only advances past unselected items and LastIndex shrinks instead. Example:
        ' A,B,C,D with B and C selected: B is removed at 1, C slides to 1 and is removed, D is
        ' checked at 1 and the loop ends with Selections = 2.
        While Index <= LastIndex
            If RemoveFromList.GetSelected(Index) Then
                ' "-" entries are removed from the source list but never added to the other list,
                ' so they are dropped rather than moved.
                If RemoveFromList.Items.Item(Index).ToString <> "-" Then
                    AddToList.Items.Add(RemoveFromList.Items.Item(Index).ToString)
                    Selections = Selections + 1
                End If
                RemoveFromList.Items.RemoveAt(Index)
                LastIndex = LastIndex - 1
            Else
                Index = Index + 1
            End If
        End While
        ' The added entries sit at the end of AddToList, so the last Selections items are
        ' reselected. Dropped "-" entries are not counted.
        For Index = 1 To Selections
            AddToList.SetSelected((AddToList.Items.Count - Index), True)
        Next
    End Sub

    ' These are simple handlers for turning the buttons on and off
    Private Sub UpdateTPColumnsButtons(ByVal Enabled As Boolean)
        RemoveColumnButton.Enabled = Enabled
        UpColumnOrderButton.Enabled = Enabled
        DownColumnOrderButton.Enabled = Enabled
    End Sub
    Private Sub UpdateExColumnsButtons(ByVal Enabled As Boolean)
        AddColumnButton.Enabled = Enabled
    End Sub

    ' Simple Helper function to check if item is in the listbox, returns -1 if not. index if it is
    Private Function InList(ByRef SearchList As ListBox, ByVal Item As String) As Integer
        Dim Index As Integer
        For Index = 0 To SearchList.Items.Count - 1
            If SearchList.Items.Item(Index).ToString = Item Then
                Return Index
            End If
        Next
        Return -1
    End Function

    'Columns Order buttons functions (moves an item from CurrentIndex to TargetIndex
    Private Sub MoveItemInList(ByRef List As ListBox, ByVal CurrentIndex As Integer, ByVal TargetIndex As Integer)
        Dim CurrentValue As String
        CurrentValue = List.Items.Item(CurrentIndex).ToString
        ' TargetIndex counts positions after the removal, so a step of one swaps the item with its
        ' neighbour. Removing the item drops its selection, which is why it is selected again.
        List.Items.RemoveAt(CurrentIndex)           ' remove from current location
        List.Items.Insert(TargetIndex, CurrentValue) ' insert in the new location
        List.SetSelected(TargetIndex, True)
    End Sub

    ''' <summary>
    ''' This fill order puts Section at 0 and Title at 1, and the index checks in the Up, Down and
    ''' selection handlers depend on it.
    ''' </summary>
    Private Sub CreateTP_TPColumnListBoxFill(ByRef CreateTPFormInst As CreateTPForm)
        ' Clear the possibly existing columsn, these would be from a old inst
        CreateTPFormInst.TPColumnsListBox.Items.Clear()
        With CreateTPFormInst.TPColumnsListBox
            .Items.Add("Section")             'First column is unique to each test plan, the section of the test plan, we need to ensure its first in the column's list 
            .Items.Add("Title")             'next element is unique to each test plan, the title of the item tested, we need to ensure its second in the columns list
            .Items.Add("Description")             'Add other "special" element's
            .Items.Add("Link")
            .Items.Add("Type")
            .Items.Add("Weight")
            .Items.Add("Goal")
        End With
    End Sub
    ''' <summary>
    ''' These columns start excluded. Any of them can be moved into the testplan list and back.
    ''' </summary>
    Private Sub CreateTP_ExColumnNamesListBoxFill(ByRef CreateTPFormInst As CreateTPForm)
        CreateTPFormInst.ExColumnsListBox.Items.Clear()
        With CreateTPFormInst.ExColumnsListBox
            .Items.Add("Path")
            .Items.Add("Engineer")                              'list of columns that the test plan could track, but aren't included yet
            .Items.Add("Method")
            .Items.Add("Priority")
            .Items.Add("AtLeast")
            .Items.Add("Unimplemented")
            .Items.Add("LinkWeight")
            .Items.Add("LinkExclusion")
            .Items.Add("LinkExclusionComment")
            .Items.Add("Coverage")
            .Items.Add("Objects")
        End With
    End Sub

    ' moves the item up/down in the list
    ' Increment will be > 0 for down movements, < 0 for up movement
    Private Sub UpdateColumnsOrder(ByRef List As ListBox, ByVal Increment As Integer)
        Dim CurrentIndex As Integer ' the absolute current indexes
        Dim Index As Integer        ' index through the movearry
        ' Up moves go forward and down moves go backward, so each move only shifts positions
        ' already handled. Example: with 3 and 4 selected, moving up sends 3 to 2, and 4 is still
        ' at 4 and goes to 3. A list box may drop the selection of later items when one is
        ' removed, so the positions are taken before the moves and selected again after them.
        Dim SelectedPositions(List.SelectedIndices.Count - 1) As Integer
        List.SelectedIndices.CopyTo(SelectedPositions, 0)
        If Increment < 0 Then       ' move up list go through forward
            For Index = 0 To UBound(SelectedPositions)
                CurrentIndex = SelectedPositions(Index)
                MoveItemInList(List, CurrentIndex, CurrentIndex + Increment)
            Next
        ElseIf Increment > 0 Then ' move down go through list backwards
            For Index = UBound(SelectedPositions) To 0 Step -1
                CurrentIndex = SelectedPositions(Index)
                MoveItemInList(List, CurrentIndex, CurrentIndex + Increment)
            Next
        End If
        For Each CurrentIndex In SelectedPositions
            List.SetSelected(CurrentIndex + Increment, True)
        Next
    End Sub
End Class
