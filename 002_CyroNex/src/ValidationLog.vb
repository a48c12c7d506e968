' Collects validation errors and warnings as records of sheet name, message, row and column. It
' also keeps header details (test plan name, file paths, tab count, start and end times) and
' writes everything as a plain-text report. ReportError and ReportWarning each raise a count and
' append a record to the matching array through ReportErrorOrWarning, so each count equals its
' array length, which the 1-based Errors and Warnings properties rely on. Print builds the header
' with GetInfoString, formats each record through GetString and overwrites the target file.
' SetEndTime records nothing unless SetStartTime ran first.
Imports System.IO

<System.Runtime.InteropServices.ComVisible(False)> Class ValidationLog

    Private Delegate Function LogCallBack(ByVal ReportElement As SingleDetailedReport) As Boolean


    Private _TestPlanName As String
    Private _ExcelFilePath As String
    Private _UCDBFilePath As String
    Private _NumOfTabs As Integer
    Private ErrWarnReport As DetailedReport
    Private StartTime As Date
    Private EndTime As Date

    ''' <summary>
    ''' Built once for the type: a tab followed by 20 copies of ErrWarnLogSeparatorChar, which is
    ''' drawn under each detailed record.
    ''' </summary>
    Private Shared ErrWarnSeparator As String = ErrWarnSeparatorDrawer()

    ' This structre is used to save a single instance of either an Error or a Warning
    ' We create the same structure for both since they share the same data format
    ' Once an error or warning accurs, we record it using this structure, and then append it to the relatvent array.
    ' We use two arrays, one for errors and one for warning
    Structure SingleDetailedReport
        Dim SheetName As String
        Dim Msg As String
        Dim RowNumber As Long
        Dim ColumnNumber As Integer
    End Structure

    ' This structure encapsolates the various members that make up the validation detailed lists of errors and warnings
    Structure DetailedReport
        Dim NumOfError As Integer
        Dim NumOfWarn As Integer
        Dim ErrorList() As SingleDetailedReport
        Dim WarnList() As SingleDetailedReport
    End Structure


    ''' <summary>
    ''' Grows the array by one with ReDim Preserve and fills the new last slot. An empty array from
    ''' the constructor has UBound -1, which gives index 0; after two records UBound is 1, so the
    ''' third lands at index 2. ByRef is required because ReDim replaces the caller's array.
    ''' </summary>
    Private Shared Sub ReportErrorOrWarning(ByVal SheetName As String, ByVal ErrorMsg As String, ByVal RowNumber As Long, ByVal ColumnNumber As Integer, ByRef ErrorOrWarnList() As SingleDetailedReport)

        Dim CurrErrWarnArraySize As Integer

        If (ErrorOrWarnList Is Nothing) Then
            CurrErrWarnArraySize = 0
        Else
            CurrErrWarnArraySize = UBound(ErrorOrWarnList) + 1
        End If

        ReDim Preserve ErrorOrWarnList(CurrErrWarnArraySize)

        With ErrorOrWarnList(CurrErrWarnArraySize)

            .SheetName = SheetName
            .Msg = ErrorMsg
            .RowNumber = RowNumber
            .ColumnNumber = ColumnNumber

        End With

    End Sub

    Private Shared Function ErrWarnSeparatorDrawer() As String
        ErrWarnSeparatorDrawer = vbTab

        For Dummy As Integer = 1 To 20
            ErrWarnSeparatorDrawer = ErrWarnSeparatorDrawer & ErrWarnLogSeparatorChar
        Next
    End Function

    ' A helper function that accepts a number of classes (List of types) and returns an appropriate string.
    ' Class types that don't match any of the inputs are handled gracefully 
    ' In that case an empty string is returned
    Private Shared Function GetString(ByRef ToPrint As Object) As String
        If ToPrint IsNot Nothing Then

            If TypeOf (ToPrint) Is String Then
                Return ToPrint

            ElseIf TypeOf (ToPrint) Is Integer Or TypeOf (ToPrint) Is Long Then
                ' Zero or negative numbers fall through to the final Return Nothing, so a tab
                ' count of 0 prints as an empty field.
                If (ToPrint > 0) Then
                    Return ToPrint
                End If

            ElseIf TypeOf (ToPrint) Is Date Then
                ' An unset Date holds Date.MinValue, so a start or end time that was never set
                ' still prints that default value rather than a blank.
                Return ToPrint.ToString

            ElseIf TypeOf (ToPrint) Is SingleDetailedReport Then
                ' Members are read late-bound from the boxed structure. Each record becomes four
                ' tab-indented lines followed by the separator line.
                Return vbTab & "Sheet Name:    " & ToPrint.SheetName & vbCrLf & _
                              vbTab & "Row Number:    " & GetRowString(ToPrint.RowNumber) & vbCrLf & _
                              vbTab & "Column Number: " & GetColumnString(ToPrint.ColumnNumber) & vbCrLf & _
                              vbTab & "Description:   " & ToPrint.Msg & vbCrLf & _
                              vbTab & ErrWarnSeparator & vbCrLf

            End If
        End If

        Return Nothing

    End Function

    ' Class Constructor
    Public Sub New(Optional ByVal TestPlanName As String = Nothing, Optional ByVal ExcelFilePath As String = Nothing, Optional ByVal UCDBLinkFilePath As String = Nothing)

        _TestPlanName = TestPlanName
        _ExcelFilePath = ExcelFilePath
        _UCDBFilePath = UCDBLinkFilePath

        StartTime = Nothing
        EndTime = Nothing

        _NumOfTabs = 0

        ' Counts and arrays are reset together. ReDim to -1 leaves empty arrays that are not
        ' Nothing, so the LBound and UBound loops in Print run zero times instead of failing.
        ErrWarnReport = Nothing
        ErrWarnReport.NumOfError = 0
        ErrWarnReport.NumOfWarn = 0

        'Now initializing the errors and warning arrays
        ReDim ErrWarnReport.ErrorList(-1), ErrWarnReport.WarnList(-1)

    End Sub

    Public Sub SetStartTime()
        StartTime = Date.Now()
    End Sub

    ' Sets the end time, If sending the satrt time failed, there is not point in setting the end time
    Public Sub SetEndTime()

        ' Comparing a Date with Nothing tests for Date.MinValue, which means SetStartTime has not
        ' been called.
        If StartTime = Nothing Then
            Exit Sub
        End If

        EndTime = Date.Now()

    End Sub

    Public Sub ReportWarning(ByVal SheetName As String, ByVal ErrorMsg As String, ByVal RowNumber As Long, ByVal ColumnNumber As Integer)
        ' Every report call raises the count and appends the record together, so NumOfWarn stays
        ' equal to the WarnList length.
        ErrWarnReport.NumOfWarn = ErrWarnReport.NumOfWarn + 1
        ReportErrorOrWarning(SheetName, ErrorMsg, RowNumber, ColumnNumber, ErrWarnReport.WarnList)
    End Sub

    Public Sub ReportError(ByVal SheetName As String, ByVal ErrorMsg As String, ByVal RowNumber As Long, ByVal ColumnNumber As Integer)
        ErrWarnReport.NumOfError = ErrWarnReport.NumOfError + 1
        ReportErrorOrWarning(SheetName, ErrorMsg, RowNumber, ColumnNumber, ErrWarnReport.ErrorList)
    End Sub

    ''' <summary>
    ''' Incr may be any integer, so a negative value lowers the count; GetString prints the total
    ''' only while it is positive.
    ''' </summary>
    Public Sub AddTab(Optional ByVal Incr As Integer = 1)
        _NumOfTabs = _NumOfTabs + Incr
    End Sub

    Public Function GetInfoString() As String

        ' Header fields go through GetString, so missing names or paths print as blanks. The
        ' totals use CStr, so they always print, including 0.
        Return "Test Plan Name:          " & GetString(_TestPlanName) & vbCrLf & _
               "Number Of Tabs:          " & GetString(_NumOfTabs) & vbCrLf & _
               "Vlidation Start Time:    " & GetString(StartTime) & vbCrLf & _
               "Validation End Time:     " & GetString(EndTime) & vbCrLf & _
               "Excel File Path:         " & GetString(_ExcelFilePath) & vbCrLf & _
               "UCDB Link File Path:     " & GetString(_UCDBFilePath) & vbCrLf & vbCrLf & vbCrLf & _
               "Total Number of Errors:   " & CStr(ErrWarnReport.NumOfError) & vbCrLf & _
               "Total Number of Warnings: " & CStr(ErrWarnReport.NumOfWarn) & vbCrLf & vbCrLf

    End Function

    Public Sub Print(ByVal ValidationReportFilePath As String)

        ' Getting the information String
        Dim InfoString As String = GetInfoString()

        'Building the Error report
        Dim DetailedErrString As String = ""
        Dim CurrErrNum As Integer

        ' Records are numbered from 1 in the output; for example, ErrorList(0) prints as Error 1.
        For CurrErrNum = LBound(ErrWarnReport.ErrorList) To UBound(ErrWarnReport.ErrorList)
            DetailedErrString = DetailedErrString & "Error " & CStr(CurrErrNum + 1) & vbCrLf & GetString(ErrWarnReport.ErrorList(CurrErrNum)) & vbCrLf
        Next

        'Building the Warning Report
        Dim DetailedWarnString As String = ""
        Dim CurrWarnNum As Integer
        For CurrWarnNum = LBound(ErrWarnReport.WarnList) To UBound(ErrWarnReport.WarnList)
            DetailedWarnString = DetailedWarnString & "Warning " & CStr(CurrWarnNum + 1) & vbCrLf & GetString(ErrWarnReport.WarnList(CurrWarnNum)) & vbCrLf
        Next

        'Printing the Error and Warning report to the requested path
        Dim ToPrint As StreamWriter = New StreamWriter(ValidationReportFilePath, False)
        ToPrint.WriteLine(InfoString)

        ' The detailed section appears only when something was reported; with no errors or
        ' warnings the file holds only the header.
        If ErrWarnReport.NumOfError > 0 Or ErrWarnReport.NumOfWarn > 0 Then
            ToPrint.WriteLine("Detailed Report" & vbCrLf)

            If ErrWarnReport.NumOfError > 0 Then
                ToPrint.WriteLine(DetailedErrString)
                ToPrint.WriteLine(vbCrLf & vbCrLf)
            End If

            If ErrWarnReport.NumOfWarn > 0 Then
                ToPrint.WriteLine(DetailedWarnString)
            End If
        End If

        ToPrint.Close()

    End Sub

    Default ReadOnly Property Errors(ByVal Index As Integer) As SingleDetailedReport
        Get
            ' Index is 1-based: values 1 to NumOfError map to ErrorList(Index - 1). Any other
            ' value, including 0, returns a record with Nothing strings and zero numbers instead
            ' of throwing. Being the Default property, it lets a log be indexed directly for
            ' errors.
            If Index <= ErrWarnReport.NumOfError And Index > 0 Then
                Return ErrWarnReport.ErrorList(Index - 1)
            Else
                Dim EmptyRecord As SingleDetailedReport
                Return EmptyRecord
            End If
        End Get
    End Property

    ReadOnly Property Warnings(ByVal Index As Integer) As SingleDetailedReport
        Get
            ' Same 1-based rule as Errors, checked against NumOfWarn and WarnList.
            If Index <= ErrWarnReport.NumOfWarn And Index > 0 Then
                Return ErrWarnReport.WarnList(Index - 1)
            Else
                Dim EmptyRecord As SingleDetailedReport
                Return EmptyRecord
            End If
        End Get
    End Property

    ReadOnly Property NumOfErrors() As Integer
        Get
            Return ErrWarnReport.NumOfError
        End Get
    End Property

    ReadOnly Property NumOfWarnings() As Integer
        Get
            Return ErrWarnReport.NumOfWarn
        End Get
    End Property

    Property TestPlanName() As String
        Get
            Return _TestPlanName
        End Get
        Set(ByVal Value As String)
            _TestPlanName = Value
        End Set
    End Property

    Property UCDBFilePath() As String
        Get
            Return _UCDBFilePath
        End Get
        Set(ByVal Value As String)
            _UCDBFilePath = Value
        End Set
    End Property

    Property ExcelFilePath() As String
        Get
            Return _ExcelFilePath
        End Get
        Set(ByVal Value As String)
            _ExcelFilePath = Value
        End Set
    End Property

End Class
