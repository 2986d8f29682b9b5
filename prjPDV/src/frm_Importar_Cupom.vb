' Declares the state of a designer-built form: three grid columns, ADODB recordsets, an OLE DB
' adapter, a DataSet with a BindingSource, and a current row index. It releases its designer
' components when disposed.
Imports System.Data.OleDb
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Importar_Cupom
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents X_GERAR As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents VL_DESCONTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_ACRESCIMO As System.Windows.Forms.DataGridViewTextBoxColumn

    Private TbPermissoes As New ADODB.Recordset
    Private Ds_Titulos As New DataSet
    Private Bs_Titulos As New BindingSource
    Private Dt_Adapter As OleDb.OleDbDataAdapter
    Private Ds_Tabela As DataTable
    Private TbCabNF_Fat As New ADODB.Recordset

    Private Linha_Atual As Integer

    Private Ds_Observacoes As String
    Private Ds_Observacoes_ICMS As String

    ''' <summary>
    ''' The constructor only calls InitializeComponent, because the recordsets, DataSet and
    ''' BindingSource are already created by their New initializers.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally, this still disposes the base form if disposing the component
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
