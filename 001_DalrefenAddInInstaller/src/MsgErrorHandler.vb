''' <summary>
''' Builds the fixed English text for error messages and message-box titles from two enums.
''' GetErrorMsg picks a template by ErrorMsgEnum and inserts up to three optional strings. For
''' example, "installation", "installed" and "reinstall" give "Problem occurred while installation.
''' If the Add-In wasn't installed properly, try to reinstall later." GetErrorTitle maps
''' ErrorMsgTitleEnum to a title, and unlisted values yield "Error".
''' </summary>
Module MsgErrorHandler

#Region "Enums"

    Public Enum ErrorMsgEnum
        problems_occured_while_event_try_later
        failed_to_run_executable
        exception_error
    End Enum

    Public Enum ErrorMsgTitleEnum
        Installer_Error
        Exception_Error

    End Enum

#End Region

    Public Function GetErrorMsg(ByVal MsgNumber As ErrorMsgEnum, Optional ByVal AdditionalMessage1 As String = Nothing, Optional ByVal AdditionalMessage2 As String = Nothing, Optional ByVal AdditionalMessage3 As String = Nothing) As String
        Select Case MsgNumber
            Case ErrorMsgEnum.problems_occured_while_event_try_later
                Return "Problem occurred while " & AdditionalMessage1 & ". If the Add-In wasn't " & AdditionalMessage2 & " properly, try to " & AdditionalMessage3 & " later."
            Case ErrorMsgEnum.failed_to_run_executable
                Return "Failed to run " & AdditionalMessage1 & " application."
            Case ErrorMsgEnum.exception_error
                Return "Internal Error"
            Case Else
                Return "Error"
        End Select
    End Function

    Public Function GetErrorTitle(ByVal ErrTitleNumber As ErrorMsgTitleEnum) As String
        Select Case ErrTitleNumber
            Case ErrorMsgTitleEnum.Installer_Error
                Return "Installer Error"
            Case ErrorMsgTitleEnum.Exception_Error
                Return "Internal Error"
            Case Else
                Return "Error"
        End Select
    End Function

End Module
