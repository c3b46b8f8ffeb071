Imports System.Configuration
Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl
    ''' <summary>
    ''' Each call opens a new connection; the rest of the shown code takes it as the Conn argument
    ''' of every query.
    ''' </summary>
    Public Class CDBUtil
        'Open a connection to a database on a server, user and password from appSettings
        Public Function EstablishConnection(ByVal IPAddress As String, ByVal DataBase As String) As MySqlConnection
            Dim ConnString As New MySqlConnectionStringBuilder
            ConnString.Server = IPAddress
            ConnString.Database = DataBase
            ConnString.UserID = ConfigurationManager.AppSettings("DBUser")
            ConnString.Password = ConfigurationManager.AppSettings("DBPassword")
            ' The utf8mb4 character set carries the full Unicode range, including four-byte
            ' characters.
            ConnString.CharacterSet = "utf8mb4"
            ConnString.SslMode = MySqlSslMode.Disabled
            Dim Conn As New MySqlConnection(ConnString.ConnectionString)
            ' The connection is already open when it is returned, and the caller must close it.
            Conn.Open()
            Return Conn
        End Function
    End Class
End Namespace
