''' <summary>
''' Builds a selection page for signed-in users: each request fills a school-year list from a start
''' year back to 1960, and fills grade and class lists from the NEJ and PBJ tables. It then restores
''' the choices held in session. Page_Init runs MY_LOAD before Page_Load, which ends the request
''' when the login session key is empty. The two entry buttons save the same four selections and a
''' page title into session, then redirect to different entry pages.
''' </summary>
Public Class mydeyepy
    Inherits System.Web.UI.Page
#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents BUTTON1 As System.Web.UI.WebControls.Button
    Protected WithEvents DropDownList4 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList3 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Button4 As System.Web.UI.WebControls.Button

    Private designerPlaceholderDeclaration As System.Object

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
        ' MY_LOAD runs on every request, postbacks included, so the lists are rebuilt each time.
        ' On postback the posted selection is applied after this, so the session values only set
        ' the first choice shown.
        Call MY_LOAD()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A missing session key is Nothing, and VB's comparison treats Nothing as equal to "", so
        ' a missing key also ends the request here.
        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Response.End()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Response.Redirect("MYMAIN.aspx")
    End Sub

    Private Sub BUTTON1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON1.Click
        On Error Resume Next
        ' With On Error Resume Next, a failure on any of these steps is skipped and the redirect
        ' still runs.
        Session("PBX_XRY") = Trim(DropDownList3.SelectedValue)
        Session("nejl") = Trim(DropDownList1.SelectedValue)
        Session("pbjl") = Trim(DropDownList2.SelectedValue)
        Session("csl") = Trim(DropDownList4.SelectedValue)
        Session("HU_LOAD_NAME") = ""
        ' The title joins the year, DropDownList4's value, the grade, the class and the empty load
        ' name, in that order, before the fixed suffix naming the entry table.
        Session("HU_JXTX") = Session("PBX_XRY") + Session("csl") + Session("nejl") + Session("pbjl") + Session("HU_LOAD_NAME") + "学生德育与评语录入表"
        Response.Redirect("MYDEYEPY1.aspx")
    End Sub
    Private Sub MY_LOAD()
        On Error Resume Next
        Dim mym_rst As ADODB.Recordset
        Dim myi, mymonth As Int32
        Dim myyear As Int32

        myyear = Date.Now.Year
        mymonth = Date.Now.Month
        ' In months 3 to 7 the list starts at the previous academic year. For example, in month 5
        ' of year Y the first item is "Y-1--Y". From month 8 through month 2 it starts at
        ' "Y--Y+1".
        If mymonth > 2 And mymonth < 8 Then
            myyear = Date.Now.Year - 1
        Else
            myyear = Date.Now.Year
        End If
        For myi = myyear To 1960 Step -1
            ' Str puts a leading space before positive numbers, and Trim removes it so that items
            ' read like "2000--2001".
            DropDownList3.Items.Add(Trim(Str(myi)) & "--" & Trim(Str(myi + 1)))
        Next
        mym_rst = New ADODB.Recordset
        Call MYCONN()
        Session("my_sql") = "SELECT * FROM NEJ"
        DropDownList1.Items.Clear()
        ' The open uses adoconn, the per-request connection that MYCONN has just opened.
        mym_rst.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' A query that fails to open goes to the error page, as a failed connection does (Exit Sub, for
        ' a redirect under On Error Resume Next does not end the request on Mono).
        If mym_rst.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        While mym_rst.EOF = False
            DropDownList1.Items.Add(Trim(mym_rst.Fields("年级").Value))
            mym_rst.MoveNext()
        End While
        mym_rst.Close()
        Session("my_sql") = "SELECT * FROM PBJ"
        DropDownList2.Items.Clear()
        mym_rst.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If mym_rst.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        While mym_rst.EOF = False
            DropDownList2.Items.Add(Trim(mym_rst.Fields("班级").Value))
            mym_rst.MoveNext()
        End While
        mym_rst.Close()
        ' The connection is closed once both lists are filled, because nothing later in the
        ' request reads from it.
        adoconn.Close()
        ' Setting a value that the list does not contain raises an error. On Error Resume Next
        ' skips that error, so the list keeps its default choice.
        DropDownList1.SelectedValue = Session("nejl")
        DropDownList2.SelectedValue = Session("pbjl")
        DropDownList3.SelectedValue = Session("PBX_XRY")
    End Sub
    ''' <summary>
    ''' Any exception from MYCONNADO sends the visitor to the connection error page instead of
    ''' propagating.
    ''' </summary>
    Private Sub MYCONN()
        Try
            MYCONNADO()
        Catch ex As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Session("PBX_XRY") = Trim(DropDownList3.SelectedValue)
        Session("nejl") = Trim(DropDownList1.SelectedValue)
        Session("pbjl") = Trim(DropDownList2.SelectedValue)
        Session("csl") = Trim(DropDownList4.SelectedValue)
        Session("HU_LOAD_NAME") = ""
        ' This builds the same title as BUTTON1_Click, with a different suffix for the reward and
        ' discipline entry page.
        Session("HU_JXTX") = Session("PBX_XRY") + Session("csl") + Session("nejl") + Session("pbjl") + Session("HU_LOAD_NAME") + "学生奖励与处分录入表"
        Response.Redirect("MYDEYEPY2.aspx")
    End Sub

End Class
