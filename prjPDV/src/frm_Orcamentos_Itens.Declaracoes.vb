' Defines the state of a Windows form: three ADODB recordsets created along with the form, strings
' that hold default, discount, commission, tax-rate and minimum-size values, and Boolean switches,
' all private except the three minimum-size fields.
Imports System.Data.SqlClient
Imports Mivorio.Empresarial.BD.Tabelas
Imports Mivorio.Empresarial.Design.Caminhos
Imports Mivorio.Empresarial.Design.Controle
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Private TbOrcamentoItens As New ADODB.Recordset
    Private TbOrcamento_Total As New ADODB.Recordset
    Private TbPermissoes As New ADODB.Recordset

    ''' <summary>
    ''' Numeric-looking settings are stored as strings. Some start as "0" and others as "", so code
    ''' reading them must handle both starting values.
    ''' </summary>
    Dim Cod_Almoxarifado_Padrao As String = "" : Dim Ds_Almoxarifado_Padrao As String = ""
    Dim X_Permitir_Usuario_Almoxarifado As Boolean = True
    Dim Vl_Unitario_Condicao_Especial As String = "0"
    Dim Pr_Maximo_Desconto_Promocao As String = "0"
    Dim X_Cod_Identificacao_OBS As Boolean = False : Dim X_Sugerir_OBS_NF As Boolean = True
    Dim Pr_Maximo_Desconto_Usuario As String = ""
    Dim Pr_Comissao_Item As String = ""
    Dim X_Validar_Comissao_Tabela_Preco As Boolean = False
    Dim Nr_Registro_Ultimas_Vendas As String = ""
    Dim Cod_Tabela_Preco_Validar As String = ""
    Dim Pr_Indice_Forma_Pagamento As String = ""
    Dim Nr_Metodo_Calculo_Indice_Forma_Pagamento As String = ""
    Dim X_Utiliza_Custo_Digitado As Boolean = False
    Dim Cod_Vendedor_Indicador As String = ""
    Dim Cod_CME As String = "" : Dim Ds_CME As String = ""
    Dim Ds_UF_Entidade As String = ""
    Dim Pr_Reducao_ICMS As String = "0"
    Dim Aliquota_Margem_ST As String = "0"
    Dim Aliquota_ICMS As String = "0"
    Dim Aliquota_ICMS_ST As String = "0"
    ''' <summary>
    ''' Assigning the Integer 0 to a String compiles only with Option Strict Off, and it stores "0".
    ''' </summary>
    Dim Al_PIS As String = 0
    Dim Al_COFINS As String = 0
    Dim X_Pesquisa_Cod_Identificacao_Vinculado As Boolean = False

    Dim X_Bloquear_Janela_Orcamento As Boolean = False
    Dim X_Permitir_Desconto_Condicao_Especial_Superior_Usuario As Boolean = False
    ''' <summary>
    ''' These three fields are Public, unlike the rest, so code outside the form can read and set
    ''' them.
    ''' </summary>
    Public Nr_Largura_Minima_Produto As String = "0"
    Public Nr_Altura_Minima_Produto As String = "0"
    Public Nr_Metro_Quadrado_Minimo_Produto As String = "0"

    ''' <summary>
    ''' In VB, (0) is the upper bound, so each array starts with one empty element rather than
    ''' Nothing.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String

    Dim X_Usa_Desconto_Valor As Boolean = False

    ''' <summary>
    ''' InitializeComponent builds the designer controls and must run before anything touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure MyBase.Dispose still runs if disposing the component
        ' container throws.
        Try
            ' The container is released only on explicit disposal, not during finalization, and it
            ' is skipped when no container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
