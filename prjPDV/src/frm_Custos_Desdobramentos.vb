' Declares the designer-side fields and form-level state of a Windows Forms dialog, along with its
' constructor and disposal. Toolbar menu items, grid columns, text boxes, labels and status-bar
' labels are held as WithEvents fields, so handlers in other parts of this partial class can
' attach to them with Handles clauses. The form also owns three ADODB recordsets plus code, row
' and flag variables that its methods share. The constructor must build the controls before any of
' these fields is used, and Dispose releases the component container before the base form.
Imports nMivorio.TabOrder
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.BD.ClientServicesBd
Imports System.Data.SqlClient
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Utilitarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Custos_Desdobramentos
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means assigning a new instance to one of these fields moves every Handles-bound
    ''' handler to the new object.
    ''' </summary>
    Friend WithEvents btn_Pesq_ContasPagar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Pesq_ContasReceber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Pesq_CaixaDiario As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Pesq_Transferencias As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CD_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_CENTRO_CUSTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_CENTRO_CUSTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_LANCAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_COMPETENCIA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_PERCENTUAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_CUSTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ed_VlTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_DtPagamento As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lbl_Conta_Gerencial As System.Windows.Forms.Label
    Friend WithEvents btn_Conta_Gerencial As System.Windows.Forms.Button
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents txt_Conta_Gerencial As System.Windows.Forms.TextBox
    Friend WithEvents stb_Usuarios As System.Windows.Forms.StatusStrip
    Friend WithEvents ed_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_GerarDesdobramentoOrigem As System.Windows.Forms.ToolStripMenuItem

#Region "Variaveis"
    ''' <summary>
    ''' Each form instance creates its own three recordsets when it is constructed. They are not
    ''' ADO-opened here, and Dispose below does not touch them.
    ''' </summary>
    Dim TbDesdobramento As New ADODB.Recordset
    Dim TbDesdobramentoTotal As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset

    ''' <summary>
    ''' Integer and Long fields start at 0 until code assigns them.
    ''' </summary>
    Dim Linha_Atual             As Integer
    ''' <summary>
    ''' Starting as String.Empty rather than Nothing means equality tests and Length checks on this
    ''' field cannot hit a null reference.
    ''' </summary>
    Dim frm_Chamou_Custo        As String = String.Empty
    ''' <summary>
    ''' All of these Boolean flags start False, so the related behaviour stays off until code sets
    ''' them.
    ''' </summary>
    Dim X_Deduzir_Desconto_Custo_CR As Boolean = False
    Dim X_Deduzir_Desconto_Custo_CP As Boolean = False
    Dim Cd_Origem As Long
    Dim Cd_Lancamento As Long
    Dim Nr_Regime_Apuracao_Custo As Integer
    'PARAMETRO SPV
    Dim X_Sugerir_Data_Lancamento_Desdobro_Igual_Lcto_Origem As Boolean = False
#End Region

    ''' <summary>
    ''' The WithEvents control fields remain Nothing until InitializeComponent runs, so it has to
    ''' come first in the constructor.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' The disposing check keeps the finalizer path from touching other managed objects.
            ' The null check covers forms whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
