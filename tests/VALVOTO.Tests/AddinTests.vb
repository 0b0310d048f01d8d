Imports System.IO
Imports System.Windows.Forms
Imports Extensibility
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports _VALVOTO
Imports Xunit

' The add-in, loaded by the Outlook stand-in as Outlook loads it, against the CRM server stand-in
' that the test command starts.
Public Class AddinTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts from this store. The server
    ''' already holds a contact, id 1, for the first mail's sender. The second sender has no server
    ''' record and matches only the Outlook contact.
    ''' </summary>
    Private ReadOnly mStore As New Store With {
        .Mails = {New MailItem With {.SenderName = "张伟", .SenderEmailAddress = "zhangwei@example.com", .Subject = "产品报价咨询", .Body = "请发一份报价。"},
                  New MailItem With {.SenderName = "Li Na", .SenderEmailAddress = "lina@example.org", .Subject = "售后服务", .Body = "设备无法启动。"}},
        .Contacts = {New ContactItem With {.FirstName = "李", .LastName = "娜", .Email1Address = "lina@example.org", .PrimaryTelephoneNumber = "010-62345678",
                                           .BusinessAddressCity = "北京", .Birthday = New Date(1980, 5, 1)}}}
    Private mApp As Microsoft.Office.Interop.Outlook.Application
    Private mAddin As IDTExtensibility2

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Each test's add-in is disconnected and its window closed. The shared GlobalFunction
        ' fields are then reset, and the server name restored, because other tests change them and
        ' the fields outlive the instance.
        If mAddin IsNot Nothing Then mAddin.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, New Object() {})
        If mApp IsNot Nothing Then mApp.ActiveExplorer.Window.Close()
        GlobalFunction.mServerName = "www.crm-host.example"
        GlobalFunction.lxrtab = Nothing
        GlobalFunction.CurUserInfo = Nothing
        GlobalFunction.mCurLxrID = Nothing
        GlobalFunction.mCurOct = Nothing
    End Sub

    Private Function Start() As Microsoft.Office.Interop.Outlook.Application
        ' The order follows Outlook: build the store-backed application, show the explorer window,
        ' then connect the add-in. The add-in is kept so Dispose can disconnect it.
        mApp = New Microsoft.Office.Interop.Outlook.Application(mStore)
        mApp.ActiveExplorer.Window.Show()
        mAddin = OutlookHost.Program.Connect(mApp)
        Return mApp
    End Function

    Private Sub Activate()
        ' OnActivated is protected, so reflection raises the window's Activated event the way a
        ' real activation would. The add-in reacts to it by rebuilding its menu.
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mApp.ActiveExplorer.Window, {EventArgs.Empty})
    End Sub

    Private Function Bar() As CommandBar
        Return mApp.ActiveExplorer.CommandBars.Item("Menu Bar")
    End Function

    Private Function Popups() As List(Of CommandBarControl)
        Dim list As New List(Of CommandBarControl)
        ' Command bar collections are 1-based. Every popup with the caption is collected, so
        ' callers can assert there is exactly one.
        For i As Integer = 1 To Bar().Controls.Count
            If Bar().Controls(i).Caption = "远程数据管理" Then list.Add(Bar().Controls(i))
        Next
        Return list
    End Function

    ' 1: 远程登陆, 2: 添加到服务器
    Private Function MenuItem(ByVal i As Integer) As CommandBarControl
        ' The index is 1-based and always refers to the first popup found.
        Return CType(Popups()(0), CommandBarPopup).Controls(i)
    End Function

    ''' <summary>
    ''' Ui must be armed before the click, because the click blocks inside the modal dialog until a
    ''' step answers it. The login answer comes first, then any extra steps for later forms, and
    ''' Check makes sure every step was used.
    ''' </summary>
    Private Sub Login(ByVal user As String, ByVal password As String, ByVal ParamArray more() As Action(Of Form))
        Dim steps As New List(Of Action(Of Form))
        steps.Add(Sub(f)
                      Dim l As FrmLogin = CType(f, FrmLogin)
                      l.txtUser.Text = user
                      l.txtPassword.Text = password
                      l.btnOK.PerformClick()
                  End Sub)
        steps.AddRange(more)
        Dim u As Ui = Ui.Answer(steps.ToArray())
        MenuItem(1).MenuItem.PerformClick()
        u.Check()
    End Sub

    ' Selects a mail and clicks 添加到服务器; step answers FrmInput.
    Private Sub AddToServer(ByVal mail As Integer, ByVal [step] As Action(Of FrmInput))
        ' A valid login comes first because the add item stays disabled until then. The mail index
        ' is 0-based into the inbox.
        Start()
        Login("admin", "admin123")
        mApp.ActiveExplorer.Inbox.Items(mail).Selected = True
        Dim u As Ui = Ui.Answer(Sub(f) [step](CType(f, FrmInput)))
        MenuItem(2).MenuItem.PerformClick()
        u.Check()
    End Sub

    Private Shared Function Search(ByVal f As FrmInput) As FrmSearch
        ' The search view is the first control hosted by FrmInput, and the search uses the address
        ' already in txtEmail.
        Dim s As FrmSearch = CType(f.Controls(0), FrmSearch)
        s.BtnSearch.PerformClick()
        Return s
    End Function

    Private Shared Function Row(ByVal sql As String) As DataRow
        ' Rows(0) throws when the query finds nothing, so a missing record fails the test there.
        Return GlobalFunction.ws.query(sql).Tables("result").Rows(0)
    End Function

    <Fact> Public Sub MenuIsBuiltRebuiltOnActivationAndRemovedOnDisconnection()
        Start()
        Assert.Single(Popups())
        Assert.Equal("远程登陆", MenuItem(1).Caption)
        Assert.True(MenuItem(1).Enabled)
        Assert.Equal("添加到服务器", MenuItem(2).Caption)
        Assert.False(MenuItem(2).Enabled)
        ' A popup left over under the same caption goes too.
        Bar().Controls.Add(MsoControlType.msoControlPopup).Caption = "远程数据管理"
        ' Activation removes every popup with the caption, including the extra one just added, and
        ' builds a single new one.
        Activate()
        Assert.Single(Popups())
        Assert.False(MenuItem(2).Enabled)
        mAddin.OnDisconnection(ext_DisconnectMode.ext_dm_UserClosed, New Object() {})
        ' Clearing the field keeps Dispose from disconnecting a second time.
        mAddin = Nothing
        Assert.Empty(Popups())
    End Sub

    <Fact> Public Sub UnresolvableServerIsReportedOnce()
        ' The name can never resolve, so the connection fails as soon as the add-in starts.
        GlobalFunction.mServerName = "crm-host.invalid"
        Dim text As String = Nothing
        Dim u As Ui = Ui.Answer(Sub(f)
                                    text = Ui.MessageText(f)
                                    f.Close()
                                End Sub, Sub(f) f.Close())
        Start()
        ' Closing the message activates the explorer again, which must not show it again.
        Activate()
        ' Two steps were queued and one must remain, which proves the message appeared exactly
        ' once.
        u.Check(1)
        Assert.StartsWith("不能连接上服务器", text)
    End Sub

    <Fact> Public Sub LoginEnablesAddToServerAndAWrongPasswordIsRefused()
        Start()
        Dim text As String = Nothing
        ' The wrong password shows a message, which is read and closed. The login form that
        ' appears again is cancelled, so the add item stays disabled.
        Login("admin", "wrong", Sub(f)
                                    text = Ui.MessageText(f)
                                    f.Close()
                                End Sub, Sub(f) CType(f, FrmLogin).btnCancel.PerformClick())
        Assert.Contains("用户名或密码错误", text)
        Assert.False(MenuItem(2).Enabled)
        Login("admin", "admin123")
        Assert.True(MenuItem(2).Enabled)
        ' A successful login stores the user record, whose full name later fills the owner fields.
        Assert.Equal("王经理", GlobalFunction.CurUserInfo.userInfo.userFullName)
    End Sub

    <Fact> Public Sub SearchShowsTheSenderAndFindsItsContact()
        AddToServer(0, Sub(f)
                           Dim s As FrmSearch = CType(f.Controls(0), FrmSearch)
                           Assert.Equal("zhangwei@example.com", s.txtEmail.Text)
                           Dim headers As New List(Of String)
                           For Each c As DataGridColumnStyle In s.DataGrid1.TableStyles(0).GridColumnStyles
                               headers.Add(c.HeaderText)
                           Next
                           Assert.Equal({"记录ID", "姓名", "Email", "电话", "账户"}, headers)
                           Search(f)
                           Assert.Equal(1, GlobalFunction.searchds.Tables("result").Rows.Count)
                           Assert.Equal("编辑联系人", s.btnCreate.Text)
                           Assert.True(s.btnNext.Enabled)
                           ' The last query answered nothing; a search for an unknown address then
                           ' leaves only a new contact to create.
                           GlobalFunction.searchds = Nothing
                           s.txtEmail.Text = "nobody@example.com"
                           Search(f)
                           Assert.Equal(0, GlobalFunction.searchds.Tables("result").Rows.Count)
                           Assert.Equal(5, s.DataGrid1.TableStyles(0).GridColumnStyles.Count)
                           Assert.Equal("创建新联系人", s.btnCreate.Text)
                           Assert.False(s.btnNext.Enabled)
                           s.btnCancel.PerformClick()
                       End Sub)
        ' The selected mail becomes the current mail. Its sender is not in the Outlook contacts,
        ' so no contact is set.
        Assert.Same(mStore.Mails(0), GlobalFunction.mCurEmail)
        Assert.Null(GlobalFunction.mCurOct)
    End Sub

    <Fact> Public Sub NewContactIsFilledFromTheMailAndOutlookContactAndCreated()
        ' The second mail has no server match, so the create path fills FrmLxr from the mail and
        ' the Outlook contact. Saving replaces it with FrmGa and sets mCurLxrID to the new id.
        AddToServer(1, Sub(f)
                           Dim s As FrmSearch = Search(f)
                           Assert.Equal("创建新联系人", s.btnCreate.Text)
                           s.btnCreate.PerformClick()
                           CType(f.Controls(0), FrmLxr).btnCreateLxr.PerformClick()
                           Assert.IsType(Of FrmGa)(f.Controls(0))
                           f.Close()
                       End Sub)
        Assert.Same(mStore.Contacts(0), GlobalFunction.mCurOct)
        Dim r As DataRow = Row("select * from crm_lxr where id=" & GlobalFunction.mCurLxrID)
        Assert.Equal("lina@example.org", r("crm_email"))
        ' The full name joins the contact's first and last name with no separator.
        Assert.Equal("李娜", r("crm_qm"))
        Assert.Equal("010-62345678", r("crm_tel"))
        Assert.Equal("北京", r("crm_city"))
        Assert.Equal(Crm_Ixlavel.DataAccess.mString.mDate(New Date(1980, 5, 1)), r("crm_birthday"))
        Assert.Equal("王经理", r("crm_holder"))
        ' crm_sryid is the id paired with crm_holder; the lookup test shows picking a holder
        ' changes both.
        Assert.Equal("1", r("crm_sryid").ToString())
    End Sub

    <Fact> Public Sub FoundContactIsLoadedAndUpdated()
        AddToServer(0, Sub(f)
                           Search(f).btnCreate.PerformClick()
                           Dim l As FrmLxr = CType(f.Controls(0), FrmLxr)
                           Assert.Equal("编辑联系人", l.btnCreateLxr.Text)
                           l.btnCreateLxr.PerformClick()
                           Assert.IsType(Of FrmGa)(f.Controls(0))
                           f.Close()
                       End Sub)
        ' Editing a found contact updates record 1 instead of inserting, so the address still has
        ' exactly one row. Fields absent from the mail keep their server values.
        Assert.Equal(1, GlobalFunction.ws.query("select id from crm_lxr where crm_email='zhangwei@example.com'").Tables("result").Rows.Count)
        Dim r As DataRow = Row("select * from crm_lxr where id=1")
        Assert.Equal("张伟", r("crm_surname"))
        Assert.Equal("总经理", r("crm_duty"))
        Assert.Equal("北京华光科技有限公司", r("crm_account"))
    End Sub

    <Fact> Public Sub FeedbackOnTheFoundContactIsCreatedAndClosesTheDialog()
        AddToServer(0, Sub(f)
                           ' btnNext skips the contact form and goes straight to feedback;
                           ' creating the feedback hides the dialog.
                           Search(f).btnNext.PerformClick()
                           CType(f.Controls(0), FrmGa).btnCreateGa.PerformClick()
                           Assert.False(f.Visible)
                       End Sub)
        Dim contact As DataRow = Row("select * from crm_lxr where id=1")
        ' Sorting by descending id picks the newest feedback for contact 1.
        Dim r As DataRow = Row("select * from crm_ga where crm_lxrid=1 order by id desc")
        Assert.Equal("产品报价咨询", r("crm_subject"))
        Assert.Equal("请发一份报价。", r("crm_description"))
        Assert.Equal(contact("crm_surname") & contact("crm_name"), r("crm_name"))
        Assert.Equal("王经理", r("crm_holder"))
        Assert.Equal("web", r("crm_origin"))
    End Sub

    Private Shared Function Pick(ByVal key As String) As Action(Of Form)
        ' The returned step types the key, searches, requires exactly one hit, and selects it.
        Return Sub(f)
                   Dim r As FrmSearchRelate = CType(f, FrmSearchRelate)
                   r.txtKey.Text = key
                   r.BtnSearch.PerformClick()
                   Assert.Equal(1, GlobalFunction.searchds.Tables("result").Rows.Count)
                   r.BtnSelect.PerformClick()
               End Sub
    End Function

    <Fact> Public Sub LookupsFillTheIdAndNameFields()
        Dim host As New Panel With {.Dock = DockStyle.Fill}
        Dim form As New Form
        form.Controls.Add(host)
        ' The form is shown so the controls built into the host get created. Each lookup field has
        ' a Button whose Tag is the field name.
        form.Show()
        Dim m As New clsMain With {.HostControl = host, .mTableName = "crm_lxr"}
        m.mCreateMain()
        m.mSetValue("crm_sryid", "1")
        ' 选择 before any search picks nothing.
        Dim u As Ui = Ui.Answer(Pick("chen"), Pick("东方"), Sub(f) CType(f, FrmSearchRelate).BtnSelect.PerformClick())
        For Each field As String In {"crm_holder", "crm_account", "crm_zhushushangsi"}
            host.Controls.OfType(Of Button)().First(Function(b) CStr(b.Tag) = field).PerformClick()
        Next
        u.Check()
        form.Close()
        ' Picking a holder replaces both the id and the name, so sryid changes from 1 to 2. The
        ' account pick fills accountid and account, and the empty select leaves its field "".
        Assert.Equal("2", m.mGetValue("crm_sryid"))
        Assert.Equal("陈销售", m.mGetValue("crm_holder"))
        Assert.Equal("2", m.mGetValue("crm_accountid"))
        Assert.Equal("上海东方贸易公司", m.mGetValue("crm_account"))
        Assert.True(m.mGetValue("crm_zhushushangsi") = "")
    End Sub

    Private Shared Function Field(ByVal i As Integer, ByVal type As String, Optional ByVal must As String = "0") As webref1.Field
        ' Each field sits on its own row: i = 3 gives editLocation "03,01,1".
        Return New webref1.Field With {.nameField = "f" & i, .label = "f" & i, .label2 = "f" & i, .type = type, .ismust = must,
            .edit_visibility = True, .view_visibility = True, .editLocation = Crm_Ixlavel.DataAccess.mString.mLoc(i, 1) & ",1",
            .areaName = "a", .updateable = True, .createable = True, .showWidth = "2"}
    End Function

    <Fact> Public Sub ClsMain_ChecksEachFieldTypeBeforeSaving()
        ' lxrtab replaces the described fields with seven test fields of different types, under a
        ' table name the server lacks.
        GlobalFunction.lxrtab = New webref1.DescribeSObjectResult With {.name = "crm_nosuchtable",
            .fields = {Field(1, "文本", "1"), Field(2, "整数"), Field(3, "数字"), Field(4, "电子邮件"), Field(5, "URL"), Field(6, "时间"), Field(7, "选项列表")}}
        Dim m As New clsMain With {.HostControl = New Panel, .mTableName = "crm_lxr"}
        m.mCreateMain()
        Dim values() As String = {"", "1x", "x", "a@", "www.a.cn", "noon"}
        For i As Integer = 1 To 6
            m.mSetValue("f" & i, values(i - 1))
        Next
        Dim err As String = ""
        ' Each invalid value adds a "name:message" entry to err, and mSave returns Nothing without
        ' sending. f7, the pick list, is never set.
        Assert.Null(m.mSave(err))
        For Each message As String In {"f1:必添", "f2:整数格式不对", "f3:数字格式不对", "f4:电子邮件格式不对", "f5:URL格式不对", "f6:时间格式不对"}
            Assert.Contains(message, err)
        Next
        ' Good values pass the checks and are sent, the empty pick list as ""; the server answers with the database's error.
        values = {"x", "15", "1.5", "a@b.cn", "http://www.a.cn", "01:02:03"}
        For i As Integer = 1 To 6
            m.mSetValue("f" & i, values(i - 1))
        Next
        err = ""
        ' Once every check passes the record is sent. The server's failure comes back in the
        ' result while err stays "".
        Dim r() As webref1.SaveResult = m.mSave(err)
        Assert.Equal("", err)
        Assert.False(r(0).success)
        Assert.Contains("crm_nosuchtable", r(0).errors(0).message)
    End Sub

    <Fact> Public Sub GetContact_TakesTheFirstContactWithTheTrimmedLowerCasedAddress()
        ' Matching compares trimmed, lower-cased addresses across all three email slots, and the
        ' first match wins. Contacts 1 and 2 share an address, so contact 1 is chosen.
        mStore.Contacts = {New ContactItem With {.Email1Address = "a@x.cn"}, New ContactItem With {.Email2Address = "li@x.cn"}, New ContactItem With {.Email3Address = "li@x.cn"}, New ContactItem With {.Email1Address = "Zhao.Lei@Corp.com"}}
        Dim app As New Microsoft.Office.Interop.Outlook.Application(mStore)
        clsOutLook.mGetContact(app, "  LI@X.cn ")
        Assert.Same(mStore.Contacts(1), GlobalFunction.mCurOct)
        GlobalFunction.mCurOct = Nothing
        clsOutLook.mGetContact(app, "Zhao.Lei@Corp.com")
        Assert.Same(mStore.Contacts(3), GlobalFunction.mCurOct)
        GlobalFunction.mCurOct = Nothing
        clsOutLook.mGetContact(app, "nobody@x.cn")
        ' mCurOct was reset beforehand, so Nothing here shows that an unmatched address sets
        ' nothing.
        Assert.Null(GlobalFunction.mCurOct)
    End Sub

    Private Shared Function XmlItem(ByVal name As String, ByVal ParamArray pairs() As String) As mXml.mXmlItem
        Dim item As New mXml.mXmlItem With {.mItemName = name}
        ' The pairs alternate name and value. Four strings give two items, indexes 0 and 1, and
        ' integer division drops an odd last string.
        ReDim item.mitemArray(pairs.Length \ 2 - 1)
        For i As Integer = 0 To item.mitemArray.Length - 1
            item.mitemArray(i).mName = pairs(2 * i)
            item.mitemArray(i).mValue = pairs(2 * i + 1)
        Next
        Return item
    End Function

    <Fact> Public Sub XmlFilesRoundTrip()
        Dim d As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(d)
        Dim longText As String = New String("长"c, 600)
        mXml.CreateOutput({"联系人", "a b", longText}, d & "array.xml")
        ' Strings with a space or 600 characters come back unchanged.
        Assert.Equal({"联系人", "a b", longText}, mXml.ReadXml(d & "array.xml"))

        Dim x As New mXml
        x.mCreateXml(d & "list", {XmlItem("relatedLists", "table", "crm_lxr", "field", "crm_name"), XmlItem("other", "k", "v"), XmlItem("relatedLists", "table", "crm_ga")})
        Dim back() As mXml.mXmlItem = x.mReadXml(d & "list")
        ' mReadXml returns only the "relatedLists" items, in file order, so two of the three come
        ' back.
        Assert.Equal(2, back.Length)
        Assert.Equal("field", back(0).mitemArray(1).mName)
        Assert.Equal("crm_name", back(0).mitemArray(1).mValue)
        Assert.Equal("crm_ga", back(1).mitemArray(0).mValue)

        Dim ds As New DataSet
        ds.Tables.Add("t").Columns.Add("name")
        ds.Tables("t").Rows.Add("甲")
        ' WriteXmlToFile and ReadXmlToDataSet take a name, not a path. A name that was never
        ' written returns Nothing.
        mXml.WriteXmlToFile(ds, "dataset_test")
        Assert.Equal("甲", mXml.ReadXmlToDataSet("dataset_test").Tables("t").Rows(0)("name"))
        Assert.Null(mXml.ReadXmlToDataSet("dataset_missing"))
    End Sub
End Class
