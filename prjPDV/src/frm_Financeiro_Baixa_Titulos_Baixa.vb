' A Windows Forms partial class that releases its designer components on dispose and holds the
' form-level state: two repositories over the shared connection ConexaoBd.CnBanco, ADODB
' recordsets, datasets with a binding source, an OleDb adapter and Boolean flags.
Imports System.Data.OleDb
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Bibliotecas.Utilitarios
Imports Mivorio.Empresarial.Repositorio.Financeiro
Imports Mivorio.Empresarial.Repositorio.Usuarios

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_Financeiro_Baixa_Titulos_Baixa
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component container
        ' throws.
        Try
            ' Managed components are released only on explicit disposal; when disposing is False
            ' they are skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label16 As Label

#Region "Repositorio de dados"

    ''' <summary>
    ''' Both repositories are built during field initialization, before the constructor body runs,
    ''' each wrapping its own RepositorioBaseAdodb over the same connection.
    ''' </summary>
    Private ReadOnly _repositorioUsuario As New UsuarioRepositorio(
            New Mivorio.Empresaria.DBO.Repositorios.RepositorioBaseAdodb(ConexaoBd.CnBanco))

    Private ReadOnly _repositorioFinanceiro As _
        New FinanceiroRepositorio(New Mivorio.Empresaria.DBO.Repositorios.RepositorioBaseAdodb(ConexaoBd.CnBanco))

#End Region

#Region "Declaração de variáveis do ambiente."


    Dim TbFinanceiroBaixaTitulos As New ADODB.Recordset
    Dim TbFinanceiroBaixaTitulos_Total As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset

    Private Ds_Configuracao_Financeira As New DataSet

    Private Ds_Pesquisa As New DataSet
    Private Bs_Pesquisa As New BindingSource

    Private Dt_Adapter As OleDbDataAdapter
    Private Linha_Atual As Integer

    Dim X_Gravou As Boolean


    Dim X_Autoriza_Desconto_Financeiro As Boolean

    ''' <summary>
    ''' These three flags start False explicitly; the other Boolean fields also start False by
    ''' default.
    ''' </summary>
    Dim X_Regra_Pagamento_Maior As Boolean = False
    Dim X_Alerta_CP_Pendente As Boolean = False
    Dim X_Alerta_CR_Pendente As Boolean = False


#End Region

    ''' <summary>
    ''' Any code that uses designer-declared controls must run after InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
