''' <summary>
''' End-to-end tests of the stock card page over HTTP. Each test inserts its own material and
''' documents through Site, loads the page for March 2026, and compares the rendered rows as number,
''' date, document with its type, movement, running balance and unit. Postbacks replay the rendered
''' form to check the document-type filter and paging. The last test checks labels and column
''' headers in two languages.
''' </summary>
Public Class StockCardTests

    <Fact>
    Public Sub StockCardShowsOpeningBalanceAndEachMovementWithItsRunningBalance()
        Dim materialID As Integer = NewMaterial("M&1", "Salt & Pepper")
        Dim prefix As String = "J1-" & materialID & "-"
        ' The opening is R0's 100 from 28 February. R1 adds 20 to give 120, and I1, type 5, takes
        ' 30 to give 90. R2, after 31 March, and R3, in inventory 13 outside "11,12", are left
        ' out.
        AddDocument(materialID, prefix & "R0", New Date(2026, 2, 28), 1, 11, 100)
        AddDocument(materialID, prefix & "R1", New Date(2026, 3, 1), 1, 12, 20)
        AddDocument(materialID, prefix & "I1", New Date(2026, 3, 1), 5, 11, 30)
        AddDocument(materialID, prefix & "R2", New Date(2026, 4, 1), 1, 11, 7)
        AddDocument(materialID, prefix & "R3", New Date(2026, 3, 10), 1, 13, 9)

        Dim html As String = GetPage(PageUrl & "?LangID=1&groupInvID=11,12&MaterialID=" & materialID & "&MaterialCode=M%261&MaterialName=Salt%20%26%20Pepper" &
            "&fromDay=1&fromMonth=3&fromYear=2026&toDay=31&toMonth=3&toYear=2026")

        Assert.Contains("<span id=""lb0"">M&amp;1 : Salt &amp; Pepper</span>", html)
        Assert.Contains("</tr></thead><tbody>", html)
        ' I1 shares R1's date, yet its date cell is expected empty, so a date is shown only on the
        ' first line of each day.
        Assert.Equal({"1||Opening Balance|100.00|100.00|kg",
                      "2|01/03/2026|" & prefix & "R1(Receive)|20.00|120.00|kg",
                      "3||" & prefix & "I1(Issue)|-30.00|90.00|kg"}, Lines(html))
    End Sub

    <Fact>
    Public Sub ChoosingADocumentTypeGroupKeepsTheOpeningLineAndThatGroupsMovements()
        Dim materialID As Integer = NewMaterial("M2", "Sugar")
        Dim prefix As String = "J2-" & materialID & "-"
        AddDocument(materialID, prefix & "R0", New Date(2026, 2, 1), 1, 21, 10)
        AddDocument(materialID, prefix & "R1", New Date(2026, 3, 2), 1, 21, 5)
        AddDocument(materialID, prefix & "I1", New Date(2026, 3, 3), 5, 21, 3)
        AddDocument(materialID, prefix & "T1", New Date(2026, 3, 4), 4, 21, 4)
        Dim url As String = MarchUrl(materialID, "21")
        Dim html As String = GetPage(url)
        ' The groups appear after "--Select--" in ID order, as GetDocumentTypeGroup reads them.
        Assert.Matches("--Select--</option>\s*<option value=""1"">Receipt</option>\s*<option value=""2"">Issue</option>\s*" &
                       "<option value=""3"">Transfer</option>\s*<option value=""4"">Adjustment</option>", html)

        Assert.Contains("__doPostBack(\&#39;ddlDocumentType\&#39;", html)

        ' Group 2 keeps only I1 under the unchanged opening line: 10 − 3 = 7. Posting "-1"
        ' afterwards restores every movement: 10 + 5 − 3 + 4 = 16.
        html = PostBack(url, html, "__EVENTTARGET", "ddlDocumentType", "ddlDocumentType", "2")
        Assert.Equal({"1||Opening Balance|10.00|10.00|kg",
                      "2|03/03/2026|" & prefix & "I1(Issue)|-3.00|7.00|kg"}, Lines(html))

        html = PostBack(url, html, "__EVENTTARGET", "ddlDocumentType", "ddlDocumentType", "-1")
        Assert.Equal({"1||Opening Balance|10.00|10.00|kg",
                      "2|02/03/2026|" & prefix & "R1(Receive)|5.00|15.00|kg",
                      "3|03/03/2026|" & prefix & "I1(Issue)|-3.00|12.00|kg",
                      "4|04/03/2026|" & prefix & "T1(Transfer In)|4.00|16.00|kg"}, Lines(html))
    End Sub

    <Fact>
    Public Sub PickingAPageShowsItAndAPagePastTheLastShowsTheLast()
        Dim materialID As Integer = NewMaterial("M3", "Salt")
        Dim documentID As Integer = AddDocument(materialID, "J3-" & materialID, New Date(2026, 3, 5), 1, 31, 1)
        ' 5002 more lines of 1 make 5003 movements, plus the opening line gives 5004 rows. Page
        ' one holds 5000 rows and page two holds rows 5001 to 5004, ending at a balance of 5003.
        Execute("INSERT INTO DocDetail (DocumentID, MaterialID, Amount) SELECT @p0, @p1, 1 FROM seq_1_to_5002", documentID, materialID)
        Dim url As String = MarchUrl(materialID, "31")
        Dim html As String = GetPage(url)
        Assert.Equal(5000, Lines(html).Length)

        Dim secondPage As String() = Lines(PostBack(url, html, "ddlDisplay", "2"))
        Assert.Equal({"5001", "5004"}, {secondPage.First().Split("|"c)(0), secondPage.Last().Split("|"c)(0)})
        Assert.EndsWith("|1.00|5003.00|kg", secondPage.Last())

        ' Page 9 of 2 falls back to page 2, both in the rows and in the selected option.
        Dim pastLast As String = PostBack(url, html, "ddlDisplay", "9")
        Assert.Equal(secondPage, Lines(pastLast))
        Assert.Contains("<option value=""2"" selected=""selected"">2</option>", pastLast)
    End Sub

    <Fact>
    Public Sub TheLabelsAndColumnHeadersComeInTheUsersLanguage()
        ' Material 0 has no rows, so only labels are checked. With LangID left out, the page
        ' renders the same English texts as with LangID=1.
        For Each english As String In {GetPage(MarchUrl(0, "1", "")), GetPage(MarchUrl(0, "1"))}
            Assert.Contains("<span id=""lb1"">Stock Card</span>", english)
            Assert.Contains("<span id=""lb2"">Document Type</span>", english)
            Assert.Matches(">Date</th>.*>Document</th>.*>Movement</th>.*>Balance</th>.*>Unit</th>", english)
        Next

        Dim thai As String = GetPage(MarchUrl(0, "1", "LangID=2&"))
        Assert.Contains("<span id=""lb1"">บัตรคุมสต็อก</span>", thai)
        Assert.Contains("<span id=""lb2"">ประเภทเอกสาร</span>", thai)
        Assert.Matches(">วันที่</th>.*>เอกสาร</th>.*>เคลื่อนไหว</th>.*>คงเหลือ</th>.*>หน่วย</th>", thai)
    End Sub
End Class
