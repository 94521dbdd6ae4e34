#Region "Using"

Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient


Imports System.Xml
Imports pRoMiSeLanguage

#End Region

Partial Class Inventory_StockCardDetail
    Inherits System.Web.UI.Page

#Region "VB Class Control Declaration"
    ''' <summary>
    ''' Opens the connection in Page_Load. The same object is then passed to the stock card module
    ''' and to the document type group lookup.
    ''' </summary>
    Private objDB As New POSMySQL.POSControl.CDBUtil
    ''' <summary>
    ''' Opened at the start of every request in Page_Load and closed in Page_Unload. FormatParam,
    ''' the stock card module and GetDocumentTypeGroup all receive this same connection in between.
    ''' </summary>
    Private objCnn As New MySqlConnection
    Private xUtilsFunc As New POSMySQL.POSControl.UtilityFunction
    ''' <summary>
    ''' Filled by FormatParam in Page_Load from langID and the open connection.
    ''' </summary>
    Private formatObject As New POSMySQL.POSControl.FormatClass
    '   ==================================
    '   Declare some variables for this page
    '   ==================================
    Private Zero As Decimal = 0
    ''' <summary>
    ''' Reset to the en-US culture on every request in Page_Load.
    ''' </summary>
    Private InvC As System.Globalization.CultureInfo
    ''' <summary>
    ''' SetLanguage fills this twice with two different lists, and the second list replaces the
    ''' first.
    ''' </summary>
    Private ListLangData As New List(Of Language_Data)


