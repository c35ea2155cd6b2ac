' Stand-in for JRO's JetEngine (Jet and Replication Objects), a COM component that these machines
' lack. A .mdb file here is a SQLite database (stubs/OleDb): CompactDatabase writes the compacted
' copy of the source database to the destination with SQLite's VACUUM INTO.
Imports System.Data.OleDb

Namespace Global.JRO

    Public Class JetEngine
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Dim source As New OleDbConnection(SourceConnection)
            source.Open()
            Try
                Dim cmd As New OleDbCommand("VACUUM INTO ?", source)
                cmd.Parameters.AddWithValue("Destino", OleDbConnection.DataSource(Destconnection))
                cmd.ExecuteNonQuery()
            Finally
                source.Close()
            End Try
        End Sub
    End Class

End Namespace
