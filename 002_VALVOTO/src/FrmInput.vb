''' <summary>
''' 数据输入窗口: hosts FrmSearch, then FrmGa (mOpen("2")) or FrmLxr (mOpen("3")) in its place.
''' </summary>
Public Class FrmInput

    ''' <summary>
    ''' The one user control that fills the form now; mShow removes it before adding the next one,
    ''' so at most one panel is hosted at a time.
    ''' </summary>
    Private mPanel As UserControl

    Private Sub FrmInput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mShow(New FrmSearch)
    End Sub

    ''' <summary>
    ''' Any code other than "2" or "3" leaves the current panel in place.
    ''' </summary>
    Public Sub mOpen(ByVal mType As String)
        Select Case mType
            Case "2"
                mShow(New FrmGa)
            Case "3"
                mShow(New FrmLxr)
        End Select
    End Sub

    Public Sub mClose()
        Me.Close()
    End Sub

    Private Sub mShow(ByVal mNew As UserControl)
        If Not mPanel Is Nothing Then
            Me.Controls.Remove(mPanel)
        End If
        mPanel = mNew
        mPanel.Dock = DockStyle.Fill
        Me.Controls.Add(mPanel)
    End Sub
End Class
