' Declares, without any logic, the controls and private state of a Windows Forms form split across
' partial class files. The DesignerGenerated attribute marks the class for the Forms designer, and
' the components container holds designer-created components. The controls include labels, text
' boxes, a toolbar and menu items, a panel and a DataGridView with text columns. The private
' fields after the controls hold counters, decimal-place settings, feature switches, tax data and
' promotion data for other parts of the class to read and set.
Imports System.ComponentModel
Imports Pririro
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.BD.TbCadastro_Composicao_Kit_ProdutoTableAdapters
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these controls are declared WithEvents, Handles clauses can subscribe to their
    ''' events, and assigning a new control to a field moves those handlers from the old instance to
    ''' the new one.
    ''' </summary>
    Friend WithEvents Label22 As Label
    Friend WithEvents ed_TotalVl_ICMS As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents ed_TotalVlBase_ICMSSubst As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents ed_TotalVlBase_ICMS As TextBox
    Friend WithEvents ed_TotalQuantidade As TextBox
    Friend WithEvents dgv_Detalhamento As DataGridView
    Friend WithEvents Panel15 As Panel
    Friend WithEvents txt_Obra As TextBox
    Friend WithEvents btn_Obra As Button
    Friend WithEvents lbl_Obra As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto As ToolStripMenuItem
    Friend WithEvents lbl_PrDesconto_Cascata As Label
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents btn_VerificarEstoque_Itens_NF As ToolStripButton
    ''' <summary>
    ''' Each column from here on is a DataGridViewTextBoxColumn, so its cells are shown and edited
    ''' as text whatever type of value they carry.
    ''' </summary>
    Friend WithEvents CD_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents CD_MATERIAL As DataGridViewTextBoxColumn
    Friend WithEvents CD_IDENTIFICACAO As DataGridViewTextBoxColumn
    Friend WithEvents DS_MATERIAL As DataGridViewTextBoxColumn
    Friend WithEvents DS_UNIDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_CFOP As DataGridViewTextBoxColumn
    Friend WithEvents DS_EXTENSAO_CONTABIL As DataGridViewTextBoxColumn
    Friend WithEvents DS_SITTRIBUTARIA As DataGridViewTextBoxColumn
    Friend WithEvents CD_CME As DataGridViewTextBoxColumn
    Friend WithEvents DS_CME As DataGridViewTextBoxColumn
    Friend WithEvents CD_NCM As DataGridViewTextBoxColumn
    Friend WithEvents DS_LOTE As DataGridViewTextBoxColumn
    Friend WithEvents CD_CONTA_CTB As DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE As DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO As DataGridViewTextBoxColumn
    Friend WithEvents VL_DESCONTO_RATEADO As DataGridViewTextBoxColumn
    Friend WithEvents VL_ICMS As DataGridViewTextBoxColumn
    Friend WithEvents VL_ISENTAS_ICMS As DataGridViewTextBoxColumn
    Friend WithEvents VL_OUTRAS_ICMS As DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL As DataGridViewTextBoxColumn
    Friend WithEvents VL_LIQUIDO As DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As DataGridViewTextBoxColumn
    Friend WithEvents DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO As DataGridViewTextBoxColumn
    Friend WithEvents CD_LOTE As DataGridViewTextBoxColumn
    Friend WithEvents CD_ALMOXARIFADO As DataGridViewTextBoxColumn
    Friend WithEvents btn_Detalhamento_Controle_Exportacao As ToolStripMenuItem
    Friend WithEvents btn_Excluir As ToolStripDropDownButton
    Friend WithEvents btn_Excluir_Item As ToolStripMenuItem
    Friend WithEvents btn_Excluir_Multiplos As ToolStripMenuItem
    Friend WithEvents lbl_Desconto_especial As Label
    Friend WithEvents lkb_Lote As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents lkb_CME As Label
    Friend WithEvents Label14 As Label

    ''' <summary>
    ''' Both integers start at 0 until code assigns them.
    ''' </summary>
    Private Linha_Atual As Integer
    Private iTopRow As Integer

    ''' <summary>
    ''' These decimal-place counts start at 0 when the form is created.
    ''' </summary>
    Private Numero_Casas_Decimais_Quantidade As Integer
    Private Numero_Casas_Decimais_Vl_Unitario As Integer
    ''' <summary>
    ''' These switches are typed Byte rather than Boolean, so they hold numbers from 0 to 255 and
    ''' must be tested numerically; each starts at 0.
    ''' </summary>
    Private Usa_Controle_por_Lote As Byte
    Private Usa_Controle_por_Almoxarifado As Byte
    Private Usa_Controle_Natureza_Estoque As Byte

    ''' <summary>
    ''' Every Boolean flag in this group starts as False when the form is constructed.
    ''' </summary>
    Private X_Comissao_NF As Boolean
    Private X_Altera_ICMS As Boolean
    Private X_Altera_CME As Boolean
    Private X_Preco_Venda_Custo_Medio As Boolean
    Private X_Unidade_Inteira As Boolean
    Private X_Nome_Venda_Produto As Boolean
    ''' <summary>
    ''' This string starts as Nothing, not as a text value, until it is assigned.
    ''' </summary>
    Private Ds_Renasem As String

    Private X_Produto_Promocao As Boolean
    Private Promocao As Promocao
    Private Ds_Mensagem_Promocao As String
    ''' <summary>
    ''' The DataSet field is Nothing until assigned, so reading its tables before then would fail.
    ''' </summary>
    Private Ds_Grade_Tributaria As DataSet
    Private Ds_UF_Entidade As String
    Private Ds_UF_Filial As String

    ''' <summary>
    ''' These Long fields are 64-bit and start at 0.
    ''' </summary>
    Private Nr_Metodo_Calculo_ST As Long
    Private Nr_Metodo_Calculo_ST_Base As Long

End Class
