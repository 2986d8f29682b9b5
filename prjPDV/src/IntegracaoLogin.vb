' Turns the data gathered at login into the program's shared global state and open database
' connections. IntegrarDados is the only public entry, and it runs the private steps in a fixed
' order. Connection settings go into ConexaoBd and Variaveis, and the 'Empresarial' connection
' string is written to the executable's configuration file. Then the repositories are built, user
' settings are copied, and the ADODB connections CnBanco and CnBanco_Log are opened. Database
' settings, printer setup files, system defaults and the user's shortcut keys are loaded last.
' Most steps read values that earlier steps stored in the shared ConexaoBd and Variaveis members,
' so reordering them can leave settings empty or connections unopened.
Imports Mivorio.Empresarial.Bibliotecas.Criptografias
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.Configuracoes
Imports Mivorio.Empresarial.Entities.Padroes
Imports Mivorio.Empresarial.Entities.Usuarios
Imports Mivorio.Empresarial.Repositorio.ConfiguracoesBanco
Imports Mivorio.Empresarial.Repositorio.FilialRepositorio
Imports Mivorio.Empresarial.Repositorio.Padroes
Imports Mivorio.Empresarial.Repositorio.Usuarios

Public Class IntegracaoLogin

#Region "Declarações"

    ''' <summary>
    ''' These repositories stay Nothing until InstanciarRepositorio runs inside IntegrarDados, so
    ''' every step that uses them must come after that call.
    ''' </summary>
    Private _configuracoesRepositorio As ConfiguracaoBancoRepositorio
    Private _filialRepositorio As FilialRepositorio
    Private _padroesRepositorio As PadroesRepositorio
    Private _usuarioRepositorio As UsuarioRepositorio

#End Region

