Imports System.Data
Imports MySql.Data.MySqlClient

Namespace InventoryReportClass
    ''' <summary>
    ''' Every query in this class goes through GetTable with named parameters, and the report class
    ''' also sends its DROP and CREATE statements through it.
    ''' </summary>
    Public Class ClsSql
        'Run a query; Params holds name, value, name, value ...
        Friend Function GetTable(ByVal Conn As MySqlConnection, ByVal Sql As String, ByVal ParamArray Params() As Object) As DataTable
            Dim dt As New DataTable
            Using Cmd As New MySqlCommand(Sql, Conn)
                ' The loop steps by two up to Length - 2, so a four-element Params runs for i = 0
                ' and 2, an odd trailing element is skipped, and an empty Params adds nothing.
                For i As Integer = 0 To Params.Length - 2 Step 2
                    ' AddWithValue takes the parameter's type from the runtime type of the value,
                    ' so an Integer binds as a number and a Date as a date.
                    Cmd.Parameters.AddWithValue(Params(i), Params(i + 1))
                Next
                Using Adapter As New MySqlDataAdapter(Cmd)
                    ' Fill opens a closed connection and closes it again, and a statement with no
                    ' result set, such as DROP or CREATE, leaves dt empty with no columns.
                    Adapter.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Returns the first column of the first row. It gives DBNull both when there are no rows
        ''' and when that cell is NULL, which is why callers test IsDBNull or call ToString.
        ''' </summary>
        Private Function GetValue(ByVal Conn As MySqlConnection, ByVal Sql As String, ByVal ParamArray Params() As Object) As Object
            ' Handing the received array to a ParamArray parameter passes it unchanged, so the
            ' name and value pairs reach GetTable as they were given.
            Dim dt As DataTable = GetTable(Conn, Sql, Params)
            If dt.Rows.Count = 0 Then
                Return DBNull.Value
            End If
            Return dt.Rows(0)(0)
        End Function

        ''' <summary>
        ''' Lists the locations linked to the staff member other than ProLevelID, so passing the
        ''' chosen source location leaves it out of the result.
        ''' </summary>
        Public Function SearchProLevelID(ByVal Conn As MySqlConnection, ByVal StaffID As String, ByVal ProLevelID As Integer) As DataTable
            Return GetTable(Conn, "SELECT p.ProductLevelID, p.ProductLevelName FROM ProductLevel p INNER JOIN StaffProductLevel s ON s.ProductLevelID = p.ProductLevelID WHERE s.StaffID = @StaffID AND p.ProductLevelID <> @ProLevelID ORDER BY p.ProductLevelID", "@StaffID", StaffID, "@ProLevelID", ProLevelID)
        End Function

        ''' <summary>
        ''' Gives the IpAddress and DatabaseName columns, which match the two arguments
        ''' EstablishConnection takes.
        ''' </summary>
        Public Function Search_Ip_And_Base(ByVal Conn As MySqlConnection, ByVal ProLevelID As Integer) As DataTable
            Return GetTable(Conn, "SELECT IpAddress, DatabaseName FROM ProductLevel WHERE ProductLevelID = @ProLevelID", "@ProLevelID", ProLevelID)
        End Function

        Public Function SearchMaterialGroup(ByVal Conn As MySqlConnection, ByVal ShopID As Integer) As DataTable
            Return GetTable(Conn, "SELECT MaterialGroupID, MaterialGroupName FROM MaterialGroup WHERE ShopID = @ShopID ORDER BY MaterialGroupName", "@ShopID", ShopID)
        End Function

        Public Function SearchMaterialDept(ByVal Conn As MySqlConnection, ByVal ShopID As Integer, ByVal MaterialGroupID As Integer) As DataTable
            ' The -1 test switches the group filter off: group 1 keeps only that group's
            ' departments, while -1 from an All item keeps every department of the shop.
            Return GetTable(Conn, "SELECT MaterialDeptID, MaterialDeptName FROM MaterialDept WHERE ShopID = @ShopID AND (@MaterialGroupID = -1 OR MaterialGroupID = @MaterialGroupID) ORDER BY MaterialDeptName", "@ShopID", ShopID, "@MaterialGroupID", MaterialGroupID)
        End Function

        Public Function SearchMaterials(ByVal Conn As MySqlConnection, ByVal ShopID As Integer, ByVal MaterialGroupID As Integer, ByVal MaterialDeptID As Integer) As DataTable
            ' Materials reach their group only through their department, so the group filter reads
            ' md.MaterialGroupID from the join.
            Return GetTable(Conn, "SELECT m.MaterialID, m.MaterialName FROM Materials m INNER JOIN MaterialDept md ON md.MaterialDeptID = m.MaterialDeptID WHERE m.ShopID = @ShopID AND (@MaterialGroupID = -1 OR md.MaterialGroupID = @MaterialGroupID) AND (@MaterialDeptID = -1 OR m.MaterialDeptID = @MaterialDeptID) ORDER BY m.MaterialName", "@ShopID", ShopID, "@MaterialGroupID", MaterialGroupID, "@MaterialDeptID", MaterialDeptID)
        End Function

        Public Function SearchVendorGroup(ByVal Conn As MySqlConnection, ByVal ShopID As Integer) As DataTable
            Return GetTable(Conn, "SELECT VendorGroupID, VendorGroupName FROM VendorGroup WHERE ShopID = @ShopID ORDER BY VendorGroupID", "@ShopID", ShopID)
        End Function

        Public Function SearchVendor(ByVal Conn As MySqlConnection, ByVal VendorGroupID As Integer, ByVal ShopID As Integer, ByVal VendorID As Integer) As DataTable
            ' Each filter is skipped by -1, so VendorGroupID -1 with VendorID -1 returns every
            ' vendor of the shop.
            Return GetTable(Conn, "SELECT VendorID, VendorName FROM Vendors WHERE ShopID = @ShopID AND (@VendorGroupID = -1 OR VendorGroupID = @VendorGroupID) AND (@VendorID = -1 OR VendorID = @VendorID) ORDER BY VendorName", "@ShopID", ShopID, "@VendorGroupID", VendorGroupID, "@VendorID", VendorID)
        End Function

        Public Function SearchVendorByID(ByVal Conn As MySqlConnection, ByVal VendorGroupID As Integer, ByVal ShopID As Integer, ByVal Text As String, ByVal OrderBy As Integer, ByVal SearchBy As Integer) As DataTable
            ' This wrapper and SearchVendorByName differ only in the column that Text is matched
            ' against.
            Return SearchVendorBy(Conn, "v.VendorCode", VendorGroupID, ShopID, Text, OrderBy, SearchBy)
        End Function

        Public Function SearchVendorByName(ByVal Conn As MySqlConnection, ByVal VendorGroupID As Integer, ByVal ShopID As Integer, ByVal Text As String, ByVal OrderBy As Integer, ByVal SearchBy As Integer) As DataTable
            Return SearchVendorBy(Conn, "v.VendorName", VendorGroupID, ShopID, Text, OrderBy, SearchBy)
        End Function

        'SearchBy 0: starts with, 1: contains, 2: is exactly; OrderBy 0: code, 1: name
        Private Function SearchVendorBy(ByVal Conn As MySqlConnection, ByVal Field As String, ByVal VendorGroupID As Integer, ByVal ShopID As Integer, ByVal Text As String, ByVal OrderBy As Integer, ByVal SearchBy As Integer) As DataTable
            ' SearchBy indexes this array, and a value outside 0 to 2 throws
            ' IndexOutOfRangeException. Text stays a bound parameter, and the wildcards are added
            ' by CONCAT in SQL, so SearchBy 0 with "V01" matches V010, V011 and V012.
            Dim Match As String() = {"LIKE CONCAT(@Text, '%')", "LIKE CONCAT('%', @Text, '%')", "= @Text"}
            ' OrderBy indexes this array the same way: 0 sorts by code and 1 by name.
            Dim Order As String() = {"v.VendorCode", "v.VendorName"}
            Dim Sql As String = "SELECT v.VendorID, v.VendorCode, v.VendorName, v.VendorGroupID, g.VendorGroupName FROM Vendors v INNER JOIN VendorGroup g ON g.VendorGroupID = v.VendorGroupID" & _
                " WHERE v.ShopID = @ShopID AND (@VendorGroupID = -1 OR v.VendorGroupID = @VendorGroupID) AND " & Field & " " & Match(SearchBy) & " ORDER BY " & Order(OrderBy)
            ' A @VendorGroupID of -1 searches across all vendor groups of the shop.
            Return GetTable(Conn, Sql, "@ShopID", ShopID, "@VendorGroupID", VendorGroupID, "@Text", Text)
        End Function

        Public Function SearchVendorShopID(ByVal Conn As MySqlConnection, ByVal VendorID As Integer) As Integer
            Dim ShopID As Object = GetValue(Conn, "SELECT ShopID FROM Vendors WHERE VendorID = @VendorID", "@VendorID", VendorID)
            ' Gives -1 when no vendor row exists or its ShopID is NULL.
            Return If(IsDBNull(ShopID), -1, CInt(ShopID))
        End Function

        Public Function SearchVendorShopIDByVendorGroup(ByVal Conn As MySqlConnection, ByVal VendorGroupID As Integer) As Integer
            Dim ShopID As Object = GetValue(Conn, "SELECT ShopID FROM VendorGroup WHERE VendorGroupID = @VendorGroupID", "@VendorGroupID", VendorGroupID)
            ' Follows the same rule: -1 for a missing group or a NULL ShopID.
            Return If(IsDBNull(ShopID), -1, CInt(ShopID))
        End Function

        Public Function SearchDocumentTypeIDAddReduce(ByVal Conn As MySqlConnection) As String
            ' GROUP_CONCAT returns one comma list, such as "6,8" for two types, in the form
            ' FIND_IN_SET expects. With no matching types it returns NULL, which ToString turns
            ' into an empty list.
            Return GetValue(Conn, "SELECT GROUP_CONCAT(DocumentTypeID ORDER BY DocumentTypeID) FROM DocumentType WHERE AddReduce = 1").ToString()
        End Function

        Public Function SearchStaffName(ByVal Conn As MySqlConnection, ByVal StaffID As String) As String
            ' An unknown StaffID gives no rows and so DBNull, and ToString then returns an empty
            ' name.
            Return GetValue(Conn, "SELECT StaffName FROM Staffs WHERE StaffID = @StaffID", "@StaffID", StaffID).ToString()
        End Function
    End Class
End Namespace
