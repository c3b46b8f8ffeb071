Imports System.Data
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.DateTime
Imports System.Web.UI.WebControls
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.Hosting
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Globalization
Imports System.Data.Sql
Imports InventoryReportClass.ClsSql
Imports InventoryReportClass.ClsFunction
Imports InventoryReportClass
Imports AMS.Profile

''' <summary>
''' Builds an inventory transfer and receipt report page in two modes, a detailed "show all" listing
''' and a summary, plus a printable report opened in a separate window. On the first request,
''' Page_Load fills the filter dropdowns in dependency order from Defaultconn, which is opened on
''' every request and closed in Page_Unload. The show and summary buttons call Click_Report, which
''' turns the chosen report document and grouping into a numeric SelectCrReport. They then call
''' PrepareShowData, which runs Cls_Report_Transfer_Receipt.Prepare_Report, binds the "Show" table
''' to GrView and keeps the "Show" and "Report" tables in session for paging and printing. The
''' current mode lives in LblSelectBtnShowAllORShowSum as "True" or "False", so it survives
''' postbacks, and the chosen grouping is kept in Session("Select_By"). A modal vendor search grid
''' fills TxtVendorId and TxtVendorName on the client, and BtnSelectVendor_Click turns them into the
''' single entry of DdlVendor.
''' </summary>
Public Class Reports_Frm_Report_Transfer_Receipt
    Inherits System.Web.UI.Page

    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents lblHeader As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblstatus As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DdlStatus As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lbllocation As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DDlProLevel As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LblToProLevel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DDlToProLevel As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblReports As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DdlSelectReport As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LblSelectReportType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DdlReportType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents UpdatePanelProductlevel As Global.System.Web.UI.UpdatePanel
    Protected WithEvents PanelProductLevel As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblGroupMeterial As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DDlGrpMaterial As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents BtnShowSum As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblDeptMaterial As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DDLDeptMaterial As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents BtnShowData As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblMaterials As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DDlMaterial As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents BtnReport As Global.System.Web.UI.WebControls.Button
    Protected WithEvents UpdatePanelProduct As Global.System.Web.UI.UpdatePanel
    Protected WithEvents PnlProduct As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblStartDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TxtStartDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ImgBtnStart As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents CalendarStart As Global.AjaxControlToolkit.CalendarExtender
    Protected WithEvents lblEndDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TxtEndDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ImgBtnEnd As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents CalendarEnd As Global.AjaxControlToolkit.CalendarExtender
    Protected WithEvents UpdatePanelDate As Global.System.Web.UI.UpdatePanel
    Protected WithEvents PanelDate As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblVendorGroup1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DDlVendorGroup As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents BtnShowVendor As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblVendor1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DdlVendor As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents UpdateVendorGr As Global.System.Web.UI.UpdatePanel
    Protected WithEvents UpdateProgress1 As Global.System.Web.UI.UpdateProgress
    Protected WithEvents PanelHide As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents LblSession As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LblId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ModalPopupExtender1 As Global.AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents Pnl2 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblSearchType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RdoSelect As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents UPdateSelectSearch As Global.System.Web.UI.UpdatePanel
    Protected WithEvents LblSelectVendorGroup As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DdlvendorGroup1 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents BtnSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents LblSelectVendor As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TxtSearch As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnCancelVendor As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DdlSearchBy As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DdlOrderBy As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents UpdateSearchBy As Global.System.Web.UI.UpdatePanel
    Protected WithEvents UpdateProgressVendor As Global.System.Web.UI.UpdateProgress
    Protected WithEvents LblVendorGroupSelect As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TxtVendorId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents BtnSelectVendor As Global.System.Web.UI.WebControls.Button
    Protected WithEvents LblVendorSelect As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TxtVendorName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents GrviewVendor As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents UpdatePanelSelectVendor As Global.System.Web.UI.UpdatePanel
    Protected WithEvents LblReport As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PnlSelectVendor As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents GrView As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents UpdateGr As Global.System.Web.UI.UpdatePanel
    Protected WithEvents LblSelectReport As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LblGroupID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LblSelectBtnShowAllORShowSum As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LBlSelectHeader As Global.System.Web.UI.WebControls.Label
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Used both in Page_Load, to open Defaultconn, and in Change_Connect, to open a connection to
    ''' a warehouse's own database.
    ''' </summary>
    Dim Dbutil As New CDBUtil
    ''' <summary>
    ''' Replaced on every Page_Load by a connection to the server and database read in Page_Init,
    ''' and closed in Page_Unload. Every lookup query uses it, even when the report data itself
    ''' comes from another connection.
    ''' </summary>
    Dim Defaultconn As New MySqlConnection
    Dim ClsSql As New ClsSql()
    Dim ClsFunc As New ClsFunction
    ''' <summary>
    ''' Created and pointed at the language file in Page_Load before either language loader runs.
    ''' Every GetValue call on this page depends on that order.
    ''' </summary>
    Dim XMLProfile As AMS.Profile.Xml
    ''' <summary>
    ''' Section name in Language.xml under which every caption key of this page is read.
    ''' </summary>
    Private Const REPORTRECIVE As String = "ReportRecive"
    ''' <summary>
    ''' Joined directly onto HostingEnvironment.ApplicationPhysicalPath, so the file must sit in the
    ''' application root.
    ''' </summary>
    Private Const CONFIGTAYWINFILE As String = "Language.xml"
    ''' <summary>
    ''' Filled from the DBServer and DBName app settings in Page_Init, before Page_Load uses them to
    ''' open Defaultconn.
    ''' </summary>
    Public DefaultIPAddress, defaultdbname As String
    Public Const StaffRoleID As String = "2"
    ''' <summary>
    ''' Passed as the shop id to every shop-scoped lookup on this page.
    ''' </summary>
    Public Const GlShopID As Integer = 1

    ''' <summary>
    ''' Overwritten in Page_Init on every request: it takes Session("StaffID") when present and "1"
    ''' otherwise. It keys the product level lists and the staff name stored for the report.
    ''' </summary>
    Dim GlStaffID As String = "2"
    ''' <summary>
    ''' Reset to 0 in Page_Init on every request. PrepareShowData uses Defaultconn while it is 0 and
    ''' opens a per-warehouse connection through Change_Connect otherwise.
    ''' </summary>
    Dim GetIp_DropDown As Integer

