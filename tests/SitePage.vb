Imports NUnit.Framework
Imports Npgsql

''' <summary>
''' The page as a browser session sees it: it opens the page, and posts back what a click on a
''' link, a row menu item or a grid layout choice posts. It also reads and writes the database.
''' </summary>
Public Class SitePage

    Public Const Url As String = "http://127.0.0.1:8080/admin/sitelocations/default.aspx"
    Public Const ConnectionString As String = "Host=127.0.0.1;Port=5433;Database=sitelocations;Username=postgres"

    Private ReadOnly cookies As New CookieContainer()
    Public Property Html As String
    Public Property Location As String

    Public Shared Function Query(sql As String, ParamArray values() As Object) As Object
        Using connection As New NpgsqlConnection(ConnectionString)
            connection.Open()
            Dim command As New NpgsqlCommand(sql, connection)
            For index As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & index, values(index))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    Public Shared Function AddSite(name As String) As Integer
        Return Query("INSERT INTO SiteLocations (SiteLocation) VALUES (@p0) RETURNING SiteID", name)
    End Function

    Public Function Open() As SitePage
        Return Send(Nothing)
    End Function

    ''' <summary>The site names in the grid, in their order.</summary>
    Public Function Sites() As List(Of String)
        Return Regex.Matches(Html, "class=""GridHyperlink""[^>]*>([^<]*)</a>").Cast(Of Match)().Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)).ToList()
    End Function

    ''' <summary>The grid row that shows this site.</summary>
    Public Function Row(site As String) As String
        Return Regex.Split(Html, "<tr id=""RadGrid1_i").First(Function(part) part.Contains(">" & WebUtility.HtmlEncode(site) & "</a>"))
    End Function

    ''' <summary>Clicks the link or menu item with this text, within the given part of the page.</summary>
    Public Function Click(text As String, Optional within As String = Nothing) As SitePage
        Dim link As Match = Regex.Match(If(within, Html), "__doPostBack\(&#39;([^&]*)&#39;,&#39;([^&]*)&#39;\)[^<]*>(<img[^>]*>)?" & Regex.Escape(WebUtility.HtmlEncode(text)) & "</a>")
        Assert.IsTrue(link.Success, "no link " & text)
        Return PostBack(link.Groups(1).Value, link.Groups(2).Value, Nothing)
    End Function

    Public Function ClickMenu(site As String, item As String) As SitePage
        Return Click(item, Row(site))
    End Function

    ''' <summary>Chooses an item of the "Grid Layout Actions..." box, which posts back on change.</summary>
    Public Function Choose(text As String) As SitePage
        Dim index As String = Regex.Match(Html, "<option value=""(\d+)""[^>]*>" & Regex.Escape(text) & "</option>").Groups(1).Value
        Return PostBack("GridActionsComboBox", "", index)
    End Function

    Private Function PostBack(target As String, argument As String, choice As String) As SitePage
        Dim form As New List(Of String)()
        For Each field As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            If field.Groups(1).Value <> "__EVENTTARGET" AndAlso field.Groups(1).Value <> "__EVENTARGUMENT" Then
                form.Add(field.Groups(1).Value & "=" & WebUtility.UrlEncode(WebUtility.HtmlDecode(field.Groups(2).Value)))
            End If
        Next
        form.Add("__EVENTTARGET=" & WebUtility.UrlEncode(target))
        form.Add("__EVENTARGUMENT=" & WebUtility.UrlEncode(argument))
        form.Add("GridActionsComboBox=" & If(choice, Regex.Match(Html, "<option value=""(\d+)""[^>]*selected").Groups(1).Value))
        Return Send(String.Join("&", form))
    End Function

    Private Function Send(body As String) As SitePage
        Dim request As HttpWebRequest = WebRequest.Create(Url)
        request.CookieContainer = cookies
        request.AllowAutoRedirect = False
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using writer As New IO.StreamWriter(request.GetRequestStream())
                writer.Write(body)
            End Using
        End If
        Using response As HttpWebResponse = request.GetResponse()
            Location = response.Headers("Location")
            If response.StatusCode = HttpStatusCode.OK Then
                Html = New IO.StreamReader(response.GetResponseStream()).ReadToEnd()
            End If
        End Using
        Return Me
    End Function

End Class
