' Runs a link-picking dialog that lists coverage scope names from per-type link cache files, lets
' the user filter them and writes the chosen links, or an XML test plan reference, into the active
' sheet's test plan. A background thread starts in Load and loops forever, marshalling each pass
' onto the form's thread with Invoke. Each pass compares the state it captured earlier with the
' current LinkFilePath, search text and full path check box. It then reads one line of the cache
' file or removes one filtered item per pass. Activated reloads the UCDB link record when the
' active sheet changes. ShowBins drives an external parser process through its standard input and
' hands the extracted bin folder to a second dialog.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO

Imports System.Threading
Imports System.Collections.Generic
Imports System.ComponentModel

Imports Microsoft.Office.Interop.Excel

<System.Runtime.InteropServices.ComVisible(False)> _
Partial Friend Class UCDBLinkForm
	
	Inherits CustomizedForm
	
	''' <summary>
	''' Parser process kept alive between Show Bins clicks; commands are written to its redirected
	''' standard input, one per line.
	''' </summary>
	Private WithEvents BinProcess As Diagnostics.Process = Nothing
	''' <summary>
	''' Name of the sheet last handled; Activated compares it with the active sheet to decide
	''' whether to reload the link data.
	''' </summary>
	Private SheetName As String = Nothing
	Private LinkFilePath As String = Nothing
	Private TabNumber As Integer
	Private UCDBLinkData As New UCDBLinkRecord 'Handles synch between coverage links and the ucdb file
	Private BinDialog As UCDBBinLinkForm = Nothing
	Private AddLinksThread As System.Threading.Thread = Nothing
	
	''' <summary>
	''' Shared by every instance of this form, so a tab whose out-of-date links the user chose to
	''' keep is not asked about again while the process lives.
	''' </summary>
	Private Shared OutOfDateUntabedSheetNames() As String = Nothing
	
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' The window is made before Show: Mono raises Load while it makes the window on the first
		' Show, before Invoke knows the form's thread, so the worker's first pass would run off it.
		CreateHandle()
	End Sub
	
	''' <summary>
	''' The cache file is named after the coverage type, for example LinkDirectory "D:\cache" with
	''' "CoverGroup" selected gives "D:\cache\CoverGroup". The worker sees the new path on its next
	''' pass. This needs a selected coverage type, or SelectedItem is Nothing.
	''' </summary>
	Private Sub UpdateLinkFilePath()
		If String.IsNullOrEmpty(UCDBLinkData.LinkDirectory) Then
			LinkFilePath = Nothing
		Else
			LinkFilePath = UCDBLinkData.LinkDirectory & "\" & CoverageTypeListBox.SelectedItem.ToString
		End If
		
	End Sub
	Private Sub UpdateShowBinsEnable()
		' Show Bins needs an existing UCDB file, a selected link and a selected type other than
		' CoverageTypes(11). Any type other than CoverageTypes(7) also needs the full path check
		' box ticked, because those bins are looked up by full path.
		If Not String.IsNullOrEmpty(UCDBLinkData.UCDBFilePath) AndAlso IO.File.Exists(UCDBLinkData.UCDBFilePath) AndAlso LinkValuesListBox.SelectedIndex <> -1 AndAlso CoverageTypeListBox.SelectedIndex <> -1 AndAlso CoverageTypeListBox.SelectedItem.ToString <> CoverageTypes(11) AndAlso (CoverageTypeListBox.SelectedItem.ToString = CoverageTypes(7) OrElse FullPathCheckBox.Checked) Then
			ShowBinsButton.Enabled = True
		Else
			ShowBinsButton.Enabled = False
		End If
	End Sub
	
	Private Sub ClearLinkValuesListBox()
		LinkValuesListBox.Items.Clear()
		' Resets the horizontal scroll width so a long entry from the previous list does not leave
		' a stale scroll range.
		LinkValuesListBox.HorizontalExtent = 0
	End Sub
	
	''' <summary>
	''' These locals are captured by the lambda and so keep their values from one pass to the next;
	''' they hold the settings the list currently reflects. Each pass does at most one line read or
	''' one item check, so the UI thread is never held for a whole file.
	''' </summary>
	Private Sub RefreshLinksThread()
		Dim PreviousFilePath As String = Nothing
		Dim SearchFilter As String = Nothing
		Dim FullPathRequired As Boolean = Nothing
		Dim routineName As String = "RefreshLinksThread"
		
		Dim LinkFileReader As System.IO.StreamReader = Nothing
		
		Dim i As Integer
		
		Try
			i = 0
			LinkFileReader = Nothing
			Dim FiltLinkFile As Boolean = False
			
			' Starts from the current check box state so the first pass does not treat the box as
			' changed.
			FullPathRequired = FullPathCheckBox.Checked
			Dim FullUpdateRequired As Boolean = Nothing
			'Loop until form is closed
			Do
				' Each pass runs on the form's own thread, where its controls are read and changed.
				Invoke(New MethodInvoker(Sub()
				
				'If coverage type has changed
				'Load new link file into listbox
				'If search string has changed search or update listbox
				'if full path setting has changed update listbox.
				'Check new lines in linkfile and update listbox
				
				If PreviousFilePath <> LinkFilePath Then
					' Any path change empties the list and drops the old reader. PreviousFilePath
					' is set only when the file exists, so a missing file keeps this branch
					' running on every pass and the "can't find" status keeps being shown until
					' the file appears.
					ClearLinkValuesListBox()
					If LinkFileReader IsNot Nothing Then
						LinkFileReader.Close()
						LinkFileReader = Nothing
					End If
					
					If Not String.IsNullOrEmpty(LinkFilePath) AndAlso IO.File.Exists(LinkFilePath) Then
						PreviousFilePath = LinkFilePath
						'Load the link associated to the selected coverage type in the listbox
						LinkFileReader = New System.IO.StreamReader(PreviousFilePath)
						UpdateStatusStripLabel(Update_Links_in_Progress, False)
						FullUpdateRequired = False
						' Marks that a fresh fill is under way, so the end-of-file branch reports
						' a result status once.
						FiltLinkFile = True 'Therad managing new file list box
					Else
						UpdateStatusStripLabel(Cant_Find_Cache_File, False)
					End If
				End If
				
				'If the seach string was changed then clear the lisbox
				If SearchFilter <> SearchTextBox.Text Then
					' Narrowing keeps the current list: going from "ab" to "abc" leaves the items
					' to be re-checked against "abc". Going from "ab" to "a" does not contain the
					' old text, so the list is rebuilt from the start of the file. Initially
					' SearchFilter is Nothing and the box is "", which VB compares as equal, so no
					' change is seen.
					If Not String.IsNullOrEmpty(SearchFilter) AndAlso SearchTextBox.Text.Contains(SearchFilter) Then
						'If the new search contains the old one then refilter the old list.
						FullUpdateRequired = True
						' Restarts the one-item-per-pass scan at the top of the list.
						i = 0
					Else
						ClearLinkValuesListBox()
						If LinkFileReader IsNot Nothing Then
							' Rewinding the base stream alone would leave already-buffered text to
							' be read, so the reader's buffer is discarded as well.
							LinkFileReader.BaseStream.Position = 0
							LinkFileReader.DiscardBufferedData()
						End If
					End If
					SearchFilter = SearchTextBox.Text
					If String.IsNullOrEmpty(SearchFilter) Then
						UpdateStatusStripLabel(Update_Links_in_Progress, False)
					Else
						UpdateStatusStripLabel(Search_In_Progress, False)
					End If
					FiltLinkFile = True ' Therad managing new listbox filter
				End If
				
				'If full path setting has been changed then update the listbox.
				If FullPathRequired <> FullPathCheckBox.Checked Then
					' The shown text depends on the check box, so the whole list is rebuilt from
					' the top of the file.
					ClearLinkValuesListBox()
					If LinkFileReader IsNot Nothing Then
						LinkFileReader.BaseStream.Position = 0
						LinkFileReader.DiscardBufferedData()
					End If
					FullPathRequired = FullPathCheckBox.Checked
					UpdateStatusStripLabel(Update_Links_in_Progress, False)
					FiltLinkFile = True ' Therad managing new listbox full path or short path
				End If
				
				If FullUpdateRequired Then 'If the listbox must be refreshed with the current settings
					' Removing an item shifts the next one into index i, so i only advances when
					' the item is kept. While this scan runs, no new lines are read from the file.
					If i < LinkValuesListBox.Items.Count Then 'do the update for one step per cycle
						If Not LinkValuesListBox.Items(i).ToString.Contains(SearchFilter) Then
							LinkValuesListBox.Items.RemoveAt(i)
						Else
							i = i + 1
						End If
					Else
						FullUpdateRequired = False
					End If
				Else 'Managing linkfile updated
					If LinkFileReader IsNot Nothing Then
						' At end of file the reader stays open, and later passes read any lines
						' appended to the cache file after that.
						If LinkFileReader.EndOfStream Then
							If FiltLinkFile Then ' If this is the first items
								If LinkValuesListBox.Items.Count > 0 Then
									UpdateStatusStripLabel(Links_Updated, True)
								Else
									UpdateStatusStripLabel(No_Links_For_Selected_Type, True)
								End If
								FiltLinkFile = False 'Do not anymore
							End If
						Else
							Dim toAdd As String = Nothing
							Dim strLine As String = LinkFileReader.ReadLine()
							' Each line holds a full value and an optional short value separated
							' by the record separator character. For example "top/u1/cg" RS "cg"
							' shows "top/u1/cg" with full path ticked and "cg" without it. A line
							' with one value always shows that value. A line with three or more
							' values and the box unticked is skipped.
							Dim values() As String = MenuSupport.GetValuesSepFromString(strLine, ChrW(30))
							
							If values.Length = 1 OrElse FullPathCheckBox.Checked Then
								toAdd = values(0)
							ElseIf values.Length = 2 Then
								toAdd = values(1)
							End If
							
							If Not String.IsNullOrEmpty(toAdd) Then
								If String.IsNullOrEmpty(SearchFilter) OrElse toAdd.Contains(SearchFilter) Then
									LinkValuesListBox.Items.Add(toAdd)
								End If
							End If
						End If
					End If
				End If
				End Sub))
			Loop
			
		Finally
			' Runs when the loop ends by an exception, such as the thread abort issued while
			' closing, so the cache file is released.
			If LinkFileReader IsNot Nothing Then
				LinkFileReader.Close()
			End If
		End Try
	End Sub
	
	''' <summary>
	''' Builds the default status text. Links count as out of date when the stored modification date
	''' text differs from the file's current write time text.
	''' </summary>
	Private Sub AddUCDBPathToStatusLabel()
		Dim ucdbFileStr As String = Nothing
		
		If UCDBLinkData.UCDBFilePath = Nothing Then
			ucdbFileStr = MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.no_UCDBfile_associated_with_test_plan)
		Else
			ucdbFileStr = "UCDB File: " & UCDBLinkData.UCDBFilePath
			If IO.File.Exists(UCDBLinkData.UCDBFilePath) Then
				If UCDBLinkData.LastModifiedDate <> IO.File.GetLastWriteTime(UCDBLinkData.UCDBFilePath).ToString Then
					ucdbFileStr = ucdbFileStr & " - Link Files out of Date"
				End If
			Else
				ucdbFileStr = ucdbFileStr & " - File Not Found"
			End If
		End If
		
		' Shown without a timer, so it stays until another message replaces it.
		UpdateStatusStripLabel(ucdbFileStr, False)
		
	End Sub
	
	''' <summary>
	''' Messages with StartTimer set are temporary: when the timer elapses, its handler puts the
	''' UCDB path text back.
	''' </summary>
	Private Sub UpdateStatusStripLabel(ByVal StatusString As String, Optional ByVal StartTimer As Boolean = True)
		' restart or clear timeout permanent message timer
		StripStatusLabel.Text = StatusString
		
		' Disabling before enabling restarts the timer's countdown for the new message instead of
		' letting an older countdown clear it early.
		StatusBarLabelTimer.Enabled = False
		
		If StartTimer Then
			
			StatusBarLabelTimer.Enabled = True
			
		End If
		
	End Sub
	
	Private Sub AddScopeLinkToCell()
		Dim values() As String = Nothing
		
		' The test plan link is a single string combining the format and the quoted XML path,
		' typed "XML". Other types pass every selected item, and the selection is then cleared so
		' the same links are not added twice by accident.
		If CoverageTypeListBox.SelectedItem.ToString = "Testplan" Then
			'The link string is saved in the first Column
			GeneralSupportFunctions.AddToStrDynamicArray("'-format " & FormatComboBox.Text & " """ & XMLFileTextBox.Text & """", values)
			GUISupport.AddLinkToCell(SheetName, values, "XML")
		Else
			If LinkValuesListBox.SelectedIndex <> -1 Then
				GUISupport.SelectedItemsToStrArray(LinkValuesListBox.SelectedItems(), values)
				GUISupport.AddLinkToCell(SheetName, values, CoverageTypeListBox.SelectedItem.ToString)
				LinkValuesListBox.ClearSelected()
			End If
		End If
	End Sub
	
	Private Sub UpdateSheetNameAndUCDBLinkData()
		Dim ucdbLinkFileLastModDate As Date
		Dim UCDBLinksAreOutOfDate As Boolean = False
		
		' SheetName is stored before the test plan check, so a sheet without a test plan is not
		' re-checked on each activation until another sheet becomes active.
		SheetName = GetActiveSheetName()
		
		If LocateTestPlan(SheetName, False) Then
			AddButton.Enabled = True
		Else
			UpdateStatusStripLabel(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.can_not_locate_test_plan), True)
			AddButton.Enabled = False
			Exit Sub
		End If
		
		' Link records are keyed by the test plan name of the tab, not by the sheet name.
		Dim tabName As String = GetTabDetails(SheetName).TPName
		
		' With no stored record, the UCDB file is read now, which can take a while; the status
		' text tells the user this.
		If Not UCDBLinkData.GetUCDBLinkRecord(tabName) Then
			
			UpdateStatusStripLabel("Reading UCDB File............", False)
			UCDBLinkData.AddUCDBLinkRecord(tabName)
			UpdateStatusStripLabel("UCDB File Read.", True)
			
		Else
			
			'Check if Links are out of date
			If OutOfDateUntabedSheetNames IsNot Nothing Then
				' A tab the user already declined to refresh skips the date check below.
				For sheetIndex As Integer = 0 To UBound(OutOfDateUntabedSheetNames)
					If OutOfDateUntabedSheetNames(sheetIndex) = tabName Then
						UCDBLinksAreOutOfDate = True
					End If
				Next
				
			End If
			
			If Not UCDBLinksAreOutOfDate And IO.File.Exists(UCDBLinkData.UCDBFilePath) Then
				'Check Links Are up to date
				ucdbLinkFileLastModDate = IO.File.GetLastWriteTime(UCDBLinkData.UCDBFilePath)
				' Dates are compared as text. On No, the tab is remembered in the shared list; on
				' Yes, the links are extracted again from the UCDB file.
				If String.Compare(UCDBLinkData.LastModifiedDate.ToString, ucdbLinkFileLastModDate.ToString) <> 0 Then
					If MsgBox("UCDB File: " & UCDBLinkData.UCDBFilePath & vbCrLf & "Last Written Date (at Link Extraction): " & UCDBLinkData.LastModifiedDate.ToString & vbCrLf & "Last Written Date (Now):                " & ucdbLinkFileLastModDate & vbCrLf & "Do you want to re-extract link data?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Links Data Out of Date") = MsgBoxResult.No Then
						GeneralSupportFunctions.AddToStrDynamicArray(tabName, OutOfDateUntabedSheetNames)
					Else
						UCDBLinkData.AddUCDBLinkRecord(tabName)
					End If
				End If
			End If
		End If
		
		' Recomputed last, so the worker picks up the link directory of whichever record is now
		' loaded.
		UpdateLinkFilePath()
	End Sub
	
	Private Sub UCDBLinkForm_FormClosing(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FormClosing
		Try
			If BinProcess IsNot Nothing Then
				' "exit" asks a running parser to end its command loop. Errors here are ignored so
				' closing still goes ahead.
				If Not BinProcess.HasExited Then BinProcess.StandardInput.WriteLine("exit")
				BinProcess.Dispose()
			End If
			If BinDialog IsNot Nothing Then
				BinDialog.Close()
			End If
			
			' Aborting raises an exception in the worker, which runs its Finally and closes the
			' cache file reader.
			If AddLinksThread.IsAlive Then
				AddLinksThread.Abort()
			End If
		Catch ex As Exception
			
		End Try
	End Sub
	
	Private Sub UCDBLinkForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim routineName As String = "UCDBLinkForm_Load"
		
		Try
			SheetName = Nothing
			LinkFilePath = Nothing
			
			CoverageTypeListBox.Items.Clear()
			
			' Only coverage types enabled in CoverageTypesEnable are offered, and "Testplan" is
			' always added last, so index 0 is the first enabled type, or "Testplan" if none is
			' enabled.
			For coveragetypeindex As Integer = 0 To UBound(CoverageTypes)
				If CoverageTypesEnable(coveragetypeindex) Then
					CoverageTypeListBox.Items.Add(CoverageTypes(coveragetypeindex))
				End If
			Next
			
			CoverageTypeListBox.Items.Add("Testplan")
			
			LinkValuesListBox.Items.Clear()
			' Setting the index raises SelectedIndexChanged, which sets LinkFilePath and the
			' control visibility before the worker starts.
			CoverageTypeListBox.SelectedIndex = 0
			SearchTextBox.Text = ""
			FullPathCheckBox.Checked = False
			
			StripStatusLabel.Text = ""
			' Started after the controls are reset, so the worker's captured starting state
			' matches these values.
			AddLinksThread = New System.Threading.Thread(AddressOf RefreshLinksThread)
			AddLinksThread.Start()
			
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception))
		End Try
	End Sub
	
	Private Sub UCDBLinkForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		Dim routineName As String = "UCDBLinkForm_Activated"
		
		Try
			'If it is open and active it must be enabled, bin dialog opened on onother form
			If Not BinDialog Is Nothing Then
				' While the bin dialog is visible, this form stays disabled, even when it gets
				' activated.
				Me.Enabled = Not BinDialog.Visible
			Else
				Me.Enabled = True
			End If
			' The sheet data is reloaded only when the active sheet has changed. The UCDB path
			' status is set last and replaces the messages written while reading.
			If SheetName <> GetActiveSheetName() Then
				UpdateSheetNameAndUCDBLinkData()
				UpdateShowBinsEnable()
				AddUCDBPathToStatusLabel()
			End If
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception))
		End Try
	End Sub
	
	Private Sub CoverageTypeListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoverageTypeListBox.SelectedIndexChanged
		Dim routineName As String = "CoverageTypeListBox_SelectedIndexChanged"
		
		Try
			Dim coverageType As String = CoverageTypeListBox.SelectedItem.ToString()
			
			UpdateLinkFilePath()
			
			' "Testplan" swaps the link list and search controls for the XML format and file
			' controls that AddScopeLinkToCell reads.
			If coverageType = "Testplan" Then
				FullPathCheckBox.Visible = False
				Label4.Visible = False
				Label5.Visible = False
				Label6.Visible = False
				Label7.Visible = False
				Label8.Visible = False
				FullPathCheckBox.Visible = False
				SearchTextBox.Visible = False
				LinkValuesListBox.Visible = False
				
				Label9.Visible = True
				Label10.Visible = True
				FormatComboBox.Visible = True
				XMLFileTextBox.Visible = True
				BrowseButton.Visible = True
			Else
				FullPathCheckBox.Visible = True
				Label4.Visible = True
				Label5.Visible = True
				Label6.Visible = True
				Label7.Visible = True
				Label8.Visible = True
				FullPathCheckBox.Visible = True
				SearchTextBox.Visible = True
				LinkValuesListBox.Visible = True
				
				Label9.Visible = False
				Label10.Visible = False
				FormatComboBox.Visible = False
				XMLFileTextBox.Visible = False
				BrowseButton.Visible = False
				
				' Only these types store a short name beside the full path, so for the others the
				' check box is disabled.
				If coverageType = "Assertion" OrElse coverageType = "CoverGroup" OrElse coverageType = "CoverPoint" OrElse coverageType = "Cross" OrElse coverageType = "Directive" Then
					FullPathCheckBox.Enabled = True
				Else
					FullPathCheckBox.Enabled = False
				End If
			End If
			
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception))
		End Try
	End Sub
	
	Private Sub DoneButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoneButton.Click
		Dim routineName As String = "DoneButton_Click"
		Try
			Close()
			
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception))
		End Try
		
	End Sub
	
	Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
		Dim routineName As String = "AddButton_Click"
		
		Try
			
			AddScopeLinkToCell()
			
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception))
		End Try
	End Sub
	
	''' <summary>
	''' Fires once a temporary status message has timed out, and restores the UCDB file status.
	''' </summary>
	Private Sub StatusBarLabelTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles StatusBarLabelTimer.Elapsed
		Dim routineName As String = "StatusBarLabelTimer_Elapsed"
		
		Try
			
			AddUCDBPathToStatusLabel()
			
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception))
		End Try
	End Sub
	
	Private Sub UCDBLinkForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		Dim routineName As String = "UCDBLinkForm_FormClosed"
		
		Try
			' The bin dialog belongs to this form and is closed with it.
			If BinDialog IsNot Nothing Then
				BinDialog.Close()
			End If
			
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception))
		End Try
	End Sub
	
	Private Sub ShowBinsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowBinsButton.Click
		Dim routineName As String = "ShowBinsButton_Click"
		Dim scopeName As String
		Dim tmpParentFolder As String = Nothing
		Dim tmpResultFile As String = Nothing
		Dim getbinCmd As String
		
		Try
			' These checks repeat the conditions of UpdateShowBinsEnable and report which one
			' failed.
			If String.IsNullOrEmpty(UCDBLinkData.UCDBFilePath) OrElse Not IO.File.Exists(UCDBLinkData.UCDBFilePath) Then
				UpdateStatusStripLabel(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.show_bins_ignored_can_not_locate_ucdb_file), True)
			ElseIf LinkValuesListBox.SelectedItems.Count = 0 Then 'no item selected
				UpdateStatusStripLabel(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.show_bins_ignored_no_scope_selected), True)
			ElseIf CoverageTypeListBox.SelectedItem.ToString <> CoverageTypes(7) AndAlso Not FullPathCheckBox.Checked Then
				UpdateStatusStripLabel(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.show_bins_ignored_full_path_must_be_selected), True)
			Else
				
				tmpParentFolder = TmpPath & "\bins"
				tmpResultFile = TmpPath & "\report.txt"
				
				' Old output is removed first, so the wait loop and the file count below see only
				' this run's results.
				If IO.File.Exists(tmpResultFile) Then
					IO.File.Delete(tmpResultFile)
				End If
				
				If IO.Directory.Exists(tmpParentFolder) Then
					IO.Directory.Delete(tmpParentFolder, True)
				End If
				IO.Directory.CreateDirectory(tmpParentFolder)
				
				' The process is started once and reused. Its output folder and UCDB path are
				' fixed at that first start, and later clicks only send more commands. A parser
				' started on another UCDB file is ended, and a new one reads the current file.
				If BinProcess IsNot Nothing AndAlso Not BinProcess.StartInfo.Arguments.EndsWith("""" & UCDBLinkData.UCDBFilePath & """") Then
					If Not BinProcess.HasExited Then BinProcess.StandardInput.WriteLine("exit")
					BinProcess.Dispose()
					BinProcess = Nothing
				End If
				If BinProcess Is Nothing Then
					BinProcess = New Diagnostics.Process
					BinProcess.StartInfo.FileName = ucdbDataPath
					' The UCDB path is the last quoted argument; the reuse test above relies on
					' this by checking that the arguments end with the current quoted path.
					BinProcess.StartInfo.Arguments = "-bins -output """ & tmpParentFolder & """ """ & UCDBLinkData.UCDBFilePath & """"
					BinProcess.StartInfo.UseShellExecute = False
					BinProcess.StartInfo.ErrorDialog = False
					BinProcess.StartInfo.RedirectStandardInput = True
					BinProcess.StartInfo.RedirectStandardOutput = False
					BinProcess.StartInfo.RedirectStandardError = False
					BinProcess.StartInfo.CreateNoWindow = True
					BinProcess.Start()
				End If
				
				UpdateStatusStripLabel("Extracting bin links from UCDB file...............", False)
				
				' generating getbin command
				Dim coverageType As String = CoverageTypeListBox.SelectedItem.ToString()
				For i As Integer = 0 To LinkValuesListBox.SelectedItems.Count - 1
					scopeName = LinkValuesListBox.SelectedItems(i).ToString()
					' For CoverageTypes(3), (4) and (5), commas and colons become slashes, so
					' "a,b:c" is sent as "a/b/c".
					If coverageType = CoverageTypes(3) OrElse coverageType = CoverageTypes(4) OrElse coverageType = CoverageTypes(5) Then
						scopeName = scopeName.Replace(",", "/")
						scopeName = scopeName.Replace(":", "/")
					End If
					
					'Write the command sent to UCDBParser
					If coverageType = CoverageTypes(7) Then
						getbinCmd = "getbinlinks -du """ & scopeName & """"
					Else
						getbinCmd = "getbinlinks -path """ & scopeName & """"
					End If
					BinProcess.StandardInput.WriteLine(getbinCmd)
					
				Next i
				' The report command is sent after closefiles; the report file it writes is the
				' signal that the commands are done.
				BinProcess.StandardInput.WriteLine("closefiles")
				BinProcess.StandardInput.WriteLine("report """ & tmpResultFile & """")
				
				'Wait until the target results file is generated and UCDBParser completed
				Do Until BinProcess.HasExited OrElse IO.File.Exists(tmpResultFile)
					System.Threading.Thread.Sleep(100)
				Loop
				
				' Success is judged by any file appearing in the bins folder, not by the report
				' file.
				If IO.Directory.GetFiles(tmpParentFolder, "*").Length <> 0 Then
					UpdateStatusStripLabel("Loading Bin Links...............", False)
					If BinDialog Is Nothing Then
						BinDialog = New UCDBBinLinkForm
					End If
					' The dialog is reused between clicks and given the same bins folder, built
					' here from TmpPath again.
					BinDialog.SetValues(SheetName, TmpPath & "\bins", UCDBLinkData.UCDBFilePath)
					BinDialog.Show()
					BinDialog.Activate()
					UpdateStatusStripLabel("Bin Dialog opened.", True)
				Else
					UpdateStatusStripLabel("Failed to extract bin links From UCDB file.", True)
					' An exited parser is dropped, so the next click starts a new one.
					If BinProcess.HasExited Then
						BinProcess.Dispose()
						BinProcess = Nothing
					End If
				End If
			End If
			
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception))
		End Try
		
	End Sub
	
	Private Sub AddRuleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddRuleButton.Click
		Dim routineName As String = "AddRuleButton_Click"
		
		Try
			Dim coverageType As String = CoverageTypeListBox.SelectedItem.ToString()
			Dim RuleDialog As New UCDBRuleForm
			
			' For DU and Instance, the selected value is passed as both the name and the object
			' path. Test passes only the test name. Other types pass a path only when an item is
			' selected.
			If coverageType = "DU" Then
				RuleDialog.SetDUName(LinkValuesListBox.SelectedItem.ToString())
				RuleDialog.SetObjectPath(LinkValuesListBox.SelectedItem.ToString())
			ElseIf coverageType = "Instance" Then
				RuleDialog.SetInstanceName(LinkValuesListBox.SelectedItem.ToString())
				RuleDialog.SetObjectPath(LinkValuesListBox.SelectedItem.ToString())
			ElseIf coverageType = "Test" Then
				RuleDialog.SetTestName(LinkValuesListBox.SelectedItem.ToString())
			Else
				If LinkValuesListBox.SelectedIndex <> -1 Then
					RuleDialog.SetObjectPath(LinkValuesListBox.SelectedItem.ToString())
				End If
			End If
			
			RuleDialog.Show()
			
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, CStr(40)))
		End Try
	End Sub
	
	Private Sub LinkValuesListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkValuesListBox.SelectedIndexChanged
		Dim routineName As String = "LinkValuesListBox_SelectedIndexChanged"
		
		Try
			' Show Bins depends on a link being selected, so its state is recomputed on every
			' selection change.
			UpdateShowBinsEnable()
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception))
		End Try
	End Sub
	
	Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
		Dim routineName As String = "BrowseButton_Click"
		Dim XMLSelectFileDialog As OpenFileDialog
		
		Try
			XMLSelectFileDialog = New OpenFileDialog
			XMLSelectFileDialog.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
			' The chosen path goes into the text box that the Testplan link string is built from.
			If XMLSelectFileDialog.ShowDialog() = DialogResult.OK Then
				XMLFileTextBox.Text = XMLSelectFileDialog.FileName
			End If
			
		Catch excp As Exception
			'keep
			ExceptionHandler.HandleException(excp, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.link_dialog_exception))
		End Try
	End Sub
	
End Class
