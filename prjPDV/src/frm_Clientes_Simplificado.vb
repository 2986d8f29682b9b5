' Partial form class that declares designer-created controls and the form's working state: two
' ADODB recordsets, postal-code and state string pairs for five address groups, boolean flags, two
' one-slot string arrays, a WebBrowser and a spare Form. The constructor only builds the control
' tree, so every other field depends on its declaration initializer. Dispose releases the designer
' component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Clientes_Simplificado
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False when called from the finalizer, where managed objects must not be
            ' touched; components stays Nothing when the designer adds no non-visual components,
            ' hence the null check.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form and its child controls are still released if
            ' disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in other parts of this partial class attach to these
    ''' controls; assigning a new instance moves those handlers to it.
    ''' </summary>
    Friend WithEvents btn_Validar As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lbl_Vendedor As System.Windows.Forms.Label
    Friend WithEvents btn_Vendedor As System.Windows.Forms.Button
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents txt_Vendedor As System.Windows.Forms.TextBox
    Friend WithEvents btn_Importar_Doc As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents txt_Contato As System.Windows.Forms.TextBox
    Friend WithEvents txt_Codigo As System.Windows.Forms.TextBox
    Friend WithEvents txt_DDD_Celular As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btn_Historico_Alteracoes As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Imprimir As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_CadastroDoCliente As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_FichaCadastral As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnl_Cabecalho As System.Windows.Forms.Panel
    Friend WithEvents stb_Usuarios As System.Windows.Forms.StatusStrip
    Friend WithEvents ed_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnl_Principal As System.Windows.Forms.Panel
    Friend WithEvents lbl_Classificacao As System.Windows.Forms.Label
    Friend WithEvents btn_Classificacao As System.Windows.Forms.Button
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents txt_Classificacao As System.Windows.Forms.TextBox
    Friend WithEvents Label135 As System.Windows.Forms.Label
    Friend WithEvents txt_NrDias_Validade_Orcamento As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents txt_OBS As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txt_DtAniversario As System.Windows.Forms.TextBox
    Friend WithEvents btn_Detalhamento As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_Detalhamento_Comentarios As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_SRF As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_Importar_Cadastro_Receita_Federal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Importar_Cadastro_Sefaz_RS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txt_Complemento As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Public, so code outside the form can set it before showing the form; it defaults to False.
    ''' </summary>
    Public X_ESTRANGEIRA As Boolean

    Dim TbClientes As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset

    ''' <summary>
    ''' Each name declared here is a String and starts as Nothing rather than an empty string, so
    ''' comparisons must allow for Nothing.
    ''' </summary>
    Dim CEP, Ds_UF As String

    Dim CEP_Cobranca, Ds_UF_Cobranca As String
    Dim CEP_Entrega, Ds_UF_Entrega As String
    Dim CEP_Trabalho_Conjuge, Ds_UF_Trabalho_Conjuge As String
    Dim CEP_Trabalho, Ds_UF_Trabalho As String
    Dim frm_Detalhamento As String

    ''' <summary>
    ''' These flags start False, and Cod_Conta_CTB_Adto starts as an empty string, unlike the
    ''' address strings above.
    ''' </summary>
    Dim X_Localizou As Boolean = False

    Dim X_Gera_Conta_Adto As Boolean = False
    Dim Cod_Conta_CTB_Adto As String = ""

    Dim X_Classificacao_Obrigatorio As Boolean = False
    Dim X_Grupo_Obrigatorio As Boolean = False

    ''' <summary>
    ''' An upper bound of 0 gives each array one element; holding more values needs ReDim, with
    ''' Preserve to keep the existing ones.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String

    ''' <summary>
    ''' Field initializers build both objects for every instance of the form, before the constructor
    ''' body runs, whether or not they are used.
    ''' </summary>
    Dim web As New WebBrowser
    Dim frm_PesqInscricoes As New Form

    ''' <summary>
    ''' InitializeComponent must run before any control field is read, because until then every
    ''' control field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
