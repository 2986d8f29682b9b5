' Holds the value objects an import fills from its files, and the services that write them to the
' database. ImportarDados turns entities, receivables or payables, their installments and their
' cost splits into INSERT or UPDATE statements on the repository from
' RepositorioBaseEmpresarial.ObterInstancia. It locks that repository's Conexao wherever a read
' and a write, or a write and an identity read, must stay together. A caller inserts the entry
' first, then passes the code it gets back into the installments and the cost splits.
' ImportarDadosServico acts for one user: it looks up commissions, gives a customer an account in
' the chart of accounts, and builds cost splits from a rate model, which it hands to
' ImportarDados. ImportacaoPedidoArquivoServico recomputes the weights of one order's items.
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor.ImportacaoDados
Imports Mivorio.Empresarial.Enumerador

Namespace Mivorio.Empresarial.Dominio.ObjetosDeValor.ImportacaoDados

    ''' <summary>A customer or supplier read from an import file (TBL_ENTIDADES).</summary>
    Public Class ImportacaoEntidade
        Public Property descricaoEntidade As String
        Public Property descricaoFantasia As String
        Public Property descricaoEndereco As String
        ''' <summary>
        ''' Written through Nulo, so a blank value becomes NULL and any other value is trimmed.
        ''' </summary>
        Public Property descricaoComplemento As String
        Public Property descricaoBairro As String
        ''' <summary>
        ''' Written through Numero, so non-numeric text such as "ISENTO" becomes NULL instead of
        ''' failing.
        ''' </summary>
        Public Property numeroInscricaoMunicipal As String
        Public Property numeroDDD As String
        Public Property numeroTelefone As String
        Public Property descricaoEmail As String
        Public Property xAtivo As Boolean
        ''' <summary>
        ''' Goes to CD_USUARIOAT on both insert and update, and also to CD_USUARIO when the entity
        ''' is new.
        ''' </summary>
        Public Property codigoUsuario As Integer
        ''' <summary>
        ''' Goes to DT_ATUALIZACAO and, for a new entity, also to DT_CADASTRO.
        ''' </summary>
        Public Property dataAtualizacao As Date
        Public Property codigoFilial As Integer
        Public Property xTipo As Integer
        Public Property numeroIE As String
        Public Property descricaoFilialEntidade As String
        Public Property descricaoCep As String
        ''' <summary>
        ''' Stored as given in NR_CPFCNPJ; its letters and digits alone go to NR_CPFCNPJ_SEM_FORMATO
        ''' and are used to find an existing entity.
        ''' </summary>
        Public Property cpfCnpj As String
        Public Property codigoCidade As Integer?
        ''' <summary>
        ''' Converted by Numero like numeroInscricaoMunicipal, so "S/N" becomes NULL.
        ''' </summary>
        Public Property numeroNumero As String
    End Class

    ''' <summary>A receivable (origin 1) or payable (origin 2) read from an import file.</summary>
    Public Class ImportacaoLancamento
        ''' <summary>
        ''' Written to CD_CLIENTE for origin 1 and to CD_FORNECEDOR for any other origin.
        ''' </summary>
        Public Property codigoCliente As Integer
        Public Property numeroDocumento As String
        Public Property numeroParcelas As Integer
        Public Property codigoEmpresa As Integer
        Public Property codigoFilial As Integer
        Public Property codigoUsuario As Integer
        Public Property codigoUsuarioAT As Integer
        Public Property dataAtualizacao As Date
        Public Property dataCadastro As Date
        ''' <summary>
        ''' Stored as given in CD_ORIGEM_DADOS; the target table is chosen by the origemDados
        ''' argument, not by this value.
        ''' </summary>
        Public Property codigoOrigemDados As Integer
        Public Property informacaoReferente As String
        Public Property codigoCarteira As Integer?
        Public Property codigoFormaPagamento As Integer?
        Public Property contaContabilCredito As Integer?
        Public Property contaContabilDebito As Integer?
        Public Property observacao As String
        Public Property descricaoEspecie As String
        ''' <summary>
        ''' Passed through Numero, so the default empty text and any non-numeric code are written as
        ''' NULL.
        ''' </summary>
        Public Property codigoTabelaContabil As String = ""
        Public Property dataLancamento As Date
        Public Property dataEmissao As Date
        Public Property dataCompetencia As Date?
        Public Property valorTitulo As Decimal
        Public Property tipoDocumentoFER As Integer?
    End Class

    ''' <summary>An installment of an imported receivable or payable.</summary>
    Public Class ImportacaoLancamentoParcelas
        ''' <summary>
        ''' The code that inserirLancamento or inserirLancamentoFER returned for the parent entry.
        ''' </summary>
        Public Property codigoLancamento As Long
        Public Property numeroParcela As Integer
        Public Property dataVencimento As Date
        ''' <summary>
        ''' Also written as VL_SALDO, the installment's opening balance.
        ''' </summary>
        Public Property valorParcela As Decimal
        Public Property codigoUsuario As Integer
        Public Property codigoUsuarioAT As Integer
        Public Property dataCadastro As Date
        Public Property dataAtualizacao As Date
        ''' <summary>The supplier's bank account (TBL_ANALISE_CREDITO_CONTAS.CD_ID) the installment is paid to.</summary>
        Public Property banco As Integer?
        Public Property agencia As String
        Public Property conta As String
    End Class

    ''' <summary>A cost split of an imported entry or installment (TBL_CUSTOS_DESDOBRADOS).</summary>
    Public Class ImportacaoDesdobramentoCustos
        Public Property nomeFormulario As String
        Public Property codigoLancamento As Long
        Public Property numeroDocumento As String
        Public Property numeroParcela As Integer?
        Public Property codigoEmpresa As Integer
        Public Property codigoFilial As Integer
        Public Property codigoContaGerencial As Integer?
        Public Property codigoCentroCusto As Integer?
        Public Property codigoVeiculo As Integer?
        Public Property codigoObra As Integer?
        Public Property codigoColaborador As Integer?
        Public Property dataLancamento As Date?
        ''' <summary>The month of the cost, "MM/yyyy".</summary>
        Public Property dataCompetencia As String
        Public Property dataPagamento As Date?
        Public Property dataCadastro As Date?
        Public Property dataAtualizacao As Date?
        Public Property percentualCusto As Decimal
        Public Property valorCusto As Decimal
        Public Property observacao As String
        Public Property codigoUsuario As Integer
        Public Property codigoUsuarioAT As Integer
        ''' <summary>
        ''' Stored as its integer in CD_ORIGEM; CD_ITEM numbering is kept separately for each pair
        ''' of entry and origin.
        ''' </summary>
        Public Property origem As OrigemDesdobramentoCusto
    End Class

