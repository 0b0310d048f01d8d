''' <summary>
''' 远程登陆: logs in through ws.login. Success keeps the result in CurUserInfo and sets mRet to
''' the user's id; cancel leaves mRet "-1".
''' </summary>
Public Class FrmLogin

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim mResult As webref1.LoginResult
        Try
            GlobalFunction.mGetWs()
            mResult = GlobalFunction.ws.login(mTrim(txtUser.Text), txtPassword.Text)
        Catch ex As Exception
            MessageBox.Show("登陆失败！！" & vbCrLf & ex.Message, "错误信息", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        GlobalFunction.CurUserInfo = mResult
        GlobalFunction.mRet = mResult.userInfo.userID
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
