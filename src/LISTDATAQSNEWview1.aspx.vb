''' <summary>
''' Shows the rows of a query stored in the session as a paged grid, for logged-in users only. Each
''' paging button calls my_conndata_qs, which reruns the query from Session("my_sql"), adds extra
''' character columns and works out the page size and page count. MYLOAD_PAGE then copies the
''' current page's rows into the grid. The page number and first row index live in
''' Session("currentpage") and Session("recno"), because the fields are rebuilt on each request, so
''' the buttons must set both before MYLOAD_PAGE runs.
''' </summary>
Public Class listdataQSnewview1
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

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' I_COUN keeps a copy of the row count for the summary in Label3.
    ''' </summary>
    Dim I_COUN, IT As Integer
    Dim my_dataset As New Data.DataSet
    Dim myadp As New OleDb.OleDbDataAdapter

    Dim MYCONNSET As New OleDb.OleDbConnection(connid)
    ''' <summary>
    ''' Set by my_conndata_qs on each paging request: maxrec is the row count and pagecount the
    ''' number of pages.
    ''' </summary>
    Dim pagesize, pagecount, maxrec As Integer
    Dim MYVIEW As New DataView

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'Put user code to initialize the page here
        InitializeComponent()

        ' Default rows per page, also written to TextBox1 so the box starts at 30.
        pagesize = 30
        TextBox1.Text = pagesize
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("jwgl_log_user") = "" Then
            ' A request with no logged-in user in the session gets this message, and Response.End
            ' stops the page.
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
        Label1.Text = Session("HU_JXTX")
    End Sub

    Private Sub MYLOAD_PAGE()
        On Error Resume Next
        Dim Counter As Integer
        Dim pagetable As DataTable
        ' Clone copies only the columns, so the grid gets the schema of qs with just this page's
        ' rows.
        pagetable = my_dataset.Tables("qs").Clone
        Dim m As Integer

        ' A page past the last one (the size or the rows changed) shows the last page.
        If Session("currentpage") > pagecount Then Session("currentpage") = pagecount : Session("recno") = pagesize * (pagecount - 1)
        ' Rows run from recno to m - 1. With size 30, 65 rows and page 2 of 3, m is 60 and rows 30
        ' to 59 show; on the last page m is maxrec, so rows 60 to 64 show.
        If (Session("currentpage") = pagecount) Then
            m = maxrec
        Else
            m = pagesize * Session("currentpage")
        End If
        For Counter = Session("recno") To m - 1
            pagetable.ImportRow(MYVIEW.Item(Counter).Row)
        Next
        DataGrid1.DataSource = pagetable
        DataGrid1.DataBind()
        Label3.Text = "第 " & (Session("currentpage")).ToString() & "页 / 共 " & pagecount.ToString & "页" & "(共有 " & Str(I_COUN) & "  人" & ")"


    End Sub
    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        Response.Redirect("MYQSLIST.aspx")
    End Sub

    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        Call my_conndata_qs()
        If Session("recno") = maxrec Then
            Exit Sub
        End If
        ' Jumping to the last page sets recno to that page's first row, for example 30 * (3 - 1) =
        ' 60.
        Session("currentpage") = pagecount

        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Call my_conndata_qs()
        Session("currentpage") = Session("currentpage") + 1
        ' Going past the end keeps the last page and reloads it, unless recno already equals
        ' maxrec.
        If (Session("currentpage") > pagecount) Then
            Session("currentpage") = pagecount
            If Session("recno") = maxrec Then
                Exit Sub
            End If
        End If
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Call my_conndata_qs()
        ' On the last page recno is first set from the old page number; the Else branch below sets
        ' it again from the new page number.
        If (Session("currentpage") = pagecount) Then
            Session("recno") = pagesize * (Session("currentpage") - 2)
        End If
        Session("currentpage") = Session("currentpage") - 1
        ' From page 1 the number is clamped back to 1 and the grid is not rebound.
        If (Session("currentpage") < 1) Then
            Session("currentpage") = 1
        Else
            Session("recno") = pagesize * (Session("currentpage") - 1)
            MYLOAD_PAGE()
        End If
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Page 1 starts at row index 0; both are set before loading so that MYLOAD_PAGE starts at
        ' the top.
        Session("currentpage") = 1
        Session("recno") = 0
        Call my_conndata_qs()
        MYLOAD_PAGE()
    End Sub
    Private Sub my_conndata_qs()
        Dim myCmd As New OleDb.OleDbCommand(Session("my_sql"), MYCONNSET)
        Dim mystr As String
        myCmd.CommandType = CommandType.Text
        Dim j As Integer
        MYCONNSET.Open()
        ' Maps the adapter's default table name to qs, the name that the view and MYLOAD_PAGE
        ' read.
        myadp.TableMappings.Add("Table", "qs")
        myadp.SelectCommand = myCmd
        my_dataset = New DataSet("qs")
        Try
            myadp.Fill(my_dataset)
        Finally
            MYCONNSET.Close()
        End Try
        j = 1
        ' Session("MY_hu_sql") is read as two-character names three characters apart, so a value
        ' such as "ab,cd" adds Char columns named ab and cd.
        Do While j <= Len(Session("MY_hu_sql"))
            mystr = Mid(Session("MY_hu_sql"), j, 2)
            my_dataset.Tables("qs").Columns.Add(mystr, System.Type.GetType("System.Char"))
            j = j + 3
        Loop
        MYVIEW = New Data.DataView
        With MYVIEW
            .Table = my_dataset.Tables("qs")
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
        End With

        ' A size below 1 or no number keeps the 30 set in Init.
        If Val(TextBox1.Text) >= 1 Then pagesize = Val(TextBox1.Text) Else TextBox1.Text = pagesize
        maxrec = MYVIEW.Count
        I_COUN = maxrec
        ' Integer division gives the full pages, and a partial page adds one. With 65 rows and
        ' size 30 that is 2 plus 1, or 3; with 10 rows, 0 becomes 1 and nothing is added, since 10
        ' \ 30 is 0.
        pagecount = maxrec \ pagesize
        If pagecount < 1 Then
            pagecount = 1
        End If
        If (((maxrec Mod pagesize) > 0) And ((maxrec \ pagesize) >= 1)) Then
            pagecount = pagecount + 1
        End If

        ' Refreshes the heading, which Page_Load also sets.
        Label1.Text = Session("HU_JXTX")

    End Sub

End Class
