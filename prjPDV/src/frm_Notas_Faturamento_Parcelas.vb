' Holds the form-level state for an installment form: three ADODB recordsets, row-tracking
' integers, Boolean flags, string buffers and the designer-declared controls. The constructor
' builds the controls, and Dispose releases the designer's component container before the base
' form tears itself down.
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Utilitarios

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Notas_Faturamento_Parcelas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each recordset is created together with the form instance, so it already exists before any
    ''' method of the form runs.
    ''' </summary>
    Dim TbNotaFaturamentoParcelas As New ADODB.Recordset
    Dim TbNotaFaturamento_Total As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset
    ''' <summary>
    ''' These integers start at zero and keep that value until some code assigns them.
    ''' </summary>
    Dim Linha_Atual As Integer
    Dim iTopRow As Integer
    Dim Vl_Parcela_Localizada As String
    Dim X_Validar_Melhor_Forma_Pagamento As Boolean = False
    Dim frm_Detalhamento As String = ""
    Dim Dados_Cabecalho As New Dados_Cabecalho
    Dim X_Deduzir_Desconto_Financeiro As Boolean = False
    ''' <summary>
    ''' Declaring with upper bound 0 gives each array exactly one element, and that element starts
    ''' as Nothing.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String
    Dim Cod_OS_Vinculado As String = String.Empty
    Dim X_Gerar_Parcelas_DT_Entrega As Boolean = False
    Dim Dt_Entrega As String = String.Empty

    ''' <summary>
    ''' InitializeComponent runs first, so the controls declared below are assigned before the
    ''' constructor returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base Dispose still runs even if disposing the component
        ' container throws.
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

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and those bindings move to the new
    ''' object whenever a field is reassigned.
    ''' </summary>
    Friend WithEvents btn_Duplicata As ToolStripButton
    Friend WithEvents ed_VlLancamento As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents dtp_Vencimento As DateTimePicker
    Friend WithEvents stb_Usuarios As StatusStrip
    Friend WithEvents ed_DtCadastro As ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As ToolStripStatusLabel
    Friend WithEvents txt_Intervalos_Pagamento As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents lbl_ID As Label
    Friend WithEvents btn_Historico_Alteracoes As ToolStripButton
    Friend WithEvents lbl_Carteira As Label
    Friend WithEvents btn_Carteira As Button
    Friend WithEvents Label13 As Label
    Friend WithEvents txt_Carteira As TextBox
    Friend WithEvents btn_Excluir_Multiplo As ToolStripButton
End Class
