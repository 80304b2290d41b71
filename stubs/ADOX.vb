' Stand-in for COM's ADOX library (Microsoft ADO Ext. for DDL and Security), which this machine
' cannot have. Only Catalog.Create, called by basAccessDB.pADOXCreateMDB, is here: it makes the
' new empty database file named by the connection string's Data Source as an SQLite file, the
' format that the System.Data.OleDb stand-in beside it opens.
Namespace Global.ADOX

    Public Class Catalog

        Public Sub Create(ByVal strConnect As String)
            Dim objBuilder As New System.Data.Common.DbConnectionStringBuilder()
            objBuilder.ConnectionString = strConnect
            Mono.Data.Sqlite.SqliteConnection.CreateFile(CStr(objBuilder("Data Source")))
        End Sub

    End Class

End Namespace
