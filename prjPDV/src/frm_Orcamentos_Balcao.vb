Imports ADODB
Imports Pririro.Fiscal
Imports MRG.Controls.UI
Imports nMivorio_NFe
Imports System.Management
Imports jalneMex
Imports nMivorio.TabOrder
Imports Mivorio.Empresarial.Entities
Imports Mivorio.ViaCep
Imports Mivorio.Mapper

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    'Необходимая переменная конструктора.
    Private components As System.ComponentModel.IContainer

    'Требуется для поддержки конструктора форм Windows Forms

    ''' <summary>
    ''' This field is Public and stays Nothing until the caller sets it.
    ''' </summary>
    Public Called As String

    ''' <summary>
    ''' A Boolean defaults to False, so the form starts out treating the values as unchanged.
    ''' </summary>
    Private X_Alterou_Valores As Boolean
    ''' <summary>
    ''' Integer defaults to 0, which is also the index of the first grid row. A zero here cannot
    ''' tell "first row" apart from "not yet set".
    ''' </summary>
    Private Linha_Atual As Integer
    ''' <summary>
    ''' This is also 0 until assigned, so a stored first row looks the same as no stored row.
    ''' </summary>
    Private iTopRow As Integer
    ''' <summary>
    ''' This is zero until loaded. Used as a rounding digit count, zero rounds quantities to whole
    ''' units: Math.Round(2.75, 0) gives 3.
    ''' </summary>
    Private Numero_Casas_Decimais_Quantidade As Integer
    ''' <summary>
    ''' The unit-price digit count is also zero until loaded, and zero digits round prices to whole
    ''' units.
    ''' </summary>
    Private Numero_Casas_Decimais_Vl_Unitario As Integer
    ''' <summary>
    ''' This flag is held as a Byte, not a Boolean, so it is not limited to two states and starts at
    ''' 0. CByte(True) is 255, not 1, so mixing it with Boolean values does not test for 1.
    ''' </summary>
    Private Usa_Tipo_Embalagem As Byte
    '
    ' Variaveis utilizadas no sistema:
    '
    Private X_Unidade_Inteira As Boolean        ' Indica se a unidade padrao do produto e inteira
    Private X_Altera_Valor_Orcamento As Boolean ' Indica se permite alterar os valores do orcamento
    Private X_Permitir_Desconto_Item As Boolean ' Indica que o item possui desconto
    Private X_Produto_Promocao As Boolean       ' identifica que o produto esta em promocao
    Private Promocao As Promocao
    '
    Private X_Produto_Condicao_Especial As Boolean
    Private Ds_Mensagem_Promocao As String
    '
    Private X_Valida_Estoque As Boolean
    Private X_Exibir_Dados_Estoque As Boolean
    '
    Private X_Ordem_Alfabetica As Boolean
    '
    Private X_Exportar_OBS_Ordem_Producao As Boolean
    '
    '
    '
    Private Usa_Controle_por_Almoxarifado As Byte           ' Usa controle por almoxarifado

    ' Parametros utilizados para validar a comissao de acordo com o tipo de calculo de comissao:
    '
    '
    '
    '
    '
    ' ROTINA PARA SUGERIR A OBSERVACAO DA NF DE VENDA
    '
    '
    Private X_Comissao_Orcamento As Boolean ' INDICA SE O LANCAMENTO SERA COMISSIONADO OU NAO
    '
    '
    '
    '
    '
    Private Cod_Status_Padrao As String
    Private Ds_Status_Padrao As String
    Private Cd_Situacao As String
    Private Ds_Situacao As String
    Private Ds_Validade_Padrao As String
    Private Ds_Impostos_Padrao As String
    '
    '                                                           '                                             caso seja [False - DEFAULT] o valor base e o valor de venda
    Private X_OBS_Carteira_NF As Boolean
    Private X_OBS_FrPagto_NF As Boolean
    Private X_OBS_Vendedor_NF As Boolean
    '
    Private X_Finaliza_Ordem_Producao As Boolean
    '
    Private X_PDV As Boolean                                    ' Indica que e o pdv
    Private X_Obrigar_Situacao As Boolean                       ' Flag que identifica   se o campo indicador de situacao  e ou nao obrigatorio
    Private X_Validar_Carteira_Forma_Pagamento As Boolean       ' Obriga a selecionar a carteira na forma de pagamento
    '
    '
    Private Nr_Relatorio_Padrao As Long
    '
    '
    '
    '
    '
    '
    ' 
    '
    '
    '
    '
    '
    ''' <summary>
    ''' This OleDb adapter works apart from the ADODB recordsets. Rows it fills into the DataSet are
    ''' a disconnected copy and do not show later database changes until the DataSet is filled
    ''' again.
    ''' </summary>
    Private Dt_Adapter_Item As OleDb.OleDbDataAdapter

    '
    '
    '
    '
    '
    '
    ' Usuario que autorizou o reajuste de preco:
    '
    '
    Private X_Tipo_Alteracao As Boolean
End Class
