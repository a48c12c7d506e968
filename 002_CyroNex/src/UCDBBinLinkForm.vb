' A dialog lists the files of a bin-link directory and streams the lines of the chosen file into a
' list, filtered by the search box, so selected values can be added as links to the active sheet.
' SetValues supplies the directory, fills the type list and selects its first entry, which sets
' _LinkFilePath. While the form is visible, a worker thread loops and marshals each pass to the
' form's thread. Each pass notices changes to _LinkFilePath or the search text and then does one
' small step: it reads one line or checks one list item. Hiding the form aborts the worker, and
' Activated closes the form when the active sheet belongs to another test plan.
Imports System.IO
Imports System.Threading

<System.Runtime.InteropServices.ComVisible(False)> Partial Public Class UCDBBinLinkForm

    ''' <summary>
    ''' _SheetName is the last sheet accepted by Activated, and _TPName is the test plan name of the
    ''' sheet given to SetValues; Activated compares later sheets against it.
    ''' </summary>
    Private _BinLinkDirPath, _UCDBFilePath, _SheetName, _TPName As String
    ''' <summary>
    ''' Written on the form's thread by the type selection. The worker opens a new reader once this
    ''' differs from the path it last loaded.
    ''' </summary>
    Private _LinkFilePath As String = Nothing
    ''' <summary>
    ''' Non-Nothing only while the form is visible, so a second show does not start a second worker.
    ''' </summary>
    Private _AddBinLinksThread As Thread = Nothing

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' The window is made before Show: Mono raises VisibleChanged while it makes the window on
        ' the first Show, before Invoke knows the form's thread, so the worker's first pass would
        ' run off it.
        CreateHandle()

    End Sub

    ''' <summary>
    ''' Turning the timer off and then on restarts its countdown. When it elapses, the label goes
    ''' back to the UCDB path. With StartTimer False, the message stays until the next call.
    ''' </summary>
    Private Sub UpdateStatusStripLabel(ByVal StatusString As String, Optional ByVal StartTimer As Boolean = True)
        StripStatusLabel.Text = StatusString
        StatusBarLabelTimer.Enabled = False
        If StartTimer Then StatusBarLabelTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Does nothing when no value is selected. Otherwise every selected value is sent as a "Bin"
    ''' link for the active sheet.
    ''' </summary>
    Private Sub AddBinLinkToCell()

        If Me.BinLinkValuesListBox.SelectedIndex = -1 Then Exit Sub

        Dim LinkValues() As String = Nothing
        Dim ListBoxObject As System.Windows.Forms.ListBox = BinLinkValuesListBox
        GUISupport.SelectedItemsToStrArray(ListBoxObject.SelectedItems, LinkValues)
        GUISupport.AddLinkToCell(ExcelObjectsHandlers.GetActiveSheetName(), LinkValues, "Bin")
        BinLinkValuesListBox.ClearSelected()

    End Sub

    Private Sub AddUCDBPathToStatusLabel()
        StripStatusLabel.Text = "UCDB File: " + _UCDBFilePath
    End Sub

    ''' <summary>
    ''' Leaves the type list empty, so SetValues must run again before the next show.
    ''' </summary>
    Private Sub ClearFormBoxes()
        BinTypeListBox.Items.Clear()
        ClearLinkValuesListBox()
    End Sub

    ''' <summary>
    ''' Lists one entry per file, with the extension removed. Selecting index 0 raises
    ''' SelectedIndexChanged, which sets _LinkFilePath for the worker. An empty directory leaves
    ''' nothing selected.
    ''' </summary>
    Private Sub FillFormBoxes()
        Dim fileName As String
        StripStatusLabel.Text = ""
        For Each fileName In System.IO.Directory.GetFiles(_BinLinkDirPath, "*")
            BinTypeListBox.Items.Add(System.IO.Path.GetFileNameWithoutExtension(fileName))
        Next fileName
        If BinTypeListBox.Items.Count > 0 Then BinTypeListBox.SelectedIndex = 0
    End Sub

    Private Sub ClearLinkValuesListBox()
        BinLinkValuesListBox.Items.Clear() 'Clear BinLink Values
        BinLinkValuesListBox.HorizontalExtent = 0 'Reset Scroll Bar
    End Sub

    ''' <summary>
    ''' The worker never leaves its loop on its own; it ends when Abort raises an exception, and the
    ''' Finally closes the reader. The lambda captures these locals, so they persist across passes:
    ''' FullFilePath holds the file that is loaded and StrSearchText holds the filter that is
    ''' applied. Invoke blocks until each pass finishes, so the form's thread handles input between
    ''' passes.
    ''' </summary>
    Private Sub RefreshBinLinksThread()
        Dim StrSearchText As String = Nothing
        Dim FullFilePath As String = Nothing
        Dim ItemCounter As Integer = 0
        Dim TheFileReader As StreamReader = Nothing
        Dim TheString As String = Nothing
        Dim iterateList As Boolean = False
        Dim searching As Boolean = False
        Try
            While True
                ' Each pass runs on the form's own thread, where its controls are read and changed.
                Invoke(New MethodInvoker(Sub()

                'Threads Operations
                If FullFilePath <> _LinkFilePath Then 'Update Links
                    ' A new file resets the list and starts reading from its top. If the file is
                    ' missing, FullFilePath stays unchanged, so this branch runs again on each
                    ' pass until an existing file is chosen.
                    ClearLinkValuesListBox()
                    If Not TheFileReader Is Nothing Then
                        TheFileReader.Close()
                        TheFileReader = Nothing
                    End If
                    If Not String.IsNullOrEmpty(_LinkFilePath) AndAlso System.IO.File.Exists(_LinkFilePath) Then
                        FullFilePath = _LinkFilePath
                        TheFileReader = New StreamReader(FullFilePath)
                        UpdateStatusStripLabel(Update_Links_in_Progress, False)
                        iterateList = False
                        searching = True
                    Else
                        UpdateStatusStripLabel(Cant_Find_Cache_File, False)
                    End If
                End If

                If StrSearchText <> SearchTextBox.Text Then 'Search In Links
                    ' A narrowed search (e.g. "ab" to "abc") only prunes the current items,
                    ' because they already match the shorter text; the reader also keeps its
                    ' place. Any other change (first search, "abc" to "ab", or a cleared box)
                    ' empties the list and rereads the file from the start.
                    If Not String.IsNullOrEmpty(StrSearchText) AndAlso SearchTextBox.Text.Contains(StrSearchText) Then
                        iterateList = True
                        ItemCounter = 0
                    Else
                        ClearLinkValuesListBox()
                        If Not TheFileReader Is Nothing Then
                            ' DiscardBufferedData is needed after moving the position; otherwise
                            ' the reader would return characters still buffered from the old
                            ' place.
                            TheFileReader.BaseStream.Position = 0
                            TheFileReader.DiscardBufferedData()
                        End If
                    End If
                    StrSearchText = SearchTextBox.Text
                    If String.IsNullOrEmpty(StrSearchText) Then
                        UpdateStatusStripLabel(Update_Links_in_Progress, False)
                    Else
                        UpdateStatusStripLabel(Search_In_Progress, False)
                    End If
                    ' Makes the end-of-file branch report the outcome once for this search.
                    searching = True
                End If

                ' Checks one item per pass, and file reading waits until pruning ends. After a
                ' removal, ItemCounter stays put because the next item moves into that index. E.g.
                ' ["a1","b2","a3"] with "a": keep a1, remove b2, keep a3, then stop at count 2.
                If iterateList Then 'Going Through Links Listbox items to remove unmetched items with search text
                    If ItemCounter < BinLinkValuesListBox.Items.Count Then
                        If Not BinLinkValuesListBox.Items.Item(ItemCounter).ToString.Contains(StrSearchText) Then
                            BinLinkValuesListBox.Items.RemoveAt(ItemCounter)
                        Else
                            ItemCounter += 1
                        End If
                    Else 'End of iterating Links Listbox items to remove unmetched items with search text
                        iterateList = False
                    End If

                ElseIf Not TheFileReader Is Nothing Then 'Parsing Link Files Lines and Adding Needed Items Into Listbox

                    ' After the end of the file, passes do nothing until the file or the search
                    ' changes. The searching flag limits the final status to a single update.
                    If TheFileReader.EndOfStream Then 'Link/Search Completed

                        If searching Then
                            If BinLinkValuesListBox.Items.Count > 0 Then
                                UpdateStatusStripLabel(Links_Updated, True)
                            Else
                                UpdateStatusStripLabel(No_Links_For_Selected_Type, True)
                            End If
                            searching = False
                        End If

                    Else
                        TheString = TheFileReader.ReadLine

                        ' Blank lines are skipped. A line is listed when there is no search text
                        ' or when it contains the text (case-sensitive), e.g. "BIN_12" for "12".
                        If Not String.IsNullOrEmpty(TheString) AndAlso (String.IsNullOrEmpty(StrSearchText) OrElse TheString.Contains(StrSearchText)) Then
                            BinLinkValuesListBox.Items.Add(TheString)
                        End If
                    End If
                End If
                End Sub))
            End While 'Thread Infinite Loop
        Finally
            If Not TheFileReader Is Nothing Then TheFileReader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' A sheet of the same test plan becomes the current sheet. Any other sheet closes the form,
    ''' which FormClosing turns into a hide first.
    ''' </summary>
    Private Sub UCDBBinLinkForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim SheetName As String = ExcelObjectsHandlers.GetActiveSheetName()
        If _SheetName = SheetName Then Exit Sub
        Dim TabData As TestplanSupport.TabDataT = TestplanSupport.GetTabDetails(SheetName)
        If _TPName = TabData.TPName Then
            _SheetName = SheetName
        Else
            Me.Close()
        End If
    End Sub

    Private Sub BinTypeListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BinTypeListBox.SelectedIndexChanged
        Try
            ' The path joins the directory and the listed name. The worker picks it up on its next
            ' pass.
            _LinkFilePath = _BinLinkDirPath & "\" & BinTypeListBox.SelectedItem.ToString
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.binlinking_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Private Sub DoneButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoneButton.Click
        Try
            ' Hiding raises VisibleChanged, which stops the worker before the type list is
            ' cleared.
            Me.Visible = False
            ClearFormBoxes()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.binlinking_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Try
            AddBinLinkToCell()
            BinLinkValuesListBox.ClearSelected()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.binlinking_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Private Sub StatusBarLabelTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles StatusBarLabelTimer.Elapsed
        Try
            AddUCDBPathToStatusLabel()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    ''' <summary>
    ''' Must run before the form is shown. It records the sheet and plan that Activated checks and
    ''' fills the type list.
    ''' </summary>
    Public Sub SetValues(ByVal SheetName As String, ByVal BinLinkDirPath As String, ByVal UCDBFilePath As String)
        _BinLinkDirPath = BinLinkDirPath
        _UCDBFilePath = UCDBFilePath
        _SheetName = SheetName
        _TPName = TestplanSupport.GetTabDetails(SheetName).TPName
        FillFormBoxes()
    End Sub

    Private Sub UCDBBinLinkForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            If Me.Visible Then
                If _AddBinLinksThread Is Nothing Then
                    ' IsBackground is set after Start, so a running worker does not keep the
                    ' process alive.
                    _AddBinLinksThread = New Thread(AddressOf RefreshBinLinksThread)
                    _AddBinLinksThread.Start()
                    _AddBinLinksThread.IsBackground = True
                End If
            Else
                If Not (_AddBinLinksThread Is Nothing) Then
                    ' The next worker starts with fresh locals, so it reloads the file from
                    ' scratch; resetting the search box keeps that reload unfiltered.
                    _AddBinLinksThread.Abort()
                    _AddBinLinksThread = Nothing
                    SearchTextBox.Text = ""
                    ClearLinkValuesListBox()
                End If
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Private Sub UCDBBinLinkForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = False
        ' Hiding first raises VisibleChanged, which aborts the worker before the close goes ahead.
        Me.Visible = False
    End Sub

End Class
