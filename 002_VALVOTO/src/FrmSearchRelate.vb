Imports Crm_Ixlavel.DataAccess
''' <summary>
''' Lookup dialog for picking a related record. The caller sets table and zd before showing it. The
''' form loads the matching search layout and lists records. On Select, it leaves the chosen
''' record's id and display name in the module arrays mrefield and mrevalue.
''' </summary>
Public Class FrmSearchRelate
    Inherits System.Windows.Forms.Form
    Public table As String
    Public zd As String
    ''' <summary>
    ''' Extra SQL condition that SearchData appends verbatim after "and". An empty string adds
    ''' nothing. FillData's initial load ignores it.
    ''' </summary>
    Public where As String
    ''' <summary>
    ''' Base query filled by mGetSerchStr as "select * from &lt;layout table&gt;", with no where
    ''' clause, so SearchData can append its own.
    ''' </summary>
    Private mSelectStr As String
    ''' <summary>
    ''' Column captions kept parallel to fieldstr: index j of both arrays describes the same grid
    ''' column.
    ''' </summary>
    Private showstr() As String
    ''' <summary>
    ''' Column names used both as grid columns and as the fields the keyword is matched against.
    ''' </summary>
    Private fieldstr() As String
    Private mcurID As String
#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

#End Region
    ''' <summary>
    ''' Rebuilds the query from mSelectStr on every click, so filters never pile up. Each search
    ''' field is ORed against the keyword, the result replaces searchds, and the grid is rebound.
    ''' </summary>
    Private Sub SearchData()

        ' searchds is module-level and shared, so the previous result is cleared before it is
        ' replaced.
        If searchds Is Nothing = False Then
            searchds.Clear()
            searchds = Nothing
        End If
        Dim sql As String = mSelectStr
        Dim i As Integer
        Dim whrstr As String
        If mTrim(txtKey.Text) <> "" Then
            ' The "1=0" seed lets every field add " or ..." the same way. For fields a,b and key x
            ' this gives "( 1=0 or a like '%x%' or b like '%x%')". With no fields, the group
            ' matches nothing.
            whrstr = " ( 1=0 "

            If IsNothing(fieldstr) = False Then
                For i = 0 To fieldstr.Length - 1
                    ' Single quotes are doubled so the keyword stays inside the SQL literal.
                    whrstr = whrstr & " or " & fieldstr(i) & " like '%" & Replace(mTrim(txtKey.Text), "'", "''") & "%'"

                Next
            End If
            whrstr = whrstr & ")"

        End If
        ' "where 1=1" lets each later condition start with " and " whether or not earlier ones
        ' were added.
        sql = sql & " where 1=1 "
        If where <> "" Then
            sql = sql & " and " & where
        End If
        If whrstr <> "" Then
            sql = sql & " and " & whrstr
        End If
        searchds = ws.query(sql)
        ' Binds to the "result" table, the same name as the style's MappingName, so the columns
        ' set up in FillData apply.
        DataGrid1.SetDataBinding(searchds, "result")


    End Sub
    Private Sub FillData()
        Dim style As New DataGridTableStyle()  '表的风格
        Dim mColStyle As DataGridTextBoxColumn '列的风格
        Dim j As Integer
        ' Creates the service proxy if needed, since ws.query is called below.
        mGetWs()
        If searchds Is Nothing = False Then
            searchds.Clear()
            searchds = Nothing
        End If

        ' The key is "table,zd" in lower case. For example, table "CRM_LXR" with zd "crm_Account"
        ' becomes "crm_lxr,crm_account", which uses the crm_zh layout. Combinations not listed
        ' leave mSelectStr and the arrays as they were.
        Select Case table.ToLower & "," & zd.ToLower

            Case "crm_lxr,crm_holder", "crm_ga,crm_holder"
                mGetSerchStr("crm_yh", mSelectStr, showstr, fieldstr)

            Case "crm_lxr,crm_account"
                mGetSerchStr("crm_zh", mSelectStr, showstr, fieldstr)

            Case "crm_lxr,crm_zhushushangsi", "crm_ga,crm_name"
                mGetSerchStr("crm_lxr", mSelectStr, showstr, fieldstr)


        End Select


        ' The first load is unfiltered; where and the keyword apply only after Search is clicked.
        searchds = ws.query(mSelectStr)

        '在DataGrid上显示数据的类型
        style.MappingName = "result"
        mColStyle = New DataGridTextBoxColumn()
        ' The id column goes first because BtnSelect_Click reads column 0 as the record id.
        mColStyle.HeaderText = "记录ID"

        mColStyle.MappingName = "id"

        style.GridColumnStyles.Add(mColStyle)

        If IsNothing(fieldstr) = False Then
            For j = 0 To fieldstr.Length - 1
                mColStyle = New DataGridTextBoxColumn()
                ' Assumes showstr has at least as many entries as fieldstr.
                mColStyle.HeaderText = showstr(j)
                mColStyle.MappingName = fieldstr(j)
                style.GridColumnStyles.Add(mColStyle)
            Next
        End If


        DataGrid1.TableStyles.Add(style)


    End Sub

    Private Sub BtnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSearch.Click
        SearchData()
    End Sub

    Private Sub FrmSearchRelate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillData()
    End Sub

    ''' <summary>
    ''' Reads the id from column 0 of the current grid row and finds that row in searchds. It then
    ''' fills two name/value pairs: slot 0 is the id field with the record id, slot 1 is the display
    ''' field with the record's name.
    ''' </summary>
    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click
        Dim atable As DataTable
        Dim arow As DataRow
        Dim calling As String

        If IsNothing(searchds) = False AndAlso DataGrid1.CurrentRowIndex >= 0 Then
            mcurID = mTrim(DataGrid1.Item(DataGrid1.CurrentRowIndex, 0))
            ' Cleared first, so an unmatched id or an unlisted table/zd pair leaves both arrays
            ' Nothing for the caller.
            mrefield = Nothing
            mrevalue = Nothing
            atable = searchds.Tables("result")
            For Each arow In atable.Rows
                If arow("id") = mcurID Then

                    calling = table.ToLower & "," & zd.ToLower
                    ' Uses the same table/zd keys as FillData. The column read for the name
                    ' depends on the layout table, crm_name for accounts and crm_qm otherwise.
                    Select Case calling
                        Case "crm_lxr,crm_holder", "crm_ga,crm_holder"
                            ReDim mrefield(1)
                            ReDim mrevalue(1)
                            mrefield(0) = "crm_sryid"
                            mrevalue(0) = mcurID
                            mrefield(1) = "crm_holder"
                            mrevalue(1) = mTrim(arow("crm_qm"))
                        Case "crm_lxr,crm_account"
                            ReDim mrefield(1)
                            ReDim mrevalue(1)
                            mrefield(0) = "crm_accountid"
                            mrevalue(0) = mcurID
                            mrefield(1) = "crm_account"
                            mrevalue(1) = mTrim(arow("crm_name"))
                        Case "crm_lxr,crm_zhushushangsi"

                            ReDim mrefield(1)
                            ReDim mrevalue(1)
                            mrefield(0) = "crm_zsssID"
                            mrevalue(0) = mcurID
                            mrefield(1) = "crm_zhushushangsi"
                            mrevalue(1) = mTrim(arow("crm_qm"))


                        Case "crm_ga,crm_name"
                            ReDim mrefield(1)
                            ReDim mrevalue(1)
                            mrefield(0) = "crm_lxrID"
                            mrevalue(0) = mcurID
                            mrefield(1) = "crm_name"
                            mrevalue(1) = mTrim(arow("crm_qm"))
                    End Select

                    ' Stops at the first row whose id matches.
                    Exit For
                End If
            Next
        End If
        ' Closes on every path, including when no row is selected.
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
