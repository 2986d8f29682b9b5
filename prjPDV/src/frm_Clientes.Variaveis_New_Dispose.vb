' Holds the customer form's shared state (two ADODB recordsets, lookup and accounting flags, data
' arrays, a browser control and a second form), builds the designer controls on construction and
' frees the designer component container on disposal.
Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Public DocumentoInicial As String = String.Empty
    Dim TbClientes As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset
    Dim X_Localizou As Boolean = False
    'Contabilidade
    Dim X_Gera_Conta_Adto As Boolean = False
    Dim Cod_Conta_CTB_Adto As String = ""
    Dim X_Classificacao_Obrigatorio As Boolean = False
    Dim X_Grupo_Obrigatorio As Boolean = False

    ''' <summary>
    ''' Upper bound 0 gives each array exactly one element to start with.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String
    Private web As New System.Windows.Forms.WebBrowser
    Private frm_PesqInscricoes As New System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so base disposal still runs if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
