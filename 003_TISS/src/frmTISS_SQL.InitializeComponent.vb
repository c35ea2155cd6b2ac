Partial Class frmTISS_SQL
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTISS_SQL))
        Me.pnlDados = New System.Windows.Forms.Panel()
        Me.txtPathXML = New System.Windows.Forms.TextBox()
        Me.lblPathXML = New System.Windows.Forms.Label()
        Me.txtTotalContas = New System.Windows.Forms.TextBox()
        Me.lblTotalContas = New System.Windows.Forms.Label()
        Me.chkPessoaJuridica = New System.Windows.Forms.CheckBox()
        Me.gpbNLote = New System.Windows.Forms.GroupBox()
        Me.txtNLote = New System.Windows.Forms.TextBox()
        Me.gpbPagos = New System.Windows.Forms.GroupBox()
        Me.rbPagosAmbos = New System.Windows.Forms.RadioButton()
        Me.rbPagosNao = New System.Windows.Forms.RadioButton()
        Me.rbPagosSim = New System.Windows.Forms.RadioButton()
        Me.gpbEnviados = New System.Windows.Forms.GroupBox()
        Me.rbEnviadosAmbos = New System.Windows.Forms.RadioButton()
        Me.rbEnviadosNao = New System.Windows.Forms.RadioButton()
        Me.rbEnviadosSim = New System.Windows.Forms.RadioButton()
        Me.gpbGuias = New System.Windows.Forms.GroupBox()
        Me.rbGuiasAmbos = New System.Windows.Forms.RadioButton()
        Me.rbGuiasNao = New System.Windows.Forms.RadioButton()
        Me.rbGuiasSim = New System.Windows.Forms.RadioButton()
        Me.gpbProcedimentos = New System.Windows.Forms.GroupBox()
        Me.clstProcedimentos = New System.Windows.Forms.CheckedListBox()
        Me.gpbCodigoOperadora = New System.Windows.Forms.GroupBox()
        Me.txtCodOperadora = New System.Windows.Forms.TextBox()
        Me.cbCodigoPrestadorOperadora = New System.Windows.Forms.ComboBox()
        Me.gpbTipoGuia = New System.Windows.Forms.GroupBox()
        Me.cbTipoGuia = New System.Windows.Forms.ComboBox()
        Me.gpbConvenios = New System.Windows.Forms.GroupBox()
        Me.clstConvenios = New System.Windows.Forms.CheckedListBox()
        Me.gpbMedicos = New System.Windows.Forms.GroupBox()
        Me.clstMedicos = New System.Windows.Forms.CheckedListBox()
        Me.gpbGerarNome = New System.Windows.Forms.GroupBox()
        Me.cbMedicoEspecifico = New System.Windows.Forms.ComboBox()
        Me.rbNomeEspecificado = New System.Windows.Forms.RadioButton()
        Me.rbNomeCadaMedico = New System.Windows.Forms.RadioButton()
        Me.gpbPeriodo = New System.Windows.Forms.GroupBox()
        Me.txtHASH = New System.Windows.Forms.TextBox()
        Me.dtpDataFinal = New System.Windows.Forms.DateTimePicker()
        Me.dtpDataInicial = New System.Windows.Forms.DateTimePicker()
        Me.rbDataLiberacao = New System.Windows.Forms.RadioButton()
        Me.txtXML = New System.Windows.Forms.TextBox()
        Me.rbDataAtendimento = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnSalvarEnvio = New System.Windows.Forms.Button()
        Me.btnCopiarArquivo = New System.Windows.Forms.Button()
        Me.btnCompactarArquivoXML = New System.Windows.Forms.Button()
        Me.btnGerarNLote = New System.Windows.Forms.Button()
        Me.btnFechar = New System.Windows.Forms.Button()
        Me.btnAbrirPastaXML = New System.Windows.Forms.Button()
        Me.btnPesquisar = New System.Windows.Forms.Button()
        Me.pnlDados.SuspendLayout()
        Me.gpbNLote.SuspendLayout()
        Me.gpbPagos.SuspendLayout()
        Me.gpbEnviados.SuspendLayout()
        Me.gpbGuias.SuspendLayout()
        Me.gpbProcedimentos.SuspendLayout()
        Me.gpbCodigoOperadora.SuspendLayout()
        Me.gpbTipoGuia.SuspendLayout()
        Me.gpbConvenios.SuspendLayout()
        Me.gpbMedicos.SuspendLayout()
        Me.gpbGerarNome.SuspendLayout()
        Me.gpbPeriodo.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDados
        '
        Me.pnlDados.Controls.Add(Me.txtPathXML)
        Me.pnlDados.Controls.Add(Me.lblPathXML)
        Me.pnlDados.Controls.Add(Me.txtTotalContas)
        Me.pnlDados.Controls.Add(Me.lblTotalContas)
        Me.pnlDados.Controls.Add(Me.chkPessoaJuridica)
        Me.pnlDados.Controls.Add(Me.gpbNLote)
        Me.pnlDados.Controls.Add(Me.gpbPagos)
        Me.pnlDados.Controls.Add(Me.gpbEnviados)
        Me.pnlDados.Controls.Add(Me.gpbGuias)
        Me.pnlDados.Controls.Add(Me.gpbProcedimentos)
        Me.pnlDados.Controls.Add(Me.gpbCodigoOperadora)
        Me.pnlDados.Controls.Add(Me.gpbTipoGuia)
        Me.pnlDados.Controls.Add(Me.gpbConvenios)
        Me.pnlDados.Controls.Add(Me.gpbMedicos)
        Me.pnlDados.Controls.Add(Me.gpbGerarNome)
        Me.pnlDados.Controls.Add(Me.gpbPeriodo)
        Me.pnlDados.Location = New System.Drawing.Point(12, 12)
        Me.pnlDados.Name = "pnlDados"
        Me.pnlDados.Size = New System.Drawing.Size(975, 486)
        Me.pnlDados.TabIndex = 0
        '
        'txtPathXML
        '
        Me.txtPathXML.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPathXML.ForeColor = System.Drawing.Color.Maroon
        Me.txtPathXML.Location = New System.Drawing.Point(151, 449)
        Me.txtPathXML.MaxLength = 10
        Me.txtPathXML.Name = "txtPathXML"
        Me.txtPathXML.ReadOnly = True
        Me.txtPathXML.Size = New System.Drawing.Size(816, 22)
        Me.txtPathXML.TabIndex = 18
        Me.txtPathXML.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPathXML
        '
        Me.lblPathXML.AutoSize = True
        Me.lblPathXML.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPathXML.ForeColor = System.Drawing.Color.Navy
        Me.lblPathXML.Location = New System.Drawing.Point(6, 451)
        Me.lblPathXML.Name = "lblPathXML"
        Me.lblPathXML.Size = New System.Drawing.Size(139, 17)
        Me.lblPathXML.TabIndex = 17
        Me.lblPathXML.Text = "Caminho Arquivo XML"
        '
        'txtTotalContas
        '
        Me.txtTotalContas.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotalContas.Location = New System.Drawing.Point(854, 414)
        Me.txtTotalContas.MaxLength = 10
        Me.txtTotalContas.Name = "txtTotalContas"
        Me.txtTotalContas.ReadOnly = True
        Me.txtTotalContas.Size = New System.Drawing.Size(107, 22)
        Me.txtTotalContas.TabIndex = 13
        Me.txtTotalContas.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTotalContas
        '
        Me.lblTotalContas.AutoSize = True
        Me.lblTotalContas.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalContas.ForeColor = System.Drawing.Color.Navy
        Me.lblTotalContas.Location = New System.Drawing.Point(851, 394)
        Me.lblTotalContas.Name = "lblTotalContas"
        Me.lblTotalContas.Size = New System.Drawing.Size(81, 17)
        Me.lblTotalContas.TabIndex = 16
        Me.lblTotalContas.Text = "Total Contas"
        '
        'chkPessoaJuridica
        '
        Me.chkPessoaJuridica.AutoSize = True
        Me.chkPessoaJuridica.ForeColor = System.Drawing.Color.Navy
        Me.chkPessoaJuridica.Location = New System.Drawing.Point(854, 373)
        Me.chkPessoaJuridica.Name = "chkPessoaJuridica"
        Me.chkPessoaJuridica.Size = New System.Drawing.Size(109, 18)
        Me.chkPessoaJuridica.TabIndex = 12
        Me.chkPessoaJuridica.Text = "Pessoa Jurídica"
        Me.chkPessoaJuridica.UseVisualStyleBackColor = True
        '
        'gpbNLote
        '
        Me.gpbNLote.Controls.Add(Me.txtNLote)
        Me.gpbNLote.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbNLote.ForeColor = System.Drawing.Color.Navy
        Me.gpbNLote.Location = New System.Drawing.Point(854, 311)
        Me.gpbNLote.Name = "gpbNLote"
        Me.gpbNLote.Size = New System.Drawing.Size(113, 56)
        Me.gpbNLote.TabIndex = 11
        Me.gpbNLote.TabStop = False
        Me.gpbNLote.Text = "Nº Lote"
        '
        'txtNLote
        '
        Me.txtNLote.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNLote.Location = New System.Drawing.Point(6, 28)
        Me.txtNLote.MaxLength = 10
        Me.txtNLote.Name = "txtNLote"
        Me.txtNLote.Size = New System.Drawing.Size(101, 22)
        Me.txtNLote.TabIndex = 0
        Me.txtNLote.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'gpbPagos
        '
        Me.gpbPagos.Controls.Add(Me.rbPagosAmbos)
        Me.gpbPagos.Controls.Add(Me.rbPagosNao)
        Me.gpbPagos.Controls.Add(Me.rbPagosSim)
        Me.gpbPagos.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbPagos.ForeColor = System.Drawing.Color.Navy
        Me.gpbPagos.Location = New System.Drawing.Point(648, 309)
        Me.gpbPagos.Name = "gpbPagos"
        Me.gpbPagos.Size = New System.Drawing.Size(97, 134)
        Me.gpbPagos.TabIndex = 9
        Me.gpbPagos.TabStop = False
        Me.gpbPagos.Text = "Pagos"
        '
        'rbPagosAmbos
        '
        Me.rbPagosAmbos.AutoSize = True
        Me.rbPagosAmbos.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPagosAmbos.Location = New System.Drawing.Point(31, 82)
        Me.rbPagosAmbos.Name = "rbPagosAmbos"
        Me.rbPagosAmbos.Size = New System.Drawing.Size(62, 18)
        Me.rbPagosAmbos.TabIndex = 2
        Me.rbPagosAmbos.Text = "Ambos"
        Me.rbPagosAmbos.UseVisualStyleBackColor = True
        '
        'rbPagosNao
        '
        Me.rbPagosNao.AutoSize = True
        Me.rbPagosNao.Checked = True
        Me.rbPagosNao.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPagosNao.Location = New System.Drawing.Point(31, 58)
        Me.rbPagosNao.Name = "rbPagosNao"
        Me.rbPagosNao.Size = New System.Drawing.Size(47, 18)
        Me.rbPagosNao.TabIndex = 1
        Me.rbPagosNao.TabStop = True
        Me.rbPagosNao.Text = "Não"
        Me.rbPagosNao.UseVisualStyleBackColor = True
        '
        'rbPagosSim
        '
        Me.rbPagosSim.AutoSize = True
        Me.rbPagosSim.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPagosSim.Location = New System.Drawing.Point(31, 34)
        Me.rbPagosSim.Name = "rbPagosSim"
        Me.rbPagosSim.Size = New System.Drawing.Size(45, 18)
        Me.rbPagosSim.TabIndex = 0
        Me.rbPagosSim.Text = "Sim"
        Me.rbPagosSim.UseVisualStyleBackColor = True
        '
        'gpbEnviados
        '
        Me.gpbEnviados.Controls.Add(Me.rbEnviadosAmbos)
        Me.gpbEnviados.Controls.Add(Me.rbEnviadosNao)
        Me.gpbEnviados.Controls.Add(Me.rbEnviadosSim)
        Me.gpbEnviados.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbEnviados.ForeColor = System.Drawing.Color.Navy
        Me.gpbEnviados.Location = New System.Drawing.Point(751, 309)
        Me.gpbEnviados.Name = "gpbEnviados"
        Me.gpbEnviados.Size = New System.Drawing.Size(97, 134)
        Me.gpbEnviados.TabIndex = 10
        Me.gpbEnviados.TabStop = False
        Me.gpbEnviados.Text = "Enviadas"
        '
        'rbEnviadosAmbos
        '
        Me.rbEnviadosAmbos.AutoSize = True
        Me.rbEnviadosAmbos.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbEnviadosAmbos.Location = New System.Drawing.Point(31, 82)
        Me.rbEnviadosAmbos.Name = "rbEnviadosAmbos"
        Me.rbEnviadosAmbos.Size = New System.Drawing.Size(62, 18)
        Me.rbEnviadosAmbos.TabIndex = 2
        Me.rbEnviadosAmbos.Text = "Ambos"
        Me.rbEnviadosAmbos.UseVisualStyleBackColor = True
        '
        'rbEnviadosNao
        '
        Me.rbEnviadosNao.AutoSize = True
        Me.rbEnviadosNao.Checked = True
        Me.rbEnviadosNao.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbEnviadosNao.Location = New System.Drawing.Point(31, 58)
        Me.rbEnviadosNao.Name = "rbEnviadosNao"
        Me.rbEnviadosNao.Size = New System.Drawing.Size(47, 18)
        Me.rbEnviadosNao.TabIndex = 1
        Me.rbEnviadosNao.TabStop = True
        Me.rbEnviadosNao.Text = "Não"
        Me.rbEnviadosNao.UseVisualStyleBackColor = True
        '
        'rbEnviadosSim
        '
        Me.rbEnviadosSim.AutoSize = True
        Me.rbEnviadosSim.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbEnviadosSim.Location = New System.Drawing.Point(31, 34)
        Me.rbEnviadosSim.Name = "rbEnviadosSim"
        Me.rbEnviadosSim.Size = New System.Drawing.Size(45, 18)
        Me.rbEnviadosSim.TabIndex = 0
        Me.rbEnviadosSim.Text = "Sim"
        Me.rbEnviadosSim.UseVisualStyleBackColor = True
        '
        'gpbGuias
        '
        Me.gpbGuias.Controls.Add(Me.rbGuiasAmbos)
        Me.gpbGuias.Controls.Add(Me.rbGuiasNao)
        Me.gpbGuias.Controls.Add(Me.rbGuiasSim)
        Me.gpbGuias.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbGuias.ForeColor = System.Drawing.Color.Navy
        Me.gpbGuias.Location = New System.Drawing.Point(545, 309)
        Me.gpbGuias.Name = "gpbGuias"
        Me.gpbGuias.Size = New System.Drawing.Size(97, 134)
        Me.gpbGuias.TabIndex = 8
        Me.gpbGuias.TabStop = False
        Me.gpbGuias.Text = "Guias"
        '
        'rbGuiasAmbos
        '
        Me.rbGuiasAmbos.AutoSize = True
        Me.rbGuiasAmbos.Checked = True
        Me.rbGuiasAmbos.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbGuiasAmbos.Location = New System.Drawing.Point(25, 80)
        Me.rbGuiasAmbos.Name = "rbGuiasAmbos"
        Me.rbGuiasAmbos.Size = New System.Drawing.Size(62, 18)
        Me.rbGuiasAmbos.TabIndex = 2
        Me.rbGuiasAmbos.TabStop = True
        Me.rbGuiasAmbos.Text = "Ambos"
        Me.rbGuiasAmbos.UseVisualStyleBackColor = True
        '
        'rbGuiasNao
        '
        Me.rbGuiasNao.AutoSize = True
        Me.rbGuiasNao.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbGuiasNao.Location = New System.Drawing.Point(25, 56)
        Me.rbGuiasNao.Name = "rbGuiasNao"
        Me.rbGuiasNao.Size = New System.Drawing.Size(47, 18)
        Me.rbGuiasNao.TabIndex = 1
        Me.rbGuiasNao.Text = "Não"
        Me.rbGuiasNao.UseVisualStyleBackColor = True
        '
        'rbGuiasSim
        '
        Me.rbGuiasSim.AutoSize = True
        Me.rbGuiasSim.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbGuiasSim.Location = New System.Drawing.Point(25, 32)
        Me.rbGuiasSim.Name = "rbGuiasSim"
        Me.rbGuiasSim.Size = New System.Drawing.Size(45, 18)
        Me.rbGuiasSim.TabIndex = 0
        Me.rbGuiasSim.Text = "Sim"
        Me.rbGuiasSim.UseVisualStyleBackColor = True
        '
        'gpbProcedimentos
        '
        Me.gpbProcedimentos.Controls.Add(Me.clstProcedimentos)
        Me.gpbProcedimentos.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbProcedimentos.ForeColor = System.Drawing.Color.Navy
        Me.gpbProcedimentos.Location = New System.Drawing.Point(545, 163)
        Me.gpbProcedimentos.Name = "gpbProcedimentos"
        Me.gpbProcedimentos.Size = New System.Drawing.Size(422, 134)
        Me.gpbProcedimentos.TabIndex = 7
        Me.gpbProcedimentos.TabStop = False
        Me.gpbProcedimentos.Text = "Selecione um ou mais procedimentos*"
        '
        'clstProcedimentos
        '
        Me.clstProcedimentos.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clstProcedimentos.FormattingEnabled = True
        Me.clstProcedimentos.Location = New System.Drawing.Point(6, 23)
        Me.clstProcedimentos.Name = "clstProcedimentos"
        Me.clstProcedimentos.Size = New System.Drawing.Size(410, 106)
        Me.clstProcedimentos.TabIndex = 0
        '
        'gpbCodigoOperadora
        '
        Me.gpbCodigoOperadora.Controls.Add(Me.txtCodOperadora)
        Me.gpbCodigoOperadora.Controls.Add(Me.cbCodigoPrestadorOperadora)
        Me.gpbCodigoOperadora.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbCodigoOperadora.ForeColor = System.Drawing.Color.Navy
        Me.gpbCodigoOperadora.Location = New System.Drawing.Point(545, 83)
        Me.gpbCodigoOperadora.Name = "gpbCodigoOperadora"
        Me.gpbCodigoOperadora.Size = New System.Drawing.Size(422, 74)
        Me.gpbCodigoOperadora.TabIndex = 6
        Me.gpbCodigoOperadora.TabStop = False
        Me.gpbCodigoOperadora.Text = "Código na Operadora*"
        '
        'txtCodOperadora
        '
        Me.txtCodOperadora.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodOperadora.Location = New System.Drawing.Point(6, 28)
        Me.txtCodOperadora.MaxLength = 14
        Me.txtCodOperadora.Name = "txtCodOperadora"
        Me.txtCodOperadora.Size = New System.Drawing.Size(178, 22)
        Me.txtCodOperadora.TabIndex = 0
        '
        'cbCodigoPrestadorOperadora
        '
        Me.cbCodigoPrestadorOperadora.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCodigoPrestadorOperadora.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCodigoPrestadorOperadora.FormattingEnabled = True
        Me.cbCodigoPrestadorOperadora.Location = New System.Drawing.Point(190, 28)
        Me.cbCodigoPrestadorOperadora.Name = "cbCodigoPrestadorOperadora"
        Me.cbCodigoPrestadorOperadora.Size = New System.Drawing.Size(226, 22)
        Me.cbCodigoPrestadorOperadora.TabIndex = 1
        '
        'gpbTipoGuia
        '
        Me.gpbTipoGuia.Controls.Add(Me.cbTipoGuia)
        Me.gpbTipoGuia.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbTipoGuia.ForeColor = System.Drawing.Color.Navy
        Me.gpbTipoGuia.Location = New System.Drawing.Point(545, 3)
        Me.gpbTipoGuia.Name = "gpbTipoGuia"
        Me.gpbTipoGuia.Size = New System.Drawing.Size(422, 74)
        Me.gpbTipoGuia.TabIndex = 5
        Me.gpbTipoGuia.TabStop = False
        Me.gpbTipoGuia.Text = "Selecione o tipo de Guia*"
        '
        'cbTipoGuia
        '
        Me.cbTipoGuia.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipoGuia.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbTipoGuia.FormattingEnabled = True
        Me.cbTipoGuia.Location = New System.Drawing.Point(6, 28)
        Me.cbTipoGuia.Name = "cbTipoGuia"
        Me.cbTipoGuia.Size = New System.Drawing.Size(410, 22)
        Me.cbTipoGuia.TabIndex = 0
        '
        'gpbConvenios
        '
        Me.gpbConvenios.Controls.Add(Me.clstConvenios)
        Me.gpbConvenios.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbConvenios.ForeColor = System.Drawing.Color.Navy
        Me.gpbConvenios.Location = New System.Drawing.Point(3, 303)
        Me.gpbConvenios.Name = "gpbConvenios"
        Me.gpbConvenios.Size = New System.Drawing.Size(536, 140)
        Me.gpbConvenios.TabIndex = 3
        Me.gpbConvenios.TabStop = False
        Me.gpbConvenios.Text = "Selecione um ou mais convênios*"
        '
        'clstConvenios
        '
        Me.clstConvenios.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clstConvenios.FormattingEnabled = True
        Me.clstConvenios.Location = New System.Drawing.Point(6, 23)
        Me.clstConvenios.Name = "clstConvenios"
        Me.clstConvenios.Size = New System.Drawing.Size(521, 106)
        Me.clstConvenios.TabIndex = 0
        '
        'gpbMedicos
        '
        Me.gpbMedicos.Controls.Add(Me.clstMedicos)
        Me.gpbMedicos.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbMedicos.ForeColor = System.Drawing.Color.Navy
        Me.gpbMedicos.Location = New System.Drawing.Point(3, 163)
        Me.gpbMedicos.Name = "gpbMedicos"
        Me.gpbMedicos.Size = New System.Drawing.Size(536, 134)
        Me.gpbMedicos.TabIndex = 2
        Me.gpbMedicos.TabStop = False
        Me.gpbMedicos.Text = "Selecione um ou mais médicos para gerar o arquivo XML*"
        '
        'clstMedicos
        '
        Me.clstMedicos.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clstMedicos.FormattingEnabled = True
        Me.clstMedicos.Location = New System.Drawing.Point(6, 23)
        Me.clstMedicos.Name = "clstMedicos"
        Me.clstMedicos.Size = New System.Drawing.Size(521, 89)
        Me.clstMedicos.TabIndex = 0
        '
        'gpbGerarNome
        '
        Me.gpbGerarNome.Controls.Add(Me.cbMedicoEspecifico)
        Me.gpbGerarNome.Controls.Add(Me.rbNomeEspecificado)
        Me.gpbGerarNome.Controls.Add(Me.rbNomeCadaMedico)
        Me.gpbGerarNome.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbGerarNome.ForeColor = System.Drawing.Color.Navy
        Me.gpbGerarNome.Location = New System.Drawing.Point(3, 83)
        Me.gpbGerarNome.Name = "gpbGerarNome"
        Me.gpbGerarNome.Size = New System.Drawing.Size(536, 74)
        Me.gpbGerarNome.TabIndex = 1
        Me.gpbGerarNome.TabStop = False
        Me.gpbGerarNome.Text = "Gerar em Nome de Cada Médico ou um Especifico"
        '
        'cbMedicoEspecifico
        '
        Me.cbMedicoEspecifico.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMedicoEspecifico.Enabled = False
        Me.cbMedicoEspecifico.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbMedicoEspecifico.FormattingEnabled = True
        Me.cbMedicoEspecifico.Location = New System.Drawing.Point(263, 45)
        Me.cbMedicoEspecifico.Name = "cbMedicoEspecifico"
        Me.cbMedicoEspecifico.Size = New System.Drawing.Size(264, 22)
        Me.cbMedicoEspecifico.TabIndex = 2
        '
        'rbNomeEspecificado
        '
        Me.rbNomeEspecificado.AutoSize = True
        Me.rbNomeEspecificado.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbNomeEspecificado.Location = New System.Drawing.Point(31, 47)
        Me.rbNomeEspecificado.Name = "rbNomeEspecificado"
        Me.rbNomeEspecificado.Size = New System.Drawing.Size(226, 18)
        Me.rbNomeEspecificado.TabIndex = 1
        Me.rbNomeEspecificado.Text = "Em nome do médico especificado: -->"
        Me.rbNomeEspecificado.UseVisualStyleBackColor = True
        '
        'rbNomeCadaMedico
        '
        Me.rbNomeCadaMedico.AutoSize = True
        Me.rbNomeCadaMedico.Checked = True
        Me.rbNomeCadaMedico.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbNomeCadaMedico.Location = New System.Drawing.Point(31, 23)
        Me.rbNomeCadaMedico.Name = "rbNomeCadaMedico"
        Me.rbNomeCadaMedico.Size = New System.Drawing.Size(164, 18)
        Me.rbNomeCadaMedico.TabIndex = 0
        Me.rbNomeCadaMedico.TabStop = True
        Me.rbNomeCadaMedico.Text = "Em nome de cada médico"
        Me.rbNomeCadaMedico.UseVisualStyleBackColor = True
        '
        'gpbPeriodo
        '
        Me.gpbPeriodo.Controls.Add(Me.txtHASH)
        Me.gpbPeriodo.Controls.Add(Me.dtpDataFinal)
        Me.gpbPeriodo.Controls.Add(Me.dtpDataInicial)
        Me.gpbPeriodo.Controls.Add(Me.rbDataLiberacao)
        Me.gpbPeriodo.Controls.Add(Me.txtXML)
        Me.gpbPeriodo.Controls.Add(Me.rbDataAtendimento)
        Me.gpbPeriodo.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbPeriodo.ForeColor = System.Drawing.Color.Navy
        Me.gpbPeriodo.Location = New System.Drawing.Point(3, 3)
        Me.gpbPeriodo.Name = "gpbPeriodo"
        Me.gpbPeriodo.Size = New System.Drawing.Size(536, 74)
        Me.gpbPeriodo.TabIndex = 0
        Me.gpbPeriodo.TabStop = False
        Me.gpbPeriodo.Text = "Período"
        '
        'txtHASH
        '
        Me.txtHASH.Location = New System.Drawing.Point(-3, 38)
        Me.txtHASH.Multiline = True
        Me.txtHASH.Name = "txtHASH"
        Me.txtHASH.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtHASH.Size = New System.Drawing.Size(37, 59)
        Me.txtHASH.TabIndex = 14
        Me.txtHASH.Visible = False
        '
        'dtpDataFinal
        '
        Me.dtpDataFinal.CalendarFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpDataFinal.CustomFormat = ""
        Me.dtpDataFinal.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDataFinal.Location = New System.Drawing.Point(335, 23)
        Me.dtpDataFinal.Name = "dtpDataFinal"
        Me.dtpDataFinal.Size = New System.Drawing.Size(113, 24)
        Me.dtpDataFinal.TabIndex = 3
        Me.dtpDataFinal.Value = New Date(2015, 11, 11, 0, 0, 0, 0)
        '
        'dtpDataInicial
        '
        Me.dtpDataInicial.CalendarFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpDataInicial.CustomFormat = ""
        Me.dtpDataInicial.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDataInicial.Location = New System.Drawing.Point(186, 23)
        Me.dtpDataInicial.Name = "dtpDataInicial"
        Me.dtpDataInicial.Size = New System.Drawing.Size(113, 24)
        Me.dtpDataInicial.TabIndex = 2
        Me.dtpDataInicial.Value = New Date(2015, 11, 11, 0, 0, 0, 0)
        '
        'rbDataLiberacao
        '
        Me.rbDataLiberacao.AutoSize = True
        Me.rbDataLiberacao.Checked = True
        Me.rbDataLiberacao.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDataLiberacao.Location = New System.Drawing.Point(31, 47)
        Me.rbDataLiberacao.Name = "rbDataLiberacao"
        Me.rbDataLiberacao.Size = New System.Drawing.Size(107, 18)
        Me.rbDataLiberacao.TabIndex = 1
        Me.rbDataLiberacao.TabStop = True
        Me.rbDataLiberacao.Text = "Data Liberação"
        Me.rbDataLiberacao.UseVisualStyleBackColor = True
        '
        'txtXML
        '
        Me.txtXML.Location = New System.Drawing.Point(-3, -3)
        Me.txtXML.Multiline = True
        Me.txtXML.Name = "txtXML"
        Me.txtXML.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtXML.Size = New System.Drawing.Size(37, 46)
        Me.txtXML.TabIndex = 15
        Me.txtXML.Visible = False
        '
        'rbDataAtendimento
        '
        Me.rbDataAtendimento.AutoSize = True
        Me.rbDataAtendimento.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDataAtendimento.Location = New System.Drawing.Point(31, 23)
        Me.rbDataAtendimento.Name = "rbDataAtendimento"
        Me.rbDataAtendimento.Size = New System.Drawing.Size(125, 18)
        Me.rbDataAtendimento.TabIndex = 0
        Me.rbDataAtendimento.Text = "Data Atendimento"
        Me.rbDataAtendimento.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnSalvarEnvio)
        Me.Panel2.Controls.Add(Me.btnCopiarArquivo)
        Me.Panel2.Controls.Add(Me.btnCompactarArquivoXML)
        Me.Panel2.Controls.Add(Me.btnGerarNLote)
        Me.Panel2.Controls.Add(Me.btnFechar)
        Me.Panel2.Controls.Add(Me.btnAbrirPastaXML)
        Me.Panel2.Controls.Add(Me.btnPesquisar)
        Me.Panel2.Location = New System.Drawing.Point(12, 504)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(975, 57)
        Me.Panel2.TabIndex = 14
        '
        'btnSalvarEnvio
        '
        Me.btnSalvarEnvio.Enabled = False
        Me.btnSalvarEnvio.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSalvarEnvio.ForeColor = System.Drawing.Color.Navy
        Me.btnSalvarEnvio.Image = CType(resources.GetObject("btnSalvarEnvio.Image"), System.Drawing.Image)
        Me.btnSalvarEnvio.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSalvarEnvio.Location = New System.Drawing.Point(699, 4)
        Me.btnSalvarEnvio.Name = "btnSalvarEnvio"
        Me.btnSalvarEnvio.Size = New System.Drawing.Size(126, 49)
        Me.btnSalvarEnvio.TabIndex = 21
        Me.btnSalvarEnvio.Text = "&Salvar Envio"
        Me.btnSalvarEnvio.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSalvarEnvio.UseVisualStyleBackColor = True
        '
        'btnCopiarArquivo
        '
        Me.btnCopiarArquivo.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopiarArquivo.ForeColor = System.Drawing.Color.Navy
        Me.btnCopiarArquivo.Image = CType(resources.GetObject("btnCopiarArquivo.Image"), System.Drawing.Image)
        Me.btnCopiarArquivo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCopiarArquivo.Location = New System.Drawing.Point(423, 4)
        Me.btnCopiarArquivo.Name = "btnCopiarArquivo"
        Me.btnCopiarArquivo.Size = New System.Drawing.Size(126, 49)
        Me.btnCopiarArquivo.TabIndex = 20
        Me.btnCopiarArquivo.Text = "&Copiar Arquivo"
        Me.btnCopiarArquivo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCopiarArquivo.UseVisualStyleBackColor = True
        '
        'btnCompactarArquivoXML
        '
        Me.btnCompactarArquivoXML.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCompactarArquivoXML.ForeColor = System.Drawing.Color.Navy
        Me.btnCompactarArquivoXML.Image = CType(resources.GetObject("btnCompactarArquivoXML.Image"), System.Drawing.Image)
        Me.btnCompactarArquivoXML.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCompactarArquivoXML.Location = New System.Drawing.Point(285, 4)
        Me.btnCompactarArquivoXML.Name = "btnCompactarArquivoXML"
        Me.btnCompactarArquivoXML.Size = New System.Drawing.Size(126, 49)
        Me.btnCompactarArquivoXML.TabIndex = 19
        Me.btnCompactarArquivoXML.Text = "C&ompactar Arquivo XML"
        Me.btnCompactarArquivoXML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCompactarArquivoXML.UseVisualStyleBackColor = True
        '
        'btnGerarNLote
        '
        Me.btnGerarNLote.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGerarNLote.ForeColor = System.Drawing.Color.Navy
        Me.btnGerarNLote.Image = CType(resources.GetObject("btnGerarNLote.Image"), System.Drawing.Image)
        Me.btnGerarNLote.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGerarNLote.Location = New System.Drawing.Point(9, 4)
        Me.btnGerarNLote.Name = "btnGerarNLote"
        Me.btnGerarNLote.Size = New System.Drawing.Size(126, 49)
        Me.btnGerarNLote.TabIndex = 18
        Me.btnGerarNLote.Text = "&Gerar Nº Lote"
        Me.btnGerarNLote.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGerarNLote.UseVisualStyleBackColor = True
        '
        'btnFechar
        '
        Me.btnFechar.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFechar.ForeColor = System.Drawing.Color.Navy
        Me.btnFechar.Image = CType(resources.GetObject("btnFechar.Image"), System.Drawing.Image)
        Me.btnFechar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFechar.Location = New System.Drawing.Point(837, 4)
        Me.btnFechar.Name = "btnFechar"
        Me.btnFechar.Size = New System.Drawing.Size(126, 49)
        Me.btnFechar.TabIndex = 17
        Me.btnFechar.Text = "&Fechar"
        Me.btnFechar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFechar.UseVisualStyleBackColor = True
        '
        'btnAbrirPastaXML
        '
        Me.btnAbrirPastaXML.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAbrirPastaXML.ForeColor = System.Drawing.Color.Navy
        Me.btnAbrirPastaXML.Image = CType(resources.GetObject("btnAbrirPastaXML.Image"), System.Drawing.Image)
        Me.btnAbrirPastaXML.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAbrirPastaXML.Location = New System.Drawing.Point(561, 4)
        Me.btnAbrirPastaXML.Name = "btnAbrirPastaXML"
        Me.btnAbrirPastaXML.Size = New System.Drawing.Size(126, 49)
        Me.btnAbrirPastaXML.TabIndex = 16
        Me.btnAbrirPastaXML.Text = "&Abrir Pasta XML"
        Me.btnAbrirPastaXML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAbrirPastaXML.UseVisualStyleBackColor = True
        '
        'btnPesquisar
        '
        Me.btnPesquisar.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPesquisar.ForeColor = System.Drawing.Color.Navy
        Me.btnPesquisar.Image = CType(resources.GetObject("btnPesquisar.Image"), System.Drawing.Image)
        Me.btnPesquisar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPesquisar.Location = New System.Drawing.Point(147, 3)
        Me.btnPesquisar.Name = "btnPesquisar"
        Me.btnPesquisar.Size = New System.Drawing.Size(126, 49)
        Me.btnPesquisar.TabIndex = 15
        Me.btnPesquisar.Text = "&Pesquisar"
        Me.btnPesquisar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPesquisar.UseVisualStyleBackColor = True
        '
        'frmTISS_SQL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnFechar
        Me.ClientSize = New System.Drawing.Size(995, 573)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnlDados)
        Me.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTISS_SQL"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TISS"
        Me.pnlDados.ResumeLayout(False)
        Me.pnlDados.PerformLayout()
        Me.gpbNLote.ResumeLayout(False)
        Me.gpbNLote.PerformLayout()
        Me.gpbPagos.ResumeLayout(False)
        Me.gpbPagos.PerformLayout()
        Me.gpbEnviados.ResumeLayout(False)
        Me.gpbEnviados.PerformLayout()
        Me.gpbGuias.ResumeLayout(False)
        Me.gpbGuias.PerformLayout()
        Me.gpbProcedimentos.ResumeLayout(False)
        Me.gpbCodigoOperadora.ResumeLayout(False)
        Me.gpbCodigoOperadora.PerformLayout()
        Me.gpbTipoGuia.ResumeLayout(False)
        Me.gpbConvenios.ResumeLayout(False)
        Me.gpbMedicos.ResumeLayout(False)
        Me.gpbGerarNome.ResumeLayout(False)
        Me.gpbGerarNome.PerformLayout()
        Me.gpbPeriodo.ResumeLayout(False)
        Me.gpbPeriodo.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
