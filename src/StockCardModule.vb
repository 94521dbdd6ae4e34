Namespace POSInventoryStockCardModule

    Public Class StockCardModule
        '   ====================================================================
        '   Stock card of one material in a group of inventories (IDs separated by commas):
        '   the opening balance line (LineType 1), then each document line from the from-date
        '   to the to-date in date order, its amount signed by the document type's movement
        '   ====================================================================
        Public Shared Function CreateStockCardEachMaterailForBackOffice(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal groupOFInvID As String,
                ByVal dayFrom As Integer, ByVal monthFrom As Integer, ByVal yearFrom As Integer, ByVal dayTo As Integer, ByVal monthTo As Integer, ByVal yearTo As Integer,
                ByVal materialID As Integer, ByVal actionForm As Integer, ByVal langID As Integer, ByVal sessionID As String, ByVal dt As DataTable, ByRef errorCode As String) As Boolean
            Dim sqlStatement As String
            ' Movement holds every line of the material in the listed inventories up to the
            ' to-date, each amount multiplied by its type's MovementInStock. The opening line sums
            ' the part dated before the from-date, and IFNULL gives 0 when there is none; the
            ' second select keeps the rest. In the rule test, +8 and −3 before 1 March give an
            ' opening of 5. Both selects take the unit from Materials, so an unknown material ID
            ' yields no rows at all.
            sqlStatement = "WITH Movement AS (SELECT d.DocumentDate, d.DocumentNumber, t.DocumentTypeName, t.DocumentTypeGroupID, dd.Amount * t.MovementInStock AS Amount, dd.DocDetailID " &
                "   FROM DocDetail dd INNER JOIN Document d ON d.DocumentID = dd.DocumentID " &
                "   INNER JOIN DocumentType t ON t.DocumentTypeID = d.DocumentTypeID " &
                "   WHERE dd.MaterialID = @MaterialID AND FIND_IN_SET(d.InventoryID, @InvID) > 0 AND d.DocumentDate <= @ToDate) " &
                "SELECT 1 AS LineType, NULL AS DocumentDate, 'Opening Balance' AS DocumentNumber, '' AS DocumentTypeName, 0 AS DocumentTypeGroupID, " &
                " IFNULL((SELECT SUM(Amount) FROM Movement WHERE DocumentDate < @FromDate), 0) AS Display_MovementAmount, " &
                " m.UnitName AS Display_UnitName, 0 AS DocDetailID FROM Materials m WHERE m.MaterialID = @MaterialID " &
                "UNION ALL " &
                "SELECT 2, mv.DocumentDate, mv.DocumentNumber, mv.DocumentTypeName, mv.DocumentTypeGroupID, mv.Amount, m.UnitName, mv.DocDetailID " &
                " FROM Movement mv INNER JOIN Materials m ON m.MaterialID = @MaterialID WHERE mv.DocumentDate >= @FromDate " &
                "ORDER BY LineType, DocumentDate, DocDetailID"
            Try
                Dim cmd As New MySqlCommand(sqlStatement, objCnn)
                ' FIND_IN_SET matches whole comma-separated items, so the IDs must be written
                ' without spaces, as in "41,42". Inventory 4 would not match "41".
                cmd.Parameters.AddWithValue("@InvID", groupOFInvID)
                cmd.Parameters.AddWithValue("@MaterialID", materialID)
                ' The dates are built inside Try, so an impossible day or month, such as 31
                ' February, ends in False with the exception message instead of throwing.
                cmd.Parameters.AddWithValue("@FromDate", New Date(yearFrom, monthFrom, dayFrom))
                cmd.Parameters.AddWithValue("@ToDate", New Date(yearTo, monthTo, dayTo))
                Dim adapter As New MySqlDataAdapter(cmd)
                ' Fill adds the rows to the caller's table and creates its columns if they are
                ' missing; rows already in the table are kept.
                adapter.Fill(dt)
                Return True
            Catch ex As Exception
                errorCode = ex.Message
                Return False
            End Try
        End Function
    End Class

End Namespace
