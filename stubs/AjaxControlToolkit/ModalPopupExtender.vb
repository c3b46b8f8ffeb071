' Stand-in for the AJAX Control Toolkit's ModalPopupExtender (not served by NuGet): only what the page calls.
' The pop-up panel starts hidden; Show() and Hide() show and hide it on full and async postbacks;
' the cancel control hides it in the browser.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace AjaxControlToolkit
    Public Class ModalPopupExtender
        Inherits Control

        Public Property TargetControlID As String
        Public Property PopupControlID As String
        Public Property CancelControlID As String
        Private Shown As Boolean?

        Public Sub Show()
            Shown = True
        End Sub

        Public Sub Hide()
            Shown = False
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Dim Popup As WebControl = CType(NamingContainer.FindControl(PopupControlID), WebControl)
            Dim Display As String = If(Shown.GetValueOrDefault(), "", "none")
            Popup.Style("display") = Display
            If Shown.HasValue Then
                ScriptManager.RegisterStartupScript(Page, GetType(ModalPopupExtender), ClientID, "document.getElementById('" & Popup.ClientID & "').style.display='" & Display & "';", True)
            End If
            If Not String.IsNullOrEmpty(CancelControlID) Then
                Dim Cancel As WebControl = CType(NamingContainer.FindControl(CancelControlID), WebControl)
                Cancel.Attributes("onclick") = "document.getElementById('" & Popup.ClientID & "').style.display='none'; return false;"
            End If
        End Sub
    End Class
End Namespace
