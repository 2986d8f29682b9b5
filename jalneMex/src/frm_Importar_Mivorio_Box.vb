' Builds a Windows Forms screen with a toolbar, a top panel holding two checked lists of import
' and export options and a read-only status box, and a tree view that fills the rest of the
' window. Form-wide ADO connections, recordsets and typed lists are shared by the routines in the
' class. Conectar_Licenca_Mivorio_Box must open the licence database connection first. It then
' hands control to Conectar_Box, and its Boolean result becomes the overall success flag. Every
' failure is reported through Trata_Erros instead of being thrown to the caller.
Imports Microsoft.VisualBasic.FileIO
Imports CrystalDecisions.Reporting
Imports nMivorio.Tools
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports ADODB


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent runs first so that every control field is assigned before any other code
    ''' touches it; code placed above this call would find those fields still Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the designer components throws.
        Try
            ' disposing is False when the runtime finalizes the form, and managed objects must not
            ' be touched then, so the container is disposed only on an explicit Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_Mivorio_Box))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.txt_Processados = New System.Windows.Forms.TextBox()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ckd_Opcoes_Importacao = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.bar_Menu.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(907, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Executar
        '
        Me.btn_Executar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Executar.Image = CType(resources.GetObject("btn_Executar.Image"), System.Drawing.Image)
        Me.btn_Executar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Executar.Name = "btn_Executar"
        Me.btn_Executar.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ProgressBar.AutoSize = False
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(300, 22)
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Controls.Add(Me.CheckedListBox1)
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Controls.Add(Me.ckd_Opcoes_Importacao)
        Me.Panel.Controls.Add(Me.txt_Processados)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel.Location = New System.Drawing.Point(0, 25)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(907, 285)
        Me.Panel.TabIndex = 1
        '
        'txt_Processados
        '
        Me.txt_Processados.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txt_Processados.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Processados.Location = New System.Drawing.Point(0, 264)
        Me.txt_Processados.Name = "txt_Processados"
        Me.txt_Processados.ReadOnly = True
        Me.txt_Processados.Size = New System.Drawing.Size(907, 21)
        Me.txt_Processados.TabIndex = 251
        Me.txt_Processados.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.Location = New System.Drawing.Point(0, 310)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(907, 298)
        Me.TreeView.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(22, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(135, 13)
        Me.Label2.TabIndex = 253
        Me.Label2.Text = "Opções de Importação"
        '
        'ckd_Opcoes_Importacao
        '
        Me.ckd_Opcoes_Importacao.CheckOnClick = True
        Me.ckd_Opcoes_Importacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckd_Opcoes_Importacao.FormattingEnabled = True
        Me.ckd_Opcoes_Importacao.Items.AddRange(New Object() {"Plano de Contas", "Históricos Contábeis", "Pessoas"})
        Me.ckd_Opcoes_Importacao.Location = New System.Drawing.Point(25, 34)
        Me.ckd_Opcoes_Importacao.Name = "ckd_Opcoes_Importacao"
        Me.ckd_Opcoes_Importacao.Size = New System.Drawing.Size(189, 68)
        Me.ckd_Opcoes_Importacao.TabIndex = 252
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(297, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 13)
        Me.Label1.TabIndex = 255
        Me.Label1.Text = "Opções de Exportação"
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Items.AddRange(New Object() {"Notas Fiscais de Saída - Vendas", "Notas Fiscais de Entrada - Compras", "Notas Fiscais Outras", "Vendas Cupons Fiscais", "Conhecimento de Frete", "Lançamentos Contábeis"})
        Me.CheckedListBox1.Location = New System.Drawing.Point(300, 34)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(189, 180)
        Me.CheckedListBox1.TabIndex = 254
        '
        'frm_Importar_Mivorio_Box
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(907, 608)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Name = "frm_Importar_Mivorio_Box"
        Me.Tag = "9"
        Me.Text = "Integração Contábil - Fiscal Mivorio BOX"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in this partial class attach to these controls,
    ''' and Friend access exposes them to the rest of the assembly.
    ''' </summary>
    Friend WithEvents bar_Menu As ToolStrip
    Friend WithEvents btn_Ajuda As ToolStripButton
    Friend WithEvents btn_Executar As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents btn_Sair As ToolStripButton
    ''' <summary>
    ''' AutoSize is off and the item is right-aligned, so the bar keeps its fixed 300-pixel width at
    ''' the right end of the toolbar instead of shrinking to its content.
    ''' </summary>
    Friend WithEvents ProgressBar As ToolStripProgressBar
    ''' <summary>
    ''' This dialog is never added to Controls; it is shown on demand and is not part of the layout.
    ''' </summary>
    Friend WithEvents fdb_DestinoArquivo As FolderBrowserDialog
    Friend WithEvents Panel As Panel
    Friend WithEvents TreeView As TreeView
    ''' <summary>
    ''' The box is read-only and docked to the bottom of the panel, so only code can change its
    ''' centred text.
    ''' </summary>
    Friend WithEvents txt_Processados As TextBox
    Friend WithEvents Label1 As Label
    ''' <summary>
    ''' Export items keep the order given in AddRange: index 0 is outgoing sales invoices and index
    ''' 5 is accounting entries, so any code that tests checked indices depends on that order.
    ''' </summary>
    Friend WithEvents CheckedListBox1 As CheckedListBox
    Friend WithEvents Label2 As Label
    ''' <summary>
    ''' Import items are indexed 0 to 2 in AddRange order (chart of accounts, accounting histories,
    ''' people); CheckOnClick toggles an item on a single click.
    ''' </summary>
    Friend WithEvents ckd_Opcoes_Importacao As CheckedListBox

    ''' <summary>
    ''' Both connections are created once per form and reused by every call, so each connect routine
    ''' closes an open connection before reconfiguring it.
    ''' </summary>
    Dim CnBanco_Licenca_Mivorio_Box As ADODB.Connection = New Connection
    Dim CnBanco_Box As ADODB.Connection = New Connection

    Dim Nr_Registro_Atual As Long
    Dim Nr_Registro As Long
    Dim Cod_Usuario_PE As String = ""

    Dim Database_Mivorio_Box As String = ""
    ''' <summary>
    ''' These recordsets are shared by the whole form, so a routine that opens one must close it
    ''' before another routine reuses it.
    ''' </summary>
    Dim TbPesquisa_Dados As Recordset = New Recordset
    Dim TbGravar_Dados As Recordset = New Recordset

    ''' <summary>
    ''' These lists live as long as the form does, so a routine that refills one has to clear it
    ''' first or old entries stay in.
    ''' </summary>
    Dim Lista_Usuarios As New List(Of Usuarios_QE)
    Dim Lista_Carteiras As New List(Of Carteiras_QE)
    Dim Lista_Forma_Pagamento As New List(Of Forma_Pagamento_QE)
    Dim Lista_Forma_Pagamento_Intervalos As New List(Of Forma_Pagamento_Intervalos_QE)
    Dim Lista_Entidades As New List(Of Entidades_QE)
    Dim Lista_Produtos_Grupos As New List(Of Materiais_QE_Grupos)
    Dim Lista_Produtos_SubGrupos As New List(Of Materiais_QE_SubGrupo)
    Dim Lista_Produtos_Marca As New List(Of Materiais_QE_Marca)
    Dim Lista_Produtos_Classificacao As New List(Of Materiais_QE_Classificacao)
    Dim Lista_Produtos_Unidade As New List(Of Materiais_QE_Unidade)
    Dim Lista_Produtos_Tipo_Item As New List(Of Materiais_QE_Tipo_Item)
    Dim Lista_Produtos_Generos As New List(Of Materiais_QE_Generos)
    Dim Lista_Produtos As New List(Of Materiais_QE)
    Dim Lista_CFOP As New List(Of CFOP_QE)
    Dim Lista_Natureza As New List(Of Naturezas_QE)
    Dim Lista_SitTributaria As New List(Of Materiais_SitTributaria_QE)
    Dim Lista_SitTributaria_ISS As New List(Of Materiais_SitTributaria_ISS_QE)
    Dim Lista_SitTributaria_IPI As New List(Of Materiais_SitTributaria_IPI_QE)
    Dim Lista_SitTributaria_PIS_COFINS As New List(Of Materiais_SitTributaria_PIS_COFINS_QE)
    Dim Lista_Veiculos As New List(Of Veiculos_QE)
    Dim Lista_Serie_NF As New List(Of Serie_NF_QE)
    Dim Lista_Notas_Emitidas As New List(Of Notas_Emitidas_QE)
    Dim Lista_Notas_Emitidas_Itens As New List(Of Notas_Emitidas_Itens_QE)
    Dim Lista_Notas_Emitidas_Servicos As New List(Of Notas_Emitidas_Servicos_QE)
    Dim Lista_Notas_Emitidas_Parcelas As New List(Of Notas_Emitidas_Parcelas_QE)
    Dim Lista_Notas_Compras As New List(Of Notas_Compras_QE)
    Dim Lista_Notas_Compras_Itens As New List(Of Notas_Compras_Itens_QE)
    Dim Lista_Notas_Compras_Parcelas As New List(Of Notas_Compras_Parcelas_QE)
    Dim Lista_Conhecimento_Transporte As New List(Of Conhecimento_Transporte_QE)
    Dim Lista_Conhecimento_Transporte_Parcelas As New List(Of Conhecimento_Transporte_Parcelas_QE)
    Dim Lista_Conhecimento_Transporte_Outros_Doc As New List(Of Conhecimento_Transporte_Outros_Doc_QE)
    Dim Lista_Conhecimento_Transporte_Notas_Fiscais As New List(Of Conhecimento_Transporte_Notas_Fiscais_QE)
    Dim Lista_Conhecimento_Transporte_Mensagens As New List(Of Conhecimento_Transporte_Mensagens_QE)
    Dim Lista_Conhecimento_Transporte_Container_Lacre As New List(Of Conhecimento_Transporte_Container_Lacre_QE)
    Dim Lista_Conhecimento_Transporte_Carga_Qtd As New List(Of Conhecimento_Transporte_Carga_Qtd_QE)
    Dim Lista_Conhecimento_Transporte_Carga_Frete_Complementar As New List(Of Conhecimento_Transporte_Carga_Frete_Complementar_QE)
    Dim Lista_Conhecimento_Transporte_Carga_Frete_Complementar_Valores As New List(Of Conhecimento_Transporte_Carga_Frete_Complementar_Valores_QE)
    Dim Lista_Conhecimento_Transporte_Componentes_Valor As New List(Of Conhecimento_Transporte_Componentes_Valor_QE)
    Dim Cod_Tipo_Documento_Entrada As String = ""

    '=============================================================================================================================================
    ' Verifica se Conectou ao Banco de Dados de Licencas Web do Mivorio Box
    '=============================================================================================================================================
    Private Function Conectar_Licenca_Mivorio_Box() As Boolean

        ' Stays False unless the licence connection opens and Conectar_Box returns True; any
        ' exception leaves it False.
        Dim Conectado As Boolean = False

        ' The Try covers every step, including the status update, so any exception leads to the
        ' Catch and the method returns False.
        Try

            Dim Conexao_Mivorio_Box As String = ""

            Dim Conexao As Cryptografia = New Cryptografia

            ' SQLOLEDB is the OLE DB provider for SQL Server, Initial Catalog selects the licence
            ' database, and Data Source gives the server followed by the TCP port after the comma.
            Conexao_Mivorio_Box = "Provider=SQLOLEDB.1;Password=SENHA_AQUI;Persist Security Info = True; " &
                                  "User ID=sa;Initial Catalog=PE_LICENCAS; " &
                                  "Data Source =servidor-licencas.example,399"

            ' The status text is set before the blocking Open call so the message is already in
            ' place while the connection waits up to 120 seconds.
            Variaveis.st_Status.Text = "Aguarde... Conectando Licenças Mivorio Box"

            ' State 1 is adStateOpen. ADO does not allow the connection string to be changed on an
            ' open connection, so a second call would fail without this close.
            If CnBanco_Licenca_Mivorio_Box.State = 1 Then CnBanco_Licenca_Mivorio_Box.Close()

            ' Both timeouts are in seconds. ConnectionTimeout only takes effect if it is set
            ' before Open.
            CnBanco_Licenca_Mivorio_Box.ConnectionTimeout = 120
            CnBanco_Licenca_Mivorio_Box.CommandTimeout = 120

            ' Recordsets opened on this connection use client-side cursors by default, which gives
            ' a usable RecordCount and allows them to be disconnected.
            CnBanco_Licenca_Mivorio_Box.CursorLocation = CursorLocationEnum.adUseClient
            CnBanco_Licenca_Mivorio_Box.ConnectionString = Conexao_Mivorio_Box
            ' Open blocks until the server answers or ConnectionTimeout expires, and a failure
            ' raises an exception that goes straight to the Catch.
            CnBanco_Licenca_Mivorio_Box.Open()

            ' Clearing this local string has no effect on the connection, because its
            ' ConnectionString was assigned before Open.
            Conexao_Mivorio_Box = String.Empty

            ' The result depends only on Conectar_Box. If Open throws, Conectar_Box is never
            ' called.
            Conectado = Conectar_Box()

        Catch ex As Exception
            ' The error is reported with this method's name, and the function then returns False
            ' instead of throwing.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name)
        End Try

        ' Success and error paths both leave through this single Return; if Open succeeds but
        ' Conectar_Box returns False, the licence connection stays open and the function still
        ' returns False.
        Return Conectado
    End Function


End Class
