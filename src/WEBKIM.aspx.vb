''' <summary>
''' Maintains the list of subjects kept in the kim table and keeps matching float columns in the QS,
''' LJS_QS and LYZJW tables in step with it. Page_Init calls MY_LOCAHU on every request, before the
''' postback handlers run; it rebuilds the list box from kim, selects the last entry, stores it in
''' session HU_LOAD_NAME and loads it into the text box through load_hu_namedata. Adding a subject
''' stores the first two characters of the text box as a kim row, then adds a column of that name to
''' QS and LJS_QS and three columns (name, name+合, name+优) to LYZJW. Deleting removes the kim row
''' and drops those same five columns, and it refuses names found in the built-in subject string.
''' All database work goes through MYCONN and the shared adoconn under On Error Resume Next, so
''' failures show up only through Err or the recordset state afterwards.
''' </summary>
Public Class WEBKIM
    Inherits System.Web.UI.Page


#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents ListBox1 As System.Web.UI.WebControls.ListBox
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()
        ' Because this runs before the event handlers, each handler sees a freshly rebuilt list,
        ' and HU_LOAD_NAME has already been reset to the last item.
        MY_LOCAHU()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Page_Init has already run MY_LOCAHU and read kim by the time this check runs.
        If Session.Item("jwgl_log_user") = "" Then
            Call Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            Call Response.End()
        End If
    End Sub
    '设置HU属性===================================================================================================================
    Private Sub MY_LOCAHU()
        ' Failing steps are skipped instead of thrown; a failed Open is detected only through the
        ' recordset state check below.
        On Error Resume Next
        Dim My_rst As New ADODB.Recordset
        TextBox1.Text = ""
        Session.Item("my_sql") = "SELECT * FROM kim"
        ListBox1.Items.Clear()
        Call MYCONN()
        My_rst.Open(Session.Item("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' A query that fails to open goes to the error page, as a failed connection does (Exit Sub, for
        ' a redirect under On Error Resume Next does not end the request on Mono).
        If My_rst.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        Do While My_rst.EOF = False
            ' Each item is added from the 科目 text alone, so its Text and Value are the same
            ' string.
            ListBox1.Items.Add(My_rst.Fields("科目").Value)
            My_rst.MoveNext()
        Loop
        ' When kim is empty, nothing is selected and HU_LOAD_NAME keeps its previous value, which
        ' load_hu_namedata then queries with.
        If ListBox1.Items.Count >= 1 Then
            ListBox1.Items(ListBox1.Items.Count - 1).Selected = True
            Session.Item("HU_LOAD_NAME") = ListBox1.Items(ListBox1.Items.Count - 1).Value
        End If
        Call My_rst.Close()
        Call adoconn.Close()
        ' The connection is closed first because load_hu_namedata opens its own through MYCONN.
        Call load_hu_namedata()
    End Sub
    '加载hu数据=========================================================================
    Private Sub load_hu_namedata()
        On Error Resume Next
        Dim My_rst As New ADODB.Recordset
        Call MYCONN()
        ' Single quotes are doubled so a name containing ' stays inside the SQL string literal.
        Session.Item("my_sql") = "SELECT * FROM kim where 科目='" & Replace(Trim(Session.Item("HU_LOAD_NAME")), "'", "''") & "'"
        My_rst.Open(Session.Item("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If My_rst.EOF = False Then
            TextBox1.Text = My_rst.Fields("科目").Value
        End If
        Call My_rst.Close()
        Call adoconn.Close()
    End Sub

    ''' <summary>
    ''' Runs after Page_Init has reloaded the list, so it replaces the reset HU_LOAD_NAME with the
    ''' user's pick and enables both buttons.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Session.Item("HU_LOAD_NAME") = ListBox1.SelectedValue
        Button1.Enabled = True
        Button2.Enabled = True
        TextBox1.Text = ListBox1.SelectedValue
        Label4.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim My_rst As ADODB.Recordset
        Dim i As Integer

        Label4.Text = ""
        ' Blank input does nothing and shows no message.
        If Trim(TextBox1.Text) = "" Then
            Exit Sub
        End If
        If ListBox1.Items.Count >= 1 Then
            ' With no selection, SelectedIndex is -1; the resulting error is skipped, and
            ' Err.Clear below discards it.
            ListBox1.Items(ListBox1.SelectedIndex).Selected = False
            ' Each item is selected while it is compared, and a match stays selected. Entering
            ' "物理化学", for example, compares "物理" against every item and stops at an existing "物理".
            For i = 0 To ListBox1.Items.Count - 1
                ListBox1.Items(i).Selected = True
                ' The two characters that would be stored are compared.
                If Trim(ListBox1.Items(i).Value) = Mid(Trim(TextBox1.Text), 1, 2) Then
                    Label4.Text = Trim(TextBox1.Text) & "科目已经存在"
                    Exit Sub
                Else
                    ListBox1.Items(i).Selected = False
                End If
            Next
        End If

        My_rst = New ADODB.Recordset
        ' Clearing here means only the insert and the ALTER statements below decide the success or
        ' failure message.
        Err.Clear()
        Call MYCONN()
        Session.Item("my_sql") = "SELECT * FROM kim "
        My_rst.Open(Session.Item("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        My_rst.AddNew()
        ' Only the first two characters are stored, so "生物学" becomes "生物".
        My_rst.Fields("科目").Value = Mid(Trim(TextBox1.Text), 1, 2)
        My_rst.Update()
        Call My_rst.Close()
        Call adoconn.Close()
        ' The name is bracketed through QuoteColumnName. Under Resume Next, a failed ALTER does
        ' not stop the ones after it.
        Session.Item("my_sql") = "ALTER TABLE QS ADD  " & QuoteColumnName(Mid(Trim(TextBox1.Text), 1, 2)) & " float (8) null"
        My_rst = New ADODB.Recordset
        Call MYCONN()
        My_rst = adoconn.Execute(Session.Item("my_sql"))
        Session.Item("my_sql") = "ALTER TABLE LJS_QS ADD  " & QuoteColumnName(Mid(Trim(TextBox1.Text), 1, 2)) & " float (8) null"
        My_rst = adoconn.Execute(Session.Item("my_sql"))
        Session.Item("my_sql") = "ALTER TABLE LYZJW ADD  " & QuoteColumnName(Mid(Trim(TextBox1.Text), 1, 2)) & " float (8) null"
        My_rst = adoconn.Execute(Session.Item("my_sql"))
        Session.Item("my_sql") = "ALTER TABLE LYZJW ADD  " & QuoteColumnName(Mid(Trim(TextBox1.Text), 1, 2) & "合") & " float (8) null"
        My_rst = adoconn.Execute(Session.Item("my_sql"))
        Session.Item("my_sql") = "ALTER TABLE LYZJW ADD  " & QuoteColumnName(Mid(Trim(TextBox1.Text), 1, 2) & "优") & " float (8) null"
        My_rst = adoconn.Execute(Session.Item("my_sql"))
        Call adoconn.Close()
        ' Err still holds the last error raised since the Clear, so any failing step turns the
        ' message into a failure with that step's description.
        If Err.Number <> 0 Then Label4.Text = Trim(TextBox1.Text) & "科目创建失败: " & Err.Description Else Label4.Text = Trim(TextBox1.Text) & "科目已经创建!"
        ' Reloads the list so the new subject appears, and resets the selection to the last item.
        Call MY_LOCAHU()
    End Sub

    ''' <summary>
    ''' Renames the kim row matching HU_LOAD_NAME to the full trimmed text, without cutting it to
    ''' two characters, and alters no columns in QS, LJS_QS or LYZJW.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim My_rst As New ADODB.Recordset
        Call MYCONN()
        Session.Item("my_sql") = "SELECT * FROM kim where 科目='" & Replace(Trim(Session.Item("HU_LOAD_NAME")), "'", "''") & "'"
        My_rst.Open(Session.Item("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If My_rst.EOF = False Then
            My_rst.Fields("科目").Value = Trim(TextBox1.Text)
            My_rst.Update()
        End If
        Call My_rst.Close()
        Call adoconn.Close()
        Call MY_LOCAHU()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim My_rst As ADODB.Recordset
        ' Built-in names packed two characters each. The loop reads them at positions 1, 3, 5…
        ' ("政治", then "语文", and so on), and a selected name of any other length never matches.
        Dim sSubjectDef As String = "政治语文数学英语物理化学历史地理生物体育音乐美术劳技自然电脑学号姓名班别总分级名名次均分班名"
        Dim i As Integer

        i = 1
        Do While i <= Len(sSubjectDef)
            If Mid(sSubjectDef, i, 2) = Trim(ListBox1.SelectedValue) Then
                Label4.Text = Trim(ListBox1.SelectedValue) & "系统设置科目字段不能删除!"
                Exit Sub
            End If
            i = i + 2
        Loop

        My_rst = New ADODB.Recordset
        Err.Clear()
        ' Page_Init has set HU_LOAD_NAME to the last item again; the picked one is the list's selection, whose columns are dropped below.
        Session.Item("HU_LOAD_NAME") = ListBox1.SelectedValue
        Call MYCONN()
        Session.Item("my_sql") = "SELECT * FROM kim where 科目='" & Replace(Trim(Session.Item("HU_LOAD_NAME")), "'", "''") & "'"
        My_rst.Open(Session.Item("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' Delete followed by Update removes the matched kim row through the optimistic-locking
        ' recordset.
        If My_rst.EOF = False Then
            My_rst.Delete()
            My_rst.Update()
        End If
        Call My_rst.Close()
        Call adoconn.Close()
        My_rst = New ADODB.Recordset
        ' Drops the same five columns that Button1 adds, using the first two characters of the
        ' selected value.
        Session.Item("my_sql") = "ALTER TABLE QS DROP COLUMN " & QuoteColumnName(Mid(Trim(ListBox1.SelectedValue), 1, 2))
        Call MYCONN()
        My_rst = adoconn.Execute(Session.Item("my_sql"))
        Session.Item("my_sql") = "ALTER TABLE LJS_QS DROP COLUMN " & QuoteColumnName(Mid(Trim(ListBox1.SelectedValue), 1, 2))
        My_rst = adoconn.Execute(Session.Item("my_sql"))
        Session.Item("my_sql") = "ALTER TABLE LYZJW DROP COLUMN " & QuoteColumnName(Mid(Trim(ListBox1.SelectedValue), 1, 2))
        My_rst = adoconn.Execute(Session.Item("my_sql"))
        Session.Item("my_sql") = "ALTER TABLE LYZJW DROP COLUMN " & QuoteColumnName(Mid(Trim(ListBox1.SelectedValue), 1, 2) & "合")
        My_rst = adoconn.Execute(Session.Item("my_sql"))
        Session.Item("my_sql") = "ALTER TABLE LYZJW DROP COLUMN " & QuoteColumnName(Mid(Trim(ListBox1.SelectedValue), 1, 2) & "优")
        My_rst = adoconn.Execute(Session.Item("my_sql"))
        Call adoconn.Close()
        ' As in Button1, whichever error happened last after the Clear decides the message.
        If Err.Number <> 0 Then Label4.Text = Trim(ListBox1.SelectedValue) & "科目删除失败: " & Err.Description Else Label4.Text = Trim(ListBox1.SelectedValue) & "科目已经删除!"
        Call MY_LOCAHU()
    End Sub

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
    End Sub

    ''' <summary>
    ''' Copies the selection into the text box and enables both buttons, repeating part of the
    ''' SelectedIndexChanged handler.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Button1.Enabled = True
        Button2.Enabled = True
        TextBox1.Text = ListBox1.SelectedValue
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Response.Redirect("MYMAIN.aspx")
    End Sub

    Private Function QuoteColumnName(ByVal sName As String) As String
        ' Wraps the name in brackets and doubles any closing bracket inside it, so "a]b" becomes
        ' "[a]]b]".
        Return "[" & Replace(sName, "]", "]]") & "]"
    End Function

    Private Sub MYCONN()
        Try
            ' Any exception raised while connecting sends the browser to the connection error
            ' page.
            Call MYCONNADO()
        Catch ex As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub


End Class
