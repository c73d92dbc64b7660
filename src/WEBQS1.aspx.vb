' Lets a signed-in user page through the rows returned by the query in Session("my_sql") and enter
' a score for one row at a time in an edit row. Each handler first calls connecttodata to refill
' the "qs" table and recount the pages. MYLOAD_PAGE then copies the current page's rows into a new
' table and binds it to DataGrid1. The position lives in Session("currentpage") and in
' Session("recno"), the index of the first row shown, while IT picks the edit row within that
' page. Saving writes the score through ADO to the column named in Session("kim"), then moves the
' edit row on and turns the page when it runs past the page size.
Option Explicit On

Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Public Class WEBQS1
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Edit row within the shown page, not within the whole result; it starts at 0 on every
    ''' request, so the paging buttons open the first row of the new page.
    ''' </summary>
    Dim IT As Integer
    Dim my_dataset As DataSet
    Dim myadp As New OleDbDataAdapter
    ''' <summary>
    ''' Built from connid for each page object; connecttodata opens it around the fill and closes it
    ''' again.
    ''' </summary>
    Dim MYCONNSET As New OleDbConnection(connid)
    ''' <summary>
    ''' pagesize, pagecount and maxrec are set by connecttodata, so handlers call it before reading
    ''' them.
    ''' </summary>
    Dim pagesize As Integer
    Dim pagecount As Integer
    Dim maxrec As Integer

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents Button4 As System.Web.UI.WebControls.Button
    Protected WithEvents Button5 As System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object
    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        'CODEGEN: Web 窗体设计器需要该方法
        'Do not modify it using the code editor.
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器需要该方法的定义
        'Do not modify it using the code editor.
        InitializeComponent()
        pagesize = 5
        ' Set in Init, before posted data loads, so on postback the number the user typed replaces
        ' it.
        TextBox1.Text = pagesize
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
        Label1.Text = Session("HU_JXTX")
    End Sub
    Public Sub connecttodata()
        Dim crd1 As OleDbCommand
        On Error Resume Next

        ' The SQL comes from the session, so the grid shows whatever query the calling page
        ' stored; errors from here on are skipped by On Error Resume Next.
        crd1 = New OleDbCommand(Session("my_sql"), MYCONNSET)
        crd1.CommandType = CommandType.Text
        MYCONNSET.Open()
        ' Renames the adapter's default "Table" so the rows land in the "qs" table that
        ' MYLOAD_PAGE reads.
        myadp.TableMappings.Add("Table", "qs")
        myadp.SelectCommand = crd1
        my_dataset = New DataSet("qs")
        myadp.Fill(my_dataset)
        MYCONNSET.Close()
        ' A size below 1 or no number keeps the 5 set in Init.
        If Val(TextBox1.Text) >= 1 Then pagesize = Val(TextBox1.Text) Else TextBox1.Text = pagesize
        maxrec = my_dataset.Tables("qs").Rows.Count
        ' Example: 12 rows at size 5 give 12 \ 5 = 2 with remainder 2, so 3 pages; 3 rows give 0,
        ' raised to 1, and no extra page; 0 rows give 1 page.
        pagecount = maxrec \ pagesize
        If pagecount < 1 Then pagecount = 1
        If maxrec Mod pagesize > 0 And maxrec \ pagesize >= 1 Then
            pagecount = pagecount + 1
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Response.Redirect("MYQS.aspx")
    End Sub

    Private Sub DataGrid1_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.EditCommand
        ' DataSetIndex counts within the bound page table, so it is the row's place on the shown
        ' page.
        IT = e.Item.DataSetIndex
        connecttodata()
        MYLOAD_PAGE()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Session("currentpage") = 1
        Session("recno") = 0
        connecttodata()
        MYLOAD_PAGE()
    End Sub

    Private Sub DataGrid1_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.UpdateCommand
        On Error Resume Next
        Dim rst As ADODB.Recordset
        Dim txh As String
        Dim score As Double
        Dim txm, tzzj, txnd, txq, tlx, sql_txt As String
        ' Cell 1 of the edit row holds the score TextBox; a failed conversion sets Err for the
        ' check below.
        score = Convert.ToDouble(CType(e.Item.Cells(1).Controls(0), TextBox).Text)
        ' An empty score or one that is no number writes nothing; the row stays open, as on cancel.
        If Err.Number <> 0 Then
            DataGrid1_CancelCommand(source, e)
            Exit Sub
        End If
        ' Cells 2 to 7 are read as name, number, class, year, term and exam type, so the query's
        ' columns must follow the score column in that order.
        txm = Trim(e.Item.Cells(2).Text)
        txh = Trim(e.Item.Cells(3).Text)
        tzzj = Trim(e.Item.Cells(4).Text)
        txnd = Trim(e.Item.Cells(5).Text)
        txq = Trim(e.Item.Cells(6).Text)
        tlx = Trim(e.Item.Cells(7).Text)
        rst = New ADODB.Recordset
        Call MYCONN()
        ' Each value has its single quotes doubled so it stays inside its string literal.
        sql_txt = "SELECT * FROM qs WHERE 学号='" & Replace(txh, "'", "''") & "'AND 姓名='" & Replace(txm, "'", "''") & "' AND 学年度='" & Replace(txnd, "'", "''") & "'AND 班别='" & Replace(tzzj, "'", "''") & "' AND 学期='" & Replace(txq, "'", "''") & "' AND 考试类型='" & Replace(tlx, "'", "''") & "'"
        rst.Open(sql_txt, adoconn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If Not rst.EOF Then
            ' Only the first matching record gets the score; with no match nothing is written, yet
            ' the edit row still moves on.
            rst.Fields(Session("kim")).Value = score
            rst.Update()
        End If
        rst.Close()
        adoconn.Close()

        ' Example: size 5, saving row 4 gives IT = 5, which resets to 0 and turns to the next
        ' page.
        IT = e.Item.DataSetIndex + 1
        If IT >= CDbl(TextBox1.Text) Then
            IT = 0
            ' Button4_Click refills and moves the page; the refill below repeats it for the bind.
            Button4_Click(Button4, e)
        End If
        connecttodata()
        MYLOAD_PAGE()
    End Sub

    Private Sub DataGrid1_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.CancelCommand
        ' Rebinding with the same IT keeps that row open for editing.
        IT = e.Item.DataSetIndex
        connecttodata()
        MYLOAD_PAGE()
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        connecttodata()
        ' Example: size 5, moving from page 2 to page 3 sets recno to 10.
        Session("currentpage") = Session("currentpage") + 1
        If Session("currentpage") > pagecount Then
            Session("currentpage") = pagecount
            ' On the last page the position stays put; if recno equals maxrec the handler returns
            ' without rebinding.
            If Session("recno") = maxrec Then Exit Sub
        End If
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        connecttodata()
        If Session("currentpage") = pagecount Then Session("recno") = pagesize * (Session("currentpage") - 2)
        Session("currentpage") = Session("currentpage") - 1
        ' Before the first page it clamps to 1 and returns without rebinding.
        If Session("currentpage") < 1 Then
            Session("currentpage") = 1
            Exit Sub
        End If
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        connecttodata()
        If Session("recno") = maxrec Then Exit Sub
        ' Example: 12 rows at size 5 give page 3, recno 10, so rows 10 and 11 are shown.
        Session("currentpage") = pagecount
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub
    Private Sub MYLOAD_PAGE()
        Dim i As Integer
        Dim j As Integer
        On Error Resume Next
        ' Clone copies the columns but no rows, so the bound table holds only this page.
        Dim dataT As DataTable = my_dataset.Tables("qs").Clone()
        ' A page past the last one (the size or the rows changed) shows the last page.
        If Session("currentpage") > pagecount Then Session("currentpage") = pagecount : Session("recno") = pagesize * (pagecount - 1)
        ' Example: 12 rows at size 5 on page 2 give j = 10, so rows 5 to 9 are copied; on the last
        ' page j is maxrec.
        If Session("currentpage") = pagecount Then
            j = maxrec
        Else
            j = pagesize * (Session("currentpage"))
        End If
        For i = Session("recno") To j - 1
            dataT.ImportRow(my_dataset.Tables("qs").Rows(i))
        Next
        DataGrid1.DataSource = dataT
        DataGrid1.EditItemIndex = IT
        ' Marked before DataBind so ItemDataBound sees these columns as read-only and shows them
        ' as text.
        dataT.Columns("姓名").ReadOnly = True
        dataT.Columns("学号").ReadOnly = True
        dataT.Columns("班别").ReadOnly = True
        dataT.Columns("学年度").ReadOnly = True
        dataT.Columns("学期").ReadOnly = True
        dataT.Columns("考试类型").ReadOnly = True
        DataGrid1.DataBind()
        Label3.Text = "第 " + Session("currentpage").ToString + "页 / 共 " + pagecount.ToString + "页"
    End Sub
    ' Mono's DataGrid gives every generated column a TextBox in the edit row whatever the data
    ' column's ReadOnly says; this shows the read-only columns as text, which UpdateCommand reads.
    Private Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        If e.Item.ItemType <> ListItemType.EditItem Then Exit Sub
        For i As Integer = 1 To e.Item.Cells.Count - 1
            ' Cell 0 carries no data column, so cell i shows data column i - 1.
            If CType(e.Item.DataItem, DataRowView).Row.Table.Columns(i - 1).ReadOnly Then e.Item.Cells(i).Text = CType(e.Item.Cells(i).Controls(0), TextBox).Text
        Next
    End Sub
    ' Rebuilt from view state without a bind, Mono's DataGrid puts an empty TextBox back into those
    ' cells, which then hides their text: drop it again before the page renders.
    Private Sub DataGrid1_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.PreRender
        For Each item As DataGridItem In DataGrid1.Items
            If item.ItemType <> ListItemType.EditItem Then Continue For
            For Each cell As TableCell In item.Cells
                ' Only cells holding text lose their controls; the score cell has no text and
                ' keeps its TextBox.
                If cell.Text <> "" Then cell.Controls.Clear()
            Next
        Next
    End Sub
    Private Sub MYCONN()
        Try
            Call MYCONNADO()
        Catch
            ' If opening the ADO connection throws, the user is sent to an error page and no score
            ' is written.
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub
End Class
