' Imports accounts-receivable data from text files into the database for the import form, in two
' formats. The first reads semicolon-separated records tagged by their first field, sends
' entities, entries and installments to ImportarDados as it goes, and keeps cost breakdowns in a
' list that is inserted in one call at the end. The second reads fixed-width lines and inserts
' each new title and its single installment through ADODB recordsets, between Transacao_Iniciar
' and Transacao_Finalizar. In that path it also runs the accounting and credit-limit procedures
' for each title. The Obter* helpers cut fields at fixed offsets and throw on bad values, which
' ends the whole import at the current line.
Imports System.IO
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Servico
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor.ImportacaoDados
Imports Mivorio.Empresarial.Servico.ImportacaoDados
Imports Mivorio.Empresarial.Enumerador

Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles one semicolon-separated file. A "C" line opens an entry, and the "C2", "D" and "D2"
    ''' lines after it depend on state left by that "C" line. That state is the branch code and the
    ''' flag below, so the order of lines in the file matters.
    ''' </summary>
    Private Sub Importar_Arquivo_ContasReceber()

        Dim rep As New RepositorioBase
        Dim importarDados As New ImportarDados
        ' These values carry over from one line to the next. codigoFilial holds the branch of the
        ' most recent accepted "C" line and is passed to every later "C2", "D" and "D2" line.
        Dim codigoPessoa, codigoFilial As Integer
        ' True only while the latest "C" line produced an entry. Child lines read before any "C"
        ' line, or after a rejected one, are dropped.
        Dim setarCodigoPessoaEFilial As Boolean = False
        ' Cost breakdowns from "C2" and "D2" lines are collected for the whole file. If an
        ' exception happens before the loop ends, none of them are inserted.
        Dim listaDesdobramentoCustos As List(Of ImportacaoDesdobramentoCustos) = New List(Of ImportacaoDesdobramentoCustos)

        ' These checks only flag the control on the error provider. The decision to stop is taken
        ' once, after both fields have been checked.
        If Not IsNumeric(txt_Carteira.Text) Then
            Call Provider_Erro(ErrorProvider, txt_Carteira, "O Código da Carteira é Obrigatório.")
        End If

        If Not IsNumeric(txt_FormaPagamento.Text) Then
            Call Provider_Erro(ErrorProvider, txt_FormaPagamento, "O Código da Forma de Pagamento é Obrigatório.")
        End If

        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Call Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        Dim Linha() As String
        ' Cont is the 1-based number of the line being processed and is quoted in the error
        ' message. ContCaractere counts the "C" lines that produced an entry and is compared with
        ' the count on the "E" trailer.
        Dim Cont As Long = 0
        Dim ContCaractere As Integer = 0
        Dim hrInicio As Date = Now
        Dim strMensagemInclusao As String = String.Empty

        Try
            Call Loading_Inicia()
            Dim noArquivoModelo As TreeNode = New TreeNode
            noArquivoModelo = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)
            TreeView.SelectedNode = noArquivoModelo

            ' The whole file is read into memory with the system's default code page before any row is processed.
            Dim Arquivo() As String = File.ReadAllLines(txt_Caminho_Arquivo.Text, System.Text.Encoding.Default)
            ' One step per file line. Every line advances the bar once at vai_Proximo, including
            ' skipped "A" lines and lines whose tag matches no case.
            ProgressBar.Value = 0
            ProgressBar.Maximum = Arquivo.Length

            For Each dado As String In Arquivo

                ' Fields are split on every semicolon with no quoting. Linha(0) is the record tag,
                ' and a line with an unknown tag just falls through to the progress step.
                Linha = Split(dado.ToString(), ";")
                Cont = Cont + 1

                Select Case Linha(0)

                    Case "A"

                        ' An "A" line creates an entity. The returned code is then passed to
                        ' GerarContaContabil as a client (True), which may do nothing if the
                        ' company setting is off.
                        Dim objImportacaoEntidade As ImportacaoEntidade = ObterEntidade(Linha, 1)

                        If objImportacaoEntidade Is Nothing Then
                            ' Jumps to the progress step so that a line with no entity still
                            ' counts toward the bar.
                            GoTo vai_Proximo
                        End If

                        codigoPessoa = importarDados.inserirEntidade(objImportacaoEntidade, 1)
                        GerarContaContabil(codigoPessoa, True)

                    Case "C"

                        Dim versao = 1
                        Dim objImportacaoLancamento As ImportacaoLancamento = ObterLancamento(Linha, versao, strMensagemInclusao)
                        ' VB string comparison treats Nothing and String.Empty as equal. So if
                        ' ObterLancamento leaves the message empty, the import stops here with no
                        ' success message, and the pending cost breakdowns are not inserted.
                        If strMensagemInclusao = Nothing Then
                            Call Loading_Fim()
                            ProgressBar.Value = 0
                            Exit Sub
                        End If

                        If objImportacaoLancamento IsNot Nothing Then
                            ' An accepted entry raises the trailer counter, makes its branch the
                            ' current one, and opens the way for the child lines that follow.
                            importarDados.inserirLancamento(objImportacaoLancamento, versao, CodigoLancamentoContabil)
                            ContCaractere += 1
                            codigoFilial = objImportacaoLancamento.codigoFilial
                            setarCodigoPessoaEFilial = True
                        Else
                            ' A rejected "C" line closes the way, so its "C2", "D" and "D2" lines
                            ' are ignored until the next accepted "C" line.
                            setarCodigoPessoaEFilial = False
                        End If

                    Case "C2"

                        ' Breakdowns from "C2" lines are tagged with the LancamentoContabil
                        ' origin, and those from "D2" lines with the Parcelas origin. Both use the
                        ' branch of the latest accepted entry.
                        Dim objImportacaoDesdobramentoCustos =
                            carregarDadosDesdobramentoCustos(Linha, 1, OrigemDesdobramentoCusto.LancamentoContabil, codigoFilial, strMensagemInclusao)

                        If objImportacaoDesdobramentoCustos IsNot Nothing AndAlso setarCodigoPessoaEFilial Then
                            listaDesdobramentoCustos.Add(objImportacaoDesdobramentoCustos)
                        End If


                    Case "D"
                        Dim versaoParcela As Integer = 1
                        ' Unlike cost breakdowns, installments are inserted right away, and only
                        ' while the current entry is accepted.
                        Dim objImportacaoLancamentoParcelas As ImportacaoLancamentoParcelas = ObterParcela(Linha, versaoParcela, strMensagemInclusao, codigoFilial)

                        If objImportacaoLancamentoParcelas IsNot Nothing AndAlso setarCodigoPessoaEFilial Then
                            importarDados.inserirParcela(objImportacaoLancamentoParcelas, versaoParcela)
                        End If

                    Case "D2"

                        Dim objImportacaoDesdobramentoCustos =
                            carregarDadosDesdobramentoCustosParcela(Linha, 1, OrigemDesdobramentoCusto.Parcelas, codigoFilial)

                        If objImportacaoDesdobramentoCustos IsNot Nothing AndAlso setarCodigoPessoaEFilial Then
                            listaDesdobramentoCustos.Add(objImportacaoDesdobramentoCustos)
                        End If


                    Case "E"

                        ' VB converts Linha(1) to a number for this comparison. With 12 accepted
                        ' entries, a trailer "E;12" adds the success node and "E;11" adds nothing.
                        ' A non-numeric count raises an exception, which the Catch below handles.
                        If ContCaractere = Linha(1) Then
                            noArquivoModelo = TreeView.Nodes.Add("Arquivo Importado com sucesso! Contas a Receber Cadastrados : " & ContCaractere & " Número de Contas a Receber do Arquivo: " & CDbl(Linha(1)))
                            TreeView.SelectedNode = noArquivoModelo
                        End If

                End Select

vai_Proximo:
                ProgressBar.Value += 1
            Next

            ' All collected breakdowns are inserted in a single call after every line has been
            ' read.
            If listaDesdobramentoCustos.Count > 0 Then
                importarDados.inserirDesdobramentoCustos(listaDesdobramentoCustos)
            End If

            TreeView.Nodes.Add(String.Format("Tempo decorrido: {0}", ObterTempoDecorridoDescritivo(hrInicio)))
            noArquivoModelo = TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            Call Loading_Fim()

            ' Forces the bar to full, because the increments may not have landed exactly on the
            ' maximum.
            ProgressBar.Value = Arquivo.Length
            MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)

            'Status Bar 
            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' The message names the 1-based line where processing stopped. This Catch does not
            ' reset the progress bar or the status text.
            Call Trata_Erros("Erro na Linha: " & Cont & " - " & ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
            Call Loading_Fim()

        End Try

    End Sub

    ''' <summary>
    ''' Reads this company's flag, keyed by Codigo_Empresa. GerarContaContabil does nothing when the
    ''' flag is False.
    ''' </summary>
    Private Function IsGerarContaContabilAutomaticamente() As Boolean
        Dim consulta = String.Format("SELECT X_GERA_CONTA_CTB_AUTOMATICA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = {0}", Codigo_Empresa)
        Return retornarValorConsulta(Of Boolean)(consulta, False, False)
    End Function

    ''' <summary>
    ''' Makes two lookups by entity code, one for the document number and one for the description,
    ''' then picks a generator. A client gets an account either in the current company's plan or in
    ''' every company's plan, depending on the system setting. Any other entity gets a supplier
    ''' account.
    ''' </summary>
    Private Sub GerarContaContabil(ByVal CodigoEntidade As Integer, ByVal tipoCliente As Boolean)

        If IsGerarContaContabilAutomaticamente() = False Then
            Exit Sub
        End If

        ' Writes to the main form's status bar, not to this form's own st_Status.
        frm_Principal.st_Status.Text = "Aguarde... Buscando CNPJ da Entidade"
        Application.DoEvents()

        Dim strConsulta As String = String.Format("SELECT NR_CPFCNPJ FROM TBL_ENTIDADES WHERE CD_ENTIDADE = {0}",
                                                  CodigoEntidade)

        Dim NrCNPJ As String = retornarValorConsulta(Of String)(strConsulta, Nothing, False)

        strConsulta = String.Format("SELECT DS_ENTIDADE FROM TBL_ENTIDADES WHERE CD_ENTIDADE = {0}",
                                                  CodigoEntidade)

        Dim dsEntidade = retornarValorConsulta(Of String)(strConsulta, Nothing, False)

        If tipoCliente = True Then
            If IsCriarContaContabilPlanoTodasEmpresas() = False Then
                Call Gera_Conta_CTB_Clientes(NrCNPJ, dsEntidade, False, CodigoEntidade, Codigo_Empresa, "")
            Else
                Call Gera_Conta_CTB_Clientes_Todas_Empresas(NrCNPJ, dsEntidade, False, CodigoEntidade, "")
            End If
        Else
            Call Gera_Conta_CTB_Fornecedor(NrCNPJ, dsEntidade, False, CodigoEntidade, Codigo_Empresa, "")
        End If

    End Sub

    ''' <summary>
    ''' The function has no declared return type, so the Boolean comes back as Object.
    ''' GerarContaContabil compares it with False.
    ''' </summary>
    Private Function IsCriarContaContabilPlanoTodasEmpresas()
        Return retornarValorConsulta(Of Boolean)("SELECT X_CRIAR_CONTA_CONTABIL_PLANO_TODAS_EMPRESAS FROM SEL_CONFIGURACOES_PADRAO_SISTEMA", False, False)
    End Function

    ''' <summary>
    ''' Obtém o código do cliente presente na linha do arquivo.
    ''' </summary>
    Private Function ObterCodigoCliente(ByVal LinhaArquivo As String) As Long
        ' The client code sits in characters 3 to 17 of the line. Zero or a negative value is
        ' rejected, and any other value must match an entity with X_CLIENTE = 1, or the method
        ' throws.
        Dim codigoCliente As Long = ToLong(LinhaArquivo.Substring(2, 15).Trim(), 0)
        If codigoCliente > 0 Then
            If retornarValorConsulta(Of Boolean)(String.Format("SELECT 1 FROM TBL_ENTIDADES WHERE CD_ENTIDADE = {0} AND X_CLIENTE = 1", codigoCliente), False, False) Then
                Return codigoCliente
            Else
                Throw New Exception(String.Format("Nenhum cliente com o código {0} foi encontrado.", codigoCliente))
            End If
        Else
            Throw New Exception("O código do cliente informado é inválido.")
        End If
    End Function

    ''' <summary>
    ''' Obtém o código da empresa presente na linha do arquivo.
    ''' </summary>
    Private Function ObterCodigoEmpresa(ByVal LinhaArquivo As String) As Long
        ' The company code sits in characters 58 to 61 and must exist in TBL_EMPRESAS.
        Dim codigoEmpresa As Long = ToLong(LinhaArquivo.Substring(57, 4).Trim(), 0)
        If codigoEmpresa > 0 Then
            If retornarValorConsulta(Of Boolean)(String.Format("SELECT 1 FROM TBL_EMPRESAS WHERE CD_EMPRESA = {0}", codigoEmpresa), False, False) Then
                Return codigoEmpresa
            Else
                Throw New Exception(String.Format("Nenhuma empresa com o código {0} foi encontrado.", codigoEmpresa))
            End If
        Else
            Throw New Exception("O código da empresa informado é inválido.")
        End If
    End Function

    ''' <summary>
    ''' Obtém o código da filial presente na linha do arquivo.
    ''' </summary>
    Private Function ObterCodigoFilial(ByVal LinhaArquivo As String) As Long
        ' The branch code sits in characters 62 to 65 and must exist in TBL_EMPRESAS_FILIAIS.
        Dim codigoFilial As Long = ToLong(LinhaArquivo.Substring(61, 4).Trim(), 0)
        If codigoFilial > 0 Then
            If retornarValorConsulta(Of Boolean)(String.Format("SELECT 1 FROM TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = {0}", codigoFilial), False, False) Then
                Return codigoFilial
            Else
                Throw New Exception(String.Format("Nenhuma filial com o código {0} foi encontrado.", codigoFilial))
            End If
        Else
            Throw New Exception("O código da filial informado é inválido.")
        End If
    End Function

    ''' <summary>
    ''' Obtém a data de emissão presente na linha do arquivo.
    ''' </summary>
    Private Function ObterDataEmissao(ByVal LinhaArquivo As String) As Date
        ' The issue date is eight digits from character 72, in day, month, four-digit year order.
        Return ObterData(LinhaArquivo.Substring(71, 8))
    End Function

    ''' <summary>
    ''' Obtém a data de vencimento presente na linha do arquivo.
    ''' </summary>
    Private Function ObterDataVencimento(ByVal LinhaArquivo As String) As Date
        ' The due date is the next eight digits, from character 80, in the same order.
        Return ObterData(LinhaArquivo.Substring(79, 8))
    End Function

    ''' <summary>
    ''' Obtém a data presente na string informada.
    ''' </summary>
    Private Function ObterData(ByVal Data As String) As Date
        Try
            ' The digits are rearranged into day/month/year with slashes, and CDate parses that
            ' text using the current culture.
            Return CDate(String.Format("{0}/{1}/{2}", Data.Substring(0, 2), Data.Substring(2, 2), Data.Substring(4, 4)))
        Catch excecao As Exception
            ' Any parse failure, including a string too short to cut, is replaced by this fixed
            ' message, and the original exception is lost.
            Throw New Exception("A data de emissão informada é inválida.")
        End Try
    End Function

    ''' <summary>
    ''' Obtém o número do documento presente na linha do arquivo.
    ''' </summary>
    Private Function ObterNumeroDocumento(ByVal LinhaArquivo As String) As String
        ' The document number is characters 38 to 57, trimmed. A blank field throws.
        Dim numeroDocumento As String = LinhaArquivo.Substring(37, 20).Trim()
        If Not numeroDocumento.Equals("") Then
            Return numeroDocumento
        Else
            Throw New Exception("O número do documento informado é inválido.")
        End If
    End Function

    ''' <summary>
    ''' Obtém o valor do título presente na linha do arquivo.
    ''' </summary>
    Private Function ObterValorTitulo(ByVal LinhaArquivo As String) As Double
        ' Thirteen whole-number digits from character 99 are joined by a comma to two decimal
        ' digits from character 112. For example, "0000000001234" and "56" give
        ' "0000000001234,56", which reads as 1234.56 with a comma decimal separator. Zero and
        ' negative results are rejected with different messages.
        Dim valorTitulo As Double = ToDouble(String.Format("{0},{1}", LinhaArquivo.Substring(98, 13), LinhaArquivo.Substring(111, 2)), -1)
        If valorTitulo > 0 Then
            Return valorTitulo
        ElseIf valorTitulo = 0 Then
            Throw New Exception("O valor Do título deve ser superior a zero.")
        Else
            Throw New Exception("O valor Do título informado é inválido.")
        End If
    End Function

    ''' <summary>
    ''' Processo de geração de contabilização do lançamento informado.
    ''' </summary>
    Private Sub GerarContabilizacao(ByVal CodigoLancamento As Long)
        st_Status.Text = "Gerando Lançamentos Contabeis."
        Application.DoEvents()
        ' The branch comes from the txt_Filial field, not from the line. CLng throws on a
        ' non-numeric field, and in the caller that cancels the transaction.
        CnBanco.Execute(String.Format("SP_CONTABIL_CONTABILIZAR {0}, 7, {1}, 1, 1", CodigoLancamento, CLng(txt_Filial.Text)))
    End Sub

    ''' <summary>
    ''' Processo de geração de limite de crédito do cliente informado com base no lançamento informado.
    ''' </summary>
    Private Sub GerarLimiteCredito(ByVal CodigoLancamento As Long, ByVal CodigoCliente As Long)
        st_Status.Text = "Aguarde... Gerando Limite de Crédito."
        Application.DoEvents()
        ' Passes the entry, the logged-in user and the client to the credit-limit procedure.
        CnBanco.Execute(String.Format("SP_GERA_LIMITE_CREDITO {0}, 2, 0, 0, {1}, {2}", CodigoLancamento, Codigo_Usuario, CodigoCliente))
    End Sub

    ''' <summary>
    ''' Handles the fixed-width file. Each line is one title with one installment. Lines whose
    ''' client, branch, document and "RD" kind already exist are skipped. One failure cancels
    ''' everything done since Transacao_Iniciar.
    ''' </summary>
    Private Sub ImportarArquivoContasReceberReembolsoDespesas()
        If Not IsNumeric(txt_Carteira.Text) Then
            Call Provider_Erro(ErrorProvider, txt_Carteira, "O Código da Carteira é Obrigatório.")
        End If
        If Not IsNumeric(txt_FormaPagamento.Text) Then
            Call Provider_Erro(ErrorProvider, txt_FormaPagamento, "O Código da Forma de Pagamento é Obrigatório.")
        End If
        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Call Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        'Lê todas as linhas do arquivo
        Dim Arquivo() As String
        Try
            ' Read errors are reported before any transaction or loading screen starts, so there
            ' is nothing to undo here.
            Arquivo = File.ReadAllLines(txt_Caminho_Arquivo.Text, System.Text.Encoding.Default)
        Catch excecao As Exception
            Call Trata_Erros(String.Format("Erro ao ler o arquivo.{0}{1}{2}Natureza Do Evento: {3}", vbNewLine, excecao.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), Me.Name)
            Exit Sub
        End Try
        Dim qtdeLinhasArquivo As Long = Arquivo.Length
        If qtdeLinhasArquivo = 0 Then
            MsgBox("O arquivo informado não possui dados para importação.", MsgBoxStyle.Information, My.Application.Info.Title)
            Exit Sub
        End If

        Dim hrInicio As Date = Now
        Dim numLinhaAtual As Long = 0
        'Recordset que contém as contas a receber a serem incluídas.
        Dim regTitulosAReceber As New ADODB.Recordset
        'Recordset que contém as parcelas de contas a receber a serem incluídas.
        Dim regTitulosAReceberParcelas As New ADODB.Recordset
        'Quantidade de registros preparados para inclusão.
        Dim qtdeConRecPreparadas As Long = 0

        ' Client-side cursors let RecordCount give the real row count after Open, which is how the
        ' existence checks below work.
        regTitulosAReceber.ActiveConnection = CnBanco
        regTitulosAReceber.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        regTitulosAReceberParcelas.ActiveConnection = CnBanco
        regTitulosAReceberParcelas.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Try
            ' The transaction spans the whole file, so the titles are committed together at
            ' Transacao_Finalizar or discarded together on error.
            Call Transacao_Iniciar(Me)
            Call Loading_Inicia()
            TreeView.SelectedNode = TreeView.Nodes.Add(String.Format("Informações Arquivo: {0}", txt_Caminho_Arquivo.Text))

            ProgressBar.Value = 0
            ProgressBar.Maximum = qtdeLinhasArquivo
            'Percorre as linhas do arquivo
            For Each linhaArquivo As String In Arquivo
                numLinhaAtual += 1
                'Consulta a conta a receber com base na linha atual
                st_Status.Text = "Aguarde... Pesquisando Contas a Receber."
                Application.DoEvents()
                ' These three fields are checked before the existence query. An invalid code or a
                ' blank document aborts the whole import, even if the title already exists.
                Dim codigoCliente As Long = ObterCodigoCliente(linhaArquivo)
                Dim codigoFilial As Long = ObterCodigoFilial(linhaArquivo)
                ' The kind is always "RD" here. It is used both in the duplicate check and in the
                ' new row.
                Dim codigoEspecie As String = "RD"
                Dim numeroDocumento As String = ObterNumeroDocumento(linhaArquivo)
                ' Single quotes in the document number are doubled so it stays one SQL string
                ' literal.
                Dim consulta As String = String.Format("SELECT * FROM TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_CLIENTE = {0} AND CD_FILIAL = {1} AND NR_DOCUMENTO = '{2}' AND DS_ESPECIE = '{3}'", codigoCliente, codigoFilial, numeroDocumento.Replace("'", "''"), codigoEspecie)
                regTitulosAReceber.Open(consulta, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                ' When a matching title exists, nothing is written for this line and the counter
                ' is not raised.
                If regTitulosAReceber.RecordCount <= 0 Then
                    ' The counter is raised before the field checks, but if one of them throws,
                    ' the whole transaction is canceled anyway.
                    qtdeConRecPreparadas += 1
                    st_Status.Text = "Aguarde... Validando Informações."
                    Application.DoEvents()
                    'Obtem as informações que serão incluídas no contas a receber
                    Dim codigoEmpresa As Long = ObterCodigoEmpresa(linhaArquivo)
                    ' A single server timestamp fills both the creation and the update date of the
                    ' title and of its installment.
                    Dim DataAtual As Date = Busca_DataHora_Servidor(4)
                    Dim dataEmissao As Date = ObterDataEmissao(linhaArquivo)
                    Dim dataVencimento As Date = ObterDataVencimento(linhaArquivo)
                    ' Notes are characters 181 to 240. Any line shorter than 240 characters throws
                    ' here when its title is new.
                    Dim obsTitulo As String = linhaArquivo.Substring(180, 60).Trim()
                    Dim valorTitulo As Double = ObterValorTitulo(linhaArquivo)
                    'Efetua a inclusão do título a receber
                    st_Status.Text = "Aguarde... Gravando Contas a Receber."
                    Application.DoEvents()
                    regTitulosAReceber.AddNew()
                    ' Portfolio and payment method come from the form fields, so every title in
                    ' the file gets the same values.
                    regTitulosAReceber.Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                    regTitulosAReceber.Fields("CD_CLIENTE").Value = codigoCliente
                    regTitulosAReceber.Fields("CD_EMPRESA").Value = codigoEmpresa
                    regTitulosAReceber.Fields("CD_FILIAL").Value = codigoFilial
                    regTitulosAReceber.Fields("CD_FORMA_PAGAMENTO").Value = txt_FormaPagamento.Text
                    regTitulosAReceber.Fields("CD_ORIGEM_DADOS").Value = 1
                    regTitulosAReceber.Fields("CD_USUARIO").Value = Codigo_Usuario
                    regTitulosAReceber.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                    regTitulosAReceber.Fields("DS_ESPECIE").Value = codigoEspecie
                    regTitulosAReceber.Fields("DT_ATUALIZACAO").Value = DataAtual
                    regTitulosAReceber.Fields("DT_CADASTRO").Value = DataAtual
                    regTitulosAReceber.Fields("DT_EMISSAO").Value = dataEmissao
                    ' The entry date is set equal to the issue date.
                    regTitulosAReceber.Fields("DT_LANCAMENTO").Value = dataEmissao
                    regTitulosAReceber.Fields("NR_DOCUMENTO").Value = numeroDocumento
                    regTitulosAReceber.Fields("NR_PARCELAS").Value = 1
                    regTitulosAReceber.Fields("VL_PARCELA_ORIGINAL").Value = valorTitulo
                    regTitulosAReceber.Fields("VL_PARCELA_ORIGINAL_BAIXA_TITULOS").Value = valorTitulo
                    regTitulosAReceber.Fields("VL_SALDO_ORIGINAL_BAIXA_TITULOS").Value = valorTitulo
                    regTitulosAReceber.Fields("VL_TITULO").Value = valorTitulo
                    regTitulosAReceber.Fields("VL_TITULO_ORIGINAL").Value = valorTitulo
                    ' A blank note is stored as NULL, not as an empty string.
                    If obsTitulo.Equals("") Then
                        regTitulosAReceber.Fields("DS_OBS").Value = System.DBNull.Value
                    Else
                        regTitulosAReceber.Fields("DS_OBS").Value = obsTitulo
                    End If
                    regTitulosAReceber.Update()
                    'Inclusão da parcela
                    Dim codigoLancamento As Long = regTitulosAReceber.Fields("CD_LANCAMENTO").Value
                    ' Both procedures run before the installment row is inserted, inside the same
                    ' transaction.
                    GerarContabilizacao(codigoLancamento)
                    GerarLimiteCredito(codigoLancamento, codigoCliente)
                    st_Status.Text = "Aguarde... Pesquisando Parcelas do Contas a Receber."
                    Application.DoEvents()
                    consulta = String.Format("SELECT * FROM TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = {0} AND NR_PARCELA = 1", codigoLancamento)
                    regTitulosAReceberParcelas.Open(consulta, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    ' The installment is inserted only when no installment 1 exists yet for this
                    ' entry. Its due date and balances come from the line.
                    If regTitulosAReceberParcelas.RecordCount <= 0 Then
                        st_Status.Text = "Aguarde... Gravando Parcelas do Contas a Receber."
                        Application.DoEvents()
                        regTitulosAReceberParcelas.AddNew()
                        regTitulosAReceberParcelas.Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                        regTitulosAReceberParcelas.Fields("CD_LANCAMENTO").Value = codigoLancamento
                        regTitulosAReceberParcelas.Fields("CD_USUARIO").Value = Codigo_Usuario
                        regTitulosAReceberParcelas.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                        regTitulosAReceberParcelas.Fields("DT_ATUALIZACAO").Value = DataAtual
                        regTitulosAReceberParcelas.Fields("DT_CADASTRO").Value = DataAtual
                        regTitulosAReceberParcelas.Fields("DT_VENCIMENTO").Value = dataVencimento
                        regTitulosAReceberParcelas.Fields("NR_PARCELA").Value = 1
                        regTitulosAReceberParcelas.Fields("VL_PARCELA").Value = valorTitulo
                        regTitulosAReceberParcelas.Fields("VL_PARCELA_ORIGINAL").Value = valorTitulo
                        regTitulosAReceberParcelas.Fields("VL_PARCELA_ORIGINAL_BAIXA_TITULOS").Value = valorTitulo
                        regTitulosAReceberParcelas.Fields("VL_SALDO").Value = valorTitulo
                        regTitulosAReceberParcelas.Fields("VL_SALDO_ORIGINAL_BAIXA_TITULOS").Value = valorTitulo
                        regTitulosAReceberParcelas.Fields("VL_TITULO_ORIGINAL").Value = valorTitulo
                        regTitulosAReceberParcelas.Update()
                    End If
                    ' Each recordset is closed on every pass because ADO cannot Open a recordset
                    ' that is already open.
                    regTitulosAReceberParcelas.Close()
                End If
                regTitulosAReceber.Close()
                'Atualiza a barra de progresso
                ProgressBar.Value += 1
            Next
            'Grava no banco as alterações
            Call Transacao_Finalizar(Me)

            TreeView.Nodes.Add("Arquivo Importado com sucesso!")
            ' The two counts differ by the number of skipped lines. For example, 10 file lines
            ' with 3 existing titles report 7 and 10.
            TreeView.Nodes.Add(String.Format("Contas a Receber Cadastradas : {0}", qtdeConRecPreparadas))
            TreeView.Nodes.Add(String.Format("Contas a Receber do Arquivo: {0}", qtdeLinhasArquivo))
            TreeView.Nodes.Add(String.Format("Tempo decorrido: {0}", ObterTempoDecorridoDescritivo(hrInicio)))

            Call Loading_Fim()
            MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)

        Catch excecao As Exception
            ' An exception can leave either recordset open, so each one is checked before Close,
            ' after the transaction is canceled.
            Call Transacao_Cancelar(Me)
            Call Loading_Fim()
            If regTitulosAReceber.State = ADODB.ObjectStateEnum.adStateOpen Then
                regTitulosAReceber.Close()
            End If
            If regTitulosAReceberParcelas.State = ADODB.ObjectStateEnum.adStateOpen Then
                regTitulosAReceberParcelas.Close()
            End If
            TreeView.Nodes.Add("Operação Concluída com Erro.")
            TreeView.Nodes.Add(String.Format("Tempo decorrido: {0}", ObterTempoDecorridoDescritivo(hrInicio)))
            ' numLinhaAtual is the 1-based number of the line being processed when the failure
            ' occurred.
            Trata_Erros(String.Format("Erro na Linha:  {0}{1}{2}{3}Natureza Do Evento: {4}", numLinhaAtual, vbNewLine, excecao.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), Me.Name)
        End Try
        ' Runs after both success and failure, resetting the bar and the status for the next
        ' import.
        ProgressBar.Value = 0
        st_Status.Text = "Pronto."
        Application.DoEvents()
    End Sub

End Class
