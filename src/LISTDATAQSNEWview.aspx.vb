' Shows a paged and ranked table of scores. Each pager click or sort-option change reloads the
' rows from the SQL text kept in session. In standard-score mode it first turns every score into a
' standard score. It then fills the total and mean columns, ranks rows across the grade and,
' unless the whole grade is chosen, within one class, and binds one page of rows to the grid. Only
' the page position survives between requests, in Session("currentpage") and Session("recno") (the
' index of the page's first row). The data, view, page size and page count are rebuilt on every
' request, so my_conndata_qs must run before MYLOAD_PAGE.
Imports ADODB
Imports System
Public Class listdataQSnewview
    Inherits System.Web.UI.Page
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
    Protected WithEvents RadioButtonList1 As System.Web.UI.WebControls.RadioButtonList
    ''' <summary>
    ''' Number of rows left after the class filter, shown in the page label.
    ''' </summary>
    Dim I_COUN As Integer
    Dim IT As Integer
    Dim my_dataset As DataSet
    Dim myadp As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Shared by both load routines; they open it only for the fill and close it again straight
    ''' after.
    ''' </summary>
    Dim MYCONNSET As New OleDb.OleDbConnection(connid)
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
        ' Default page size, also shown in the text box; on a postback the posted value replaces
        ' the text later in the request.
        pagesize = 30
        TextBox1.Text = pagesize
    End Sub

#End Region
    ''' <summary>
    ''' These three are recomputed by my_conndata_qs on every request, and MYLOAD_PAGE depends on
    ''' them being current.
    ''' </summary>
    Dim pagesize As Integer
    Dim pagecount As Integer
    Dim maxrec As Integer

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
        Label1.Text = Session("HU_JXTX")

    End Sub
    ''' <summary>
    ''' Copies the rows of the current page from MYVIEW, in its sort order, into an empty clone of
    ''' the qs table and binds that clone to the grid; on error it goes on with the next line.
    ''' </summary>
    Private Sub MYLOAD_PAGE()
        On Error Resume Next
        Dim MY_TABLE As DataTable
        MY_TABLE = my_dataset.Tables("qs").Clone
        Dim MAXDD As Integer
        ' A page past the last one (the size or the rows changed) shows the last page.
        If Session("currentpage") > pagecount Then Session("currentpage") = pagecount : Session("recno") = pagesize * (pagecount - 1)
        ' Example: 65 rows with size 30 gives 3 pages; page 3 has recno 60 and MAXDD 65, so rows
        ' 60 to 64 are shown, while page 2 has MAXDD 60 and shows rows 30 to 59.
        If Session("currentpage") = pagecount Then
            MAXDD = maxrec
        Else
            MAXDD = pagesize * Session("currentpage")
        End If
        Dim kk As Integer
        For kk = Session("recno") To MAXDD - 1
            MY_TABLE.ImportRow(MYVIEW(kk).Row)
        Next
        DataGrid1.DataSource = MY_TABLE
        DataGrid1.DataBind()
        Label3.Text = "级排名范围:" & Session("MYLISTGKFKIM1") & "第 " & Session("currentpage").ToString & "页 / 共 " & pagecount.ToString & "页(共有 " & Str(I_COUN) & "  人)"
    End Sub
    ''' <summary>
    ''' Filtered, sorted copy of the data built by my_conndata_qs; MYLOAD_PAGE reads its rows by
    ''' index.
    ''' </summary>
    Dim MYVIEW As DataView
    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        Response.Redirect("MYQSLIST.aspx")
    End Sub

    ''' <summary>
    ''' Last page: its first row is pagesize times (pagecount - 1), so 65 rows at size 30 start at
    ''' row 60.
    ''' </summary>
    Private Sub LinkButton4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton4.Click
        '尾页
        my_conndata_qs()
        If Session("recno") = maxrec Then Exit Sub
        Session("currentpage") = pagecount
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub
    ''' <summary>
    ''' Next page: moves on one page but stops at the last; if it was clamped and recno equals
    ''' maxrec, it returns without rebinding.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton3.Click
        ' 下页
        my_conndata_qs()
        Session("currentpage") = Session("currentpage") + 1
        If Session("currentpage") > pagecount Then
            Session("currentpage") = pagecount
            If Session("recno") = maxrec Then Exit Sub
        End If
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub

    ''' <summary>
    ''' Previous page: it never goes below page 1; from page 1 it returns without rebinding the
    ''' grid.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton2.Click
        '上页
        my_conndata_qs()
        If Session("currentpage") = pagecount Then
            Session("recno") = pagesize * (Session("currentpage") - 2)
        End If
        Session("currentpage") = Session("currentpage") - 1
        If Session("currentpage") < 1 Then Session("currentpage") = 1 : Exit Sub

        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()

    End Sub

    ''' <summary>
    ''' The page position is reset before the reload so that MYLOAD_PAGE starts at row 0; changing
    ''' the sort option also comes through here.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton1.Click
        '首页
        Session("currentpage") = 1
        Session("recno") = 0
        my_conndata_qs()
        MYLOAD_PAGE()
    End Sub
    ''' <summary>
    ''' Same loading and ranking as my_conndata_qs, but without the standard-score mode or the error
    ''' page, and it takes the page size straight from TextBox1.
    ''' </summary>
    Private Sub my_conndata_qs_BAK()
        On Error Resume Next
        Dim MYCOM As New OleDb.OleDbCommand(Session("my_sql"), MYCONNSET)
        Dim myiii As Integer, mytot As Double, myyy As Integer, myjili As Integer, I_jiming As Integer
        Dim oldcc As Double
        MYCOM.CommandType = CommandType.Text
        MYCONNSET.Open()
        myadp.TableMappings.Add("Table", "qs")
        myadp.SelectCommand = MYCOM
        my_dataset = New DataSet("qs")
        myadp.Fill(my_dataset)

        MYCONNSET.Close()
        Dim MY_order As String
        For mytot = 0 To my_dataset.Tables("qs").Rows.Count - 1
            Dim myxxx As Double
            myxxx = 0 : myyy = 0
            For myjili = 1 To Len(Session("MY_hu_sql"))
                myxxx = myxxx + System.Convert.ToDouble(my_dataset.Tables("qs").Rows(mytot).Item(Mid(Session("MY_hu_sql"), myjili, 2)))
                myyy = myyy + 1
                myjili = myjili + 2
            Next
            my_dataset.Tables("qs").Rows(mytot).Item("总分") = myxxx
            If myyy > 0 Then my_dataset.Tables("qs").Rows(mytot).Item("均分") = Math.Round(myxxx / myyy, 2)

        Next
        MYVIEW = New DataView
        With MYVIEW
            .Table = my_dataset.Tables("qs")
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = "总分 DESC"
        End With
        Dim MYCC As Integer           '排名使用的计数器 如果有并列 会跳过排名
        MYCC = 1
        I_jiming = 0
        oldcc = 0
        For myiii = 0 To MYVIEW.Count - 1
            If oldcc = MYVIEW.Item(myiii).Item("总分") Then
                MYCC = MYCC + 1
            Else
                I_jiming = I_jiming + MYCC
                MYCC = 1
            End If
            MYVIEW.Item(myiii).Item("级名") = I_jiming
            oldcc = MYVIEW.Item(myiii).Item("总分")

        Next
        If Session("pbjl") <> "全级" Then
            MYVIEW.RowFilter = " 班别= '" & Session("nejl") & Session("pbjl") & "'"
            MYCC = 1
            I_jiming = 0
            oldcc = 0
            For myiii = 0 To MYVIEW.Count - 1
                If oldcc = MYVIEW.Item(myiii).Item("总分") Then
                    MYCC = MYCC + 1
                Else
                    I_jiming = I_jiming + MYCC
                    MYCC = 1
                End If
                MYVIEW.Item(myiii).Item("班名") = I_jiming
                oldcc = MYVIEW.Item(myiii).Item("总分")
            Next
        End If

        Select Case RadioButtonList1.SelectedValue
            Case "学号"
                MY_order = "学号"
            Case "总分"
                MY_order = "总分 DESC"
        End Select

        Dim mymytable As DataTable
        mymytable = my_dataset.Tables("qs").Clone
        For myiii = 0 To MYVIEW.Count - 1
            mymytable.ImportRow(MYVIEW(myiii).Row)
        Next
        MYVIEW = New DataView
        With MYVIEW
            .Table = mymytable
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = MY_order
        End With


        pagesize = TextBox1.Text
        maxrec = MYVIEW.Count
        I_COUN = maxrec
        pagecount = maxrec \ pagesize
        If pagecount < 1 Then pagecount = 1
        If (maxrec Mod pagesize) > 0 And (maxrec \ pagesize) >= 1 Then pagecount = pagecount + 1
        Label1.Text = Session("HU_JXTX")
    End Sub

    Private Sub RadioButtonList1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonList1.SelectedIndexChanged
        ' Any change of sort or score mode goes back to page 1, so the saved page position matches
        ' the new order.
        Call LinkButton1_Click(LinkButton1, EventArgs.Empty)
    End Sub


    ''' <summary>
    ''' Fills my_dataset from Session("my_sql"), then works out totals and ranks. It leaves a
    ''' filtered, sorted copy in MYVIEW and sets pagesize, maxrec, pagecount and I_COUN for
    ''' MYLOAD_PAGE.
    ''' </summary>
    Private Sub my_conndata_qs()
        On Error Resume Next
        Dim MYCOM As New OleDb.OleDbCommand(Session("my_sql"), MYCONNSET)
        Dim myiii As Integer, mytot As Double, myyy As Integer, myjili As Integer, I_jiming As Integer
        Dim oldcc As Double
        MYCOM.CommandType = CommandType.Text
        MYCONNSET.Open()
        ' Names the filled source table "qs", so every later Tables("qs") lookup finds it.
        myadp.TableMappings.Add("Table", "qs")
        myadp.SelectCommand = MYCOM
        my_dataset = New DataSet("qs")
        myadp.Fill(my_dataset)

        MYCONNSET.Close()
        ' Under On Error Resume Next a failed Open or Fill does not throw, so Err is checked here;
        ' on error it stores a message in ADOCONNERRCHAR and sends the user to the error page.
        If Err.Number <> 0 Then ADOCONNERRCHAR = "远程数据库或主机已关闭；或者网络不通；或者数据库未设置完全共享。" : Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        Dim MY_order As String
        Dim mytot1, mytot2, mytot3, mytot4 As Double
        Dim myyy1 As Integer
        mytot1 = 0 : mytot2 = 0 : mytot3 = 0 : mytot4 = 0
        ' Standard-score mode replaces each listed subject column in place with 500 + 100z,
        ' rounded. Here z is (score - mean) / population standard deviation, clamped to ±4.
        ' Example: scores 60, 80 and 100 have mean 80 and deviation 16.33, so 100 becomes 622 and
        ' 60 becomes 378.
        If RadioButtonList1.SelectedValue = "标准分" Then
            mytot1 = 0 : mytot2 = 0 : mytot3 = 0 : mytot4 = 0

            ' Next adds one and the body adds two, so the counter visits positions 1, 4, 7 and so
            ' on; two characters are read at each as a column name, so an eight-character list
            ' gives positions 1, 4 and 7.
            For myjili = 1 To Len(Session("MY_hu_sql"))
                mytot1 = 0 : mytot2 = 0 : mytot3 = 0
                For mytot = 0 To my_dataset.Tables("qs").Rows.Count - 1
                    mytot1 = mytot1 + System.Convert.ToDouble(my_dataset.Tables("qs").Rows(mytot).Item(Mid(Session("MY_hu_sql"), myjili, 2)))
                Next
                mytot2 = Math.Round((mytot1 / my_dataset.Tables("qs").Rows.Count), 2)
                ' A column whose mean is 0 keeps its raw scores.
                If mytot2 <> 0 Then
                    For mytot = 0 To my_dataset.Tables("qs").Rows.Count - 1
                        mytot3 = mytot3 + Math.Pow((System.Convert.ToDouble(my_dataset.Tables("qs").Rows(mytot).Item(Mid(Session("MY_hu_sql"), myjili, 2))) - mytot2), 2)
                    Next
                    mytot3 = Math.Sqrt(mytot3 / my_dataset.Tables("qs").Rows.Count)
                    For mytot = 0 To my_dataset.Tables("qs").Rows.Count - 1
                        mytot4 = ((System.Convert.ToDouble(my_dataset.Tables("qs").Rows(mytot).Item(Mid(Session("MY_hu_sql"), myjili, 2))) - mytot2) / mytot3)
                        ' With no spread (every score the same) every score is at the mean: z is 0.
                        If mytot3 = 0 Then mytot4 = 0
                        If mytot4 > 4 Then mytot4 = 4
                        If mytot4 < -4 Then mytot4 = -4
                        my_dataset.Tables("qs").Rows(mytot).Item(Mid(Session("MY_hu_sql"), myjili, 2)) = Math.Round(mytot4 * 100 + 500, 0)
                    Next
                End If
                myjili = myjili + 2
            Next

        End If

        ' 总分 is the sum of the listed columns, which are standard scores in that mode. 均分 is that
        ' sum divided by the number of names, rounded to a whole number in standard mode and to
        ' two decimals otherwise.
        For mytot = 0 To my_dataset.Tables("qs").Rows.Count - 1
            Dim myxxx As Double
            myxxx = 0 : myyy = 0
            For myjili = 1 To Len(Session("MY_hu_sql"))
                myxxx = myxxx + System.Convert.ToDouble(my_dataset.Tables("qs").Rows(mytot).Item(Mid(Session("MY_hu_sql"), myjili, 2)))
                myyy = myyy + 1
                myjili = myjili + 2
            Next
            my_dataset.Tables("qs").Rows(mytot).Item("总分") = myxxx
            If myyy > 0 Then
                If RadioButtonList1.SelectedValue = "标准分" Then
                    my_dataset.Tables("qs").Rows(mytot).Item("均分") = Math.Round(myxxx / myyy, 0)
                Else
                    my_dataset.Tables("qs").Rows(mytot).Item("均分") = Math.Round(myxxx / myyy, 2)
                End If
            End If
        Next
        ' In standard mode 总分 itself is then converted the same way, with the same clamp, and 均分
        ' is set to 0.
        If RadioButtonList1.SelectedValue = "标准分" Then
            For myjili = 1 To Len(Session("MY_hu_sql"))
                mytot1 = 0 : mytot2 = 0 : mytot3 = 0 : mytot4 = 0
                For mytot = 0 To my_dataset.Tables("qs").Rows.Count - 1
                    mytot1 = mytot1 + System.Convert.ToDouble(my_dataset.Tables("qs").Rows(mytot).Item("总分"))
                Next
                mytot2 = Math.Round((mytot1 / my_dataset.Tables("qs").Rows.Count), 2)
                If mytot2 <> 0 Then
                    For mytot = 0 To my_dataset.Tables("qs").Rows.Count - 1
                        mytot3 = mytot3 + Math.Pow((System.Convert.ToDouble(my_dataset.Tables("qs").Rows(mytot).Item("总分")) - mytot2), 2)
                    Next
                    mytot3 = Math.Sqrt(mytot3 / my_dataset.Tables("qs").Rows.Count)
                    For mytot = 0 To my_dataset.Tables("qs").Rows.Count - 1
                        mytot4 = ((System.Convert.ToDouble(my_dataset.Tables("qs").Rows(mytot).Item("总分")) - mytot2) / mytot3)
                        If mytot3 = 0 Then mytot4 = 0
                        If mytot4 > 4 Then mytot4 = 4
                        If mytot4 < -4 Then mytot4 = -4
                        my_dataset.Tables("qs").Rows(mytot).Item("总分") = Math.Round(mytot4 * 100 + 500, 0)
                        my_dataset.Tables("qs").Rows(mytot).Item("均分") = 0
                    Next
                End If
                myjili = myjili + 2
            Next

        End If
        ' Ranks are written back through this view, which is sorted by total with the highest
        ' first; writing the rank columns does not touch the sort key, so row order stays fixed
        ' during the loops.
        MYVIEW = New DataView
        With MYVIEW
            .Table = my_dataset.Tables("qs")
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = "总分 DESC"
            .RowFilter = ""
        End With
        ' Tied totals share a rank and the following rank skips ahead: totals 300, 290, 290 and
        ' 280 rank 1, 2, 2 and 4, because MYCC counts how many rows the current rank already
        ' covers.
        Dim MYCC As Integer           '排名使用的计数器 如果有并列 会跳过排名
        MYCC = 1
        I_jiming = 0
        oldcc = 0
        For myiii = 0 To MYVIEW.Count - 1
            ' The myiii > 0 test makes the first row start at rank 1 even when its total equals
            ' the starting oldcc of 0.
            If myiii > 0 AndAlso oldcc = MYVIEW.Item(myiii).Item("总分") Then
                MYCC = MYCC + 1
            Else
                I_jiming = I_jiming + MYCC
                MYCC = 1
            End If
            MYVIEW.Item(myiii).Item("级名") = I_jiming
            oldcc = MYVIEW.Item(myiii).Item("总分")

        Next
        ' Unless the whole grade is chosen, the view is filtered to one class, named by joining
        ' nejl and pbjl, and 班名 is ranked from 1 within that class; for the whole grade, 班名 is
        ' left as loaded.
        If Session("pbjl") <> "全级" Then
            MYVIEW.RowFilter = " 班别= '" & Session("nejl") & Session("pbjl") & "'"
            MYCC = 1
            I_jiming = 0
            oldcc = 0
            For myiii = 0 To MYVIEW.Count - 1
                If myiii > 0 AndAlso oldcc = MYVIEW.Item(myiii).Item("总分") Then
                    MYCC = MYCC + 1
                Else
                    I_jiming = I_jiming + MYCC
                    MYCC = 1
                End If
                MYVIEW.Item(myiii).Item("班名") = I_jiming
                oldcc = MYVIEW.Item(myiii).Item("总分")
            Next
        End If

        Select Case RadioButtonList1.SelectedValue
            Case "学号"
                MY_order = "学号"
            Case "总分", "标准分"
                MY_order = "总分 DESC"
        End Select

        ' Only the rows visible through the filtered view are copied, and then re-sorted by 学号 or
        ' by total with the highest first; the ranks are already stored, so sorting by 学号 keeps
        ' them.
        Dim mymytable As DataTable
        mymytable = my_dataset.Tables("qs").Clone
        For myiii = 0 To MYVIEW.Count - 1
            mymytable.ImportRow(MYVIEW(myiii).Row)
        Next
        MYVIEW = New DataView
        With MYVIEW
            .Table = mymytable
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = MY_order
        End With


        ' Posted form data is loaded after Page_Init, so on a postback this reads the size the
        ' user entered, not the 30 set there; a size below 1 or no number keeps the 30.
        If Val(TextBox1.Text) >= 1 Then pagesize = Val(TextBox1.Text) Else TextBox1.Text = pagesize
        ' Example: 65 rows at size 30 gives 65 \ 30 = 2, plus one for the 5 left over, so 3 pages;
        ' 20 rows gives 0, which is raised to 1 with no extra page; an empty result also gives 1
        ' page.
        maxrec = MYVIEW.Count
        I_COUN = maxrec
        pagecount = maxrec \ pagesize
        If pagecount < 1 Then pagecount = 1
        If (maxrec Mod pagesize) > 0 And (maxrec \ pagesize) >= 1 Then pagecount = pagecount + 1
        Label1.Text = Session("HU_JXTX")
    End Sub


End Class
