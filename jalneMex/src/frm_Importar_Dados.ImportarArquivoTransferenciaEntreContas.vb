' Imports a pipe-delimited text file of customers and account-to-account transfers into the
' company database, and holds two lookup helpers for material data. The import reads every line,
' takes the first field as the record type, and finds the matching entity by its formatted
' CPF/CNPJ. Type A lines create a customer entity when none exists yet and then generate its
' accounting plan. Type C lines need an existing entity and insert one transfer for it. The two
' Popular methods map field positions of a split line onto the new objects, so they depend on the
' field order in the file.
Imports Mivorio.Empresarial.Negocios.Fornecedores
Imports Mivorio.Empresarial.Negocios.Importacoes
Imports Mivorio.Empresarial.BD.Tabelas
Imports Mivorio.Empresarial.BD.Tabelas.Compras
Imports Mivorio.Empresarial.BD.Tabelas.Certificados
Imports Mivorio.Empresarial.BD.Tabelas.Faturamento
Imports Mivorio.Empresarial.BD.Tabelas.Patrimonio
Imports Mivorio.Empresarial.BD.Tabelas.Engenharia
Imports Mivorio.Empresarial.BD.Tabelas.Finaceiro
Imports System.Data.OleDb
Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Certificados

Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the unit description of a material, joining materials to service orders on the
    ''' service code; the integer parameter is written straight into the SQL text.
    ''' </summary>
    Private Function BuscarDescricaoUnidade(codigoMaterial As Integer) As String
        Dim query As New System.Text.StringBuilder(164)

        query.AppendLine("SELECT DS_UNIDADE FROM TBL_MATERIAIS")
        query.AppendLine("INNER JOIN  TBL_PEDIDOS_SERVICOS ON TBL_MATERIAIS.CD_MATERIAL = TBL_PEDIDOS_SERVICOS.CD_SERVICO")
        query.AppendLine($"WHERE CD_MATERIAL = {codigoMaterial}")

        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(query.ToString())
    End Function

    ''' <summary>
    ''' Reads one column of the material row through Funcoes.Busca_Campo_Tabela.
    ''' </summary>
    Private Function ReturnValueTax(ByVal campo As String, ByVal material As String) As Double
        Dim VlrTax As String

        VlrTax = Funcoes.Busca_Campo_Tabela(Me.Name, campo, "TBL_MATERIAIS", $"CD_MATERIAL = {material}", "")
        ' Blank text gives 0; any other text is converted to Double by Visual Basic's implicit
        ' conversion, so non-numeric text throws InvalidCastException.
        Return If(String.IsNullOrEmpty(VlrTax), 0, VlrTax)
    End Function

    ''' <summary>
    ''' Runs the whole import for the file named in txt_Caminho_Arquivo, logging progress in the
    ''' TreeView and the ProgressBar.
    ''' </summary>
    Private Sub ImportarArquivoTransferenciaEntreContas()
        Dim numeroCPFCNPJ As String = String.Empty
        Dim numeroCPFCNPJFormatado As String = String.Empty
        Dim codigoPlanoContaCliente As String = String.Empty
        Dim codigoCliente As String = String.Empty
        Dim descricaoPlanoContaCliente As String = String.Empty
        Dim entidadeContexto As IEnumerable(Of Entidade)
        ' The start time, used at the end to report how long the import took.
        Dim dataHoraConsistencia As DateTime
        ' Masks for CNPJ, CPF and CEP; they are created once and reused for every line through Set
        ' and ToString.
        Dim IntMask As New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
        Dim IntMaskCPF As New MaskedTextProvider("999\.999\.999\-99")
        Dim IntMaskCEP As New MaskedTextProvider("99999\-999")

        dataHoraConsistencia = Now

        ' Company and filial must be numeric before any reading starts; failures are only flagged
        ' here and are acted on by the check below.
        If Not IsNumeric(txt_Empresa.Text) Then Procedures.Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        If Not IsNumeric(txt_Filial.Text) Then Procedures.Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

        ' If pending error markers remain, the user is told, focus moves to the flagged control
        ' and nothing is imported.
        If Funcoes.Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Procedures.Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        Try
            Procedures.Loading_Inicia()

            With TreeView.Nodes.Add("Informações Arquivo: " + txt_Caminho_Arquivo.Text)
            End With
            ' Selects the node just added so the file header is the highlighted entry.
            TreeView.SelectedNode = TreeView.Nodes(TreeView.Nodes.Count - 1)

            ' The file is decoded with the system default code page.
            Dim linhasArquivo() As String = File.ReadAllLines(txt_Caminho_Arquivo.Text, System.Text.Encoding.Default)
            ProgressBar.Value = 0
            ' One step per file line, including lines whose type is neither A nor C.
            ProgressBar.Maximum = linhasArquivo.Length
            ' The file is rejected unless at least one line starts with C and at least one starts
            ' with E; a Return inside the Try still runs the Finally block, so the loading
            ' indicator is closed.
            If (Not linhasArquivo.Any(Function(linha) linha.StartsWith("C")) Or Not linhasArquivo.Any(Function(linha) linha.StartsWith("E"))) Then
                MsgBox("Layout incorreto!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Return
            End If
            For Each itemLinha As String In linhasArquivo
                ' Fields are split on the pipe and trimmed, so spaces around separators are
                ' ignored.
                Dim conteudoLinha As String() = Split(itemLinha.ToString, "|").Select(Function(x) x.Trim).ToArray

                ' The CPF/CNPJ is field 3 on A lines and field 1 on C lines, with every non-digit
                ' removed; other record types get an empty value.
                numeroCPFCNPJ = If(conteudoLinha(0).Equals("A"),
                    Regex.Replace(conteudoLinha(3), "[^\d]", ""),
                    If(conteudoLinha(0).Equals("C"), Regex.Replace(conteudoLinha(1), "[^\d]", ""), String.Empty))

                ' A blank document on an A or C line stops the import at that line; lines already
                ' handled stay in the database, since this method opens no transaction.
                If (New String() {"A", "C"}).Contains(conteudoLinha(0)) AndAlso String.IsNullOrWhiteSpace(numeroCPFCNPJ) Then
                    MsgBox("CPF/CNPJ em branco.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Return
                End If

                ' More than 11 digits takes the CNPJ mask, otherwise the CPF mask; for example
                ' 12345678901 has 11 digits and becomes 123.456.789-01.
                If numeroCPFCNPJ.Length > 11 Then
                    IntMask.Set(numeroCPFCNPJ)
                    numeroCPFCNPJFormatado = IntMask.ToString
                Else
                    IntMaskCPF.Set(numeroCPFCNPJ)
                    numeroCPFCNPJFormatado = IntMaskCPF.ToString
                End If

                ' Entities are matched on the formatted number, so the stored NumeroCPFCNPJ must
                ' use the same mask.
                entidadeContexto = _contexto.BuscarTodosRegistros(Of Entidade)(Function(x) x.NumeroCPFCNPJ = numeroCPFCNPJFormatado)

                Select Case conteudoLinha(0)
                    Case "A"
                        ' An existing entity makes the A line a no-op, so importing the same
                        ' customer twice inserts it only once.
                        If entidadeContexto.Any Then Exit Select

                        codigoPlanoContaCliente = conteudoLinha(1)
                        codigoCliente = conteudoLinha(2)

                        ' Fields 1 and 2 become the Nome and NomeFantasia of the new entity; the
                        ' accounting plan is generated only when the insert returns a positive id.
                        If _contexto.InserirERetornarId(PopularDadosCliente(conteudoLinha, IntMaskCEP, codigoPlanoContaCliente, codigoCliente, numeroCPFCNPJ, numeroCPFCNPJFormatado)) > 0 Then
                            _servicoImportacao.GerarPlanoContabilCliente(numeroCPFCNPJFormatado, codigoPlanoContaCliente, Codigo_Empresa)
                        End If

                    Case "C"
                        ' A transfer for a document with no entity aborts the remaining lines with
                        ' a message.
                        If Not entidadeContexto.Any Then
                            MsgBox("Entidade não localizada!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            Return
                        End If

                        ' Se estiver OK com as validações e layout informar dados no objeto
                        Dim transferencia As ContaCorrenteTransferencia = PopularDadosTransferencia(conteudoLinha, entidadeContexto.FirstOrDefault.Codigo)

                        _contexto.Inserir(transferencia)
                End Select

                ' Incremented only for lines that reach the end of the loop body, so an early
                ' Return leaves the bar partly filled.
                ProgressBar.Value += 1
            Next

            TreeView.Nodes.Add($"Tempo decorrido: {ObterTempoDecorridoDescritivo(dataHoraConsistencia)}")
            With TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            End With

            MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)

            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()
        Catch ex As Exception
            ' Any exception is reported with the current method name, and the Finally still closes
            ' the loading indicator.
            Procedures.Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        Finally
            Procedures.Loading_Fim()
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new active customer entity from an A line, which needs at least 15 fields (indexes
    ''' 0 to 14).
    ''' </summary>
    Private Function PopularDadosCliente(ByVal conteudoLinha As String(), ByVal mascaraCep As MaskedTextProvider, ByVal nomeCliente As String, ByVal nomeFantasia As String, ByVal numeroCpfCnpj As String, ByVal numeroCPFCNPJComFormatacao As String) As Entidade
        Dim cep, codigoIbge As String

        ' The raw CEP in field 4 is pushed through the shared mask to get its formatted form.
        mascaraCep.Set(conteudoLinha(4))
        cep = mascaraCep.ToString()
        codigoIbge = conteudoLinha(5)

        Dim endereco As String = conteudoLinha(6)
        ' Optional fields use Nothing instead of blank text; address (6) and state registration
        ' (10) are kept as read.
        Dim numeroEndereco As String = If(String.IsNullOrWhiteSpace(conteudoLinha(7)), Nothing, conteudoLinha(7))
        Dim complemento As String = If(String.IsNullOrWhiteSpace(conteudoLinha(8)), Nothing, conteudoLinha(8))
        Dim bairro As String = If(String.IsNullOrWhiteSpace(conteudoLinha(9)), Nothing, conteudoLinha(9))
        Dim inscricaoEstadual As String = conteudoLinha(10)
        Dim inscricaoMunicipal As String = If(String.IsNullOrWhiteSpace(conteudoLinha(11)), Nothing, conteudoLinha(11))
        Dim dddTelefone As String = If(String.IsNullOrWhiteSpace(conteudoLinha(12)), Nothing, conteudoLinha(12))
        Dim telefone As String = If(String.IsNullOrWhiteSpace(conteudoLinha(13)), Nothing, conteudoLinha(13))
        Dim email As String = If(String.IsNullOrWhiteSpace(conteudoLinha(14)), Nothing, conteudoLinha(14))
        ' Field 5 is converted with CDbl and compared to CodigoRais, so non-numeric text throws; a
        ' city that is not found leaves the value empty.
        Dim codigoCidade As Integer? = _contexto.BuscarTodosRegistros(Of Cidade)(Function(x) x.CodigoRais = CDbl(codigoIbge)).FirstOrDefault()?.Codigo

        ' A missing city is stored as 0; user and both dates come from the form's current user and
        ' Dt_Atual.
        Return New Entidade With {
            .CodigoCidade = If(codigoCidade.HasValue, codigoCidade.GetValueOrDefault, 0),
            .Nome = nomeCliente,
            .NumeroCPFCNPJSemFormatacao = numeroCpfCnpj,
            .NumeroCPFCNPJ = numeroCPFCNPJComFormatacao,
            .Endereco = endereco,
            .NumeroEndereco = If(numeroEndereco Is Nothing, Nothing, CType(numeroEndereco, Integer?)),
            .DescricaoComplemento = complemento,
            .Bairro = bairro,
            .NomeFantasia = nomeFantasia,
            .InscricaoEstadual = inscricaoEstadual,
            .InscricaoMunicipal = inscricaoMunicipal,
            .NumeroDdd = dddTelefone,
            .Telefone = telefone,
            .Email = email,
            .Cliente = True,
            .CEP = cep,
            .Ativo = True,
            .CodigoUsuario = Codigo_Usuario,
            .CodigoUsuarioAtualizou = Codigo_Usuario,
            .DataAtualizacao = Dt_Atual,
            .DataCadastro = Dt_Atual,
            .CodigoFilial = txt_Filial.Text
        }
    End Function
    ''' <summary>
    ''' Builds a transfer from a C line, also needing 15 fields; codigoEntidade is the entity found
    ''' by CPF/CNPJ.
    ''' </summary>
    Private Function PopularDadosTransferencia(ByVal conteudoLinha As String(), ByVal codigoEntidade As Integer) As ContaCorrenteTransferencia
        'CodigoOperacao
        Dim codigoOperacao As String = conteudoLinha(2)
        'CodigoContaCorrenteEntrada
        Dim codigoContaEntrada As String = conteudoLinha(3)
        'CodigoContaCorrenteSaida
        Dim codigoContaSaida As String = conteudoLinha(4)
        'CodigoHistorico
        Dim codigoHistorico As String = conteudoLinha(5)
        'CodigoMoeda
        Dim codigoMoeda As String = If(String.IsNullOrWhiteSpace(conteudoLinha(6)), Nothing, conteudoLinha(6))
        'ValorMoeda
        Dim valorMoeda As String = If(String.IsNullOrWhiteSpace(conteudoLinha(7)), Nothing, conteudoLinha(7))
        'DataTransferencia
        Dim dataTransferencia As String = DateTime.ParseExact(conteudoLinha(8), "yyyyMMdd", CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss.fff")
        'ValorTransferencia
        Dim valorTransferencia As Decimal = If(String.IsNullOrWhiteSpace(conteudoLinha(9)), 0, Convert.ToDecimal(conteudoLinha(9)))
        'Referente
        Dim referrente As String = If(String.IsNullOrWhiteSpace(conteudoLinha(10)), Nothing, conteudoLinha(10))
        'NumeroDocumento
        Dim numeroDocumento As String = conteudoLinha(11)
        'NumeroCheque
        Dim numeroCheque As String = If(String.IsNullOrWhiteSpace(conteudoLinha(12)), Nothing, conteudoLinha(12))
        'CodigoCaixa 
        Dim codigoCaixa As String = conteudoLinha(13)
        'Observacao
        Dim observacao As String = If(String.IsNullOrWhiteSpace(conteudoLinha(14)), Nothing, conteudoLinha(14))
        'TabelaContabil
        Dim TabelaContabil As String = If(String.IsNullOrWhiteSpace(txt_TabelaContabil.Text), Nothing, txt_TabelaContabil.Text)

        ' Company and filial come from Codigo_Empresa and Codigo_Filial, not from the file; each
        ' integer field is converted with CType, so non-numeric text throws.
        Dim transferencia = New ContaCorrenteTransferencia() With {
            .CodigoEntidade = codigoEntidade,
            .CodigoOperacao = CType(codigoOperacao, Integer),
            .CodigoEmpresa = Codigo_Empresa,
            .CodigoFilial = Codigo_Filial,
            .CodigoContaCorrenteEntrada = CType(codigoContaEntrada, Integer),
            .CodigoContaCorrenteSaida = CType(codigoContaSaida, Integer),
            .CodigoHistorico = CType(codigoHistorico, Integer),
            .CodigoMoeda = If(codigoMoeda Is Nothing, Nothing, CType(codigoMoeda, Integer?)),
            .ValorMoeda = CType(valorMoeda, Decimal),
            .DataCadastro = Dt_Atual,
            .DataAtualizacao = Dt_Atual,
            .DataTransferencia = CType(dataTransferencia, Date),
            .ValorTransferencia = valorTransferencia,
            .Referente = referrente,
            .NumeroDocumento = numeroDocumento,
            .NumeroCheque = numeroCheque,
            .Observacao = observacao,
            .TabelaContabil = CType(TabelaContabil, Integer)
            }

        ' The cash code is assigned only when field 13 has text, so otherwise CodigoCaixa keeps
        ' its default.
        If String.IsNullOrWhiteSpace(conteudoLinha(13)) = False Then
            transferencia.CodigoCaixa = CType(codigoCaixa, Integer?)
        End If

        Return transferencia
    End Function
End Class
