' Stand-in for the AJAX Control Toolkit's CalendarExtender (not served by NuGet): only what the page calls.
' The popup button asks the user for a date in Format and puts it into the target text box.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace AjaxControlToolkit
    Public Class CalendarExtender
        Inherits Control

        Public Property TargetControlID As String
        Public Property PopupButtonID As String
        Public Property Format As String

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Dim Target As Control = NamingContainer.FindControl(TargetControlID)
            Dim Button As WebControl = CType(NamingContainer.FindControl(PopupButtonID), WebControl)
            Dim Box As String = "document.getElementById('" & Target.ClientID & "')"
            Button.Attributes("onclick") = "var d = prompt('Date (" & Format & ")', " & Box & ".value); if (d !== null) { " & Box & ".value = d; } return false;"
        End Sub
    End Class
End Namespace
