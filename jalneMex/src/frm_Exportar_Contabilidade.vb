' Declares the controls and shared state of a Windows form whose layout is built by
' InitializeComponent, called from the constructor. The fields hold text boxes, labels, buttons,
' check lists, a tree view and group boxes, plus lists of accounting entries and integrations and
' public start and end times with a time span.
Imports Componentes = nMivorio.Tools.Componentes
Imports Funcoes = nMivorio.Tools.Funcoes
Imports nMivorio_NFe
Imports nMivorio.Configuracoes
Imports nMivorio.Utils
Imports Mivorio.GeradorArquivoTexto

Imports nMivorio.Integradores
Imports jalneMex.BD
Imports jalneMex.Contabilidade

Imports nMivorio.IntegracaoContabil

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if releasing the component container throws.
        Try
            ' The container is released only on explicit disposal; on the finalizer path
            ' (disposing False) managed objects must not be touched, and components may be Nothing
            ' if no designer components were added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Filial As System.Windows.Forms.Label
    Friend WithEvents btn_Filial As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_Filial As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Empresa As System.Windows.Forms.Label
    Friend WithEvents btn_Empresa As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_Empresa As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ckd_Opcoes As System.Windows.Forms.CheckedListBox
    Friend WithEvents txt_NrDocumento_Inicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_NrDocumento_Final As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lbl_SerieNF As System.Windows.Forms.Label
    Friend WithEvents btn_SerieNF As System.Windows.Forms.Button
    Friend WithEvents txt_SerieNF As System.Windows.Forms.TextBox
    Friend WithEvents grp_Lcto_Contabil As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Which items are checked here is read from the control itself, so its state lives in the
    ''' form, not in a separate field.
    ''' </summary>
    Friend WithEvents ckd_Origem_Lcto_Contabil As System.Windows.Forms.CheckedListBox
    Friend WithEvents ckb_Selecionar_Todos As System.Windows.Forms.CheckBox
    Friend WithEvents grp_Lancamentos As System.Windows.Forms.GroupBox

    Private X_Contabiliza_Outra_Filial As Boolean = False

    ''' <summary>
    ''' Both lists are created at construction, so they start empty rather than Nothing.
    ''' </summary>
    Private ListaDeLancamentos As New List(Of Contabilidade.LancamentoContabil)
    Dim Integracao As New List(Of IntegracaoCtb)

    Public Nr_Registro_Atual As Long
    Public Nr_Registro As Long

    Public X_Integrar_Documentos_Referenciados As Boolean = False
    Public X_Integrar_Conta_Contabil_Detalhamento As Boolean = False

    ''' <summary>
    ''' Until assigned, these DateTime fields hold DateTime.MinValue and the TimeSpan holds zero.
    ''' </summary>
    Public t_inicioArquivo As DateTime
    Public t_fimArquivo As DateTime
    Public t_diferencaArquivo As TimeSpan

    ''' <summary>
    ''' InitializeComponent must run first; until it does, every WithEvents control field is
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
