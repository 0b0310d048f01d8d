Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports Crm_Ixlavel.DataAccess

''' <summary>
''' Builds a data-entry form at run time from a web-service description of a table: one label and
''' input control per visible field, laid out in rows and area bands on HostControl. Each control is
''' kept as a Con entry in the inherited List, and the same entries are used to read, write,
''' validate and save the values. Set mTableName, HostControl, isNew and, for an existing record,
''' mUpdateID before calling mCreateMain; mSave comes after.
''' </summary>
Public Class clsMain
    Inherits System.Collections.CollectionBase
    ''' <summary>
    ''' Table name used by mInit to choose the cached description, by mLoadData in its query, and by
    ''' FindRelate to pick its search filter.
    ''' </summary>
    Public mTableName As String
    ''' <summary>
    ''' Description returned by describeSObject; its fields drive the layout, and its name is sent
    ''' as ObjectName on create and update.
    ''' </summary>
    Private mainObject As webref1.DescribeSObjectResult
    ''' <summary>
    ''' Late-bound container that receives every generated control, so it must expose a Controls
    ''' collection before mCreateMain runs.
    ''' </summary>
    Public HostControl
    ''' <summary>
    ''' Picks create (True) or update (False) in mSave; when False, mCreateMain also loads the
    ''' existing row.
    ''' </summary>
    Public isNew As Boolean = True
    ''' <summary>
    ''' Record id used as the filter in mLoadData and as the ID sent by mUpdate.
    ''' </summary>
    Public mUpdateID As String
    ''' <summary>
    ''' One entry per generated input. mid is the field name used for lookups, mtype is the tag
    ''' mGetValue and mSetValue switch on, mreg is the comma-separated rule list from mGetReg, and
    ''' merr is the red label that shows a rule failure.
    ''' </summary>
    Structure Con
        Public mid As String
        Public mlb As String
        Public mcontrol
        Public mtype As String
        Public mreg As String
        Public merr As Label
    End Structure
    ''' <summary>
    ''' Running vertical position in pixels. Area bands and rows are placed at it, and it only grows
    ''' while one form is built.
    ''' </summary>
    Private mheight As Integer
    ''' <summary>
    ''' Every edit-visible field, sorted by editLocation in mCreateMain; create, update and load all
    ''' iterate over it, hidden fields included.
    ''' </summary>
    Private mzdA() As webref1.Field
    ''' <summary>
    ''' Shared loop variable for the For Each loops over mzdA in mCreate, mUpdate and mLoadData.
    ''' </summary>
    Private mz As webref1.Field
    ''' <summary>
    ''' Turns a field's required flag and type into the rule list read by mCheckReg. For example, a
    ''' required field of type 邮编 builds "##,ismust,postcode", which becomes "ismust,postcode". A
    ''' field with no rules ends as "", so no error label is created for it.
    ''' </summary>
    Private Function mGetReg(ByVal mfield As webref1.Field) As String
        Dim mreg As String = "##"
        If mfield.ismust = "1" Then
            mreg += ",ismust"
        End If
        Select Case mString.mTrim(mfield.type)
            Case "电话"
                mreg += ",phone"
            Case "电子邮件"
                mreg += ",email"
            Case "邮编"
                mreg += ",postcode"
            Case "URL"
                mreg += ",weburl"
            Case "整数"
                mreg += ",int"
            Case "数字"
                mreg += ",double"
            Case "百分比"
                mreg += ",double"
            Case "日期"
                mreg += ",date"
            Case "时间"
                mreg += ",time"
        End Select
        ' The "##" seed lets every rule be appended with a leading comma; the seed and its comma
        ' are removed here, and a bare seed is removed on the next line.
        mreg = Replace(mreg, "##,", "")
        mreg = Replace(mreg, "##", "")
        Return mreg
    End Function
    ''' <summary>
    ''' Finds the first entry whose mid matches mname, ignoring case, and reads its control
    ''' according to mtype. Dates go through mString.mDate, text and combo values are trimmed, and
    ''' check boxes give "1" or "0". With no match or an unknown mtype, the function returns
    ''' Nothing.
    ''' </summary>
    Public Function mGetValue(ByVal mname As String) As String
        For Each mc As Con In List
            If mc.mid.ToLower = mname.ToLower Then
                Select Case mc.mtype
                    Case "date"
                        Return mString.mDate(CType(mc.mcontrol, DateTimePicker).Value)
                    Case "text"
                        Return mString.mTrim(CType(mc.mcontrol, TextBox).Text)
                    Case "check"
                        If CType(mc.mcontrol, CheckBox).Checked Then
                            Return "1"
                        Else
                            Return "0"
                        End If
                    Case "combo"
                        Return mString.mTrim(CType(mc.mcontrol, ComboBox).SelectedItem)
                End Select
                ' Only the first matching entry is considered, even if field names repeat.
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' Counterpart of mGetValue: finds the first entry with a matching name, ignoring case, and
    ''' writes mvalue into its control in the form that control expects. FindRelate and mLoadData
    ''' use it to fill the form.
    ''' </summary>
    Public Sub mSetValue(ByVal mname As String, ByVal mvalue As String)
        Dim i As Integer
        For Each mc As Con In List
            If mc.mid.ToLower = mname.ToLower Then
                Select Case mc.mtype
                    Case "date"
                        CType(mc.mcontrol, DateTimePicker).Value = mString.mDate(mvalue)
                    Case "text"
                        CType(mc.mcontrol, TextBox).Text = mString.mTrim(mvalue)
                    Case "check"
                        ' Only "1" changes the box, so any other value leaves it as it was.
                        If mvalue = "1" Then
                            CType(mc.mcontrol, CheckBox).Checked = True
                        End If
                    Case "combo"
                        ' Selects the first item equal to mvalue. If no item matches, the current
                        ' selection is kept; for a picklist that is item 0, set during creation.
                        If CType(mc.mcontrol, ComboBox).Items.Count > 0 Then
                            For i = 0 To CType(mc.mcontrol, ComboBox).Items.Count - 1
                                If CType(mc.mcontrol, ComboBox).Items(i) = mvalue Then
                                    CType(mc.mcontrol, ComboBox).SelectedIndex = i
                                    Exit For
                                End If
                            Next

                        End If
                End Select
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the stored entry by position; because Con is a structure, changes to the returned
    ''' value do not reach the list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As Con
        Get
            Return Me.List.Item(Index)
        End Get
    End Property
    ''' <summary>
    ''' Places the field's caption in a 150-pixel right-aligned label at left mw on the current row.
    ''' A required field gets a red caption.
    ''' </summary>
    Private Sub CreateSign(ByVal s As webref1.Field, ByVal length As Integer, ByVal mw As Integer)
        Dim strA() As String = s.editLocation.Split(",")
        Dim mlb As New System.Windows.Forms.Label
        ' A third editLocation part containing "." marks a field that shares the previous field's
        ' caption space, so it gets no label. mCreateZd shifts left by 150 only when this label is
        ' drawn.
        If strA(2).IndexOf(".") <> -1 Then Exit Sub
        If s.ismust Then
            mlb.ForeColor = Color.Red
        End If
        mlb.TextAlign = ContentAlignment.MiddleRight
        mlb.Top = mheight
        mlb.Text = s.label & "："
        mlb.Height = 30
        mlb.Width = 150
        mlb.Left = mw
        HostControl.Controls.Add(mlb)
    End Sub
    ''' <summary>
    ''' Fields that are edit-visible but not view-visible still get an invisible text box and a Con
    ''' entry. This lets mLoadData, mGetValue and the save methods treat them like every other
    ''' field.
    ''' </summary>
    Private Sub mCreateHiddenZd(ByVal mfield As webref1.Field)
        Dim mt As Con
        Dim mtextbox As New System.Windows.Forms.TextBox
        mtextbox.Visible = False
        HostControl.Controls.Add(mtextbox)
        mt.mcontrol = mtextbox
        mt.mid = mfield.nameField
        mt.mtype = "text"
        List.Add(mt)
    End Sub
    ''' <summary>
    ''' Click handler for the 查找 buttons. It opens FrmSearchRelate modally for this table and for
    ''' the field stored in the button's Tag, then copies back whatever the dialog left in
    ''' GlobalFunction.
    ''' </summary>
    Private Sub FindRelate(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mf As New FrmSearchRelate
        mf.table = mTableName
        mf.zd = CType(sender, Button).Tag

        ' For the crm_lxr table's crm_zhushushangsi field, the search is limited to the current
        ' crm_accountid value. The limit only applies when that value passes mString.mCheckInt,
        ' otherwise the search runs without a where clause.
        Select Case mf.table.ToLower & "," & mf.zd.ToLower
            Case "crm_lxr,crm_zhushushangsi"
                Dim maccountid As String = mString.mTrim(mGetValue("crm_accountid"))
                If mString.mCheckInt(maccountid) Then
                    mf.where = " crm_accountid=" & maccountid
                End If
        End Select
        mf.ShowDialog()
        ' mrefield and mrevalue are parallel arrays: the field name at index i receives the value
        ' at index i, so they must be the same length.
        If Not IsNothing(GlobalFunction.mrefield) Then
            For i As Integer = 0 To GlobalFunction.mrefield.Length - 1
                mSetValue(GlobalFunction.mrefield(i), GlobalFunction.mrevalue(i))
            Next
        End If
        ' The shared result arrays are cleared so a later dialog that returns nothing does not
        ' reapply these values.
        GlobalFunction.mrefield = Nothing
        GlobalFunction.mrevalue = Nothing
        mf.Dispose()
        mf = Nothing

    End Sub
    ''' <summary>
    ''' Lays out one row: the first length entries of mfield, all sharing the first two editLocation
    ''' parts. Each field gets a caption, a control chosen by type, an optional search button and
    ''' error label, and a Con entry. The left offset moves across the row as each piece is placed.
    ''' </summary>
    Private Sub mCreateZd(ByVal mfield() As webref1.Field, ByVal length As Integer)
        Dim i As Integer
        ' Each row starts 30 pixels below the previous content.
        mheight = mheight + 30
        Dim mt As Con
        Dim mreg As String
        Dim mxsobject, mfindrelate
        Dim mzzls As System.Windows.Forms.Label
        Dim moverflow As Boolean
        Dim fszd, nextfszd As webref1.Field
        Dim left As Integer = 50
        For i = 0 To length - 1
            fszd = mfield(i)
            mreg = mGetReg(fszd)
            mxsobject = Nothing
            mfindrelate = Nothing
            ' The next field in the row is looked at because a "." in its third editLocation part
            ' narrows the current control to 100 pixels and shortens the step to it.
            If i < length - 1 Then
                nextfszd = mfield(i + 1)
            End If
            Select Case mString.mTrim(fszd.type)
                Case "整数"
                    mxsobject = New System.Windows.Forms.TextBox
                    mt.mtype = "text"
                Case "自定义查找"
                    mxsobject = New System.Windows.Forms.TextBox
                    mfindrelate = New System.Windows.Forms.Button
                    mfindrelate.text = "查找"
                    mt.mtype = "text"
                Case "查找主题"
                    mxsobject = New System.Windows.Forms.TextBox
                    mt.mtype = "text"
                Case "日期"
                    mxsobject = New System.Windows.Forms.DateTimePicker
                    mt.mtype = "date"
                Case "复选框"
                    mxsobject = New System.Windows.Forms.CheckBox
                    mt.mtype = "check"
                Case "选项列表"
                    mxsobject = New System.Windows.Forms.ComboBox
                    mt.mtype = "combo"
                    Dim frm As String
                    ' A picklist starts on its first value; without values the combo stays empty
                    ' and mGetValue returns its empty selection.
                    If Not IsNothing(fszd.picklistValues) Then
                        mxsobject.items.clear()
                        For Each frm In fszd.picklistValues
                            mxsobject.items.add(frm)
                        Next
                        mxsobject.selectedIndex = 0
                    End If

                Case Else
                    mxsobject = New System.Windows.Forms.TextBox
                    mt.mtype = "text"
                    ' Text areas are 60 pixels high, so moverflow adds extra height after the row
                    ' in which one appears.
                    If mString.mTrim(fszd.type) = "文本区" Then
                        mxsobject.Multiline = True
                        mxsobject.ScrollBars = ScrollBars.Vertical
                        mxsobject.height = 60
                        moverflow = True
                    End If

            End Select
            If Not IsNothing(mxsobject) Then
                ' Fields that cannot be updated are shown disabled, but mCreate still sends them
                ' if they are createable.
                If Not fszd.updateable Then
                    mxsobject.Enabled = False
                End If

                ' Caption is placed at the current left before left is moved past it.
                CreateSign(fszd, length, left)

                ' Worked example starting at left 50: a plain field gets its caption at 50 and its
                ' control at 200. A part containing ".0" gets no caption but still skips 150; any
                ' other "." part skips nothing.
                If fszd.editLocation.Split(",")(2).IndexOf(".") = -1 Then
                    left = left + 150
                End If
                If fszd.editLocation.Split(",")(2).IndexOf(".0") <> -1 Then
                    left = left + 150
                End If
                ' Width is 550 when showWidth is "4" and 200 otherwise. The checks below drop it
                ' to 100 when this field or the next one is a "." part.
                If fszd.showWidth = "4" Then
                    mxsobject.width = 550
                Else
                    mxsobject.width = 200
                End If

                If fszd.editLocation.Split(",")(2).IndexOf(".") <> -1 Then
                    mxsobject.width = 100
                End If
                If Not IsNothing(nextfszd) Then
                    If nextfszd.editLocation.Split(",")(2).IndexOf(".") <> -1 Then
                        mxsobject.width = 100
                    End If
                End If
                ' Controls line up with the caption on the current row.
                mxsobject.Top = mheight
                mxsobject.Left = left
                HostControl.Controls.Add(mxsobject)

                mt.mcontrol = mxsobject
                mt.mid = fszd.nameField

                mt.mreg = mreg
                mt.mlb = fszd.label2
                ' After the control, left moves by 200, or by 100 when the control was narrowed.
                ' Two plain fields in a row therefore put the second caption at 400 and its
                ' control at 550.
                If fszd.editLocation.Split(",")(2).IndexOf(".") = -1 Then
                    If Not IsNothing(nextfszd) Then
                        If nextfszd.editLocation.Split(",")(2).IndexOf(".") <> -1 Then
                            left = left + 100
                        Else
                            left = left + 200
                        End If
                    Else
                        left = left + 200
                    End If

                Else
                    left = left + 100
                End If
                ' The search button sits just past the control's step, and its Tag carries the
                ' field name that FindRelate reads back.
                If Not IsNothing(mfindrelate) Then
                    mfindrelate.top = mheight
                    mfindrelate.left = left + 5
                    CType(mfindrelate, Button).Width = 50
                    CType(mfindrelate, Button).Tag = fszd.nameField
                    AddHandler CType(mfindrelate, Button).Click, AddressOf FindRelate
                    HostControl.Controls.Add(mfindrelate)
                End If
                ' Error labels exist only for fields with rules, because mCheckReg writes to merr
                ' only when mreg is not empty. The label moves 50 pixels further right when a
                ' search button is present.
                If mt.mreg <> "" Then

                    mzzls = New System.Windows.Forms.Label
                    mzzls.Top = mheight
                    If Not IsNothing(mfindrelate) Then
                        mzzls.Left = left + 55
                    Else
                        mzzls.Left = left + 5
                    End If
                    mzzls.ForeColor = Color.Red
                    mzzls.AutoSize = True

                    mt.merr = mzzls
                    HostControl.Controls.Add(mzzls)
                End If
            End If
            ' Adding a structure stores a copy, so changing mt in the next pass does not alter
            ' entries already in the list.
            List.Add(mt)

            ' Cleared so the last field in the row does not compare itself with a neighbour from
            ' earlier in the loop.
            nextfszd = Nothing
        Next
        ' One extra 40 pixels per row, however many text areas it has, leaves room for the
        ' 60-pixel boxes.
        If moverflow Then
            mheight = mheight + 40
        End If

    End Sub
    ''' <summary>
    ''' Draws a full-width black band carrying the area name at the current height; rows for that
    ''' area follow below it.
    ''' </summary>
    Private Sub mCreateArea(ByVal mc As String)
        Dim mzd As New System.Windows.Forms.Label
        mzd.BackColor = Color.Black
        mzd.ForeColor = Color.White
        mzd.TextAlign = ContentAlignment.BottomLeft
        mzd.Width = 2000
        mzd.Text = mc
        mzd.Left = 0
        mzd.Top = mheight
        HostControl.Controls.Add(mzd)
    End Sub
    ''' <summary>
    ''' Sends one new record. It holds each createable field from mzdA with its current value from
    ''' mGetValue, and the ID is fixed at "-1". The fields array grows by one slot per included
    ''' field.
    ''' </summary>
    Private Function mCreate() As webref1.SaveResult()
        Dim lenth As Integer
        Dim updateobj(0) As webref1.sObject
        Dim sreturns(0) As webref1.SaveResult

        Call GlobalFunction.mGetWs()
        updateobj(0) = New webref1.sObject
        updateobj(0).ID = "-1"
        updateobj(0).ObjectName = mainObject.name
        For Each mz In mzdA
            If mz.createable Then

                ' The first included field creates the array; later ones extend it by one with
                ' Preserve, so lenth is always the index of the new slot.
                If updateobj(0).fields Is Nothing Then
                    lenth = 0
                    ReDim updateobj(0).fields(0)
                Else
                    lenth = updateobj(0).fields.Length
                    ReDim Preserve updateobj(0).fields(lenth)
                End If
                updateobj(0).fields(lenth) = New webref1.sobjectField
                updateobj(0).fields(lenth).fieldname = mz.nameField
                updateobj(0).fields(lenth).fieldvalue = mGetValue(mz.nameField)
            End If
        Next
        If Not updateobj Is Nothing Then
            sreturns = GlobalFunction.ws.create(updateobj)
        End If
        Return sreturns
    End Function
    ''' <summary>
    ''' Same as mCreate, but it sends the updateable fields under mUpdateID and calls update instead
    ''' of create.
    ''' </summary>
    Private Function mUpdate() As webref1.SaveResult()
        Dim lenth As Integer
        Dim updateobj(0) As webref1.sObject
        Dim sreturns(0) As webref1.SaveResult

        Call GlobalFunction.mGetWs()
        updateobj(0) = New webref1.sObject
        updateobj(0).ID = mUpdateID
        updateobj(0).ObjectName = mainObject.name
        For Each mz In mzdA
            If mz.updateable Then

                If updateobj(0).fields Is Nothing Then
                    lenth = 0
                    ReDim updateobj(0).fields(0)
                Else
                    lenth = updateobj(0).fields.Length
                    ReDim Preserve updateobj(0).fields(lenth)
                End If
                updateobj(0).fields(lenth) = New webref1.sobjectField
                updateobj(0).fields(lenth).fieldname = mz.nameField
                updateobj(0).fields(lenth).fieldvalue = mGetValue(mz.nameField)

            End If
        Next
        If Not updateobj Is Nothing Then
            sreturns = GlobalFunction.ws.update(updateobj)
        End If
        Return sreturns
    End Function
    ''' <summary>
    ''' Reads the record with id mUpdateID and copies each mzdA column into its control through
    ''' mSetValue. Every field name in mzdA must therefore be a column of the result.
    ''' </summary>
    Private Sub mLoadData()
        Call GlobalFunction.mGetWs()
        Dim ds As DataSet = GlobalFunction.ws.query("select * from " & mTableName & " where id=" & mUpdateID)
        Dim dt As DataTable, dr As DataRow
        If Not IsNothing(ds) Then
            ' The service's answer is read from the table named "result".
            dt = ds.Tables("result")
            For Each dr In dt.Rows
                ' Only a row whose id equals mUpdateID is copied, and only the first such row.
                If dr("id") = mUpdateID Then
                    For Each mz In mzdA
                        mSetValue(mz.nameField, mString.mTrim(dr(mz.nameField)))


                    Next
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Checks every entry's rules in the order stored in mreg. Each failure shows a message in its
    ''' red label and appends "label:message" plus a line break to errmsg. The result is False if
    ''' any rule failed, and checking continues so that all failures are reported at once.
    ''' </summary>
    Private Function mCheckReg(ByRef errmsg As String) As Boolean
        Dim mr() As String, r As Boolean = True
        Dim m As String
        ' mz2 is a copy, but merr refers to the label on the form, so setting its text shows on
        ' screen.
        For Each mz2 As Con In List
            If mz2.mreg <> "" Then
                mr = mz2.mreg.Split(",")
                For Each m In mr
                    Select Case m
                        Case "ismust"
                            If mString.mTrim(mGetValue(mz2.mid)) = "" Then
                                mz2.merr.Text = "必添"
                                errmsg = errmsg & mz2.mlb & ":必添" & ChrW(13) & ChrW(10)
                                r = False
                            End If
                        Case "int"
                            ' Empty values skip the format checks; only ismust reports a missing
                            ' value.
                            If mString.mTrim(mGetValue(mz2.mid)) <> "" Then
                                If Not mString.mCheckInt(mGetValue(mz2.mid)) Then
                                    mz2.merr.Text = "整数格式不对"
                                    errmsg = errmsg & mz2.mlb & ":整数格式不对" & ChrW(13) & ChrW(10)
                                    r = False
                                End If
                            End If
                        Case "double"
                            If mString.mTrim(mGetValue(mz2.mid)) <> "" Then
                                If Not mString.mCheckDouble(mGetValue(mz2.mid)) Then
                                    mz2.merr.Text = "数字格式不对"
                                    errmsg = errmsg & mz2.mlb & ":数字格式不对" & ChrW(13) & ChrW(10)
                                    r = False
                                End If
                            End If
                        Case "date"
                            If mString.mTrim(mGetValue(mz2.mid)) <> "" Then
                                If Not mString.mCheckDate(mGetValue(mz2.mid)) Then
                                    mz2.merr.Text = "日期格式不对,请输入(1900-1-1)"
                                    errmsg = errmsg & mz2.mlb & ":日期格式不对,请输入(1900-1-1)" & ChrW(13) & ChrW(10)
                                    r = False
                                End If
                            End If
                        Case "email"
                            If mString.mTrim(mGetValue(mz2.mid)) <> "" Then
                                If Not System.Text.RegularExpressions.Regex.IsMatch(mString.mTrim(mGetValue(mz2.mid)), "^\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*$") Then
                                    mz2.merr.Text = "电子邮件格式不对,请输入(yourname@youremail.com)"
                                    errmsg = errmsg & mz2.mlb & ":电子邮件格式不对,请输入(yourname@youremail.com)" & ChrW(13) & ChrW(10)
                                    r = False
                                End If
                            End If
                        Case "weburl"
                            If mString.mTrim(mGetValue(mz2.mid)) <> "" Then
                                If Not System.Text.RegularExpressions.Regex.IsMatch(mString.mTrim(mGetValue(mz2.mid)), "^http://([\w-]+\.)+[\w-]+(/[\w- ./?%&amp;=]*)?$") Then
                                    mz2.merr.Text = "URL格式不对,请输入(http://www.yourweb.com)"
                                    errmsg = errmsg & mz2.mlb & ":URL格式不对,请输入(http://www.yourweb.com)" & ChrW(13) & ChrW(10)
                                    r = False
                                End If
                            End If
                        Case "time"
                            If mString.mTrim(mGetValue(mz2.mid)) <> "" Then
                                If Not System.Text.RegularExpressions.Regex.IsMatch(mString.mTrim(mGetValue(mz2.mid)), "(0?[0-9]|1[0-9]|2[0-4]):[0-5]?[0-9]:[0-5]?[0-9]") Then
                                    mz2.merr.Text = "时间格式不对,请输入(01:01:01)"
                                    errmsg = errmsg & mz2.mlb & ":时间格式不对,请输入(01:01:01)" & ChrW(13) & ChrW(10)
                                    r = False

                                End If
                            End If
                    End Select
                Next
            End If
        Next
        Return r
    End Function
    ''' <summary>
    ''' Saves only when every rule passes; otherwise the result is Nothing and errmsg holds the
    ''' reasons.
    ''' </summary>
    Public Function mSave(ByRef errmsg As String) As webref1.SaveResult()
        If mCheckReg(errmsg) Then
            If isNew Then
                mSave = mCreate()
            Else
                mSave = mUpdate()
            End If

        End If
    End Function
    ''' <summary>
    ''' Fetches the table description once and keeps it in GlobalFunction for later forms. Only
    ''' crm_ga and crm_lxr set mainObject; any other table name leaves it unset for mCreateMain.
    ''' </summary>
    Private Sub mInit()
        Call GlobalFunction.mGetWs()
        Select Case mTableName
            Case "crm_ga"
                If GlobalFunction.gatab Is Nothing Then
                    GlobalFunction.gatab = GlobalFunction.ws.describeSObject("crm_ga")
                End If
                Me.mainObject = GlobalFunction.gatab
            Case "crm_lxr"
                If GlobalFunction.lxrtab Is Nothing Then
                    GlobalFunction.lxrtab = GlobalFunction.ws.describeSObject("crm_lxr")
                End If
                Me.mainObject = GlobalFunction.lxrtab
        End Select
    End Sub
    ''' <summary>
    ''' Entry point for building the form. It collects the edit-visible fields, sorts them by
    ''' editLocation and walks them in order. Rows are emitted when the first two location parts
    ''' change, with an area band whenever areaName changes; hidden fields are added along the way.
    ''' Finally the record is loaded if it is not new.
    ''' </summary>
    Public Sub mCreateMain()
        ' Buffer for the current row, indexed by m; it has room for eleven fields.
        Dim fszd(10) As webref1.Field
        Dim v_area As String
        Dim m As Integer
        Dim fs(), fs1() As String
        Dim show() As String
        mheight = 0

        mInit()


        If Not IsNothing(mainObject.fields) Then
            For Each sz As webref1.Field In mainObject.fields
                ' Fields without edit_visibility are left out entirely: no control, no save, no
                ' load.
                If sz.edit_visibility Then
                    If mzdA Is Nothing Then
                        ReDim mzdA(0)
                        ReDim show(0)
                    Else
                        ReDim Preserve show(mzdA.Length)
                        ReDim Preserve mzdA(mzdA.Length)
                    End If
                    mzdA(mzdA.Length - 1) = sz
                    show(mzdA.Length - 1) = sz.editLocation
                End If
            Next
            If Not IsNothing(mzdA) Then
                ' Sorting the description fields by their editLocation strings puts fields with
                ' the same first two parts next to each other, so each row is one run.
                Array.Sort(show, mzdA)
                ' Three empty parts stand for "no previous field". Because fs1(1) is "", the first
                ' visible field opens a row without flushing an empty one.
                fs1 = ",,".Split(",")
                For Each sz As webref1.Field In mzdA
                    If sz.view_visibility Then
                        fs = sz.editLocation.Split(",")
                        ' A change in either of the first two parts ends the previous row, which
                        ' is drawn before this field starts a new one.
                        If fs(1) <> fs1(1) Or fs(0) <> fs1(0) Then
                            If fs1(1) <> "" Then
                                mCreateZd(fszd, m)
                                m = 0
                            End If
                        End If
                        ' v_area starts as Nothing, which VB compares as equal to "", so the first
                        ' band gets no extra gap and later bands get 30 pixels.
                        If v_area <> sz.areaName Then
                            If v_area <> "" Then
                                mheight = mheight + 30
                            End If
                            v_area = sz.areaName
                            mCreateArea(v_area)
                        End If
                        fszd(m) = sz

                        m = m + 1
                        fs1 = fs
                    Else
                        ' Hidden fields do not break or join rows.
                        mCreateHiddenZd(sz)
                    End If
                Next
                ' The loop only flushes a row when the next one begins, so the last row is drawn
                ' here.
                mCreateZd(fszd, m)
            End If

            ' Existing records are loaded only after every control exists, since mSetValue can
            ' fill only entries already in the list.
            If Not isNew Then
                Call mLoadData()
            End If
        End If

    End Sub
End Class
