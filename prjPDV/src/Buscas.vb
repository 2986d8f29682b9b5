''' <summary>
''' Loads the point-of-sale startup data from the database into shared variables and onto
''' frm_Principal, with one query per shared method. Most methods first show a "please wait" message
''' in the form's status bar and product label. Each then runs one query, through either the
''' repository singleton or Busca_Campo_Tabela, and copies the returned columns into globals. The
''' queries filter by Codigo_Empresa, Codigo_Filial or Cd_Impressora, so those must already be set.
''' ObterContaContabilMateriais falls back to Codigo_Conta_CTB, which ObterContasPDV fills, so
''' ObterContasPDV must run first.
''' </summary>
Public Class Buscas

    Public Shared Sub BuscarInformacoesFluxograma()

        frm_Principal.st_Status.Text = "Aguarde... Buscando Último Status Fluxograma Situações."
        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Último Status Fluxograma Situações."

        ' The ORDER BY is appended to the condition text, so the company's rows come back with the
        ' highest CD_ITEM first.
        Cod_Status_Situacao_Faturamento_Orcamento = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, frm_Principal.Name, "CD_STATUS", "TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa & " ORDER BY CD_ITEM DESC", "", "", False)

    End Sub

    Public Shared Sub CarregarConfiguracoesSistema()

        frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Padrão Do Sistema."
        frm_Principal.lbl_Produto.Text = "Aguarde... Carregando Configurações Padrão Do Sistema."

        ' The returned row's columns are read as properties with the selected column names. When
        ' no row comes back, both flags keep their previous values.
        Dim ConfiguracaoPadraoSistema = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT X_LIB_EXT_NEG,X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS  FROM SEL_CONFIGURACOES_PADRAO_SISTEMA")

        If ConfiguracaoPadraoSistema IsNot Nothing Then
            X_lib_ext_neg = ConfiguracaoPadraoSistema.X_LIB_EXT_NEG
            X_Pesquisa_Codigo_Identificacao_Vinculados = ConfiguracaoPadraoSistema.X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS
        End If

    End Sub

    Public Shared Sub CarregarConfiguracoesPDV()


        ' The SQL text comes from Funcoes.RetornarSqlPesquisaConfiguracoesPDV, so every column
        ' read below must be selected by that query.
        Dim configuracoesPDV = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Funcoes.RetornarSqlPesquisaConfiguracoesPDV())

        If configuracoesPDV IsNot Nothing Then
            X_Pesquisar_Codigo_Identificacao = configuracoesPDV.X_PESQUISAR_CODIGO_IDENTIFICACAO

            Tipo_Pesquisa_Orcamentos = configuracoesPDV.NR_TIPO_PESQUISA_ORCAMENTOS

            X_Permite_Alterar_FrPagto_Orcamento = configuracoesPDV.X_BLOQUEAR_FORMA_PAGAMENTO_ORCAMENTO

            X_Gerar_XML_Cupom = configuracoesPDV.X_GERAR_XML_CUPOM_STANDALONE

            X_Exibir_Msg_Produto_Nao_Localizado = configuracoesPDV.X_EXIBIR_MSG_PRODUTO_NAO_LOCALIZADO

            ' UtilizaTEF takes the numeric TEF type from NR_TIPO_TEF, not a plain yes/no flag.
            UtilizaTEF = configuracoesPDV.NR_TIPO_TEF
        End If

        ' The PAF-ECF settings (frm_Configuracao_PAFECF): the report number and the executable's MD-5
        ' that the PAF identification prints and the PAF files are named by.
        Dim configuracaoPaf = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT DS_LAUDO, DS_MD5 FROM DBO.SEL_CONFIGURACOES_PAF_ECF ORDER BY CD_ID")
        If configuracaoPaf IsNot Nothing Then
            ' A Nothing column becomes an empty string, so once a row is found these two values
            ' are never Nothing.
            Ds_Laudo = If(configuracaoPaf.DS_LAUDO, "")
            Ds_MD5_EXE = If(configuracaoPaf.DS_MD5, "")
        End If

        '-----------------------------------------------------
        'criando diretório caso não existisse.
        '-----------------------------------------------------
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\PafEcf") Then
            ' The PafEcf folder is created beside the executable. The Exists check only skips the
            ' call when the folder is already there.
            System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\PafEcf")
        End If
        '-----------------------------------------------------
    End Sub

    Public Shared Sub BuscarDadosClicheCliente()
        ' Unlike most loaders here, this query is wrapped in Try. On failure the error goes to
        ' Trata_Erros with the method name, and the cliché fields keep their previous values.
        Try
            Dim itemCliche = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT DS_FILIAL, NR_CPFCNPJ, NR_IE FROM DBO.SEL_EMPRESAS_FILIAIS WHERE CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial)

            If itemCliche IsNot Nothing Then
                frm_Principal.Cliche_Nome = itemCliche.DS_FILIAL
                frm_Principal.Cliche_CNPJ = itemCliche.NR_CPFCNPJ
                frm_Principal.Cliche_IE = itemCliche.NR_IE
            End If
        Catch ex As Exception
            ' Tratamento de erro
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, frm_Principal.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This method has no error handling, so a failure while reading the server date reaches the
    ''' caller.
    ''' </summary>
    Public Shared Sub BuscarDataHoraServidor()
        frm_Principal.st_Status.Text = "Aguarde... Buscando Data Atual Do Servidor."
        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Data Atual Do Servidor."

        'Carregar a data do Servidor em Dt_Atual
        frm_Principal.Dt_Atual = Busca_DataHora_Servidor(1)

    End Sub

    Public Shared Sub CarregarFormasPagamento()

        frm_Principal.st_Status.Text = "Aguarde... Carregando Formas de Pagamento."
        frm_Principal.lbl_Produto.Text = "Aguarde... Carregando Formas de Pagamento."

        Try

            'Inicializar a Lista de Formas de Pagamento
            Lista_Forma_Pagamento = New List(Of Forma_Pagamentos)

            '-------------------------------------------------------------------------------------------------
            'Carrega lista com as Formas de Pagamento Vinculadas do PDV.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Formas de Pagamento."

            ' Only payment methods flagged for the PDV and active are loaded. ISNULL turns a null
            ' ECF description into an empty string before it reaches Forma_Pagamentos.
            Dim listarFormaspagamento = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)("SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, ISNULL(DS_FORMA_PAGAMENTO_ECF, '') AS DS_FORMA_PAGAMENTO_ECF, X_TEF, X_PERMITIR_TROCO_TEF FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE X_PDV = 1 AND X_ATIVO = 1")

            listarFormaspagamento.ForEach(
                 Sub(x)
                     Lista_Forma_Pagamento.Add(New Forma_Pagamentos(x.CD_FORMA_PAGAMENTO, x.DS_FORMA_PAGAMENTO, x.DS_FORMA_PAGAMENTO_ECF, x.X_TEF, x.X_PERMITIR_TROCO_TEF))
                 End Sub)

            '-------------------------------------------------------------------------------------------------
            'Carrega os Objetos (Botões) Para Selecionar as Formas de Pagamento de acordo com a Lista de Formas de Pagamento Vinculadas do PDV
            Carrega_Formas_Pagamento_Lista_Vinculada()

            ' "Pronto." is reached only on success. After an exception the status bar keeps the
            ' waiting message.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' Tratamento de erro
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, frm_Principal.Name, Nothing)
        End Try

    End Sub

    Public Shared Sub ObterContasPDV()
        frm_Principal.st_Status.Text = "Aguarde... Buscando Contas PDV."

        ' The accounts come from the printer row whose CD_IMPRESSORA matches Cd_Impressora.
        Dim contasPdv = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT CD_CONTA_CONTABIL_SUPRIMENTO, CD_CONTA_CONTABIL, CD_CONTA_CORRENTE, CD_HISTORICO, CD_CONTA_CONTABIL_TEF_RECEBIMENTO, CD_CONTA_CORRENTE_TEF_RECEBIMENTO, CD_HISTORICO_TEF_RECEBIMENTO FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = " & Cd_Impressora)

        If contasPdv IsNot Nothing Then

            ' Each IsNumeric guard keeps the global's previous value when a column is null or not
            ' numeric, rather than overwriting it.
            If IsNumeric(contasPdv.CD_CONTA_CONTABIL_SUPRIMENTO) Then
                Codigo_Conta_Suprimento_CTB = contasPdv.CD_CONTA_CONTABIL_SUPRIMENTO
            End If

            If IsNumeric(contasPdv.CD_CONTA_CONTABIL) Then
                Codigo_Conta_CTB = contasPdv.CD_CONTA_CONTABIL
            End If

            If IsNumeric(contasPdv.CD_CONTA_CORRENTE) Then
                Codigo_Conta_Corrente = contasPdv.CD_CONTA_CORRENTE
            End If

            If IsNumeric(contasPdv.CD_HISTORICO) Then
                Codigo_Hitorico = contasPdv.CD_HISTORICO
            End If

            ' The TEF receipt accounts start as copies of the general values just resolved, and
            ' numeric TEF-specific columns then override them. For example, CD_CONTA_CORRENTE = 5
            ' with a null CD_CONTA_CORRENTE_TEF_RECEBIMENTO leaves the TEF current account at 5.
            Codigo_Conta_Corrente_Recebimento_TEF = Codigo_Conta_Corrente
            Codigo_Hitorico_Recebimento_TEF = Codigo_Hitorico
            Codigo_Conta_CTB_Recebimento_TEF = Codigo_Conta_CTB

            If IsNumeric(contasPdv.CD_CONTA_CONTABIL_TEF_RECEBIMENTO) Then
                Codigo_Conta_CTB_Recebimento_TEF = contasPdv.CD_CONTA_CONTABIL_TEF_RECEBIMENTO
            End If

            If IsNumeric(contasPdv.CD_CONTA_CORRENTE_TEF_RECEBIMENTO) Then
                Codigo_Conta_Corrente_Recebimento_TEF = contasPdv.CD_CONTA_CORRENTE_TEF_RECEBIMENTO
            End If

            If IsNumeric(contasPdv.CD_HISTORICO_TEF_RECEBIMENTO) Then
                Codigo_Hitorico_Recebimento_TEF = contasPdv.CD_HISTORICO_TEF_RECEBIMENTO
            End If

        End If
    End Sub

    Public Shared Sub ObterTarifasEmpresa()

        frm_Principal.st_Status.Text = "Aguarde... Buscando Contas Tarifas Empresa."
        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Contas Tarifas Empresa."

        ' The company's TEF fee accounts and its transparency-law setting are read from
        ' TBL_EMPRESAS for Codigo_Empresa.
        Dim contasEmpresas = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT NR_PADRAO_LEI_TRANSPARENCIA, CD_CONTA_CORRENTE_TARIFA_TEF, CD_CONTA_CTB_TARIFA_TEF, CD_HISTORICO_TARIFA_TEF, CD_CENTRO_CUSTO_TARIFA_TEF, CD_CONTA_GERENCIAL_TARIFA_TEF FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Variaveis.Codigo_Empresa)

        If contasEmpresas IsNot Nothing Then

            If IsNumeric(contasEmpresas.NR_PADRAO_LEI_TRANSPARENCIA) Then
                Nr_Padrao_Lei_Transparencia = contasEmpresas.NR_PADRAO_LEI_TRANSPARENCIA
            End If

            If IsNumeric(contasEmpresas.CD_CONTA_CORRENTE_TARIFA_TEF) Then
                Cod_Conta_Corrente_Tarifa_TEF = contasEmpresas.CD_CONTA_CORRENTE_TARIFA_TEF
            End If

            If IsNumeric(contasEmpresas.CD_CONTA_CTB_TARIFA_TEF) Then
                Cod_Conta_Contabil_Tarifa_TEF = contasEmpresas.CD_CONTA_CTB_TARIFA_TEF
            End If

            If IsNumeric(contasEmpresas.CD_HISTORICO_TARIFA_TEF) Then
                Cod_Historico_Tarifa_TEF = contasEmpresas.CD_HISTORICO_TARIFA_TEF
            End If

            If IsNumeric(contasEmpresas.CD_CONTA_GERENCIAL_TARIFA_TEF) Then
                ' The management account goes onto frm_Principal rather than into a shared
                ' variable.
                frm_Principal.contaGerencialTarifaTEF = contasEmpresas.CD_CONTA_GERENCIAL_TARIFA_TEF
            End If

            ' The cost center is copied without an IsNumeric check, so it takes whatever the row
            ' returns.
            CodigoCentroCustoTarifaTef = contasEmpresas.CD_CENTRO_CUSTO_TARIFA_TEF
        End If

    End Sub

    Public Shared Sub ObterContaContabilServicos()
        frm_Principal.st_Status.Text = "Aguarde... Buscando Conta Contábil Serviços."
        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Conta Contábil Serviços."
        ' The branch is filtered by CD_FILIAL alone, with no company condition.
        Codigo_Conta_CTB_Servico = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, frm_Principal.Name, "CD_CONTA_CTB_RECEITA_SERVICOS_AVISTA", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial, "", "", False)
    End Sub

    Public Shared Sub ObterContaContabilMateriais()
        frm_Principal.st_Status.Text = "Aguarde... Buscando Conta Contábil Materiais."
        frm_Principal.lbl_Produto.Text = "Aguarde... Buscando Conta Contábil Materiais."
        Codigo_Conta_CTB_Material = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, frm_Principal.Name, "CD_CONTA_CTB_RECEITA_AVISTA", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial, "", "", False)

        ' A non-numeric material account, such as an empty result, falls back to Codigo_Conta_CTB
        ' as filled by ObterContasPDV.
        If Not IsNumeric(Codigo_Conta_CTB_Material) Then
            Codigo_Conta_CTB_Material = Codigo_Conta_CTB
        End If
    End Sub

End Class
