' Holds the billing-settlement form's shared state: a DataSet with its BindingSource for each of
' receivables, payables and transfers, plus default interest and penalty rates; it also builds the
' form and releases its components.
Imports MRG.Controls.UI
Imports System.Data.SqlClient
Imports Pririro.Fiscal

Imports DirectShowLib

Partial Public Class frm_PesqFinanceiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Dim TbPermissoes As New ADODB.Recordset

    ''' <summary>
    ''' Each DataSet is paired with the BindingSource declared just after it.
    ''' </summary>
    Private Ds_Contas_AReceber As New DataSet
    Private Bs_Contas_AReceber As New BindingSource

    Private Ds_Contas_APagar As New DataSet
    Private Bs_Contas_APagar As New BindingSource

    Private Ds_Transferencias As New DataSet
    Private Bs_Transferencias As New BindingSource

    ''' <summary>
    ''' Both default rates start as the text "0".
    ''' </summary>
    Private Pr_Juro_Padrao As String = CStr(0)
    Private Pr_Multa_Padrao As String = CStr(0)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only when disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
