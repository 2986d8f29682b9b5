Partial Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    'NOTA: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Orcamentos))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_ImprimirOrcamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ImprimirOrcamento_Modelo2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ImprimirOrcamento_Modelo3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ImprimirOrcamento_Modelo4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Imprimir_DAV = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Imprimir_Romaneio = New System.Windows.Forms.ToolStripMenuItem()
        Me.separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Detalhamento = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Detalhamento_Itens = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Servicos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Parcelas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Nova_Anotacao_Agenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_GerarOrdemDeProducao = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Gerar_Ordem_Servico_Menu = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Gerar_Ordem_Servico_Individual_Servico = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Rastreamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Abrir_Ordem_Servico = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Importar_Lancamentos_Anteriores = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Importar_Doc = New System.Windows.Forms.ToolStripButton()
        Me.btn_Importar_Dados = New System.Windows.Forms.ToolStripButton()
        Me.btn_Copiar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Finalizar = New System.Windows.Forms.ToolStripButton()
        Me.btn_CancelaNF = New System.Windows.Forms.ToolStripButton()
        Me.btn_Nota = New System.Windows.Forms.ToolStripButton()
        Me.btn_Gerar_Pedido = New System.Windows.Forms.ToolStripButton()
        Me.btn_Gerar_Ordem_Servico = New System.Windows.Forms.ToolStripButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_Cliente = New System.Windows.Forms.Button()
        Me.txt_Cliente = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.ed_Filial = New System.Windows.Forms.TextBox()
        Me.lbl_Carteira = New System.Windows.Forms.Label()
        Me.btn_Carteira = New System.Windows.Forms.Button()
        Me.txt_Carteira = New System.Windows.Forms.TextBox()
        Me.lbl_FrPagto = New System.Windows.Forms.Label()
        Me.btn_FrPagto = New System.Windows.Forms.Button()
        Me.txt_FrPagto = New System.Windows.Forms.TextBox()
        Me.lbl_Transportador = New System.Windows.Forms.Label()
        Me.btn_Transportador = New System.Windows.Forms.Button()
        Me.txt_Transportador = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.ed_VlICMS_Subst = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.ed_VlServicos = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ed_VlTotal_Desconto = New System.Windows.Forms.TextBox()
        Me.ed_VlICMS = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ed_VlTotal = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ed_VlIPI = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.ed_VlProdutos = New System.Windows.Forms.TextBox()
        Me.ed_NrItens = New System.Windows.Forms.TextBox()
        Me.txt_OBS = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txt_VlFrete_NF = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txt_Impostos = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txt_Validade = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lbl_Status = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.ed_Status = New System.Windows.Forms.TextBox()
        Me.lbl_PrEntrega = New System.Windows.Forms.Label()
        Me.btn_PrEntrega = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txt_PrEntrega = New System.Windows.Forms.TextBox()
        Me.lbl_Vendedor = New System.Windows.Forms.Label()
        Me.btn_Vendedor = New System.Windows.Forms.Button()
        Me.txt_Vendedor = New System.Windows.Forms.TextBox()
        Me.txt_Cabecalho = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txt_DtEntrega = New System.Windows.Forms.TextBox()
        Me.txt_DtEmissao = New System.Windows.Forms.TextBox()
        Me.txt_Atencao = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.lbl_Frete = New System.Windows.Forms.Label()
        Me.btn_Frete = New System.Windows.Forms.Button()
        Me.txt_Frete = New System.Windows.Forms.TextBox()
        Me.txt_Cliente_Digitado = New System.Windows.Forms.TextBox()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lab_UsuarioAutorizou_Credito = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_UsuarioAutorizou_Credito = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAutorizou_Credito = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txt_VlDesconto = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txt_Codigo = New System.Windows.Forms.TextBox()
        Me.lbl_Cod = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_PrDesconto = New System.Windows.Forms.TextBox()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.txt_VlCotacao = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.lbl_Contato = New System.Windows.Forms.Label()
        Me.btn_Contato = New System.Windows.Forms.Button()
        Me.txt_Contato = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.pnl_nrpeso_bruto = New System.Windows.Forms.Panel()
        Me.txt_NrPeso_Bruto = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.pnl_nrpeso_liquido = New System.Windows.Forms.Panel()
        Me.txt_NrPeso_Liquido = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.pnl_nrvolumes = New System.Windows.Forms.Panel()
        Me.txt_NrVolumes = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.txt_VlOutras = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.lbl_PrDesconto_Cascata = New System.Windows.Forms.Label()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.txt_Email = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.txt_DtRetorno = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.txt_DtVencimento = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.pnl_Tabela_Preco = New System.Windows.Forms.Panel()
        Me.txt_Tabela_Preco = New System.Windows.Forms.TextBox()
        Me.btn_Tabela_Preco = New System.Windows.Forms.Button()
        Me.lbl_Tabela_Preco = New System.Windows.Forms.Label()
        Me.pnl_Tipo_Orcamento = New System.Windows.Forms.Panel()
        Me.txt_Tipo_Orcamento = New System.Windows.Forms.TextBox()
        Me.lbl_Tipo_Orcamento = New System.Windows.Forms.Label()
        Me.btn_Tipo_Orcamento = New System.Windows.Forms.Button()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.txt_Moeda = New System.Windows.Forms.TextBox()
        Me.btn_Moeda = New System.Windows.Forms.Button()
        Me.lbl_Moeda = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.txt_Obra = New System.Windows.Forms.TextBox()
        Me.btn_Obra = New System.Windows.Forms.Button()
        Me.lbl_Obra = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.txt_Vendedor_Indicador_Venda = New System.Windows.Forms.TextBox()
        Me.btn_Indicador_Venda = New System.Windows.Forms.Button()
        Me.lbl_Vendedor_Indicador_Venda = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.txt_Veiculo = New System.Windows.Forms.TextBox()
        Me.lbl_Veiculo = New System.Windows.Forms.Label()
        Me.btn_Veiculo = New System.Windows.Forms.Button()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.lbl_Dav_Impresso_PDV = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.lbl_Ordem_Servico = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.txt_Status_Situacao = New System.Windows.Forms.TextBox()
        Me.btn_Status_Situacao = New System.Windows.Forms.Button()
        Me.lbl_Status_Situacao = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lay_Produto = New System.Windows.Forms.Panel()
        Me.lbl_Pessoa_Compradora = New System.Windows.Forms.Label()
        Me.lbl_Cliente_Fantasia = New System.Windows.Forms.Label()
        Me.lbl_Cliente_Nome = New System.Windows.Forms.Label()
        Me.lbl_Cliente = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.bar_Menu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.pnl_nrpeso_bruto.SuspendLayout()
        Me.pnl_nrpeso_liquido.SuspendLayout()
        Me.pnl_nrvolumes.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.pnl_Tabela_Preco.SuspendLayout()
        Me.pnl_Tipo_Orcamento.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.lay_Produto.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Pesquisar, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.ToolStripSeparator1, Me.btn_Detalhamento, Me.btn_Importar_Doc, Me.btn_Importar_Dados, Me.btn_Copiar, Me.btn_Historico_Alteracoes, Me.ToolStripSeparator2, Me.btn_Finalizar, Me.btn_CancelaNF, Me.btn_Nota, Me.btn_Gerar_Pedido, Me.btn_Gerar_Ordem_Servico})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1263, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Novo
        '
        Me.btn_Novo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo.Image = CType(resources.GetObject("btn_Novo.Image"), System.Drawing.Image)
        Me.btn_Novo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo.Name = "btn_Novo"
        Me.btn_Novo.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Editar
        '
        Me.btn_Editar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Editar.Image = CType(resources.GetObject("btn_Editar.Image"), System.Drawing.Image)
        Me.btn_Editar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Editar.Name = "btn_Editar"
        Me.btn_Editar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Excluir
        '
        Me.btn_Excluir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Excluir.Image = CType(resources.GetObject("btn_Excluir.Image"), System.Drawing.Image)
        Me.btn_Excluir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Excluir.Name = "btn_Excluir"
        Me.btn_Excluir.Size = New System.Drawing.Size(23, 22)
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ImprimirOrcamento, Me.btn_ImprimirOrcamento_Modelo2, Me.btn_ImprimirOrcamento_Modelo3, Me.btn_ImprimirOrcamento_Modelo4, Me.btn_Imprimir_DAV, Me.ToolStripMenuItem3, Me.btn_Imprimir_Romaneio})
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(29, 22)
        '
        'btn_ImprimirOrcamento
        '
        Me.btn_ImprimirOrcamento.Name = "btn_ImprimirOrcamento"
        Me.btn_ImprimirOrcamento.Size = New System.Drawing.Size(314, 22)
        Me.btn_ImprimirOrcamento.Text = "Imprimir Orçamento"
        Me.btn_ImprimirOrcamento.Visible = False
        '
        'btn_ImprimirOrcamento_Modelo2
        '
        Me.btn_ImprimirOrcamento_Modelo2.Name = "btn_ImprimirOrcamento_Modelo2"
        Me.btn_ImprimirOrcamento_Modelo2.Size = New System.Drawing.Size(314, 22)
        Me.btn_ImprimirOrcamento_Modelo2.Text = "Imprimir Orçamento Modelo 2"
        Me.btn_ImprimirOrcamento_Modelo2.Visible = False
        '
        'btn_ImprimirOrcamento_Modelo3
        '
        Me.btn_ImprimirOrcamento_Modelo3.Name = "btn_ImprimirOrcamento_Modelo3"
        Me.btn_ImprimirOrcamento_Modelo3.Size = New System.Drawing.Size(314, 22)
        Me.btn_ImprimirOrcamento_Modelo3.Text = "Imprimir Orçamento Modelo 3"
        Me.btn_ImprimirOrcamento_Modelo3.Visible = False
        '
        'btn_ImprimirOrcamento_Modelo4
        '
        Me.btn_ImprimirOrcamento_Modelo4.Name = "btn_ImprimirOrcamento_Modelo4"
        Me.btn_ImprimirOrcamento_Modelo4.Size = New System.Drawing.Size(314, 22)
        Me.btn_ImprimirOrcamento_Modelo4.Text = "Imprimir Orçamento Modelo 4"
        Me.btn_ImprimirOrcamento_Modelo4.Visible = False
        '
        'btn_Imprimir_DAV
        '
        Me.btn_Imprimir_DAV.Name = "btn_Imprimir_DAV"
        Me.btn_Imprimir_DAV.Size = New System.Drawing.Size(314, 22)
        Me.btn_Imprimir_DAV.Text = "Imprimir Documento Auxiliar de Venda - DAV"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(311, 6)
        Me.ToolStripMenuItem3.Visible = False
        '
        'btn_Imprimir_Romaneio
        '
        Me.btn_Imprimir_Romaneio.Name = "btn_Imprimir_Romaneio"
        Me.btn_Imprimir_Romaneio.Size = New System.Drawing.Size(314, 22)
        Me.btn_Imprimir_Romaneio.Text = "Imprimir Romaneio"
        Me.btn_Imprimir_Romaneio.Visible = False
        '
        'separador2
        '
        Me.separador2.Name = "separador2"
        Me.separador2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Salvar
        '
        Me.btn_Salvar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar.Image = CType(resources.GetObject("btn_Salvar.Image"), System.Drawing.Image)
        Me.btn_Salvar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar.Name = "btn_Salvar"
        Me.btn_Salvar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Cancelar.Image = CType(resources.GetObject("btn_Cancelar.Image"), System.Drawing.Image)
        Me.btn_Cancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(23, 22)
        '
        'separador3
        '
        Me.separador3.Name = "separador3"
        Me.separador3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Informacao
        '
        Me.btn_Informacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Informacao.Image = CType(resources.GetObject("btn_Informacao.Image"), System.Drawing.Image)
        Me.btn_Informacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Informacao.Name = "btn_Informacao"
        Me.btn_Informacao.Size = New System.Drawing.Size(23, 22)
        Me.btn_Informacao.Text = "ToolStripButton4"
        '
        'separador4
        '
        Me.separador4.Name = "separador4"
        Me.separador4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Detalhamento
        '
        Me.btn_Detalhamento.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Detalhamento.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Detalhamento_Itens, Me.btn_Detalhamento_Servicos, Me.btn_Detalhamento_Parcelas, Me.ToolStripMenuItem1, Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio, Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto, Me.ToolStripMenuItem4, Me.btn_Nova_Anotacao_Agenda, Me.btn_GerarOrdemDeProducao, Me.btn_Gerar_Ordem_Servico_Menu, Me.btn_Gerar_Ordem_Servico_Individual_Servico, Me.ToolStripMenuItem2, Me.btn_Rastreamento, Me.ToolStripSeparator3, Me.btn_Abrir_Ordem_Servico, Me.btn_Importar_Lancamentos_Anteriores})
        Me.btn_Detalhamento.Image = CType(resources.GetObject("btn_Detalhamento.Image"), System.Drawing.Image)
        Me.btn_Detalhamento.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Detalhamento.Name = "btn_Detalhamento"
        Me.btn_Detalhamento.Size = New System.Drawing.Size(29, 22)
        Me.btn_Detalhamento.ToolTipText = "Detalhamento"
        '
        'btn_Detalhamento_Itens
        '
        Me.btn_Detalhamento_Itens.Name = "btn_Detalhamento_Itens"
        Me.btn_Detalhamento_Itens.Size = New System.Drawing.Size(444, 22)
        Me.btn_Detalhamento_Itens.Text = "Detalhamento de Itens"
        Me.btn_Detalhamento_Itens.ToolTipText = "Lançamento dos Produtos deste Lançamento"
        '
        'btn_Detalhamento_Servicos
        '
        Me.btn_Detalhamento_Servicos.Name = "btn_Detalhamento_Servicos"
        Me.btn_Detalhamento_Servicos.Size = New System.Drawing.Size(444, 22)
        Me.btn_Detalhamento_Servicos.Text = "Detalhamento de Serviços"
        Me.btn_Detalhamento_Servicos.ToolTipText = "Lançamento dos Serviços deste Lançamento"
        '
        'btn_Detalhamento_Parcelas
        '
        Me.btn_Detalhamento_Parcelas.Name = "btn_Detalhamento_Parcelas"
        Me.btn_Detalhamento_Parcelas.Size = New System.Drawing.Size(444, 22)
        Me.btn_Detalhamento_Parcelas.Text = "Detalhamento de Parcelas"
        Me.btn_Detalhamento_Parcelas.ToolTipText = "Lançamento Financeiro deste Lançamento"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(441, 6)
        Me.ToolStripMenuItem1.Visible = False
        '
        'btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio
        '
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Name = "btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Size = New System.Drawing.Size(444, 22)
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Text = "Atualizar Valor Unitário com Base no Custo Médio do Produto"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Visible = False
        '
        'btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto
        '
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Name = "btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Size = New System.Drawing.Size(444, 22)
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Text = "Atualizar Valor Unitário com Base no Valor de Venda Cadastro Produto"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Visible = False
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(441, 6)
        Me.ToolStripMenuItem4.Visible = False
        '
        'btn_Nova_Anotacao_Agenda
        '
        Me.btn_Nova_Anotacao_Agenda.Name = "btn_Nova_Anotacao_Agenda"
        Me.btn_Nova_Anotacao_Agenda.Size = New System.Drawing.Size(444, 22)
        Me.btn_Nova_Anotacao_Agenda.Text = "Gerar Nova Anotação Agenda de Compromissos"
        Me.btn_Nova_Anotacao_Agenda.Visible = False
        '
        'btn_GerarOrdemDeProducao
        '
        Me.btn_GerarOrdemDeProducao.Name = "btn_GerarOrdemDeProducao"
        Me.btn_GerarOrdemDeProducao.Size = New System.Drawing.Size(444, 22)
        Me.btn_GerarOrdemDeProducao.Text = "Gerar Ordem de Produção"
        Me.btn_GerarOrdemDeProducao.Visible = False
        '
        'btn_Gerar_Ordem_Servico_Menu
        '
        Me.btn_Gerar_Ordem_Servico_Menu.Name = "btn_Gerar_Ordem_Servico_Menu"
        Me.btn_Gerar_Ordem_Servico_Menu.Size = New System.Drawing.Size(444, 22)
        Me.btn_Gerar_Ordem_Servico_Menu.Text = "Gerar Ordem de Serviço"
        Me.btn_Gerar_Ordem_Servico_Menu.Visible = False
        '
        'btn_Gerar_Ordem_Servico_Individual_Servico
        '
        Me.btn_Gerar_Ordem_Servico_Individual_Servico.Name = "btn_Gerar_Ordem_Servico_Individual_Servico"
        Me.btn_Gerar_Ordem_Servico_Individual_Servico.Size = New System.Drawing.Size(444, 22)
        Me.btn_Gerar_Ordem_Servico_Individual_Servico.Text = "Gerar Ordem de Serviço - Individual por Serviço"
        Me.btn_Gerar_Ordem_Servico_Individual_Servico.Visible = False
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(441, 6)
        Me.ToolStripMenuItem2.Visible = False
        '
        'btn_Rastreamento
        '
        Me.btn_Rastreamento.Name = "btn_Rastreamento"
        Me.btn_Rastreamento.Size = New System.Drawing.Size(444, 22)
        Me.btn_Rastreamento.Text = "Rastreamento"
        Me.btn_Rastreamento.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(441, 6)
        Me.ToolStripSeparator3.Visible = False
        '
        'btn_Abrir_Ordem_Servico
        '
        Me.btn_Abrir_Ordem_Servico.Name = "btn_Abrir_Ordem_Servico"
        Me.btn_Abrir_Ordem_Servico.Size = New System.Drawing.Size(444, 22)
        Me.btn_Abrir_Ordem_Servico.Text = "Abrir Ordem de Serviço - Vinculada"
        Me.btn_Abrir_Ordem_Servico.Visible = False
        '
        'btn_Importar_Lancamentos_Anteriores
        '
        Me.btn_Importar_Lancamentos_Anteriores.Name = "btn_Importar_Lancamentos_Anteriores"
        Me.btn_Importar_Lancamentos_Anteriores.Size = New System.Drawing.Size(444, 22)
        Me.btn_Importar_Lancamentos_Anteriores.Text = "Importar Lançamentos Anteriores"
        Me.btn_Importar_Lancamentos_Anteriores.Visible = False
        '
        'btn_Importar_Doc
        '
        Me.btn_Importar_Doc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Importar_Doc.Image = CType(resources.GetObject("btn_Importar_Doc.Image"), System.Drawing.Image)
        Me.btn_Importar_Doc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Importar_Doc.Name = "btn_Importar_Doc"
        Me.btn_Importar_Doc.Size = New System.Drawing.Size(23, 22)
        Me.btn_Importar_Doc.ToolTipText = "Importar / Scanear Documentos"
        Me.btn_Importar_Doc.Visible = False
        '
        'btn_Importar_Dados
        '
        Me.btn_Importar_Dados.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Importar_Dados.Image = CType(resources.GetObject("btn_Importar_Dados.Image"), System.Drawing.Image)
        Me.btn_Importar_Dados.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Importar_Dados.Name = "btn_Importar_Dados"
        Me.btn_Importar_Dados.Size = New System.Drawing.Size(23, 22)
        Me.btn_Importar_Dados.ToolTipText = "Importar Dados"
        Me.btn_Importar_Dados.Visible = False
        '
        'btn_Copiar
        '
        Me.btn_Copiar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Copiar.Image = CType(resources.GetObject("btn_Copiar.Image"), System.Drawing.Image)
        Me.btn_Copiar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Copiar.Name = "btn_Copiar"
        Me.btn_Copiar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Copiar.ToolTipText = "Copiar Registro Atual"
        '
        'btn_Historico_Alteracoes
        '
        Me.btn_Historico_Alteracoes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Historico_Alteracoes.Image = CType(resources.GetObject("btn_Historico_Alteracoes.Image"), System.Drawing.Image)
        Me.btn_Historico_Alteracoes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Historico_Alteracoes.Name = "btn_Historico_Alteracoes"
        Me.btn_Historico_Alteracoes.Size = New System.Drawing.Size(23, 22)
        Me.btn_Historico_Alteracoes.ToolTipText = "Log / Histórico de Alterações"
        Me.btn_Historico_Alteracoes.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator2.Visible = False
        '
        'btn_Finalizar
        '
        Me.btn_Finalizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Finalizar.Image = CType(resources.GetObject("btn_Finalizar.Image"), System.Drawing.Image)
        Me.btn_Finalizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Finalizar.Name = "btn_Finalizar"
        Me.btn_Finalizar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Finalizar.ToolTipText = "Finalizar Orçamento"
        Me.btn_Finalizar.Visible = False
        '
        'btn_CancelaNF
        '
        Me.btn_CancelaNF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_CancelaNF.Image = CType(resources.GetObject("btn_CancelaNF.Image"), System.Drawing.Image)
        Me.btn_CancelaNF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_CancelaNF.Name = "btn_CancelaNF"
        Me.btn_CancelaNF.Size = New System.Drawing.Size(23, 22)
        Me.btn_CancelaNF.ToolTipText = "Cancelar Orçamento"
        Me.btn_CancelaNF.Visible = False
        '
        'btn_Nota
        '
        Me.btn_Nota.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Nota.Image = CType(resources.GetObject("btn_Nota.Image"), System.Drawing.Image)
        Me.btn_Nota.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Nota.Name = "btn_Nota"
        Me.btn_Nota.Size = New System.Drawing.Size(23, 22)
        Me.btn_Nota.ToolTipText = "Gerar Nota Fiscal"
        Me.btn_Nota.Visible = False
        '
        'btn_Gerar_Pedido
        '
        Me.btn_Gerar_Pedido.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Gerar_Pedido.Image = CType(resources.GetObject("btn_Gerar_Pedido.Image"), System.Drawing.Image)
        Me.btn_Gerar_Pedido.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Gerar_Pedido.Name = "btn_Gerar_Pedido"
        Me.btn_Gerar_Pedido.Size = New System.Drawing.Size(23, 22)
        Me.btn_Gerar_Pedido.ToolTipText = "Gerar Pedido"
        Me.btn_Gerar_Pedido.Visible = False
        '
        'btn_Gerar_Ordem_Servico
        '
        Me.btn_Gerar_Ordem_Servico.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Gerar_Ordem_Servico.Image = CType(resources.GetObject("btn_Gerar_Ordem_Servico.Image"), System.Drawing.Image)
        Me.btn_Gerar_Ordem_Servico.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Gerar_Ordem_Servico.Name = "btn_Gerar_Ordem_Servico"
        Me.btn_Gerar_Ordem_Servico.Size = New System.Drawing.Size(23, 22)
        Me.btn_Gerar_Ordem_Servico.ToolTipText = "Gerar Ordem de Serviço"
        Me.btn_Gerar_Ordem_Servico.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(47, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Lançamento"
        '
        'btn_Cliente
        '
        Me.btn_Cliente.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cliente.Location = New System.Drawing.Point(202, 2)
        Me.btn_Cliente.Name = "btn_Cliente"
        Me.btn_Cliente.Size = New System.Drawing.Size(25, 23)
        Me.btn_Cliente.TabIndex = 3
        Me.btn_Cliente.TabStop = False
        Me.btn_Cliente.Text = "..."
        Me.btn_Cliente.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Cliente.UseVisualStyleBackColor = True
        '
        'txt_Cliente
        '
        Me.txt_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cliente.Location = New System.Drawing.Point(142, 3)
        Me.txt_Cliente.Name = "txt_Cliente"
        Me.txt_Cliente.Size = New System.Drawing.Size(60, 21)
        Me.txt_Cliente.TabIndex = 2
        Me.txt_Cliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(87, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(37, 13)
        Me.Label10.TabIndex = 30
        Me.Label10.Text = "Frete"
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 34
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(202, 2)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
        Me.btn_Filial.TabIndex = 6
        Me.btn_Filial.TabStop = False
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'ed_Filial
        '
        Me.ed_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Filial.Location = New System.Drawing.Point(142, 3)
        Me.ed_Filial.Name = "ed_Filial"
        Me.ed_Filial.Size = New System.Drawing.Size(60, 21)
        Me.ed_Filial.TabIndex = 5
        Me.ed_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Carteira
        '
        Me.lbl_Carteira.AutoSize = True
        Me.lbl_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Carteira.Name = "lbl_Carteira"
        Me.lbl_Carteira.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Carteira.TabIndex = 50
        Me.lbl_Carteira.Text = "CARTEIRA"
        '
        'btn_Carteira
        '
        Me.btn_Carteira.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira.Location = New System.Drawing.Point(202, 2)
        Me.btn_Carteira.Name = "btn_Carteira"
        Me.btn_Carteira.Size = New System.Drawing.Size(25, 23)
        Me.btn_Carteira.TabIndex = 14
        Me.btn_Carteira.TabStop = False
        Me.btn_Carteira.Text = "..."
        Me.btn_Carteira.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira.UseVisualStyleBackColor = True
        '
        'txt_Carteira
        '
        Me.txt_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira.Location = New System.Drawing.Point(142, 3)
        Me.txt_Carteira.Name = "txt_Carteira"
        Me.txt_Carteira.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira.TabIndex = 13
        Me.txt_Carteira.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_FrPagto
        '
        Me.lbl_FrPagto.AutoSize = True
        Me.lbl_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FrPagto.Location = New System.Drawing.Point(229, 7)
        Me.lbl_FrPagto.Name = "lbl_FrPagto"
        Me.lbl_FrPagto.Size = New System.Drawing.Size(136, 13)
        Me.lbl_FrPagto.TabIndex = 54
        Me.lbl_FrPagto.Text = "FORMA DE PAGAMENTO"
        '
        'btn_FrPagto
        '
        Me.btn_FrPagto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_FrPagto.Location = New System.Drawing.Point(202, 2)
        Me.btn_FrPagto.Name = "btn_FrPagto"
        Me.btn_FrPagto.Size = New System.Drawing.Size(25, 23)
        Me.btn_FrPagto.TabIndex = 16
        Me.btn_FrPagto.TabStop = False
        Me.btn_FrPagto.Text = "..."
        Me.btn_FrPagto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_FrPagto.UseVisualStyleBackColor = True
        '
        'txt_FrPagto
        '
        Me.txt_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FrPagto.Location = New System.Drawing.Point(142, 3)
        Me.txt_FrPagto.Name = "txt_FrPagto"
        Me.txt_FrPagto.Size = New System.Drawing.Size(60, 21)
        Me.txt_FrPagto.TabIndex = 15
        Me.txt_FrPagto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Transportador
        '
        Me.lbl_Transportador.AutoSize = True
        Me.lbl_Transportador.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Transportador.Location = New System.Drawing.Point(229, 6)
        Me.lbl_Transportador.Name = "lbl_Transportador"
        Me.lbl_Transportador.Size = New System.Drawing.Size(106, 13)
        Me.lbl_Transportador.TabIndex = 62
        Me.lbl_Transportador.Text = "TRANSPORTADOR"
        '
        'btn_Transportador
        '
        Me.btn_Transportador.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Transportador.Location = New System.Drawing.Point(202, 2)
        Me.btn_Transportador.Name = "btn_Transportador"
        Me.btn_Transportador.Size = New System.Drawing.Size(25, 23)
        Me.btn_Transportador.TabIndex = 26
        Me.btn_Transportador.TabStop = False
        Me.btn_Transportador.Tag = "tag_transportador"
        Me.btn_Transportador.Text = "..."
        Me.btn_Transportador.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Transportador.UseVisualStyleBackColor = True
        '
        'txt_Transportador
        '
        Me.txt_Transportador.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Transportador.Location = New System.Drawing.Point(142, 3)
        Me.txt_Transportador.Name = "txt_Transportador"
        Me.txt_Transportador.Size = New System.Drawing.Size(60, 21)
        Me.txt_Transportador.TabIndex = 25
        Me.txt_Transportador.Tag = "tag_transportador"
        Me.txt_Transportador.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(54, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 65
        Me.Label2.Tag = "tag_obs"
        Me.Label2.Text = "Observações"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GroupBox1.Controls.Add(Me.Label29)
        Me.GroupBox1.Controls.Add(Me.ed_VlICMS_Subst)
        Me.GroupBox1.Controls.Add(Me.Label37)
        Me.GroupBox1.Controls.Add(Me.ed_VlServicos)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.ed_VlTotal_Desconto)
        Me.GroupBox1.Controls.Add(Me.ed_VlICMS)
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.ed_VlTotal)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.ed_VlIPI)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.Label28)
        Me.GroupBox1.Controls.Add(Me.ed_VlProdutos)
        Me.GroupBox1.Controls.Add(Me.ed_NrItens)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 665)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1263, 63)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Valores Totais do Lançamento"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(236, 17)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(81, 13)
        Me.Label29.TabIndex = 124
        Me.Label29.Text = "VL. Icms Subst."
        '
        'ed_VlICMS_Subst
        '
        Me.ed_VlICMS_Subst.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlICMS_Subst.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlICMS_Subst.Location = New System.Drawing.Point(214, 33)
        Me.ed_VlICMS_Subst.Name = "ed_VlICMS_Subst"
        Me.ed_VlICMS_Subst.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlICMS_Subst.TabIndex = 123
        Me.ed_VlICMS_Subst.Text = "0,00"
        Me.ed_VlICMS_Subst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(464, 17)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(62, 13)
        Me.Label37.TabIndex = 104
        Me.Label37.Text = "Vl. Serviços"
        '
        'ed_VlServicos
        '
        Me.ed_VlServicos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlServicos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlServicos.Location = New System.Drawing.Point(416, 33)
        Me.ed_VlServicos.Name = "ed_VlServicos"
        Me.ed_VlServicos.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlServicos.TabIndex = 103
        Me.ed_VlServicos.Text = "0,00"
        Me.ed_VlServicos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(544, 17)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(95, 13)
        Me.Label21.TabIndex = 102
        Me.Label21.Text = "Vl. Desconto Itens"
        '
        'ed_VlTotal_Desconto
        '
        Me.ed_VlTotal_Desconto.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal_Desconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal_Desconto.Location = New System.Drawing.Point(529, 33)
        Me.ed_VlTotal_Desconto.Name = "ed_VlTotal_Desconto"
        Me.ed_VlTotal_Desconto.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlTotal_Desconto.TabIndex = 101
        Me.ed_VlTotal_Desconto.Text = "0,00"
        Me.ed_VlTotal_Desconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ed_VlICMS
        '
        Me.ed_VlICMS.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlICMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlICMS.Location = New System.Drawing.Point(36, 33)
        Me.ed_VlICMS.Name = "ed_VlICMS"
        Me.ed_VlICMS.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlICMS.TabIndex = 100
        Me.ed_VlICMS.Text = "0,00"
        Me.ed_VlICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(682, 17)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(46, 13)
        Me.Label25.TabIndex = 98
        Me.Label25.Text = "Vl. Total"
        '
        'ed_VlTotal
        '
        Me.ed_VlTotal.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal.Location = New System.Drawing.Point(642, 33)
        Me.ed_VlTotal.Name = "ed_VlTotal"
        Me.ed_VlTotal.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlTotal.TabIndex = 97
        Me.ed_VlTotal.Text = "0,00"
        Me.ed_VlTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(172, 17)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(39, 13)
        Me.Label18.TabIndex = 94
        Me.Label18.Text = "VL. IPI"
        '
        'ed_VlIPI
        '
        Me.ed_VlIPI.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlIPI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlIPI.Location = New System.Drawing.Point(125, 33)
        Me.ed_VlIPI.Name = "ed_VlIPI"
        Me.ed_VlIPI.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlIPI.TabIndex = 93
        Me.ed_VlIPI.Text = "0,00"
        Me.ed_VlIPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(72, 17)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(50, 13)
        Me.Label22.TabIndex = 90
        Me.Label22.Text = "VL. ICMS"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(16, 17)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(17, 13)
        Me.Label27.TabIndex = 86
        Me.Label27.Text = "IT"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(348, 17)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(65, 13)
        Me.Label28.TabIndex = 85
        Me.Label28.Text = "Vl. Produtos"
        '
        'ed_VlProdutos
        '
        Me.ed_VlProdutos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlProdutos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlProdutos.Location = New System.Drawing.Point(327, 33)
        Me.ed_VlProdutos.Name = "ed_VlProdutos"
        Me.ed_VlProdutos.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlProdutos.TabIndex = 84
        Me.ed_VlProdutos.Text = "0,00"
        Me.ed_VlProdutos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ed_NrItens
        '
        Me.ed_NrItens.BackColor = System.Drawing.SystemColors.Window
        Me.ed_NrItens.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_NrItens.Location = New System.Drawing.Point(4, 33)
        Me.ed_NrItens.Name = "ed_NrItens"
        Me.ed_NrItens.Size = New System.Drawing.Size(29, 21)
        Me.ed_NrItens.TabIndex = 83
        Me.ed_NrItens.Text = "0"
        Me.ed_NrItens.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_OBS
        '
        Me.txt_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS.Location = New System.Drawing.Point(142, 3)
        Me.txt_OBS.MaxLength = 1500
        Me.txt_OBS.Multiline = True
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.Size = New System.Drawing.Size(730, 50)
        Me.txt_OBS.TabIndex = 45
        Me.txt_OBS.Tag = "tag_obs"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(64, 7)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(60, 13)
        Me.Label35.TabIndex = 73
        Me.Label35.Tag = "tag_vlfrete_nf"
        Me.Label35.Text = "Valor Frete"
        '
        'txt_VlFrete_NF
        '
        Me.txt_VlFrete_NF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlFrete_NF.Location = New System.Drawing.Point(142, 3)
        Me.txt_VlFrete_NF.Name = "txt_VlFrete_NF"
        Me.txt_VlFrete_NF.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlFrete_NF.TabIndex = 39
        Me.txt_VlFrete_NF.Tag = "tag_vlfrete_nf"
        Me.txt_VlFrete_NF.Text = "0,00"
        Me.txt_VlFrete_NF.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(43, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(81, 13)
        Me.Label11.TabIndex = 81
        Me.Label11.Text = "Data Entrega"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(41, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 13)
        Me.Label12.TabIndex = 80
        Me.Label12.Text = "Data Emissão"
        '
        'txt_Impostos
        '
        Me.txt_Impostos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Impostos.Location = New System.Drawing.Point(142, 3)
        Me.txt_Impostos.MaxLength = 100
        Me.txt_Impostos.Name = "txt_Impostos"
        Me.txt_Impostos.Size = New System.Drawing.Size(353, 21)
        Me.txt_Impostos.TabIndex = 33
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(63, 7)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(61, 13)
        Me.Label14.TabIndex = 86
        Me.Label14.Text = "Impostos"
        '
        'txt_Validade
        '
        Me.txt_Validade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Validade.Location = New System.Drawing.Point(142, 3)
        Me.txt_Validade.MaxLength = 50
        Me.txt_Validade.Name = "txt_Validade"
        Me.txt_Validade.Size = New System.Drawing.Size(353, 21)
        Me.txt_Validade.TabIndex = 34
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(69, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(55, 13)
        Me.Label15.TabIndex = 88
        Me.Label15.Text = "Validade"
        '
        'lbl_Status
        '
        Me.lbl_Status.AutoSize = True
        Me.lbl_Status.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Status.Location = New System.Drawing.Point(202, 7)
        Me.lbl_Status.Name = "lbl_Status"
        Me.lbl_Status.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Status.TabIndex = 8
        Me.lbl_Status.Text = "STATUS"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(80, 7)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(44, 13)
        Me.Label24.TabIndex = 93
        Me.Label24.Text = "Status"
        '
        'ed_Status
        '
        Me.ed_Status.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Status.Location = New System.Drawing.Point(142, 3)
        Me.ed_Status.Name = "ed_Status"
        Me.ed_Status.Size = New System.Drawing.Size(60, 21)
        Me.ed_Status.TabIndex = 7
        Me.ed_Status.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_PrEntrega
        '
        Me.lbl_PrEntrega.AutoSize = True
        Me.lbl_PrEntrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PrEntrega.Location = New System.Drawing.Point(229, 7)
        Me.lbl_PrEntrega.Name = "lbl_PrEntrega"
        Me.lbl_PrEntrega.Size = New System.Drawing.Size(115, 13)
        Me.lbl_PrEntrega.TabIndex = 98
        Me.lbl_PrEntrega.Text = "PRAZO DE ENTREGA"
        '
        'btn_PrEntrega
        '
        Me.btn_PrEntrega.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_PrEntrega.Location = New System.Drawing.Point(202, 2)
        Me.btn_PrEntrega.Name = "btn_PrEntrega"
        Me.btn_PrEntrega.Size = New System.Drawing.Size(25, 23)
        Me.btn_PrEntrega.TabIndex = 18
        Me.btn_PrEntrega.TabStop = False
        Me.btn_PrEntrega.Text = "..."
        Me.btn_PrEntrega.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_PrEntrega.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(21, 7)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(103, 13)
        Me.Label13.TabIndex = 97
        Me.Label13.Text = "Prazo de Entrega"
        '
        'txt_PrEntrega
        '
        Me.txt_PrEntrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrEntrega.Location = New System.Drawing.Point(142, 3)
        Me.txt_PrEntrega.Name = "txt_PrEntrega"
        Me.txt_PrEntrega.Size = New System.Drawing.Size(60, 21)
        Me.txt_PrEntrega.TabIndex = 17
        Me.txt_PrEntrega.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Vendedor
        '
        Me.lbl_Vendedor.AutoSize = True
        Me.lbl_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Size = New System.Drawing.Size(65, 13)
        Me.lbl_Vendedor.TabIndex = 102
        Me.lbl_Vendedor.Text = "VENDEDOR"
        '
        'btn_Vendedor
        '
        Me.btn_Vendedor.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Vendedor.Location = New System.Drawing.Point(202, 2)
        Me.btn_Vendedor.Name = "btn_Vendedor"
        Me.btn_Vendedor.Size = New System.Drawing.Size(25, 23)
        Me.btn_Vendedor.TabIndex = 12
        Me.btn_Vendedor.Text = "..."
        Me.btn_Vendedor.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Vendedor.UseVisualStyleBackColor = True
        '
        'txt_Vendedor
        '
        Me.txt_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor.Location = New System.Drawing.Point(142, 3)
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Size = New System.Drawing.Size(60, 21)
        Me.txt_Vendedor.TabIndex = 11
        Me.txt_Vendedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_Cabecalho
        '
        Me.txt_Cabecalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cabecalho.Location = New System.Drawing.Point(142, 3)
        Me.txt_Cabecalho.MaxLength = 1500
        Me.txt_Cabecalho.Multiline = True
        Me.txt_Cabecalho.Name = "txt_Cabecalho"
        Me.txt_Cabecalho.Size = New System.Drawing.Size(730, 50)
        Me.txt_Cabecalho.TabIndex = 44
        Me.txt_Cabecalho.Tag = "tag_cabecalho"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(67, 4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(57, 13)
        Me.Label16.TabIndex = 104
        Me.Label16.Tag = "tag_cabecalho"
        Me.Label16.Text = "Cabeçalho"
        '
        'txt_DtEntrega
        '
        Me.txt_DtEntrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtEntrega.Location = New System.Drawing.Point(142, 3)
        Me.txt_DtEntrega.Name = "txt_DtEntrega"
        Me.txt_DtEntrega.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtEntrega.TabIndex = 21
        Me.txt_DtEntrega.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtEmissao
        '
        Me.txt_DtEmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtEmissao.Location = New System.Drawing.Point(142, 3)
        Me.txt_DtEmissao.Name = "txt_DtEmissao"
        Me.txt_DtEmissao.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtEmissao.TabIndex = 19
        Me.txt_DtEmissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_Atencao
        '
        Me.txt_Atencao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Atencao.Location = New System.Drawing.Point(142, 3)
        Me.txt_Atencao.MaxLength = 100
        Me.txt_Atencao.Name = "txt_Atencao"
        Me.txt_Atencao.Size = New System.Drawing.Size(353, 21)
        Me.txt_Atencao.TabIndex = 37
        Me.txt_Atencao.Tag = "tag_atencao"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(94, 6)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(30, 13)
        Me.Label20.TabIndex = 106
        Me.Label20.Tag = "tag_atencao"
        Me.Label20.Text = "Att.:"
        '
        'lbl_Frete
        '
        Me.lbl_Frete.AutoSize = True
        Me.lbl_Frete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Frete.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Frete.Name = "lbl_Frete"
        Me.lbl_Frete.Size = New System.Drawing.Size(40, 13)
        Me.lbl_Frete.TabIndex = 196
        Me.lbl_Frete.Text = "FRETE"
        '
        'btn_Frete
        '
        Me.btn_Frete.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Frete.Location = New System.Drawing.Point(202, 2)
        Me.btn_Frete.Name = "btn_Frete"
        Me.btn_Frete.Size = New System.Drawing.Size(25, 23)
        Me.btn_Frete.TabIndex = 24
        Me.btn_Frete.TabStop = False
        Me.btn_Frete.Text = "..."
        Me.btn_Frete.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Frete.UseVisualStyleBackColor = True
        '
        'txt_Frete
        '
        Me.txt_Frete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Frete.Location = New System.Drawing.Point(142, 3)
        Me.txt_Frete.Name = "txt_Frete"
        Me.txt_Frete.Size = New System.Drawing.Size(60, 21)
        Me.txt_Frete.TabIndex = 23
        Me.txt_Frete.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_Cliente_Digitado
        '
        Me.txt_Cliente_Digitado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cliente_Digitado.Location = New System.Drawing.Point(229, 3)
        Me.txt_Cliente_Digitado.Name = "txt_Cliente_Digitado"
        Me.txt_Cliente_Digitado.Size = New System.Drawing.Size(625, 21)
        Me.txt_Cliente_Digitado.TabIndex = 4
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt, Me.lab_UsuarioAutorizou_Credito, Me.ed_UsuarioAutorizou_Credito, Me.lbl_UsuarioAutorizou_Credito})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 25)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(1263, 22)
        Me.stb_Usuarios.TabIndex = 1
        Me.stb_Usuarios.Text = "StatusStrip1"
        '
        'ed_DtCadastro
        '
        Me.ed_DtCadastro.Name = "ed_DtCadastro"
        Me.ed_DtCadastro.Size = New System.Drawing.Size(93, 17)
        Me.ed_DtCadastro.Text = "Cadastrado em: "
        '
        'lbl_DtCadastro
        '
        Me.lbl_DtCadastro.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lbl_DtCadastro.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.lbl_DtCadastro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtCadastro.Name = "lbl_DtCadastro"
        Me.lbl_DtCadastro.Size = New System.Drawing.Size(130, 17)
        Me.lbl_DtCadastro.Text = "99/99/9999 00:00:00"
        Me.lbl_DtCadastro.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ed_Usuario_Cadastro
        '
        Me.ed_Usuario_Cadastro.Name = "ed_Usuario_Cadastro"
        Me.ed_Usuario_Cadastro.Size = New System.Drawing.Size(31, 17)
        Me.ed_Usuario_Cadastro.Text = " por "
        '
        'lbl_Usuario
        '
        Me.lbl_Usuario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Usuario.Name = "lbl_Usuario"
        Me.lbl_Usuario.Size = New System.Drawing.Size(111, 17)
        Me.lbl_Usuario.Text = "Usuário Cadastrou"
        '
        'ed_DtAtualizacao
        '
        Me.ed_DtAtualizacao.Name = "ed_DtAtualizacao"
        Me.ed_DtAtualizacao.Size = New System.Drawing.Size(92, 17)
        Me.ed_DtAtualizacao.Text = " Atualizado em: "
        '
        'lbl_DtAtualizacao
        '
        Me.lbl_DtAtualizacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtAtualizacao.Name = "lbl_DtAtualizacao"
        Me.lbl_DtAtualizacao.Size = New System.Drawing.Size(140, 17)
        Me.lbl_DtAtualizacao.Text = "99/99/9999 00:00:0000"
        '
        'ed_Usuario_Atualizou
        '
        Me.ed_Usuario_Atualizou.Name = "ed_Usuario_Atualizou"
        Me.ed_Usuario_Atualizou.Size = New System.Drawing.Size(31, 17)
        Me.ed_Usuario_Atualizou.Text = " por "
        '
        'lbl_UsuarioAt
        '
        Me.lbl_UsuarioAt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UsuarioAt.Name = "lbl_UsuarioAt"
        Me.lbl_UsuarioAt.Size = New System.Drawing.Size(106, 17)
        Me.lbl_UsuarioAt.Text = "Usuário Atualizou"
        '
        'lab_UsuarioAutorizou_Credito
        '
        Me.lab_UsuarioAutorizou_Credito.Name = "lab_UsuarioAutorizou_Credito"
        Me.lab_UsuarioAutorizou_Credito.Size = New System.Drawing.Size(68, 17)
        Me.lab_UsuarioAutorizou_Credito.Text = " Autorizado"
        '
        'ed_UsuarioAutorizou_Credito
        '
        Me.ed_UsuarioAutorizou_Credito.Name = "ed_UsuarioAutorizou_Credito"
        Me.ed_UsuarioAutorizou_Credito.Size = New System.Drawing.Size(31, 17)
        Me.ed_UsuarioAutorizou_Credito.Text = " por "
        '
        'lbl_UsuarioAutorizou_Credito
        '
        Me.lbl_UsuarioAutorizou_Credito.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UsuarioAutorizou_Credito.Name = "lbl_UsuarioAutorizou_Credito"
        Me.lbl_UsuarioAutorizou_Credito.Size = New System.Drawing.Size(110, 17)
        Me.lbl_UsuarioAutorizou_Credito.Text = "Usuário Autorizou "
        '
        'txt_VlDesconto
        '
        Me.txt_VlDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlDesconto.Location = New System.Drawing.Point(142, 3)
        Me.txt_VlDesconto.Name = "txt_VlDesconto"
        Me.txt_VlDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlDesconto.TabIndex = 36
        Me.txt_VlDesconto.Tag = "tag_vldesconto"
        Me.txt_VlDesconto.Text = "0,00"
        Me.txt_VlDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(45, 7)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(79, 13)
        Me.Label30.TabIndex = 225
        Me.Label30.Tag = "tag_vldesconto"
        Me.Label30.Text = "Valor Desconto"
        '
        'txt_Codigo
        '
        Me.txt_Codigo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Codigo.Location = New System.Drawing.Point(142, 3)
        Me.txt_Codigo.MaxLength = 9
        Me.txt_Codigo.Name = "txt_Codigo"
        Me.txt_Codigo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Codigo.TabIndex = 0
        '
        'lbl_Cod
        '
        Me.lbl_Cod.AutoSize = True
        Me.lbl_Cod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cod.Location = New System.Drawing.Point(208, 7)
        Me.lbl_Cod.Name = "lbl_Cod"
        Me.lbl_Cod.Size = New System.Drawing.Size(42, 13)
        Me.lbl_Cod.TabIndex = 1
        Me.lbl_Cod.Text = "00000"
        Me.lbl_Cod.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(58, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 13)
        Me.Label4.TabIndex = 227
        Me.Label4.Tag = "tag_prdesconto"
        Me.Label4.Text = "% Desconto"
        '
        'txt_PrDesconto
        '
        Me.txt_PrDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrDesconto.Location = New System.Drawing.Point(142, 3)
        Me.txt_PrDesconto.Name = "txt_PrDesconto"
        Me.txt_PrDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrDesconto.TabIndex = 37
        Me.txt_PrDesconto.Tag = "tag_prdesconto"
        Me.txt_PrDesconto.Text = "0,00"
        Me.txt_PrDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnl_Principal
        '
        Me.pnl_Principal.AutoScroll = True
        Me.pnl_Principal.AutoScrollMargin = New System.Drawing.Size(0, 10)
        Me.pnl_Principal.Controls.Add(Me.Panel29)
        Me.pnl_Principal.Controls.Add(Me.Panel26)
        Me.pnl_Principal.Controls.Add(Me.Panel25)
        Me.pnl_Principal.Controls.Add(Me.Panel27)
        Me.pnl_Principal.Controls.Add(Me.pnl_nrpeso_bruto)
        Me.pnl_Principal.Controls.Add(Me.pnl_nrpeso_liquido)
        Me.pnl_Principal.Controls.Add(Me.pnl_nrvolumes)
        Me.pnl_Principal.Controls.Add(Me.Panel21)
        Me.pnl_Principal.Controls.Add(Me.Panel22)
        Me.pnl_Principal.Controls.Add(Me.Panel24)
        Me.pnl_Principal.Controls.Add(Me.Panel23)
        Me.pnl_Principal.Controls.Add(Me.Panel32)
        Me.pnl_Principal.Controls.Add(Me.Panel20)
        Me.pnl_Principal.Controls.Add(Me.Panel19)
        Me.pnl_Principal.Controls.Add(Me.Panel18)
        Me.pnl_Principal.Controls.Add(Me.Panel17)
        Me.pnl_Principal.Controls.Add(Me.Panel16)
        Me.pnl_Principal.Controls.Add(Me.pnl_Tabela_Preco)
        Me.pnl_Principal.Controls.Add(Me.pnl_Tipo_Orcamento)
        Me.pnl_Principal.Controls.Add(Me.Panel28)
        Me.pnl_Principal.Controls.Add(Me.Panel15)
        Me.pnl_Principal.Controls.Add(Me.Panel14)
        Me.pnl_Principal.Controls.Add(Me.Panel13)
        Me.pnl_Principal.Controls.Add(Me.Panel12)
        Me.pnl_Principal.Controls.Add(Me.Panel11)
        Me.pnl_Principal.Controls.Add(Me.Panel10)
        Me.pnl_Principal.Controls.Add(Me.Panel9)
        Me.pnl_Principal.Controls.Add(Me.Panel8)
        Me.pnl_Principal.Controls.Add(Me.Panel7)
        Me.pnl_Principal.Controls.Add(Me.Panel6)
        Me.pnl_Principal.Controls.Add(Me.Panel5)
        Me.pnl_Principal.Controls.Add(Me.Panel4)
        Me.pnl_Principal.Controls.Add(Me.Panel3)
        Me.pnl_Principal.Controls.Add(Me.Panel2)
        Me.pnl_Principal.Controls.Add(Me.Panel1)
        Me.pnl_Principal.Controls.Add(Me.lay_Produto)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 47)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(1263, 618)
        Me.pnl_Principal.TabIndex = 2
        '
        'Panel29
        '
        Me.Panel29.Controls.Add(Me.txt_VlCotacao)
        Me.Panel29.Controls.Add(Me.Label3)
        Me.Panel29.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel29.Location = New System.Drawing.Point(0, 898)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(1246, 24)
        Me.Panel29.TabIndex = 52
        Me.Panel29.Tag = "tag_vlcotacao"
        '
        'txt_VlCotacao
        '
        Me.txt_VlCotacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlCotacao.Location = New System.Drawing.Point(142, 2)
        Me.txt_VlCotacao.Name = "txt_VlCotacao"
        Me.txt_VlCotacao.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlCotacao.TabIndex = 46
        Me.txt_VlCotacao.Tag = "tag_vlcotacao"
        Me.txt_VlCotacao.Text = "0,00"
        Me.txt_VlCotacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(42, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 13)
        Me.Label3.TabIndex = 235
        Me.Label3.Tag = "tag_vlcotacao"
        Me.Label3.Text = "Cotação Moeda"
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.txt_OBS)
        Me.Panel26.Controls.Add(Me.Label2)
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel26.Location = New System.Drawing.Point(0, 845)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(1246, 53)
        Me.Panel26.TabIndex = 31
        Me.Panel26.Tag = "tag_obs"
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.txt_Cabecalho)
        Me.Panel25.Controls.Add(Me.Label16)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel25.Location = New System.Drawing.Point(0, 792)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(1246, 53)
        Me.Panel25.TabIndex = 30
        Me.Panel25.Tag = "tag_cabecalho"
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.lbl_Contato)
        Me.Panel27.Controls.Add(Me.btn_Contato)
        Me.Panel27.Controls.Add(Me.txt_Contato)
        Me.Panel27.Controls.Add(Me.Label33)
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel27.Location = New System.Drawing.Point(0, 768)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(1246, 24)
        Me.Panel27.TabIndex = 29
        Me.Panel27.Tag = "tag_Contato"
        '
        'lbl_Contato
        '
        Me.lbl_Contato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Contato.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Contato.Name = "lbl_Contato"
        Me.lbl_Contato.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Contato.TabIndex = 268
        Me.lbl_Contato.Text = "CONTATO"
        '
        'btn_Contato
        '
        Me.btn_Contato.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Contato.Location = New System.Drawing.Point(202, 2)
        Me.btn_Contato.Name = "btn_Contato"
        Me.btn_Contato.Size = New System.Drawing.Size(25, 23)
        Me.btn_Contato.TabIndex = 107
        Me.btn_Contato.TabStop = False
        Me.btn_Contato.Tag = "tag_Contato"
        Me.btn_Contato.Text = "..."
        Me.btn_Contato.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Contato.UseVisualStyleBackColor = True
        '
        'txt_Contato
        '
        Me.txt_Contato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Contato.Location = New System.Drawing.Point(142, 3)
        Me.txt_Contato.MaxLength = 100
        Me.txt_Contato.Name = "txt_Contato"
        Me.txt_Contato.Size = New System.Drawing.Size(60, 21)
        Me.txt_Contato.TabIndex = 43
        Me.txt_Contato.Tag = "tag_Contato"
        Me.txt_Contato.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(78, 6)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(46, 13)
        Me.Label33.TabIndex = 106
        Me.Label33.Tag = "tag_Contato"
        Me.Label33.Text = "Contato"
        '
        'pnl_nrpeso_bruto
        '
        Me.pnl_nrpeso_bruto.Controls.Add(Me.txt_NrPeso_Bruto)
        Me.pnl_nrpeso_bruto.Controls.Add(Me.Label41)
        Me.pnl_nrpeso_bruto.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_nrpeso_bruto.Location = New System.Drawing.Point(0, 744)
        Me.pnl_nrpeso_bruto.Name = "pnl_nrpeso_bruto"
        Me.pnl_nrpeso_bruto.Size = New System.Drawing.Size(1246, 24)
        Me.pnl_nrpeso_bruto.TabIndex = 55
        Me.pnl_nrpeso_bruto.Tag = "tag_nrpeso_bruto"
        '
        'txt_NrPeso_Bruto
        '
        Me.txt_NrPeso_Bruto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPeso_Bruto.Location = New System.Drawing.Point(142, 3)
        Me.txt_NrPeso_Bruto.Name = "txt_NrPeso_Bruto"
        Me.txt_NrPeso_Bruto.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrPeso_Bruto.TabIndex = 42
        Me.txt_NrPeso_Bruto.Tag = "tag_nrpeso_bruto"
        Me.txt_NrPeso_Bruto.Text = "0,00"
        Me.txt_NrPeso_Bruto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(65, 7)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(59, 13)
        Me.Label41.TabIndex = 252
        Me.Label41.Tag = "tag_nrpeso_bruto"
        Me.Label41.Text = "Peso Bruto"
        '
        'pnl_nrpeso_liquido
        '
        Me.pnl_nrpeso_liquido.Controls.Add(Me.txt_NrPeso_Liquido)
        Me.pnl_nrpeso_liquido.Controls.Add(Me.Label40)
        Me.pnl_nrpeso_liquido.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_nrpeso_liquido.Location = New System.Drawing.Point(0, 720)
        Me.pnl_nrpeso_liquido.Name = "pnl_nrpeso_liquido"
        Me.pnl_nrpeso_liquido.Size = New System.Drawing.Size(1246, 24)
        Me.pnl_nrpeso_liquido.TabIndex = 54
        Me.pnl_nrpeso_liquido.Tag = "tag_nrpeso_liquido"
        '
        'txt_NrPeso_Liquido
        '
        Me.txt_NrPeso_Liquido.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPeso_Liquido.Location = New System.Drawing.Point(142, 3)
        Me.txt_NrPeso_Liquido.Name = "txt_NrPeso_Liquido"
        Me.txt_NrPeso_Liquido.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrPeso_Liquido.TabIndex = 41
        Me.txt_NrPeso_Liquido.Tag = "tag_nrpeso_liquido"
        Me.txt_NrPeso_Liquido.Text = "0,00"
        Me.txt_NrPeso_Liquido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(58, 7)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(66, 13)
        Me.Label40.TabIndex = 253
        Me.Label40.Tag = "tag_nrpeso_liquido"
        Me.Label40.Text = "Peso Liquido"
        '
        'pnl_nrvolumes
        '
        Me.pnl_nrvolumes.Controls.Add(Me.txt_NrVolumes)
        Me.pnl_nrvolumes.Controls.Add(Me.Label42)
        Me.pnl_nrvolumes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_nrvolumes.Location = New System.Drawing.Point(0, 696)
        Me.pnl_nrvolumes.Name = "pnl_nrvolumes"
        Me.pnl_nrvolumes.Size = New System.Drawing.Size(1246, 24)
        Me.pnl_nrvolumes.TabIndex = 53
        Me.pnl_nrvolumes.Tag = "tag_nrvolumes"
        '
        'txt_NrVolumes
        '
        Me.txt_NrVolumes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrVolumes.Location = New System.Drawing.Point(142, 3)
        Me.txt_NrVolumes.Name = "txt_NrVolumes"
        Me.txt_NrVolumes.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrVolumes.TabIndex = 40
        Me.txt_NrVolumes.Tag = "tag_nrvolumes"
        Me.txt_NrVolumes.Text = "0,00"
        Me.txt_NrVolumes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(47, 7)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(77, 13)
        Me.Label42.TabIndex = 219
        Me.Label42.Tag = "tag_nrvolumes"
        Me.Label42.Text = "Qtde. Volumes"
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.txt_VlFrete_NF)
        Me.Panel21.Controls.Add(Me.Label35)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel21.Location = New System.Drawing.Point(0, 672)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(1246, 24)
        Me.Panel21.TabIndex = 25
        Me.Panel21.Tag = "tag_vlfrete_nf"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.txt_VlOutras)
        Me.Panel22.Controls.Add(Me.Label34)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel22.Location = New System.Drawing.Point(0, 648)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(1246, 24)
        Me.Panel22.TabIndex = 26
        Me.Panel22.Tag = "tag_vloutras"
        '
        'txt_VlOutras
        '
        Me.txt_VlOutras.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlOutras.Location = New System.Drawing.Point(142, 3)
        Me.txt_VlOutras.Name = "txt_VlOutras"
        Me.txt_VlOutras.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlOutras.TabIndex = 38
        Me.txt_VlOutras.Tag = "tag_vloutras"
        Me.txt_VlOutras.Text = "0,00"
        Me.txt_VlOutras.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(46, 7)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(78, 13)
        Me.Label34.TabIndex = 252
        Me.Label34.Tag = "tag_vloutras"
        Me.Label34.Text = "Outros Valores"
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.lbl_PrDesconto_Cascata)
        Me.Panel24.Controls.Add(Me.txt_PrDesconto)
        Me.Panel24.Controls.Add(Me.Label4)
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel24.Location = New System.Drawing.Point(0, 624)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(1246, 24)
        Me.Panel24.TabIndex = 28
        Me.Panel24.Tag = "tag_prdesconto"
        '
        'lbl_PrDesconto_Cascata
        '
        Me.lbl_PrDesconto_Cascata.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PrDesconto_Cascata.Location = New System.Drawing.Point(236, 7)
        Me.lbl_PrDesconto_Cascata.Name = "lbl_PrDesconto_Cascata"
        Me.lbl_PrDesconto_Cascata.Size = New System.Drawing.Size(200, 13)
        Me.lbl_PrDesconto_Cascata.TabIndex = 269
        Me.lbl_PrDesconto_Cascata.Text = "0"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.txt_VlDesconto)
        Me.Panel23.Controls.Add(Me.Label30)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel23.Location = New System.Drawing.Point(0, 600)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(1246, 24)
        Me.Panel23.TabIndex = 27
        Me.Panel23.Tag = "tag_vldesconto"
        '
        'Panel32
        '
        Me.Panel32.Controls.Add(Me.txt_Email)
        Me.Panel32.Controls.Add(Me.Label38)
        Me.Panel32.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel32.Location = New System.Drawing.Point(0, 576)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(1246, 24)
        Me.Panel32.TabIndex = 24
        Me.Panel32.Tag = "tag_Email"
        '
        'txt_Email
        '
        Me.txt_Email.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Email.Location = New System.Drawing.Point(142, 3)
        Me.txt_Email.MaxLength = 1000
        Me.txt_Email.Name = "txt_Email"
        Me.txt_Email.Size = New System.Drawing.Size(353, 21)
        Me.txt_Email.TabIndex = 35
        Me.txt_Email.Tag = "tag_Email"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(91, 6)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(31, 13)
        Me.Label38.TabIndex = 64
        Me.Label38.Tag = "tag_Email"
        Me.Label38.Text = "Email"
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.txt_Atencao)
        Me.Panel20.Controls.Add(Me.Label20)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel20.Location = New System.Drawing.Point(0, 552)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(1246, 24)
        Me.Panel20.TabIndex = 23
        Me.Panel20.Tag = "tag_atencao"
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.txt_DtRetorno)
        Me.Panel19.Controls.Add(Me.Label9)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel19.Location = New System.Drawing.Point(0, 528)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(1246, 24)
        Me.Panel19.TabIndex = 22
        Me.Panel19.Tag = "tag_DtRetorno"
        '
        'txt_DtRetorno
        '
        Me.txt_DtRetorno.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtRetorno.Location = New System.Drawing.Point(142, 3)
        Me.txt_DtRetorno.Name = "txt_DtRetorno"
        Me.txt_DtRetorno.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtRetorno.TabIndex = 36
        Me.txt_DtRetorno.Tag = "tag_DtRetorno"
        Me.txt_DtRetorno.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(52, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 13)
        Me.Label9.TabIndex = 264
        Me.Label9.Tag = "tag_DtRetorno"
        Me.Label9.Text = "Data Retorno"
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.txt_DtVencimento)
        Me.Panel18.Controls.Add(Me.Label8)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel18.Location = New System.Drawing.Point(0, 504)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(1246, 24)
        Me.Panel18.TabIndex = 21
        Me.Panel18.Tag = "tag_DtVencimento"
        '
        'txt_DtVencimento
        '
        Me.txt_DtVencimento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtVencimento.Location = New System.Drawing.Point(142, 3)
        Me.txt_DtVencimento.Name = "txt_DtVencimento"
        Me.txt_DtVencimento.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtVencimento.TabIndex = 35
        Me.txt_DtVencimento.Tag = "tag_DtVencimento"
        Me.txt_DtVencimento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(36, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 13)
        Me.Label8.TabIndex = 262
        Me.Label8.Tag = "tag_DtVencimento"
        Me.Label8.Text = "Data Vencimento"
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.txt_Validade)
        Me.Panel17.Controls.Add(Me.Label15)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel17.Location = New System.Drawing.Point(0, 480)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(1246, 24)
        Me.Panel17.TabIndex = 20
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.txt_Impostos)
        Me.Panel16.Controls.Add(Me.Label14)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Location = New System.Drawing.Point(0, 456)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(1246, 24)
        Me.Panel16.TabIndex = 19
        '
        'pnl_Tabela_Preco
        '
        Me.pnl_Tabela_Preco.Controls.Add(Me.Label6)
        Me.pnl_Tabela_Preco.Controls.Add(Me.txt_Tabela_Preco)
        Me.pnl_Tabela_Preco.Controls.Add(Me.btn_Tabela_Preco)
        Me.pnl_Tabela_Preco.Controls.Add(Me.lbl_Tabela_Preco)
        Me.pnl_Tabela_Preco.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Tabela_Preco.Location = New System.Drawing.Point(0, 432)
        Me.pnl_Tabela_Preco.Name = "pnl_Tabela_Preco"
        Me.pnl_Tabela_Preco.Size = New System.Drawing.Size(1246, 24)
        Me.pnl_Tabela_Preco.TabIndex = 18
        Me.pnl_Tabela_Preco.Tag = "tag_Tabela_Preco"
        '
        'txt_Tabela_Preco
        '
        Me.txt_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tabela_Preco.Location = New System.Drawing.Point(142, 3)
        Me.txt_Tabela_Preco.Name = "txt_Tabela_Preco"
        Me.txt_Tabela_Preco.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tabela_Preco.TabIndex = 248
        Me.txt_Tabela_Preco.Tag = "tag_Tabela_Preco"
        Me.txt_Tabela_Preco.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Tabela_Preco
        '
        Me.btn_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tabela_Preco.Location = New System.Drawing.Point(202, 2)
        Me.btn_Tabela_Preco.Name = "btn_Tabela_Preco"
        Me.btn_Tabela_Preco.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tabela_Preco.TabIndex = 249
        Me.btn_Tabela_Preco.TabStop = False
        Me.btn_Tabela_Preco.Tag = "tag_Tabela_Preco"
        Me.btn_Tabela_Preco.Text = "..."
        Me.btn_Tabela_Preco.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tabela_Preco.UseVisualStyleBackColor = True
        '
        'lbl_Tabela_Preco
        '
        Me.lbl_Tabela_Preco.AutoSize = True
        Me.lbl_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Tabela_Preco.Name = "lbl_Tabela_Preco"
        Me.lbl_Tabela_Preco.Size = New System.Drawing.Size(88, 13)
        Me.lbl_Tabela_Preco.TabIndex = 251
        Me.lbl_Tabela_Preco.Tag = "tag_Tabela_Preco"
        Me.lbl_Tabela_Preco.Text = "TABELA PRECO"
        '
        'pnl_Tipo_Orcamento
        '
        Me.pnl_Tipo_Orcamento.Controls.Add(Me.Label7)
        Me.pnl_Tipo_Orcamento.Controls.Add(Me.txt_Tipo_Orcamento)
        Me.pnl_Tipo_Orcamento.Controls.Add(Me.lbl_Tipo_Orcamento)
        Me.pnl_Tipo_Orcamento.Controls.Add(Me.btn_Tipo_Orcamento)
        Me.pnl_Tipo_Orcamento.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Tipo_Orcamento.Location = New System.Drawing.Point(0, 408)
        Me.pnl_Tipo_Orcamento.Name = "pnl_Tipo_Orcamento"
        Me.pnl_Tipo_Orcamento.Size = New System.Drawing.Size(1246, 24)
        Me.pnl_Tipo_Orcamento.TabIndex = 17
        Me.pnl_Tipo_Orcamento.Tag = "tag_Tipo_Orcamento"
        '
        'txt_Tipo_Orcamento
        '
        Me.txt_Tipo_Orcamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo_Orcamento.Location = New System.Drawing.Point(142, 3)
        Me.txt_Tipo_Orcamento.Name = "txt_Tipo_Orcamento"
        Me.txt_Tipo_Orcamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tipo_Orcamento.TabIndex = 1
        Me.txt_Tipo_Orcamento.Tag = "tag_Tipo_Atendimento"
        Me.txt_Tipo_Orcamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Tipo_Orcamento
        '
        Me.lbl_Tipo_Orcamento.AutoSize = True
        Me.lbl_Tipo_Orcamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo_Orcamento.Location = New System.Drawing.Point(230, 6)
        Me.lbl_Tipo_Orcamento.Name = "lbl_Tipo_Orcamento"
        Me.lbl_Tipo_Orcamento.Size = New System.Drawing.Size(106, 13)
        Me.lbl_Tipo_Orcamento.TabIndex = 269
        Me.lbl_Tipo_Orcamento.Text = "TIPO ORCAMENTO"
        '
        'btn_Tipo_Orcamento
        '
        Me.btn_Tipo_Orcamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tipo_Orcamento.Location = New System.Drawing.Point(202, 2)
        Me.btn_Tipo_Orcamento.Name = "btn_Tipo_Orcamento"
        Me.btn_Tipo_Orcamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tipo_Orcamento.TabIndex = 4
        Me.btn_Tipo_Orcamento.TabStop = False
        Me.btn_Tipo_Orcamento.Tag = "tag_Tipo_Atendimento"
        Me.btn_Tipo_Orcamento.Text = "..."
        Me.btn_Tipo_Orcamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tipo_Orcamento.UseVisualStyleBackColor = True
        '
        'Panel28
        '
        Me.Panel28.Controls.Add(Me.Label17)
        Me.Panel28.Controls.Add(Me.txt_Moeda)
        Me.Panel28.Controls.Add(Me.btn_Moeda)
        Me.Panel28.Controls.Add(Me.lbl_Moeda)
        Me.Panel28.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel28.Location = New System.Drawing.Point(0, 384)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(1246, 24)
        Me.Panel28.TabIndex = 16
        Me.Panel28.Tag = "tag_moeda"
        '
        'txt_Moeda
        '
        Me.txt_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Moeda.Location = New System.Drawing.Point(142, 3)
        Me.txt_Moeda.Name = "txt_Moeda"
        Me.txt_Moeda.Size = New System.Drawing.Size(60, 21)
        Me.txt_Moeda.TabIndex = 36
        Me.txt_Moeda.Tag = "tag_moeda"
        Me.txt_Moeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Moeda
        '
        Me.btn_Moeda.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Moeda.Location = New System.Drawing.Point(202, 2)
        Me.btn_Moeda.Name = "btn_Moeda"
        Me.btn_Moeda.Size = New System.Drawing.Size(25, 23)
        Me.btn_Moeda.TabIndex = 37
        Me.btn_Moeda.Tag = "tag_moeda"
        Me.btn_Moeda.Text = "..."
        Me.btn_Moeda.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Moeda.UseVisualStyleBackColor = True
        '
        'lbl_Moeda
        '
        Me.lbl_Moeda.AutoSize = True
        Me.lbl_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Moeda.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Moeda.Name = "lbl_Moeda"
        Me.lbl_Moeda.Size = New System.Drawing.Size(47, 13)
        Me.lbl_Moeda.TabIndex = 198
        Me.lbl_Moeda.Text = "MOEDA"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.Label19)
        Me.Panel15.Controls.Add(Me.txt_Obra)
        Me.Panel15.Controls.Add(Me.btn_Obra)
        Me.Panel15.Controls.Add(Me.lbl_Obra)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(0, 360)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(1246, 24)
        Me.Panel15.TabIndex = 15
        Me.Panel15.Tag = "tag_Obra"
        '
        'txt_Obra
        '
        Me.txt_Obra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Obra.Location = New System.Drawing.Point(142, 3)
        Me.txt_Obra.Name = "txt_Obra"
        Me.txt_Obra.Size = New System.Drawing.Size(60, 21)
        Me.txt_Obra.TabIndex = 31
        Me.txt_Obra.Tag = "tag_Obra"
        Me.txt_Obra.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Obra
        '
        Me.btn_Obra.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Obra.Location = New System.Drawing.Point(202, 2)
        Me.btn_Obra.Name = "btn_Obra"
        Me.btn_Obra.Size = New System.Drawing.Size(25, 23)
        Me.btn_Obra.TabIndex = 32
        Me.btn_Obra.TabStop = False
        Me.btn_Obra.Tag = "tag_Obra"
        Me.btn_Obra.Text = "..."
        Me.btn_Obra.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Obra.UseVisualStyleBackColor = True
        '
        'lbl_Obra
        '
        Me.lbl_Obra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Obra.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Obra.Name = "lbl_Obra"
        Me.lbl_Obra.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Obra.TabIndex = 267
        Me.lbl_Obra.Text = "OBRA"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.Label23)
        Me.Panel14.Controls.Add(Me.txt_Vendedor_Indicador_Venda)
        Me.Panel14.Controls.Add(Me.btn_Indicador_Venda)
        Me.Panel14.Controls.Add(Me.lbl_Vendedor_Indicador_Venda)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 336)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(1246, 24)
        Me.Panel14.TabIndex = 14
        Me.Panel14.Tag = "tag_Vendedor_Indicador_Venda"
        '
        'txt_Vendedor_Indicador_Venda
        '
        Me.txt_Vendedor_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor_Indicador_Venda.Location = New System.Drawing.Point(142, 3)
        Me.txt_Vendedor_Indicador_Venda.Name = "txt_Vendedor_Indicador_Venda"
        Me.txt_Vendedor_Indicador_Venda.Size = New System.Drawing.Size(60, 21)
        Me.txt_Vendedor_Indicador_Venda.TabIndex = 29
        Me.txt_Vendedor_Indicador_Venda.Tag = "tag_Vendedor_Indicador_Venda"
        Me.txt_Vendedor_Indicador_Venda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Indicador_Venda
        '
        Me.btn_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Indicador_Venda.Location = New System.Drawing.Point(202, 2)
        Me.btn_Indicador_Venda.Name = "btn_Indicador_Venda"
        Me.btn_Indicador_Venda.Size = New System.Drawing.Size(25, 23)
        Me.btn_Indicador_Venda.TabIndex = 30
        Me.btn_Indicador_Venda.Tag = "tag_Vendedor_Indicador_Venda"
        Me.btn_Indicador_Venda.Text = "..."
        Me.btn_Indicador_Venda.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Indicador_Venda.UseVisualStyleBackColor = True
        '
        'lbl_Vendedor_Indicador_Venda
        '
        Me.lbl_Vendedor_Indicador_Venda.AutoSize = True
        Me.lbl_Vendedor_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor_Indicador_Venda.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Vendedor_Indicador_Venda.Name = "lbl_Vendedor_Indicador_Venda"
        Me.lbl_Vendedor_Indicador_Venda.Size = New System.Drawing.Size(171, 13)
        Me.lbl_Vendedor_Indicador_Venda.TabIndex = 260
        Me.lbl_Vendedor_Indicador_Venda.Text = "VENDEDOR INDICADOR VENDA"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.Label26)
        Me.Panel13.Controls.Add(Me.txt_Veiculo)
        Me.Panel13.Controls.Add(Me.lbl_Veiculo)
        Me.Panel13.Controls.Add(Me.btn_Veiculo)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel13.Location = New System.Drawing.Point(0, 312)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(1246, 24)
        Me.Panel13.TabIndex = 13
        Me.Panel13.Tag = "tag_veiculo"
        '
        'txt_Veiculo
        '
        Me.txt_Veiculo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Veiculo.Location = New System.Drawing.Point(142, 3)
        Me.txt_Veiculo.Name = "txt_Veiculo"
        Me.txt_Veiculo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Veiculo.TabIndex = 27
        Me.txt_Veiculo.Tag = "tag_veiculo"
        Me.txt_Veiculo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Veiculo
        '
        Me.lbl_Veiculo.AutoSize = True
        Me.lbl_Veiculo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Veiculo.Location = New System.Drawing.Point(229, 6)
        Me.lbl_Veiculo.Name = "lbl_Veiculo"
        Me.lbl_Veiculo.Size = New System.Drawing.Size(54, 13)
        Me.lbl_Veiculo.TabIndex = 256
        Me.lbl_Veiculo.Text = "VEICULO"
        '
        'btn_Veiculo
        '
        Me.btn_Veiculo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Veiculo.Location = New System.Drawing.Point(202, 2)
        Me.btn_Veiculo.Name = "btn_Veiculo"
        Me.btn_Veiculo.Size = New System.Drawing.Size(25, 23)
        Me.btn_Veiculo.TabIndex = 28
        Me.btn_Veiculo.TabStop = False
        Me.btn_Veiculo.Tag = "tag_veiculo"
        Me.btn_Veiculo.Text = "..."
        Me.btn_Veiculo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Veiculo.UseVisualStyleBackColor = True
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.Label31)
        Me.Panel12.Controls.Add(Me.txt_Transportador)
        Me.Panel12.Controls.Add(Me.lbl_Transportador)
        Me.Panel12.Controls.Add(Me.btn_Transportador)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(0, 288)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(1246, 24)
        Me.Panel12.TabIndex = 12
        Me.Panel12.Tag = "tag_transportador"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.txt_Frete)
        Me.Panel11.Controls.Add(Me.btn_Frete)
        Me.Panel11.Controls.Add(Me.lbl_Frete)
        Me.Panel11.Controls.Add(Me.Label10)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 264)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(1246, 24)
        Me.Panel11.TabIndex = 11
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.txt_DtEntrega)
        Me.Panel10.Controls.Add(Me.Label11)
        Me.Panel10.Controls.Add(Me.lbl_Dav_Impresso_PDV)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 240)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(1246, 24)
        Me.Panel10.TabIndex = 10
        '
        'lbl_Dav_Impresso_PDV
        '
        Me.lbl_Dav_Impresso_PDV.AutoSize = True
        Me.lbl_Dav_Impresso_PDV.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Dav_Impresso_PDV.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Dav_Impresso_PDV.Name = "lbl_Dav_Impresso_PDV"
        Me.lbl_Dav_Impresso_PDV.Size = New System.Drawing.Size(116, 13)
        Me.lbl_Dav_Impresso_PDV.TabIndex = 22
        Me.lbl_Dav_Impresso_PDV.Text = "DAV IMPRESSO PDV"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.txt_DtEmissao)
        Me.Panel9.Controls.Add(Me.Label12)
        Me.Panel9.Controls.Add(Me.lbl_Ordem_Servico)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 216)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(1246, 24)
        Me.Panel9.TabIndex = 9
        '
        'lbl_Ordem_Servico
        '
        Me.lbl_Ordem_Servico.AutoSize = True
        Me.lbl_Ordem_Servico.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Ordem_Servico.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Ordem_Servico.Name = "lbl_Ordem_Servico"
        Me.lbl_Ordem_Servico.Size = New System.Drawing.Size(98, 13)
        Me.lbl_Ordem_Servico.TabIndex = 20
        Me.lbl_Ordem_Servico.Text = "ORDEM SERVICO"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.txt_PrEntrega)
        Me.Panel8.Controls.Add(Me.Label13)
        Me.Panel8.Controls.Add(Me.btn_PrEntrega)
        Me.Panel8.Controls.Add(Me.lbl_PrEntrega)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 192)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1246, 24)
        Me.Panel8.TabIndex = 8
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Label32)
        Me.Panel7.Controls.Add(Me.txt_FrPagto)
        Me.Panel7.Controls.Add(Me.lbl_FrPagto)
        Me.Panel7.Controls.Add(Me.btn_FrPagto)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 168)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(1246, 24)
        Me.Panel7.TabIndex = 7
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label36)
        Me.Panel6.Controls.Add(Me.txt_Carteira)
        Me.Panel6.Controls.Add(Me.lbl_Carteira)
        Me.Panel6.Controls.Add(Me.btn_Carteira)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 144)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1246, 24)
        Me.Panel6.TabIndex = 6
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label39)
        Me.Panel5.Controls.Add(Me.txt_Vendedor)
        Me.Panel5.Controls.Add(Me.btn_Vendedor)
        Me.Panel5.Controls.Add(Me.lbl_Vendedor)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 120)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1246, 24)
        Me.Panel5.TabIndex = 5
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.txt_Status_Situacao)
        Me.Panel4.Controls.Add(Me.btn_Status_Situacao)
        Me.Panel4.Controls.Add(Me.lbl_Status_Situacao)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 96)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1246, 24)
        Me.Panel4.TabIndex = 4
        Me.Panel4.Tag = "tag_Status_Situacao"
        '
        'txt_Status_Situacao
        '
        Me.txt_Status_Situacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Status_Situacao.Location = New System.Drawing.Point(142, 3)
        Me.txt_Status_Situacao.MaxLength = 9
        Me.txt_Status_Situacao.Name = "txt_Status_Situacao"
        Me.txt_Status_Situacao.Size = New System.Drawing.Size(60, 21)
        Me.txt_Status_Situacao.TabIndex = 9
        Me.txt_Status_Situacao.Tag = "tag_Status_Situacao"
        Me.txt_Status_Situacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Status_Situacao
        '
        Me.btn_Status_Situacao.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Status_Situacao.Location = New System.Drawing.Point(202, 2)
        Me.btn_Status_Situacao.Name = "btn_Status_Situacao"
        Me.btn_Status_Situacao.Size = New System.Drawing.Size(25, 23)
        Me.btn_Status_Situacao.TabIndex = 10
        Me.btn_Status_Situacao.TabStop = False
        Me.btn_Status_Situacao.Tag = "tag_Status_Situacao"
        Me.btn_Status_Situacao.Text = "..."
        Me.btn_Status_Situacao.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Status_Situacao.UseVisualStyleBackColor = True
        '
        'lbl_Status_Situacao
        '
        Me.lbl_Status_Situacao.AutoSize = True
        Me.lbl_Status_Situacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Status_Situacao.Location = New System.Drawing.Point(229, 7)
        Me.lbl_Status_Situacao.Name = "lbl_Status_Situacao"
        Me.lbl_Status_Situacao.Size = New System.Drawing.Size(65, 13)
        Me.lbl_Status_Situacao.TabIndex = 248
        Me.lbl_Status_Situacao.Text = "SITUACAO"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(24, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 249
        Me.Label5.Tag = "tag_Status_Situacao"
        Me.Label5.Text = "Situação"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ed_Status)
        Me.Panel3.Controls.Add(Me.Label24)
        Me.Panel3.Controls.Add(Me.lbl_Status)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 72)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1246, 24)
        Me.Panel3.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label43)
        Me.Panel2.Controls.Add(Me.ed_Filial)
        Me.Panel2.Controls.Add(Me.lbl_Filial)
        Me.Panel2.Controls.Add(Me.btn_Filial)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 48)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1246, 24)
        Me.Panel2.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label44)
        Me.Panel1.Controls.Add(Me.txt_Cliente)
        Me.Panel1.Controls.Add(Me.txt_Cliente_Digitado)
        Me.Panel1.Controls.Add(Me.btn_Cliente)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1246, 24)
        Me.Panel1.TabIndex = 1
        '
        'lay_Produto
        '
        Me.lay_Produto.Controls.Add(Me.lbl_Pessoa_Compradora)
        Me.lay_Produto.Controls.Add(Me.lbl_Cliente_Fantasia)
        Me.lay_Produto.Controls.Add(Me.lbl_Cliente_Nome)
        Me.lay_Produto.Controls.Add(Me.txt_Codigo)
        Me.lay_Produto.Controls.Add(Me.lbl_Cod)
        Me.lay_Produto.Controls.Add(Me.Label1)
        Me.lay_Produto.Controls.Add(Me.lbl_Cliente)
        Me.lay_Produto.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Produto.Location = New System.Drawing.Point(0, 0)
        Me.lay_Produto.Name = "lay_Produto"
        Me.lay_Produto.Size = New System.Drawing.Size(1246, 24)
        Me.lay_Produto.TabIndex = 0
        '
        'lbl_Pessoa_Compradora
        '
        Me.lbl_Pessoa_Compradora.AutoSize = True
        Me.lbl_Pessoa_Compradora.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lbl_Pessoa_Compradora.ForeColor = System.Drawing.Color.Black
        Me.lbl_Pessoa_Compradora.Location = New System.Drawing.Point(539, 7)
        Me.lbl_Pessoa_Compradora.Name = "lbl_Pessoa_Compradora"
        Me.lbl_Pessoa_Compradora.Size = New System.Drawing.Size(133, 13)
        Me.lbl_Pessoa_Compradora.TabIndex = 64
        Me.lbl_Pessoa_Compradora.Text = "PESSOA COMPRADORA"
        Me.lbl_Pessoa_Compradora.Visible = False
        '
        'lbl_Cliente_Fantasia
        '
        Me.lbl_Cliente_Fantasia.AutoSize = True
        Me.lbl_Cliente_Fantasia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente_Fantasia.Location = New System.Drawing.Point(423, 7)
        Me.lbl_Cliente_Fantasia.Name = "lbl_Cliente_Fantasia"
        Me.lbl_Cliente_Fantasia.Size = New System.Drawing.Size(110, 13)
        Me.lbl_Cliente_Fantasia.TabIndex = 6
        Me.lbl_Cliente_Fantasia.Text = "CLIENTE FANTASIA"
        Me.lbl_Cliente_Fantasia.Visible = False
        '
        'lbl_Cliente_Nome
        '
        Me.lbl_Cliente_Nome.AutoSize = True
        Me.lbl_Cliente_Nome.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente_Nome.Location = New System.Drawing.Point(332, 7)
        Me.lbl_Cliente_Nome.Name = "lbl_Cliente_Nome"
        Me.lbl_Cliente_Nome.Size = New System.Drawing.Size(85, 13)
        Me.lbl_Cliente_Nome.TabIndex = 5
        Me.lbl_Cliente_Nome.Text = "CLIENTE NOME"
        Me.lbl_Cliente_Nome.Visible = False
        '
        'lbl_Cliente
        '
        Me.lbl_Cliente.AutoSize = True
        Me.lbl_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente.Location = New System.Drawing.Point(275, 7)
        Me.lbl_Cliente.Name = "lbl_Cliente"
        Me.lbl_Cliente.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Cliente.TabIndex = 2
        Me.lbl_Cliente.Text = "CLIENTE"
        Me.lbl_Cliente.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(55, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 13)
        Me.Label6.TabIndex = 290
        Me.Label6.Tag = "tag_Tabela_Preco"
        Me.Label6.Text = "Tabela Preço"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(41, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 13)
        Me.Label7.TabIndex = 291
        Me.Label7.Tag = "tag_Tipo_Orcamento"
        Me.Label7.Text = "Tipo Orçamento"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(85, 6)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(39, 13)
        Me.Label17.TabIndex = 292
        Me.Label17.Tag = "tag_moeda"
        Me.Label17.Text = "Moeda"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(93, 6)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(31, 13)
        Me.Label19.TabIndex = 293
        Me.Label19.Tag = "tag_Obra"
        Me.Label19.Text = "Obra"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(39, 6)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(85, 13)
        Me.Label23.TabIndex = 294
        Me.Label23.Tag = "tag_Vendedor_Indicador_Venda"
        Me.Label23.Text = "Indicador Venda"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(84, 6)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(40, 13)
        Me.Label26.TabIndex = 295
        Me.Label26.Tag = "tag_veiculo"
        Me.Label26.Text = "Veículo"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(48, 6)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(76, 13)
        Me.Label31.TabIndex = 296
        Me.Label31.Tag = "tag_transportador"
        Me.Label31.Text = "Transportador"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(13, 6)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(111, 13)
        Me.Label32.TabIndex = 289
        Me.Label32.Text = "Forma Pagamento"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(71, 6)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(53, 13)
        Me.Label36.TabIndex = 290
        Me.Label36.Text = "Carteira"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(63, 6)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(61, 13)
        Me.Label39.TabIndex = 291
        Me.Label39.Text = "Vendedor"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(92, 6)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(32, 13)
        Me.Label43.TabIndex = 292
        Me.Label43.Text = "Filial"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(78, 6)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(46, 13)
        Me.Label44.TabIndex = 292
        Me.Label44.Text = "Cliente"
        '
        'frm_Orcamentos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1263, 728)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.stb_Usuarios)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Orcamentos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1"
        Me.Text = "Orçamento de Venda - Dav - Documento Auxiliar de Venda"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        Me.Panel26.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.pnl_nrpeso_bruto.ResumeLayout(False)
        Me.pnl_nrpeso_bruto.PerformLayout()
        Me.pnl_nrpeso_liquido.ResumeLayout(False)
        Me.pnl_nrpeso_liquido.PerformLayout()
        Me.pnl_nrvolumes.ResumeLayout(False)
        Me.pnl_nrvolumes.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel32.ResumeLayout(False)
        Me.Panel32.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.pnl_Tabela_Preco.ResumeLayout(False)
        Me.pnl_Tabela_Preco.PerformLayout()
        Me.pnl_Tipo_Orcamento.ResumeLayout(False)
        Me.pnl_Tipo_Orcamento.PerformLayout()
        Me.Panel28.ResumeLayout(False)
        Me.Panel28.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.lay_Produto.ResumeLayout(False)
        Me.lay_Produto.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
