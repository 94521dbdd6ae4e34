Namespace ClsWebInventory

    ''' <summary>
    ''' One row of the DocumentTypeGroup table, as GetDocumentTypeGroup reads it.
    ''' </summary>
    Public Class DocumentTypeGroup_Data
        Public Property DocumentTypeGroupID As Integer
        Public Property DocumentTypeGroupName As String
    End Class

    Public Class Documents
        '   ====================================================================
        '   Every document type group, in ID order
        '   ====================================================================
        Public Shared Function GetDocumentTypeGroup(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal listTypeGroup As List(Of DocumentTypeGroup_Data), ByRef errorDesc As String) As Boolean
            ' Rows are appended to the caller's list, so the list should start empty. If a read
            ' fails partway, the rows already added stay in it, errorDesc gets the exception
            ' message and the result is False.
            Try
                ' The connection must already be open. The caller owns it, and this method neither
                ' opens nor closes it.
                Dim cmd As New MySqlCommand("SELECT DocumentTypeGroupID, DocumentTypeGroupName FROM DocumentTypeGroup ORDER BY DocumentTypeGroupID", objCnn)
                Using reader As MySqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        listTypeGroup.Add(New DocumentTypeGroup_Data With {.DocumentTypeGroupID = reader.GetInt32(0), .DocumentTypeGroupName = reader.GetString(1)})
                    End While
                End Using
                Return True
            Catch ex As Exception
                errorDesc = ex.Message
                Return False
            End Try
        End Function
    End Class

End Namespace
