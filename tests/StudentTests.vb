''' <summary>
''' Drives the running site through Browser to check the student lookup, the pupil and graduate
''' record pages, the access refusals and the class roster pages. Each test seeds its own rows,
''' using Pupil, Classes or raw INSERTs through Site.Query, and then walks the pages. Lookup goes
''' through TestLogin.aspx with the button, kind, name and number in the query string. Roster loads
''' myhulist.aspx, clicks a button, expects a 302, follows it and posts LinkButton1 to read the
''' first page of the grid. Column turns one grid column into a space-joined string, and most
''' assertions compare against that.
''' </summary>
<Collection("site")>
Public Class StudentTests
    Private ReadOnly Site As Site

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from an empty database.
    ''' </summary>
    Public Sub New(ByVal site As Site)
        Me.Site = site
        site.ResetDatabase()
    End Sub

    ''' <summary>
    ''' Sex is fixed to '男'. An empty status is what the tests use for an ordinary pupil, while 入
    ''' and 复 are still found as current and 退, 休 and 出 are not.
    ''' </summary>
    Private Sub Pupil(ByVal no As String, ByVal name As String, ByVal klass As String, Optional ByVal status As String = "", Optional ByVal changed As String = "")
        Site.Query("INSERT INTO HU (学号, 姓名, 性别, 班别, 学籍变动, 变动时间) VALUES (?, ?, '男', ?, ?, ?)", no, name, klass, status, changed)
    End Sub

    ''' <summary>INDEX.ASPX's student lookup (Button4 or Button5) through TestLogin.aspx.</summary>
    Private Function Lookup(ByVal visitor As Browser, ByVal name As String, ByVal no As String, Optional ByVal kind As String = "在校生", Optional ByVal button As String = "Button4") As Browser
        ' Name and kind are escaped because they carry Chinese text and quotes such as O'Neil. The
        ' number is passed as is, and the tests use digits only.
        Return visitor.Get("TestLogin.aspx?button=" & button & "&kind=" & Uri.EscapeDataString(kind) & "&name=" & Uri.EscapeDataString(name) & "&no=" & no)
    End Function

    Private Function Column(ByVal rows As List(Of String()), ByVal index As Integer) As String
        Dim cells As New List(Of String)
        ' Row 0 is the header and is skipped. For header, {…,"张三"}, {…,"李四"} and index 1, the
        ' result is "张三 李四"; a header with no body rows gives "".
        For Each row As String() In rows.GetRange(1, rows.Count - 1)
            cells.Add(row(index))
        Next
        Return String.Join(" ", cells)
    End Function

    <Fact>
    Public Sub LookupFindsAPupilOrAGraduate()
        Pupil("2024030101", "张三", "初三(1)")
        Site.Query("INSERT INTO LJS (学号, 姓名, 学籍变动) VALUES ('2020030101', '周九', '')")
        Dim visitor As New Browser(Site)
        ' A pupil found by the lookup is sent to LISTDATAHU2.ASPX, and a graduate looked up as 毕业生
        ' is sent to LISTDATALJSNEW3.ASPX.
        Assert.Equal("/LISTDATAHU2.ASPX", Lookup(visitor, "张三", "2024030101").Location)
        Assert.Equal("/LISTDATALJSNEW3.ASPX", Lookup(visitor, "周九", "2020030101", "毕业生").Location)
    End Sub

    <Fact>
    Public Sub LookupRefusesWrongOrGoneStudentsAndClears()
        Pupil("2024030101", "张三", "初三(1)")
        Pupil("2024030102", "李四", "初三(1)", "入")
        Pupil("2024030103", "王五", "初三(1)", "复")
        Pupil("2024030104", "赵六", "初三(1)", "退", "2024.10.01")
        ' An apostrophe in a name must not stop the match.
        Pupil("2024030105", "O'Neil", "初三(1)")
        Site.Query("INSERT INTO LJS (学号, 姓名, 学籍变动) VALUES ('2020030101', '周九', '')")
        Dim visitor As New Browser(Site)
        For Each found As String() In {New String() {"李四", "2024030102"}, New String() {"王五", "2024030103"}, New String() {"O'Neil", "2024030105"}}
            Assert.Equal("/LISTDATAHU2.ASPX", Lookup(visitor, found(0), found(1)).Location)
        Next
        ' Cases: number and name from different pupils, a 退 pupil, a graduate sought as a pupil, a
        ' pupil sought as a graduate, and a name carrying a quoted OR clause. Each must give a 200
        ' page with 学生不存在.
        For Each missing As String() In {New String() {"张三", "2024030102", "在校生"}, New String() {"李四", "2024030101", "在校生"}, New String() {"赵六", "2024030104", "在校生"},
                                         New String() {"周九", "2020030101", "在校生"}, New String() {"张三", "2024030101", "毕业生"}, New String() {"x' OR 'a'='a", "2024030101", "在校生"}}
            Lookup(visitor, missing(0), missing(1), missing(2))
            Assert.Equal(200, visitor.Status)
            Assert.Contains("学生不存在", visitor.Html)
        Next
        ' Button5 must clear both boxes, which TestLogin echoes as the name and no spans, and must
        ' show no message.
        Lookup(visitor, "张三", "2024030101", , "Button5")
        Assert.Equal("", visitor.Text("name"))
        Assert.Equal("", visitor.Text("no"))
        Assert.DoesNotContain("学生不存在", visitor.Html)
    End Sub

    <Fact>
    Public Sub PupilRecordShowsItsOwnGrids()
        ' Fills every HU column that the record page shows, so each can be checked against its
        ' control.
        Site.Query("INSERT INTO HU (学号, 统编号, 姓名, 性别, 出生, 年龄, 民族, 籍贯, 政治面貌, 班别, 入学时间, 入学方式, 户口所在地, 家长姓名, 家长职业, 家庭地址, 家庭详址, 电话, 学籍变动, 变动时间, 变动原因, 变动去向) " &
                   "VALUES ('2024030101', 'T001', '张三', '女', '2009.05.01', 15, '汉', '广东', '团员', '初三(1)', '2022.09', '择校', '农村', '张父', '教师', '广州', '天河路1号', '123456', '复', '2023.03', '病休', '本校')")
        Pupil("2024030102", "李四", "初三(1)")
        ' Both pupils get a row in QS, JLSF and HU_PI, so each grid must keep to the looked-up
        ' number.
        For Each no As String In {"2024030101", "2024030102"}
            Dim name As String = If(no = "2024030101", "张三", "李四")
            Site.Query("INSERT INTO QS (学号, 姓名, 学年度, 学期, 语文) VALUES (?, ?, '2024--2025', '第一学期', ?)", no, name, If(no = "2024030101", 88, 77))
            Site.Query("INSERT INTO JLSF (学号, 姓名, 学年度, 学期, 记录, 奖罚) VALUES (?, ?, '2024--2025', '第一学期', ?, 1)", no, name, name & "三好学生")
            Site.Query("INSERT INTO HU_PI (学号, 姓名, 学年度, 学期, 班任评语) VALUES (?, ?, '2024--2025', '第一学期', ?)", no, name, name & "评语")
        Next
        ' An earlier year's score for 张三 makes the score grid show two rows, older year first: "66
        ' 88".
        Site.Query("INSERT INTO QS (学号, 姓名, 学年度, 学期, 语文) VALUES ('2024030101', '张三', '2023--2024', '第二学期', 66)")
        Dim visitor As New Browser(Site)
        Lookup(visitor, "张三", "2024030101").Follow()
        Assert.Equal("张三   学籍查询数据表", visitor.Text("Label1"))
        ' Pairs of control id and expected value, read two at a time. The age appears as " 15"
        ' with a leading space.
        Dim expected() As String = {"HUTEXT1", "2024030101", "HUTEXT2", "T001", "HUTEXT3", "张三", "HUTEXT4", "2009.05.01", "HUTEXT5", " 15", "HUTEXT6", "广东", "HUTEXT7", "2022.09",
            "HUTEXT8", "张父", "HUTEXT9", "广州", "HUTEXT10", "123456", "HUTEXT11", "天河路1号", "HUTEXT12", "2023.03", "HUTEXT13", "本校", "HUTEXT14", "团员", "hutext15", "初三(1)",
            "HUTEXT16", "汉", "HUList1", "择校", "HUList2", "农村", "HUList3", "教师", "HUList4", "复", "HUList5", "病休", "hubList1", "女"}
        For i As Integer = 0 To expected.Length - 1 Step 2
            Assert.Equal(expected(i + 1), visitor.Value(expected(i)))
        Next
        ' No grid is rendered until one of the LinkButtons is posted.
        Assert.DoesNotContain("id=""DataGrid1""", visitor.Html)
        visitor.PostBack("LinkButton5", "")
        Assert.Equal("张三学生历年考试成绩表", visitor.Text("Label28"))
        Dim grid As List(Of String()) = visitor.Grid("DataGrid1")
        ' Column 4 holds the school years. The 语文 column is found by its header text rather than
        ' by position.
        Assert.Equal("2023--2024 2024--2025", Column(grid, 4))
        Assert.Equal("66 88", Column(grid, Array.IndexOf(grid(0), "语文")))
        visitor.PostBack("LinkButton6", "")
        Assert.Equal("张三学生历年获奖处分情况表", visitor.Text("Label28"))
        ' Only 张三's record appears, not 李四's.
        Assert.Equal("张三三好学生", Column(visitor.Grid("DataGrid1"), 6))
        visitor.PostBack("LinkButton7", "")
        Assert.Equal("张三评语", Column(visitor.Grid("DataGrid1"), 6))
        visitor.PostBack("LinkButton1", "")
        Assert.Equal("/INDEX.ASPX", visitor.Location)
    End Sub

    <Fact>
    Public Sub GraduateRecordShowsItsOwnGrids()
        ' The graduate lives in LJS with scores in LJS_QS. The QS row under the same number, score
        ' 10, must not appear, since the expected score column is just "90".
        Site.Query("INSERT INTO LJS (学号, 姓名, 性别, 班别, 学籍变动, 入学方式, 毕业类别, 届别, 毕业去向, 去向地方) VALUES ('2020030101', '周九', '男', '初三(1)', '', '统招', '毕业', '2021届', '升学', '一中')")
        Site.Query("INSERT INTO LJS_QS (学号, 姓名, 学年度, 学期, 语文) VALUES ('2020030101', '周九', '2020--2021', '第二学期', 90)")
        Site.Query("INSERT INTO QS (学号, 姓名, 学年度, 学期, 语文) VALUES ('2020030101', '周九', '2024--2025', '第一学期', 10)")
        Site.Query("INSERT INTO JLSF (学号, 姓名, 学年度, 学期, 记录, 奖罚) VALUES ('2020030101', '周九', '2020--2021', '第一学期', '优秀干部', 1)")
        Site.Query("INSERT INTO HU_PI (学号, 姓名, 学年度, 学期, 班任评语) VALUES ('2020030101', '周九', '2020--2021', '第一学期', '勤奋')")
        ' An HU_PI row under another number that must stay out of the comment grid.
        Site.Query("INSERT INTO HU_PI (学号, 姓名, 学年度, 学期, 班任评语) VALUES ('2020030102', '吴十', '2020--2021', '第一学期', '活泼')")
        Dim visitor As New Browser(Site)
        Lookup(visitor, "周九", "2020030101", "毕业生").Follow()
        Assert.Equal("周九毕业生学籍查询表", visitor.Text("Label1"))
        ' The graduate page reuses the pupil page's control ids, adding Textbox1 and Textbox2 for
        ' 毕业类别 and 届别, while HUTEXT12 and HUTEXT13 carry 毕业去向 and 去向地方.
        Dim expected() As String = {"HUTEXT1", "2020030101", "HUTEXT3", "周九", "hutext15", "初三(1)", "HUList1", "统招", "hubList1", "男",
            "Textbox1", "毕业", "Textbox2", "2021届", "HUTEXT12", "升学", "HUTEXT13", "一中"}
        For i As Integer = 0 To expected.Length - 1 Step 2
            Assert.Equal(expected(i + 1), visitor.Value(expected(i)))
        Next
        Dim grid As List(Of String()) = visitor.PostBack("LinkButton5", "").Grid("DataGrid1")
        Assert.Equal("90", Column(grid, Array.IndexOf(grid(0), "语文")))
        Assert.Equal("优秀干部", Column(visitor.PostBack("LinkButton6", "").Grid("DataGrid1"), 6))
        Assert.Equal("勤奋", Column(visitor.PostBack("LinkButton7", "").Grid("DataGrid1"), 6))
        visitor.PostBack("LinkButton1", "")
        Assert.Equal("/INDEX.ASPX", visitor.Location)
    End Sub

    <Fact>
    Public Sub PagesRefuseVisitorsWithoutLookupOrLogin()
        Dim visitor As New Browser(Site)
        ' With no lookup and no TestLogin visit in this session, each page must open with the
        ' refusal text.
        For Each page As String In {"LISTDATAHU2.ASPX", "LISTDATALJSNEW3.ASPX", "myhulist.aspx", "LISTDATAHUNEW.ASPX", "listdatahu1.aspx"}
            Assert.StartsWith("对不起,你可能是非法用户", visitor.Get(page).Html)
        Next
    End Sub

    ''' <summary>
    ''' Two grades and three class choices. Besides the current pupils, five left, paused or moved
    ''' out with dates spread over the 2023--2024 and 2024--2025 school years. 杨十's 2023.07.01 falls
    ''' before 2023--2024 and so must never be listed for that year.
    ''' </summary>
    Private Sub Classes()
        Site.Query("INSERT INTO NEJ (年级) VALUES ('初二'), ('初三')")
        Site.Query("INSERT INTO PBJ (班级) VALUES ('(1)'), ('(2)'), ('全级')")
        Pupil("2024030101", "张三", "初三(1)")
        Pupil("2024030102", "李四", "初三(1)", "入")
        Pupil("2024030201", "王五", "初三(2)", "复")
        Pupil("2024020101", "陈一", "初二(1)")
        Pupil("2024030103", "赵六", "初三(1)", "退", "2023.10.01")
        Pupil("2024030104", "钱七", "初三(1)", "休", "2024.03.01")
        Pupil("2024030105", "孙八", "初三(2)", "出", "2024.06.30")
        Pupil("2024030106", "刘九", "初三(1)", "退", "2024.09.01")
        Pupil("2024030107", "杨十", "初三(1)", "出", "2023.07.01")
    End Sub

    ''' <summary>Lists the roster that the query page prepared: the list page's first page.</summary>
    Private Function Roster(ByVal visitor As Browser, ByVal button As String, ByVal ParamArray changes() As String) As List(Of String())
        ' The name and value pairs change form fields before the click. The click must answer 302,
        ' and LinkButton1 is then posted on the list page to show its first page.
        visitor.Get("myhulist.aspx").Click(button, changes)
        Assert.Equal(302, visitor.Status)
        Return visitor.Follow().PostBack("LinkButton1", "").Grid("DataGrid1")
    End Function

    <Fact>
    Public Sub RosterListsAClassInTheChosenColumns()
        Classes()
        Dim visitor As New Browser(Site)
        ' With no query string, TestLogin logs in as its default operator, which opens
        ' myhulist.aspx.
        visitor.Get("TestLogin.aspx")
        visitor.Get("myhulist.aspx")
        Assert.Equal({"初二", "初三"}, visitor.Options("DropDownList1"))
        Assert.Equal({"(1)", "(2)", "全级"}, visitor.Options("DropDownList2"))
        Assert.Contains("2023--2024", visitor.Options("DropDownList3"))
        Assert.Equal("初三", visitor.Value("DropDownList1"))
        ' Ticking CheckBoxList1$9 (班别) adds a 班别 column. Only 张三 and 李四 remain, because 入 counts
        ' as current and 退, 休 and 出 do not.
        Dim grid As List(Of String()) = Roster(visitor, "Button1", "CheckBoxList1$9", "班别")
        Assert.Equal("LISTDATAHUNEW.ASPX", visitor.Page)
        Assert.EndsWith("初三(1)学生学籍表", visitor.Text("Label1"))
        Assert.Equal({"学号", "姓名", "班别"}, grid(0))
        Assert.Equal("张三 李四", Column(grid, 1))
        ' Posting CheckBoxList1$2 as Nothing, with $9 no longer set, leaves the header as 学号
        ' alone. 全级 covers both 初三 classes.
        grid = Roster(visitor, "Button1", "DropDownList2", "全级", "CheckBoxList1$2", Nothing)
        Assert.EndsWith("初三全级学生学籍表", visitor.Text("Label1"))
        Assert.Equal({"学号"}, grid(0))
        Assert.Equal("2024030101 2024030102 2024030201", Column(grid, 0))
        ' Button3 leads to listdatahu1.aspx instead of LISTDATAHUNEW.ASPX.
        grid = Roster(visitor, "Button3", "DropDownList1", "初二", "DropDownList2", "(1)")
        Assert.Equal("listdatahu1.aspx", visitor.Page)
        Assert.EndsWith("初二(1)学生学籍表", visitor.Text("Label1"))
        Assert.Equal("陈一", Column(grid, 1))
    End Sub

    <Fact>
    Public Sub RosterListsWhoLeftPausedOrMovedInTheYear()
        Classes()
        Dim visitor As New Browser(Site)
        visitor.Get("TestLogin.aspx")
        ' Triples of radio value, expected name and label word. For 2023--2024, value 2 finds only
        ' 赵六 (退 2023.10.01), 3 finds 钱七, and 4 finds 孙八 but not 杨十.
        Dim expected() As String = {"2", "赵六", "退学生", "3", "钱七", "休学生", "4", "孙八", "转学生"}
        For i As Integer = 0 To expected.Length - 1 Step 3
            Dim grid As List(Of String()) = Roster(visitor, "Button1", "RadioButtonList1", expected(i), "DropDownList3", "2023--2024")
            Assert.Equal(expected(i + 1), Column(grid, 1))
            Assert.EndsWith(" 2023-- 2024学年度全校" & expected(i + 2) & "学籍表", visitor.Text("Label1"))
        Next
        ' In 2024--2025, value 2 finds 刘九, whose 退 date is 2024.09.01.
        Assert.Equal("刘九", Column(Roster(visitor, "Button3", "RadioButtonList1", "2", "DropDownList3", "2024--2025"), 1))
    End Sub

    <Fact>
    Public Sub RosterPagesByThePageSize()
        Classes()
        Dim visitor As New Browser(Site)
        visitor.Get("TestLogin.aspx")
        visitor.Get("myhulist.aspx").Click("Button1", "DropDownList2", "全级").Follow()
        ' The list opens with a page size of 5.
        Assert.Equal("5", visitor.Value("TextBox1"))
        ' Posting TextBox1=2 splits the three pupils over two pages. LinkButton3 moves from page 1
        ' to 2 and stays on 2 when posted there again. LinkButton2 goes back to 1, and LinkButton4
        ' jumps to 2.
        Dim pages() As String = {"LinkButton1", "张三 李四", "第 1页 / 共 2页(共有  3  人)", "LinkButton3", "王五", "第 2页 / 共 2页(共有  3  人)",
            "LinkButton3", "王五", "第 2页 / 共 2页(共有  3  人)", "LinkButton2", "张三 李四", "第 1页 / 共 2页(共有  3  人)",
            "LinkButton4", "王五", "第 2页 / 共 2页(共有  3  人)"}
        For i As Integer = 0 To pages.Length - 1 Step 3
            visitor.PostBack(pages(i), "", "TextBox1", "2", "TextBox2", "3")
            Assert.Equal(pages(i + 1), Column(visitor.Grid("DataGrid1"), 1))
            Assert.Equal(pages(i + 2), visitor.Text("Label3"))
        Next
        ' The TextBox2 value of 3 posted with each page shows up as the grid's cellspacing.
        Assert.Contains("cellspacing=""3""", visitor.Html)
    End Sub
End Class
