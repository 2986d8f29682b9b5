' Declares the form-level state of the service order form: a client currency, an exchange rate,
' ADODB recordsets, and parameter flags and rates that start with fixed defaults. The constructor
' builds the designer controls. Dispose releases the designer component container and then the
' base form.
Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Public MoedaCliente As New Financeiro.Moedas.Moeda
    Dim st As New StackTrace(True)
    ''' <summary>
    ''' Starts at 1, so the rate is neutral until another value is assigned.
    ''' </summary>
    Dim Vl_Cotacao As Decimal = 1
    Dim NomeTela As String = "da Ordem de Serviço"
    Dim TbOrdem_Servico As New ADODB.Recordset
    Dim TbOrdem_Servico_Total As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset

    '>>>> TabelaParamentro
    Dim Cod_Status_Pedido As String = ""
    Dim Cod_Tipo_Doc_Entrada As String = ""
    Dim Cod_Tipo_Doc_Devolucao As String = ""
    Dim X_OBS_Transporte As Boolean = False
    Dim Vl_Desconto_Itens As String = ""
    Dim X_Valida_Pendencia_Financeira_NF As Boolean = False
    Dim Dt_Servidor As String = ""
    Dim X_Cliente_Obrigatorio As Boolean = False
    Dim X_Finalizar_OS_Gerar_Orcamento As Boolean = True
    Dim X_Tecnico_Vendedor As Boolean = False
    Dim X_Regra_OBS_Gerar_NF As Boolean = False
    Dim X_Reprocessar_IRRF_NF As Boolean = False
    Dim X_Valida_Estoque_Materia_Prima As Boolean = False
    Dim X_Grava_Obs_Cadastro_Cliente_na_Obs_da_OS As Boolean = False
    Dim X_Gerar_Ordem_Producao_Somente_Produtos As Boolean = False
    Dim X_Bloquear_Lcto_Dias_Venda_Vencido As Boolean = False
    Dim Nr_Dias_Verificar_Ultima_Venda As Int64 = 0
    Dim Cd_Transportador_Redespacho As String = String.Empty
    Dim Cd_FrPagto_Padrao As String = ""
    Dim Cd_Carteira_Padrao As String = ""
    Dim Al_PIS As String = "0"
    Dim Al_COFINS As String = "0"
    ''' <summary>
    ''' The integer 0 is implicitly converted to the string "0", as in the next two fields.
    ''' </summary>
    Dim Aliquota_INSS As String = 0
    Dim Aliquota_IRRF As String = 0
    Dim Aliquota_CSLL As String = 0
    Dim X_Exibir_Pendecia_Financeira As Boolean = False
    Dim X_Deduzir_Desconto_Financeiro As Boolean = False
    ''' <summary>
    ''' New String(0) {} makes a one-element array (upper bound 0), not an empty one, and the same
    ''' holds for the next field.
    ''' </summary>
    Private Vetor_Dados_Atual As String() = New String(0) {}
    Private Vetor_Dados_Anterior As String() = New String(0) {}
    Private X_Pesquisa_Cod_Identificacao_Vinculado As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container is released only on an explicit Dispose call and only if it
            ' exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
