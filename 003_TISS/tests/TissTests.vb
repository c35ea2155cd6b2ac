Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Each test starts from the sample Consult.mdb and TISS.mdb beside the program and an empty XML
''' folder, opens the main window as the program does and logs in through the dialog it shows.
''' </summary>
Public Class TissTests
    Implements IDisposable

    ''' <summary>
    ''' Every path the tests use hangs off the program's start-up folder: the sample databases under
    ''' "sample", the working copies beside the program, the xml output folder and the opener log.
    ''' </summary>
    Private ReadOnly pasta As String = Application.StartupPath
    ''' <summary>
    ''' The tests set OnForm to drive each form that is shown, set Answer before a click that asks a
    ''' question, and read Messages, whose entries the assertions expect as "caption: text". For
    ''' example, MessageBox.Show("Dados salvos com sucesso!", "Faturamento", ...) is recorded as
    ''' "Faturamento: Dados salvos com sucesso!".
    ''' </summary>
    Private ReadOnly dialogos As New Dialogs
    ''' <summary>
    ''' Set only by Abrir. Dispose closes it if a test left it open.
    ''' </summary>
    Private frm As frmTISS_SQL

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor resets the state before every
    ''' test.
    ''' </summary>
    Public Sub New()
        For Each banco As String In {"Consult.mdb", "TISS.mdb"}
            ' Overwriting the working Consult.mdb and TISS.mdb with the samples undoes the rows
            ' that the previous test inserted or stamped. Without this, lot numbers and Registro
            ' values would no longer start at 1.
            File.Copy(Path.Combine(pasta, "sample", banco), Path.Combine(pasta, banco), True)
        Next
        ' Emptying the xml folder lets tests assert that no file was written. The folder must
        ' already exist, since Directory.GetFiles throws when it is missing.
        For Each arquivo As String In Directory.GetFiles(Path.Combine(pasta, "xml"))
            File.Delete(arquivo)
        Next
    End Sub

    ''' <summary>
    ''' The values bind in order to the "?" marks. Queries that need several columns join them with
    ''' || so that each row comes back as one string, as in "270|2|2026-12-01|2026-12-15".
    ''' </summary>
    Private Function Consult(ByVal sql As String, ByVal ParamArray valores() As Object) As List(Of String)
        Return Sqlite.Consulta(Path.Combine(pasta, "Consult.mdb"), sql, valores)
    End Function

    ''' <summary>
    ''' The same helper, run against the TISS.mdb copy, where the batch record and its link rows are
    ''' written.
    ''' </summary>
    Private Function Tiss(ByVal sql As String, ByVal ParamArray valores() As Object) As List(Of String)
        Return Sqlite.Consulta(Path.Combine(pasta, "TISS.mdb"), sql, valores)
    End Function

    ''' <summary>
    ''' Shows the main window; each step is done in turn on the login dialog over it, by default
    ''' the sample user's pair. The dialog is modal: the window has its lot number once it closes.
    ''' </summary>
    Private Sub Abrir(ByVal ParamArray passos() As Action(Of frmLoginInicial))
        ' With no steps given, a single step logs in with the sample pair.
        If passos.Length = 0 Then passos = {Par("admin", "tiss123")}
        ' Counts the steps already used. Any form shown after the last step is left untouched.
        Dim feitos As Integer = 0
        ' DirectCast assumes that every form passed in while steps remain is the login dialog. Any
        ' other form would throw InvalidCastException.
        dialogos.OnForm = Sub(form)
                              If feitos < passos.Length Then
                                  feitos += 1
                                  ' feitos has already been incremented, so feitos - 1 is the
                                  ' index of the step being run. For example, the first form runs
                                  ' passos(0).
                                  passos(feitos - 1)(DirectCast(form, frmLoginInicial))
                              End If
                          End Sub
        frm = New frmTISS_SQL()
        ' Show does not block. The Shown handler then opens the login dialog modally and generates
        ' the lot number only after that dialog closes.
        frm.Show()
        ' The 30-second limit ends the wait when no step ever closes the dialog, so the test fails
        ' on its assertions instead of hanging.
        Dim limite As Date = Date.Now.AddSeconds(30)
        ' An empty txtNLote means the Shown handler has not yet got past ShowDialog. Dialogs.Pump
        ' is called on each pass while the window waits.
        While frm.txtNLote.Text = String.Empty AndAlso Date.Now < limite
            Dialogs.Pump()
        End While
    End Sub

    ''' <summary>
    ''' Builds a step that fills both fields and clicks the login button. Several of these steps can
    ''' be chained to try pairs in turn.
    ''' </summary>
    Private Shared Function Par(ByVal usuario As String, ByVal senha As String) As Action(Of frmLoginInicial)
        Return Sub(login)
                   login.txtUsuario.Text = usuario
                   login.txtSenha.Text = senha
                   login.btnEntrar.PerformClick()
               End Sub
    End Function

    ''' <summary>The filters that select the sample visits of December 2026.</summary>
    Private Sub Filtrar(ByVal tipoGuia As String, ByVal ParamArray procedimentos() As String)
        ' btnSalvarEnvio compares this text exactly with "guiaConsulta" and "guiaSP-SADT". Any
        ' other text stamps no items.
        frm.cbTipoGuia.Text = tipoGuia
        ' The range runs from 1 to 15 December 2026. Saving turns it into #2026/12/1# and
        ' #2026/12/15#, which SavesTheSubmission reads back from Fatura as 2026-12-01 and
        ' 2026-12-15.
        frm.dtpDataInicial.Value = New Date(2026, 12, 1)
        frm.dtpDataFinal.Value = New Date(2026, 12, 15)
        ' Checking every doctor makes the IN list in btnSalvarEnvio read "(0, 1, 2)" for the
        ' sample doctors with CONTADOR 1 and 2.
        For i As Integer = 0 To frm.clstMedicos.Items.Count - 1
            frm.clstMedicos.SetItemChecked(i, True)
        Next
        For i As Integer = 0 To frm.clstConvenios.Items.Count - 1
            frm.clstConvenios.SetItemChecked(i, True)
        Next
        For i As Integer = 0 To frm.clstProcedimentos.Items.Count - 1
            ' A procedure is checked only when its displayed name is among the ones passed. A name
            ' that matches nothing leaves the list empty, which the form rejects.
            frm.clstProcedimentos.SetItemChecked(i, procedimentos.Contains(frm.clstProcedimentos.GetItemText(frm.clstProcedimentos.Items(i))))
        Next
        ' A blank or whitespace code is refused by the form, as
        ' TheFormChecksStopTheJobWithTheirMessage shows with " ".
        frm.txtCodOperadora.Text = "999001"
        ' With the "both" button checked, neither enviado branch runs when saving, and the
        ' subquery is closed by a single ")".
        frm.rbEnviadosAmbos.Checked = True
    End Sub

    Private Function GerarConsultas() As XDocument
        Filtrar("guiaConsulta", "Consulta em consultório")
        ' A click on Pesquisar writes the XML and puts its path in txtPathXML. LerXml reads the
        ' file from there.
        frm.btnPesquisar.PerformClick()
        Return LerXml()
    End Function

    ''' <summary>The XML file written, read in the ISO-8859-1 that it declares.</summary>
    Private Function LerXml() As XDocument
        ' The bytes are decoded as ISO-8859-1 before parsing, so accented names read back
        ' correctly. XDocument.Parse works on text and ignores the encoding in the declaration.
        Return XDocument.Parse(Encoding.GetEncoding("iso-8859-1").GetString(File.ReadAllBytes(frm.txtPathXML.Text)))
    End Function

    ''' <summary>
    ''' Matching on LocalName ignores the namespace. The values come back in document order, which
    ''' the ordered assertions rely on.
    ''' </summary>
    Private Shared Function Valores(ByVal xml As XDocument, ByVal nome As String) As String()
        Return xml.Descendants().Where(Function(e) e.Name.LocalName = nome).Select(Function(e) e.Value).ToArray()
    End Function

    ''' <summary>The MD5 of every value of the message, in order, but the hash itself.</summary>
    Private Shared Function HashDosValores(ByVal xml As XDocument) As String
        ' Only leaf elements are used, and the hash element is left out. For example, leaves "A",
        ' "1", hash and "B" give the MD5 of the UTF-8 bytes of "A1B".
        Dim texto As String = String.Concat(xml.Descendants().Where(Function(e) Not e.HasElements AndAlso e.Name.LocalName <> "hash").Select(Function(e) e.Value))
        Using md5 As MD5 = MD5.Create()
            ' "x2" gives two lowercase hex digits per byte, 32 characters in all, the form
            ' expected in the file name and in the hash element.
            Return String.Concat(md5.ComputeHash(Encoding.UTF8.GetBytes(texto)).Select(Function(b) b.ToString("x2")))
        End Using
    End Function

    <Fact>
    Public Sub StartFillsTheListsFromTheDatabase()
        ' Adds one inactive doctor and one flagged AGEN. The expected lists below contain neither,
        ' so start-up leaves out both kinds.
        Consult("INSERT INTO Medicos (contador, nome, flag, inativo) VALUES (?, ?, ?, ?), (?, ?, ?, ?)", 3, "Aline Inativa", "MED", 1, 4, "Agenda Geral", "AGEN", 0)
        ' An inactive insurer, which must also be missing from the list.
        Consult("INSERT INTO Convenios (registro, nome, inativo) VALUES (?, ?, ?)", 3, "Antigo", 1)
        Abrir()
        Assert.Equal({"Beatriz Lima", "Carlos Almeida"}, frm.clstMedicos.Items.Cast(Of Object).Select(Function(i) frm.clstMedicos.GetItemText(i)))
        Assert.Equal({"Beatriz Lima", "Carlos Almeida"}, frm.cbMedicoEspecifico.Items.Cast(Of Object).Select(Function(i) frm.cbMedicoEspecifico.GetItemText(i)))
        Assert.Equal({"Saúde Mais", "Vida Plena"}, frm.clstConvenios.Items.Cast(Of Object).Select(Function(i) frm.clstConvenios.GetItemText(i)))
        Assert.Equal({"Consulta em consultório", "Eletrocardiograma"}, frm.clstProcedimentos.Items.Cast(Of Object).Select(Function(i) frm.clstProcedimentos.GetItemText(i)))
        Assert.Equal({"guiaConsulta", "guiaSP-SADT"}, frm.cbTipoGuia.Items.Cast(Of String))
        Assert.Equal("codigoPrestadorNaOperadora", frm.cbCodigoPrestadorOperadora.Text)
        ' Both date pickers start on today's date.
        Assert.Equal(Date.Today, frm.dtpDataInicial.Value.Date)
        Assert.Equal(Date.Today, frm.dtpDataFinal.Value.Date)
    End Sub

    <Fact>
    Public Sub LoginChecksTheEncodedPair()
        Dim login As frmLoginInicial = Nothing
        ' The first step only captures the dialog. Then a wrong pair is tried, and then the right
        ' one.
        Abrir(Sub(l) login = l, Par("admin", "errada"), Par("admin", "tiss123"))
        ' Exactly one message is shown, for the wrong pair. The right pair shows none.
        Assert.Equal({"Acesso Recusado: Usuário e/ou senha inválido(s)!"}, dialogos.Messages)
        Assert.False(login.Visible)
        Assert.Equal(Application.ProductVersion, login.lblVersao.Text)
        ' A successful login fills the global user fields that btnSalvarEnvio later saves in
        ' TISS.usuario.
        Assert.Equal("admin", vgPWUsuario)
        Assert.Equal("tiss123", vgPWSenha)
        Assert.Equal("Administradores", vgPWGrupo)
        Assert.Equal("Usuário de exemplo", vgPWObs)
    End Sub

    <Fact>
    Public Sub ABlankFieldTakesTheFocusAndIsNotCounted()
        Dim foco As New List(Of String)
        Dim tentativas As Object = Nothing
        ' A blank password, then a user of one space. Each should only move the focus. Then two
        ' wrong pairs, and finally the dialog is closed from the test.
        Abrir(Par("admin", ""), Sub(l) foco.Add(l.ActiveControl.Name), Par(" ", "tiss123"), Sub(l) foco.Add(l.ActiveControl.Name),
              Par("admin", "errada"), Par("admin", "errada"),
              Sub(l)
                  ' vgNumTent is private, so it is read through reflection. Closing the dialog
                  ' then avoids a third wrong pair.
                  tentativas = l.GetType().GetField("vgNumTent", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(l)
                  l.Close()
              End Sub)
        ' The space counts as a blank user, and neither blank try shows a message.
        Assert.Equal({"txtSenha", "txtUsuario"}, foco)
        ' Two warnings, and the third wrong pair would end the program.
        Assert.Equal(2, dialogos.Messages.Count)
        ' The value arrives as a boxed Byte. Assert.Equal on Object values uses Equals, and a
        ' boxed Byte never equals a boxed Integer 3, so the expected value is also a Byte.
        Assert.Equal(CByte(3), tentativas)
    End Sub

    <Fact>
    Public Sub TheLotIsTheNextAfterTheHighest()
        Abrir()
        ' With an empty TISS table, the first lot is 1.
        Assert.Equal("1", frm.txtNLote.Text)
        ' Lots 41 and 7 are inserted out of order. The next lot is 42, one above the highest, not
        ' the row count plus one (3) and not the last value inserted plus one.
        Tiss("INSERT INTO TISS (lote) VALUES (?), (?)", 41, 7)
        frm.btnGerarNLote.PerformClick()
        Assert.Equal("42", frm.txtNLote.Text)
    End Sub

    <Fact>
    Public Sub GuiaConsultaXml()
        Abrir()
        Dim xml As XDocument = GerarConsultas()
        Dim hash As String = HashDosValores(xml)
        ' The name is the lot padded to 20 digits, then "_", the hash and ".xml". Replacing "\"
        ' lets the path match Path.Combine, which uses "/" here.
        Assert.Equal(Path.Combine(pasta, "xml", "00000000000000000001_" & hash & ".xml"), frm.txtPathXML.Text.Replace("\", "/"))
        Assert.Equal({hash}, Valores(xml, "hash"))
        Assert.Equal({"XML: Arquivo XML das GUIACONSULTA foi gerado com sucesso!" & Environment.NewLine & "Arquivo: " & frm.txtPathXML.Text}, dialogos.Messages)
        ' Two visits match the filter, so two guides are counted.
        Assert.Equal("2", frm.txtTotalContas.Text)
        Assert.Equal({"1001", "1002"}, Valores(xml, "numeroGuiaPrestador"))
        ' The first codigoPrestadorNaOperadora in the document is skipped. The remaining two are
        ' the per-guide values, one for each doctor.
        Assert.Equal({"100001", "200002"}, Valores(xml, "codigoPrestadorNaOperadora").Skip(1))
        Assert.Equal({"Carlos Almeida", "Beatriz Lima"}, Valores(xml, "nomeContratado"))
        Assert.Equal({"41", "35"}, Valores(xml, "UF"))
        Assert.Equal({"150.00", "120.00"}, Valores(xml, "valorProcedimento"))
        ' registroANS appears once more than there are guides.
        Assert.Equal({"123456", "123456", "654321"}, Valores(xml, "registroANS"))
        ' After the file is generated, the filters are locked and Fechar becomes Cancelar until
        ' the batch is saved or cancelled.
        Assert.False(frm.pnlDados.Enabled)
        Assert.Equal("Cancelar", frm.btnFechar.Text)
    End Sub

    <Fact>
    Public Sub GuiaSPSADTGroupsTheRowsIntoGuides()
        ' Guide 1004 has no authorization date nor times; guide 1003 an operator number with no
        ' password validity date.
        Consult("UPDATE Itens_recepcao SET data_Autorizacao = NULL, hora_Inicial = NULL, hora_Final = NULL WHERE registro = ?", 5)
        ' Guide 1003 now has an operator number but no password validity date.
        Consult("UPDATE Itens_recepcao SET guia_Operadora = ? WHERE registro = ?", "556677", 3)
        Abrir()
        Filtrar("guiaSP-SADT", "Eletrocardiograma")
        ' With the legal-entity box checked, nomeContratado takes the company name, as the
        ' assertion on the first value shows.
        frm.chkPessoaJuridica.Checked = True
        frm.btnPesquisar.PerformClick()
        Dim xml As XDocument = LerXml()
        Assert.EndsWith("_" & HashDosValores(xml) & ".xml", frm.txtPathXML.Text)
        ' txtTotalContas counts item rows, not guides. Three rows make two guides: 1003 has two
        ' procedures and 1004 has one.
        Assert.Equal("3", frm.txtTotalContas.Text)
        Dim guias = xml.Descendants().Where(Function(e) e.Name.LocalName = "guiaSP-SADT").ToList()
        Assert.Equal({"1003", "1004"}, guias.Select(Function(g) Valores(New XDocument(g), "numeroGuiaPrestador").Single()))
        Assert.Equal({"240.00", "80.00"}, guias.Select(Function(g) Valores(New XDocument(g), "valorTotalGeral").Single()))
        Assert.Equal({2, 1}, guias.Select(Function(g) Valores(New XDocument(g), "procedimentoExecutado").Length))
        Assert.Equal("Clínica Almeida Ltda", Valores(xml, "nomeContratado").First())
        ' The authorization date was nulled for item 5, so its element is left out rather than
        ' written empty. Only guide 1003's date remains.
        Assert.Equal({"2026-12-03"}, Valores(xml, "dataAutorizacao"))
        Assert.Equal({"556677"}, Valores(xml, "numeroGuiaOperadora"))
        Assert.Empty(Valores(xml, "dataValidadeSenha"))
        ' Item 5's times were nulled, so only the two times remain.
        Assert.Equal({"10:00:00", "10:20:00"}, Valores(xml, "horaInicial"))
    End Sub

    <Fact>
    Public Sub CompressesTheXmlBesideIt()
        Abrir()
        GerarConsultas()
        frm.btnCompactarArquivoXML.PerformClick()
        ' The zip sits beside the XML under the same name. It must hold a single entry that has no
        ' folder in its name and has the same bytes as the file.
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(frm.txtPathXML.Text.Replace(".xml", ".zip"))
            Dim entrada As Ionic.Zip.ZipEntry = Assert.Single(zip.Entries)
            Assert.Equal(Path.GetFileName(frm.txtPathXML.Text.Replace("\", "/")), entrada.FileName)
            Using conteudo As New MemoryStream()
                entrada.Extract(conteudo)
                Assert.Equal(File.ReadAllBytes(frm.txtPathXML.Text), conteudo.ToArray())
            End Using
        End Using
        Assert.Equal("Compactação Arquivo XML: Arquivo compactado (.zip) com sucesso!", dialogos.Messages.Last())
    End Sub

    <Fact>
    Public Sub CopiesThePathToTheClipboard()
        Abrir()
        GerarConsultas()
        ' Yes copies the zip path, No copies the XML path, and Cancel leaves the clipboard empty.
        dialogos.Answer = DialogResult.Yes
        frm.btnCopiarArquivo.PerformClick()
        Assert.Equal(frm.txtPathXML.Text.Replace(".xml", ".zip"), Clipboard.GetText())
        dialogos.Answer = DialogResult.No
        frm.btnCopiarArquivo.PerformClick()
        Assert.Equal(frm.txtPathXML.Text, Clipboard.GetText())
        dialogos.Answer = DialogResult.Cancel
        frm.btnCopiarArquivo.PerformClick()
        Assert.Equal(String.Empty, Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub OpensTheXmlFolder()
        Dim log As String = Path.Combine(pasta, "opener.log")
        File.Delete(log)
        ' OPENER_LOG tells where the folder opening is logged, so the test can check it without a
        ' real file window.
        Environment.SetEnvironmentVariable("OPENER_LOG", log)
        Abrir()
        GerarConsultas()
        frm.btnAbrirPastaXML.PerformClick()
        ' Waits up to 10 seconds for the log to appear. ReadAllText throws if it never does.
        Dim limite As Date = Date.Now.AddSeconds(10)
        While Not File.Exists(log) AndAlso Date.Now < limite
            Dialogs.Pump()
        End While
        Dim mostrado As String = File.ReadAllText(log)
        Assert.StartsWith("Pasta: " & pasta & "/XML/" & vbLf, mostrado)
        Assert.Contains(Path.GetFileName(frm.txtPathXML.Text.Replace("\", "/")), mostrado)
    End Sub

    <Fact>
    Public Sub SavesTheSubmission()
        Abrir()
        GerarConsultas()
        frm.btnSalvarEnvio.PerformClick()
        Assert.Equal("Faturamento: Dados salvos com sucesso!", dialogos.Messages.Last())
        ' The batch row gets Registro 1, the guide type, 2 accounts, the logged-in user and the
        ' XML path.
        Assert.Equal({"1|guiaConsulta|2|admin|" & frm.txtPathXML.Text}, Tiss("SELECT Registro || '|' || tipoGuia || '|' || totalContas || '|' || usuario || '|' || nomeArquivo FROM TISS WHERE lote = ?", 1))
        Assert.Equal({"1", "2"}, Tiss("SELECT registroMedico FROM medicosTISS WHERE registroTISS = ? ORDER BY 1", 1))
        Assert.Equal({"1", "2"}, Tiss("SELECT registroConvenio FROM conveniosTISS WHERE registroTISS = ? ORDER BY 1", 1))
        Assert.Equal({"1"}, Tiss("SELECT registroProcedimento FROM procedimentosTISS WHERE registroTISS = ?", 1))
        ' Items 1 and 2 are stamped with lot 1.
        Assert.Equal({"1", "2"}, Consult("SELECT registro FROM Itens_recepcao WHERE Lote_TISS = ? ORDER BY 1", 1))
        ' Valor_Envio is 150 + 120 = 270 over 2 items, which matches the per-guide values of the
        ' XML test.
        Assert.Equal({"270|2|2026-12-01|2026-12-15"}, Consult("SELECT Valor_Envio || '|' || Total_Contas || '|' || DataMin || '|' || DataMax FROM Fatura WHERE Lote_TISS = ?", 1))
        ' One procedure row: 2 items totalling 270, with CodTUSS taken from Procedimentos.AMB.
        Assert.Equal({"1|2|270|10101012"}, Consult("SELECT Procedimento || '|' || Qtde || '|' || Valor_Total || '|' || CodTUSS FROM Itens_Procedimento_Fatura WHERE Fatura = ?", 1))
        ' Split per doctor: 150 for doctor 1 and 120 for doctor 2.
        Assert.Equal({"1|1|150", "2|1|120"}, Consult("SELECT Medico || '|' || Qtde || '|' || Valor_Total FROM Itens_Medico_Fatura WHERE Fatura = ? ORDER BY 1", 1))
        Assert.Equal({"1|1|150", "2|1|120"}, Consult("SELECT Convenio || '|' || Qtde || '|' || Valor_Total FROM Itens_Convenio_Fatura WHERE Fatura = ? ORDER BY 1", 1))
        ' Saving generates the next lot, so 1 becomes 2.
        Assert.Equal("2", frm.txtNLote.Text)
        Assert.True(frm.pnlDados.Enabled)
        Assert.False(frm.btnSalvarEnvio.Enabled)
        Assert.Equal("&Fechar", frm.btnFechar.Text)
    End Sub

    <Fact>
    Public Sub TheSentFilterPicksAndStampsTheUnsentOrTheSentItems()
        ' Item 1 (guide 1001) and item 5 (guide 1004) were sent.
        Consult("UPDATE Itens_recepcao SET enviado = ? WHERE registro IN (?, ?)", "2026-12-05", 1, 5)
        Abrir()
        Dim guias As New List(Of String)
        For Each tipo As String In {"guiaConsulta", "guiaSP-SADT"}
            For Each enviadas As RadioButton In {frm.rbEnviadosNao, frm.rbEnviadosSim}
                ' Filtrar checks the "both" button again each round, so the button checked next is
                ' the one that takes effect.
                Filtrar(tipo, If(tipo = "guiaConsulta", "Consulta em consultório", "Eletrocardiograma"))
                enviadas.Checked = True
                frm.btnPesquisar.PerformClick()
                guias.Add(String.Join(",", Valores(LerXml(), "numeroGuiaPrestador")))
                ' Each round saves, so the rounds use lots 1, 2, 3 and 4 in turn, and each round
                ' stamps only its own guide's items.
                frm.btnSalvarEnvio.PerformClick()
            Next
        Next
        Assert.Equal({"1002", "1001", "1003", "1004"}, guias)
        Assert.Equal(4, dialogos.Messages.Where(Function(m) m = "Faturamento: Dados salvos com sucesso!").Count())
        ' Round 1 stamps item 2 (guide 1002) with lot 1. Round 2 stamps item 1 with lot 2. Round 3
        ' stamps items 3 and 4 (guide 1003) with lot 3. Round 4 stamps item 5 with lot 4.
        Assert.Equal({"1|2", "2|1", "3|3", "4|3", "5|4"}, Consult("SELECT registro || '|' || Lote_TISS FROM Itens_recepcao ORDER BY registro"))
    End Sub

    <Fact>
    Public Sub CancelDeletesTheFilesAndFecharCloses()
        Abrir()
        GerarConsultas()
        frm.btnCompactarArquivoXML.PerformClick()
        ' The first click is Cancelar. It deletes the XML and the zip and unlocks the form, and
        ' saving stays off.
        frm.btnFechar.PerformClick()
        Assert.Empty(Directory.GetFiles(Path.Combine(pasta, "xml")))
        Assert.True(frm.pnlDados.Enabled)
        Assert.False(frm.btnSalvarEnvio.Enabled)
        Assert.Equal("&Fechar", frm.btnFechar.Text)
        ' The second click is Fechar, which disposes the form and leaves cnn closed.
        frm.btnFechar.PerformClick()
        Assert.True(frm.IsDisposed)
        Assert.Equal(ConnectionState.Closed, cnn.State)
    End Sub

    <Fact>
    Public Sub TheFormChecksStopTheJobWithTheirMessage()
        Abrir()
        Filtrar("guiaConsulta", "Consulta em consultório")
        ' Each later step adds one more failure, and each failure is checked before all the
        ' earlier ones. So every click shows exactly one new message, and the expected list shows
        ' the check order reversed: dates, doctor, insurer, provider code, procedure, lot.
        frm.txtNLote.Text = ""
        frm.btnPesquisar.PerformClick()
        frm.clstProcedimentos.SetItemChecked(0, False)
        frm.btnPesquisar.PerformClick()
        frm.txtCodOperadora.Text = " "
        frm.btnPesquisar.PerformClick()
        For i As Integer = 0 To 1
            frm.clstConvenios.SetItemChecked(i, False)
        Next
        frm.btnPesquisar.PerformClick()
        For i As Integer = 0 To 1
            frm.clstMedicos.SetItemChecked(i, False)
        Next
        frm.btnPesquisar.PerformClick()
        frm.dtpDataInicial.Value = New Date(2026, 12, 16)
        frm.btnPesquisar.PerformClick()
        Assert.Equal({"Número do Lote: É necessário especificar o número do lote",
                      "Seleciona Procedimento: É necessário selecionar um ou mais procedimentos para gerar o arquivo!",
                      "Código Prestador na Operadora: É necessário especificar o código do prestador na operadora",
                      "Seleciona Convênio: É necessário selecionar um ou mais convênios para gerar o arquivo!",
                      "Seleciona Médico: É necessário selecionar um ou mais médicos para gerar o arquivo!",
                      "Data Inválida: A data inicial não pode ser maior que a data final!"}, dialogos.Messages)
        ' A refused request writes no file and leaves the filters unlocked.
        Assert.Empty(Directory.GetFiles(Path.Combine(pasta, "xml")))
        Assert.True(frm.pnlDados.Enabled)
    End Sub

    <Fact>
    Public Sub NoRowsGivesAMessageForBothGuideTypes()
        Abrir()
        For Each tipo As String In {"guiaConsulta", "guiaSP-SADT"}
            Filtrar(tipo, "Consulta em consultório", "Eletrocardiograma")
            ' Pago: Sim, and no sample visit is paid.
            frm.rbPagosSim.Checked = True
            frm.btnPesquisar.PerformClick()
            Assert.Equal("0", frm.txtTotalContas.Text)
            frm.btnFechar.PerformClick()
        Next
        Assert.Equal(2, dialogos.Messages.Count)
        Assert.All(dialogos.Messages, Sub(m) Assert.Equal("Sem Informações para os Critérios: Não há informações para os critérios informados para geração do arquivo XML!", m))
        Assert.Empty(Directory.GetFiles(Path.Combine(pasta, "xml")))
    End Sub

    <Fact>
    Public Sub AMissingProviderCodeStopsBothGuideTypes()
        ' Removing the code for doctor 1 with insurer 1 stops both guide types. guiaConsulta names
        ' the provider code, and guiaSP-SADT names the requesting provider code.
        Consult("DELETE FROM CodPrestadorOperadora WHERE medico = ? AND convenio = ?", 1, 1)
        Abrir()
        For Each tipo As String In {"guiaConsulta", "guiaSP-SADT"}
            Filtrar(tipo, "Consulta em consultório", "Eletrocardiograma")
            frm.btnPesquisar.PerformClick()
            frm.btnFechar.PerformClick()
        Next
        Assert.Equal({"Código do Prestador na Operadora: Não há código do prestador cadastrado!",
                      "Código do Prestador na Operadora: Não há código do prestador solicitante cadastrado!"}, dialogos.Messages)
        Assert.Empty(Directory.GetFiles(Path.Combine(pasta, "xml")))
    End Sub

    <Fact>
    Public Sub OneChosenDoctorSignsEveryGuide()
        Abrir()
        ' First round with the doctor's company name, second with the legal-entity fields nulled,
        ' which should give an empty nomeContratado.
        For Each nome As String In {"Clínica Lima S/S", ""}
            ' The second time, the doctor's legal-entity fields are empty.
            If nome = "" Then Consult("UPDATE Medicos SET pessoaJ = NULL, cnesPj = NULL, crmUf = NULL, cbos = NULL WHERE contador = ?", 2)
            For Each tipo As String In {"guiaConsulta", "guiaSP-SADT"}
                Filtrar(tipo, "Consulta em consultório", "Eletrocardiograma")
                frm.rbNomeEspecificado.Checked = True
                ' SelectedValue finds the item with Equals, and a boxed Integer never equals a
                ' boxed Long, so the literal's type must match that of the combo's values.
                frm.cbMedicoEspecifico.SelectedValue = 2L
                frm.chkPessoaJuridica.Checked = True
                frm.btnPesquisar.PerformClick()
                Dim xml As XDocument = LerXml()
                Dim executantes = xml.Descendants().Where(Function(e) e.Name.LocalName = "contratadoExecutante").ToList()
                ' guiaSP-SADT groups its 3 rows into 2 guides, so it has one executant fewer than
                ' txtTotalContas. guiaConsulta has one executant per row.
                Assert.Equal(CInt(frm.txtTotalContas.Text) - If(tipo = "guiaSP-SADT", 1, 0), executantes.Count)
                Assert.All(executantes, Sub(e) Assert.Equal(nome, Valores(New XDocument(e), "nomeContratado").Single()))
                ' Every executant's first field starts with the chosen doctor's code prefix,
                ' whoever performed the visit.
                Assert.All(executantes, Sub(e) Assert.StartsWith("20000", e.Elements().First().Value))
                frm.btnFechar.PerformClick()
            Next
        Next
    End Sub

    <Fact>
    Public Sub NamesWithAnAmpersandAreWrittenAsXmlText()
        Consult("UPDATE Medicos SET pessoaJ = ? WHERE contador = ?", "Almeida & Filhos Ltda", 1)
        Consult("UPDATE Procedimentos SET nome = ? WHERE registro = ?", "Eletrocardiograma & laudo", 2)
        Abrir()
        For Each tipo As String In {"guiaConsulta", "guiaSP-SADT"}
            Filtrar(tipo, "Consulta em consultório", "Eletrocardiograma & laudo")
            frm.chkPessoaJuridica.Checked = True
            frm.btnPesquisar.PerformClick()
            Dim xml As XDocument = LerXml()
            ' The hash still matches the file name, since the values are hashed as text and not as
            ' escaped markup.
            Assert.EndsWith("_" & HashDosValores(xml) & ".xml", frm.txtPathXML.Text)
            Assert.Contains("Almeida & Filhos Ltda", Valores(xml, "nomeContratado"))
            ' Only guiaSP-SADT writes procedure descriptions.
            If tipo = "guiaSP-SADT" Then Assert.Contains("Eletrocardiograma & laudo", Valores(xml, "descricaoProcedimento"))
            frm.btnFechar.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes the window if a test left it open. cnnTISS is closed separately because it is not
        ' held by the form itself.
        If frm IsNot Nothing AndAlso Not frm.IsDisposed Then frm.Close()
        cnnTISS.Close()
        dialogos.Dispose()
    End Sub
End Class
