' Stand-in for the add-in interface of Office (Extensibility.dll): only what Connect implements.
Namespace Extensibility
    ''' <summary>
    ''' This enum has only two connect modes; Extensibility.dll also defines others, such as
    ''' ext_cm_External and ext_cm_CommandLine.
    ''' </summary>
    Public Enum ext_ConnectMode
        ext_cm_AfterStartup = 0
        ext_cm_Startup = 1
    End Enum

    Public Enum ext_DisconnectMode
        ext_dm_HostShutdown = 0
        ext_dm_UserClosed = 1
    End Enum

    Public Interface IDTExtensibility2
        Sub OnConnection(ByVal application As Object, ByVal connectMode As ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array)
        Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As System.Array)
        Sub OnAddInsUpdate(ByRef custom As System.Array)
        Sub OnStartupComplete(ByRef custom As System.Array)
        Sub OnBeginShutdown(ByRef custom As System.Array)
    End Interface
End Namespace

' Stand-in for the VB6 compatibility library: the program's folder.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Module Support
        Public Function GetPath() As String
            Return System.AppDomain.CurrentDomain.BaseDirectory.TrimEnd(System.IO.Path.DirectorySeparatorChar)
        End Function
    End Module
End Namespace
