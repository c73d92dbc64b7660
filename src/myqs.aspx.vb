Imports System.Web.UI

''' <summary>
''' Lets a user pick a school year, grade, class, semester, exam type and subject, and then either
''' creates blank score rows in table qs for that class or prepares a query for one subject's
''' scores. Page_Init fills the lists through MY_LOAD on every request, and Page_Load turns away
''' requests that have no logged-in user. Both buttons copy the selections into the same session
''' keys, so the next load restores them into the lists. Database work opens adoconn through MYCONN
''' and closes it after each phase.
''' </summary>
Public Class myqs
    Inherits System.Web.UI.Page

#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList3 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList4 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList5 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList6 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents BUTTON1 As System.Web.UI.WebControls.Button
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents RadioButtonList1 As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents Button4 As System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents DropDownList7 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Filling the lists during Init lets ASP.NET apply the posted selections when it loads
    ''' postback data afterwards, so what the user posted takes the place of the session values
    ''' chosen in MY_LOAD.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置使用设计器初始化页的用户代码
        InitializeComponent()
        MY_LOAD()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
        ' When VFPvsSQL is False, only the button that creates score rows is disabled, and viewing
        ' stays available.
        If VFPvsSQL = False Then
            Button2.Enabled = False
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim restemp As New ADODB.Recordset
        Dim restemp1 As ADODB.Recordset
        Dim Mcmdtemp As ADODB.Command

        Label2.Text = ""
        ' Grade and class are joined into the 班别 value that every query below uses, e.g. grade 高一
        ' and class 3班 give 高一3班.
        Session("nejl") = Trim(DropDownList1.SelectedValue)
        Session("pbjl") = Trim(DropDownList2.SelectedValue)
        Session("PBX_XRY") = Trim(DropDownList3.SelectedValue)
        Session("csl") = Trim(DropDownList4.SelectedValue)
        Session("kgw") = Trim(DropDownList5.SelectedValue)
        Session("kim") = Trim(DropDownList6.SelectedValue)
        Call MYCONN()
        ' The head teacher is looked up for the selected year, class and semester. If no row
        ' matches, the name is empty, and that empty name is written into each new row.
        Session("my_sql") = "SELECT * FROM BZN WHERE 学年度='" & Session("PBX_XRY") & "'AND 班别='" & Session("nejl") & Session("pbjl") & "' AND 学期='" & Session("csl") & "'"
        restemp.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic)
        If Not restemp.EOF Then
            Session("BZN_NAME_TEACHER") = Trim(restemp.Fields("班主任").Value)
        Else
            Session("BZN_NAME_TEACHER") = ""
        End If
        restemp.Close()
        Dim II As Integer
        II = 1
        Session("my_sql") = "SELECT * FROM kim"
        restemp.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' A query that fails to open goes to the error page, as a failed connection does (Exit Sub, for
        ' a redirect under On Error Resume Next does not end the request on Mono).
        If restemp.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        Dim knLike As String, cOrder As String
        ' Subject names are joined with no separator. The loop further down cuts this string into
        ' two-character pieces, so a subject maps onto a qs column only when its name is exactly
        ' two characters, e.g. 语文 and 数学 give 语文数学.
        While (Not restemp.EOF)
            knLike = knLike & Trim(restemp.Fields("科目").Value)
            restemp.MoveNext()
        End While
        restemp.Close()
        adoconn.Close()
        Dim orderkscj As String
        ' A value of 1 sorts students by number and any other value sorts them by name. The clause
        ' is appended to the student query below.
        If RadioButtonList1.SelectedValue = 1 Then
            cOrder = "ORDER BY 学号 ASC"
        Else
            cOrder = "ORDER BY 姓名 ASC"
        End If
        Mcmdtemp = New ADODB.Command
        restemp1 = New ADODB.Recordset
        Call MYCONN()
        Session("my_sql") = "SELECT * FROM qs WHERE 学年度='" & Session("PBX_XRY") & "'AND 班别='" & Session("nejl") & Session("pbjl") & "' AND 学期='" & Session("csl") & "' AND 考试类型='" & Session("kgw") & "'"

        restemp1.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic)
        ' Any existing qs row for the same year, class, semester and exam type means the sheet
        ' already exists, so rows are never added twice for that combination.
        If Not restemp1.EOF Then
            restemp1.Close()
            adoconn.Close()
            Label2.Text = Session("PBX_XRY") & "学年度" & Session("csl") & Session("nejl") & Session("pbjl") & Session("kgw") & "成绩数据已经创建"
            Exit Sub
        End If
        restemp1.Close()
        adoconn.Close()
        ' Clearing Err here stops errors from the teacher and subject lookups from being reported
        ' as a creation failure at the end.
        Err.Clear()
        Call MYCONN()
        Session("my_sql") = "SELECT * FROM qs"
        Mcmdtemp.CommandText = Session("my_sql")
        Mcmdtemp.CommandType = ADODB.CommandTypeEnum.adCmdText
        Mcmdtemp.ActiveConnection = adoconn
        ' A dynamic, optimistic recordset over all of qs is opened so that AddNew and Update can
        ' append rows through it.
        restemp.Open(Mcmdtemp, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        ' Only students whose 学籍变动 is a blank, 入 or 复 are included.
        orderkscj = "SELECT * FROM hu where 班别='" & Session("nejl") & Session("pbjl") & "' AND (学籍变动=' ' OR 学籍变动='入' OR 学籍变动='复')" & cOrder
        restemp1.Open(orderkscj, adoconn, ADODB.CursorTypeEnum.adOpenStatic)
        If restemp1.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        While Not restemp1.EOF
            restemp.AddNew()
            restemp.Fields("学号").Value = restemp1.Fields("学号").Value
            restemp.Fields("姓名").Value = restemp1.Fields("姓名").Value
            restemp.Fields("班别").Value = restemp1.Fields("班别").Value
            restemp.Fields("性别").Value = restemp1.Fields("性别").Value
            restemp.Fields("学年度").Value = Session("PBX_XRY")
            restemp.Fields("学期").Value = Session("csl")
            restemp.Fields("考试类型").Value = Session("kgw")
            ' Totals, ranks and averages start at zero so that later scoring has numeric values to
            ' update.
            restemp.Fields("总分").Value = 0
            restemp.Fields("名次").Value = 0
            restemp.Fields("加权分").Value = 0
            restemp.Fields("级名").Value = 0
            restemp.Fields("均分").Value = 0
            restemp.Fields("班名").Value = 0
            restemp.Fields("班主任").Value = Session("BZN_NAME_TEACHER")
            restemp.Fields("科别").Value = Trim(DropDownList7.SelectedValue)
            II = 1
            ' Steps through the subject string two characters at a time, so 语文数学 sets 语文 and then
            ' 数学 to zero.
            While II <= Len(knLike)
                restemp.Fields(Mid(knLike, II, 2)).Value = 0
                II = II + 2
            End While
            restemp.Update()
            restemp1.MoveNext()
        End While
        restemp1.Close()
        restemp.Close()
        adoconn.Close()
        ' Under On Error Resume Next the loop keeps going after a failed step. Err holds the last
        ' error raised since the clear, so a failure in any row is reported here.
        If Err.Number <> 0 Then Label2.Text = Session("PBX_XRY") & "学年度" & Session("csl") & Session("nejl") & Session("pbjl") & Session("kgw") & "成绩数据创建失败: " & Err.Description : Exit Sub
        Label2.Text = Session("PBX_XRY") & "学年度" & Session("csl") & Session("nejl") & Session("pbjl") & Session("kgw") & "成绩数据成功创建"
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Response.Redirect("MYMAIN.aspx")
    End Sub

    Private Sub BUTTON1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON1.Click
        On Error Resume Next
        ' Writes the same session keys as the create button, so the lists come back with these
        ' selections on the next load.
        Session("nejl") = Trim(DropDownList1.SelectedValue)
        Session("pbjl") = Trim(DropDownList2.SelectedValue)
        Session("PBX_XRY") = Trim(DropDownList3.SelectedValue)
        Session("csl") = Trim(DropDownList4.SelectedValue)
        Session("kgw") = Trim(DropDownList5.SelectedValue)
        Session("kim") = Trim(DropDownList6.SelectedValue)
        ' The selected subject is used as a column name next to the identifying columns. The SQL
        ' and the title in HU_JXTX are stored in session before the redirect to webQS1.aspx.
        Session("my_sql") = "SELECT " & Session("kim") & ",姓名,学号,班别,学年度,学期,考试类型" & " FROM qs WHERE 学年度='" & Session("PBX_XRY") & "'AND 班别='" & Session("nejl") & Session("pbjl") & "' AND 学期='" & Session("csl") & "' AND 考试类型='" & Session("kgw") & "'"
        Session("HU_JXTX") = Session("PBX_XRY") + Session("csl") + Session("nejl") + Session("pbjl") + Session("kim") + "科" + Session("kgw") + "学生成绩表"
        Response.Redirect("webQS1.aspx")
    End Sub

    Private Sub MY_LOAD()
        On Error Resume Next
        Dim A As Integer, B As Integer
        Dim restemp As ADODB.Recordset
        Dim DATE1 As Integer
        DATE1 = Date.Now.Year
        B = Date.Now.Month
        ' From March to July the newest year offered is the previous one. In May of year Y the
        ' list starts at (Y-1)--Y, and in other months it starts at Y--(Y+1). Either way it runs
        ' down to 1960--1961.
        If B > 2 And B < 8 Then
            DATE1 = Date.Now.Year - 1
        Else
            DATE1 = Date.Now.Year
        End If
        For A = DATE1 To 1960 Step -1
            ' Str puts a leading space before positive numbers, and Trim removes it so items read
            ' like 2000--2001.
            DropDownList3.Items.Add(Trim(Str(A)) + "--" + Trim(Str(A + 1)))
        Next
        ' Setting SelectedValue to a value that is not in the list raises an error, which On Error
        ' Resume Next skips, so an unknown session value leaves the default selection in place.
        DropDownList3.SelectedValue = Session("PBX_XRY")
        restemp = New ADODB.Recordset
        Call MYCONN()
        Session("my_sql") = "SELECT * FROM nej"
        DropDownList1.Items.Clear()
        ' Each failed open redirects to the error page and exits, and the lists after it stay
        ' unfilled.
        restemp.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If restemp.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        While Not restemp.EOF
            DropDownList1.Items.Add(Trim(restemp.Fields("年级").Value))
            restemp.MoveNext()
        End While
        restemp.Close()
        Session("my_sql") = "SELECT * FROM pbj"
        DropDownList2.Items.Clear()
        restemp.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If restemp.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        While Not restemp.EOF
            DropDownList2.Items.Add(Trim(restemp.Fields("班级").Value))
            restemp.MoveNext()
        End While
        restemp.Close()
        Session("my_sql") = "SELECT * FROM kim"
        DropDownList6.Items.Clear()
        restemp.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If restemp.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        While Not restemp.EOF
            DropDownList6.Items.Add(Trim(restemp.Fields("科目").Value))
            restemp.MoveNext()
        End While
        restemp.Close()
        adoconn.Close()
        ' Selections are restored from session only after all lists are filled, since a value can
        ' be selected only once it is an item.
        DropDownList1.SelectedValue = Session("nejl")
        DropDownList2.SelectedValue = Session("pbjl")
        DropDownList3.SelectedValue = Session("PBX_XRY")
        DropDownList4.SelectedValue = Session("csl")
        DropDownList5.SelectedValue = Session("kgw")
        DropDownList6.SelectedValue = Session("kim")
    End Sub


    ''' <summary>
    ''' Any exception from MYCONNADO sends the browser to ADOCONNERR.ASPX. Callers then find out
    ''' about the failure by checking recordset state after Open.
    ''' </summary>
    Private Sub MYCONN()
        Try
            Call MYCONNADO()
        Catch ex As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub

End Class
