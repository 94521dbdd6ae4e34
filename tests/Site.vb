'   ====================================================================
'   Test helpers: rows of the test's own in the site's database, and the page over HTTP
'   ====================================================================
Public Module Site
    ''' <summary>
    ''' RuleTests swaps "Database=stockcard" for another database, so that text must stay exactly as
    ''' written here.
    ''' </summary>
    Public Const ConnectionString As String = "Server=127.0.0.1;Port=3306;Database=stockcard;Uid=stockcard;Pwd=stockcard;"
    Public Const PageUrl As String = "http://127.0.0.1:8080/StockCardDetail.aspx"

    Public Function Execute(ByVal sqlStatement As String, ParamArray values() As Object) As Integer
        Using objCnn As New MySqlConnection(ConnectionString)
            objCnn.Open()
            Dim cmd As New MySqlCommand(sqlStatement, objCnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
            Return CInt(cmd.LastInsertedId)
        End Using
    End Function

    ''' <summary>
    ''' Every material gets the unit 'kg', which the expected report lines end with.
    ''' </summary>
    Public Function NewMaterial(ByVal code As String, ByVal name As String) As Integer
        Return Execute("INSERT INTO Materials (MaterialCode, MaterialName, UnitName) VALUES (@p0, @p1, 'kg')", code, name)
    End Function

    '   One document of one line; returns the document's ID
    Public Function AddDocument(ByVal materialID As Integer, ByVal number As String, ByVal documentDate As Date, ByVal documentTypeID As Integer, ByVal inventoryID As Integer, ByVal amount As Decimal) As Integer
        Dim documentID As Integer = Execute("INSERT INTO Document (DocumentNumber, DocumentDate, DocumentTypeID, InventoryID) VALUES (@p0, @p1, @p2, @p3)", number, documentDate, documentTypeID, inventoryID)
        Execute("INSERT INTO DocDetail (DocumentID, MaterialID, Amount) VALUES (@p0, @p1, @p2)", documentID, materialID, amount)
        Return documentID
    End Function

    '   The page for March 2026
    Public Function MarchUrl(ByVal materialID As Integer, ByVal groupInvID As String, Optional ByVal langQuery As String = "LangID=1&") As String
        ' langQuery must end with "&" because groupInvID follows it directly. Passing "" leaves
        ' LangID out of the URL.
        Return PageUrl & "?" & langQuery & "groupInvID=" & groupInvID & "&MaterialID=" & materialID & "&MaterialCode=C&MaterialName=N" &
            "&fromDay=1&fromMonth=3&fromYear=2026&toDay=31&toMonth=3&toYear=2026"
    End Function

    Public Function GetPage(ByVal url As String) As String
        Using client As New WebClient With {.Encoding = Text.Encoding.UTF8}
            Return client.DownloadString(url)
        End Using
    End Function

    '   Posts the form that the page rendered, as a browser does, with the given fields changed
    Public Function PostBack(ByVal url As String, ByVal html As String, ParamArray changes() As String) As String
        Dim fields As New Specialized.NameValueCollection
        ' Collects the page's hidden fields, such as view state, and decodes the HTML entities
        ' they were rendered with. The pattern needs type, name, id and value in that order.
        For Each m As Match In Regex.Matches(html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' The selected options of the two lists are matched with their attributes in opposite
        ' orders. When a pattern finds nothing, the field is posted empty.
        fields("ddlDocumentType") = Regex.Match(html, "<option selected=""selected"" value=""([^""]*)"">").Groups(1).Value
        fields("ddlDisplay") = Regex.Match(html, "<option value=""(\d+)"" selected=""selected"">").Groups(1).Value
        ' changes are name, value pairs, so an odd count throws on the missing value.
        For i As Integer = 0 To changes.Length - 1 Step 2
            fields(changes(i)) = changes(i + 1)
        Next
        Using client As New WebClient With {.Encoding = Text.Encoding.UTF8}
            Return Text.Encoding.UTF8.GetString(client.UploadValues(url, fields))
        End Using
    End Function

    '   The report's lines, their cells joined by "|"
    Public Function Lines(ByVal html As String) As String()
        ' Only rows of class row0 or row1 count, and cell text is kept undecoded. Without
        ' Singleline, a row or cell broken across lines is not matched.
        Return Regex.Matches(html, "<tr class=""row[01]"" >(.*?)</tr>").Cast(Of Match).Select(
            Function(row) String.Join("|", Regex.Matches(row.Groups(1).Value, "<td[^>]*>(.*?)</td>").Cast(Of Match).Select(Function(c) c.Groups(1).Value))).ToArray()
    End Function
End Module
