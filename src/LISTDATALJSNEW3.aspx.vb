' Shows one student's record and related history tables to a user identified by the session values
' "HU_LOAD_NAME" and "MY_PISF_no". Page_Init calls load_hu_namedata on every request, which runs
' before Page_Load's session check. load_hu_namedata reads the matching LJS row through an ADODB
' recordset on adoconn and fills the text boxes and lists from it. Each link button writes a query
' into Session("my_sql") and sets the Label28 heading. It then calls MY_GRIDLOCA, which runs that
' query through OleDb and binds the result to DataGrid1. Database failures send the browser to
' ADOCONNERR.ASPX.
Imports System.Data.OleDb
Imports System
Imports ADODB
Public Class listdataLJSNEW3
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Because the record is loaded here rather than in Page_Load, the query is built from whatever
    ''' session values exist when Init fires, including on postbacks.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
        load_hu_namedata()
    End Sub

#End Region

    ''' <summary>
    ''' Label1 holds the page heading and Label28 the heading above DataGrid1.
    ''' </summary>
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The HUTEXT boxes, hutext15, Textbox1 and Textbox2 each receive one column of the LJS row in
    ''' load_hu_namedata.
    ''' </summary>
    Protected WithEvents HUTEXT13 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT12 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT11 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT9 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT10 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT8 As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' HUList1-3 and hubList1 are set by SelectedValue, so a row value must match one of the list
    ''' items in the markup.
    ''' </summary>
    Protected WithEvents HUList3 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents HUTEXT7 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents HUList2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label26 As System.Web.UI.WebControls.Label
    Protected WithEvents HUTEXT14 As System.Web.UI.WebControls.TextBox
    Protected WithEvents hutext15 As System.Web.UI.WebControls.TextBox
    Protected WithEvents hubList1 As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents HUTEXT16 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUImage1 As System.Web.UI.WebControls.Image
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton7 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton6 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton5 As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' DataGrid1 is hidden when the record loads and shown only by MY_GRIDLOCA.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label28 As System.Web.UI.WebControls.Label
    Protected WithEvents Textbox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textbox2 As System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' A missing session key is Nothing, and Nothing = "" is True in VB, so an absent key also ends
    ''' the page. Or evaluates both tests, but either one alone is enough.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Session("HU_LOAD_NAME") = "" Or Session("MY_PISF_no") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload

    End Sub
    '我的数据库子程序
    Private Sub load_hu_namedata()
        ' With Resume Next, a failing statement is skipped. For example, a DBNull column assigned
        ' to a Text property leaves that box at the "" set below, and the rest of the row is still
        ' copied.
        On Error Resume Next
        Dim my_rs As New ADODB.Recordset

        ' Clearing first makes an unmatched query or a skipped column show as blank rather than as
        ' an earlier value.
        HUTEXT1.Text = ""
        HUTEXT2.Text = ""
        HUTEXT3.Text = ""
        HUTEXT4.Text = ""
        HUTEXT5.Text = ""
        HUTEXT6.Text = ""
        HUTEXT7.Text = ""
        HUTEXT8.Text = ""
        HUTEXT9.Text = ""
        HUTEXT10.Text = ""
        HUTEXT11.Text = ""
        HUTEXT12.Text = ""
        HUTEXT13.Text = ""

        HUTEXT14.Text = ""
        hutext15.Text = ""

        HUTEXT16.Text = ""
        ' Only rows whose 学籍变动 is empty, '入' or '复' qualify. Both session values pass through
        ' SqlText, so a quote in a name such as O'Neil becomes O''Neil inside the literal.
        Session("my_sql") = "SELECT * FROM LJS WHERE 学号='" & SqlText(Session("MY_PISF_no")) & "' AND (学籍变动= '' OR 学籍变动='入' OR 学籍变动='复') AND 姓名='" & SqlText(Trim(Session("HU_LOAD_NAME"))) & "'"
        MYCONN()

        ' The query text is read back from Session("my_sql"), which the link buttons later
        ' overwrite with their own queries.
        my_rs.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        ' A query that fails to open goes to the error page, as a failed connection does (Exit Sub, for
        ' a redirect under On Error Resume Next does not end the request on Mono).
        If my_rs.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        ' Only the first matching row is displayed. When no row matches, every field keeps the
        ' blank set above.
        If Not my_rs.EOF Then
            HUTEXT1.Text = my_rs.Fields.Item("学号").Value
            HUTEXT2.Text = my_rs.Fields.Item("统编号").Value
            HUTEXT3.Text = my_rs.Fields.Item("姓名").Value
            HUTEXT4.Text = my_rs.Fields.Item("出生").Value
            ' Str pads non-negative numbers with a leading space, so an age of 15 appears as "
            ' 15".
            HUTEXT5.Text = Str(my_rs.Fields.Item("年龄").Value)
            HUTEXT6.Text = my_rs.Fields.Item("籍贯").Value
            HUTEXT7.Text = my_rs.Fields.Item("入学时间").Value
            HUTEXT8.Text = my_rs.Fields.Item("家长姓名").Value
            HUTEXT9.Text = my_rs.Fields.Item("家庭地址").Value
            HUTEXT10.Text = my_rs.Fields.Item("电话").Value
            HUTEXT11.Text = my_rs.Fields.Item("家庭详址").Value
            HUTEXT12.Text = Trim(my_rs.Fields.Item("毕业去向").Value)
            HUTEXT13.Text = my_rs.Fields.Item("去向地方").Value
            HUTEXT14.Text = my_rs.Fields.Item("政治面貌").Value
            hutext15.Text = my_rs.Fields.Item("班别").Value
            HUTEXT16.Text = my_rs.Fields.Item("民族").Value
            ' Setting SelectedValue to a value missing from the list raises an error. Under Resume
            ' Next that line is skipped and the list keeps its current selection.
            HUList1.SelectedValue = Trim(my_rs.Fields.Item("入学方式").Value)
            HUList2.SelectedValue = Trim(my_rs.Fields.Item("户口所在地").Value)
            HUList3.SelectedValue = Trim(my_rs.Fields.Item("家长职业").Value)
            Textbox1.Text = Trim(my_rs.Fields.Item("毕业类别").Value)
            Textbox2.Text = my_rs.Fields.Item("届别").Value

            hubList1.SelectedValue = Trim(my_rs.Fields.Item("性别").Value)
        End If
        ' Resume Next lets these closes run even after an earlier step failed.
        my_rs.Close()
        adoconn.Close()
        ' The grid and its heading stay hidden until one of the link buttons is clicked.
        Label1.Text = Session("HU_LOAD_NAME") & "毕业生学籍查询表"
        Label28.Visible = False
        DataGrid1.Visible = False
    End Sub



    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Response.Redirect("INDEX.ASPX")
    End Sub
    Private Sub my_load()
    End Sub

    ''' <summary>
    ''' Wraps MYCONNADO so that any exception while opening adoconn redirects to the error page
    ''' instead of surfacing.
    ''' </summary>
    Private Sub MYCONN()
        Try
            MYCONNADO()
        Catch ex As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub

    ''' <summary>
    ''' CStr turns the session object into text, and each single quote is doubled so it stays inside
    ''' a quoted SQL literal. For example, "a'b" becomes "a''b".
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Replace(CStr(value), "'", "''")
    End Function

    ''' <summary>
    ''' Each history button follows the same pattern: query one table for this student ordered by
    ''' 学年度 then 学期 ascending, set the grid heading, then display. This one reads LJS_QS.
    ''' </summary>
    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        Session("my_sql") = "SELECT * FROM LJS_QS WHERE 学号='" & SqlText(Session("MY_PISF_no")) & "' AND 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' order by 学年度 ASC,学期 ASC "
        Label28.Text = Session("HU_LOAD_NAME") + "学生历年考试成绩表"
        MY_GRIDLOCA()
    End Sub

    ''' <summary>
    ''' Same pattern as LinkButton5_Click, reading table JLSF.
    ''' </summary>
    Private Sub LinkButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton6.Click
        Session("my_sql") = "SELECT * FROM JLSF WHERE 学号='" & SqlText(Session("MY_PISF_no")) & "' AND 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' order by 学年度 ASC,学期 ASC "
        Label28.Text = Session("HU_LOAD_NAME") + "学生历年获奖处分情况表"
        MY_GRIDLOCA()
    End Sub

    ''' <summary>
    ''' Same pattern as LinkButton5_Click, reading table HU_PI.
    ''' </summary>
    Private Sub LinkButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton7.Click
        Session("my_sql") = "SELECT * FROM HU_PI WHERE 学号='" & SqlText(Session("MY_PISF_no")) & "' AND 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' order by 学年度 ASC,学期 ASC "
        Label28.Text = Session("HU_LOAD_NAME") + "学生历年德育及评语表"
        MY_GRIDLOCA()
    End Sub

    ''' <summary>
    ''' Runs whatever is in Session("my_sql") at call time, so every caller must store its query
    ''' there first.
    ''' </summary>
    Private Sub MY_GRIDLOCA()
        Label28.Visible = True
        DataGrid1.Visible = True
        Dim my_ds As DataSet
        Dim my_adapter As New OleDbDataAdapter()
        Dim conn As New OleDbConnection(connid)
        Dim cmd As New OleDbCommand(Session("my_sql"), conn)
        cmd.CommandType = CommandType.Text
        Try
            conn.Open()
            ' Fill names its first result table "Table". This mapping renames it "qs", which
            ' DataMember below depends on.
            my_adapter.TableMappings.Add("Table", "qs")
            my_adapter.SelectCommand = cmd
            my_ds = New DataSet("qs")
            my_adapter.Fill(my_ds)
        Catch ex As Exception
            conn.Close()
            ' ADOCONNERRCHAR is set before the redirect so that it carries this message text.
            ADOCONNERRCHAR = "远程数据库或主机已关闭；或者网络不通；或者数据库未设置完全共享。"
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
        ' Reached only after a successful Fill, since the failure path redirects away from this
        ' page.
        conn.Close()
        DataGrid1.DataSource = my_ds
        DataGrid1.DataMember = "qs"
        DataGrid1.DataBind()
    End Sub


End Class
