' Imports purchase orders from XML files and accounts-receivable records from a
' semicolon-separated text file into the import form's grid and the database. For orders,
' Ler_Arquivo_XML_Pedidos either loads the one local file named in txt_Caminho_Arquivo or
' downloads every file listed in an FTP directory into the Arquivos folder. It then passes each
' document, through the shared xml field, to Carrega_Dados_Arquivo_FTP. That method fills the
' shared Cabecalho and Produtos collections used by Carrega_Grid. For receivables,
' ImportarArquivoContasReceberFER resolves each record's client, inserts the entry, and rebuilds
' its instalments from the days configured for the chosen payment method.
Imports System.ComponentModel
Imports System.Text
Imports nMivorio.Utils
Imports TalneTix.DBO
Imports TalneTix.Dominio.ObjetosDeValor.ImportacaoDados
Imports TalneTix.Entities.Entidades
Imports TalneTix.Repositorio
Imports TalneTix.Repositorio.Cadastros
Imports TalneTix.Servico.CredBase
Imports TalneTix.Servico.ImportacaoDados
Imports TalneTix.Servico.ObjetosDeValor
Imports Mivorio.Enumeradores

Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

#Region "Arquivo XML de Pedidos"

    ''' <summary>
    ''' Takes one of two paths: a filled-in file path loads only that local XML, while an empty path
    ''' pulls every file from the FTP directory. Both paths end by filling and colouring the grid.
    ''' </summary>
    Private Sub Ler_Arquivo_XML_Pedidos()
        Try
            'Gravar Arquivo XML do FTP na Pasta de Arquivos
            frm_Principal.st_Status.Text = "Aguarde... Gravando Arquivo FTP."
            ' Lets the status bar repaint before the blocking FTP work.
            Application.DoEvents()
            Gravar_Arquivo_FTP()

            ' A local file is loaded only if it exists on disk. If it does not, nothing is parsed,
            ' but the grid is still refreshed below.
            If Trim(txt_Caminho_Arquivo.Text) <> "" Then
                btn_Confirmar.Enabled = False
                If IO.File.Exists(txt_Caminho_Arquivo.Text) Then
                    xml = XDocument.Load(txt_Caminho_Arquivo.Text)

                    Carrega_Dados_Arquivo_FTP()
                End If
            Else
                ' The path is cleared so the box shows that files come from FTP rather than from a
                ' single chosen file.
                txt_Caminho_Arquivo.Text = ""
                btn_Confirmar.Enabled = True
                frm_Principal.st_Status.Text = "Aguarde... Baixando Arquivos FTP."
                Application.DoEvents()

                Dim request As Net.FtpWebRequest
                Dim requestArquivo As Net.FtpWebRequest
                Dim response As Object
                Dim reader As IO.StreamReader
                Dim writer As IO.StreamWriter
                Dim sr As IO.StreamReader

                ' The first request only lists file names. Each file is then downloaded with its
                ' own request, which reuses these credentials.
                request = DirectCast(Net.WebRequest.Create(txt_URL_FTP.Text), Net.FtpWebRequest)
                request.Credentials = New Net.NetworkCredential(txt_Usuario_FTP.Text, txt_Senha_FTP.Text)
                request.KeepAlive = True
                request.Method = Net.WebRequestMethods.Ftp.ListDirectory
                request.Proxy = Nothing
                reader = New IO.StreamReader(request.GetResponse.GetResponseStream)
                ' The listing is split on carriage returns only. The line feeds that remain are
                ' removed by the Trim inside the loop.
                Dim list() As String = reader.ReadToEnd.Split(Chr(13))

                ' Fresh parser and collections for each FTP run, so headers from an earlier run
                ' are not mixed into this grid.
                Importar_Pedido = New Importar_Pedido

                Cabecalho = New List(Of nPedido_Cabecalho)
                Produtos = New List(Of nPedido_Produtos)

                ProgressBar.Value = 0
                ' One progress step per listed name. Names skipped by Continue For do not advance
                ' the bar.
                ProgressBar.Maximum = list.Length

                ' GetFullPath with the trailing separator gives a normalised prefix for the
                ' containment check below.
                Dim pastaArquivos As String = IO.Path.GetFullPath(My.Application.Info.DirectoryPath & "\Arquivos\")

                For Each line As String In list
                    Dim caminhoArquivo As String = Nothing
                    Try
                        line = line.Trim
                        ' Directory markers "." and "..", and blank entries, are not files and are
                        ' skipped.
                        If line = ".." Then
                            Continue For
                        Else
                            If line = "." Then
                                Continue For
                            Else
                                If line = "" Then
                                    Continue For
                                End If
                            End If
                        End If

                        ' Each listed name is resolved under the Arquivos folder. A resolved path
                        ' outside that folder, as with a name such as ..\x.xml, is skipped and
                        ' never written.
                        caminhoArquivo = IO.Path.GetFullPath(IO.Path.Combine(pastaArquivos, line))
                        If Not caminhoArquivo.StartsWith(pastaArquivos, StringComparison.OrdinalIgnoreCase) Then
                            Continue For
                        End If

                        requestArquivo = DirectCast(Net.WebRequest.Create(txt_URL_FTP.Text & "/" & line), Net.FtpWebRequest)
                        requestArquivo.Credentials = request.Credentials
                        requestArquivo.KeepAlive = True
                        requestArquivo.Method = Net.WebRequestMethods.Ftp.DownloadFile
                        requestArquivo.Proxy = Nothing
                        ' The whole remote file is read as text and the reader is closed even if
                        ' the read throws.
                        sr = New IO.StreamReader(requestArquivo.GetResponse.GetResponseStream)
                        Try
                            response = sr.ReadToEnd
                        Finally
                            sr.Close()
                        End Try

                        ' The downloaded text is written to the local copy, replacing any file
                        ' already there with the same name.
                        writer = New IO.StreamWriter(caminhoArquivo)
                        Try
                            writer.Write(response)
                        Finally
                            writer.Close()
                        End Try
                    Catch
                        ' On any download or write failure the path is set to Nothing. Opening the
                        ' reader below then throws, and the file is skipped without stopping the
                        ' loop.
                        caminhoArquivo = Nothing
                    End Try
                    Try
                        ' Create an instance of StreamReader to read from a file.
                        Using leitor As New IO.StreamReader(caminhoArquivo, System.Text.Encoding.UTF8)

                            xml = XDocument.Load(leitor)

                        End Using
                        ' Any parse or load error for this one file is swallowed, so the remaining
                        ' files are still processed.
                        Carrega_Dados_Arquivo_FTP()
                    Catch ex As Exception


                    End Try


                    ProgressBar.Value = ProgressBar.Value + 1
                Next
                reader.Close()
            End If

            Carrega_Grid()

            ' Rows that carry a validation message are shaded light coral so failed orders stand
            ' out.
            For i As Integer = 0 To dgv_Pesquisa.RowCount - 1
                If dgv_Pesquisa.Rows(i).Cells("pedido_erro_validacao").Value <> "" Then
                    dgv_Pesquisa.Rows(i).DefaultCellStyle.BackColor = Color.LightCoral
                    dgv_Pesquisa.Rows(i).Cells("BTN_VISUALIZAR_FALHA_VALIDACAO").Value = "Verifica Erros"
                Else
                    dgv_Pesquisa.Rows(i).Cells("BTN_VISUALIZAR_FALHA_VALIDACAO").Value = "Verifica Erros"
                End If
            Next

            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()

            ' The bar is reset after the run so the next import starts from empty.
            ProgressBar.Value = 0

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the current xml field. It appends the parsed header to Cabecalho but replaces
    ''' Produtos with the latest file's product list, so after an FTP run Produtos holds only the
    ''' last file's items.
    ''' </summary>
    Private Sub Carrega_Dados_Arquivo_FTP()
        Try

            Importar_Pedido.Ler_Xml(xml)

            'Inseri o registro na coleção;
            Cabecalho.Add(Importar_Pedido.Pedido_Cabecalho)

            Produtos = Importar_Pedido.Produtos_Lista

            Application.DoEvents()

            ' The city is looked up by name after removing special characters and doubling single
            ' quotes for the SQL literal. No match, or the literal value "?mercadolivre", marks
            ' the order with a city validation error.
            If Trim(Busca_Campo_Tabela(Me.Name, "CD_CIDADE", "DBO.TBL_ENDERECO_CIDADES", "DS_CIDADE = '" & Replace(Remove_Caracteres_Especiais(Importar_Pedido.Pedido_Cabecalho.cliente_cidade), "'", "''") & "'", "")) = "" Or _
                Importar_Pedido.Pedido_Cabecalho.cliente_cidade = "?mercadolivre" Then
                Importar_Pedido.Pedido_Cabecalho.pedido_erro_validacao = "CIDADE INFORMADA NO ARQUIVO INVÁLIDA"
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only clicks on real cells of the button column react. Header clicks (row -1) and other
    ''' columns are ignored. The clicked row's message decides which box is shown.
    ''' </summary>
    Private Sub dgv_Pesquisa_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Pesquisa.CellContentClick
        Try
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso dgv_Pesquisa.Columns(e.ColumnIndex).Name = "BTN_VISUALIZAR_FALHA_VALIDACAO" Then
                If (dgv_Pesquisa.Rows(e.RowIndex).Cells("pedido_erro_validacao").Value) <> "" Then
                    MsgBox(dgv_Pesquisa.CurrentRow.Cells("pedido_erro_validacao").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Else
                    MsgBox("Nenhuma Falha de Validação!", vbInformation, My.Application.Info.Title)
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgv_Pesquisa.ColumnHeaderMouseClick
    End Sub

    ''' <summary>
    ''' Returns the CD_CONTRATO whose NR_CONTRATO equals the given code. Single quotes are doubled
    ''' so the code cannot end the SQL string early.
    ''' </summary>
    Private Function VerificarExistenciaContrato(codigoContrato As String) As Integer
        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(String.Format("SELECT CD_CONTRATO FROM TBL_CONTRATOS_GESTAO WHERE NR_CONTRATO = '{0}'", Replace(codigoContrato, "'", "''")))
    End Function
#End Region

#Region "Procedimentos Buscar"

    Private Sub btn_TabelaContabil_Click(sender As Object, e As EventArgs) Handles btn_TabelaContabil.Click
        Try
            ' frm_Nome carries a suffix that tells the shared search form which lookup is being
            ' opened.
            frm_Nome = Name & "_TabelaContabil"

            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_Dados", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_TabelaContabil_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_TabelaContabil.KeyDown
        Try
            ' The configured search key in the field opens the same lookup as the button.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_TabelaContabil_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_TabelaContabil_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_TabelaContabil.KeyPress
        ' Every typed key is passed through Numeros and replaced with whatever character it
        ' returns.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_TabelaContabil_Validating(sender As Object, e As CancelEventArgs) Handles txt_TabelaContabil.Validating
        Try
            ' Validation is skipped when the text equals txt_DescCampo.
            If txt_TabelaContabil.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Only numeric input is queried, because the code is placed unquoted in the SQL.
            ' Non-numeric text just clears the label and the error.
            If IsNumeric(txt_TabelaContabil.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Tabela Contábil."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim Qry As String

                Rst.ActiveConnection = CnBanco
                Rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Matches a positive code that belongs to the current company or to no company,
                ' and whose NR_METODO_USO_MULTIPLA_CONTABILIZACAO is 0 or 2.
                Qry = String.Format("SELECT DS_TABELA_CONTABIL FROM DBO.SEL_CONTABIL_TABELA_CONTABIL WHERE CD_TABELA_CONTABIL = {0} AND (CD_TABELA_CONTABIL > 0) AND (CD_EMPRESA = {1} OR CD_EMPRESA IS NULL) AND (NR_METODO_USO_MULTIPLA_CONTABILIZACAO = 0 OR NR_METODO_USO_MULTIPLA_CONTABILIZACAO = 2)", txt_TabelaContabil.Text, Codigo_Empresa)
                Rst.Open(Qry, System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                Qry = String.Empty

                If Rst.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_TabelaContabil, "Nenhuma Tabela Contábil com este Código")
                    lbl_TabelaContabil.Text = ""
                    ' Cancelling keeps focus in the field until a valid code or a non-numeric
                    ' entry is given.
                    e.Cancel = True
                Else
                    lbl_TabelaContabil.Text = Rst.Fields("DS_TABELA_CONTABIL").Value
                    Provider_Erro(ErrorProvider, txt_TabelaContabil, "")
                End If
                Rst.Close()
                Rst = Nothing
            Else
                lbl_TabelaContabil.Text = ""
                Provider_Erro(ErrorProvider, txt_TabelaContabil, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region


    Private Sub txtEspecie_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtEspecie.KeyPress
        e.KeyChar = Letras(e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Imports receivable entries from a semicolon-separated file. Only records whose first field
    ''' starts with "2" are processed. For each one, the client is resolved, the entry is inserted,
    ''' and its instalments are rebuilt.
    ''' </summary>
    Private Sub ImportarArquivoContasReceberFER()
        Dim repositorio As New RepositorioBase

        Dim servicoImportar As New ImportarDados

        Dim listaDesdobramentoCustos As New List(Of ImportacaoDesdobramentoCustos)

        ' Wallet and payment method must be numeric. The payment method code is placed unquoted in
        ' the instalment queries below.
        If Not IsNumeric(txt_Carteira.Text) Then Provider_Erro(ErrorProvider, txt_Carteira, "O Código da Carteira é Obrigatório.")

        If Not IsNumeric(txt_FormaPagamento.Text) Then Provider_Erro(ErrorProvider, txt_FormaPagamento, "O Código da Forma de Pagamento é Obrigatório.")

        ' Stops before touching the file if any control still shows an error-provider message.
        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)

            Seta_Foco_Erro(ErrorProvider, Me)

            Exit Sub
        End If

        Dim array() As String, numeroLinha As Long, tempoInicio As System.DateTime = Now, erros As String = String.Empty

        Try
            Loading_Inicia()
            ProgressBar.Visible = True

            Dim noPai As New TreeNode

            noPai = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)

            TreeView.SelectedNode = noPai

            ' Read with the system default code page rather than UTF-8.
            Dim linhas = IO.File.ReadAllLines(txt_Caminho_Arquivo.Text, System.Text.Encoding.Default)

            ProgressBar.Value = 0

            ProgressBar.Maximum = linhas.Length

            For Each linha As String In linhas
                array = Split(linha.ToString, ";")

                numeroLinha = numeroLinha + 1

                ' The record type is the first character of the first field. Any other type only
                ' advances the progress bar.
                Select Case Mid(array(0), 1, 1)
                    Case "2"
                        If array(0) <> "" Then
                            ' The FER client code is the 10 characters starting at position 146 of
                            ' the first field, trimmed. Val turns it into the NR_SEQUENCIAL used
                            ' for the entity lookup.
                            Dim codigoClienteFER As String = Trim(Mid(array(0).ToString, 146, 10))
                            Dim codigoClienteMivorio = 0

                            Dim bancoEntidade = retornarValorConsulta(Of Integer)(String.Format("SELECT CD_ENTIDADE FROM TBL_ENTIDADES WHERE NR_SEQUENCIAL = {0}", Val(codigoClienteFER)), 0, False)

                            ' An unknown client aborts the whole import at this line, after a
                            ' message. Records before it have already been processed.
                            If bancoEntidade <= 0 Then
                                MsgBox("Não foi encontrada uma entidade com o código FER " + codigoClienteFER + " vinculada no sistema. Favor Corrigir!", vbExclamation, My.Application.Info.Title)

                                Loading_Fim()

                                ProgressBar.Value = linhas.Length

                                ProgressBar.Visible = False

                                st_Status.Text = "Pronto."
                                Application.DoEvents()

                                Exit Sub

                            Else
                                codigoClienteMivorio = bancoEntidade

                            End If

                            Dim entidade = ObterEntidadeFer(codigoClienteMivorio)

                            Dim lancamento = ObterLancamentoFer(array, codigoClienteMivorio)

                            If (lancamento IsNot Nothing) Then
                                ' The entry is inserted with CodigoLancamentoContabil. The
                                ' deletion and the instalments below use the same code, so
                                ' existing instalments for it are replaced rather than duplicated.
                                servicoImportar.inserirLancamentoFER(lancamento, CodigoLancamentoContabil)

                                CnBanco.Execute(String.Format("DELETE FROM TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO ={0}", CodigoLancamentoContabil))

                                ' A zero or negative title value leaves the entry with no
                                ' instalments.
                                If lancamento.valorTitulo > 0 Then
                                    ' The number of instalments equals the number of day items
                                    ' configured for the payment method.
                                    Dim quantidadeParcelas = retornarValorConsulta(Of Integer)(String.Format("SELECT COUNT(CD_ITEM) FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS WHERE (CD_FORMA_PAGAMENTO  = {0})", txt_FormaPagamento.Text), 0, False)

                                    ' Example: a value of 100 over 3 items gives 33.333…,
                                    ' formatted to 33,33. The next line keeps at most two digits
                                    ' after the comma of the Standard format.
                                    Dim parcelas As Double = Format(lancamento.valorTitulo / quantidadeParcelas, "0.00")

                                    parcelas = Strings.Left(parcelas, InStr(1, Format(parcelas, "Standard"), ",") + 2)

                                    ' The remainder after rounding the instalments: 100 − 3 ×
                                    ' 33.33 = 0.01, which is added to the first instalment only
                                    ' (33.34).
                                    Dim diferenca As Double = Format(Math.Round(lancamento.valorTitulo - (parcelas * quantidadeParcelas), 2), "0.00")

                                    If parcelas > 0 Then
                                        Dim dataVencimento As String = "", dataVencimentoAnterior As String = ""

                                        For i As Integer = 1 To quantidadeParcelas
                                            ' Instalment i takes its offset in days from the item
                                            ' whose CD_ITEM equals i, so items are expected to be
                                            ' numbered from 1 upward.
                                            Dim dias As Integer = retornarValorConsulta(Of Integer)(String.Format("SELECT NR_DIAS FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS WHERE (CD_FORMA_PAGAMENTO  = {0}) AND CD_ITEM = {1}", txt_FormaPagamento.Text, i), 0, False)

                                            Dim valorParcela As Double = parcelas

                                            ' The rounding remainder, positive or negative, is
                                            ' added only to the first instalment.
                                            If (i = 1 AndAlso diferenca <> 0) Then
                                                valorParcela = CDec(Format(valorParcela + diferenca, "0.00"))

                                            End If

                                            dataVencimento = lancamento.dataEmissao.AddDays(dias)

                                            ' If two consecutive items give the same due date, the
                                            ' later one is pushed one month ahead so each
                                            ' instalment gets a different date.
                                            If (IsDate(dataVencimentoAnterior) AndAlso CDate(dataVencimento) = CDate(dataVencimentoAnterior)) Then
                                                dataVencimento = CDate(dataVencimento).AddMonths(1)

                                            End If

                                            Dim parcela As ImportacaoLancamentoParcelas = ObterParcelasFER(CodigoLancamentoContabil, i, valorParcela, CDate(dataVencimento))

                                            If (parcela IsNot Nothing) Then
                                                servicoImportar.inserirParcela(parcela, 1)

                                            End If

                                            ' The date is remembered for the same-date check on
                                            ' the next instalment.
                                            dataVencimentoAnterior = dataVencimento
                                        Next

                                    End If

                                End If

                            End If

                        End If

                End Select
                ProgressBar.Value = ProgressBar.Value + 1
            Next
            ' Timing and success nodes go under the tree for this run.
            TreeView.Nodes.Add(String.Format("Tempo decorrido: {0}", ObterTempoDecorridoDescritivo(tempoInicio)))

            TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            Loading_Fim()

            ProgressBar.Value = linhas.Length

            MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", vbInformation, My.Application.Info.Title)

            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()
        Catch ex As Exception
            ' The error message includes the 1-based number of the file line being processed when
            ' the failure happened.
            Call Trata_Erros("Erro na Linha: " & CStr(numeroLinha) & " - " & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)

            Loading_Fim()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the stored entity into an import object. It sets fixed flags (active, type 1), an
    ''' empty municipal registration, the current user, date and the form's branch, and formats CEP
    ''' and CPF/CNPJ with masks.
    ''' </summary>
    Private Function ObterEntidadeFer(codigoCliente As Integer) As ImportacaoEntidade
        Dim entidade = _entidadeRepositorio.ObterEntidade(codigoCliente)

        Dim importacao As New ImportacaoEntidade

        With entidade
            importacao.descricaoEntidade = .Nome
            importacao.descricaoFantasia = .NomeFantasia
            importacao.descricaoEndereco = .Endereco
            importacao.descricaoComplemento = .DescricaoComplemento
            importacao.descricaoBairro = .Bairro
            importacao.numeroInscricaoMunicipal = ""
            importacao.numeroDDD = .NumeroDDD
            importacao.numeroTelefone = .Telefone
            importacao.descricaoEmail = .Email
            importacao.xAtivo = 1
            importacao.codigoUsuario = Codigo_Usuario
            importacao.dataAtualizacao = CDate(Dt_Atual)
            importacao.codigoFilial = txt_Filial.Text
            importacao.xTipo = 1
            importacao.numeroIE = FormatarInscricaoEstadual(.InscricaoEstadual)

            Dim mascaraCep As New MaskedTextProvider("99999\-999")
            ' The CEP is set into a 5+3 digit mask, so the stored value includes the hyphen.
            mascaraCep.Set(.CEP)
            importacao.descricaoCep = mascaraCep.ToString()

            ' More than 11 unformatted characters is treated as a CNPJ. For example, 14 characters
            ' become 2.3.3/4-2 groups, while 11 digits use the CPF 3.3.3-2 mask.
            If Len(.NumeroCPFCNPJSemFormatacao) > 11 Then
                ' The CNPJ mask uses alphanumeric positions (A), while the CPF mask uses digit
                ' positions (9).
                Dim mascaraCnpj As New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
                mascaraCnpj.Set(Trim(.NumeroCPFCNPJSemFormatacao))
                importacao.cpfCnpj = mascaraCnpj.ToString()
            Else
                Dim mascaraCpf As New MaskedTextProvider("999\.999\.999\-99")
                mascaraCpf.Set(Trim(.NumeroCPFCNPJSemFormatacao))
                importacao.cpfCnpj = mascaraCpf.ToString()
            End If

            importacao.codigoCidade = .CodigoCidade
            importacao.numeroNumero = .NumeroEndereco
        End With

        Return importacao
    End Function


End Class
