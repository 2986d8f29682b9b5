' Declares the form's shared state as fields initialised at construction: ADODB recordsets,
' DataSet and BindingSource pairs, and many flags, amounts and codes with fixed defaults. The
' constructor only runs InitializeComponent, so these defaults hold when the form first appears.
' Dispose releases the designer component container before the base form tears itself down.
Imports System.Data.OleDb


Imports ADODB
Imports nMivorio.TabOrder

Imports MRG.Controls.UI

Imports System.Drawing.Printing

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Dim TbCabecalho As New ADODB.Recordset
    ''' <summary>
    ''' Each recordset is a new ADODB.Recordset owned by this form instance, so separate form
    ''' instances never share a cursor.
    ''' </summary>
    Dim TbItens As New ADODB.Recordset
    Dim TbTotais As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset

    Dim Ds_Contas_AReceber As New DataSet
    Dim Bs_Contas_AReceber As New BindingSource

    ''' <summary>
    ''' Amounts and percentages in this block are stored as strings, so any arithmetic has to
    ''' convert them first.
    ''' </summary>
    Dim Vl_Unitario_Condicao_Especial As String = "0"

    Dim X_Valida_Estoque_Gerar_Pedido As Boolean = False
    Dim Pr_Maximo_Desconto_Promocao As String = "0"
    ''' <summary>
    ''' These two default to an empty string rather than "0", and CDbl("") throws
    ''' InvalidCastException, so they cannot be converted before a value is assigned.
    ''' </summary>
    Dim Vl_Desconto_Itens As String = ""
    Dim Pr_Maximo_Desconto_Usuario As String = ""

    Dim X_Fluxograma_Situacoes As Boolean = False

    Dim Cod_Almoxarifado_Padrao As String = ""

    Dim X_Finalizar_Orcamento_Gerar_Pedido As Boolean = False

    Dim X_Atualizar_Orcamento_Vencido As Boolean = False

    Dim X_Validar_Comissao_Tabela_Preco As Boolean = False

    Dim Ds_Especie_NFE As String = ""
    Dim Ds_Marca_NFE As String = ""

    ''' <summary>
    ''' This flag and the next few start as True, unlike most flags here, which start as False.
    ''' </summary>
    Dim X_Validar_Desconto_Vl_Minimo_Venda As Boolean = True
    Dim Cod_Tabela_Preco_Validar As String = ""

    Dim X_Exibir_Margem As Boolean = True
    Dim X_Copiar As Boolean = True

    Dim X_Sugerir_OBS_NF As Boolean = True

    Dim Pr_Indice_Forma_Pagamento As String = ""
    Dim Nr_Metodo_Calculo_Indice_Forma_Pagamento As String = ""

    Dim X_Regra_OBS_Gerar_NF As Boolean = False
    Dim X_Utiliza_Custo_Digitado As Boolean = False

    Dim X_Habilitar_Comissao As Boolean = False

    Dim Nr_Indicador_Desconto As Integer = 0

    Dim Vl_Frete As String = "0"

    ''' <summary>
    ''' CStr(0) produces the string "0", the same value the other amount fields use as their
    ''' default.
    ''' </summary>
    Dim Aliquota_INSS As String = CStr(0)
    Dim Aliquota_IRRF As String = CStr(0)
    Dim Aliquota_CSLL As String = CStr(0)

    Dim X_Obrigatorio_Informar_Tipo_Orcamento As Boolean = False
    Dim X_Cancelar_Nota_Fiscal_Vinculada As Boolean = False

    Dim Cod_Tipo_Orcamento_Padrao As String = ""
    Dim Ds_Tipo_Orcamento_Padrao As String = ""

    ''' <summary>
    ''' Day counts are held as Long rather than String, so they can be compared directly.
    ''' </summary>
    Dim Nr_Dias_Validar_Vencimento As Long = 0
    Dim X_Validar_Vencimento As Boolean = False

    Dim Nr_Registro_Ultimas_Vendas As String = ""

    Dim Cd_Transportador_Redespacho As String = String.Empty

    Dim X_Obrigar_Indicador_Venda As Boolean = False
    Dim X_Metodo_Calculo_Margem As Boolean = False

    Dim Cod_Frete_Padrao As String = String.Empty

    Dim X_Bloquear_Lcto_Dias_Venda_Vencido As Boolean = False

    Dim X_Usa_Desconto_Valor As Boolean = False

    Dim X_Atualizar_Valores_Tabela_Preco As Boolean = False

    Dim X_Calcula_Qtde_Peso_Item As Boolean = False

    Dim Cd_FrPagamento As String = String.Empty
    Dim Cd_Carteira As String = String.Empty

    Dim Nr_Dias_Verificar_Ultima_Venda As Long = 0

    Dim X_Exibir_Pendecia_Financeira_Orcamentos As Boolean = False
    Dim X_Permitir_Desconto_Condicao_Especial_Superior_Usuario As Boolean = False

    Dim X_Pesquisa_Cod_Identificacao_Vinculado As Boolean = False

    Dim Dt_Servidor As String = ""

    Dim X_Gerar_Codigo_Nome_Obs_NF As Boolean = False

    Dim X_Atualiza_Valor_Unitario_Vencimento As Boolean = True

    Dim X_Faturamento_Rapido As Boolean = False

    Dim X_Deduzir_Desconto_Financeiro As Boolean = False

    Dim X_Conferencia As Boolean = False

    ''' <summary>
    ''' ColorTranslator.FromHtml turns the hex text into a Color once, when the form is constructed.
    ''' </summary>
    Dim Cor_Promocao As System.Drawing.Color = ColorTranslator.FromHtml("#EBEBEB")

    Dim Ds_Pesquisa_Item As New DataSet
    Dim Bs_Pesquisa_Item As New BindingSource

    ''' <summary>
    ''' Dim with (0) creates an array with one element at index 0, so holding more values requires
    ''' ReDim.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String

    Dim Vetor_Dados_Atual_Itens(0) As String
    Dim Vetor_Dados_Anterior_Itens(0) As String

    ''' <summary>
    ''' These public fields can be read and set from outside the form, and each holds a number as
    ''' text with a default of "0".
    ''' </summary>
    Public Nr_Largura_Minima_Produto As String = "0"
    Public Nr_Altura_Minima_Produto As String = "0"
    Public Nr_Metro_Quadrado_Minimo_Produto As String = "0"

    Public Cod_LancamentoNFVenda As String = String.Empty

    Dim X_Exibir_Adiantamento_Cliente As Boolean = False

    Dim X_Preco_Venda_Custo_Medio As Boolean = False

    Dim X_Alterou_FrPgto As Boolean = False

    Dim Al_PIS As String = "0"
    Dim Al_COFINS As String = "0"

    ''' <summary>
    ''' This public field starts empty, so an empty value cannot be told apart from one that was
    ''' never assigned.
    ''' </summary>
    Public Cd_Usuario_Autorizou As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components can be Nothing when the designer created no container, and the check
            ' keeps Dispose from throwing in that case.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally, so the base form is disposed even when components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
