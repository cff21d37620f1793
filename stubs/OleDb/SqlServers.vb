' Stand-in for System.Data.Sql.SqlDataSourceEnumerator (SQL Server discovery; Mono's throws NotImplementedException):
' the one server found is this machine, when PELDEREN_SQLSERVER_DIR names the folder that holds its databases.
Namespace Global.System.Data.Sql

    Public NotInheritable Class SqlDataSourceEnumerator
        Public Shared ReadOnly Property Instance As New SqlDataSourceEnumerator

        Public Function GetDataSources() As DataTable
            Dim dt As New DataTable
            For Each c In {"ServerName", "InstanceName", "IsClustered", "Version"}
                dt.Columns.Add(c)
            Next
            If Environment.GetEnvironmentVariable("PELDEREN_SQLSERVER_DIR") <> "" Then dt.Rows.Add(Environment.MachineName, "", "No", "")
            Return dt
        End Function
    End Class

End Namespace
