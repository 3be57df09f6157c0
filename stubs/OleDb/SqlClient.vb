' Stand-in for System.Data.SqlClient inside WatchDog. ZALTETIXCommon carries its own SqlClient
' stand-in, which would make System.Data's names ambiguous here; a type in the program's own source
' wins over both. SQL Server cannot be had: these hand on to the OleDb stand-in (SQLite).
Namespace Global.System.Data.SqlClient
    Public Class SqlConnection
        Inherits OleDb.OleDbConnection
        Public Sub New()
        End Sub
        Public Sub New(ByVal connectionString As String)
            MyBase.New(connectionString)
        End Sub
    End Class

    Public Class SqlCommand
        Inherits OleDb.OleDbCommand
    End Class

    Public Class SqlParameter
        Inherits OleDb.OleDbParameter
        Public Sub New(ByVal name As String, ByVal type As SqlDbType)
            ParameterName = name
        End Sub
    End Class
End Namespace
