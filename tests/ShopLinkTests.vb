' Runs against the site and MariaDB that ../start.sh starts, on shops 901-905 and questions 9001-9002 of its own.
Public Class ShopLinkTests
    Const Url = "Question_ShopLink.aspx?QDDID=9001"
    Shared ReadOnly Client As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this reseeds before every test; the test's own
    ''' rows are deleted first, so reruns start from the same state.
    ''' </summary>
    Public Sub New()
        Exec("DELETE FROM productlevel WHERE productlevelid BETWEEN @p0 AND @p1", 901, 905)
        Exec("DELETE FROM QuestionShopLink WHERE QDDID IN (@p0, @p1)", 9001, 9002)
        ' The second and third tuple values fill the last two productlevel columns; 903 and 904
        ' each set one of them to 1, which is why they must not appear on the page.
        For Each s In {(901, 0, 0), (902, 0, 0), (903, 1, 0), (904, 0, 1), (905, 0, 0)}
            Exec("INSERT INTO productlevel VALUES (@p0, @p1, @p2, @p3, @p4)", s.Item1, "T" & s.Item1, "สาขา" & s.Item1, s.Item2, s.Item3)
        Next
        Exec("INSERT INTO QuestionShopLink VALUES (@p0, @p1), (@p2, @p3)", 9001, 901, 9002, 902)
        ' Linking shop 905 fails in the database
        Exec("CREATE OR REPLACE TRIGGER Fail905 BEFORE INSERT ON QuestionShopLink FOR EACH ROW IF NEW.ShopID = 905 THEN SIGNAL SQLSTATE '45000'; END IF")
    End Sub

    <Fact>
    Public Sub ShowsShopsWithLinkedOnesTicked()
        Dim html = Client.GetStringAsync(Url).Result
        Dim shops = Boxes(html)
        Assert.Contains("T901:สาขา901", html)
        Assert.Contains("T902:สาขา902", html)
        ' Shops 903 and 904 must not be rendered as boxes at all.
        Assert.False(shops.ContainsKey("903") OrElse shops.ContainsKey("904"))
        Assert.True(shops("901").Checked)
        ' 902 is linked only to question 9002, so it is unticked on 9001's page.
        Assert.False(shops("902").Checked)
    End Sub

    <Fact>
    Public Sub SaveThroughUpdatePanelKeepsOnlyTickedShops()
        Dim html = Client.GetStringAsync(Url).Result
        ' HtmlDecode turns &amp; in each src back into &, so the script URLs the partial postback
        ' depends on are fetched exactly.
        For Each m As Match In Regex.Matches(html, "src=""(/ScriptResource\.axd[^""]+)""")
            Assert.True(Client.GetAsync(Net.WebUtility.HtmlDecode(m.Groups(1).Value)).Result.IsSuccessStatusCode)
        Next
        Dim result = Post(html, True, "902")
        Assert.Equal("902", Links(9001))
        ' Question 9002 still shows "902", which shows that saving 9001 leaves other questions'
        ' links alone.
        Assert.Equal("902", Links(9002))
        Assert.Contains("บันทึกข้อมูลเรียบร้อยแล้ว", result)
        Assert.True(Boxes(result)("902").Checked)
        Assert.False(Boxes(result)("901").Checked)
    End Sub

    <Fact>
    Public Sub SaveWithNothingTickedWarnsAndChangesNothing()
        Dim result = Post(Client.GetStringAsync(Url).Result, False)
        Assert.Contains("ต้องเลือกอยากน้อย 1 สาขา", result)
        ' 9001 still links only to 901, so nothing was deleted before the warning.
        Assert.Equal("901", Links(9001))
    End Sub

    <Fact>
    Public Sub SaveThatFailsInTheDatabaseSaysSoWithoutTheException()
        Dim result = Post(Client.GetStringAsync(Url).Result, False, "905")
        Assert.Contains("บันทึกข้อมูลไม่สำเร็จ", result)
        Assert.DoesNotContain("MySqlException", result)
    End Sub

    Private Shared Function Exec(sql As String, ParamArray values() As Object) As Object
        Using cnn As New MySqlConnection("server=localhost;database=pos;uid=pos;pwd=pos;charset=utf8mb4")
            cnn.Open()
            Dim cmd As New MySqlCommand(sql, cnn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Function Links(QDDID As Integer) As String
        ' Gives sorted IDs joined by commas, e.g. "901,902"; with no rows GROUP_CONCAT gives NULL,
        ' which Convert.ToString turns into "".
        Return Convert.ToString(Exec("SELECT GROUP_CONCAT(ShopID ORDER BY ShopID) FROM QuestionShopLink WHERE QDDID = @p0", QDDID))
    End Function

    ' ckShop's check boxes by value: their field name and whether they are ticked
    Private Shared Function Boxes(html As String) As Dictionary(Of String, (Name As String, Checked As Boolean))
        Dim result As New Dictionary(Of String, (Name As String, Checked As Boolean))
        ' The pattern depends on the rendered attribute order (type, name, optional checked,
        ' value); group 2 matching means the box is ticked.
        For Each m As Match In Regex.Matches(html, "type=""checkbox"" name=""([^""]+)""( checked=""checked"")? value=""([^""]+)""")
            result(m.Groups(3).Value) = (m.Groups(1).Value, m.Groups(2).Success)
        Next
        Return result
    End Function

    ' Presses btnSave on the page with these shops ticked, as a partial postback of UpdatePanel1 or a plain one
    Private Shared Function Post(page As String, throughUpdatePanel As Boolean, ParamArray ticked() As String) As String
        Dim form As New Dictionary(Of String, String)
        ' Carries over hidden fields such as view state so the server accepts the postback.
        For Each m As Match In Regex.Matches(page, "type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = m.Groups(2).Value
        Next
        For Each shop In ticked
            ' Sends only ticked boxes, under their field names, as a browser does; a shop that is
            ' not on the page throws KeyNotFoundException.
            form(Boxes(page)(shop).Name) = shop
        Next
        form("btnSave") = "บันทึก"
        Dim request As New HttpRequestMessage(HttpMethod.Post, Url)
        If throughUpdatePanel Then
            ' The "panel|trigger" value, __ASYNCPOST and this header make ASP.NET answer with a
            ' partial-update response for UpdatePanel1.
            form("ScriptManager1") = "UpdatePanel1|btnSave"
            form("__ASYNCPOST") = "true"
            request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        End If
        request.Content = New FormUrlEncodedContent(form)
        ' Returns the body whatever the status code, so the tests can assert on error text.
        Return Client.SendAsync(request).Result.Content.ReadAsStringAsync().Result
    End Function
End Class
