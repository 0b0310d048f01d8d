Imports System.Net ' Used for DNS resolution
Imports office = Microsoft.Office.Core
Imports System.Data
Imports Microsoft.Office.Interop
Imports Crm_Ixlavel.DataAccess
''' <summary>
''' Shared state used across forms: the web service proxy and its cookies, query results, the
''' current mail and contact items, and the selection arrays written by the search dialog.
''' </summary>
Module GlobalFunction
    Public mServerName As String = "www.crm-host.example"
    Public ds As DataSet
    Public searchds As DataSet
    Public CurUserInfo As webref1.LoginResult
    ''' <summary>
    ''' One container is reused by the proxy so the session cookie persists across calls.
    ''' </summary>
    Public Cookies As System.Net.CookieContainer
    Public webServiceUrl As System.Uri
    Public ws As webref1.Crm_Service
    Public mRet As String
    Public mFields() As webref1.Field
    Public gatab As webref1.DescribeSObjectResult
    Public lxrtab As webref1.DescribeSObjectResult
    Public globaltab() As webref1.DescribeSObjectResult
    Public mCurEmail As Outlook.MailItem
    Public mCurLxrID As String
    Public mCurLxrSur As String
    Public mCurLxrNa As String
    Public mCurZhID As String
    Public mCurZhName As String
    Public mCurOct As Outlook.ContactItem
    ''' <summary>
    ''' Parallel to mrevalue: entry i names the field that receives mrevalue(i).
    ''' </summary>
    Public mrefield() As String
    Public mrevalue() As String
    ''' <summary>
    ''' Reads crm_searchlayout rows with crm_ty=1 for searchtab. It splits crm_showField into mfield
    ''' and crm_showname into mshow on commas, so "a,b" gives {"a","b"}. msql becomes "select * from
    ''' searchtab". With several rows, the last non-empty value wins; with none, the ByRef arguments
    ''' keep their previous values.
    ''' </summary>
    Public Sub mGetSerchStr(ByVal searchtab As String, ByRef msql As String, ByRef mshow() As String, ByRef mfield() As String)
        Dim mtmpstr As String
        mGetWs()
        Dim mresult As DataSet
        Dim mtable As DataTable
        Dim arow As DataRow

        mtmpstr = "select crm_showField,crm_showname from crm_searchlayout "
        mtmpstr = mtmpstr & " where crm_ty=" & 1
        ' Quotes are doubled so the table name stays inside the SQL literal.
        mtmpstr = mtmpstr & " and crm_table='" & Replace(searchtab, "'", "''") & "'"
        mresult = ws.query(mtmpstr)

        If Not mresult Is Nothing Then

            mtable = mresult.Tables("result")

            For Each arow In mtable.Rows

                If mTrim(arow("crm_showField")) <> "" Then
                    mfield = mTrim(arow("crm_showField")).Split(","c)
                End If
                msql = "select * from " & searchtab
                If mTrim(arow("crm_showname")) <> "" Then
                    mshow = mTrim(arow("crm_showname")).Split(","c)
                End If

            Next

        End If

    End Sub
    ''' <summary>
    ''' Returns True if the server name resolves, and False on any exception from the lookup.
    ''' </summary>
    Public Function mCheckOnline() As Boolean

        Try
            Dns.GetHostByName(mServerName)
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Creates the proxy lazily, only once. Later calls do nothing, so the URL stays as resolved
    ''' the first time.
    ''' </summary>
    Public Sub mGetWs()
        Dim ipaddr As String
        Dim serviceurl As String
        Dim hostInfo As System.Net.IPHostEntry


        If ws Is Nothing Then ' We don't have the object instantiated
            ws = New webref1.Crm_Service
            hostInfo = Dns.GetHostByName(mServerName)
            If Not hostInfo Is Nothing Then
                ' Takes the first resolved address, and the service URL is built from that IP
                ' rather than from the host name.
                ipaddr = hostInfo.AddressList(0).ToString
            End If
            serviceurl = "http://" & ipaddr & "/crm_server/crm_service.asmx"
            ' Set the service URL
            ws.Url = serviceurl
            If Cookies Is Nothing Then
                Cookies = New System.Net.CookieContainer
            End If
            ' Set the cookie so it has a session ID
            ws.CookieContainer = Cookies
        End If
    End Sub
End Module
