' Declares the designer side of a Windows Forms import screen: its control fields, its Dispose
' cleanup and the form-level state kept in fields. That state includes the repository, import
' service and database context, a search DataSet with its BindingSource, order header and product
' lists, and an XDocument. The constructor runs InitializeComponent. Field initializers such as
' Dt_Atual run before it, so they are evaluated each time a form instance is created.
Imports System.Data.SqlClient
Imports System.Xml.Linq
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Importacoes
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Cadastros
Imports System.Net.Mail
Imports Mivorio.Empresarial.Entities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form is disposed even if disposing the components
        ' container throws.
        Try
            ' The components container is only disposed on an explicit Dispose call, when
            ' disposing is True, and only if a container was created.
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
    ''' The controls are declared WithEvents so that handlers can attach to them with Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents txt_Natureza_Servicos As System.Windows.Forms.TextBox
    Friend WithEvents btn_Natureza_Servicos As System.Windows.Forms.Button
    Friend WithEvents lbl_Natureza_Servicos As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txt_Vendedor As System.Windows.Forms.TextBox
    Friend WithEvents btn_Vendedor As System.Windows.Forms.Button
    Friend WithEvents lbl_Vendedor As System.Windows.Forms.Label
    Friend WithEvents gb_SIS_Commerce As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_Senha_FTP As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_Usuario_FTP As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_URL_FTP As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents txt_Genero As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btn_Genero As System.Windows.Forms.Button
    Friend WithEvents lbl_Genero As System.Windows.Forms.Label
    Friend WithEvents cmb_DesconsiderarNaturezas As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
    Friend WithEvents pedido_data_hora As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cliente_nome As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cliente_documento As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pedido_total_sub_total As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pedido_codigo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pedido_erro_validacao As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' This is a button column, so its clicks arrive through the grid's cell click events rather
    ''' than through a Click event of its own.
    ''' </summary>
    Friend WithEvents BTN_VISUALIZAR_FALHA_VALIDACAO As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txt_TabelaContabil As System.Windows.Forms.TextBox
    Friend WithEvents btn_TabelaContabil As System.Windows.Forms.Button
    Friend WithEvents lbl_TabelaContabil As System.Windows.Forms.Label
    Friend WithEvents txtEspecie As System.Windows.Forms.TextBox
    Friend WithEvents lblEspecie As System.Windows.Forms.Label
    Friend WithEvents LblModeloRateio As System.Windows.Forms.Label
    Friend WithEvents txtModeloRateio As System.Windows.Forms.TextBox
    Friend WithEvents btnModeloRateio As System.Windows.Forms.Button
    Friend WithEvents lblModeloRateioInfo As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmb_IgnorarLancamentosExistentes As System.Windows.Forms.ComboBox

#Region "Objetos"

    ''' <summary>
    ''' This runs once per form instance, before the constructor body, so the string keeps the value
    ''' it got at creation for the whole life of the form.
    ''' </summary>
    Dim Dt_Atual As String = Busca_DataHora_Servidor(4)

    ''' <summary>
    ''' These three stay Nothing until they are assigned, so they must be set before any call goes
    ''' through them.
    ''' </summary>
    Private _entidadeRepositorio As EntidadeRepositorio
    Private _servicoImportacao As ImportarDadosServico
    Private _contexto As BancoContexto

    ''' <summary>
    ''' The DataSet and BindingSource are created empty along with the form.
    ''' </summary>
    Private Ds_Pesquisa As New DataSet
    Private Bs_Pesquisa As New BindingSource
    ''' <summary>
    ''' This starts at 0 until a value is stored in it.
    ''' </summary>
    Private CodigoLancamentoContabil As Int32 = 0

    Dim Importar_Pedido As New jalneMex.Importar_Pedido
    ''' <summary>
    ''' The lists start empty rather than Nothing, so items can be added without a null check.
    ''' </summary>
    Dim Cabecalho As New List(Of nPedido_Cabecalho)
    Dim Produtos As New List(Of nPedido_Produtos)
    ''' <summary>
    ''' This stays Nothing until a document is loaded into it.
    ''' </summary>
    Dim xml As XDocument

#End Region

    ''' <summary>
    ''' InitializeComponent must run here before the controls declared above can be used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
