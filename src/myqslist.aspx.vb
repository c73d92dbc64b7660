Option Strict Off
Option Explicit On

Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Web.Mail
Imports ADODB
Imports Scripting
Imports System.Web.UI.WebControls.DataGrid
Imports CrystalDecisions.ReportSource
Imports System.Drawing.Color
''' <summary>
''' A school exam-report selection page. On every request, my_load fills the school-year, grade,
''' class and subject lists from the NEJ, PBJ and KIM tables and restores earlier choices from
''' Session, before Page_Load turns away requests with no logged-in user.
''' CheckBoxList1_SelectedIndexChanged keeps each subject's tick in Session, so the next my_load can
''' restore it. Each report button copies the selections into Session, builds a SQL string in
''' Session("my_sql") and a title in Session("HU_JXTX"), then redirects to a viewer page. These
''' Session keys are the only link between this page and the viewers.
''' </summary>
Public Class myqslist
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' my_load runs here, in Init, on every request including postbacks. The lists are therefore
    ''' rebuilt before posted values are applied, and their starting selections come from Session
    ''' rather than view state.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '使用该 Web 窗体设计器所必需的代码。
        '不要使用代码编辑器修改它。
        InitializeComponent()
        my_load()

    End Sub
    Dim MY_EDITYEAR As Integer
    Dim MY_EDITYEARSTR, MY_EDITYEARSTR1, MY_EDITYEARSTR2 As String
#End Region


    ''' <summary>
    ''' Page_Init has already run my_load by this point. A missing session key gives Nothing, which
    ''' equals "" under Option Strict Off, so an expired session is stopped here as well.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If


    End Sub

    ''' <summary>
    ''' The score-table report. Ticked subjects are joined in list order into a column list, so
    ''' ticking 语文 then 数学 gives "语文,数学". TJ ends one above the number of ticked subjects.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Session("nejl") = DropDownList1.SelectedValue
        Session("pbjl") = DropDownList2.SelectedValue
        Session("csl") = Trim(Dropdownlist4.SelectedValue)
        Session("kgw") = Trim(Dropdownlist5.SelectedValue)
        Session("MYLISTGKFKIM1") = Trim(Dropdownlist9.SelectedValue)
        Dim i As Integer
        Dim TJ As Integer
        TJ = 1
        For i = 0 To CheckBoxList1.Items.Count - 1
            If CheckBoxList1.Items(i).Selected = True Then
                If TJ = 1 Then
                    Session("MY_hu_sql") = CheckBoxList1.Items(i).Value
                Else
                    Session("MY_hu_sql") = Session("MY_hu_sql") + "," + CheckBoxList1.Items(i).Value
                End If
                TJ = TJ + 1
            End If
        Next
        ' With no subject ticked there is no report: the page stays, as Button4 does for 全级.
        If TJ = 1 Then Exit Sub
        Dim MY_CBH As String

        MY_CBH = Session("nejl") & Session("pbjl")
        Session("PBX_XRY") = Trim(DropDownList3.SelectedValue)

        ' A Dropdownlist9 value of 全级 drops the 科别 filter. Any other value restricts rows to that
        ' 科别. In both cases 班别 LIKE 'grade%' takes every class of the chosen grade.
        If Trim(Dropdownlist9.SelectedValue) = "全级" Then
            Session("my_sql") = "SELECT 学号,姓名,性别," & Session("MY_hu_sql") & ",总分,均分,班名,级名,班别 FROM QS where 班别 LIKE '" & Session("nejl") & "%' AND 学年度='" & Session("PBX_XRY") & "'AND 学期='" & Session("csl") & "'AND 考试类型='" & Session("kgw") & "' "
            Session("HU_JXTX") = SCHOOL_NAME & Session("PBX_XRY") & "学年度" & Session("csl") & Session("kgw") & "考试" & Session("nejl") & Session("pbjl") & "成绩表"

        Else
            Session("my_sql") = "SELECT 学号,姓名,性别," & Session("MY_hu_sql") & ",总分,均分,班名,级名,班别 FROM QS where 班别 LIKE '" & Session("nejl") & "%' AND 学年度='" & Session("PBX_XRY") & "'AND 学期='" & Session("csl") & "'AND 考试类型='" & Session("kgw") & "'AND 科别='" & Session("MYLISTGKFKIM1") & "'"

            Session("HU_JXTX") = SCHOOL_NAME & Session("PBX_XRY") & "学年度" & Session("csl") & Session("kgw") & "考试" & Session("nejl") & Session("pbjl") & "成绩表"
        End If

        Response.Redirect("LISTDATAQSNEWview.ASPX")

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Response.Redirect("MYMAIN.aspx")
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets a failing statement pass silently. The State checks after each
    ''' Open are what catch a query that did not open.
    ''' </summary>
    Private Sub my_load()
        On Error Resume Next
        Dim ADOSC_RECORDB As ADODB.Recordset
        Dim s As Integer
        Dim MY_RQI, MY_RQY As Integer
        MY_RQY = Now().Year
        MY_RQI = Now.Month
        ' Months 3 to 7 count as the school year that began the previous calendar year. In month 5
        ' of year Y the list starts at "(Y-1)--Y". In month 9, or in month 1, of year Y it starts
        ' at "Y--(Y+1)".
        If MY_RQI > 2 And MY_RQI < 8 Then
            MY_RQY = Now.Year - 1

        Else
            MY_RQY = Now.Year
        End If

        ' Str puts a leading space before positive numbers, which Trim removes. The list runs down
        ' to "1960--1961", newest first.
        For s = MY_RQY To 1960 Step -1
            DropDownList3.Items.Add(Trim(Str(s)) + "--" + Trim(Str(s + 1)))
        Next s
        For s = MY_RQY To 1960 Step -1
            Dropdownlist6.Items.Add(Trim(Str(s)) + "--" + Trim(Str(s + 1)))
        Next s
        ' If the session value is not in the list, setting SelectedValue raises an error, which On
        ' Error Resume Next skips, leaving the default selection.
        DropDownList3.SelectedValue = Session("PBX_XRY")
        Dropdownlist6.SelectedValue = Session("PBX_XRY")

        ADOSC_RECORDB = New ADODB.Recordset
        ' The connection must be opened before the three recordset opens below, which all use
        ' adoconn.
        MYCONN()
        Session("my_sql") = "SELECT * FROM NEJ"
        DropDownList1.Items.Clear()

        ADOSC_RECORDB.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        ' A query that fails to open goes to the error page, as a failed connection does (Exit Sub, for
        ' a redirect under On Error Resume Next does not end the request on Mono).
        If ADOSC_RECORDB.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        ' Each NEJ row adds its 年级 value to the grade list. The loop stops at EOF, so an empty
        ' table leaves the list empty.
        Do While ADOSC_RECORDB.EOF = False
            DropDownList1.Items.Add(Trim(ADOSC_RECORDB.Fields("年级").Value))
            ADOSC_RECORDB.MoveNext()
        Loop
        ADOSC_RECORDB.Close()
        DropDownList1.SelectedValue = Session("nejl")
        Session("my_sql") = "SELECT * FROM PBJ"
        DropDownList2.Items.Clear()
        ADOSC_RECORDB.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        If ADOSC_RECORDB.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        Do While ADOSC_RECORDB.EOF = False
            DropDownList2.Items.Add(Trim(ADOSC_RECORDB.Fields("班级").Value))
            ADOSC_RECORDB.MoveNext()
        Loop
        ADOSC_RECORDB.Close()
        DropDownList2.SelectedValue = Session("pbjl")
        Session("my_sql") = "SELECT * FROM KIM"
        ADOSC_RECORDB.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        If ADOSC_RECORDB.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        Do While ADOSC_RECORDB.EOF = False
            CheckBoxList1.Items.Add(Trim(ADOSC_RECORDB.Fields("科目").Value))
            ' The tick is read back from the session key named after the subject. A subject that
            ' was never toggled has no key, and Nothing converts to False, so it starts unticked.
            CheckBoxList1.Items(CheckBoxList1.Items.Count - 1).Selected = Session(Trim(ADOSC_RECORDB.Fields("科目").Value))
            ADOSC_RECORDB.MoveNext()
        Loop
        ADOSC_RECORDB.Close()

        ' The connection is closed only after all three tables have been read. Dropdownlist4 and
        ' Dropdownlist5 are filled elsewhere and only get their selections restored here.
        adoconn.Close()
        Dropdownlist4.SelectedValue = Session("csl")
        Dropdownlist5.SelectedValue = Session("kgw")

    End Sub

    ''' <summary>
    ''' Every item's state is written, not just the one that changed, so Session mirrors the whole
    ''' list for the next my_load.
    ''' </summary>
    Private Sub CheckBoxList1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxList1.SelectedIndexChanged
        Dim s As Integer

        For s = 0 To Me.CheckBoxList1.Items.Count - 1
            Session(Me.CheckBoxList1.Items(s).Value) = Me.CheckBoxList1.Items(s).Selected
        Next
    End Sub

    Private Sub MYCONN()
        Try
            MYCONNADO()
        Catch ex As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub


    ''' <summary>
    ''' The statistics report, sorted by 总分 descending. Here 全级 is tested on the class list, not on
    ''' Dropdownlist9. With a specific class, 班别 must equal grade plus class exactly: grade "G" and
    ''' class "C" match only 'GC'.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Session("nejl") = DropDownList1.SelectedValue
        Session("pbjl") = DropDownList2.SelectedValue
        Session("csl") = Trim(Dropdownlist4.SelectedValue)
        Session("kgw") = Trim(Dropdownlist5.SelectedValue)
        Dim s As Integer
        Dim MY_CBH As String

        MY_CBH = Session("nejl") & Session("pbjl")
        Dim MY_RQY As String
        MY_RQY = Trim(DropDownList3.SelectedValue)
        Session("PBX_XRY") = MY_RQY
        Dim TJ As Integer
        TJ = 1
        ' The count is reset before the loop so that it equals the number of ticked subjects for
        ' this click only. When nothing is ticked it is left at 0.
        Session("qs_kim_coun") = 0
        For s = 0 To CheckBoxList1.Items.Count - 1

            If CheckBoxList1.Items(s).Selected = True Then
                If TJ = 1 Then
                    Session("MY_hu_sql") = CheckBoxList1.Items(s).Value
                Else
                    Session("MY_hu_sql") = Session("MY_hu_sql") + "," + CheckBoxList1.Items(s).Value
                End If
                TJ = TJ + 1
                Session("qs_kim_coun") = Session("qs_kim_coun") + 1
            End If
        Next
        ' With no subject ticked there is no column list, so no query or redirect is made.
        If TJ = 1 Then Exit Sub
        If Session("pbjl") = "全级" Then

            Session("my_sql") = "SELECT 学号,姓名,性别," & Session("MY_hu_sql") & ",总分,均分,班名,级名,班别 FROM QS where 班别 LIKE '" & Session("nejl") & "%' AND 学年度='" & MY_RQY & "'AND 学期='" & Session("csl") & "'AND 考试类型='" & Session("kgw") & "' ORDER BY 总分 DESC"
        Else
            Session("my_sql") = "SELECT 学号,姓名,性别," & Session("MY_hu_sql") & ",总分,均分,班名,级名,班别 FROM QS where 班别='" & MY_CBH & "' AND 学年度='" & MY_RQY & "' AND 学期='" & Session("csl") & "' AND 考试类型='" & Session("kgw") & "' ORDER BY 总分 DESC"

        End If

        Session("HU_JXTX") = SCHOOL_NAME & MY_RQY & "学年度" & Session("csl") & Session("kgw") & "考试" & Session("nejl") & Session("pbjl") & "成绩统计表"

        Response.Redirect("LISTDATAQSNEW1.ASPX")
    End Sub

    ''' <summary>
    ''' The per-class comment slips. The query reads hu_pi and filters by class, school year and
    ''' term only, with no exam type. A class choice of 全级 stops here, so a whole grade cannot be
    ''' printed.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Session("nejl") = DropDownList1.SelectedValue
        Session("pbjl") = DropDownList2.SelectedValue
        Session("csl") = Trim(Dropdownlist4.SelectedValue)
        Session("kgw") = Trim(Dropdownlist5.SelectedValue)
        Session("PBX_XRY") = Trim(DropDownList3.SelectedValue)
        If Session("pbjl") = "全级" Then Exit Sub
        Dim MY_CBH As String
        MY_CBH = Session("nejl") & Session("pbjl")


        Session("my_sql") = "SELECT 姓名,班任评语 FROM hu_pi where 班别='" & MY_CBH & "' AND 学年度='" & Session("PBX_XRY") & "' AND 学期='" & Session("csl") & "'"

        Session("HU_JXTX") = SCHOOL_NAME & Session("PBX_XRY") & "学年度" & Session("csl") & Session("nejl") & Session("pbjl") & "学生评语条"
        Response.Redirect("PISFLIST.ASPX")
    End Sub

    ''' <summary>
    ''' The score-entry sheet. Its query selects fixed columns only, but at least one subject must
    ''' still be ticked, and the joined list is stored in MY_hu_sql as in the other reports.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Session("nejl") = DropDownList1.SelectedValue
        Session("pbjl") = DropDownList2.SelectedValue
        Session("csl") = Trim(Dropdownlist4.SelectedValue)
        Session("kgw") = Trim(Dropdownlist5.SelectedValue)
        Dim s As Integer
        Dim TJ As Integer
        TJ = 1

        For s = 0 To CheckBoxList1.Items.Count - 1
            If CheckBoxList1.Items(s).Selected = True Then
                If TJ = 1 Then
                    Session("MY_hu_sql") = CheckBoxList1.Items(s).Value
                Else
                    Session("MY_hu_sql") = Session("MY_hu_sql") + "," + CheckBoxList1.Items(s).Value
                End If
                TJ = TJ + 1
            End If
        Next
        If TJ = 1 Then Exit Sub
        Dim MY_CBH As String
        MY_CBH = Session("nejl") & Session("pbjl")
        Session("PBX_XRY") = Trim(DropDownList3.SelectedValue)
        Session("my_sql") = "SELECT 学号,姓名,性别,班别 FROM QS where 班别 = '" & Session("nejl") & Session("pbjl") & "' AND 学年度='" & Session("PBX_XRY") & "'AND 学期='" & Session("csl") & "'AND 考试类型='" & Session("kgw") & "'"
        Session("HU_JXTX") = SCHOOL_NAME & Session("PBX_XRY") & "学年度" & Session("csl") & Session("kgw") & "考试" & Session("nejl") & Session("pbjl") & "登分成绩表"
        Response.Redirect("LISTDATAQSNEWview1.ASPX")
    End Sub

    ''' <summary>
    ''' The comparison report builds two parallel queries with the same columns. my_sql uses the
    ''' main year, term and exam selections, and my_sql_COMP uses Dropdownlist6, 7 and 8. Each query
    ''' takes its 科别 filter from Dropdownlist9 and Dropdownlist10 respectively.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Session("nejl") = DropDownList1.SelectedValue
        Session("pbjl") = DropDownList2.SelectedValue
        Session("csl") = Trim(Dropdownlist4.SelectedValue)
        Session("kgw") = Trim(Dropdownlist5.SelectedValue)
        Session("MYLISTGKFKIM1") = Trim(Dropdownlist9.SelectedValue)
        Session("MYLISTGKFKIM2") = Trim(Dropdownlist10.SelectedValue)

        Dim s As Integer
        Dim TJ As Integer
        TJ = 1

        For s = 0 To CheckBoxList1.Items.Count - 1
            If CheckBoxList1.Items(s).Selected = True Then
                If TJ = 1 Then
                    Session("MY_hu_sql") = CheckBoxList1.Items(s).Value
                Else
                    Session("MY_hu_sql") = Session("MY_hu_sql") + "," + CheckBoxList1.Items(s).Value
                End If
                TJ = TJ + 1
            End If
        Next
        If TJ = 1 Then Exit Sub
        Dim MY_CBH As String
        MY_CBH = Session("nejl") & Session("pbjl")
        Session("PBX_XRY") = Trim(DropDownList3.SelectedValue)

        ' 全级 in Dropdownlist9 removes the 科别 filter from both queries, whatever Dropdownlist10
        ' holds.
        If Session("MYLISTGKFKIM1") = "全级" Then
            Session("my_sql") = "SELECT 学号,姓名,性别,班别," & Session("MY_hu_sql") & ",总分,均分,班名,级名 FROM QS where 班别 LIKE '" & Session("nejl") & "%' AND 学年度='" & Session("PBX_XRY") & "'AND 学期='" & Session("csl") & "'AND 考试类型='" & Session("kgw") & "'"
            Session("my_sql_COMP") = "SELECT 学号,姓名,性别,班别," & Session("MY_hu_sql") & ",总分,均分,班名,级名 FROM QS where 班别 LIKE '" & Session("nejl") & "%' AND 学年度='" & Trim(Dropdownlist6.SelectedValue) & "'AND 学期='" & Trim(Dropdownlist7.SelectedValue) & "'AND 考试类型='" & Trim(Dropdownlist8.SelectedValue) & "'"
        Else
            Session("my_sql") = "SELECT 学号,姓名,性别,班别," & Session("MY_hu_sql") & ",总分,均分,班名,级名 FROM QS where 班别 LIKE '" & Session("nejl") & "%' AND 学年度='" & Session("PBX_XRY") & "'AND 学期='" & Session("csl") & "'AND 考试类型='" & Session("kgw") & "'AND 科别='" & Session("MYLISTGKFKIM1") & "'"
            Session("my_sql_COMP") = "SELECT 学号,姓名,性别,班别," & Session("MY_hu_sql") & ",总分,均分,班名,级名 FROM QS where 班别 LIKE '" & Session("nejl") & "%' AND 学年度='" & Trim(Dropdownlist6.SelectedValue) & "'AND 学期='" & Trim(Dropdownlist7.SelectedValue) & "'AND 考试类型='" & Trim(Dropdownlist8.SelectedValue) & "'AND 科别='" & Session("MYLISTGKFKIM2") & "'"
        End If
        ' Unlike the other titles, this one has no SCHOOL_NAME prefix. It names both exams, joined
        ' by 与.
        Session("HU_JXTX") = Session("nejl") & Session("pbjl") & Session("PBX_XRY") & Session("csl") & Session("kgw") & "与" & Trim(Dropdownlist6.SelectedValue) & Trim(Dropdownlist7.SelectedValue) & Trim(Dropdownlist8.SelectedValue) & "考试成绩比较表"
        Response.Redirect("LISTDATAQSNEWview2.ASPX")


    End Sub


End Class