#End Region

    ''' <summary>
    ''' Only LoadNewDocument is used here; ShowStockcardDetail passes it to the stock card module.
    ''' </summary>
    Public Enum ActionForm
        LoadOldDocument = 1
        LoadNewDocument = 2
    End Enum

    '   ====================================================================
    '   Declare some parameters which pass by URL
    '   ====================================================================
    Private InvId As Integer = 1
    ''' <summary>
    ''' Replaced by the LangID query value when one is given. It selects the language texts and the
    ''' format parameters, and it is also passed to the stock card build.
    ''' </summary>
    Private langID As Integer = 1
    ''' <summary>
    ''' StaffID and StaffRoleID keep these defaults when they are missing from the query string. A
    ''' value that is present but not numeric makes CInt throw.
    ''' </summary>
    Private staffID As Integer = 2
    Private staffRoleID As Integer = 2
    Private documentID As Integer = 0
    Private documentShopID As Integer = 0
    Private requestFormID As String = "0"
    Private documentTypeID As Integer = 0
    Private RequestDocumentTypeID As Integer = 0
    Private TranferDocumentTypeID As Integer = 3
    Private headHQOrBranch As Integer = 0
    Private pms_url As String = ""
    ''' <summary>
    ''' Each request opens the connection, reads the query-string parameters and loads the label
    ''' texts, in that order. ShowDocumentGroupType must run before the first ShowReport, because
    ''' ShowReport reads the selected value of ddlDocumentType.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The connection must be open before FormatParam and any report call below use it.
        objCnn = objDB.EstablishConnection()
        Dim fromDate As Date
        Dim toDate As Date

        Dim selInvtype As String = ""
        If Request.QueryString("LangID") IsNot Nothing Then
            langID = CInt(Request.QueryString("LangID"))
        End If
        If Request.QueryString("StaffID") IsNot Nothing Then
            staffID = CInt(Request.QueryString("StaffID"))
        End If
        If Request.QueryString("StaffRoleID") IsNot Nothing Then
            staffRoleID = CInt(Request.QueryString("StaffRoleID"))
        End If
        Dim selInvID As String = ""
        Dim materialID As Integer = 0
        selInvID = Request.QueryString("groupInvID")
        ' Both dates are built from six separate query values. A missing or non-numeric part makes
        ' CInt throw, and an impossible day or month makes the Date constructor throw, so the page
        ' never reaches the report.
        fromDate = New Date(CInt(Request.QueryString("fromYear")), CInt(Request.QueryString("fromMonth")), CInt(Request.QueryString("fromDay")))
        toDate = New Date(CInt(Request.QueryString("toYear")), CInt(Request.QueryString("toMonth")), CInt(Request.QueryString("toDay")))
        materialID = 0
        ' MaterialID falls back to 0 when it is absent or not numeric.
        If IsNumeric(Request.QueryString("MaterialID")) Then
            materialID = CInt(Request.QueryString("MaterialID"))
        End If
        ' This runs before ShowReport because the report's column headers are copied from the lh
        ' labels that SetLanguage fills.
        SetLanguage()

        '   ====================================================================
        '   Format parameter
        '   ====================================================================
        xUtilsFunc.FormatParam(formatObject, langID, objCnn)
        InvC = New System.Globalization.CultureInfo("en-US")
        ' On the first request the dropdown is filled and page 1 is drawn. On a postback the
        ' report is redrawn here only when a numeric ddlDisplay was posted. A change of document
        ' type is redrawn by ddlDocumentType_SelectedIndexChanged instead.
        If Not Page.IsPostBack Then
            ShowDocumentGroupType()
            ShowReport(selInvID, materialID, fromDate, toDate)
        End If
        ' The pager select built in ShowReport posts the form with this field on change. The
        ' report is then rebuilt with the page the user picked.
        If Request.Form("ddlDisplay") IsNot Nothing AndAlso IsNumeric(Request.Form("ddlDisplay")) Then
            ShowReport(selInvID, materialID, fromDate, toDate)
        End If
    End Sub

    ''' <summary>
    ''' Loads texts from Language02.xml in the Resources folder of the application path. The first
    ''' list feeds lb1 to lb5 and the second feeds lh1 to lh5. Any exception, such as a missing file
    ''' or a list too short for an index, is swallowed, and the labels keep whatever text they
    ''' already had.
    ''' </summary>
    Public Sub SetLanguage()
        Try

            Dim xmlFileName As String
            Dim xmlPath As String
            Dim langPath As String


            xmlFileName = "Language02.xml"
            xmlPath = Request.PhysicalApplicationPath
            langPath = xmlPath & "\Resources\"
            langPath = langPath & xmlFileName

            '   ============================================================
            '   Get Language data for this page
            '   ============================================================
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10012, 2, -1, langID, langPath)

            ' The lists are read by position. Reordering entries in the language file moves text
            ' onto different labels.
            lb1.Text = ListLangData(9).Lang
            lb2.Text = ListLangData(10).Lang
            lb3.Text = ListLangData(11).Lang
            lb4.Text = ListLangData(12).Lang
            lb5.Text = ListLangData(13).Lang


            '   Get language data for this page

            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10012, 3, -1, langID, langPath)

            ' These texts become the report's column headers. lh5 takes entry 2, which comes
            ' before the entries used by lh1 to lh4.
            lh1.Text = ListLangData(3).Lang
            lh2.Text = ListLangData(4).Lang
            lh3.Text = ListLangData(5).Lang
            lh4.Text = ListLangData(6).Lang
            lh5.Text = ListLangData(2).Lang

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the page, gets the prepared rows from ShowStockcardDetail, and writes an HTML table
    ''' with a page selector into responseText. Any earlier content there is replaced.
    ''' </summary>
    Sub ShowReport(ByVal selInvID As String, ByVal materialID As Integer, ByVal fromDate As Date, ByVal toDate As Date)
        Dim dt As New DataTable
        Dim currentPage As Integer
        ' With no posted ddlDisplay the page is 1. A numeric posted value is used as it is, and
        ' otherwise the query-string value is tried.
        If Request.Form("ddlDisplay") Is Nothing Then
            currentPage = 1
        Else

            If IsNumeric(Request.Form("ddlDisplay")) Then
                currentPage = CInt(Request.Form("ddlDisplay"))
            Else
                If IsNumeric(Request.QueryString("ddlDisplay")) Then
                    currentPage = CInt(Request.QueryString("ddlDisplay"))
                End If
            End If
        End If
        Dim viewDocumenttypeGroupID As String = ""
        ' Each page holds up to 5000 rows.
        Dim itemPerpage As Integer = 5000
        Dim i As Integer
        Dim count As Integer = 0
        Dim maxPages As Integer = 0
        Dim startRow As Integer = 0
        Dim endRow As Integer = 0
        ' -1 is the value ShowDocumentGroupType gives the "--Select--" item, so it means no filter
        ' and becomes an empty string.
        If ddlDocumentType.SelectedValue = -1 Then
            viewDocumenttypeGroupID = ""
        Else
            viewDocumenttypeGroupID = ddlDocumentType.SelectedValue
        End If
        ' The heading is built from MaterialCode and MaterialName in the query string and
        ' HTML-encoded before display.
        lb0.Text = Server.HtmlEncode(Request.QueryString("MaterialCode") + " : " + Request.QueryString("MaterialName"))
        dt = ShowStockcardDetail(selInvID, viewDocumenttypeGroupID, materialID, fromDate.Day, fromDate.Month, fromDate.Year, toDate.Day, toDate.Month, toDate.Year)
        Dim z As Integer
        Dim builder As New StringBuilder
        builder.Append("<table class=""adminlist"" cellspacing=""1"">")
        builder.Append("<thead>")
        builder.Append("<tr style=""height:30px;"">")
        builder.Append("<th style=""width:5%;"">#</th>")
        ' The header texts from the language file are inserted without encoding.
        builder.Append("<th nowrap=""nowrap"" style=""width:15%;"">" & lh1.Text & "</th>")
        builder.Append("<th nowrap=""nowrap"" >" & lh2.Text & "</th>")
        builder.Append("<th nowrap=""nowrap"" style=""width:15%;"">" & lh3.Text & "</th>")
        builder.Append("<th nowrap=""nowrap"" style=""width:15%;"">" & lh4.Text & "</th>")
        builder.Append("<th nowrap=""nowrap"" style=""width:15%;"">" & lh5.Text & "</th>")
        builder.Append("</tr>")
        builder.Append("</thead>")

        builder.Append("<tbody>")

        ' Example: 12001 rows give maxPages = Ceiling(12001/5000) = 3. Page 2 covers rows 5000 to
        ' 9999, and page 3 covers rows 10000 to 12000. A requested page above 3 is clamped to page
        ' 3. With no rows maxPages stays 0 and the body stays empty.
        If dt.Rows.Count > 0 Then
            count = dt.Rows.Count
            maxPages = CInt(Math.Ceiling(count / itemPerpage))

            'setup startRow and endRow
            If currentPage > maxPages Then
                currentPage = maxPages
                startRow = (maxPages - 1) * itemPerpage
            Else
                startRow = (currentPage - 1) * itemPerpage
            End If

            If currentPage = maxPages Then
                endRow = count - 1
            Else
                endRow = startRow + (itemPerpage - 1)
            End If

            '   Set you background for your row table here (normally, we use 2 background colors in order to create even & odd effect )
            Dim k As Integer

            '   Build html content inside TD tag ( loop each item in arrValue to get value )

            'add row here
            For z = startRow To endRow
                ' k starts at 0, so the first row gets class row1 and the classes then alternate.
                If k = 0 Then
                    builder.Append("<tr class=""row1"" >")
                    k = 1
                Else
                    builder.Append("<tr class=""row0"" >")
                    k = 0
                End If
                ' The # column shows z+1, so numbering continues across pages instead of
                ' restarting on each page.
                builder.Append("<td style=""text-align:center;"">" & CStr(z + 1) & "</td>")
                ' Every cell value is converted to a string and HTML-encoded.
                builder.Append("<td>" & Server.HtmlEncode(Convert.ToString(dt.Rows(z)("DocumentDate"))) & "</td>")
                builder.Append("<td>" & Server.HtmlEncode(Convert.ToString(dt.Rows(z)("DocumentNumber"))) & "</td>")
                builder.Append("<td>" & Server.HtmlEncode(Convert.ToString(dt.Rows(z)("MovementAmount"))) & "</td>")
                builder.Append("<td>" & Server.HtmlEncode(Convert.ToString(dt.Rows(z)("CurrentAmount"))) & "</td>")
                builder.Append("<td>" & Server.HtmlEncode(Convert.ToString(dt.Rows(z)("UnitName"))) & "</td>")
                builder.Append("</tr>")
            Next
        End If


        builder.Append("</tbody>")
        builder.Append("<tfoot>")
        builder.Append("<tr>")
        builder.Append("<td colspan=""6"">")
        builder.Append("<div class=""pagination"">")
        ' The onchange handler submits the form. Its name, ddlDisplay, is the key that Page_Load
        ' and ShowReport read from Request.Form.
        builder.Append("<select name=""ddlDisplay"" id=""ddlDisplay"" style=""width:50px;"" onchange=""submit()"">")

        ' One option is written per page, with the current page selected. There are no options
        ' when the result has no rows.
        For i = 1 To maxPages
            If i = currentPage Then
                builder.Append("<option value=""" & CStr(i) & """ selected=""selected"">" & CStr(i) & "</option>")
            Else
                builder.Append("<option value=""" & CStr(i) & """>" & CStr(i) & "</option>")
            End If
        Next

        builder.Append("</select>")
        builder.Append("</div>")
        builder.Append("</td>")
        builder.Append("</tr>")
        builder.Append("</tfoot>")
        builder.Append("</table>")
        responseText.InnerHtml = builder.ToString

    End Sub

    ''' <summary>
    ''' Asks the stock card module to build the movements for one material and date range into dt,
    ''' keyed by the session ID. It then copies them into a five-column table with a running
    ''' balance. If the module returns False, an empty table with only the columns is returned.
    ''' </summary>
    Function ShowStockcardDetail(ByVal groupOFInvID As String, ByVal viewDocumenttypeGroupID As String, ByVal materialID As Integer, ByVal dayFrom As Integer, ByVal monthFrom As Integer, ByVal yearFrom As Integer, ByVal dayTo As Integer, ByVal monthTo As Integer, ByVal yearTo As Integer) As DataTable

        Dim fromDate As New Date(yearFrom, monthFrom, dayFrom)
        Dim toDate As New Date(yearTo, monthTo, dayTo)
        Dim dt As New DataTable
        Dim dtNew As New DataTable
        Dim openBalance As Decimal = 0
        Dim balance As Decimal = 0
        Dim docDate As Date
        Dim SessionID As String = ""
        Dim ErrorCode As String
        Dim valueOld As Decimal = 0
        SessionID = Session.SessionID

        ErrorCode = ""
        Dim dr As DataRow
        dtNew.Clear()
        ' Columns added by name only are String columns, so amounts are stored in them as text.
        dtNew.Columns.Add("DocumentDate")
        dtNew.Columns.Add("DocumentNumber")
        dtNew.Columns.Add("MovementAmount")
        dtNew.Columns.Add("CurrentAmount")
        dtNew.Columns.Add("UnitName")
        ' ErrorCode is passed to the module, but its value is not read after the call.
        If POSInventoryStockCardModule.StockCardModule.CreateStockCardEachMaterailForBackOffice(objDB, objCnn, groupOFInvID, dayFrom, monthFrom, yearFrom, dayTo, monthTo, yearTo, materialID, ActionForm.LoadNewDocument, langID, SessionID, dt, ErrorCode) Then
            Dim beginNumberText As String = lb3.Text
            Dim exportText As String = lb4.Text
            Dim returnText As String
            returnText = lb5.Text
            ' DataTable.Select with an In list keeps the chosen group and always group 0. For
            ' example, choosing 4 gives "DocumentTypeGroupID In(0,4)". Under a filter the running
            ' balance sums only the kept rows.
            If viewDocumenttypeGroupID <> "" Then
                Dim expression As String
                expression = "DocumentTypeGroupID In(0," + viewDocumenttypeGroupID + ")"
                Dim foundRows() As DataRow
                foundRows = dt.Select(expression)
                Dim z As Integer
                ' An upper bound of 0 or more means at least one row matched.
                If foundRows.GetUpperBound(0) >= 0 Then
                    For z = 0 To foundRows.Length - 1
                        dr = dtNew.NewRow
                        ' A LineType 1 row starts the running total. Its amount is shown as both
                        ' the movement and the current amount, and it has no date.
                        If foundRows(z)("LineType") = 1 Then
                            openBalance = foundRows(z)("Display_MovementAmount")
                            valueOld = foundRows(z)("Display_MovementAmount")
                            dr("DocumentDate") = ""
                            dr("DocumentNumber") = foundRows(z)("DocumentNumber")
                            dr("MovementAmount") = foundRows(z)("Display_MovementAmount")
                            dr("CurrentAmount") = foundRows(z)("Display_MovementAmount")
                            dr("UnitName") = foundRows(z)("Display_UnitName")
                        Else
                            ' docDate starts at the default Date value. A date is shown only when
                            ' it differs from the last date shown, so three rows on the same day
                            ' show the date once, on the first of them.
                            If docDate = foundRows(z)("DocumentDate") Then
                                dr("DocumentDate") = ""
                            Else
                                dr("DocumentDate") = Format(foundRows(z)("DocumentDate"), "dd/MM/yyyy")
                                docDate = foundRows(z)("DocumentDate")
                            End If
                            dr("DocumentNumber") = foundRows(z)("DocumentNumber") & "(" & foundRows(z)("DocumentTypeName") & ")"
                            dr("MovementAmount") = foundRows(z)("Display_MovementAmount")
                            ' Example: an opening amount of 100 followed by movements of -30 and
                            ' +50 gives current amounts of 70 and then 120.
                            dr("CurrentAmount") = valueOld + foundRows(z)("Display_MovementAmount")
                            dr("UnitName") = foundRows(z)("Display_UnitName")
                            valueOld = valueOld + foundRows(z)("Display_MovementAmount")
                            balance = balance + foundRows(z)("Display_MovementAmount")
                        End If
                        dtNew.Rows.Add(dr)
                    Next
                End If
            Else
                ' The unfiltered branch applies the same opening and running-balance rules to
                ' every row from the module.
                If dt.Rows.Count > 0 Then
                    Dim z As Integer
                    For z = 0 To dt.Rows.Count - 1
                        dr = dtNew.NewRow
                        If dt.Rows(z)("LineType") = 1 Then
                            openBalance = dt.Rows(z)("Display_MovementAmount")
                            valueOld = dt.Rows(z)("Display_MovementAmount")
                            dr("DocumentDate") = ""
                            dr("DocumentNumber") = dt.Rows(z)("DocumentNumber")
                            dr("MovementAmount") = dt.Rows(z)("Display_MovementAmount")
                            dr("CurrentAmount") = dt.Rows(z)("Display_MovementAmount")
                            dr("UnitName") = dt.Rows(z)("Display_UnitName")
                        Else
                            If docDate = dt.Rows(z)("DocumentDate") Then
                                dr("DocumentDate") = ""
                            Else
                                dr("DocumentDate") = Format(dt.Rows(z)("DocumentDate"), "dd/MM/yyyy")
                                docDate = dt.Rows(z)("DocumentDate")
                            End If
                            dr("DocumentNumber") = dt.Rows(z)("DocumentNumber") & "(" & dt.Rows(z)("DocumentTypeName") & ")"
                            dr("MovementAmount") = dt.Rows(z)("Display_MovementAmount")
                            dr("CurrentAmount") = valueOld + dt.Rows(z)("Display_MovementAmount")
                            dr("UnitName") = dt.Rows(z)("Display_UnitName")
                            valueOld = valueOld + dt.Rows(z)("Display_MovementAmount")
                            balance = balance + dt.Rows(z)("Display_MovementAmount")
                        End If
                        dtNew.Rows.Add(dr)
                    Next

                End If
            End If
        End If
        '   ====================================================================
        Return dtNew
    End Function

    ''' <summary>
    ''' Fills the dropdown from GetDocumentTypeGroup and then inserts "--Select--" with value -1 at
    ''' position 0. The insert happens whether or not the lookup succeeds, so on failure that item
    ''' is the only entry.
    ''' </summary>
    Public Sub ShowDocumentGroupType()
        Dim listTypeGroup As New List(Of ClsWebInventory.DocumentTypeGroup_Data)
        ddlDocumentType.Items.Clear()
        Dim errorDesc As String = ""
        If ClsWebInventory.Documents.GetDocumentTypeGroup(objDB, objCnn, listTypeGroup, errorDesc) = True Then
            Dim i As Integer
            Dim item As ListItem
            For i = 0 To listTypeGroup.Count - 1
                item = New ListItem
                item.Text = listTypeGroup.Item(i).DocumentTypeGroupName
                item.Value = listTypeGroup.Item(i).DocumentTypeGroupID
                ddlDocumentType.Items.Add(item)
            Next i
        End If
        ddlDocumentType.Items.Insert(0, "--Select--")
        ddlDocumentType.Items(0).Value = -1
    End Sub
#Region "Unload event"
    ''' <summary>
    ''' Closes the connection that Page_Load opened for this request.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        '   ==================================================================
        '   Close Database Connection
        '   ==================================================================
        objCnn.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Page_Load keeps the parameters in local variables, so they are read again from the query
    ''' string here. The report is then redrawn with the newly selected document type group.
    ''' </summary>
    Protected Sub ddlDocumentType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlDocumentType.SelectedIndexChanged
        Dim selInvID As String = ""
        Dim fromDate As Date
        Dim toDate As Date

        selInvID = Request.QueryString("groupInvID")
        fromDate = New Date(CInt(Request.QueryString("fromYear")), CInt(Request.QueryString("fromMonth")), CInt(Request.QueryString("fromDay")))
        toDate = New Date(CInt(Request.QueryString("toYear")), CInt(Request.QueryString("toMonth")), CInt(Request.QueryString("toDay")))
        Dim materialID As Integer = 0
        materialID = 0
        If IsNumeric(Request.QueryString("MaterialID")) Then
            materialID = CInt(Request.QueryString("MaterialID"))
        End If
        ShowReport(selInvID, materialID, fromDate, toDate)
    End Sub
End Class
