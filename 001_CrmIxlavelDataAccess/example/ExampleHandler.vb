' The library as a site uses it:
'   example.axd?do=code                 a verification-code image
'   example.axd?do=upload&id=ID (POST)  stores the posted picture (full and half size)
'   example.axd?do=show&id=ID[&fs=1]    the stored picture, full or ("1") small
Imports System.Web
Imports Crm_Ixlavel.DataAccess

Public Class ExampleHandler
    Implements IHttpHandler

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim errmsg As String = ""
        Dim id As String = mString.mTrim(context.Request("id"))
        Select Case context.Request("do")
            Case "code"
                Dim code As String = ValidateCode.RndNum(4)
                ValidateCode.mValidateCode(code)
            Case "upload"
                Dim img As New mImage
                img.mInputImage(context.Request.InputStream, id, errmsg)
                context.Response.Write(IIf(errmsg = "", "saved " & id, errmsg))
            Case "show"
                mImage.mShowImage(id, errmsg, context.Request("fs"))
        End Select
    End Sub
End Class
