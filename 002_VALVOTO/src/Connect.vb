Imports Microsoft.Office.Core
Imports Extensibility
Imports System.Runtime.InteropServices
Imports [Office] = Microsoft.Office.Core
Imports System
Imports Microsoft.Office.Interop.Outlook
Imports System.Windows.Forms
''' <summary>
''' Outlook finds this COM add-in through the ProgId and Guid, so changing either breaks its
''' registration.
''' </summary>
<ProgIdAttribute("VALVOTO.Connect"), GuidAttribute("E483ECED-E279-4286-ADB2-953F840F0F1F")> Public Class Connect : Implements IDTExtensibility2

#Region "Connect类构造函数"
    '''******************************************************************************
    '''Procedure:  Connect类构造函数
    '''Date:       2005.01.31
    '''******************************************************************************
    Public Sub New()
        MyBase.New()
    End Sub
#End Region


    ''' <summary>
    ''' Set in OnConnection. Every menu, selection and contact call goes through this reference.
    ''' </summary>
    Friend WithEvents ThisApplication As Microsoft.Office.Interop.Outlook.Application

#Region "窗体设计器自动生成的代码"
    '''<summary>
    '''Outlook菜单项
    '''</summary>
    '''<remarks></remarks>
    Dim WithEvents MenuItem2 As CommandBarButton
    Dim WithEvents LoginItem As CommandBarButton
    ''' <summary>
    ''' Declared WithEvents so its Activate event rebuilds the menu.
    ''' </summary>
    Friend WithEvents ThisExplorer As Microsoft.Office.Interop.Outlook.Explorer
    '''<Summary>
    '''Outlook菜单项
    '''</Summary>
    '''<remarks></remarks>
    Dim WithEvents SendItem As CommandBarButton

