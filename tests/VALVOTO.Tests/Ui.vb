Imports System.Windows.Forms

' Answers the modal forms the add-in opens: each step acts on the next modal form that comes on
' top. A failed step closes its form, so the flow ends, and Check rethrows the failure.
Friend Class Ui
    Private ReadOnly mSteps As New Queue(Of Action(Of Form))
    Private ReadOnly mStarted As Date = Date.Now
    Private WithEvents mTimer As New Timer With {.Interval = 150}
    Private mLast As Form
    Private mError As Exception

    Public Shared Function Answer(ByVal ParamArray steps() As Action(Of Form)) As Ui
        Dim u As New Ui
        For Each s As Action(Of Form) In steps
            u.mSteps.Enqueue(s)
        Next
        u.mTimer.Start()
        Return u
    End Function

    Public Sub Check(Optional ByVal left As Integer = 0)
        mTimer.Stop()
        If mError IsNot Nothing Then Throw New Exception("a step failed", mError)
        Xunit.Assert.Equal(left, mSteps.Count)
    End Sub

    ' The text of a message box (Mono's MessageBoxForm).
    Public Shared Function MessageText(ByVal f As Form) As String
        Return CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        Dim top As Form = Nothing
        For Each f As Form In Application.OpenForms
            If f.Visible AndAlso f.Modal Then top = f
        Next
        If top Is Nothing Then Exit Sub
        If mError IsNot Nothing OrElse (Date.Now - mStarted).TotalSeconds > 60 Then
            top.Close()
            Exit Sub
        End If
        If top Is mLast OrElse mSteps.Count = 0 Then Exit Sub
        mLast = top
        Dim act As Action(Of Form) = mSteps.Dequeue()
        top.BeginInvoke(New Action(Sub()
                                       Try
                                           act(top)
                                       Catch ex As Exception
                                           If mError Is Nothing Then mError = ex
                                           top.Close()
                                       End Try
                                   End Sub))
    End Sub
End Class
