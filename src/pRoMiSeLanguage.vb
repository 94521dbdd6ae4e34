Namespace pRoMiSeLanguage

    Public Class Language_Data
        Public Property Lang As String
    End Class

    Public Class pRoMiSeLanguage
        '   ====================================================================
        '   Texts of one page and section in one language, in the file's order
        '   (text = -1 takes every text of the section)
        '   ====================================================================
        Public Shared Function ListLangInfo(ByVal pageID As Integer, ByVal sectionID As Integer, ByVal textID As Integer, ByVal langID As Integer, ByVal langPath As String) As List(Of Language_Data)
            Dim listData As New List(Of Language_Data)
            Dim xmlDoc As New XmlDocument
            Dim xPath As String
            ' The file is read and parsed again on every call. A missing file throws, because
            ' nothing here catches it.
            Using reader As New StreamReader(langPath)
                xmlDoc.Load(reader)
            End Using
            ' The numbers are compared as attribute text, so an attribute written as "01" would
            ' not match 1. The bracket opened here is closed only when the query runs, after the
            ' optional TextID test; when no node matches, the list comes back empty.
            xPath = "//Text[@PageID='" & pageID & "' and @SectionID='" & sectionID & "' and @LangID='" & langID & "'"
            If textID <> -1 Then
                xPath = xPath & " and @TextID='" & textID & "'"
            End If
            For Each node As XmlNode In xmlDoc.SelectNodes(xPath & "]")
                listData.Add(New Language_Data With {.Lang = node.InnerText})
            Next
            Return listData
        End Function
    End Class

End Namespace