End Namespace

Namespace Mivorio.Empresarial.Servico.ImportacaoDados

    ''' <summary>
    ''' Writes what the data import reads from its files: entities, receivables (origin 1) and
    ''' payables (origin 2) with their installments, and their cost splits. Runs on the program's
    ''' shared connection.
    ''' </summary>
    Public Class ImportarDados

        ''' <summary>
        ''' Fetched on every use, not cached; the SyncLock blocks lock its Conexao object, so blocks
        ''' that lock the same object take turns.
        ''' </summary>
        Private ReadOnly Property Repositorio As RepositorioBaseEmpresarial
            Get
                Return RepositorioBaseEmpresarial.ObterInstancia
            End Get
        End Property

        ''' <summary>
        ''' 1 selects receivables; any other value, such as 2 or 0, selects payables.
        ''' </summary>
        Private Shared Function Tabela(ByVal origemDados As Integer) As String
            Return If(origemDados = 1, "DBO.TBL_FINANCEIRO_TITULOS_ARECEBER", "DBO.TBL_FINANCEIRO_TITULOS_APAGAR")
        End Function

        ''' <summary>
        ''' Turns blank or whitespace-only text into Nothing, which is written as NULL; other text
        ''' is trimmed, so " Sala 2 " becomes "Sala 2".
        ''' </summary>
        Private Shared Function Nulo(ByVal valor As String) As Object
            Return If(String.IsNullOrWhiteSpace(valor), Nothing, valor.Trim())
        End Function

        ''' <summary>
        ''' Text that IsNumeric accepts becomes a Long, so "0123" becomes 123; anything else,
        ''' including Nothing, becomes Nothing.
        ''' </summary>
        Private Shared Function Numero(ByVal valor As String) As Object
            Return If(IsNumeric(valor), CObj(CLng(valor)), Nothing)
        End Function

        ''' <summary>
        ''' Registers the entity as a customer (tipo 1) or supplier (tipo 2) and returns its code.
        ''' An entity already registered with the same CPF/CNPJ is updated instead.
        ''' </summary>
        Public Function inserirEntidade(ByVal entidade As ImportacaoEntidade, ByVal tipo As Integer) As Integer
            ' Keeps letters and digits only, so "12.345.678/0001-90" becomes "12345678000190".
            Dim documento = New String(If(entidade.cpfCnpj, "").Where(Function(c) Char.IsLetterOrDigit(c)).ToArray())
            ' Only this flag is set to 1; on an update the other flag keeps its stored value, so
            ' an entity imported first as a customer and later as a supplier carries both flags.
            Dim colunaTipo = If(tipo = 1, "X_CLIENTE", "X_FORNECEDOR")
            ' These 20 values line up one to one with the 20 names in colunas. Both the UPDATE and
            ' the INSERT are built from this pairing, so a new column needs its value at the same
            ' position.
            Dim valores As Object() = {entidade.descricaoEntidade, entidade.descricaoFantasia, entidade.descricaoEndereco, Nulo(entidade.descricaoComplemento),
                                       entidade.descricaoBairro, Numero(entidade.numeroInscricaoMunicipal), entidade.numeroDDD, entidade.numeroTelefone,
                                       entidade.descricaoEmail, entidade.xAtivo, entidade.codigoUsuario, entidade.dataAtualizacao, entidade.codigoFilial,
                                       entidade.numeroIE, entidade.descricaoFilialEntidade, entidade.descricaoCep, entidade.cpfCnpj, documento,
                                       entidade.codigoCidade, Numero(entidade.numeroNumero)}
            Dim colunas = "DS_ENTIDADE, DS_FANTASIA, DS_ENDERECO, DS_COMPLEMENTO, DS_BAIRRO, NR_INSCMUNICIPAL, NR_DDD, NR_TELEFONE, DS_EMAIL, X_ATIVO, CD_USUARIOAT, DT_ATUALIZACAO, " &
                          "CD_FILIAL, NR_IE, DS_FILIAL_ENTIDADE, NR_CEP, NR_CPFCNPJ, NR_CPFCNPJ_SEM_FORMATO, CD_CIDADE, NR_NUMERO"
            ' The lock spans the lookup, the write and the identity read, so another locked insert
            ' on this connection cannot run between them.
            SyncLock Repositorio.Conexao
                ' Compares the stored document, cleaned by the database function, with the cleaned
                ' input. A result above 0 counts as a match, and when several rows match, the
                ' ORDER BY puts the lowest code first.
                Dim codigo = Repositorio.BuscarPorQuery(Of Integer)("SELECT CD_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = ? ORDER BY CD_ENTIDADE", documento)
                If codigo > 0 Then
                    ' Builds "DS_ENTIDADE = ?, ..., NR_NUMERO = ?, X_CLIENTE = 1 WHERE CD_ENTIDADE
                    ' = ?" and appends the code as the 21st parameter; CD_USUARIO and DT_CADASTRO
                    ' keep their stored values.
                    Repositorio.ExecutarComando(String.Format("UPDATE DBO.TBL_ENTIDADES SET {0}, {1} = 1 WHERE CD_ENTIDADE = ?",
                                                              String.Join(", ", colunas.Split(","c).Select(Function(c) c.Trim() & " = ?")), colunaTipo), valores.Concat({CObj(codigo)}).ToArray())
                    Return codigo
                End If
                ' Adds CD_USUARIO and DT_CADASTRO, filled from codigoUsuario and dataAtualizacao,
                ' and writes the type flag as a literal 1, so 20 generated placeholders plus 2
                ' written ones match the 22 values.
                Repositorio.ExecutarComando(String.Format("INSERT INTO DBO.TBL_ENTIDADES ({0}, CD_USUARIO, DT_CADASTRO, {1}) VALUES ({2}, ?, ?, 1)", colunas, colunaTipo,
                                                          String.Join(", ", Enumerable.Repeat("?", valores.Length))),
                                            valores.Concat({CObj(entidade.codigoUsuario), entidade.dataAtualizacao}).ToArray())
                ' Reads the identity on the same connection and inside the lock, which gives the
                ' code of the row just inserted.
                Return Repositorio.BuscarPorQuery(Of Integer)("SELECT @@IDENTITY")
            End SyncLock
        End Function

        ''' <summary>
        ''' Inserts the receivable (origemDados 1) or payable (2) and hands back its new code in
        ''' codigoLancamento.
        ''' </summary>
        Public Sub inserirLancamento(ByVal lancamento As ImportacaoLancamento, ByVal origemDados As Integer, ByRef codigoLancamento As Integer)
            ' The new code comes back through the ByRef argument; the caller passes it on to the
            ' installments and the cost splits.
            codigoLancamento = Inserir(lancamento, origemDados)
        End Sub

        ''' <summary>Inserts a receivable of the FER file (with its document type) and hands back its code.</summary>
        Public Sub inserirLancamentoFER(ByVal lancamento As ImportacaoLancamento, ByRef codigoLancamento As Integer)
            ' The origin is always 1, so FER entries go among the receivables; their document type
            ' travels in tipoDocumentoFER, which the shared insert writes for every entry.
            codigoLancamento = Inserir(lancamento, 1)
        End Sub

        Private Function Inserir(ByVal l As ImportacaoLancamento, ByVal origemDados As Integer) As Integer
            ' 23 columns and 23 placeholders; the argument list below must keep this exact order.
            ' The first column is CD_CLIENTE for origin 1 and CD_FORNECEDOR otherwise.
            Dim sql = String.Format("INSERT INTO {0} ({1}, NR_DOCUMENTO, NR_PARCELAS, CD_EMPRESA, CD_FILIAL, CD_USUARIO, CD_USUARIOAT, DT_ATUALIZACAO, DT_CADASTRO, " &
                                    "CD_ORIGEM_DADOS, DS_REFERENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_CONTA_CREDITO, CD_CONTA_DEBITO, DS_OBS, DS_ESPECIE, CD_TABELA_CONTABIL, " &
                                    "DT_LANCAMENTO, DT_EMISSAO, DT_COMPETENCIA, VL_TITULO, CD_TIPO_DOCUMENTO_FER) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                    Tabela(origemDados), If(origemDados = 1, "CD_CLIENTE", "CD_FORNECEDOR"))
            ' The lock keeps the insert and the @@IDENTITY read together, as in inserirEntidade.
            SyncLock Repositorio.Conexao
                Repositorio.ExecutarComando(sql, l.codigoCliente, l.numeroDocumento, l.numeroParcelas, l.codigoEmpresa, l.codigoFilial, l.codigoUsuario, l.codigoUsuarioAT,
                                            l.dataAtualizacao, l.dataCadastro, l.codigoOrigemDados, l.informacaoReferente, l.codigoCarteira, l.codigoFormaPagamento,
                                            l.contaContabilCredito, l.contaContabilDebito, l.observacao, l.descricaoEspecie, Numero(l.codigoTabelaContabil),
                                            l.dataLancamento, l.dataEmissao, l.dataCompetencia, l.valorTitulo, l.tipoDocumentoFER)
                Return Repositorio.BuscarPorQuery(Of Integer)("SELECT @@IDENTITY")
            End SyncLock
        End Function

        ''' <summary>Inserts an installment of a receivable (origemDados 1) or payable (2); its balance starts at its value.</summary>
        Public Sub inserirParcela(ByVal parcela As ImportacaoLancamentoParcelas, ByVal origemDados As Integer)
            With parcela
                Dim colunas = "CD_LANCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA, VL_SALDO, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO"
                ' valorParcela appears twice, once for VL_PARCELA and once for VL_SALDO, so an
                ' installment of 150.00 starts with 150.00 open.
                Dim valores As New List(Of Object) From {.codigoLancamento, .numeroParcela, .dataVencimento, .valorParcela, .valorParcela, .codigoUsuario, .codigoUsuarioAT, .dataCadastro, .dataAtualizacao}
                ' Only payables with a bank account set get CD_CONTA_FORNECEDOR; receivables never
                ' write it, even when banco is set.
                If origemDados <> 1 AndAlso .banco.HasValue Then
                    colunas &= ", CD_CONTA_FORNECEDOR"
                    valores.Add(.banco)
                End If
                ' Writes to the installment table named after the entry table, for example
                ' DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS, with one placeholder per value (9 or
                ' 10).
                Repositorio.ExecutarComando(String.Format("INSERT INTO {0}_PARCELAS ({1}) VALUES ({2})", Tabela(origemDados), colunas, String.Join(", ", Enumerable.Repeat("?", valores.Count))), valores.ToArray())
            End With
        End Sub

        ''' <summary>Writes the cost splits, numbering the items of each entry and origin after the ones it has.</summary>
        Public Sub inserirDesdobramentoCustos(ByVal desdobramentos As List(Of ImportacaoDesdobramentoCustos))
            For Each d In desdobramentos
                ' Each split is locked on its own, so the MAX read and the insert that uses it
                ' stay paired.
                SyncLock Repositorio.Conexao
                    ' Numbers each split after the highest item of this entry and origin. With
                    ' items 1 and 2 stored, the first split gets 3 and the next one in the list
                    ' gets 4, because each insert is seen by the following read; a new entry
                    ' starts at 1.
                    Dim item = Repositorio.BuscarPorQuery(Of Integer)("SELECT COALESCE(MAX(CD_ITEM), 0) + 1 FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE CD_LANCAMENTO = ? AND CD_ORIGEM = ?", d.codigoLancamento, CInt(d.origem))
                    ' A payment date of Date.MinValue is written as NULL, the same as a missing
                    ' one.
                    Repositorio.ExecutarComando("INSERT INTO DBO.TBL_CUSTOS_DESDOBRADOS (CD_LANCAMENTO, CD_ORIGEM, CD_ITEM, DS_NOME_FORMULARIO, NR_DOCUMENTO, NR_PARCELA, CD_EMPRESA, CD_FILIAL, " &
                                                "CD_CONTA_GERENCIAL, CD_CENTRO_CUSTO, CD_VEICULO, CD_OBRA, CD_COLABORADOR, DT_LANCAMENTO, DT_COMPETENCIA, DT_PAGAMENTO, PR_DESDOBRADO, VL_CUSTO, " &
                                                "DS_OBS, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                                d.codigoLancamento, CInt(d.origem), item, d.nomeFormulario, d.numeroDocumento, d.numeroParcela, d.codigoEmpresa, d.codigoFilial,
                                                d.codigoContaGerencial, d.codigoCentroCusto, d.codigoVeiculo, d.codigoObra, d.codigoColaborador, d.dataLancamento, d.dataCompetencia,
                                                If(d.dataPagamento.HasValue AndAlso d.dataPagamento.Value <> Date.MinValue, d.dataPagamento, Nothing), d.percentualCusto, d.valorCusto,
                                                d.observacao, d.codigoUsuario, d.codigoUsuarioAT, d.dataCadastro, d.dataAtualizacao)
                End SyncLock
            Next
        End Sub

        ''' <summary>Packs the Z reduction folder (caminho) into caminho.zip, replacing an older one.</summary>
        Public Sub ZiparXmlReducaoZ(ByVal caminho As String)
            ' The folder and the zip by the system's separator (the caller names them by their Windows paths).
            caminho = caminho.Replace("\", IO.Path.DirectorySeparatorChar)
            ' The zip sits beside the folder, so ".../Z01" gives ".../Z01.zip".
            Dim arquivoZip = caminho & ".zip"
            ' CreateFromDirectory throws when the target file already exists, so any older zip is
            ' deleted first.
            If IO.File.Exists(arquivoZip) Then IO.File.Delete(arquivoZip)
            ' Packs the folder's contents at the root of the zip and leaves the folder in place.
            IO.Compression.ZipFile.CreateFromDirectory(caminho, arquivoZip)
        End Sub

    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Importacoes

    ''' <summary>The import's services that act for the logged-in user.</summary>
    Public Class ImportarDadosServico

        ''' <summary>
        ''' Written as both CD_USUARIO and CD_USUARIOAT of the accounts and cost splits this service
        ''' creates.
        ''' </summary>
        Private ReadOnly _codigoUsuario As Integer

        Public Sub New(ByVal codigoUsuario As Integer)
            _codigoUsuario = codigoUsuario
        End Sub

        Private ReadOnly Property Repositorio As RepositorioBaseEmpresarial
            Get
                Return RepositorioBaseEmpresarial.ObterInstancia
            End Get
        End Property

        ''' <summary>
        ''' The commission of a sale: the material's own when positive, else the seller's
        ''' (an entity flagged as seller), else 0.
        ''' </summary>
        Public Function BuscarComissaoMaterial(ByVal codigoMaterial As Object, ByVal codigoVendedor As Object) As Decimal
            Dim comissao As Decimal = 0
            ' A non-numeric material code skips the lookup and leaves the commission at 0.
            If IsNumeric(codigoMaterial) Then comissao = Repositorio.BuscarPorQuery(Of Decimal)("SELECT COALESCE(PR_COMISSAO, 0) FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = ?", CLng(codigoMaterial))
            ' Falls back to the seller only when the material's rate is 0 or less. A material at 0
            ' and a seller at 3.5 give 3.5, while a material at 2 gives 2 whatever the seller's
            ' rate; an entity without X_VENDEDOR = 1 is not matched.
            If comissao <= 0 AndAlso IsNumeric(codigoVendedor) Then
                comissao = Repositorio.BuscarPorQuery(Of Decimal)("SELECT COALESCE(PR_COMISSAO, 0) FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ? AND X_VENDEDOR = 1", CInt(codigoVendedor))
            End If
            Return comissao
        End Function

        ''' <summary>
        ''' Gives the customer an analytic account (X_ATRIBUTO 1) in the company's chart of accounts:
        ''' the next free code of the configured customer range (or after the company's last
        ''' account), classified under the configured customer classification. A customer that has
        ''' an account keeps it.
        ''' </summary>
        Public Sub GerarPlanoContabilCliente(ByVal cnpj As String, ByVal nomeConta As String, ByVal codigoEmpresa As Object)
            Dim empresa = CInt(codigoEmpresa)
            ' The lock spans reading the highest code and inserting the next one, so two locked
            ' calls cannot pick the same code.
            SyncLock Repositorio.Conexao
                Dim configuracao = Repositorio.BuscarPorQuery(Of Object)("SELECT DS_CLASSIFICACAO_CLIENTE AS Classificacao, CD_CONTA_CTB_CLIENTE_INICIAL AS Inicial, CD_CONTA_CTB_CLIENTE_FINAL AS Final FROM DBO.TBL_CONTABIL_PLANO_CONTAS_CONFIGURACAO WHERE CD_EMPRESA = ?", empresa)
                ' Without a configuration row for the company, nothing is written and the call
                ' fails with InvalidOperationException.
                If configuracao Is Nothing Then Throw New InvalidOperationException(String.Format("Nenhuma Configuração de Contas Contábeis Encontrada para a Empresa [{0}] .", empresa))
                Dim linha = CType(configuracao, IDictionary(Of String, Object))
                ' If the company already has an analytic account with this document, the method
                ' returns without writing, even when the name differs.
                If Repositorio.BuscarPorQuery(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE NR_CPFCNPJ = ? AND X_ATRIBUTO = 1 AND CD_EMPRESA = ?", cnpj, empresa) > 0 Then Return
                ' Valor matches keys without regard to case, so "inicial" finds the alias Inicial;
                ' a missing or non-numeric value gives 0, which leads to the branch without a
                ' range.
                Dim inicial = Valor(linha, "inicial"), final = Valor(linha, "final")
                Dim proxima As Long
                ' With a range of 1000 to 1999: no account in it gives 1000, a highest of 1005
                ' gives 1006, and a highest of 1998 gives 1999. Once 1999 is used, the next call
                ' throws.
                If inicial > 0 Then
                    proxima = Repositorio.BuscarPorQuery(Of Long)("SELECT COALESCE(MAX(CD_CONTA), 0) FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_EMPRESA = ? AND CD_CONTA BETWEEN ? AND ?", empresa, inicial, final)
                    If proxima >= final Then Throw New InvalidOperationException("Não Foi Possível Gerar a Conta Contábil do Cliente! O Limite da Configuração Inicial/Final excedeu o Limite.")
                    proxima = If(proxima = 0, inicial, proxima + 1)
                Else
                    ' Without a range, the code is one past the company's highest, so 45 gives 46
                    ' and an empty chart gives 1.
                    proxima = Repositorio.BuscarPorQuery(Of Long)("SELECT COALESCE(MAX(CD_CONTA), 0) FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_EMPRESA = ?", empresa) + 1
                End If
                ' Takes the initials of the words that start with a letter or digit, so "Comercial
                ' de Pecas Ltda" gives "CdPL"; the result is cut to 10 characters below.
                Dim abreviacao = String.Concat(If(nomeConta, "").Split(" "c).Where(Function(p) p.Length > 0 AndAlso Char.IsLetterOrDigit(p(0))).Select(Function(p) p(0)))
                ' Level 5 and nature 'D' are fixed; single quotes are removed from the name, and
                ' the classification comes from the configuration row.
                Repositorio.ExecutarComando("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS (X_ATRIBUTO, CD_CONTA, CD_EMPRESA, NR_NIVEL, NR_NATUREZA, CD_USUARIO, CD_USUARIOAT, DS_CONTA, DS_ABREVIACAO, DS_CLASSIFICACAO, NR_CPFCNPJ) VALUES (1, ?, ?, 5, 'D', ?, ?, ?, ?, ?, ?)",
                                            proxima, empresa, _codigoUsuario, _codigoUsuario, Replace(nomeConta, "'", ""), Left(abreviacao, 10), linha("Classificacao"), cnpj)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Returns the named value as a Long, or 0 when the key is missing or the value is not
        ''' numeric.
        ''' </summary>
        Private Shared Function Valor(ByVal linha As IDictionary(Of String, Object), ByVal nome As String) As Long
            Dim chave = linha.Keys.FirstOrDefault(Function(k) String.Equals(k, nome, StringComparison.OrdinalIgnoreCase))
            Return If(chave IsNot Nothing AndAlso IsNumeric(linha(chave)), CLng(linha(chave)), 0)
        End Function

        ''' <summary>
        ''' Splits the costs of the payable (or receivable) document over the rate model's
        ''' lines (TBL_MODELO_RATEIO_ITENS: account, cost centre, percentage).
        ''' </summary>
        Public Sub InserirDesdobramentoCustosModeloRateio(ByVal numeroDocumento As String, ByVal codigoModeloRateio As Integer, ByVal origem As OrigemDesdobramentoCusto, ByVal codigoFilial As Integer, ByVal codigoEmpresa As Integer)
            ' Any origin other than Financeiro_ContasAReceber reads payables.
            Dim tabela = If(origem = OrigemDesdobramentoCusto.Financeiro_ContasAReceber, "DBO.TBL_FINANCEIRO_TITULOS_ARECEBER", "DBO.TBL_FINANCEIRO_TITULOS_APAGAR")
            ' ORDER BY DESC makes the newest entry with this document, branch and company the one
            ' that is split; if there is none, nothing is written.
            Dim titulo = Repositorio.BuscarPorQuery(Of Object)(String.Format("SELECT CD_LANCAMENTO AS Codigo, VL_TITULO AS Valor, DT_LANCAMENTO AS Data FROM {0} WHERE NR_DOCUMENTO = ? AND CD_FILIAL = ? AND CD_EMPRESA = ? ORDER BY CD_LANCAMENTO DESC", tabela), numeroDocumento, codigoFilial, codigoEmpresa)
            If titulo Is Nothing Then Return
            Dim t = CType(titulo, IDictionary(Of String, Object))
            ' A NULL title value counts as 0, and then every split comes out as 0.00.
            Dim lancamento = CLng(t("codigo")), valorTitulo = CDec(If(t("valor"), 0D)), data = CType(t("data"), Date?)
            Dim itens = Repositorio.BuscarTodosPorQuery(Of Object)("SELECT CD_CONTA_GERENCIAL AS Conta, CD_CENTRO_CUSTO AS Centro, PR_RATEIO AS Percentual FROM DBO.TBL_MODELO_RATEIO_ITENS WHERE CD_MODELO_RATEIO = ? ORDER BY CD_ITEM", codigoModeloRateio)
            ' Builds one split per model line, worth the title value times the percentage over
            ' 100, rounded to cents line by line. Three lines of 33.33% of 100.00 give 33.33 each,
            ' 99.99 in total. The competence is "MM/yyyy" of the entry date.
            Dim desdobramentos = itens.Cast(Of IDictionary(Of String, Object)).Select(Function(i) New ImportacaoDesdobramentoCustos With {
                .nomeFormulario = If(origem = OrigemDesdobramentoCusto.Financeiro_ContasAReceber, "frm_Financeiro_Titulos_AReceber", "frm_Financeiro_Titulos_APagar"),
                .codigoLancamento = lancamento, .numeroDocumento = numeroDocumento, .codigoEmpresa = codigoEmpresa, .codigoFilial = codigoFilial,
                .codigoContaGerencial = CType(i("conta"), Integer?), .codigoCentroCusto = CType(i("centro"), Integer?),
                .percentualCusto = CDec(If(i("percentual"), 0D)), .valorCusto = Math.Round(valorTitulo * CDec(If(i("percentual"), 0D)) / 100D, 2),
                .dataLancamento = data, .dataCompetencia = If(data.HasValue, data.Value.ToString("MM/yyyy"), Nothing), .dataCadastro = Now, .dataAtualizacao = Now,
                .codigoUsuario = _codigoUsuario, .codigoUsuarioAT = _codigoUsuario, .origem = origem}).ToList()
            ' The writer numbers the items after those the entry already has for this origin; a
            ' model with no lines writes nothing.
            Call New Servico.ImportacaoDados.ImportarDados().inserirDesdobramentoCustos(desdobramentos)
        End Sub

    End Class

    ''' <summary>What an order imported from a file still needs once its items are written.</summary>
    Public Class ImportacaoPedidoArquivoServico

        Private ReadOnly _repositorio As Empresaria.DBO.Repositorios.RepositorioBaseAdodb
        Private ReadOnly _codigoPedido As Integer

        Public Sub New(ByVal repositorio As Empresaria.DBO.Repositorios.RepositorioBaseAdodb, ByVal codigoPedido As Object)
            _repositorio = repositorio
            ' Val reads the leading number of the text, so "12" gives 12 and text without digits
            ' gives 0.
            _codigoPedido = CInt(Val(codigoPedido))
        End Sub

        ''' <summary>Gives each item of the order its gross and net weight: quantity times the material's weights.</summary>
        Public Sub CalcularPesosItens(ByVal codigoEmpresa As Object)
            ' Each item's weights become its quantity times the material's weights, so 3 units at
            ' 2.5 gross give 7.5; a material without a weight gives 0. The subquery limits the
            ' update to the order only when it belongs to the given company.
            _repositorio.ExecutarComando("UPDATE DBO.TBL_PEDIDOS_ITENS SET NR_PESO_BRUTO = NR_QUANTIDADE * COALESCE((SELECT M.NR_PESO_BRUTO FROM DBO.TBL_MATERIAIS M WHERE M.CD_MATERIAL = TBL_PEDIDOS_ITENS.CD_MATERIAL), 0), " &
                                         "NR_PESO_LIQUIDO = NR_QUANTIDADE * COALESCE((SELECT M.NR_PESO_LIQUIDO FROM DBO.TBL_MATERIAIS M WHERE M.CD_MATERIAL = TBL_PEDIDOS_ITENS.CD_MATERIAL), 0) " &
                                         "WHERE CD_PEDIDO IN (SELECT CD_PEDIDO FROM DBO.TBL_PEDIDOS WHERE CD_PEDIDO = ? AND CD_EMPRESA = ?)", _codigoPedido, CInt(Val(codigoEmpresa)))
        End Sub

    End Class

End Namespace
