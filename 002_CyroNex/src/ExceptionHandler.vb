''' <summary>
''' Reports an exception: calls SetExcelScreenUpdating(True) first, then shows a critical message
''' box with the given or default text above ex.Message, under a fixed title.
''' </summary>
Module ExceptionHandler

    Public Sub HandleException(ByRef ex As Exception, Optional ByVal AdditionalMsg As String = Nothing)
        If AdditionalMsg Is Nothing Then AdditionalMsg = MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.exception_error)
        ExcelObjectsHandlers.SetExcelScreenUpdating(True)
        MsgBox(AdditionalMsg & vbCrLf & ex.Message, MsgBoxStyle.Critical, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Exception_Error))
    End Sub

End Module
