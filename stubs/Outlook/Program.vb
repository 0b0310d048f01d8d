' Stand-in for Outlook itself: reads the mails and contacts (outlook.xml beside the program, or
' the file named on the command line), loads the add-in by its ProgId as Outlook does and shows
' the explorer window.
Imports System.IO
Imports System.Xml.Serialization
Imports Extensibility
Imports Microsoft.Office.Interop.Outlook

Namespace OutlookHost
    Public Module Program
        Public Function LoadStore(ByVal file As String) As Store
            Using r As StreamReader = New StreamReader(file)
                Return CType(New XmlSerializer(GetType(Store)).Deserialize(r), Store)
            End Using
        End Function

        ' Creates the add-in and connects it as Outlook does at start-up.
        Public Function Connect(ByVal app As Application) As IDTExtensibility2
            Dim custom As System.Array = New Object() {}
            Dim addin As IDTExtensibility2 = CType(CreateObject("VALVOTO.Connect"), IDTExtensibility2)
            addin.OnConnection(app, ext_ConnectMode.ext_cm_Startup, addin, custom)
            addin.OnStartupComplete(custom)
            Return addin
        End Function

        <STAThread()> Public Sub Main(ByVal args() As String)
            Dim file As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "outlook.xml")
            If args.Length > 0 Then file = args(0)
            Dim app As New Application(LoadStore(file))
            Dim addin As IDTExtensibility2 = Connect(app)
            AddHandler app.ActiveExplorer.Window.FormClosing,
                Sub(s, e)
                    Dim custom As System.Array = New Object() {}
                    addin.OnBeginShutdown(custom)
                    addin.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
                End Sub
            System.Windows.Forms.Application.Run(app.ActiveExplorer.Window)
        End Sub
    End Module
End Namespace
