' Partial Windows Forms class that holds the form's disposal logic, its connection and information
' controls, and the state it carries: lists of accounting entries and integrations, record
' counters, option flags and timing values. The constructor calls InitializeComponent.
Imports nMivorio.IntegracaoContabil
Imports nMivorio.IntegradorSicca
Imports nMivorio.IntegradorAccera
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True) and only
            ' when it has been created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblConexaoBanco As System.Windows.Forms.Label
    Friend WithEvents btnConexao As System.Windows.Forms.Button
    Friend WithEvents txtConexao As System.Windows.Forms.TextBox
    Friend WithEvents btnInformacao As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Both lists are created empty with the form, so items can be added without a null check.
    ''' </summary>
    Private ListaDeLancamentos As New List(Of Contabilidade.LancamentoContabil)
    Private Integracao As New List(Of IntegracaoCtb)


    Public Nr_Registro_Atual As Long
    Public Nr_Registro As Long
    ''' <summary>
    ''' These flags start False and, being Public, can be set from outside the form.
    ''' </summary>
    Public X_Integrar_Documentos_Referenciados As Boolean = False
    Public X_Integrar_Conta_Contabil_Detalhamento As Boolean = False
    Public t_inicioArquivo As DateTime
    Public t_fimArquivo As DateTime
    Public t_diferencaArquivo As TimeSpan
    Private NomeTela As String = String.Empty
    Private atualizaProdutoSaida As Boolean
    Private saidaProdutoReferencia As Boolean
    Private Codigo_Filial_Mivorio_Tributario As String
    Private CodigoEmpresaMivorioTributario As Integer
    Private integrarProdutoPorReferencia As Boolean

    Public Sub New()
        InitializeComponent()

    End Sub

End Class
