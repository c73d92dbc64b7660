' Keeps the 班级 values of table PBJ, listed in ListBox1 and edited in TextBox1, with add and delete
' buttons. On every request Page_Init calls MY_LOCAHU, which refills the list, selects its last
' item and passes that value through Session("HU_LOAD_NAME") to load_hu_namedata, which fills the
' text box. Page_Load then turns away sessions with no logged-in user. New values are cut to their
' first four characters before both the duplicate check and the insert. Each handler reopens
' adoconn through MYCONN for its query, closes it afterward, and finishes by calling MY_LOCAHU.
Option Explicit On


Public Class WEBPBJ
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        'CODEGEN: Web 窗体设计器要求该方法调用
        '修改它，请使用代码编辑器。
        InitializeComponent()
        ' This runs at Init, before posted values are applied, so on a postback the typed text and
        ' list choice later replace what it sets here.
        MY_LOCAHU()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        ' Put user code to initialize the page here
        If Session("jwgl_log_user") = "" Then
            Response.Write("对不起,你可能是非法用户,不能直接运行本页。或者你已关闭主页窗口,请重新运行 INDEX.ASPX 登陆主页")
            ' Ending here stops the request before any click handler can run, but after the list
            ' has already been read at Init.
            Response.End()
        End If

    End Sub
    Private Sub MY_LOCAHU()

        On Error Resume Next
        Dim MY_HU As New ADODB.Recordset

        Me.TextBox1.Text = ""
        ' Session("my_sql") holds only the text of the latest query, and both pages overwrite it.
        Session("my_sql") = "SELECT * FROM PBJ"
        Me.ListBox1.Items.Clear()
        MYCONN()
        MY_HU.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' A query that fails to open goes to the error page, as a failed connection does (Exit Sub, for
        ' a redirect under On Error Resume Next does not end the request on Mono).
        If MY_HU.State = ADODB.ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        Do While Not MY_HU.EOF

            Me.ListBox1.Items.Add(MY_HU.Fields("班级").Value)
            MY_HU.MoveNext()
        Loop

        ' With an empty table HU_LOAD_NAME keeps its previous value, which the NEJ page may have
        ' set since both pages share that key, and the text box stays blank unless that value
        ' matches a 班级.
        If Me.ListBox1.Items.Count >= 1 Then
            ListBox1.Items(ListBox1.Items.Count - 1).Selected = True
            ' The text box is loaded from the name stored here.
            Session("HU_LOAD_NAME") = ListBox1.Items(ListBox1.Items.Count - 1).Value
        End If

        MY_HU.Close()
        adoconn.Close()
        ' adoconn was closed on the line above, so load_hu_namedata must reopen it itself.
        load_hu_namedata()

    End Sub
    Private Sub load_hu_namedata()
        On Error Resume Next
        Dim MY_HU As New ADODB.Recordset
        MYCONN()
        ' Single quotes are doubled so the name stays inside the literal: a'b is sent as 'a''b'.
        Session("my_sql") = "SELECT * FROM PBJ where 班级='" & Replace(Trim(Session("HU_LOAD_NAME")), "'", "''") & "'"
        MY_HU.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If Not MY_HU.EOF Then
            Me.TextBox1.Text = MY_HU.Fields("班级").Value

        End If
        MY_HU.Close()
        adoconn.Close()

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Session("HU_LOAD_NAME") = Me.ListBox1.SelectedValue
        Me.TextBox1.Text = Me.ListBox1.SelectedValue
        Me.Label4.Text = ""

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim MY_HU As ADODB.Recordset
        ' A blank or all-space entry adds nothing and leaves Label4 as it was.
        If Trim(Me.TextBox1.Text) = "" Then Exit Sub
        If Me.ListBox1.Items.Count >= 1 Then
            ' If nothing is selected SelectedIndex is -1, and this line fails and is skipped under
            ' On Error Resume Next.
            ListBox1.Items(ListBox1.SelectedIndex).Selected = False
            ' Each item is selected while it is compared, so a duplicate is left selected when the
            ' sub exits; non-matching items are cleared again. The four characters that would be
            ' stored are compared.
            For i As Integer = 0 To ListBox1.Items.Count - 1
                ListBox1.Items(i).Selected = True
                If Trim(ListBox1.Items(i).Value) = Mid(Trim(Me.TextBox1.Text), 1, 4) Then
                    Me.Label4.Text = Trim(Me.TextBox1.Text) & "班号已经存在"
                    Exit Sub
                End If

                ListBox1.Items(i).Selected = False
            Next

        End If

        MYCONN()

        MY_HU = New ADODB.Recordset
        Session("my_sql") = "SELECT * FROM PBJ"
        MY_HU.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        MY_HU.AddNew()
        ' Only the first four characters of the trimmed text are stored; for example "ABCDEF" is
        ' saved as "ABCD", and "AB" is kept whole.
        MY_HU.Fields("班级").Value = Mid(Trim(Me.TextBox1.Text), 1, 4)
        MY_HU.Update()
        MY_HU.Close()
        adoconn.Close()
        ' The reload selects the last row, which is normally the one just added, and loads it into
        ' the text box.
        MY_LOCAHU()
    End Sub

    ''' <summary>
    ''' Writes the full trimmed text, with no four-character cut, into the row whose 班级 equals
    ''' HU_LOAD_NAME. That name is the last item from Init unless a selection change has replaced
    ''' it.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim MY_HU As New ADODB.Recordset
        MYCONN()
        Session("my_sql") = "SELECT * FROM PBJ where 班级='" & Replace(Trim(Session("HU_LOAD_NAME")), "'", "''") & "'"
        MY_HU.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If Not MY_HU.EOF Then
            MY_HU.Fields("班级").Value = Trim(Me.TextBox1.Text)
            MY_HU.Update()
        End If
        MY_HU.Close()
        adoconn.Close()
        MY_LOCAHU()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim MY_HU As New ADODB.Recordset
        ' Page_Init has set HU_LOAD_NAME to the last item again; the picked one is the list's selection.
        Session("HU_LOAD_NAME") = Me.ListBox1.SelectedValue
        MYCONN()
        Session("my_sql") = "SELECT * FROM PBJ where 班级='" & Replace(Trim(Session("HU_LOAD_NAME")), "'", "''") & "'"
        MY_HU.Open(Session("my_sql"), adoconn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If Not MY_HU.EOF Then

            ' Delete(1) affects only the current record, the first matching row; Update then saves
            ' the deletion.
            MY_HU.Delete(1)
            MY_HU.Update()
        End If
        MY_HU.Close()
        adoconn.Close()
        MY_LOCAHU()
    End Sub


    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.TextBox1.Text = Me.ListBox1.SelectedValue
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Response.Redirect("MYMAIN.aspx")

    End Sub
    ''' <summary>
    ''' An exception from MYCONNADO becomes a redirect to ADOCONNERR.ASPX, the same page used when a
    ''' query fails to open.
    ''' </summary>
    Private Sub MYCONN()
        Try
            MYCONNADO()

        Catch ex As Exception
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub

End Class
