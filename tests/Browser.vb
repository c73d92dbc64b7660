Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' One visitor of the site: keeps the session cookie and the last page, and posts the page's form
''' back the way a browser does (every field with its current value, then the changes).
''' </summary>
Public Class Browser
    Private ReadOnly Site As Site
    ''' <summary>
    ''' Every request of this Browser shares this jar, so the ASP.NET session cookie set by one
    ''' answer goes out with the next; one Browser is one session.
    ''' </summary>
    Private ReadOnly Cookies As New CookieContainer
    Public Html As String
    Public Status As Integer
    Public Location As String
    ''' <summary>
    ''' Page is the path of the last request without its leading slash; Post sends the form back to
    ''' it.
    ''' </summary>
    Public Page As String

    Public Sub New(ByVal site As Site)
        Me.Site = site
    End Sub

    Public Function [Get](ByVal page As String) As Browser
        ' A Nothing body makes Send issue a GET.
        Return Send(page, Nothing)
    End Function

    ''' <summary>Clicks a submit button, after setting the named fields (name, value, name, value ...).</summary>
    Public Function Click(ByVal button As String, ByVal ParamArray changes() As String) As Browser
        Dim fields As Dictionary(Of String, String) = FormFields(changes)
        ' The button's value is read from its tag, and it must follow name; if it is not found, an
        ' empty value is posted. FormFields leaves out every submit input, so only the clicked
        ' button is posted, which is how ASP.NET tells which button raised the click.
        fields(button) = Regex.Match(Html, "name=""" & Regex.Escape(button) & """[^>]*value=""([^""]*)""").Groups(1).Value
        Return Post(fields)
    End Function

    ''' <summary>Raises a postback event (a link button, a list that posts back on change).</summary>
    Public Function PostBack(ByVal target As String, ByVal argument As String, ByVal ParamArray changes() As String) As Browser
        Dim fields As Dictionary(Of String, String) = FormFields(changes)
        ' These are the hidden fields that __doPostBack fills in a browser; they name the control
        ' whose server event runs.
        fields("__EVENTTARGET") = target
        fields("__EVENTARGUMENT") = argument
        Return Post(fields)
    End Function

    ''' <summary>Goes where the last answer redirected.</summary>
    Public Function Follow() As Browser
        ' A relative Location such as "/MYMAIN.aspx" works here because Send drops the leading
        ' slash.
        Return [Get](Location)
    End Function

    ''' <summary>The text of the element with this id.</summary>
    Public Function Text(ByVal id As String) As String
        ' The back-reference makes the closing tag match the opening one. With no match,
        ' Groups(2).Value is "", so a missing id reads as empty text.
        Dim m As Match = Regex.Match(Html, "<(\w+)[^>]*\bid=""" & id & """[^>]*>(.*?)</\1>", RegexOptions.Singleline)
        Return WebUtility.HtmlDecode(m.Groups(2).Value)
    End Function

    ''' <summary>The value that the form would post for this field.</summary>
    Public Function Value(ByVal name As String) As String
        Dim fields As Dictionary(Of String, String) = FormFields()
        ' Nothing means the form would not post the field at all, as with a radio list that has
        ' nothing checked.
        Return If(fields.ContainsKey(name), fields(name), Nothing)
    End Function

    ''' <summary>The option texts of a select.</summary>
    Public Function Options(ByVal name As String) As List(Of String)
        Dim result As New List(Of String)
        ' The pattern needs name to be the select's first attribute; if it is not found, the list
        ' comes back empty.
        Dim body As String = Regex.Match(Html, "<select name=""" & Regex.Escape(name) & """.*?</select>", RegexOptions.Singleline).Value
        For Each m As Match In Regex.Matches(body, "<option[^>]*>(.*?)</option>", RegexOptions.Singleline)
            result.Add(WebUtility.HtmlDecode(m.Groups(1).Value))
        Next
        Return result
    End Function

    ''' <summary>The rows of a table (a DataGrid), each as its cells' texts.</summary>
    Public Function Grid(ByVal id As String) As List(Of String())
        Dim rows As New List(Of String())
        Dim body As String = Regex.Match(Html, "<table[^>]*\bid=""" & id & """.*?</table>", RegexOptions.Singleline).Value
        For Each row As Match In Regex.Matches(body, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            Dim cells As New List(Of String)
            For Each cell As Match In Regex.Matches(row.Groups(1).Value, "<td[^>]*>(.*?)</td>", RegexOptions.Singleline)
                ' Tags are stripped before decoding, so a link cell reduces to its text, for
                ' example the select column's label.
                cells.Add(WebUtility.HtmlDecode(Regex.Replace(cell.Groups(1).Value, "<[^>]+>", "")).Trim())
            Next
            rows.Add(cells.ToArray())
        Next
        Return rows
    End Function

    Private Function FormFields(ByVal ParamArray changes() As String) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim name As String = Attr(m.Value, "name"), type As String = Attr(m.Value, "type")
            ' Submit and image inputs are skipped so that Click alone chooses which button is
            ' posted.
            If name Is Nothing OrElse type = "submit" OrElse type = "image" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.Contains("checked") Then Continue For
            ' A checked checkbox with no value posts "on", as browsers do; other inputs without a
            ' value post "".
            fields(name) = If(Attr(m.Value, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each m As Match In Regex.Matches(Html, "<select\b[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim name As String = Attr(m.Value, "name")
            Dim chosen As Match = Regex.Match(m.Groups(1).Value, "<option[^>]*selected[^>]*>")
            ' With nothing selected, a single-line dropdown posts its first option, but a list box
            ' (size=) or a multiple select posts nothing. Only one value per name fits in the
            ' dictionary.
            If Not chosen.Success AndAlso Not m.Value.Contains("multiple") AndAlso Not m.Value.Contains("size=") Then chosen = Regex.Match(m.Groups(1).Value, "<option[^>]*>")
            If chosen.Success Then fields(name) = Attr(chosen.Value, "value")
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea\b[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            ' The line break right after <textarea> is not part of its value, so leading CR and LF
            ' are dropped.
            fields(Attr(m.Value, "name")) = WebUtility.HtmlDecode(m.Groups(1).Value).TrimStart(ControlChars.Lf, ControlChars.Cr)
        Next
        For i As Integer = 0 To changes.Length - 1 Step 2
            ' The changes come in name/value pairs and are applied last, so they override the
            ' page's values; a Nothing value removes the field, and an odd count throws.
            If changes(i + 1) Is Nothing Then fields.Remove(changes(i)) Else fields(changes(i)) = changes(i + 1)
        Next
        Return fields
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        ' Only double-quoted attributes with whitespace before the name are found.
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    Private Function Post(ByVal fields As Dictionary(Of String, String)) As Browser
        Dim body As New StringBuilder
        For Each pair As KeyValuePair(Of String, String) In fields
            If body.Length > 0 Then body.Append("&")
            ' EscapeDataString percent-encodes UTF-8, so Chinese values reach the server as UTF-8
            ' bytes.
            body.Append(Uri.EscapeDataString(pair.Key)).Append("=").Append(Uri.EscapeDataString(pair.Value))
        Next
        Return Send(Page, body.ToString())
    End Function

    Private Function Send(ByVal page As String, ByVal body As String) As Browser
        Dim request As HttpWebRequest = WebRequest.Create(Site.Url & page.TrimStart("/"c))
        request.CookieContainer = Cookies
        ' Redirects are not followed, so a 302 keeps its Status and Location for the tests to
        ' check.
        request.AllowAutoRedirect = False
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
            Using stream As IO.Stream = request.GetRequestStream()
                stream.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response = ex.Response
        End Try
        Using response
            Status = response.StatusCode
            Location = response.Headers("Location")
            Using reader As New IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
                Html = reader.ReadToEnd()
            End Using
        End Using
        ' Page is set only after a response is read, so a request that throws leaves the previous
        ' page as the post target.
        Me.Page = page.TrimStart("/"c)
        Return Me
    End Function
End Class
