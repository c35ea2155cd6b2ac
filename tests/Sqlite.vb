Imports System.Collections.Generic
Imports Mono.Data.Sqlite

''' <summary>Reads and sets up a .mdb file of the Jet stand-in straight through SQLite.</summary>
Public Module Sqlite
    ''' <summary>The first column of each row, as text; the values bind to the ? markers.</summary>
    Public Function Consulta(ByVal arquivo As String, ByVal sql As String, ByVal ParamArray valores() As Object) As List(Of String)
        Using conn As New SqliteConnection("Data Source=" & arquivo & ";FailIfMissing=True")
            conn.Open()
            Using cmd As New SqliteCommand(sql, conn)
                For Each valor As Object In valores
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = valor})
                Next
                Dim linhas As New List(Of String)
                Using leitor As SqliteDataReader = cmd.ExecuteReader()
                    While leitor.Read()
                        linhas.Add(Convert.ToString(leitor(0)))
                    End While
                End Using
                Return linhas
            End Using
        End Using
    End Function
End Module
