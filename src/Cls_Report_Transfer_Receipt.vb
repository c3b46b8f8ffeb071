Imports System.Data
Imports System.Globalization
Imports MySql.Data.MySqlClient

Namespace InventoryReportClass
    ''' <summary>
    ''' Prepare_Report runs the queries and then passes the sorted lines to MakeShowAll or
    ''' MakeSummary, which build their totals with NewTotalRow and AddToTotal.
    ''' </summary>
    Public Class Cls_Report_Transfer_Receipt
        ''' <summary>
        ''' GroupField falls back to DocumentDate for any value it does not list.
        ''' </summary>
        Public Enum Report_By_Type
            Vendor = 1
            Document = 2
            DocumentDate = 3
            Location = 4
            Material = 5
        End Enum

        ''' <summary>
        ''' Prepare_Report sends each value, except AddReduce, as the DocumentTypeID to match, and
        ''' ReceiveTransfer = 2 is also the type that the last-cost lookup reads.
        ''' </summary>
        Public Enum Report_Document
            TransferBill = 1
            ReceiveTransfer = 2
            SendBack = 3
            TransferOut = 4
            TransferIn = 5
            AddReduce = 6
        End Enum

        ''' <summary>
        ''' All queries of this class share this one instance.
        ''' </summary>
        Private ClsSql As New ClsSql()

        'Columns of the show all table for each report
        Private Function ShowColumns(ByVal ReportDoc As Report_Document) As String()
            ' Each name must be a column alias of the Lines query, because MakeShowAll copies
            ' values and types by name. Transfers between locations carry no vendor or price
            ' columns.
            Select Case ReportDoc
                Case Report_Document.TransferOut, Report_Document.TransferIn
                    Return {"DocumentDate", "DocumentNumber", "Location", "ToLocation", "MaterialCode", "MaterialName", "UnitName", "Amount", "LastCost", "TotalLastCost"}
                Case Report_Document.AddReduce
                    Return {"DocumentDate", "DocumentNumber", "Location", "MaterialCode", "MaterialName", "DocumentTypeName", "UnitName", "Amount", "PricePerUnit", "TotalPrice", "LastCost", "TotalLastCost"}
                Case Else
                    Return {"DocumentDate", "DocumentNumber", "Location", "VendorName", "MaterialCode", "MaterialName", "UnitName", "Amount", "PricePerUnit", "TotalPrice", "Discount", "NetPrice", "LastCost", "TotalLastCost"}
            End Select
        End Function

        'Field that the report groups by
        Private Function GroupField(ByVal ReportBy As Report_By_Type, ByVal ReportDoc As Report_Document) As String
            ' Location groups transfers out and in by their destination, and every other report by
            ' its own location.
            Select Case ReportBy
                Case Report_By_Type.Vendor
                    Return "VendorName"
                Case Report_By_Type.Document
                    Return "DocumentNumber"
                Case Report_By_Type.Location
                    If ReportDoc = Report_Document.TransferOut Or ReportDoc = Report_Document.TransferIn Then
                        Return "ToLocation"
                    End If
                    Return "Location"
                Case Report_By_Type.Material
                    Return "MaterialName"
                Case Else
                    Return "DocumentDate"
            End Select
        End Function

        ''' <summary>
        ''' Returns False with Msg set on a bad date. Otherwise it fills Ds with a "Show" and a
        ''' "Report" table of the same rows. Status is a comma list for FIND_IN_SET, and
        ''' DateLastCost and BillLastCost name the temporary tables.
        ''' </summary>
        Public Function Prepare_Report(ByVal Conn As MySqlConnection, ByVal ReportBy As Report_By_Type, ByVal ReportDoc As Report_Document, ByVal Status As String, ByVal SelectBtnSum As Boolean, ByVal DateLastCost As String, ByVal BillLastCost As String, ByVal MaterialGroupID As Integer, ByVal MaterialDeptID As Integer, ByVal MaterialID As Integer, ByVal VendorGroupID As Integer, ByVal VendorShopID As Integer, ByVal VendorID As Integer, ByVal ProLevelID As Integer, ByVal ToProLevel As String, ByVal StartDate As String, ByVal EndDate As String, ByRef Msg As String, ByRef Ds As DataSet) As Boolean
            Dim FromDate, ToDate As Date
            ' With the d/M/yyyy format, "1/12/2026" and "31/12/2026" parse, while "2026-12-01"
            ' fails. Both dates come out at midnight.
            If Not Date.TryParseExact(StartDate, "d/M/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, FromDate) Then
                Msg = "Start date is not a date (d/M/yyyy): " & StartDate
                Return False
            End If
            If Not Date.TryParseExact(EndDate, "d/M/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, ToDate) Then
                Msg = "End date is not a date (d/M/yyyy): " & EndDate
                Return False
            End If

            ' The enum value becomes a one-element list, so TransferOut gives "4"; AddReduce is
            ' replaced by the list of every add-or-reduce type.
            Dim DocType As String = CStr(CInt(ReportDoc))
            If ReportDoc = Report_Document.AddReduce Then
                DocType = ClsSql.SearchDocumentTypeIDAddReduce(Conn)
            End If
            ' The temporary-table query and the line query both use this Where, so the cost table
            ' holds a row for every material and date pair that a line needs.
            Dim Where As String = " WHERE FIND_IN_SET(d.DocumentTypeID, @DocType) AND FIND_IN_SET(d.DocumentStatus, @Status) AND d.DocumentDate BETWEEN @StartDate AND @EndDate AND d.ProductLevelID = @ProLevelID" & _
                " AND (@MaterialGroupID = -1 OR md.MaterialGroupID = @MaterialGroupID) AND (@MaterialDeptID = -1 OR m.MaterialDeptID = @MaterialDeptID) AND (@MaterialID = -1 OR dd.MaterialID = @MaterialID)"
            ' Vendor filters apply only to the three vendor documents, and the destination filter
            ' applies only when a destination is chosen. AddReduce gets neither.
            Select Case ReportDoc
                Case Report_Document.TransferOut, Report_Document.TransferIn
                    If ToProLevel <> "" Then
                        Where &= " AND d.ToProductLevelID = @ToProLevel"
                    End If
                Case Report_Document.TransferBill, Report_Document.ReceiveTransfer, Report_Document.SendBack
                    Where &= " AND (@VendorGroupID = -1 OR v.VendorGroupID = @VendorGroupID) AND (@VendorID = -1 OR d.VendorID = @VendorID) AND (@VendorShopID = -1 OR d.VendorShopID = @VendorShopID)"
            End Select
            ' The LEFT JOIN keeps documents that have no vendor, leaving VendorName NULL. The
            ' vendor must also belong to the document's VendorShopID.
            Dim From As String = " FROM Document d INNER JOIN DocDetail dd ON dd.DocumentID = d.DocumentID INNER JOIN Materials m ON m.MaterialID = dd.MaterialID" & _
                " INNER JOIN MaterialDept md ON md.MaterialDeptID = m.MaterialDeptID LEFT JOIN Vendors v ON v.VendorID = d.VendorID AND v.ShopID = d.VendorShopID"
            ' One array serves both queries, so it holds every name whether or not the current
            ' Where uses it.
            Dim Params As Object() = {"@DocType", DocType, "@Status", Status, "@StartDate", FromDate, "@EndDate", ToDate, "@ProLevelID", ProLevelID, "@MaterialGroupID", MaterialGroupID, "@MaterialDeptID", MaterialDeptID, "@MaterialID", MaterialID, _
                "@ToProLevel", ToProLevel, "@VendorGroupID", VendorGroupID, "@VendorID", VendorID, "@VendorShopID", VendorShopID}

            'Last cost: the lines' document dates, then the price of the last received transfer up to that date
            Dim DateTable As String = "`" & DateLastCost & "`"
            Dim CostTable As String = "`" & BillLastCost & "`"
            ' Temporary tables live as long as the connection, so dropping them first stops a
            ' CREATE on a reused connection from failing on a leftover table.
            ClsSql.GetTable(Conn, "DROP TEMPORARY TABLE IF EXISTS " & DateTable & ", " & CostTable)
            ' DISTINCT keeps one row per material and date, so each last cost is looked up only
            ' once.
            ClsSql.GetTable(Conn, "CREATE TEMPORARY TABLE " & DateTable & " SELECT DISTINCT dd.MaterialID, d.DocumentDate" & From & Where, Params)
            ' For each pair, the cost is the unit price of the latest received transfer on or
            ' before that date, with the highest DocDetailID breaking ties, and 0 when there is
            ' none. If Pork came in at 10 on 1/12 and at 12 on 5/12, a line on 3/12 costs 10 and
            ' one on 5/12 costs 12.
            ClsSql.GetTable(Conn, "CREATE TEMPORARY TABLE " & CostTable & " SELECT t.MaterialID, t.DocumentDate, IFNULL((SELECT r.PricePerUnit FROM DocDetail r INNER JOIN Document rd ON rd.DocumentID = r.DocumentID" & _
                " WHERE rd.DocumentTypeID = @ReceiveTransfer AND r.MaterialID = t.MaterialID AND rd.DocumentDate <= t.DocumentDate ORDER BY rd.DocumentDate DESC, r.DocDetailID DESC LIMIT 1), 0) AS LastCost FROM " & DateTable & " t", "@ReceiveTransfer", CInt(Report_Document.ReceiveTransfer))

            Dim GroupBy As String = GroupField(ReportBy, ReportDoc)
            ' The DocumentDate alias is formatted text, which would sort "02/01/2026" before
            ' "15/12/2025", so date grouping orders by the real column instead.
            Dim OrderBy As String = If(GroupBy = "DocumentDate", "d.DocumentDate", GroupBy)
            ' The line totals are rounded to two places. With Amount 3, PricePerUnit 10 and
            ' Discount 5, TotalPrice is 30, NetPrice is 25, and TotalLastCost is 3 × LastCost.
            Dim Lines As DataTable = ClsSql.GetTable(Conn, "SELECT DATE_FORMAT(d.DocumentDate, '%d/%m/%Y') AS DocumentDate, d.DocumentNumber, pl.ProductLevelName AS Location, tl.ProductLevelName AS ToLocation, v.VendorName," & _
                " m.MaterialCode, m.MaterialName, t.DocumentTypeName, m.UnitName, CAST(dd.Amount AS DECIMAL(18,2)) AS Amount, CAST(dd.PricePerUnit AS DECIMAL(18,2)) AS PricePerUnit, CAST(dd.Amount * dd.PricePerUnit AS DECIMAL(18,2)) AS TotalPrice," & _
                " CAST(dd.Discount AS DECIMAL(18,2)) AS Discount, CAST(dd.Amount * dd.PricePerUnit - dd.Discount AS DECIMAL(18,2)) AS NetPrice, CAST(c.LastCost AS DECIMAL(18,2)) AS LastCost, CAST(dd.Amount * c.LastCost AS DECIMAL(18,2)) AS TotalLastCost" & _
                From & " INNER JOIN DocumentType t ON t.DocumentTypeID = d.DocumentTypeID INNER JOIN ProductLevel pl ON pl.ProductLevelID = d.ProductLevelID LEFT JOIN ProductLevel tl ON tl.ProductLevelID = d.ToProductLevelID" & _
                " INNER JOIN " & CostTable & " c ON c.MaterialID = dd.MaterialID AND c.DocumentDate = d.DocumentDate" & Where & " ORDER BY " & OrderBy & ", d.DocumentDate, d.DocumentNumber, dd.DocDetailID", Params)
            ' The tables are dropped here, once Lines has been read.
            ClsSql.GetTable(Conn, "DROP TEMPORARY TABLE IF EXISTS " & DateTable & ", " & CostTable)

            Dim Show As DataTable
            If SelectBtnSum Then
                Show = MakeSummary(Lines, GroupBy)
            Else
                Show = MakeShowAll(Lines, GroupBy, ShowColumns(ReportDoc))
            End If
            Show.TableName = "Show"
            ' A DataTable can belong to only one DataSet, so the second table is a separate copy
            ' of the same rows.
            Dim Report As DataTable = Show.Copy()
            Report.TableName = "Report"
            Ds = New DataSet
            Ds.Tables.Add(Show)
            Ds.Tables.Add(Report)
            Msg = ""
            Return True
        End Function

        ''' <summary>
        ''' Only these columns are summed, and any of them missing from the output table, such as
        ''' Discount for transfers, is skipped.
        ''' </summary>
        Private ReadOnly SumColumns As String() = {"Amount", "TotalPrice", "Discount", "NetPrice", "TotalLastCost"}

        'Lines in groups, each followed by its Total and a blank row, then the Grand Total
        Private Function MakeShowAll(ByVal Lines As DataTable, ByVal GroupBy As String, ByVal Columns As String()) As DataTable
            ' The input must already be sorted by the group field, because a group ends where the
            ' next line's value differs.
            Dim Show As New DataTable
            For Each Name As String In Columns
                ' The Lines column types are kept, so the Decimal sums stay Decimal.
                Show.Columns.Add(Name, Lines.Columns(Name).DataType)
            Next
            If Lines.Rows.Count = 0 Then
                ' With no lines, the result has no Total or Grand Total rows.
                Return Show
            End If
            Dim GroupTotal As DataRow = Nothing
            ' The Grand Total row is built first so every line adds to it, and it is added at the
            ' end.
            Dim GrandTotal As DataRow = NewTotalRow(Show, "MaterialName", "Grand Total")
            For i As Integer = 0 To Lines.Rows.Count - 1
                Dim Line As DataRow = Lines.Rows(i)
                If GroupTotal Is Nothing Then
                    ' Each group's Total row is created at its first line and added after its last
                    ' one.
                    GroupTotal = NewTotalRow(Show, "MaterialName", "Total")
                End If
                Dim dr As DataRow = Show.NewRow()
                For Each Name As String In Columns
                    dr(Name) = Line(Name)
                Next
                Show.Rows.Add(dr)
                AddToTotal(GroupTotal, GrandTotal, Line)
                ' Groups A, A, B give the rows A1, A2, Total, blank, B1, Total, blank, Grand
                ' Total. Equals also treats two NULL values as the same group, since DBNull has a
                ' single instance.
                If i = Lines.Rows.Count - 1 OrElse Not Lines.Rows(i + 1)(GroupBy).Equals(Line(GroupBy)) Then
                    Show.Rows.Add(GroupTotal)
                    Dim Blank As DataRow = Show.NewRow()
                    ' Setting one cell keeps the row visibly empty, while all its other cells stay
                    ' NULL.
                    Blank("MaterialName") = ""
                    Show.Rows.Add(Blank)
                    GroupTotal = Nothing
                End If
            Next
            Show.Rows.Add(GrandTotal)
            Return Show
        End Function

        'One row per value of the group field, then the Grand Total
        Private Function MakeSummary(ByVal Lines As DataTable, ByVal GroupBy As String) As DataTable
            Dim Show As New DataTable
            ' The group column is text because every group field, including the formatted date, is
            ' a string alias.
            Show.Columns.Add(GroupBy, GetType(String))
            For Each Name As String In SumColumns
                Show.Columns.Add(Name, GetType(Decimal))
            Next
            If Lines.Rows.Count = 0 Then
                Return Show
            End If
            Dim GroupTotal As DataRow = Nothing
            Dim GrandTotal As DataRow = NewTotalRow(Show, GroupBy, "Grand Total")
            For Each Line As DataRow In Lines.Rows
                ' This relies on sorted input as well, so a value that comes back later would
                ' start a second row.
                If GroupTotal Is Nothing OrElse Not GroupTotal(GroupBy).Equals(Line(GroupBy)) Then
                    GroupTotal = NewTotalRow(Show, GroupBy, Line(GroupBy))
                    ' A row is added as soon as its group starts. Later additions still show
                    ' because the table holds the same DataRow.
                    Show.Rows.Add(GroupTotal)
                End If
                AddToTotal(GroupTotal, GrandTotal, Line)
            Next
            Show.Rows.Add(GrandTotal)
            Return Show
        End Function

        ''' <summary>
        ''' The sum columns that exist start at 0, so the first += adds to a number instead of NULL.
        ''' </summary>
        Private Function NewTotalRow(ByVal Show As DataTable, ByVal NameColumn As String, ByVal Name As Object) As DataRow
            Dim dr As DataRow = Show.NewRow()
            dr(NameColumn) = Name
            For Each Column As String In SumColumns
                If Show.Columns.Contains(Column) Then
                    dr(Column) = 0D
                End If
            Next
            Return dr
        End Function

        Private Sub AddToTotal(ByVal GroupTotal As DataRow, ByVal GrandTotal As DataRow, ByVal Line As DataRow)
            For Each Column As String In SumColumns
                If GroupTotal.Table.Columns.Contains(Column) Then
                    ' Both values are Object, so the addition is late-bound on the Decimal values.
                    GroupTotal(Column) += Line(Column)
                    GrandTotal(Column) += Line(Column)
                End If
            Next
        End Sub
    End Class
End Namespace
