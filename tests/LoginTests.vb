Imports System.Web.SessionState

<Collection("site")>
Public Class LoginTests
    ''' <summary>
    ''' The fixture shared through the "site" collection.
    ''' </summary>
    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
        ' The constructor only resets; each test adds the rows it needs.
        site.ResetDatabase()
    End Sub

    <Fact>
    Public Sub NewSiteIsRefusedByTheLicenceCheck()
        Dim visitor As New Browser(Site)
        ' A fresh site with no registration answers INDEX.ASPX with a 302 to JWGLERR1.ASPX, whose
        ' page links to the registration form.
        Assert.Equal(302, visitor.Get("INDEX.ASPX").Status)
        Assert.Equal("/JWGLERR1.ASPX", visitor.Location)
        Assert.Contains("href=""JWGLADDJUS.aspx""", visitor.Follow().Html)
    End Sub

    <Fact>
    Public Sub RegistrationShowsTheMachineCodeAndRefusesAWrongCode()
        Dim visitor As New Browser(Site)
        visitor.Get("INDEX.ASPX")
        ' The label holds a fixed prefix, then a space or a minus sign, then digits.
        Assert.Matches("^服务器端机器码: [ -]\d+$", visitor.Get("JWGLADDJUS.aspx").Text("Label2"))
        visitor.Click("Button1", "TextBox1", "12345")
        Assert.Contains("注册不成功", visitor.Html)
        ' A refused code leaves no 注册码.JWGL file in the site folder.
        Assert.False(File.Exists(Path.Combine(Site.Folder, "注册码.JWGL")))
        Assert.Equal("/INDEX.ASPX", visitor.Click("Button2").Location)
    End Sub

    <Fact>
    Public Sub LoginListsUsersAndGoesToTheMainMenu()
        Site.Query("INSERT INTO SCHOOLNAME (学校名称) VALUES ('第一中学')")
        Dim visitor As New Browser(Site)
        ' With list=1 the login page is shown. Without it, the next request logs in and redirects.
        visitor.Get("TestLogin.aspx?list=1")
        Assert.Equal("第一中学学生信息平台登陆", visitor.Text("title"))
        Assert.Contains("<p>服务器系统操作员</p>", visitor.Html)
        Assert.Equal(302, visitor.Get("TestLogin.aspx").Status)
        Assert.Equal("/MYMAIN.aspx", visitor.Location)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim visitor As New Browser(Site)
        visitor.Get("TestLogin.aspx?pwd=wrong")
        Assert.Equal(200, visitor.Status)
        Assert.Contains("用户密码不正确", visitor.Html)
    End Sub

    <Fact>
    Public Sub TemporaryTableNameIsKeptForTheSessionAndCutTo31Characters()
        ' A hand-built HttpContext with an in-process session lets RANDOMIZE_TMP_TABLE use the
        ' session outside a real request.
        HttpContext.Current = New HttpContext(New HttpRequest("", "http://localhost/", ""), New HttpResponse(New StringWriter))
        SessionStateUtility.AddHttpSessionStateToContext(HttpContext.Current, New HttpSessionStateContainer("test", New SessionStateItemCollection, New HttpStaticObjectsCollection, 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        Try
            RANDOMIZE_TMP_TABLE("AVERYLONGREPORTNAMEFORTHETEST")
            Dim first As String = my_random_table
            Assert.Equal(31, Len(first))
            Assert.StartsWith("TMP", first)
            ' A second call with another name keeps the first value, because that value stays in
            ' the session.
            RANDOMIZE_TMP_TABLE("OTHER")
            Assert.Equal(first, my_random_table)
        Finally
            ' HttpContext.Current is shared, so it is cleared even when an assertion fails; this
            ' keeps other tests from seeing this context.
            HttpContext.Current = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub MissingDatabaseSendsTheVisitorToTheConnectionErrorPage()
        Dim visitor As New Browser(Site)
        visitor.Get("TestLogin.aspx")
        ' The page is loaded before the file is deleted, so only the following postback meets the
        ' missing database.
        visitor.Get("PISFLIST.ASPX")
        File.Delete(Path.Combine(Site.Folder, "App_Data", "jwgl.db"))
        Try
            Assert.Equal("/ADOCONNERR.ASPX", visitor.PostBack("LinkButton1", "").Location)
            Dim errorPage = visitor.Follow().Html
            Assert.Contains("远程数据库或主机已关闭；或者网络不通；或者数据库未设置完全共享。", errorPage)
            Assert.Contains("href=""INDEX.ASPX""", errorPage)
            ' A page that opens the connection through MYCONNADO is sent there too.
            Assert.Equal("/ADOCONNERR.ASPX", New Browser(Site).Get("TestLogin.aspx").Get("MYADDSCHOOLNAME.aspx").Location)
        Finally
            ' The reset recreates the deleted database for later tests.
            Site.ResetDatabase()
        End Try
    End Sub

    <Fact>
    Public Sub AFailingQuerySendsTheVisitorToTheConnectionErrorPage()
        Dim visitor As Browser = New Browser(Site).Get("TestLogin.aspx")
        ' Dropping NEJ and HU makes the queries of the pages below fail.
        Site.Query("DROP TABLE NEJ")
        Site.Query("DROP TABLE HU")
        For Each page As String In {"MYDEYEPY.aspx", "MYQSLIST.aspx", "MYDEYEPY2.aspx"}
            Assert.Equal("/ADOCONNERR.ASPX", visitor.Get(page).Location)
        Next
        ' With JWGL_LOG gone, the login request itself fails.
        Site.Query("DROP TABLE JWGL_LOG")
        Assert.Equal("/ADOCONNERR.ASPX", New Browser(Site).Get("TestLogin.aspx").Location)
    End Sub

    <Fact>
    Public Sub VisitorsAtTheSameTimeEachHaveTheirOwnConnection()
        Site.Query("INSERT INTO NEJ (年级) VALUES ('初一')")
        Dim visitors As New List(Of Browser)
        For i As Integer = 1 To 8
            visitors.Add(New Browser(Site).Get("TestLogin.aspx"))
        Next
        For round As Integer = 1 To 5
            ' Eight logged-in sessions load NEJ.aspx at the same time, over five rounds, and each
            ' must read the one seeded 年级.
            Assert.All(visitors.AsParallel().Select(Function(v) v.Get("NEJ.aspx")).ToList(), Sub(v) Assert.Equal("初一", v.Value("TextBox1")))
        Next
    End Sub
End Class
