Imports System.Data.OleDb
''' <summary>
''' Maintains the login accounts in the JWGL_LOG table: a grid lists each user name with its
''' permission flag, and buttons add, edit, delete or cancel. Every request rebuilds the grid in
''' Page_Init through MY_GRIDLOCA, then Page_Load turns away sessions with no logged-in user. State
''' between postbacks lives in the session: "recno" is the picked grid row, "HU_LOAD_NAME1" that
''' row's user name, and "HU_ADDEDIT" tells SAVE_PI_Click whether to insert (True) or update
''' (False). ADD_PI or EDIT_PI must precede SAVE_PI, and SAVE, DEL and CLEA each restore the
''' browsing button state.
''' </summary>
Public Class myJWGL_LOG
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Web 窗体设计器所必需的占位符声明。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求调用该方法。
        '不要使用代码编辑器修改它。
        InitializeComponent()
        ' Binding here, before postback events fire, means DataGrid1.Items is already filled when
        ' DataGrid1_ItemCommand indexes it.
        MY_GRIDLOCA()

    End Sub

#End Region
    Dim MY_PISF_MEM As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' A missing session value compares equal to "" in VB, so it also counts as not logged in;
        ' Response.End stops the page before any button handler runs.
        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If


    End Sub

#Region " 添加并保存数据  "
    ''' <summary>
    ''' Opens the shared adoconn used by the save and delete handlers; any failure sends the user to
    ''' the error page instead of continuing.
    ''' </summary>
    Private Sub MYCONN()
        Try
            MYCONNADO()
        Catch ex As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try

    End Sub
    ''' <summary>
    ''' Enters add mode: only Save and Cancel stay enabled, so no other add, edit or delete can
    ''' start until this one ends.
    ''' </summary>
    Private Sub ADD_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ADD_PI.Click
        Session("HU_ADDEDIT") = True
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = False
        SAVE_PI.Enabled = True
        CLEA_PI.Enabled = True
        DEL_PI.Enabled = False

        Label1.Text = ""

    End Sub

    ''' <summary>
    ''' Edit mode uses the same button state; the row changed later is the one whose name the grid
    ''' stored in HU_LOAD_NAME1.
    ''' </summary>
    Private Sub EDIT_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EDIT_PI.Click
        Session("HU_ADDEDIT") = False

        Label1.Text = ""
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = False
        SAVE_PI.Enabled = True
        CLEA_PI.Enabled = True
        DEL_PI.Enabled = False
    End Sub

    Private Sub SAVE_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SAVE_PI.Click
        Dim myrds As New ADODB.Recordset
        MYCONN()
        '返回键盘输入值
        If Session("HU_ADDEDIT") = True Then
            '判断添加记录中是否已存在键值  
            Session("my_sql") = "SELECT * FROM JWGL_LOG WHERE 用户名='" & Replace(Trim(Me.TextBox1.Text), "'", "''") & "'"
            ' Quotes are doubled so the name stays a literal, e.g. a'b is sent as 'a''b'.
            myrds.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            '未查到键值，新增记录，否则退出提示
            If myrds.EOF = False Then
                Label1.Text = Trim(TextBox1.Text) & "用户已经存在"
                myrds.Close()
                adoconn.Close()
                ' Leaves add mode and the buttons as they are, so the user can change the name and
                ' save again.
                Exit Sub
            End If
            myrds.Close()
            Session("my_sql") = "SELECT * FROM JWGL_LOG"
            ' The whole table is opened only so AddNew can append a row to it.
            myrds.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            myrds.AddNew()
            myrds.Fields("用户名").Value = Trim(Me.TextBox1.Text)
            myrds.Fields("密码").Value = PasswordHash(Trim(Me.TextBox1.Text), Trim(Me.TextBox2.Text))
            If RadioButtonList1.SelectedValue = "T" Then
                myrds.Fields("使用权限").Value = True
            Else
                myrds.Fields("使用权限").Value = False
            End If
            myrds.Update()
            myrds.Close()
        Else
            ' Edit looks the row up by HU_LOAD_NAME1, not TextBox1, so the user name itself is
            ' never changed here; if that name no longer exists nothing is written.
            Session("my_sql") = "SELECT * FROM JWGL_LOG WHERE 用户名='" & Replace(CStr(Session("HU_LOAD_NAME1")), "'", "''") & "'"
            myrds.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            If myrds.EOF = False Then
                ' The password is not shown, so an empty box keeps the stored one.
                If Trim(Me.TextBox2.Text) <> "" Then myrds.Fields("密码").Value = PasswordHash(Trim(myrds.Fields("用户名").Value), Trim(Me.TextBox2.Text))
                If RadioButtonList1.SelectedValue = "T" Then
                    myrds.Fields("使用权限").Value = True
                Else
                    myrds.Fields("使用权限").Value = False
                End If
                myrds.Update()
            End If
            myrds.Close()
        End If
        adoconn.Close()
        ' Back to browsing: Save and Cancel off, the others on.
        ADD_PI.Enabled = True
        EDIT_PI.Enabled = True
        SAVE_PI.Enabled = False
        CLEA_PI.Enabled = False
        DEL_PI.Enabled = True

        Label1.Text = ""
        Session("HU_ADDEDIT") = False
        ' Reloads the grid so the saved change shows.
        MY_GRIDLOCA()

    End Sub

    Private Sub DEL_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DEL_PI.Click
        ' A failing statement is skipped and execution goes on, so the button reset and grid
        ' reload below still run.
        On Error Resume Next
        ' This account can't be deleted; the trimmed session name is compared.
        If Trim(Session("HU_LOAD_NAME1")) = "服务器系统操作员" Then
            Response.Write(Session("HU_LOAD_NAME1") + "用户不能删除")
            Exit Sub
        End If
        Dim myrds As New ADODB.Recordset
        MYCONN()
        Session("my_sql") = "SELECT * FROM JWGL_LOG WHERE 用户名='" & Replace(CStr(Session("HU_LOAD_NAME1")), "'", "''") & "'"
        myrds.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If myrds.EOF = False Then
            myrds.Delete()
            ' Delete marks the current row and Update writes the removal.
            myrds.Update()
        End If
        myrds.Close()
        adoconn.Close()
        ADD_PI.Enabled = True
        EDIT_PI.Enabled = True
        SAVE_PI.Enabled = False
        CLEA_PI.Enabled = False
        DEL_PI.Enabled = True
        Session("HU_ADDEDIT") = False
        ' After deleting the last row, recno may be past the end; MY_GRIDLOCA resets it.
        MY_GRIDLOCA()
    End Sub

    ''' <summary>
    ''' Cancels the mode without writing; the next grid load refills the boxes.
    ''' </summary>
    Private Sub CLEA_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CLEA_PI.Click
        Session("HU_ADDEDIT") = False
        ADD_PI.Enabled = True
        EDIT_PI.Enabled = True
        SAVE_PI.Enabled = False
        CLEA_PI.Enabled = False
        DEL_PI.Enabled = True
        Label1.Text = ""
    End Sub
