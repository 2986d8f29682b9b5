' Imports contas a pagar from a semicolon-delimited text file and sets up the import form that
' dispatches every import type. The load handler fills company and branch, runs their validation,
' reads the optional FTP settings and creates the repository and service objects. The execute
' button checks that the file exists and then calls the importer for the selected type. In the
' payables importer the first field of each line picks a record type, and state is carried from
' one line to the next. A "C" header sets the branch, the entity code and a flag that its
' following "C2", "D" and "D2" lines depend on, so a header must come before its detail lines.
' Cost breakdowns are collected during the loop and written in one call at the end.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports System.Text
Imports System.Xml.Linq
Imports Ninject
Imports nMivorio.TabOrder
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.DBO.Interface
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor.ImportacaoDados
Imports Mivorio.Empresarial.Enumerador
Imports Mivorio.Empresarial.Mensagens
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Importacoes
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Cadastros
Imports Mivorio.Empresarial.Servico.ImportacaoDados

Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    'Definição de Repositório Configurado para uso de IoC


#Region " Evento Load "

    ''' <summary>
    ''' Runs when the form loads. Any exception skips the remaining steps, including creating
    ''' _contexto, _entidadeRepositorio and _servicoImportacao, and is only reported through
    ''' Trata_Erros.
    ''' </summary>
    Private Sub frm_Importar_Pedido_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Define objeto de TAB ORDER
        Dim TabOrder As New TabOrderManager(Me)

        Try
            'TAB JA DEFINIDO NO INICIALIZE COMPONENTE
            TabOrder.SetTabOrder(TabOrderManager.TabScheme.DefinedTabOrder)

            'Carrega Imagens
            Call Carrega_Imagens()

            ' Resets the path field after the saved form configuration has been applied, so every
            ' session starts without a file.
            Call Carrega_Configuracoes_Formulario(Me)

            Txt_Caminho_Arquivo.Text = ""

            ' One CancelEventArgs is reused to call the Validating handlers directly, so the
            ' session's company and branch are resolved as if the user had typed them.
            Dim Cancel As New System.ComponentModel.CancelEventArgs

            st_Status.Text = "Buscando dados da Empresa."
            txt_Empresa.Text = Codigo_Empresa
            Call txt_Empresa_Validating(Me, Cancel)
            ' txt_DescCampo is cleared after each validation so the next lookup does not reuse the
            ' previous description.
            txt_DescCampo = ""

            st_Status.Text = "Buscando dados da Filial."
            txt_Filial.Text = Codigo_Filial
            Call txt_Filial_Validating(Me, Cancel)
            txt_DescCampo = ""

            st_Status.Text = "Buscando dados da Configuração FTP."
            ' FTP settings are read only when the XML file exists in the application folder;
            ' without it the FTP fields keep their defaults.
            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\ConfigSis_eCommerce.xml") Then
                Call Ler_Arquivo_Configuracao_FTP()
            End If

            Call Alinha_Header()

            'Verificar o campo Espécie
            Call OcultarCampoEspecie()

            ' _contexto, _entidadeRepositorio and _servicoImportacao are form-level fields; the
            ' contas a pagar import uses _servicoImportacao for model-based cost breakdowns.
            _contexto = IoC.Kernel.Get(Of BancoContexto)()
            _entidadeRepositorio = New EntidadeRepositorio(RepositorioBaseEmpresarial.ObterInstancia)

            _servicoImportacao = New ImportarDadosServico(CInt(Codigo_Usuario))

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

#End Region

#Region " Carrega_Imagens "

    ''' <summary>
    ''' Assigns toolbar images by index from img_Menus, so reordering that image list changes the
    ''' icons. A bad index only shows a message box.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = img_Menus
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

#End Region

