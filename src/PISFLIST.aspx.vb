''' <summary>
''' Shows the rows returned by the SQL text in Session("my_sql") in a DataGrid, a page at a time,
''' with links to go to the first, previous, next and last page and one back to MYQSLIST.aspx. Each
''' paging handler first calls connecttodata, which reruns the query, fills the "qs" table and
''' derives the page size, row count and page count. It then moves the position kept in
''' Session("currentpage") and Session("recno") and calls MYLOAD_PAGE to bind that slice of rows.
''' The fields last only one request, so the session keys carry the position between postbacks.
''' </summary>
Public Class PISFLIST
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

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
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Holds the row count from connecttodata so the page label can show how many people are
    ''' listed.
    ''' </summary>
    Private I_COUN As Integer
    Private IT As Integer
    ''' <summary>
    ''' Filled only by connecttodata, so MYLOAD_PAGE must run after it in the same request.
    ''' </summary>
    Dim my_dataset As DataSet
    Dim myadp As New System.Data.OleDb.OleDbDataAdapter
    Dim MYCONNSET As New System.Data.OleDb.OleDbConnection(connid)
    Dim pagesize, pagecount, maxrec As Integer

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用。
        '使用代码编辑器修改它。
        InitializeComponent()
        ' Init runs before posted values are loaded, so these are only defaults that a typed page
        ' size or spacing replaces on postback.
        pagesize = 5
        TextBox1.Text = pagesize
        TextBox2.Text = 40
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码

        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
        Label1.Text = Session("HU_JXTX")


    End Sub

    Public Sub connecttodata()
        Dim mycomm As New System.Data.OleDb.OleDbCommand(Session("my_sql"), MYCONNSET)
        mycomm.CommandType = CommandType.Text
        Try
            MYCONNSET.Open()
            ' Mapping "Table" to "qs" makes Fill name its result table "qs", the name the counts
            ' and MYLOAD_PAGE look up.
            myadp.TableMappings.Add("Table", "qs")
            myadp.SelectCommand = mycomm
            my_dataset = New DataSet("qs")

            myadp.Fill(my_dataset)
        Catch objException As Exception

            MYCONNSET.Close()
            ADOCONNERRCHAR = "远程数据库或主机已关闭；或者网络不通；或者数据库未设置完全共享。"
            ' Redirect ends the request, so the paging code after the Try does not run when the
            ' query fails.
            Response.Redirect("ADOCONNERR.ASPX")
        End Try

        MYCONNSET.Close()
        ' A size below 1 or no number keeps the 5 set in Init.
        If Val(TextBox1.Text) >= 1 Then pagesize = Val(TextBox1.Text) Else TextBox1.Text = pagesize
        maxrec = my_dataset.Tables("qs").Rows.Count
        I_COUN = maxrec
        ' With 12 rows and size 5, 12\5 = 2 and the remainder 2 adds a page, giving 3. With 3
        ' rows, 0 is raised to 1 and the second test fails, so no page is added. No rows also
        ' gives 1 page.
        pagecount = maxrec \ pagesize
        If pagecount < 1 Then pagecount = 1
        If (maxrec Mod pagesize > 0 And maxrec \ pagesize >= 1) Then
            pagecount = pagecount + 1
        End If
        Label1.Text = Session("HU_JXTX")

    End Sub

    Private Sub MYLOAD_PAGE()
        ' An error inside the copy loop is skipped and the loop goes on.
        On Error Resume Next
        Dim line, endrow As Integer
        Dim pagetable As DataTable
        ' Clone copies only the columns, so the grid gets just the rows imported below.
        pagetable = my_dataset.Tables("qs").Clone
        ' A page past the last one (the size or the rows changed) shows the last page.
        If Session("currentpage") > pagecount Then Session("currentpage") = pagecount : Session("recno") = pagesize * (pagecount - 1)
        ' Only the last page runs to maxrec. With size 5 and recno 5, page 2 of 3 ends at row 10
        ' and shows rows 5 to 9.
        If Session("currentpage") = pagecount Then
            endrow = maxrec
        Else
            endrow = pagesize * Session("currentpage")
        End If
        For line = Session("recno") To endrow - 1
            pagetable.ImportRow(my_dataset.Tables("qs").Rows(line))
        Next

        With DataGrid1
            .DataSource = pagetable
            .DataBind()
            Label3.Text = "第 " & Session("currentpage").ToString() & "页 / 共 " & pagecount.ToString() & "页(共有 " & Str(I_COUN) & "  人)"
        End With
    End Sub

    ' Mono's DataGrid cannot load back a style changed after tracking (InvalidCastException on the
    ' next postback), so the cell spacing is set once the view state is saved, on every request.
    Private Sub Page_SaveStateComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SaveStateComplete
        On Error Resume Next
        ' Text that is not a number makes CType fail. The error is skipped and the spacing is left
        ' unchanged.
        DataGrid1.CellSpacing = CType(TextBox2.Text, Integer)
    End Sub

    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        Response.Redirect("MYQSLIST.aspx")
    End Sub

    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        Call connecttodata()
        If Session("recno") = maxrec Then Exit Sub

        Session("currentpage") = pagecount
        ' For 12 rows at size 5 this gives 5 × (3 − 1) = 10, the first row of page 3.
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Call connecttodata()
        Session("currentpage") = Session("currentpage") + 1
        ' Past the last page, the page is held at pagecount and reloaded from that page's start
        ' row.
        If Session("currentpage") > pagecount Then
            Session("currentpage") = pagecount
            If Session("recno") = maxrec Then Exit Sub
        End If

        Session("recno") = pagesize * (Session("currentpage") - 1)

        MYLOAD_PAGE()

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        Call connecttodata()

        If Session("currentpage") = pagecount Then
            Session("recno") = pagesize * (Session("currentpage") - 2)
        End If
        Session("currentpage") = Session("currentpage") - 1
        ' Going below page 1 resets the page to 1 and exits before MYLOAD_PAGE, so the grid is not
        ' rebound on this click.
        If Session("currentpage") < 1 Then
            Session("currentpage") = 1
            Exit Sub
        End If
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Both keys are reset before the query, so the first page always starts at row 0, even
        ' after the page size changes.
        Session("currentpage") = 1
        Session("recno") = 0
        Call connecttodata()
        MYLOAD_PAGE()

    End Sub

    Private Sub MYCONN()
        Try
            ' Any exception from MYCONNADO sends the browser to the error page.
            MYCONNADO()
        Catch objException As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub

End Class
