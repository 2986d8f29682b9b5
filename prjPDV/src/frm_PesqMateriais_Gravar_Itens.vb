' Designer-generated part of a Windows Forms form that declares five data-grid text columns, a
' component container, and form-level fields for flags, text, a decimal-place count and OleDb
' query objects.
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_PesqMateriais_Gravar_Itens
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach to these columns through Handles clauses.
    ''' </summary>
    Friend WithEvents X_CALCULA_METRO_QUADRADO As DataGridViewTextBoxColumn
    Friend WithEvents CD_TIPO As DataGridViewTextBoxColumn
    Friend WithEvents DS_TIPO As DataGridViewTextBoxColumn
    Friend WithEvents X_ATIVO_EXTENSO As DataGridViewTextBoxColumn
    Friend WithEvents NR_INDICE_CALCULO_QUANTIDADE_PESO As DataGridViewTextBoxColumn

    '   Criar Variáveis

    Dim txt_Relatorio As String
    Dim lbl_Relatorio As String
    ''' <summary>
    ''' These Boolean flags start as False until something assigns them.
    ''' </summary>
    Dim X_Nome_Venda_Produto As Boolean
    Dim X_Pesquisa_Nome_Digitado As Boolean
    Dim Ds_Renasem As String
    Dim X_Pesquisa_Cod_Identificacao_Vinculado As Boolean
    Dim X_Cod_Identificacao_OBS As Boolean
    Dim X_Exibir_Estoque As Boolean
    ''' <summary>
    ''' Starts at zero until assigned.
    ''' </summary>
    Dim Numero_Casas_Decimais_Quantidade As Integer
    ''' <summary>
    ''' The adapter, data set and binding source stay Nothing until they are created.
    ''' </summary>
    Dim Dt_Adapter As OleDbDataAdapter
    Dim Ds_Pesquisa As DataSet
    Dim Bs_Pesquisa As BindingSource


End Class