#End Region

    Private Sub LinkButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton8.Click
        Response.Redirect("MYMAIN.aspx")
    End Sub
    ''' <summary>
    ''' Reads every user name and flag into table "qs", binds the grid, selects row Session("recno")
    ''' and copies that row's name (cell 1) and flag (cell 2) into the edit controls.
    ''' </summary>
    Private Sub MY_GRIDLOCA()
        '在DataGrid刷新时，必须加入指令页，以便翻页时作用
        Session("my_sql") = "SELECT 用户名,使用权限 FROM JWGL_LOG "
        DataGrid1.Visible = True
        Dim mydst As DataSet
        Dim myDA As New OleDb.OleDbDataAdapter
        Dim myOleConn As New OleDb.OleDbConnection(connid)
        Dim myOLE_cmd As New OleDb.OleDbCommand(Session("my_sql"), myOleConn)
        myOLE_cmd.CommandType = CommandType.Text
        Try
            myOleConn.Open()
            ' Mapping "Table" to "qs" makes Fill name its result qs, matching DataMember and
            ' Tables("qs") below.
            myDA.TableMappings.Add("Table", "qs")
            myDA.SelectCommand = myOLE_cmd
            mydst = New DataSet("qs")
            myDA.Fill(mydst)
        Catch ex As Exception
            myOleConn.Close()
            ADOCONNERRCHAR = "远程数据库或主机已关闭；或者网络不通；或者数据库未设置完全共享。"
            ' Redirect ends the request, so the binding below never runs on an unfilled DataSet.
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
        myOleConn.Close()
        DataGrid1.DataSource = mydst
        DataGrid1.DataMember = "qs"
        ' The picked row may be gone (the last row deleted): the first row is picked then.
        If Session("recno") >= mydst.Tables("qs").Rows.Count Then
            Session("recno") = 0
        End If
        ' E.g. three rows and recno 3 after a delete: 3 >= 3, so row 0 is picked.
        DataGrid1.SelectedIndex = Session("recno")
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then Exit Sub
        '刷新时必加
        Me.TextBox1.Text = DataGrid1.Items(Session("recno")).Cells(1).Text
        ' The grid does not show passwords; the box is for a new one.
        Me.TextBox2.Text = ""
        ' The bound boolean renders as the text "True"; anything else, blank included, selects
        ' "F".
        If DataGrid1.Items(Session("recno")).Cells(2).Text = "True" Then
            Me.RadioButtonList1.SelectedValue = "T"
        Else
            Me.RadioButtonList1.SelectedValue = "F"
        End If
    End Sub

    Private Sub DataGrid1_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.ItemCommand
        ' DataSetIndex is the row's index in the bound data, reused as the Items index to read its
        ' user name.
        Session("recno") = e.Item.DataSetIndex
        Session("HU_LOAD_NAME1") = Trim(Me.DataGrid1.Items(Session("recno")).Cells(1).Text)
    End Sub

    Private Sub DataGrid1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.SelectedIndexChanged
        ' Reloads so the edit controls show the newly picked row.
        MY_GRIDLOCA()
    End Sub

    Private Sub RadioButtonList1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonList1.SelectedIndexChanged

    End Sub
End Class