#Region "Function"
    ''' <summary>
    ''' Parallel with StatusValue: entry i's caption goes with entry i's comma-separated status
    ''' list. For example, "-- All --" pairs with "1,2,3,4". PrepareStatusReport takes either the
    ''' first four pairs or the first three, so the order of entries matters.
    ''' </summary>
    Dim StatusName As String() = {"-- All --", "Approve", "Save", "Al Ready Receive"}
    Dim StatusValue As String() = {"1,2,3,4", "2", "1", "3,4"}
    ''' <summary>
    ''' Binds the same query result to two dropdowns: DDlVendorGroup on the main form and
    ''' DdlvendorGroup1 in the vendor popup. The main list is given the first row's VendorGroupId
    ''' (or 0 when there are no rows), while the popup list is always given 0. The query runs
    ''' outside the Try, so a failure there reaches the caller, Page_Load. Only the binding errors
    ''' are shown as an alert.
    ''' </summary>
    Function AddVendorGroup() As DataTable
        Dim dt As DataTable
        dt = ClsSql.SearchVendorGroup(Defaultconn, GlShopID)
        Try
            If dt.Rows.Count > 0 Then
                ClsFunc.AddDataTableIntoCbo(dt, DDlVendorGroup, "VendorGroupName", "VendorGroupID", dt.Rows(0)("VendorGroupId"), True, 0)
            Else
                ClsFunc.AddDataTableIntoCbo(dt, DDlVendorGroup, "VendorGroupName", "VendorGroupID", 0, True, 0)
            End If
            'search All

            ClsFunc.AddDataTableIntoCbo(dt, DdlvendorGroup1, "VendorGroupName", "VendorGroupId", 0, True, 0)

        Catch ex As Exception
            ' Single quotes in the message are escaped so the text cannot end the JavaScript
            ' string literal early. Without that, the alert script would fail.
            ScriptManager.RegisterStartupScript(Me, GetType(String), "Test", "<script>alert ('" & ex.Message.Replace("'", "\'") & "')</script>", False)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' With the default of -1, the vendor list follows the current selection in DDlVendorGroup. Any
    ''' other value is passed to SearchVendor in the same argument position instead, so the caller
    ''' chooses which id filters the list.
    ''' </summary>
    Sub AddVendor(Optional ByVal Select_Id As Integer = -1)
        Dim Dt As DataTable

        If Select_Id = -1 Then
            Dt = ClsSql.SearchVendor(Defaultconn, DDlVendorGroup.SelectedValue, GlShopID, -1)
        Else
            'Serach BY Id Specific
            Dt = ClsSql.SearchVendor(Defaultconn, Select_Id, GlShopID, -1)
        End If
        ' Replaces whatever DdlVendor held, including a single vendor picked earlier through the
        ' popup.
        ClsFunc.AddDataTableIntoCbo(Dt, DdlVendor, "VendorName", "VendorID", 0, True, 0)
    End Sub

    ''' <summary>
    ''' Both the department list and the material list are cleared first. This way a material from
    ''' the previous group can never stay selectable after the group changes, even when no group is
    ''' selected and no query runs.
    ''' </summary>
    Sub AddDeptMaterial()
        Try
            DDLDeptMaterial.Items.Clear()
            DDlMaterial.Items.Clear()
            If DDlGrpMaterial.SelectedIndex > -1 Then
                Dim dt As DataTable
                dt = ClsSql.SearchMaterialDept(Defaultconn, GlShopID, DDlGrpMaterial.SelectedValue)
                ClsFunc.AddDataTableIntoCbo(dt, DDLDeptMaterial, "MaterialDeptName", "MaterialDeptID", 0, True, 0)

            End If
        Catch ex As Exception
            ' Errors here are written straight into the response body instead of being shown as an
            ' alert.
            Response.Write(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Filters by both the group and the department selection, so it must run after AddDeptMaterial
    ''' has rebuilt DDLDeptMaterial. It has no Try, so query errors reach the caller.
    ''' </summary>
    Sub AddMaterial()
        DDlMaterial.Items.Clear()
        If DDLDeptMaterial.SelectedIndex > -1 Then
            Dim dt As DataTable
            dt = ClsSql.SearchMaterials(Defaultconn, GlShopID, DDlGrpMaterial.SelectedValue, DDLDeptMaterial.SelectedValue)
            ClsFunc.AddDataTableIntoCbo(dt, DDlMaterial, "MaterialName", "MaterialID", 0, True, 0)
        End If
    End Sub
    ''' <summary>
    ''' Runs the report query for the current filters and binds the result. SelectBtnSum is True for
    ''' the summary mode and False for show all. On success with rows, it fills GrView, enables
    ''' BtnReport and stores the tables in session. With no rows, it shows the no-result row and
    ''' clears the session tables. Any exception, including a CInt on an empty dropdown value, lands
    ''' in the Catch, which clears the grid and the session tables.
    ''' </summary>
    Sub PrepareShowData(ByVal SelectBtnSum As Boolean)
        Dim ds As New DataSet
        Dim Cls_Report As New InventoryReportClass.Cls_Report_Transfer_Receipt
        Dim DateLastCost As String
        ' Key names are made per session by appending the session id that Page_Load stored in
        ' LblSession. For example, a session id "abc" gives "BillDateabc" and "BillLastCostabc".
        DateLastCost = "BillDate" & LblSession.Text
        Dim BillLastCost As String = "BillLastCost" & LblSession.Text
        Dim conn As New MySqlConnection
        Dim msg As String
        Try
            ' While GetIp_DropDown is 0 the report reads through Defaultconn. Otherwise
            ' Change_Connect opens a connection to the database registered for the selected
            ' product level.
            If GetIp_DropDown = 0 Then
                conn = Defaultconn
            Else
                If Not Change_Connect(conn, Me.DDlProLevel.SelectedValue) Then

                    ' Change_Connect has already shown an alert and cleared the grid and session
                    ' tables, so returning here needs no further cleanup.
                    Exit Sub
                End If
            End If
            msg = ""
            Dim ToProLevel As String
            ' The "-1" entry of the destination level list becomes an empty string, which
            ' Prepare_Report receives as "no destination level".
            If DDlToProLevel.SelectedValue = "-1" Then
                ToProLevel = ""
            Else
                ToProLevel = DDlToProLevel.SelectedValue
            End If
            Dim VendorShopID As Integer
            'Check Search Vendor All Or Specific
            If DDlVendorGroup.SelectedValue = -1 Then
                VendorShopID = ClsSql.SearchVendorShopID(Defaultconn, DdlVendor.SelectedValue)
            Else
                VendorShopID = ClsSql.SearchVendorShopIDByVendorGroup(Defaultconn, DDlVendorGroup.SelectedValue)
            End If
            ' The two dropdown values are cast straight to the Report_By_Type and Report_Document
            ' enums. Their numeric item values, set in Add_Report_By and AddReportInventory, must
            ' therefore match those enums. A False result means Prepare_Report failed, and msg
            ' carries the reason.
            If Not Cls_Report.Prepare_Report(conn, CType(Me.DdlReportType.SelectedValue, InventoryReportClass.Cls_Report_Transfer_Receipt.Report_By_Type), CType(Me.DdlSelectReport.SelectedValue, InventoryReportClass.Cls_Report_Transfer_Receipt.Report_Document), Me.DdlStatus.SelectedValue, SelectBtnSum, DateLastCost, BillLastCost, CInt(DDlGrpMaterial.SelectedValue), CInt(DDLDeptMaterial.SelectedValue), CInt(DDlMaterial.SelectedValue), CInt(DDlVendorGroup.SelectedValue), VendorShopID, CInt(DdlVendor.SelectedValue), CInt(Me.DDlProLevel.SelectedValue), ToProLevel, Me.TxtStartDate.Text, Me.TxtEndDate.Text, msg, ds) Then
                ' Here the last argument is True, so ASP.NET adds the script tags itself. That is
                ' why this message has no <script> wrapper, unlike the other alerts on this page.
                ScriptManager.RegisterStartupScript(Me, GetType(String), "Test", "alert('" & msg.Replace("'", "\'") & "')", True)
            Else

                ' The dataset must contain a table named "Show". If it does not, the
                ' NullReferenceException falls into the Catch below.
                If ds.Tables("Show").Rows.Count > 0 Then
                    Me.BtnReport.Enabled = True
                    ' Set to "1" only after a successful, non-empty bind.
                    LblSelectReport.Text = "1"
                    Me.GrView.DataSource = ds.Tables("Show")
                    Me.GrView.DataBind()
                    ' GlShow is read back by GrView paging. GlReport is tested by Click_Report to
                    ' decide whether it must query again.
                    Session("GlShow") = ds.Tables("Show")
                    Session("GlReport") = ds.Tables("Report")
                    Session("Dataset") = ds


                Else
                    Me.BtnReport.Enabled = False
                    ' ShowNoResultFound appends a blank row to this very table before binding it.
                    ShowNoResultFound(ds.Tables("Show"), GrView)
                    Session("GlShow") = Nothing
                    Session("GlReport") = Nothing
                End If
            End If
        Catch ex As Exception
            ' Any failure leaves BtnReport disabled and both session tables empty, so the next
            ' Click_Report or paging request runs the query again.
            ScriptManager.RegisterStartupScript(Me, GetType(String), "test", "<script> alert('" & ex.Message.Replace("'", "\'") & "');</script>", False)
            Me.BtnReport.Enabled = False
            GrView.DataSource = Nothing
            GrView.DataBind()
            Session("GlShow") = Nothing
            Session("GlReport") = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the IpAddress and DatabaseName of the first matching row, with the key taken from
    ''' DDlProLevel.SelectedValue, and opens a connection to them into the caller's variable through
    ''' ByRef. Each of the three failure paths does the same reset as PrepareShowData's Catch:
    ''' disable BtnReport, unbind GrView, clear GlShow and GlReport, and return False. These paths
    ''' are no row, a blank address or name, and an exception from EstablishConnection.
    ''' </summary>
    Function Change_Connect(ByRef Conn As MySqlConnection, ByVal ProLevelID As String) As Boolean
        Dim DtBase As DataTable
        DtBase = ClsSql.Search_Ip_And_Base(Defaultconn, DDlProLevel.SelectedValue)
        If DtBase.Rows.Count > 0 Then
            Dim IPAddress As String = DtBase.Rows(0)("IpAddress")
            Dim DataBase As String = DtBase.Rows(0)("DatabaseName")
            ' Either value being an empty string counts as not configured and gives the same alert
            ' as having no row at all.
            If IPAddress = "" Or DataBase = "" Then
                ScriptManager.RegisterStartupScript(Me, GetType(String), "test", "<script> alert('ไม่มี ip หรือ Database Name จากคลังที่ท่านเลือก');</script>", False)
                Me.BtnReport.Enabled = False
                GrView.DataSource = Nothing
                GrView.DataBind()
                Session("GlShow") = Nothing
                Session("GlReport") = Nothing
                Return False
            Else
                Try
                    ' Replaces the caller's connection object; the object passed in is not used
                    ' after this.
                    Conn = Dbutil.EstablishConnection(IPAddress, DataBase)

                    Return True
                Catch ex As Exception
                    ScriptManager.RegisterStartupScript(Me, GetType(String), "test", "<script> alert('ไม่สามารถเชื่อมต่อกับ ฐานข้อมูลได้');</script>", False)
                    Me.BtnReport.Enabled = False
                    GrView.DataSource = Nothing
                    GrView.DataBind()
                    Session("GlShow") = Nothing
                    Session("GlReport") = Nothing
                    Return False
                End Try
            End If
        Else
            ScriptManager.RegisterStartupScript(Me, GetType(String), "test", "<script> alert('ไม่มี ip หรือ Database Name จากคลังที่ท่านเลือก');</script>", False)
            Me.BtnReport.Enabled = False
            GrView.DataSource = Nothing
            GrView.DataBind()
            Session("GlShow") = Nothing
            Session("GlReport") = Nothing
            Return False
        End If
    End Function
    ''' <summary>
    ''' Chooses the SelectCrReport number from the report document (DdlSelectReport) and the
    ''' grouping (DdlReportType) and stores it in session. If no report table is cached, it runs
    ''' PrepareShowData. It then saves the date range and the staff name for the printable report. A
    ''' combination not listed leaves SelectCrReport at its default of 0, the same number as
    ''' documents 1–3 grouped by type 3 in show-all mode.
    ''' </summary>
    Sub Click_Report(ByVal SelectBtnSum As Boolean)
        Dim SelectCrReport As Integer
        Session("SelectHeaderReport") = DdlSelectReport.SelectedValue

        If SelectBtnSum = True Then 'BtnSum

            ' In summary mode, only documents 1–3 are mapped, and they share one number per
            ' grouping. For example, document 2 with grouping 5 gives 14, and grouping 1 gives 11.
            Select Case Me.DdlSelectReport.SelectedValue
                Case 1, 2, 3
                    Select Case Me.DdlReportType.SelectedValue
                        Case 1
                            SelectCrReport = 11
                        Case 2
                            SelectCrReport = 12
                        Case 3
                            SelectCrReport = 13

                        Case 5
                            SelectCrReport = 14
                    End Select
            End Select
        Else
            'Btn Showall
            Select Case Me.DdlSelectReport.SelectedValue
                Case 1, 2, 3
                    Select Case Me.DdlReportType.SelectedValue
                        Case 1
                            SelectCrReport = 3
                        Case 2
                            SelectCrReport = 2

                        Case 3
                            SelectCrReport = 0
                        Case 5
                            SelectCrReport = 1
                    End Select
                Case 4
                    Select Case Me.DdlReportType.SelectedValue
                        Case 2
                            SelectCrReport = 6
                        Case 3
                            SelectCrReport = 4
                        Case 4
                            SelectCrReport = 7
                        Case 5
                            SelectCrReport = 5
                    End Select
                Case 5
                    Select Case Me.DdlReportType.SelectedValue
                        Case 2
                            SelectCrReport = 17
                        Case 3
                            SelectCrReport = 15
                        Case 4
                            SelectCrReport = 18
                        Case 5
                            SelectCrReport = 16
                    End Select
                Case 6
                    Select Case Me.DdlReportType.SelectedValue
                        Case 2
                            SelectCrReport = 8
                        Case 3
                            SelectCrReport = 9
                        Case 5
                            SelectCrReport = 10
                    End Select
            End Select
        End If

        ' Also read back by GrView_RowDataBound on every data row.
        Session("SelectCrReport") = SelectCrReport
        Dim DocType As String
        'Report Detail
        If Session("GlReport") Is Nothing = True Then

            Select Case DdlSelectReport.SelectedValue
                Case 6
                    ' Document 6 needs a document type id from this lookup. An empty result stops
                    ' the query and shows an alert instead.
                    DocType = ClsSql.SearchDocumentTypeIDAddReduce(Defaultconn)
                    If DocType = "" Then
                        ScriptManager.RegisterStartupScript(Me, GetType(String), "Test", "<script>alert ('ไม่พบเอกสารการปรับเพิ่มปรับลดสินค้า')</script>", False)
                    Else
                        Call PrepareShowData(CBool(LblSelectBtnShowAllORShowSum.Text))
                    End If
                Case Else
                    Call PrepareShowData(CBool(LblSelectBtnShowAllORShowSum.Text))
            End Select
        End If

        Session("ReportStartDate") = Me.TxtStartDate.Text
        Session("ReportEndDate") = Me.TxtEndDate.Text
        ' Looks up the name of the staff id chosen in Page_Init.
        Session("Member") = ClsSql.SearchStaffName(Defaultconn, GlStaffID)


    End Sub
    ''' <summary>
    ''' Rebuilds DdlStatus from the parallel StatusName and StatusValue arrays. Document 1 gets all
    ''' four entries. Any other document gets only the first three, so the "3,4" entry is left out.
    ''' Either way the first entry, "-- All --", is selected. For example, SelectReport 3 yields the
    ''' values "1,2,3,4", "2" and "1".
    ''' </summary>
    Sub PrepareStatusReport(ByVal SelectReport As Integer) 'type status for report 1=all,2=only saving delivery,3=only saving frequency,4=only save bill 1-4 (save bill for send back ให้ใช้แบบ status 3-4 )
        Dim dr As System.Data.DataRow
        Dim DtStatus As New DataTable
        DtStatus.Columns.Clear()
        DtStatus.Columns.Add("StatusName", System.Type.GetType("System.String"))
        DtStatus.Columns.Add("StatusValue", System.Type.GetType("System.String"))
        Select Case SelectReport
            Case 1 'Staus ทั้งหมด
                For i As Integer = 0 To 3
                    dr = DtStatus.NewRow()
                    dr(0) = StatusName(i)
                    dr(1) = StatusValue(i)
                    DtStatus.Rows.Add(dr)
                Next
                ' DataValueField says "Statusvalue" while the column is "StatusValue". DataTable
                ' column lookup ignores case, so both name the same column.
                DdlStatus.DataTextField = "StatusName"
                DdlStatus.DataValueField = "Statusvalue"
                DdlStatus.DataSource = DtStatus
                DdlStatus.DataBind()
                DdlStatus.SelectedIndex = 0

            Case Else 'Status สำหรับบิลโอน,รับโอน,ส่งคืน(1-3)
                For i As Integer = 0 To 2
                    dr = DtStatus.NewRow()
                    dr(0) = StatusName(i)
                    dr(1) = StatusValue(i)
                    DtStatus.Rows.Add(dr)
                Next
                DdlStatus.DataTextField = "StatusName"
                DdlStatus.DataValueField = "Statusvalue"
                DdlStatus.DataSource = DtStatus

                DdlStatus.DataBind()
                DdlStatus.SelectedIndex = 0
        End Select

    End Sub
    ''' <summary>
    ''' Sets every caption from the keys with the Thai suffix in the ReportRecive section. It
    ''' indexes fixed item positions, so RdoSelect needs at least two items, DdlSearchBy three and
    ''' DdlOrderBy two, or it throws.
    ''' </summary>
    Private Sub LoadLanguageThaiConfigFromXMLFile()
        Dim Section As String = Me.REPORTRECIVE
        lblHeader.Text = XMLProfile.GetValue(Section, "lblHeaderThai")
        lblstatus.Text = XMLProfile.GetValue(Section, "lblstatusThai")
        lblReports.Text = XMLProfile.GetValue(Section, "lblReportsThai")
        LblSelectReportType.Text = XMLProfile.GetValue(Section, "LblSelectReportTypeThai")
        lblGroupMeterial.Text = XMLProfile.GetValue(Section, "lblGroupMeterialThai")
        lblMaterials.Text = XMLProfile.GetValue(Section, "lblMaterialsThai")
        lblDeptMaterial.Text = XMLProfile.GetValue(Section, "lblDeptMaterialThai")
        lblStartDate.Text = XMLProfile.GetValue(Section, "lblStartDateThai")
        lblEndDate.Text = XMLProfile.GetValue(Section, "lblEndDateThai")
        lblVendorGroup1.Text = XMLProfile.GetValue(Section, "lblVendorGroup1Thai")
        lblVendor1.Text = XMLProfile.GetValue(Section, "lblVendor1Thai")
        lblSearchType.Text = XMLProfile.GetValue(Section, "lblSearchTypeThai")
        LblSelectVendorGroup.Text = XMLProfile.GetValue(Section, "LblSelectVendorGroupThai")
        LblSelectVendor.Text = XMLProfile.GetValue(Section, "LblSelectVendorThai")
        LblVendorGroupSelect.Text = XMLProfile.GetValue(Section, "LblVendorGroupSelectThai")
        LblVendorSelect.Text = XMLProfile.GetValue(Section, "LblVendorSelectThai")
        BtnShowSum.Text = XMLProfile.GetValue(Section, "BtnShowSumThai")
        BtnShowData.Text = XMLProfile.GetValue(Section, "BtnShowDataThai")
        BtnReport.Text = XMLProfile.GetValue(Section, "BtnReportThai")
        BtnShowVendor.Text = XMLProfile.GetValue(Section, "BtnShowVendorThai")
        BtnSearch.Text = XMLProfile.GetValue(Section, "BtnSearchThai")
        BtnSelectVendor.Text = XMLProfile.GetValue(Section, "BtnSelectVendorThai")
        BtnCancelVendor.Text = XMLProfile.GetValue(Section, "BtnCancelVendorThai")
        RdoSelect.Items(0).Text = XMLProfile.GetValue(Section, "RdoSelectType1Thai")
        RdoSelect.Items(1).Text = XMLProfile.GetValue(Section, "RdoSelectType2Thai")
        DdlSearchBy.Items(0).Text = XMLProfile.GetValue(Section, "DdlSearchItem1Thai")
        DdlSearchBy.Items(1).Text = XMLProfile.GetValue(Section, "DdlSearchItem2Thai")
        DdlSearchBy.Items(2).Text = XMLProfile.GetValue(Section, "DdlSearchItem3Thai")
        DdlOrderBy.Items(0).Text = XMLProfile.GetValue(Section, "DdlOrderby1Thai")
        DdlOrderBy.Items(1).Text = XMLProfile.GetValue(Section, "DdlOrderby2Thai")
    End Sub

    ''' <summary>
    ''' Same captions as the Thai loader, read from the keys with the Eng suffix. It has the same
    ''' requirement on fixed item positions in RdoSelect, DdlSearchBy and DdlOrderBy.
    ''' </summary>
    Private Sub LoadLanguageEngConfigFromXMLFile()
        Dim Section As String = Me.REPORTRECIVE
        lblHeader.Text = XMLProfile.GetValue(Section, "lblHeaderEng")
        lblstatus.Text = XMLProfile.GetValue(Section, "lblstatusEng")
        lblReports.Text = XMLProfile.GetValue(Section, "lblReportsEng")
        LblSelectReportType.Text = XMLProfile.GetValue(Section, "LblSelectReportTypeEng")
        lblGroupMeterial.Text = XMLProfile.GetValue(Section, "lblGroupMeterialEng")
        lblMaterials.Text = XMLProfile.GetValue(Section, "lblMaterialsEng")
        lblDeptMaterial.Text = XMLProfile.GetValue(Section, "lblDeptMaterialEng")
        lblStartDate.Text = XMLProfile.GetValue(Section, "lblStartDateEng")
        lblEndDate.Text = XMLProfile.GetValue(Section, "lblEndDateEng")
        lblVendorGroup1.Text = XMLProfile.GetValue(Section, "lblVendorGroup1Eng")
        lblVendor1.Text = XMLProfile.GetValue(Section, "lblVendor1Eng")
        lblSearchType.Text = XMLProfile.GetValue(Section, "lblSearchTypeEng")
        LblSelectVendorGroup.Text = XMLProfile.GetValue(Section, "LblSelectVendorGroupEng")
        LblSelectVendor.Text = XMLProfile.GetValue(Section, "LblSelectVendorEng")
        LblVendorGroupSelect.Text = XMLProfile.GetValue(Section, "LblVendorGroupSelectEng")
        LblVendorSelect.Text = XMLProfile.GetValue(Section, "LblVendorSelectEng")
        BtnShowSum.Text = XMLProfile.GetValue(Section, "BtnShowSumEng")
        BtnShowData.Text = XMLProfile.GetValue(Section, "BtnShowDataEng")
        BtnReport.Text = XMLProfile.GetValue(Section, "BtnReportEng")
        BtnShowVendor.Text = XMLProfile.GetValue(Section, "BtnShowVendorEng")
        BtnSearch.Text = XMLProfile.GetValue(Section, "BtnSearchEng")
        BtnSelectVendor.Text = XMLProfile.GetValue(Section, "BtnSelectVendorEng")
        BtnCancelVendor.Text = XMLProfile.GetValue(Section, "BtnCancelVendorEng")
        RdoSelect.Items(0).Text = XMLProfile.GetValue(Section, "RdoSelectType1Eng")
        RdoSelect.Items(1).Text = XMLProfile.GetValue(Section, "RdoSelectType2Eng")
        DdlSearchBy.Items(0).Text = XMLProfile.GetValue(Section, "DdlSearchItem1Eng")
        DdlSearchBy.Items(1).Text = XMLProfile.GetValue(Section, "DdlSearchItem2Eng")
        DdlSearchBy.Items(2).Text = XMLProfile.GetValue(Section, "DdlSearchItem3Eng")
        DdlOrderBy.Items(0).Text = XMLProfile.GetValue(Section, "DdlOrderby1Eng")
        DdlOrderBy.Items(1).Text = XMLProfile.GetValue(Section, "DdlOrderby2Eng")
    End Sub


#End Region


    ''' <summary>
    ''' Runs before Page_Load, so the connection settings, the staff id and the GetIp_DropDown reset
    ''' are all in place before Page_Load opens Defaultconn and fills the lists.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        DefaultIPAddress = ConfigurationManager.AppSettings("DBServer")
        defaultdbname = ConfigurationManager.AppSettings("DBName")
        GetIp_DropDown = 0
        If Session("StaffID") Is Nothing Then
            ' Without a StaffID in session, every lookup keyed by staff uses staff "1".
            GlStaffID = "1"
        Else
            GlStaffID = Session("StaffID")
        End If
        If LblId.Text = "" Then
            LblId.Text = -1
        End If
    End Sub
    ''' <summary>
    ''' Opens Defaultconn and applies the language captions on every request. LangID 1 is English
    ''' and any other value gives Thai; a missing LangID defaults to 1. The dropdowns are filled
    ''' only on the first request, in dependency order: product level before destination level,
    ''' material group before department before material, and vendor group before vendor. The report
    ''' list is filled before the status list, because each later list reads the selection of the
    ''' earlier one.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Defaultconn = Dbutil.EstablishConnection(DefaultIPAddress, defaultdbname)
        Dim dateTimeInfo As CultureInfo = CultureInfo.InvariantCulture
        If Session("LangID") Is Nothing Then
            Session("LangID") = 1
        End If


        ' Before the postback that opens the vendor popup, this client script empties the vendor
        ' id, vendor name and search boxes and Label6. A selection left from an earlier popup
        ' therefore cannot be submitted again.
        Me.BtnShowVendor.OnClientClick = "document.getElementById('" & Me.TxtVendorId.ClientID & "').value=(''); document.getElementById('" & Me.TxtVendorName.ClientID & "').value=(''); document.getElementById('" & Me.TxtSearch.ClientID & "').value=('');  document.getElementById('" & Me.Label6.ClientID & "').innerText=('');"
        XMLProfile = New AMS.Profile.Xml
        XMLProfile.Name = HostingEnvironment.ApplicationPhysicalPath & Me.CONFIGTAYWINFILE
        'load language
        If Session("LangID") = 1 Then
            LoadLanguageEngConfigFromXMLFile()

        Else
            LoadLanguageThaiConfigFromXMLFile()
        End If

        If Not IsPostBack Then
            ' Blurring on focus stops typing into the date boxes, so dates are entered only
            ' through the calendar extenders.
            TxtStartDate.Attributes.Add("onfocus", "this.blur();")
            TxtEndDate.Attributes.Add("onfocus", "this.blur();")
            ' Stored once on the first request and posted back in view state. PrepareShowData
            ' builds its per-session key names from it.
            LblSession.Text = Session.SessionID

            Dim dt As DataTable
            'AddProLevel
            dt = ClsSql.SearchProLevelID(Defaultconn, GlStaffID, -1)
            ClsFunc.AddDataTableIntoCbo(dt, DDlProLevel, "ProductLevelName", "ProductLevelID", -1, False, 0)
            'AddProLevel To
            dt = ClsSql.SearchProLevelID(Defaultconn, GlStaffID, DDlProLevel.SelectedValue)
            ClsFunc.AddDataTableIntoCbo(dt, DDlToProLevel, "ProductLevelName", "ProductLevelID", -1, True, 1)
            'AddGroupmaterial
            dt = ClsSql.SearchMaterialGroup(Defaultconn, GlShopID)
            ClsFunc.AddDataTableIntoCbo(dt, DDlGrpMaterial, "MaterialGroupName", "MaterialGroupID", -1, True, 0)

            'Add Dept
            AddDeptMaterial()
            'Add material
            AddMaterial()

            'AddVendorGroup
            dt = AddVendorGroup()
            ' Reads DDlVendorGroup.SelectedValue, which AddVendorGroup has just set.
            AddVendor()
            AddReportInventory()
            ' Reads the first report item added by AddReportInventory, whose value is 3, so the
            ' status list starts with three entries.
            PrepareStatusReport(CInt(DdlSelectReport.SelectedValue))
            ' Day and month are not zero-padded, and only the year goes through the invariant
            ' culture. The fifth day of the third month therefore gives "5/3/" followed by the
            ' four-digit year.
            TxtStartDate.Text = Date.Now.Day & "/" & Date.Now.Month & "/" & Date.Now.ToString("yyyy", dateTimeInfo)
            TxtEndDate.Text = Date.Now.Day & "/" & Date.Now.Month & "/" & Date.Now.ToString("yyyy", dateTimeInfo)
            LblId.Text = -1

            ' Sets up the grouping list and controls for documents 1–3. This matches the first
            ' report item, whose value is 3. Select_By then starts at 1.
            Add_Report_By(1, CInt(Session("LangID")))
            Session("Select_By") = 1

        End If
    End Sub
    ''' <summary>
    ''' Fills DdlSelectReport for LangID 2 (Thai) or 1 (English); any other LangID leaves the list
    ''' as it is. Items are listed in the order 3, 2, 4, 5, 1, 6 by value. Click_Report,
    ''' Add_Report_By, GrView_RowDataBound and Prepare_Report all work from the values, so
    ''' reordering items must keep each value with its caption.
    ''' </summary>
    Sub AddReportInventory()
        Dim Section As String = Me.REPORTRECIVE
        'Addreport
        If Session("LangID") = 2 Then
            Me.DdlSelectReport.Items.Clear()
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem1Thai"))
            DdlSelectReport.Items(0).Value = 3
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem2Thai"))
            DdlSelectReport.Items(1).Value = 2
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem3Thai"))
            DdlSelectReport.Items(2).Value = 4
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem4Thai"))
            DdlSelectReport.Items(3).Value = 5
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem5Thai"))
            DdlSelectReport.Items(4).Value = 1
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem6Thai"))
            DdlSelectReport.Items(5).Value = 6
        ElseIf Session("LangID") = 1 Then
            Me.DdlSelectReport.Items.Clear()
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem1Eng"))
            DdlSelectReport.Items(0).Value = 3
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem2Eng"))
            DdlSelectReport.Items(1).Value = 2
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem3Eng"))
            DdlSelectReport.Items(2).Value = 4
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem4Eng"))
            DdlSelectReport.Items(3).Value = 5
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem5Eng"))
            DdlSelectReport.Items(4).Value = 1
            DdlSelectReport.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportItem6Eng"))
            DdlSelectReport.Items(5).Value = 6
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds DdlReportType and sets which controls apply to the chosen report document. Every
    ''' document gets the groupings 3, 5 and 2. Documents 1–3 add grouping 1 and documents 4–5 add
    ''' grouping 4, while document 6 adds nothing and so keeps three items. Only LangID 1 and 2 are
    ''' handled; any other value changes nothing.
    ''' </summary>
    Sub Add_Report_By(ByVal Select_Report_Type As Integer, ByVal LangID As Integer)
        Dim Section As String = Me.REPORTRECIVE
        Select Case LangID
            Case 1
                DdlReportType.Items.Clear()
                DdlReportType.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportTypeItem1Eng"))
                DdlReportType.Items(0).Value = 3
                DdlReportType.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportTypeItem2Eng"))
                DdlReportType.Items(1).Value = 5
                DdlReportType.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportTypeItem3Eng"))
                DdlReportType.Items(2).Value = 2
                lbllocation.Text = XMLProfile.GetValue(Section, "lbllocation1Eng")
                'ชื่อสินค้า

                Select Case Select_Report_Type
                    ' Documents 1–3 allow the summary mode and vendor filtering, and hide the
                    ' destination level.
                    Case 1, 2, 3 'รายระเอียดสินค้ายกหมวด

                        DdlReportType.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportTypeItem4Eng"))
                        DdlReportType.Items(3).Value = 1
                        'การค้นหาPrice
                        BtnShowSum.Enabled = True
                        'ProLocation
                        Me.DDlToProLevel.Visible = False
                        Me.LblToProLevel.Visible = False
                        'Lbl Bottom Vendor  Group And Vendor Show Top
                        Me.BtnShowVendor.Enabled = True
                        Me.DDlVendorGroup.Enabled = True
                        Me.DdlVendor.Enabled = True
                        Me.lblVendor1.Enabled = True
                        Me.lblVendorGroup1.Enabled = True

                    ' Documents 4–5 disable vendor filtering and show the destination level.
                    ' Document 4 and document 5 each have their own location and destination
                    ' captions.
                    Case 4, 5 ' สรุปยอดโอนออก,รับเข้า
                        'Lbl Bottom Vendor  Group And Vendor Show Top
                        Me.BtnShowVendor.Enabled = False
                        Me.DDlVendorGroup.Enabled = False
                        Me.DdlVendor.Enabled = False
                        Me.lblVendor1.Enabled = True
                        Me.lblVendorGroup1.Enabled = True
                        DdlReportType.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportTypeItem5Eng"))
                        DdlReportType.Items(3).Value = 4
                        'ProLocation
                        If Select_Report_Type = 4 Then
                            lbllocation.Text = XMLProfile.GetValue(Section, "lbllocation2Eng")
                            'ProLevel Name
                            LblToProLevel.Text = XMLProfile.GetValue(Section, "LblToProLevel1Eng")
                        Else
                            lbllocation.Text = XMLProfile.GetValue(Section, "lbllocation3Eng")
                            'ProLevel Name
                            LblToProLevel.Text = XMLProfile.GetValue(Section, "LblToProLevel2Eng")
                        End If

                        ' The destination list is refilled, and the summary button disabled, only
                        ' when the list goes from hidden to visible. Switching between documents 4
                        ' and 5 keeps the current destination selection.
                        If Me.DDlToProLevel.Visible = False Then
                            Call Search_Prolevel_To()
                            'Ddl ProLevel
                            BtnShowSum.Enabled = False
                            Me.DDlToProLevel.Visible = True
                            Me.LblToProLevel.Visible = True
                        End If
                    ' Document 6 hides the destination level and disables both the summary mode
                    ' and vendor filtering. Only its three base groupings remain, which
                    ' Click_Report maps to 9, 10 and 8.
                    Case 6 'Show all หลักสำหรับ รายละเอียดปรับเพิ่ม-ปรับลด
                        Me.DDlToProLevel.Visible = False
                        Me.LblToProLevel.Visible = False
                        BtnShowSum.Enabled = False
                        'ปิดปุ่ม Btn ผู้ขาย
                        Me.BtnShowVendor.Enabled = False
                        Me.DDlVendorGroup.Enabled = False
                        Me.DdlVendor.Enabled = False
                        Me.lblVendor1.Enabled = True
                        Me.lblVendorGroup1.Enabled = True
                End Select
            ' Mirrors the LangID 1 branch with the Thai keys, using the same item values and the
            ' same control states.
            Case 2
                DdlReportType.Items.Clear()
                DdlReportType.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportTypeItem1Thai"))
                DdlReportType.Items(0).Value = 3
                DdlReportType.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportTypeItem2Thai"))
                DdlReportType.Items(1).Value = 5
                DdlReportType.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportTypeItem3Thai"))
                DdlReportType.Items(2).Value = 2
                lbllocation.Text = XMLProfile.GetValue(Section, "lbllocation1Thai")
                Select Case Select_Report_Type
                    Case 1, 2, 3 'รายระเอียดสินค้ายกหมวด

                        DdlReportType.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportTypeItem4Thai"))
                        DdlReportType.Items(3).Value = 1
                        'การค้นหาPrice
                        BtnShowSum.Enabled = True
                        'ProLocation
                        Me.DDlToProLevel.Visible = False
                        Me.LblToProLevel.Visible = False
                        'Lbl Bottom Vendor  Group And Vendor Show Top
                        Me.BtnShowVendor.Enabled = True
                        Me.DDlVendorGroup.Enabled = True
                        Me.DdlVendor.Enabled = True
                        Me.lblVendor1.Enabled = True
                        Me.lblVendorGroup1.Enabled = True

                    Case 4, 5 ' สรุปยอดโอนออก,รับเข้า
                        'Lbl Bottom Vendor  Group And Vendor Show Top
                        Me.BtnShowVendor.Enabled = False
                        Me.DDlVendorGroup.Enabled = False
                        Me.DdlVendor.Enabled = False
                        Me.lblVendor1.Enabled = True
                        Me.lblVendorGroup1.Enabled = True
                        DdlReportType.Items.Add(XMLProfile.GetValue(Section, "DdlSelectReportTypeItem5Thai"))
                        DdlReportType.Items(3).Value = 4
                        'ProLocation
                        If Select_Report_Type = 4 Then
                            lbllocation.Text = XMLProfile.GetValue(Section, "lbllocation2Thai")
                            'ProLevel Name
                            LblToProLevel.Text = XMLProfile.GetValue(Section, "LblToProLevel1Thai")
                        Else
                            lbllocation.Text = XMLProfile.GetValue(Section, "lbllocation3Thai")
                            'ProLevel Name
                            LblToProLevel.Text = XMLProfile.GetValue(Section, "LblToProLevel2Thai")
                        End If

                        ' As in the English branch, the destination list is rebuilt only when it
                        ' was hidden.
                        If Me.DDlToProLevel.Visible = False Then
                            Call Search_Prolevel_To()
                            'Ddl ProLevel
                            BtnShowSum.Enabled = False
                            Me.DDlToProLevel.Visible = True
                            Me.LblToProLevel.Visible = True
                        End If
                    Case 6 'Show all หลักสำหรับ รายละเอียดปรับเพิ่ม-ปรับลด
                        Me.DDlToProLevel.Visible = False
                        Me.LblToProLevel.Visible = False
                        BtnShowSum.Enabled = False
                        'ปิดปุ่ม Btn ผู้ขาย
                        Me.BtnShowVendor.Enabled = False
                        Me.DDlVendorGroup.Enabled = False
                        Me.DdlVendor.Enabled = False
                        Me.lblVendor1.Enabled = True
                        Me.lblVendorGroup1.Enabled = True
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds the grouping list for the new document and reselects the grouping stored in
    ''' Session("Select_By") if the new list still has it. Otherwise the first item, value 3, stays
    ''' selected. Session("Select_By") then takes the value actually selected. For example, with
    ''' grouping 1 stored and document 4 chosen, there is no item 1, so the grouping becomes 3.
    ''' </summary>
    Protected Sub DdlSelectReport_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DdlSelectReport.SelectedIndexChanged
        Add_Report_By(CInt(DdlSelectReport.SelectedValue), CInt(Session("LangID")))
        If Session("Select_By") Is Nothing = False Then
            For i As Integer = 0 To Me.DdlReportType.Items.Count - 1
                If DdlReportType.Items(i).Value = Session("Select_By") Then
                    DdlReportType.SelectedIndex = i
                    Exit For

                End If
            Next
            Session("Select_By") = DdlReportType.SelectedValue
        End If

        ' The status list depends on the document, so it is rebuilt after every change of
        ' document.
        PrepareStatusReport(CInt(DdlSelectReport.SelectedValue))
    End Sub
    Protected Sub DdlReportType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DdlReportType.SelectedIndexChanged
        ' Remembered so that DdlSelectReport_SelectedIndexChanged can restore this grouping after
        ' it rebuilds the list.
        Session("Select_By") = DdlReportType.SelectedValue
    End Sub

    ''' <summary>
    ''' Refills the destination level list for the current staff, filtered by the product level
    ''' selected in DDlProLevel.
    ''' </summary>
    Sub Search_Prolevel_To()
        Dim dt As DataTable
        dt = ClsSql.SearchProLevelID(Defaultconn, GlStaffID, DDlProLevel.SelectedValue())
        ClsFunc.AddDataTableIntoCbo(dt, DDlToProLevel, "ProductLevelName", "ProductLevelID", -1, True, 1)
    End Sub


    Protected Sub DDlProLevel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DDlProLevel.SelectedIndexChanged
        Call Search_Prolevel_To()
    End Sub
    ''' <summary>
    ''' Changing the group invalidates both the department list and the material list, so both are
    ''' rebuilt in this order.
    ''' </summary>
    Protected Sub DDlGrpMaterial_SelectedIndexChanged(sender As Object, e As EventArgs)
        AddDeptMaterial()
        AddMaterial()
    End Sub

    Protected Sub DDLDeptMaterial_SelectedIndexChanged(sender As Object, e As EventArgs)
        AddMaterial()
    End Sub

    ''' <summary>
    ''' Pages through the table cached in Session("GlShow"). If the cache is empty, it runs the
    ''' query first in the mode kept in the label. If that query also fails, the grid is bound to
    ''' Nothing and shows no rows.
    ''' </summary>
    Protected Sub GrView_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles GrView.PageIndexChanging
        ' Set the index of the new display page. 
        Me.GrView.PageIndex = e.NewPageIndex

        ' Rebind the GridView control to 
        ' show data in the new page.
        If Session("GlShow") Is Nothing = True Then
            Call PrepareShowData(CBool(Me.LblSelectBtnShowAllORShowSum.Text))
        End If
        GrView.DataSource = Session("GlShow")
        GrView.DataBind()
    End Sub

    ''' <summary>
    ''' Styles GrView rows according to the mode and the report document. The fixed cell indexes
    ''' assume each report's column layout: columns 6–13 for documents 1–3 and 5–11 for document 6
    ''' in show-all mode, and 1–5 for documents 1–3 in summary mode. Every data row gets a client
    ''' click handler that passes its row index. Total rows are highlighted by matching their
    ''' caption text.
    ''' </summary>
    Protected Sub GrView_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles GrView.RowDataBound
        If e.Row.RowType = DataControlRowType.Header Then
            If CBool(Me.LblSelectBtnShowAllORShowSum.Text) = False Then 'Show All
                Select Case Me.DdlSelectReport.SelectedValue
                    Case 1, 2, 3
                        e.Row.Cells(6).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(7).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(8).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(9).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(10).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(11).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(12).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(13).HorizontalAlign = HorizontalAlign.Center
                    Case 6
                        e.Row.Cells(5).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(6).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(7).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(8).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(9).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(10).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(11).HorizontalAlign = HorizontalAlign.Center
                End Select
            Else
                Select Case Me.DdlSelectReport.SelectedValue
                    Case 1, 2, 3
                        e.Row.Cells(1).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(2).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(3).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(4).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(5).HorizontalAlign = HorizontalAlign.Center
                End Select
            End If
        End If

        If e.Row.RowType = DataControlRowType.DataRow Then
            e.Row.Attributes("OnClick") = String.Format("javascript:SelectRow(this, {0});", e.Row.RowIndex)

            If CBool(Me.LblSelectBtnShowAllORShowSum.Text) = False Then 'Show All
                Select Case Me.DdlSelectReport.SelectedValue
                    Case 1, 2, 3
                        e.Row.Cells(6).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(7).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(8).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(9).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(10).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(11).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(12).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(13).HorizontalAlign = HorizontalAlign.Center
                    Case 6
                        e.Row.Cells(5).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(6).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(7).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(8).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(9).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(10).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(11).HorizontalAlign = HorizontalAlign.Center
                End Select

                ' The null check comes first because a DBNull MaterialName cannot be assigned to a
                ' String. The blank row that ShowNoResultFound adds is skipped here for that
                ' reason.
                If Not IsDBNull(DataBinder.Eval(e.Row.DataItem, "MaterialName")) Then
                    Dim product As String
                    product = DataBinder.Eval(e.Row.DataItem, "MaterialName")


                    ' Total, discount and VAT rows are recognised by their MaterialName text,
                    ' compared in lower case. For example, "Grand Total" matches and is drawn
                    ' bold, blue and at 14 points.
                    If product.ToLower = "sum total" Or product.ToLower = "grand total" Or product.ToLower = "total" Or product.ToLower = "discount" Or product.ToLower = "vat" Then
                        e.Row.Font.Bold = True
                        e.Row.Font.Size = FontUnit.Point(14)
                        e.Row.ForeColor = Drawing.Color.Blue
                    End If
                    ' A row with an empty MaterialName, but not DBNull, gets the light grey
                    ' background.
                    If product.ToLower = "" Then
                        e.Row.BackColor = System.Drawing.Color.FromName("#F7F7F7")
                    End If


                End If

            Else
                Select Case Me.DdlSelectReport.SelectedValue
                    Case 1, 2, 3
                        e.Row.Cells(1).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(2).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(3).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(4).HorizontalAlign = HorizontalAlign.Center
                        e.Row.Cells(5).HorizontalAlign = HorizontalAlign.Center
                End Select

                ' In summary mode, the grand total row is recognised in the column that matches
                ' the grouping. For example, grouping 3 checks DocumentDate and grouping 5 checks
                ' MaterialName.
                Dim Fieldchk As String = ""
                Select Case Me.DdlReportType.SelectedValue
                    Case 1
                        Fieldchk = "VendorName"
                    Case 2
                        Fieldchk = "DocumentNumber"
                    Case 3
                        Fieldchk = "DocumentDate"
                    Case 4
                        Fieldchk = "Location"
                    Case 5
                        Fieldchk = "MaterialName"
                End Select
                ' Document 3 grouped by 2 tests DocumentNumber with a DBNull guard first. Other
                ' combinations call ToString on the field directly, where DBNull gives an empty
                ' string.
                If Me.DdlReportType.SelectedValue = 2 And Me.DdlSelectReport.SelectedValue = 3 Then 'รายประเอียดส่งคืน
                    If Not IsDBNull(DataBinder.Eval(e.Row.DataItem, "DocumentNumber")) Then
                        If DataBinder.Eval(e.Row.DataItem, "DocumentNumber").ToString().ToLower() = "grand total" Then
                            e.Row.Font.Bold = True
                            e.Row.Font.Size = FontUnit.Point(16)
                            e.Row.ForeColor = Drawing.Color.Blue
                        End If
                    End If
                Else
                    If DataBinder.Eval(e.Row.DataItem, Fieldchk).ToString().ToLower() = "grand total" Then
                        e.Row.Font.Bold = True
                        e.Row.Font.Size = FontUnit.Point(16)
                        e.Row.ForeColor = Drawing.Color.Blue
                    End If
                End If

            End If

            Select Case CInt(Session("SelectCrReport")) 'SelectCrReport
                Case 10
                Case 0
                Case 1
                Case 2
                Case 3
                Case 4
                Case 5
                Case 6
                Case 7
                Case 8
                Case 9

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Switches the page to show-all mode by storing "False" in the label, which CBool reads back
    ''' as False. Click_Report therefore sees the new mode and may run the query itself. BtnShowData
    ''' stays disabled while the query runs and is enabled again on every path.
    ''' </summary>
    Protected Sub BtnShowData_Click(sender As Object, e As EventArgs) Handles BtnShowData.Click
        'Show maemual
        Dim Select_Doc As String
        LblSelectBtnShowAllORShowSum.Text = False
        Call Click_Report(CBool(LblSelectBtnShowAllORShowSum.Text)) 'btn show all
        BtnShowData.Enabled = False


        Select Case Me.DdlSelectReport.SelectedValue
            ' Document 6 runs only when the add/reduce document type lookup is not empty.
            ' Otherwise the alert is shown and the method returns.
            Case 6
                Select_Doc = ClsSql.SearchDocumentTypeIDAddReduce(Defaultconn)
                If Select_Doc = "" Then
                    ScriptManager.RegisterStartupScript(Me, GetType(String), "Test", "<script>alert ('ไม่พบเอกสารการปรับเพิ่มปรับลดสินค้า')</script>", False)
                    BtnShowData.Enabled = True
                    Exit Sub
                Else
                    Call PrepareShowData(CBool(LblSelectBtnShowAllORShowSum.Text)) 'btn show all
                    BtnShowData.Enabled = True
                End If
            Case Else
                Call PrepareShowData(CBool(LblSelectBtnShowAllORShowSum.Text)) 'btn show all
                BtnShowData.Enabled = True
        End Select

    End Sub

    ''' <summary>
    ''' Switches the page to summary mode by storing "True" in the label, then lets Click_Report set
    ''' the report number and runs the query directly. BtnReport is enabled at the end even when
    ''' PrepareShowData disabled it for an empty or failed result.
    ''' </summary>
    Protected Sub BtnShowSum_Click(sender As Object, e As EventArgs) Handles BtnShowSum.Click
        BtnShowData.Enabled = False
        'Show Report
        'Select_ReportType
        LblSelectBtnShowAllORShowSum.Text = True
        Call Click_Report(CBool(LblSelectBtnShowAllORShowSum.Text)) 'btn summary
        'Show Data
        Call PrepareShowData(CBool(LblSelectBtnShowAllORShowSum.Text)) 'btn summary
        Me.BtnReport.Enabled = True
        BtnShowData.Enabled = True
    End Sub

    ''' <summary>
    ''' Refreshes the report number, dates and staff name in session, running the query if no report
    ''' table is cached. It then opens ShowReportCrystal.aspx in a new browser window through a
    ''' startup script.
    ''' </summary>
    Protected Sub BtnReport_Click(sender As Object, e As EventArgs) Handles BtnReport.Click
        Call Click_Report(CBool(LblSelectBtnShowAllORShowSum.Text))

        ScriptManager.RegisterStartupScript(Me, GetType(String), "Test", "<script>window.open('ShowReportCrystal.aspx')</script>", False)
    End Sub

    ''' <summary>
    ''' Empties the popup grid before showing the modal, so results from an earlier search are not
    ''' displayed again.
    ''' </summary>
    Protected Sub BtnShowVendor_Click(sender As Object, e As EventArgs) Handles BtnShowVendor.Click
        Me.GrviewVendor.DataSource = Nothing
        Me.GrviewVendor.DataBind()
        ModalPopupExtender1.Show()
    End Sub
    'Function/Sub In model Pop UP

    Sub SearchVendor()
        ' Searches vendors for the popup and caches the result in Session("GlShow1") for paging.
        ' The first item of DdlvendorGroup1 leaves the group filter at -1. The first radio item
        ' searches by ID and the other by name. Order and search modes are passed as list
        ' positions, so their item order is part of the query contract.
        Try
            Dim dt As DataTable

            Dim SelectVendorGroupID As Integer = -1
            If DdlvendorGroup1.SelectedIndex > 0 Then
                SelectVendorGroupID = CInt(DdlvendorGroup1.SelectedValue)
            End If
            If RdoSelect.Items(0).Selected Then 'Search By ID
                dt = ClsSql.SearchVendorByID(Defaultconn, SelectVendorGroupID, GlShopID, Me.TxtSearch.Text, DdlOrderBy.SelectedIndex, DdlSearchBy.SelectedIndex)

            Else 'Search By Name
                dt = ClsSql.SearchVendorByName(Defaultconn, SelectVendorGroupID, GlShopID, Me.TxtSearch.Text, DdlOrderBy.SelectedIndex, DdlSearchBy.SelectedIndex)
            End If
            If dt.Rows.Count > 0 Then
                GrviewVendor.DataSource = dt
                GrviewVendor.DataBind()
            Else
                ' The table stored below has the blank row that ShowNoResultFound added, so paging
                ' rebinds that row too.
                ShowNoResultFound(dt, GrviewVendor)
            End If
            Session("GlShow1") = dt

        Catch ex As Exception
            ' As in AddDeptMaterial, the error text goes straight into the response.
            Response.Write(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables the four popup search controls together.
    ''' </summary>
    Sub SetEnable(ByVal Boo As Boolean)
        DdlOrderBy.Enabled = Boo
        DdlSearchBy.Enabled = Boo
        DdlvendorGroup1.Enabled = Boo
        BtnSearch.Enabled = Boo
    End Sub
    ''' <summary>
    ''' Returns a script block, built around BtnSearch's client id, that tests for keycode 13 (the
    ''' Enter key).
    ''' </summary>
    Function ScriptTxtKeyPress_Search() As String
        Dim Js As String = "<script language:javascript> if (event.keycode==13){document.getElementById('" & Me.BtnSearch.ClientID & "'}</script>"
        Return Js
    End Function

    ''' <summary>
    ''' Both values are JavaScript-string-encoded, so quotes or backslashes in a vendor id or name
    ''' cannot end the string literals. The script writes the values into TxtVendorId and
    ''' TxtVendorName in the browser.
    ''' </summary>
    Function ScriptGrViewClick(ByVal VendorID As String, ByVal vendorName As String, ByVal GroupID As String) As String
        Dim Js As String = " document.getElementById('" & Me.TxtVendorId.ClientID & "').value=('" & HttpUtility.JavaScriptStringEncode(VendorID) & "'); document.getElementById('" & Me.TxtVendorName.ClientID & "').value=('" & HttpUtility.JavaScriptStringEncode(vendorName) & "');"
        Return Js
    End Function


    'Function/Sub In model Pop UP
    Protected Sub BtnSelectVendor_Click(sender As Object, e As EventArgs) Handles BtnSelectVendor.Click
        ' TxtVendorId is filled only by clicking a grid row on the client. An empty box means no
        ' vendor was picked, and the modal stays open.
        If TxtVendorId.Text = "" Then
            ScriptManager.RegisterStartupScript(Me, GetType(String), "test", "<script> alert('กรุณาเลือกผู้จัดจำหน่ายก่อน');</script>", False)
        Else
            ' The dropdown is reduced to exactly one entry, with the vendor name as text and the
            ' vendor id as value. PrepareShowData's CInt on DdlVendor therefore reads that id.
            DdlVendor.DataSource = Nothing
            DdlVendor.Items.Clear()

            DdlVendor.Items.Insert(0, TxtVendorName.Text)
            DdlVendor.Items(0).Value = TxtVendorId.Text


            Me.ModalPopupExtender1.Hide()
        End If

    End Sub

    Protected Sub BtnSearch_Click(sender As Object, e As EventArgs) Handles BtnSearch.Click
        SearchVendor()
    End Sub

    ''' <summary>
    ''' Same caching pattern as GrView paging, but using Session("GlShow1") and SearchVendor.
    ''' </summary>
    Protected Sub GrviewVendor_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles GrviewVendor.PageIndexChanging
        ' Set the index of the new display page. 
        Me.GrviewVendor.PageIndex = e.NewPageIndex

        ' Rebind the GridView control to 
        ' show data in the new page.
        If Session("GlShow1") Is Nothing = True Then
            SearchVendor()
        End If
        GrviewVendor.DataSource = Session("GlShow1")
        GrviewVendor.DataBind()
    End Sub
    ''' <summary>
    ''' A new page object handles each request, so this counter starts at 0 for every bind. It
    ''' counts data rows to alternate the mouse-out colour: odd rows go back to White and even rows
    ''' to #F7F6F3.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Sets the popup grid's header captions in cells 1, 2 and 4 by language. LangID 1 takes the
    ''' English keys and anything else the Thai ones. Each data row gets hover colours and, when its
    ''' VendorId is not DBNull, a click script that copies that vendor into the hidden text boxes.
    ''' </summary>
    Protected Sub GrviewVendor_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles GrviewVendor.RowDataBound
        If e.Row.RowType = DataControlRowType.Header Then
            Dim Section As String = Me.REPORTRECIVE
            If Session("LangID") = 1 Then
                e.Row.Cells(1).Text = XMLProfile.GetValue(Section, "VendorCodeEng")
                e.Row.Cells(2).Text = XMLProfile.GetValue(Section, "VendorNameEng")
                e.Row.Cells(4).Text = XMLProfile.GetValue(Section, "VendorGroupNameEng")
            Else
                e.Row.Cells(1).Text = XMLProfile.GetValue(Section, "VendorCodeThai")
                e.Row.Cells(2).Text = XMLProfile.GetValue(Section, "VendorNameThai")
                e.Row.Cells(4).Text = XMLProfile.GetValue(Section, "VendorGroupNameThai")
            End If
        End If
        If e.Row.RowType = DataControlRowType.DataRow Then
            i += 1
            e.Row.Attributes.Add("OnMouseOver", "style.backgroundColor='#FFE0C0'; style.foregroundColor='Green'")
            If i Mod 2 > 0 Then
                e.Row.Attributes.Add("OnMouseOut", "style.backgroundColor='White'")
            Else
                e.Row.Attributes.Add("OnMouseOut", "style.backgroundColor='#F7F6F3'")
            End If
            ' The blank row added by ShowNoResultFound has a DBNull VendorId, so it gets no click
            ' script.
            If Not IsDBNull(DataBinder.Eval(e.Row.DataItem, "VendorId")) Then
                Dim GroupID As String
                Dim VendorID As String
                Dim vendorName As String
                GroupID = DataBinder.Eval(e.Row.DataItem, "VendorgroupID")
                VendorID = DataBinder.Eval(e.Row.DataItem, "VendorId")
                vendorName = DataBinder.Eval(e.Row.DataItem, "VendorName")
                e.Row.Attributes.Add("OnClick", ScriptGrViewClick(VendorID, vendorName, GroupID))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Pairs with the EstablishConnection call at the start of Page_Load, so the default connection
    ''' lasts for exactly one request.
    ''' </summary>
    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
        Defaultconn.Close()
    End Sub

    ''' <summary>
    ''' Reloads DdlVendor for the new group, which replaces any single vendor chosen through the
    ''' popup.
    ''' </summary>
    Protected Sub DDlVendorGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DDlVendorGroup.SelectedIndexChanged
        AddVendor()
    End Sub

    ''' <summary>
    ''' Shows a one-row "NO RESULT FOUND!" message. It adds a blank row to the caller's table, which
    ''' stays in that table. It binds that row, then replaces its cells with one red, centred cell
    ''' spanning gv.Columns.Count. Binding the blank row also raises RowDataBound, whose DBNull
    ''' checks keep it from being styled as a total.
    ''' </summary>
    Private Sub ShowNoResultFound(ByVal source As DataTable, ByVal gv As GridView)

        source.Rows.Add(source.NewRow())
        gv.DataSource = source
        gv.DataBind()

        ' get the number of columns in the GridView
        Dim columnsCount As Integer = gv.Columns.Count

        ' call the Clear method of the Cells collection to delete all the 
        ' existing columns (cells) and add a new cell with our message
        gv.Rows(0).Cells.Clear()
        ' The column span is taken from the GridView's declared Columns collection, which the
        ' cleared row no longer reflects.
        gv.Rows(0).Cells.Add(New TableCell())

        ' the new cell must span across all columns
        gv.Rows(0).Cells(0).ColumnSpan = columnsCount
        gv.Rows(0).Cells(0).HorizontalAlign = HorizontalAlign.Center
        gv.Rows(0).Cells(0).ForeColor = Drawing.Color.Red
        gv.Rows(0).Cells(0).Text = "NO RESULT FOUND!"
    End Sub


End Class
