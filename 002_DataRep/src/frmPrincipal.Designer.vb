<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrincipal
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Me.pnlPrincipal = New System.Windows.Forms.Panel()
        Me.btnFechar = New System.Windows.Forms.Button()
        Me.pgbReindexarBancoDados = New System.Windows.Forms.ProgressBar()
        Me.btnReindexarBancoDados = New System.Windows.Forms.Button()
        Me.lblReindexarBancoDados = New System.Windows.Forms.Label()
        Me.pgbCompactarReparar = New System.Windows.Forms.ProgressBar()
        Me.btnCompactarReparar = New System.Windows.Forms.Button()
        Me.lblCompactarReparar = New System.Windows.Forms.Label()
        Me.pgbCopiarBancoDados = New System.Windows.Forms.ProgressBar()
        Me.btnCopiarBancoDados = New System.Windows.Forms.Button()
        Me.lblCopiarBancoDados = New System.Windows.Forms.Label()
        Me.txtMsg = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlPrincipal.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPrincipal
        '
        Me.pnlPrincipal.Controls.Add(Me.btnFechar)
        Me.pnlPrincipal.Controls.Add(Me.pgbReindexarBancoDados)
        Me.pnlPrincipal.Controls.Add(Me.btnReindexarBancoDados)
        Me.pnlPrincipal.Controls.Add(Me.lblReindexarBancoDados)
        Me.pnlPrincipal.Controls.Add(Me.pgbCompactarReparar)
        Me.pnlPrincipal.Controls.Add(Me.btnCompactarReparar)
        Me.pnlPrincipal.Controls.Add(Me.lblCompactarReparar)
        Me.pnlPrincipal.Controls.Add(Me.pgbCopiarBancoDados)
        Me.pnlPrincipal.Controls.Add(Me.btnCopiarBancoDados)
        Me.pnlPrincipal.Controls.Add(Me.lblCopiarBancoDados)
        Me.pnlPrincipal.Controls.Add(Me.txtMsg)
        Me.pnlPrincipal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.pnlPrincipal.Name = "pnlPrincipal"
        Me.pnlPrincipal.Size = New System.Drawing.Size(816, 446)
        Me.pnlPrincipal.TabIndex = 0
        '
        'btnFechar
        '
        Me.btnFechar.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFechar.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFechar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.btnFechar.Location = New System.Drawing.Point(12, 384)
        Me.btnFechar.Name = "btnFechar"
        Me.btnFechar.Size = New System.Drawing.Size(792, 50)
        Me.btnFechar.TabIndex = 10
        Me.btnFechar.Text = "Fechar"
        Me.btnFechar.UseVisualStyleBackColor = True
        '
        'pgbReindexarBancoDados
        '
        Me.pgbReindexarBancoDados.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgbReindexarBancoDados.Enabled = False
        Me.pgbReindexarBancoDados.Location = New System.Drawing.Point(12, 324)
        Me.pgbReindexarBancoDados.Name = "pgbReindexarBancoDados"
        Me.pgbReindexarBancoDados.Size = New System.Drawing.Size(792, 23)
        Me.pgbReindexarBancoDados.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pgbReindexarBancoDados.TabIndex = 9
        '
        'btnReindexarBancoDados
        '
        Me.btnReindexarBancoDados.Enabled = False
        Me.btnReindexarBancoDados.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReindexarBancoDados.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.btnReindexarBancoDados.Location = New System.Drawing.Point(12, 268)
        Me.btnReindexarBancoDados.Name = "btnReindexarBancoDados"
        Me.btnReindexarBancoDados.Size = New System.Drawing.Size(792, 50)
        Me.btnReindexarBancoDados.TabIndex = 8
        Me.btnReindexarBancoDados.Text = "Reindexar banco de dados"
        Me.btnReindexarBancoDados.UseVisualStyleBackColor = True
        '
        'lblReindexarBancoDados
        '
        Me.lblReindexarBancoDados.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReindexarBancoDados.Enabled = False
        Me.lblReindexarBancoDados.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.lblReindexarBancoDados.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lblReindexarBancoDados.Location = New System.Drawing.Point(9, 247)
        Me.lblReindexarBancoDados.Name = "lblReindexarBancoDados"
        Me.lblReindexarBancoDados.Size = New System.Drawing.Size(795, 18)
        Me.lblReindexarBancoDados.TabIndex = 7
        Me.lblReindexarBancoDados.Text = "3º Passo - Reindexar banco de dados"
        '
        'pgbCompactarReparar
        '
        Me.pgbCompactarReparar.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgbCompactarReparar.Enabled = False
        Me.pgbCompactarReparar.Location = New System.Drawing.Point(12, 221)
        Me.pgbCompactarReparar.Name = "pgbCompactarReparar"
        Me.pgbCompactarReparar.Size = New System.Drawing.Size(792, 23)
        Me.pgbCompactarReparar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pgbCompactarReparar.TabIndex = 6
        '
        'btnCompactarReparar
        '
        Me.btnCompactarReparar.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCompactarReparar.Enabled = False
        Me.btnCompactarReparar.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCompactarReparar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.btnCompactarReparar.Location = New System.Drawing.Point(12, 165)
        Me.btnCompactarReparar.Name = "btnCompactarReparar"
        Me.btnCompactarReparar.Size = New System.Drawing.Size(792, 50)
        Me.btnCompactarReparar.TabIndex = 5
        Me.btnCompactarReparar.Text = "Compactar e reparar"
        Me.btnCompactarReparar.UseVisualStyleBackColor = True
        '
        'lblCompactarReparar
        '
        Me.lblCompactarReparar.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCompactarReparar.Enabled = False
        Me.lblCompactarReparar.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.lblCompactarReparar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lblCompactarReparar.Location = New System.Drawing.Point(9, 144)
        Me.lblCompactarReparar.Name = "lblCompactarReparar"
        Me.lblCompactarReparar.Size = New System.Drawing.Size(795, 18)
        Me.lblCompactarReparar.TabIndex = 4
        Me.lblCompactarReparar.Text = "2º Passo - Compactação e reparação do banco de dados"
        '
        'pgbCopiarBancoDados
        '
        Me.pgbCopiarBancoDados.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgbCopiarBancoDados.Location = New System.Drawing.Point(12, 118)
        Me.pgbCopiarBancoDados.Name = "pgbCopiarBancoDados"
        Me.pgbCopiarBancoDados.Size = New System.Drawing.Size(792, 23)
        Me.pgbCopiarBancoDados.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pgbCopiarBancoDados.TabIndex = 3
        '
        'btnCopiarBancoDados
        '
        Me.btnCopiarBancoDados.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopiarBancoDados.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopiarBancoDados.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.btnCopiarBancoDados.Location = New System.Drawing.Point(12, 62)
        Me.btnCopiarBancoDados.Name = "btnCopiarBancoDados"
        Me.btnCopiarBancoDados.Size = New System.Drawing.Size(792, 50)
        Me.btnCopiarBancoDados.TabIndex = 2
        Me.btnCopiarBancoDados.Text = "Copiar banco de dados"
        Me.btnCopiarBancoDados.UseVisualStyleBackColor = True
        '
        'lblCopiarBancoDados
        '
        Me.lblCopiarBancoDados.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCopiarBancoDados.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.lblCopiarBancoDados.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lblCopiarBancoDados.Location = New System.Drawing.Point(9, 41)
        Me.lblCopiarBancoDados.Name = "lblCopiarBancoDados"
        Me.lblCopiarBancoDados.Size = New System.Drawing.Size(795, 18)
        Me.lblCopiarBancoDados.TabIndex = 1
        Me.lblCopiarBancoDados.Text = "1º Passo - Cópia do banco de dados"
        '
        'txtMsg
        '
        Me.txtMsg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMsg.BackColor = System.Drawing.SystemColors.Window
        Me.txtMsg.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMsg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.txtMsg.Location = New System.Drawing.Point(12, 12)
        Me.txtMsg.Name = "txtMsg"
        Me.txtMsg.ReadOnly = True
        Me.txtMsg.Size = New System.Drawing.Size(792, 26)
        Me.txtMsg.TabIndex = 0
        Me.txtMsg.Text = "Siga os passoas abaixo"
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(816, 446)
        Me.Controls.Add(Me.pnlPrincipal)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DataRep - Reparação e Compactação do Banco de Dados"
        Me.pnlPrincipal.ResumeLayout(False)
        Me.pnlPrincipal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPrincipal As System.Windows.Forms.Panel
    Friend WithEvents lblCopiarBancoDados As System.Windows.Forms.Label
    Friend WithEvents txtMsg As System.Windows.Forms.TextBox
    Friend WithEvents btnCopiarBancoDados As System.Windows.Forms.Button
    Friend WithEvents pgbCopiarBancoDados As System.Windows.Forms.ProgressBar
    Friend WithEvents pgbCompactarReparar As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCompactarReparar As System.Windows.Forms.Button
    Friend WithEvents lblCompactarReparar As System.Windows.Forms.Label
    Friend WithEvents pgbReindexarBancoDados As System.Windows.Forms.ProgressBar
    Friend WithEvents btnReindexarBancoDados As System.Windows.Forms.Button
    Friend WithEvents lblReindexarBancoDados As System.Windows.Forms.Label
    Friend WithEvents btnFechar As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
