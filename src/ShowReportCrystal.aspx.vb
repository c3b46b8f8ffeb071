' Stand-in for the Crystal Reports viewer (a report renderer that cannot be had here):
' lists the rows that the report page leaves in Session("GlReport"), under the report's name, dates and staff name.
Imports InventoryReportClass

Public Class ShowReportCrystal
    Inherits System.Web.UI.Page

    Protected WithEvents LblReportName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LblDates As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LblMember As Global.System.Web.UI.WebControls.Label
    Protected WithEvents GrReport As Global.System.Web.UI.WebControls.GridView

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        LblReportName.Text = CType(CInt(Session("SelectHeaderReport")), Cls_Report_Transfer_Receipt.Report_Document).ToString()
        LblDates.Text = Session("ReportStartDate") & " - " & Session("ReportEndDate")
        LblMember.Text = Session("Member")
        GrReport.DataSource = Session("GlReport")
        GrReport.DataBind()
    End Sub
End Class
