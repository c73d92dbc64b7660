''' <summary>
''' Shows the result rows of the SQL text kept in Session("my_sql") in a paged grid, after writing a
''' tie-aware rank into each row's 班名 column. Every paging link re-runs the query through
''' connecttodata, which fills the data set, numbers the rows and works out page size and page
''' count, before MYLOAD_PAGE binds one page. The current page number and its first row index live
''' in Session("currentpage") and Session("recno"), so they survive between postbacks while the data
''' set does not. Page_Load turns away requests whose login session value is empty.
''' </summary>
Public Class listdataQSnew
    Inherits System.Web.UI.Page

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton4 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton5 As System.Web.UI.WebControls.LinkButton

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Row count kept for the text of Label3.
    ''' </summary>
    Dim I_COUN As Integer
    Dim IT As Integer
    Dim my_dataset As DataSet
    Dim myadp As New OleDb.OleDbDataAdapter
    Dim MYCONNSET As New OleDb.OleDbConnection(connid) '创建并实例化Connection对象
    ''' <summary>
    ''' Set by connecttodata on each request; MYLOAD_PAGE and the link handlers read them, so they
    ''' hold values only after it has run.
    ''' </summary>
    Dim pagesize, pagecount, maxrec As Integer


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
        ' Set during Init, before posted values are loaded, so a size the user typed replaces this
        ' 5 in the text box by the time connecttodata reads it.
        pagesize = 5
        TextBox1.Text = pagesize
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An empty login value ends the response here, so no link handler runs for that request.
        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
        Label1.Text = Session("HU_JXTX")

    End Sub

    Private Sub connecttodata()
        '这个过程负责连接数据库
        Dim sqlComm As New OleDb.OleDbCommand(Session("my_sql"), MYCONNSET) '创建并实例化Command对象
        Dim oldtotal As Double
        Dim Co, NN As Integer
        Dim JS As Integer
        sqlComm.CommandType = CommandType.Text    '设置命令
        Try
            MYCONNSET.Open()        '打开连接
            ' Maps the adapter's default table name to qs, which every Tables("qs") lookup below
            ' depends on.
            myadp.TableMappings.Add("Table", "qs")   '定义数据集的名字
            myadp.SelectCommand = sqlComm
            my_dataset = New DataSet("qs")
            myadp.Fill(my_dataset) '执行SELECT操作
        Catch ex As Exception
            MYCONNSET.Close()
            ' The message is stored for the error page before the browser is sent there.
            ADOCONNERRCHAR = "远程数据库或主机已关闭；或者网络不通；或者数据库未设置完全共享。"
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
        MYCONNSET.Close()
        JS = 1
        NN = 0

        For Co = 0 To my_dataset.Tables("qs").Rows.Count - 1
            Dim myrow As DataRow = my_dataset.Tables("qs").Rows(Co)
            ' Equal totals on consecutive rows share a rank and the next different total skips
            ' ahead: totals 90, 90, 85 give ranks 1, 1, 3, as NN goes to 1, stays 1 while JS
            ' becomes 2, then becomes 1 + 2 = 3. The Co > 0 test keeps a first row with total 0
            ' from matching the starting oldtotal of 0.
            If Co > 0 AndAlso oldtotal = myrow("总分") Then
                JS = JS + 1
            Else
                NN = NN + JS
                JS = 1
            End If

            myrow("班名") = NN
            oldtotal = myrow("总分")
        Next

        ' The page size comes from the posted text box, so the user can change it; a size below 1
        ' or no number keeps the 5 set in Init.
        If Val(TextBox1.Text) >= 1 Then pagesize = Val(TextBox1.Text) Else TextBox1.Text = pagesize
        maxrec = my_dataset.Tables("qs").Rows.Count '获得总数
        I_COUN = maxrec
        pagecount = maxrec \ pagesize '获得页数
        If pagecount < 1 Then pagecount = 1
        ' Whole pages plus one for a partial page: 12 rows at size 5 give 12 \ 5 = 2 with
        ' remainder 2, so 3 pages; 3 rows give 0, raised to 1, with no extra page because 3 \ 5 is
        ' 0.
        If maxrec Mod pagesize > 0 And maxrec \ pagesize >= 1 Then pagecount = pagecount + 1
        Label1.Text = Session("HU_JXTX")
    End Sub

    Private Sub MYLOAD_PAGE()
        On Error Resume Next

        ' Clone copies only the columns, so the grid is bound to a table holding just this page's
        ' rows.
        Dim pagetable As DataTable = my_dataset.Tables("qs").Clone
        ' A page past the last one (the size or the rows changed) shows the last page.
        If Session("currentpage") > pagecount Then Session("currentpage") = pagecount : Session("recno") = pagesize * (pagecount - 1)
        '显示当前页和转到当前页来
        Dim endrow As Integer
        If Session("currentpage") = pagecount Then
            endrow = maxrec
        Else
            endrow = pagesize * Session("currentpage")
        End If
        Dim i_go As Integer
        ' Copies rows recno through endrow - 1; for page 3 of 12 rows at size 5 that is rows 10
        ' and 11, because the last page ends at maxrec.
        For i_go = Session("recno") To endrow - 1
            pagetable.ImportRow(my_dataset.Tables("qs").Rows(i_go))
        Next
        DataGrid1.DataSource = pagetable
        DataGrid1.DataBind()
        Label3.Text = "第 " + Session("currentpage").ToString + " 页 / 共 " + pagecount.ToString + "页" + "(共有 " + Str(I_COUN) + "  人)"
    End Sub


    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        Response.Redirect("MYQSLIST.aspx")
    End Sub

    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        '末页
        connecttodata()
        If Session("recno") = maxrec Then Exit Sub
        ' recno becomes the first row of the last page, for example 5 * (3 - 1) = 10.
        Session("currentpage") = pagecount
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        '下页
        connecttodata()
        ' A step past the last page is clamped to the last page.
        Session("currentpage") += 1
        If Session("currentpage") > pagecount Then
            Session("currentpage") = pagecount
            If Session("recno") = maxrec Then
                Exit Sub
            End If
        End If
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        '上页
        connecttodata()
        If Session("currentpage") = pagecount Then Session("recno") = pagesize * (Session("currentpage") - 2)

        ' From page 1 the number drops to 0, is reset to 1, and the handler returns without
        ' rebinding the grid.
        Session("currentpage") -= 1
        If Session("currentpage") < 1 Then
            Session("currentpage") = 1
            Exit Sub
        End If
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        '首页
        Session("currentpage") = 1
        Session("recno") = 0
        connecttodata()
        MYLOAD_PAGE()
    End Sub

    Private Sub MYCONN()
        Try
            MYCONNADO()
        Catch ex As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub
End Class