#Region " Método de Execução "

    ''' <summary>
    ''' Clears previous results and then checks that the file exists for every type that reads
    ''' txt_Caminho_Arquivo. Indices 4, 6 and 10 run without that check.
    ''' </summary>
    Private Sub btn_Executar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Executar.Click

        TreeView.Nodes.Clear()

        Select Case cmb_TipoArquivo.SelectedIndex
            Case 0, 1, 2, 3, 5, 7, 8, 9

                If Not File.Exists(txt_Caminho_Arquivo.Text) Then
                    MsgBox("Arquivo não existe! Favor informe o caminho correto e tente novamente", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    txt_Caminho_Arquivo.Focus()
                    Exit Sub
                End If
        End Select

        ' Each combo index maps to one importer, so the items in cmb_TipoArquivo must stay in this
        ' order.
        Select Case cmb_TipoArquivo.SelectedIndex
            Case 0
                Call Importar_Arquivo_Pedido()
            Case 1
                Call Importar_Arquivo_Servico_Variavel()
            Case 2
                Call Importar_Arquivo_ContasReceber()
            Case 3
                Call Importar_Arquivo_ContasPagar()
            Case 4
                Call Importar_Arquivo_Pedidos_SIS_E_Commerce()
            Case 5
                Call Importar_Arquivo_Lcto_Diario()
            Case 6
                Call Importar_Bluelynx_Dados()
            Case 7
                Call ImportarArquivoContasReceberReembolsoDespesas()
            Case 8
                Call ImportarArquivoContasReceberFER()
            Case 9
                Call ImportarArquivoTransferenciaEntreContas()
            Case 10
                Call ImportarArquivoOrdemCompra()
        End Select


    End Sub

#End Region

#Region " Executa link da arvore sinistro "

    ''' <summary>
    ''' Opens a file listed as "Arquivo Gerado: &lt;path&gt;" with the program associated with it.
    ''' The node is read from TreeView.Nodes at the selected node's index, so this works for
    ''' top-level nodes.
    ''' </summary>
    Private Sub TreeView_DoubleClick(sender As Object, e As EventArgs) Handles TreeView.DoubleClick

        Dim Texto As String()

        If TreeView.SelectedNode IsNot Nothing AndAlso Mid(TreeView.Nodes(TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then

            ' Splitting on the prefix gives an empty first element and the path in element 1.
            Texto = Split(TreeView.Nodes(TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")

            Dim siArquivo As String = Texto(1)

            If File.Exists(siArquivo) Then
                Process.Start(siArquivo)
            End If
        End If

    End Sub

#End Region

#Region " Botões de Atalho do Menu "

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try

            ' Closing goes through the form's keyboard handling. The key name for Cd_Sair is
            ' wrapped in braces, as SendKeys syntax requires.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try
    End Sub

#End Region

#Region " Importação Contas a Pagar "

    ''' <summary>
    ''' Reads the payables file in one pass. Field 0 of each line is the record type: A entity, C
    ''' title, C2 title cost breakdown, D installment, D2 installment cost breakdown, E trailer with
    ''' the expected title count. Unknown types are skipped but still move the progress bar.
    ''' </summary>
    Private Sub Importar_Arquivo_ContasPagar()

        Dim Repositorio As New RepositorioBase
        Dim servicoImportacao As New ImportarDados
        Dim codigoFilialLancamento As Integer = 0
        Dim inserirDetalhamentoCusto As Boolean = False
        Dim listaDesdobramentosCustos As New List(Of ImportacaoDesdobramentoCustos)
        Dim caracteresRemover As String()
        ' lcto is the 1-based line number being processed; the catch block reports it so a failing
        ' line can be found in the file.
        Dim lcto As Long = 0

        '--//  Lê todas as linhas do arquivo Texto
        Dim lines As String()
        Dim tam_Arquivo As Long = 0
        ' separador is passed ByRef to ObterLancamento and receives the entity code of the last
        ' "C" line. That code is then passed to the "C2" and "D" handlers.
        Dim separador As String = ""
        Dim LancamentosImportados As Integer = 0
        Dim dataInicio As Date = Now

        'Valida dados obrigatórios para a importação de contas a pagar
        If Not IsNumeric(txt_Carteira.Text) Then
            Call Provider_Erro(ErrorProvider, txt_Carteira, "O Código da Carteira é Obrigatório.")
        End If
        If Not IsNumeric(txt_FormaPagamento.Text) Then
            Call Provider_Erro(ErrorProvider, txt_FormaPagamento, "O Código da Forma de Pagamento é Obrigatório.")
        End If

        'Verifica se existe alguma validacao pendente
        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        Try
            Call Loading_Inicia()

            '--//Adiciona o arquivo importado
            Dim NodeArquivo As New TreeNode
            NodeArquivo = TreeView.Nodes.Add("Informações Arquivo: " + txt_Caminho_Arquivo.Text)
            TreeView.SelectedNode = NodeArquivo

            '--// Lê todas as linhas do arquivo Texto
            lines = IO.File.ReadAllLines(txt_Caminho_Arquivo.Text, System.Text.Encoding.Default)

            ProgressBar.Value = 0
            ProgressBar.Maximum = lines.Length
            For Each line In lines

                '--//  Separando por ";" Para EXCEL
                caracteresRemover = Split(line.ToString, ";")

                lcto = lcto + 1

                Select Case caracteresRemover(0)
                    Case "A"
                        Dim entidade = ObterEntidade(caracteresRemover, 2)

                        If entidade IsNot Nothing Then
                            ' A newly inserted entity immediately gets its accounting account, so
                            ' later "C" lines in the same file can find it by CPF/CNPJ.
                            Dim codigoEntidade As Integer = servicoImportacao.inserirEntidade(entidade, 2)
                            Call GerarContaContabil(codigoEntidade, False)
                        End If

                    Case "C"
                        Dim origemDados As Integer = 2
                        ' Origin 2 selects the payables table and CD_FORNECEDOR in
                        ' ObterLancamento. A Nothing result means the title was skipped: entity
                        ' missing, branch not allowed, or duplicate.
                        Dim lancamento = ObterLancamento(caracteresRemover, origemDados, separador)
                        If (lancamento IsNot Nothing) Then

                            servicoImportacao.inserirLancamento(lancamento, origemDados, CodigoLancamentoContabil)
                            LancamentosImportados += 1

                            'Gera a contabilização do lançamento
                            If Not lancamento.codigoTabelaContabil = "" Then

                                ' Automatic accounting runs only when the chosen accounting table
                                ' code has no manual accounting of origin 8. The code is
                                ' quote-escaped before being placed in the SQL text.
                                Dim codigoLancamentoTabelaContabil As Int64 = retornarValorConsulta(Of Int64)(String.Format("SELECT CD_LANCAMENTO FROM TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = '{0}' AND X_CONTABILIZACAO_MANUAL = 1 AND CD_ORIGEM = 8", Replace(lancamento.codigoTabelaContabil, "'", "''")), 0, False)

                                If codigoLancamentoTabelaContabil <= 0 Then

                                    'Chama a contabilização
                                    efetuarContabilizacao(CodigoLancamentoContabil)

                                End If
                            End If

                            ' These two values tie the following detail lines to this title until
                            ' the next "C" line replaces them.
                            codigoFilialLancamento = lancamento.codigoFilial
                            inserirDetalhamentoCusto = True

                            Dim valorRateio As String = txtModeloRateio.Text
                            ' With a numeric rateio model, the breakdown comes from the model, and
                            ' the "C2"/"D2" lines of the file are ignored.
                            If IsNumeric(valorRateio) Then

                                Dim codigoModeloRateio As Integer = CInt(valorRateio)
                                Call _servicoImportacao.InserirDesdobramentoCustosModeloRateio(lancamento.numeroDocumento, codigoModeloRateio, OrigemDesdobramentoCusto.ContasPagar, CInt(Codigo_Filial), CInt(Codigo_Empresa))
                            End If
                        Else
                            'como o pais não deve conter var para a parcela.
                            inserirDetalhamentoCusto = False
                        End If

                    Case "C2"
                        Dim valorRateio As String = txtModeloRateio.Text
                        If Not IsNumeric(valorRateio) AndAlso inserirDetalhamentoCusto Then

                            ' Collected only when no rateio model is set and the current title was
                            ' inserted. CInt(separador) is the entity code set by the last "C"
                            ' line.
                            Dim desdobramentoParcela = carregarDadosDesdobramentoCustos(caracteresRemover, 2, OrigemDesdobramentoCusto.ContasPagar, codigoFilialLancamento, CInt(separador))
                            If Not desdobramentoParcela Is Nothing AndAlso inserirDetalhamentoCusto Then
                                listaDesdobramentosCustos.Add(desdobramentoParcela)
                            End If
                        End If

                    Case "D"
                        Dim p As ImportacaoLancamentoParcelas = CType(ObterParcela(caracteresRemover, 2, separador, codigoFilialLancamento), ImportacaoLancamentoParcelas)

                        ' Installments are inserted right away, but only for a title inserted in
                        ' this run.
                        If p IsNot Nothing AndAlso inserirDetalhamentoCusto Then
                            servicoImportacao.inserirParcela(p, 2)
                        End If

                    Case "D2"
                        Dim valorRateio As String = txtModeloRateio.Text
                        If Not IsNumeric(valorRateio) Then

                            Dim desdobramentoParcela = carregarDadosDesdobramentoCustosParcela(caracteresRemover, 2, OrigemDesdobramentoCusto.Parcelas_ContasPagar, codigoFilialLancamento)
                            If Not desdobramentoParcela Is Nothing AndAlso inserirDetalhamentoCusto Then
                                listaDesdobramentosCustos.Add(desdobramentoParcela)
                            End If
                        End If

                    Case "E"
                        ' Field 1 of the trailer holds the expected count. The success node
                        ' appears only when it equals the number of titles inserted; a mismatch
                        ' adds no node.
                        If LancamentosImportados = caracteresRemover(1) Then
                            NodeArquivo = TreeView.Nodes.Add("Arquivo Importado com sucesso! Número de Contas à Pagar Cadastrados : " & LancamentosImportados & " Número de Contas à Pagar do Arquivo: " & CDbl(caracteresRemover(1)))
                            TreeView.SelectedNode = NodeArquivo
                        End If

                End Select

                ProgressBar.Value += 1
            Next

            ' All breakdowns are written in one call after the loop. An exception in the loop
            ' jumps to the catch, so breakdowns collected up to that point are not written.
            If listaDesdobramentosCustos.Count > 0 Then
                servicoImportacao.inserirDesdobramentoCustos(listaDesdobramentosCustos)
            End If

            TreeView.Nodes.Add(String.Format("Tempo decorrido: {0}", ObterTempoDecorridoDescritivo(dataInicio)))

            NodeArquivo = TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            Call Loading_Fim()

            MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)
            st_Status.Text = "Pronto."

            Application.DoEvents()
        Catch ex As Exception
            Call Trata_Erros("Erro na Linha " & lcto & " - " & ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
            Call Loading_Fim()
        End Try


    End Sub

    ''' <summary>
    ''' Runs the accounting engine for one payables entry. Codes of zero or less are ignored. Errors
    ''' are reported but not rethrown, so the import continues with the next line.
    ''' </summary>
    Private Sub efetuarContabilizacao(ByVal codigoLancamento As Integer)
        Try

            frm_Principal.st_Status.Text = "Gerando Lançamentos Contabeis."
            Application.DoEvents()

            Dim oContabilizacao As Contabilizacao.Contabilizacao
            If (codigoLancamento > 0) Then

                oContabilizacao = New Contabilizacao.Contabilizacao(CnBanco, Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasPagar, codigoLancamento)
                oContabilizacao.ProcessarLancamento()

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Field 3 holds the CPF/CNPJ. Dots, dashes and slashes are removed and quotes are doubled, so
    ''' it can be compared with the cleaned NR_CPFCNPJ column.
    ''' </summary>
    Private Function ObterEntidade(ByVal ConteudoLinha As String(), tipoEntidade As Integer) As ImportacaoEntidade
        Dim cnpj = Replace(Replace(Replace(Replace(ConteudoLinha(3), ".", ""), "-", ""), "/", ""), "'", "''")
        ' existeEntidade is True when no entity matches the document, despite its name.
        Dim existeEntidade = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)($"SELECT COUNT(CD_ENTIDADE) FROM TBL_ENTIDADES WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '{cnpj}'") <= 0

        ' An entity is built when the user chose to ignore existing records or when the document
        ' is new.
        If cmb_IgnorarLancamentosExistentes.Text = "Sim" OrElse existeEntidade Then
            Return CriaEntidade(ConteudoLinha)
        Else
            Dim filialEntidadeHabilitada = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)("SELECT X_VALIDAR_CLIENTES_FILIAL FROM TBL_CONFIGURACOES_PADRAO_SISTEMA")
            ' DS_FILIAL_ENTIDADE is wrapped in ";" before the LIKE, so only a whole branch code
            ' matches. With "1;3" and branch 3, ";1;3;" contains ";3;", but with branch 13 it does
            ' not.
            Dim filialEntidade = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)($"SELECT CASE WHEN DS_FILIAL_ENTIDADE Like '%{Codigo_Filial}%' OR DS_FILIAL_ENTIDADE IS NULL THEN 1 ELSE 0 END FROM TBL_ENTIDADES WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '{cnpj}' AND (';' + DS_FILIAL_ENTIDADE + ';') LIKE '%;{Codigo_Filial};%'") = 0

            ' For an existing entity, a new one is returned only when branch validation is enabled
            ' and the branch query yields 0. Otherwise the caller gets Nothing and inserts
            ' nothing.
            If filialEntidadeHabilitada AndAlso filialEntidade Then
                Return CriaEntidade(ConteudoLinha)
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Empty input or "000" is turned into "ISENTO"; any other value is returned unchanged.
    ''' </summary>
    Private Function FormatarInscricaoEstadual(InscricaoEstadual As String) As String

        If InscricaoEstadual = String.Empty Or InscricaoEstadual = "000" Then
            Return "ISENTO"
        Else
            Return InscricaoEstadual
        End If

    End Function

    ''' <summary>
    ''' Builds one title from a "C" line. Fields 1 through 12 are read without a length check, so
    ''' the line needs at least 13 fields; field 13 is optional. Returns Nothing when the title must
    ''' be skipped.
    ''' </summary>
    Private Function ObterLancamento(ByVal ConteudoLinha() As String, ByVal origemDados As Integer, ByRef cd_Cliente As String) As ImportacaoLancamento
        Dim Sql_Count As String = ""
        Dim nomeTabela As String = ""
        Dim tamEstrutura As Integer = 0
        Dim xsJoin As String = ""
        Dim xsCampo As String = ""
        Dim Cd_Filial As Integer = 1
        Dim cd_ClienteRef As String = ""

        '-- Verifica Origem_Dados
        tamEstrutura = 27

        ' Origin 1 uses the receivables table and customer column; any other value uses payables
        ' and the supplier column.
        If origemDados = 1 Then
            nomeTabela = "TBL_FINANCEIRO_TITULOS_ARECEBER"
            cd_ClienteRef = "CD_CLIENTE"
            xsJoin = ""
            xsCampo = "TR.D_Clifor,"

        Else
            nomeTabela = "TBL_FINANCEIRO_TITULOS_APAGAR"
            cd_ClienteRef = "CD_FORNECEDOR"
            xsJoin = ""
            xsCampo = "TR.D_Clifor,"
        End If

        ' Field 12 is used as the branch for the duplicate check only when exactly one matching
        ' branch exists. Otherwise the branch typed on the form is used.
        Dim Cd_Filial_Validacao As Integer = If(ConteudoLinha(12) <> String.Empty AndAlso retornarValorConsulta(Of Integer)($"SELECT COUNT(*) FROM TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = '{Replace(ConteudoLinha(12), "'", "''")}'", 0, False) = 1, ConteudoLinha(12), txt_Filial.Text)
        Dim Cd_ClienteRepository As String = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)($"SELECT CD_ENTIDADE FROM TBL_ENTIDADES WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '{Replace(Trim(ConteudoLinha(1)), "'", "''")}'")
        ' Exiting here returns Nothing and leaves cd_Cliente unchanged.
        If Cd_ClienteRepository = Nothing Then
            Call MsgBox($"Entidade do CPF/CNPJ {ConteudoLinha(1)} Não Localizada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Function
        End If

        Dim filialEntidadeHabilitada As Boolean = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)("SELECT X_VALIDAR_CLIENTES_FILIAL FROM TBL_CONFIGURACOES_PADRAO_SISTEMA")
        ' When branch validation is on, the entity must list the logged branch in
        ' DS_FILIAL_ENTIDADE. When it is off, the code found without the branch filter is used.
        cd_Cliente = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)($"SELECT CD_ENTIDADE FROM TBL_ENTIDADES WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='{Replace(Trim(ConteudoLinha(1)), "'", "''")}' AND (';' + DS_FILIAL_ENTIDADE + ';') LIKE '%;{Codigo_Filial};%'")
        If filialEntidadeHabilitada AndAlso cd_Cliente = Nothing Then
            Call MsgBox($"Entidade {Cd_ClienteRepository} Não Liberada Para A Filial Logada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Function
        End If
        If cd_Cliente = Nothing Then
            cd_Cliente = Cd_ClienteRepository
        End If

        'Validação para importar as Parcelas do Título a Receber (Caso já exista o número do Documento a Idem não irá ser Importado)
        If cmb_IgnorarLancamentosExistentes.Text = "Sim" OrElse retornarValorConsulta(Of Integer)(String.Format("SELECT COUNT(CD_LANCAMENTO) FROM {0} WHERE ({1} = {2}) AND (NR_DOCUMENTO = '{3}') AND (CD_EMPRESA = '{4}') AND (CD_FILIAL = {5})", nomeTabela, cd_ClienteRef, cd_Cliente, Replace(ConteudoLinha(6), "'", "''"), Replace(txt_Empresa.Text, "'", "''"), Cd_Filial_Validacao), 0, False) <= 0 Then

            Dim lancamento As New ImportacaoLancamento()
            lancamento.codigoCliente = CInt(cd_Cliente) 'Cliente ou Fornecedor
            lancamento.numeroDocumento = ConteudoLinha(6)
            lancamento.numeroParcelas = ConteudoLinha(7) 'Valida a Sanfona 
            lancamento.codigoEmpresa = txt_Empresa.Text
            lancamento.codigoFilial = Codigo_Filial
            lancamento.codigoUsuario = Codigo_Usuario
            lancamento.codigoUsuarioAT = Codigo_Usuario
            lancamento.dataAtualizacao = Dt_Atual
            lancamento.dataCadastro = Dt_Atual
            ' codigoOrigemDados always gets the local Cd_Filial, which is 1, not the origemDados
            ' argument.
            lancamento.codigoOrigemDados = Cd_Filial 'Origem dos dados

            If ConteudoLinha.Count > 13 Then
                ' The reference text is cut to 100 characters, the observation to 600 and the
                ' species to 10.
                lancamento.informacaoReferente = Mid(ConteudoLinha(13), 1, 100) 'Informação referente
            End If

            'Valida se realmente é número o código da Carteira
            If IsNumeric(ConteudoLinha(2)) Then
                lancamento.codigoCarteira = ConteudoLinha(2)
            Else
                lancamento.codigoCarteira = txt_Carteira.Text
            End If

            'Valida se realmente é número o código da Forma de pagamento
            If IsNumeric(ConteudoLinha(3)) Then

                lancamento.codigoFormaPagamento = ConteudoLinha(3)
            Else
                lancamento.codigoFormaPagamento = txt_FormaPagamento.Text
            End If

            If IsNumeric(ConteudoLinha(9)) Then
                lancamento.contaContabilCredito = ConteudoLinha(9)
            End If
            If IsNumeric(ConteudoLinha(10)) Then
                lancamento.contaContabilDebito = ConteudoLinha(10)
            End If
            If Not Trim(ConteudoLinha(11)) = "" Then
                lancamento.observacao = Mid(ConteudoLinha(11), 1, 600) '-- Observação
            End If

            'Atribui Espécie Em Tributação de Entrada e Saida
            If Not Trim(ConteudoLinha(12)) = "" Then
                lancamento.descricaoEspecie = Mid(ConteudoLinha(12), 1, 10)
            End If

            If Not txt_TabelaContabil.Text = "" Then
                lancamento.codigoTabelaContabil = txt_TabelaContabil.Text
            End If

            ' Slashes and dots are removed, leaving year-first digits. Characters 7-8 become the
            ' day, 5-6 the month and 1-4 the year, giving dd/mm/yyyy.
            Dim xdtHoje As String = Replace(Replace(ConteudoLinha(4), "/", ""), ".", "") '--//Data Emissão
            Dim xdtVencto As String = Replace(Replace(ConteudoLinha(5), "/", ""), ".", "") '--//Data Vencimento

            Dim JunteUm_Emi As String = Mid(Trim(xdtHoje), 7, 2) + "/" + Mid(Trim(xdtHoje), 5, 2) + "/" + Mid(Trim(xdtHoje), 1, 4)
            Dim JunteUm_Ven As String = Mid(Trim(xdtVencto), 7, 2) + "/" + Mid(Trim(xdtVencto), 5, 2) + "/" + Mid(Trim(xdtVencto), 1, 4)
            ' CDec uses the current culture, so the decimal separator in field 8 must match the
            ' system settings.
            Dim Jvl_Tit As Decimal = CDec(ConteudoLinha(8))

            ' Emission date is also used as the posting date.
            lancamento.dataLancamento = JunteUm_Emi
            lancamento.dataEmissao = JunteUm_Emi
            lancamento.valorTitulo = Jvl_Tit

            Return lancamento
        End If

        Return Nothing

    End Function

#End Region

End Class
