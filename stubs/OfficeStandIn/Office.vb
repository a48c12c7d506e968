' Stand-in for the Office host's add-in interfaces and command bars (Extensibility and
' Microsoft.Office.Core). Excel cannot be had here; this holds only what the add-in calls.

Namespace Extensibility
    Public Enum ext_ConnectMode
        ext_cm_AfterStartup = 0
        ext_cm_Startup = 1
        ext_cm_External = 2
        ext_cm_CommandLine = 3
    End Enum

    Public Enum ext_DisconnectMode
        ext_dm_HostShutdown = 0
        ext_dm_UserClosed = 1
    End Enum

    Public Interface IDTExtensibility2
        Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As System.Array)
        Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As System.Array)
        Sub OnAddInsUpdate(ByRef custom As System.Array)
        Sub OnStartupComplete(ByRef custom As System.Array)
        Sub OnBeginShutdown(ByRef custom As System.Array)
    End Interface
End Namespace

Namespace Microsoft.Office.Core
    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    Public Interface IRibbonUI
        Sub Invalidate()
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
    End Interface

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlPopup = 10
    End Enum

    Public Enum MsoButtonStyle
        msoButtonIcon = 1
    End Enum

    Public Enum MsoBarPosition
        msoBarTop = 1
    End Enum

    Public Class CommandBars
        Implements IEnumerable
        Private ReadOnly Bars As New List(Of CommandBar)

        Public Sub New()
            Bars.Add(New CommandBar(Me, "Worksheet Menu Bar"))
        End Sub

        ''' <summary>By name (as Excel, without regard to case) or by 1-based number; Nothing when absent.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                ' A name that matches no bar gives Nothing here, whereas Office raises an error
                ' for a missing command bar.
                If TypeOf Index Is String Then Return Bars.FirstOrDefault(Function(b) String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return Bars(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
            ' Position, MenuBar and Temporary are ignored, and a duplicate name is accepted as a
            ' second bar, whereas Office raises an error when a bar of that name already exists.
            Dim Bar As New CommandBar(Me, CStr(Name))
            Bars.Add(Bar)
            Return Bar
        End Function

        Friend Sub Remove(ByVal Bar As CommandBar)
            Bars.Remove(Bar)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Bars.ToList().GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Private ReadOnly Owner As CommandBars
        Public Property Name As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean
        Public Property Height As Integer = 30
        Public Property Width As Integer = 300
        Public ReadOnly Property Controls As New CommandBarControls()

        Friend Sub New(ByVal Owner As CommandBars, ByVal Name As String)
            Me.Owner = Owner
            Me.Name = Name
        End Sub

        Public Sub Delete()
            ' Any bar can be removed here, including the built-in "Worksheet Menu Bar", whereas
            ' Office refuses to delete built-in bars.
            Owner.Remove(Me)
        End Sub
    End Class

    Public Class CommandBarControls
        Implements IEnumerable
        Private ReadOnly Items As New List(Of CommandBarControl)

        ''' <summary>By caption or by 1-based number, as Excel; a missing caption throws.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                If TypeOf Index Is String Then
                    Dim Found = Items.FirstOrDefault(Function(c) c.Caption = CStr(Index))
                    If Found Is Nothing Then Throw New ArgumentException("No control " & CStr(Index))
                    Return Found
                End If
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim Control As CommandBarControl
            If Type IsNot Nothing AndAlso CInt(Type) = MsoControlType.msoControlPopup Then
                Control = New CommandBarPopup()
            Else
                Control = New CommandBarButton()
            End If
            Control.Owner = Me
            ' The new control always goes at the end, because Before is ignored here, whereas
            ' Office inserts it ahead of the control at that position.
            Items.Add(Control)
            Return Control
        End Function

        Friend Sub Remove(ByVal Control As CommandBarControl)
            Items.Remove(Control)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToList().GetEnumerator()
        End Function
    End Class

    Public Class CommandBarControl
        Friend Owner As CommandBarControls
        Public Property Caption As String
        Public Property TooltipText As String
        Public Property DescriptionText As String
        Public Property Height As Integer
        Public Property Width As Integer
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property BeginGroup As Boolean

        Public Sub Delete()
            Owner.Remove(Me)
        End Sub

        ''' <summary>What a user's click does.</summary>
        Public Overridable Sub Execute()
        End Sub
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Property FaceId As Integer
        Public Property Style As MsoButtonStyle

        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Public Overrides Sub Execute()
            Dim Cancel As Boolean = False
            RaiseEvent Click(Me, Cancel)
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Public ReadOnly Property Controls As New CommandBarControls()
    End Class
End Namespace
