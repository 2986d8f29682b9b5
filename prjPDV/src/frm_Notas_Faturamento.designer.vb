Partial Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Private TbNotaFaturamento As ADODB.Recordset = New ADODB.Recordset
    Private TbNotaFaturamento_Total As ADODB.Recordset = New ADODB.Recordset
    Private TbPermissoes As ADODB.Recordset = New ADODB.Recordset
    Private X_Solicita_MSG_Cancelamento As Boolean = False

    Public txt_Origem As New System.Windows.Forms.TextBox With {.Text = "1"}
    Private X_Conferencia_Produto As Boolean = False
    Private X_Exibir_Pendecia_Financeira As Boolean = False
    Private X_Cancela_NFSE_Somente_Site As Boolean = False
    Public X_Adiciona_Forma_Pagamento_Parcela_XML_NFSE As Boolean
    Private X_Ajustar_Data_Hora_Saida As Boolean = False
    Private X_Validar_Melhor_Forma_Pagamento As Boolean = False

    Private Cod_Cidade_NFSe As String = ""

    Private X_Zerar_Itens_Entrega As Boolean = False
    Private X_Gerar_MSG_Simples_Nacional_Automatico As Boolean = False
    Private X_Gerar_Codigo_Nome_Obs_NF As Boolean = False
    Private X_Transportador_Obrigatorio As Boolean = False
    Private X_Veiculo_Obrigatorio As Boolean = False
    Private X_Permitir_Alterar_Desconto_Orcamento As Boolean = True
    Private X_Permitir_Copiar_NF_Venda As Boolean = True
    Private X_Faturar_Automaticamente As Boolean = False
    Private X_Imprimir_Boleto_Faturamento_Rapido As Boolean = False
    Private X_Validar_Credito_Pedido_Importado As Boolean = True
    Private X_Validar_Pendencia_Financeira_Pedido_Importado As Boolean = True
    Private X_Validar_Limite_Credito As Boolean = True
    Private X_Alertar_Volume_Nota_Esta_Zerado As Boolean = False
    Private X_Deduzir_Desconto_Financeiro As Boolean = False
    Private X_Enviar_Email_Notas_Faturamento As Boolean = False
    Private X_Gravar_Serie_ao_Digitar As Boolean = False
    Private X_Envio_Email_Automatico As Boolean = False
    Private X_Utiliza_Destino_Operacao As Boolean = False
    Private X_Solicitar_Baixa_Adiantamento_NFV As Boolean = True
    Private X_Reprocessar_IRRF_NF As Boolean = False
    Private X_Revalidar_Frete_Outros_Origem As Boolean = False
    Private X_Validar_Credito_Orcamento_Importado As Boolean = True
    Private X_Validar_Pendencia_Financeira_Orcamento_Importado As Boolean = True
    Private X_Gera_PDF_DANFE_Tabela_Auxiliar As Boolean = False
    Private X_Gera_Regra_OBS_Emissao_Entrada As Boolean = False
    Private Pr_Maximo_Desconto_Usuario As String = ""
    Private Pr_Desconto As String = ""
    Private X_Permite_Detalhar_Servicos As Boolean = True
    Private Vl_Base_GNRE_ST As String = ""
    Private VL_GNRE_ST As String = ""
    Private X_Digitacao_Retroativa As Boolean = False
    Private Ds_URL_Armazena_XML As String = "http://licencas.example/nArmazenaXML"
    Private Nr_CNPJ_Filial As String = ""
    Private Ds_Codigo_RPS As String = ""
    Private Nr_Documento_RPS As String = ""
    Private Cod_Lancamento_RPS As String = ""
    Private Vl_Desconto_Itens As String = ""
    Private Vl_Desconto_Servicos As String = ""
    Private Cod_Serie_Enviar_Dados_NFSE As Int64 = 0
    Private Nr_Serie_Padrao_NF As String = ""
    Private Nr_Dias_Verificar_Ultima_Venda As Int64 = 0
    Private X_Revalidar_Bloquear_Vendas_Prazo As Boolean = False
    Private X_Bloquear_Lcto_Dias_Venda_Vencido As Boolean = False
    Private Nr_Ind_Pres As Int32 = 0
    Private Cod_OS_Vinculado As String = String.Empty
    Private X_Gerar_Parcelas_DT_Entrega As Boolean = False
    Private Dt_Entrega As String = String.Empty
    Private Vetor_Dados_Atual(0) As String
    Private Vetor_Dados_Anterior(0) As String
    Private Dt_Servidor_Documento_Fatura As String = String.Empty
    Private X_Venda_Ordem_Documento_Fatura As Boolean = False
    Private X_Exportacao_Documento_Fatura As Boolean = False
    Private X_Movimenta_Limite_Credito_Documento_Fatura As Boolean = True
    Private Shared TOTALIZADO_NF As Integer = 1
    Private Shared STATUS_PENDENTE As Integer = 1
    Private Shared STATUS_FATURADO As Integer = 2
    Private Shared STATUS_CANCELADO As Integer = 4
    Private Shared DOCUMENTO_IMPORTADO As Integer = 99
    Private Shared NUMERO_ZERO As Integer = 0
    Private Shared APRAZO As Integer = 1


End Class
