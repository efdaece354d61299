Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json
Imports System.Text.RegularExpressions
Imports Xunit

' Talks HTTP to the site that the README's test command starts.
Public Class SiteTests
    ''' <summary>
    ''' Relative paths such as "Sample" resolve against this base, and the site must already be
    ''' listening here.
    ''' </summary>
    Private Shared ReadOnly Site As New Uri("http://127.0.0.1:8080/")
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with an empty cookie jar and
    ''' its own client.
    ''' </summary>
    Private ReadOnly cookies As New CookieContainer()
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = cookies}) With {.BaseAddress = Site}

    ''' <summary>
    ''' Collects hidden inputs such as view state so that a postback can be replayed. The regex only
    ''' matches attributes in the order type, name, id, value, and a repeated name makes
    ''' ToDictionary throw.
    ''' </summary>
    Private Function HiddenFields(url As String) As Dictionary(Of String, String)
        Dim html = client.GetStringAsync(url).Result
        Return Regex.Matches(html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]+"" value=""([^""]*)""").ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
    End Function

    Private Function Post(url As String, fields As Dictionary(Of String, String)) As HttpResponseMessage
        Return client.PostAsync(url, New FormUrlEncodedContent(fields)).Result
    End Function

    ' Posts a grid event back to /Sample and answers the grid's rows, cells joined by "|".
    Private Function GridEvent(eventType As String, data As String) As List(Of String)
        ' A fresh GET gives current view state and event validation for the postback.
        Dim fields = HiddenFields("Sample")
        fields("__EVENTTARGET") = "Grid"
        ' data is spliced in unescaped, so it must already be JSON. For example, endDelete with
        ' {"OrderID":10003} gives {"eventType":"endDelete","data":{"OrderID":10003}}.
        fields("__EVENTARGUMENT") = "{""eventType"":""" & eventType & """,""data"":" & data & "}"
        Return Rows(Post("Sample", fields).Content.ReadAsStringAsync().Result)
    End Function

    Private Shared Function Rows(html As String) As List(Of String)
        ' Header rows of th cells never match. Because . skips newlines, a row's cells must sit on
        ' one line; <tr><td>10001</td><td>VINET</td></tr> yields "10001|VINET".
        Return Regex.Matches(html, "<tr>\s*<td>(.*?)</td>\s*</tr>").Select(Function(m) m.Groups(1).Value.Replace("</td><td>", "|")).ToList()
    End Function

    <Fact>
    Public Sub OrdersPageShowsTheFortyEightOrders()
        Dim orders = Rows(client.GetStringAsync("Sample").Result)
        Assert.Equal(48, orders.Count)
        Assert.StartsWith("10001|VINET|1|32.38|", orders(0))
        Assert.StartsWith("10048|JGERT|48|", orders(47))
    End Sub

    <Fact>
    Public Sub EditChangesTheOrderWhenOrderIDComesLast()
        ' OrderID is placed last to show that the row is still found whatever the key order.
        Dim orders = GridEvent("endEdit", "{""CustomerID"":""NEWCU"",""EmployeeID"":7,""Freight"":9.5,""ShipCity"":""Oslo"",""OrderID"":10002}")
        ' OrderDate is absent from data, yet the test expects the row to keep its date.
        Assert.Equal("10002|NEWCU|7|9.5|12/21/2014 00:00:00|Oslo", orders(1))
        Assert.Equal(48, orders.Count)
    End Sub

    <Fact>
    Public Sub AddPutsTheNewOrderFirst()
        ' The count rises from 48 to 49, and the new order comes first.
        Dim orders = GridEvent("endAdd", "{""OrderID"":20000,""CustomerID"":""ADDED"",""EmployeeID"":3,""Freight"":1.5,""ShipCity"":""Oslo""}")
        Assert.StartsWith("20000|ADDED|3|1.5|", orders(0))
        Assert.Equal(49, orders.Count)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheOrder()
        Dim orders = GridEvent("endDelete", "{""OrderID"":10003}")
        Assert.Equal(47, orders.Count)
        Assert.DoesNotContain(orders, Function(o) o.StartsWith("10003|"))
    End Sub

    <Theory>
    <InlineData("endEdit")>
    <InlineData("endDelete")>
    Public Sub EditOrDeleteOfAnUnknownOrderLeavesTheList(eventType As String)
        ' OrderID 99 matches no row, so both events must return the rows exactly as before.
        Dim before = Rows(client.GetStringAsync("Sample").Result)
        Assert.Equal(before, GridEvent(eventType, "{""CustomerID"":""NEWCU"",""OrderID"":99}"))
    End Sub

    <Theory>
    <InlineData(1, 2, "10249,10250")>
    <InlineData(12, 5, "")>
    Public Sub DataPagesTheOrdersTable(skip As Integer, take As Integer, orderIds As String)
        Dim body = New StringContent("{""skip"":" & skip & ",""take"":" & take & "}", Encoding.UTF8, "application/json")
        ' Page methods wrap their JSON answer in "d".
        Dim answer = JsonDocument.Parse(client.PostAsync("Sample.aspx/Data", body).Result.Content.ReadAsStringAsync().Result).RootElement.GetProperty("d")
        Assert.Equal(orderIds, String.Join(",", answer.GetProperty("result").EnumerateArray().Select(Function(o) o.GetProperty("OrderID").GetInt32())))
        ' count is the table total and stays 12 whatever the page. That is why skip 12 yields an
        ' empty result.
        Assert.Equal(12, answer.GetProperty("count").GetInt32())
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub PostBackPassesOnlyWithTheTokenItWasGiven(sameToken As Boolean)
        ' The GET leaves an __AntiXsrfToken cookie, which the test pairs with the hidden fields it
        ' scraped.
        Dim fields = HiddenFields("Default")
        Assert.NotNull(cookies.GetCookies(Site)("__AntiXsrfToken"))
        ' A cookie with the same name and path replaces the old one, so the replayed fields no
        ' longer match the cookie.
        If Not sameToken Then cookies.Add(Site, New Cookie("__AntiXsrfToken", Guid.NewGuid().ToString("N")))
        Dim response = Post("Default", fields)
        Assert.Equal(sameToken, response.IsSuccessStatusCode)
        Assert.Equal(Not sameToken, response.Content.ReadAsStringAsync().Result.Contains("Validation of Anti-XSRF token failed."))
    End Sub

    <Fact>
    Public Sub SwitchViewShowsTheMobileMasterAndItsLinkSwitchesBack()
        ' The handler stores Mobile in a cookie and redirects. HttpClient follows the redirect,
        ' which is why the final URI is /Default.
        Dim response = client.GetAsync("__FriendlyUrls_SwitchView/Mobile?ReturnUrl=/Default").Result
        Dim html = response.Content.ReadAsStringAsync().Result
        Assert.Equal("/Default", response.RequestMessage.RequestUri.AbsolutePath)
        ' Tags are stripped and whitespace is collapsed so the text matches however the master
        ' lays it out.
        Assert.Contains("Mobile view | Switch to Desktop", Regex.Replace(Regex.Replace(html, "<[^>]+>", ""), "\s+", " "))
        Dim link = WebUtility.HtmlDecode(Regex.Match(html, "<a href=""([^""]+)"">Switch to").Groups(1).Value)
        ' Following the link switches back to the desktop view, whose page has no switch link.
        html = client.GetStringAsync(link).Result
        Assert.Contains("Back end", html)
        Assert.DoesNotContain("Switch to", html)
    End Sub
End Class
