' Declares the designer half of a Windows Forms form, with status-bar labels, toolbar buttons and
' an ID label exposed WithEvents so Handles clauses can bind to them. It also holds ADODB
' recordsets and private fields for the form's working state. The constructor builds the controls,
' and Dispose releases the component container before the base form.
Imports ADODB
Imports CrystalDecisions
Imports System.Runtime.InteropServices
Imports Pririro.BemaFI32
Imports MRG.Controls.UI
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Orcamentos_Parcelas
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_ID As System.Windows.Forms.Label
    Friend WithEvents btn_Historico_Alteracoes As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Excluir_Multiplo As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Each recordset is created along with the form, so these fields start out non-Nothing.
    ''' </summary>
    Private TbOrcamentoParcelas As New ADODB.Recordset
    Private TbOrcamento_Total As New ADODB.Recordset
    Private TbPermissoes As New ADODB.Recordset
    Private Linha_Atual As Integer

    Private iTopRow As Integer

    Private Vl_Parcela_Localizada As String
    Private frm_Chamou_Parcelas As String

    ''' <summary>
    ''' The minimum installment value is kept as a string that defaults to "0".
    ''' </summary>
    Private Vl_Minimo_Parcela As String = "0"

    Private X_Validar_Melhor_Forma_Pagamento As Boolean = False


    ''' <summary>
    ''' An upper bound of 0 gives each array one element, initially Nothing.
    ''' </summary>
    Private Vetor_Dados_Atual(0) As String
    Private Vetor_Dados_Anterior(0) As String

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures MyBase.Dispose still runs if disposing the components throws.
        Try
            ' The components are released only on explicit disposal, and only if the container was
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
