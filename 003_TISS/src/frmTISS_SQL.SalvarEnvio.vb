' Saves a finished batch submission. It writes a header row to the TISS table over cnnTISS and
' links each checked doctor, agreement and procedure to that row. It then stamps Lote_TISS on the
' matching reception items over cnn, and builds a Fatura row with per-procedure, per-doctor and
' per-agreement totals. The order matters: the invoice statements select items by Lote_TISS, so
' they only find what the earlier UPDATE stamped. The remaining handlers make Enter act as Tab,
' select text on focus, and show a login dialog when the form first appears.
Imports System.Data.OleDb

Partial Public Class frmTISS_SQL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole save inside one Try. Any exception from any step stops the remaining steps,
    ''' restores the cursor and shows the message. Statements already executed by then stay
    ''' executed, because each one runs as its own command.
    ''' </summary>
    Private Sub btnSalvarEnvio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalvarEnvio.Click
        Try
            Dim Reg_TISS As Integer = 0
            Dim vSolicitante As String
            Dim vDataUtilizada As String

            Cursor.Current = Cursors.WaitCursor

            ' The caption of the chosen radio button, not a flag, is what gets stored as
            ' dataUtilizada. If rbDataAtendimento is not checked, the caption of rbDataLiberacao
            ' is used.
            If rbDataAtendimento.Checked = True Then
                vDataUtilizada = rbDataAtendimento.Text
            Else
                vDataUtilizada = rbDataLiberacao.Text
            End If

            ' With a specific name chosen, the combo text is stored as medico. Otherwise the
            ' caption of rbNomeCadaMedico itself is stored.
            If rbNomeEspecificado.Checked = True Then
                vSolicitante = cbMedicoEspecifico.Text
            Else
                vSolicitante = rbNomeCadaMedico.Text
            End If

            ' Dates are written as #year/month/day# literals built from their numeric parts, so
            ' month 3, day 5 ends as "/3/5#", with no leading zeros and no culture formatting.
            ' chkPessoaJuridica.Checked concatenates as True or False. Computador always gets an
            ' empty string literal.
            vSql = "INSERT INTO TISS" & _
                      "(DataInicial, DataFinal, Hora, medico, hash, nomeArquivo, dataUtilizada, tipoGuia, codigoPrestadorOperadora, tagCodigoPrestador, lote, pessoaJuridica, totalContas, dataHoraGerado, usuario, computador)" & _
                      " SELECT #" & dtpDataInicial.Value.Year.ToString & "/" & dtpDataInicial.Value.Month.ToString & "/" & dtpDataInicial.Value.Day.ToString & "#," & _
                        " #" & dtpDataFinal.Value.Year.ToString & "/" & dtpDataFinal.Value.Month.ToString & "/" & dtpDataFinal.Value.Day.ToString & "#," & _
                        " ?, ?, ?, ?, ?, ?, ?, ?, ?, " & chkPessoaJuridica.Checked & ", ?, #" & Now.Year & "/" & Now.Month & "/" & Now.Day & "#, ?, ''"

            If cnnTISS.State = ConnectionState.Closed Then
                cnnTISS.Open()
            End If

            Dim cmdTISSInsert As OleDbCommand = New OleDbCommand(vSql, cnnTISS)
            ' OleDb placeholders are positional. The eleven AddWithValue calls must stay in the
            ' same order as the eleven "?" in the SELECT list, and the "@" names are not used for
            ' matching. Appending "" turns a Nothing string into an empty one.
            cmdTISSInsert.Parameters.AddWithValue("@hora", hora & "")
            cmdTISSInsert.Parameters.AddWithValue("@medico", vSolicitante)
            cmdTISSInsert.Parameters.AddWithValue("@hash", ResultHash & "")
            cmdTISSInsert.Parameters.AddWithValue("@nomeArquivo", txtPathXML.Text)
            cmdTISSInsert.Parameters.AddWithValue("@dataUtilizada", vDataUtilizada)
            cmdTISSInsert.Parameters.AddWithValue("@tipoGuia", cbTipoGuia.Text)
            cmdTISSInsert.Parameters.AddWithValue("@codigoPrestadorOperadora", txtCodOperadora.Text.Trim)
            cmdTISSInsert.Parameters.AddWithValue("@tagCodigoPrestador", cbCodigoPrestadorOperadora.Text)
            cmdTISSInsert.Parameters.AddWithValue("@lote", txtNLote.Text.Trim)
            cmdTISSInsert.Parameters.AddWithValue("@totalContas", txtTotalContas.Text.Trim)
            cmdTISSInsert.Parameters.AddWithValue("@usuario", vgPWUsuario & "")

            cmdTISSInsert.ExecuteNonQuery()
            cmdTISSInsert.Dispose()

            ' The new header's key is read back as the highest Registro in TISS. It is needed so
            ' the link rows below can point at it.
            vSql = "Select MAX(Registro) As Reg FROM TISS"

            Dim cmdTISSSelect As OleDbCommand = New OleDbCommand(vSql, cnnTISS)
            Dim dr As OleDbDataReader = cmdTISSSelect.ExecuteReader

            dr.Read()
            ' The query aliases the column as Reg, and the reader is asked for "REG". The value is
            ' converted implicitly to Integer.
            Reg_TISS = dr.Item("REG")

            dr.Close()
            cmdTISSSelect.Dispose()


            ' One link row is written per checked item, all tied to Reg_TISS. If nothing is
            ' checked, no links are written.
            For Each Medico As DataRowView In clstMedicos.CheckedItems
                ' Values are passed as strings, and registroTISS is the same key for every link
                ' row of this save.
                vSql = "INSERT INTO medicosTISS (registroMedico, nomeMedico, registroTISS) " & vbNewLine & _
                       "SELECT ?, ?, ?;"

                cmdTISSInsert = New OleDbCommand(vSql, cnnTISS)
                cmdTISSInsert.Parameters.AddWithValue("@registroMedico", Medico.Item("CONTADOR").ToString)
                cmdTISSInsert.Parameters.AddWithValue("@nomeMedico", Medico.Item("NOME").ToString)
                cmdTISSInsert.Parameters.AddWithValue("@registroTISS", Reg_TISS.ToString)
                cmdTISSInsert.ExecuteNonQuery()
                cmdTISSInsert.Dispose()
            Next

            ' Links each checked agreement to the header, in the same way as the doctors above.
            For Each Convenio As DataRowView In clstConvenios.CheckedItems
                vSql = "INSERT INTO conveniosTISS (registroConvenio, nomeConvenio, registroTISS) " & vbNewLine & _
                       "SELECT ?, ?, ?;"

                cmdTISSInsert = New OleDbCommand(vSql, cnnTISS)
                cmdTISSInsert.Parameters.AddWithValue("@registroConvenio", Convenio.Item("REGISTRO").ToString)
                cmdTISSInsert.Parameters.AddWithValue("@nomeConvenio", Convenio.Item("NOME").ToString)
                cmdTISSInsert.Parameters.AddWithValue("@registroTISS", Reg_TISS.ToString)
                cmdTISSInsert.ExecuteNonQuery()
                cmdTISSInsert.Dispose()
            Next

            ' Links each checked procedure to the header.
            For Each Proc As DataRowView In clstProcedimentos.CheckedItems
                vSql = "INSERT INTO procedimentosTISS (registroProcedimento, nomeProcedimento, registroTISS) " & vbNewLine & _
                       "SELECT ?, ?, ?;"

                cmdTISSInsert = New OleDbCommand(vSql, cnnTISS)
                cmdTISSInsert.Parameters.AddWithValue("@registroProcedimento", Proc.Item("REGISTRO").ToString)
                cmdTISSInsert.Parameters.AddWithValue("@nomeProcedimento", Proc.Item("NOME").ToString)
                cmdTISSInsert.Parameters.AddWithValue("@registroTISS", Reg_TISS.ToString)
                cmdTISSInsert.ExecuteNonQuery()
                cmdTISSInsert.Dispose()
            Next

            ' Only the guiaConsulta and guiaSP-SADT types build the stamping UPDATE. The two
            ' branches are identical except for the view they query.
            If cbTipoGuia.Text = "guiaConsulta" Then
                ' Stamps Lote_TISS on every Itens_Recepcao row whose Registro appears among the
                ' view rows that pass the filters. The subquery's closing parenthesis is added
                ' last, by the enviado branch.
                vSql = "UPDATE Itens_Recepcao SET Lote_TISS = ? WHERE Itens_Recepcao.Registro IN (SELECT v_Guia_ConsultaV30301.registroItensRecepcao FROM v_Guia_ConsultaV30301 WHERE "
                Dim Filtro As String

                ' The date column compared follows the same radio choice stored in the header.
                ' Both bounds are inclusive, and only the day part of each picker is used.
                If rbDataAtendimento.Checked = True Then
                    Filtro = "dataAtendimento >= #" & dtpDataInicial.Value.Year & "/" & dtpDataInicial.Value.Month & "/" & dtpDataInicial.Value.Day & "#" & " AND dataAtendimento <= #" & dtpDataFinal.Value.Year & "/" & dtpDataFinal.Value.Month & "/" & dtpDataFinal.Value.Day & "# "
                ElseIf rbDataLiberacao.Checked = True Then
                    Filtro = "dataLiberacao >= #" & dtpDataInicial.Value.Year & "/" & dtpDataInicial.Value.Month & "/" & dtpDataInicial.Value.Day & "#" & " AND dataLiberacao <= #" & dtpDataFinal.Value.Year & "/" & dtpDataFinal.Value.Month & "/" & dtpDataFinal.Value.Day & "# "
                End If

                vSql = vSql & Filtro

                ' Each IN list is seeded with 0 so it stays valid SQL when nothing is checked.
                ' With doctors 12 and 40 checked it reads "IN (0, 12, 40)"; with none it reads "IN
                ' (0)", which matches only a key of 0.
                vSql = vSql & "AND v_Guia_ConsultaV30301.registroMedico IN (0"

                For Each Medico As DataRowView In clstMedicos.CheckedItems
                    vSql = vSql & ", " & Medico.Item("CONTADOR")
                Next

                vSql = vSql & ") "

                vSql = vSql & "AND v_Guia_ConsultaV30301.registroConvenio IN (0"
                For Each Convenio As DataRowView In clstConvenios.CheckedItems
                    vSql = vSql & "," & Convenio.Item("REGISTRO")
                Next

                vSql = vSql & ") "

                vSql = vSql & "AND v_Guia_ConsultaV30301.registroProcedimento IN (0"
                For Each Proc As DataRowView In clstProcedimentos.CheckedItems
                    vSql = vSql & "," & Proc.Item("REGISTRO")
                Next

                vSql = vSql & ") "

                ' Guia and pago are tested as boolean fields. A yes choice requires true and a no
                ' choice requires false, and any other choice adds no condition.
                If rbGuiasSim.Checked = True Then
                    vSql = vSql & "AND v_Guia_ConsultaV30301.guia "
                ElseIf rbGuiasNao.Checked = True Then
                    vSql = vSql & "AND NOT v_Guia_ConsultaV30301.guia "
                End If

                If rbPagosSim.Checked = True Then
                    vSql = vSql & "AND v_Guia_ConsultaV30301.pago "
                ElseIf rbPagosNao.Checked = True Then
                    vSql = vSql & "AND NOT v_Guia_ConsultaV30301.pago "
                End If

                ' Sent status is judged by whether enviado is null. Every branch, including the
                ' Else, appends the parenthesis that closes the IN subquery.
                If rbEnviadosSim.Checked = True Then
                    vSql = vSql & "AND (NOT v_Guia_ConsultaV30301.enviado IS NULL))"
                ElseIf rbEnviadosNao.Checked = True Then
                    vSql = vSql & "AND (v_Guia_ConsultaV30301.enviado IS NULL))"
                Else
                    vSql = vSql & ")"
                End If
            ElseIf cbTipoGuia.Text = "guiaSP-SADT" Then
                ' Same construction as the consultation branch, against the SP-SADT view. Here
                ' list items are joined with "," without a space, which gives the same SQL
                ' meaning.
                vSql = "UPDATE Itens_Recepcao SET Lote_TISS = ? WHERE Itens_Recepcao.Registro IN (" & _
                       "SELECT v_Guia_SPSADTV30301.registroItensRecepcao " & _
                       "FROM v_Guia_SPSADTV30301 " & _
                       "WHERE "

                Dim Filtro As String

                If rbDataAtendimento.Checked = True Then
                    Filtro = "dataAtendimento >= #" & dtpDataInicial.Value.Year & "/" & dtpDataInicial.Value.Month & "/" & dtpDataInicial.Value.Day & "#" & " AND dataAtendimento <= #" & dtpDataFinal.Value.Year & "/" & dtpDataFinal.Value.Month & "/" & dtpDataFinal.Value.Day & "# "
                ElseIf rbDataLiberacao.Checked = True Then
                    Filtro = "dataLiberacao >= #" & dtpDataInicial.Value.Year & "/" & dtpDataInicial.Value.Month & "/" & dtpDataInicial.Value.Day & "#" & " AND dataLiberacao <= #" & dtpDataFinal.Value.Year & "/" & dtpDataFinal.Value.Month & "/" & dtpDataFinal.Value.Day & "# "
                End If

                vSql = vSql & Filtro

                vSql = vSql & "AND v_Guia_SPSADTV30301.registroMedico IN (0"

                For Each Medico As DataRowView In clstMedicos.CheckedItems
                    vSql = vSql & "," & Medico.Item("CONTADOR")
                Next

                vSql = vSql & ") "

                vSql = vSql & "AND v_Guia_SPSADTV30301.registroConvenio IN (0"
                For Each Convenio As DataRowView In clstConvenios.CheckedItems
                    vSql = vSql & "," & Convenio.Item("REGISTRO")
                Next

                vSql = vSql & ") "

                vSql = vSql & "AND v_Guia_SPSADTV30301.registroProcedimento IN (0"
                For Each Proc As DataRowView In clstProcedimentos.CheckedItems
                    vSql = vSql & "," & Proc.Item("REGISTRO")
                Next

                vSql = vSql & ") "

                If rbGuiasSim.Checked = True Then
                    vSql = vSql & "AND v_Guia_SPSADTV30301.guia "
                ElseIf rbGuiasNao.Checked = True Then
                    vSql = vSql & "AND NOT v_Guia_SPSADTV30301.guia "
                End If

                If rbPagosSim.Checked = True Then
                    vSql = vSql & "AND v_Guia_SPSADTV30301.pago "
                ElseIf rbPagosNao.Checked = True Then
                    vSql = vSql & "AND NOT v_Guia_SPSADTV30301.pago "
                End If

                If rbEnviadosSim.Checked = True Then
                    vSql = vSql & "AND (NOT v_Guia_SPSADTV30301.enviado IS NULL))"
                ElseIf rbEnviadosNao.Checked = True Then
                    vSql = vSql & "AND (v_Guia_SPSADTV30301.enviado IS NULL))"
                Else
                    vSql = vSql & ")"
                End If
            End If


            ' The stamping UPDATE and every invoice statement run on cnn, not on cnnTISS.
            If cnn.State = ConnectionState.Closed Then
                cnn.Open()
            End If


            Dim cmd As OleDbCommand = New OleDbCommand(vSql, cnn)
            ' The batch text is bound with a "0" in front, so "15" binds as "015" and an empty box
            ' binds as "0" instead of an empty string.
            cmd.Parameters.AddWithValue("@lote", "0" & txtNLote.Text.Trim)

            cmd.ExecuteNonQuery()
            cmd.Dispose()

            Dim Reg_Fatura As Long = 0

            ' Builds one invoice row for the batch. It records today's send date, a null received
            ' date, the summed item values as the sent value, zero received and disallowed values,
            ' and the picker period. Total_Contas is the item count. Because the SELECT aggregates
            ' without GROUP BY, it returns one row even when no item matches, with SUM null and
            ' COUNT 0.
            vSql = "INSERT INTO Fatura (Data_Envio, Data_Recebido, Valor_Envio, Valor_Recebido, Valor_Glosa, Lote_TISS, DataMin, DataMax, Nota_Fiscal, Total_Contas, Desconto) " & _
                    "SELECT #" & Now.Year & "/" & Now.Month & "/" & Now.Day & "#, null, SUM(Itens_Recepcao.Valor), 0, 0, ?, #" & dtpDataInicial.Value.Year & "/" & dtpDataInicial.Value.Month & "/" & dtpDataInicial.Value.Day & "#, #" & dtpDataFinal.Value.Year & "/" & dtpDataFinal.Value.Month & "/" & dtpDataFinal.Value.Day & "#, 0," & _
                    " COUNT(Itens_Recepcao.Registro), 0" & _
                    " FROM Recepcao INNER JOIN Itens_Recepcao ON Recepcao.Contador = Itens_Recepcao.Atendimento" & _
                    " WHERE Itens_Recepcao.Lote_TISS = ?"

            ' The two placeholders get the same trimmed batch text. The first fills the Lote_TISS
            ' column and the second feeds the WHERE filter, in that order.
            cmd = New OleDbCommand(vSql, cnn)
            cmd.Parameters.AddWithValue("@lote", txtNLote.Text.Trim)
            cmd.Parameters.AddWithValue("@loteFiltro", txtNLote.Text.Trim)
            cmd.ExecuteNonQuery()
            cmd.Dispose()

            ' The invoice key is read back as the highest Registro in Fatura, because the detail
            ' inserts below embed it as a literal number.
            vSql = "SELECT MAX(Registro) AS newID FROM Fatura"

            cmd = New OleDbCommand(vSql, cnn)
            Dim drReg As OleDbDataReader = cmd.ExecuteReader

            drReg.Read()
            Reg_Fatura = drReg.Item("newID")

            drReg.Close()
            cmd.Dispose()

            'Grava na tabela Itens_Procedimento_Fatura todos os procedimentos relacionados na fatura
            vSql = "INSERT INTO Itens_Procedimento_Fatura (Fatura, Procedimento, Qtde, Valor_Total, CodTUSS)" & _
                        " SELECT " & Reg_Fatura & " AS Reg_Fatura, Itens_Recepcao.Procedimento, COUNT(Itens_Recepcao.Registro) AS Total_Proced, SUM(Itens_Recepcao.Valor) AS Valor_Total, Procedimentos.AMB" & _
                        " FROM Procedimentos INNER JOIN (recepcao INNER JOIN Itens_recepcao ON recepcao.contador = Itens_recepcao.atendimento) ON Procedimentos.registro = Itens_recepcao.procedimento" & _
                        " WHERE Itens_Recepcao.Lote_TISS = ?" & _
                        " GROUP BY Itens_Recepcao.Procedimento, Procedimentos.AMB"

            cmd = New OleDbCommand(vSql, cnn)
            cmd.Parameters.AddWithValue("@lote", txtNLote.Text.Trim)
            cmd.ExecuteNonQuery()
            cmd.Dispose()

            'Grava na tabela Itens_Medico_Fatura todos os médicos relacionados na fatura
            vSql = "INSERT INTO Itens_Medico_Fatura (Fatura, Medico, Qtde, Valor_Total)" & _
                        " SELECT " & Reg_Fatura & " AS Reg_Fatura, Recepcao.Medico, COUNT(Itens_Recepcao.Registro) AS Total_Proced, SUM(Itens_Recepcao.Valor) AS Valor_Total" & _
                        " FROM Itens_Recepcao INNER JOIN Recepcao ON Itens_Recepcao.Atendimento = Recepcao.Contador" & _
                        " WHERE Itens_Recepcao.Lote_TISS = ?" & _
                        " GROUP BY Recepcao.Medico"

            cmd = New OleDbCommand(vSql, cnn)
            cmd.Parameters.AddWithValue("@lote", txtNLote.Text.Trim)
            cmd.ExecuteNonQuery()
            cmd.Dispose()

            'Grava na tabela Itens_Convenio_Fatura todos os convenios relacionados na fatura
            vSql = "INSERT INTO Itens_Convenio_Fatura (Fatura, Convenio, Qtde, Valor_Total)" & _
                        " SELECT " & Reg_Fatura & " AS Reg_Fatura, Itens_Recepcao.Convenio, COUNT(Itens_Recepcao.Registro) AS Total_Proced, SUM(Itens_Recepcao.Valor) AS Valor_Total" & _
                        " FROM Itens_Recepcao INNER JOIN Recepcao ON Itens_Recepcao.Atendimento = Recepcao.Contador" & _
                        " WHERE Itens_Recepcao.Lote_TISS = ?" & _
                        " GROUP BY Itens_Recepcao.Convenio"

            cmd = New OleDbCommand(vSql, cnn)
            cmd.Parameters.AddWithValue("@lote", txtNLote.Text.Trim)
            cmd.ExecuteNonQuery()
            cmd.Dispose()


            ' Both connections are closed only on this success path. The open checks at the start
            ' of the save reopen them on the next run.
            cnn.Close()
            cnnTISS.Close()

            MessageBox.Show("Dados salvos com sucesso!", "Faturamento", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' Calls the batch-number button handler directly with Nothing for sender and
            ' arguments, so that handler has to work without them.
            btnGerarNLote_Click(Nothing, Nothing)

            ' Returns the form to its entry state: the data panel and the generate button are
            ' enabled, and saving is disabled until it is enabled elsewhere.
            pnlDados.Enabled = True
            btnGerarNLote.Enabled = True
            btnSalvarEnvio.Enabled = False
            btnFechar.Text = "&Fechar"
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("Erro: " & ex.Message, "ERRO", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus to the next control by sending Tab. SuppressKeyPress keeps the Enter key
    ''' itself from reaching the check box.
    ''' </summary>
    Private Sub chkPessoaJuridica_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chkPessoaJuridica.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Same Enter-to-Tab behaviour for the total-accounts box.
    ''' </summary>
    Private Sub txtTotalContas_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTotalContas.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Selecting all text on focus lets typing replace the whole value instead of inserting into
    ''' it.
    ''' </summary>
    Private Sub txtCodOperadora_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodOperadora.Enter
        txtCodOperadora.SelectAll()
    End Sub

    ''' <summary>
    ''' Select-all on focus, as for the other text boxes.
    ''' </summary>
    Private Sub txtXML_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtXML.Enter
        txtXML.SelectAll()
    End Sub

    Private Sub txtTotalContas_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTotalContas.Enter
        txtTotalContas.SelectAll()
    End Sub

    Private Sub txtNLote_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNLote.Enter
        txtNLote.SelectAll()
    End Sub

    ''' <summary>
    ''' On first display, shows the login dialog modally, owned by this form, and only after it
    ''' closes runs the batch-number handler and sets the title. Errors report the exception's
    ''' HResult together with its message.
    ''' </summary>
    Private Sub frmTISS_SQL_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

            Dim frm As New frmLoginInicial

            frm.ShowDialog(Me)

            btnGerarNLote_Click(Nothing, Nothing)

            Me.Text = "TISS - Versão ANS: 3.03.01"
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show("Erro: " & ex.HResult & " - " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
