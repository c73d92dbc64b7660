<Collection("site")>
Public Class LoginTests
    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
        site.ResetDatabase()
    End Sub

    <Fact>
    Public Sub NewSiteIsRefusedByTheLicenceCheck()
        Dim visitor As New Browser(Site)
        Assert.Equal(302, visitor.Get("INDEX.ASPX").Status)
        Assert.Equal("/JWGLERR1.ASPX", visitor.Location)
        Assert.Contains("href=""JWGLADDJUS.aspx""", visitor.Follow().Html)
    End Sub

    <Fact>
    Public Sub LoginListsUsersAndGoesToTheMainMenu()
        Site.Query("INSERT INTO SCHOOLNAME (学校名称) VALUES ('第一中学')")
        Dim visitor As New Browser(Site)
        visitor.Get("TestLogin.aspx?list=1")
        Assert.Equal("第一中学学生信息平台登陆", visitor.Text("title"))
        Assert.Contains("<p>服务器系统操作员</p>", visitor.Html)
        visitor.Get("TestLogin.aspx")
        Assert.Equal(302, visitor.Status)
        Assert.Equal("/MYMAIN.aspx", visitor.Location)
    End Sub
End Class
