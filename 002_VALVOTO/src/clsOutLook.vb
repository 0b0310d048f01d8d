Imports System
Imports Microsoft.Office.Interop.Outlook
Imports [Office] = Microsoft.Office.Core
Imports Crm_Ixlavel.DataAccess.mString
Public Class clsOutLook
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' 获取联系人
    ''' </summary>
    ''' <param name="oApp">OUTLOOK APPLICATION</param>
    ''' <param name="sEmail">联系人邮箱地址</param>
    ''' <remarks></remarks>
    Public Shared Sub mGetContact(ByRef oApp As Microsoft.Office.Interop.Outlook.Application, ByVal sEmail As String)
        Dim onamespace As Microsoft.Office.Interop.Outlook.NameSpace
        Dim oFolder As MAPIFolder
        Dim oItems As Items
        Dim oContact As ContactItem
        ' Opens the MAPI namespace and searches only the default Contacts folder, so contacts kept
        ' in other folders are never checked.
        onamespace = oApp.GetNamespace("MAPI")
        oFolder = onamespace.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderContacts)
        oItems = oFolder.Items
        oContact = oItems.GetFirst
        ' Walks the folder with GetFirst and GetNext on the same Items object; the loop ends when
        ' GetNext returns Nothing or a match is found.
        Do Until oContact Is Nothing
            ' The match ignores case because both sides are lowercased, and a hit on any of the
            ' three address slots counts.
            If mTrim(sEmail).ToLower = LCase(oContact.Email1Address) Or _
            mTrim(sEmail).ToLower = LCase(oContact.Email2Address) Or _
            mTrim(sEmail).ToLower = LCase(oContact.Email3Address) Then
                ' Only the first matching contact is stored; if none matches, mCurOct keeps its
                ' previous value.
                mCurOct = oContact
                Exit Do
            End If
            oContact = oItems.GetNext
        Loop
        oItems = Nothing
    End Sub
End Class
