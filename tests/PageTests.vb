'The page's jobs over HTTP, as a browser posts them, against the site that .ci/run starts
Public Class PageTests
    ''' <summary>
    ''' Picks the report, sets the vendor group back to All (-1), and shows December 2026 with the
    ''' dates in the d/M/yyyy form that Prepare_Report parses.
    ''' </summary>
    Shared Function ShowAll(ByVal Report As String) As PageClient
        Dim Page As New PageClient
        Page.Post("DdlSelectReport", "", "DdlSelectReport", Report)
        Page.Post("DDlVendorGroup", "", "DDlVendorGroup", "-1")
        Page.Click("BtnShowData", "TxtStartDate", "1/12/2026", "TxtEndDate", "31/12/2026")
        Return Page
    End Function

    ''' <summary>
    ''' The lists are filled on the first GET, with All items at the top, and both dates are set to
    ''' today.
    ''' </summary>
    <Fact>
    Public Sub OpenFillsEveryListAndToday()
        Dim Page As New PageClient
        Assert.Equal({"Main Store", "Kitchen", "Bar"}, Page.Options("DDlProLevel"))
        Assert.Equal({"-- All --", "Beverage", "Food"}, Page.Options("DDlGrpMaterial"))
        Assert.Equal({"-- All --", "Cabbage", "Chicken", "Cola", "Pork", "Water"}, Page.Options("DDlMaterial"))
        Assert.Equal({"-- All --", "Fresh Market", "Drink Supplier"}, Page.Options("DDlVendorGroup"))
        Assert.Equal({"-- All --", "Farm Fresh", "Green Valley", "Sunny Farm"}, Page.Options("DdlVendor"))
        Assert.Equal({"Goods sent back", "Received transfers", "Transfers out (summary)", "Transfers in (summary)", "Transfer bills", "Stock adjustments"}, Page.Options("DdlSelectReport"))
        Assert.Equal({"By document date", "By material", "By document", "By vendor"}, Page.Options("DdlReportType"))
        Assert.Equal({"-- All --", "Approve", "Save"}, Page.Options("DdlStatus"))
        Assert.Equal("Transfer / Receipt Report", Page.Text("lblHeader"))
        ' The date is built with no leading zeros, as in d/M/yyyy.
        Dim Today As String = Date.Now.Day & "/" & Date.Now.Month & "/" & Date.Now.Year
        Assert.Equal(Today, PageClient.Attr(Page.Tag("TxtStartDate"), "value"))
        Assert.Equal(Today, PageClient.Attr(Page.Tag("TxtEndDate"), "value"))
    End Sub

    ''' <summary>
    ''' Report "4" (TransferOut) shows the destination list and disables both vendor lists, which
    ''' ASP.NET marks with the aspNetDisabled class.
    ''' </summary>
    <Fact>
    Public Sub ChoosingAReportSetsItsLists()
        Dim Page As New PageClient
        Page.Post("DdlSelectReport", "", "DdlSelectReport", "4")
        Assert.Equal({"-- Not Specified --", "Kitchen", "Bar"}, Page.Options("DDlToProLevel"))
        Assert.Equal({"From location", "To location"}, {Page.Text("lbllocation"), Page.Text("LblToProLevel")})
        Assert.Equal({"aspNetDisabled", "aspNetDisabled"}, {PageClient.Attr(Page.Tag("DDlVendorGroup"), "class"), PageClient.Attr(Page.Tag("DdlVendor"), "class")})
        Assert.Equal(3, Page.Options("DdlStatus").Length)
        ' Choosing Kitchen as the source drops it from the destination list, as SearchProLevelID
        ' leaves out the given location.
        Page.Post("DDlProLevel", "", "DDlProLevel", "2")
        Assert.Equal({"-- Not Specified --", "Main Store", "Bar"}, Page.Options("DDlToProLevel"))
        ' Back on transfer bills there are four status options, the vendor lists are enabled, and
        ' the destination list is not rendered.
        Page.Post("DdlSelectReport", "", "DdlSelectReport", "1")
        Assert.Equal(4, Page.Options("DdlStatus").Length)
        Assert.Null(PageClient.Attr(Page.Tag("DDlVendorGroup"), "class"))
        Assert.DoesNotContain("DDlToProLevel", Page.Html)
    End Sub

    ''' <summary>
    ''' Choosing a group narrows the departments and materials, and choosing a department narrows
    ''' the materials again.
    ''' </summary>
    <Fact>
    Public Sub ChoicesNarrowTheListsBelowThem()
        Dim Page As New PageClient
        Page.Post("DDlGrpMaterial", "", "DDlGrpMaterial", "1")
        Assert.Equal({"-- All --", "Meat", "Vegetable"}, Page.Options("DDLDeptMaterial"))
        Assert.Equal({"-- All --", "Cabbage", "Chicken", "Pork"}, Page.Options("DDlMaterial"))
        Page.Post("DDLDeptMaterial", "", "DDLDeptMaterial", "2")
        Assert.Equal({"-- All --", "Cabbage"}, Page.Options("DDlMaterial"))
        Page.Post("DDlVendorGroup", "", "DDlVendorGroup", "2")
        Assert.Equal({"-- All --", "Aqua Pure", "Cool Drinks", "Jo's Fizz"}, Page.Options("DdlVendor"))
    End Sub

    ''' <summary>
    ''' The summary puts one row per vendor, sorted by name, and leaves out document lines. A range
    ''' with no documents shows the empty message.
    ''' </summary>
    <Fact>
    Public Sub ShowAllSummaryAndNoResult()
        Dim Page As PageClient = ShowAll("1")
        Assert.Contains("TB-001", Page.Html)
        Assert.Contains(">Total<", Page.Html)
        Page.Click("BtnShowSum")
        Assert.Matches(">Cool Drinks<(.|\n)*>Farm Fresh<(.|\n)*>Green Valley<(.|\n)*>Grand Total<", Page.Html)
        Assert.DoesNotContain("TB-001", Page.Html)
        Page.Click("BtnShowData", "TxtStartDate", "1/1/2026", "TxtEndDate", "2/1/2026")
        Assert.Contains("NO RESULT FOUND!", Page.Html)
    End Sub

    ''' <summary>
    ''' "Page$2" is the GridView paging argument. The Grand Total, the last row, falls on page two.
    ''' </summary>
    <Fact>
    Public Sub GridPagesToPageTwo()
        Dim Page As PageClient = ShowAll("1")
        Assert.Contains("TB-002", Page.Html)
        Assert.DoesNotContain("Grand Total", Page.Html)
        Page.Post("GrView", "Page$2")
        Assert.Contains("Grand Total", Page.Html)
        Assert.DoesNotContain("TB-002", Page.Html)
    End Sub

    ''' <summary>
    ''' The report page reads the rows and the header that this session stored. Its name is the
    ''' Report_Document enum name for report "2".
    ''' </summary>
    <Fact>
    Public Sub ReportListsTheGridsRows()
        Dim Page As PageClient = ShowAll("2")
        Page.Click("BtnReport")
        Assert.Contains("window.open('ShowReportCrystal.aspx')", Page.Html)
        Dim Report As String = Page.Get("ShowReportCrystal.aspx")
        Assert.Matches("ReceiveTransfer(.|\n)*1/12/2026 - 31/12/2026(.|\n)*Anna Store", Report)
        Assert.Matches(">RT-002<(.|\n)*>Cola<(.|\n)*>RT-001<(.|\n)*>Pork<(.|\n)*>Chicken<(.|\n)*>Grand Total<", Report)
    End Sub

    ''' <summary>
    ''' The pop-up starts hidden. It searches codes starting with "V01", then re-sorts by name, then
    ''' does a contains search in group 1. Selecting with empty fields raises the page's alert, and
    ''' a valid choice narrows DdlVendor and hides the pop-up again.
    ''' </summary>
    <Fact>
    Public Sub VendorPopUpSearchesAndSelects()
        Dim Page As New PageClient
        Assert.Contains("display:none", PageClient.Attr(Page.Tag("Pnl2"), "style"))
        Page.Click("BtnShowVendor")
        Assert.DoesNotContain("display:none", If(PageClient.Attr(Page.Tag("Pnl2"), "style"), ""))
        Page.Click("BtnSearch", "RdoSelect", "0", "DdlSearchBy", "0", "DdlOrderBy", "0", "TxtSearch", "V01")
        Assert.Matches(">V010<(.|\n)*>V011<(.|\n)*>V012<", Page.Html)
        Assert.Contains("value=(&#39;Jo\u0027s Fizz&#39;);", Page.Html)
        Page.Click("BtnSearch", "DdlOrderBy", "1")
        Assert.Matches(">Aqua Pure<(.|\n)*>Cool Drinks<(.|\n)*>Jo&#39;s Fizz<", Page.Html)
        Page.Click("BtnSearch", "RdoSelect", "1", "DdlSearchBy", "1", "DdlvendorGroup1", "1", "TxtSearch", "Farm")
        Assert.Matches(">Farm Fresh<(.|\n)*>Sunny Farm<", Page.Html)
        Assert.DoesNotContain("Cool Drinks<", Page.Html.Substring(Page.Html.IndexOf("GrviewVendor")))
        Page.Click("BtnSelectVendor", "TxtVendorId", "", "TxtVendorName", "")
        Assert.Contains("alert('กรุณาเลือกผู้จัดจำหน่ายก่อน')", Page.Html)
        Page.Click("BtnSelectVendor", "TxtVendorId", "3", "TxtVendorName", "Sunny Farm")
        Assert.Equal({"Sunny Farm"}, Page.Options("DdlVendor"))
        Assert.Contains("display:none", PageClient.Attr(Page.Tag("Pnl2"), "style"))
    End Sub
End Class
