' Windows Forms screen that gathers filters (period, doctors, insurers, procedures, provider code,
' guide type and batch number), validates them and then runs one of two guide generators to
' produce an XML file whose path is kept in txtPathXML. That path is the state the later buttons
' share: compressing builds a sibling .zip, copying puts either path on the clipboard, and
' cancelling deletes both files. The caption of btnFechar doubles as a mode flag. "&Fechar" means
' no batch is pending and the button closes the form; "Cancelar" means a file was generated and
' the button undoes it. The expected order is Load, optionally suggesting a batch number,
' generating, then compressing or copying, then cancelling or closing.
Imports System.IO

Partial Public Class frmTISS_SQL
    Inherits System.Windows.Forms.Form

    Private Sub btnAbrirPastaXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbrirPastaXML.Click
        Try
            ' The wait cursor is reset on both the success and the error path, so an exception
            ' never leaves it stuck.
            Cursor = Cursors.WaitCursor
            ' Starting a folder path hands it to the shell, which opens it in the file explorer.
            ' The folder is the XML subfolder beside the executable; if it does not exist, the
            ' exception is reported in the message box below.
            System.Diagnostics.Process.Start(Application.StartupPath + "\XML\")
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("Erro: " + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFechar.Click
        ' The caption is compared including the ampersand mnemonic, so any other caption, such as
        ' "Cancelar" set after generation, takes the cleanup branch.
        If btnFechar.Text = "&Fechar" Then
            ' The button is disabled before closing so a second click cannot run while the form is
            ' being torn down; FormClosing runs inside Close, before Dispose.
            btnFechar.Enabled = False
            Me.Close()
            Me.Dispose()
        Else
            'Limpar arquivo temporario gerado
            If fileExists(txtPathXML.Text.Replace(".xml", ".zip")) Then
                ' The zip name is derived by swapping the extension, e.g. lote42.xml becomes
                ' lote42.zip. This matches the name btnCompactarArquivoXML_Click writes.
                IO.File.Delete(txtPathXML.Text.Replace(".xml", ".zip"))
            End If
            If fileExists(txtPathXML.Text) Then
                IO.File.Delete(txtPathXML.Text)
            End If
            'Limpar variaveis e seta controles a condição inicial
            txtTotalContas.Text = String.Empty
            ' These four steps mirror the ones at the end of btnPesquisar_Click in reverse,
            ' returning the form to its editable state.
            pnlDados.Enabled = True
            btnGerarNLote.Enabled = True
            btnSalvarEnvio.Enabled = False
            btnFechar.Text = "&Fechar"
        End If
    End Sub

    Private Sub rbNomeCadaMedico_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbNomeCadaMedico.CheckedChanged
        ' Checking this option disables the single-doctor combo. Unchecking it, when the other
        ' radio button is chosen, enables the combo again.
        If rbNomeCadaMedico.Checked = True Then
            cbMedicoEspecifico.Enabled = False
        Else
            cbMedicoEspecifico.Enabled = True
        End If
    End Sub

    Private Sub frmTISS_SQL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.AppStarting
            ' inicia() runs before any adapter fills, so whatever it prepares is in place before
            ' the datasets are loaded.
            inicia()
            With cbTipoGuia
                .Items.Add("guiaConsulta")
                .Items.Add("guiaSP-SADT")
                ' The default texts match exactly the strings btnPesquisar_Click compares against
                ' when choosing a generator.
                .Text = "guiaConsulta"
            End With

            With cbCodigoPrestadorOperadora
                .Items.Add("codigoPrestadorNaOperadora")
                .Items.Add("CNPJ")
                .Items.Add("CPF")
                .Text = "codigoPrestadorNaOperadora"
            End With

            ' The doctor list is filled into two separate datasets so the combo and the checked
            ' list have independent currency managers. Bound to one shared table, moving the
            ' selection in one control would also move it in the other.
            daMedicos.Fill(dsMedicosCOMBO)
            daMedicos.Fill(dsMedicosCHECK)
            daConvenios.Fill(dsConveniosCHECK)
            daProcedimentos.Fill(dsProcedimentosCHECK)

            'Preenchendo os controles
            cbMedicoEspecifico.Items.Clear()
            cbMedicoEspecifico.DataSource = dsMedicosCOMBO.Tables(0)
            cbMedicoEspecifico.DisplayMember = "NOME"
            cbMedicoEspecifico.ValueMember = "CONTADOR"

            clstMedicos.Items.Clear()
            clstMedicos.DataSource = dsMedicosCHECK.Tables(0)
            clstMedicos.DisplayMember = "NOME"
            clstMedicos.ValueMember = "CONTADOR"


            clstConvenios.Items.Clear()
            clstConvenios.DataSource = dsConveniosCHECK.Tables(0)
            clstConvenios.DisplayMember = "NOME"
            ' Insurers and procedures use REGISTRO as their key, whereas doctors use CONTADOR.
            clstConvenios.ValueMember = "REGISTRO"

            clstProcedimentos.Items.Clear()
            clstProcedimentos.DataSource = dsProcedimentosCHECK.Tables(0)
            clstProcedimentos.DisplayMember = "NOME"
            clstProcedimentos.ValueMember = "REGISTRO"

            ' Both pickers start on today, a one-day period that passes the date check in
            ' btnPesquisar_Click.
            dtpDataInicial.Value = Date.Now
            dtpDataFinal.Value = Date.Now
            Cursor = Cursors.Default

        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("Erro: " & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub frmTISS_SQL_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Liberando a memória
        dsMedicosCOMBO.Dispose()
        dsMedicosCHECK.Dispose()
        dsConveniosCHECK.Dispose()
        dsProcedimentosCHECK.Dispose()
        fecharConexoes()
    End Sub


    ''' <summary>
    ''' The same Enter-to-Tab pattern repeats for every input below. SendKeys moves focus to the
    ''' next control in tab order, and SuppressKeyPress keeps the Enter from also reaching the
    ''' control or triggering a form default button.
    ''' </summary>
    Private Sub rbDataAtendimento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbDataAtendimento.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub rbDataLiberacao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbDataLiberacao.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub dtpDataInicial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpDataInicial.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub dtpDataFinal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpDataFinal.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub rbNomeCadaMedico_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbNomeCadaMedico.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub rbNomeEspecificado_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbNomeEspecificado.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it only runs if it is wired up elsewhere.
    ''' </summary>
    Private Sub cbMedicoEspecifico_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub clstMedicos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles clstMedicos.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub clstConvenios_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles clstConvenios.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub cbTipoGuia_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbTipoGuia.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub txtCodOperadora_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCodOperadora.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub cbCodigoPrestadorOperadora_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbCodigoPrestadorOperadora.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub clstProcedimentos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles clstProcedimentos.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' The Sim/Não/Ambos radio groups for guides, paid and sent items all use the same Enter-to-Tab
    ''' navigation.
    ''' </summary>
    Private Sub rbGuiasSim_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbGuiasSim.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub rbGuiasNao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbGuiasNao.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub rbGuiasAmbos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbGuiasAmbos.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub rbPagosSim_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbPagosSim.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub rbPagosNao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbPagosNao.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub rbPagosAmbos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbPagosAmbos.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub rbEnviadosSim_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbEnviadosSim.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub rbEnviadosNao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbEnviadosNao.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub btnPesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPesquisar.Click

        'Validando o Periodo
        If Convert.ToDateTime(dtpDataInicial.Text) > Convert.ToDateTime(dtpDataFinal.Text) Then
            MessageBox.Show("A data inicial não pode ser maior que a data final!", "Data Inválida", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            dtpDataFinal.Focus()
            Exit Sub
        End If

        'Validando Médicos
        If clstMedicos.CheckedItems.Count = 0 Then
            MessageBox.Show("É necessário selecionar um ou mais médicos para gerar o arquivo!", "Seleciona Médico", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            clstMedicos.Focus()
            Exit Sub
        End If

        'Validando Convênios
        If clstConvenios.CheckedItems.Count = 0 Then
            MessageBox.Show("É necessário selecionar um ou mais convênios para gerar o arquivo!", "Seleciona Convênio", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            clstConvenios.Focus()
            Exit Sub
        End If

        'Validando Codigo Operadora
        If txtCodOperadora.Text.Trim = String.Empty Then
            MessageBox.Show("É necessário especificar o código do prestador na operadora", "Código Prestador na Operadora", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            txtCodOperadora.Focus()
            Exit Sub
        End If

        'Validando os Procedimentos
        If clstProcedimentos.CheckedItems.Count = 0 Then
            MessageBox.Show("É necessário selecionar um ou mais procedimentos para gerar o arquivo!", "Seleciona Procedimento", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            clstProcedimentos.Focus()
            Exit Sub
        End If

        'Validando n Lote
        If txtNLote.Text.Trim = String.Empty Then
            MessageBox.Show("É necessário especificar o número do lote", "Número do Lote", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            txtNLote.Focus()
            Exit Sub
        End If

        'Limpar path do xmL
        txtPathXML.Text = String.Empty

        'Gerando o XML
        If cbTipoGuia.Text = "guiaConsulta" Then
            guiaConsultaV30301()
        ElseIf cbTipoGuia.Text = "guiaSP-SADT" Then
            guiaSPSADTV30301()
        End If

        ' The inputs are locked and the close button switches to Cancelar. The next click on it
        ' therefore deletes the generated files instead of closing the form.
        pnlDados.Enabled = False
        btnGerarNLote.Enabled = False
        btnSalvarEnvio.Enabled = True
        btnFechar.Text = "Cancelar"


    End Sub


    Private Sub rbEnviadosAmbos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbEnviadosAmbos.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub txtNLote_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNLote.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub btnGerarNLote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGerarNLote.Click
        ' The adapter and dataset are local and are only used to suggest the next batch number.
        Dim daLote As OleDb.OleDbDataAdapter
        Dim dsLote As New DataSet

        Try
            Cursor = Cursors.WaitCursor

            ' The connection is opened only if it is closed and is closed again afterwards, so an
            ' already-open connection is never reopened.
            If cnnTISS.State = ConnectionState.Closed Then cnnTISS.Open()

            ' The query returns one row with the highest stored batch plus one. For example, if
            ' the maximum lote is 41, NLote is 42.
            vSql = "SELECT (MAX(lote) + 1) AS NLote FROM TISS"

            daLote = New OleDb.OleDbDataAdapter(vSql, cnnTISS)
            dsLote.EnforceConstraints = False
            daLote.Fill(dsLote)

            ' With no rows in TISS, MAX yields NULL. The resulting DBNull turns into an empty
            ' string, and the suggestion falls back to 1.
            If dsLote.Tables(0).Rows(0).Item("NLote").ToString = String.Empty Then
                txtNLote.Text = "1"
            Else
                txtNLote.Text = dsLote.Tables(0).Rows(0).Item("NLote").ToString
            End If

            dsLote.Dispose()
            daLote.Dispose()

            If cnnTISS.State = ConnectionState.Open Then cnnTISS.Close()

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("Erro: " + ex.Message, "ERRO", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnCompactarArquivoXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompactarArquivoXML.Click

        Try
            Cursor = Cursors.WaitCursor

            ' Any earlier zip is removed first, so the saved archive holds only the current XML
            ' file.
            If File.Exists(txtPathXML.Text.Replace(".xml", ".zip")) Then File.Delete(txtPathXML.Text.Replace(".xml", ".zip"))

            Using zFile As New Ionic.Zip.ZipFile
                ' Passing an empty directory path stores the XML at the root of the archive,
                ' without the folders of its source path.
                zFile.AddFile(txtPathXML.Text, String.Empty)
                ' The archive name is the XML path with .xml replaced by .zip, the same name the
                ' cleanup branch of btnFechar_Click deletes. The Using block disposes the zip
                ' object even when Save throws.
                zFile.Save(txtPathXML.Text.Replace(".xml", ".zip"))
            End Using

            Cursor = Cursors.Default

            MessageBox.Show("Arquivo compactado (.zip) com sucesso!", "Compactação Arquivo XML", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("Erro: " + ex.Message, "ERRO", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnCopiarArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopiarArquivo.Click

        Try

            ' Yes copies the zip path, No copies the XML path, and Cancel only empties the
            ' clipboard.
            Select Case MessageBox.Show("Copiar arquivo (.zip), clique em SIM;" & Environment.NewLine &
                                        "Copiar arquivo (.xml), clique em NÃO;" & Environment.NewLine &
                                        "Para cancelar e limpar memória, clique em CANCELAR!", "Copiar Arquivo Memória", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                Case Windows.Forms.DialogResult.Yes
                    Cursor = Cursors.WaitCursor
                    Clipboard.Clear()
                    ' The clipboard receives the path as text, not the file itself. Passing False
                    ' means the data is not kept on the clipboard after the application exits.
                    Clipboard.SetDataObject(txtPathXML.Text.Replace(".xml", ".zip"), False)

                Case Windows.Forms.DialogResult.No
                    Cursor = Cursors.WaitCursor
                    Clipboard.Clear()
                    Clipboard.SetDataObject(txtPathXML.Text, False)

                Case Windows.Forms.DialogResult.Cancel
                    Cursor = Cursors.WaitCursor
                    Clipboard.Clear()

            End Select

            ' One cursor reset after the Select covers all three branches, and also the case where
            ' the dialog returns nothing the Select handles.
            Cursor = Cursors.Default

        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("Erro: " + ex.Message, "ERRO", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
