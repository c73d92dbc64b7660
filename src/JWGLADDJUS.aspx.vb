' A registration page that shows the value of getval, checks a number typed into TextBox1 against
' a value derived from getval, and on a match writes that number to a file beside INDEX.ASPX
' before redirecting there. Page_Load works out the folder on every request before any click
' handler runs, and Button1_Click relies on it.
Imports System.Web.UI.WebControls

Public Class JWGLADDJUS
    Inherits System.Web.UI.Page
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label

    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Folder path including its trailing separator, rebuilt in Page_Load on each request.
    ''' </summary>
    Dim MY_FILEPATH As String
    Dim FILEPATH_LEN As Integer

#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox

    '注意:以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用
        '请不要使用代码编辑器修改它。
        InitializeComponent()
        Label2.Text = "服务器端机器码: " + Str(getval)
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FILEPATH_LEN = Len(Server.MapPath("INDEX.ASPX"))
        ' "INDEX.ASPX" is 10 characters long, so cutting 10 from its mapped path leaves just the
        ' folder.
        MY_FILEPATH = Mid(Server.MapPath("INDEX.ASPX"), 1, FILEPATH_LEN - 10)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim FILECON As Short

            ' The expected code is Int((getval - 2034678) / 4) + 89; for example, 2034690 gives 12
            ' / 4 = 3, plus 89 = 92. Val reads only leading digits, so text with none counts as 0.
            If Int((getval - 2034678) / 4) + 89 = Val(Trim(TextBox1.Text)) Then
                FILECON = FreeFile
                ' Append creates the missing file and Output empties an existing one, so both
                ' branches leave only this code in it.
                If Dir(MY_FILEPATH + "注册码.JWGL", FileAttribute.Normal) = "" Then
                    FileOpen(FILECON, MY_FILEPATH + "注册码.JWGL", OpenMode.Append)
                    PrintLine(FILECON, Trim(TextBox1.Text))
                    FileClose(FILECON)
                Else
                    FileOpen(FILECON, MY_FILEPATH + "注册码.JWGL", OpenMode.Output)
                    PrintLine(FILECON, Trim(TextBox1.Text))
                    FileClose(FILECON)
                End If
                Response.Write("<script> alert('注册成功,多谢您使用本软件。请不要对C盘格式化,否则须重新获得注册码 ！！！') </script>")
                Response.Redirect("INDEX.ASPX")
            Else
                Response.Write("<script> alert('注册不成功,请重新注册码') </script>")
            End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Passing True ends the response right after the redirect.
        Response.Redirect("INDEX.ASPX", True)
    End Sub
End Class