#Region "Metodos Privados"

    ''' <summary>
    ''' Copies server, database, user and password into ConexaoBd, which every connection string
    ''' built later in this class reads, and mirrors server and database into the report variables.
    ''' It must run before any of those strings are built.
    ''' </summary>
    Private Sub CarregarVariaveisGlobaisConexaoBanco(ByVal configuracaoConexao As ConexaoConfiguracao)
        ConexaoBd.Endereco_Conexao = configuracaoConexao.Servidor
        ConexaoBd.DataBase = configuracaoConexao.NomeBanco
        ConexaoBd.User_DB = configuracaoConexao.NomeUsuario
        ConexaoBd.Senha_DB = configuracaoConexao.SenhaBanco
        Variaveis.Ds_ServerName_Relatorio = configuracaoConexao.Servidor
        Variaveis.Ds_DatabaseName_Relatorio = configuracaoConexao.NomeBanco
        Variaveis.AmbientePaf = configuracaoConexao.AmbientePAF
    End Sub

    ''' <summary>
    ''' Copies the logged-in user's permissions and preferences into Variaveis, with numeric
    ''' settings passed through Convert.ToInt64. Codigo_Usuario, set here, is the key later used to
    ''' load the user's shortcut keys.
    ''' </summary>
    Private Sub CarregaVariaveisGlobaisConfiguracaoUsuario(ByVal configuracaoUsuario As Mivorio.Empresarial.Entities.Usuarios.Usuario)
        Variaveis.X_Controla_Impressao = configuracaoUsuario.ControlarImpressaoNotaFiscal
        Variaveis.Ds_Impressora_Padrao = configuracaoUsuario.ImpressoraPadraoDanfe
        Variaveis.X_Permitir_Reimpressao_Danfe = configuracaoUsuario.PermitirReimprimirNotaFiscal
        Variaveis.X_Permitir_Baixar_Adto = configuracaoUsuario.PermitirBaixarAdiantamentoEntidade
        Variaveis.X_Permitir_Configurar_Colunas = configuracaoUsuario.PermitirConfiguirarColunas
        Variaveis.Nr_Dias_Alterar = Convert.ToInt64(configuracaoUsuario.DiasAlterarLancamentos)
        Variaveis.Imp_Estilo_Usuario = Convert.ToInt64(configuracaoUsuario.EstiloImpressao)
        Variaveis.Imp_Destino_Usuario = configuracaoUsuario.NumeroDestinoImpressao
        Variaveis.X_Configurar_Impressao = configuracaoUsuario.ExibirConfigurarImpressao
        Variaveis.X_Utilizar_Valor_Promocao = configuracaoUsuario.PermitirSelecionarPromocao
        Variaveis.Nr_Minimo_Caracter_Pesquisas = Convert.ToInt64(configuracaoUsuario.MinimoCaracterPesqusias)
        Variaveis.X_Permitir_Usuario_Desbloquear_Registro = configuracaoUsuario.PermitirDesbloquearRegistro
        Variaveis.X_Permitir_Usuario_Editar_Markupt = configuracaoUsuario.PermitirEditarValorMarkupCalculado
        Variaveis.X_Sugerir_Data_Atual = configuracaoUsuario.SugerirDataAtualLogin
        Variaveis.X_Altera_Orcamento_Vencido = configuracaoUsuario.AlterarOrcamentoVencido
        Variaveis.X_Permitir_Venda_Abaixo_Minimo_Condicoes_Especiais = configuracaoUsuario.PermitirValorAbaixoMinimoCondicoesEspeciais
        Variaveis.X_Visualiza_Produtos_Inativos = configuracaoUsuario.VisualizarProdutosInativos
        Variaveis.X_EDoc = configuracaoUsuario.Edoc
        Variaveis.X_Exibir_Compromissos_Pendentes = configuracaoUsuario.ExibirCompromissosPendentes
        Variaveis.Vl_Maximo_Avancar_Situacao_Orcamentos = configuracaoUsuario.ValorMaximoAvancarSituacaoOrcamentos
        Variaveis.Nr_Permissao_Gerar_Markup = Convert.ToInt64(configuracaoUsuario.PermitirGerarMarkup)
        Variaveis.X_Solicitar_Senha_Internet_Proxy = configuracaoUsuario.SolicitarSenhaInternetProxy
        Variaveis.X_Autoriza_Ativar_Inativar_Entidade = configuracaoUsuario.AutorizaAtivarInativarCliente
        Variaveis.X_Usuario_Vendedor_Externo = configuracaoUsuario.Vendedor
        Variaveis.X_Permite_Impressao_Danfe_Cancelado = configuracaoUsuario.PermitirImprimirDanfeCancelada
        ' The group code becomes an empty string when the user has no group or the user code is 0.
        ' For example, a user with Codigo 5 and CodigoGrupo 3 gets 3.
        Variaveis.Cod_Grupo_Usuario = If(Not configuracaoUsuario.CodigoGrupo.HasValue OrElse configuracaoUsuario.Codigo = 0, "", configuracaoUsuario.CodigoGrupo)
        ' A null DiasLogarSistema is stored as -1.
        Variaveis.Nr_Dias_Logar_Sistema = If(configuracaoUsuario.DiasLogarSistema, -1)
        Variaveis.Codigo_Usuario = configuracaoUsuario.Codigo
        Variaveis.X_Usuario_Administrador = configuracaoUsuario.Administrador
        ' A seller gets its entity code and anyone else gets 0. IIf evaluates both branches, so
        ' CodigoEntidade is read even for non-sellers.
        Variaveis.Codigo_Usuario_Vendedor = IIf(configuracaoUsuario.Vendedor, configuracaoUsuario.CodigoEntidade, 0)
    End Sub

    ''' <summary>
    ''' Stores the 'Empresarial' SQL Server connection string in the executable's own configuration
    ''' file, with the password passed through CriptografiaServico.Cifra. It adds the entry when
    ''' absent, or overwrites its string and provider when present.
    ''' </summary>
    Private Sub AtualizarReflexaoConnectionString()
        Dim string1 As String

        String1 = String.Format("DSN = {0};UID = {1};PWD = {2};DSQ = {3}", ConexaoBd.Endereco_Conexao, ConexaoBd.Senha_DB, ConexaoBd.User_DB, ConexaoBd.DataBase)

        Dim string2 As String
        string2 = String.Format("Server={0};Database={1};User Id= {2}; Password={3};timeout=120000;MultipleActiveResultSets=True;", ConexaoBd.Endereco_Conexao, ConexaoBd.DataBase, ConexaoBd.User_DB, ConexaoBd.Senha_DB)

        Dim string3 As String
        string3 = String.Format("Server={0};Database={1};User Id={2};Password={3};timeout=120000;MultipleActiveResultSets=True;", _
                                ConexaoBd.Endereco_Conexao, _
                                ConexaoBd.DataBase, _
                                ConexaoBd.User_DB, _
                                New CriptografiaServico().Cifra(ConexaoBd.Senha_DB))

        ' OpenExeConfiguration with ConfigurationUserLevel.None opens the application's own
        ' .config file rather than a per-user file.
        Dim configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)
        Dim connectionStringsSection = DirectCast(configuration.GetSection("connectionStrings"), System.Configuration.ConnectionStringsSection)

        If connectionStringsSection.ConnectionStrings("Empresarial") Is Nothing Then
            connectionStringsSection.ConnectionStrings.Add(New System.Configuration.ConnectionStringSettings("Empresarial", string3, "System.Data.SqlClient"))
        Else
            connectionStringsSection.ConnectionStrings("Empresarial").ConnectionString = string3
            connectionStringsSection.ConnectionStrings("Empresarial").ProviderName = "System.Data.SqlClient"
        End If

        ' Save writes the file to disk. RefreshSection then drops the cached section, so later
        ' reads of ConfigurationManager.ConnectionStrings in this process see the new value
        ' instead of the one loaded at start-up.
        configuration.Save()
        System.Configuration.ConfigurationManager.RefreshSection("connectionStrings")
    End Sub

    ''' <summary>
    ''' Reads database-level settings through _configuracoesRepositorio, so InstanciarRepositorio
    ''' must have run first. It also uses CnBanco.DefaultDatabase, so CriarConexaoBancoLegado must
    ''' have opened CnBanco first. For example, a current database Loja gives the log database name
    ''' Loja_Historico_Dados.
    ''' </summary>
    Private Sub CarregaVariavaisGlobaisConfiguracoesBanco()

        Variaveis.X_FullText = _configuracoesRepositorio.BuscarConfiguracaoTextoExtensoBancoDados()
        Variaveis.Nr_Segundos_Servidor_Aplicacao = _configuracoesRepositorio.BuscarSegundosServidor()

        'Prenche database_log com o database corrente
        Variaveis.Ds_Database_Log = String.Format("{0}_Historico_Dados", CnBanco.DefaultDatabase)

        ' The date format read here is passed into the session lookup on the next line, so this
        ' call must stay first.
        Variaveis.Ds_Dateformat = _configuracoesRepositorio.BuscarBancoConfiguracaoFormatoData()
        ' Finds this process's own server session by program name and host name, doubling single
        ' quotes so a name such as CX'1 becomes the literal 'CX''1'. ORDER BY LOGIN_TIME DESC puts
        ' the newest matching session first when several copies run on one machine, and the Spid
        ' of the returned session is kept.
        Variaveis.Cd_SPID_BD = _configuracoesRepositorio.BuscarInformacoesInstanciaConexaoBancoDados(Variaveis.Ds_Dateformat, String.Format("WHERE PROGRAM_NAME = '{0}' AND HOSTNAME = '{1}' ORDER BY LOGIN_TIME DESC", AppDomain.CurrentDomain.FriendlyName.Replace("'", "''"), Environment.MachineName.Replace("'", "''"))).Spid

    End Sub

    ''' <summary>
    ''' Copies the system-wide default settings, which IntegrarDados loads from _padroesRepositorio,
    ''' into Variaveis field by field.
    ''' </summary>
    Private Sub CarregaVariaveisGlobaisConfiguracaoPadrao(ByVal configuracaoPadrao As ConfiguracoesPadraoSistema)
        Variaveis.X_Usa_Atalho_Menu = configuracaoPadrao.UsarAtalhoMenu
        Variaveis.Nr_Formato_Letras = configuracaoPadrao.FormatoLetras
        Variaveis.X_Novo_Registro_Item = configuracaoPadrao.NovoRegistroGravarDetalhamento
        Variaveis.X_Permitir_Item_Duplicado = configuracaoPadrao.PermitirItemDuplicado
        Variaveis.X_Permitir_Item_Duplicado_Entrada = configuracaoPadrao.PermitirItemDuplicadoEntradas
        Variaveis.X_Bloquear_Desconto_Cabecalho_Item = configuracaoPadrao.BloquearDescontoCabecalhoitem
        Variaveis.X_Zerar_Desconto_Item = configuracaoPadrao.ZerarDescontoItem
        Variaveis.X_Exibir_Adiantamentos_Todas_Filiais = configuracaoPadrao.ExibirAdiantamentoTodasFiliais
        Variaveis.X_Utiliza_Desconto_Quantidade = configuracaoPadrao.UtilizarDescontoQuantidade
        Variaveis.X_Bloquear_Registros_Edicao = configuracaoPadrao.BloquearRegistrosEmEdicao
        Variaveis.X_Ratear_Desconto_Produto_Promocao = configuracaoPadrao.RatearDescontoProdutoPromocao
        Variaveis.X_Permitir_Entidade_Duplicada = configuracaoPadrao.PermitirEntidadeDuplicada
        Variaveis.X_Controlar_Estoque_Servicos = configuracaoPadrao.ControlarEstoqueServicos
        Variaveis.X_Permitir_Alterar_Entidade_Saidas = configuracaoPadrao.PermitirAlterarClienteLancamentosSaida
        Variaveis.X_Enviar_Email_NFe_Transportador = configuracaoPadrao.EnviarEmailTransportador
        Variaveis.X_Configura_Coluna_Pesquisa = configuracaoPadrao.ConfiguraColinaGridPesquisa
        Variaveis.X_Contabilizar = configuracaoPadrao.Contabilizar
        Variaveis.X_Atualizar_Conta_Contabil = configuracaoPadrao.AtualizarContaContabil
        Variaveis.X_Validar_Desconto_Marca = configuracaoPadrao.ValidarDescontoMarca
        Variaveis.X_Bloquear_Visualizar_Pedidos_Outros_Vendedores = configuracaoPadrao.VendedorVisualizaSomentePedidosProprios
        Variaveis.X_Bloquear_Visualizar_Orcamentos_Outros_Vendedores = configuracaoPadrao.VendedorVisualizaSomenteOrcamentosProprios
        Variaveis.X_Bloquear_Visualizar_NF_Outros_Vendedores = configuracaoPadrao.VendedorVisualizaSomenteNotaVendaProprios
        Variaveis.X_Permissoes_Usuario_por_Filial = configuracaoPadrao.PermissaoUsuarioFilial
        Variaveis.Nr_Copias_Danfe = configuracaoPadrao.CopiasGerarDanfe
        Variaveis.Nr_Configuracao_Colunas_Pesquisas = configuracaoPadrao.ConfigurarColunaPesquisa
        Variaveis.X_Validar_Clientes_Filial = configuracaoPadrao.ValidarClientesFilial
        Variaveis.X_Validar_Natureza_Saida_Grade_Tributaria = configuracaoPadrao.ValidarNaturezaSaidaGradeTributaria
        Variaveis.Nr_Padrao_Ordenacao_Estoque_Pesquisa_Materiais = configuracaoPadrao.PadraoOrdernacaoEstoquePesquisaMateriais
        Variaveis.X_Criar_Conta_Contabil_Plano_Todas_Empresas = configuracaoPadrao.CriarContaContabilPlanoTodasEmpresas
        Variaveis.X_Validar_Entidades_Especificas_Material = configuracaoPadrao.ValidarEntidadesEspecificasMateriais
        Variaveis.X_Verificar_Limite_Produto_PF_Antes_Data_Vencimento_PF = configuracaoPadrao.VerificarLimiteProdutoPfAntesDtVencimentoPf
        Variaveis.X_Validar_Pessoas_Autorizadas = configuracaoPadrao.ValidarPessoasAutorizadas
        Variaveis.X_Permite_Alterar_Veiculos_Novos = configuracaoPadrao.PermitirAlterarVeiculosNovos
        Variaveis.Nr_Metodo_Periodo_Contabil = configuracaoPadrao.MetodoPeriodoContabil
        Variaveis.X_Sugerir_Almoxarifado_Consulta_Estoque = configuracaoPadrao.SugerirAlmoxarifadoConsultaEstique
    End Sub

    ''' <summary>
    ''' Copies the user's configured keys for the standard actions (new, edit, delete, search,
    ''' print, save, cancel, help, tab info, exit and search field) into the Cd_ globals.
    ''' </summary>
    Private Sub CarregaVariaveisGlobaisTeclasUsuario(ByVal teclasUsuario As TeclasUsuario)
        Variaveis.Cd_Novo = teclasUsuario.TeclaNovo
        Variaveis.Cd_Editar = teclasUsuario.TeclaEditar
        Variaveis.Cd_Excluir = teclasUsuario.TeclaExcluir
        Variaveis.Cd_Pesquisar = teclasUsuario.TeclaPesquisar
        Variaveis.Cd_Imprimir = teclasUsuario.TeclaImprimir
        Variaveis.Cd_Salvar = teclasUsuario.TeclaSalvar
        Variaveis.Cd_Cancelar = teclasUsuario.TeclaCancelar
        Variaveis.Cd_Ajuda = teclasUsuario.TeclaAjuda
        Variaveis.Cd_InfoTab = teclasUsuario.TeclaInfoTab
        Variaveis.Cd_Sair = teclasUsuario.TeclaSair
        Variaveis.Cd_Campo_Pesq = teclasUsuario.TeclaCampoPesquisar

    End Sub

    ''' <summary>
    ''' Opens the main ADODB connection CnBanco with client-side cursors and 6000-second connection
    ''' and command timeouts, on the catalog named in ConexaoBd.DataBase.
    ''' </summary>
    Private Sub CriarConexaoBancoLegado()
        ' State 1 is ADODB's open state. An open connection is closed first because ADO only
        ' accepts a new ConnectionString on a closed connection, and this also lets a repeated
        ' login reconnect with new settings.
        If CnBanco.State = 1 Then
            CnBanco.Close()
        End If

        ' Keeps the existing Connection object when there is one, so other code holding CnBanco
        ' keeps the same instance.
        CnBanco = IIf(IsNothing(CnBanco), New ADODB.Connection, CnBanco)
        CnBanco.ConnectionTimeout = 6000
        CnBanco.CommandTimeout = 6000
        CnBanco.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        CnBanco.ConnectionString = RetornarStringConexaoBancoLegado(False)
        CnBanco.Open()
    End Sub

    ''' <summary>
    ''' The history log's connection (CnBanco_Log, X_Database_Log), which the quotes' status changes
    ''' and the notes' hand-overs write TBL_LOG through. Its table stands in the program's database
    ''' here (db/schema.sql), where the program's other log rows are written through CnBanco.
    ''' </summary>
    Private Sub CriarConexaoBancoLog()
        ' Follows the same close-before-reconfigure rule as CnBanco. The string is built with
        ' bancoLog False, so this connection opens the same catalog as CnBanco. X_Database_Log is
        ' set only after Open succeeds.
        If CnBanco_Log.State = 1 Then
            CnBanco_Log.Close()
        End If

        CnBanco_Log.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        CnBanco_Log.ConnectionString = RetornarStringConexaoBancoLegado(False)
        CnBanco_Log.Open()
        Variaveis.X_Database_Log = True
    End Sub

    ''' <summary>
    ''' Builds the SQLOLEDB connection string for the ADODB connections. With bancoLog True the
    ''' catalog gets the _Historico_Dados suffix, so database Loja becomes Loja_Historico_Dados;
    ''' with False the name is used as is.
    ''' </summary>
    Private Function RetornarStringConexaoBancoLegado(ByVal bancoLog As Boolean) As String
        Return String.Format("Provider=SQLOLEDB.1;Password = {0};Persist Security Info = True; User ID = {1} ;Initial Catalog = {2}; Data Source = {3}; Min Pool Size=10;",
                             ConexaoBd.Senha_DB, ConexaoBd.User_DB, ConexaoBd.DataBase & If(bancoLog, "_Historico_Dados", ""), ConexaoBd.Endereco_Conexao)
    End Function

    ''' <summary>
    ''' Criar arquivo de configuração do PDV para impressora Epson
    ''' </summary>
    Private Sub CriarArquivoConfiguracaoEpson()
        ' The file is only written when absent, and the FiscNet routine writes to the same
        ' OutrasConfig.xml path. Whichever file exists first is therefore kept, even if the
        ' printer model later changes.
        If Not IO.File.Exists(My.Application.Info.DirectoryPath & "\OutrasConfig.xml") Then
            Dim arquivo As IO.StreamWriter
            arquivo = IO.File.CreateText(My.Application.Info.DirectoryPath & "\OutrasConfig.xml")
            arquivo.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            arquivo.WriteLine("<epson>")
            arquivo.WriteLine("<bits>38400</bits>")
            arquivo.WriteLine("<porta>1</porta>")
            arquivo.WriteLine("</epson>")
            arquivo.Close()
        End If
    End Sub

    ''' <summary>
    ''' Criar arquivo de configuração do PDV para impressora Fisc Net
    ''' </summary>
    Private Sub CriarArquivoConfiguracaoFiscNet()
        ' Uses the same path and the same only-when-absent rule as the Epson file. This one
        ' differs only in its root element and in naming the port COM1 instead of 1.
        If Not IO.File.Exists(My.Application.Info.DirectoryPath & "\OutrasConfig.xml") Then
            Dim arquivo As IO.StreamWriter
            arquivo = IO.File.CreateText(My.Application.Info.DirectoryPath & "\OutrasConfig.xml")
            arquivo.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            arquivo.WriteLine("<fiscnet>")
            arquivo.WriteLine("<bits>38400</bits>")
            arquivo.WriteLine("<porta>COM1</porta>")
            arquivo.WriteLine("</fiscnet>")
            arquivo.Close()
        End If
    End Sub

    ''' <summary>
    ''' Stores the printer model code and creates the matching OutrasConfig.xml for the Epson,
    ''' ElginFitPadraoFiscnet and Urano models; any other model gets no file.
    ''' </summary>
    Private Sub CarregarInformacoesImpressora(ByVal configuracoesImpressora As ConfiguracaoImpressora)

        Variaveis.Codigo_Modelo_Impressora = configuracoesImpressora.Codigo

        If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Epson Then
            CriarArquivoConfiguracaoEpson()
        ElseIf Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.ElginFitPadraoFiscnet OrElse
            Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Urano Then
            CriarArquivoConfiguracaoFiscNet()
        End If

    End Sub

    ''' <summary>
    ''' Builds the repositories that later steps read from. Three of them share the instance
    ''' returned by RepositorioBaseEmpresarial.ObterInstancia. This runs after the 'Empresarial'
    ''' connection string has been written and refreshed.
    ''' </summary>
    Private Sub InstanciarRepositorio()
        _configuracoesRepositorio = New ConfiguracaoBancoRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
        _filialRepositorio = New FilialRepositorio()
        _padroesRepositorio = New PadroesRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
        _usuarioRepositorio = New UsuarioRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
    End Sub

    Private Sub CarregarStringConexoesLegadas()
        ' Builds the report connection text from the user, password and database now held in
        ' ConexaoBd, so it must run after CarregarVariaveisGlobaisConexaoBanco.
        ConexaoBd.CnRelatorio = "DSN = SERVER,391 ;" & "UID = " & ConexaoBd.User_DB & ";PWD = " & ConexaoBd.Senha_DB & ";DSQ = " & ConexaoBd.DataBase
    End Sub

    ''' <summary>
    ''' Records the cash register code, or an empty string when CodigoCaixa has no value, along with
    ''' the non-fiscal printer name.
    ''' </summary>
    Private Sub IniciarInformacoesPDV(ByVal configuracao As ConexaoConfiguracao)
        Variaveis.Nr_Codigo_Impressora_PDV = If(configuracao.CodigoCaixa.HasValue, configuracao.CodigoCaixa, "")
        Variaveis.Ds_Impressora_NF = configuracao.NomeImpressoraNaoFiscal
    End Sub
