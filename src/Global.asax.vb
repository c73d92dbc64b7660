Public Class [Global]
    Inherits System.Web.HttpApplication

    ' Counts the sessions online, which INDEX.ASPX shows, and gives each new session its number.
    Protected Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        Application.Lock()
        Application("visitor_num") = Application("visitor_num") + 1
        Session("MY_COUN_ID") = Application("visitor_num")
        Application.UnLock()
    End Sub

    Protected Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        Application.Lock()
        Application("visitor_num") = Application("visitor_num") - 1
        Application.UnLock()
    End Sub
End Class
