<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Importar_SPED
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    Friend WithEvents bar_Menu As ToolStrip
    Friend WithEvents btn_Ajuda As ToolStripButton
    Friend WithEvents btn_Executar As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents btn_Sair As ToolStripButton
    Friend WithEvents ProgressBar As ToolStripProgressBar
    Friend WithEvents fdb_DestinoArquivo As FolderBrowserDialog
    Friend WithEvents Panel As Panel
    Friend WithEvents btn_PesqArquivo As Button
    Friend WithEvents txt_Caminho_Arquivo As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TreeView As TreeView
    Friend WithEvents lbl_SubGrupo As Label
    Friend WithEvents btn_SubGrupo As Button
    Friend WithEvents lab_SubGrupo As Label
    Friend WithEvents txt_SubGrupo As TextBox
    Friend WithEvents lbl_Natureza As Label
    Friend WithEvents btn_Natureza As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents txt_Natureza As TextBox
    Friend WithEvents lbl_Genero As Label
    Friend WithEvents btn_Genero As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents txt_Genero As TextBox
    Friend WithEvents gb_NFEntrada As GroupBox
    Friend WithEvents gb_Produtos As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txt_Tpo_Documento As TextBox
    Friend WithEvents btn_Tpo_Documento As Button
    Friend WithEvents lbl_Tpo_Documento As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txt_Natureza_Saida As TextBox
    Friend WithEvents btn_Natureza_Saida As Button
    Friend WithEvents lbl_Natureza_Saida As Label
    Friend WithEvents txt_FormaPagamento As TextBox
    Friend WithEvents lbl_FormaPagamento As Label
    Friend WithEvents txt_Carteira As TextBox
    Friend WithEvents btn_FormaPagamento As Button
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents btn_Carteira As Button
    Friend WithEvents lbl_Carteira As Label
    Friend WithEvents txt_Forma_Pagamento_Diversos As TextBox
    Friend WithEvents lbl_Forma_Pagamento_Diversos As Label
    Friend WithEvents txt_Carteira_Diversos As TextBox
    Friend WithEvents btn_Forma_Pagamento_Diversos As Button
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents btn_Carteira_Diversos As Button
    Friend WithEvents lbl_Carteira_Diversos As Label
    Friend WithEvents cmb_CodIdentificacao As ComboBox
    Friend WithEvents Label19 As Label
End Class
