' Looks up contacts by email through a web service, shows them in a grid, and hands the chosen
' contact to the parent FrmInput. On load, the email box gets the sender address of
' GlobalFunction.mCurEmail, and FillData builds the base query, the field lists and the grid's
' table style. FillData also loads every record into the shared GlobalFunction.searchds, but
' nothing is bound to the grid until a search runs. SearchData adds an email filter to the base
' query and rebinds the grid. Each action button first calls mGetLxrID, which copies the selected
' contact into GlobalFunction, and then calls the parent form.
Imports Microsoft.Office.Interop.Outlook
Public Class FrmSearch

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器要求该调用。
        InitializeComponent()

        'InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' Base query filled by mGetSerchStr in FillData, so FillData must run before SearchData can
    ''' add its where clause.
    ''' </summary>
    Private mSelectStr As String
    ''' <summary>
    ''' showstr and fieldstr are parallel: entry i of showstr is the header for the column named by
    ''' entry i of fieldstr.
    ''' </summary>
    Private showstr() As String
    Private fieldstr() As String
    Private mcurID As String

    Private Sub SearchData()
        '按Email查询符合的记录
        If Not IsNothing(GlobalFunction.searchds) Then
            ' Drops the earlier result so its rows do not outlive the new query.
            GlobalFunction.searchds.Clear()
            GlobalFunction.searchds = Nothing
        End If
        Dim mstr As String
        mstr = mSelectStr
        mstr += " where crm_email='" + txtEmail.Text.Replace("'", "''") + "'"
        '通过WEBSERVICE获得符合条件的联系人
        GlobalFunction.searchds = GlobalFunction.ws.query(mstr)

        ' Must match the table name "result" that the table style in FillData maps to. Source and
        ' member are set in one call, so the grid keeps that style's columns when a search runs again.
        DataGrid1.SetDataBinding(GlobalFunction.searchds, "result")
        '判断是否有符合条件的记录,没有则只能创建新联系人
        btnCreate.Text = "创建新联系人"
        ' Assumes no match until the row count proves otherwise, so Nothing or zero rows both
        ' leave only contact creation available.
        btnNext.Enabled = False
        If Not IsNothing(GlobalFunction.searchds) Then
            If GlobalFunction.searchds.Tables("result").Rows.Count > 0 Then
                '有符合条件的记录,则"在选中的联系人上创建客户反馈"按钮使用,联系人也可以编辑
                btnCreate.Text = "编辑联系人"
                btnNext.Enabled = True
            End If
        End If
        ' Enabled in every case, since it either creates or edits.
        btnCreate.Enabled = True
    End Sub

    Private Sub FillData()
        Dim i As Int32
        Dim mTabStyle As New DataGridTableStyle
        Dim mColStyle As DataGridTextBoxColumn

        '初始化webservice
        GlobalFunction.mGetWs()

        If Not IsNothing(GlobalFunction.searchds) Then
            GlobalFunction.searchds.Clear()
            GlobalFunction.searchds = Nothing
        End If

        '获得查询字符串和字段名
        GlobalFunction.mGetSerchStr("crm_lxr", mSelectStr, showstr, fieldstr)

        '通过WEBSERVICE获得所有的联系人
        GlobalFunction.searchds = GlobalFunction.ws.query(mSelectStr)

        mTabStyle.MappingName = "result"

        ' The id column is added first, so it appears in the grid whatever field list is
        ' configured.
        mColStyle = New DataGridTextBoxColumn
        mColStyle.HeaderText = "记录ID"
        mColStyle.MappingName = "id"
        mTabStyle.GridColumnStyles.Add(mColStyle)

        ' With no configured fields, the grid shows only the id column; showstr needs at least as
        ' many entries as fieldstr.
        If Not IsNothing(fieldstr) Then
            For i = 0 To fieldstr.Length - 1
                mColStyle = New DataGridTextBoxColumn
                mColStyle.HeaderText = showstr(i)
                mColStyle.MappingName = fieldstr(i)
                mTabStyle.GridColumnStyles.Add(mColStyle)
            Next
        End If

        DataGrid1.TableStyles.Add(mTabStyle)

    End Sub

    Private Sub BtnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSearch.Click
        SearchData()
    End Sub

    Private Sub FrmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '将发件人email放到email文本框中
        Me.txtEmail.Text = GlobalFunction.mCurEmail.SenderEmailAddress
        ' Runs after the email is set, but no search happens until BtnSearch is clicked.
        FillData()
    End Sub

    ''' <summary>
    ''' Takes the id from column 0 of the current grid row and scans the result table for a row with
    ''' that id. The first match copies id, surname and name into GlobalFunction. With no dataset or
    ''' no rows, it stores "-1" and empty names. If rows exist but none matches, the globals keep
    ''' their earlier values.
    ''' </summary>
    Private Sub mGetLxrID()
        Dim mDtb As DataTable
        Dim mRow As DataRow

        If Not IsNothing(GlobalFunction.searchds) Then
            If GlobalFunction.searchds.Tables("result").Rows.Count > 0 Then
                '获得所选中行对应的联系人ID
                ' Reads column 0, which holds the id only while the id column style stays first.
                mcurID = Crm_Ixlavel.DataAccess.mString.mTrim(DataGrid1.Item(DataGrid1.CurrentRowIndex, 0))
                mDtb = GlobalFunction.searchds.Tables("result")
                For Each mRow In mDtb.Rows
                    If mRow("id") = mcurID Then
                        GlobalFunction.mCurLxrID = mcurID
                        GlobalFunction.mCurLxrSur = Crm_Ixlavel.DataAccess.mString.mTrim(mRow("crm_surname"))
                        GlobalFunction.mCurLxrNa = Crm_Ixlavel.DataAccess.mString.mTrim(mRow("crm_name"))
                        Exit For
                    End If
                Next
            Else
                '没有找到联系人
                GlobalFunction.mCurLxrID = "-1"
                GlobalFunction.mCurLxrSur = ""
                GlobalFunction.mCurLxrNa = ""
            End If
        Else
            '没有找到联系人
            GlobalFunction.mCurLxrID = "-1"
            GlobalFunction.mCurLxrSur = ""
            GlobalFunction.mCurLxrNa = ""
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        '创建客户反馈,并将联系人姓名填上
        mGetLxrID()
        ' The form must be hosted in a FrmInput, or the cast throws. This button passes "2";
        ' btnCreate passes "3" for both create and edit.
        DirectCast(Me.ParentForm, FrmInput).mOpen("2")
    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        mGetLxrID()
        DirectCast(Me.ParentForm, FrmInput).mOpen("3")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes through the parent without changing the selected-contact globals.
        DirectCast(Me.ParentForm, FrmInput).mClose()
    End Sub

    Private Sub label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles label1.Click

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub txtEmail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEmail.TextChanged

    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub
End Class
