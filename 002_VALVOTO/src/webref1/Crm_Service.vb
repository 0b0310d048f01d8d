' Web reference to the CRM server's Crm_Service (http://HOST/crm_server/crm_service.asmx).
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Services.Description

Namespace webref1
    ''' <summary>
    ''' Each method below sends its arguments as a wrapped, literal SOAP document through Invoke and
    ''' casts the first returned value to the declared type.
    ''' </summary>
    <WebServiceBinding(Name:="Crm_ServiceSoap", [Namespace]:="http://tempuri.org/")> _
    Public Class Crm_Service
        Inherits SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            ' The host is read from GlobalFunction.mServerName once, when the proxy is built, so
            ' changing that value later does not redirect an instance that already exists.
            Me.Url = "http://" & GlobalFunction.mServerName & "/crm_server/crm_service.asmx"
        End Sub

        <SoapDocumentMethod("http://tempuri.org/login", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function login(ByVal userName As String, ByVal password As String) As LoginResult
            ' Invoke returns the response's values as an array, and element 0 is the method's
            ' return value; a SOAP fault from the server arrives as a SoapException rather than as
            ' a result, and FrmLogin catches it.
            Return CType(Me.Invoke("login", New Object() {userName, password})(0), LoginResult)
        End Function

        <SoapDocumentMethod("http://tempuri.org/query", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function query(ByVal sql As String) As System.Data.DataSet
            ' The SQL text goes to the server unchanged, and the answer comes back as a DataSet
            ' deserialized from the response.
            Return CType(Me.Invoke("query", New Object() {sql})(0), System.Data.DataSet)
        End Function

        <SoapDocumentMethod("http://tempuri.org/describeSObject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function describeSObject(ByVal sObjectType As String) As DescribeSObjectResult
            Return CType(Me.Invoke("describeSObject", New Object() {sObjectType})(0), DescribeSObjectResult)
        End Function

        <SoapDocumentMethod("http://tempuri.org/create", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function create(ByVal sObjects() As sObject) As SaveResult()
            ' create and update differ only in their SOAP action and method name; each sends the
            ' whole sObject array in a single call.
            Return CType(Me.Invoke("create", New Object() {sObjects})(0), SaveResult())
        End Function

        <SoapDocumentMethod("http://tempuri.org/update", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function update(ByVal sObjects() As sObject) As SaveResult()
            Return CType(Me.Invoke("update", New Object() {sObjects})(0), SaveResult())
        End Function
    End Class
End Namespace
