' Holds the state of the service-order products form and builds and disposes it. ADODB recordsets,
' option flags, percentages kept as text and two one-slot arrays are created with each form
' instance. The constructor builds the designer controls, and Dispose releases the component
' container before the base Form's own disposal.
Imports PDV.CONTROLLER
Imports ADODB

Imports Mivorio.Framework.Configuracoes
Imports Mivorio.Framework.PDV
Imports Mivorio.Framework.Controles
Imports Mivorio.Framework.Documentos
Imports Mivorio.PDV.Componentes

Imports Mivorio.Framework.Power
Imports Mivorio.Modulos.ICMS
Imports Mivorio.Modulos.PIS
Imports Mivorio.Modulos.COFINS

Imports Mivorio.Framework.SuporteOnline
Imports Mivorio.Framework.ViaCEP
Imports Mivorio.Framework.Diversos
Imports prj_PDV.Faturamento.Produtos.ICMS
Imports prj_PDV.Faturamento.Produtos
Imports Mivorio.Framework.Financeiro
Imports Mivorio.Framework.ComboBoxes
Imports prj_PDV.Faturamento.Produtos.Venda

Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

#Region "Variveis"

    Public MoedaCliente As New Financeiro.Moedas.Moeda

    ''' <summary>
    ''' Each recordset is created unopened with the form, so it has no rows until code opens it.
    ''' </summary>
    Private TbOrdem_ServicoItens As ADODB.Recordset = New ADODB.Recordset
    Private TbOrdem_Servico_Total As ADODB.Recordset = New ADODB.Recordset

    Private TbPermissoes As ADODB.Recordset = New ADODB.Recordset

    Private X_Cod_Identificacao_OBS As Boolean = False

    Private Pr_Maximo_Desconto_Promocao As String = "0"

    Private X_Usa_Dados_Adicionais As Boolean = False

    Private Pr_Maximo_Desconto_Usuario As String = ""

    Private frm_Chamou_Item As String = ""

    Private Cod_Tabela_Preco_Validar As String = ""

    Private X_Gerar_Anotacao_Agenda_Compromisso_Individual_Produto_Data_Entrega As Boolean = False

    Private X_Permitir_Desconto_Condicao_Especial_Superior_Usuario As Boolean = False
    Private X_Pesquisa_Cod_Identificacao_Vinculado As Boolean = False

    ''' <summary>
    ''' An upper bound of 0 gives each array exactly one element at start.
    ''' </summary>
    Private Vetor_Dados_Atual(0) As String
    Private Vetor_Dados_Anterior(0) As String

    ''' <summary>
    ''' Stored as text with a comma decimal separator, so any parsing must use a culture that reads
    ''' "0,00" as zero.
    ''' </summary>
    Private Pr_Comissao_Vendedor As String = "0,00"
    Private X_Preco_Venda_Custo_Medio As Boolean = False

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The component container is released only on an explicit Dispose; when disposing is
            ' False, only base cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes sure the base Form is disposed even if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
