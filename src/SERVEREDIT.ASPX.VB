Public Class serveredit
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox7 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object
    Private MY_FILEPATH As String

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用。
        '使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        Dim D_LEN As Integer
        D_LEN = Len(Server.MapPath("INDEX.ASPX"))
        MY_FILEPATH = Mid(Server.MapPath("INDEX.ASPX"), 1, D_LEN - 10)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim FNUM As Short, I As Integer
        For I = 1 To 5
            inbuf(I) = ""
        Next
        If Dir(MY_FILEPATH + "sqlserver.txt") <> "" Then
            FNUM = FreeFile()
            FileOpen(FNUM, MY_FILEPATH + "sqlserver.txt", OpenMode.Input)
            I = 1
            Do Until EOF(FNUM)
                inbuf(I) = LineInput(FNUM)
                I = I + 1
            Loop
            FileClose(FNUM)
            TextBox7.Text = Trim(inbuf(1))
            TextBox3.Text = Trim(inbuf(2))
            TextBox4.Text = Trim(inbuf(3))
            TextBox5.Text = Trim(inbuf(4))
            TextBox6.Text = Trim(inbuf(5))
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim FNUM As Short, I As Integer
        If Trim(TextBox7.Text) = "" Then
            Response.Output.Write("请输入SQL服务器名称")
            Exit Sub
        End If
        inbuf(1) = Trim(TextBox7.Text)
        inbuf(2) = Trim(TextBox3.Text)
        inbuf(3) = Trim(TextBox4.Text)
        inbuf(4) = Trim(TextBox5.Text)
        inbuf(5) = Trim(TextBox6.Text)
        FNUM = FreeFile()
        If Dir(MY_FILEPATH + "sqlserver.txt") = "" Then
            FileOpen(FNUM, MY_FILEPATH + "sqlserver.txt", OpenMode.Append)
            For I = 1 To 5
                PrintLine(FNUM, inbuf(I))
            Next
            FileClose(FNUM)
        Else
            FileOpen(FNUM, MY_FILEPATH + "sqlserver.txt", OpenMode.Output)
            For I = 1 To 5
                PrintLine(FNUM, inbuf(I))
            Next
            FileClose(FNUM)
        End If
        Response.Output.Write("SQL服务器设置已存盘")
    End Sub

End Class
