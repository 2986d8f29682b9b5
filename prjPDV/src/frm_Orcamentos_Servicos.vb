' Partial class of a Windows Forms form that declares designer-managed controls for service quote
' entries, plus the state its other methods share. The controls cover department and
' sub-department lookups, a price table, width, height and square-metre labels, discount and ISS
' rate fields, and a grid whose columns hold item, service, quantity, unit and total values. The
' form-level fields are ADODB recordsets, decimal-place counts, current and previous data arrays,
' and public minimum dimensions held as strings. Any method in the class can read or change these
' fields.
Imports System.Math
Imports ADODB.DataTypeEnum
Imports Mivorio.Empresarial

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Orcamentos_Servicos
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base Dispose run even if disposing the component container
        ' throws.
        Try
            ' Components are freed only on an explicit dispose, not on the finalizer path. The
            ' container is Nothing when the designer has added no components.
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
    ''' Declaring these WithEvents lets methods marked Handles receive their events. Handlers follow
    ''' the field automatically when it is reassigned.
    ''' </summary>
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents dgv_Detalhamento As System.Windows.Forms.DataGridView
    Friend WithEvents txt_AliquotaISS As System.Windows.Forms.TextBox
    Friend WithEvents lab_ISS As System.Windows.Forms.Label
    Friend WithEvents btn_TabelaPreco As System.Windows.Forms.Button
    Friend WithEvents lbl_Tabela_Preco_Nome As System.Windows.Forms.Label
    Friend WithEvents lbl_Tabela_Preco As System.Windows.Forms.Label
    Friend WithEvents lbl_SubDepartamento As System.Windows.Forms.Label
    Friend WithEvents btn_SubDepartamento As System.Windows.Forms.Button
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txt_SubDepartamento As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Departamento As System.Windows.Forms.Label
    Friend WithEvents btn_Departamento As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_Departamento As System.Windows.Forms.TextBox
    Friend WithEvents lbl_NrAltura As System.Windows.Forms.Label
    Friend WithEvents lbl_NrLargura As System.Windows.Forms.Label
    Friend WithEvents lbl_NrMetro_Quadrado As System.Windows.Forms.Label
    Friend WithEvents lbl_NrMetro_Quadrado_Calculado As System.Windows.Forms.Label
    Friend WithEvents txt_VlUnitario_Moeda As System.Windows.Forms.TextBox
    Friend WithEvents lab_VlUnitario_Moeda As System.Windows.Forms.Label
    Friend WithEvents ed_VlTotal_Moeda As System.Windows.Forms.TextBox
    Friend WithEvents lab_VlTotal_Moeda As System.Windows.Forms.Label
    Friend WithEvents label_VlTotalDesconto As System.Windows.Forms.Label
    Friend WithEvents ed_VlDesconto As System.Windows.Forms.TextBox
    Friend WithEvents txt_VlDesconto As System.Windows.Forms.TextBox
    Friend WithEvents label_VlDesconto As System.Windows.Forms.Label
    Friend WithEvents lbl_PrDesconto_Cascata As System.Windows.Forms.Label
    Friend WithEvents txt_PrDesconto As System.Windows.Forms.TextBox
    Friend WithEvents label_PrDesconto As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btn_Excluir As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' These columns belong to dgv_Detalhamento. Each value is paired with a _MOEDA counterpart, so
    ''' both amounts can be shown side by side.
    ''' </summary>
    Friend WithEvents CD_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_SERVICO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_SERVICO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_DEPARTAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_SUBDEPARTAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO_MOEDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_MOEDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cancelado As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' InitializeComponent must run before any control field is touched, because those fields are
    ''' Nothing until it assigns them.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Each form instance creates these recordsets when it is constructed. They are shared by every
    ''' method of the class rather than being opened per call.
    ''' </summary>
    Dim TbOrcamentoServicos As New ADODB.Recordset
    Dim TbOrcamento_Total As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset
    Dim Linha_Atual As Int32
    Dim iTopRow As Integer
    Dim Numero_Casas_Decimais_Quantidade As Integer
    Dim Numero_Casas_Decimais_Vl_Unitario As Integer
    ''' <summary>
    ''' These strings start as "" so comparisons and concatenation never meet Nothing.
    ''' Vl_Ultima_Cotacao has no initializer and stays Nothing until it is assigned.
    ''' </summary>
    Dim Pr_Indice_Forma_Pagamento As String = ""
    Dim Nr_Metodo_Calculo_Indice_Forma_Pagamento As String = ""
    Dim Vl_Ultima_Cotacao As String
    Dim X_Bloquear_Janela_Orcamento As Boolean = False
    Dim Cod_Vendedor_Indicador As String = ""
    ''' <summary>
    ''' The minimum dimensions are public strings defaulting to "0", so other forms can read or set
    ''' them before use.
    ''' </summary>
    Public Nr_Largura_Minima_Produto As String = "0"
    Public Nr_Altura_Minima_Produto As String = "0"
    Public Nr_Metro_Quadrado_Minimo_Produto As String = "0"

    Dim X_PDV As Boolean


    ''' <summary>
    ''' New String(0) {} builds a one-element array whose upper bound is 0 and whose single element
    ''' is Nothing. These arrays therefore start with Length 1, never as Nothing.
    ''' </summary>
    Dim Vetor_Dados_Atual() As String = New String(0) {}
    Dim Vetor_Dados_Anterior() As String = New String(0) {}

    ''' <summary>
    ''' Like X_PDV, this Boolean defaults to False until code sets it.
    ''' </summary>
    Dim X_Tipo_Alteracao As Boolean

End Class
