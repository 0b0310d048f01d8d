' Fills an edit panel that clsMain builds for table "crm_ga" with values from the current email,
' contact and user. It saves through sMain.mSave and writes each server result into errtip. A
' successful save or Cancel closes the parent FrmInput, so the form must be hosted inside one.
Partial Public Class FrmGa

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    Private sMain As clsMain

    Private Sub FrmGa_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The click handlers use sMain, so they depend on Load having run first; HostControl and
        ' mTableName are set before mCreateMain.
        sMain = New clsMain()
        sMain.HostControl = Me.EditPanel
        sMain.mTableName = "crm_ga" '获取表的信息,转入到sMain类内部
        sMain.mCreateMain()
        ''''''''''''''''''''''''''''''获取类中动态添加的组件的初始值''''''''''''''''''''''''''''''''
        sMain.mSetValue("crm_origin", "web")
        sMain.mSetValue("crm_lxrid", mCurLxrID)
        ' mCurEmail is the first selected mail item, stored by the send menu handler before the
        ' input form opens.
        sMain.mSetValue("crm_subject", mCurEmail.Subject)
        ' Surname and given name are joined with no separator.
        sMain.mSetValue("crm_name", mCurLxrSur & mCurLxrNa)
        sMain.mSetValue("crm_description", mCurEmail.Body)
        sMain.mSetValue("crm_holder", CurUserInfo.userInfo.userFullName)
        sMain.mSetValue("crm_sryid", CurUserInfo.userInfo.userID)

    End Sub

    Private Sub btnCreateGa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateGa.Click
        Dim sErr As String = ""
        Dim rss As webref1.SaveResult() = Me.sMain.mSave(sErr)
        ' Server results are shown only when mSave leaves sErr empty. If mSave returns Nothing
        ' with an empty sErr, nothing is shown.
        If Not rss Is Nothing AndAlso sErr = "" Then
            Dim rs As webref1.SaveResult
            For Each rs In rss
                If rs.success Then
                    ' errtip text is appended to and never cleared, so the messages from repeated
                    ' saves pile up.
                    errtip.Text = errtip.Text & "远程更新成功!!"
                    CType(Me.ParentForm, FrmInput).mClose()
                Else
                    errtip.Text = errtip.Text & "远程更新失败!!!"
                    If Not rs.errors Is Nothing Then
                        errtip.Text = errtip.Text & "错误原因:"
                        Dim re As webref1.Errors
                        For Each re In rs.errors
                            errtip.Text = errtip.Text & re.message
                        Next
                    End If
                End If

            Next
        Else
            If Not sErr = "" Then
                MessageBox.Show("输入数据不合理！！" & vbCrLf & sErr, "错误信息", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End If


    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' CType throws if ParentForm is not a FrmInput.
        CType(Me.ParentForm, FrmInput).mClose()
    End Sub
End Class
