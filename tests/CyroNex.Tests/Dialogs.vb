Imports System.Windows.Forms

''' <summary>
''' Answers the dialogs a command opens, in order: each answer gets the first open form that
''' it is shown to and returns True once it has dealt with it. Message boxes are answered by
''' the caption of a button. What was seen is kept for the test to read.
''' </summary>
Public Class Dialogs
    Implements IDisposable
    Private ReadOnly Answers As New List(Of Func(Of Form, Boolean))
    Private ReadOnly Ticker As New Timer() With {.Interval = 50}
    Public ReadOnly Seen As New List(Of String)
    ''' <summary>When each form was last answered: a form that stays open may be answered again later.</summary>
    Private ReadOnly Handled As New Dictionary(Of Form, DateTime)

    Public Sub New(ByVal ParamArray Answer As Func(Of Form, Boolean)())
        For Each A In Answer
            Answers.Add(A)
        Next
        AddHandler Ticker.Tick, AddressOf Tick
        Ticker.Start()
    End Sub

    ''' <summary>
    ''' Each answer runs after the tick that found its form, and is taken off the queue before it
    ''' acts, so that a dialog it opens in turn is answered by the next one.
    ''' </summary>
    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not Form.Visible OrElse (Handled.ContainsKey(Form) AndAlso DateTime.Now < Handled(Form).AddMilliseconds(500)) Then Continue For
            Handled(Form) = DateTime.Now
            Dim Text = Form.Text & ": " & If(ExcelHost.ExcelHost.MessageText(Form), String.Join(" ", AllControls(Form).Where(Function(c) TypeOf c Is Label).Select(Function(c) c.Text)))
            Form.BeginInvoke(New MethodInvoker(Sub() Answer(Form, Text)))
        Next
    End Sub

    Private Sub Answer(ByVal Form As Form, ByVal Text As String)
        If Not Form.Visible Then Return
        If Answers.Count = 0 Then
            Seen.Add("unanswered " & Text)
            Form.Close()
            Return
        End If
        Focus(Form)
        Dim Current = Answers(0)
        Answers.RemoveAt(0)
        Seen.Add(Text)
        If Not Current(Form) Then
            Seen.RemoveAt(Seen.Count - 1)
            Answers.Insert(0, Current)
        End If
    End Sub

    ''' <summary>Raises Activated as a window manager would on giving the form the focus (there is none on Xvfb).</summary>
    Public Shared Sub Focus(ByVal Form As Form)
        ExcelHost.ExcelHost.RaiseActivated(Form)
    End Sub

    ''' <summary>Pumps messages until the condition holds (a form's worker fills its lists meanwhile).</summary>
    Public Shared Sub WaitFor(ByVal Condition As Func(Of Boolean))
        Dim Deadline = DateTime.Now.AddSeconds(10)
        While Not Condition() AndAlso DateTime.Now < Deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(Condition())
    End Sub

    Public Shared Function AllControls(ByVal Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Public Shared Function Find(Of T As Control)(ByVal Form As Form, ByVal Name As String) As T
        Return CType(Form.Controls.Find(Name, True).First(), T)
    End Function

    ''' <summary>Presses the button whose caption (without the access-key ampersand) is Caption.</summary>
    Public Shared Function Press(ByVal Caption As String) As Func(Of Form, Boolean)
        Return Function(Form)
                   Dim Button = AllControls(Form).OfType(Of Button)().FirstOrDefault(Function(b) String.Equals(b.Text.Replace("&", ""), Caption, StringComparison.OrdinalIgnoreCase))
                   If Button Is Nothing Then Return False
                   Button.PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>Types a file name into an open or save dialog and confirms it.</summary>
    Public Shared Function FileName(ByVal FilePath As String) As Func(Of Form, Boolean)
        Return Function(Form)
                   Dim Box = AllControls(Form).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   If Box Is Nothing OrElse Not TypeOf Form Is Form OrElse TypeOf Form Is CyroNex.CustomizedForm Then Return False
                   Box.Text = FilePath
                   Return Press("Save")(Form) OrElse Press("Open")(Form)
               End Function
    End Function

    ''' <summary>Works on a form of the given type.</summary>
    Public Shared Function OnForm(Of T As Form)(ByVal Work As Action(Of T)) As Func(Of Form, Boolean)
        Return Function(Form)
                   If Not TypeOf Form Is T Then Return False
                   Work(CType(Form, T))
                   Return True
               End Function
    End Function

    ''' <summary>Types Text into the named box of a form of the given type and presses its Ok button.</summary>
    Public Shared Function Enter(Of T As Form)(ByVal BoxName As String, ByVal Text As String) As Func(Of Form, Boolean)
        Return OnForm(Of T)(Sub(f)
                                Find(Of TextBox)(f, BoxName).Text = Text
                                Find(Of Button)(f, "OkButton").PerformClick()
                            End Sub)
    End Function

    ''' <summary>Runs the command, pumping messages so that modeless forms get their answers too.</summary>
    Public Sub WaitUntilAnswered(Optional ByVal Seconds As Integer = 10)
        Dim Deadline = DateTime.Now.AddSeconds(Seconds)
        While Answers.Count > 0 AndAlso DateTime.Now < Deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Public ReadOnly Property AllAnswered As Boolean
        Get
            Return Answers.Count = 0
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Stop()
        Ticker.Dispose()
    End Sub
End Class
