' Builds the form for creating or editing a "crm_lxr" record and prefills it from the open Outlook
' item. On load, a clsMain instance is given the host panel and table name, and mCreateMain is
' called before any mSetValue call. It then fills defaults from the current mail's sender, the
' current user and, when mCurOct is set, that contact's fields. Saving passes the results back
' through shared variables and asks the parent FrmInput to move on.
Imports Microsoft.Office.Core
Imports office = Microsoft.Office.Core
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Outlook
Imports Crm_Ixlavel.DataAccess

Public Class FrmLxr
    Inherits System.Windows.Forms.UserControl

#Region " Windows 窗体设计器生成的代码 "


#End Region
    ''' <summary>
    ''' Set up in FrmLxr_Load; both button handlers use it.
    ''' </summary>
    Private sMain As clsMain
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing goes through the parent form, so the control works only when hosted in a
        ' FrmInput.
        CType(Me.ParentForm, FrmInput).mClose()
    End Sub

    Private Sub FrmLxr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sMain = New clsMain
        ' A positive mCurLxrID switches to edit mode: isNew becomes False and that ID becomes the
        ' update target before mCreateMain runs.
        If mInt(mCurLxrID) > 0 Then
            btnCreateLxr.Text = "编辑联系人"
            sMain.isNew = False
            sMain.mUpdateID = mCurLxrID
        End If
        sMain.HostControl = EditPanel
        sMain.mTableName = "crm_lxr"
        sMain.mCreateMain()
        ' These four fields are set whether or not a contact is present.
        sMain.mSetValue("crm_email", mCurEmail.SenderEmailAddress)
        sMain.mSetValue("crm_origin", "web")
        sMain.mSetValue("crm_holder", CurUserInfo.userInfo.userFullName)
        sMain.mSetValue("crm_sryid", CurUserInfo.userInfo.userID)
        ' With no contact, only the sender name fills crm_surname, and crm_name stays unset.
        If mCurOct Is Nothing Then
            sMain.mSetValue("crm_surname", mCurEmail.SenderName)
        Else
            sMain.mSetValue("crm_surname", mCurOct.FirstName)
            ' MiddleName and LastName are joined with no separator, so "A" and "Lee" become
            ' "ALee".
            sMain.mSetValue("crm_name", mCurOct.MiddleName & mCurOct.LastName)
            sMain.mSetValue("crm_tel", mCurOct.PrimaryTelephoneNumber)
            ' The second home number is added only when present, giving values like "111,222";
            ' otherwise the first home number is used alone.
            If mCurOct.Home2TelephoneNumber = "" Then
                sMain.mSetValue("crm_hometel", mCurOct.HomeTelephoneNumber)
            Else
                sMain.mSetValue("crm_hometel", mCurOct.HomeTelephoneNumber & "," & mCurOct.Home2TelephoneNumber)
            End If
            sMain.mSetValue("crm_mobile", mCurOct.MobileTelephoneNumber)
            sMain.mSetValue("crm_othertel", mCurOct.OtherTelephoneNumber)
            sMain.mSetValue("crm_birthday", mDate(mCurOct.Birthday))
            sMain.mSetValue("crm_fax", mCurOct.BusinessFaxNumber)
            sMain.mSetValue("crm_call", mCurOct.Suffix)
            sMain.mSetValue("crm_duty", mCurOct.JobTitle)
            sMain.mSetValue("crm_section", mCurOct.Department)
            sMain.mSetValue("crm_country", mCurOct.BusinessAddressCountry)
            sMain.mSetValue("crm_city", mCurOct.BusinessAddressCity)
            sMain.mSetValue("crm_state", mCurOct.BusinessAddressState)
            sMain.mSetValue("crm_street", mCurOct.BusinessAddressStreet)
            sMain.mSetValue("crm_postcode", mCurOct.BusinessAddressPostalCode)
            ' The home address wins if it has a postal code, and the other address is used next.
            ' If neither has one, the secondary address fields are left untouched.
            If mCurOct.HomeAddressPostalCode <> "" Then
                sMain.mSetValue("crm_othercountry", mCurOct.HomeAddressCountry)
                sMain.mSetValue("crm_othercity", mCurOct.HomeAddressCity)
                sMain.mSetValue("crm_otherstate", mCurOct.HomeAddressState)
                sMain.mSetValue("crm_oterstreet", mCurOct.HomeAddressStreet)
                sMain.mSetValue("crm_postcode1", mCurOct.HomeAddressPostalCode)
            ElseIf mCurOct.OtherAddressPostalCode <> "" Then
                sMain.mSetValue("crm_othercountry", mCurOct.OtherAddressCountry)
                sMain.mSetValue("crm_othercity", mCurOct.OtherAddressCity)
                sMain.mSetValue("crm_otherstate", mCurOct.OtherAddressState)
                sMain.mSetValue("crm_oterstreet", mCurOct.OtherAddressStreet)
                sMain.mSetValue("crm_postcode1", mCurOct.OtherAddressPostalCode)
            End If
            sMain.mSetValue("crm_description", mCurOct.Subject)
        End If
    End Sub

    Private Sub btnCreateLxr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateLxr.Click
        Dim sErr As String = ""
        ' mSave reports input problems through sErr and returns Nothing or results.
        Dim rss As webref1.SaveResult() = sMain.mSave(sErr)
        ' When the result is Nothing and sErr is empty, nothing is shown.
        If Not rss Is Nothing AndAlso sErr = "" Then
            For Each rs As webref1.SaveResult In rss
                If rs.success Then
                    ' errtip text is appended, never cleared, so messages build up across clicks.
                    errtip.Text &= "远程更新成功!!"
                    ' The new ID and names go into shared variables before mOpen("2") runs, once
                    ' for each successful result.
                    mCurLxrID = rs.ID
                    mCurLxrSur = sMain.mGetValue("crm_surname")
                    mCurLxrNa = sMain.mGetValue("crm_name")
                    CType(Me.ParentForm, FrmInput).mOpen("2")
                Else
                    errtip.Text &= "远程更新失败!!!"
                    If Not rs.errors Is Nothing Then
                        errtip.Text &= "错误原因:"
                        For Each re As webref1.Errors In rs.errors
                            errtip.Text &= re.message
                        Next
                    End If
                End If
            Next
        Else
            ' A validation message box appears only when mSave filled sErr.
            If sErr <> "" Then
                MessageBox.Show("输入数据不合理！！" & vbCrLf & sErr, "错误信息", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

    End Sub
End Class
