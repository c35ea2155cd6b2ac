' Builds a batch XML message of SP/SADT guides from database rows chosen by the form's filters,
' shows it in txtXML and writes it to a file. guiaSPSADTV30301 runs one query over
' v_Guia_SPSADTV30301, then walks the rows in groups of equal numeroGuiaPrestador. It writes one
' guide per group, with one executed-procedure entry for each row. For every value it writes, it
' appends the same raw text to a parallel hash string. GetMd5Hash's result over that text goes
' into the epilogue and into the file name. Provider codes and their element names come from
' lookups in CodPrestadorOperadora for each guide, and the shared connection cnn is opened and
' closed around each lookup.
Imports System.Data.OleDb
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Partial Public Class frmTISS_SQL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the form's filters, date criterion and name option, and needs at least one matching
    ''' row to build anything. Results are left in txtTotalContas, txtXML, txtHASH and txtPathXML,
    ''' and in the file. When a provider code is missing, it stops partway with a message; the
    ''' guides already added stay in txtXML and no file is written.
    ''' </summary>
    Private Sub guiaSPSADTV30301()

        'Instancia a classe DataSet
        Dim myDS As New DataSet

        'Declara as variáveis
        Dim vNomeContratado As String = String.Empty
        ' These four are declared outside the guide loop. When neither name option is checked they
        ' keep the previous guide's values, and for the first guide they stay empty.
        Dim vCNES As String = String.Empty
        Dim strTAGEXECUTANTE As String = String.Empty
        Dim strCODIGOEXECUTANTE As String = String.Empty

        'Limpa XML
        txtXML.Text = String.Empty

        'Declara variável
        Dim strXML As String = String.Empty

        'Limpar variável para gerar o MD5 Hash
        txtHASH.Text = String.Empty
        ' Collects the raw values of the current part of the message, in the same order as their
        ' elements are written, and is flushed into txtHASH after each guide.
        Dim strHash As String = String.Empty

        'Armazena comando SQL
        vSql = "SELECT registroANS, numeroGuiaPrestador, numeroGuiaOperadora, " &
            "dataAutorizacao, senha, dataValidadeSenha, numeroCarteira, " &
            "atendimentoRN, nomeBeneficiario, numeroCNS, " &
            "nomeContratadoSolicitanteFISICO, nomeContratadoSolicitanteJURIDICO, " &
            "nomeProfissionalSOLICITANTE, " &
            "conselhoProfissionalSOLICITANTE, numeroConselhoProfissionalSOLICITANTE, " &
            "UFSOLICITANTE, CBOSSOLICITANTE, " &
            "dataAtendimento, dataLiberacao, caraterAtendimento, " &
            "nomeContratadoFISICOEXECUTANTE, nomeContratadoJURIDICOEXECUTANTE, " &
            "CNESFISICOEXECUTANTE, " &
            "CNESJURIDICOEXECUTANTE, nomeProfissionalEXECUTANTE, " &
            "tipoAtendimento, indicacaoAcidente, tipoConsulta, dataExecucaoAtendimento, " &
            "dataExecucaoLiberacao, horaInicial, horaFinal, " &
            "codigoTabela, codigoProcedimento, descricaoProcedimento, " &
            "quantidadeExecutada, viaAcesso, reducaoAcrescimo, " &
            "valorUnitario, valorTotal, registroMedico, " &
            "registroConvenio, registroProcedimento, guia, pago, enviado FROM v_Guia_SPSADTV30301 WHERE "

        'Verifica escolha do critério
        If rbDataAtendimento.Checked = True Then
            ' Date literals are built as #year/month/day# from the pickers' date parts, without
            ' zero padding, and both ends of the range are inclusive.
            vSql &= "dataAtendimento >= #" & dtpDataInicial.Value.Year.ToString & "/" & dtpDataInicial.Value.Month.ToString & "/" & dtpDataInicial.Value.Day.ToString & "# " &
                    "AND dataAtendimento <= #" & dtpDataFinal.Value.Year.ToString & "/" & dtpDataFinal.Value.Month.ToString & "/" & dtpDataFinal.Value.Day.ToString & "# "
        ElseIf rbDataLiberacao.Checked = True Then
            ' Same inclusive range, applied to the release date instead of the attendance date.
            vSql &= "dataLiberacao >= #" & dtpDataInicial.Value.Year.ToString & "/" & dtpDataInicial.Value.Month.ToString & "/" & dtpDataInicial.Value.Day.ToString & "# " &
                    "AND dataLiberacao <= #" & dtpDataFinal.Value.Year.ToString & "/" & dtpDataFinal.Value.Month.ToString & "/" & dtpDataFinal.Value.Day.ToString & "# "
        End If

        ' The list starts with 0 so the IN clause stays valid when nothing is checked; in that
        ' case only rows whose doctor register is 0 match. Checking doctors with counters 5 and 9
        ' gives In (0,5,9).
        vSql &= "AND v_Guia_SPSADTV30301.registroMedico In (0"
        For Each drv As DataRowView In Me.clstMedicos.CheckedItems
            vSql &= "," & drv("CONTADOR")
        Next
        vSql &= ") "

        ' Insurers are filtered the same way, using the REGISTRO column of each checked item.
        vSql &= "AND v_Guia_SPSADTV30301.registroConvenio In (0"
        For Each drv As DataRowView In Me.clstConvenios.CheckedItems
            vSql &= "," & drv("REGISTRO")
        Next
        vSql &= ") "

        vSql &= "AND v_Guia_SPSADTV30301.registroProcedimento In (0"
        ' Procedures are filtered the same way as insurers, by REGISTRO.
        For Each drv As DataRowView In Me.clstProcedimentos.CheckedItems
            vSql &= "," & drv("REGISTRO")
        Next
        vSql &= ") "

        'Verifica a escolha das guias
        If Me.rbGuiasSim.Checked = True Then
            ' guia is tested as a boolean column. When neither guide option is checked, no
            ' condition is added and both values pass.
            vSql &= "AND v_Guia_SPSADTV30301.guia "
        ElseIf Me.rbGuiasNao.Checked = True Then
            vSql &= "AND NOT v_Guia_SPSADTV30301.guia "
        End If

        'Verifica a escolha do pago
        If Me.rbPagosSim.Checked = True Then
            ' pago is filtered like guia, and again no condition is added when neither option is
            ' checked.
            vSql &= "AND v_Guia_SPSADTV30301.pago "
        ElseIf Me.rbPagosNao.Checked = True Then
            vSql &= "AND NOT v_Guia_SPSADTV30301.pago "
        End If

        'Verifica a escolha do enviado
        If Me.rbEnviadosSim.Checked = True Then
            ' A guide counts as sent when enviado holds any value at all; the test is for null,
            ' not for a boolean.
            vSql &= "AND (NOT v_Guia_SPSADTV30301.enviado IS NULL) "
        ElseIf Me.rbEnviadosNao.Checked = True Then
            vSql &= "AND (v_Guia_SPSADTV30301.enviado IS NULL) "
        End If

        'Adiciona clausula de ordenação
        If rbDataAtendimento.Checked = True Then
            ' numeroGuiaPrestador must stay the first sort key. The guide loop below groups only
            ' consecutive rows with the same number, so any other order would split one guide into
            ' several.
            vSql &= "ORDER BY v_Guia_SPSADTV30301.numeroGuiaPrestador, v_Guia_SPSADTV30301.dataExecucaoAtendimento, v_Guia_SPSADTV30301.descricaoProcedimento"
        Else
            ' Within a guide, procedures are listed by the same date column that is later written
            ' as dataExecucao, and then by description.
            vSql &= "ORDER BY v_Guia_SPSADTV30301.numeroGuiaPrestador, v_Guia_SPSADTV30301.dataExecucaoLiberacao, v_Guia_SPSADTV30301.descricaoProcedimento"
        End If

        'Abre o recordset com os dados
        daGuiaSPSADT = New OleDbDataAdapter(vSql, cnn)
        ' Constraint checking is switched off on this dataset before it is filled from the view.
        myDS.EnforceConstraints = False
        ' Every matching row is loaded into memory before any XML is built; later lookups use cnn
        ' separately.
        daGuiaSPSADT.Fill(myDS)

        'Verifica os dados do dataset se não retornou dados, avisa
        txtTotalContas.Text = myDS.Tables(0).Rows.Count.ToString

        ' This guard also protects Rows(0) below, which needs at least one row.
        If myDS.Tables(0).Rows.Count = 0 Then
            ' Only the cursor is reset here; txtXML and txtHASH stay empty from the clearing at
            ' the top.
            Me.Cursor = Cursors.Default
            MessageBox.Show("Não há informações para os critérios informados para geração do arquivo XML!", "Sem Informações para os Critérios", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else 'Se for maior que zero, processar XML

            ' data and hora are taken once, so the header element and the hash share exactly the
            ' same text, in yyyy-MM-dd and 24-hour HH:mm:ss form.
            data = DateTime.Now.ToString("yyyy-MM-dd")
            hora = DateTime.Now.ToString("HH:mm:ss")

            'Cria o XML e processa a Hash MD5
            Me.Cursor = Cursors.WaitCursor
            ' DoEvents lets the form repaint with the wait cursor before the long synchronous
            ' build starts.
            Application.DoEvents()

            'Inicia montagem do cabeçalho do arquivo XML
            'Monta o cabeçalho do XML
            strXML = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "iso-8859-1" & Chr(34) & "?>"
            strXML = strXML & Environment.NewLine & "<!-- documento gerado pela SeltaNix -->"
            ' The root element declares the ans prefix that every element below uses.
            strXML = strXML & Environment.NewLine & "<ans:mensagemTISS xmlns:ans = " & Chr(34) & "http://www.ans.gov.br/padroes/tiss/schemas" & Chr(34) & " xmlns:xsi = " & Chr(34) & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34) & " xsi:schemaLocation = " & Chr(34) & "http://www.ans.gov.br/padroes/tiss/schemas http://www.ans.gov.br/padroes/tiss/schemas/tissV3_03_01.xsd" & Chr(34) & ">"
            strXML = strXML & Environment.NewLine & "    <ans:cabecalho>"
            strXML = strXML & Environment.NewLine & "        <ans:identificacaoTransacao>"
            strXML = strXML & Environment.NewLine & "            <ans:tipoTransacao>ENVIO_LOTE_GUIAS</ans:tipoTransacao>"
            ' The hash text starts with the transaction type. From here on, each value written to
            ' an element is also appended raw, without tags, in document order.
            strHash = "ENVIO_LOTE_GUIAS"
            ' The batch number is hashed twice, once here and once in numeroLote, matching its two
            ' elements.
            strXML = strXML & Environment.NewLine & "            <ans:sequencialTransacao>" & Me.txtNLote.Text.Trim & "</ans:sequencialTransacao>"
            strHash = strHash & Me.txtNLote.Text.Trim
            strXML = strXML & Environment.NewLine & "            <ans:dataRegistroTransacao>" & data & "</ans:dataRegistroTransacao>"
            strHash = strHash & data
            strXML = strXML & Environment.NewLine & "            <ans:horaRegistroTransacao>" & hora & "</ans:horaRegistroTransacao>"
            ' The time is hashed right after the date, matching the element order.
            strHash = strHash & hora
            strXML = strXML & Environment.NewLine & "        </ans:identificacaoTransacao>"
            strXML = strXML & Environment.NewLine & "        <ans:origem>"
            strXML = strXML & Environment.NewLine & "            <ans:identificacaoPrestador>"
            ' The element name is the combo box text itself, so the chosen entry must be a valid
            ' element name. Only the code is hashed, not the name.
            strXML = strXML & Environment.NewLine & "                <ans:" & cbCodigoPrestadorOperadora.Text & ">" & txtCodOperadora.Text.Trim & "</ans:" & cbCodigoPrestadorOperadora.Text & ">"
            strHash = strHash & txtCodOperadora.Text.Trim
            strXML = strXML & Environment.NewLine & "            </ans:identificacaoPrestador>"
            strXML = strXML & Environment.NewLine & "        </ans:origem>"
            strXML = strXML & Environment.NewLine & "        <ans:destino>"
            ' The destination registroANS comes from the first row only. Rows(0) exists because
            ' the empty case was handled above.
            strXML = strXML & Environment.NewLine & "            <ans:registroANS>" & myDS.Tables(0).Rows(0).Item("registroANS").ToString & "</ans:registroANS>"
            strHash = strHash & myDS.Tables(0).Rows(0).Item("registroANS").ToString
            strXML = strXML & Environment.NewLine & "        </ans:destino>"
            ' The standard version literal is hashed as well as written.
            strXML = strXML & Environment.NewLine & "        <ans:Padrao>3.03.01</ans:Padrao>"
            strHash = strHash & "3.03.01"
            strXML = strXML & Environment.NewLine & "    </ans:cabecalho>"
            strXML = strXML & Environment.NewLine & "    <ans:prestadorParaOperadora>"
            strXML = strXML & Environment.NewLine & "        <ans:loteGuias>"
            strXML = strXML & Environment.NewLine & "            <ans:numeroLote>" & Me.txtNLote.Text.Trim & "</ans:numeroLote>"
            strHash = strHash & Me.txtNLote.Text.Trim
            ' guiasTISS stays open while the loop appends guides and is closed only after the hash
            ' is computed.
            strXML = strXML & Environment.NewLine & "            <ans:guiasTISS>"
            'Inserir guias
            Dim x As Integer = 0
            ' x advances both inside the procedure loop and at the end of this loop. Each pass
            ' handles one whole guide that starts at row x.
            While x <= myDS.Tables(0).Rows.Count - 1
                'Processar UF para enviar
                Dim strUF As String = "41"
                ' The two-letter abbreviation is mapped to a two-digit code. Any unlisted or empty
                ' value keeps the default "41", the same result as PR.
                Select Case myDS.Tables(0).Rows(x).Item("UFSOLICITANTE").ToString.Trim
                    Case "AC"
                        strUF = "12"
                    Case "AL"
                        strUF = "27"
                    Case "AM"
                        strUF = "13"
                    Case "AP"
                        strUF = "16"
                    Case "BA"
                        strUF = "29"
                    Case "CE"
                        strUF = "23"
                    Case "DF"
                        strUF = "53"
                    Case "ES"
                        strUF = "32"
                    Case "GO"
                        strUF = "52"
                    Case "MA"
                        strUF = "21"
                    Case "MG"
                        strUF = "31"
                    Case "MS"
                        strUF = "50"
                    Case "MT"
                        strUF = "51"
                    Case "PA"
                        strUF = "15"
                    Case "PB"
                        strUF = "25"
                    Case "PE"
                        strUF = "26"
                    Case "PI"
                        strUF = "22"
                    Case "PR"
                        strUF = "41"
                    Case "RJ"
                        strUF = "33"
                    Case "RN"
                        strUF = "24"
                    Case "RO"
                        strUF = "11"
                    Case "RR"
                        strUF = "14"
                    Case "RS"
                        strUF = "43"
                    Case "SC"
                        strUF = "42"
                    Case "SE"
                        strUF = "28"
                    Case "SP"
                        strUF = "35"
                    Case "TO"
                        strUF = "17"
                    Case "EX"
                        strUF = "98"
                End Select

                'Verifica o nome contratado executante que vai constar no XML
                'Pega o código do prestador da operaodra
                If cnn.State = ConnectionState.Closed Then cnn.Open()
                ' The requesting provider code is looked up by the row's doctor and insurer
                ' registers. Prefixing 0 keeps the literal numeric when a value is empty, and
                ' register 15 becomes 015. Only the first matching row is used.
                vSql = "SELECT CodPrestadorOperadora.Codigo_Prestador, CodPrestadorOperadora.Tag " &
                           "FROM CodPrestadorOperadora " &
                           "WHERE Medico = 0" & myDS.Tables(0).Rows(x).Item("registroMedico").ToString.Trim & " AND Convenio = 0" & myDS.Tables(0).Rows(x).Item("registroConvenio").ToString.Trim
                Dim daSolicitante As New OleDbDataAdapter(vSql, cnn)
                Dim dsSolicitante As New DataSet("CodPrestador")
                daSolicitante.Fill(dsSolicitante)
                ' A missing code aborts the whole generation. The lookup objects are disposed, the
                ' connection is closed, the cursor is reset and no file is written.
                If dsSolicitante.Tables(0).Rows.Count = 0 Then
                    daSolicitante.Dispose()
                    dsSolicitante.Dispose()
                    cnn.Close()
                    Me.Cursor = Cursors.Default
                    MessageBox.Show("Não há código do prestador solicitante cadastrado!", "Código do Prestador na Operadora", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' The tag text is used as the XML element name below, so it must be a valid
                ' element name. DataRow lookup by column name falls back to a case-insensitive
                ' match, so "TAG" finds the Tag column.
                Dim strTAGSOLICITANTE As String = dsSolicitante.Tables(0).Rows(0).Item("TAG").ToString
                Dim strCODIGOSOLICITANTE As String = dsSolicitante.Tables(0).Rows(0).Item("Codigo_Prestador").ToString
                daSolicitante.Dispose()
                dsSolicitante.Dispose()
                ' cnn is left closed, so each later lookup opens it again when needed.
                cnn.Close()

                ' With rbNomeCadaMedico, the name and CNES come from each row's own doctor. The
                ' query is the same as the requesting one, so the executing tag and code equal the
                ' requesting ones.
                If rbNomeCadaMedico.Checked = True Then
                    ' chkPessoaJuridica picks the legal-entity or the individual name and CNES.
                    ' The same choice applies to the requesting name below.
                    If chkPessoaJuridica.Checked = True Then
                        ' The executing name and CNES come from row x, which is the first row of
                        ' the current guide.
                        vNomeContratado = myDS.Tables(0).Rows(x).Item("nomeContratadoJURIDICOEXECUTANTE").ToString.Trim
                        vCNES = myDS.Tables(0).Rows(x).Item("CNESJURIDICOEXECUTANTE").ToString.Trim
                        'Verifica o nome executante que vai constar no XML
                        'Pega o código do prestador da operaodra
                        If cnn.State = ConnectionState.Closed Then cnn.Open()
                        ' Same query as the requesting lookup, repeated here to fill the executing
                        ' tag and code.
                        vSql = "SELECT CodPrestadorOperadora.Codigo_Prestador, CodPrestadorOperadora.Tag " &
                           "FROM CodPrestadorOperadora " &
                           "WHERE Medico = 0" & myDS.Tables(0).Rows(x).Item("registroMedico").ToString.Trim & " AND Convenio = 0" & myDS.Tables(0).Rows(x).Item("registroConvenio").ToString.Trim
                        Dim daExecutante As New OleDbDataAdapter(vSql, cnn)
                        Dim dsExecutante As New DataSet("CodPrestador")
                        daExecutante.Fill(dsExecutante)
                        ' The same abort path as the requesting lookup, with its own message.
                        If dsExecutante.Tables(0).Rows.Count = 0 Then
                            daExecutante.Dispose()
                            dsExecutante.Dispose()
                            cnn.Close()
                            Me.Cursor = Cursors.Default
                            MessageBox.Show("Não há código do prestador cadastrado!", "Código do Prestador na Operadora", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        strTAGEXECUTANTE = dsExecutante.Tables(0).Rows(0).Item("TAG").ToString
                        strCODIGOEXECUTANTE = dsExecutante.Tables(0).Rows(0).Item("Codigo_Prestador").ToString
                        daExecutante.Dispose()
                        dsExecutante.Dispose()
                        cnn.Close()
                    Else
                        ' The individual-person name and CNES of row x are used when
                        ' chkPessoaJuridica is unchecked.
                        vNomeContratado = myDS.Tables(0).Rows(x).Item("nomeContratadoFISICOEXECUTANTE").ToString.Trim
                        vCNES = myDS.Tables(0).Rows(x).Item("CNESFISICOEXECUTANTE").ToString.Trim
                        'Verifica o nome executante que vai constar no XML
                        'Pega o código do prestador da operaodra
                        If cnn.State = ConnectionState.Closed Then cnn.Open()
                        vSql = "SELECT CodPrestadorOperadora.Codigo_Prestador, CodPrestadorOperadora.Tag " &
                           "FROM CodPrestadorOperadora " &
                           "WHERE Medico = 0" & myDS.Tables(0).Rows(x).Item("registroMedico").ToString.Trim & " AND Convenio = 0" & myDS.Tables(0).Rows(x).Item("registroConvenio").ToString.Trim
                        Dim daExecutante As New OleDbDataAdapter(vSql, cnn)
                        Dim dsExecutante As New DataSet("CodPrestador")
                        daExecutante.Fill(dsExecutante)
                        If dsExecutante.Tables(0).Rows.Count = 0 Then
                            daExecutante.Dispose()
                            dsExecutante.Dispose()
                            cnn.Close()
                            Me.Cursor = Cursors.Default
                            MessageBox.Show("Não há código do prestador cadastrado!", "Código do Prestador na Operadora", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        strTAGEXECUTANTE = dsExecutante.Tables(0).Rows(0).Item("TAG").ToString
                        strCODIGOEXECUTANTE = dsExecutante.Tables(0).Rows(0).Item("Codigo_Prestador").ToString
                        daExecutante.Dispose()
                        dsExecutante.Dispose()
                        cnn.Close()
                    End If
                ElseIf rbNomeEspecificado.Checked = True Then
                    ' With rbNomeEspecificado, the executing name and CNES come from the doctor
                    ' picked in cbMedicoEspecifico for every guide, not from the row. The 0 prefix
                    ' works as in the provider lookups.
                    Dim vSQL_Prestador As String = "SELECT Medicos.Nome AS nomeContratadoFISICO, Medicos.PessoaJ As nomeContratadoJURIDICO, " &
                            "Medicos.Cnes As CNESFISICO, Medicos.CnesPj As CNESJURIDICO,  " &
                            "Medicos.Nome AS nomeProfissional, " &
                            "Medicos.Cod_CRM As conselhoProfissional, " &
                            "Medicos.Crm As numeroConselhoProfissional, " &
                            "Medicos.CrmUf AS UF, " &
                            "Medicos.Cbos As CBOS " &
                            "FROM Medicos " &
                            "WHERE Medicos.Contador = 0" & Me.cbMedicoEspecifico.SelectedValue
                    If cnn.State = ConnectionState.Closed Then cnn.Open()
                    Dim vCMD_Prestador As New OleDbCommand(vSQL_Prestador, cnn)
                    ' The reader holds cnn while it is open, so each branch closes it before the
                    ' provider-code adapter runs on the same connection.
                    Dim vDTR_Prestador As OleDbDataReader = vCMD_Prestador.ExecuteReader()
                    If vDTR_Prestador.HasRows = True Then
                        ' Only the first doctor row is read.
                        vDTR_Prestador.Read()
                        If chkPessoaJuridica.Checked = True Then
                            vNomeContratado = vDTR_Prestador.Item("nomeContratadoJURIDICO").ToString
                            vCNES = vDTR_Prestador.Item("CNESJURIDICO").ToString
                            vDTR_Prestador.Close()
                            'Verifica o nome executante que vai constar no XML
                            'Pega o código do prestador da operaodra
                            If cnn.State = ConnectionState.Closed Then cnn.Open()
                            ' The code is keyed by the chosen doctor and this guide's insurer, so
                            ' one doctor can yield different codes for different insurers.
                            vSql = "SELECT CodPrestadorOperadora.Codigo_Prestador, CodPrestadorOperadora.Tag " &
                           "FROM CodPrestadorOperadora " &
                           "WHERE Medico = 0" & Me.cbMedicoEspecifico.SelectedValue & " " &
                           "AND Convenio = 0" & myDS.Tables(0).Rows(x).Item("registroConvenio").ToString.Trim
                            Dim daExecutante As New OleDbDataAdapter(vSql, cnn)
                            Dim dsExecutante As New DataSet("CodPrestador")
                            daExecutante.Fill(dsExecutante)
                            If dsExecutante.Tables(0).Rows.Count = 0 Then
                                daExecutante.Dispose()
                                dsExecutante.Dispose()
                                cnn.Close()
                                Me.Cursor = Cursors.Default
                                MessageBox.Show("Não há código do prestador cadastrado!", "Código do Prestador na Operadora", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            strTAGEXECUTANTE = dsExecutante.Tables(0).Rows(0).Item("TAG").ToString
                            strCODIGOEXECUTANTE = dsExecutante.Tables(0).Rows(0).Item("Codigo_Prestador").ToString
                            daExecutante.Dispose()
                            dsExecutante.Dispose()
                            cnn.Close()
                        Else
                            vNomeContratado = vDTR_Prestador.Item("nomeContratadoFISICO").ToString
                            vCNES = vDTR_Prestador.Item("CNESFISICO").ToString
                            vDTR_Prestador.Close()
                            'Verifica o nome executante que vai constar no XML
                            'Pega o código do prestador da operaodra
                            If cnn.State = ConnectionState.Closed Then cnn.Open()
                            ' Same lookup as the legal-entity branch; only the name and CNES
                            ' columns differ.
                            vSql = "SELECT CodPrestadorOperadora.Codigo_Prestador, CodPrestadorOperadora.Tag " &
                           "FROM CodPrestadorOperadora " &
                           "WHERE Medico = 0" & Me.cbMedicoEspecifico.SelectedValue & " " &
                           "AND Convenio = 0" & myDS.Tables(0).Rows(x).Item("registroConvenio").ToString.Trim
                            Dim daExecutante As New OleDbDataAdapter(vSql, cnn)
                            Dim dsExecutante As New DataSet("CodPrestador")
                            daExecutante.Fill(dsExecutante)
                            If dsExecutante.Tables(0).Rows.Count = 0 Then
                                daExecutante.Dispose()
                                dsExecutante.Dispose()
                                cnn.Close()
                                Me.Cursor = Cursors.Default
                                MessageBox.Show("Não há código do prestador cadastrado!", "Código do Prestador na Operadora", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            strTAGEXECUTANTE = dsExecutante.Tables(0).Rows(0).Item("TAG").ToString
                            strCODIGOEXECUTANTE = dsExecutante.Tables(0).Rows(0).Item("Codigo_Prestador").ToString
                            daExecutante.Dispose()
                            dsExecutante.Dispose()
                            cnn.Close()
                        End If
                    Else
                        'Não achou o executante, limpar as variáveis
                        vNomeContratado = String.Empty
                        ' Clearing these keeps the previous guide's executing data out of this
                        ' guide when the chosen doctor is not found.
                        vCNES = String.Empty
                        strTAGEXECUTANTE = String.Empty
                        strCODIGOEXECUTANTE = String.Empty
                    End If
                    ' The reader is closed on both the found and not-found paths before the next
                    ' guide; once the doctor is read, before the provider-code query.
                    vDTR_Prestador.Close()
                    vCMD_Prestador.Dispose()
                End If


                ' Every element of the guide header is built from row x, the first row of its
                ' group; only the procedure entries read the rows that follow.
                strXML = strXML & Environment.NewLine & "                <ans:guiaSP-SADT>"
                strXML = strXML & Environment.NewLine & "                    <ans:cabecalhoGuia>"
                strXML = strXML & Environment.NewLine & "                        <ans:registroANS>" & myDS.Tables(0).Rows(x).Item("registroANS").ToString.Trim & "</ans:registroANS>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("registroANS").ToString.Trim
                strXML = strXML & Environment.NewLine & "                        <ans:numeroGuiaPrestador>" & myDS.Tables(0).Rows(x).Item("numeroGuiaPrestador").ToString.Trim & "</ans:numeroGuiaPrestador>"
                ' The prestador guide number is hashed in the same place it is written, after
                ' registroANS.
                strHash = strHash & myDS.Tables(0).Rows(x).Item("numeroGuiaPrestador").ToString.Trim
                strXML = strXML & Environment.NewLine & "                    </ans:cabecalhoGuia>"
                strXML = strXML & Environment.NewLine & "                    <ans:dadosAutorizacao>"
                ' The insurer guide number controls three fields. senha and dataValidadeSenha
                ' below use the same condition, so they are written only when that number is
                ' present; dataValidadeSenha also only when it is stored.
                If myDS.Tables(0).Rows(x).Item("numeroGuiaOperadora").ToString.Trim <> String.Empty Then
                    strXML = strXML & Environment.NewLine & "                        <ans:numeroGuiaOperadora>" & myDS.Tables(0).Rows(x).Item("numeroGuiaOperadora").ToString.Trim & "</ans:numeroGuiaOperadora>"
                    strHash = strHash & myDS.Tables(0).Rows(x).Item("numeroGuiaOperadora").ToString.Trim
                End If
                ' A guide with no authorization date is written without that element. The date
                ' text is parsed with the current culture.
                If myDS.Tables(0).Rows(x).Item("dataAutorizacao").ToString.Trim <> String.Empty Then
                    strXML = strXML & Environment.NewLine & "                        <ans:dataAutorizacao>" & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataAutorizacao").ToString).ToString("yyyy-MM-dd") & "</ans:dataAutorizacao>"
                    strHash = strHash & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataAutorizacao").ToString).ToString("yyyy-MM-dd")
                End If
                If myDS.Tables(0).Rows(x).Item("numeroGuiaOperadora").ToString.Trim <> String.Empty Then
                    strXML = strXML & Environment.NewLine & "                        <ans:senha>" & myDS.Tables(0).Rows(x).Item("senha").ToString.Trim & "</ans:senha>"
                    strHash = strHash & myDS.Tables(0).Rows(x).Item("senha").ToString.Trim
                    If myDS.Tables(0).Rows(x).Item("dataValidadeSenha").ToString.Trim <> String.Empty Then
                        strXML = strXML & Environment.NewLine & "                        <ans:dataValidadeSenha>" & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataValidadeSenha").ToString).ToString("yyyy-MM-dd") & "</ans:dataValidadeSenha>"
                        strHash = strHash & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataValidadeSenha").ToString).ToString("yyyy-MM-dd")
                    End If
                End If
                strXML = strXML & Environment.NewLine & "                    </ans:dadosAutorizacao>"
                strXML = strXML & Environment.NewLine & "                    <ans:dadosBeneficiario>"
                ' Beneficiary fields are written trimmed and as stored; of these, only the name is
                ' escaped.
                strXML = strXML & Environment.NewLine & "                        <ans:numeroCarteira>" & myDS.Tables(0).Rows(x).Item("numeroCarteira").ToString.Trim & "</ans:numeroCarteira>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("numeroCarteira").ToString.Trim
                strXML = strXML & Environment.NewLine & "                        <ans:atendimentoRN>" & myDS.Tables(0).Rows(x).Item("atendimentoRN").ToString.Trim & "</ans:atendimentoRN>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("atendimentoRN").ToString.Trim
                ' The name is escaped for XML, but the hash gets the unescaped text. A name
                ' containing & therefore differs between the element and the hash input.
                strXML = strXML & Environment.NewLine & "                        <ans:nomeBeneficiario>" & System.Security.SecurityElement.Escape(myDS.Tables(0).Rows(x).Item("nomeBeneficiario").ToString.Trim) & "</ans:nomeBeneficiario>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("nomeBeneficiario").ToString.Trim
                strXML = strXML & Environment.NewLine & "                        <ans:numeroCNS>" & myDS.Tables(0).Rows(x).Item("numeroCNS").ToString.Trim & "</ans:numeroCNS>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("numeroCNS").ToString.Trim
                strXML = strXML & Environment.NewLine & "                    </ans:dadosBeneficiario>"

                strXML = strXML & Environment.NewLine & "                    <ans:dadosSolicitante>"
                strXML = strXML & Environment.NewLine & "                        <ans:contratadoSolicitante>"
                ' The requesting code is written under the tag found by the first lookup for this
                ' guide.
                strXML = strXML & Environment.NewLine & "                            <ans:" & strTAGSOLICITANTE & ">" & strCODIGOSOLICITANTE & "</ans:" & strTAGSOLICITANTE & ">"
                strHash = strHash & strCODIGOSOLICITANTE

                If chkPessoaJuridica.Checked = True Then
                    ' The legal-entity requesting name is used when chkPessoaJuridica is checked;
                    ' it is escaped in the XML and hashed raw.
                    strXML = strXML & Environment.NewLine & "                            <ans:nomeContratado>" & System.Security.SecurityElement.Escape(myDS.Tables(0).Rows(x).Item("nomeContratadoSolicitanteJURIDICO").ToString.Trim) & "</ans:nomeContratado>"
                    strHash = strHash & myDS.Tables(0).Rows(x).Item("nomeContratadoSolicitanteJURIDICO").ToString.Trim
                Else
                    strXML = strXML & Environment.NewLine & "                            <ans:nomeContratado>" & System.Security.SecurityElement.Escape(myDS.Tables(0).Rows(x).Item("nomeContratadoSolicitanteFISICO").ToString.Trim) & "</ans:nomeContratado>"
                    strHash = strHash & myDS.Tables(0).Rows(x).Item("nomeContratadoSolicitanteFISICO").ToString.Trim
                End If

                strXML = strXML & Environment.NewLine & "                        </ans:contratadoSolicitante>"
                strXML = strXML & Environment.NewLine & "                        <ans:profissionalSolicitante>"
                strXML = strXML & Environment.NewLine & "                            <ans:nomeProfissional>" & System.Security.SecurityElement.Escape(myDS.Tables(0).Rows(x).Item("nomeProfissionalSOLICITANTE").ToString.Trim) & "</ans:nomeProfissional>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("nomeProfissionalSOLICITANTE").ToString.Trim
                strXML = strXML & Environment.NewLine & "                            <ans:conselhoProfissional>" & myDS.Tables(0).Rows(x).Item("conselhoProfissionalSOLICITANTE").ToString.Trim & "</ans:conselhoProfissional>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("conselhoProfissionalSOLICITANTE").ToString.Trim
                strXML = strXML & Environment.NewLine & "                            <ans:numeroConselhoProfissional>" & myDS.Tables(0).Rows(x).Item("numeroConselhoProfissionalSOLICITANTE").ToString.Trim & "</ans:numeroConselhoProfissional>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("numeroConselhoProfissionalSOLICITANTE").ToString.Trim
                ' strUF holds the code mapped at the top of this guide, or the default.
                strXML = strXML & Environment.NewLine & "                            <ans:UF>" & strUF & "</ans:UF>"
                strHash = strHash & strUF
                strXML = strXML & Environment.NewLine & "                            <ans:CBOS>" & myDS.Tables(0).Rows(x).Item("CBOSSOLICITANTE").ToString.Trim & "</ans:CBOS>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("CBOSSOLICITANTE").ToString.Trim
                strXML = strXML & Environment.NewLine & "                        </ans:profissionalSolicitante>"

                strXML = strXML & Environment.NewLine & "                    </ans:dadosSolicitante>"
                strXML = strXML & Environment.NewLine & "                    <ans:dadosSolicitacao>"

                ' dataSolicitacao follows the date criterion chosen for the filter: either the
                ' attendance date or the release date.
                If rbDataAtendimento.Checked = True Then
                    strXML = strXML & Environment.NewLine & "                        <ans:dataSolicitacao>" & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataAtendimento").ToString).ToString("yyyy-MM-dd") & "</ans:dataSolicitacao>"
                    strHash = strHash & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataAtendimento").ToString).ToString("yyyy-MM-dd")
                Else
                    strXML = strXML & Environment.NewLine & "                        <ans:dataSolicitacao>" & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataLiberacao").ToString).ToString("yyyy-MM-dd") & "</ans:dataSolicitacao>"
                    strHash = strHash & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataLiberacao").ToString).ToString("yyyy-MM-dd")
                End If

                strXML = strXML & Environment.NewLine & "                        <ans:caraterAtendimento>" & myDS.Tables(0).Rows(x).Item("caraterAtendimento").ToString.Trim & "</ans:caraterAtendimento>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("caraterAtendimento").ToString.Trim
                strXML = strXML & Environment.NewLine & "                    </ans:dadosSolicitacao>"
                strXML = strXML & Environment.NewLine & "                    <ans:dadosExecutante>"
                strXML = strXML & Environment.NewLine & "                        <ans:contratadoExecutante>"
                ' The executing tag and code come from whichever name branch ran above, or are
                ' kept from the previous guide when none ran.
                strXML = strXML & Environment.NewLine & "                            <ans:" & strTAGEXECUTANTE & ">" & strCODIGOEXECUTANTE & "</ans:" & strTAGEXECUTANTE & ">"
                strHash = strHash & strCODIGOEXECUTANTE
                ' The contracted name is escaped for the element and hashed raw, like the other
                ' names.
                strXML = strXML & Environment.NewLine & "                            <ans:nomeContratado>" & System.Security.SecurityElement.Escape(vNomeContratado) & "</ans:nomeContratado>"
                strHash = strHash & vNomeContratado
                strXML = strXML & Environment.NewLine & "                        </ans:contratadoExecutante>"
                ' CNES is written and hashed as taken from the row or from the chosen doctor.
                strXML = strXML & Environment.NewLine & "                        <ans:CNES>" & vCNES & "</ans:CNES>"
                strHash = strHash & vCNES
                strXML = strXML & Environment.NewLine & "                    </ans:dadosExecutante>"
                strXML = strXML & Environment.NewLine & "                    <ans:dadosAtendimento>"
                strXML = strXML & Environment.NewLine & "                        <ans:tipoAtendimento>" & myDS.Tables(0).Rows(x).Item("tipoAtendimento").ToString.Trim & "</ans:tipoAtendimento>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("tipoAtendimento").ToString.Trim
                strXML = strXML & Environment.NewLine & "                        <ans:indicacaoAcidente>" & myDS.Tables(0).Rows(x).Item("indicacaoAcidente").ToString.Trim & "</ans:indicacaoAcidente>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("indicacaoAcidente").ToString.Trim
                strXML = strXML & Environment.NewLine & "                        <ans:tipoConsulta>" & myDS.Tables(0).Rows(x).Item("tipoConsulta").ToString.Trim & "</ans:tipoConsulta>"
                strHash = strHash & myDS.Tables(0).Rows(x).Item("tipoConsulta").ToString.Trim
                strXML = strXML & Environment.NewLine & "                    </ans:dadosAtendimento>"
                strXML = strXML & Environment.NewLine & "                    <ans:procedimentosExecutados>"


                ' The procedure total restarts at zero for each guide.
                Dim vTotalProcedimento As Decimal = 0
                ' This is the guide number of the group's first row; the inner loop keeps
                ' consuming rows while they carry this number.
                Dim controleNumeroGuia As String = myDS.Tables(0).Rows(x).Item("numeroGuiaPrestador").ToString.Trim
                ' Every row sharing the starting numeroGuiaPrestador is consumed here. The check
                ' at its end stops the loop at the last row so Rows(x) is never read past the end.
                While controleNumeroGuia = myDS.Tables(0).Rows(x).Item("numeroGuiaPrestador").ToString.Trim

                    ' One procedure entry is written for each row of the group, in the query's
                    ' sort order.
                    strXML = strXML & Environment.NewLine & "                        <ans:procedimentoExecutado>"
                    ' The execution date column follows the chosen date criterion, matching the
                    ' ORDER BY of the query.
                    If rbDataAtendimento.Checked = True Then
                        strXML = strXML & Environment.NewLine & "                            <ans:dataExecucao>" & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataExecucaoAtendimento").ToString).ToString("yyyy-MM-dd") & "</ans:dataExecucao>"
                        strHash = strHash & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataExecucaoAtendimento").ToString).ToString("yyyy-MM-dd")
                    Else
                        strXML = strXML & Environment.NewLine & "                            <ans:dataExecucao>" & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataExecucaoLiberacao").ToString).ToString("yyyy-MM-dd") & "</ans:dataExecucao>"
                        strHash = strHash & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("dataExecucaoLiberacao").ToString).ToString("yyyy-MM-dd")
                    End If
                    ' Only the time part is written, and only when a time is stored. A time-only
                    ' value parsed here gets a date that is then discarded by the format.
                    If myDS.Tables(0).Rows(x).Item("horaInicial").ToString.Trim <> String.Empty Then
                        strXML = strXML & Environment.NewLine & "                            <ans:horaInicial>" & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("horaInicial").ToString.Trim).ToString("HH:mm:ss") & "</ans:horaInicial>"
                        strHash = strHash & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("horaInicial").ToString.Trim).ToString("HH:mm:ss")
                    End If
                    If myDS.Tables(0).Rows(x).Item("horaFinal").ToString.Trim <> String.Empty Then
                        strXML = strXML & Environment.NewLine & "                            <ans:horaFinal>" & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("horaFinal").ToString.Trim).ToString("HH:mm:ss") & "</ans:horaFinal>"
                        strHash = strHash & Convert.ToDateTime(myDS.Tables(0).Rows(x).Item("horaFinal").ToString.Trim).ToString("HH:mm:ss")
                    End If
                    strXML = strXML & Environment.NewLine & "                            <ans:procedimento>"
                    ' The table code, procedure code and description are written trimmed; only the
                    ' description is escaped.
                    strXML = strXML & Environment.NewLine & "                                <ans:codigoTabela>" & myDS.Tables(0).Rows(x).Item("codigoTabela").ToString.Trim & "</ans:codigoTabela>"
                    strHash = strHash & myDS.Tables(0).Rows(x).Item("codigoTabela").ToString.Trim
                    strXML = strXML & Environment.NewLine & "                                <ans:codigoProcedimento>" & myDS.Tables(0).Rows(x).Item("codigoProcedimento").ToString.Trim & "</ans:codigoProcedimento>"
                    strHash = strHash & myDS.Tables(0).Rows(x).Item("codigoProcedimento").ToString.Trim
                    strXML = strXML & Environment.NewLine & "                                <ans:descricaoProcedimento>" & System.Security.SecurityElement.Escape(myDS.Tables(0).Rows(x).Item("descricaoProcedimento").ToString.Trim) & "</ans:descricaoProcedimento>"
                    strHash = strHash & myDS.Tables(0).Rows(x).Item("descricaoProcedimento").ToString.Trim
                    strXML = strXML & Environment.NewLine & "                            </ans:procedimento>"
                    ' Quantity, access route and reduction or increase are written as stored and
                    ' hashed in the same order.
                    strXML = strXML & Environment.NewLine & "                            <ans:quantidadeExecutada>" & myDS.Tables(0).Rows(x).Item("quantidadeExecutada").ToString.Trim & "</ans:quantidadeExecutada>"
                    strHash = strHash & myDS.Tables(0).Rows(x).Item("quantidadeExecutada").ToString.Trim
                    strXML = strXML & Environment.NewLine & "                            <ans:viaAcesso>" & myDS.Tables(0).Rows(x).Item("viaAcesso").ToString.Trim & "</ans:viaAcesso>"
                    strHash = strHash & myDS.Tables(0).Rows(x).Item("viaAcesso").ToString.Trim
                    strXML = strXML & Environment.NewLine & "                            <ans:reducaoAcrescimo>" & myDS.Tables(0).Rows(x).Item("reducaoAcrescimo").ToString.Trim & "</ans:reducaoAcrescimo>"
                    strHash = strHash & myDS.Tables(0).Rows(x).Item("reducaoAcrescimo").ToString.Trim
                    ' The value is formatted with two decimals in the current culture, and a comma
                    ' separator is then turned into a dot. For example, 12.5 formats as "12,50"
                    ' under a comma culture and is written as "12.50".
                    strXML = strXML & Environment.NewLine & "                            <ans:valorUnitario>" & Convert.ToDecimal(myDS.Tables(0).Rows(x).Item("valorUnitario").ToString).ToString("0.00").Replace(",", ".") & "</ans:valorUnitario>"
                    strHash = strHash & Convert.ToDecimal(myDS.Tables(0).Rows(x).Item("valorUnitario").ToString).ToString("0.00").Replace(",", ".")
                    strXML = strXML & Environment.NewLine & "                            <ans:valorTotal>" & Convert.ToDecimal(myDS.Tables(0).Rows(x).Item("valorTotal").ToString).ToString("0.00").Replace(",", ".") & "</ans:valorTotal>"
                    strHash = strHash & Convert.ToDecimal(myDS.Tables(0).Rows(x).Item("valorTotal").ToString).ToString("0.00").Replace(",", ".")

                    ' The text gets a 0 prefix and is converted implicitly to Decimal in the
                    ' current culture. An empty value adds 0, and "150,00" becomes "0150,00",
                    ' which is 150 under a comma culture.
                    vTotalProcedimento = vTotalProcedimento + (0 & myDS.Tables(0).Rows(x).Item("valorTotal").ToString.Trim)

                    strXML = strXML & Environment.NewLine & "                        </ans:procedimentoExecutado>"

                    ' Moves on to the next row, which may belong to the same guide or start the
                    ' next one.
                    x = x + 1

                    If x > myDS.Tables(0).Rows.Count - 1 Then
                        Exit While
                    End If
                End While
                'Controle para esperar a quebra do número da guia para começar outra guia
                x = x - 1

                ' The procedure list is closed once the inner loop has stopped and x has been
                ' moved back to the group's last row.
                strXML = strXML & Environment.NewLine & "                    </ans:procedimentosExecutados>"
                strXML = strXML & Environment.NewLine & "                    <ans:valorTotal>"
                ' valorProcedimentos and valorTotalGeral both carry the summed procedure total;
                ' every other total is the fixed text 0.00, both written and hashed.
                strXML = strXML & Environment.NewLine & "                        <ans:valorProcedimentos>" & vTotalProcedimento.ToString("0.00").Replace(",", ".") & "</ans:valorProcedimentos>"
                strHash = strHash & vTotalProcedimento.ToString("0.00").Replace(",", ".")
                strXML = strXML & Environment.NewLine & "                        <ans:valorDiarias>0.00</ans:valorDiarias>"
                strHash = strHash & "0.00"
                strXML = strXML & Environment.NewLine & "                        <ans:valorTaxasAlugueis>0.00</ans:valorTaxasAlugueis>"
                strHash = strHash & "0.00"
                strXML = strXML & Environment.NewLine & "                        <ans:valorMateriais>0.00</ans:valorMateriais>"
                strHash = strHash & "0.00"
                strXML = strXML & Environment.NewLine & "                        <ans:valorMedicamentos>0.00</ans:valorMedicamentos>"
                strHash = strHash & "0.00"
                strXML = strXML & Environment.NewLine & "                        <ans:valorOPME>0.00</ans:valorOPME>"
                strHash = strHash & "0.00"
                strXML = strXML & Environment.NewLine & "                        <ans:valorGasesMedicinais>0.00</ans:valorGasesMedicinais>"
                strHash = strHash & "0.00"
                ' The grand total repeats the procedure total because all the other parts are
                ' zero.
                strXML = strXML & Environment.NewLine & "                        <ans:valorTotalGeral>" & vTotalProcedimento.ToString("0.00").Replace(",", ".") & "</ans:valorTotalGeral>"
                strHash = strHash & vTotalProcedimento.ToString("0.00").Replace(",", ".")
                strXML = strXML & Environment.NewLine & "                    </ans:valorTotal>"
                strXML = strXML & Environment.NewLine & "                </ans:guiaSP-SADT>"

                ' txtHASH is the accumulator the MD5 is computed from below. Each guide's XML and
                ' hash text are moved into the text boxes, and the locals are reset for the next
                ' guide.
                txtXML.Text = txtXML.Text & strXML
                strXML = String.Empty
                txtHASH.Text = txtHASH.Text & strHash
                strHash = String.Empty

                ' Steps to the first row of the next guide. For rows A, A, B, the inner loop
                ' handles rows 0 and 1 and stops at x=2, the decrement gives 1 and this step gives
                ' 2, so B starts at row 2. After B, x reaches 3 and the outer loop ends.
                x = x + 1
            End While
            'Limpa a variável para gerar o MD5 Hash
            ResultHash = String.Empty

            'Gerar o MD5 Hash para gerar o arquivo xml
            Using md5Hash As MD5 = MD5.Create()
                ' The hash input is the whole text in txtHASH with carriage returns and newlines
                ' removed and outer spaces trimmed. The hash element written below is not part of
                ' it.
                ResultHash = GetMd5Hash(md5Hash, txtHASH.Text.Replace(Chr(13), String.Empty).Replace(Environment.NewLine, String.Empty).Trim)
            End Using
            'Finaliza montagem do XML
            strXML = strXML & Environment.NewLine & "            </ans:guiasTISS>"
            strXML = strXML & Environment.NewLine & "        </ans:loteGuias>"
            strXML = strXML & Environment.NewLine & "    </ans:prestadorParaOperadora>"
            strXML = strXML & Environment.NewLine & "    <ans:epilogo>"
            ' The same ResultHash also becomes part of the file name below.
            strXML = strXML & Environment.NewLine & "        <ans:hash>" & ResultHash & "</ans:hash>"
            strXML = strXML & Environment.NewLine & "    </ans:epilogo>"
            strXML = strXML & Environment.NewLine & "</ans:mensagemTISS>"
            ' After this, txtXML holds the complete message text, which is exactly what gets
            ' written to the file.
            txtXML.Text = txtXML.Text & strXML
            strXML = String.Empty
            ' Lets the form repaint the large text box before the file is written.
            Application.DoEvents()
            'Coloca o endereço de gravação de arquivos XML
            txtPathXML.Text = (Application.StartupPath & "\XML\" & txtNLote.Text.Trim.PadLeft(20).Replace(" ", "0") & "_" & ResultHash & ".xml").ToLower

            ' If a file with this path already exists, it is left as is and nothing is written;
            ' the message below is shown either way. The XML folder must already exist, since
            ' File.Create does not create folders.
            If File.Exists(txtPathXML.Text) = False Then
                Using fs As FileStream = File.Create(txtPathXML.Text)
                    ' The bytes are encoded as iso-8859-1 to match the encoding declared in the
                    ' XML header.
                    Dim info As Byte() = Encoding.GetEncoding("iso-8859-1").GetBytes(txtXML.Text)
                    fs.Write(info, 0, info.Length)
                End Using
            End If

            Me.Cursor = Cursors.Default
            ' The search button caption is restored after generation.
            btnPesquisar.Text = "&Pesquisar"
            ' The message names the guide type from cbTipoGuia and shows the full file path.
            MessageBox.Show("Arquivo XML das " & Me.cbTipoGuia.Text.ToUpper & " foi gerado com sucesso!" & Environment.NewLine & "Arquivo " & txtPathXML.Text, "XML", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub
End Class
