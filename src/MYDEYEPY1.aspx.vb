' Runs a form for entering one student's conduct scores and class-teacher remarks for the class
' and term held in session. On every request, Page_Init calls my_load, which reads the class
' teacher from BZN and fills ListBox2 with the class's students. Choosing a student calls
' LOAD_HU_PI, which looks up that student's hu_pi row and fills the form. The Add, Edit, Save,
' Clear and Delete buttons act as a small state machine, and their enabled flags plus the session
' flag HU_ADDEDIT decide whether SAVE_PI_Click inserts or updates. The seven link buttons load
' phrase lists from pisf into ListBox1 for building the remark text.
Imports System.Configuration.ConfigurationSettings
Imports System.Data.OleDb
Imports System.Drawing
Public Class mydeyepy1
    Inherits System.Web.UI.Page
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox7 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents ListBox1 As System.Web.UI.WebControls.ListBox
    Protected WithEvents ListBox2 As System.Web.UI.WebControls.ListBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents DEL_PI As System.Web.UI.WebControls.Button
    Protected WithEvents CLEA_PI As System.Web.UI.WebControls.Button
    Protected WithEvents SAVE_PI As System.Web.UI.WebControls.Button
    Protected WithEvents EDIT_PI As System.Web.UI.WebControls.Button
    Protected WithEvents ADD_PI As System.Web.UI.WebControls.Button
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton4 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton5 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton6 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton7 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents LinkButton8 As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Holds the pisf 类型 value chosen by a link button. It lives only for the current request, so
    ''' each link handler sets it just before calling load_pisf.
    ''' </summary>
    Dim MY_PISF_MEM As String
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置使用设计器初始化页面的代码
        InitializeComponent()
        ' my_load runs during Init on every request, postbacks included, so the student list and
        ' the teacher name are rebuilt each time before posted data and view state are applied.
        my_load()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A missing session value compares equal to "" in Visual Basic, so a session without
        ' jwgl_log_user also gets the message, and the response ends here.
        If (Session("jwgl_log_user") = "") Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Doubles each single quote so a value stays inside a quoted SQL literal; for example ab'c
    ''' becomes ab''c.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Replace(CStr(value), "'", "''")
    End Function
    ''' <summary>
    ''' Errors are passed over here, so a failed teacher lookup leaves the previous statements'
    ''' results in place rather than stopping the page.
    ''' </summary>
    Private Sub my_load()
        On Error Resume Next
        Dim MY_BJN_rs As New ADODB.Recordset
        ' The page title comes from session HU_JXTX until LOAD_HU_PI replaces it with the selected
        ' student's heading.
        Label3.Text = Session("HU_JXTX")
        Call MYCONN()
        '加载班任
        Session("my_sql") = "SELECT * FROM BZN WHERE 学年度='" & SqlText(Session("PBX_XRY")) & "'AND 班别='" & SqlText(Session("nejl")) & SqlText(Session("pbjl")) & "' AND 学期='" & SqlText(Session("csl")) & "'"
        MY_BJN_rs.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
        If MY_BJN_rs.EOF = False Then
            ' The 班主任 value is cached in session so that ADD_PI_Click can prefill TextBox6 without
            ' another query.
            Session("BZN_NAME_TEACHER") = Trim(MY_BJN_rs.Fields("班主任").Value)
        Else
            Session("BZN_NAME_TEACHER") = ""
        End If
        MY_BJN_rs.Close()
        '加载学生名单
        Session("my_sql") = "SELECT * FROM HU where 班别='" & SqlText(Session("nejl")) & SqlText(Session("pbjl")) & "' AND (学籍变动= '' OR 学籍变动='入' OR 学籍变动='复') "
        ' The list is cleared first because my_load runs on every request and would otherwise add
        ' the students again each time.
        ListBox2.Items.Clear()
        MY_BJN_rs.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' A query that fails to open goes to the error page, as a failed connection does (Exit Sub, for
        ' a redirect under On Error Resume Next does not end the request on Mono).
        If MY_BJN_rs.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        Do Until MY_BJN_rs.EOF
            ' Each item's text, and therefore its value, is 学号, two spaces, then 姓名. LOAD_HU_PI
            ' cuts the selected value apart by those fixed positions.
            ListBox2.Items.Add(Trim(MY_BJN_rs.Fields("学号").Value) & "  " & Trim(MY_BJN_rs.Fields("姓名").Value))
            MY_BJN_rs.MoveNext()
        Loop
        MY_BJN_rs.Close()
        adoconn.Close()
        ' All five action buttons start disabled. Because this runs in Init, before view state is
        ' restored, the enabled flags set by later postback handlers survive while a fresh load
        ' shows them off.
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = False
        SAVE_PI.Enabled = False
        CLEA_PI.Enabled = False
        DEL_PI.Enabled = False
    End Sub
    ''' <summary>
    ''' Any exception from MYCONNADO sends the browser to ADOCONNERR.ASPX. Callers then use adoconn
    ''' directly.
    ''' </summary>
    Private Sub MYCONN()
        Try
            Call MYCONNADO()
        Catch myerr As Exception
            Response.Redirect("ADOCONNERR.ASPX")
            Exit Sub
        End Try
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call LOAD_HU_PI()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Appends the selected phrase to the remark with no separator; for example, a remark "AB"
        ' plus the phrase "C" gives "ABC".
        TextBox7.Text = Trim(TextBox7.Text) & Trim(ListBox1.SelectedValue)
    End Sub

    Private Sub ADD_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ADD_PI.Click

        ' A new record starts with the class teacher found by my_load, which can be "" when BZN
        ' had no matching row.
        TextBox6.Text = Session("BZN_NAME_TEACHER")
        ' True tells SAVE_PI_Click to insert a new hu_pi row rather than update the existing one.
        Session("HU_ADDEDIT") = True
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = False
        SAVE_PI.Enabled = True
        CLEA_PI.Enabled = True
        DEL_PI.Enabled = False
    End Sub

    Private Sub EDIT_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EDIT_PI.Click
        ' False makes SAVE_PI_Click update the row matched by the five keys instead of inserting.
        Session("HU_ADDEDIT") = False
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = False
        SAVE_PI.Enabled = True
        CLEA_PI.Enabled = True
        DEL_PI.Enabled = False

    End Sub

    Private Sub SAVE_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SAVE_PI.Click
        On Error Resume Next
        Dim My_RS As New ADODB.Recordset
        Call MYCONN()
        ' The mode comes from the last Add or Edit click. Clear, Delete and a successful save all
        ' reset it to False.
        If Session("HU_ADDEDIT") = True Then
            Session("my_sql") = "SELECT * FROM hu_pi"
            My_RS.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            My_RS.AddNew()
            ' Val reads the leading number of the text, so "" stores 0 and "12abc" stores 12.
            My_RS.Fields("德育量化").Value = Val(Trim(TextBox1.Text))
            My_RS.Fields("请假").Value = Val(Trim(TextBox2.Text))
            My_RS.Fields("早退").Value = Val(Trim(TextBox3.Text))
            My_RS.Fields("旷课").Value = Val(Trim(TextBox4.Text))
            My_RS.Fields("迟到").Value = Val(Trim(TextBox5.Text))
            My_RS.Fields("班主任").Value = Trim(TextBox6.Text)
            My_RS.Fields("班任评语").Value = Trim(TextBox7.Text)
            My_RS.Fields("德育考核").Value = Trim(DropDownList1.SelectedValue)
            My_RS.Fields("学年度").Value = Session("PBX_XRY")
            My_RS.Fields("学期").Value = Session("csl")
            ' The row's keys are taken from session, not from the form. HU_LOAD_NAME and
            ' MY_PISF_no are the values LOAD_HU_PI cut from the selected list item.
            My_RS.Fields("班别").Value = Session("nejl") + Session("pbjl")
            My_RS.Fields("姓名").Value = Session("HU_LOAD_NAME")
            My_RS.Fields("学号").Value = Session("MY_PISF_no")
            My_RS.Update()
            My_RS.Close()

        Else
            ' The row is matched on school year, class, term, name and number, the same five keys
            ' that LOAD_HU_PI and DEL_PI_Click use.
            Session("my_sql") = "SELECT * FROM hu_pi WHERE 学年度='" & SqlText(Session("PBX_XRY")) & "'AND 班别='" & SqlText(Session("nejl")) & SqlText(Session("pbjl")) & "' AND 学期='" & SqlText(Session("csl")) & "' and 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' and 学号='" & SqlText(Session("MY_PISF_no")) & "'"
            My_RS.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            ' If no row matches, nothing is written and no error is raised, so the buttons below
            ' still switch to the saved state.
            If My_RS.EOF = False Then
                My_RS.Fields("德育量化").Value = Val(Trim(TextBox1.Text))
                My_RS.Fields("请假").Value = Val(Trim(TextBox2.Text))
                My_RS.Fields("早退").Value = Val(Trim(TextBox3.Text))
                My_RS.Fields("旷课").Value = Val(Trim(TextBox4.Text))
                My_RS.Fields("迟到").Value = Val(Trim(TextBox5.Text))
                My_RS.Fields("班主任").Value = Trim(TextBox6.Text)
                My_RS.Fields("班任评语").Value = Trim(TextBox7.Text)
                My_RS.Fields("德育考核").Value = Trim(DropDownList1.SelectedValue)
                My_RS.Update()
            End If
            My_RS.Close()

        End If
        adoconn.Close()
        ' A record that could not be stored keeps Save and Clear, and the add or edit, for another try.
        If Err.Number <> 0 Then Response.Write("数据保存失败") : Exit Sub
        ' After a save the record exists, so only Edit and Delete stay available, which matches
        ' what LOAD_HU_PI shows for a found row.
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = True
        SAVE_PI.Enabled = False
        CLEA_PI.Enabled = False
        DEL_PI.Enabled = True
        Session("HU_ADDEDIT") = False
    End Sub
    Private Sub LOAD_HU_PI()
        ' The keys are cleared before parsing so that a failed parse below leaves them empty
        ' rather than pointing at the previously selected student.
        Session("HU_LOAD_NAME") = ""
        Session("MY_PISF_no") = ""
        On Error Resume Next
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        ' Any failure of this assignment is passed over by On Error Resume Next.
        DropDownList1.SelectedValue = ""

        ' Parsing relies on 学号 being ten characters: the value 0123456789  XY gives the name from
        ' position 13, XY, and the number from positions 1 to 10, 0123456789.
        Session("HU_LOAD_NAME") = Mid(Trim(ListBox2.SelectedValue), 13, Len(Trim(ListBox2.SelectedValue)) - 12)
        Session("MY_PISF_no") = Mid(Trim(ListBox2.SelectedValue), 1, 10)

        ' Builds the heading from the year, term and class session values followed by the student
        ' name.
        Label3.Text = Session("PBX_XRY") + Session("csl") + Session("nejl") + Session("pbjl") + " " + Session("HU_LOAD_NAME") + " 学生德育与评语录入表"
        Dim My_RS As New ADODB.Recordset
        Call MYCONN()
        Session("my_sql") = "SELECT * FROM hu_pi WHERE 学年度='" & SqlText(Session("PBX_XRY")) & "'AND 班别='" & SqlText(Session("nejl")) & SqlText(Session("pbjl")) & "' AND 学期='" & SqlText(Session("csl")) & "' and 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' and 学号='" & SqlText(Session("MY_PISF_no")) & "'"
        My_RS.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' When a row exists, the form shows it read-only in effect, with Edit and Delete on.
        ' Otherwise only Add is on, so every student has at most one path into SAVE_PI_Click's
        ' insert.
        If My_RS.EOF = False Then
            TextBox1.Text = My_RS.Fields("德育量化").Value
            TextBox2.Text = My_RS.Fields("请假").Value
            TextBox3.Text = My_RS.Fields("早退").Value
            TextBox4.Text = My_RS.Fields("旷课").Value
            TextBox5.Text = My_RS.Fields("迟到").Value
            TextBox6.Text = My_RS.Fields("班主任").Value
            TextBox7.Text = My_RS.Fields("班任评语").Value
            ' The stored 德育考核 is trimmed so that it matches the list values, which SAVE_PI_Click
            ' also saves trimmed.
            DropDownList1.SelectedValue = Trim(My_RS.Fields("德育考核").Value)
            ADD_PI.Enabled = False
            EDIT_PI.Enabled = True
            SAVE_PI.Enabled = False
            CLEA_PI.Enabled = False
            DEL_PI.Enabled = True
        Else
            ADD_PI.Enabled = True
            EDIT_PI.Enabled = False
            SAVE_PI.Enabled = False
            CLEA_PI.Enabled = False
            DEL_PI.Enabled = False
        End If
        My_RS.Close()
        adoconn.Close()

    End Sub
    ''' <summary>
    ''' Deletes the row matched by the five session keys, then reloads the form for the same
    ''' student.
    ''' </summary>
    Private Sub DEL_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DEL_PI.Click
        On Error Resume Next
        Dim My_RS As New ADODB.Recordset
        Call MYCONN()
        Session("my_sql") = "SELECT * FROM hu_pi WHERE 学年度='" & SqlText(Session("PBX_XRY")) & "'AND 班别='" & SqlText(Session("nejl")) & SqlText(Session("pbjl")) & "' AND 学期='" & SqlText(Session("csl")) & "' and 姓名='" & SqlText(Session("HU_LOAD_NAME")) & "' and 学号='" & SqlText(Session("MY_PISF_no")) & "'"
        My_RS.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If My_RS.EOF = False Then
            ' In ADO, Delete on this optimistic static recordset removes the current row, and the
            ' following Update commits it.
            My_RS.Delete()
            My_RS.Update()
        End If
        My_RS.Close()
        adoconn.Close()
        ' These flags are overwritten at once by LOAD_HU_PI, which normally leaves only Add
        ' enabled because the row is gone.
        ADD_PI.Enabled = False
        EDIT_PI.Enabled = False
        SAVE_PI.Enabled = False
        CLEA_PI.Enabled = False
        DEL_PI.Enabled = False
        Session("HU_ADDEDIT") = False
        Call LOAD_HU_PI()
    End Sub

    Private Sub CLEA_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CLEA_PI.Click
        ' Clear abandons the pending add or edit by resetting the mode and reloading the stored
        ' values, or blank fields when there is no row.
        Session("HU_ADDEDIT") = False
        Call LOAD_HU_PI()
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        ' Selecting a student is the usual entry point that sets HU_LOAD_NAME and MY_PISF_no for
        ' every later save or delete.
        Call LOAD_HU_PI()
    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Each of the seven link handlers follows this pattern: set the category, highlight its
        ' own button in Khaki, set the other six to white, then load the phrases.
        MY_PISF_MEM = "印象"
        LinkButton1.BackColor = Color.Khaki
        LinkButton2.BackColor = Color.White
        LinkButton3.BackColor = Color.White
        LinkButton4.BackColor = Color.White
        LinkButton5.BackColor = Color.White
        LinkButton6.BackColor = Color.White
        LinkButton7.BackColor = Color.White
        Call load_pisf()
    End Sub
    ''' <summary>
    ''' Fills ListBox1 with the 词汇 of every pisf row whose 类型 equals MY_PISF_MEM, and labels the
    ''' list with that category.
    ''' </summary>
    Private Sub load_pisf()
        On Error Resume Next
        Dim MY_BJN_rs As New ADODB.Recordset
        Call MYCONN()

        ' MY_PISF_MEM is always one of the fixed literals set by the link handlers, so it is
        ' concatenated without SqlText.
        Session("my_sql") = "SELECT * FROM pisf where 类型='" & MY_PISF_MEM & "'"
        ' The list is emptied before the query runs, so a failed query leaves it empty rather than
        ' showing the previous category.
        ListBox1.Items.Clear()
        MY_BJN_rs.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If MY_BJN_rs.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        Do Until MY_BJN_rs.EOF
            ListBox1.Items.Add(Trim(MY_BJN_rs.Fields("词汇").Value))
            MY_BJN_rs.MoveNext()
        Loop
        MY_BJN_rs.Close()
        adoconn.Close()
        ' Label2 names the category whose phrases ListBox1 now holds.
        Label2.Text = MY_PISF_MEM + "  类型参考词汇语句"
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        MY_PISF_MEM = "学习"
        LinkButton2.BackColor = Color.Khaki
        LinkButton1.BackColor = Color.White
        LinkButton3.BackColor = Color.White
        LinkButton4.BackColor = Color.White
        LinkButton5.BackColor = Color.White
        LinkButton6.BackColor = Color.White
        LinkButton7.BackColor = Color.White
        Call load_pisf()
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        MY_PISF_MEM = "友爱"
        LinkButton3.BackColor = Color.Khaki
        LinkButton2.BackColor = Color.White
        LinkButton1.BackColor = Color.White
        LinkButton4.BackColor = Color.White
        LinkButton5.BackColor = Color.White
        LinkButton6.BackColor = Color.White
        LinkButton7.BackColor = Color.White
        Call load_pisf()
    End Sub

    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        MY_PISF_MEM = "特长"
        LinkButton4.BackColor = Color.Khaki
        LinkButton2.BackColor = Color.White
        LinkButton3.BackColor = Color.White
        LinkButton1.BackColor = Color.White
        LinkButton5.BackColor = Color.White
        LinkButton6.BackColor = Color.White
        LinkButton7.BackColor = Color.White
        Call load_pisf()
    End Sub

    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        MY_PISF_MEM = "班务"
        LinkButton5.BackColor = Color.Khaki
        LinkButton2.BackColor = Color.White
        LinkButton3.BackColor = Color.White
        LinkButton4.BackColor = Color.White
        LinkButton1.BackColor = Color.White
        LinkButton6.BackColor = Color.White
        LinkButton7.BackColor = Color.White
        Call load_pisf()
    End Sub

    Private Sub LinkButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton6.Click
        MY_PISF_MEM = "问题"
        LinkButton6.BackColor = Color.Khaki
        LinkButton2.BackColor = Color.White
        LinkButton3.BackColor = Color.White
        LinkButton4.BackColor = Color.White
        LinkButton5.BackColor = Color.White
        LinkButton1.BackColor = Color.White
        LinkButton7.BackColor = Color.White
        Call load_pisf()
    End Sub

    Private Sub LinkButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton7.Click
        MY_PISF_MEM = "希望"
        LinkButton7.BackColor = Color.Khaki
        LinkButton2.BackColor = Color.White
        LinkButton3.BackColor = Color.White
        LinkButton4.BackColor = Color.White
        LinkButton5.BackColor = Color.White
        LinkButton6.BackColor = Color.White
        LinkButton1.BackColor = Color.White
        Call load_pisf()
    End Sub

    Private Sub LinkButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton8.Click
        ' Leaves this form and goes to MYDEYEPY.aspx. The session keys set here stay in place.
        Response.Redirect("MYDEYEPY.aspx")
    End Sub
End Class
