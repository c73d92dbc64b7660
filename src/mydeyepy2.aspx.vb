''' <summary>
''' Lists a class's pupils from table HU in ListBox2, and lets the user add, edit and delete the
''' selected pupil's rows in table JLSF, which DataGrid1 shows. Choosing a pupil runs LOAD_HU_PI,
''' which fills the text boxes, sets the buttons and binds the grid through MY_GRIDLOCA. MY_GRIDLOCA
''' copies the highlighted row into the boxes and into six Session keys ending in 1 (with
''' pisf_DATE). SAVE_PI_Click and DEL_PI_Click later use those keys to find that row again.
''' Session("recno") selects the grid row, and Session("HU_ADDEDIT") tells a save whether to insert
''' or update.
''' </summary>
Public Class mydeyepy2
    Inherits System.Web.UI.Page

    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox7 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents ListBox2 As System.Web.UI.WebControls.ListBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents DEL_PI As System.Web.UI.WebControls.Button
    Protected WithEvents CLEA_PI As System.Web.UI.WebControls.Button
    Protected WithEvents SAVE_PI As System.Web.UI.WebControls.Button
    Protected WithEvents EDIT_PI As System.Web.UI.WebControls.Button
    Protected WithEvents ADD_PI As System.Web.UI.WebControls.Button
    Protected WithEvents LinkButton8 As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Value "T" is stored in 奖罚 as True; any other selection, or none, is stored as False.
    ''' </summary>
    Protected WithEvents RadioButtonList1 As System.Web.UI.WebControls.RadioButtonList
    ''' <summary>
    ''' Code reads cells by position: 1 学号, 2 姓名, 3 学年度, 4 学期, 5 班别, 6 日期, 7 记录, 8 奖罚. Changing the
    ''' column order breaks MY_GRIDLOCA, DataGrid1_ItemCommand and the edit and delete lookups.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object
    Dim MY_PISF_MEM As String

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '每次创建页面，初始化记录号为ZERO
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        '不要删除它。
        InitializeComponent()
        ' Init runs on every request, postbacks included, so the first grid row is the default. A
        ' different row is used only when DataGrid1_ItemCommand sets recno later in the same
        ' request.
        Session("recno") = 0
        my_load()
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '检查登录用户
        If Session("jwgl_log_user") = "" Then
            ' In VB, a missing session value compares equal to "", so a session without
            ' jwgl_log_user is refused as well. Response.End stops the page here.
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
            Exit Sub
        End If

    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Fills ListBox2 and disables every action button until a pupil is chosen. Page_Init calls it,
    ''' so the list is rebuilt on each request.
    ''' </summary>
    Private Sub my_load()
        ' A failing statement is skipped rather than thrown. The State test after Open is what
        ' catches a query that did not run.
        On Error Resume Next
        Dim adors As New ADODB.Recordset
        '在原表头上增加本班相关内容
        Label3.Text = Session("HU_JXTX")

        MYCONN()

        '将学生档案中所有人员姓名按照班别载入 LISTBOX2
        Session("my_sql") = "SELECT * FROM HU where 班别='" & SqlText(Session("nejl")) & SqlText(Session("pbjl")) & "' AND (学籍变动= '' OR 学籍变动='入' OR 学籍变动='复') "
        Me.ListBox2.Items.Clear()
        adors.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' A query that fails to open goes to the error page, as a failed connection does (Exit Sub, for
        ' a redirect under On Error Resume Next does not end the request on Mono).
        If adors.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        Do While Not adors.EOF
            ' The item text is the trimmed number, two spaces, then the name. ADD_PI_Click and
            ' LOAD_HU_PI split it by character position, and since no value is given,
            ' SelectedValue is this same text.
            Me.ListBox2.Items.Add(Trim(adors.Fields("学号").Value) & "  " & Trim(adors.Fields("姓名").Value))
            adors.MoveNext()
        Loop
        adors.Close()
        adoconn.Close()

        '起始时设置按钮
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = False
        SAVE_PI.Enabled = False
        CLEA_PI.Enabled = False
        DEL_PI.Enabled = False

    End Sub

    ''' <summary>
    ''' An exception from MYCONNADO sends the browser to the error page instead of reaching the
    ''' caller.
    ''' </summary>
    Private Sub MYCONN()
        Try
            MYCONNADO()
        Catch errobj As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub

    '将单引号转义后放入 SQL 字符串
    Private Function SqlText(ByVal value As Object) As String
        ' Doubling each quote keeps the value inside the SQL literal, so a'b becomes a''b. A null
        ' value becomes an empty string.
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LOAD_HU_PI()
    End Sub
    '添加按键
    Private Sub ADD_PI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ADD_PI.Click
        ' Assumes a 10-character number, as in LOAD_HU_PI: characters 1–10 are the number and
        ' everything from character 13 is the name. For "0123456789  AB" (length 14), this gives
        ' "0123456789" and Mid(s, 13, 2) = "AB".
        Session("HU_LOAD_NAME") = Mid(Trim(ListBox2.SelectedValue), 13, Len(Trim(ListBox2.SelectedValue)) - 12)
        Session("MY_PISF_no") = Mid(Trim(ListBox2.SelectedValue), 1, 10)

        TextBox1.Text = Session("MY_PISF_no")
        TextBox2.Text = Session("csl")
        TextBox3.Text = Session("nejl") + Session("pbjl")
        TextBox4.Text = Session("PBX_XRY")
        ' Month and day are not zero-padded, so single-digit values stay one character. The edit
        ' and delete lookups later compare 日期 with this exact text.
        TextBox5.Text = Now().Year & "." & Now.Month & "." & Now.Day
        TextBox6.Text = Session("HU_LOAD_NAME")

        '设置是增加还是编辑
        Session("HU_ADDEDIT") = True
        '设置按钮
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = False
        SAVE_PI.Enabled = True
        CLEA_PI.Enabled = True
        DEL_PI.Enabled = False

    End Sub
    '编辑按键
    Private Sub EDIT_PI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EDIT_PI.Click
        '设置是增加还是编辑
        Session("HU_ADDEDIT") = False
        '设置按钮
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = False
        SAVE_PI.Enabled = True
        CLEA_PI.Enabled = True
        DEL_PI.Enabled = False
    End Sub

    '保存按键
    Private Sub SAVE_PI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SAVE_PI.Click
        ' The save path depends on HU_ADDEDIT: True (set by ADD_PI_Click) inserts a new row,
        ' anything else updates the row that MY_GRIDLOCA or DataGrid1_ItemCommand last recorded.
        Dim adors As New ADODB.Recordset

        MYCONN()

        '判断是增加还是编辑数据
        If Session("HU_ADDEDIT") = True Then
            ' The whole table is opened only so that AddNew has an updatable recordset to append
            ' to. No row is read.
            Session("my_sql") = "SELECT * FROM JLSF"
            '增加数据后保存
            adors.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            adors.AddNew()

            ' The key values come from Session, as set by ADD_PI_Click and the calling pages, not
            ' from the text boxes. Only 日期 and 记录 come from what the user typed.
            adors.Fields("学年度").Value = Session("PBX_XRY")
            adors.Fields("学期").Value = Session("csl")
            adors.Fields("班别").Value = Session("nejl") + Session("pbjl")
            adors.Fields("姓名").Value = Session("HU_LOAD_NAME")
            adors.Fields("学号").Value = Session("MY_PISF_no")
            adors.Fields("日期").Value = Trim(TextBox5.Text)
            adors.Fields("记录").Value = Trim(TextBox7.Text)
            '增加列， 奖 或罚
            If RadioButtonList1.SelectedValue = "T" Then
                adors.Fields("奖罚").Value = True
            Else
                adors.Fields("奖罚").Value = False
            End If
            adors.Update()
            adors.Close()

        Else    '当数据发生更改时, 编辑数据后保存
            ' Finds the row shown, using the six values that MY_GRIDLOCA took from its cells. If
            ' nothing matches, nothing is changed.
            Session("my_sql") = "SELECT * FROM JLSF WHERE 学年度='" & SqlText(Session("PBX_XRY1")) & "'AND 班别='" & SqlText(Session("nejpbj1")) & "' AND 学期='" & SqlText(Session("cs1")) & "' and 姓名='" & SqlText(Session("HU_LOAD_NAME1")) & "' and 学号='" & SqlText(Session("MY_PISF_no1")) & "' AND 日期='" & SqlText(Session("pisf_DATE")) & "'"
            adors.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            If Not adors.EOF Then

                ' Only 记录 and 奖罚 change on edit. The six key columns stay as they were, so the
                ' same key still finds the row afterwards.
                adors.Fields("记录").Value = Trim(TextBox7.Text)

                '增加列， 奖 或罚
                If RadioButtonList1.SelectedValue = "T" Then
                    adors.Fields("奖罚").Value = True
                Else
                    adors.Fields("奖罚").Value = False
                End If

                adors.Update()
            End If
            adors.Close()

        End If

        adoconn.Close()

        '设置按钮
        ADD_PI.Enabled = False
        ' The page returns to browse mode on the saved pupil. MY_GRIDLOCA rebinds using the
        ' current recno and reloads the boxes from that grid row.
        EDIT_PI.Enabled = True
        SAVE_PI.Enabled = False
        CLEA_PI.Enabled = False
        DEL_PI.Enabled = True
        '恢复为浏览模式
        Session("HU_ADDEDIT") = False

        '重新加载数据
        MY_GRIDLOCA()

    End Sub

    '在下拉列表中选中一项后加载已有的或者创建空的档案
    Private Sub LOAD_HU_PI()
        ' Reached from list selection, Clear and Delete. It resets the pupil's fields, finds
        ' whether the pupil has any JLSF rows, enables buttons to match, and ends by binding the
        ' grid.
        Dim adors As ADODB.Recordset

        '获得列表中的学号和姓名， 其中含有数据编号，汉字，数据编号，方便后续的检索
        '将字符串进行截取，分离出 汉字 和 数据编号, 获取 姓名 并 传递到 SESION变量
        Session("HU_LOAD_NAME") = ""
        Session("MY_PISF_no") = ""
        ' From here on, errors are skipped. With nothing selected, the fields stay empty and the
        ' query matches no row.
        On Error Resume Next
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        '获得姓名
        Session("HU_LOAD_NAME") = Mid(Trim(ListBox2.SelectedValue), 13, Len(Trim(ListBox2.SelectedValue)) - 12)
        Session("MY_PISF_no") = Mid(Trim(ListBox2.SelectedValue), 1, 10)

        '在原表头上增加本班相关内容
        Label3.Text = Session("PBX_XRY") + Session("csl") + Session("nejl") + Session("pbjl") + " " + Trim(Session("HU_LOAD_NAME")) + " 学生奖励处分录入表"

        '查找是否已经存在？ 已经存在则载入，否则新建
        adors = New ADODB.Recordset

        MYCONN()

        ' Matches every record of the pupil in this class. Only the first one fills the boxes, and
        ' MY_GRIDLOCA then overwrites them from the grid row at recno.
        Session("my_sql") = "SELECT * FROM JLSF WHERE 班别='" & SqlText(Session("nejl")) & SqlText(Session("pbjl")) & "' and 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' and 学号='" & SqlText(Session("MY_PISF_no")) & "'"
        adors.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

        ' With a record present, add, edit and delete are allowed. Without one, only add is
        ' allowed, since there is no row for edit or delete to find.
        If Not adors.EOF Then
            '档案已经存在, 载入姓名及信息
            TextBox1.Text = adors.Fields("学号").Value
            TextBox2.Text = adors.Fields("学期").Value
            TextBox3.Text = adors.Fields("班别").Value
            TextBox4.Text = adors.Fields("学年度").Value
            TextBox5.Text = adors.Fields("日期").Value
            TextBox6.Text = adors.Fields("姓名").Value
            TextBox7.Text = adors.Fields("记录").Value

            If adors.Fields("奖罚").Value = True Then
                RadioButtonList1.SelectedValue = "T"
            Else
                RadioButtonList1.SelectedValue = "F"
            End If

            '设置按钮
            ADD_PI.Enabled = True
            EDIT_PI.Enabled = True
            SAVE_PI.Enabled = False
            CLEA_PI.Enabled = False
            DEL_PI.Enabled = True

        Else
            '档案不存在, 禁止编辑 删除
            ADD_PI.Enabled = True
            EDIT_PI.Enabled = False
            SAVE_PI.Enabled = False
            CLEA_PI.Enabled = False
            DEL_PI.Enabled = False

        End If
        adors.Close()

        adoconn.Close()

        '加载并显示GRID中数据
        MY_GRIDLOCA()

    End Sub
    ''' <summary>
    ''' Errors are skipped here too, so a key that matches nothing leaves the table unchanged and
    ''' the page still reloads.
    ''' </summary>
    Private Sub DEL_PI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DEL_PI.Click
        On Error Resume Next
        Dim adors As New ADODB.Recordset

        MYCONN()

        ' Uses the same six-value key as the edit branch of SAVE_PI_Click, so it deletes the row
        ' shown.
        Session("my_sql") = "SELECT * FROM JLSF WHERE 学年度='" & SqlText(Session("PBX_XRY1")) & "'AND 班别='" & SqlText(Session("nejpbj1")) & "' AND 学期='" & SqlText(Session("cs1")) & "' and 姓名='" & SqlText(Session("HU_LOAD_NAME1")) & "' and 学号='" & SqlText(Session("MY_PISF_no1")) & "' AND 日期='" & SqlText(Session("pisf_DATE")) & "'"
        adors.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)


        If Not adors.EOF Then
            ' With this cursor, Delete marks the current row and Update sends the removal to the
            ' database.
            adors.Delete()
            adors.Update()
        End If


        adors.Close()
        adoconn.Close()

        '设置按钮
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = False
        SAVE_PI.Enabled = False
        CLEA_PI.Enabled = False
        ' All buttons are cleared first; LOAD_HU_PI then enables them again according to whether
        ' the pupil has any records left.
        DEL_PI.Enabled = False

        '恢复为浏览模式
        Session("HU_ADDEDIT") = False

        '在DELETE 后 加载相关记录
        LOAD_HU_PI()

    End Sub
    ''' <summary>
    ''' Discards the pending add or edit by reloading the pupil's data from the database, which also
    ''' resets the buttons.
    ''' </summary>
    Private Sub CLEA_PI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CLEA_PI.Click
        '设置是增加还是编辑
        Session("HU_ADDEDIT") = False
        '设置按钮
        LOAD_HU_PI()
    End Sub


    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox2.SelectedIndexChanged
        ' The grid row picked for the previous pupil is no longer the one that edit and delete act on.
        Session("MY_PISF_no1") = ""
        LOAD_HU_PI()
    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox6.TextChanged
    End Sub
    '下页连接按键
    Private Sub LinkButton8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton8.Click
        '返回上级目录
        Response.Redirect("MYDEYEPY.aspx")
    End Sub

    ''' <summary>
    ''' Binds the pupil's records (matched on 姓名 and 学号 only) to DataGrid1, then copies row recno
    ''' into the boxes and the radio list. It also refreshes the key that edit and delete use.
    ''' </summary>
    Private Sub MY_GRIDLOCA()
        '数据绑定LOAD GRID， 获得记录集
        Session("my_sql") = "SELECT * FROM JLSF WHERE 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' and 学号='" & SqlText(Session("MY_PISF_no")) & "'"
        DataGrid1.Visible = True

        Dim ds As DataSet
        Dim da As New OleDb.OleDbDataAdapter
        Dim conn As New OleDb.OleDbConnection(connid)
        Dim cmd As New OleDb.OleDbCommand(Session("my_sql"), conn)

        cmd.CommandType = CommandType.Text

        Try

            conn.Open()
            ' Maps the adapter's default table name to "qs", so the DataMember set below finds the
            ' filled table.
            da.TableMappings.Add("Table", "qs")
            da.SelectCommand = cmd
            ' 建立 Dataset
            ds = New DataSet("qs")
            da.Fill(ds)

        Catch ex As Exception

            '数据库已断开
            conn.Close()
            ' On failure, this message is set for the error page and the browser is redirected
            ' there.
            ADOCONNERRCHAR = "远程数据库或主机已关闭；或者网络不通；或者数据库未设置完全共享。"
            Response.Redirect("ADOCONNERR.ASPX")


        End Try

        conn.Close()

        '绑定数据GRID
        Me.DataGrid1.DataSource = ds
        Me.DataGrid1.DataMember = "qs"

        '由于采用DATASET, 因此高亮度一行必须在BIND语句之后
        '设置高亮
        DataGrid1.SelectedIndex = Session("recno")

        Me.DataGrid1.DataBind() ' always call DataBind after you've changed the DataGrid's data source

        '根据选取的行，更新数据
        ' An empty cell holds &nbsp;, which is not the record's text.
        TextBox1.Text = Replace(DataGrid1.Items(Session("recno")).Cells(1).Text, "&nbsp;", "")
        ' Cell 1 goes to TextBox1, cell 4 to TextBox2, cell 5 to TextBox3, cell 3 to TextBox4,
        ' cell 6 to TextBox5, cell 2 to TextBox6 and cell 7 to TextBox7. This matches the boxes
        ' filled by LOAD_HU_PI.
        TextBox2.Text = Replace(DataGrid1.Items(Session("recno")).Cells(4).Text, "&nbsp;", "")
        TextBox3.Text = Replace(DataGrid1.Items(Session("recno")).Cells(5).Text, "&nbsp;", "")
        TextBox4.Text = Replace(DataGrid1.Items(Session("recno")).Cells(3).Text, "&nbsp;", "")
        TextBox5.Text = Replace(DataGrid1.Items(Session("recno")).Cells(6).Text, "&nbsp;", "")
        TextBox6.Text = Replace(DataGrid1.Items(Session("recno")).Cells(2).Text, "&nbsp;", "")
        TextBox7.Text = Replace(DataGrid1.Items(Session("recno")).Cells(7).Text, "&nbsp;", "")
        ' Edit and delete act on the record shown here.
        Session("MY_PISF_no1") = TextBox1.Text
        ' These six values form the WHERE clause of the edit branch of SAVE_PI_Click and of
        ' DEL_PI_Click, so they must match the stored text exactly.
        Session("cs1") = TextBox2.Text
        Session("nejpbj1") = TextBox3.Text
        Session("PBX_XRY1") = TextBox4.Text
        Session("pisf_DATE") = TextBox5.Text
        Session("HU_LOAD_NAME1") = TextBox6.Text

        ' A bound Boolean renders as the text "True" or "False", and this comparison relies on
        ' that.
        If DataGrid1.Items(Session("recno")).Cells(8).Text = "True" Then
            RadioButtonList1.SelectedValue = "T"
        Else
            RadioButtonList1.SelectedValue = "F"
        End If

    End Sub

    '鼠标选取某一行使用xxxxxxSELECTED_INDEX_CHANGED回调
    Private Sub DataGrid1_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.ItemCommand
        ' Stores the clicked row and its key cells as raw cell text. For a select command, the
        ' grid then raises SelectedIndexChanged, and MY_GRIDLOCA rewrites these keys with &nbsp;
        ' removed.
        Session("recno") = e.Item.DataSetIndex()
        ''加载行的数据， 为下面的修改或者删除提供依据
        Session("pisf_DATE") = DataGrid1.Items(Session("recno")).Cells(6).Text
        Session("PBX_XRY1") = DataGrid1.Items(Session("recno")).Cells(3).Text '学年度
        Session("nejpbj1") = DataGrid1.Items(Session("recno")).Cells(5).Text '班别
        Session("cs1") = DataGrid1.Items(Session("recno")).Cells(4).Text '学期
        Session("HU_LOAD_NAME1") = DataGrid1.Items(Session("recno")).Cells(2).Text '姓名
        Session("MY_PISF_no1") = DataGrid1.Items(Session("recno")).Cells(1).Text '学号

    End Sub

    ''' <summary>
    ''' Rebinding here shows the row chosen through recno and makes it the target of the next edit
    ''' or delete.
    ''' </summary>
    Private Sub DataGrid1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DataGrid1.SelectedIndexChanged
        '当选择项目改变时, 一般是 鼠标选择新的行 或者在代码中改变
        MY_GRIDLOCA()
    End Sub
End Class
