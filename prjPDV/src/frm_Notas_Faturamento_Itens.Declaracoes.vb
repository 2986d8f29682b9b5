' Holds the form-level state of the billing-note items form: three ADO recordsets, a default
' warehouse code and description, permission and behaviour flags, discount limits, tax rates and
' two string arrays. The constructor builds the designer controls, and Dispose releases the
' designer component list before the base form's own cleanup.
Imports nMivorio
Imports nMivorio.ConectorGNRE
Imports nMivorio.ConectorGNRE.DTO
Imports nMivorio.ConectorUnimake
Imports nMivorio.DAO
Imports nMivorio.Empresarial
Imports nMivorio.SATCFe
Imports TalneTix.BD
Imports TalneTix.Repositorio
Imports Mivorio.TEF
Imports TalneTix.Utilitarios
Imports TalneTix.DAO
Imports prj_PDV.Empresarial.BD

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Private TbNotaFaturamentoItens As ADODB.Recordset = New ADODB.Recordset
    ''' <summary>
    ''' Each recordset is created at declaration, so these fields are never Nothing when the form
    ''' first uses them.
    ''' </summary>
    Private TbNotaFaturamento_Total As ADODB.Recordset = New ADODB.Recordset
    Private TbPermissoes As ADODB.Recordset = New ADODB.Recordset
    Private Cod_Almoxarifado_Padrao As String = ""
    Private Ds_Almoxarifado_Padrao As String = ""
    Private X_Permitir_Usuario_Almoxarifado As Boolean = True
    Private X_Cod_Identificacao_OBS As Boolean = False
    ''' <summary>
    ''' The promotion discount limit starts as the text "0", while the user limit starts empty.
    ''' </summary>
    Private Pr_Maximo_Desconto_Promocao As String = "0"
    Private Pr_Maximo_Desconto_Usuario As String = ""
    Private X_Altera_Valor_Faturamento As Boolean = True
    Private Cod_Tabela_Preco_Validar As String = ""
    Private Ds_OBS_Grade_Tributaria As String = String.Empty
    ''' <summary>
    ''' These String fields are set from the integer 0, so each starts as the text "0" through
    ''' implicit conversion.
    ''' </summary>
    Private Al_PIS As String = 0
    Private Al_COFINS As String = 0
    Private X_Pesquisa_Cod_Identificacao_Vinculado As Boolean = False
    Private Cod_Vendedor_Indicador As String = ""
    Private X_Exibir_Dados_Estoque As Boolean = False
    Private X_Gerar_Observacao_Regra_Automatico As Boolean = False
    Private X_Permitir_Desconto_Condicao_Especial_Superior_Usuario As Boolean = False

    ''' <summary>
    ''' Each array starts with a single slot at index 0, which holds Nothing.
    ''' </summary>
    Private Vetor_Dados_Atual(0) As String
    Private Vetor_Dados_Anterior(0) As String

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' Managed components are released only on an explicit Dispose call (disposing True),
            ' and only when the designer created the component list.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
