' Shows one student's record and, on request, that student's history tables. Page_Init calls
' load_hu_namedata, which looks up the row matching the session's 学号 and name, copies its columns
' into the text boxes and lists, and hides the grid. Page_Load then ends the response if either
' session value is empty. Each of LinkButton5, 6 and 7 writes a query and caption, then calls
' MY_GRIDLOCA to fill DataGrid1. Session("my_sql") carries the query from whichever step runs last
' into the code that executes it.
Option Strict Off
Option Explicit On
Imports system.data
Imports system.data.oledb
Imports system.Web.UI
Imports ADODB
Public Class listdatahu2
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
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
    ''' Each HUTEXT box and HUList list is loaded from one column of the HU row in load_hu_namedata.
    ''' </summary>
    Protected WithEvents HUTEXT13 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT12 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUList5 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents HUList4 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents HUTEXT11 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT9 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT10 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HUTEXT8 As System.Web.UI.WebControls.TextBox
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
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label28 As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Init runs before Load, so the record is read before Page_Load checks the session. Because it
    ''' runs on every request, including link-button postbacks, the row is read again each time.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
        Call load_hu_namedata()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Session("HU_LOAD_NAME") = "" Or Session("MY_PISF_no") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            ' Response.End stops the page here, so no handler or grid code runs for a rejected
            ' request.
            Response.End()
        End If
    End Sub

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the value stays one SQL string literal when placed between
    ''' quotes. For example, O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Replace(CStr(value), "'", "''")
    End Function
    Private Sub load_hu_namedata()
        ' A failing line is skipped. A DBNull column that cannot convert to String leaves its box
        ' at the "" set just below. A value missing from a list's items leaves that list's
        ' selection unchanged.
        On Error Resume Next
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
        Dim my_rs As New ADODB.Recordset
        ' Only rows whose 学籍变动 is empty, 入 or 复 match. The name is trimmed here but not in the
        ' link-button queries.
        Session("my_sql") = "SELECT * FROM HU WHERE 学号='" & SqlText(Session("MY_PISF_no")) & "' AND (学籍变动= '' OR 学籍变动='入' OR 学籍变动='复') AND 姓名='" & SqlText(Trim(Session("HU_LOAD_NAME"))) & "'"
        Call MYCONN()
        my_rs.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        ' A query that fails to open goes to the error page, as a failed connection does (Exit Sub, for
        ' a redirect under On Error Resume Next does not end the request on Mono).
        If my_rs.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        ' Only the first matching row is shown. If no row matches, every box stays empty.
        If Not my_rs.EOF Then
            HUTEXT1.Text = my_rs.Fields("学号").Value
            HUTEXT2.Text = my_rs.Fields("统编号").Value
            HUTEXT3.Text = my_rs.Fields("姓名").Value
            HUTEXT4.Text = my_rs.Fields("出生").Value
            ' Str puts a leading space before non-negative numbers, so an age of 15 shows as "
            ' 15".
            HUTEXT5.Text = Str(my_rs.Fields("年龄").Value)
            HUTEXT6.Text = my_rs.Fields("籍贯").Value
            HUTEXT7.Text = my_rs.Fields("入学时间").Value
            HUTEXT8.Text = my_rs.Fields("家长姓名").Value
            HUTEXT9.Text = my_rs.Fields("家庭地址").Value
            HUTEXT10.Text = my_rs.Fields("电话").Value
            HUTEXT11.Text = my_rs.Fields("家庭详址").Value
            HUTEXT12.Text = my_rs.Fields("变动时间").Value
            HUTEXT13.Text = my_rs.Fields("变动去向").Value
            HUTEXT14.Text = my_rs.Fields("政治面貌").Value
            hutext15.Text = my_rs.Fields("班别").Value
            HUTEXT16.Text = my_rs.Fields("民族").Value
            ' SelectedValue must equal an item's value exactly, so padding is trimmed before
            ' matching.
            HUList1.SelectedValue = Trim(my_rs.Fields("入学方式").Value)
            HUList2.SelectedValue = Trim(my_rs.Fields("户口所在地").Value)
            HUList3.SelectedValue = Trim(my_rs.Fields("家长职业").Value)
            HUList4.SelectedValue = Trim(my_rs.Fields("学籍变动").Value)
            HUList5.SelectedValue = Trim(my_rs.Fields("变动原因").Value)
            hubList1.SelectedValue = Trim(my_rs.Fields("性别").Value)
        End If
        ' The recordset is closed before the connection it was opened on.
        my_rs.Close()
        adoconn.Close()
        Label1.Text = Session("HU_LOAD_NAME") & "   学籍查询数据表"
        ' The grid and its caption stay hidden until one of the history link buttons is clicked.
        Label28.Visible = False
        DataGrid1.Visible = False
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Response.Redirect("INDEX.ASPX")
    End Sub
    Private Sub my_load()

    End Sub
    ''' <summary>
    ''' Any exception from MYCONNADO sends the browser to the error page instead of surfacing on
    ''' this page.
    ''' </summary>
    Private Sub MYCONN()
        Try
            MYCONNADO()
        Catch Err As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub

    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        ' Exam results for the same student, ordered by school year and then term. MY_GRIDLOCA
        ' runs whatever this handler leaves in Session("my_sql").
        Session("my_sql") = "SELECT * FROM QS WHERE 学号='" & SqlText(Session("MY_PISF_no")) & "' AND 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' order by 学年度 ASC,学期 ASC "
        Label28.Text = Session("HU_LOAD_NAME") + "学生历年考试成绩表"
        Call MY_GRIDLOCA()
    End Sub

    Private Sub LinkButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton6.Click
        ' Awards and penalties, built the same way as the exam query but from JLSF.
        Session("my_sql") = "SELECT * FROM JLSF WHERE 学号='" & SqlText(Session("MY_PISF_no")) & "' AND 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' order by 学年度 ASC,学期 ASC "
        Label28.Text = Session("HU_LOAD_NAME") + "学生历年获奖处分情况表"
        Call MY_GRIDLOCA()
    End Sub

    Private Sub LinkButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton7.Click
        ' Moral-education records and comments, from HU_PI, in the same order.
        Session("my_sql") = "SELECT * FROM HU_PI WHERE 学号='" & SqlText(Session("MY_PISF_no")) & "' AND 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' order by 学年度 ASC,学期 ASC "
        Label28.Text = Session("HU_LOAD_NAME") + "学生历年德育及评语表"
        Call MY_GRIDLOCA()
    End Sub
    ''' <summary>
    ''' Runs the SQL in Session("my_sql") through OleDb with connid, apart from the ADODB path used
    ''' for the record, so callers must set Session("my_sql") and Label28 first. It shows the grid
    ''' and caption before querying.
    ''' </summary>
    Private Sub MY_GRIDLOCA()
        Label28.Visible = True
        DataGrid1.Visible = True
        Dim DS As DataSet
        Dim objAdapter As New OleDbDataAdapter
        Dim objConnection As New OleDbConnection(connid)
        Dim objCommand As New OleDbCommand(Session("my_sql"), objConnection)
        objCommand.CommandType = CommandType.Text
        Try
            objConnection.Open()
            ' Maps the adapter's default "Table" name to "qs", so the DataMember set below finds
            ' the rows whatever table the query read.
            objAdapter.TableMappings.Add("Table", "qs")
            objAdapter.SelectCommand = objCommand
            DS = New DataSet("qs")
            objAdapter.Fill(DS)
        Catch err As Exception
            ' On failure the connection is closed and the error text is stored before leaving for
            ' the error page.
            objConnection.Close()
            ADOCONNERRCHAR = "远程数据库或主机已关闭；或者网络不通；或者数据库未设置完全共享。"
            Response.Redirect("ADOCONNERR.ASPX")
        End Try

        objConnection.Close()
        ' The DataSet's "qs" table becomes the grid's source, and DataBind builds the rows.
        Me.DataGrid1.DataSource = DS
        Me.DataGrid1.DataMember = "qs"
        Me.DataGrid1.DataBind()
    End Sub
End Class
