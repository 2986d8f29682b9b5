' Designer half of a Windows Forms export form: it releases the designer's component container
' when disposed, declares four grid columns whose events can be handled, and holds per-form fields
' for record counts, file timing, a data set, a binding source and an OLE DB adapter.
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresaria.DBO
Imports System.Data.OleDb
Imports GeradorArquivoTexto.GeradorArquivoTexto

Imports MRG.Controls.UI
Imports nMivorio.Tools.Util
Imports System.ComponentModel
Imports Mivorio.Empresarial.Negocios.BLL
Imports Mivorio.Empresarial.Repositorio
Imports nMivorio.Utils.Utilitarios

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Exportar_Nota_Paulista
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only when disposal is explicit and the designer actually
            ' created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form still releases its resources even if disposing
            ' the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DS_CARTEIRA As DataGridViewTextBoxColumn
    Friend WithEvents DS_FORMA_PAGAMENTO As DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL As DataGridViewTextBoxColumn
    Friend WithEvents X_TRANSMITIR As DataGridViewCheckBoxColumn

    Dim Nr_Registro_Atual As Long
    Dim Nr_Registro As Long
    Dim t_inicioArquivo As DateTime
    Dim t_fimArquivo As DateTime
    Dim t_diferencaArquivo As TimeSpan
    ''' <summary>
    ''' A new data set and binding source are created with each form instance, so they start empty
    ''' rather than Nothing; the adapter stays Nothing until it is assigned.
    ''' </summary>
    Dim Ds_Nota As New DataSet
    Dim Bs_Nota As New BindingSource
    Dim Dt_Adapter As OleDbDataAdapter

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
