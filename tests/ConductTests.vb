''' <summary>
''' The conduct pages: the menu (MYDEYEPY.aspx), comments and marks (MYDEYEPY1.aspx), rewards and
''' punishments (MYDEYEPY2.aspx). The class 初三(1) has pupils with 学籍变动 empty, 入, 复 and 退.
''' </summary>
<Collection("site")>
Public Class ConductTests
    ''' <summary>
    ''' The fixture shared through the "site" collection. The constructor resets its database, so no
    ''' test sees rows that another test wrote.
    ''' </summary>
    Private ReadOnly Site As Site
    ''' <summary>
    ''' The text that ListBox2 shows for 张三: the 学号, two spaces, then the name. Tests post it back
    ''' as the chosen item.
    ''' </summary>
    Private Const Zhang As String = "2004010201  张三"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this reset and seeding runs before every test
    ''' in the class.
    ''' </summary>
    Public Sub New(ByVal site As Site)
        Me.Site = site
        ' The reset comes first so that the inserts below start from empty tables and the five 学号
        ' values never collide with earlier rows.
        site.ResetDatabase()
        site.Query("INSERT INTO NEJ (年级) VALUES ('初二'), ('初三')")
        site.Query("INSERT INTO PBJ (班级) VALUES ('(1)'), ('(2)')")
        ' The four 初三(1) pupils differ only in 学籍变动. The pupil lists in the tests hold 张三, 李四 and
        ' 王五, but not 赵六 (退) and not 钱七 of 初三(2). The five values fill the ? marks in order.
        site.Query("INSERT INTO HU (学号, 姓名, 班别, 学籍变动) VALUES (?, '张三', '初三(1)', ''), (?, '李四', '初三(1)', '入'), (?, '王五', '初三(1)', '复'), (?, '赵六', '初三(1)', '退'), (?, '钱七', '初三(2)', '')",
                   "2004010201", "2004010202", "2004010203", "2004010204", "2004010205")
    End Sub

    ''' <summary>Logs in, chooses 初三(1) with this year and term on the menu and opens the form of this button.</summary>
    Private Function Open(ByVal button As String, ByVal year As String, ByVal term As String) As Browser
        ' Each call makes a new Browser, so every form opened here starts its own session after
        ' the test login.
        Dim visitor As New Browser(Site)
        visitor.Get("TestLogin.aspx")
        visitor.Get("MYDEYEPY.aspx")
        ' The click posts the button with all four menu choices at once, and Follow takes the
        ' redirect. The returned browser therefore sits on MYDEYEPY1.aspx for BUTTON1 or on
        ' MYDEYEPY2.aspx for Button2.
        Return visitor.Click(button, "DropDownList3", year, "DropDownList1", "初三", "DropDownList2", "(1)", "DropDownList4", term).Follow()
    End Function

    ''' <summary>The record buttons that the page offers (not disabled).</summary>
    Private Shared Function Actions(ByVal page As Browser) As String
        Dim names As New List(Of String)
        ' Buttons are checked in this fixed order, so results read like "EDIT_PI DEL_PI" and tests
        ' compare them as whole strings.
        For Each name As String In {"ADD_PI", "EDIT_PI", "SAVE_PI", "CLEA_PI", "DEL_PI"}
            ' [^>]* keeps the search inside the button's own tag. A name whose tag has no disabled
            ' attribute, or a name absent from the page, is counted as offered.
            If Not Text.RegularExpressions.Regex.IsMatch(page.Html, "name=""" & name & """[^>]*disabled") Then names.Add(name)
        Next
        ' When all five are disabled, the result is the empty string.
        Return String.Join(" ", names)
    End Function

    ''' <summary>Clicks the select link of the grid's data row n (1 is the first).</summary>
    Private Shared Function PickRow(ByVal page As Browser, ByVal n As Integer) As Browser
        ' Select links appear HTML-encoded (&#39;) in the page. The group captures the
        ' DataGrid1$... event target of each link, in page order.
        Dim links As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(page.Html, "__doPostBack\(&#39;(DataGrid1\$[^&]+)&#39;")
        ' n counts from 1, so the first data row is links(0). An n beyond the number of links
        ' found throws.
        Return page.PostBack(links(n - 1).Groups(1).Value, "")
    End Function

    <Fact>
    Public Sub MenuListsYearsGradesAndClassesAndOpensBothForms()
        Dim visitor As New Browser(Site)
        visitor.Get("TestLogin.aspx")
        visitor.Get("MYDEYEPY.aspx")
        Dim years As List(Of String) = visitor.Options("DropDownList3")
        ' From March to July the school year counts as starting in the previous calendar year. In
        ' May 2025 first is 2024, giving "2024--2025"; in October 2025 first is 2025.
        Dim first As Integer = If(Now.Month > 2 And Now.Month < 8, Now.Year - 1, Now.Year)
        Assert.Equal(first & "--" & (first + 1), years(0))
        Assert.Equal("1960--1961", years(years.Count - 1))
        ' There is one entry per year from first down to 1960, so first = 2025 gives 66 entries.
        Assert.Equal(first - 1960 + 1, years.Count)
        Assert.Equal({"初二", "初三"}, visitor.Options("DropDownList1"))
        Assert.Equal({"(1)", "(2)"}, visitor.Options("DropDownList2"))
        Assert.Equal({"第一学期", "第二学期"}, visitor.Options("DropDownList4"))

        ' Location is read before Follow, so the assertion sees the redirect target rather than
        ' the loaded form.
        visitor.Click("BUTTON1", "DropDownList3", "2024--2025", "DropDownList1", "初二", "DropDownList2", "(2)", "DropDownList4", "第二学期")
        Assert.Equal("/MYDEYEPY1.aspx", visitor.Location)
        ' The title joins year, term, grade and class with no separators.
        Assert.Equal("2024--2025第二学期初二(2)学生德育与评语录入表", visitor.Follow().Text("Label3"))
        Assert.Equal("/MYDEYEPY.aspx", visitor.PostBack("LinkButton8", "").Location)

        ' Back on the menu, the year, grade and class chosen last are chosen again.
        visitor.Follow()
        Assert.Equal("2024--2025", visitor.Value("DropDownList3"))
        Assert.Equal("初二", visitor.Value("DropDownList1"))
        Assert.Equal("(2)", visitor.Value("DropDownList2"))
        ' Only the term is posted. The other three lists keep the restored choices, which is why
        ' the next title reads 初二(2).
        visitor.Click("Button2", "DropDownList4", "第一学期")
        Assert.Equal("/MYDEYEPY2.aspx", visitor.Location)
        Assert.Equal("2024--2025第一学期初二(2)学生奖励与处分录入表", visitor.Follow().Text("Label3"))
        Assert.Equal("/MYDEYEPY.aspx", visitor.PostBack("LinkButton8", "").Location)
        ' Button3 on the menu leaves for MYMAIN.aspx.
        Assert.Equal("/MYMAIN.aspx", visitor.Follow().Click("Button3").Location)
    End Sub

    <Fact>
    Public Sub CommentIsAddedLoadedEditedClearedAndDeleted()
        ' A BZN row for this class, year and term supplies the teacher name that ADD_PI puts in
        ' TextBox6.
        Site.Query("INSERT INTO BZN (学年度, 班别, 学期, 班主任) VALUES ('2025--2026', '初三(1)', '第一学期', '王老师')")
        Dim page As Browser = Open("BUTTON1", "2025--2026", "第一学期")
        Assert.Equal({Zhang, "2004010202  李四", "2004010203  王五"}, page.Options("ListBox2"))
        ' With no pupil picked, every record button is disabled.
        Assert.Equal("", Actions(page))

        ' The postback names ListBox2 as the event target and posts 张三 as its value, just as
        ' picking the item would.
        page.PostBack("ListBox2", "", "ListBox2", Zhang)
        Assert.Equal("2025--2026第一学期初三(1) 张三 学生德育与评语录入表", page.Text("Label3"))
        Assert.Equal("ADD_PI", Actions(page))
        page.Click("ADD_PI")
        Assert.Equal("王老师", page.Value("TextBox6"))
        Assert.Equal("SAVE_PI CLEA_PI", Actions(page))
        ' TextBox1 to TextBox5 land in 德育量化, 请假, 早退, 旷课 and 迟到, in that order, as the row check
        ' below shows.
        page.Click("SAVE_PI", "TextBox1", "8.5", "TextBox2", "1", "TextBox3", "2", "TextBox4", "3", "TextBox5", "4", "TextBox7", "尊敬师长", "DropDownList1", "良")
        Dim row As DataRow = Site.Query("SELECT * FROM HU_PI").Rows(0)
        Assert.Equal(New Object() {8.5, 1, 2, 3, 4}, {row("德育量化"), row("请假"), row("早退"), row("旷课"), row("迟到")})
        Assert.Equal({"王老师", "尊敬师长", "良", "2025--2026", "第一学期", "初三(1)", "张三", "2004010201"},
                     {row("班主任"), row("班任评语"), row("德育考核"), row("学年度"), row("学期"), row("班别"), row("姓名"), row("学号")})
        ' Once a record exists, the form offers edit and delete instead of add.
        Assert.Equal("EDIT_PI DEL_PI", Actions(page))

        ' Another pupil has no comment yet; picking 张三 again loads the stored one.
        Assert.Equal("", page.PostBack("ListBox2", "", "ListBox2", "2004010202  李四").Value("TextBox7"))
        page.PostBack("ListBox2", "", "ListBox2", Zhang)
        ' These values come back from the stored row, not from the form posted earlier, since
        ' another pupil was shown in between.
        Assert.Equal({"8.5", "1", "4", "尊敬师长", "良"}, {page.Value("TextBox1"), page.Value("TextBox2"), page.Value("TextBox5"), page.Value("TextBox7"), page.Value("DropDownList1")})
        Assert.Equal("EDIT_PI DEL_PI", Actions(page))

        page.Click("EDIT_PI")
        page.Click("SAVE_PI", "TextBox7", "尊敬师长,团结同学", "DropDownList1", "优", "TextBox4", "0")
        ' The count stays at 1, so saving after EDIT_PI updates the row rather than inserting a
        ' second one.
        Assert.Equal(1L, Site.Scalar("SELECT COUNT(*) FROM HU_PI"))
        Assert.Equal({"尊敬师长,团结同学", "优", 0}, Site.Query("SELECT 班任评语, 德育考核, 旷课 FROM HU_PI").Rows(0).ItemArray)

        page.Click("EDIT_PI")
        ' CLEA_PI throws away the typed values. The form shows the stored ones again and the
        ' database is untouched.
        page.Click("CLEA_PI", "TextBox7", "不要存", "DropDownList1", "差")
        Assert.Equal("尊敬师长,团结同学", page.Value("TextBox7"))
        Assert.Equal("优", page.Value("DropDownList1"))
        Assert.Equal("尊敬师长,团结同学", Site.Scalar("SELECT 班任评语 FROM HU_PI"))

        page.Click("DEL_PI")
        ' DEL_PI removes the row and blanks the form, leaving only ADD_PI offered.
        Assert.Equal(0L, Site.Scalar("SELECT COUNT(*) FROM HU_PI"))
        Assert.Equal("", page.Value("TextBox7"))
        Assert.Equal("ADD_PI", Actions(page))

        ' A comment that the database refuses is reported, and the form stays ready to save it.
        Site.Query("CREATE TRIGGER refuse BEFORE INSERT ON HU_PI BEGIN SELECT RAISE(ABORT, 'refused'); END")
        ' The trigger aborts every insert into HU_PI, so this save fails. Click returns the
        ' browser, which lets the two clicks chain.
        page.Click("ADD_PI").Click("SAVE_PI", "TextBox7", "再写")
        Assert.Contains("数据保存失败", page.Html)
        ' After the failure, the form stays in add mode with save and clear enabled.
        Assert.Equal("SAVE_PI CLEA_PI", Actions(page))
    End Sub

    <Fact>
    Public Sub CommentsBelongToTheirYearAndTerm()
        Site.Query("INSERT INTO BZN (学年度, 班别, 学期, 班主任) VALUES ('2025--2026', '初三(1)', '第二学期', '王老师')")
        ' 张三 gets one comment in the other term of this year and one in the year before. His 学号 is
        ' passed once for each ? mark.
        Site.Query("INSERT INTO HU_PI (学年度, 学期, 班别, 姓名, 学号, 班任评语, 德育考核) VALUES ('2025--2026', '第二学期', '初三(1)', '张三', ?, '下学期的评语', '优'), ('2024--2025', '第一学期', '初三(1)', '张三', ?, '去年的评语', '中')", "2004010201", "2004010201")

        ' In the first term of 2025--2026 张三 has no comment, and the class has no teacher in BZN.
        Dim page As Browser = Open("BUTTON1", "2025--2026", "第一学期").PostBack("ListBox2", "", "ListBox2", Zhang)
        Assert.Equal("", page.Value("TextBox7"))
        Assert.Equal("ADD_PI", Actions(page))
        page.Click("ADD_PI")
        ' The only BZN row is for the second term, so the first term has no teacher to fill in.
        Assert.Equal("", page.Value("TextBox6"))
        page.Click("SAVE_PI", "TextBox7", "上学期的评语")
        ' There are now three rows. Ordering by 学年度 then 学期 puts the older year first and 第一学期
        ' before 第二学期, so the new comment sits between the two seeded ones.
        Assert.Equal({"去年的评语", "上学期的评语", "下学期的评语"}, Array.ConvertAll(Site.Query("SELECT 班任评语 FROM HU_PI ORDER BY 学年度, 学期").Select(), Function(r) r(0)))

        ' A new browser with a new term choice loads the stored second-term comment.
        page = Open("BUTTON1", "2025--2026", "第二学期").PostBack("ListBox2", "", "ListBox2", Zhang)
        Assert.Equal("下学期的评语", page.Value("TextBox7"))
        Assert.Equal("EDIT_PI DEL_PI", Actions(page))
        page.Click("DEL_PI")
        ' Deleting removes only the second-term row; the other year's row and the first-term row
        ' stay.
        Assert.Equal({"去年的评语", "上学期的评语"}, Array.ConvertAll(Site.Query("SELECT 班任评语 FROM HU_PI ORDER BY 学年度, 学期").Select(), Function(r) r(0)))
    End Sub

    <Fact>
    Public Sub EachCategoryListsItsPhrasesAndAPhraseIsAppended()
        ' The order of this array matches LinkButton1 to LinkButton7 below.
        Dim types() As String = {"印象", "学习", "友爱", "特长", "班务", "问题", "希望"}
        For Each kind As String In types
            ' Each category gets two phrases, made from its name plus 一。 or 二。.
            Site.Query("INSERT INTO PISF (类型, 词汇) VALUES (?, ?), (?, ?)", kind, kind & "一。", kind, kind & "二。")
        Next
        Dim page As Browser = Open("BUTTON1", "2025--2026", "第一学期")
        For i As Integer = 1 To 7
            ' LinkButton i shows category types(i - 1), since the array counts from 0.
            page.PostBack("LinkButton" & i, "")
            Assert.Equal({types(i - 1) & "一。", types(i - 1) & "二。"}, page.Options("ListBox1"))
            Assert.Equal(types(i - 1) & "  类型参考词汇语句", page.Text("Label2"))
        Next
        ' Button1 appends the picked phrase to the text already in TextBox7, with no separator.
        page.Click("Button1", "TextBox7", "该生", "ListBox1", "希望二。")
        Assert.Equal("该生希望二。", page.Value("TextBox7"))
        page.PostBack("LinkButton2", "")
        ' TextBox7 is not posted here, so the page keeps its current text and 学习一。 goes on the
        ' end.
        page.Click("Button1", "ListBox1", "学习一。")
        Assert.Equal("该生希望二。学习一。", page.Value("TextBox7"))
    End Sub

    <Fact>
    Public Sub RewardIsAddedPickedEditedAndDeleted()
        ' This reward is from the year before and in another class, yet the grid still lists it
        ' for 张三. The grid is therefore not limited to the chosen year or class. A 奖罚 of 1 shows
        ' as True and as radio value T.
        Site.Query("INSERT INTO JLSF (学号, 姓名, 学年度, 学期, 班别, 日期, 记录, 奖罚) VALUES (?, '张三', '2024--2025', '第二学期', '初二(1)', '2025.3.5', '拾金不昧', 1)", "2004010201")
        Dim page As Browser = Open("Button2", "2025--2026", "第一学期")
        Assert.Equal({Zhang, "2004010202  李四", "2004010203  王五"}, page.Options("ListBox2"))
        page.PostBack("ListBox2", "", "ListBox2", Zhang)
        Assert.Equal("2025--2026第一学期初三(1) 张三 学生奖励处分录入表", page.Text("Label3"))
        Dim grid As List(Of String()) = page.Grid("DataGrid1")
        ' Skip(1) drops the first cell of each row, which is the select link column.
        Assert.Equal({"学号", "姓名", "学年度", "学期", "班别", "日期", "记录", "奖罚"}, grid(0).Skip(1))
        Assert.Equal({"2004010201", "张三", "2024--2025", "第二学期", "初二(1)", "2025.3.5", "拾金不昧", "True"}, grid(1).Skip(1))
        ' With a record present, the form shows it before any row is picked.
        Assert.Equal("拾金不昧", page.Value("TextBox7"))
        Assert.Equal("T", page.Value("RadioButtonList1"))

        page.Click("ADD_PI")
        ' Dates are written without zero padding; for example, 5 March 2025 gives "2025.3.5".
        Dim today As String = Now.Year & "." & Now.Month & "." & Now.Day
        Assert.Equal({"2004010201", "第一学期", "初三(1)", "2025--2026", today, "张三"},
                     {page.Value("TextBox1"), page.Value("TextBox2"), page.Value("TextBox3"), page.Value("TextBox4"), page.Value("TextBox5"), page.Value("TextBox6")})
        Assert.Equal("SAVE_PI CLEA_PI", Actions(page))
        page.Click("SAVE_PI", "TextBox7", "上课迟到", "RadioButtonList1", "F")
        ' The values come in JLSF column order, and radio F is stored as False.
        Assert.Equal({"2004010201", "张三", "2025--2026", "第一学期", "初三(1)", today, "上课迟到", False},
                     Site.Query("SELECT * FROM JLSF WHERE 学年度 = '2025--2026'").Rows(0).ItemArray)
        ' The grid holds the header plus the two records.
        Assert.Equal(3, page.Grid("DataGrid1").Count)

        ' The second data row is the reward just saved.
        PickRow(page, 2)
        Assert.Equal("上课迟到", page.Value("TextBox7"))
        Assert.Equal("F", page.Value("RadioButtonList1"))
        Assert.Equal(today, page.Value("TextBox5"))
        page.Click("EDIT_PI")
        page.Click("SAVE_PI", "TextBox7", "上课迟到两次", "RadioButtonList1", "T")
        Assert.Equal({"上课迟到两次", True}, Site.Query("SELECT 记录, 奖罚 FROM JLSF WHERE 学年度 = '2025--2026'").Rows(0).ItemArray)
        ' Editing the picked row leaves the other year's row as it was.
        Assert.Equal({"拾金不昧", True}, Site.Query("SELECT 记录, 奖罚 FROM JLSF WHERE 学年度 = '2024--2025'").Rows(0).ItemArray)

        ' Row 1 is the 2024--2025 record, so deleting it leaves only the new year's row.
        PickRow(page, 1)
        page.Click("DEL_PI")
        Assert.Equal("2025--2026", Site.Scalar("SELECT group_concat(学年度) FROM JLSF"))
        grid = page.Grid("DataGrid1")
        Assert.Equal(2, grid.Count)
        ' Index 7 is 记录, counting the select column as 0.
        Assert.Equal("上课迟到两次", grid(1)(7))
    End Sub

    <Fact>
    Public Sub RewardsFollowThePickedPupilAndClearDropsAnAdd()
        ' 张三 has a punishment (0) and 李四 a reward (1), both in the chosen year, term and class.
        Site.Query("INSERT INTO JLSF (学号, 姓名, 学年度, 学期, 班别, 日期, 记录, 奖罚) VALUES (?, '张三', '2025--2026', '第一学期', '初三(1)', '2025.10.8', '打架', 0), (?, '李四', '2025--2026', '第一学期', '初三(1)', '2025.11.2', '助人为乐', 1)", "2004010201", "2004010202")
        Dim page As Browser = Open("Button2", "2025--2026", "第一学期").PostBack("ListBox2", "", "ListBox2", "2004010203  王五")
        ' 王五 has no records, so the grid holds only its header.
        Assert.Equal(1, page.Grid("DataGrid1").Count)
        Assert.Equal("", page.Value("TextBox7"))
        Assert.Equal("ADD_PI", Actions(page))

        page.PostBack("ListBox2", "", "ListBox2", Zhang)
        Assert.Equal(2, page.Grid("DataGrid1").Count)
        Assert.Equal({"打架", "F"}, {page.Value("TextBox7"), page.Value("RadioButtonList1")})
        ' Unlike the comment form, add stays enabled next to edit and delete while a record is
        ' shown.
        Assert.Equal("ADD_PI EDIT_PI DEL_PI", Actions(page))

        PickRow(page, 1)
        page.Click("ADD_PI")
        ' Clearing during an add inserts nothing and brings back the row that was picked before
        ' it.
        page.Click("CLEA_PI", "TextBox7", "不要存", "RadioButtonList1", "T")
        Assert.Equal(2L, Site.Scalar("SELECT COUNT(*) FROM JLSF"))
        Assert.Equal({"打架", "F", "2025.10.8"}, {page.Value("TextBox7"), page.Value("RadioButtonList1"), page.Value("TextBox5")})
        Assert.Equal("ADD_PI EDIT_PI DEL_PI", Actions(page))

        ' 李四's entry is shown, with no row of his picked: edit and delete act on it, not on 张三's row picked before.
        page.PostBack("ListBox2", "", "ListBox2", "2004010202  李四")
        Assert.Equal("助人为乐", page.Value("TextBox7"))
        page.Click("EDIT_PI").Click("SAVE_PI", "TextBox7", "改")
        ' Ordering by 学号 descending puts 李四's row first, so "改" shows that his row was the one
        ' updated.
        Assert.Equal("改,打架", Site.Scalar("SELECT group_concat(记录) FROM (SELECT 记录 FROM JLSF ORDER BY 学号 DESC)"))
        page.Click("DEL_PI")
        ' The delete takes 李四's row and leaves 张三's.
        Assert.Equal("打架", Site.Scalar("SELECT group_concat(记录) FROM JLSF"))
    End Sub

    <Fact>
    Public Sub PagesRefuseAVisitorWithNoLogin()
        ' None of these browsers logs in first.
        For Each view As String In {"MYDEYEPY.aspx", "MYDEYEPY1.aspx", "MYDEYEPY2.aspx"}
            Dim visitor As Browser = New Browser(Site).Get(view)
            Assert.StartsWith("对不起,你可能是非法用户", visitor.Html)
            ' With no form in the page, the refused visitor has no fields to post.
            Assert.DoesNotContain("<form", visitor.Html)
        Next
    End Sub
End Class
