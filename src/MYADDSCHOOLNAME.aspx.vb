' Lets a logged-in user add or edit the single record kept in the SCHOOLNAME table. Page_Init
' fills the seven text boxes from the table's first row. Page_Load then turns off the add button
' whenever a row already exists, so Button1 can insert only into an empty table, and Button2
' afterwards overwrites the first row. Each handler opens the shared adoconn through MYCONN and
' closes it before returning. Each handler also stores its SQL text in Session("my_sql") just
' before use.
Option Explicit On


Imports ADODB
Public Class WebForm11
    Inherits System.Web.UI.Page

#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox7 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()
        ' This runs during Init, before ASP.NET applies posted form values. On a postback, the
        ' user's edits therefore replace these database values instead of being lost.
        MYPAGELOAD()
        Button2.Enabled = True

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面

        '查看用户名是不是登录的用户
        If Session("jwgl_log_user") = "" Then

            ' Response.End stops the request here, so an unauthenticated visitor never reaches the
            ' database code below.
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
        '禁止小错误
        On Error Resume Next
        Dim adors As New Recordset
        MYCONN()

        Session("my_sql") = "SELECT * FROM SCHOOLNAME "
        adors.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic)
        ' Any existing row disables adding, which keeps the table at a single record. For example,
        ' one stored row leaves Button1 disabled and only Button2 usable.
        If Not adors.EOF Then
            Button1.Enabled = False '确认添加按钮
        End If
        adors.Close()
        adoconn.Close()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '增加单位
        '禁止小错误
        On Error Resume Next
        Dim adocmd As New Command
        ' The code goes in as a numeric literal through Val. For example, " 12ab " becomes 12 and
        ' an empty box becomes 0. The other six columns are bound to the six ? markers by
        ' position.
        Session("my_sql") = "INSERT INTO SCHOOLNAME (学校代码,学校名称,学校性质,学校等级,学校地址,学校网址,电子邮箱)" & _
        "VALUES (" & _
        Val(Trim(TextBox1.Text)) & ",?,?,?,?,?,?)"
        ' The parameters must be appended in exactly the order of the columns after 学校代码, because
        ' ADO matches ? markers positionally.
        ADDTEXTPARAM(adocmd, Trim(TextBox2.Text))
        ADDTEXTPARAM(adocmd, Trim(TextBox3.Text))
        ADDTEXTPARAM(adocmd, Trim(TextBox4.Text))
        ADDTEXTPARAM(adocmd, Trim(TextBox5.Text))
        ADDTEXTPARAM(adocmd, Trim(TextBox6.Text))
        ADDTEXTPARAM(adocmd, Trim(TextBox7.Text))

        '上面是赋值 赋值 并不执行
        MYCONN()
        adocmd.ActiveConnection = adoconn
        adocmd.CommandText = Session("my_sql")
        adocmd.CommandType = CommandTypeEnum.adCmdText
        adocmd.Execute()
        adoconn.Close()
        '写执行后的语句
        If Err.Number <> 0 Then Response.Output.Write("新增数据失败") Else Response.Output.Write("新增数据成功")

    End Sub

    Private Sub ADDTEXTPARAM(ByVal adocmd As Command, ByVal myvalue As String)
        ' The parameter is unnamed and its size is the text length plus one. For example, "abc"
        ' gets size 4 and an empty string gets size 1.
        adocmd.Parameters.Append(adocmd.CreateParameter(, DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(myvalue) + 1, myvalue))
    End Sub

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload

    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Response.Redirect("MYMAIN.aspx")

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '禁止小错误
        On Error Resume Next
        '限制字串仅仅为11位
        If Len(TextBox1.Text) > 11 Then
            Response.Output.Write("学校代码超过11位")
            Exit Sub
        End If
        Dim adors As Recordset
        Dim adocmd As New Command
        adors = New Recordset
        MYCONN()
        Session("my_sql") = "SELECT * FROM SCHOOLNAME"
        adocmd.CommandText = Session("my_sql")
        adocmd.CommandType = CommandTypeEnum.adCmdText
        adocmd.ActiveConnection = adoconn
        ' The dynamic cursor with optimistic locking makes the opened rows writable. The field
        ' assignments below then edit the first row in place.
        adors.Open(adocmd, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        If Not adors.EOF Then
            adors.Fields("学校代码").Value = TextBox1.Text
            adors.Fields("学校名称").Value = Trim(TextBox2.Text)
            adors.Fields("学校性质").Value = Trim(TextBox3.Text)
            adors.Fields("学校等级").Value = Trim(TextBox4.Text)
            adors.Fields("学校地址").Value = Trim(TextBox5.Text)
            adors.Fields("学校网址").Value = Trim(TextBox6.Text)
            adors.Fields("电子邮箱").Value = Trim(TextBox7.Text)
            ' A value the row does not take (a code that is no number) writes nothing.
            If Err.Number = 0 Then adors.Update()
            If Err.Number <> 0 Then Response.Output.Write("数据更新失败") Else Response.Output.Write("数据成功更新")
        Else
            Response.Output.Write("数据更新失败")
        End If
        adors.Close()
        adoconn.Close()
        ' Reloading copies the stored values back into the boxes, so the page shows what the table
        ' now holds.
        MYPAGELOAD() '从新装载数据
    End Sub
    Private Sub MYPAGELOAD()
        '禁止小错误
        On Error Resume Next
        Dim adors As New Recordset
        Session("my_sql") = "SELECT * FROM SCHOOLNAME "
        MYCONN()

        ' A static cursor is enough here, since the row is only read. Only the first row is used.
        adors.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
        If Not adors.EOF Then
            TextBox1.Text = adors.Fields("学校代码").Value
            TextBox2.Text = adors.Fields("学校名称").Value
            TextBox3.Text = adors.Fields("学校性质").Value
            TextBox4.Text = adors.Fields("学校等级").Value
            TextBox5.Text = adors.Fields("学校地址").Value
            TextBox6.Text = adors.Fields("学校网址").Value
            TextBox7.Text = adors.Fields("电子邮箱").Value
            adors.Close()
            ' This repeats the Page_Load rule so that Button1 is also disabled whenever a row is
            ' found at Init time.
            Button1.Enabled = False
        Else
            adors.Close()
        End If
        adoconn.Close()
    End Sub
    Private Sub MYCONN()
        Try
            MYCONNADO()
        Catch myerr As Exception
            ' Response.Redirect ends the current request, so callers do not continue after a
            ' connection error.
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub


End Class
