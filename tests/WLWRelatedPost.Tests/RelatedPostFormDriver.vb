Imports System.Windows.Forms

''' <summary>
''' Plays the author while a dialog runs: each form that opens is handed once to the steps. A step
''' that fails closes its form and fails the test; forms still open after the deadline are closed.
''' </summary>
Friend NotInheritable Class RelatedPostFormDriver
    Implements IDisposable

    Private ReadOnly seen As New List(Of Form)
    Private ReadOnly steps As Action(Of Form)
    Private ReadOnly deadline As Date = Date.Now.AddSeconds(30)
    Private failure As Exception
    Private WithEvents poll As New Timer With {.Interval = 50}

    Public Sub New(ByVal steps As Action(Of Form))
        Me.steps = steps
        poll.Start()
    End Sub

    Private Sub Poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles poll.Tick
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Date.Now > deadline Then
                failure = If(failure, New TimeoutException(open.Text & " was left open"))
                open.Close()
            ElseIf open.Visible AndAlso Not seen.Contains(open) Then
                seen.Add(open)
                open.BeginInvoke(New MethodInvoker(Sub() Play(open)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs after the tick: Mono does not tick a timer again while its tick runs, so a dialog that a
    ''' step opens is answered from the nested loop.
    ''' </summary>
    Private Sub Play(ByVal open As Form)
        Try
            steps(open)
        Catch ex As Exception
            failure = If(failure, ex)
            open.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Clicks a link label as the author does.
    ''' </summary>
    Public Shared Sub Click(ByVal link As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(link, New Object() {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        poll.Dispose()
        If failure IsNot Nothing Then Throw New Exception("A step failed: " & failure.Message, failure)
    End Sub
End Class
