'Talks HTTP to the page as "bash run test" starts it, on rows of its own in the schema's database.
Public Class PromotionLevelTests

    ''' <summary>
    ''' Each test creates its own group through NewGroup, so tests do not read each other's rows;
    ''' the rows stay in the database afterwards.
    ''' </summary>
    Const Page As String = "http://127.0.0.1:8080/Promotions/Promotion_Level.aspx"

    Private Shared Function Sql(ByVal Text As String, ByVal ParamArray Values() As Object) As Object
        ' Each call opens a new connection, and Using closes it; the tests share no connection
        ' with the page.
        Using Cnn As New MySqlConnection("Server=127.0.0.1;Database=pos;Uid=pos;Pwd=pos;CharSet=utf8mb4;SslMode=None")
            Cnn.Open()
            Dim Command As New MySqlCommand(Text, Cnn)
            For i As Integer = 0 To Values.Length - 1
                Command.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            ' ExecuteScalar gives the first column of the first row, or Nothing when there is
            ' none; Activated relies on that for a deleted level. In NewGroup, the INSERT returns
            ' no rows, so the value comes from the SELECT.
            Return Command.ExecuteScalar()
        End Using
    End Function

    Private Shared Function NewGroup(ByVal Name As String) As Integer
        ' LAST_INSERT_ID is read on the same connection as the INSERT, so it is this group's ID
        ' even while other sessions insert.
        Return CInt(Sql("INSERT INTO PromotionPriceGroup (PromotionPriceName) VALUES (@p0); SELECT LAST_INSERT_ID()", Name))
    End Function

    Private Shared Function NewLevel(ByVal GroupID As Integer, ByVal AmountType As Integer, ByVal Activated As Integer, Optional ByVal ToDate As Object = Nothing) As Integer
        ' PromotionLevelID is always 1; the tests use the returned insert ID as the level's
        ' SubPriceGroupID, the value found in the page's URLs.
        Return CInt(Sql("INSERT INTO PromotionLevel (PriceGroupID, PromotionLevelID, PromotionLevelName, AmountType, Activated, PriceToDate) VALUES (@p0, 1, 'Level', @p1, @p2, @p3); SELECT LAST_INSERT_ID()", GroupID, AmountType, Activated, ToDate))
    End Function

    Private Shared Function Activated(ByVal SubPriceGroupID As Integer) As Object
        Return Sql("SELECT Activated FROM PromotionLevel WHERE SubPriceGroupID=@p0", SubPriceGroupID)
    End Function

    'A browser of its own, signed in through the sign-in stand-in when asked
    Private Shared Function Browser(ByVal SignIn As Boolean) As HttpClient
        Dim Client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
        ' The CookieContainer keeps the cookies that SignIn.axd sets, so later requests on this
        ' client are signed in; Wait blocks until the redirect back to the page has been followed.
        If SignIn Then Client.GetStringAsync("http://127.0.0.1:8080/SignIn.axd?User=tester&ReturnUrl=%2FPromotions%2FPromotion_Level.aspx").Wait()
        Return Client
    End Function

    'The table row of a level: the one holding its button URLs
    Private Shared Function Row(ByVal Html As String, ByVal SubPriceGroupID As Integer) As String
        ' Splitting on "</tr>" gives one piece per row; Single throws unless exactly one piece
        ' holds the ID followed by "&amp;NPromotionBaseOn", so ID 5 is never matched by a row for
        ' 50.
        Return Html.Split("</tr>").Single(Function(r) r.Contains("SubPriceGroupID=" & SubPriceGroupID & "&amp;NPromotionBaseOn"))
    End Function

    <Fact>
    Public Sub NotSignedInIsDenied()
        Dim GroupID As Integer = NewGroup("Hidden group")
        NewLevel(GroupID, 0, 1)
        ' Browser(False) carries no cookies, so the page must answer without the group's name or
        ' any table.
        Dim Html As String = Browser(False).GetStringAsync(Page & "?PriceGroupID=" & GroupID).Result
        Assert.Contains("Access Denied", Html)
        Assert.DoesNotContain("Hidden group", Html)
        Assert.DoesNotContain("<table", Html)
    End Sub

    <Fact>
    Public Sub ListsTheLevelsOfAGroup()
        Dim GroupID As Integer = NewGroup("New year")
        Dim Active As Integer = NewLevel(GroupID, 0, 1)
        ' AmountType 100 with an end date 30 days ahead and Activated 0; the row is expected to
        ' show the cross icon.
        Dim Inactive As Integer = NewLevel(GroupID, 100, 0, Today.AddDays(30))
        ' An end date of yesterday makes the row show a red Expired in place of the activation
        ' icon.
        Dim Expired As Integer = NewLevel(GroupID, 0, 1, Today.AddDays(-1))
        ' AmountType 4 makes the row offer a product-selection link with TypeID 6 in place of N/A.
        Dim Products As Integer = NewLevel(GroupID, 4, 0)
        ' NPromotionBaseOn=3 must be carried into the add, edit and delete links checked below.
        Dim Html As String = Browser(True).GetStringAsync(Page & "?PriceGroupID=" & GroupID & "&NPromotionBaseOn=3").Result

        Assert.Contains("<span id=""PromotionPriceName"">New year</span>", Html)
        Assert.Contains("href=""../Promotions/Promotion_Level_Edit.aspx?PriceGroupID=" & GroupID & "&amp;NPromotionBaseOn=3""", Html)
        Dim Query As String = "PriceGroupID=" & GroupID & "&amp;SubPriceGroupID=" & Active
        Assert.Contains("checkbl.gif", Row(Html, Active))
        Assert.Contains(">N/A<", Row(Html, Active))
        ' The activation link always carries the opposite of Activated: 0 here for an active
        ' level, 1 below for an inactive one.
        Assert.Contains("promotion_Level.aspx?action=activation&amp;PriceGroupID=" & GroupID & "&amp;ChangeActivateValue=0&amp;SubPriceGroupID=" & Active, Row(Html, Active))
        Assert.Contains(">ปิดใช้งาน</a>", Row(Html, Active))
        Assert.Contains("promotion_Level_Edit.aspx?" & Query & "&amp;PromotionLevelID=1&amp;NPromotionBaseOn=3", Row(Html, Active))
        ' The page HTML-encodes quotes as &#39; and &quot;, so these strings match the encoded
        ' markup, not the raw script.
        Assert.Contains("onclick=""if (!confirm(&#39;Do you want to remove promotions&#39;)) return false;", Row(Html, Active))
        Assert.Contains("promotion_Level.aspx?action=delete&amp;" & Query & "&amp;NPromotionBaseOn=3&quot;,", Row(Html, Active))

        Assert.Contains("crossbl.gif", Row(Html, Inactive))
        Assert.Contains(">N/A<", Row(Html, Inactive))
        Assert.Contains("ChangeActivateValue=1&amp;SubPriceGroupID=" & Inactive, Row(Html, Inactive))
        Assert.Contains(">เปิดใช้งาน</a>", Row(Html, Inactive))

        Assert.Contains("color:Red;"">Expired<", Row(Html, Expired))
        Assert.DoesNotContain("checkbl.gif", Row(Html, Expired))

        ' Unlike the other links, "&" appears here unencoded.
        Assert.Contains("select_products.aspx?LinkID=" & GroupID & "&TypeID=6&EditID=1", Row(Html, Products))
        Assert.Contains(">เลือกสินค้า</a>", Row(Html, Products))
        Assert.DoesNotContain("N/A", Row(Html, Products))
    End Sub

    <Fact>
    Public Sub RequestsGiveTheirConnectionsBack()
        Dim Client As HttpClient = Browser(True)
        Dim Url As String = Page & "?PriceGroupID=" & NewGroup("Connections")
        Client.GetStringAsync(Url).Wait()
        ' Counts the pos user's server connections, including the one this query itself opens.
        Const Count As String = "SELECT COUNT(*) FROM information_schema.PROCESSLIST WHERE USER='pos'"
        ' One request has already run, so the count covers only the 20 requests that follow.
        Dim Before As Long = CLng(Sql(Count))
        For i As Integer = 1 To 20
            Client.GetStringAsync(Url).Wait()
        Next
        ' At most one extra connection is allowed; if each of the 20 requests kept its connection,
        ' the count would be about 20 above Before.
        Assert.InRange(CLng(Sql(Count)), 0, Before + 1)
    End Sub

    <Fact>
    Public Sub AGroupWithoutLevelsSaysSo()
        ' A group that was just created has no levels.
        Dim Html As String = Browser(True).GetStringAsync(Page & "?PriceGroupID=" & NewGroup("Empty")).Result
        Assert.Contains("ไม่พบโปรโมชั่น !!!", Html)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheLevelAndReturnsToTheList()
        Dim GroupID As Integer = NewGroup("Delete")
        Dim Gone As Integer = NewLevel(GroupID, 0, 1)
        Dim Kept As Integer = NewLevel(GroupID, 0, 0)
        ' The response to the delete request is the refreshed list of the group.
        Dim Html As String = Browser(True).GetStringAsync(Page & "?action=delete&PriceGroupID=" & GroupID & "&SubPriceGroupID=" & Gone).Result
        ' Activated returns Nothing once no row has this SubPriceGroupID.
        Assert.Null(Activated(Gone))
        Assert.Equal(0, CInt(Activated(Kept)))
        ' The "&amp;" suffix keeps the check from matching a longer ID that starts with the same
        ' digits.
        Assert.Contains("SubPriceGroupID=" & Kept & "&amp;", Html)
        Assert.DoesNotContain("SubPriceGroupID=" & Gone & "&amp;", Html)
    End Sub

    <Fact>
    Public Sub ActivationSetsTheLevelsState()
        Dim GroupID As Integer = NewGroup("Activate")
        Dim Level As Integer = NewLevel(GroupID, 0, 0)
        ' Activated is expected to take the value of ChangeActivateValue, and the returned list
        ' shows the new state.
        Dim Html As String = Browser(True).GetStringAsync(Page & "?action=activation&PriceGroupID=" & GroupID & "&ChangeActivateValue=1&SubPriceGroupID=" & Level).Result
        Assert.Equal(1, CInt(Activated(Level)))
        Assert.Contains("checkbl.gif", Row(Html, Level))
    End Sub

    <Fact>
    Public Sub ToLangIDTurnsTheSessionEnglish()
        Dim GroupID As Integer = NewGroup("Language")
        NewLevel(GroupID, 4, 1)
        Dim Client As HttpClient = Browser(True)
        ' Both language links are listed whatever the current language, each with its own
        ' ToLangID.
        Dim Html As String = Client.GetStringAsync(Page & "?PriceGroupID=" & GroupID & "&ToLangID=2").Result
        Assert.Contains("&ToLangID=1"">ไทย</a>", Html)
        Assert.Contains("&ToLangID=2"">English</a>", Html)
        ' There is no ToLangID on this request, so English can only come from the session set by
        ' the previous request on the same client.
        Html = Client.GetStringAsync(Page & "?PriceGroupID=" & GroupID).Result
        ' Heading, label, link and column texts after the switch, including the product-selection
        ' link of the AmountType 4 level.
        For Each Text As String In {">Promotion Levels<", ">Promotion price group:<", ">Add promotion level<", ">Level</th>", ">Delete</th>", ">Deactivate</a>", ">Select products</a>"}
            Assert.Contains(Text, Html)
        Next
    End Sub

    <Fact>
    Public Sub AMissingGroupShowsItsError()
        ' An ID 1000 above a group created just now is taken as one that does not exist; the page
        ' shows the message of reading row 0 from an empty table.
        Dim Html As String = Browser(True).GetStringAsync(Page & "?PriceGroupID=" & (NewGroup("Missing") + 1000)).Result
        Assert.Contains("<div id=""errorMsg"">There is no row at position 0.</div>", Html)
    End Sub

    <Fact>
    Public Sub NonNumericValuesAreIgnored()
        Dim GroupID As Integer = NewGroup("Non numeric")
        Dim Level As Integer = NewLevel(GroupID, 0, 0)
        ' A non-numeric ChangeActivateValue or ToLangID must change nothing: Activated stays 0,
        ' and the page keeps the LangID 1 text that the sign-in put in the session.
        Dim Html As String = Browser(True).GetStringAsync(Page & "?action=activation&PriceGroupID=" & GroupID & "&ChangeActivateValue=x&SubPriceGroupID=" & Level & "&ToLangID=x").Result
        Assert.Equal(0, CInt(Activated(Level)))
        Assert.Contains(">ระดับโปรโมชั่น<", Html)
    End Sub

End Class
