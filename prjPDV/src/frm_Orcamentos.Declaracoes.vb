' Holds the per-instance state of the frm_Orcamentos form: ADODB recordsets, a FormaDePagamento
' object, configuration flags that start False (except X_Copiar), and codes, rates and amounts
' kept as strings. Retorno_Atualizacao_Forma_Pagamento is copied from
' Variaveis.ConfiguracoesDoOrcamento when each instance is built, so later changes to that setting
' don't reach an open form. The constructor only runs InitializeComponent, and Dispose releases
' the designer components before the base form cleans up.
Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    'Desconto em valor
    Public X_Usa_Desconto_Valor As Boolean = False

    'Código do usuário que autorizou desconto.
    Public Cd_Usuario_Autorizou As String = ""

    'Verifica se há permissão e conseguir atualizar a forma de pagamento alterando as condições do cliente.
    Dim Retorno_Atualizacao_Forma_Pagamento As Boolean = Variaveis.ConfiguracoesDoOrcamento.X_Atualizar_Valores_Tabela_Preco_Alterar_Fr_Pagto

    '==============================================================================
    ' Variáveis
    '==============================================================================
    Dim TbOrcamentos As New ADODB.Recordset()
    ''' <summary>
    ''' These recordsets are created along with the form, so they exist before anything opens them.
    ''' </summary>
    Dim TbOrcamentos_Total As New ADODB.Recordset()
    Dim TbPermissoes As New ADODB.Recordset()
    Dim FormaPagamento As New FormaDePagamento
    ''' <summary>
    ''' The item discount is kept as text, not as a number.
    ''' </summary>
    Dim Vl_Desconto_Itens As String = ""

    Dim X_Valida_Estoque_Gerar_Pedido As Boolean = False
    Dim X_Atualizar_Valores_Tabela_Preco As Boolean = False
    Dim X_Finalizar_Orcamento_Gerar_Pedido As Boolean = False

    Dim Nr_Dias_Validar_Vencimento As Long = 0
    Dim X_Validar_Vencimento As Boolean = False
    Dim X_Atualizar_Orcamento_Vencido As Boolean = False

    Dim Ds_Especie_NFE As String = ""
    Dim Ds_Marca_NFE As String = ""

    Dim X_Regra_OBS_Gerar_NF As Boolean = False
    Dim Cd_FrPagamento As String = String.Empty
    Dim Cd_Carteira As String = String.Empty
    ''' <summary>
    ''' The freight starts as the text "0".
    ''' </summary>
    Dim Vl_Frete As String = "0"

    Dim X_Obrigatorio_Informar_Tipo_Orcamento As Boolean = False
    Dim X_Obrigar_Indicador_Venda As Boolean = False

    Dim Cod_Tipo_Orcamento_Padrao As String = ""
    Dim Ds_Tipo_Orcamento_Padrao As String = ""
    Dim Nr_Dias_Verificar_Ultima_Venda As Long = 0
    ''' <summary>
    ''' The only flag here that starts True.
    ''' </summary>
    Dim X_Copiar As Boolean = True

    Dim Cod_Frete_Padrao As String = String.Empty
    Dim X_Bloquear_Lcto_Dias_Venda_Vencido As Boolean = False
    Dim X_Exibir_Adiantamento_Cliente As Boolean = False

    Dim Cd_Transportador_Redespacho As String = String.Empty
    Dim Al_PIS As String = "0"
    Dim Al_COFINS As String = "0"

    ''' <summary>
    ''' The Integer 0 is converted to the String "0", so these three rates start as "0", like Al_PIS
    ''' and Al_COFINS.
    ''' </summary>
    Dim Aliquota_INSS As String = 0
    Dim Aliquota_IRRF As String = 0
    Dim Aliquota_CSLL As String = 0

    Dim X_Exibir_Pendecia_Financeira As Boolean = False
    Dim X_Exibir_Pendecia_Financeira_Orcamentos As Boolean = False
    Dim X_Bloquear_Janela_Orcamento As Boolean = False
    Dim X_Gerar_Codigo_Nome_Obs_NF As Boolean = False
    Dim X_Faturamento_Rapido As Boolean = False
    Dim X_Deduzir_Desconto_Financeiro As Boolean = False
    Dim X_Pesquisa_Cod_Identificacao_Vinculado As Boolean = False

    '=========================================================================================
    ' Vetor com os dados para fazer commit
    '=========================================================================================
    Dim Vetor_Dados_Atual(0) As String
    ''' <summary>
    ''' In VB the (0) is an upper bound, so each of these arrays starts with one element at index 0.
    ''' </summary>
    Dim Vetor_Dados_Anterior(0) As String

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container may be Nothing, so it is checked before it is disposed.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this runs in Finally, the base form is still disposed even if
            ' components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
