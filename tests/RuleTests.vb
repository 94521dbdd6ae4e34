''' <summary>
''' Checks the stock card query and GetDocumentTypeGroup directly against the database, without the
''' page. One test places documents on both sides of the March 2026 range and in other inventories
''' and materials, then checks which lines come back and the opening sum. The other test points an
''' open connection at information_schema, where neither query's tables exist, so both calls return
''' False with the missing table named in their error text.
''' </summary>
Public Class RuleTests

    Private Shared Function StockCard(ByVal objCnn As MySqlConnection, ByVal materialID As Integer, ByVal dt As DataTable, ByRef errorCode As String) As Boolean
        Return POSInventoryStockCardModule.StockCardModule.CreateStockCardEachMaterailForBackOffice(New POSMySQL.POSControl.CDBUtil, objCnn, "41,42",
            1, 3, 2026, 31, 3, 2026, materialID, Inventory_StockCardDetail.ActionForm.LoadNewDocument, 1, "", dt, errorCode)
    End Function

    <Fact>
    Public Sub OpeningSumsWhatCameBeforeTheFromDateAndBothEndsOfTheRangeAreIncluded()
        Dim materialID As Integer = NewMaterial("M4", "Rice")
        Dim otherID As Integer = NewMaterial("M5", "Oil")
        ' The opening is 8 from R-1 plus −3 from R-2 (type 5 counts negative), giving 5. R-3 is in
        ' inventory 43, outside "41,42"; R-4 belongs to another material; R-7 falls after 31
        ' March. R-5 and R-6, on 1 and 31 March, show that both ends are kept.
        AddDocument(materialID, "R-1", New Date(2026, 1, 10), 1, 41, 8)
        AddDocument(materialID, "R-2", New Date(2026, 2, 28), 5, 42, 3)
        AddDocument(materialID, "R-3", New Date(2026, 2, 27), 1, 43, 50)
        AddDocument(otherID, "R-4", New Date(2026, 2, 27), 1, 41, 60)
        AddDocument(materialID, "R-5", New Date(2026, 3, 1), 1, 41, 2)
        AddDocument(materialID, "R-6", New Date(2026, 3, 31), 5, 42, 1)
        AddDocument(materialID, "R-7", New Date(2026, 4, 1), 1, 41, 70)
        Dim dt As New DataTable
        Using objCnn As New MySqlConnection(ConnectionString)
            Assert.True(StockCard(objCnn, materialID, dt, ""))
        End Using
        Assert.Equal({"1 Opening Balance 0 5.00 kg", "2 R-5 1 2.00 kg", "2 R-6 2 -1.00 kg"},
                     dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r("LineType"), r("DocumentNumber"), r("DocumentTypeGroupID"), r("Display_MovementAmount"), r("Display_UnitName"))))
    End Sub

    <Fact>
    Public Sub AFailedQueryReturnsFalseWithTheError()
        Dim errorCode As String = ""
        Dim errorDesc As String = ""
        Dim groups As New List(Of ClsWebInventory.DocumentTypeGroup_Data)
        Using objCnn As New MySqlConnection(ConnectionString.Replace("Database=stockcard", "Database=information_schema"))
            objCnn.Open()
            Assert.False(StockCard(objCnn, 1, New DataTable, errorCode))
            Assert.False(ClsWebInventory.Documents.GetDocumentTypeGroup(New POSMySQL.POSControl.CDBUtil, objCnn, groups, errorDesc))
        End Using
        Assert.Contains("Materials", errorCode)
        Assert.Contains("DocumentTypeGroup", errorDesc)
        Assert.Empty(groups)
    End Sub
End Class
