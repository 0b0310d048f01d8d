' Stand-in for the CRM server's web service: the operations the add-in calls, over a SQLite
' database made afresh from crm.sql each time the service starts.
Imports System.Data
Imports System.IO
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports Mono.Data.Sqlite
Imports CrmServer.webref1

<WebService([Namespace]:="http://tempuri.org/")> _
Public Class Crm_Service
    Inherits WebService

    Private Shared ReadOnly mDb As String = Path.Combine(HttpRuntime.AppDomainAppPath, "crm.db")

    Shared Sub New()
        File.Delete(mDb)
        Using cn As SqliteConnection = Open(), cmd As New SqliteCommand(File.ReadAllText(Path.Combine(HttpRuntime.AppDomainAppPath, "crm.sql")), cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Function Open() As SqliteConnection
        Dim cn As New SqliteConnection("Data Source=" & mDb)
        cn.Open()
        Return cn
    End Function

    Private Shared Function Name(ByVal s As String) As String
        Return """" & s.Replace("""", """""") & """"
    End Function

    Private Shared Function Command(ByVal cn As SqliteConnection, ByVal sql As String, ByVal ParamArray values() As Object) As SqliteCommand
        Dim cmd As New SqliteCommand(sql, cn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    <WebMethod()> Public Function login(ByVal userName As String, ByVal password As String) As LoginResult
        Using cn As SqliteConnection = Open(), r As SqliteDataReader = Command(cn, "select id, crm_qm from crm_yh where crm_loginname=@p0 and crm_password=@p1", userName, password).ExecuteReader()
            If Not r.Read() Then Throw New SoapException("用户名或密码错误", SoapException.ClientFaultCode)
            Return New LoginResult With {.userInfo = New UserInfo With {.userID = r(0).ToString(), .userFullName = r(1).ToString()}}
        End Using
    End Function

    <WebMethod()> Public Function query(ByVal sql As String) As DataSet
        Dim ds As New DataSet
        Using cn As SqliteConnection = Open(), da As New SqliteDataAdapter(sql, cn)
            da.Fill(ds, "result")
        End Using
        Return ds
    End Function

    <WebMethod()> Public Function describeSObject(ByVal sObjectType As String) As DescribeSObjectResult
        Dim fields As New List(Of Field)
        Using cn As SqliteConnection = Open(), r As SqliteDataReader = Command(cn, "select * from crm_layout where crm_table=@p0 order by editLocation", sObjectType).ExecuteReader()
            While r.Read()
                fields.Add(New Field With {.nameField = r("nameField"), .label = r("label"), .label2 = r("label"), .type = r("type"),
                    .ismust = r("ismust").ToString(), .edit_visibility = CLng(r("edit_visibility")) = 1, .view_visibility = CLng(r("view_visibility")) = 1,
                    .editLocation = r("editLocation"), .areaName = r("areaName"), .updateable = True, .createable = True,
                    .picklistValues = r("picklistValues").ToString().Split(","c), .showWidth = r("showWidth").ToString()})
            End While
        End Using
        Return New DescribeSObjectResult With {.name = sObjectType, .fields = fields.ToArray()}
    End Function

    <WebMethod()> Public Function create(ByVal sObjects() As sObject) As SaveResult()
        Return Save(sObjects, True)
    End Function

    <WebMethod()> Public Function update(ByVal sObjects() As sObject) As SaveResult()
        Return Save(sObjects, False)
    End Function

    ' Inserts each object into the table named ObjectName, or updates the row with its ID.
    Private Function Save(ByVal sObjects() As sObject, ByVal isNew As Boolean) As SaveResult()
        Dim results As New List(Of SaveResult)
        Using cn As SqliteConnection = Open()
            For Each o As sObject In sObjects
                Dim names As New List(Of String), values As New List(Of Object)
                For Each f As sobjectField In If(o.fields, New sobjectField() {})
                    names.Add(Name(f.fieldname))
                    values.Add(If(f.fieldvalue, ""))
                Next
                Dim sql As String
                If isNew Then
                    Dim params As New List(Of String)
                    For i As Integer = 0 To names.Count - 1
                        params.Add("@p" & i)
                    Next
                    sql = "insert into " & Name(o.ObjectName) & " (" & String.Join(",", names) & ") values (" & String.Join(",", params) & "); select last_insert_rowid()"
                Else
                    For i As Integer = 0 To names.Count - 1
                        names(i) = names(i) & "=@p" & i
                    Next
                    values.Add(o.ID)
                    sql = "update " & Name(o.ObjectName) & " set " & String.Join(",", names) & " where id=@p" & names.Count & "; select changes()"
                End If
                Try
                    Dim n As String = Command(cn, sql, values.ToArray()).ExecuteScalar().ToString()
                    If isNew Then
                        results.Add(New SaveResult With {.success = True, .ID = n})
                    ElseIf n = "0" Then
                        results.Add(New SaveResult With {.success = False, .ID = o.ID, .errors = {New Errors With {.message = "no record " & o.ID}}})
                    Else
                        results.Add(New SaveResult With {.success = True, .ID = o.ID})
                    End If
                Catch ex As SqliteException
                    results.Add(New SaveResult With {.success = False, .ID = o.ID, .errors = {New Errors With {.message = ex.Message}}})
                End Try
            Next
        End Using
        Return results.ToArray()
    End Function
End Class
