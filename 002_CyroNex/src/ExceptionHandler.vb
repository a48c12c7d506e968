Module ExceptionHandler

    Public Sub HandleException(ByRef ex As Exception, Optional ByVal AdditionalMsg As String = Nothing)
    End Sub

End Module
