' Declares the designer-side fields of a Windows Forms form: labels, panels and text boxes for
' item, stock and currency values, a delete toolbar button, and the text columns of a data grid
' listing items with codes, descriptions, department data, quantities, unit, discount, total and
' net values and a cancellation column. Three private enums name the numeric codes for field
' kinds, button commands and a change kind, so calls read by name rather than by bare numbers. The
' plain fields at the end hold state shared across the form's calls: the current row, the grid's
' top row, decimal places for quantity and unit value, promotion data, a rule text and several
' flags.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' Field kinds handed to ComFocus/SemFocus: 0 shows the status text only, 1 adds the search key.
    Private Enum eTpCampo As Byte
        Informa_Descricao = 0
        Numerico_Positivo = 1
    End Enum

    ' Commands of Controla_Botoes (the values of Gerenciador_de_botoes).
    Private Enum TytoControleBotao As Byte
        Alterar = 3
        Cancelar = 4
    End Enum

    ' Kind of change handed to Atualiza_Registro_D4 (2: the item was cancelled).
    Private Enum TipoAcao
        Cancelamento = 2
    End Enum

    ''' <summary>
    ''' WithEvents lets methods of this class attach to each control's events with Handles clauses,
    ''' and assigning a new control to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents lbl_Produto As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Estoque As System.Windows.Forms.Label
    Friend WithEvents ed_Item As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnl_Vl_Total_Item_Moeda As System.Windows.Forms.Panel
    Friend WithEvents ed_Vl_Total_Item_Moeda As System.Windows.Forms.TextBox
    Friend WithEvents Label_Vl_Total_Item_Moeda As System.Windows.Forms.Label
    Friend WithEvents pnl_Vl_Unitario_Moeda As System.Windows.Forms.Panel
    Friend WithEvents txt_Vl_Unitario_Moeda As System.Windows.Forms.TextBox
    Friend WithEvents Label_Vl_Unitario_Moeda As System.Windows.Forms.Label
    Friend WithEvents lbl_Desconto_especial As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn_Excluir As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Every grid column here is a DataGridViewTextBoxColumn, so quantities and money values are
    ''' shown and edited as text.
    ''' </summary>
    Friend WithEvents CD_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_MATERIAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_MATERIAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_TIPO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_TIPO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_INTELIGENTE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_DEPARTAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_SUBDEPARTAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO_MOEDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_DESCONTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_MOEDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_LIQUIDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cancelado As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Class-level Dim fields are Private and start at defaults: Integers at 0, Booleans at False,
    ''' and the Promocao and String fields at Nothing until assigned.
    ''' </summary>
    Dim Linha_Atual As Integer
    Dim iTopRow As Integer
    Dim Numero_Casas_Decimais_Quantidade As Integer
    Dim Numero_Casas_Decimais_Vl_Unitario As Integer
    Dim X_Unidade_Inteira As Boolean
    Dim X_Produto_Promocao As Boolean
    ''' <summary>
    ''' VB allows a field to carry the same name as its type, as this one does.
    ''' </summary>
    Dim Promocao As Promocao
    Dim Ds_Mensagem_Promocao As String
    Dim X_Valida_Estoque As Boolean
    Dim Ds_Regra_OS As String
    Dim X_PDV As Boolean
    Dim X_Tipo_Alteracao As Boolean
End Class
