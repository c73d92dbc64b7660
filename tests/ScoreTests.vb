Imports System.Text.RegularExpressions

<Collection("site")>
Public Class ScoreTests
    ''' <summary>
    ''' The fixture shared through the "site" collection.
    ''' </summary>
    Private ReadOnly Site As Site
    ''' <summary>
    ''' Every score row uses this year, and Report picks it in both year lists.
    ''' </summary>
    Private Const Year As String = "2020--2021"

    Public Sub New(ByVal site As Site)
        Me.Site = site
        site.ResetDatabase()
        ' 全级 is added to PBJ beside the two classes.
        For Each sql As String In {"INSERT INTO NEJ VALUES ('初三')", "INSERT INTO PBJ VALUES ('(1)')", "INSERT INTO PBJ VALUES ('(2)')", "INSERT INTO PBJ VALUES ('全级')"}
            site.Query(sql)
        Next
    End Sub

    ''' <summary>
    ''' Each call makes a new Browser, so each call starts a separate session.
    ''' </summary>
    Private Function Login() As Browser
        Dim visitor As New Browser(Site)
        visitor.Get("TestLogin.aspx")
        Return visitor
    End Function

    Private Sub AddScore(ByVal no As String, ByVal name As String, ByVal klass As String, ByVal exam As String, ByVal kind As String, ByVal chinese As Double, ByVal maths As Double, Optional ByVal total As Double = 0)
        ' Only 语文 and 数学 get scores. 均分, 级名 and 班名 start at 0, and 总分 takes the total argument,
        ' which is 0 unless given.
        Site.Query("INSERT INTO QS (学号, 姓名, 性别, 班别, 学年度, 学期, 考试类型, 科别, 总分, 均分, 级名, 班名, 语文, 数学) VALUES (?, ?, '男', ?, ?, '第一学期', ?, ?, ?, 0, 0, 0, ?, ?)", no, name, klass, Year, exam, kind, total, chinese, maths)
    End Sub

    ''' <summary>The field changes that tick these subjects alone in MYQSLIST's CheckBoxList1.</summary>
    Private Function Ticks(ByVal ParamArray subjects() As String) As List(Of String)
        Dim changes As New List(Of String)
        ' rowid order is the order the check boxes take, so row i matches field CheckBoxList1$i.
        Dim all As DataTable = Site.Query("SELECT 科目 FROM KIM ORDER BY rowid")
        For i As Integer = 0 To all.Rows.Count - 1
            Dim subject As String = all.Rows(i)(0)
            changes.Add("CheckBoxList1$" & i)
            ' Every box gets a value: the subject when it is wanted, Nothing otherwise. If KIM
            ' held 语文 then 数学, Ticks("数学") would give CheckBoxList1$0, Nothing, CheckBoxList1$1,
            ' 数学.
            changes.Add(If(Array.IndexOf(subjects, subject) >= 0, subject, Nothing))
        Next
        Return changes
    End Function

    ''' <summary>Ticks 语文 and 数学 on MYQSLIST.aspx, clicks a report button and shows the report's first page.</summary>
    Private Function Report(ByVal button As String, ByVal ParamArray changes() As String) As Browser
        Dim visitor As Browser = Login()
        visitor.Get("MYQSLIST.aspx")
        Dim fields As List(Of String) = Ticks("语文", "数学")
        fields.AddRange(New String() {"DropDownList3", Year, "Dropdownlist6", Year})
        ' The caller's changes go after the ticks and the years, for example a filter such as
        ' Dropdownlist9 or an extra tick.
        fields.AddRange(changes)
        ' A report button answers with a redirect; a 200 would mean it stayed on the query page.
        Assert.Equal(302, visitor.Click(button, fields.ToArray()).Status)
        visitor.Follow()
        ' LinkButton1 is the postback that also applies TextBox1 as the page size in the paging
        ' test; here it shows the report's first page.
        Return visitor.PostBack("LinkButton1", "")
    End Function

    ''' <summary>The grid's rows without the header, each as the cells of the named columns joined by spaces.</summary>
    Private Shared Function Rows(ByVal visitor As Browser, ByVal ParamArray columns() As String) As List(Of String)
        Dim grid As List(Of String()) = visitor.Grid("DataGrid1")
        Dim result As New List(Of String)
        For Each row As String() In grid.Skip(1)
            ' Each column name is looked up in the header row grid(0). A name missing from the
            ' header gives index -1, and the lookup throws.
            result.Add(String.Join(" ", columns.Select(Function(c) row(Array.IndexOf(grid(0), c)))))
        Next
        Return result
    End Function

    ''' <summary>The postback target of the grid's last link with this text.</summary>
    Private Shared Function Link(ByVal visitor As Browser, ByVal text As String) As String
        ' RightToLeft makes Match return the last link on the page with this text. If there is
        ' none, the result is the empty string.
        Return Regex.Match(visitor.Html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">" & text & "<", RegexOptions.RightToLeft).Groups(1).Value
    End Function

    <Fact>
    Public Sub ScoreSheetIsCreatedOnceFromTheClassRoll()
        ' Only 甲, 乙 and 丙 belong in the sheet: 丁 has 退 and 戊 is in 初三(1).
        For Each pupil As String() In {New String() {"2020000001", "甲", "初三(2)", ""}, New String() {"2020000002", "乙", "初三(2)", "入"}, New String() {"2020000003", "丙", "初三(2)", "复"}, New String() {"2020000004", "丁", "初三(2)", "退"}, New String() {"2020000005", "戊", "初三(1)", ""}}
            Site.Query("INSERT INTO HU (学号, 姓名, 性别, 班别, 学籍变动) VALUES (?, ?, '女', ?, ?)", pupil(0), pupil(1), pupil(2), pupil(3))
        Next
        ' Given without column names, the values follow the table's own column order.
        Site.Query("INSERT INTO BZN VALUES (?, '初三(2)', '第二学期', '陈老师')", Year)
        Dim visitor As Browser = Login().Get("MYQS.aspx")
        ' Index 7 holds DropDownList5's value, the exam type that is changed below.
        Dim choice() As String = {"DropDownList2", "(2)", "DropDownList3", Year, "DropDownList4", "第二学期", "DropDownList5", "期末", "DropDownList7", "理科", "RadioButtonList1", "2"}
        visitor.Click("Button2", choice)
        Assert.Equal(Year & "学年度第二学期初三(2)期末成绩数据成功创建", visitor.Text("Label2"))
        ' One row per pupil still at school, in name order, every subject and rank at 0, the teacher from BZN.
        Dim sheet As DataTable = Site.Query("SELECT 姓名, 班主任, 科别, 学年度, 学期, 考试类型, 总分, 语文, 电脑, 班名 FROM QS ORDER BY rowid")
        Assert.Equal({"丙", "乙", "甲"}, sheet.Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
        Assert.Equal({"丙", "陈老师", "理科", Year, "第二学期", "期末", "0", "0", "0", "0"}, sheet.Rows(0).ItemArray.Select(Function(v) v.ToString()).ToArray())
        ' A second click with the same choice adds no rows, as the count of 3 confirms.
        visitor.Click("Button2", choice)
        Assert.Equal(Year & "学年度第二学期初三(2)期末成绩数据已经创建", visitor.Text("Label2"))
        Assert.Equal(3L, Site.Scalar("SELECT COUNT(*) FROM QS"))
        Site.Query("CREATE TRIGGER refuse BEFORE INSERT ON QS BEGIN SELECT RAISE(ABORT, 'refused'); END")
        ' A new exam type is chosen so that the already-created check does not answer before the
        ' refused insert.
        choice(7) = "中段"
        Assert.StartsWith(Year & "学年度第二学期初三(2)中段成绩数据创建失败", visitor.Click("Button2", choice).Text("Label2"))
    End Sub

    <Fact>
    Public Sub ScoreEntryStoresEachScoreAndOpensTheNextRow()
        For i As Integer = 1 To 4
            AddScore("202000000" & i, "学生" & i, "初三(1)", "中段", "理科", 0, 0)
        Next
        ' The 初三(2) row is outside the chosen class and does not appear in the entry grid.
        AddScore("2020000009", "别班", "初三(2)", "中段", "理科", 0, 0)
        Dim visitor As Browser = Login().Get("MYQS.aspx")
        visitor.Click("BUTTON1", "DropDownList3", Year, "DropDownList6", "数学")
        Assert.Equal("/webQS1.aspx", visitor.Location)
        visitor.Follow()
        Assert.Equal(Year & "第一学期初三(1)数学科中段学生成绩表", visitor.Text("Label1"))
        ' A page size of 3 splits the four rows into two pages.
        visitor.Click("Button2", "TextBox1", "3")
        Assert.Equal("第 1页 / 共 2页", visitor.Text("Label3"))
        ' Cell 3 holds 学号 and cell 2 holds the name.
        Assert.Equal({"学号 姓名", "2020000001 学生1", "2020000002 学生2", "2020000003 学生3"}, visitor.Grid("DataGrid1").Select(Function(r) r(3) & " " & r(2)).ToArray())
        ' The first row is open: its score is a box, its key is text.
        Dim box As String = Regex.Match(visitor.Html, "<input[^>]*name=""(DataGrid1[^""]+)""").Groups(1).Value
        visitor.PostBack(Link(visitor, "更新"), "", box, "88.5")
        Assert.Equal(88.5, Site.Scalar("SELECT 数学 FROM QS WHERE 学号 = '2020000001'"))
        ' An empty score writes nothing and keeps the row open.
        Site.Query("UPDATE QS SET 数学 = 70 WHERE 学号 = '2020000002'")
        box = Regex.Match(visitor.Html, "<input[^>]*name=""(DataGrid1[^""]+)""").Groups(1).Value
        ' An empty score leaves the stored 70 in place.
        visitor.PostBack(Link(visitor, "更新"), "", box, "")
        Assert.Equal(70.0, Site.Scalar("SELECT 数学 FROM QS WHERE 学号 = '2020000002'"))
        ' The score is set back to 0 so that the cancel check below can tell whether 70 was
        ' written.
        Site.Query("UPDATE QS SET 数学 = 0 WHERE 学号 = '2020000002'")
        Assert.Equal("学生2", visitor.Grid("DataGrid1")(2)(2))
        ' The update and cancel links share cell 0, separated by a non-breaking space.
        Assert.Equal("更新 取消", visitor.Grid("DataGrid1")(2)(0).Replace(ChrW(160), " "))
        ' Cancel keeps the row open and writes nothing.
        box = Regex.Match(visitor.Html, "<input[^>]*name=""(DataGrid1[^""]+)""").Groups(1).Value
        visitor.PostBack(Link(visitor, "取消"), "", box, "70")
        Assert.Equal("学生2", visitor.Grid("DataGrid1")(2)(2))
        Assert.Equal(0.0, Site.Scalar("SELECT 数学 FROM QS WHERE 学号 = '2020000002'"))
        ' Updating the page's last row goes on to the next page's first row.
        visitor.PostBack(Link(visitor, "编辑"), "")
        box = Regex.Match(visitor.Html, "<input[^>]*name=""(DataGrid1[^""]+)""").Groups(1).Value
        visitor.PostBack(Link(visitor, "更新"), "", box, "61")
        Assert.Equal(61.0, Site.Scalar("SELECT 数学 FROM QS WHERE 学号 = '2020000003'"))
        Assert.Equal("第 2页 / 共 2页", visitor.Text("Label3"))
        Assert.Equal({"学号", "2020000004"}, visitor.Grid("DataGrid1").Select(Function(r) r(3)).ToArray())
        ' Button4 on the last page stays there, just as Button3 does on the first page.
        visitor.Click("Button4")
        Assert.Equal("第 2页 / 共 2页", visitor.Text("Label3"))
        visitor.Click("Button3")
        Assert.Equal("第 1页 / 共 2页", visitor.Text("Label3"))
        visitor.Click("Button3")
        Assert.Equal("第 1页 / 共 2页", visitor.Text("Label3"))
        Assert.Equal({"学生1", "2020000001"}, visitor.Grid("DataGrid1")(1).Skip(2).Take(2).ToArray())
        ' Button5 reaches page 2 directly from page 1.
        visitor.Click("Button5")
        Assert.Equal("第 2页 / 共 2页", visitor.Text("Label3"))
    End Sub

    <Fact>
    Public Sub RankedScoresShareTiedRanksAndSkipTheNext()
        ' Class (1) totals 300, 280, 280, 250; class (2) has 290, so grade ranks differ from class ranks.
        AddScore("2020000001", "甲", "初三(1)", "中段", "理科", 125, 125)
        AddScore("2020000002", "乙", "初三(1)", "中段", "理科", 130, 150)
        AddScore("2020000003", "丙", "初三(1)", "中段", "理科", 150, 150)
        AddScore("2020000004", "丁", "初三(1)", "中段", "理科", 200, 80)
        AddScore("2020000005", "戊", "初三(2)", "中段", "理科", 145, 145)
        AddScore("2020000006", "己", "初三(1)", "中段", "文科", 10, 10)
        ' Setting Dropdownlist9 to 理科 keeps 己's 文科 row out of both rankings.
        Dim visitor As Browser = Report("Button1", "Dropdownlist9", "理科")
        Assert.EndsWith(Year & "学年度第一学期中段考试初三(1)成绩表", visitor.Text("Label1"))
        ' Class ranks: 300 is 1, the two 280s share 2, and 250 takes 4. Grade ranks add 戊's 290,
        ' so 300, 290, 280, 280, 250 give 1, 2, 3, 3, 5. 均分 is 总分 divided by the two subjects.
        Assert.Equal({"甲 250 125 4 5", "乙 280 140 2 3", "丙 300 150 1 1", "丁 280 140 2 3"}, Rows(visitor, "姓名", "总分", "均分", "班名", "级名").ToArray())
        visitor.PostBack("RadioButtonList1", "", "RadioButtonList1", "总分")
        ' Choosing 总分 sorts from the highest total down.
        Assert.Equal({"300", "280", "280", "250"}, Rows(visitor, "总分").ToArray())
        Assert.Equal("丙", Rows(visitor, "姓名")(0))
    End Sub

    <Fact>
    Public Sub StandardScoresAre500Plus100ZHeldTo100And900()
        ' 语文: one 100 among 25 zeros gives z = 5, held to 900; the zeros get z = -0.2. 数学 mirrors it.
        AddScore("2020000000", "高", "初三(1)", "中段", "理科", 100, 100)
        AddScore("2020000001", "低", "初三(1)", "中段", "理科", 0, 0)
        For i As Integer = 2 To 25
            ' These are 24 pupils, 中2 to 中25, with the 学号 padded to two digits.
            AddScore("20200000" & i.ToString("00"), "中" & i, "初三(1)", "中段", "理科", 0, 100)
        Next
        Dim visitor As Browser = Report("Button1")
        visitor.PostBack("RadioButtonList1", "", "RadioButtonList1", "标准分")
        Dim standard As List(Of String) = Rows(visitor, "姓名", "语文", "数学", "总分", "均分", "级名")
        Assert.Equal(26, standard.Count)
        ' The 总分 standard score comes from the raw totals 200, 24 × 100 and 0. The mean is 100 and
        ' the spread about 27.7, so 高 gets 500 + 360.6, shown as 861, and 低 gets 139.
        Assert.Equal("高 900 520 861 0 1", standard(0))
        ' Every 中 row has the same scores, so they all share grade rank 2.
        Assert.Equal("中2 480 520 500 0 2", standard.Single(Function(r) r.StartsWith("中2 ")))
        Assert.Equal("低 480 100 139 0 26", standard(25))
        ' A subject that everyone scored the same has no spread: every standard score is 500.
        Site.Query("UPDATE QS SET 数学 = 60")
        standard = Rows(visitor.PostBack("LinkButton1", ""), "姓名", "语文", "数学", "总分", "级名")
        ' 数学 now adds 60 to every total, giving 160 and 25 × 60. This repeats the 语文 shape: 高 gets
        ' 900 and the rest 480.
        Assert.Equal({"高 900 500 900 1", "低 480 500 480 2"}, {standard(0), standard.Single(Function(r) r.StartsWith("低 "))})
    End Sub

    <Fact>
    Public Sub ScoreStatisticsRankByTheStoredTotal()
        ' The two zeros leave the subject scores at 0, and the last argument sets the stored 总分.
        AddScore("2020000001", "甲", "初三(1)", "中段", "理科", 0, 0, 250)
        AddScore("2020000002", "乙", "初三(1)", "中段", "理科", 0, 0, 280)
        AddScore("2020000003", "丙", "初三(1)", "中段", "理科", 0, 0, 300)
        AddScore("2020000004", "丁", "初三(1)", "中段", "理科", 0, 0, 280)
        AddScore("2020000005", "戊", "初三(2)", "中段", "理科", 0, 0, 290)
        Dim visitor As Browser = Report("Button2")
        Assert.EndsWith(Year & "学年度第一学期中段考试初三(1)成绩统计表", visitor.Text("Label1"))
        ' Ranks come from the stored totals: 300 first, the two 280s tied at 2, 250 at 4. 戊 in
        ' 初三(2) is left out.
        Assert.Equal({"300 1", "280 2", "280 2", "250 4"}, Rows(visitor, "总分", "班名").ToArray())
        Assert.Equal({"丙", "甲"}, {Rows(visitor, "姓名").First(), Rows(visitor, "姓名").Last()})
    End Sub

    <Fact>
    Public Sub CommentSlipsListTheClassTermCommentsWithTheCellSpacing()
        ' Only 甲 and 乙 match 初三(1) and 第一学期; 丙 is in the second term and 丁 in another class.
        For Each slip As String() In {New String() {"甲", "初三(1)", "第一学期", "勤奋"}, New String() {"乙", "初三(1)", "第一学期", "认真"}, New String() {"丙", "初三(1)", "第二学期", "下学期"}, New String() {"丁", "初三(2)", "第一学期", "别班"}}
            Site.Query("INSERT INTO HU_PI (姓名, 班别, 学年度, 学期, 班任评语) VALUES (?, ?, ?, ?, ?)", slip(0), slip(1), Year, slip(2), slip(3))
        Next
        Dim visitor As Browser = Report("Button4")
        Assert.EndsWith(Year & "学年度第一学期初三(1)学生评语条", visitor.Text("Label1"))
        Assert.Equal({"甲 勤奋", "乙 认真"}, Rows(visitor, "姓名", "班任评语").ToArray())
        ' The slips use a cell spacing of 40 until LinkButton3 applies the value in TextBox2.
        Assert.Contains("cellspacing=""40""", visitor.Html)
        visitor.PostBack("LinkButton3", "", "TextBox2", "6")
        Assert.Contains("cellspacing=""6""", visitor.Html)
        ' Changing the spacing keeps the same slips.
        Assert.Equal(2, Rows(visitor, "姓名").Count)
        ' 全级 is no class: the button stays on the query page.
        visitor = Login().Get("MYQSLIST.aspx")
        ' The result is a 200 rather than a redirect.
        Assert.Equal(200, visitor.Click("Button4", "DropDownList2", "全级").Status)
    End Sub

    <Fact>
    Public Sub BlankScoreSheetHasOneEmptyColumnPerSubject()
        AddScore("2020000001", "甲", "初三(1)", "中段", "理科", 90, 80)
        AddScore("2020000002", "乙", "初三(2)", "中段", "理科", 90, 80)
        Dim visitor As Browser = Report("Button5")
        Assert.EndsWith(Year & "学年度第一学期中段考试初三(1)登分成绩表", visitor.Text("Label1"))
        ' Stored scores are not shown: each subject column is blank, and only 初三(1) pupils are
        ' listed.
        Assert.Equal({New String() {"学号", "姓名", "性别", "班别", "语文", "数学"}, New String() {"2020000001", "甲", "男", "初三(1)", "", ""}}, visitor.Grid("DataGrid1"))
    End Sub

    <Fact>
    Public Sub ExamComparisonShowsTheRankChange()
        AddScore("2020000001", "甲", "初三(1)", "中段", "理科", 135, 135)
        AddScore("2020000002", "乙", "初三(1)", "中段", "理科", 150, 150)
        ' 中段 totals are 甲 270, 乙 300 and 丙 280 in 初三(1), and 丁 290 in 初三(2). 期末 totals are 甲 270,
        ' 乙 200 and 丁 260; 丙 has none.
        AddScore("2020000003", "丙", "初三(1)", "中段", "理科", 140, 140)
        AddScore("2020000004", "丁", "初三(2)", "中段", "理科", 145, 145)
        ' The earlier exam's best total (270) equals the class's last total now: ranks start at 1 all the same.
        AddScore("2020000001", "甲", "初三(1)", "期末", "理科", 135, 135)
        AddScore("2020000002", "乙", "初三(1)", "期末", "理科", 100, 100)
        AddScore("2020000004", "丁", "初三(2)", "期末", "理科", 130, 130)
        Dim visitor As Browser = Report("Button6", "Dropdownlist8", "期末")
        Assert.Equal("初三(1)" & Year & "第一学期中段与" & Year & "第一学期期末考试成绩比较表", visitor.Text("Label1"))
        ' 总分 and its ranks are the 中段 ones, while the 原 columns come from 期末, where 甲 ranks first.
        ' 级名次比较 is 原级名 minus 级名: 甲 gets 1 − 4 = −3 and 乙 gets 3 − 1 = 2. 丙 has no 期末 row, so those
        ' cells are blank.
        Assert.Equal({"甲 270 3 4 270 1 1 -3", "乙 300 1 1 200 3 2 2", "丙 280 2 3    "}, Rows(visitor, "姓名", "总分", "班名", "级名", "原总分", "原级名", "原班名", "级名次比较").ToArray())
        visitor.PostBack("RadioButtonList1", "", "RadioButtonList1", "级名次比较")
        ' Sorting by 级名次比较 puts 2 before −3, with the blank last.
        Assert.Equal({"乙", "甲", "丙"}, Rows(visitor, "姓名").ToArray())
        visitor.PostBack("RadioButtonList1", "", "RadioButtonList1", "总分")
        Assert.Equal({"乙", "丙", "甲"}, Rows(visitor, "姓名").ToArray())
        ' A ticked subject with no scores entered (英语) counts 0.
        Assert.Equal({"270", "300", "280"}, Rows(Report("Button6", "Dropdownlist8", "期末", "CheckBoxList1$3", "英语"), "总分").ToArray())
    End Sub

    <Fact>
    Public Sub EveryListPagesByThePageSize()
        ' There are 65 pupils, i from 0 to 64. Totals fall as i rises, so 学号 order and rank order
        ' agree. Each pupil also gets a comment slip for Button4.
        For i As Integer = 0 To 64
            AddScore("20200000" & i.ToString("00"), "学生" & i.ToString("00"), "初三(1)", "中段", "理科", 100 - i, 100 - i, 200 - i)
            Site.Query("INSERT INTO HU_PI (姓名, 班别, 学年度, 学期, 班任评语) VALUES (?, '初三(1)', ?, '第一学期', '好')", "学生" & i.ToString("00"), Year)
        Next
        For Each button As String In {"Button1", "Button2", "Button4", "Button5", "Button6"}
            Dim visitor As Browser = Report(button)
            ' This reads the page label without spaces, then the first cell under whatever column
            ' the header names first, then the number of rows on the page.
            Dim shown As Func(Of String) = Function() Regex.Match(visitor.Text("Label3"), "第 ?(\d+) ?页 / 共 (\d+)页").Value.Replace(" ", "") & " " & Rows(visitor, visitor.Grid("DataGrid1")(0)(0)).First() & " " & Rows(visitor, visitor.Grid("DataGrid1")(0)(0)).Count
            ' 65 rows at 30 a page: 3 pages, the last one short; next on the last and previous on the first stay.
            visitor.PostBack("LinkButton1", "", "TextBox1", "30")
            Assert.Equal("第1页/共3页 " & If(button = "Button4", "学生00", "2020000000") & " 30", shown())
            visitor.PostBack("LinkButton2", "")
            Assert.StartsWith("第1页/共3页", shown())
            visitor.PostBack("LinkButton3", "")
            Assert.EndsWith("30 30", shown())
            visitor.PostBack("LinkButton3", "")
            ' 65 rows at 30 a page leave 5 rows on page 3, starting at row 60.
            Assert.Equal("第3页/共3页 " & If(button = "Button4", "学生60", "2020000060") & " 5", shown())
            visitor.PostBack("LinkButton3", "")
            Assert.Equal("第3页/共3页 " & If(button = "Button4", "学生60", "2020000060") & " 5", shown())
            visitor.PostBack("LinkButton2", "")
            Assert.StartsWith("第2页/共3页", shown())
            ' LinkButton4 with a size of 10 goes to the last of 7 pages, which holds rows 60 to
            ' 64.
            visitor.PostBack("LinkButton4", "", "TextBox1", "10")
            Assert.Equal("第7页/共7页 " & If(button = "Button4", "学生60", "2020000060") & " 5", shown())
            ' A size that is no number of at least 1 keeps the page's own (5 or 30).
            Dim five As Boolean = button = "Button2" OrElse button = "Button4"
            visitor.PostBack("LinkButton1", "", "TextBox1", "0")
            Assert.Equal(If(five, "第1页/共13页 ", "第1页/共3页 ") & If(button = "Button4", "学生00", "2020000000") & If(five, " 5", " 30"), shown())
            ' LinkButton5 leads back to the query page.
            Assert.Equal("/MYQSLIST.aspx", visitor.PostBack("LinkButton5", "").Location)
        Next
    End Sub

    <Fact>
    Public Sub TickedSubjectsAreRememberedForTheSession()
        Dim visitor As Browser = Login().Get("MYQSLIST.aspx")
        ' 15 subjects are ticked on a first visit.
        Assert.Equal(15, Regex.Matches(visitor.Html, "checked=""checked""").Count)
        ' Only 英语 and 物理 are ticked through a postback. The next plain GET shows only those two,
        ' so the choice outlasts the postback.
        visitor.PostBack("CheckBoxList1$3", "", Ticks("英语", "物理").ToArray())
        visitor.Get("MYQSLIST.aspx")
        ' The pattern needs checked to come before value in each tag.
        Assert.Equal({"英语", "物理"}, Regex.Matches(visitor.Html, "checked=""checked""[^>]*value=""([^""]+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray())
        ' With no subject ticked, no report opens.
        For Each button As String In {"Button1", "Button2", "Button5", "Button6"}
            ' Ticks() with no subjects sends Nothing for every box.
            Assert.Equal(200, visitor.Get("MYQSLIST.aspx").Click(button, Ticks().ToArray()).Status)
        Next
    End Sub
End Class
