' Holds the state of a Windows Forms window: ADODB recordsets, boolean option flags with their
' starting values, text and numeric settings, and integer codes shared by every instance. The
' constructor builds the designer controls. Dispose releases the designer component container and
' then always runs the base form teardown.
Imports ADODB

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

#Region "PROPRIEDADES"

    ''' <summary>
    ''' Each form instance gets its own three Recordset objects, created by New as the form is
    ''' constructed.
    ''' </summary>
    Dim TbNotaEmitida As New Recordset
    Dim TbNotaEmitida_Total As New Recordset
    Dim TbPermissoes As New Recordset


    Dim X_Solicita_MSG_Cancelamento As Boolean = False
    Dim X_Contra_Nota As Boolean = False
    Dim Numero_Casas_Decimais_Vl_Unitario As Integer = 7

    ''' <summary>
    ''' Being Public, this TextBox can be read or set from outside the form; it is created with the
    ''' instance.
    ''' </summary>
    Public txt_Origem As New TextBox

    Dim X_Finaliza_Entrada_TRF_Usuario As Boolean = False
    Dim X_Recepcao_NFE_Eventos As Boolean = False
    Dim X_Transferencia_Financeira_Devolucao As Boolean = False
    Dim Nr_Metodo_Adiantamento_Devolucao As Long = 0
    Dim X_Baixar_Financeira_Devolucao As Boolean = False

    Dim X_Conferencia_Produto_Tipo_Documento As Boolean = False
    Dim X_Conferencia_Produto As Boolean = False


    Dim X_Ajustar_Data_Hora_Saida As Boolean = False

    Dim X_Alertar_Volume_Nota_Esta_Zerado As Boolean = False


    Dim X_Validar_Melhor_Forma_Pagamento As Boolean = False

    Dim X_Alerta_Produto_Inativo_Outras_Notas As Boolean = False
    ''' <summary>
    ''' Unlike most flags here, this one and the next start as True.
    ''' </summary>
    Dim X_Buscar_Forma_Pagamento As Boolean = True
    Dim X_Buscar_Carteira As Boolean = True
    Dim X_Valor_Unitario_Rateio As Boolean = False

    Dim X_Gravar_Serie_ao_Digitar As Boolean = False
    Dim X_Importar_VlFrete_Devolucao As Boolean = True

    Dim X_Zerar_Frete_Documento_Origem As Boolean = False

    Dim X_Utiliza_Destino_Operacao As Boolean = False

    Dim X_Gera_Regra_OBS_Emissao_Entrada As Boolean = False
    Dim X_Atualiza_Data_Ultima_Compra As Boolean = False
    Dim Ds_UF_Entidade As String = String.Empty

    Dim X_Utilizar_Grade_Tributaria_Transferencia_Entrada As Boolean = False
    Dim X_Digitacao_Retroativa As Boolean = False

    ''' <summary>
    ''' Shared means one copy serves all form instances; since these are not Const, a reassignment
    ''' would be seen by every instance.
    ''' </summary>
    Shared TOTALIZADO_NF As Integer = 1

    Shared STATUS_PENDENTE As Integer = 1
    Shared STATUS_FATURADO As Integer = 2
    Shared STATUS_CANCELADO As Integer = 4
    Shared DOCUMENTO_IMPORTADO As Integer = 99
    Shared NUMERO_ZERO As Integer = 0
    Shared APRAZO As Integer = 1
    Dim Ds_URL_Armazena_XML As String = "http://licencas.example/nArmazenaXML"
    Dim X_Bloquear_Edicao_Dados As Boolean = False


    Dim Pr_Cota_Capital As String = ""
    Dim Nr_Serie_Padrao_NF As String = ""

    Dim X_Devolucao_Servicos As Boolean = False
    Dim X_Utiliza_Abreviatura_Un_Conversao As Boolean = False


    Dim Desc_Marca As String = String.Empty
    Dim Desc_Especie As String = String.Empty


    Dim Al_PIS As String = "0"
    Dim Al_COFINS As String = "0"
    Dim Cod_Cliente_Padrao As String = String.Empty
    Dim Nr_Ind_Pres As Integer = 0

    ''' <summary>
    ''' Declared with upper bound 0, each array holds exactly one element, index 0, starting as
    ''' Nothing; holding more needs a ReDim.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String
    Dim Dt_Servidor_Documento_Fatura As String = String.Empty

    Dim X_Venda_Ordem_Documento_Fatura As Boolean = False
    Dim X_Exportacao_Documento_Fatura As Boolean = False
    Dim X_Movimenta_Limite_Credito_Documento_Fatura As Boolean = True

    Dim X_CreditoICMS As Boolean = False
    Dim X_CreditoIPI As Boolean = False

    Dim X_Simples_Remessa As Boolean = False

    Dim X_Cupom_Referenciado As Boolean = False

    Dim Cod_Tipo_Devolucao As Integer = 0

    Dim X_GERA_FIN_CP As Boolean = False
    Dim X_GERA_FIN_CR As Boolean = False
    Dim X_GERA_DEBITO_ENTREGA As Boolean = False
#End Region

    ''' <summary>
    ''' Field initializers above run before this body, so the flags already hold their defaults when
    ''' InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the call comes from finalization and the managed components
            ' are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form still releases its resources even if
            ' components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

End Class
