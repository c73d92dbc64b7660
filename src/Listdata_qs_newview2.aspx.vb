' Shows a paged table of students ranked by their totals, next to their results from a second
' query. Each paging button re-runs both SQL statements through my_conndata_qs. That method totals
' the chosen subjects, ranks students across the grade and, when one class is chosen, within that
' class, then matches each student to the comparison rows and sorts the result. MYLOAD_PAGE then
' copies one page of that view into DataGrid1. Page fields last only one request, so the page
' position is carried between postbacks in Session("currentpage") and Session("recno").
Option Explicit On
Imports System.Data.OleDb

Public Class listdataQSnewview2
    Inherits System.Web.UI.Page
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        'CODEGEN: 此方法调用是 Web 窗体设计器所必需的
        InitializeComponent()
        pagesize = 30
        TextBox1.Text = pagesize
    End Sub


#End Region

    ''' <summary>
    ''' Number of rows left after the class filter, shown in Label3.
    ''' </summary>
    Dim I_COUN As Integer
    Dim IT As Integer
    Dim my_dataset As DataSet
    Dim myadp As New OleDbDataAdapter()
    ''' <summary>
    ''' One connection serves both queries; my_conndata_qs opens it and closes it in Finally.
    ''' </summary>
    Dim MYCONNSET As New OleDbConnection(connid)
    Dim pagesize As Integer
    ''' <summary>
    ''' Set by my_conndata_qs on each request, which must run before MYLOAD_PAGE uses them.
    ''' </summary>
    Dim pagecount As Integer, maxrec As Integer
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
        Label1.Text = Session("HU_JXTX")
    End Sub
    Private Sub MYLOAD_PAGE()

        ' A failing statement is skipped rather than raised, so the page still renders.
        On Error Resume Next
        Dim DT1 As DataTable
        Dim I As Integer
        ' Clone copies the columns but no rows, which gives an empty table for a single page.
        DT1 = my_dataset.Tables("qs").Clone
        ' A page past the last one (the size or the rows changed) shows the last page.
        If Session("currentpage") > pagecount Then Session("currentpage") = pagecount : Session("recno") = pagesize * (pagecount - 1)
        ' The last page ends at the row count and any other page ends at pagesize times its
        ' number. With 65 rows and a size of 30, page 2 copies rows 30 to 59 and page 3 copies
        ' rows 60 to 64.
        If Session("currentpage") = pagecount Then
            IT = maxrec
        Else
            IT = pagesize * Session("currentpage")
        End If
        ' recno is the zero-based first row of the page, which the buttons set before calling this
        ' method.
        For I = Session("recno") To IT - 1
            DT1.ImportRow(MYVIEW(I).Row)
        Next I
        DataGrid1.DataSource = DT1
        DataGrid1.DataBind()
        Label3.Text = "级排名范围:" & Session("MYLISTGKFKIM1") & "第 " & Session("currentpage").ToString & "页 / 共 " & pagecount.ToString & "页(共有 " & Str(I_COUN) & "  人)"

    End Sub

    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        Response.Redirect("MYQSLIST.aspx")
    End Sub

    ''' <summary>
    ''' Each button reloads the data first because the view and the page counts are rebuilt on every
    ''' request.
    ''' </summary>
    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        'end link
        my_conndata_qs()
        If Session("recno") = maxrec Then Exit Sub
        Session("currentpage") = pagecount
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        'next link
        my_conndata_qs()
        Session("currentpage") = Session("currentpage") + 1
        If Session("currentpage") > pagecount Then
            Session("currentpage") = pagecount
            If Session("recno") = maxrec Then Exit Sub
        End If
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        'backward link 上一页
        my_conndata_qs()
        ' On leaving the last page, recno is moved back to the start of the page before it.
        If Session("currentpage") = pagecount Then
            Session("recno") = pagesize * (Session("currentpage") - 2)
        End If
        Session("currentpage") = Session("currentpage") - 1
        ' Before page 1 the handler stops: the counter stays at 1 and the grid is not rebound.
        If Session("currentpage") < 1 Then
            Session("currentpage") = 1
            Exit Sub
        End If
        Session("recno") = pagesize * (Session("currentpage") - 1)
        MYLOAD_PAGE()
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session("currentpage") = 1
        Session("recno") = 0
        my_conndata_qs()
        MYLOAD_PAGE()
    End Sub

    Dim MYVIEW As DataView

    Private Sub my_conndata_qs()
        ' my_sql gives the current results and my_sql_COMP gives the results they are compared
        ' with.
        Dim mycomm As New OleDbCommand(Session("my_sql"), MYCONNSET), mycomm_comp As New OleDbCommand(Session("my_sql_COMP"), MYCONNSET)
        Dim myadp_comp As New OleDbDataAdapter()
        Dim n As Integer, k As Integer, kc As Integer, zf As Double
        Dim u As Integer, dt1 As DataTable, my_order_by As String
        Dim temp As Double, mys As Integer, ss, ss2 As String

        mycomm.CommandType = CommandType.Text
        mycomm_comp.CommandType = CommandType.Text
        MYCONNSET.Open()
        ' Mapping "Table" to "qs" makes Fill name the table qs, which the later code looks it up
        ' by.
        myadp.TableMappings.Add("Table", "qs")
        myadp_comp.TableMappings.Add("Table", "qs")
        myadp.SelectCommand = mycomm
        myadp_comp.SelectCommand = mycomm_comp
        my_dataset = New DataSet("qs")
        Dim myset_comp As New DataSet("qs")
        Try
            myadp.Fill(my_dataset)
            myadp_comp.Fill(myset_comp)
        Finally
            MYCONNSET.Close()
        End Try

        my_dataset.Tables("qs").Columns.Add("原总分")
        my_dataset.Tables("qs").Columns.Add("原班名")
        my_dataset.Tables("qs").Columns.Add("原级名")
        ' Only the rank change is typed as an integer, so it sorts numerically; the other three
        ' added columns hold strings.
        my_dataset.Tables("qs").Columns.Add("级名次比较", System.Type.GetType("System.Int32"))

        '各科1级综合统计

        zf = 0
        kc = 0


        For n = 0 To my_dataset.Tables("qs").Rows.Count - 1
            zf = 0
            kc = 0
            ' The subject list is read as two-character column names, one every three characters.
            ' A list of length 8 gives k = 1, 4, 7, which is three subjects. An empty list leaves
            ' the total at 0 and 均分 unset. A score not entered (a subject added after the sheet
            ' was made) counts 0.
            For k = 1 To Len(Session("MY_hu_sql")) Step 3
                zf = zf + Val(Convert.ToString(my_dataset.Tables("qs").Rows(n)(Mid(Session("MY_hu_sql"), k, 2)), Globalization.CultureInfo.InvariantCulture))
                kc = kc + 1
            Next k
            my_dataset.Tables("qs").Rows(n)("总分") = zf
            If kc > 0 Then my_dataset.Tables("qs").Rows(n)("均分") = Math.Round(zf / kc, 2)
        Next n
        MYVIEW = New DataView
        With MYVIEW
            .Table = my_dataset.Tables("qs")
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = "总分 DESC"
        End With
        u = 1
        mys = 0
        ' Equal totals share a rank and the next rank skips, so totals 90, 90, 85 get ranks 1, 1,
        ' 3. u counts the rows tied so far, mys is the running rank and temp holds the previous
        ' total.
        For k = 0 To MYVIEW.Count - 1
            If k > 0 AndAlso temp = Convert.ToDouble(MYVIEW(k)("总分")) Then
                u = u + 1
            Else
                mys = mys + u
                u = 1
            End If
            MYVIEW(k)("级名") = mys
            temp = Convert.ToDouble(MYVIEW(k)("总分"))
        Next
        ' For one class, the view is filtered to that class and class ranks are assigned the same
        ' way. For 全级, 班名 is not recomputed.
        If Session("pbjl") <> "全级" Then
            MYVIEW.RowFilter = " 班别= '" & Session("nejl") + Session("pbjl") & "'"
            u = 1
            mys = 0
            For k = 0 To MYVIEW.Count - 1
                If k > 0 AndAlso temp = Convert.ToDouble(MYVIEW(k)("总分")) Then
                    u = u + 1
                Else
                    mys = mys + u
                    u = 1
                End If
                MYVIEW(k)("班名") = mys
                temp = Convert.ToDouble(MYVIEW(k)("总分"))
            Next
        End If
        '对比成绩，生成辅助集
        For n = 0 To myset_comp.Tables("qs").Rows.Count - 1
            zf = 0
            kc = 0
            ' The same subject list as the current set is used, so both totals cover the same
            ' subjects.
            For k = 1 To Len(Session("MY_hu_sql")) Step 3
                zf = zf + Val(Convert.ToString(myset_comp.Tables("qs").Rows(n)(Mid(Session("MY_hu_sql"), k, 2)), Globalization.CultureInfo.InvariantCulture))
                kc = kc + 1
            Next k
            myset_comp.Tables("qs").Rows(n)("总分") = zf
            If kc > 0 Then myset_comp.Tables("qs").Rows(n)("均分") = Math.Round(zf / kc, 2)
        Next n
        '统计各班总分
        Dim myview_comp2 As New DataView
        With myview_comp2
            .Table = myset_comp.Tables("qs")
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = "总分 DESC"
        End With
        u = 1
        mys = 0
        ' The comparison rows are ranked the same way. temp still holds a value from the loops
        ' above, but the k > 0 check keeps it from affecting the first row.
        For k = 0 To myview_comp2.Count - 1
            If k > 0 AndAlso temp = Convert.ToDouble(myview_comp2(k)("总分")) Then
                u = u + 1
            Else
                mys = mys + u
                u = 1
            End If
            myview_comp2(k)("级名") = mys
            temp = Convert.ToDouble(myview_comp2(k)("总分"))
        Next

        If Session("pbjl") <> "全级" Then
            ' The comparison view gets the same class filter, so the matching below searches only
            ' that class.
            myview_comp2.RowFilter = " 班别= '" & Session("nejl") + Session("pbjl") & "'"
            u = 1
            mys = 0
            For k = 0 To myview_comp2.Count - 1
                If k > 0 AndAlso temp = Convert.ToDouble(myview_comp2(k)("总分")) Then
                    u = u + 1
                Else
                    mys = mys + u
                    u = 1
                End If
                myview_comp2(k)("班名") = mys
                temp = Convert.ToDouble(myview_comp2(k)("总分"))
            Next
        End If


        '搜索辅助集，核对学号姓名，插入成绩
        For k = 0 To MYVIEW.Count - 1
            ss = MYVIEW(k)("学号")
            ss2 = MYVIEW(k)("姓名")
            ' This is a linear search for the same 学号 and 姓名, and the first match is used. A
            ' student with no match keeps the comparison columns empty.
            For u = 0 To myview_comp2.Count() - 1
                If myview_comp2(u)("学号") = ss And myview_comp2(u)("姓名") = ss2 Then
                    MYVIEW(k)("原总分") = Convert.ToString(myview_comp2(u)("总分"))
                    MYVIEW(k)("原班名") = Convert.ToString(myview_comp2(u)("班名"))
                    MYVIEW(k)("原级名") = Convert.ToString(myview_comp2(u)("级名"))
                    ' The old grade rank minus the new one: moving from 10th to 4th gives 6. A
                    ' higher value means a bigger gain, so 级名次比较 DESC lists the biggest gains
                    ' first.
                    n = myview_comp2(u)("级名") - MYVIEW(k)("级名")
                    MYVIEW(k)("级名次比较") = n
                    n = 0
                    Exit For
                End If
            Next
            ss = ""
            ss2 = ""
        Next
        '处理排序
        Select Case RadioButtonList1.SelectedValue
            ' If none of the cases matches, my_order_by stays Nothing and the new view gets no
            ' sort.
            Case "学号"
                my_order_by = "学号"
            Case "级名次比较"
                my_order_by = "级名次比较 DESC"
            Case "总分"
                my_order_by = "总分 DESC"
        End Select

        dt1 = my_dataset.Tables("qs").Clone
        ' MYVIEW still carries the class filter when one was set, so only that class's rows are
        ' copied, in descending-total order.
        For k = 0 To MYVIEW.Count - 1
            dt1.ImportRow(MYVIEW(k).Row)
        Next k

        MYVIEW = New DataView
        With MYVIEW
            .Table = dt1
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = my_order_by
        End With

        ' Page_Init sets 30 before posted values load, so a size the user typed in TextBox1 takes
        ' effect here; a size below 1 or no number keeps the 30.
        If Val(Me.TextBox1.Text) >= 1 Then pagesize = Val(Me.TextBox1.Text) Else Me.TextBox1.Text = pagesize
        maxrec = MYVIEW.Count
        I_COUN = maxrec
        ' Integer division, rounded up only when at least one full page exists. 65 rows at 30
        ' gives 2 + 1 = 3 pages, 20 rows gives 1 page, and 0 rows also gives 1 page.
        pagecount = maxrec \ pagesize
        If pagecount < 1 Then pagecount = 1
        If maxrec Mod pagesize > 0 And maxrec \ pagesize >= 1 Then
            pagecount = pagecount + 1
        End If
        Label1.Text = Session("HU_JXTX")
    End Sub

    ''' <summary>
    ''' Changing the sort returns to page 1 and re-queries with the new order.
    ''' </summary>
    Private Sub RadioButtonList1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonList1.SelectedIndexChanged
        LinkButton1_Click(LinkButton1, System.EventArgs.Empty)
    End Sub
End Class
