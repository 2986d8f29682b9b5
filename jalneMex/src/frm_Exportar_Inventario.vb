' Windows form whose constructor builds its controls through InitializeComponent and whose Dispose
' releases the designer's component container before the base form; it also keeps per-instance
' text fields that start empty and a counter that starts at zero.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees MyBase.Dispose runs even if releasing the components throws.
        Try
            ' Components are released only on explicit disposal, not from finalization, and only
            ' when the container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim Ds_Caminho_Padrao As String = String.Empty
    Dim Dt_Data As String = String.Empty
    Dim Ds_Tipo_Arquivo As String = String.Empty
    Dim DS_Vl_Custo As String = String.Empty
    Dim Ds_Filtro_Auxiliar As String = String.Empty
    Dim Nr_Contador As Integer = 0

End Class 'FIM CLASSE
