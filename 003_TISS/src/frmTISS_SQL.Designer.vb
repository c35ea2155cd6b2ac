Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports Ionic.Zip

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTISS_SQL
    Inherits System.Windows.Forms.Form

    Dim dsMedicosCOMBO As New DataSet
    Dim dsMedicosCHECK As New DataSet
    Dim dsConveniosCHECK As New DataSet
    Dim dsProcedimentosCHECK As New DataSet
    Dim dsGerarEmNome As New DataSet
    Dim daGuiaConsulta As OleDb.OleDbDataAdapter
    Dim daGuiaSPSADT As OleDb.OleDbDataAdapter
    Dim daGerarEmNome As OleDb.OleDbDataAdapter
    Dim hora, data, ResultHash As String

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlDados As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents gpbPeriodo As System.Windows.Forms.GroupBox
    Friend WithEvents dtpDataInicial As System.Windows.Forms.DateTimePicker
    Friend WithEvents rbDataLiberacao As System.Windows.Forms.RadioButton
    Friend WithEvents rbDataAtendimento As System.Windows.Forms.RadioButton
    Friend WithEvents dtpDataFinal As System.Windows.Forms.DateTimePicker
    Friend WithEvents gpbGerarNome As System.Windows.Forms.GroupBox
    Friend WithEvents rbNomeEspecificado As System.Windows.Forms.RadioButton
    Friend WithEvents rbNomeCadaMedico As System.Windows.Forms.RadioButton
    Friend WithEvents gpbMedicos As System.Windows.Forms.GroupBox
    Friend WithEvents clstMedicos As System.Windows.Forms.CheckedListBox
    Friend WithEvents gpbConvenios As System.Windows.Forms.GroupBox
    Friend WithEvents clstConvenios As System.Windows.Forms.CheckedListBox
    Friend WithEvents gpbTipoGuia As System.Windows.Forms.GroupBox
    Friend WithEvents cbTipoGuia As System.Windows.Forms.ComboBox
    Friend WithEvents gpbCodigoOperadora As System.Windows.Forms.GroupBox
    Friend WithEvents txtCodOperadora As System.Windows.Forms.TextBox
    Friend WithEvents cbCodigoPrestadorOperadora As System.Windows.Forms.ComboBox
    Friend WithEvents gpbProcedimentos As System.Windows.Forms.GroupBox
    Friend WithEvents clstProcedimentos As System.Windows.Forms.CheckedListBox
    Friend WithEvents gpbEnviados As System.Windows.Forms.GroupBox
    Friend WithEvents gpbGuias As System.Windows.Forms.GroupBox
    Friend WithEvents gpbPagos As System.Windows.Forms.GroupBox
    Friend WithEvents rbGuiasSim As System.Windows.Forms.RadioButton
    Friend WithEvents rbPagosAmbos As System.Windows.Forms.RadioButton
    Friend WithEvents rbPagosNao As System.Windows.Forms.RadioButton
    Friend WithEvents rbPagosSim As System.Windows.Forms.RadioButton
    Friend WithEvents rbEnviadosAmbos As System.Windows.Forms.RadioButton
    Friend WithEvents rbEnviadosNao As System.Windows.Forms.RadioButton
    Friend WithEvents rbEnviadosSim As System.Windows.Forms.RadioButton
    Friend WithEvents rbGuiasAmbos As System.Windows.Forms.RadioButton
    Friend WithEvents rbGuiasNao As System.Windows.Forms.RadioButton
    Friend WithEvents btnPesquisar As System.Windows.Forms.Button
    Friend WithEvents btnFechar As System.Windows.Forms.Button
    Friend WithEvents btnAbrirPastaXML As System.Windows.Forms.Button
    Friend WithEvents gpbNLote As System.Windows.Forms.GroupBox
    Friend WithEvents txtNLote As System.Windows.Forms.TextBox
    Friend WithEvents chkPessoaJuridica As System.Windows.Forms.CheckBox
    Friend WithEvents txtXML As System.Windows.Forms.TextBox
    Friend WithEvents txtHASH As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalContas As System.Windows.Forms.TextBox
    Friend WithEvents lblTotalContas As System.Windows.Forms.Label
    Friend WithEvents btnGerarNLote As System.Windows.Forms.Button
    Friend WithEvents btnCompactarArquivoXML As System.Windows.Forms.Button
    Friend WithEvents lblPathXML As System.Windows.Forms.Label
    Friend WithEvents txtPathXML As System.Windows.Forms.TextBox
    Friend WithEvents btnCopiarArquivo As System.Windows.Forms.Button
    Friend WithEvents btnSalvarEnvio As System.Windows.Forms.Button
    Friend WithEvents cbMedicoEspecifico As System.Windows.Forms.ComboBox
End Class
