' Builds installment and cost-split objects from rows of an import file that are already split
' into columns. Origin 1 means receivable titles and any other origin means payable titles. Each
' builder first finds the title by document number, the company in txt_Empresa and the branch. It
' returns Nothing when no title matches or the row is already imported, so the caller can skip
' that row. For payable installments, BuscarCodigoBancoFornecedor looks up the supplier's bank
' account and InserirContaFornecedor adds it when it is missing. Dates arrive as year-first digits
' and are rebuilt as day/month/year text.
Imports nMivorio.Configuracoes
Imports Mivorio.Empresarial.Entidades
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor.ImportacaoDados
Imports Mivorio.Empresarial.Enumerador
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.DBO.Empresarial

Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form


#Region "PARCELAS"

    ''' <summary>
    ''' Returns Nothing when the customer code is empty, when no title matches, or when the
    ''' installment already exists. Column 1 is the document number, 2 the installment number, 3 the
    ''' due date and 4 the value. Columns 5 to 7 are the bank number, agency and account for
    ''' payables.
    ''' </summary>
    Private Function ObterParcela(conteudoLinha As String(), origemDados As Integer, Cd_Cliente As String, codigoFilial As Integer) As Object
        If Cd_Cliente = "" Then Exit Function

        ' Origin 1 selects receivables and any other value selects payables, but the bank-account
        ' step below runs only for origin 2.
        Dim OPCAO_Recebimento As Integer = 1
        Dim DS_Coluna As String
        Dim NM_Tabela As String
        ' Column 5 is optional. A shorter row gives an empty code, which fails the numeric test
        ' below, so columns 6 and 7 are not read.
        Dim CodigoContaCorrente As String = If(conteudoLinha.Length > 5, conteudoLinha(5), "")

        If origemDados = OPCAO_Recebimento Then
            DS_Coluna = "CD_CLIENTE"
            NM_Tabela = "TBL_FINANCEIRO_TITULOS_ARECEBER"
        Else
            DS_Coluna = "CD_FORNECEDOR"
            NM_Tabela = "TBL_FINANCEIRO_TITULOS_APAGAR"
        End If

        ' With "Sim", the highest matching title code is taken and the installment duplicate check
        ' below is skipped.
        Dim colunaCodigoTitulo As String = If(cmb_IgnorarLancamentosExistentes.Text = "Sim", "MAX(CD_LANCAMENTO)", "CD_LANCAMENTO")
        Dim CodigoTitulo As Long = retornarValorConsulta(Of Long)($"SELECT {colunaCodigoTitulo} FROM {NM_Tabela} WHERE NR_DOCUMENTO = '{conteudoLinha(1).Replace("'", "''")}' AND CD_EMPRESA = {txt_Empresa.Text} AND {DS_Coluna} = {Cd_Cliente} AND CD_FILIAL = {codigoFilial}", 0L, False)

        ' OrElse short-circuits, so the COUNT query runs only when the option is not "Sim". A
        ' title code of 0 always leads to Nothing.
        If (cmb_IgnorarLancamentosExistentes.Text = "Sim" OrElse retornarValorConsulta(Of Integer)($"SELECT COUNT(CD_LANCAMENTO) FROM {NM_Tabela}_PARCELAS WHERE (CD_LANCAMENTO = {CodigoTitulo}) AND NR_PARCELA = '{conteudoLinha(2).Replace("'", "''")}'", 0, False) <= 0) AndAlso CodigoTitulo <> 0 Then

            Dim Parcela As New ImportacaoLancamentoParcelas
            Dim TT_Aux As String
            ' Slashes and dots are removed, then characters 7-8, 5-6 and 1-4 are taken, so
            ' yyyy/mm/dd or yyyy.mm.dd becomes dd/mm/yyyy.
            TT_Aux = Replace(Replace(conteudoLinha(3), "/", ""), ".", "")
            Dim TT_DT_Vencimento As String = Mid(Trim(TT_Aux), 7, 2) & "/" & Mid(Trim(TT_Aux), 5, 2) & "/" & Mid(Trim(TT_Aux), 1, 4)

            Parcela.codigoLancamento = CodigoTitulo
            Parcela.numeroParcela = conteudoLinha(2)
            Parcela.dataVencimento = TT_DT_Vencimento
            Parcela.valorParcela = Trim(conteudoLinha(4))
            Parcela.codigoUsuario = Codigo_Usuario
            Parcela.codigoUsuarioAT = Codigo_Usuario
            Parcela.dataCadastro = Dt_Atual
            Parcela.dataAtualizacao = Dt_Atual

            If IsNumeric(Trim(CodigoContaCorrente)) AndAlso origemDados = 2 Then
                ' The result is the CD_ID of the supplier's matching account. It is 0 when none
                ' matches or the lookup fails.
                Dim banco As Integer = BuscarCodigoBancoFornecedor(conteudoLinha, Cd_Cliente)

                Parcela.agencia = conteudoLinha(6)
                Parcela.conta = conteudoLinha(7)

                If banco <> 0 Then
                    Parcela.banco = banco
                Else
                    ' banco briefly holds the CD_BACEN for the bank number because
                    ' InserirContaFornecedor writes it into CD_BACEN. The lookup afterwards
                    ' replaces it with the new account's CD_ID.
                    Parcela.banco = Busca_Campo_Tabela(Name, "CD_BACEN", "TBL_FINANCEIRO_CONTA_CORRENTE_BACEN", $"NR_BANCO = '{conteudoLinha(5).Replace("'", "''")}'", "")
                    InserirContaFornecedor(Parcela, Cd_Cliente)

                    Parcela.banco = BuscarCodigoBancoFornecedor(conteudoLinha, Cd_Cliente)
                End If
            End If

            Return Parcela
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Bank number, agency and account are each converted with CLng, so leading zeros do not
    ''' matter: "0123" and "123" compare equal. A non-numeric column throws inside the Try, the
    ''' error is reported, and the function returns 0, which the caller treats as no account found.
    ''' </summary>
    Private Function BuscarCodigoBancoFornecedor(ByVal conteudoLinha As String(), ByVal codigoCliente As String) As Integer
        Try
            Dim consultaSQL As New Text.StringBuilder()
            consultaSQL.AppendLine("SELECT TBL_ANALISE_CREDITO_CONTAS.CD_ID")
            consultaSQL.AppendLine("FROM TBL_ANALISE_CREDITO_CONTAS ")
            consultaSQL.AppendLine("INNER JOIN TBL_FINANCEIRO_CONTA_CORRENTE_BACEN ON TBL_ANALISE_CREDITO_CONTAS.CD_BACEN = TBL_FINANCEIRO_CONTA_CORRENTE_BACEN.CD_BACEN")
            consultaSQL.AppendLine("INNER JOIN TBL_ENTIDADES ON TBL_ANALISE_CREDITO_CONTAS.CD_ENTIDADE = TBL_ENTIDADES.CD_ENTIDADE")
            consultaSQL.AppendLine($"WHERE (TBL_ANALISE_CREDITO_CONTAS.CD_ENTIDADE = '{codigoCliente}')")
            consultaSQL.AppendLine($"AND (TBL_FINANCEIRO_CONTA_CORRENTE_BACEN.NR_BANCO = {CLng(conteudoLinha(5))})")
            consultaSQL.AppendLine($"AND (TBL_ANALISE_CREDITO_CONTAS.NR_AGENCIA = {CLng(conteudoLinha(6))})")
            consultaSQL.AppendLine($"AND (TBL_ANALISE_CREDITO_CONTAS.NR_CONTA = {CLng(conteudoLinha(7))}) ")

            Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(consultaSQL.ToString())
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Function

    ''' <summary>
    ''' conteudoLinha is the installment. Its banco must already hold a CD_BACEN, and its agency and
    ''' account must be numeric. Manager and telephone get fixed placeholder values, and the three
    ''' dates are server time in the sortable "s" format. Errors are reported and not rethrown.
    ''' </summary>
    Private Sub InserirContaFornecedor(ByVal conteudoLinha As ImportacaoLancamentoParcelas, ByVal codigoCliente As String)
        Try
            Dim consultaSQL As New Text.StringBuilder(215)
            consultaSQL.AppendLine("INSERT INTO TBL_ANALISE_CREDITO_CONTAS(CD_ENTIDADE,     CD_USUARIO,       CD_USUARIOAT,     CD_BACEN,            DS_GERENTE,       NR_TELEFONE, NR_AGENCIA, NR_CONTA, DT_ABERTURA, DT_CADASTRO, DT_ATUALIZACAO, NR_DV, NR_MODALIDADE_PAGAMENTO)")
            consultaSQL.AppendLine($"VALUES                               ({codigoCliente}, {Codigo_Usuario}, {Codigo_Usuario}, {conteudoLinha.banco}, 'NÃO INFORMADO',   '0',        {CLng(conteudoLinha.agencia)}, {CLng(conteudoLinha.conta)}, '{Busca_DataHora_Servidor(4).ToString("s")}', '{Busca_DataHora_Servidor(4).ToString("s")}', '{Busca_DataHora_Servidor(4).ToString("s")}', NULL, NULL )")

            RepositorioBaseEmpresarial.ObterInstancia.Query(consultaSQL.ToString())
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "DADOS DESDOBRAMENTOS CUSTOS"

    ''' <summary>
    ''' Column layout: 1 document, 2 branch for the split, 3 management account, 4 cost centre, 5
    ''' vehicle, 6 work, 7 collaborator, 8 entry date, 9 competence, 10 optional payment date, 11
    ''' percentage, 12 value, 13 observation. Returns Nothing when no title matches or the title
    ''' already has a split of this origin.
    ''' </summary>
    Private Function carregarDadosDesdobramentoCustos(conteudoLinha As String(), origemDados As Integer, origemDesdobramento As OrigemDesdobramentoCusto, codigoFilial As Integer, codigoEntidade As Integer) As Object
        ' Apostrophes are removed and at most 9 characters are kept. When the result is not empty
        ' it becomes the split's branch, although the title lookup still uses codigoFilial.
        Dim codigoFilialDesdobramento As String = Mid(Trim(conteudoLinha(2)).Replace("'", ""), 1, 9)
        Dim codigoLancamento As String = "0"
        Dim dtAux As String = String.Empty

        Dim ImpDesdCusto As New ImportacaoDesdobramentoCustos
        Dim nomeTabelaBanco As String = ""
        Dim colunaEntidade As String = ""

        If origemDados = 1 Then
            nomeTabelaBanco = "TBL_FINANCEIRO_TITULOS_ARECEBER"
            colunaEntidade = "CD_CLIENTE"
        Else
            nomeTabelaBanco = "TBL_FINANCEIRO_TITULOS_APAGAR"
            colunaEntidade = "CD_FORNECEDOR"
        End If

        ' Unlike the installment version, this lookup also filters by the entity column, so a
        ' document number shared by two entities finds only this entity's title.
        codigoLancamento = Busca_Campo_Tabela("frm_Importar_Dados", "CD_LANCAMENTO", $"{nomeTabelaBanco}", $"NR_DOCUMENTO = '{conteudoLinha(1).Replace("'", "''")}' AND CD_EMPRESA = {txt_Empresa.Text} AND CD_FILIAL = {codigoFilial} AND {colunaEntidade} = {codigoEntidade}", "")

        If codigoLancamento = "" Then Exit Function
        ' A title that already has any split of this origin in TBL_CUSTOS_DESDOBRADOS makes the
        ' row be skipped.
        If retornarValorConsulta(Of Integer)($"SELECT COUNT(CD_LANCAMENTO) FROM TBL_CUSTOS_DESDOBRADOS WHERE CD_LANCAMENTO = {codigoLancamento} AND CD_ORIGEM = {CInt(origemDesdobramento)} ", 0, False) > 0 Then Exit Function

        If origemDados = 1 Then
            ImpDesdCusto.nomeFormulario = "frm_Financeiro_Titulos_AReceber"
        Else
            ImpDesdCusto.nomeFormulario = "frm_Financeiro_Titulos_APagar"
        End If

        ImpDesdCusto.codigoLancamento = codigoLancamento
        ImpDesdCusto.numeroDocumento = conteudoLinha(1)
        ImpDesdCusto.codigoEmpresa = txt_Empresa.Text
        ImpDesdCusto.codigoFilial = If(Not codigoFilialDesdobramento = String.Empty, codigoFilialDesdobramento, codigoFilial)

        If conteudoLinha(3) <> "" Then
            ImpDesdCusto.codigoContaGerencial = conteudoLinha(3)
        Else
            ImpDesdCusto.codigoContaGerencial = Nothing

        End If

        ImpDesdCusto.codigoCentroCusto = conteudoLinha(4)

        If conteudoLinha(5) <> "" Then
            ImpDesdCusto.codigoVeiculo = conteudoLinha(5)
        Else
            ImpDesdCusto.codigoVeiculo = Nothing
        End If
        If conteudoLinha(6) <> "" Then
            ImpDesdCusto.codigoObra = conteudoLinha(6)
        Else
            ImpDesdCusto.codigoObra = Nothing
        End If
        If conteudoLinha(7) <> "" Then
            ImpDesdCusto.codigoColaborador = conteudoLinha(7)
        Else
            ImpDesdCusto.codigoColaborador = Nothing
        End If

        dtAux = Replace(Replace(conteudoLinha(8), "/", ""), ".", "")
        ImpDesdCusto.dataLancamento = Mid(Trim(dtAux), 7, 2) & "/" & Mid(Trim(dtAux), 5, 2) & "/" & Mid(Trim(dtAux), 1, 4)
        dtAux = Replace(Replace(conteudoLinha(9), "/", ""), ".", "")
        ' Competence keeps only month and year: yyyymm becomes mm/yyyy.
        ImpDesdCusto.dataCompetencia = Mid(Trim(dtAux), 5, 2) & "/" & Mid(Trim(dtAux), 1, 4)

        If conteudoLinha(10) <> "" Then
            dtAux = Replace(Replace(conteudoLinha(10), "/", ""), ".", "")
            ImpDesdCusto.dataPagamento = Mid(Trim(dtAux), 7, 2) & "/" & Mid(Trim(dtAux), 5, 2) & "/" & Mid(Trim(dtAux), 1, 4)
        Else
            ImpDesdCusto.dataPagamento = Nothing
        End If
        ImpDesdCusto.dataCadastro = Dt_Atual
        ImpDesdCusto.dataAtualizacao = Dt_Atual

        Dim vlTitulo As String = Busca_Campo_Tabela("frm_Importar_Dados", "VL_TITULO", $"{nomeTabelaBanco}", $"CD_LANCAMENTO = {codigoLancamento} AND CD_EMPRESA = {txt_Empresa.Text} AND CD_FILIAL = {codigoFilial} ", "")

        ' A percentage takes priority and the value is derived from VL_TITULO. Otherwise the value
        ' gives the percentage. For a title of 1000, 25 percent gives 250, and a value of 250
        ' gives 25.
        If conteudoLinha(11) <> "" Then
            ImpDesdCusto.percentualCusto = conteudoLinha(11)
            ImpDesdCusto.valorCusto = (CDbl(vlTitulo) * (ImpDesdCusto.percentualCusto / 100))
        Else
            ImpDesdCusto.valorCusto = conteudoLinha(12)
            ImpDesdCusto.percentualCusto = (ImpDesdCusto.valorCusto / CDbl(vlTitulo)) * 100
        End If

        ImpDesdCusto.observacao = conteudoLinha(13)
        ImpDesdCusto.codigoUsuario = Codigo_Usuario
        ImpDesdCusto.codigoUsuarioAT = Codigo_Usuario
        ImpDesdCusto.origem = origemDesdobramento

        Return ImpDesdCusto
    End Function

    ''' <summary>
    ''' Works like the title-level split, but per installment. Column 2 is the installment number,
    ''' column 3 is not read, and the later fields shift by one, ending with the observation in
    ''' column 14. The title lookup does not filter by entity, and the branch is always
    ''' codigoFilial.
    ''' </summary>
    Private Function carregarDadosDesdobramentoCustosParcela(conteudoLinha As String(), origemDados As Integer, origemDesdobramento As OrigemDesdobramentoCusto, codigoFilial As Integer) As Object
        Dim codigoLancamento As String = "0"
        Dim dtAux As String = String.Empty

        Dim ImpDesdCusto As New ImportacaoDesdobramentoCustos
        Dim nomeTabelaBanco As String = ""

        If origemDados = 1 Then
            nomeTabelaBanco = "TBL_FINANCEIRO_TITULOS_ARECEBER"
        Else
            nomeTabelaBanco = "TBL_FINANCEIRO_TITULOS_APAGAR"
        End If

        codigoLancamento = Busca_Campo_Tabela("frm_Importar_Dados", "CD_LANCAMENTO", $"{nomeTabelaBanco}", "NR_DOCUMENTO = '" & conteudoLinha(1).Replace("'", "''") & "' AND CD_EMPRESA =" & txt_Empresa.Text & " AND CD_FILIAL = " & codigoFilial, "")

        If codigoLancamento = "" Then Exit Function
        ' The duplicate check includes the installment number, so the title's other installments
        ' can still be split.
        If retornarValorConsulta(Of Integer)($"SELECT COUNT(CD_LANCAMENTO) FROM TBL_CUSTOS_DESDOBRADOS WHERE CD_LANCAMENTO = {codigoLancamento} AND CD_ORIGEM = {CInt(origemDesdobramento)} AND NR_PARCELA = '{conteudoLinha(2).Replace("'", "''")}' ", 0, False) > 0 Then Exit Function

        If origemDados = 1 Then
            ImpDesdCusto.nomeFormulario = "frm_Financeiro_Titulos_AReceber_Parcelas"
        Else
            ImpDesdCusto.nomeFormulario = "frm_Financeiro_Titulos_APagar_Parcelas"
        End If

        ImpDesdCusto.codigoLancamento = codigoLancamento
        ImpDesdCusto.numeroDocumento = conteudoLinha(1)
        ImpDesdCusto.numeroParcela = conteudoLinha(2)
        ImpDesdCusto.codigoEmpresa = txt_Empresa.Text
        ImpDesdCusto.codigoFilial = codigoFilial

        If conteudoLinha(4) <> "" Then
            ImpDesdCusto.codigoContaGerencial = conteudoLinha(4)
        Else
            ImpDesdCusto.codigoContaGerencial = Nothing
        End If

        ImpDesdCusto.codigoCentroCusto = conteudoLinha(5)

        If conteudoLinha(6) <> "" Then
            ImpDesdCusto.codigoVeiculo = conteudoLinha(6)
        Else
            ImpDesdCusto.codigoVeiculo = Nothing
        End If
        If conteudoLinha(7) <> "" Then
            ImpDesdCusto.codigoObra = conteudoLinha(7)
        Else
            ImpDesdCusto.codigoObra = Nothing
        End If
        If conteudoLinha(8) <> "" Then
            ImpDesdCusto.codigoColaborador = conteudoLinha(8)
        Else
            ImpDesdCusto.codigoColaborador = Nothing
        End If

        dtAux = Replace(Replace(conteudoLinha(9), "/", ""), ".", "")
        ImpDesdCusto.dataLancamento = Mid(Trim(dtAux), 7, 2) & "/" & Mid(Trim(dtAux), 5, 2) & "/" & Mid(Trim(dtAux), 1, 4)

        dtAux = Replace(Replace(conteudoLinha(10), "/", ""), ".", "")
        ImpDesdCusto.dataCompetencia = Mid(Trim(dtAux), 5, 2) & "/" & Mid(Trim(dtAux), 1, 4)

        If conteudoLinha(11) <> "" Then
            dtAux = Replace(Replace(conteudoLinha(11), "/", ""), ".", "")
            ImpDesdCusto.dataPagamento = Mid(Trim(dtAux), 7, 2) & "/" & Mid(Trim(dtAux), 5, 2) & "/" & Mid(Trim(dtAux), 1, 4)
        Else
            ImpDesdCusto.dataPagamento = Nothing
        End If
        ImpDesdCusto.dataCadastro = Dt_Atual
        ImpDesdCusto.dataAtualizacao = Dt_Atual

        ' The percentage or value is computed against the installment's VL_PARCELA and not the
        ' title value. NR_PARCELA is concatenated without quotes here, so it must be numeric.
        Dim vlTitulo As String = Busca_Campo_Tabela("frm_Importar_Dados", "VL_PARCELA", $"{nomeTabelaBanco}_PARCELAS", $"CD_LANCAMENTO = {codigoLancamento} AND NR_PARCELA = {ImpDesdCusto.numeroParcela} ", "")

        If conteudoLinha(12) <> "" Then
            ImpDesdCusto.percentualCusto = conteudoLinha(12)
            ImpDesdCusto.valorCusto = (CDbl(vlTitulo) * (ImpDesdCusto.percentualCusto / 100))
        Else
            ImpDesdCusto.valorCusto = conteudoLinha(13)
            ImpDesdCusto.percentualCusto = (ImpDesdCusto.valorCusto / CDbl(vlTitulo)) * 100
        End If

        ImpDesdCusto.observacao = conteudoLinha(14)
        ImpDesdCusto.codigoUsuario = Codigo_Usuario
        ImpDesdCusto.codigoUsuarioAT = Codigo_Usuario
        ImpDesdCusto.origem = origemDesdobramento

        Return ImpDesdCusto
    End Function

#End Region

End Class
