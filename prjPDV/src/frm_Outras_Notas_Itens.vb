Imports System.Data.SqlClient
Imports Mivorio.Programacao
Imports Utilitarios
Imports Pririro.Leitor.Fiscal
Imports Mivorio.Operacoes.Class_Operacoes


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As Panel
    Friend WithEvents lay_Produto As Panel
    Friend WithEvents Panel23 As Panel
    Friend WithEvents txt_Obra As TextBox
    Friend WithEvents btn_Obra As Button
    Friend WithEvents lbl_Obra As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents btn_Replicar_Adicoes As ToolStripMenuItem
    Friend WithEvents btn_Controle_Exportacao_Item As ToolStripMenuItem
    ''' <summary>
    ''' Delete is a drop-down button, so the actions sit on its two menu items, btn_Excluir_Item and
    ''' btn_Excluir_Multiplos.
    ''' </summary>
    Friend WithEvents btn_Excluir As ToolStripDropDownButton
    Friend WithEvents btn_Excluir_Item As ToolStripMenuItem
    Friend WithEvents btn_Excluir_Multiplos As ToolStripMenuItem
    ''' <summary>
    ''' These columns belong to dgv_Detalhamento. Renaming a field breaks every reference to it by
    ''' name.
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
    Friend WithEvents NR_QUANTIDADE As DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO As DataGridViewTextBoxColumn
    Friend WithEvents VL_ICMS As DataGridViewTextBoxColumn
    Friend WithEvents VL_OUTRAS_ICMS As DataGridViewTextBoxColumn
    Friend WithEvents VL_ISENTAS_ICMS As DataGridViewTextBoxColumn
    Friend WithEvents VL_ADUANEIRO As DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL As DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As DataGridViewTextBoxColumn
    Friend WithEvents lkb_Lote As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents lkb_CME As Label
    Friend WithEvents Label27 As Label

    ''' <summary>
    ''' Starts at 0, like iTopRow, until the grid position is saved.
    ''' </summary>
    Private Linha_Atual As Integer                                      'Linha atual
    Private iTopRow As Integer
    ''' <summary>
    ''' Both counts start at 0 until set. Until then, formatting with them shows no decimal places.
    ''' </summary>
    Dim Numero_Casas_Decimais_Quantidade As Integer
    Dim Numero_Casas_Decimais_Vl_Unitario As Integer

    ''' <summary>
    ''' These flags are Byte, not Boolean, so code tests them by numeric value. All three start at 0
    ''' until set.
    ''' </summary>
    Dim Usa_Controle_por_Lote As Byte
    Dim Usa_Controle_por_Almoxarifado As Byte
    Dim Usa_Controle_Natureza_Estoque As Byte

    Dim X_Altera_ICMS As Boolean
    Dim X_Altera_CME As Boolean                 'Variável de controle do Custo medio empresa
    Dim X_Unidade_Inteira As Boolean                'Verifica se eh permitido valores quebrados
    Dim X_Altera_Valor_Total_Item As Boolean                'Altera o Valor Total do item manualmente
    ''' <summary>
    ''' This Long starts at 0 until an operation code is assigned.
    ''' </summary>
    Dim Cod_Operacao As Long                             'Codigo da Operacao
    Dim X_Nome_Venda_Produto As Boolean                 'Criar uma opção para utilizar o nome como produto de venda para o produto

    ''' <summary>
    ''' The conversion factor is held as text and must be converted before any arithmetic. Text that
    ''' is not numeric, or that is Nothing, fails or yields an unexpected value in that conversion.
    ''' </summary>
    Dim Nr_Fator_Conversao As String            'Utilizada para armazenar o numero de casas que deverao ser convertidas as quantidades.
    Dim Ds_Renasem As String
    Dim X_Preco_Venda_Custo_Medio As Boolean

    Dim X_Produto_Promocao As Boolean
    ''' <summary>
    ''' The field shares its name with its type Promocao, which VB allows. It is Nothing until an
    ''' instance is assigned.
    ''' </summary>
    Private Promocao As Promocao

    Dim Ds_Mensagem_Promocao As String

    Dim Ds_UF_Entidade As String
    Dim Ds_UF_Filial As String

    Dim Nr_Metodo_Calculo_ST As Long                        'Utilizado para definir qual o método a ser utilizado para o cálculo do ICMS ST
    Dim Nr_Metodo_Calculo_ST_Base As Long                        'Utilizado para definir qual o método a ser utilizado para o cálculo do ICMS ST

    'Bloqueia edição dos campos de dados ao alterar itens

    'Utiliza grade tributária para cálculo dos impostos

End Class
