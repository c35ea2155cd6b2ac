' Runs a three-step maintenance sequence on an Access database that sits next to the executable:
' back it up, compact it, then re-run index statements. The Shown handler picks the database file
' and password into two shared fields, which every later step reads. The buttons unlock in a fixed
' order: copy enables compact, compact enables reindex, and reindex hands focus to the close
' button. Any failure is appended to a text log under Logs and also shown in a message box.
Imports System.Data.OleDb
Imports JRO
Imports DataRep.ClsIndex
Imports System.IO
Imports System.Text

Public Class frmPrincipal

    ''' <summary>
    ''' Name of the chosen database file, relative to the startup folder. It is set once in the
    ''' Shown handler and then used by the copy, compact and reindex steps.
    ''' </summary>
    Private fileName As String
    ''' <summary>
    ''' Password set together with fileName. Only the compact step reads it; the reindex step puts
    ''' its own password text in its connection string.
    ''' </summary>
    Private pwdDB As String

    ''' <summary>
    ''' Appends one line per error, in the form "timestamp - step - error", to Logs\erroDataRep.txt
    ''' under the startup folder. On the first call it creates the folder and file and writes a
    ''' header row.
    ''' </summary>
    Private Sub writeLogErro(ByVal comando As String, ByVal erro As String)

        ' log de erro se dá atraves deste método 
        If Not File.Exists(Application.StartupPath & "\Logs\erroDataRep.txt") Then

            ' cria o arquivo de log caso não exista
            Directory.CreateDirectory(Application.StartupPath & "\Logs")
            ' File.Create runs only when the log is missing, so the header row is written once.
            ' GetBytes adds no encoding preamble.
            Using fs = File.Create((Application.StartupPath & "\Logs\erroDataRep.txt"))
                Dim info = New UTF8Encoding(True).GetBytes("Data e hora realização - Etapa execução - Código do erro e mensagem" + Environment.NewLine)
                fs.Write(info, 0, info.Length)
            End Using
        End If

        ' The second argument True opens the log in append mode, so earlier entries are kept.
        Dim erroLog As New StreamWriter(Application.StartupPath & "\Logs\erroDataRep.txt", True)
        erroLog.WriteLine(Date.Now & " - " & comando & " - " & erro)
        erroLog.Flush()
        erroLog.Close()
        erroLog.Dispose()

    End Sub

    ''' <summary>
    ''' Disables the button before closing so that a second click cannot reach Close while the form
    ''' is shutting down.
    ''' </summary>
    Private Sub btnFechar_Click(sender As Object, e As EventArgs) Handles btnFechar.Click

        Try

            ' Comando para fechar o aplicativo
            btnFechar.Enabled = False
            Me.Close()

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show("Erro:  " & ex.HResult & " - " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Step one: copies the database byte by byte into a new folder, updating the progress bar as
    ''' it goes. On success it unlocks the compact step.
    ''' </summary>
    Private Sub btnCopiarBancoDados_Click(sender As Object, e As EventArgs) Handles btnCopiarBancoDados.Click

        Try

            ' Copiar banco de dados

            'define o cursor do protudo de acordo com o processo realizado
            Cursor.Current = Cursors.WaitCursor
            ' DoEvents lets the wait cursor and the disabled controls repaint before the long
            ' synchronous copy starts.
            Application.DoEvents()

            lblCopiarBancoDados.Enabled = False
            btnCopiarBancoDados.Enabled = False
            pgbCopiarBancoDados.Enabled = False

            '' Cria uma pasta na mesma que o app está sendo executado já com a hora que o processo foi realizado
            Dim directoryBackup As String = Application.StartupPath & "\Back" & Date.Now.ToString.Replace("/", String.Empty).Replace(":", String.Empty).Replace(" ", String.Empty)
            ' The folder name is "Back" plus the current date and time with slashes, colons and
            ' spaces removed. Its exact form follows the current culture's date format, so runs at
            ' different times land in separate folders.
            Directory.CreateDirectory(directoryBackup)

            '' executar cópia
            Using fs As New FileStream(Application.StartupPath & "\" & fileName, FileMode.Open)
                ' FileMode.Create overwrites a file of the same name if the timestamped folder
                ' already held one.
                Using wfs As New FileStream(directoryBackup & "\" & fileName, FileMode.Create)
                    ' buf(1024) declares 1025 elements, but each Read asks for at most 1024 bytes.
                    ' Writing bytesRead rather than the buffer size keeps the last partial block
                    ' exact.
                    Dim fileLength As Long, bytesRead As Integer, buf(1024) As Byte

                    fileLength = fs.Length
                    ' The loop ends when Position reaches Length. A file of 0 bytes skips it
                    ' entirely and leaves an empty copy.
                    Do While fs.Position < fileLength
                        bytesRead = fs.Read(buf, 0, 1024)
                        wfs.Write(buf, 0, bytesRead)
                        ' Position is divided by fileLength as a Double, and the result is rounded
                        ' into the Integer Value against the default Maximum of 100. For a
                        ' 10,000-byte file, fileLength is 10,000; after the first 1,024-byte read
                        ' this gives 10.24, shown as 10.
                        pgbCopiarBancoDados.Value = (fs.Position / fileLength) * 100
                        Application.DoEvents()
                    Loop

                    wfs.Flush()
                    wfs.Close()
                    fs.Close()
                End Using
            End Using
            ' Resetting the bar here means it shows full only while the copy is running.
            pgbCopiarBancoDados.Value = 0

            lblCompactarReparar.Enabled = True
            btnCompactarReparar.Enabled = True
            pgbCompactarReparar.Enabled = True
            btnCompactarReparar.Focus()

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            writeLogErro("Copiando banco de dados", ex.HResult & " - " & ex.Message)
            MessageBox.Show("Erro: " & ex.HResult & " - " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Chooses the database by probing a fixed list of file names in the startup folder. Checks run
    ''' top to bottom, and each hit overwrites the fields, so when several files exist the last one
    ''' found wins. For example, if both Consult.mdb and Contas.mdb exist, Contas.mdb is chosen.
    ''' </summary>
    Private Sub frmPrincipal_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Try

            If IO.File.Exists(Application.StartupPath & "\Consult.mdb") Then
                fileName = "Consult.mdb"
                pwdDB = "YOUR_DB_PASSWORD"
            End If

            If IO.File.Exists(Application.StartupPath & "\Hemodoc.mdb") Then
                fileName = "Hemodoc.mdb"
                pwdDB = "YOUR_DB_PASSWORD"
            End If

            If IO.File.Exists(Application.StartupPath & "\Visiodoc.mdb") Then
                fileName = "Visiodoc.mdb"
                pwdDB = "YOUR_DB_PASSWORD"
            End If

            If File.Exists(Application.StartupPath & "\DataEco.mdb") Then
                fileName = "DataEco.mdb"
                pwdDB = "YOUR_DB_PASSWORD"
            End If

            If File.Exists(Application.StartupPath & "\DataFisio.mdb") Then
                fileName = "DataFisio.mdb"
                pwdDB = "YOUR_DB_PASSWORD"
            End If

            If IO.File.Exists(Application.StartupPath & "\DataSlim.mdb") Then
                fileName = "DataSlim.mdb"
                pwdDB = "YOUR_DB_PASSWORD"
            End If

            If IO.File.Exists(Application.StartupPath & "\DataLaudos.mdb") Then
                fileName = "DataLaudos.mdb"
                pwdDB = "YOUR_DB_PASSWORD"
            End If

            If IO.File.Exists(Application.StartupPath & "\Trauma.mdb") Then
                fileName = "Trauma.mdb"
                pwdDB = "YOUR_DB_PASSWORD"
            End If

            If IO.File.Exists(Application.StartupPath & "\Estoque.mdb") Then
                fileName = "Estoque.mdb"
                pwdDB = "YOUR_DB_PASSWORD"
            End If

            If IO.File.Exists(Application.StartupPath & "\Contas.mdb") Then
                fileName = "Contas.mdb"
                pwdDB = "YOUR_DB_PASSWORD"
            End If

            ' This branch runs when none of the listed files exists, because fileName was never
            ' assigned. The message goes into fileName for display, and the copy controls are
            ' disabled, so the later steps cannot start from a bad path.
            If fileName = String.Empty Then
                fileName = "Banco de dados não encontrado!"
                lblCopiarBancoDados.Enabled = False
                btnCopiarBancoDados.Enabled = False
                pgbCopiarBancoDados.Enabled = False
            End If

            ' Shows the full path of the chosen file, or the not-found text, so the user can
            ' confirm the target.
            Me.txtMsg.Text = "Siga os passoas abaixo --- " & Application.StartupPath & "\" & fileName

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            writeLogErro("Iniciando DataRep", ex.HResult & " - " & ex.Message)
            MessageBox.Show("Erro: " & ex.HResult & " - " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Step two: renames by copy, then compacts the side copy back under the original name. JRO's
    ''' CompactDatabase needs a destination that does not yet exist, so the original must be deleted
    ''' before compacting.
    ''' </summary>
    Private Sub btnCompactarReparar_Click(sender As Object, e As EventArgs) Handles btnCompactarReparar.Click
        Try

            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()

            lblCompactarReparar.Enabled = False
            btnCompactarReparar.Enabled = False
            pgbCompactarReparar.Enabled = False

            ' Copiar banco de dados para compactar e reparar o banco de dados
            If IO.File.Exists(Application.StartupPath & "\BKPDTDC" & fileName) Then
                ' A side copy left by an earlier run is removed first, so the copy below starts
                ' clean.
                IO.File.Delete(Application.StartupPath & "\BKPDTDC" & fileName)
            End If

            ' The side copy is the only surviving data once the original is deleted on the next
            ' lines. The Finally block depends on it to restore the file.
            IO.File.Copy(Application.StartupPath & "\" & fileName, Application.StartupPath & "\BKPDTDC" & fileName, True)

            ' Excluir o arquivo original do banco de dados
            If IO.File.Exists(Application.StartupPath & "\" & fileName) Then
                IO.File.Delete(Application.StartupPath & "\" & fileName)
            End If

            ' chama o componente interno de compactacao do jro
            Dim db As JetEngine = New JetEngine

            Dim sConnPac As String = "Provider=Microsoft.Jet.OleDb.4.0; Data Source=" & Application.StartupPath & "\BKPDTDC" & fileName & "; Jet OLEDB:Database Password=" & pwdDB & ";"
            ' Both strings use the same password. Engine Type=5 makes the rebuilt file use the Jet
            ' 4.0 format.
            Dim sConnUnPac As String = "Provider=Microsoft.Jet.OleDb.4.0; Data Source=" & Application.StartupPath & "\" & fileName & "; Jet OLEDB:Database Password=" & pwdDB & ";Engine Type=5;"

            ' efetua a compactacao do bkp para o nome original
            db.CompactDatabase(sConnPac, sConnUnPac)

            ' Excluir o arquivo BKP do banco de dados
            If IO.File.Exists(Application.StartupPath & "\BKPDTDC" & fileName) Then
                ' This line is reached only after CompactDatabase succeeded. The side copy is
                ' dropped here, so Finally finds the original in place and moves nothing.
                IO.File.Delete(Application.StartupPath & "\BKPDTDC" & fileName)
            End If

            pgbCompactarReparar.Value = 0

            ' The reindex step is unlocked only on success. After a failure, none of the step
            ' buttons is enabled again.
            lblReindexarBancoDados.Enabled = True
            btnReindexarBancoDados.Enabled = True
            pgbReindexarBancoDados.Enabled = True
            btnReindexarBancoDados.Focus()

        Catch ex As IOException
            Cursor.Current = Cursors.Default
            writeLogErro("Compactando banco de dados", ex.HResult & " - " & ex.Message)
            MessageBox.Show("Erro: " & ex.HResult & " - " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            writeLogErro("Compactando banco de dados", ex.HResult & " - " & ex.Message)
            MessageBox.Show("Erro: " & ex.HResult & " - " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' A failure after the original was deleted puts the side copy back under its name.
            If Not IO.File.Exists(Application.StartupPath & "\" & fileName) AndAlso IO.File.Exists(Application.StartupPath & "\BKPDTDC" & fileName) Then
                IO.File.Move(Application.StartupPath & "\BKPDTDC" & fileName, Application.StartupPath & "\" & fileName)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Step three: runs each statement from the index list against the open database. Only
    ''' Consult.mdb has a branch; for any other fileName the Select matches nothing, and only the
    ''' Finally block runs.
    ''' </summary>
    Private Sub btnReindexarBancoDados_Click(sender As Object, e As EventArgs) Handles btnReindexarBancoDados.Click

        Try

            lblReindexarBancoDados.Enabled = False
            btnReindexarBancoDados.Enabled = False
            pgbReindexarBancoDados.Enabled = False

            Application.DoEvents()

            Select Case fileName

                    '#################################################################################################################
                    '######### CONSULT #########################################################################
                    '##############################################################################################################

                Case "Consult.mdb"

                    Dim sqlBancoDados As New clsConsult

                    ' This connection opens Consult.mdb by its fixed name with its own
                    ' credentials, not through fileName or pwdDB.
                    Dim conn As New OleDbConnection("Provider=Microsoft.Jet.OleDb.4.0; Data Source=" & Application.StartupPath & "\Consult.mdb; Jet OLEDB:Database Password=YOUR_DB_PASSWORD; Persist Security Info=False;")

                    Cursor.Current = Cursors.WaitCursor

                    If conn.State = ConnectionState.Closed Then
                        conn.Open()
                    End If

                    Dim cmd As New OleDbCommand

                    pgbReindexarBancoDados.Value = 1
                    ' Value starts at 1 and the Maximum is the statement count plus 1. Every
                    ' statement adds 1, success or failure, so the bar ends full. With 3
                    ' statements the Maximum is 4, and Value goes 1, 2, 3, 4.
                    pgbReindexarBancoDados.Maximum = sqlBancoDados._IndexString.Count + 1

                    ' Each statement has its own Try, so one failing statement is logged and the
                    ' loop moves on to the next.
                    For Each _Index In sqlBancoDados._IndexString

                        Try

                            cmd = New OleDbCommand(_Index, conn)
                            cmd.ExecuteNonQuery()
                            cmd.Dispose()
                            pgbReindexarBancoDados.Value += 1

                        Catch ex As OleDbException

                            Cursor.Current = Cursors.Default
                            ' SQLState is text compared against numbers. The two listed codes are
                            ' only logged; any other code is logged and also shown to the user.
                            Select Case ex.Errors(0).SQLState
                                Case 3283, 3375
                                    ' verifica se índice existe
                                    writeLogErro("Reindexando", ex.Errors(0).NativeError & " - " & ex.Errors(0).SQLState & " - " & ex.Errors(0).Message)
                                Case Else
                                    ' outro tipo de erro
                                    writeLogErro("Reindexando", ex.Errors(0).NativeError & " - " & ex.Errors(0).SQLState & " - " & ex.Errors(0).Message)
                                    MessageBox.Show("Erro: " & ex.Errors(0).NativeError & " - " & ex.Errors(0).SQLState & " - " & ex.Errors(0).Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Select
                            ' The increment also runs in the error paths, which keeps Value in
                            ' step with the Maximum set above.
                            pgbReindexarBancoDados.Value += 1

                        Catch ex As Exception

                            Cursor.Current = Cursors.Default
                            writeLogErro("Reindexando", ex.HResult & " - " & ex.Message)
                            MessageBox.Show("Erro: " & ex.HResult & " - " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            pgbReindexarBancoDados.Value += 1

                        End Try

                    Next

                    Cursor.Current = Cursors.Default

                    conn.Close()

            End Select

        Catch ex As OleDbException
            Cursor.Current = Cursors.Default
            writeLogErro("Reindexando", ex.Errors(0).NativeError & " - " & ex.Errors(0).SQLState & " - " & ex.Errors(0).Message)
            MessageBox.Show("Erro: " & ex.Errors(0).NativeError & " - " & ex.Errors(0).SQLState & " - " & ex.Errors(0).Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            writeLogErro("Reindexando", ex.HResult & " - " & ex.Message)
            MessageBox.Show("Erro: " & ex.HResult & " - " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs whatever the outcome, so the bar always resets and focus moves to the close
            ' button as the last step of the sequence.
            pgbReindexarBancoDados.Value = 0
            btnFechar.Focus()
        End Try

    End Sub

End Class
