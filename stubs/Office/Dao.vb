' Stand-in for DAO (Microsoft.Office.Interop.Access.Dao, the Access database engine): CompactDatabase
' compacts the SQLite file that stands for the .mdb into a new file.
Imports Mono.Data.Sqlite

Namespace Global.Microsoft.Office.Interop.Access.Dao

    Public Enum DatabaseTypeEnum
        dbVersion120 = 128
    End Enum

    Public Class DBEngine
        ' Like DAO, fails when DstName exists. Locale, options and password do not apply to SQLite.
        Public Sub CompactDatabase(SrcName As String, DstName As String, Optional DstLocale As Object = Nothing, Optional Options As Object = Nothing, Optional SrcLocale As Object = Nothing)
            Using cn As New SqliteConnection("Data Source=" & SrcName.Replace("\", "/") & ";FailIfMissing=True")
                cn.Open()
                Using cmd As New SqliteCommand("VACUUM INTO @f", cn)
                    cmd.Parameters.AddWithValue("@f", DstName.Replace("\", "/"))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

End Namespace
