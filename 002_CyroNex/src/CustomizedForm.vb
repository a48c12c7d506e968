' Base form that tracks how many of its instances are open, using shared fields common to every
' derived form. Load raises the count and FormClosed lowers it. When the count returns to zero,
' the single callback registered through ExcuteOnClose runs.
Imports System.Runtime.InteropServices

<ComVisible(False)> _
Partial Public Class CustomizedForm
    Inherits System.Windows.Forms.Form

    Public Delegate Sub OnCloseFuncDelegate()

    Private Shared AnyFormShown As Boolean = False
    ''' <summary>
    ''' Loading two forms gives 2; closing both brings it back to 0.
    ''' </summary>
    Private Shared ShownFormsCount As Integer = 0
    Private Shared CallOnCloseFunc As OnCloseFuncDelegate = Nothing

    Private Sub CustomizedForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ShownFormsCount = ShownFormsCount + 1
        AnyFormShown = True
    End Sub

    Private Sub CustomizedForm_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.FormClosed
        ShownFormsCount = ShownFormsCount - 1
        ' The callback fires only on the close that empties the count.
        If ShownFormsCount = 0 Then
            AnyFormShown = False

            If Not IsNothing(CallOnCloseFunc) Then
                CallOnCloseFunc()
            End If
        End If
    End Sub

    Public Shared Sub ExcuteOnClose(ByVal OnCloseFuncPtr As OnCloseFuncDelegate)
        Try
            ' A new registration replaces the earlier one, and Nothing clears it.
            CallOnCloseFunc = OnCloseFuncPtr
        Catch ex As Exception
            CallOnCloseFunc = Nothing
        End Try
    End Sub

    Public Shared Function IsThereShownForms() As Boolean
        Return (AnyFormShown)
    End Function

End Class
