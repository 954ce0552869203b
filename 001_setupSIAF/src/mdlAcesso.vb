' Builds SQL Server connections from the form's server and database text boxes plus a user and
' password from the app settings. Connections are returned closed; callers open them and dispose
' of them with Using.
Imports System.Data.SqlClient

Module mdlAcesso

    Function ConSqlServer() As SqlConnection
        Dim StrConSQL As String
        StrConSQL = "Data Source=" & ImpEFD.xServer.Text & "; Initial Catalog=" & ImpEFD.xDBase.Text & "; User Id=" & ConfigurationManager.AppSettings("UserId") & "; Password=" & ConfigurationManager.AppSettings("Password")
        Return New SqlConnection(StrConSQL)
    End Function
    Function ConSqlServerAuditor() As SqlConnection
        Dim StrConSQL As String
        ' Uses the same server and credentials, but the catalog is fixed.
        StrConSQL = "Data Source=" & ImpEFD.xServer.Text & "; Initial Catalog=AuditorDB; User Id=" & ConfigurationManager.AppSettings("UserId") & "; Password=" & ConfigurationManager.AppSettings("Password")
        Return New SqlConnection(StrConSQL)
    End Function
End Module
