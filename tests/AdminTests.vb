Imports System.Text.RegularExpressions

''' <summary>
''' The xUnit "site" collection hands every test class in it the same Site fixture through the
''' constructor and runs those tests one after another, so they never share the database at the same
''' time.
''' </summary>
<Collection("site")>
Public Class AdminTests
    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
        ' xUnit builds a new instance for each test, so the database is reset before every test
        ' and no test sees rows left by another.
        site.ResetDatabase()
    End Sub

    Private Function LoggedIn(ByVal page As String) As Browser
        ' A new Browser starts with an empty cookie jar. The TestLogin.aspx answer sets the
        ' session cookie, and the second request carries it, so the page is opened by a logged-in
        ' session.
        Dim user As New Browser(Site)
        user.Get("TestLogin.aspx")
        Return user.Get(page)
    End Function

    ''' <summary>The postback target of the select button in this data row of DataGrid1.</summary>
    Private Shared Function RowTarget(ByVal user As Browser, ByVal row As Integer) As String
        ' The select links sit in HTML-encoded onclick attributes, so the quotes show as &#39;.
        ' The header row has no link, which makes row 0 the first data row. For example, with the
        ' operator first and 张老师 second, RowTarget(user, 1) gives 张老师's target. An index past the
        ' last link throws.
        Return Regex.Matches(user.Html, "__doPostBack\(&#39;(DataGrid1\$[^&]+)&#39;")(row).Groups(1).Value
    End Function

    <Fact>
    Public Sub MainMenuLinksToEveryPageAndPagesRefuseAVisitorWithNoLogin()
        Dim user As Browser = LoggedIn("MYMAIN.aspx")
        Assert.Equal(200, user.Status)
        For Each page As String In {"MYADDSCHOOLNAME.aspx", "NEJ.aspx", "PBJ.aspx", "WEBKIM.aspx", "myJWGL_LOG.aspx", "myhulist.aspx", "MYQS.aspx", "MYQSLIST.aspx", "MYDEYEPY.aspx", "SERVEREDIT.ASPX", "VFPDATAPATH.aspx", "INDEX.ASPX"}
            Assert.Contains("href=""" & page & """", user.Html)
        Next
        ' Only these pages are checked for the refusal; each gets a cookieless Browser, and
        ' StartsWith demands the refusal text open the answer.
        For Each page As String In {"MYMAIN.aspx", "MYADDSCHOOLNAME.aspx", "NEJ.aspx", "PBJ.aspx", "WEBKIM.aspx", "myJWGL_LOG.aspx", "VFPDATAPATH.aspx"}
            Dim stranger As New Browser(Site)
            Assert.StartsWith("对不起,你可能是非法用户", stranger.Get(page).Html)
        Next
    End Sub

    <Fact>
    Public Sub SchoolIsAddedShownAndUpdated()
        Dim user As Browser = LoggedIn("MYADDSCHOOLNAME.aspx")
        Assert.DoesNotContain("disabled", user.Html)
        user.Click("Button1", "TextBox1", "4401", "TextBox2", "第一中学", "TextBox3", "公办", "TextBox4", "省级", "TextBox5", "中山路1号", "TextBox6", "www.a.cn", "TextBox7", "a@a.cn")
        Assert.Contains("新增数据成功", user.Html)
        Dim row As DataRow = Site.Query("SELECT * FROM SCHOOLNAME").Rows(0)
        ' The values follow the table's column order, and the code comes back as 4401L because
        ' SQLite hands integers back as Int64.
        Assert.Equal(New Object() {4401L, "第一中学", "公办", "省级", "中山路1号", "www.a.cn", "a@a.cn"}, row.ItemArray)
        user.Get("MYADDSCHOOLNAME.aspx")
        Assert.Equal("第一中学", user.Value("TextBox2"))
        ' Once a row exists, the add button is rendered disabled, so the page can only update from
        ' then on.
        Assert.Matches("name=""Button1""[^>]*disabled", user.Html)
        ' Click posts every field the page shows, so the five boxes not named here keep the values
        ' that were just loaded.
        user.Click("Button2", "TextBox2", "第二中学", "TextBox7", "b@b.cn")
        Assert.Contains("数据成功更新", user.Html)
        Assert.Equal("第二中学", user.Value("TextBox2"))
        ' A COUNT of 1 shows that Button2 rewrote the existing row instead of adding a new one.
        Assert.Equal(New Object() {"第二中学", "b@b.cn", 1L}, Site.Query("SELECT 学校名称, 电子邮箱, COUNT(*) FROM SCHOOLNAME").Rows(0).ItemArray)
    End Sub

    <Fact>
    Public Sub SchoolCodeIsANumberOfAtMostElevenDigitsAndUpdateNeedsARow()
        Dim user As Browser = LoggedIn("MYADDSCHOOLNAME.aspx")
        ' The trigger aborts every insert, which drives the page into its add-failed branch
        ' without any bad input.
        Site.Query("CREATE TRIGGER refuse BEFORE INSERT ON SCHOOLNAME BEGIN SELECT RAISE(ABORT, 'refused'); END")
        Assert.Contains("新增数据失败", user.Click("Button1", "TextBox1", "1", "TextBox2", "第一中学").Html)
        Site.Query("DROP TRIGGER refuse")
        user.Click("Button2", "TextBox1", "1", "TextBox2", "第一中学")
        Assert.Contains("数据更新失败", user.Html)
        Assert.Equal(0L, Site.Scalar("SELECT COUNT(*) FROM SCHOOLNAME"))
        ' "12ab" is stored as 12, so the digits at the front are kept and the rest dropped.
        user.Click("Button1", "TextBox1", "12ab", "TextBox2", "第一中学")
        Assert.Equal(12L, Site.Scalar("SELECT 学校代码 FROM SCHOOLNAME"))
        Site.Query("INSERT INTO SCHOOLNAME (学校代码, 学校名称) VALUES (2, '第二中学')")
        ' The page is reloaded so the form shows the rows as they now stand before the update is
        ' posted.
        user.Get("MYADDSCHOOLNAME.aspx").Click("Button2", "TextBox1", "123456789012", "TextBox2", "改名")
        Assert.Contains("学校代码超过11位", user.Html)
        user.Click("Button2", "TextBox1", "12345678901", "TextBox2", "改名")
        ' The self-join with a.rowid < b.rowid gives the first row next to the second. This shows
        ' the update touched only the first row and left (2, 第二中学) as it was.
        Assert.Equal(New Object() {12345678901L, "改名", 2L, "第二中学"}, Site.Query("SELECT a.学校代码, a.学校名称, b.学校代码, b.学校名称 FROM SCHOOLNAME a, SCHOOLNAME b WHERE a.rowid < b.rowid").Rows(0).ItemArray)
        ' A code that is no number is refused, and nothing of the form is written.
        Assert.Contains("数据更新失败", user.Click("Button2", "TextBox1", "abc", "TextBox2", "又改名").Html)
        ' The first row still holds the name from the earlier update, so the refused code wrote
        ' nothing.
        Assert.Equal("改名", Site.Scalar("SELECT 学校名称 FROM SCHOOLNAME ORDER BY rowid"))
    End Sub

    <Fact>
    Public Sub GradesAreListedPickedAddedAndDeleted()
        Site.Query("INSERT INTO NEJ (年级) VALUES ('初一'), ('初二')")
        Dim user As Browser = LoggedIn("NEJ.aspx")
        Assert.Equal({"初一", "初二"}, user.Options("ListBox1"))
        ' This acts like a list that posts back on change: the target names ListBox1, and its
        ' posted value becomes 初一, which the page copies into TextBox1.
        user.PostBack("ListBox1", "", "ListBox1", "初一")
        Assert.Equal("初一", user.Value("TextBox1"))
        user.Click("Button1", "TextBox1", "初三")
        Assert.Equal({"初一", "初二", "初三"}, user.Options("ListBox1"))
        user.PostBack("ListBox1", "", "ListBox1", "初一")
        ' Button2 deletes the grade picked by the postback just before it; the other two stay in
        ' their order.
        user.Click("Button2")
        Assert.Equal({"初二", "初三"}, user.Options("ListBox1"))
        Assert.Equal("初二,初三", Site.Scalar("SELECT group_concat(年级) FROM NEJ"))
    End Sub

    <Fact>
    Public Sub ClassesKeepTheirFirstFourCharactersAndThePickedOneIsDeleted()
        Site.Query("INSERT INTO PBJ (班级) VALUES ('(1)')")
        Dim user As Browser = LoggedIn("PBJ.aspx")
        ' The padding goes and only four characters are kept: " (12)班 " becomes "(12)班" and then
        ' "(12)". The box then shows the stored form.
        user.Click("Button1", "TextBox1", " (12)班 ")
        Assert.Equal({"(1)", "(12)"}, user.Options("ListBox1"))
        Assert.Equal("(12)", user.Value("TextBox1"))
        ' "(12)x" shortens to the existing "(12)", so it is refused, and the message repeats the
        ' text as typed.
        Assert.Equal("(12)x班号已经存在", user.Click("Button1", "TextBox1", "(12)x").Text("Label4"))
        user.PostBack("ListBox1", "", "ListBox1", "(1)").Click("Button2")
        Assert.Equal({"(12)"}, user.Options("ListBox1"))
        Assert.Equal("(12)", Site.Scalar("SELECT group_concat(班级) FROM PBJ"))
    End Sub

    <Fact>
    Public Sub GradesAndClassesRefuseDuplicatesAndEmptyNames()
        Site.Query("INSERT INTO NEJ (年级) VALUES ('初一')")
        Site.Query("INSERT INTO PBJ (班级) VALUES ('(1)')")
        ' The padded " 初一 " matches the stored 初一, so names are trimmed before the duplicate
        ' check.
        Dim user As Browser = LoggedIn("NEJ.aspx").Click("Button1", "TextBox1", " 初一 ")
        Assert.Equal("初一年级已经存在", user.Text("Label4"))
        ' A name that is blank after trimming adds no row and shows no message that is checked
        ' here.
        user.Click("Button1", "TextBox1", "  ")
        Assert.Equal(1L, Site.Scalar("SELECT COUNT(*) FROM NEJ"))
        ' With every insert aborted, the page reports that the add failed, naming the grade.
        Site.Query("CREATE TRIGGER refuse BEFORE INSERT ON NEJ BEGIN SELECT RAISE(ABORT, 'refused'); END")
        Assert.Equal("初二年级添加失败", user.Click("Button1", "TextBox1", "初二").Text("Label4"))
        user.Get("PBJ.aspx").Click("Button1", "TextBox1", "(1)")
        Assert.Equal("(1)班号已经存在", user.Text("Label4"))
        user.Click("Button1", "TextBox1", "")
        Assert.Equal(1L, Site.Scalar("SELECT COUNT(*) FROM PBJ"))
    End Sub

    Private Function Columns(ByVal table As String) As List(Of String)
        Dim names As New List(Of String)
        ' LIMIT 0 returns no rows, but the DataTable still receives the column schema, which is
        ' all that is read here.
        For Each column As DataColumn In Site.Query("SELECT * FROM " & table & " LIMIT 0").Columns
            names.Add(column.ColumnName)
        Next
        Return names
    End Function

    <Fact>
    Public Sub SubjectIsAddedWithItsScoreColumnsAndDeleted()
        Dim user As Browser = LoggedIn("WEBKIM.aspx").Click("Button1", "TextBox1", "信息技术")
        ' The success message repeats the typed name, but the list and the tables get 信息. That
        ' shortened name is why 信息科学 is then refused as existing.
        Assert.Equal("信息技术科目已经创建!", user.Text("Label4"))
        Assert.Equal("信息科学科目已经存在", user.Click("Button1", "TextBox1", "信息科学").Text("Label4"))
        user.Click("Button1", "TextBox1", "书法")
        ' After the reset the list holds 15 subjects (the KIM count checked in the next test), so
        ' the two added ones sit at indexes 15 and 16.
        Assert.Equal({"信息", "书法"}, user.Options("ListBox1").GetRange(15, 2))
        Assert.Equal(1L, Site.Scalar("SELECT COUNT(*) FROM KIM WHERE 科目 = '信息'"))
        Assert.Contains("信息", Columns("QS"))
        Assert.Contains("信息", Columns("LJS_QS"))
        ' Adding a subject adds one column named after it to QS and LJS_QS, and three to LYZJW:
        ' the name, name+合 and name+优.
        For Each name As String In {"信息", "信息合", "信息优"}
            Assert.Contains(name, Columns("LYZJW"))
        Next
        user.PostBack("ListBox1", "", "ListBox1", "信息").Click("Button2")
        Assert.Equal("信息科目已经删除!", user.Text("Label4"))
        Assert.DoesNotContain("信息", user.Options("ListBox1"))
        ' Among the rows added after the 15 from the reset, only 书法 is left.
        Assert.Equal("书法", Site.Scalar("SELECT group_concat(科目) FROM KIM WHERE rowid > 15"))
        Assert.DoesNotContain("信息", Columns("QS"))
        Assert.DoesNotContain("信息", Columns("LJS_QS"))
        For Each name As String In {"信息", "信息合", "信息优"}
            Assert.DoesNotContain(name, Columns("LYZJW"))
        Next
    End Sub

    <Fact>
    Public Sub SystemAndDuplicateSubjectsAreRefused()
        Dim user As Browser = LoggedIn("WEBKIM.aspx").PostBack("ListBox1", "", "ListBox1", "语文")
        Assert.Equal("语文", user.Value("TextBox1"))
        user.Click("Button2")
        ' 语文 belongs to the reset's subjects and is refused for deletion; its KIM row and its QS
        ' column both stay.
        Assert.Equal("语文系统设置科目字段不能删除!", user.Text("Label4"))
        Assert.Equal(1L, Site.Scalar("SELECT COUNT(*) FROM KIM WHERE 科目 = '语文'"))
        Assert.Contains("语文", Columns("QS"))
        user.Click("Button1", "TextBox1", "数学")
        Assert.Equal("数学科目已经存在", user.Text("Label4"))
        Assert.Equal(15L, Site.Scalar("SELECT COUNT(*) FROM KIM"))
        ' With 书法 already a column of LJS_QS, the page's own column add fails, and only the start
        ' of its message is checked.
        Site.Query("ALTER TABLE LJS_QS ADD 书法 float")
        Assert.StartsWith("书法科目创建失败", user.Click("Button1", "TextBox1", "书法").Text("Label4"))
    End Sub

    <Fact>
    Public Sub UsersAreListedPickedAddedEditedAndDeleted()
        ' The row is written straight into the table, so the page reads a row it did not store
        ' itself.
        Site.Query("INSERT INTO JWGL_LOG (用户名, 密码, 使用权限) VALUES ('张老师', 'abc', 0)")
        Dim user As Browser = LoggedIn("myJWGL_LOG.aspx")
        ' Passwords are neither shown nor kept: JWGL_LOG holds their hashes, which the login checks.
        Assert.Equal({"", "用户名", "使用权限"}, user.Grid("DataGrid1")(0))
        ' Row 0 is the header and row 1 the operator from the reset. A 使用权限 of 0 shows as False,
        ' and the first cell is the select link's text.
        Assert.Equal({"选择", "张老师", "False"}, user.Grid("DataGrid1")(2))
        user.PostBack(RowTarget(user, 1), "")
        ' TextBox2 comes up empty even though the row holds a password.
        Assert.Equal({"张老师", "", "F"}, {user.Value("TextBox1"), user.Value("TextBox2"), user.Value("RadioButtonList1")})
        user.Click("EDIT_PI").Click("SAVE_PI", "TextBox2", "xyz", "RadioButtonList1", "T")
        Assert.Equal(True, Site.Scalar("SELECT 使用权限 FROM JWGL_LOG WHERE 用户名 = '张老师'"))
        Assert.DoesNotContain("xyz", Site.Scalar("SELECT 密码 FROM JWGL_LOG WHERE 用户名 = '张老师'").ToString())
        ' No password is posted this time. The login below still accepts xyz, so saving with an
        ' empty password keeps the stored one.
        user.Click("EDIT_PI").Click("SAVE_PI", "RadioButtonList1", "F")
        ' Browser does not follow redirects, so a good login shows up as a Location pointing at
        ' the main menu.
        Assert.Equal("/MYMAIN.aspx", New Browser(Site).Get("TestLogin.aspx?user=张老师&pwd=xyz").Location)
        user.Click("ADD_PI").Click("SAVE_PI", "TextBox1", "李老师", "TextBox2", "123", "RadioButtonList1", "F")
        Assert.Equal({"选择", "李老师", "False"}, user.Grid("DataGrid1")(3))
        Assert.Equal("/MYMAIN.aspx", New Browser(Site).Get("TestLogin.aspx?user=李老师&pwd=123").Location)
        ' With the last row deleted, the first one is shown.
        user.PostBack(RowTarget(user, 2), "").Click("DEL_PI")
        ' Three rows means the header plus the two users that remain.
        Assert.Equal(3, user.Grid("DataGrid1").Count)
        Assert.Equal("服务器系统操作员", user.Value("TextBox1"))
        Assert.Equal("服务器系统操作员,张老师", Site.Scalar("SELECT group_concat(用户名) FROM JWGL_LOG"))
    End Sub

    <Fact>
    Public Sub UsersRefuseDuplicatesAndTheOperatorAndClearResetsTheButtons()
        Dim user As Browser = LoggedIn("myJWGL_LOG.aspx")
        Assert.Equal("", user.Value("TextBox2"))
        user.PostBack(RowTarget(user, 0), "").Click("DEL_PI")
        Assert.Contains("服务器系统操作员用户不能删除", user.Html)
        Dim kept As Object = Site.Scalar("SELECT 密码 FROM JWGL_LOG")
        ' Saving an edit with no password leaves the stored value exactly as it was.
        user.Get("myJWGL_LOG.aspx").Click("EDIT_PI").Click("SAVE_PI", "RadioButtonList1", "T")
        Assert.Equal(kept, Site.Scalar("SELECT 密码 FROM JWGL_LOG"))
        user.Click("ADD_PI")
        ' "[^>]*disabled" only matches inside the same tag, after its name attribute.
        Assert.Matches("name=""ADD_PI""[^>]*disabled", user.Html)
        user.Click("SAVE_PI", "TextBox1", "服务器系统操作员", "TextBox2", "1")
        Assert.Equal("服务器系统操作员用户已经存在", user.Text("Label1"))
        ' The refused duplicate adds no row, so the operator is still the only user.
        Assert.Equal(1L, Site.Scalar("SELECT COUNT(*) FROM JWGL_LOG"))
        user.Click("CLEA_PI")
        Assert.DoesNotMatch("name=""(ADD_PI|EDIT_PI|DEL_PI)""[^>]*disabled", user.Html)
        Assert.Matches("name=""SAVE_PI""[^>]*disabled", user.Html)
        Assert.Matches("name=""CLEA_PI""[^>]*disabled", user.Html)
        Site.Query("DELETE FROM JWGL_LOG")
        ' With the table empty, the grid still renders its header row, and Single fails unless
        ' that is the only row.
        Assert.Equal({"", "用户名", "使用权限"}, user.Get("myJWGL_LOG.aspx").Grid("DataGrid1").Single())
    End Sub

    <Fact>
    Public Sub ServerSettingsAndVfpPathAreReadAndSaved()
        ' sqlserver.txt holds the connection settings; the Finally restores them so later tests
        ' still reach the database. Its Database line, App_Data/jwgl.db, is a relative name that
        ' OleDbConnection.OpenDatabase joins to the site folder.
        Dim settings As String = Path.Combine(Site.Folder, "sqlserver.txt"), kept As String = File.ReadAllText(settings)
        Try
            ' SERVEREDIT.ASPX is opened without a login, and Button3 loads the stored settings
            ' into the boxes.
            Dim user As Browser = New Browser(Site).Get("SERVEREDIT.ASPX").Click("Button3")
            Assert.Equal({"localhost", "App_Data/jwgl.db", "sa", "", "1433"}, {user.Value("TextBox7"), user.Value("TextBox3"), user.Value("TextBox4"), user.Value("TextBox5"), user.Value("TextBox6")})
            user.Click("Button1", "TextBox7", " ", "TextBox3", "x.db")
            ' A server name that is only a space is refused, and the file stays as it was.
            Assert.Contains("请输入SQL服务器名称", user.Html)
            Assert.Equal(kept, File.ReadAllText(settings))
            user.Click("Button1", "TextBox7", " db1 ", "TextBox3", "x.db", "TextBox6", "1434")
            Assert.Contains("SQL服务器设置已存盘", user.Html)
            ' The saved file has one value per line: server, database, user, password, port. The
            ' server name " db1 " is stored trimmed.
            Assert.Equal({"db1", "x.db", "sa", "", "1434"}, File.ReadAllLines(settings))
        Finally
            File.WriteAllText(settings, kept)
        End Try
        Dim vfp As Browser = LoggedIn("VFPDATAPATH.aspx").Click("Button1", "TextBox1", " /data/vfp/ ")
        Assert.Contains("VFP教务管理数据库路径已存盘", vfp.Html)
        Assert.Equal({"/data/vfp/"}, File.ReadAllLines(Path.Combine(Site.Folder, "VFPserver.txt")))
        ' A new session reads the saved path back with Button2, so the value comes from
        ' VFPserver.txt and not from the session.
        Assert.Equal("/data/vfp/", LoggedIn("VFPDATAPATH.aspx").Click("Button2").Value("TextBox1"))
    End Sub

    <Fact>
    Public Sub EachNewSessionIsCountedAndNumbered()
        Dim first As Browser = New Browser(Site).Get("TestLogin.aspx?list=1")
        Dim second As Browser = New Browser(Site).Get("TestLogin.aspx?list=1")
        Dim before As Integer = CInt(first.Text("online"))
        ' The second new session raises the online count by one. This holds only because no other
        ' session starts in between, which the serial collection ensures.
        Assert.Equal(before + 1, CInt(second.Text("online")))
        Assert.Equal(before, CInt(first.Text("number")))
        Assert.Equal(before + 1, CInt(second.Text("number")))
        ' A repeat visit keeps the session's number, so a session is counted once, when it begins.
        Assert.Equal(before, CInt(first.Get("TestLogin.aspx?list=1").Text("number")))
    End Sub
End Class