#End Region

#Region "Metodos Publicos"
    ''' <summary>
    ''' Runs every login step in a fixed order, with later steps depending on earlier ones as noted
    ''' line by line. An exception from any step stops the rest and leaves the globals partly
    ''' filled.
    ''' </summary>
    Public Sub IntegrarDados(ByVal dadosLogin As DadosLogin)
        ' This must come first, because every connection string built below reads the ConexaoBd
        ' values set here.
        CarregarVariaveisGlobaisConexaoBanco(dadosLogin.ConexaoConfiguracao)
        AtualizarReflexaoConnectionString()
        InstanciarRepositorio()
        ' Sets Variaveis.Codigo_Usuario, which the shortcut-key lookup at the end uses.
        CarregaVariaveisGlobaisConfiguracaoUsuario(dadosLogin.Usuario)
        ' CnBanco must be open before the database settings step, which reads its DefaultDatabase.
        CriarConexaoBancoLegado()
        CriarConexaoBancoLog()
        ' Needs both the repositories and the open CnBanco from the steps above.
        CarregaVariavaisGlobaisConfiguracoesBanco()
        CarregarInformacoesImpressora(dadosLogin.ConfiguracaoImpressora)
        CarregarStringConexoesLegadas()
        CarregaVariaveisGlobaisConfiguracaoPadrao(_padroesRepositorio.ObterConfiguracoesPadraoSistema())
        ' Loads the keys for the user code stored by the user-settings step.
        CarregaVariaveisGlobaisTeclasUsuario(_usuarioRepositorio.ObterTeclasConfiguracao(Variaveis.Codigo_Usuario))
        Variaveis.Dt_Servidor_Login = Funcoes.Busca_DataHora_Servidor(1)
        IniciarInformacoesPDV(dadosLogin.ConexaoConfiguracao)
    End Sub
#End Region

End Class
