''' <summary>
''' Offers HandleException, taking an exception and optional extra message.
''' </summary>
Module ExceptionHandler
    Public Sub HandleException(ByRef ex As Exception, Optional ByVal AdditionalMsg As String = vbNullString)

    End Sub
End Module
