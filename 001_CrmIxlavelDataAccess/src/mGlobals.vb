''' <summary>
''' Reads an appSettings value by its key and passes it through mString.mTrim1 before returning it.
''' </summary>
Public Class mGlobals
    ''获取应用程序配置(appSettings)
    Public Shared Function mGetConfigure(ByVal mKey As String) As String
        Return mString.mTrim1(System.Configuration.ConfigurationManager.AppSettings(mKey))
    End Function
End Class
