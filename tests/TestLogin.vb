Imports System.Reflection

''' <summary>
''' Test-only page (TestLogin.aspx, in the tests' copy of the site alone): stands behind INDEX.ASPX's
''' licence check and does what INDEX.ASPX's Page_Init does after it, through indexweb's own methods.
''' ?list=1 shows what LOCA_JWGL_LOG fills; ?user=U&amp;pwd=P logs in through loca_log.
''' </summary>
Public Class TestLogin
    Inherits Page

    ''' <summary>
    ''' Builds an indexweb outside the normal request pipeline, points it at this request, runs
    ''' mysql_pageload and seeds the session. It then takes one of three paths: a lookup button, the
    ''' ?list view, or a login through loca_log.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim index As New indexweb
        ' Mono's Page keeps its request in these fields, which only ProcessRequest sets.
        For Each field As Object() In {New Object() {"_context", Context}, New Object() {"_request", Request}, New Object() {"_response", Response}}
            ' Writes each private Page field by name, in turn, on the indexweb instance.
            GetType(Page).GetField(field(0), BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(index, field(1))
        Next
        ' Runs only after the three fields are set, so it works on this request.
        CallPrivate(index, "mysql_pageload")
        ' Name and value pairs, two at a time, written over the session on every visit. The key "
        ' myselectdate" keeps its leading space.
        Dim defaults() As Object = {"qs_kim_coun", 0, "HU_JXTX", "", "pisf_DATE", "", "MY_PISF_no", "", "jwgl_log_user", "", "HU_LOAD_NAME", "", "BZN_NAME_TEACHER", "",
            "recno", 0, "currentpage", 0, "nejl", "初三", "pbjl", "(1)", "csl", "第一学期", "kim", "", "kgw", "中段", "PBX_XRY", "", "my_sql", "", "MY_hu_sql", "",
            "PBX_XRY1", "", "nejpbj1", "", "cs1", "", "HU_LOAD_NAME1", "", "MY_PISF_no1", "", "HU_ADDEDIT", True, "jwgl_log_tf", True, " myselectdate", 0}
        For i As Integer = 0 To defaults.Length - 1 Step 2
            Session(defaults(i)) = defaults(i + 1)
        Next
        If Request("button") <> "" Then
            ' ?button=Button4&name=N&no=X&kind=毕业生 runs the student lookup (Button5: its clear) through indexweb's own handler, then shows the boxes.
            Dim name As New TextBox With {.Text = Request("name")}, no As New TextBox With {.Text = Request("no")}, kind As New RadioButtonList
            kind.Items.Add(If(Request("kind"), "在校生"))
            kind.SelectedIndex = 0
            ' Label14 receives a new Label that the handler can write to; its text is not echoed.
            For Each box As Object() In {New Object() {"TextBox1", name}, New Object() {"TextBox8", no}, New Object() {"RadioButtonList1", kind}, New Object() {"Label14", New Label}}
                SetControl(index, box(0), box(1))
            Next
            ' The handler name is built from the button, so button=Button4 calls Button4_Click
            ' with Nothing as sender and EventArgs.Empty.
            GetType(indexweb).GetMethod(Request("button") & "_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(index, New Object() {Nothing, EventArgs.Empty})
            ' Echoes both boxes after the handler has run, which is how the tests see Button5
            ' clear them. Return skips the login path.
            Response.Write("<span id=""name"">" & Server.HtmlEncode(name.Text) & "</span><span id=""no"">" & Server.HtmlEncode(no.Text) & "</span>")
            Return
        End If
        Dim users As New DropDownList, title As New Label, password As New TextBox
        SetControl(index, "DropDownList1", users)
        SetControl(index, "Label1", title)
        SetControl(index, "TextBox2", password)
        If Request("list") <> "" Then
            ' Fills the users list and the title, then writes the title,
            ' Application("visitor_num"), Session("MY_COUN_ID") and one paragraph per user.
            CallPrivate(index, "LOCA_JWGL_LOG")
            Response.Write("<span id=""title"">" & Server.HtmlEncode(title.Text) & "</span><span id=""online"">" & Application("visitor_num") & "</span><span id=""number"">" & Session("MY_COUN_ID") & "</span>")
            For Each item As ListItem In users.Items
                Response.Write("<p>" & Server.HtmlEncode(item.Text) & "</p>")
            Next
        Else
            ' With no user or pwd given, logs in as 服务器系统操作员 with an empty password.
            users.Items.Add(If(Request("user"), "服务器系统操作员"))
            password.Text = If(Request("pwd"), "")
            index.loca_log()
        End If
    End Sub

    Private Shared Sub CallPrivate(ByVal index As indexweb, ByVal name As String)
        ' Calls a non-public, parameterless instance method of indexweb by name.
        GetType(indexweb).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(index, Nothing)
    End Sub

    Private Shared Sub SetControl(ByVal index As indexweb, ByVal name As String, ByVal control As Control)
        ' Sets a non-public instance property of indexweb by name, so each named property must
        ' exist there.
        GetType(indexweb).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(index, control)
    End Sub
End Class