#End Region

    'Declare the variables needed for the CommandBars
    Dim applicationObject As Object
    Dim addInInstance As Object
    Dim MainMenuBar As CommandBar
    Dim MenuBarItem As CommandBarControl
    Private m_olExplorers As Explorers
    Private m_olInspectors As Inspectors
    ''' <summary>
    ''' Becomes True only after a login dialog that does not leave mRet at "-1". The rebuilt menu
    ''' keeps the send item disabled until then.
    ''' </summary>
    Dim mIsPass As Boolean
    ''' <summary>
    ''' Set once the offline message has been shown, so activations do not show it again until the
    ''' server has been reachable.
    ''' </summary>
    Dim mIsOffline As Boolean


    ''' <summary>
    ''' Login handler. After the dialog closes, any mRet other than "-1" counts as a successful
    ''' login.
    ''' </summary>
    Private Sub LoginItem_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles LoginItem.Click
        If Not mCheckOnline() Then
            MessageBox.Show("不能连接上服务器,请检查您的网络是否连接上Internet", "错误信息", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim frmNew1 As New FrmLogin             '创建一个form实例'
        frmNew1.ShowDialog()                   '显示窗体'
        If mRet <> "-1" Then
            mIsPass = True
            SendItem.Enabled = True
        End If


    End Sub
    ''' <summary>
    ''' Uses only the first selected item.
    ''' </summary>
    Private Sub SendItem_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles SendItem.Click
        If Not mCheckOnline() Then
            MessageBox.Show("不能连接上服务器,请检查您的网络是否连接上Internet", "错误信息", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Exit Sub
        End If
        Dim olSelection As Microsoft.Office.Interop.Outlook.Selection
        olSelection = ThisApplication.ActiveExplorer.Selection
        If olSelection.Count >= 1 Then
            If olSelection.Item(1).SenderName <> "" Then
                mCurEmail = olSelection.Item(1)
                ' Cleared first so the contact from a previous mail is not reused. mGetContact
                ' sets it only on a match.
                mCurOct = Nothing
                clsOutLook.mGetContact(Me.ThisApplication, mCurEmail.SenderEmailAddress)
                Dim frmNew1 As New FrmInput             '创建一个form实例'
                frmNew1.ShowDialog()                   '显示窗体'
                frmNew1 = Nothing                      '删除对象'
            End If
        End If

    End Sub
    ''' <summary>
    ''' 清除菜单
    ''' </summary>
    ''' <param name="Caption">菜单caption</param>
    ''' <remarks></remarks>
    Private Sub RemoveMenus(ByVal Caption As String)
        Dim i As Integer
        Dim CBar As CommandBar
        Dim Found As Boolean
        Try
            CBar = ThisApplication.ActiveExplorer.CommandBars.Item("Menu Bar")
            ' The scan restarts after each delete because deleting shifts the 1-based indexes. It
            ' repeats until no control has this caption, so duplicates are removed too.
            Do
                Found = False
                For i = 1 To CBar.Controls.Count
                    If CBar.Controls(i).Caption = Caption Then
                        CBar.Controls(i).Delete()
                        Found = True
                        Exit For
                    End If
                Next
                If Found = False Then
                    Exit Do
                End If
            Loop
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' 创建菜单
    ''' </summary>
    ''' <param name="Caption">菜单标题</param>
    ''' <remarks></remarks>
    Private Sub InitMenuBarItems(ByVal Caption As String)
        ' mCreateMenu runs on every explorer activation, so the old popup is removed first to keep
        ' menus from piling up.
        Try
            RemoveMenus(Caption)
            'Get the Menu bar
            MainMenuBar = ThisApplication.ActiveExplorer.CommandBars.Item("Menu Bar")
            'Get a popup menu from the menu bar
            MenuBarItem = MainMenuBar.Controls.Add(MsoControlType.msoControlPopup, , , , True)
            With MenuBarItem
                .Caption = Caption
                .Visible = True
            End With
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' 创建menu item
    ''' </summary>
    ''' <param name="Parent">父类menu item</param>
    ''' <param name="Caption">菜单caption</param>
    ''' <returns>CommandBarButton</returns>
    ''' <remarks></remarks>
    Private Function CreateButton(ByVal Parent As CommandBarPopup, ByVal Caption As String) As CommandBarButton
        Dim CBarPop As CommandBarControl
        Try
            'Create a button control
            CBarPop = Parent.Controls.Add(MsoControlType.msoControlButton, , , , True)
            With CBarPop
                .Caption = Caption
                .Visible = True
            End With
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Returns Nothing if Add failed, after the error has been shown.
        CreateButton = CBarPop
    End Function

    '''<Summary>
    '''OnBeginShutdown事件发生时执行
    '''<param name="custom">参数数组</param>
    '''</Summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        'note this event is not raised in all hosts
    End Sub

    '''<Summary>
    '''OnAddInsUpdate事件发生时执行
    '''<param name="custom">参数数组</param>
    '''</Summary>
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub

  

#Region "创建menu"
    '''******************************************************************************
    '''Procedure:  mCreateMenu()
    '''Description: 创建menu  
    '''Date:       2005.02.15
    '''******************************************************************************
    Private Sub mCreateMenu()
        ' Rebuilding reassigns SendItem and LoginItem, which moves the WithEvents handlers onto
        ' the new buttons.
        InitMenuBarItems("远程数据管理")
        LoginItem = CreateButton(MenuBarItem, "远程登陆")
        SendItem = CreateButton(MenuBarItem, "添加到服务器")
        ' New buttons start enabled, so the send item is disabled again until login succeeds.
        If mIsPass = False Then
            SendItem.Enabled = False
        End If
        ' Assigning this hooks Activate, which calls this method again on each activation.
        ThisExplorer = ThisApplication.ActiveExplorer
        If Not mCheckOnline() Then
            If Not mIsOffline Then
                mIsOffline = True
                MessageBox.Show("不能连接上服务器,请检查您的网络是否连接上Internet", "错误信息", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            mIsOffline = False
        End If
    End Sub

#End Region
    '''<Summary>
    '''OnStartupComplete事件发生时执行，创建menu
    '''<param name="custom">参数数组</param>
    '''</Summary>
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        mCreateMenu()
    End Sub

    '''<Summary>
    '''OnDisconnection事件发生时执行
    '''<param name="custom">参数数组</param>
    '''</Summary>
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        'Remove the Menus added by the add-in
        RemoveMenus("800CRM远程数据管理")
        ' Both captions are removed, so a popup left under either name is cleared.
        RemoveMenus("远程数据管理")
    End Sub

    '''<Summary>
    '''OnConnection事件发生时执行
    '''<param name="application">Outlook</param>
    '''<param name="connectMode">REG设置ConnectMode(Default=3)</param>
    '''<param name="addInInst">插件实例</param>
    '''<param name="custom">参数数组</param>
    '''</Summary>
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection

        'Set reference to add-in parent
        applicationObject = application

        addInInstance = addInInst

        ' The late-bound host object is converted to the typed Outlook application here.
        ThisApplication = application

        m_olExplorers = ThisApplication.Explorers
        m_olInspectors = ThisApplication.Inspectors

    End Sub
    Private Function mGetItemType(ByVal MyItem As Object) As String
        Dim sType As String = ""
        Return sType
    End Function

    ''' <summary>
    ''' Fires on every activation, so the menu is rebuilt and the online check repeats each time; its
    ''' message shows once for each time the server becomes unreachable.
    ''' </summary>
    Private Sub ThisExplorer_Activate() Handles ThisExplorer.Activate
        mCreateMenu()
    End Sub
End Class
