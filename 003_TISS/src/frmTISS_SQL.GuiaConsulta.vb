' Generates a TISS 3.03.01 consultation-guide batch as an ISO-8859-1 XML file from rows of the
' v_Guia_ConsultaV30301 view. The form's date, doctor, payer, procedure and status controls become
' one SQL query over the shared connection cnn. Each returned row then becomes one guiaConsulta
' element. Its contractor and professional data come either from the row itself or from one doctor
' chosen in cbMedicoEspecifico, and a provider code is looked up per doctor and payer. As the XML
' grows in txtXML, the same values without tags gather in txtHASH, and their MD5 digest closes the
' message and names the output file.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports Ionic.Zip

Partial Public Class frmTISS_SQL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in a fixed order: query, stop on no rows, header, one guide per row, digest, closing
    ''' tags, file. The digest must be taken after the loop and before the epilogue, because the
    ''' epilogue carries it. Fields not declared here (vSql, daGuiaConsulta, data, hora, ResultHash)
    ''' are overwritten on each run. Any early Exit Sub leaves no file on disk, but txtXML and
    ''' txtHASH may already hold text from rows handled before the stop.
    ''' </summary>
    Private Sub guiaConsultaV30301()
        ' Receives the main query result; only Tables(0) is read.
        Dim dsConsulta As New DataSet
        ' These per-guide values persist across loop iterations; if neither naming option is
        ' checked, nothing reassigns them, so every guide is written with the empty strings set
        ' here.
        Dim nomeContratado As String = String.Empty
        Dim CNES As String = String.Empty
        Dim nomeProfissional As String = String.Empty
        Dim conselhoProfissional As String = String.Empty
        Dim numeroConselhoProfissional As String = String.Empty
        Dim UF As String = String.Empty
        Dim CBOS As String = String.Empty
        Dim tagPrestador As String = String.Empty
        Dim codPrestador As String = String.Empty
        ' Both text boxes are cleared first because the loop appends to them; the file content is
        ' later taken from txtXML and the digest input from txtHASH.
        txtXML.Text = String.Empty
        Dim conteudoHASH As String
        Dim conteudoXML As String = String.Empty
        txtHASH.Text = String.Empty
        conteudoHASH = String.Empty
        ' Base SELECT ending in WHERE; each later fragment carries its own trailing space so the
        ' pieces join into one statement.
        vSql = "SELECT registroANS, numeroGuiaPrestador, numeroGuiaOperadora, numeroCarteira, atendimentoRN, nomeBeneficiario, numeroCNS, nomeContratadoFISICO, nomeContratadoJURIDICO, CNESFISICO, CNESJURIDICO, nomeProfissional, conselhoProfissional, numeroConselhoProfissional, UF, CBOS, indicacaoAcidente, dataAtendimento, dataLiberacao, tipoConsulta, codigoTabela, codigoProcedimento, valorProcedimento, registroConvenio, registroMedico FROM v_Guia_ConsultaV30301 WHERE "
        ' Dates are written as #year/month/day# literals with unpadded numbers, so the ninth day
        ' of the third month gives year/3/9 between # signs. One of the two date options must be
        ' checked, because the next fragment starts with And right after this clause. Both bounds
        ' use >= and <=, so they are inclusive.
        If rbDataAtendimento.Checked = True Then
            vSql = vSql & "dataAtendimento >= #" & dtpDataInicial.Value.Year.ToString & "/" & dtpDataInicial.Value.Month.ToString & "/" & dtpDataInicial.Value.Day.ToString & "# AND dataAtendimento <= #" & dtpDataFinal.Value.Year.ToString & "/" & dtpDataFinal.Value.Month.ToString & "/" & dtpDataFinal.Value.Day.ToString & "# "
        ElseIf rbDataLiberacao.Checked = True Then
            vSql = vSql & "dataLiberacao >= #" & dtpDataInicial.Value.Year.ToString & "/" & dtpDataInicial.Value.Month.ToString & "/" & dtpDataInicial.Value.Day.ToString & "# AND dataLiberacao <= #" & dtpDataFinal.Value.Year.ToString & "/" & dtpDataFinal.Value.Month.ToString & "/" & dtpDataFinal.Value.Day.ToString & "# "
        End If
        ' Each IN list is seeded with 0 so it stays valid SQL when nothing is checked, and then it
        ' matches only records whose key is 0. Val("0" & text) turns an empty or null item into 0
        ' and "17" into Val("017") = 17, so only a number is concatenated.
        vSql = vSql & "And v_Guia_ConsultaV30301.registroMedico IN (0"
        ' The doctors list is keyed by its CONTADOR column, while payers and procedures use
        ' REGISTRO.
        For Each rowView As DataRowView In clstMedicos.CheckedItems
            vSql = vSql & ", " & Val("0" & Convert.ToString(rowView.Item("CONTADOR")))
        Next
        vSql = vSql & ") "
        vSql = vSql & "And v_Guia_ConsultaV30301.registroConvenio IN (0"
        For Each rowView As DataRowView In clstConvenios.CheckedItems
            vSql = vSql & "," & Val("0" & Convert.ToString(rowView.Item("REGISTRO")))
        Next
        vSql = vSql & ") "
        ' registroProcedimento is not in the SELECT list, so it only restricts rows and is never
        ' read afterwards.
        vSql = vSql & "And v_Guia_ConsultaV30301.registroProcedimento IN (0"
        For Each rowView As DataRowView In clstProcedimentos.CheckedItems
            vSql = vSql & "," & Val("0" & Convert.ToString(rowView.Item("REGISTRO")))
        Next
        vSql = vSql & ") "
        ' Each Sim/Não pair is a three-way filter: Sim requires the flag, Não requires its
        ' negation, and any other choice adds no condition. guia and pago serve as boolean
        ' expressions directly, while enviado is only tested for null.
        If rbGuiasSim.Checked = True Then
            vSql = vSql & "And v_Guia_ConsultaV30301.guia "
        ElseIf rbGuiasNao.Checked = True Then
            vSql = vSql & "And Not v_Guia_ConsultaV30301.guia "
        End If
        If rbPagosSim.Checked = True Then
            vSql = vSql & "And v_Guia_ConsultaV30301.pago "
        ElseIf rbPagosNao.Checked = True Then
            vSql = vSql & "And Not v_Guia_ConsultaV30301.pago "
        End If
        If rbEnviadosSim.Checked = True Then
            vSql = vSql & "And (Not ISNULL(v_Guia_ConsultaV30301.enviado)) "
        ElseIf rbEnviadosNao.Checked = True Then
            vSql = vSql & "And (ISNULL(v_Guia_ConsultaV30301.enviado)) "
        End If
        ' Rows are ordered by the same date used in the WHERE clause, so guides appear in the file
        ' in that date order.
        If rbDataAtendimento.Checked = True Then
            vSql = vSql & "ORDER BY v_Guia_ConsultaV30301.dataAtendimento"
        Else
            vSql = vSql & "ORDER BY v_Guia_ConsultaV30301.dataLiberacao"
        End If

        ' daGuiaConsulta is kept outside this method; Fill opens cnn if it is closed and returns
        ' it to its prior state afterwards.
        daGuiaConsulta = New OleDbDataAdapter(vSql, cnn)
        ' Constraint checking is turned off before filling so the view's rows load without the
        ' DataSet enforcing constraints on them.
        dsConsulta.EnforceConstraints = False
        daGuiaConsulta.Fill(dsConsulta)
        ' The count is shown before the empty check, so a search without results still displays 0.
        txtTotalContas.Text = dsConsulta.Tables(0).Rows.Count.ToString
        ' With no rows there is no registroANS for the destination header, so the method stops
        ' before any XML is built.
        If dsConsulta.Tables(0).Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MessageBox.Show("Não há informações para os critérios informados para geração do arquivo XML!", "Sem Informações para os Critérios", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Date and time are captured once and reused in the header and in the digest input, so
        ' both carry the same instant; HH is the 24-hour form, so 3 pm is written as 15.
        data = DateTime.Now.ToString("yyyy-MM-dd")
        hora = DateTime.Now.ToString("HH:mm:ss")
        ' The wait cursor is set only once rows exist; every later exit sets it back to Default.
        Me.Cursor = Cursors.WaitCursor
        ' Lets the form repaint so the wait cursor shows before the long loop.
        Application.DoEvents()
        ' The message is built as plain text rather than through an XML writer; the declared
        ' ISO-8859-1 matches the encoding used when the bytes are written at the end.
        conteudoXML = "<?xml version=""1.0"" encoding=""iso-8859-1""?>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "<!-- documento gerado pela SeltaNix -->"
        conteudoXML = conteudoXML & System.Environment.NewLine & "<ans:mensagemTISS xmlns:ans=""http://www.ans.gov.br/padroes/tiss/schemas"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xsi:schemaLocation=""http://www.ans.gov.br/padroes/tiss/schemas http://www.ans.gov.br/padroes/tiss/schemas/tissV3_03_01.xsd"">"
        conteudoXML = conteudoXML & System.Environment.NewLine & "    <ans:cabecalho>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "        <ans:identificacaoTransacao>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "            <ans:tipoTransacao>ENVIO_LOTE_GUIAS</ans:tipoTransacao>"
        ' conteudoHASH collects the text content of elements in document order, with no tags or
        ' separators. It starts here with the transaction type, then takes the header values and
        ' later each guide's values.
        conteudoHASH = "ENVIO_LOTE_GUIAS"
        ' The lot number is used twice, as sequencialTransacao and again as numeroLote, and is
        ' added to the digest input both times.
        conteudoXML = conteudoXML & System.Environment.NewLine & "            <ans:sequencialTransacao>" & txtNLote.Text.Trim & "</ans:sequencialTransacao>"
        conteudoHASH = conteudoHASH & txtNLote.Text.Trim
        conteudoXML = conteudoXML & System.Environment.NewLine & "            <ans:dataRegistroTransacao>" & data & "</ans:dataRegistroTransacao>"
        conteudoHASH = conteudoHASH & data
        conteudoXML = conteudoXML & System.Environment.NewLine & "            <ans:horaRegistroTransacao>" & hora & "</ans:horaRegistroTransacao>"
        conteudoHASH = conteudoHASH & hora
        conteudoXML = conteudoXML & System.Environment.NewLine & "        </ans:identificacaoTransacao>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "        <ans:origem>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "            <ans:identificacaoPrestador>"
        ' The element name inside identificacaoPrestador is whatever text
        ' cbCodigoPrestadorOperadora shows, so its items must be valid element names; only the
        ' code, not the tag name, enters the digest input.
        conteudoXML = conteudoXML & System.Environment.NewLine & "                <ans:" & cbCodigoPrestadorOperadora.Text & ">" & txtCodOperadora.Text.Trim & "</ans:" & cbCodigoPrestadorOperadora.Text & ">"
        conteudoHASH = conteudoHASH & txtCodOperadora.Text.Trim
        conteudoXML = conteudoXML & System.Environment.NewLine & "            </ans:identificacaoPrestador>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "        </ans:origem>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "        <ans:destino>"
        ' The destination registroANS comes from the first returned row only; each guide repeats
        ' its own registroANS further down.
        conteudoXML = conteudoXML & System.Environment.NewLine & "            <ans:registroANS>" & dsConsulta.Tables(0).Rows(0)("registroANS").ToString & "</ans:registroANS>"
        conteudoHASH = conteudoHASH & dsConsulta.Tables(0).Rows(0)("registroANS").ToString
        conteudoXML = conteudoXML & System.Environment.NewLine & "        </ans:destino>"
        ' The version literal is added to the digest input exactly as written in the element.
        conteudoXML = conteudoXML & System.Environment.NewLine & "        <ans:Padrao>3.03.01</ans:Padrao>"
        conteudoHASH = conteudoHASH & "3.03.01"
        conteudoXML = conteudoXML & System.Environment.NewLine & "    </ans:cabecalho>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "    <ans:prestadorParaOperadora>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "        <ans:loteGuias>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "            <ans:numeroLote>" & txtNLote.Text.Trim & "</ans:numeroLote>"
        conteudoHASH = conteudoHASH & txtNLote.Text.Trim
        ' guiasTISS stays open across the loop and is closed only after the digest is taken.
        conteudoXML = conteudoXML & System.Environment.NewLine & "            <ans:guiasTISS>"
        ' Each row becomes one guiaConsulta element. Contractor and professional values are
        ' resolved first and then written along with the row's own beneficiary and service fields.
        For Each Row As DataRow In dsConsulta.Tables(0).Rows
            ' rbNomeCadaMedico uses the doctor data carried by each row. rbNomeEspecificado reads
            ' the one doctor chosen in cbMedicoEspecifico for every row. With neither checked, the
            ' values assigned earlier are reused unchanged.
            If rbNomeCadaMedico.Checked = True Then
                ' chkPessoaJuridica picks the JURIDICO name and CNES columns; the professional
                ' fields are read the same way in both branches.
                If chkPessoaJuridica.Checked = True Then
                    nomeContratado = Row.Item("nomeContratadoJURIDICO").ToString.Trim
                    CNES = Row.Item("CNESJURIDICO").ToString.Trim
                    nomeProfissional = Row.Item("nomeProfissional").ToString.Trim
                    conselhoProfissional = Row.Item("conselhoProfissional").ToString.Trim
                    numeroConselhoProfissional = Row.Item("numeroConselhoProfissional").ToString.Trim
                    ' Converts the two-letter UF to a two-digit code through a fixed table; for
                    ' example "SP" gives "35" and "EX" gives "98". A blank or unlisted value falls
                    ' into Case Else and gets "41", the same code as "PR".
                    Select Case Row.Item("UF").ToString.Trim
                        Case "AC"
                            UF = "12"
                        Case "AL"
                            UF = "27"
                        Case "AM"
                            UF = "13"
                        Case "AP"
                            UF = "16"
                        Case "BA"
                            UF = "29"
                        Case "CE"
                            UF = "23"
                        Case "DF"
                            UF = "53"
                        Case "ES"
                            UF = "32"
                        Case "GO"
                            UF = "52"
                        Case "MA"
                            UF = "21"
                        Case "MG"
                            UF = "31"
                        Case "MS"
                            UF = "50"
                        Case "MT"
                            UF = "51"
                        Case "PA"
                            UF = "15"
                        Case "PB"
                            UF = "25"
                        Case "PE"
                            UF = "26"
                        Case "PI"
                            UF = "22"
                        Case "PR"
                            UF = "41"
                        Case "RJ"
                            UF = "33"
                        Case "RN"
                            UF = "24"
                        Case "RO"
                            UF = "11"
                        Case "RR"
                            UF = "14"
                        Case "RS"
                            UF = "43"
                        Case "SC"
                            UF = "42"
                        Case "SE"
                            UF = "28"
                        Case "SP"
                            UF = "35"
                        Case "TO"
                            UF = "17"
                        Case "EX"
                            UF = "98"
                        Case Else
                            UF = "41"
                    End Select
                    CBOS = Row.Item("CBOS").ToString.Trim
                    ' The connection is closed at the end of each lookup, so it is reopened here
                    ' for every row.
                    If cnn.State = ConnectionState.Closed Then
                        cnn.Open()
                    End If
                    ' The provider code is looked up for the row's doctor and payer pair; if
                    ' several records match, only the first is used.
                    vSql = "SELECT CodPrestadorOperadora.Codigo_Prestador, CodPrestadorOperadora.Tag FROM CodPrestadorOperadora WHERE Medico = " & Val("0" & Row.Item("registroMedico").ToString.Trim) & " AND Convenio = " & Val("0" & Row.Item("registroConvenio").ToString.Trim)
                    Dim daConsultaCodPrestador As New OleDbDataAdapter(vSql, cnn)
                    Dim dsConsultaCodPrestador As New DataSet("CodPrestador")
                    daConsultaCodPrestador.Fill(dsConsultaCodPrestador)
                    ' A missing code stops the whole batch, not just this guide. The adapter, data
                    ' set and connection are released, the cursor is restored, and no file is
                    ' written.
                    If dsConsultaCodPrestador.Tables(0).Rows.Count = 0 Then
                        daConsultaCodPrestador.Dispose()
                        dsConsultaCodPrestador.Dispose()
                        cnn.Close()
                        Me.Cursor = Cursors.Default
                        MessageBox.Show("Não há código do prestador cadastrado!", "Código do Prestador na Operadora", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' TAG becomes the element name inside contratadoExecutante and
                    ' Codigo_Prestador its content, so guides in one batch can use different
                    ' identifier elements.
                    tagPrestador = dsConsultaCodPrestador.Tables(0).Rows(0)("TAG").ToString
                    codPrestador = dsConsultaCodPrestador.Tables(0).Rows(0)("Codigo_Prestador").ToString
                    daConsultaCodPrestador.Dispose()
                    dsConsultaCodPrestador.Dispose()
                    ' Closing here leaves cnn closed when the next row begins, which is why the
                    ' open check precedes each lookup.
                    cnn.Close()
                Else
                    ' Natural-person variant: the steps match the branch above, but nomeContratado
                    ' and CNES come from the FISICO columns.
                    nomeContratado = Row.Item("nomeContratadoFISICO").ToString.Trim
                    CNES = Row.Item("CNESFISICO").ToString
                    nomeProfissional = Row.Item("nomeProfissional").ToString.Trim
                    conselhoProfissional = Row.Item("conselhoProfissional").ToString.Trim
                    numeroConselhoProfissional = Row.Item("numeroConselhoProfissional").ToString.Trim
                    ' The same UF table appears in all four branches, so a change to one copy must
                    ' be repeated in the others.
                    Select Case Row.Item("UF").ToString.Trim
                        Case "AC"
                            UF = "12"
                        Case "AL"
                            UF = "27"
                        Case "AM"
                            UF = "13"
                        Case "AP"
                            UF = "16"
                        Case "BA"
                            UF = "29"
                        Case "CE"
                            UF = "23"
                        Case "DF"
                            UF = "53"
                        Case "ES"
                            UF = "32"
                        Case "GO"
                            UF = "52"
                        Case "MA"
                            UF = "21"
                        Case "MG"
                            UF = "31"
                        Case "MS"
                            UF = "50"
                        Case "MT"
                            UF = "51"
                        Case "PA"
                            UF = "15"
                        Case "PB"
                            UF = "25"
                        Case "PE"
                            UF = "26"
                        Case "PI"
                            UF = "22"
                        Case "PR"
                            UF = "41"
                        Case "RJ"
                            UF = "33"
                        Case "RN"
                            UF = "24"
                        Case "RO"
                            UF = "11"
                        Case "RR"
                            UF = "14"
                        Case "RS"
                            UF = "43"
                        Case "SC"
                            UF = "42"
                        Case "SE"
                            UF = "28"
                        Case "SP"
                            UF = "35"
                        Case "TO"
                            UF = "17"
                        Case "EX"
                            UF = "98"
                        Case Else
                            UF = "41"
                    End Select
                    CBOS = Row.Item("CBOS").ToString.Trim
                    If cnn.State = ConnectionState.Closed Then
                        cnn.Open()
                    End If
                    ' Same per-row doctor and payer lookup as the legal-entity branch, with the
                    ' same stop when no code is registered.
                    vSql = "SELECT CodPrestadorOperadora.Codigo_Prestador, CodPrestadorOperadora.Tag FROM CodPrestadorOperadora WHERE Medico = " & Val("0" & Row.Item("registroMedico").ToString.Trim) & " AND Convenio = " & Val("0" & Row.Item("registroConvenio").ToString.Trim)
                    Dim daConsultaCodPrestador As New OleDbDataAdapter(vSql, cnn)
                    Dim dsConsultaCodPrestador As New DataSet("CodPrestador")
                    daConsultaCodPrestador.Fill(dsConsultaCodPrestador)
                    If dsConsultaCodPrestador.Tables(0).Rows.Count = 0 Then
                        daConsultaCodPrestador.Dispose()
                        dsConsultaCodPrestador.Dispose()
                        cnn.Close()
                        Me.Cursor = Cursors.Default
                        MessageBox.Show("Não há código do prestador cadastrado!", "Código do Prestador na Operadora", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    tagPrestador = dsConsultaCodPrestador.Tables(0).Rows(0)("TAG").ToString
                    codPrestador = dsConsultaCodPrestador.Tables(0).Rows(0)("Codigo_Prestador").ToString
                    daConsultaCodPrestador.Dispose()
                    dsConsultaCodPrestador.Dispose()
                    cnn.Close()
                End If
            ElseIf rbNomeEspecificado.Checked = True Then
                ' Reads the chosen doctor from Medicos and aliases its columns to the view's names
                ' so both naming modes fill the same variables; an empty selection becomes
                ' Contador = 0 through Val.
                Dim sSQL As String = "SELECT Medicos.Nome AS nomeContratadoFISICO, Medicos.PessoaJ As nomeContratadoJURIDICO, Medicos.Cnes As CNESFISICO, Medicos.CnesPj As CNESJURIDICO, " & _
                       " Medicos.Nome AS nomeProfissional, Medicos.Cod_CRM As conselhoProfissional, Medicos.Crm As numeroConselhoProfissional, Medicos.CrmUf AS UF, Medicos.Cbos As CBOS " & _
                       "FROM Medicos " & _
                       "WHERE Medicos.Contador = " & Val("0" & Convert.ToString(cbMedicoEspecifico.SelectedValue))
                ' ExecuteReader needs an open connection, hence the check just before the command
                ' is created.
                If cnn.State = ConnectionState.Closed Then
                    cnn.Open()
                End If
                Dim cmd As New OleDbCommand(sSQL, cnn)
                Dim dr As OleDbDataReader
                dr = cmd.ExecuteReader()
                ' Only the first matching doctor record is read. If the doctor is not found, every
                ' contractor and professional value becomes empty, including the provider tag name
                ' used for the identifier element.
                If dr.HasRows Then
                    dr.Read()
                    ' Works like the per-row legal-entity choice, but the values come from the
                    ' doctor record and are used without trimming.
                    If chkPessoaJuridica.Checked = True Then
                        nomeContratado = dr("nomeContratadoJURIDICO").ToString
                        CNES = dr("CNESJURIDICO").ToString
                        nomeProfissional = dr("nomeProfissional").ToString
                        conselhoProfissional = dr("conselhoProfissional").ToString
                        numeroConselhoProfissional = dr("numeroConselhoProfissional").ToString
                        Select Case dr("UF").ToString
                            Case "AC"
                                UF = "12"
                            Case "AL"
                                UF = "27"
                            Case "AM"
                                UF = "13"
                            Case "AP"
                                UF = "16"
                            Case "BA"
                                UF = "29"
                            Case "CE"
                                UF = "23"
                            Case "DF"
                                UF = "53"
                            Case "ES"
                                UF = "32"
                            Case "GO"
                                UF = "52"
                            Case "MA"
                                UF = "21"
                            Case "MG"
                                UF = "31"
                            Case "MS"
                                UF = "50"
                            Case "MT"
                                UF = "51"
                            Case "PA"
                                UF = "15"
                            Case "PB"
                                UF = "25"
                            Case "PE"
                                UF = "26"
                            Case "PI"
                                UF = "22"
                            Case "PR"
                                UF = "41"
                            Case "RJ"
                                UF = "33"
                            Case "RN"
                                UF = "24"
                            Case "RO"
                                UF = "11"
                            Case "RR"
                                UF = "14"
                            Case "RS"
                                UF = "43"
                            Case "SC"
                                UF = "42"
                            Case "SE"
                                UF = "28"
                            Case "SP"
                                UF = "35"
                            Case "TO"
                                UF = "17"
                            Case "EX"
                                UF = "98"
                            Case Else
                                UF = "41"
                        End Select
                        CBOS = dr("CBOS").ToString
                        dr.Close()
                        If cnn.State = ConnectionState.Closed Then
                            cnn.Open()
                        End If
                        ' Unlike the per-row mode, Medico is the chosen doctor for every guide
                        ' while Convenio still comes from the current row, so each payer in the
                        ' batch needs a code registered for that doctor.
                        vSql = "SELECT CodPrestadorOperadora.Codigo_Prestador, CodPrestadorOperadora.Tag FROM CodPrestadorOperadora WHERE Medico = " & Val("0" & Convert.ToString(cbMedicoEspecifico.SelectedValue)) & " " & "AND Convenio = " & Val("0" & Row.Item("registroConvenio").ToString.Trim)
                        Dim daConsultaCodPrestador As New OleDbDataAdapter(vSql, cnn)
                        Dim dsConsultaCodPrestador As New DataSet("CodPrestador")
                        daConsultaCodPrestador.Fill(dsConsultaCodPrestador)
                        ' As in the other branches, a missing code stops the batch before the file
                        ' is written.
                        If dsConsultaCodPrestador.Tables(0).Rows.Count = 0 Then
                            daConsultaCodPrestador.Dispose()
                            dsConsultaCodPrestador.Dispose()
                            cnn.Close()
                            Me.Cursor = Cursors.Default
                            MessageBox.Show("Não há código do prestador cadastrado!", "Código do Prestador na Operadora", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        tagPrestador = dsConsultaCodPrestador.Tables(0).Rows(0)("TAG").ToString
                        codPrestador = dsConsultaCodPrestador.Tables(0).Rows(0)("Codigo_Prestador").ToString
                        daConsultaCodPrestador.Dispose()
                        dsConsultaCodPrestador.Dispose()
                        cnn.Close()
                    Else
                        ' Natural-person counterpart using the chosen doctor's FISICO name and
                        ' CNES.
                        nomeContratado = dr("nomeContratadoFISICO").ToString
                        CNES = dr("CNESFISICO").ToString
                        nomeProfissional = dr("nomeProfissional").ToString
                        conselhoProfissional = dr("conselhoProfissional").ToString
                        numeroConselhoProfissional = dr("numeroConselhoProfissional").ToString
                        Select Case dr("UF").ToString
                            Case "AC"
                                UF = "12"
                            Case "AL"
                                UF = "27"
                            Case "AM"
                                UF = "13"
                            Case "AP"
                                UF = "16"
                            Case "BA"
                                UF = "29"
                            Case "CE"
                                UF = "23"
                            Case "DF"
                                UF = "53"
                            Case "ES"
                                UF = "32"
                            Case "GO"
                                UF = "52"
                            Case "MA"
                                UF = "21"
                            Case "MG"
                                UF = "31"
                            Case "MS"
                                UF = "50"
                            Case "MT"
                                UF = "51"
                            Case "PA"
                                UF = "15"
                            Case "PB"
                                UF = "25"
                            Case "PE"
                                UF = "26"
                            Case "PI"
                                UF = "22"
                            Case "PR"
                                UF = "41"
                            Case "RJ"
                                UF = "33"
                            Case "RN"
                                UF = "24"
                            Case "RO"
                                UF = "11"
                            Case "RR"
                                UF = "14"
                            Case "RS"
                                UF = "43"
                            Case "SC"
                                UF = "42"
                            Case "SE"
                                UF = "28"
                            Case "SP"
                                UF = "35"
                            Case "TO"
                                UF = "17"
                            Case "EX"
                                UF = "98"
                            Case Else
                                UF = "41"
                        End Select
                        CBOS = dr("CBOS").ToString
                        dr.Close()
                        If cnn.State = ConnectionState.Closed Then
                            cnn.Open()
                        End If
                        ' Same chosen-doctor and row-payer lookup as the legal-entity branch
                        ' above.
                        vSql = "SELECT CodPrestadorOperadora.Codigo_Prestador, CodPrestadorOperadora.Tag FROM CodPrestadorOperadora WHERE Medico = " & Val("0" & Convert.ToString(cbMedicoEspecifico.SelectedValue)) & " " & "AND Convenio = " & Val("0" & Row.Item("registroConvenio").ToString.Trim)
                        Dim daConsultaCodPrestador As New OleDbDataAdapter(vSql, cnn)
                        Dim dsConsultaCodPrestador As New DataSet("CodPrestador")
                        daConsultaCodPrestador.Fill(dsConsultaCodPrestador)
                        If dsConsultaCodPrestador.Tables(0).Rows.Count = 0 Then
                            daConsultaCodPrestador.Dispose()
                            dsConsultaCodPrestador.Dispose()
                            cnn.Close()
                            Me.Cursor = Cursors.Default
                            MessageBox.Show("Não há código do prestador cadastrado!", "Código do Prestador na Operadora", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        tagPrestador = dsConsultaCodPrestador.Tables(0).Rows(0)("TAG").ToString
                        codPrestador = dsConsultaCodPrestador.Tables(0).Rows(0)("Codigo_Prestador").ToString
                        daConsultaCodPrestador.Dispose()
                        dsConsultaCodPrestador.Dispose()
                        cnn.Close()
                    End If
                Else
                    nomeContratado = String.Empty
                    CNES = String.Empty
                    nomeProfissional = String.Empty
                    conselhoProfissional = String.Empty
                    numeroConselhoProfissional = String.Empty
                    UF = String.Empty
                    CBOS = String.Empty
                    tagPrestador = String.Empty
                    codPrestador = String.Empty
                End If
                ' The reader and command are released once per record, after whichever branch ran;
                ' once the doctor is read, the reader is closed before the provider-code query.
                dr.Close()
                ' A new command is created for each row in this mode, so each one is disposed
                ' here.
                cmd.Dispose()
            End If

            ' From here the guide is written from the resolved variables and the row's trimmed
            ' fields; each value goes into conteudoHASH right after its element is appended.
            conteudoXML = conteudoXML & System.Environment.NewLine & "                <ans:guiaConsulta>"
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    <ans:cabecalhoConsulta>"
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:registroANS>" & Row.Item("registroANS").ToString.Trim & "</ans:registroANS>"
            conteudoHASH = conteudoHASH & Row.Item("registroANS").ToString.Trim
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:numeroGuiaPrestador>" & Row.Item("numeroGuiaPrestador").ToString.Trim & "</ans:numeroGuiaPrestador>"
            conteudoHASH = conteudoHASH & Row.Item("numeroGuiaPrestador").ToString.Trim
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    </ans:cabecalhoConsulta>"
            ' numeroGuiaOperadora is optional: a blank value leaves out both the element and its
            ' part of the digest input.
            If Row.Item("numeroGuiaOperadora").ToString.Trim <> String.Empty Then
                conteudoXML = conteudoXML & System.Environment.NewLine & "                    <ans:numeroGuiaOperadora>" & Row.Item("numeroGuiaOperadora").ToString.Trim & "</ans:numeroGuiaOperadora>"
                conteudoHASH = conteudoHASH & Row.Item("numeroGuiaOperadora").ToString.Trim
            End If
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    <ans:dadosBeneficiario>"
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:numeroCarteira>" & Row.Item("numeroCarteira").ToString.Trim & "</ans:numeroCarteira>"
            conteudoHASH = conteudoHASH & Row.Item("numeroCarteira").ToString.Trim
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:atendimentoRN>" & Row.Item("atendimentoRN").ToString.Trim & "</ans:atendimentoRN>"
            conteudoHASH = conteudoHASH & Row.Item("atendimentoRN").ToString.Trim
            ' Only the three name fields are passed through SecurityElement.Escape, which turns
            ' characters such as & and < into entities. The digest input gets the unescaped text,
            ' so "A & B" is written as "A &amp; B" but hashed as "A & B".
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:nomeBeneficiario>" & System.Security.SecurityElement.Escape(Row.Item("nomeBeneficiario").ToString.Trim) & "</ans:nomeBeneficiario>"
            conteudoHASH = conteudoHASH & Row.Item("nomeBeneficiario").ToString.Trim
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:numeroCNS>" & Row.Item("numeroCNS").ToString.Trim & "</ans:numeroCNS>"
            conteudoHASH = conteudoHASH & Row.Item("numeroCNS").ToString.Trim
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    </ans:dadosBeneficiario>"
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    <ans:contratadoExecutante>"
            ' The element name comes from tagPrestador resolved above, and only codPrestador
            ' enters the digest input.
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:" & tagPrestador & ">" & codPrestador & "</ans:" & tagPrestador & ">"
            conteudoHASH = conteudoHASH & codPrestador
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:nomeContratado>" & System.Security.SecurityElement.Escape(nomeContratado) & "</ans:nomeContratado>"
            conteudoHASH = conteudoHASH & nomeContratado
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:CNES>" & CNES & "</ans:CNES>"
            conteudoHASH = conteudoHASH & CNES
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    </ans:contratadoExecutante>"
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    <ans:profissionalExecutante>"
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:nomeProfissional>" & System.Security.SecurityElement.Escape(nomeProfissional) & "</ans:nomeProfissional>"
            conteudoHASH = conteudoHASH & nomeProfissional
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:conselhoProfissional>" & conselhoProfissional & "</ans:conselhoProfissional>"
            conteudoHASH = conteudoHASH & conselhoProfissional
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:numeroConselhoProfissional>" & numeroConselhoProfissional & "</ans:numeroConselhoProfissional>"
            conteudoHASH = conteudoHASH & numeroConselhoProfissional
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:UF>" & UF & "</ans:UF>"
            conteudoHASH = conteudoHASH & UF
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:CBOS>" & CBOS & "</ans:CBOS>"
            conteudoHASH = conteudoHASH & CBOS
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    </ans:profissionalExecutante>"
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    <ans:indicacaoAcidente>" & Row.Item("indicacaoAcidente").ToString.Trim & "</ans:indicacaoAcidente>"
            conteudoHASH = conteudoHASH & Row.Item("indicacaoAcidente").ToString.Trim
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    <ans:dadosAtendimento>"
            ' The element is always named dataAtendimento, but under the liberation-date option it
            ' is filled from dataLiberacao, matching the date used to filter and order the rows;
            ' either way the value is reformatted as yyyy-MM-dd.
            If rbDataAtendimento.Checked = True Then
                conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:dataAtendimento>" & Convert.ToDateTime(Row.Item("dataAtendimento").ToString).ToString("yyyy-MM-dd") & "</ans:dataAtendimento>"
                conteudoHASH = conteudoHASH & Convert.ToDateTime(Row.Item("dataAtendimento").ToString).ToString("yyyy-MM-dd")
            Else
                conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:dataAtendimento>" & Convert.ToDateTime(Row.Item("dataLiberacao").ToString).ToString("yyyy-MM-dd") & "</ans:dataAtendimento>"
                conteudoHASH = conteudoHASH & Convert.ToDateTime(Row.Item("dataLiberacao").ToString).ToString("yyyy-MM-dd")
            End If
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:tipoConsulta>" & Row.Item("tipoConsulta").ToString.Trim & "</ans:tipoConsulta>"
            conteudoHASH = conteudoHASH & Row.Item("tipoConsulta").ToString.Trim
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        <ans:procedimento>"
            conteudoXML = conteudoXML & System.Environment.NewLine & "                            <ans:codigoTabela>" & Row.Item("codigoTabela").ToString.Trim & "</ans:codigoTabela>"
            conteudoHASH = conteudoHASH & Row.Item("codigoTabela").ToString.Trim
            conteudoXML = conteudoXML & System.Environment.NewLine & "                            <ans:codigoProcedimento>" & Row.Item("codigoProcedimento").ToString.Trim & "</ans:codigoProcedimento>"
            conteudoHASH = conteudoHASH & Row.Item("codigoProcedimento").ToString.Trim
            ' The amount is parsed and reformatted with two decimals, and any comma then becomes a
            ' dot. Under a decimal-comma culture, 150.5 becomes "150,50" and then "150.50"; the
            ' digest input gets the same string.
            conteudoXML = conteudoXML & System.Environment.NewLine & "                            <ans:valorProcedimento>" & Convert.ToDecimal(Row.Item("valorProcedimento").ToString).ToString("0.00").Replace(",", ".") & "</ans:valorProcedimento>"
            conteudoHASH = conteudoHASH & Convert.ToDecimal(Row.Item("valorProcedimento").ToString).ToString("0.00").Replace(",", ".")
            conteudoXML = conteudoXML & System.Environment.NewLine & "                        </ans:procedimento>"
            conteudoXML = conteudoXML & System.Environment.NewLine & "                    </ans:dadosAtendimento>"
            conteudoXML = conteudoXML & System.Environment.NewLine & "                </ans:guiaConsulta>"
            ' The finished guide is appended to txtXML and its values to txtHASH, and both buffers
            ' are then reset, so the text boxes accumulate the batch; DoEvents keeps the form
            ' responsive between rows.
            txtXML.Text = txtXML.Text & conteudoXML
            conteudoXML = String.Empty
            txtHASH.Text = txtHASH.Text & conteudoHASH
            conteudoHASH = String.Empty
            Application.DoEvents()
        Next
        ' The digest covers the header values and every guide's values gathered in txtHASH, and is
        ' taken before the closing tags are added, so the epilogue never feeds its own digest.
        ' GetMd5Hash receives the MD5 instance and that text with carriage returns and line breaks
        ' removed and outer spaces trimmed.
        ResultHash = String.Empty
        ' Using disposes the MD5 instance as soon as the digest is returned.
        Using md5Hash As MD5 = MD5.Create()
            ResultHash = GetMd5Hash(md5Hash, txtHASH.Text.Replace(Chr(13), String.Empty).Replace(System.Environment.NewLine, String.Empty).Trim)
        End Using
        ' conteudoXML was reset after the last guide, so it now holds only the closing tags and
        ' the epilogue.
        conteudoXML = conteudoXML & System.Environment.NewLine & "            </ans:guiasTISS>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "        </ans:loteGuias>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "    </ans:prestadorParaOperadora>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "    <ans:epilogo>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "        <ans:hash>" & ResultHash & "</ans:hash>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "    </ans:epilogo>"
        conteudoXML = conteudoXML & System.Environment.NewLine & "</ans:mensagemTISS>"
        txtXML.Text = txtXML.Text & conteudoXML
        ' The file name is the lot number left-padded to 20 characters with spaces that then
        ' become zeros, plus an underscore, the digest and .xml, all lowercased. Lot "123" gives
        ' 00000000000000000123_ followed by the digest. Any space inside the lot number also
        ' becomes 0. File.Create fails if the XML folder under the startup path does not exist.
        txtPathXML.Text = (Application.StartupPath & "\XML\" & txtNLote.Text.Trim.PadLeft(20).Replace(" ", "0") & "_" & ResultHash & ".xml").ToLower
        ' A file with the same lot number and digest is left untouched, and the success message
        ' below is still shown.
        If File.Exists(txtPathXML.Text) = False Then
            Using fs As FileStream = File.Create(txtPathXML.Text)
                ' Bytes are produced with ISO-8859-1 to match the declaration; characters outside
                ' that set are replaced by "?" through the encoding's default fallback.
                Dim info As Byte() = Encoding.GetEncoding("iso-8859-1").GetBytes(txtXML.Text)
                ' Add some information to the file.
                fs.Write(info, 0, info.Length)
            End Using
        End If
        ' The cursor and the search button caption are both restored only on this path; the early
        ' exits restore just the cursor.
        Me.Cursor = Cursors.Default
        btnPesquisar.Text = "&Pesquisar"
        ' The message names the guide type from cbTipoGuia and the full path, including when an
        ' existing file was kept.
        MessageBox.Show("Arquivo XML das " & cbTipoGuia.Text.ToUpper & " foi gerado com sucesso!" & System.Environment.NewLine & "Arquivo: " & txtPathXML.Text, "XML", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Class
