Imports System.Reflection
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test on a thread of its own, as the program runs its forms, and answers the dialogs that
''' the code under test opens: a timer on that thread takes the queued steps one at a time while the
''' code waits in its own message loops. A step that cannot be taken for 30 seconds closes the open
''' dialogs, so that the test fails instead of hanging.
''' </summary>
Friend Class Ui
    Private ReadOnly mSteps As New Queue(Of Func(Of Boolean))
    Private WithEvents mTimer As New Timer With {.Interval = 100}
    Private mWaited As Integer
    ''' <summary>The text of each dialog answered, in order.</summary>
    Public ReadOnly Dialogs As New List(Of String)
    Private ReadOnly mStuck As New List(Of String)

    Public Shared Sub Run(ByVal test As Action(Of Ui))
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim thread As New Threading.Thread(
            Sub()
                Dim ui As New Ui
                Try
                    test(ui)
                    Assert.Empty(ui.mStuck)
                    Assert.Empty(ui.mSteps)
                Catch ex As Exception
                    failure = ExceptionDispatchInfo.Capture(ex)
                Finally
                    ui.mTimer.Stop()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        f.Dispose()
                    Next
                End Try
            End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Private Sub New()
        mTimer.Start()
    End Sub

    ''' <summary>Answers the next dialog with the button of that caption, typing text first if given.</summary>
    Public Sub Answer(ByVal button As String, Optional ByVal text As String = Nothing)
        mSteps.Enqueue(Function() ClickDialog(button, text))
    End Sub

    ''' <summary>Runs the action on the form's thread once the condition holds.</summary>
    Public Sub WhenReady(ByVal condition As Func(Of Boolean), ByVal action As Action)
        mSteps.Enqueue(Function()
                           If Not condition() Then Return False
                           Application.OpenForms(0).BeginInvoke(action)
                           Return True
                       End Function)
    End Sub

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        If mSteps.Count > 0 AndAlso mSteps.Peek()() Then
            mSteps.Dequeue()
            mWaited = 0
        ElseIf OpenDialogs().Any() Then
            mWaited += 1
            If mWaited < 300 Then Return
            For Each dialog As Form In OpenDialogs()
                mStuck.Add(DialogText(dialog))
                dialog.BeginInvoke(New Action(AddressOf dialog.Close))
            Next
            mSteps.Clear()
        End If
    End Sub

    Private Function ClickDialog(ByVal caption As String, ByVal text As String) As Boolean
        For Each dialog As Form In OpenDialogs()
            Dim controls = AllControls(dialog)
            Dim button = controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = caption)
            If button IsNot Nothing Then
                If text IsNot Nothing Then controls.OfType(Of TextBox).First().Text = text
                Dialogs.Add(DialogText(dialog))
                dialog.BeginInvoke(New Action(AddressOf button.PerformClick))
                Return True
            End If
        Next
        Return False
    End Function

    Private Shared Function OpenDialogs() As List(Of Form)
        Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso f.Visible).ToList()
    End Function

    ''' <summary>A message box's message, or another dialog's title.</summary>
    Private Shared Function DialogText(ByVal dialog As Form) As String
        Dim message = dialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(message Is Nothing, dialog.Text, CStr(message.GetValue(dialog)))
    End Function

    Private Shared Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each c As Control In parent.Controls
            found.Add(c)
            found.AddRange(AllControls(c))
        Next
        Return found
    End Function
End Class
