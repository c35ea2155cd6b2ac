<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoginInicial
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents pctBoxLogin As System.Windows.Forms.PictureBox
    Friend WithEvents txtSenha As System.Windows.Forms.TextBox
    Friend WithEvents lblSenha As System.Windows.Forms.Label
    Friend WithEvents txtUsuario As System.Windows.Forms.TextBox
    Friend WithEvents lblUsuario As System.Windows.Forms.Label
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents btnEntrar As System.Windows.Forms.Button
    Friend WithEvents btnFechar As System.Windows.Forms.Button
    Friend WithEvents lblVersao As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLoginInicial))
        Me.pnlLogin = New System.Windows.Forms.Panel()
        Me.lblVersao = New System.Windows.Forms.Label()
        Me.btnFechar = New System.Windows.Forms.Button()
        Me.btnEntrar = New System.Windows.Forms.Button()
        Me.txtSenha = New System.Windows.Forms.TextBox()
        Me.lblSenha = New System.Windows.Forms.Label()
        Me.txtUsuario = New System.Windows.Forms.TextBox()
        Me.lblUsuario = New System.Windows.Forms.Label()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.pctBoxLogin = New System.Windows.Forms.PictureBox()
        Me.pnlLogin.SuspendLayout()
        CType(Me.pctBoxLogin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlLogin
        '
        Me.pnlLogin.Controls.Add(Me.lblVersao)
        Me.pnlLogin.Controls.Add(Me.btnFechar)
        Me.pnlLogin.Controls.Add(Me.btnEntrar)
        Me.pnlLogin.Controls.Add(Me.txtSenha)
        Me.pnlLogin.Controls.Add(Me.lblSenha)
        Me.pnlLogin.Controls.Add(Me.txtUsuario)
        Me.pnlLogin.Controls.Add(Me.lblUsuario)
        Me.pnlLogin.Controls.Add(Me.lblTitulo)
        Me.pnlLogin.Controls.Add(Me.pctBoxLogin)
        Me.pnlLogin.Location = New System.Drawing.Point(12, 12)
        Me.pnlLogin.Name = "pnlLogin"
        Me.pnlLogin.Size = New System.Drawing.Size(325, 269)
        Me.pnlLogin.TabIndex = 0
        '
        'lblVersao
        '
        Me.lblVersao.Font = New System.Drawing.Font("Calibri", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersao.ForeColor = System.Drawing.Color.Maroon
        Me.lblVersao.Location = New System.Drawing.Point(101, 22)
        Me.lblVersao.Name = "lblVersao"
        Me.lblVersao.Size = New System.Drawing.Size(185, 19)
        Me.lblVersao.TabIndex = 8
        Me.lblVersao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnFechar
        '
        Me.btnFechar.Image = CType(resources.GetObject("btnFechar.Image"), System.Drawing.Image)
        Me.btnFechar.Location = New System.Drawing.Point(264, 208)
        Me.btnFechar.Name = "btnFechar"
        Me.btnFechar.Size = New System.Drawing.Size(58, 58)
        Me.btnFechar.TabIndex = 7
        Me.btnFechar.UseVisualStyleBackColor = True
        '
        'btnEntrar
        '
        Me.btnEntrar.Image = CType(resources.GetObject("btnEntrar.Image"), System.Drawing.Image)
        Me.btnEntrar.Location = New System.Drawing.Point(200, 208)
        Me.btnEntrar.Name = "btnEntrar"
        Me.btnEntrar.Size = New System.Drawing.Size(58, 58)
        Me.btnEntrar.TabIndex = 6
        Me.btnEntrar.UseVisualStyleBackColor = True
        '
        'txtSenha
        '
        Me.txtSenha.Location = New System.Drawing.Point(101, 148)
        Me.txtSenha.MaxLength = 25
        Me.txtSenha.Name = "txtSenha"
        Me.txtSenha.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSenha.Size = New System.Drawing.Size(221, 22)
        Me.txtSenha.TabIndex = 5
        Me.txtSenha.UseSystemPasswordChar = True
        '
        'lblSenha
        '
        Me.lblSenha.AutoSize = True
        Me.lblSenha.ForeColor = System.Drawing.Color.Navy
        Me.lblSenha.Location = New System.Drawing.Point(54, 151)
        Me.lblSenha.Name = "lblSenha"
        Me.lblSenha.Size = New System.Drawing.Size(41, 14)
        Me.lblSenha.TabIndex = 4
        Me.lblSenha.Text = "Senha"
        '
        'txtUsuario
        '
        Me.txtUsuario.Location = New System.Drawing.Point(101, 112)
        Me.txtUsuario.MaxLength = 25
        Me.txtUsuario.Name = "txtUsuario"
        Me.txtUsuario.Size = New System.Drawing.Size(221, 22)
        Me.txtUsuario.TabIndex = 3
        '
        'lblUsuario
        '
        Me.lblUsuario.AutoSize = True
        Me.lblUsuario.ForeColor = System.Drawing.Color.Navy
        Me.lblUsuario.Location = New System.Drawing.Point(45, 115)
        Me.lblUsuario.Name = "lblUsuario"
        Me.lblUsuario.Size = New System.Drawing.Size(50, 14)
        Me.lblUsuario.TabIndex = 2
        Me.lblUsuario.Text = "Usuário"
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.Font = New System.Drawing.Font("Calibri", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.Maroon
        Me.lblTitulo.Location = New System.Drawing.Point(101, 3)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(185, 19)
        Me.lblTitulo.TabIndex = 1
        Me.lblTitulo.Text = "Acesso ao TISS SeltaNix"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pctBoxLogin
        '
        Me.pctBoxLogin.Image = CType(resources.GetObject("pctBoxLogin.Image"), System.Drawing.Image)
        Me.pctBoxLogin.Location = New System.Drawing.Point(3, 3)
        Me.pctBoxLogin.Name = "pctBoxLogin"
        Me.pctBoxLogin.Size = New System.Drawing.Size(92, 92)
        Me.pctBoxLogin.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pctBoxLogin.TabIndex = 0
        Me.pctBoxLogin.TabStop = False
        '
        'frmLoginInicial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(349, 293)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlLogin)
        Me.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoginInicial"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Acesso ao Sistema TISS"
        Me.pnlLogin.ResumeLayout(False)
        Me.pnlLogin.PerformLayout()
        CType(Me.pctBoxLogin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
