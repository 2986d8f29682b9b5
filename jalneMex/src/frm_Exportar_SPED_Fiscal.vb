' Declares a Windows Forms form: its constructor, its disposal and the controls and fields its
' instances hold. The controls are a toolbar with action buttons and a progress bar, a folder
' browser dialog, and labelled panels with text boxes and combo boxes for dates, company, branch,
' layout version, purpose and inventory options, plus a tree view. The repository fields are built
' when the form is constructed. Each one is given the result of
' RepositorioBaseEmpresarial.ObterInstancia. The context, service and configuration fields stay
' Nothing until something assigns them.
Imports Mivorio
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Repositorio

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_Exportar_SPED_Fiscal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers run before this body, so the repositories already exist when
    ''' InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if releasing the components container
        ' throws.
        Try
            ' Managed components are released only on an explicit Dispose(True), not on the
            ' finalizer path. The null check covers a form whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because the controls are declared WithEvents, Handles clauses stay attached to whatever
    ''' object these fields hold, and assigning a new control rewires them.
    ''' </summary>
    Friend WithEvents bar_Menu As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Executar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents fdb_DestinoArquivo As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents panel_Principal As System.Windows.Forms.Panel
    Friend WithEvents pnl_Caminho_Arquivo As System.Windows.Forms.Panel
    Friend WithEvents btn_PesqArquivo As System.Windows.Forms.Button
    Friend WithEvents txt_Caminho_Arquivo As System.Windows.Forms.TextBox
    Friend WithEvents Label_Caminho_Arquivo As System.Windows.Forms.Label
    Friend WithEvents pnl_Versao_Layout As System.Windows.Forms.Panel
    Friend WithEvents Label_Versao_Layout As System.Windows.Forms.Label
    Friend WithEvents cmb_Versao_Layout As System.Windows.Forms.ComboBox
    Friend WithEvents pnl_Tipo_Declaracao As System.Windows.Forms.Panel
    Friend WithEvents Label_Tipo_Declaracao As System.Windows.Forms.Label
    Friend WithEvents cmb_Finalidade As System.Windows.Forms.ComboBox
    Friend WithEvents pnl_Motivo_Apresentacao_Inventario As System.Windows.Forms.Panel
    Friend WithEvents Label_Motivo_Apuracao_Inventario As System.Windows.Forms.Label
    Friend WithEvents cmb_MotivoApresentacaoInventario As System.Windows.Forms.ComboBox
    Friend WithEvents pnl_Periodo_Registro_Inventario As System.Windows.Forms.Panel
    Friend WithEvents txt_DtInventario As System.Windows.Forms.TextBox
    Friend WithEvents Label_Periodo_Registro_Inventario As System.Windows.Forms.Label
    Friend WithEvents pnl_Gerar_Inventario_Estoque_Terceiros As System.Windows.Forms.Panel
    Friend WithEvents Label_Gerar_Inventario_Estoque_Terceiros As System.Windows.Forms.Label
    Friend WithEvents cmb_Gerar_Inventario_Estoque_Terceiros As System.Windows.Forms.ComboBox
    Friend WithEvents pnl_Gerar_Inventario As System.Windows.Forms.Panel
    Friend WithEvents Label_Gerar_Registro_Inventario As System.Windows.Forms.Label
    Friend WithEvents cmb_Gerar_Registro_Inventario As System.Windows.Forms.ComboBox
    Friend WithEvents pnl_Filial As System.Windows.Forms.Panel
    Friend WithEvents lbl_Filial As System.Windows.Forms.Label
    Friend WithEvents btn_Filial As System.Windows.Forms.Button
    Friend WithEvents Label_Filial As System.Windows.Forms.Label
    Friend WithEvents txt_Filial As System.Windows.Forms.TextBox
    Friend WithEvents pnl_Empresa As System.Windows.Forms.Panel
    Friend WithEvents lbl_Empresa As System.Windows.Forms.Label
    Friend WithEvents btn_Empresa As System.Windows.Forms.Button
    Friend WithEvents Label_Empresa As System.Windows.Forms.Label
    Friend WithEvents txt_Empresa As System.Windows.Forms.TextBox
    Friend WithEvents pnl_DtFinal As System.Windows.Forms.Panel
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents Label_DtFinal As System.Windows.Forms.Label
    Friend WithEvents pnl_DtInicial As System.Windows.Forms.Panel
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents Label_DtInicial As System.Windows.Forms.Label
    ''' <summary>
    ''' Each instance of this form creates its own extra Form object at construction, and it is
    ''' publicly replaceable.
    ''' </summary>
    Public frm As New System.Windows.Forms.Form()
    ''' <summary>
    ''' A new Conexao is created for every instance of the form, before the constructor body runs.
    ''' </summary>
    Public Conexao_PDV As New Conexao
    ''' <summary>
    ''' Starts at 0 and the two flags below start at False, so anything reading them before
    ''' assignment sees these defaults.
    ''' </summary>
    Dim Nr_Codigo_Produto_NFe As Long = 0
    Dim X_Utiliza_Custo_Medio_Matriz_Inventario As Boolean = False
    Dim GeraBlocoB As Boolean = False
    ''' <summary>
    ''' Neither the context nor the SPED configuration field has an initializer, so both are Nothing
    ''' until assigned.
    ''' </summary>
    Private _contexto As BD.BancoContexto
    Private _empresaSpedRepositorio As Repositorio.ConfiguracoesEmpresa.Sped.ConfiguracaoEmpresaSped
    ''' <summary>
    ''' Not ReadOnly, unlike the next three repositories, so it can be reassigned after
    ''' construction.
    ''' </summary>
    Private _materialRepositorio As New Repositorio.Materiais.MaterialRepositorio(Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia)
    ''' <summary>
    ''' ReadOnly means this can be set only here or in a constructor, which fixes the repository for
    ''' the form's lifetime.
    ''' </summary>
    Private ReadOnly _filialRepositorio As New FilialRepositorio.FilialRepositorio(Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia)
    Private ReadOnly _entidadeRepositorio As New Repositorio.Cadastros.EntidadeRepositorio(Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia)
    Private ReadOnly _notaEntradaRepositorio As New Repositorio.Faturamentos.NotaCompra.NotaCompraRepositorio(Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia)
    ''' <summary>
    ''' These four fields have no initializer and hold Nothing until some code assigns them, so
    ''' using them earlier fails.
    ''' </summary>
    Private _faturamentoServicoBusca As Repositorio.Faturamentos.FaturamentoServicoBusca
    Private _contabilidateServicoBusca As Repositorio.Contabilidade.BuscaContabilidade
    Private _fcpServico As Negocios.Fcp.FcpServico
    Private _repositorio As Empresarial.DBO.RepositorioBaseEmpresarial
    ''' <summary>
    ''' The tree view's container panel is a control declared WithEvents like the ones above, even
    ''' though it sits after the data fields.
    ''' </summary>
    Friend WithEvents panel_Treeview As System.Windows.Forms.Panel
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
End Class
