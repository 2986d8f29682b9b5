<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Exportar_RPS
    Inherits System.Windows.Forms.Form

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

    'bar_Menu
    Friend WithEvents bar_Menu As Windows.Forms.ToolStrip
    Friend WithEvents btn_Ajuda As Windows.Forms.ToolStripButton
    Friend WithEvents btn_Executar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents fdb_DestinoArquivo As System.Windows.Forms.FolderBrowserDialog
    'Panel
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Dim Ds_Software_NFSE As String = ""
    Dim Cod_Rais_Municipio As String = ""
    Public Nr_Ambiente_NFSE As String = ""
    Dim Ds_Caminho_Arquivo_RPS As String = ""
    Friend WithEvents btn_PesqArquivo As Windows.Forms.Button
    Friend WithEvents txt_Caminho_Arquivo As Windows.Forms.TextBox
    Friend WithEvents Label1 As Windows.Forms.Label
    Private codigoLancamentoAtual As Integer
    Private aliquotaLancamentoAtual As String
    Private itemListaServicoLancamentoAtual As String
    Friend WithEvents txt_DtInicial As Windows.Forms.TextBox
    Friend WithEvents txt_DtFinal As Windows.Forms.TextBox
    Friend WithEvents lbl_Filial As Windows.Forms.Label
    Friend WithEvents btn_Filial As Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_Filial As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Empresa As Windows.Forms.Label
    Friend WithEvents btn_Empresa As Windows.Forms.Button
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents txt_Empresa As Windows.Forms.TextBox
    Friend WithEvents Label15 As Windows.Forms.Label
    Friend WithEvents Label14 As Windows.Forms.Label
    Friend WithEvents txt_NrDocumento_Inicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_NrDocumento_Final As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cmb_Situacao_RPS As System.Windows.Forms.ComboBox
    Friend WithEvents lab_Natureza_Operacao As System.Windows.Forms.Label
    Friend WithEvents cmb_Natureza_Operacao As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_SerieNF As System.Windows.Forms.Label
    Friend WithEvents btn_SerieNF As System.Windows.Forms.Button
    Friend WithEvents txt_SerieNF As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents pnlLayout As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents cmb_Versao As System.Windows.Forms.ComboBox
    Friend WithEvents pnlAgrupar As System.Windows.Forms.Panel
    Friend WithEvents ckAgrupamento As System.Windows.Forms.CheckBox
End Class
