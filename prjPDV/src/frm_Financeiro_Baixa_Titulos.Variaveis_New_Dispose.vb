' Holds the form's state: two repositories on the shared database connection, a permissions
' recordset, DataSet/BindingSource pairs for receivables, payables and transfers, default rates,
' an advance balance and a title list. The constructor builds the controls, and Dispose releases
' designer components before the base form.
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor
Imports Mivorio.Empresarial.Repositorio.Financeiro
Imports Mivorio.Empresarial.Repositorio.Usuarios

Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Private _repositorioUsuario As New UsuarioRepositorio(New Mivorio.Empresaria.DBO.Repositorios.RepositorioBaseAdodb(ConexaoBd.CnBanco))
    Private _repositorioFinanceiro As New FinanceiroRepositorio(New Mivorio.Empresaria.DBO.Repositorios.RepositorioBaseAdodb(ConexaoBd.CnBanco))

    Dim TbPermissoes As New ADODB.Recordset

    Dim Ds_Contas_AReceber As New DataSet
    Dim Bs_Contas_AReceber As New BindingSource

    Dim Ds_Contas_APagar As New DataSet
    Dim Bs_Contas_APagar As New BindingSource

    Dim Ds_Transferencias As New DataSet
    Dim Bs_Transferencias As New BindingSource

    ''' <summary>
    ''' Integer 0 is converted implicitly, so both defaults start as the text "0".
    ''' </summary>
    Dim Pr_Juro_Padrao As String = 0
    Dim Pr_Multa_Padrao As String = 0
    Dim saldoAdiantamento As Double = 0
    Private listaTitulos As New List(Of BaixaTitulosPDV)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the designer components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
