Option Strict Off

Public Class VFPDATAPATH
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Directory of INDEX.ASPX, ending in a path separator, rebuilt on every request in Page_Load;
    ''' both buttons build the VFPserver.txt path from it.
    ''' </summary>
    Private MY_FILEPATH As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A missing or empty login user in session ends the response here, so neither button
        ' handler runs for such a request.
        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If

        Dim i As Integer

        i = Len(Server.MapPath("INDEX.ASPX"))
        ' Dropping the last 10 characters (the length of "INDEX.ASPX") leaves the folder, e.g.
        ' "C:\site\INDEX.ASPX" has length 18 and keeps its first 8 characters, "C:\site\".
        MY_FILEPATH = Mid(Server.MapPath("INDEX.ASPX"), 1, i - 10)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim MY_NUM As Short

        ' Dir returns "" when the file does not exist; the text box then keeps whatever it already
        ' shows.
        If Dir(MY_FILEPATH & "VFPserver.txt") <> "" Then
            MY_NUM = FreeFile()
            Call FileOpen(MY_NUM, MY_FILEPATH & "VFPserver.txt", OpenMode.Input)
            ' Only the first line of the file is read, and an empty file leaves the text box
            ' unchanged.
            If EOF(MY_NUM) = False Then
                TextBox1.Text = LineInput(MY_NUM)
            End If
            Call FileClose(MY_NUM)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim MY_NUM As Short

        MY_NUM = FreeFile()
        ' Both branches write the same single trimmed line: Append creates a missing file, and
        ' Output truncates an existing one, so the file ends up holding just that line.
        If Dir(MY_FILEPATH & "VFPserver.txt") = "" Then
            Call FileOpen(MY_NUM, MY_FILEPATH & "VFPserver.txt", OpenMode.Append)
            Call PrintLine(MY_NUM, Trim(TextBox1.Text))
            Call FileClose(MY_NUM)
        Else
            Call FileOpen(MY_NUM, MY_FILEPATH & "VFPserver.txt", OpenMode.Output)
            Call PrintLine(MY_NUM, Trim(TextBox1.Text))
            Call FileClose(MY_NUM)
        End If
        Response.Output.Write("VFP教务管理数据库路径已存盘")
    End Sub

End Class
