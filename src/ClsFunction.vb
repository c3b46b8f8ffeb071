Imports System.Data
Imports System.Web.UI.WebControls

Namespace InventoryReportClass
    Public Class ClsFunction
        'Fill a list from a table; AddAll puts a first item of value -1 (AllType 0: All, 1: Not Specified)
        Public Sub AddDataTableIntoCbo(ByVal dt As DataTable, ByVal cbo As DropDownList, ByVal TextField As String, ByVal ValueField As String, ByVal SelectValue As Object, ByVal AddAll As Boolean, ByVal AllType As Integer)
            cbo.Items.Clear()
            If AddAll Then
                If AllType = 0 Then
                    cbo.Items.Add(New ListItem("-- All --", "-1"))
                Else
                    cbo.Items.Add(New ListItem("-- Not Specified --", "-1"))
                End If
            End If
            ' A DBNull cell becomes an empty string through ToString, so a row with a NULL text or
            ' value still gives an item.
            For Each dr As DataRow In dt.Rows
                cbo.Items.Add(New ListItem(dr(TextField).ToString(), dr(ValueField).ToString()))
            Next
            ' FindByValue compares strings, so a numeric SelectValue of -1 finds the All or Not
            ' Specified item when AddAll is set.
            Dim Item As ListItem = cbo.Items.FindByValue(CStr(SelectValue))
            If Item IsNot Nothing Then
                cbo.SelectedIndex = cbo.Items.IndexOf(Item)
            ElseIf cbo.Items.Count > 0 Then
                cbo.SelectedIndex = 0
            End If
        End Sub
    End Class
End Namespace
