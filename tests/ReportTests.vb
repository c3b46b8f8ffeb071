Imports System.Web.UI.WebControls
Imports InventoryReportClass
Imports InventoryReportClass.Cls_Report_Transfer_Receipt

'The data layer as the page calls it, against the sample data that .ci/run loads
Public Class ReportTests
    ''' <summary>
    ''' One connection, opened when the class is first used, is shared by every test and every call
    ''' to Run.
    ''' </summary>
    Shared ReadOnly Conn As MySql.Data.MySqlClient.MySqlConnection = New POSMySQL.POSControl.CDBUtil().EstablishConnection("127.0.0.1", "inventory")

    ''' <summary>
    ''' Runs Prepare_Report the way the page does. The defaults cover all of December 2026, written
    ''' day first, and all four statuses, and -1 for the material and vendor IDs leaves that filter
    ''' off. It returns only the Show table.
    ''' </summary>
    Shared Function Run(ByVal ReportDoc As Report_Document, ByVal ReportBy As Report_By_Type, Optional ByVal Sum As Boolean = False, Optional ByVal Status As String = "1,2,3,4",
                        Optional ByVal StartDate As String = "1/12/2026", Optional ByVal EndDate As String = "31/12/2026", Optional ByVal ProLevelID As Integer = 1, Optional ByVal ToProLevel As String = "",
                        Optional ByVal MaterialGroupID As Integer = -1, Optional ByVal MaterialDeptID As Integer = -1, Optional ByVal MaterialID As Integer = -1,
                        Optional ByVal VendorGroupID As Integer = -1, Optional ByVal VendorShopID As Integer = -1, Optional ByVal VendorID As Integer = -1) As DataTable
        Dim Msg As String = ""
        Dim Ds As New DataSet
        ' Prepare_Report takes ReportBy before ReportDoc, the reverse of Run's own order. Passing
        ' Msg as the assertion message puts the report's own error text in any failure.
        Assert.True(New Cls_Report_Transfer_Receipt().Prepare_Report(Conn, ReportBy, ReportDoc, Status, Sum, "BillDateTest", "BillLastCostTest", MaterialGroupID, MaterialDeptID, MaterialID,
                                                                  VendorGroupID, VendorShopID, VendorID, ProLevelID, ToProLevel, StartDate, EndDate, Msg, Ds), Msg)
        ' Show and Report must be built row for row, so a row added to one table alone fails here
        ' before any test looks at the content.
        Assert.Equal(Ds.Tables("Show").Rows.Count, Ds.Tables("Report").Rows.Count)
        Return Ds.Tables("Show")
    End Function

    Shared Function Column(ByVal t As DataTable, ByVal Name As String) As String
        ' DBNull gives an empty string, so a blank separator row shows as an empty entry. In
        ' "Total,,Pork", the empty entry is the blank row after a group total.
        Return String.Join(",", From r As DataRow In t.Rows Select Value = r(Name).ToString())
    End Function

    Shared Function Columns(ByVal t As DataTable) As String
        ' Gives the column names in table order, so these assertions also pin the column order.
        Return String.Join(",", From c As DataColumn In t.Columns Select c.ColumnName)
    End Function

    'Document numbers of the lines, in order, without the total and blank rows
    Shared Function Docs(ByVal t As DataTable) As String
        ' Distinct keeps the order in which numbers are first seen. An empty table gives "".
        Return String.Join(",", (From r As DataRow In t.Rows Where Not IsDBNull(r("DocumentNumber")) Select Value = r("DocumentNumber").ToString()).Distinct())
    End Function

    Shared Function Row(ByVal t As DataTable, ByVal Field As String, ByVal Value As String) As DataRow
        ' Returns the first matching row and throws if there is none.
        Return t.Select(Field & " = '" & Value & "'")(0)
    End Function

    <Fact>
    Public Sub ShowAllOfTransferBillsGroupsWithTotalsAndGrandTotal()
        Dim t As DataTable = Run(Report_Document.TransferBill, Report_By_Type.Vendor)
        Assert.Equal("DocumentDate,DocumentNumber,Location,VendorName,MaterialCode,MaterialName,UnitName,Amount,PricePerUnit,TotalPrice,Discount,NetPrice,LastCost,TotalLastCost", Columns(t))
        Assert.Equal("Cola,Water,Total,,Pork,Chicken,Cabbage,Total,,Chicken,Pork,Total,,Grand Total", Column(t, "MaterialName"))
        Assert.Equal("Cool Drinks,Cool Drinks,,,Farm Fresh,Farm Fresh,Farm Fresh,,,Green Valley,Green Valley,,,", Column(t, "VendorName"))
        Assert.Equal("01/12/2026", t.Rows(4)("DocumentDate"))
        Assert.Equal(1385D, CDec(t.Rows(7)("TotalPrice")))
        Dim Grand As DataRow = t.Rows(13)
        ' NetPrice is TotalPrice less Discount here: 2749 - 72 = 2677.
        Assert.Equal({105D, 2749D, 72D, 2677D, 760D}, {CDec(Grand("Amount")), CDec(Grand("TotalPrice")), CDec(Grand("Discount")), CDec(Grand("NetPrice")), CDec(Grand("TotalLastCost"))})
    End Sub

    <Fact>
    Public Sub ShowAllOfTransfersOutGroupsByTheOtherLocation()
        Dim t As DataTable = Run(Report_Document.TransferOut, Report_By_Type.Location)
        Assert.Equal("DocumentDate,DocumentNumber,Location,ToLocation,MaterialCode,MaterialName,UnitName,Amount,LastCost,TotalLastCost", Columns(t))
        Assert.Equal("Bar,,,Kitchen,Kitchen,,,", Column(t, "ToLocation"))
        Assert.Equal("Cola,Total,,Pork,Chicken,Total,,Grand Total", Column(t, "MaterialName"))
        Assert.Equal(780D, CDec(t.Rows(7)("TotalLastCost")))
    End Sub

    <Fact>
    Public Sub ShowAllOfAdjustmentsTakesEveryAdjustmentType()
        Dim t As DataTable = Run(Report_Document.AddReduce, Report_By_Type.Document)
        Assert.Equal("DocumentDate,DocumentNumber,Location,MaterialCode,MaterialName,DocumentTypeName,UnitName,Amount,PricePerUnit,TotalPrice,LastCost,TotalLastCost", Columns(t))
        Assert.Equal("Adjust Add,,,Adjust Reduce,Adjust Reduce,,,", Column(t, "DocumentTypeName"))
        Assert.Equal(8D, CDec(t.Rows(7)("Amount")))
    End Sub

    <Fact>
    Public Sub SummaryHasOneRowAGroupThenGrandTotal()
        Dim t As DataTable = Run(Report_Document.TransferBill, Report_By_Type.Vendor, Sum:=True)
        Assert.Equal("VendorName,Amount,TotalPrice,Discount,NetPrice,TotalLastCost", Columns(t))
        Assert.Equal("Cool Drinks,Farm Fresh,Green Valley,Grand Total", Column(t, "VendorName"))
        Assert.Equal("72.00,23.00,10.00,105.00", Column(t, "Amount"))
        ' Grouping by DocumentDate gives one summary row per date, in date order.
        Assert.Equal("01/12/2026,03/12/2026,05/12/2026,Grand Total", Column(Run(Report_Document.TransferBill, Report_By_Type.DocumentDate, Sum:=True), "DocumentDate"))
    End Sub

    <Fact>
    Public Sub FiltersNarrowTheLines()
        Assert.Equal("TB-002", Docs(Run(Report_Document.TransferBill, Report_By_Type.Document, Status:="1")))
        Assert.Equal("TB-003", Docs(Run(Report_Document.TransferBill, Report_By_Type.Document, Status:="3,4")))
        Assert.Equal("TB-002,TB-003", Docs(Run(Report_Document.TransferBill, Report_By_Type.Document, StartDate:="3/12/2026", EndDate:="5/12/2026")))
        Assert.Equal("TB-004", Docs(Run(Report_Document.TransferBill, Report_By_Type.Document, ProLevelID:=2)))
        Assert.Equal("TO-002", Docs(Run(Report_Document.TransferOut, Report_By_Type.Document, ToProLevel:="3")))
        Assert.Equal("TI-001", Docs(Run(Report_Document.TransferIn, Report_By_Type.Document, ToProLevel:="2")))
        Assert.Equal("TB-002", Docs(Run(Report_Document.TransferBill, Report_By_Type.Document, MaterialGroupID:=2)))
        ' Filtering on a department leaves only the Cabbage line. The group's Total, blank and
        ' Grand Total rows are still added around it.
        Assert.Equal("Cabbage,Total,,Grand Total", Column(Run(Report_Document.TransferBill, Report_By_Type.Document, MaterialDeptID:=2), "MaterialName"))
        Assert.Equal("TB-001,TB-003", Docs(Run(Report_Document.TransferBill, Report_By_Type.Document, MaterialID:=1)))
        Assert.Equal("TB-002", Docs(Run(Report_Document.TransferBill, Report_By_Type.Document, VendorGroupID:=2)))
        Assert.Equal("TB-003", Docs(Run(Report_Document.TransferBill, Report_By_Type.Document, VendorID:=2, VendorShopID:=1)))
        ' A shop with no documents gives an empty list rather than an error.
        Assert.Equal("", Docs(Run(Report_Document.TransferBill, Report_By_Type.Document, VendorShopID:=2)))
    End Sub

    <Fact>
    Public Sub LastCostIsThePriceOfTheLatestReceiptUpToTheDocumentDate()
        Dim t As DataTable = Run(Report_Document.TransferBill, Report_By_Type.Document, MaterialID:=1)
        Assert.Equal("0.00,,,100.00,,,", Column(t, "LastCost"))
        Assert.Equal(400D, CDec(t.Rows(3)("TotalLastCost")))
        ' Adjustment documents get LastCost by the same rule, here 110.00 for M001.
        Assert.Equal("110.00", Row(Run(Report_Document.AddReduce, Report_By_Type.Document), "MaterialCode", "M001")("LastCost").ToString())
    End Sub

    <Fact>
    Public Sub UnreadableDateGivesFalseWithAMessage()
        For Each Dates As String() In {New String() {"2026-12-01", "31/12/2026"}, New String() {"1/12/2026", "32/12/2026"}}
            Dim Msg As String = ""
            Dim Ds As New DataSet
            Assert.False(New Cls_Report_Transfer_Receipt().Prepare_Report(Conn, Report_By_Type.Vendor, Report_Document.TransferBill, "1,2,3,4", False, "BillDateTest", "BillLastCostTest", -1, -1, -1, -1, -1, -1, 1, "", Dates(0), Dates(1), Msg, Ds))
            Assert.NotEqual("", Msg)
        Next
    End Sub

    <Fact>
    Public Sub EmptyResultKeepsItsColumns()
        Dim t As DataTable = Run(Report_Document.SendBack, Report_By_Type.Vendor, StartDate:="1/1/2026", EndDate:="30/11/2026")
        Assert.Equal(0, t.Rows.Count)
        Assert.Equal(14, t.Columns.Count)
        Assert.Equal("MaterialName,Amount,TotalPrice,Discount,NetPrice,TotalLastCost", Columns(Run(Report_Document.SendBack, Report_By_Type.Material, Sum:=True, StartDate:="1/1/2026", EndDate:="30/11/2026")))
    End Sub

    <Fact>
    Public Sub ListsGetTheAllItemAndTheChosenValue()
        Dim Func As New ClsFunction
        Dim Sql As New ClsSql
        Dim Cbo As New DropDownList
        Func.AddDataTableIntoCbo(Sql.SearchProLevelID(Conn, "1", 1), Cbo, "ProductLevelName", "ProductLevelID", 3, True, 1)
        Assert.Equal({"-1", "2", "3"}, From i As ListItem In Cbo.Items Select i.Value)
        Assert.Equal({"-- Not Specified --", "3"}, {Cbo.Items(0).Text, Cbo.SelectedValue})
        Func.AddDataTableIntoCbo(Sql.SearchVendorGroup(Conn, 1), Cbo, "VendorGroupName", "VendorGroupID", 9, True, 0)
        Assert.Equal({"-- All --", "-1"}, {Cbo.SelectedItem.Text, Cbo.SelectedValue})
        Func.AddDataTableIntoCbo(Sql.SearchVendorGroup(Conn, 1), Cbo, "VendorGroupName", "VendorGroupID", 9, False, 0)
        Assert.Equal({"Fresh Market", "1"}, {Cbo.SelectedItem.Text, Cbo.SelectedValue})
    End Sub
End Class
