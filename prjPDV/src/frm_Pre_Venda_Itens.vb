' Partial WinForms form whose constructor builds its controls through InitializeComponent and
' whose Dispose override releases the designer component container before the base form. The class
' also declares the WithEvents controls: status strip labels, price table controls, surcharge text
' boxes and the grid's text columns. It then holds per-instance state: three ADODB recordsets, row
' and position integers, Boolean switches, promotion data and two one-slot string arrays.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_Pre_Venda_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first, because it creates the WithEvents controls declared
    ''' below; until then those fields are Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the component container
        ' throws, so the base form is always released.
        Try
            ' When disposing is False the call comes from finalization, so the managed container
            ' is left alone; it is also skipped when no designer components were created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lbl_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btn_Historico_Alteracoes As System.Windows.Forms.ToolStripButton
    Friend WithEvents pic_Produto As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_Tabela_Preco_Nome As System.Windows.Forms.Label
    Friend WithEvents lbl_Tabela_Preco As System.Windows.Forms.Label
    Friend WithEvents btn_TabelaPreco As System.Windows.Forms.Button
    Friend WithEvents lbl_PrDesconto_Cascata As System.Windows.Forms.Label
    Friend WithEvents btn_Excluir As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_Excluir_Item As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbl_PrAcrescimo_Cascata As System.Windows.Forms.Label
    Friend WithEvents lab_PrAcrescimo As System.Windows.Forms.Label
    Friend WithEvents txt_PrAcrescimo As System.Windows.Forms.TextBox
    Friend WithEvents lab_VlAcrescimo As System.Windows.Forms.Label
    Friend WithEvents txt_VlAcrescimo As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ed_TotalVl_Acrescimo As System.Windows.Forms.TextBox
    Friend WithEvents CD_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_PRODUTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_PRODUTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_DESCONTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_ACRESCIMO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cancelado As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Each form instance creates its own three Recordset objects when the instance is built, so
    ''' separate forms do not share these recordsets.
    ''' </summary>
    Dim TbPre_VendaItens As New ADODB.Recordset
    Dim TbPre_Venda_Total As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset
    Dim Linha_Atual As Integer
    Private iTopRow As Integer
    Dim Numero_Casas_Decimais_Vl_Unitario As Integer
    Dim X_Unidade_Inteira As Boolean
    Dim X_Altera_Valor_Pre_Venda As Boolean
    Dim X_Preco_Venda_Custo_Medio As Boolean
    Dim X_Produto_Promocao As Boolean
    ''' <summary>
    ''' Starts as Nothing, so any use of Promocao has to allow for no promotion being loaded.
    ''' </summary>
    Dim Promocao As Promocao = Nothing
    Dim Ds_Mensagem_Promocao As String
    ''' <summary>
    ''' The two maximum-discount fields are kept as strings with different starting values, "0" here
    ''' and empty for the user limit, so numeric conversions must handle both.
    ''' </summary>
    Dim Pr_Maximo_Desconto_Promocao As String = "0"
    Dim X_Valida_Estoque As Boolean
    Dim Pr_Maximo_Desconto_Usuario As String = ""
    Dim Cod_Tabela_Preco_Validar As String = ""
    Dim X_PDV As Boolean
    Dim itemQuantidadeOriginal As Decimal = 0
    Dim X_Pesquisa_Cod_Identificacao_Vinculado As Boolean = False
    Dim X_Usa_Desconto_Valor As Boolean = False


    ''' <summary>
    ''' Both arrays are declared with upper bound 0, so each starts with exactly one element at
    ''' index 0 until resized.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String
End Class
