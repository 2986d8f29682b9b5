Partial Class frm_ECF_Teste
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_ECF_Teste))
        Me.menu = New System.Windows.Forms.MenuStrip
        Me.mnu_Principal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Principal_Ativar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Principal_Desativar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Principal_Testar = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Principal_Sair = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Variaveis = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Variaveis_Equipamento = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Variaveis_Flags = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Variaveis_Mapa_Resumo = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Variaveis_Aliquotas = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Variaveis_Formas_Pagto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Variaveis_Comprovantes_NaoFiscais = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Variaveis_Relatorios_Gerenciais = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Variaveis_Carrega_UN_Medida = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Variaveis_Ler_Todas_Variaveis = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Relatorios = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Relatorios_LX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Relatorios_RZ = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Relatorios_CupomVinculadoCCD = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Relatorios_Relatorio_Gerencial = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Relatorios_Pular_Linhas = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Relatorios_Cortar_Papel = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Relatorios_Fecha_Relatorio_Vinculado = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Relatorios_Leitura_Memoria_Fiscal = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Relatorios_LX_Serial = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Relatorios_Leitura_MFD_Serial = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Relatorios_Espelho_MFD_DLL = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Relatorios_Arquivo_MFD_DLL = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Relatorios_DAV = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Relatorios_DAV_OS = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Cupom_Fiscal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Cupom_Fiscal_Testa_Abertura_Cupom = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Cupom_Fiscal_Identifica_Consumidor = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Cupom_Fiscal_Abre_Cupom = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Cupom_Fiscal_Vende_Item = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Cupom_Fiscal_Cancela_Item_Vendido = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Cupom_Fiscal_Desconto_Item_Anterior = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Cupom_Fiscal_SubTotaliza_Cupom = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Cupom_Fiscal_Efetua_Pagamento = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Cupom_Fiscal_Fecha_Cupom = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Cupom_Fiscal_Cancela_Cupom = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Cupom_Fiscal_Variaveis = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Cupom_Fiscal_Teste_Velocidade = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Nao_Fiscal_Nao_Fiscal_Completo = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Nao_Fiscal_Sangria = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Nao_Fiscal_Suprimento = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Nao_Fiscal_Abre_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Nao_Fiscal_Registra_Item_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Nao_Fiscal_SubTotaliza_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Nao_Fiscal_Efetua_Pagto_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Nao_Fiscal_Fecha_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Nao_Fiscal_Cancela_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Dispositivos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Dispositivos_Gaveta = New System.Windows.Forms.ToolStripMenuItem
        Me.AbreGavetaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GavetaAbertaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Dispositivos_Cheques = New System.Windows.Forms.ToolStripMenuItem
        Me.ChequeProntoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImprimeChequeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CancelaImpressãoCehqueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Utilitarios = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Utilitarios_Programa_Aliquota = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Utilitarios_Programa_Forma_Pagto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Utilitarios_Programa_Comprovante_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Utilitarios_Programa_UN_Medida = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Utilitarios_Programa_Relatorio_Gerencial = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Utilitarios_Indica_Operador = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Utilitarios_Indica_PAF = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Utilitarios_Muda_Horario_Verao = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Utilitarios_Muda_Arredondamento = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Utilitarios_Impacto_Agulhas = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Utilitarios_Corrige_Estado_Erro = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Utilitarios_Envia_Comando = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Ajuda = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Ajuda_SuporteOnLine = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Ajuda_Suporte = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Ajuda_Ajuda = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Ajuda_Novidades = New System.Windows.Forms.ToolStripMenuItem
        Me.tab_Principal = New System.Windows.Forms.TabControl
        Me.tab_ECF = New System.Windows.Forms.TabPage
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.btn_Mensagem_ICMS_TRR = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txt_OBS = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.NumericUpDown5 = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tab_CMD_RESP = New System.Windows.Forms.TabPage
        Me.tab_Cupom = New System.Windows.Forms.TabPage
        Me.tab_RFD = New System.Windows.Forms.TabPage
        Me.tab_Tags_Impressao = New System.Windows.Forms.TabPage
        Me.tab_Dados_Reducao_Z = New System.Windows.Forms.TabPage
        Me.tab_Menu_Fiscal = New System.Windows.Forms.TabPage
        Me.tab_Arquivo_Auxiliar_GT = New System.Windows.Forms.TabPage
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel
        Me.NumeroCupomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SubTotalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TotalPagoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroUltimoItemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CupomVinculadoCompletoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AbreCupomVinculadoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImprimeLinhaCupomVinculadoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TesteDeVinculadoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EstornaCCDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RelatorioGerencialCompletoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AbreRelatorioGerencialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImprimeLinhaRelatorioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CapturaPorNúmeroReduçãoZToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CapturaPorPeríodoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImprimePorNúmeroReduçãoZToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImprimePorPeríodoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PorCOOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PorPeríodoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PorCOOToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.PorPeríodoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.PorCOOToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.PorPeríodoToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.EstadoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DataHoraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ModeloStrToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SubModeloECFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroECFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroLojaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroSerieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroSerieMFDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroVersãoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CNPJToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PAFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UsuarioAtualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ClicheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DataHoraSwBásicoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DecimaisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TipoUltimoDocumentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PoucoPapelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HorarioDeVerãoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ArredondaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ÉMFDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ÉTérmicaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IdentificaConsumidorRodapéToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ParametroDescontoISSQNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DataMovimentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DadosReduçãoZ60MToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DadosÚltimaReduçãoZToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NúmeroReduçõesZRestantesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroCOOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroCRZToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroCROToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroCCFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroCOOInicialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroGNFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroGNFCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroGRGToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroCDCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroCCDCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroCFDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumeroNCNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VendaBrutaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GrandeTotalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TotaisICMSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TotaisISSQNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TotalNãoFiscalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CarregaAlíquotasICMSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LerTotaisAlíquotasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcaharAlíquotaPorIndiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcharAlíquotaPorValorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CarregaFormasPagamentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LerTotaisFormaDePagamentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcharFormaDePagamentoPorIndiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcharFormaDePagamentoPorDescriçãoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LerTrocoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CarregaComprovantesNãoFiscaisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LerTotaisComprovantesNãoFiscalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcharCNFPorIndiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcharCNFPorDescriçãoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CarregaRelatóriosGerenciaisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LerTotaisRelatóriosGerenciaisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcharRelatórioGerencialPorIndiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcharReltatórioPorDescriçãoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.menu.SuspendLayout()
        Me.tab_Principal.SuspendLayout()
        Me.tab_ECF.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDown5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'menu
        '
        Me.menu.BackColor = System.Drawing.SystemColors.Control
        Me.menu.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.menu.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Principal, Me.mnu_Variaveis, Me.mnu_Relatorios, Me.mnu_Cupom_Fiscal, Me.mnu_Nao_Fiscal, Me.mnu_Dispositivos, Me.mnu_Utilitarios, Me.mnu_Ajuda})
        Me.menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.menu.Location = New System.Drawing.Point(0, 0)
        Me.menu.MdiWindowListItem = Me.mnu_Nao_Fiscal
        Me.menu.Name = "menu"
        Me.menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.menu.Size = New System.Drawing.Size(579, 24)
        Me.menu.TabIndex = 10
        '
        'mnu_Principal
        '
        Me.mnu_Principal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Principal_Ativar, Me.mnu_Principal_Desativar, Me.mnu_Principal_Testar, Me.ToolStripSeparator1, Me.mnu_Principal_Sair})
        Me.mnu_Principal.Name = "mnu_Principal"
        Me.mnu_Principal.Size = New System.Drawing.Size(65, 20)
        Me.mnu_Principal.Text = "&Principal"
        '
        'mnu_Principal_Ativar
        '
        Me.mnu_Principal_Ativar.Name = "mnu_Principal_Ativar"
        Me.mnu_Principal_Ativar.Size = New System.Drawing.Size(152, 22)
        Me.mnu_Principal_Ativar.Text = "Ativar"
        '
        'mnu_Principal_Desativar
        '
        Me.mnu_Principal_Desativar.Name = "mnu_Principal_Desativar"
        Me.mnu_Principal_Desativar.Size = New System.Drawing.Size(152, 22)
        Me.mnu_Principal_Desativar.Text = "Desativar"
        '
        'mnu_Principal_Testar
        '
        Me.mnu_Principal_Testar.Name = "mnu_Principal_Testar"
        Me.mnu_Principal_Testar.Size = New System.Drawing.Size(152, 22)
        Me.mnu_Principal_Testar.Text = "Testar"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'mnu_Principal_Sair
        '
        Me.mnu_Principal_Sair.Name = "mnu_Principal_Sair"
        Me.mnu_Principal_Sair.Size = New System.Drawing.Size(152, 22)
        Me.mnu_Principal_Sair.Text = "Sair"
        '
        'mnu_Variaveis
        '
        Me.mnu_Variaveis.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Variaveis_Equipamento, Me.ToolStripSeparator2, Me.mnu_Variaveis_Flags, Me.ToolStripSeparator3, Me.mnu_Variaveis_Mapa_Resumo, Me.ToolStripSeparator4, Me.mnu_Variaveis_Aliquotas, Me.mnu_Variaveis_Formas_Pagto, Me.mnu_Variaveis_Comprovantes_NaoFiscais, Me.mnu_Variaveis_Relatorios_Gerenciais, Me.mnu_Variaveis_Carrega_UN_Medida, Me.ToolStripSeparator5, Me.mnu_Variaveis_Ler_Todas_Variaveis})
        Me.mnu_Variaveis.Name = "mnu_Variaveis"
        Me.mnu_Variaveis.Size = New System.Drawing.Size(65, 20)
        Me.mnu_Variaveis.Text = "&Variaveis"
        '
        'mnu_Variaveis_Equipamento
        '
        Me.mnu_Variaveis_Equipamento.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EstadoToolStripMenuItem, Me.DataHoraToolStripMenuItem, Me.ModeloStrToolStripMenuItem, Me.SubModeloECFToolStripMenuItem, Me.NumeroECFToolStripMenuItem, Me.NumeroLojaToolStripMenuItem, Me.NumeroSerieToolStripMenuItem, Me.NumeroSerieMFDToolStripMenuItem, Me.NumeroVersãoToolStripMenuItem, Me.CNPJToolStripMenuItem, Me.IEToolStripMenuItem, Me.IMToolStripMenuItem, Me.PAFToolStripMenuItem, Me.UsuarioAtualToolStripMenuItem, Me.ClicheToolStripMenuItem, Me.DataHoraSwBásicoToolStripMenuItem, Me.DecimaisToolStripMenuItem})
        Me.mnu_Variaveis_Equipamento.Name = "mnu_Variaveis_Equipamento"
        Me.mnu_Variaveis_Equipamento.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Variaveis_Equipamento.Text = "Equipamento"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(223, 6)
        '
        'mnu_Variaveis_Flags
        '
        Me.mnu_Variaveis_Flags.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TipoUltimoDocumentoToolStripMenuItem, Me.PoucoPapelToolStripMenuItem, Me.HorarioDeVerãoToolStripMenuItem, Me.ArredondaToolStripMenuItem, Me.ÉMFDToolStripMenuItem, Me.ÉTérmicaToolStripMenuItem, Me.IdentificaConsumidorRodapéToolStripMenuItem, Me.ParametroDescontoISSQNToolStripMenuItem})
        Me.mnu_Variaveis_Flags.Name = "mnu_Variaveis_Flags"
        Me.mnu_Variaveis_Flags.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Variaveis_Flags.Text = "Flags"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(223, 6)
        '
        'mnu_Variaveis_Mapa_Resumo
        '
        Me.mnu_Variaveis_Mapa_Resumo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DataMovimentoToolStripMenuItem, Me.DadosReduçãoZ60MToolStripMenuItem, Me.DadosÚltimaReduçãoZToolStripMenuItem, Me.NúmeroReduçõesZRestantesToolStripMenuItem, Me.NumeroCOOToolStripMenuItem, Me.NumeroCRZToolStripMenuItem, Me.NumeroCROToolStripMenuItem, Me.NumeroCCFToolStripMenuItem, Me.NumeroCOOInicialToolStripMenuItem, Me.NumeroGNFToolStripMenuItem, Me.NumeroGNFCToolStripMenuItem, Me.NumeroGRGToolStripMenuItem, Me.NumeroCDCToolStripMenuItem, Me.NumeroCCDCToolStripMenuItem, Me.NumeroCFDToolStripMenuItem, Me.NumeroNCNToolStripMenuItem, Me.VendaBrutaToolStripMenuItem, Me.GrandeTotalToolStripMenuItem, Me.TotaisICMSToolStripMenuItem, Me.TotaisISSQNToolStripMenuItem, Me.TotalNãoFiscalToolStripMenuItem})
        Me.mnu_Variaveis_Mapa_Resumo.Name = "mnu_Variaveis_Mapa_Resumo"
        Me.mnu_Variaveis_Mapa_Resumo.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Variaveis_Mapa_Resumo.Text = "Mapa Resumo"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(223, 6)
        '
        'mnu_Variaveis_Aliquotas
        '
        Me.mnu_Variaveis_Aliquotas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CarregaAlíquotasICMSToolStripMenuItem, Me.LerTotaisAlíquotasToolStripMenuItem, Me.AcaharAlíquotaPorIndiceToolStripMenuItem, Me.AcharAlíquotaPorValorToolStripMenuItem})
        Me.mnu_Variaveis_Aliquotas.Name = "mnu_Variaveis_Aliquotas"
        Me.mnu_Variaveis_Aliquotas.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Variaveis_Aliquotas.Text = "Alíquotas"
        '
        'mnu_Variaveis_Formas_Pagto
        '
        Me.mnu_Variaveis_Formas_Pagto.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CarregaFormasPagamentoToolStripMenuItem, Me.LerTotaisFormaDePagamentoToolStripMenuItem, Me.AcharFormaDePagamentoPorIndiceToolStripMenuItem, Me.AcharFormaDePagamentoPorDescriçãoToolStripMenuItem, Me.LerTrocoToolStripMenuItem})
        Me.mnu_Variaveis_Formas_Pagto.Name = "mnu_Variaveis_Formas_Pagto"
        Me.mnu_Variaveis_Formas_Pagto.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Variaveis_Formas_Pagto.Text = "Formas de Pagamento"
        '
        'mnu_Variaveis_Comprovantes_NaoFiscais
        '
        Me.mnu_Variaveis_Comprovantes_NaoFiscais.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CarregaComprovantesNãoFiscaisToolStripMenuItem, Me.LerTotaisComprovantesNãoFiscalToolStripMenuItem, Me.AcharCNFPorIndiceToolStripMenuItem, Me.AcharCNFPorDescriçãoToolStripMenuItem})
        Me.mnu_Variaveis_Comprovantes_NaoFiscais.Name = "mnu_Variaveis_Comprovantes_NaoFiscais"
        Me.mnu_Variaveis_Comprovantes_NaoFiscais.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Variaveis_Comprovantes_NaoFiscais.Text = "Comprovantes Não Fiscais"
        '
        'mnu_Variaveis_Relatorios_Gerenciais
        '
        Me.mnu_Variaveis_Relatorios_Gerenciais.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CarregaRelatóriosGerenciaisToolStripMenuItem, Me.LerTotaisRelatóriosGerenciaisToolStripMenuItem, Me.AcharRelatórioGerencialPorIndiceToolStripMenuItem, Me.AcharReltatórioPorDescriçãoToolStripMenuItem})
        Me.mnu_Variaveis_Relatorios_Gerenciais.Name = "mnu_Variaveis_Relatorios_Gerenciais"
        Me.mnu_Variaveis_Relatorios_Gerenciais.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Variaveis_Relatorios_Gerenciais.Text = "Relatórios Gerenciais"
        '
        'mnu_Variaveis_Carrega_UN_Medida
        '
        Me.mnu_Variaveis_Carrega_UN_Medida.Name = "mnu_Variaveis_Carrega_UN_Medida"
        Me.mnu_Variaveis_Carrega_UN_Medida.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Variaveis_Carrega_UN_Medida.Text = "Carrega Unidades de Medida"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(223, 6)
        '
        'mnu_Variaveis_Ler_Todas_Variaveis
        '
        Me.mnu_Variaveis_Ler_Todas_Variaveis.Name = "mnu_Variaveis_Ler_Todas_Variaveis"
        Me.mnu_Variaveis_Ler_Todas_Variaveis.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Variaveis_Ler_Todas_Variaveis.Text = "Ler Todas as Variaveis"
        '
        'mnu_Relatorios
        '
        Me.mnu_Relatorios.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Relatorios_LX, Me.mnu_Relatorios_RZ, Me.ToolStripSeparator6, Me.mnu_Relatorios_CupomVinculadoCCD, Me.mnu_Relatorios_Relatorio_Gerencial, Me.mnu_Relatorios_Pular_Linhas, Me.mnu_Relatorios_Cortar_Papel, Me.ToolStripSeparator7, Me.mnu_Relatorios_Fecha_Relatorio_Vinculado, Me.ToolStripSeparator8, Me.mnu_Relatorios_Leitura_Memoria_Fiscal, Me.ToolStripSeparator9, Me.mnu_Relatorios_LX_Serial, Me.mnu_Relatorios_Leitura_MFD_Serial, Me.ToolStripSeparator10, Me.mnu_Relatorios_Espelho_MFD_DLL, Me.mnu_Relatorios_Arquivo_MFD_DLL, Me.ToolStripSeparator11, Me.mnu_Relatorios_DAV, Me.mnu_Relatorios_DAV_OS})
        Me.mnu_Relatorios.Name = "mnu_Relatorios"
        Me.mnu_Relatorios.Size = New System.Drawing.Size(71, 20)
        Me.mnu_Relatorios.Text = "&Relatórios"
        '
        'mnu_Relatorios_LX
        '
        Me.mnu_Relatorios_LX.Name = "mnu_Relatorios_LX"
        Me.mnu_Relatorios_LX.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_LX.Text = "Leitura X"
        '
        'mnu_Relatorios_RZ
        '
        Me.mnu_Relatorios_RZ.Name = "mnu_Relatorios_RZ"
        Me.mnu_Relatorios_RZ.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_RZ.Text = "Redução Z"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(216, 6)
        '
        'mnu_Relatorios_CupomVinculadoCCD
        '
        Me.mnu_Relatorios_CupomVinculadoCCD.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CupomVinculadoCompletoToolStripMenuItem, Me.AbreCupomVinculadoToolStripMenuItem, Me.ImprimeLinhaCupomVinculadoToolStripMenuItem, Me.TesteDeVinculadoToolStripMenuItem, Me.EstornaCCDToolStripMenuItem})
        Me.mnu_Relatorios_CupomVinculadoCCD.Name = "mnu_Relatorios_CupomVinculadoCCD"
        Me.mnu_Relatorios_CupomVinculadoCCD.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_CupomVinculadoCCD.Text = "Cupom Vinculado ou CCD"
        '
        'mnu_Relatorios_Relatorio_Gerencial
        '
        Me.mnu_Relatorios_Relatorio_Gerencial.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RelatorioGerencialCompletoToolStripMenuItem, Me.AbreRelatorioGerencialToolStripMenuItem, Me.ImprimeLinhaRelatorioToolStripMenuItem})
        Me.mnu_Relatorios_Relatorio_Gerencial.Name = "mnu_Relatorios_Relatorio_Gerencial"
        Me.mnu_Relatorios_Relatorio_Gerencial.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_Relatorio_Gerencial.Text = "Relatório Gerencial"
        '
        'mnu_Relatorios_Pular_Linhas
        '
        Me.mnu_Relatorios_Pular_Linhas.Name = "mnu_Relatorios_Pular_Linhas"
        Me.mnu_Relatorios_Pular_Linhas.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_Pular_Linhas.Text = "Pular Linhas"
        '
        'mnu_Relatorios_Cortar_Papel
        '
        Me.mnu_Relatorios_Cortar_Papel.Name = "mnu_Relatorios_Cortar_Papel"
        Me.mnu_Relatorios_Cortar_Papel.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_Cortar_Papel.Text = "Cortar Papel"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(216, 6)
        '
        'mnu_Relatorios_Fecha_Relatorio_Vinculado
        '
        Me.mnu_Relatorios_Fecha_Relatorio_Vinculado.Name = "mnu_Relatorios_Fecha_Relatorio_Vinculado"
        Me.mnu_Relatorios_Fecha_Relatorio_Vinculado.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_Fecha_Relatorio_Vinculado.Text = "Fecha Relatório / Vinculado"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(216, 6)
        '
        'mnu_Relatorios_Leitura_Memoria_Fiscal
        '
        Me.mnu_Relatorios_Leitura_Memoria_Fiscal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CapturaPorNúmeroReduçãoZToolStripMenuItem, Me.CapturaPorPeríodoToolStripMenuItem, Me.ImprimePorNúmeroReduçãoZToolStripMenuItem, Me.ImprimePorPeríodoToolStripMenuItem})
        Me.mnu_Relatorios_Leitura_Memoria_Fiscal.Name = "mnu_Relatorios_Leitura_Memoria_Fiscal"
        Me.mnu_Relatorios_Leitura_Memoria_Fiscal.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_Leitura_Memoria_Fiscal.Text = "Leitura de Memória Fiscal"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(216, 6)
        '
        'mnu_Relatorios_LX_Serial
        '
        Me.mnu_Relatorios_LX_Serial.Name = "mnu_Relatorios_LX_Serial"
        Me.mnu_Relatorios_LX_Serial.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_LX_Serial.Text = "Leitura X Serial"
        '
        'mnu_Relatorios_Leitura_MFD_Serial
        '
        Me.mnu_Relatorios_Leitura_MFD_Serial.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PorCOOToolStripMenuItem, Me.PorPeríodoToolStripMenuItem})
        Me.mnu_Relatorios_Leitura_MFD_Serial.Name = "mnu_Relatorios_Leitura_MFD_Serial"
        Me.mnu_Relatorios_Leitura_MFD_Serial.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_Leitura_MFD_Serial.Text = "Leitura MFD Serial"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(216, 6)
        '
        'mnu_Relatorios_Espelho_MFD_DLL
        '
        Me.mnu_Relatorios_Espelho_MFD_DLL.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PorCOOToolStripMenuItem1, Me.PorPeríodoToolStripMenuItem1})
        Me.mnu_Relatorios_Espelho_MFD_DLL.Name = "mnu_Relatorios_Espelho_MFD_DLL"
        Me.mnu_Relatorios_Espelho_MFD_DLL.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_Espelho_MFD_DLL.Text = "Espelho MFD DLL"
        '
        'mnu_Relatorios_Arquivo_MFD_DLL
        '
        Me.mnu_Relatorios_Arquivo_MFD_DLL.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PorCOOToolStripMenuItem2, Me.PorPeríodoToolStripMenuItem2})
        Me.mnu_Relatorios_Arquivo_MFD_DLL.Name = "mnu_Relatorios_Arquivo_MFD_DLL"
        Me.mnu_Relatorios_Arquivo_MFD_DLL.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_Arquivo_MFD_DLL.Text = "Arquivo MFD DLL"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(216, 6)
        '
        'mnu_Relatorios_DAV
        '
        Me.mnu_Relatorios_DAV.Name = "mnu_Relatorios_DAV"
        Me.mnu_Relatorios_DAV.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_DAV.Text = "DAV"
        '
        'mnu_Relatorios_DAV_OS
        '
        Me.mnu_Relatorios_DAV_OS.Name = "mnu_Relatorios_DAV_OS"
        Me.mnu_Relatorios_DAV_OS.Size = New System.Drawing.Size(219, 22)
        Me.mnu_Relatorios_DAV_OS.Text = "DAV-OS"
        '
        'mnu_Cupom_Fiscal
        '
        Me.mnu_Cupom_Fiscal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Cupom_Fiscal_Testa_Abertura_Cupom, Me.mnu_Cupom_Fiscal_Identifica_Consumidor, Me.ToolStripSeparator12, Me.mnu_Cupom_Fiscal_Abre_Cupom, Me.ToolStripSeparator13, Me.mnu_Cupom_Fiscal_Vende_Item, Me.mnu_Cupom_Fiscal_Cancela_Item_Vendido, Me.mnu_Cupom_Fiscal_Desconto_Item_Anterior, Me.ToolStripSeparator14, Me.mnu_Cupom_Fiscal_SubTotaliza_Cupom, Me.mnu_Cupom_Fiscal_Efetua_Pagamento, Me.mnu_Cupom_Fiscal_Fecha_Cupom, Me.ToolStripSeparator15, Me.mnu_Cupom_Fiscal_Cancela_Cupom, Me.ToolStripSeparator16, Me.mnu_Cupom_Fiscal_Variaveis, Me.ToolStripSeparator17, Me.mnu_Cupom_Fiscal_Teste_Velocidade})
        Me.mnu_Cupom_Fiscal.Name = "mnu_Cupom_Fiscal"
        Me.mnu_Cupom_Fiscal.Size = New System.Drawing.Size(91, 20)
        Me.mnu_Cupom_Fiscal.Text = "&Cupom Fiscal"
        '
        'mnu_Cupom_Fiscal_Testa_Abertura_Cupom
        '
        Me.mnu_Cupom_Fiscal_Testa_Abertura_Cupom.Name = "mnu_Cupom_Fiscal_Testa_Abertura_Cupom"
        Me.mnu_Cupom_Fiscal_Testa_Abertura_Cupom.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Testa_Abertura_Cupom.Text = "Testa Pode Abrir Cupom"
        '
        'mnu_Cupom_Fiscal_Identifica_Consumidor
        '
        Me.mnu_Cupom_Fiscal_Identifica_Consumidor.Name = "mnu_Cupom_Fiscal_Identifica_Consumidor"
        Me.mnu_Cupom_Fiscal_Identifica_Consumidor.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Identifica_Consumidor.Text = "Identifica Consumidor"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(210, 6)
        '
        'mnu_Cupom_Fiscal_Abre_Cupom
        '
        Me.mnu_Cupom_Fiscal_Abre_Cupom.Name = "mnu_Cupom_Fiscal_Abre_Cupom"
        Me.mnu_Cupom_Fiscal_Abre_Cupom.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Abre_Cupom.Text = "Abre Cupom"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(210, 6)
        '
        'mnu_Cupom_Fiscal_Vende_Item
        '
        Me.mnu_Cupom_Fiscal_Vende_Item.Name = "mnu_Cupom_Fiscal_Vende_Item"
        Me.mnu_Cupom_Fiscal_Vende_Item.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Vende_Item.Text = "Vende Item"
        '
        'mnu_Cupom_Fiscal_Cancela_Item_Vendido
        '
        Me.mnu_Cupom_Fiscal_Cancela_Item_Vendido.Name = "mnu_Cupom_Fiscal_Cancela_Item_Vendido"
        Me.mnu_Cupom_Fiscal_Cancela_Item_Vendido.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Cancela_Item_Vendido.Text = "Cancela Item Vendido"
        '
        'mnu_Cupom_Fiscal_Desconto_Item_Anterior
        '
        Me.mnu_Cupom_Fiscal_Desconto_Item_Anterior.Name = "mnu_Cupom_Fiscal_Desconto_Item_Anterior"
        Me.mnu_Cupom_Fiscal_Desconto_Item_Anterior.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Desconto_Item_Anterior.Text = "Desconto de Item Anterior"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(210, 6)
        '
        'mnu_Cupom_Fiscal_SubTotaliza_Cupom
        '
        Me.mnu_Cupom_Fiscal_SubTotaliza_Cupom.Name = "mnu_Cupom_Fiscal_SubTotaliza_Cupom"
        Me.mnu_Cupom_Fiscal_SubTotaliza_Cupom.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_SubTotaliza_Cupom.Text = "SubTotaliza Cupom"
        '
        'mnu_Cupom_Fiscal_Efetua_Pagamento
        '
        Me.mnu_Cupom_Fiscal_Efetua_Pagamento.Name = "mnu_Cupom_Fiscal_Efetua_Pagamento"
        Me.mnu_Cupom_Fiscal_Efetua_Pagamento.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Efetua_Pagamento.Text = "Efetua Pagamento"
        '
        'mnu_Cupom_Fiscal_Fecha_Cupom
        '
        Me.mnu_Cupom_Fiscal_Fecha_Cupom.Name = "mnu_Cupom_Fiscal_Fecha_Cupom"
        Me.mnu_Cupom_Fiscal_Fecha_Cupom.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Fecha_Cupom.Text = "Fecha Cupom"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(210, 6)
        '
        'mnu_Cupom_Fiscal_Cancela_Cupom
        '
        Me.mnu_Cupom_Fiscal_Cancela_Cupom.Name = "mnu_Cupom_Fiscal_Cancela_Cupom"
        Me.mnu_Cupom_Fiscal_Cancela_Cupom.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Cancela_Cupom.Text = "Cancela Cupom"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(210, 6)
        '
        'mnu_Cupom_Fiscal_Variaveis
        '
        Me.mnu_Cupom_Fiscal_Variaveis.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumeroCupomToolStripMenuItem, Me.SubTotalToolStripMenuItem, Me.TotalPagoToolStripMenuItem, Me.NumeroUltimoItemToolStripMenuItem})
        Me.mnu_Cupom_Fiscal_Variaveis.Name = "mnu_Cupom_Fiscal_Variaveis"
        Me.mnu_Cupom_Fiscal_Variaveis.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Variaveis.Text = "Variaveis"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(210, 6)
        '
        'mnu_Cupom_Fiscal_Teste_Velocidade
        '
        Me.mnu_Cupom_Fiscal_Teste_Velocidade.Name = "mnu_Cupom_Fiscal_Teste_Velocidade"
        Me.mnu_Cupom_Fiscal_Teste_Velocidade.Size = New System.Drawing.Size(213, 22)
        Me.mnu_Cupom_Fiscal_Teste_Velocidade.Text = "Teste de Velocidade"
        '
        'mnu_Nao_Fiscal
        '
        Me.mnu_Nao_Fiscal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Nao_Fiscal_Nao_Fiscal_Completo, Me.ToolStripMenuItem2, Me.mnu_Nao_Fiscal_Sangria, Me.mnu_Nao_Fiscal_Suprimento, Me.ToolStripSeparator18, Me.mnu_Nao_Fiscal_Abre_Nao_Fiscal, Me.mnu_Nao_Fiscal_Registra_Item_Nao_Fiscal, Me.mnu_Nao_Fiscal_SubTotaliza_Nao_Fiscal, Me.mnu_Nao_Fiscal_Efetua_Pagto_Nao_Fiscal, Me.mnu_Nao_Fiscal_Fecha_Nao_Fiscal, Me.ToolStripSeparator19, Me.mnu_Nao_Fiscal_Cancela_Nao_Fiscal})
        Me.mnu_Nao_Fiscal.Name = "mnu_Nao_Fiscal"
        Me.mnu_Nao_Fiscal.Size = New System.Drawing.Size(73, 20)
        Me.mnu_Nao_Fiscal.Text = "&Não Fiscal"
        '
        'mnu_Nao_Fiscal_Nao_Fiscal_Completo
        '
        Me.mnu_Nao_Fiscal_Nao_Fiscal_Completo.Name = "mnu_Nao_Fiscal_Nao_Fiscal_Completo"
        Me.mnu_Nao_Fiscal_Nao_Fiscal_Completo.Size = New System.Drawing.Size(228, 22)
        Me.mnu_Nao_Fiscal_Nao_Fiscal_Completo.Text = "Não Fiscal Completo"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(225, 6)
        '
        'mnu_Nao_Fiscal_Sangria
        '
        Me.mnu_Nao_Fiscal_Sangria.Name = "mnu_Nao_Fiscal_Sangria"
        Me.mnu_Nao_Fiscal_Sangria.Size = New System.Drawing.Size(228, 22)
        Me.mnu_Nao_Fiscal_Sangria.Text = "Sangria"
        '
        'mnu_Nao_Fiscal_Suprimento
        '
        Me.mnu_Nao_Fiscal_Suprimento.Name = "mnu_Nao_Fiscal_Suprimento"
        Me.mnu_Nao_Fiscal_Suprimento.Size = New System.Drawing.Size(228, 22)
        Me.mnu_Nao_Fiscal_Suprimento.Text = "Suprimento"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(225, 6)
        '
        'mnu_Nao_Fiscal_Abre_Nao_Fiscal
        '
        Me.mnu_Nao_Fiscal_Abre_Nao_Fiscal.Name = "mnu_Nao_Fiscal_Abre_Nao_Fiscal"
        Me.mnu_Nao_Fiscal_Abre_Nao_Fiscal.Size = New System.Drawing.Size(228, 22)
        Me.mnu_Nao_Fiscal_Abre_Nao_Fiscal.Text = "Abre Não Fiscal"
        '
        'mnu_Nao_Fiscal_Registra_Item_Nao_Fiscal
        '
        Me.mnu_Nao_Fiscal_Registra_Item_Nao_Fiscal.Name = "mnu_Nao_Fiscal_Registra_Item_Nao_Fiscal"
        Me.mnu_Nao_Fiscal_Registra_Item_Nao_Fiscal.Size = New System.Drawing.Size(228, 22)
        Me.mnu_Nao_Fiscal_Registra_Item_Nao_Fiscal.Text = "Registra Item Não Fiscal"
        '
        'mnu_Nao_Fiscal_SubTotaliza_Nao_Fiscal
        '
        Me.mnu_Nao_Fiscal_SubTotaliza_Nao_Fiscal.Name = "mnu_Nao_Fiscal_SubTotaliza_Nao_Fiscal"
        Me.mnu_Nao_Fiscal_SubTotaliza_Nao_Fiscal.Size = New System.Drawing.Size(228, 22)
        Me.mnu_Nao_Fiscal_SubTotaliza_Nao_Fiscal.Text = "SubTotaliza Não Fiscal"
        '
        'mnu_Nao_Fiscal_Efetua_Pagto_Nao_Fiscal
        '
        Me.mnu_Nao_Fiscal_Efetua_Pagto_Nao_Fiscal.Name = "mnu_Nao_Fiscal_Efetua_Pagto_Nao_Fiscal"
        Me.mnu_Nao_Fiscal_Efetua_Pagto_Nao_Fiscal.Size = New System.Drawing.Size(228, 22)
        Me.mnu_Nao_Fiscal_Efetua_Pagto_Nao_Fiscal.Text = "Efetua Pagamento Não Fiscal"
        '
        'mnu_Nao_Fiscal_Fecha_Nao_Fiscal
        '
        Me.mnu_Nao_Fiscal_Fecha_Nao_Fiscal.Name = "mnu_Nao_Fiscal_Fecha_Nao_Fiscal"
        Me.mnu_Nao_Fiscal_Fecha_Nao_Fiscal.Size = New System.Drawing.Size(228, 22)
        Me.mnu_Nao_Fiscal_Fecha_Nao_Fiscal.Text = "Fecha Não Fiscal"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(225, 6)
        '
        'mnu_Nao_Fiscal_Cancela_Nao_Fiscal
        '
        Me.mnu_Nao_Fiscal_Cancela_Nao_Fiscal.Name = "mnu_Nao_Fiscal_Cancela_Nao_Fiscal"
        Me.mnu_Nao_Fiscal_Cancela_Nao_Fiscal.Size = New System.Drawing.Size(228, 22)
        Me.mnu_Nao_Fiscal_Cancela_Nao_Fiscal.Text = "Cancela Não Fiscal"
        '
        'mnu_Dispositivos
        '
        Me.mnu_Dispositivos.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Dispositivos_Gaveta, Me.mnu_Dispositivos_Cheques})
        Me.mnu_Dispositivos.Name = "mnu_Dispositivos"
        Me.mnu_Dispositivos.Size = New System.Drawing.Size(82, 20)
        Me.mnu_Dispositivos.Text = "&Dispositivos"
        '
        'mnu_Dispositivos_Gaveta
        '
        Me.mnu_Dispositivos_Gaveta.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AbreGavetaToolStripMenuItem, Me.GavetaAbertaToolStripMenuItem})
        Me.mnu_Dispositivos_Gaveta.Name = "mnu_Dispositivos_Gaveta"
        Me.mnu_Dispositivos_Gaveta.Size = New System.Drawing.Size(152, 22)
        Me.mnu_Dispositivos_Gaveta.Text = "Gaveta"
        '
        'AbreGavetaToolStripMenuItem
        '
        Me.AbreGavetaToolStripMenuItem.Name = "AbreGavetaToolStripMenuItem"
        Me.AbreGavetaToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.AbreGavetaToolStripMenuItem.Text = "Abre Gaveta"
        '
        'GavetaAbertaToolStripMenuItem
        '
        Me.GavetaAbertaToolStripMenuItem.Name = "GavetaAbertaToolStripMenuItem"
        Me.GavetaAbertaToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.GavetaAbertaToolStripMenuItem.Text = "Gaveta Aberta?"
        '
        'mnu_Dispositivos_Cheques
        '
        Me.mnu_Dispositivos_Cheques.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChequeProntoToolStripMenuItem, Me.ImprimeChequeToolStripMenuItem, Me.CancelaImpressãoCehqueToolStripMenuItem})
        Me.mnu_Dispositivos_Cheques.Name = "mnu_Dispositivos_Cheques"
        Me.mnu_Dispositivos_Cheques.Size = New System.Drawing.Size(152, 22)
        Me.mnu_Dispositivos_Cheques.Text = "Cheque"
        '
        'ChequeProntoToolStripMenuItem
        '
        Me.ChequeProntoToolStripMenuItem.Name = "ChequeProntoToolStripMenuItem"
        Me.ChequeProntoToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.ChequeProntoToolStripMenuItem.Text = "Cheque Pronto?"
        '
        'ImprimeChequeToolStripMenuItem
        '
        Me.ImprimeChequeToolStripMenuItem.Name = "ImprimeChequeToolStripMenuItem"
        Me.ImprimeChequeToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.ImprimeChequeToolStripMenuItem.Text = "Imprime Cheque"
        '
        'CancelaImpressãoCehqueToolStripMenuItem
        '
        Me.CancelaImpressãoCehqueToolStripMenuItem.Name = "CancelaImpressãoCehqueToolStripMenuItem"
        Me.CancelaImpressãoCehqueToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.CancelaImpressãoCehqueToolStripMenuItem.Text = "Cancela Impressão Cheque"
        '
        'mnu_Utilitarios
        '
        Me.mnu_Utilitarios.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Utilitarios_Programa_Aliquota, Me.mnu_Utilitarios_Programa_Forma_Pagto, Me.mnu_Utilitarios_Programa_Comprovante_Nao_Fiscal, Me.mnu_Utilitarios_Programa_UN_Medida, Me.mnu_Utilitarios_Programa_Relatorio_Gerencial, Me.ToolStripSeparator20, Me.mnu_Utilitarios_Indica_Operador, Me.mnu_Utilitarios_Indica_PAF, Me.ToolStripSeparator21, Me.mnu_Utilitarios_Muda_Horario_Verao, Me.mnu_Utilitarios_Muda_Arredondamento, Me.mnu_Utilitarios_Impacto_Agulhas, Me.ToolStripSeparator22, Me.mnu_Utilitarios_Corrige_Estado_Erro, Me.ToolStripSeparator23, Me.mnu_Utilitarios_Envia_Comando})
        Me.mnu_Utilitarios.Name = "mnu_Utilitarios"
        Me.mnu_Utilitarios.Size = New System.Drawing.Size(69, 20)
        Me.mnu_Utilitarios.Text = "&Utilitários"
        '
        'mnu_Utilitarios_Programa_Aliquota
        '
        Me.mnu_Utilitarios_Programa_Aliquota.Name = "mnu_Utilitarios_Programa_Aliquota"
        Me.mnu_Utilitarios_Programa_Aliquota.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Programa_Aliquota.Text = "Programa Alíquota"
        '
        'mnu_Utilitarios_Programa_Forma_Pagto
        '
        Me.mnu_Utilitarios_Programa_Forma_Pagto.Name = "mnu_Utilitarios_Programa_Forma_Pagto"
        Me.mnu_Utilitarios_Programa_Forma_Pagto.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Programa_Forma_Pagto.Text = "Programa Forma de Pagamento"
        '
        'mnu_Utilitarios_Programa_Comprovante_Nao_Fiscal
        '
        Me.mnu_Utilitarios_Programa_Comprovante_Nao_Fiscal.Name = "mnu_Utilitarios_Programa_Comprovante_Nao_Fiscal"
        Me.mnu_Utilitarios_Programa_Comprovante_Nao_Fiscal.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Programa_Comprovante_Nao_Fiscal.Text = "Programa Comprovante Não Fiscal"
        '
        'mnu_Utilitarios_Programa_UN_Medida
        '
        Me.mnu_Utilitarios_Programa_UN_Medida.Name = "mnu_Utilitarios_Programa_UN_Medida"
        Me.mnu_Utilitarios_Programa_UN_Medida.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Programa_UN_Medida.Text = "Programa Unidade de Medida"
        '
        'mnu_Utilitarios_Programa_Relatorio_Gerencial
        '
        Me.mnu_Utilitarios_Programa_Relatorio_Gerencial.Name = "mnu_Utilitarios_Programa_Relatorio_Gerencial"
        Me.mnu_Utilitarios_Programa_Relatorio_Gerencial.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Programa_Relatorio_Gerencial.Text = "Programa Relatório Gerencial"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(256, 6)
        '
        'mnu_Utilitarios_Indica_Operador
        '
        Me.mnu_Utilitarios_Indica_Operador.Name = "mnu_Utilitarios_Indica_Operador"
        Me.mnu_Utilitarios_Indica_Operador.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Indica_Operador.Text = "Indica Operador"
        '
        'mnu_Utilitarios_Indica_PAF
        '
        Me.mnu_Utilitarios_Indica_PAF.Name = "mnu_Utilitarios_Indica_PAF"
        Me.mnu_Utilitarios_Indica_PAF.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Indica_PAF.Text = "Indica PAF"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(256, 6)
        '
        'mnu_Utilitarios_Muda_Horario_Verao
        '
        Me.mnu_Utilitarios_Muda_Horario_Verao.Name = "mnu_Utilitarios_Muda_Horario_Verao"
        Me.mnu_Utilitarios_Muda_Horario_Verao.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Muda_Horario_Verao.Text = "Muda Horário Verão"
        '
        'mnu_Utilitarios_Muda_Arredondamento
        '
        Me.mnu_Utilitarios_Muda_Arredondamento.Name = "mnu_Utilitarios_Muda_Arredondamento"
        Me.mnu_Utilitarios_Muda_Arredondamento.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Muda_Arredondamento.Text = "Muda Arredondamento"
        '
        'mnu_Utilitarios_Impacto_Agulhas
        '
        Me.mnu_Utilitarios_Impacto_Agulhas.Name = "mnu_Utilitarios_Impacto_Agulhas"
        Me.mnu_Utilitarios_Impacto_Agulhas.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Impacto_Agulhas.Text = "Impacto Agulhas"
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(256, 6)
        '
        'mnu_Utilitarios_Corrige_Estado_Erro
        '
        Me.mnu_Utilitarios_Corrige_Estado_Erro.Name = "mnu_Utilitarios_Corrige_Estado_Erro"
        Me.mnu_Utilitarios_Corrige_Estado_Erro.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Corrige_Estado_Erro.Text = "Corrige Estado Erro"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(256, 6)
        '
        'mnu_Utilitarios_Envia_Comando
        '
        Me.mnu_Utilitarios_Envia_Comando.Name = "mnu_Utilitarios_Envia_Comando"
        Me.mnu_Utilitarios_Envia_Comando.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Utilitarios_Envia_Comando.Text = "Envia Comando"
        '
        'mnu_Ajuda
        '
        Me.mnu_Ajuda.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Ajuda_SuporteOnLine, Me.mnu_Ajuda_Suporte, Me.mnu_Ajuda_Ajuda, Me.mnu_Ajuda_Novidades})
        Me.mnu_Ajuda.Name = "mnu_Ajuda"
        Me.mnu_Ajuda.Size = New System.Drawing.Size(50, 20)
        Me.mnu_Ajuda.Text = "&Ajuda"
        '
        'mnu_Ajuda_SuporteOnLine
        '
        Me.mnu_Ajuda_SuporteOnLine.Name = "mnu_Ajuda_SuporteOnLine"
        Me.mnu_Ajuda_SuporteOnLine.Size = New System.Drawing.Size(195, 22)
        Me.mnu_Ajuda_SuporteOnLine.Text = "Suporte On-Line - GALVAREL"
        '
        'mnu_Ajuda_Suporte
        '
        Me.mnu_Ajuda_Suporte.Name = "mnu_Ajuda_Suporte"
        Me.mnu_Ajuda_Suporte.Size = New System.Drawing.Size(195, 22)
        Me.mnu_Ajuda_Suporte.Text = "Suporte Remoto"
        '
        'mnu_Ajuda_Ajuda
        '
        Me.mnu_Ajuda_Ajuda.Name = "mnu_Ajuda_Ajuda"
        Me.mnu_Ajuda_Ajuda.Size = New System.Drawing.Size(195, 22)
        Me.mnu_Ajuda_Ajuda.Text = "Ajuda do Sistema"
        '
        'mnu_Ajuda_Novidades
        '
        Me.mnu_Ajuda_Novidades.Name = "mnu_Ajuda_Novidades"
        Me.mnu_Ajuda_Novidades.Size = New System.Drawing.Size(195, 22)
        Me.mnu_Ajuda_Novidades.Text = "O Que Há de Novo?"
        '
        'tab_Principal
        '
        Me.tab_Principal.Controls.Add(Me.tab_ECF)
        Me.tab_Principal.Controls.Add(Me.tab_CMD_RESP)
        Me.tab_Principal.Controls.Add(Me.tab_Cupom)
        Me.tab_Principal.Controls.Add(Me.tab_RFD)
        Me.tab_Principal.Controls.Add(Me.tab_Tags_Impressao)
        Me.tab_Principal.Controls.Add(Me.tab_Dados_Reducao_Z)
        Me.tab_Principal.Controls.Add(Me.tab_Menu_Fiscal)
        Me.tab_Principal.Controls.Add(Me.tab_Arquivo_Auxiliar_GT)
        Me.tab_Principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Principal.Location = New System.Drawing.Point(0, 24)
        Me.tab_Principal.Name = "tab_Principal"
        Me.tab_Principal.SelectedIndex = 0
        Me.tab_Principal.Size = New System.Drawing.Size(579, 352)
        Me.tab_Principal.TabIndex = 11
        '
        'tab_ECF
        '
        Me.tab_ECF.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tab_ECF.Controls.Add(Me.TextBox2)
        Me.tab_ECF.Controls.Add(Me.Label9)
        Me.tab_ECF.Controls.Add(Me.btn_Mensagem_ICMS_TRR)
        Me.tab_ECF.Controls.Add(Me.TextBox1)
        Me.tab_ECF.Controls.Add(Me.Label8)
        Me.tab_ECF.Controls.Add(Me.txt_OBS)
        Me.tab_ECF.Controls.Add(Me.GroupBox1)
        Me.tab_ECF.Controls.Add(Me.CheckBox7)
        Me.tab_ECF.Controls.Add(Me.CheckBox6)
        Me.tab_ECF.Controls.Add(Me.CheckBox5)
        Me.tab_ECF.Controls.Add(Me.CheckBox4)
        Me.tab_ECF.Controls.Add(Me.CheckBox3)
        Me.tab_ECF.Controls.Add(Me.CheckBox2)
        Me.tab_ECF.Controls.Add(Me.CheckBox1)
        Me.tab_ECF.Controls.Add(Me.Button1)
        Me.tab_ECF.Controls.Add(Me.NumericUpDown3)
        Me.tab_ECF.Controls.Add(Me.NumericUpDown2)
        Me.tab_ECF.Controls.Add(Me.NumericUpDown1)
        Me.tab_ECF.Controls.Add(Me.ComboBox2)
        Me.tab_ECF.Controls.Add(Me.ComboBox1)
        Me.tab_ECF.Controls.Add(Me.Label5)
        Me.tab_ECF.Controls.Add(Me.Label4)
        Me.tab_ECF.Controls.Add(Me.Label3)
        Me.tab_ECF.Controls.Add(Me.Label2)
        Me.tab_ECF.Controls.Add(Me.Label1)
        Me.tab_ECF.Location = New System.Drawing.Point(4, 22)
        Me.tab_ECF.Name = "tab_ECF"
        Me.tab_ECF.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_ECF.Size = New System.Drawing.Size(571, 326)
        Me.tab_ECF.TabIndex = 0
        Me.tab_ECF.Text = "ECF"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(403, 181)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(160, 20)
        Me.TextBox2.TabIndex = 71
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(349, 188)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(54, 13)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "Operador:"
        '
        'btn_Mensagem_ICMS_TRR
        '
        Me.btn_Mensagem_ICMS_TRR.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Mensagem_ICMS_TRR.Location = New System.Drawing.Point(318, 180)
        Me.btn_Mensagem_ICMS_TRR.Name = "btn_Mensagem_ICMS_TRR"
        Me.btn_Mensagem_ICMS_TRR.Size = New System.Drawing.Size(25, 21)
        Me.btn_Mensagem_ICMS_TRR.TabIndex = 69
        Me.btn_Mensagem_ICMS_TRR.TabStop = False
        Me.btn_Mensagem_ICMS_TRR.Tag = "tag_obs"
        Me.btn_Mensagem_ICMS_TRR.Text = "..."
        Me.btn_Mensagem_ICMS_TRR.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Mensagem_ICMS_TRR.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(65, 180)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(253, 20)
        Me.TextBox1.TabIndex = 68
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 187)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 13)
        Me.Label8.TabIndex = 67
        Me.Label8.Text = "Arq. Log:"
        '
        'txt_OBS
        '
        Me.txt_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS.Location = New System.Drawing.Point(12, 131)
        Me.txt_OBS.MaxLength = 1500
        Me.txt_OBS.Multiline = True
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_OBS.Size = New System.Drawing.Size(551, 46)
        Me.txt_OBS.TabIndex = 66
        Me.txt_OBS.Tag = "tag_obs"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.NumericUpDown5)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown4)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(444, 74)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(119, 63)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Decimais"
        '
        'NumericUpDown5
        '
        Me.NumericUpDown5.Location = New System.Drawing.Point(62, 31)
        Me.NumericUpDown5.Name = "NumericUpDown5"
        Me.NumericUpDown5.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown5.TabIndex = 14
        Me.NumericUpDown5.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(62, 14)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Preço"
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.Location = New System.Drawing.Point(9, 31)
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown4.TabIndex = 12
        Me.NumericUpDown4.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Qtd"
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Checked = True
        Me.CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox7.Location = New System.Drawing.Point(227, 131)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(112, 17)
        Me.CheckBox7.TabIndex = 20
        Me.CheckBox7.Text = "Descrição Grande"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(227, 108)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(153, 17)
        Me.CheckBox6.TabIndex = 19
        Me.CheckBox6.Text = "Arredondamento Item MFD"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(227, 85)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(131, 17)
        Me.CheckBox5.TabIndex = 18
        Me.CheckBox5.Text = "Gaveta Sinal Invertido"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(227, 62)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(180, 17)
        Me.CheckBox4.TabIndex = 17
        Me.CheckBox4.Text = "Arredondamento por Quantidade"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Location = New System.Drawing.Point(12, 108)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(127, 17)
        Me.CheckBox3.TabIndex = 16
        Me.CheckBox3.Text = "Exibe Msg Aguarde..."
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Location = New System.Drawing.Point(12, 85)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(144, 17)
        Me.CheckBox2.TabIndex = 15
        Me.CheckBox2.Text = "Bloqueia Mouse Teclado"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(12, 62)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(115, 17)
        Me.CheckBox1.TabIndex = 14
        Me.CheckBox1.Text = "Tentar Novamente"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(425, 21)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 13
        Me.Button1.Text = "Serial"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'NumericUpDown3
        '
        Me.NumericUpDown3.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown3.Location = New System.Drawing.Point(506, 24)
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Size = New System.Drawing.Size(57, 20)
        Me.NumericUpDown3.TabIndex = 12
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown2.Location = New System.Drawing.Point(375, 24)
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown2.TabIndex = 11
        Me.NumericUpDown2.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(324, 24)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown1.TabIndex = 10
        Me.NumericUpDown1.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"Procurar", "COM1", "COM2", "COM3", "COM4", "COM5", "COM6", "LPT1", "LPT2", "LPT3"})
        Me.ComboBox2.Location = New System.Drawing.Point(227, 23)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(91, 21)
        Me.ComboBox2.TabIndex = 6
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Procurar", "ecfPririro", "ecfDaruma", "ecfElgin", "ecfEpson", "ecfFiscNET", "ecfUrano", "ecfSweda"})
        Me.ComboBox1.Location = New System.Drawing.Point(7, 23)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(214, 21)
        Me.ComboBox1.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(503, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "BandWidth"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(371, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Intervalo"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(321, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "TimeOut"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(224, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Porta"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Modelo"
        '
        'tab_CMD_RESP
        '
        Me.tab_CMD_RESP.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tab_CMD_RESP.Location = New System.Drawing.Point(4, 22)
        Me.tab_CMD_RESP.Name = "tab_CMD_RESP"
        Me.tab_CMD_RESP.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_CMD_RESP.Size = New System.Drawing.Size(571, 326)
        Me.tab_CMD_RESP.TabIndex = 1
        Me.tab_CMD_RESP.Text = "CMD/Resp"
        '
        'tab_Cupom
        '
        Me.tab_Cupom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tab_Cupom.Location = New System.Drawing.Point(4, 22)
        Me.tab_Cupom.Name = "tab_Cupom"
        Me.tab_Cupom.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Cupom.Size = New System.Drawing.Size(571, 326)
        Me.tab_Cupom.TabIndex = 2
        Me.tab_Cupom.Text = "Cupom"
        '
        'tab_RFD
        '
        Me.tab_RFD.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tab_RFD.Location = New System.Drawing.Point(4, 22)
        Me.tab_RFD.Name = "tab_RFD"
        Me.tab_RFD.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_RFD.Size = New System.Drawing.Size(571, 326)
        Me.tab_RFD.TabIndex = 3
        Me.tab_RFD.Text = "RFD"
        '
        'tab_Tags_Impressao
        '
        Me.tab_Tags_Impressao.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tab_Tags_Impressao.Location = New System.Drawing.Point(4, 22)
        Me.tab_Tags_Impressao.Name = "tab_Tags_Impressao"
        Me.tab_Tags_Impressao.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Tags_Impressao.Size = New System.Drawing.Size(571, 326)
        Me.tab_Tags_Impressao.TabIndex = 4
        Me.tab_Tags_Impressao.Text = "Tags de Impressão"
        '
        'tab_Dados_Reducao_Z
        '
        Me.tab_Dados_Reducao_Z.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tab_Dados_Reducao_Z.Location = New System.Drawing.Point(4, 22)
        Me.tab_Dados_Reducao_Z.Name = "tab_Dados_Reducao_Z"
        Me.tab_Dados_Reducao_Z.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Dados_Reducao_Z.Size = New System.Drawing.Size(571, 326)
        Me.tab_Dados_Reducao_Z.TabIndex = 5
        Me.tab_Dados_Reducao_Z.Text = "Dados Redução Z"
        '
        'tab_Menu_Fiscal
        '
        Me.tab_Menu_Fiscal.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tab_Menu_Fiscal.Location = New System.Drawing.Point(4, 22)
        Me.tab_Menu_Fiscal.Name = "tab_Menu_Fiscal"
        Me.tab_Menu_Fiscal.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Menu_Fiscal.Size = New System.Drawing.Size(571, 326)
        Me.tab_Menu_Fiscal.TabIndex = 6
        Me.tab_Menu_Fiscal.Text = "Menu Fiscal"
        '
        'tab_Arquivo_Auxiliar_GT
        '
        Me.tab_Arquivo_Auxiliar_GT.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tab_Arquivo_Auxiliar_GT.Location = New System.Drawing.Point(4, 22)
        Me.tab_Arquivo_Auxiliar_GT.Name = "tab_Arquivo_Auxiliar_GT"
        Me.tab_Arquivo_Auxiliar_GT.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Arquivo_Auxiliar_GT.Size = New System.Drawing.Size(571, 326)
        Me.tab_Arquivo_Auxiliar_GT.TabIndex = 7
        Me.tab_Arquivo_Auxiliar_GT.Text = "Arq. Aux. Cript."
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 354)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(579, 22)
        Me.StatusStrip1.TabIndex = 42
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'st_Status
        '
        Me.st_Status.AutoSize = False
        Me.st_Status.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Status.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
        Me.st_Status.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.st_Status.Name = "st_Status"
        Me.st_Status.Size = New System.Drawing.Size(564, 17)
        Me.st_Status.Spring = True
        Me.st_Status.Text = "Status"
        Me.st_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumeroCupomToolStripMenuItem
        '
        Me.NumeroCupomToolStripMenuItem.Name = "NumeroCupomToolStripMenuItem"
        Me.NumeroCupomToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.NumeroCupomToolStripMenuItem.Text = "Numero Cupom"
        '
        'SubTotalToolStripMenuItem
        '
        Me.SubTotalToolStripMenuItem.Name = "SubTotalToolStripMenuItem"
        Me.SubTotalToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.SubTotalToolStripMenuItem.Text = "Sub Total"
        '
        'TotalPagoToolStripMenuItem
        '
        Me.TotalPagoToolStripMenuItem.Name = "TotalPagoToolStripMenuItem"
        Me.TotalPagoToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.TotalPagoToolStripMenuItem.Text = "Total Pago"
        '
        'NumeroUltimoItemToolStripMenuItem
        '
        Me.NumeroUltimoItemToolStripMenuItem.Name = "NumeroUltimoItemToolStripMenuItem"
        Me.NumeroUltimoItemToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.NumeroUltimoItemToolStripMenuItem.Text = "Numero Ultimo Item"
        '
        'CupomVinculadoCompletoToolStripMenuItem
        '
        Me.CupomVinculadoCompletoToolStripMenuItem.Name = "CupomVinculadoCompletoToolStripMenuItem"
        Me.CupomVinculadoCompletoToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.CupomVinculadoCompletoToolStripMenuItem.Text = "Cupom Vinculado Completo"
        '
        'AbreCupomVinculadoToolStripMenuItem
        '
        Me.AbreCupomVinculadoToolStripMenuItem.Name = "AbreCupomVinculadoToolStripMenuItem"
        Me.AbreCupomVinculadoToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.AbreCupomVinculadoToolStripMenuItem.Text = "Abre Cupom Vinculado"
        '
        'ImprimeLinhaCupomVinculadoToolStripMenuItem
        '
        Me.ImprimeLinhaCupomVinculadoToolStripMenuItem.Name = "ImprimeLinhaCupomVinculadoToolStripMenuItem"
        Me.ImprimeLinhaCupomVinculadoToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.ImprimeLinhaCupomVinculadoToolStripMenuItem.Text = "Imprime Linha Cupom Vinculado"
        '
        'TesteDeVinculadoToolStripMenuItem
        '
        Me.TesteDeVinculadoToolStripMenuItem.Name = "TesteDeVinculadoToolStripMenuItem"
        Me.TesteDeVinculadoToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.TesteDeVinculadoToolStripMenuItem.Text = "Teste de Vinculado"
        '
        'EstornaCCDToolStripMenuItem
        '
        Me.EstornaCCDToolStripMenuItem.Name = "EstornaCCDToolStripMenuItem"
        Me.EstornaCCDToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.EstornaCCDToolStripMenuItem.Text = "Estorna CCD"
        '
        'RelatorioGerencialCompletoToolStripMenuItem
        '
        Me.RelatorioGerencialCompletoToolStripMenuItem.Name = "RelatorioGerencialCompletoToolStripMenuItem"
        Me.RelatorioGerencialCompletoToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.RelatorioGerencialCompletoToolStripMenuItem.Text = "Relatorio Gerencial Completo"
        '
        'AbreRelatorioGerencialToolStripMenuItem
        '
        Me.AbreRelatorioGerencialToolStripMenuItem.Name = "AbreRelatorioGerencialToolStripMenuItem"
        Me.AbreRelatorioGerencialToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.AbreRelatorioGerencialToolStripMenuItem.Text = "Abre Relatorio Gerencial"
        '
        'ImprimeLinhaRelatorioToolStripMenuItem
        '
        Me.ImprimeLinhaRelatorioToolStripMenuItem.Name = "ImprimeLinhaRelatorioToolStripMenuItem"
        Me.ImprimeLinhaRelatorioToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ImprimeLinhaRelatorioToolStripMenuItem.Text = "Imprime Linha Relatorio"
        '
        'CapturaPorNúmeroReduçãoZToolStripMenuItem
        '
        Me.CapturaPorNúmeroReduçãoZToolStripMenuItem.Name = "CapturaPorNúmeroReduçãoZToolStripMenuItem"
        Me.CapturaPorNúmeroReduçãoZToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.CapturaPorNúmeroReduçãoZToolStripMenuItem.Text = "Captura por Número Redução Z"
        '
        'CapturaPorPeríodoToolStripMenuItem
        '
        Me.CapturaPorPeríodoToolStripMenuItem.Name = "CapturaPorPeríodoToolStripMenuItem"
        Me.CapturaPorPeríodoToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.CapturaPorPeríodoToolStripMenuItem.Text = "Captura por Período"
        '
        'ImprimePorNúmeroReduçãoZToolStripMenuItem
        '
        Me.ImprimePorNúmeroReduçãoZToolStripMenuItem.Name = "ImprimePorNúmeroReduçãoZToolStripMenuItem"
        Me.ImprimePorNúmeroReduçãoZToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.ImprimePorNúmeroReduçãoZToolStripMenuItem.Text = "Imprime por Número Redução Z"
        '
        'ImprimePorPeríodoToolStripMenuItem
        '
        Me.ImprimePorPeríodoToolStripMenuItem.Name = "ImprimePorPeríodoToolStripMenuItem"
        Me.ImprimePorPeríodoToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.ImprimePorPeríodoToolStripMenuItem.Text = "Imprime por Período"
        '
        'PorCOOToolStripMenuItem
        '
        Me.PorCOOToolStripMenuItem.Name = "PorCOOToolStripMenuItem"
        Me.PorCOOToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.PorCOOToolStripMenuItem.Text = "Por COO"
        '
        'PorPeríodoToolStripMenuItem
        '
        Me.PorPeríodoToolStripMenuItem.Name = "PorPeríodoToolStripMenuItem"
        Me.PorPeríodoToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.PorPeríodoToolStripMenuItem.Text = "Por Período"
        '
        'PorCOOToolStripMenuItem1
        '
        Me.PorCOOToolStripMenuItem1.Name = "PorCOOToolStripMenuItem1"
        Me.PorCOOToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.PorCOOToolStripMenuItem1.Text = "Por COO"
        '
        'PorPeríodoToolStripMenuItem1
        '
        Me.PorPeríodoToolStripMenuItem1.Name = "PorPeríodoToolStripMenuItem1"
        Me.PorPeríodoToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.PorPeríodoToolStripMenuItem1.Text = "Por Período"
        '
        'PorCOOToolStripMenuItem2
        '
        Me.PorCOOToolStripMenuItem2.Name = "PorCOOToolStripMenuItem2"
        Me.PorCOOToolStripMenuItem2.Size = New System.Drawing.Size(152, 22)
        Me.PorCOOToolStripMenuItem2.Text = "Por COO"
        '
        'PorPeríodoToolStripMenuItem2
        '
        Me.PorPeríodoToolStripMenuItem2.Name = "PorPeríodoToolStripMenuItem2"
        Me.PorPeríodoToolStripMenuItem2.Size = New System.Drawing.Size(152, 22)
        Me.PorPeríodoToolStripMenuItem2.Text = "Por Período"
        '
        'EstadoToolStripMenuItem
        '
        Me.EstadoToolStripMenuItem.Name = "EstadoToolStripMenuItem"
        Me.EstadoToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.EstadoToolStripMenuItem.Text = "Estado"
        '
        'DataHoraToolStripMenuItem
        '
        Me.DataHoraToolStripMenuItem.Name = "DataHoraToolStripMenuItem"
        Me.DataHoraToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.DataHoraToolStripMenuItem.Text = "Data Hora"
        '
        'ModeloStrToolStripMenuItem
        '
        Me.ModeloStrToolStripMenuItem.Name = "ModeloStrToolStripMenuItem"
        Me.ModeloStrToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ModeloStrToolStripMenuItem.Text = "Modelo Str"
        '
        'SubModeloECFToolStripMenuItem
        '
        Me.SubModeloECFToolStripMenuItem.Name = "SubModeloECFToolStripMenuItem"
        Me.SubModeloECFToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.SubModeloECFToolStripMenuItem.Text = "SubModelo ECF"
        '
        'NumeroECFToolStripMenuItem
        '
        Me.NumeroECFToolStripMenuItem.Name = "NumeroECFToolStripMenuItem"
        Me.NumeroECFToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.NumeroECFToolStripMenuItem.Text = "Numero ECF"
        '
        'NumeroLojaToolStripMenuItem
        '
        Me.NumeroLojaToolStripMenuItem.Name = "NumeroLojaToolStripMenuItem"
        Me.NumeroLojaToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.NumeroLojaToolStripMenuItem.Text = "Numero Loja"
        '
        'NumeroSerieToolStripMenuItem
        '
        Me.NumeroSerieToolStripMenuItem.Name = "NumeroSerieToolStripMenuItem"
        Me.NumeroSerieToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.NumeroSerieToolStripMenuItem.Text = "Numero Serie"
        '
        'NumeroSerieMFDToolStripMenuItem
        '
        Me.NumeroSerieMFDToolStripMenuItem.Name = "NumeroSerieMFDToolStripMenuItem"
        Me.NumeroSerieMFDToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.NumeroSerieMFDToolStripMenuItem.Text = "Numero Serie MFD"
        '
        'NumeroVersãoToolStripMenuItem
        '
        Me.NumeroVersãoToolStripMenuItem.Name = "NumeroVersãoToolStripMenuItem"
        Me.NumeroVersãoToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.NumeroVersãoToolStripMenuItem.Text = "Numero Versão"
        '
        'CNPJToolStripMenuItem
        '
        Me.CNPJToolStripMenuItem.Name = "CNPJToolStripMenuItem"
        Me.CNPJToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.CNPJToolStripMenuItem.Text = "CNPJ"
        '
        'IEToolStripMenuItem
        '
        Me.IEToolStripMenuItem.Name = "IEToolStripMenuItem"
        Me.IEToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.IEToolStripMenuItem.Text = "IE"
        '
        'IMToolStripMenuItem
        '
        Me.IMToolStripMenuItem.Name = "IMToolStripMenuItem"
        Me.IMToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.IMToolStripMenuItem.Text = "IM"
        '
        'PAFToolStripMenuItem
        '
        Me.PAFToolStripMenuItem.Name = "PAFToolStripMenuItem"
        Me.PAFToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.PAFToolStripMenuItem.Text = "PAF"
        '
        'UsuarioAtualToolStripMenuItem
        '
        Me.UsuarioAtualToolStripMenuItem.Name = "UsuarioAtualToolStripMenuItem"
        Me.UsuarioAtualToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.UsuarioAtualToolStripMenuItem.Text = "Usuario Atual"
        '
        'ClicheToolStripMenuItem
        '
        Me.ClicheToolStripMenuItem.Name = "ClicheToolStripMenuItem"
        Me.ClicheToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ClicheToolStripMenuItem.Text = "Cliche"
        '
        'DataHoraSwBásicoToolStripMenuItem
        '
        Me.DataHoraSwBásicoToolStripMenuItem.Name = "DataHoraSwBásicoToolStripMenuItem"
        Me.DataHoraSwBásicoToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.DataHoraSwBásicoToolStripMenuItem.Text = "Data Hora Sw. Básico"
        '
        'DecimaisToolStripMenuItem
        '
        Me.DecimaisToolStripMenuItem.Name = "DecimaisToolStripMenuItem"
        Me.DecimaisToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.DecimaisToolStripMenuItem.Text = "Decimais"
        '
        'TipoUltimoDocumentoToolStripMenuItem
        '
        Me.TipoUltimoDocumentoToolStripMenuItem.Name = "TipoUltimoDocumentoToolStripMenuItem"
        Me.TipoUltimoDocumentoToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.TipoUltimoDocumentoToolStripMenuItem.Text = "Tipo Ultimo Documento"
        '
        'PoucoPapelToolStripMenuItem
        '
        Me.PoucoPapelToolStripMenuItem.Name = "PoucoPapelToolStripMenuItem"
        Me.PoucoPapelToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.PoucoPapelToolStripMenuItem.Text = "Pouco Papel?"
        '
        'HorarioDeVerãoToolStripMenuItem
        '
        Me.HorarioDeVerãoToolStripMenuItem.Name = "HorarioDeVerãoToolStripMenuItem"
        Me.HorarioDeVerãoToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.HorarioDeVerãoToolStripMenuItem.Text = "Horario de Verão?"
        '
        'ArredondaToolStripMenuItem
        '
        Me.ArredondaToolStripMenuItem.Name = "ArredondaToolStripMenuItem"
        Me.ArredondaToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.ArredondaToolStripMenuItem.Text = "Arredonda?"
        '
        'ÉMFDToolStripMenuItem
        '
        Me.ÉMFDToolStripMenuItem.Name = "ÉMFDToolStripMenuItem"
        Me.ÉMFDToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.ÉMFDToolStripMenuItem.Text = "É MFD?"
        '
        'ÉTérmicaToolStripMenuItem
        '
        Me.ÉTérmicaToolStripMenuItem.Name = "ÉTérmicaToolStripMenuItem"
        Me.ÉTérmicaToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.ÉTérmicaToolStripMenuItem.Text = "É Térmica?"
        '
        'IdentificaConsumidorRodapéToolStripMenuItem
        '
        Me.IdentificaConsumidorRodapéToolStripMenuItem.Name = "IdentificaConsumidorRodapéToolStripMenuItem"
        Me.IdentificaConsumidorRodapéToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.IdentificaConsumidorRodapéToolStripMenuItem.Text = "Identifica Consumidor Rodapé?"
        '
        'ParametroDescontoISSQNToolStripMenuItem
        '
        Me.ParametroDescontoISSQNToolStripMenuItem.Name = "ParametroDescontoISSQNToolStripMenuItem"
        Me.ParametroDescontoISSQNToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.ParametroDescontoISSQNToolStripMenuItem.Text = "Parametro Desconto ISSQN?"
        '
        'DataMovimentoToolStripMenuItem
        '
        Me.DataMovimentoToolStripMenuItem.Name = "DataMovimentoToolStripMenuItem"
        Me.DataMovimentoToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.DataMovimentoToolStripMenuItem.Text = "Data Movimento"
        '
        'DadosReduçãoZ60MToolStripMenuItem
        '
        Me.DadosReduçãoZ60MToolStripMenuItem.Name = "DadosReduçãoZ60MToolStripMenuItem"
        Me.DadosReduçãoZ60MToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.DadosReduçãoZ60MToolStripMenuItem.Text = "Dados Redução Z (60M)"
        '
        'DadosÚltimaReduçãoZToolStripMenuItem
        '
        Me.DadosÚltimaReduçãoZToolStripMenuItem.Name = "DadosÚltimaReduçãoZToolStripMenuItem"
        Me.DadosÚltimaReduçãoZToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.DadosÚltimaReduçãoZToolStripMenuItem.Text = "Dados Última Redução Z"
        '
        'NúmeroReduçõesZRestantesToolStripMenuItem
        '
        Me.NúmeroReduçõesZRestantesToolStripMenuItem.Name = "NúmeroReduçõesZRestantesToolStripMenuItem"
        Me.NúmeroReduçõesZRestantesToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NúmeroReduçõesZRestantesToolStripMenuItem.Text = "Número Reduções Z Restantes"
        '
        'NumeroCOOToolStripMenuItem
        '
        Me.NumeroCOOToolStripMenuItem.Name = "NumeroCOOToolStripMenuItem"
        Me.NumeroCOOToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroCOOToolStripMenuItem.Text = "Numero COO"
        '
        'NumeroCRZToolStripMenuItem
        '
        Me.NumeroCRZToolStripMenuItem.Name = "NumeroCRZToolStripMenuItem"
        Me.NumeroCRZToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroCRZToolStripMenuItem.Text = "Numero CRZ"
        '
        'NumeroCROToolStripMenuItem
        '
        Me.NumeroCROToolStripMenuItem.Name = "NumeroCROToolStripMenuItem"
        Me.NumeroCROToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroCROToolStripMenuItem.Text = "Numero CRO"
        '
        'NumeroCCFToolStripMenuItem
        '
        Me.NumeroCCFToolStripMenuItem.Name = "NumeroCCFToolStripMenuItem"
        Me.NumeroCCFToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroCCFToolStripMenuItem.Text = "Numero CCF"
        '
        'NumeroCOOInicialToolStripMenuItem
        '
        Me.NumeroCOOInicialToolStripMenuItem.Name = "NumeroCOOInicialToolStripMenuItem"
        Me.NumeroCOOInicialToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroCOOInicialToolStripMenuItem.Text = "Numero COO Inicial"
        '
        'NumeroGNFToolStripMenuItem
        '
        Me.NumeroGNFToolStripMenuItem.Name = "NumeroGNFToolStripMenuItem"
        Me.NumeroGNFToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroGNFToolStripMenuItem.Text = "Numero GNF"
        '
        'NumeroGNFCToolStripMenuItem
        '
        Me.NumeroGNFCToolStripMenuItem.Name = "NumeroGNFCToolStripMenuItem"
        Me.NumeroGNFCToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroGNFCToolStripMenuItem.Text = "Numero GNFC"
        '
        'NumeroGRGToolStripMenuItem
        '
        Me.NumeroGRGToolStripMenuItem.Name = "NumeroGRGToolStripMenuItem"
        Me.NumeroGRGToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroGRGToolStripMenuItem.Text = "Numero GRG"
        '
        'NumeroCDCToolStripMenuItem
        '
        Me.NumeroCDCToolStripMenuItem.Name = "NumeroCDCToolStripMenuItem"
        Me.NumeroCDCToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroCDCToolStripMenuItem.Text = "Numero CDC"
        '
        'NumeroCCDCToolStripMenuItem
        '
        Me.NumeroCCDCToolStripMenuItem.Name = "NumeroCCDCToolStripMenuItem"
        Me.NumeroCCDCToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroCCDCToolStripMenuItem.Text = "Numero CCDC"
        '
        'NumeroCFDToolStripMenuItem
        '
        Me.NumeroCFDToolStripMenuItem.Name = "NumeroCFDToolStripMenuItem"
        Me.NumeroCFDToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroCFDToolStripMenuItem.Text = "Numero CFD"
        '
        'NumeroNCNToolStripMenuItem
        '
        Me.NumeroNCNToolStripMenuItem.Name = "NumeroNCNToolStripMenuItem"
        Me.NumeroNCNToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.NumeroNCNToolStripMenuItem.Text = "Numero NCN"
        '
        'VendaBrutaToolStripMenuItem
        '
        Me.VendaBrutaToolStripMenuItem.Name = "VendaBrutaToolStripMenuItem"
        Me.VendaBrutaToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.VendaBrutaToolStripMenuItem.Text = "Venda Bruta"
        '
        'GrandeTotalToolStripMenuItem
        '
        Me.GrandeTotalToolStripMenuItem.Name = "GrandeTotalToolStripMenuItem"
        Me.GrandeTotalToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.GrandeTotalToolStripMenuItem.Text = "Grande Total"
        '
        'TotaisICMSToolStripMenuItem
        '
        Me.TotaisICMSToolStripMenuItem.Name = "TotaisICMSToolStripMenuItem"
        Me.TotaisICMSToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.TotaisICMSToolStripMenuItem.Text = "Totais ICMS"
        '
        'TotaisISSQNToolStripMenuItem
        '
        Me.TotaisISSQNToolStripMenuItem.Name = "TotaisISSQNToolStripMenuItem"
        Me.TotaisISSQNToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.TotaisISSQNToolStripMenuItem.Text = "Totais ISSQN"
        '
        'TotalNãoFiscalToolStripMenuItem
        '
        Me.TotalNãoFiscalToolStripMenuItem.Name = "TotalNãoFiscalToolStripMenuItem"
        Me.TotalNãoFiscalToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.TotalNãoFiscalToolStripMenuItem.Text = "Total Não Fiscal"
        '
        'CarregaAlíquotasICMSToolStripMenuItem
        '
        Me.CarregaAlíquotasICMSToolStripMenuItem.Name = "CarregaAlíquotasICMSToolStripMenuItem"
        Me.CarregaAlíquotasICMSToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.CarregaAlíquotasICMSToolStripMenuItem.Text = "Carrega Alíquotas (ICMS)"
        '
        'LerTotaisAlíquotasToolStripMenuItem
        '
        Me.LerTotaisAlíquotasToolStripMenuItem.Name = "LerTotaisAlíquotasToolStripMenuItem"
        Me.LerTotaisAlíquotasToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.LerTotaisAlíquotasToolStripMenuItem.Text = "Ler Totais Alíquotas"
        '
        'AcaharAlíquotaPorIndiceToolStripMenuItem
        '
        Me.AcaharAlíquotaPorIndiceToolStripMenuItem.Name = "AcaharAlíquotaPorIndiceToolStripMenuItem"
        Me.AcaharAlíquotaPorIndiceToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.AcaharAlíquotaPorIndiceToolStripMenuItem.Text = "Acahar Alíquota por Indice"
        '
        'AcharAlíquotaPorValorToolStripMenuItem
        '
        Me.AcharAlíquotaPorValorToolStripMenuItem.Name = "AcharAlíquotaPorValorToolStripMenuItem"
        Me.AcharAlíquotaPorValorToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.AcharAlíquotaPorValorToolStripMenuItem.Text = "Achar Alíquota por Valor"
        '
        'CarregaFormasPagamentoToolStripMenuItem
        '
        Me.CarregaFormasPagamentoToolStripMenuItem.Name = "CarregaFormasPagamentoToolStripMenuItem"
        Me.CarregaFormasPagamentoToolStripMenuItem.Size = New System.Drawing.Size(297, 22)
        Me.CarregaFormasPagamentoToolStripMenuItem.Text = "Carrega Formas Pagamento"
        '
        'LerTotaisFormaDePagamentoToolStripMenuItem
        '
        Me.LerTotaisFormaDePagamentoToolStripMenuItem.Name = "LerTotaisFormaDePagamentoToolStripMenuItem"
        Me.LerTotaisFormaDePagamentoToolStripMenuItem.Size = New System.Drawing.Size(297, 22)
        Me.LerTotaisFormaDePagamentoToolStripMenuItem.Text = "Ler Totais Forma de Pagamento"
        '
        'AcharFormaDePagamentoPorIndiceToolStripMenuItem
        '
        Me.AcharFormaDePagamentoPorIndiceToolStripMenuItem.Name = "AcharFormaDePagamentoPorIndiceToolStripMenuItem"
        Me.AcharFormaDePagamentoPorIndiceToolStripMenuItem.Size = New System.Drawing.Size(297, 22)
        Me.AcharFormaDePagamentoPorIndiceToolStripMenuItem.Text = "Achar Forma de Pagamento por Indice"
        '
        'AcharFormaDePagamentoPorDescriçãoToolStripMenuItem
        '
        Me.AcharFormaDePagamentoPorDescriçãoToolStripMenuItem.Name = "AcharFormaDePagamentoPorDescriçãoToolStripMenuItem"
        Me.AcharFormaDePagamentoPorDescriçãoToolStripMenuItem.Size = New System.Drawing.Size(297, 22)
        Me.AcharFormaDePagamentoPorDescriçãoToolStripMenuItem.Text = "Achar Forma de Pagamento por Descrição"
        '
        'LerTrocoToolStripMenuItem
        '
        Me.LerTrocoToolStripMenuItem.Name = "LerTrocoToolStripMenuItem"
        Me.LerTrocoToolStripMenuItem.Size = New System.Drawing.Size(297, 22)
        Me.LerTrocoToolStripMenuItem.Text = "Ler Troco"
        '
        'CarregaComprovantesNãoFiscaisToolStripMenuItem
        '
        Me.CarregaComprovantesNãoFiscaisToolStripMenuItem.Name = "CarregaComprovantesNãoFiscaisToolStripMenuItem"
        Me.CarregaComprovantesNãoFiscaisToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.CarregaComprovantesNãoFiscaisToolStripMenuItem.Text = "Carrega Comprovantes Não Fiscais"
        '
        'LerTotaisComprovantesNãoFiscalToolStripMenuItem
        '
        Me.LerTotaisComprovantesNãoFiscalToolStripMenuItem.Name = "LerTotaisComprovantesNãoFiscalToolStripMenuItem"
        Me.LerTotaisComprovantesNãoFiscalToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.LerTotaisComprovantesNãoFiscalToolStripMenuItem.Text = "Ler Totais Comprovantes Não Fiscal"
        '
        'AcharCNFPorIndiceToolStripMenuItem
        '
        Me.AcharCNFPorIndiceToolStripMenuItem.Name = "AcharCNFPorIndiceToolStripMenuItem"
        Me.AcharCNFPorIndiceToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.AcharCNFPorIndiceToolStripMenuItem.Text = "Achar CNF por Indice"
        '
        'AcharCNFPorDescriçãoToolStripMenuItem
        '
        Me.AcharCNFPorDescriçãoToolStripMenuItem.Name = "AcharCNFPorDescriçãoToolStripMenuItem"
        Me.AcharCNFPorDescriçãoToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.AcharCNFPorDescriçãoToolStripMenuItem.Text = "Achar CNF por Descrição"
        '
        'CarregaRelatóriosGerenciaisToolStripMenuItem
        '
        Me.CarregaRelatóriosGerenciaisToolStripMenuItem.Name = "CarregaRelatóriosGerenciaisToolStripMenuItem"
        Me.CarregaRelatóriosGerenciaisToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.CarregaRelatóriosGerenciaisToolStripMenuItem.Text = "Carrega Relatórios Gerenciais"
        '
        'LerTotaisRelatóriosGerenciaisToolStripMenuItem
        '
        Me.LerTotaisRelatóriosGerenciaisToolStripMenuItem.Name = "LerTotaisRelatóriosGerenciaisToolStripMenuItem"
        Me.LerTotaisRelatóriosGerenciaisToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.LerTotaisRelatóriosGerenciaisToolStripMenuItem.Text = "Ler Totais Relatórios Gerenciais"
        '
        'AcharRelatórioGerencialPorIndiceToolStripMenuItem
        '
        Me.AcharRelatórioGerencialPorIndiceToolStripMenuItem.Name = "AcharRelatórioGerencialPorIndiceToolStripMenuItem"
        Me.AcharRelatórioGerencialPorIndiceToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.AcharRelatórioGerencialPorIndiceToolStripMenuItem.Text = "Achar Relatório Gerencial  por Indice"
        '
        'AcharReltatórioPorDescriçãoToolStripMenuItem
        '
        Me.AcharReltatórioPorDescriçãoToolStripMenuItem.Name = "AcharReltatórioPorDescriçãoToolStripMenuItem"
        Me.AcharReltatórioPorDescriçãoToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.AcharReltatórioPorDescriçãoToolStripMenuItem.Text = "Achar Relatório por Descrição"
        '
        'frm_ECF_Teste
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(579, 376)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.tab_Principal)
        Me.Controls.Add(Me.menu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.menu
        Me.Name = "frm_ECF_Teste"
        Me.Text = "Teste de Impressora Fiscal"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.menu.ResumeLayout(False)
        Me.menu.PerformLayout()
        Me.tab_Principal.ResumeLayout(False)
        Me.tab_ECF.ResumeLayout(False)
        Me.tab_ECF.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NumericUpDown5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents mnu_Cupom_Fiscal_Cancela_Item_Vendido As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cupom_Fiscal_Desconto_Item_Anterior As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Cupom_Fiscal_SubTotaliza_Cupom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cupom_Fiscal_Efetua_Pagamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cupom_Fiscal_Fecha_Cupom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Cupom_Fiscal_Cancela_Cupom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Cupom_Fiscal_Variaveis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Cupom_Fiscal_Teste_Velocidade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Nao_Fiscal_Efetua_Pagto_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_Fecha_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Nao_Fiscal_Cancela_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Dispositivos_Gaveta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Dispositivos_Cheques As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Utilitarios_Programa_Aliquota As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Utilitarios_Programa_Forma_Pagto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Utilitarios_Programa_Comprovante_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Utilitarios_Programa_UN_Medida As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Utilitarios_Programa_Relatorio_Gerencial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Utilitarios_Indica_Operador As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Utilitarios_Indica_PAF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Utilitarios_Muda_Horario_Verao As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Utilitarios_Muda_Arredondamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Utilitarios_Impacto_Agulhas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Utilitarios_Corrige_Estado_Erro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Utilitarios_Envia_Comando As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tab_Principal As System.Windows.Forms.TabControl
    Friend WithEvents tab_ECF As System.Windows.Forms.TabPage
    Friend WithEvents tab_CMD_RESP As System.Windows.Forms.TabPage
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents st_Status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tab_Cupom As System.Windows.Forms.TabPage
    Friend WithEvents tab_RFD As System.Windows.Forms.TabPage
    Friend WithEvents tab_Tags_Impressao As System.Windows.Forms.TabPage
    Friend WithEvents tab_Dados_Reducao_Z As System.Windows.Forms.TabPage
    Friend WithEvents tab_Menu_Fiscal As System.Windows.Forms.TabPage
    Friend WithEvents tab_Arquivo_Auxiliar_GT As System.Windows.Forms.TabPage
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox

    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btn_Mensagem_ICMS_TRR As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_OBS As System.Windows.Forms.TextBox
    Friend WithEvents AbreGavetaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GavetaAbertaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChequeProntoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImprimeChequeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CancelaImpressãoCehqueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EstadoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataHoraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModeloStrToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubModeloECFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroECFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroLojaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroSerieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroSerieMFDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroVersãoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CNPJToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IEToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PAFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UsuarioAtualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClicheToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataHoraSwBásicoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DecimaisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TipoUltimoDocumentoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PoucoPapelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HorarioDeVerãoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArredondaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ÉMFDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ÉTérmicaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IdentificaConsumidorRodapéToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParametroDescontoISSQNToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataMovimentoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DadosReduçãoZ60MToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DadosÚltimaReduçãoZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NúmeroReduçõesZRestantesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroCOOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroCRZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroCROToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroCCFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroCOOInicialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroGNFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroGNFCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroGRGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroCDCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroCCDCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroCFDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroNCNToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VendaBrutaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GrandeTotalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TotaisICMSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TotaisISSQNToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TotalNãoFiscalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CupomVinculadoCompletoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbreCupomVinculadoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImprimeLinhaCupomVinculadoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
