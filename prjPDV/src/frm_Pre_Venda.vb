' Holds the designer-side declarations of the pre-sale form: its status bar, text boxes, labels
' and toolbar buttons, plus form-level state such as ADODB recordsets, default payment and
' customer codes, and tax rates kept as text. The constructor builds the controls through
' InitializeComponent, and Dispose releases the component container when the form is disposed.
Imports System.Math
Imports ADODB
Imports Mivorio.Empresarial.Bibliotecas.FuncoesGlobais
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.CompositeKey
Imports Mivorio.Empresarial.Entities.Mapped
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Repositorio
Imports Mivorio.Empresarial.Utilitarios.Helpers
Imports Mivorio.Empresarial.Utilitarios.Helpers.Rest

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_Pre_Venda
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone, and components is only disposed if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods declared with Handles receive this control's events, and Friend
    ''' makes the control reachable from anywhere in the same assembly.
    ''' </summary>
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents ed_VlProdutos As System.Windows.Forms.TextBox
    Friend WithEvents stb_Usuarios As System.Windows.Forms.StatusStrip
    Friend WithEvents ed_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents txt_Codigo As TextBox
    Friend WithEvents lbl_Cod As Label
    Friend WithEvents btn_Historico_Alteracoes As ToolStripButton
    Friend WithEvents btn_Copiar As ToolStripButton
    Friend WithEvents Label30 As Label
    Friend WithEvents txt_VlDesconto As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents ed_VlTotal_Descontos As TextBox
    Friend WithEvents btn_Nota As ToolStripButton
    Friend WithEvents txt_Tabela_Preco As TextBox
    Friend WithEvents btn_Tabela_Preco As Button
    Friend WithEvents lbl_Tabela_Preco As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txt_VlAcrescimo As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents ed_VlTotal_Acrescimo As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents ed_VlAcrescimo_Itens As TextBox
    Friend WithEvents Label35 As Label

#Region "Variáveis"
    ''' <summary>
    ''' Each form instance gets its own Recordset objects at construction, but they are not opened
    ''' here.
    ''' </summary>
    Dim TbNFEntrada As New Recordset
    Dim TbNFEntrada_Total As New Recordset
    Dim TbPermissoes As New Recordset
    Private X_PDV As Boolean

    Dim Vl_Desconto_Itens As String = ""
    Dim Vl_Acrescimo_Itens As String = ""
    Dim Cd_FrPagamento_Padrao As String = String.Empty
    Dim Ds_FrPagamento_Padrao As String = String.Empty
    Dim Cd_Carteira_Padrao As String = String.Empty
    Dim Cd_Cliente_Padrao As String = String.Empty
    Dim Cd_Transportador_Redespacho As String = String.Empty
    Dim Cd_Almoxarifado As String = ""
    ''' <summary>
    ''' Tax rates and reduction percentages are stored as text, and start as "0" so that numeric
    ''' conversion before they are loaded yields zero.
    ''' </summary>
    Dim Al_PIS As String = "0"
    Dim Al_COFINS As String = "0"
    Dim X_Exibir_Pendecia_Financeira As Boolean = False
    ''' <summary>
    ''' New String(0) {} creates a one-element array (upper bound 0) whose element is Nothing, not a
    ''' zero-length array.
    ''' </summary>
    Dim Vetor_Dados_Atual() As String = New String(0) {}
    Dim Vetor_Dados_Anterior() As String = New String(0) {}
    Dim X_Pesquisa_Cod_Identificacao_Vinculado As Boolean = False
    ''' <summary>
    ''' Public, so code outside the form can set it before the form is shown.
    ''' </summary>
    Public X_Usa_Desconto_Valor As Boolean = False

    Private Cod_CME As String = ""
    Private Ds_CME As String = ""
    Private Ds_UF_Entidade As String = ""
    Private Pr_Reducao_ICMS As String = "0"
    Private Pr_Reducao_ICMSST As String = "0"

    Private Aliquota_Margem_ST As String = "0"
    Private Aliquota_ICMS As String = "0"
    Private Aliquota_ICMS_ST As String = "0"
#End Region

    ''' <summary>
    ''' Field initializers above run before this body, so the recordsets and defaults already exist
    ''' when InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
