''' <summary>
''' The layout half of frm_Ordem_Servico's designer, which the sources lack: it creates the
''' controls the other designer files and frm_Ordem_Servico.vb declare, the toolbar buttons on bar_Menu, the status labels
''' on the status bar, the grid columns on the first grid, and the other fields one under the
''' other in columns, in declaration order.
''' </summary>
Partial Class frm_Ordem_Servico

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.btn_Indicador_Venda = New System.Windows.Forms.Button()
        Me.btn_Moeda = New System.Windows.Forms.Button()
        Me.label_Moeda = New System.Windows.Forms.Label()
        Me.lbl_Moeda = New System.Windows.Forms.Label()
        Me.lbl_Vendedor_Indicador_Venda = New System.Windows.Forms.Label()
        Me.pnlCotacao = New System.Windows.Forms.Panel()
        Me.txt_Vendedor_Indicador_Venda = New System.Windows.Forms.TextBox()
        Me.txt_VlCotacao = New System.Windows.Forms.TextBox()
        Me.btn_Atualizar_Valor_Ultima_Cotacao = New System.Windows.Forms.ToolStripMenuItem()
        Me.txt_NrSerie = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_Modelo = New System.Windows.Forms.TextBox()
        Me.lbl_Modelo = New System.Windows.Forms.Label()
        Me.btn_Modelo = New System.Windows.Forms.Button()
        Me.txt_Marca = New System.Windows.Forms.TextBox()
        Me.lbl_Marca = New System.Windows.Forms.Label()
        Me.btn_Marca = New System.Windows.Forms.Button()
        Me.lbl_Equipamento = New System.Windows.Forms.TextBox()
        Me.txt_Equipamento = New System.Windows.Forms.TextBox()
        Me.btn_Equipamento = New System.Windows.Forms.Button()
        Me.txt_NrTelefone = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Contato = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_Cliente_Digitado = New System.Windows.Forms.TextBox()
        Me.btn_Detalhamento_Produtos = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.cmb_Enviar = New System.Windows.Forms.ComboBox()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txt_Codigo = New System.Windows.Forms.TextBox()
        Me.lbl_Cod = New System.Windows.Forms.Label()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.btn_Custos = New System.Windows.Forms.ToolStripButton()
        Me.txt_NrRenavam = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_NrPlaca = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Ano_Modelo = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_Ano_Fabricacao = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_ImprimirOrdemDeServico = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Imprimir_DAV = New System.Windows.Forms.ToolStripMenuItem()
        Me.txt_Quilometragem = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txt_Hora_Inicio = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Finalizar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar_OS = New System.Windows.Forms.ToolStripButton()
        Me.lbl_Vendedor = New System.Windows.Forms.Label()
        Me.btn_Vendedor = New System.Windows.Forms.Button()
        Me.txt_Vendedor = New System.Windows.Forms.TextBox()
        Me.btn_Nota = New System.Windows.Forms.ToolStripButton()
        Me.lbl_Cliente = New System.Windows.Forms.Label()
        Me.txt_Documento = New System.Windows.Forms.TextBox()
        Me.txt_VlDesconto = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ed_VlDesconto_Itens = New System.Windows.Forms.TextBox()
        Me.txt_Status_Situacao = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lbl_Status_Situacao = New System.Windows.Forms.Label()
        Me.btn_Status_Situacao = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txt_PrDesconto = New System.Windows.Forms.TextBox()
        Me.txt_Observacoes_Internas = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.btn_Orcamento = New System.Windows.Forms.ToolStripButton()
        Me.btn_ImprimirEtiquetas = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.ed_VlServicos = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.ed_VlProdutos = New System.Windows.Forms.TextBox()
        Me.btn_Gerar_Pedido = New System.Windows.Forms.ToolStripButton()
        Me.btn_Copiar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_GerarOrdemDeProducao = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbl_Orcamento = New System.Windows.Forms.Label()
        Me.txt_Veiculo = New System.Windows.Forms.TextBox()
        Me.btn_Veiculo = New System.Windows.Forms.Button()
        Me.lbl_Veiculo = New System.Windows.Forms.Label()
        Me.txt_Observacoes_Transporte = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.ed_DtAutorizacao_Credito = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAutorizacao_Credito = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Autorizou_Credito = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario_Autorizou_Credito = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Detalhamento_Equipamentos = New System.Windows.Forms.ToolStripMenuItem()
        Me.txt_VlFrete_NF = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.btn_Gerar_Nota_Fiscal_Entrada_Outras_NF = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Gerar_Nota_Fiscal_Devolucao_Outras_NF = New System.Windows.Forms.ToolStripMenuItem()
        Me.txt_DtLancamento = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txt_NrBloco = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.txt_HrChegada = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txt_HrSaida = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Nova_Anotacao_Agenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Abrir_Agenda_Compromissos = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Imprimir_Romaneio = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ImprimirOrdemDeServico_Mod2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ImprimirOrdemDeServico_Mod3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.txt_Tipo_Atendimento = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.btn_Tipo_Atendimento = New System.Windows.Forms.Button()
        Me.lbl_Tipo_Atendimento = New System.Windows.Forms.Label()
        Me.btn_Detalhamento_Materia_Prima = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Gerar_Requisicao_Produtos = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Rastreamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lay_Produto = New System.Windows.Forms.Panel()
        Me.pnl_Obra = New System.Windows.Forms.Panel()
        Me.lbl_Obra = New System.Windows.Forms.Label()
        Me.txt_Obra = New System.Windows.Forms.TextBox()
        Me.btn_Obra = New System.Windows.Forms.Button()
        Me.btn_Itens_NF_Entrada_Vinculados = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.txt_Terceiro = New System.Windows.Forms.TextBox()
        Me.btn_Terceiro = New System.Windows.Forms.Button()
        Me.lbl_Terceiro = New System.Windows.Forms.Label()
        Me.pnl_Tabela_Preco = New System.Windows.Forms.Panel()
        Me.txt_Tabela_Preco = New System.Windows.Forms.TextBox()
        Me.btn_Tabela_Preco = New System.Windows.Forms.Button()
        Me.lbl_Tabela_Preco = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ed_VlDesconto_Servicos = New System.Windows.Forms.TextBox()
        Me.pnl_Descarregado = New System.Windows.Forms.Panel()
        Me.label_Descarregado = New System.Windows.Forms.Label()
        Me.txt_Descarregado = New System.Windows.Forms.TextBox()
        Me.pnl_Carregado = New System.Windows.Forms.Panel()
        Me.label_Carregado = New System.Windows.Forms.Label()
        Me.txt_Carregado = New System.Windows.Forms.TextBox()
        Me.pnl_Material_Da_Carga = New System.Windows.Forms.Panel()
        Me.label_Material_Da_Carga = New System.Windows.Forms.Label()
        Me.txt_Material_Da_Carga = New System.Windows.Forms.TextBox()
        Me.pnl_Tipo_De_Carga = New System.Windows.Forms.Panel()
        Me.label_Tipo_De_Carga = New System.Windows.Forms.Label()
        Me.txt_Tipo_De_Carga = New System.Windows.Forms.TextBox()
        Me.pnl_Navegacao = New System.Windows.Forms.Panel()
        Me.label_Navegacao = New System.Windows.Forms.Label()
        Me.txt_Navegacao = New System.Windows.Forms.TextBox()
        Me.pnl_Nacionalidade = New System.Windows.Forms.Panel()
        Me.label_Nacionalidade = New System.Windows.Forms.Label()
        Me.txt_Nacionalidade = New System.Windows.Forms.TextBox()
        Me.pnl_LOA = New System.Windows.Forms.Panel()
        Me.label_LOA = New System.Windows.Forms.Label()
        Me.txt_LOA = New System.Windows.Forms.TextBox()
        Me.pnl_Porto_De_Destino = New System.Windows.Forms.Panel()
        Me.label_Porto_De_Destino = New System.Windows.Forms.Label()
        Me.txt_Porto_De_Destino = New System.Windows.Forms.TextBox()
        Me.pnl_Pais_De_Destino = New System.Windows.Forms.Panel()
        Me.label_Pais_De_Destino = New System.Windows.Forms.Label()
        Me.txt_Pais_De_Destino = New System.Windows.Forms.TextBox()
        Me.btn_Pais_De_Destino = New System.Windows.Forms.Button()
        Me.lbl_Pais_De_Destino = New System.Windows.Forms.Label()
        Me.pnl_Porto_De_Origem = New System.Windows.Forms.Panel()
        Me.label_Porto_De_Origem = New System.Windows.Forms.Label()
        Me.txt_Porto_De_Origem = New System.Windows.Forms.TextBox()
        Me.pnl_Pais_De_Origem = New System.Windows.Forms.Panel()
        Me.label_Pais_De_Orgiem = New System.Windows.Forms.Label()
        Me.txt_Pais_De_Orgiem = New System.Windows.Forms.TextBox()
        Me.btn_Pais_De_Orgiem = New System.Windows.Forms.Button()
        Me.lbl_Pais_De_Orgiem = New System.Windows.Forms.Label()
        Me.pnl_Berco = New System.Windows.Forms.Panel()
        Me.label_Berco = New System.Windows.Forms.Label()
        Me.txt_Berco = New System.Windows.Forms.TextBox()
        Me.pnl_Nr_Atracacao = New System.Windows.Forms.Panel()
        Me.label_Nr_Atracacao = New System.Windows.Forms.Label()
        Me.txt_Nr_Atracacao = New System.Windows.Forms.TextBox()
        Me.pnl_IMO = New System.Windows.Forms.Panel()
        Me.label_IMO = New System.Windows.Forms.Label()
        Me.txt_IMO = New System.Windows.Forms.TextBox()
        Me.btn_Contato = New System.Windows.Forms.Button()
        Me.pnl_Armador = New System.Windows.Forms.Panel()
        Me.label_Armador = New System.Windows.Forms.Label()
        Me.txt_Armador = New System.Windows.Forms.TextBox()
        Me.pnl_Porto_Destino_Carga = New System.Windows.Forms.Panel()
        Me.label_Porto_Destino_Carga = New System.Windows.Forms.Label()
        Me.txt_Porto_Destino_Carga = New System.Windows.Forms.TextBox()
        Me.pnl_Pais_Destino_Carga = New System.Windows.Forms.Panel()
        Me.label_Pais_Destino_Carga = New System.Windows.Forms.Label()
        Me.txt_Pais_Destino_Carga = New System.Windows.Forms.TextBox()
        Me.btn_Pais_Destino_Carga = New System.Windows.Forms.Button()
        Me.lbl_Pais_Destino_Carga = New System.Windows.Forms.Label()
        Me.pnl_Porto_Origem_Carga = New System.Windows.Forms.Panel()
        Me.label_Porto_Origem_Carga = New System.Windows.Forms.Label()
        Me.txt_Porto_Origem_Carga = New System.Windows.Forms.TextBox()
        Me.pnl_Pais_Origem_Carga = New System.Windows.Forms.Panel()
        Me.label_Pais_Origem_Carga = New System.Windows.Forms.Label()
        Me.txt_Pais_Origem_Carga = New System.Windows.Forms.TextBox()
        Me.btn_Pais_Origem_Carga = New System.Windows.Forms.Button()
        Me.lbl_Pais_Origem_Carga = New System.Windows.Forms.Label()
        Me.pnl_Moeda = New System.Windows.Forms.Panel()
        Me.txt_Moeda = New System.Windows.Forms.TextBox()
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_Detalhamento = New System.Windows.Forms.ToolStripDropDownButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lbl_Carteira = New System.Windows.Forms.Label()
        Me.btn_Carteira = New System.Windows.Forms.Button()
        Me.txt_Carteira = New System.Windows.Forms.TextBox()
        Me.lbl_FrPagto = New System.Windows.Forms.Label()
        Me.btn_FrPagto = New System.Windows.Forms.Button()
        Me.txt_FrPagto = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gb_Totais = New System.Windows.Forms.GroupBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ed_VlTotalNF = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.ed_NrItens = New System.Windows.Forms.TextBox()
        Me.btn_Detalhamento_Itens = New System.Windows.Forms.ToolStripMenuItem()
        Me.txt_OBS = New System.Windows.Forms.TextBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.txt_DtEmissao = New System.Windows.Forms.TextBox()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Importar_Doc = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cliente = New System.Windows.Forms.Button()
        Me.txt_Cliente = New System.Windows.Forms.TextBox()
        Me.lbl_Status = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.ed_Status = New System.Windows.Forms.TextBox()
        Me.gb_Objetos = New System.Windows.Forms.GroupBox()
        Me.txt_HrEntrega = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txt_DtEntrega = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txt_DtGarantia = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.txt_NrSerie.Name = "txt_NrSerie"
        Me.txt_NrSerie.Location = New System.Drawing.Point(8, 40)
        Me.Controls.Add(Me.txt_NrSerie)
        Me.Label22.Name = "Label22"
        Me.Label22.Location = New System.Drawing.Point(8, 64)
        Me.Controls.Add(Me.Label22)
        Me.txt_Modelo.Name = "txt_Modelo"
        Me.txt_Modelo.Location = New System.Drawing.Point(8, 88)
        Me.Controls.Add(Me.txt_Modelo)
        Me.lbl_Modelo.Name = "lbl_Modelo"
        Me.lbl_Modelo.Location = New System.Drawing.Point(8, 112)
        Me.Controls.Add(Me.lbl_Modelo)
        Me.btn_Modelo.Name = "btn_Modelo"
        Me.btn_Modelo.Location = New System.Drawing.Point(8, 136)
        Me.Controls.Add(Me.btn_Modelo)
        Me.txt_Marca.Name = "txt_Marca"
        Me.txt_Marca.Location = New System.Drawing.Point(8, 160)
        Me.Controls.Add(Me.txt_Marca)
        Me.lbl_Marca.Name = "lbl_Marca"
        Me.lbl_Marca.Location = New System.Drawing.Point(8, 184)
        Me.Controls.Add(Me.lbl_Marca)
        Me.btn_Marca.Name = "btn_Marca"
        Me.btn_Marca.Location = New System.Drawing.Point(8, 208)
        Me.Controls.Add(Me.btn_Marca)
        Me.lbl_Equipamento.Name = "lbl_Equipamento"
        Me.lbl_Equipamento.Location = New System.Drawing.Point(8, 232)
        Me.Controls.Add(Me.lbl_Equipamento)
        Me.txt_Equipamento.Name = "txt_Equipamento"
        Me.txt_Equipamento.Location = New System.Drawing.Point(8, 256)
        Me.Controls.Add(Me.txt_Equipamento)
        Me.btn_Equipamento.Name = "btn_Equipamento"
        Me.btn_Equipamento.Location = New System.Drawing.Point(8, 280)
        Me.Controls.Add(Me.btn_Equipamento)
        Me.txt_NrTelefone.Name = "txt_NrTelefone"
        Me.txt_NrTelefone.Location = New System.Drawing.Point(8, 304)
        Me.Controls.Add(Me.txt_NrTelefone)
        Me.Label6.Name = "Label6"
        Me.Label6.Location = New System.Drawing.Point(8, 328)
        Me.Controls.Add(Me.Label6)
        Me.txt_Contato.Name = "txt_Contato"
        Me.txt_Contato.Location = New System.Drawing.Point(8, 352)
        Me.Controls.Add(Me.txt_Contato)
        Me.Label3.Name = "Label3"
        Me.Label3.Location = New System.Drawing.Point(8, 376)
        Me.Controls.Add(Me.Label3)
        Me.txt_Cliente_Digitado.Name = "txt_Cliente_Digitado"
        Me.txt_Cliente_Digitado.Location = New System.Drawing.Point(8, 400)
        Me.Controls.Add(Me.txt_Cliente_Digitado)
        Me.bar_Menu.Items.Add(Me.btn_Detalhamento_Produtos)
        Me.Label26.Name = "Label26"
        Me.Label26.Location = New System.Drawing.Point(8, 424)
        Me.Controls.Add(Me.Label26)
        Me.cmb_Enviar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Enviar.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Enviar.Name = "cmb_Enviar"
        Me.cmb_Enviar.Location = New System.Drawing.Point(8, 448)
        Me.Controls.Add(Me.cmb_Enviar)
        Me.Controls.Add(Me.stb_Usuarios)
        Me.stb_Usuarios.Items.Add(Me.ed_DtCadastro)
        Me.stb_Usuarios.Items.Add(Me.lbl_DtCadastro)
        Me.stb_Usuarios.Items.Add(Me.ed_Usuario_Cadastro)
        Me.stb_Usuarios.Items.Add(Me.lbl_Usuario)
        Me.stb_Usuarios.Items.Add(Me.ed_DtAtualizacao)
        Me.stb_Usuarios.Items.Add(Me.lbl_DtAtualizacao)
        Me.stb_Usuarios.Items.Add(Me.ed_Usuario_Atualizou)
        Me.stb_Usuarios.Items.Add(Me.lbl_UsuarioAt)
        Me.txt_Codigo.Name = "txt_Codigo"
        Me.txt_Codigo.Location = New System.Drawing.Point(8, 472)
        Me.Controls.Add(Me.txt_Codigo)
        Me.lbl_Cod.Name = "lbl_Cod"
        Me.lbl_Cod.Location = New System.Drawing.Point(8, 496)
        Me.Controls.Add(Me.lbl_Cod)
        Me.bar_Menu.Items.Add(Me.btn_Historico_Alteracoes)
        Me.bar_Menu.Items.Add(Me.btn_Custos)
        Me.txt_NrRenavam.Name = "txt_NrRenavam"
        Me.txt_NrRenavam.Location = New System.Drawing.Point(8, 520)
        Me.Controls.Add(Me.txt_NrRenavam)
        Me.Label9.Name = "Label9"
        Me.Label9.Location = New System.Drawing.Point(8, 544)
        Me.Controls.Add(Me.Label9)
        Me.txt_NrPlaca.Name = "txt_NrPlaca"
        Me.txt_NrPlaca.Location = New System.Drawing.Point(8, 568)
        Me.Controls.Add(Me.txt_NrPlaca)
        Me.Label5.Name = "Label5"
        Me.Label5.Location = New System.Drawing.Point(8, 592)
        Me.Controls.Add(Me.Label5)
        Me.txt_Ano_Modelo.Name = "txt_Ano_Modelo"
        Me.txt_Ano_Modelo.Location = New System.Drawing.Point(8, 616)
        Me.Controls.Add(Me.txt_Ano_Modelo)
        Me.Label8.Name = "Label8"
        Me.Label8.Location = New System.Drawing.Point(8, 640)
        Me.Controls.Add(Me.Label8)
        Me.txt_Ano_Fabricacao.Name = "txt_Ano_Fabricacao"
        Me.txt_Ano_Fabricacao.Location = New System.Drawing.Point(8, 664)
        Me.Controls.Add(Me.txt_Ano_Fabricacao)
        Me.Label4.Name = "Label4"
        Me.Label4.Location = New System.Drawing.Point(8, 688)
        Me.Controls.Add(Me.Label4)
        Me.bar_Menu.Items.Add(Me.btn_Imprimir)
        Me.bar_Menu.Items.Add(Me.btn_ImprimirOrdemDeServico)
        Me.bar_Menu.Items.Add(Me.btn_Imprimir_DAV)
        Me.txt_Quilometragem.Name = "txt_Quilometragem"
        Me.txt_Quilometragem.Location = New System.Drawing.Point(8, 712)
        Me.Controls.Add(Me.txt_Quilometragem)
        Me.Label30.Name = "Label30"
        Me.Label30.Location = New System.Drawing.Point(8, 736)
        Me.Controls.Add(Me.Label30)
        Me.txt_Hora_Inicio.Name = "txt_Hora_Inicio"
        Me.txt_Hora_Inicio.Location = New System.Drawing.Point(8, 760)
        Me.Controls.Add(Me.txt_Hora_Inicio)
        Me.Label13.Name = "Label13"
        Me.Label13.Location = New System.Drawing.Point(8, 784)
        Me.Controls.Add(Me.Label13)
        Me.bar_Menu.Items.Add(Me.ToolStripSeparator3)
        Me.bar_Menu.Items.Add(Me.btn_Finalizar)
        Me.bar_Menu.Items.Add(Me.btn_Cancelar_OS)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Location = New System.Drawing.Point(8, 808)
        Me.Controls.Add(Me.lbl_Vendedor)
        Me.btn_Vendedor.Name = "btn_Vendedor"
        Me.btn_Vendedor.Location = New System.Drawing.Point(8, 832)
        Me.Controls.Add(Me.btn_Vendedor)
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Location = New System.Drawing.Point(8, 856)
        Me.Controls.Add(Me.txt_Vendedor)
        Me.bar_Menu.Items.Add(Me.btn_Nota)
        Me.lbl_Cliente.Name = "lbl_Cliente"
        Me.lbl_Cliente.Location = New System.Drawing.Point(8, 880)
        Me.Controls.Add(Me.lbl_Cliente)
        Me.txt_Documento.Name = "txt_Documento"
        Me.txt_Documento.Location = New System.Drawing.Point(218, 40)
        Me.Controls.Add(Me.txt_Documento)
        Me.txt_VlDesconto.Name = "txt_VlDesconto"
        Me.txt_VlDesconto.Location = New System.Drawing.Point(218, 64)
        Me.Controls.Add(Me.txt_VlDesconto)
        Me.Label7.Name = "Label7"
        Me.Label7.Location = New System.Drawing.Point(218, 88)
        Me.Controls.Add(Me.Label7)
        Me.Label12.Name = "Label12"
        Me.Label12.Location = New System.Drawing.Point(218, 112)
        Me.Controls.Add(Me.Label12)
        Me.ed_VlDesconto_Itens.Name = "ed_VlDesconto_Itens"
        Me.ed_VlDesconto_Itens.Location = New System.Drawing.Point(218, 136)
        Me.Controls.Add(Me.ed_VlDesconto_Itens)
        Me.txt_Status_Situacao.Name = "txt_Status_Situacao"
        Me.txt_Status_Situacao.Location = New System.Drawing.Point(218, 160)
        Me.Controls.Add(Me.txt_Status_Situacao)
        Me.Label18.Name = "Label18"
        Me.Label18.Location = New System.Drawing.Point(218, 184)
        Me.Controls.Add(Me.Label18)
        Me.lbl_Status_Situacao.Name = "lbl_Status_Situacao"
        Me.lbl_Status_Situacao.Location = New System.Drawing.Point(218, 208)
        Me.Controls.Add(Me.lbl_Status_Situacao)
        Me.btn_Status_Situacao.Name = "btn_Status_Situacao"
        Me.btn_Status_Situacao.Location = New System.Drawing.Point(218, 232)
        Me.Controls.Add(Me.btn_Status_Situacao)
        Me.Label20.Name = "Label20"
        Me.Label20.Location = New System.Drawing.Point(218, 256)
        Me.Controls.Add(Me.Label20)
        Me.txt_PrDesconto.Name = "txt_PrDesconto"
        Me.txt_PrDesconto.Location = New System.Drawing.Point(218, 280)
        Me.Controls.Add(Me.txt_PrDesconto)
        Me.txt_Observacoes_Internas.Name = "txt_Observacoes_Internas"
        Me.txt_Observacoes_Internas.Location = New System.Drawing.Point(218, 304)
        Me.Controls.Add(Me.txt_Observacoes_Internas)
        Me.Label28.Name = "Label28"
        Me.Label28.Location = New System.Drawing.Point(218, 328)
        Me.Controls.Add(Me.Label28)
        Me.bar_Menu.Items.Add(Me.btn_Orcamento)
        Me.bar_Menu.Items.Add(Me.btn_ImprimirEtiquetas)
        Me.Label29.Name = "Label29"
        Me.Label29.Location = New System.Drawing.Point(218, 352)
        Me.Controls.Add(Me.Label29)
        Me.ed_VlServicos.Name = "ed_VlServicos"
        Me.ed_VlServicos.Location = New System.Drawing.Point(218, 376)
        Me.Controls.Add(Me.ed_VlServicos)
        Me.Label31.Name = "Label31"
        Me.Label31.Location = New System.Drawing.Point(218, 400)
        Me.Controls.Add(Me.Label31)
        Me.ed_VlProdutos.Name = "ed_VlProdutos"
        Me.ed_VlProdutos.Location = New System.Drawing.Point(218, 424)
        Me.Controls.Add(Me.ed_VlProdutos)
        Me.bar_Menu.Items.Add(Me.btn_Gerar_Pedido)
        Me.bar_Menu.Items.Add(Me.btn_Copiar)
        Me.bar_Menu.Items.Add(Me.ToolStripMenuItem2)
        Me.bar_Menu.Items.Add(Me.btn_GerarOrdemDeProducao)
        Me.btn_GerarOrdemDeProducao.Text = "Gerar Ordem de Produção"
        Me.btn_GerarOrdemDeProducao.Visible = False
        Me.lbl_Orcamento.Name = "lbl_Orcamento"
        Me.lbl_Orcamento.Location = New System.Drawing.Point(218, 448)
        Me.Controls.Add(Me.lbl_Orcamento)
        Me.txt_Veiculo.Name = "txt_Veiculo"
        Me.txt_Veiculo.Location = New System.Drawing.Point(218, 472)
        Me.Controls.Add(Me.txt_Veiculo)
        Me.btn_Veiculo.Name = "btn_Veiculo"
        Me.btn_Veiculo.Location = New System.Drawing.Point(218, 496)
        Me.Controls.Add(Me.btn_Veiculo)
        Me.lbl_Veiculo.Name = "lbl_Veiculo"
        Me.lbl_Veiculo.Location = New System.Drawing.Point(218, 520)
        Me.Controls.Add(Me.lbl_Veiculo)
        Me.txt_Observacoes_Transporte.Name = "txt_Observacoes_Transporte"
        Me.txt_Observacoes_Transporte.Location = New System.Drawing.Point(218, 544)
        Me.Controls.Add(Me.txt_Observacoes_Transporte)
        Me.Label33.Name = "Label33"
        Me.Label33.Location = New System.Drawing.Point(218, 568)
        Me.Controls.Add(Me.Label33)
        Me.stb_Usuarios.Items.Add(Me.ed_DtAutorizacao_Credito)
        Me.stb_Usuarios.Items.Add(Me.lbl_DtAutorizacao_Credito)
        Me.stb_Usuarios.Items.Add(Me.ed_Usuario_Autorizou_Credito)
        Me.stb_Usuarios.Items.Add(Me.lbl_Usuario_Autorizou_Credito)
        Me.bar_Menu.Items.Add(Me.btn_Cancelar)
        Me.bar_Menu.Items.Add(Me.btn_Detalhamento_Equipamentos)
        Me.txt_VlFrete_NF.Name = "txt_VlFrete_NF"
        Me.txt_VlFrete_NF.Location = New System.Drawing.Point(218, 592)
        Me.Controls.Add(Me.txt_VlFrete_NF)
        Me.Label35.Name = "Label35"
        Me.Label35.Location = New System.Drawing.Point(218, 616)
        Me.Controls.Add(Me.Label35)
        Me.bar_Menu.Items.Add(Me.btn_Gerar_Nota_Fiscal_Entrada_Outras_NF)
        Me.bar_Menu.Items.Add(Me.btn_Gerar_Nota_Fiscal_Devolucao_Outras_NF)
        Me.txt_DtLancamento.Name = "txt_DtLancamento"
        Me.txt_DtLancamento.Location = New System.Drawing.Point(218, 640)
        Me.Controls.Add(Me.txt_DtLancamento)
        Me.Label34.Name = "Label34"
        Me.Label34.Location = New System.Drawing.Point(218, 664)
        Me.Controls.Add(Me.Label34)
        Me.txt_NrBloco.Name = "txt_NrBloco"
        Me.txt_NrBloco.Location = New System.Drawing.Point(218, 688)
        Me.Controls.Add(Me.txt_NrBloco)
        Me.Label36.Name = "Label36"
        Me.Label36.Location = New System.Drawing.Point(218, 712)
        Me.Controls.Add(Me.Label36)
        Me.txt_HrChegada.Name = "txt_HrChegada"
        Me.txt_HrChegada.Location = New System.Drawing.Point(218, 736)
        Me.Controls.Add(Me.txt_HrChegada)
        Me.Label40.Name = "Label40"
        Me.Label40.Location = New System.Drawing.Point(218, 760)
        Me.Controls.Add(Me.Label40)
        Me.txt_HrSaida.Name = "txt_HrSaida"
        Me.txt_HrSaida.Location = New System.Drawing.Point(218, 784)
        Me.Controls.Add(Me.txt_HrSaida)
        Me.Label39.Name = "Label39"
        Me.Label39.Location = New System.Drawing.Point(218, 808)
        Me.Controls.Add(Me.Label39)
        Me.bar_Menu.Items.Add(Me.ToolStripMenuItem1)
        Me.bar_Menu.Items.Add(Me.btn_Nova_Anotacao_Agenda)
        Me.bar_Menu.Items.Add(Me.btn_Abrir_Agenda_Compromissos)
        Me.bar_Menu.Items.Add(Me.ToolStripMenuItem3)
        Me.bar_Menu.Items.Add(Me.btn_Imprimir_Romaneio)
        Me.bar_Menu.Items.Add(Me.btn_ImprimirOrdemDeServico_Mod2)
        Me.bar_Menu.Items.Add(Me.btn_ImprimirOrdemDeServico_Mod3)
        Me.txt_Tipo_Atendimento.Name = "txt_Tipo_Atendimento"
        Me.txt_Tipo_Atendimento.Location = New System.Drawing.Point(218, 832)
        Me.Controls.Add(Me.txt_Tipo_Atendimento)
        Me.Label16.Name = "Label16"
        Me.Label16.Location = New System.Drawing.Point(218, 856)
        Me.Controls.Add(Me.Label16)
        Me.btn_Tipo_Atendimento.Name = "btn_Tipo_Atendimento"
        Me.btn_Tipo_Atendimento.Location = New System.Drawing.Point(218, 880)
        Me.Controls.Add(Me.btn_Tipo_Atendimento)
        Me.lbl_Tipo_Atendimento.Name = "lbl_Tipo_Atendimento"
        Me.lbl_Tipo_Atendimento.Location = New System.Drawing.Point(428, 40)
        Me.Controls.Add(Me.lbl_Tipo_Atendimento)
        Me.bar_Menu.Items.Add(Me.btn_Detalhamento_Materia_Prima)
        Me.bar_Menu.Items.Add(Me.btn_Gerar_Requisicao_Produtos)
        Me.bar_Menu.Items.Add(Me.ToolStripMenuItem4)
        Me.bar_Menu.Items.Add(Me.btn_Rastreamento)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Location = New System.Drawing.Point(428, 64)
        Me.Controls.Add(Me.Panel22)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Location = New System.Drawing.Point(428, 88)
        Me.Controls.Add(Me.Panel21)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Location = New System.Drawing.Point(428, 112)
        Me.Controls.Add(Me.Panel20)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Location = New System.Drawing.Point(428, 136)
        Me.Controls.Add(Me.Panel19)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Location = New System.Drawing.Point(428, 160)
        Me.Controls.Add(Me.Panel18)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Location = New System.Drawing.Point(428, 184)
        Me.Controls.Add(Me.Panel17)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Location = New System.Drawing.Point(428, 208)
        Me.Controls.Add(Me.Panel16)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Location = New System.Drawing.Point(428, 232)
        Me.Controls.Add(Me.Panel15)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Location = New System.Drawing.Point(428, 256)
        Me.Controls.Add(Me.Panel14)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Location = New System.Drawing.Point(428, 280)
        Me.Controls.Add(Me.Panel13)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Location = New System.Drawing.Point(428, 304)
        Me.Controls.Add(Me.Panel12)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Location = New System.Drawing.Point(428, 328)
        Me.Controls.Add(Me.Panel11)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Location = New System.Drawing.Point(428, 352)
        Me.Controls.Add(Me.Panel10)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Location = New System.Drawing.Point(428, 376)
        Me.Controls.Add(Me.Panel9)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Location = New System.Drawing.Point(428, 400)
        Me.Controls.Add(Me.Panel8)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Location = New System.Drawing.Point(428, 424)
        Me.Controls.Add(Me.Panel7)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Location = New System.Drawing.Point(428, 448)
        Me.Controls.Add(Me.Panel6)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Location = New System.Drawing.Point(428, 472)
        Me.Controls.Add(Me.Panel5)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Location = New System.Drawing.Point(428, 496)
        Me.Controls.Add(Me.Panel4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Location = New System.Drawing.Point(428, 520)
        Me.Controls.Add(Me.Panel3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Location = New System.Drawing.Point(428, 544)
        Me.Controls.Add(Me.Panel2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Location = New System.Drawing.Point(428, 568)
        Me.Controls.Add(Me.Panel1)
        Me.lay_Produto.Name = "lay_Produto"
        Me.lay_Produto.Location = New System.Drawing.Point(428, 592)
        Me.Controls.Add(Me.lay_Produto)
        Me.pnl_Obra.Name = "pnl_Obra"
        Me.pnl_Obra.Location = New System.Drawing.Point(428, 616)
        Me.Controls.Add(Me.pnl_Obra)
        Me.lbl_Obra.Name = "lbl_Obra"
        Me.lbl_Obra.Location = New System.Drawing.Point(428, 640)
        Me.Controls.Add(Me.lbl_Obra)
        Me.txt_Obra.Name = "txt_Obra"
        Me.txt_Obra.Location = New System.Drawing.Point(428, 664)
        Me.Controls.Add(Me.txt_Obra)
        Me.btn_Obra.Name = "btn_Obra"
        Me.btn_Obra.Location = New System.Drawing.Point(428, 688)
        Me.Controls.Add(Me.btn_Obra)
        Me.bar_Menu.Items.Add(Me.btn_Itens_NF_Entrada_Vinculados)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Location = New System.Drawing.Point(428, 712)
        Me.Controls.Add(Me.Panel24)
        Me.txt_Terceiro.Name = "txt_Terceiro"
        Me.txt_Terceiro.Location = New System.Drawing.Point(428, 736)
        Me.Controls.Add(Me.txt_Terceiro)
        Me.btn_Terceiro.Name = "btn_Terceiro"
        Me.btn_Terceiro.Location = New System.Drawing.Point(428, 760)
        Me.Controls.Add(Me.btn_Terceiro)
        Me.lbl_Terceiro.Name = "lbl_Terceiro"
        Me.lbl_Terceiro.Location = New System.Drawing.Point(428, 784)
        Me.Controls.Add(Me.lbl_Terceiro)
        Me.pnl_Tabela_Preco.Name = "pnl_Tabela_Preco"
        Me.pnl_Tabela_Preco.Location = New System.Drawing.Point(428, 808)
        Me.Controls.Add(Me.pnl_Tabela_Preco)
        Me.txt_Tabela_Preco.Name = "txt_Tabela_Preco"
        Me.txt_Tabela_Preco.Location = New System.Drawing.Point(428, 832)
        Me.Controls.Add(Me.txt_Tabela_Preco)
        Me.btn_Tabela_Preco.Name = "btn_Tabela_Preco"
        Me.btn_Tabela_Preco.Location = New System.Drawing.Point(428, 856)
        Me.Controls.Add(Me.btn_Tabela_Preco)
        Me.lbl_Tabela_Preco.Name = "lbl_Tabela_Preco"
        Me.lbl_Tabela_Preco.Location = New System.Drawing.Point(428, 880)
        Me.Controls.Add(Me.lbl_Tabela_Preco)
        Me.Label10.Name = "Label10"
        Me.Label10.Location = New System.Drawing.Point(638, 40)
        Me.Controls.Add(Me.Label10)
        Me.ed_VlDesconto_Servicos.Name = "ed_VlDesconto_Servicos"
        Me.ed_VlDesconto_Servicos.Location = New System.Drawing.Point(638, 64)
        Me.Controls.Add(Me.ed_VlDesconto_Servicos)
        Me.pnl_Descarregado.Name = "pnl_Descarregado"
        Me.pnl_Descarregado.Location = New System.Drawing.Point(638, 88)
        Me.Controls.Add(Me.pnl_Descarregado)
        Me.label_Descarregado.Name = "label_Descarregado"
        Me.label_Descarregado.Location = New System.Drawing.Point(638, 112)
        Me.Controls.Add(Me.label_Descarregado)
        Me.txt_Descarregado.Name = "txt_Descarregado"
        Me.txt_Descarregado.Location = New System.Drawing.Point(638, 136)
        Me.Controls.Add(Me.txt_Descarregado)
        Me.pnl_Carregado.Name = "pnl_Carregado"
        Me.pnl_Carregado.Location = New System.Drawing.Point(638, 160)
        Me.Controls.Add(Me.pnl_Carregado)
        Me.label_Carregado.Name = "label_Carregado"
        Me.label_Carregado.Location = New System.Drawing.Point(638, 184)
        Me.Controls.Add(Me.label_Carregado)
        Me.txt_Carregado.Name = "txt_Carregado"
        Me.txt_Carregado.Location = New System.Drawing.Point(638, 208)
        Me.Controls.Add(Me.txt_Carregado)
        Me.pnl_Material_Da_Carga.Name = "pnl_Material_Da_Carga"
        Me.pnl_Material_Da_Carga.Location = New System.Drawing.Point(638, 232)
        Me.Controls.Add(Me.pnl_Material_Da_Carga)
        Me.label_Material_Da_Carga.Name = "label_Material_Da_Carga"
        Me.label_Material_Da_Carga.Location = New System.Drawing.Point(638, 256)
        Me.Controls.Add(Me.label_Material_Da_Carga)
        Me.txt_Material_Da_Carga.Name = "txt_Material_Da_Carga"
        Me.txt_Material_Da_Carga.Location = New System.Drawing.Point(638, 280)
        Me.Controls.Add(Me.txt_Material_Da_Carga)
        Me.pnl_Tipo_De_Carga.Name = "pnl_Tipo_De_Carga"
        Me.pnl_Tipo_De_Carga.Location = New System.Drawing.Point(638, 304)
        Me.Controls.Add(Me.pnl_Tipo_De_Carga)
        Me.label_Tipo_De_Carga.Name = "label_Tipo_De_Carga"
        Me.label_Tipo_De_Carga.Location = New System.Drawing.Point(638, 328)
        Me.Controls.Add(Me.label_Tipo_De_Carga)
        Me.txt_Tipo_De_Carga.Name = "txt_Tipo_De_Carga"
        Me.txt_Tipo_De_Carga.Location = New System.Drawing.Point(638, 352)
        Me.Controls.Add(Me.txt_Tipo_De_Carga)
        Me.pnl_Navegacao.Name = "pnl_Navegacao"
        Me.pnl_Navegacao.Location = New System.Drawing.Point(638, 376)
        Me.Controls.Add(Me.pnl_Navegacao)
        Me.label_Navegacao.Name = "label_Navegacao"
        Me.label_Navegacao.Location = New System.Drawing.Point(638, 400)
        Me.Controls.Add(Me.label_Navegacao)
        Me.txt_Navegacao.Name = "txt_Navegacao"
        Me.txt_Navegacao.Location = New System.Drawing.Point(638, 424)
        Me.Controls.Add(Me.txt_Navegacao)
        Me.pnl_Nacionalidade.Name = "pnl_Nacionalidade"
        Me.pnl_Nacionalidade.Location = New System.Drawing.Point(638, 448)
        Me.Controls.Add(Me.pnl_Nacionalidade)
        Me.label_Nacionalidade.Name = "label_Nacionalidade"
        Me.label_Nacionalidade.Location = New System.Drawing.Point(638, 472)
        Me.Controls.Add(Me.label_Nacionalidade)
        Me.txt_Nacionalidade.Name = "txt_Nacionalidade"
        Me.txt_Nacionalidade.Location = New System.Drawing.Point(638, 496)
        Me.Controls.Add(Me.txt_Nacionalidade)
        Me.pnl_LOA.Name = "pnl_LOA"
        Me.pnl_LOA.Location = New System.Drawing.Point(638, 520)
        Me.Controls.Add(Me.pnl_LOA)
        Me.label_LOA.Name = "label_LOA"
        Me.label_LOA.Location = New System.Drawing.Point(638, 544)
        Me.Controls.Add(Me.label_LOA)
        Me.txt_LOA.Name = "txt_LOA"
        Me.txt_LOA.Location = New System.Drawing.Point(638, 568)
        Me.Controls.Add(Me.txt_LOA)
        Me.pnl_Porto_De_Destino.Name = "pnl_Porto_De_Destino"
        Me.pnl_Porto_De_Destino.Location = New System.Drawing.Point(638, 592)
        Me.Controls.Add(Me.pnl_Porto_De_Destino)
        Me.label_Porto_De_Destino.Name = "label_Porto_De_Destino"
        Me.label_Porto_De_Destino.Location = New System.Drawing.Point(638, 616)
        Me.Controls.Add(Me.label_Porto_De_Destino)
        Me.txt_Porto_De_Destino.Name = "txt_Porto_De_Destino"
        Me.txt_Porto_De_Destino.Location = New System.Drawing.Point(638, 640)
        Me.Controls.Add(Me.txt_Porto_De_Destino)
        Me.pnl_Pais_De_Destino.Name = "pnl_Pais_De_Destino"
        Me.pnl_Pais_De_Destino.Location = New System.Drawing.Point(638, 664)
        Me.Controls.Add(Me.pnl_Pais_De_Destino)
        Me.label_Pais_De_Destino.Name = "label_Pais_De_Destino"
        Me.label_Pais_De_Destino.Location = New System.Drawing.Point(638, 688)
        Me.Controls.Add(Me.label_Pais_De_Destino)
        Me.txt_Pais_De_Destino.Name = "txt_Pais_De_Destino"
        Me.txt_Pais_De_Destino.Location = New System.Drawing.Point(638, 712)
        Me.Controls.Add(Me.txt_Pais_De_Destino)
        Me.btn_Pais_De_Destino.Name = "btn_Pais_De_Destino"
        Me.btn_Pais_De_Destino.Location = New System.Drawing.Point(638, 736)
        Me.Controls.Add(Me.btn_Pais_De_Destino)
        Me.lbl_Pais_De_Destino.Name = "lbl_Pais_De_Destino"
        Me.lbl_Pais_De_Destino.Location = New System.Drawing.Point(638, 760)
        Me.Controls.Add(Me.lbl_Pais_De_Destino)
        Me.pnl_Porto_De_Origem.Name = "pnl_Porto_De_Origem"
        Me.pnl_Porto_De_Origem.Location = New System.Drawing.Point(638, 784)
        Me.Controls.Add(Me.pnl_Porto_De_Origem)
        Me.label_Porto_De_Origem.Name = "label_Porto_De_Origem"
        Me.label_Porto_De_Origem.Location = New System.Drawing.Point(638, 808)
        Me.Controls.Add(Me.label_Porto_De_Origem)
        Me.txt_Porto_De_Origem.Name = "txt_Porto_De_Origem"
        Me.txt_Porto_De_Origem.Location = New System.Drawing.Point(638, 832)
        Me.Controls.Add(Me.txt_Porto_De_Origem)
        Me.pnl_Pais_De_Origem.Name = "pnl_Pais_De_Origem"
        Me.pnl_Pais_De_Origem.Location = New System.Drawing.Point(638, 856)
        Me.Controls.Add(Me.pnl_Pais_De_Origem)
        Me.label_Pais_De_Orgiem.Name = "label_Pais_De_Orgiem"
        Me.label_Pais_De_Orgiem.Location = New System.Drawing.Point(638, 880)
        Me.Controls.Add(Me.label_Pais_De_Orgiem)
        Me.txt_Pais_De_Orgiem.Name = "txt_Pais_De_Orgiem"
        Me.txt_Pais_De_Orgiem.Location = New System.Drawing.Point(848, 40)
        Me.Controls.Add(Me.txt_Pais_De_Orgiem)
        Me.btn_Pais_De_Orgiem.Name = "btn_Pais_De_Orgiem"
        Me.btn_Pais_De_Orgiem.Location = New System.Drawing.Point(848, 64)
        Me.Controls.Add(Me.btn_Pais_De_Orgiem)
        Me.lbl_Pais_De_Orgiem.Name = "lbl_Pais_De_Orgiem"
        Me.lbl_Pais_De_Orgiem.Location = New System.Drawing.Point(848, 88)
        Me.Controls.Add(Me.lbl_Pais_De_Orgiem)
        Me.pnl_Berco.Name = "pnl_Berco"
        Me.pnl_Berco.Location = New System.Drawing.Point(848, 112)
        Me.Controls.Add(Me.pnl_Berco)
        Me.label_Berco.Name = "label_Berco"
        Me.label_Berco.Location = New System.Drawing.Point(848, 136)
        Me.Controls.Add(Me.label_Berco)
        Me.txt_Berco.Name = "txt_Berco"
        Me.txt_Berco.Location = New System.Drawing.Point(848, 160)
        Me.Controls.Add(Me.txt_Berco)
        Me.pnl_Nr_Atracacao.Name = "pnl_Nr_Atracacao"
        Me.pnl_Nr_Atracacao.Location = New System.Drawing.Point(848, 184)
        Me.Controls.Add(Me.pnl_Nr_Atracacao)
        Me.label_Nr_Atracacao.Name = "label_Nr_Atracacao"
        Me.label_Nr_Atracacao.Location = New System.Drawing.Point(848, 208)
        Me.Controls.Add(Me.label_Nr_Atracacao)
        Me.txt_Nr_Atracacao.Name = "txt_Nr_Atracacao"
        Me.txt_Nr_Atracacao.Location = New System.Drawing.Point(848, 232)
        Me.Controls.Add(Me.txt_Nr_Atracacao)
        Me.pnl_IMO.Name = "pnl_IMO"
        Me.pnl_IMO.Location = New System.Drawing.Point(848, 256)
        Me.Controls.Add(Me.pnl_IMO)
        Me.label_IMO.Name = "label_IMO"
        Me.label_IMO.Location = New System.Drawing.Point(848, 280)
        Me.Controls.Add(Me.label_IMO)
        Me.txt_IMO.Name = "txt_IMO"
        Me.txt_IMO.Location = New System.Drawing.Point(848, 304)
        Me.Controls.Add(Me.txt_IMO)
        Me.btn_Contato.Name = "btn_Contato"
        Me.btn_Contato.Location = New System.Drawing.Point(848, 328)
        Me.Controls.Add(Me.btn_Contato)
        Me.pnl_Armador.Name = "pnl_Armador"
        Me.pnl_Armador.Location = New System.Drawing.Point(848, 352)
        Me.Controls.Add(Me.pnl_Armador)
        Me.label_Armador.Name = "label_Armador"
        Me.label_Armador.Location = New System.Drawing.Point(848, 376)
        Me.Controls.Add(Me.label_Armador)
        Me.txt_Armador.Name = "txt_Armador"
        Me.txt_Armador.Location = New System.Drawing.Point(848, 400)
        Me.Controls.Add(Me.txt_Armador)
        Me.pnl_Porto_Destino_Carga.Name = "pnl_Porto_Destino_Carga"
        Me.pnl_Porto_Destino_Carga.Location = New System.Drawing.Point(848, 424)
        Me.Controls.Add(Me.pnl_Porto_Destino_Carga)
        Me.label_Porto_Destino_Carga.Name = "label_Porto_Destino_Carga"
        Me.label_Porto_Destino_Carga.Location = New System.Drawing.Point(848, 448)
        Me.Controls.Add(Me.label_Porto_Destino_Carga)
        Me.txt_Porto_Destino_Carga.Name = "txt_Porto_Destino_Carga"
        Me.txt_Porto_Destino_Carga.Location = New System.Drawing.Point(848, 472)
        Me.Controls.Add(Me.txt_Porto_Destino_Carga)
        Me.pnl_Pais_Destino_Carga.Name = "pnl_Pais_Destino_Carga"
        Me.pnl_Pais_Destino_Carga.Location = New System.Drawing.Point(848, 496)
        Me.Controls.Add(Me.pnl_Pais_Destino_Carga)
        Me.label_Pais_Destino_Carga.Name = "label_Pais_Destino_Carga"
        Me.label_Pais_Destino_Carga.Location = New System.Drawing.Point(848, 520)
        Me.Controls.Add(Me.label_Pais_Destino_Carga)
        Me.txt_Pais_Destino_Carga.Name = "txt_Pais_Destino_Carga"
        Me.txt_Pais_Destino_Carga.Location = New System.Drawing.Point(848, 544)
        Me.Controls.Add(Me.txt_Pais_Destino_Carga)
        Me.btn_Pais_Destino_Carga.Name = "btn_Pais_Destino_Carga"
        Me.btn_Pais_Destino_Carga.Location = New System.Drawing.Point(848, 568)
        Me.Controls.Add(Me.btn_Pais_Destino_Carga)
        Me.lbl_Pais_Destino_Carga.Name = "lbl_Pais_Destino_Carga"
        Me.lbl_Pais_Destino_Carga.Location = New System.Drawing.Point(848, 592)
        Me.Controls.Add(Me.lbl_Pais_Destino_Carga)
        Me.pnl_Porto_Origem_Carga.Name = "pnl_Porto_Origem_Carga"
        Me.pnl_Porto_Origem_Carga.Location = New System.Drawing.Point(848, 616)
        Me.Controls.Add(Me.pnl_Porto_Origem_Carga)
        Me.label_Porto_Origem_Carga.Name = "label_Porto_Origem_Carga"
        Me.label_Porto_Origem_Carga.Location = New System.Drawing.Point(848, 640)
        Me.Controls.Add(Me.label_Porto_Origem_Carga)
        Me.txt_Porto_Origem_Carga.Name = "txt_Porto_Origem_Carga"
        Me.txt_Porto_Origem_Carga.Location = New System.Drawing.Point(848, 664)
        Me.Controls.Add(Me.txt_Porto_Origem_Carga)
        Me.pnl_Pais_Origem_Carga.Name = "pnl_Pais_Origem_Carga"
        Me.pnl_Pais_Origem_Carga.Location = New System.Drawing.Point(848, 688)
        Me.Controls.Add(Me.pnl_Pais_Origem_Carga)
        Me.label_Pais_Origem_Carga.Name = "label_Pais_Origem_Carga"
        Me.label_Pais_Origem_Carga.Location = New System.Drawing.Point(848, 712)
        Me.Controls.Add(Me.label_Pais_Origem_Carga)
        Me.txt_Pais_Origem_Carga.Name = "txt_Pais_Origem_Carga"
        Me.txt_Pais_Origem_Carga.Location = New System.Drawing.Point(848, 736)
        Me.Controls.Add(Me.txt_Pais_Origem_Carga)
        Me.btn_Pais_Origem_Carga.Name = "btn_Pais_Origem_Carga"
        Me.btn_Pais_Origem_Carga.Location = New System.Drawing.Point(848, 760)
        Me.Controls.Add(Me.btn_Pais_Origem_Carga)
        Me.lbl_Pais_Origem_Carga.Name = "lbl_Pais_Origem_Carga"
        Me.lbl_Pais_Origem_Carga.Location = New System.Drawing.Point(848, 784)
        Me.Controls.Add(Me.lbl_Pais_Origem_Carga)
        Me.pnl_Moeda.Name = "pnl_Moeda"
        Me.pnl_Moeda.Location = New System.Drawing.Point(848, 808)
        Me.Controls.Add(Me.pnl_Moeda)
        Me.txt_Moeda.Name = "txt_Moeda"
        Me.txt_Moeda.Location = New System.Drawing.Point(848, 832)
        Me.Controls.Add(Me.txt_Moeda)
        Me.Label11.Name = "Label11"
        Me.Label11.Location = New System.Drawing.Point(1064, 8)
        Me.Controls.Add(Me.Label11)
        Me.Label17.Name = "Label17"
        Me.Label17.Location = New System.Drawing.Point(1064, 32)
        Me.Controls.Add(Me.Label17)
        Me.Label19.Name = "Label19"
        Me.Label19.Location = New System.Drawing.Point(1064, 56)
        Me.Controls.Add(Me.Label19)
        Me.Label21.Name = "Label21"
        Me.Label21.Location = New System.Drawing.Point(1064, 80)
        Me.Controls.Add(Me.Label21)
        Me.Label32.Name = "Label32"
        Me.Label32.Location = New System.Drawing.Point(1064, 104)
        Me.Controls.Add(Me.Label32)
        Me.Label37.Name = "Label37"
        Me.Label37.Location = New System.Drawing.Point(1064, 128)
        Me.Controls.Add(Me.Label37)
        Me.Label41.Name = "Label41"
        Me.Label41.Location = New System.Drawing.Point(1064, 152)
        Me.Controls.Add(Me.Label41)
        Me.Label42.Name = "Label42"
        Me.Label42.Location = New System.Drawing.Point(1064, 176)
        Me.Controls.Add(Me.Label42)
        Me.Label43.Name = "Label43"
        Me.Label43.Location = New System.Drawing.Point(1064, 200)
        Me.Controls.Add(Me.Label43)
        Me.Label44.Name = "Label44"
        Me.Label44.Location = New System.Drawing.Point(1064, 224)
        Me.Controls.Add(Me.Label44)
        Me.Label45.Name = "Label45"
        Me.Label45.Location = New System.Drawing.Point(1064, 248)
        Me.Controls.Add(Me.Label45)
        Me.Label46.Name = "Label46"
        Me.Label46.Location = New System.Drawing.Point(1064, 272)
        Me.Controls.Add(Me.Label46)
        Me.Label47.Name = "Label47"
        Me.Label47.Location = New System.Drawing.Point(1064, 296)
        Me.Controls.Add(Me.Label47)
        Me.Label48.Name = "Label48"
        Me.Label48.Location = New System.Drawing.Point(1064, 320)
        Me.Controls.Add(Me.Label48)
        Me.Label49.Name = "Label49"
        Me.Label49.Location = New System.Drawing.Point(1064, 344)
        Me.Controls.Add(Me.Label49)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Location = New System.Drawing.Point(1064, 368)
        Me.Controls.Add(Me.Panel23)
        Me.btn_Indicador_Venda.Name = "btn_Indicador_Venda"
        Me.btn_Indicador_Venda.Location = New System.Drawing.Point(1064, 392)
        Me.Controls.Add(Me.btn_Indicador_Venda)
        Me.btn_Moeda.Name = "btn_Moeda"
        Me.btn_Moeda.Location = New System.Drawing.Point(1064, 416)
        Me.Controls.Add(Me.btn_Moeda)
        Me.label_Moeda.Name = "label_Moeda"
        Me.label_Moeda.Location = New System.Drawing.Point(1064, 440)
        Me.Controls.Add(Me.label_Moeda)
        Me.lbl_Moeda.Name = "lbl_Moeda"
        Me.lbl_Moeda.Location = New System.Drawing.Point(1064, 464)
        Me.Controls.Add(Me.lbl_Moeda)
        Me.lbl_Vendedor_Indicador_Venda.Name = "lbl_Vendedor_Indicador_Venda"
        Me.lbl_Vendedor_Indicador_Venda.Location = New System.Drawing.Point(1064, 488)
        Me.Controls.Add(Me.lbl_Vendedor_Indicador_Venda)
        Me.pnlCotacao.Name = "pnlCotacao"
        Me.pnlCotacao.Location = New System.Drawing.Point(1064, 512)
        Me.Controls.Add(Me.pnlCotacao)
        Me.txt_Vendedor_Indicador_Venda.Name = "txt_Vendedor_Indicador_Venda"
        Me.txt_Vendedor_Indicador_Venda.Location = New System.Drawing.Point(1064, 536)
        Me.Controls.Add(Me.txt_Vendedor_Indicador_Venda)
        Me.txt_VlCotacao.Name = "txt_VlCotacao"
        Me.txt_VlCotacao.Location = New System.Drawing.Point(1064, 560)
        Me.Controls.Add(Me.txt_VlCotacao)
        Me.btn_Atualizar_Valor_Ultima_Cotacao.Name = "btn_Atualizar_Valor_Ultima_Cotacao"
        Me.btn_Detalhamento.DropDownItems.Add(Me.btn_Atualizar_Valor_Ultima_Cotacao)
        Me.Controls.Add(Me.bar_Menu)
        Me.bar_Menu.Items.Add(Me.btn_Novo)
        Me.bar_Menu.Items.Add(Me.btn_Editar)
        Me.bar_Menu.Items.Add(Me.btn_Excluir)
        Me.bar_Menu.Items.Add(Me.separador1)
        Me.bar_Menu.Items.Add(Me.btn_Pesquisar)
        Me.bar_Menu.Items.Add(Me.separador2)
        Me.bar_Menu.Items.Add(Me.btn_Salvar)
        Me.bar_Menu.Items.Add(Me.separador3)
        Me.bar_Menu.Items.Add(Me.btn_Ajuda)
        Me.bar_Menu.Items.Add(Me.btn_Informacao)
        Me.bar_Menu.Items.Add(Me.separador4)
        Me.bar_Menu.Items.Add(Me.btn_Sair)
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(848, 856)
        Me.Controls.Add(Me.Label1)
        Me.bar_Menu.Items.Add(Me.btn_Detalhamento)
        Me.Label15.Name = "Label15"
        Me.Label15.Location = New System.Drawing.Point(848, 880)
        Me.Controls.Add(Me.Label15)
        Me.lbl_Carteira.Name = "lbl_Carteira"
        Me.lbl_Carteira.Location = New System.Drawing.Point(1058, 40)
        Me.Controls.Add(Me.lbl_Carteira)
        Me.btn_Carteira.Name = "btn_Carteira"
        Me.btn_Carteira.Location = New System.Drawing.Point(1058, 64)
        Me.Controls.Add(Me.btn_Carteira)
        Me.txt_Carteira.Name = "txt_Carteira"
        Me.txt_Carteira.Location = New System.Drawing.Point(1058, 88)
        Me.Controls.Add(Me.txt_Carteira)
        Me.lbl_FrPagto.Name = "lbl_FrPagto"
        Me.lbl_FrPagto.Location = New System.Drawing.Point(1058, 112)
        Me.Controls.Add(Me.lbl_FrPagto)
        Me.btn_FrPagto.Name = "btn_FrPagto"
        Me.btn_FrPagto.Location = New System.Drawing.Point(1058, 136)
        Me.Controls.Add(Me.btn_FrPagto)
        Me.txt_FrPagto.Name = "txt_FrPagto"
        Me.txt_FrPagto.Location = New System.Drawing.Point(1058, 160)
        Me.Controls.Add(Me.txt_FrPagto)
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(1058, 184)
        Me.Controls.Add(Me.Label2)
        Me.gb_Totais.Name = "gb_Totais"
        Me.gb_Totais.Location = New System.Drawing.Point(1058, 208)
        Me.Controls.Add(Me.gb_Totais)
        Me.Label25.Name = "Label25"
        Me.Label25.Location = New System.Drawing.Point(1058, 232)
        Me.Controls.Add(Me.Label25)
        Me.ed_VlTotalNF.Name = "ed_VlTotalNF"
        Me.ed_VlTotalNF.Location = New System.Drawing.Point(1058, 256)
        Me.Controls.Add(Me.ed_VlTotalNF)
        Me.Label27.Name = "Label27"
        Me.Label27.Location = New System.Drawing.Point(1058, 280)
        Me.Controls.Add(Me.Label27)
        Me.ed_NrItens.Name = "ed_NrItens"
        Me.ed_NrItens.Location = New System.Drawing.Point(1058, 304)
        Me.Controls.Add(Me.ed_NrItens)
        Me.bar_Menu.Items.Add(Me.btn_Detalhamento_Itens)
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.Location = New System.Drawing.Point(1058, 328)
        Me.Controls.Add(Me.txt_OBS)
        Me.bar_Menu.Items.Add(Me.ToolStripSeparator1)
        Me.txt_DtEmissao.Name = "txt_DtEmissao"
        Me.txt_DtEmissao.Location = New System.Drawing.Point(1058, 352)
        Me.Controls.Add(Me.txt_DtEmissao)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Location = New System.Drawing.Point(1058, 376)
        Me.Controls.Add(Me.pnl_Principal)
        Me.bar_Menu.Items.Add(Me.ToolStripSeparator2)
        Me.bar_Menu.Items.Add(Me.btn_Importar_Doc)
        Me.btn_Cliente.Name = "btn_Cliente"
        Me.btn_Cliente.Location = New System.Drawing.Point(1058, 400)
        Me.Controls.Add(Me.btn_Cliente)
        Me.txt_Cliente.Name = "txt_Cliente"
        Me.txt_Cliente.Location = New System.Drawing.Point(1058, 424)
        Me.Controls.Add(Me.txt_Cliente)
        Me.lbl_Status.Name = "lbl_Status"
        Me.lbl_Status.Location = New System.Drawing.Point(1058, 448)
        Me.Controls.Add(Me.lbl_Status)
        Me.Label24.Name = "Label24"
        Me.Label24.Location = New System.Drawing.Point(1058, 472)
        Me.Controls.Add(Me.Label24)
        Me.ed_Status.Name = "ed_Status"
        Me.ed_Status.Location = New System.Drawing.Point(1058, 496)
        Me.Controls.Add(Me.ed_Status)
        Me.gb_Objetos.Name = "gb_Objetos"
        Me.gb_Objetos.Location = New System.Drawing.Point(1058, 520)
        Me.Controls.Add(Me.gb_Objetos)
        Me.txt_HrEntrega.Name = "txt_HrEntrega"
        Me.txt_HrEntrega.Location = New System.Drawing.Point(1058, 544)
        Me.Controls.Add(Me.txt_HrEntrega)
        Me.Label38.Name = "Label38"
        Me.Label38.Location = New System.Drawing.Point(1058, 568)
        Me.Controls.Add(Me.Label38)
        Me.txt_DtEntrega.Name = "txt_DtEntrega"
        Me.txt_DtEntrega.Location = New System.Drawing.Point(1058, 592)
        Me.Controls.Add(Me.txt_DtEntrega)
        Me.Label14.Name = "Label14"
        Me.Label14.Location = New System.Drawing.Point(1058, 616)
        Me.Controls.Add(Me.Label14)
        Me.txt_DtGarantia.Name = "txt_DtGarantia"
        Me.txt_DtGarantia.Location = New System.Drawing.Point(1058, 640)
        Me.Controls.Add(Me.txt_DtGarantia)
        Me.Label23.Name = "Label23"
        Me.Label23.Location = New System.Drawing.Point(1058, 664)
        Me.Controls.Add(Me.Label23)
        ' The toolbar's and status bar's names and texts, as the quote's window names its items; the
        ' items whose handlers do nothing are hidden, as frm_Orcamentos hides its own.
        Me.bar_Menu.Name = "bar_Menu"
        Me.btn_Novo.Name = "btn_Novo"
        Me.btn_Novo.Text = "Novo"
        Me.btn_Editar.Name = "btn_Editar"
        Me.btn_Editar.Text = "Editar"
        Me.btn_Excluir.Name = "btn_Excluir"
        Me.btn_Excluir.Text = "Excluir"
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Text = "Pesquisar"
        Me.btn_Salvar.Name = "btn_Salvar"
        Me.btn_Salvar.Text = "Salvar"
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Text = "Cancelar"
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Text = "Ajuda"
        Me.btn_Informacao.Name = "btn_Informacao"
        Me.btn_Informacao.Text = "Informação"
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Text = "Sair"
        Me.btn_Detalhamento.Name = "btn_Detalhamento"
        Me.btn_Detalhamento.Text = "Detalhamento"
        Me.btn_Detalhamento_Itens.Name = "btn_Detalhamento_Itens"
        Me.btn_Detalhamento_Itens.Text = "Detalhamento de Itens"
        Me.btn_Detalhamento_Produtos.Name = "btn_Detalhamento_Produtos"
        Me.btn_Detalhamento_Produtos.Text = "Detalhamento de Produtos"
        Me.btn_Detalhamento_Equipamentos.Name = "btn_Detalhamento_Equipamentos"
        Me.btn_Detalhamento_Equipamentos.Text = "Detalhamento de Equipamentos"
        Me.btn_Detalhamento_Materia_Prima.Name = "btn_Detalhamento_Materia_Prima"
        Me.btn_Detalhamento_Materia_Prima.Text = "Detalhamento de Matéria-Prima"
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Text = "Imprimir"
        Me.btn_ImprimirOrdemDeServico.Name = "btn_ImprimirOrdemDeServico"
        Me.btn_ImprimirOrdemDeServico.Text = "Imprimir Ordem de Serviço"
        Me.btn_Imprimir_DAV.Name = "btn_Imprimir_DAV"
        Me.btn_Imprimir_DAV.Text = "Imprimir Documento Auxiliar de Venda - DAV"
        Me.btn_ImprimirOrdemDeServico_Mod2.Name = "btn_ImprimirOrdemDeServico_Mod2"
        Me.btn_ImprimirOrdemDeServico_Mod2.Text = "Imprimir Ordem de Serviço - Modelo 2"
        Me.btn_ImprimirOrdemDeServico_Mod3.Name = "btn_ImprimirOrdemDeServico_Mod3"
        Me.btn_ImprimirOrdemDeServico_Mod3.Text = "Imprimir Ordem de Serviço - Modelo 3"
        Me.btn_ImprimirEtiquetas.Name = "btn_ImprimirEtiquetas"
        Me.btn_ImprimirEtiquetas.Text = "Imprimir Etiquetas"
        Me.btn_Imprimir_Romaneio.Name = "btn_Imprimir_Romaneio"
        Me.btn_Imprimir_Romaneio.Text = "Imprimir Romaneio"
        Me.btn_Historico_Alteracoes.Name = "btn_Historico_Alteracoes"
        Me.btn_Historico_Alteracoes.Text = "Log / Histórico de Alterações"
        Me.btn_Custos.Name = "btn_Custos"
        Me.btn_Custos.Text = "Desdobramento de Custos"
        Me.btn_Finalizar.Name = "btn_Finalizar"
        Me.btn_Finalizar.Text = "Finalizar Ordem de Serviço"
        Me.btn_Cancelar_OS.Name = "btn_Cancelar_OS"
        Me.btn_Cancelar_OS.Text = "Cancelar Ordem de Serviço"
        Me.btn_Nota.Name = "btn_Nota"
        Me.btn_Nota.Text = "Gerar Nota Fiscal"
        Me.btn_Orcamento.Name = "btn_Orcamento"
        Me.btn_Orcamento.Text = "Gerar Orçamento"
        Me.btn_Gerar_Pedido.Name = "btn_Gerar_Pedido"
        Me.btn_Gerar_Pedido.Text = "Gerar Pedido"
        Me.btn_Copiar.Name = "btn_Copiar"
        Me.btn_Copiar.Text = "Copiar Registro Atual"
        Me.btn_Gerar_Nota_Fiscal_Entrada_Outras_NF.Name = "btn_Gerar_Nota_Fiscal_Entrada_Outras_NF"
        Me.btn_Gerar_Nota_Fiscal_Entrada_Outras_NF.Text = "Gerar Nota Fiscal de Entrada - Outras NF"
        Me.btn_Gerar_Nota_Fiscal_Devolucao_Outras_NF.Name = "btn_Gerar_Nota_Fiscal_Devolucao_Outras_NF"
        Me.btn_Gerar_Nota_Fiscal_Devolucao_Outras_NF.Text = "Gerar Nota Fiscal de Devolução - Outras NF"
        Me.btn_Nova_Anotacao_Agenda.Name = "btn_Nova_Anotacao_Agenda"
        Me.btn_Nova_Anotacao_Agenda.Text = "Gerar Nova Anotação Agenda de Compromissos"
        Me.btn_Abrir_Agenda_Compromissos.Name = "btn_Abrir_Agenda_Compromissos"
        Me.btn_Abrir_Agenda_Compromissos.Text = "Abrir Agenda de Compromissos"
        Me.btn_Gerar_Requisicao_Produtos.Name = "btn_Gerar_Requisicao_Produtos"
        Me.btn_Gerar_Requisicao_Produtos.Text = "Gerar Requisição de Produtos"
        Me.btn_Rastreamento.Name = "btn_Rastreamento"
        Me.btn_Rastreamento.Text = "Rastreamento"
        Me.btn_Itens_NF_Entrada_Vinculados.Name = "btn_Itens_NF_Entrada_Vinculados"
        Me.btn_Itens_NF_Entrada_Vinculados.Text = "Itens NF de Entrada Vinculados"
        Me.btn_Importar_Doc.Name = "btn_Importar_Doc"
        Me.btn_Importar_Doc.Text = "Importar / Scanear Documentos"
        Me.btn_Atualizar_Valor_Ultima_Cotacao.Name = "btn_Atualizar_Valor_Ultima_Cotacao"
        Me.btn_Atualizar_Valor_Ultima_Cotacao.Text = "Atualizar Valor Última Cotação"
        Me.ed_DtCadastro.Name = "ed_DtCadastro"
        Me.ed_DtCadastro.Text = "Cadastrado em: "
        Me.ed_Usuario_Cadastro.Name = "ed_Usuario_Cadastro"
        Me.ed_Usuario_Cadastro.Text = " por "
        Me.ed_DtAtualizacao.Name = "ed_DtAtualizacao"
        Me.ed_DtAtualizacao.Text = " Atualizado em: "
        Me.ed_Usuario_Atualizou.Name = "ed_Usuario_Atualizou"
        Me.ed_Usuario_Atualizou.Text = " por "
        Me.ed_DtAutorizacao_Credito.Name = "ed_DtAutorizacao_Credito"
        Me.ed_DtAutorizacao_Credito.Text = " Crédito autorizado em: "
        Me.ed_Usuario_Autorizou_Credito.Name = "ed_Usuario_Autorizou_Credito"
        Me.ed_Usuario_Autorizou_Credito.Text = " por "
        Me.btn_Historico_Alteracoes.Visible = False
        Me.btn_Nova_Anotacao_Agenda.Visible = False
        Me.btn_Abrir_Agenda_Compromissos.Visible = False
        Me.btn_Detalhamento_Materia_Prima.Visible = False
        Me.btn_Itens_NF_Entrada_Vinculados.Visible = False
        Me.btn_Gerar_Requisicao_Produtos.Visible = False
        Me.btn_Gerar_Pedido.Visible = False
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1024, 700)
        Me.KeyPreview = True
        Me.Name = "frm_Ordem_Servico"
        Me.Text = "Ordem de Serviço"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
