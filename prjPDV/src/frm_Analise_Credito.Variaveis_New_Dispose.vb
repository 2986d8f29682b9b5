' Holds the form's fields, builds its designer controls in the constructor and frees the
' designer's component container on disposal.
Imports ADODB
Imports System.Data.SqlClient
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Bibliotecas

Partial Public Class frm_Analise_Credito
    Inherits System.Windows.Forms.Form

    'Necessário para o Windows Form Designer

    Dim TbAnalise_Credito As New ADODB.Recordset

    Dim TbPermissoes As New ADODB.Recordset
    ''' <summary>
    ''' Upper bound 0 gives each array one element until resized.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String

    Dim Ds_Pesquisa As New DataSet
    Dim Bs_Pesquisa As New BindingSource

    Private Nr_Umidade As String = String.Empty
    Private X_Altera_VlLimite_Credito As Boolean = True
    Dim Vl_Limite As String = String.Empty

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are freed only on an explicit Dispose, not during finalization, and only
            ' when a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally so the base form is disposed even if freeing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
