' A Windows form that issues a single-item NFC-e for a product code and a typed amount. Load
' creates the lookup services and the PDV repository, which every later handler relies on. The
' Transmit button first builds the item, then creates a new sale record or updates an existing
' one, and stores the item and, for new sales only, the payment row. It then asks the NF-e
' component to build and send the XML and reports the returned protocol status. The product field
' validates through a generic code-to-description lookup, which the search dialog also uses.
Imports nMivorio_NFe
Imports Ninject
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities.PDV
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Cadastros
Imports Mivorio.Empresarial.Repositorio.PDV
Imports Mivorio.Empresarial.Repositorio.Estoque.Cadastros
Imports Mivorio.Empresarial.Repositorio.Financeiro

Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design.Atributos
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios.Enums.Comum

Imports Mivorio.Empresarial.Utilitarios.Enums.Faturamento

Public Class TransmissaoNFCe

    ''' <summary>
    ''' All four services are null until TransmissaoNFCe_Load runs, so no handler can work before
    ''' the form has loaded.
    ''' </summary>
    Private _entidadeRepositorio As BuscaEntidadeServico
    Private _buscaFinanceiroServico As BuscaFinanceiroServico
    Private _buscaMaterialServico As BuscaMaterialServico
    Private _pdvRepositorio As PdvRepositorio


    ''' <summary>
    ''' Set by the caller before Transmit. It selects the wallet, the payment row and the card
    ''' brand.
    ''' </summary>
    Public CodigoFormaPagamento As Integer

    ''' <summary>
    ''' Customer whose registration supplies the CPF/CNPJ, the classification and the city (UF) used
    ''' to pick the item's natureza.
    ''' </summary>
    Public CodigoCliente As Integer

    Private _codigoPdv As Integer = 0

    ''' <summary>
    ''' Backed by an Integer, so the getter always returns a value and HasValue is always true.
    ''' Callers therefore tell a new sale from an existing one by testing for a value greater than
    ''' zero.
    ''' </summary>
    Public Property CodigoPdv As Nullable(Of Integer)
        Get
            Return _codigoPdv
        End Get
        Set(value As Nullable(Of Integer))
            _codigoPdv = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the sale header. With a positive CodigoPdv it reloads that record, overwrites the
    ''' amount, wallet and CPF/CNPJ, saves it and returns it with no further numbering. Otherwise it
    ''' builds and inserts a new record. A fresh, unsaved entity comes back when the insert yields
    ''' no positive id, and btnTransmitir_Click treats that as failure.
    ''' </summary>
    Private Function PopularDadosNFCe() As Mivorio.Empresarial.Entities.PDV.Pdv

        Dim pdv As New Mivorio.Empresarial.Entities.PDV.Pdv
        If CodigoPdv.HasValue AndAlso (CodigoPdv > 0) Then
            ' The record is found through a filter string built from the id, for example "CD_PDV =
            ' 15".
            pdv = _pdvRepositorio.ObterEntidade(Of Mivorio.Empresarial.Entities.PDV.Pdv)($"CD_PDV = {CodigoPdv}")
            pdv.Valor = Decimal.Parse(txtValorNFCe.Text)
            pdv.CodigoCarteira = _buscaFinanceiroServico.BuscarFormaPagamentoId(CodigoFormaPagamento).CodigoCarteira
            pdv.NumeroCpfCnpj = _entidadeRepositorio.BuscarEntidade(CodigoCliente).NumeroCPFCNPJ
            _pdvRepositorio.AtualizarEntidade(Of Mivorio.Empresarial.Entities.PDV.Pdv)(pdv, "")
            Return pdv
        End If

        ' The series comes from the printer configured for this terminal. The coupon number below
        ' is the last number in that company, branch and series plus one, so a last note of 41
        ' gives 42.
        Dim serieNota As Integer = _pdvRepositorio.ObterImpressora(CInt(Nr_Codigo_Impressora_PDV)).SerieNFCE

        Dim dtAtualizacao As New DateTime

        ' Every date and time on the header shares this one value, set one minute ahead of the
        ' clock.
        dtAtualizacao = Date.Now().AddMinutes(1)
        pdv.CodigoEmpresa = Codigo_Empresa
        pdv.CodigoFilial = Codigo_Filial
        pdv.CodigoEntidade = CodigoCliente
        pdv.CodigoFormaPagamento = CodigoFormaPagamento
        pdv.Status = EStatusLancamento.PAGAMENTODADO
        pdv.CodigoUsuario = Codigo_Usuario
        pdv.CodigoSerie = serieNota
        pdv.NumeroCupomFiscal = _pdvRepositorio.BuscarNumeroUltimaNota(Codigo_Empresa, Codigo_Filial, serieNota) + 1
        pdv.CodigoUsuarioAtualizou = Codigo_Usuario
        pdv.CodigoImpressora = Nr_Codigo_Impressora_PDV
        pdv.DataLancamento = dtAtualizacao
        pdv.DataLancamento = dtAtualizacao
        pdv.HoraCupomFiscal = dtAtualizacao
        pdv.HoraLancamento = dtAtualizacao
        pdv.DataCadastro = dtAtualizacao
        ' These fixed codes are written as is for every new sale, along with a quantity of one and
        ' zero discount and change.
        pdv.TipoNfe = 1
        pdv.DataCupomFiscal = dtAtualizacao
        pdv.DataAtualizacao = dtAtualizacao
        pdv.DataEmissao = dtAtualizacao
        pdv.Valor = Decimal.Parse(txtValorNFCe.Text)
        pdv.ValorDesconto = 0
        pdv.ValorTroco = 0
        pdv.QuantidadeItens = 1
        pdv.CodigoVendedor = _entidadeRepositorio.BuscarEntidadeFilial(Codigo_Filial, Codigo_Empresa).CodigoVendedor
        pdv.CodigoCarteira = _buscaFinanceiroServico.BuscarFormaPagamentoId(CodigoFormaPagamento).CodigoCarteira
        pdv.NumeroCpfCnpj = _entidadeRepositorio.BuscarEntidade(CodigoCliente).NumeroCPFCNPJ
        pdv.CodigoFrete = 9
        pdv.CodigoIndicadorPresenca = 1

        ' The repository returns the new record's id. A value of zero or less means nothing was
        ' stored.
        pdv.Codigo = _pdvRepositorio.InserirPdv(pdv)

        If pdv.Codigo > 0 Then
            Return pdv
        End If

        Return New Mivorio.Empresarial.Entities.PDV.Pdv

    End Function

    ''' <summary>
    ''' Builds the single line item, always item 1 with quantity 1. Its unit and total price are
    ''' both the typed amount. The caller passes 0 and sets the real header id only after the header
    ''' is saved.
    ''' </summary>
    Private Function PopularDadosNFCeItem(codigoLancamento As Integer) As PdvItens

        Dim pdvItens As New PdvItens
        ' Convert.ToInt64 throws on text that is not an integer. btnTransmitir_Click checks
        ' IsNumeric first, and any remaining exception ends in its Catch.
        Dim material = _buscaMaterialServico.BuscarMaterial(Convert.ToInt64(txtProduto.Text))


        Dim classificacao = _entidadeRepositorio.BuscarEntidadeClassificacao(CodigoCliente)
        Dim cidadeFilial = _entidadeRepositorio.BuscarCidadeEntidade(_entidadeRepositorio.BuscarEntidadeFilial(Codigo_Filial, Codigo_Empresa).Codigo)

        Dim cidadeCliente = _entidadeRepositorio.BuscarEntidadeCidade(CodigoCliente)
        Dim natureza As BD.Tabelas.NaturezaMaterial

        ' The natureza depends on whether the branch and the customer are in the same state. When
        ' the UF differs it uses the material's CodigoCmeFUF, otherwise CodigoCmeDUF. .Value
        ' throws if the chosen code is empty.
        If cidadeFilial.Uf <> cidadeCliente.Uf Then

            natureza = _buscaMaterialServico.BuscarNatureza(material.CodigoCmeFUF.Value)

        Else

            natureza = _buscaMaterialServico.BuscarNatureza(material.CodigoCmeDUF.Value)

        End If

        pdvItens.CodigoUsuario = Codigo_Usuario
        pdvItens.CodigoUsuarioAtualizou = Codigo_Usuario

        pdvItens.DescricaoNatureza = natureza.Descricao
        pdvItens.CodigoMaterial = material.Codigo
        pdvItens.DataCadastro = DateTime.Now
        pdvItens.DataAtualizacao = DateTime.Now
        pdvItens.CodigoItem = 1
        pdvItens.CodigoLancamento = codigoLancamento
        pdvItens.ValorTotal = Decimal.Parse(txtValorNFCe.Text)
        pdvItens.ValorUnitario = Decimal.Parse(txtValorNFCe.Text)
        pdvItens.Quantidade = 1
        pdvItens.Unidade = _buscaMaterialServico.BuscarUnidade(material.CodigoUnidade).Abreviatura

        pdvItens.CodigoCme = natureza.Codigo
        pdvItens.DescricaoCME = natureza.Descricao
        pdvItens.DescricaoMaterial = material.Descricao


        Return pdvItens

    End Function

    ''' <summary>
    ''' Builds the single payment row from the saved header: the same amount, wallet, payment method
    ''' and customer, plus the brand found for that payment method.
    ''' </summary>
    Private Overloads Function PopularPdvFormasPagamentoMultiplasPos(pdv As Mivorio.Empresarial.Entities.PDV.Pdv) As Mivorio.Empresarial.Entities.PDV.PdvFormasPagamentoMultiplas

        Dim formaPagamentoBandeira As BD.Tabelas.Finaceiro.FormaPagamentoBandeira = _buscaFinanceiroServico.BuscarBandeiraFormaPagamento(pdv.CodigoFormaPagamento)

        Dim pdvFormasPagamentoMultiplas As New Mivorio.Empresarial.Entities.PDV.PdvFormasPagamentoMultiplas

        pdvFormasPagamentoMultiplas.CodigoPdv = pdv.Codigo

        ' The TEF NSU is stored as at most its last five characters. "123456789" becomes "56789",
        ' and "1234" is kept whole. With no NSU the field is left unset.
        If (Not Nr_NSU_Transação_TEF Is Nothing) AndAlso (Nr_NSU_Transação_TEF.Length <= 5) Then
            pdvFormasPagamentoMultiplas.Nsu = Nr_NSU_Transação_TEF
        ElseIf (Not Nr_NSU_Transação_TEF Is Nothing) Then
            pdvFormasPagamentoMultiplas.Nsu = Nr_NSU_Transação_TEF.Substring(Nr_NSU_Transação_TEF.ToString.Length - 5)
        End If

        pdvFormasPagamentoMultiplas.CodigoCarteira = pdv.CodigoCarteira

        pdvFormasPagamentoMultiplas.CodigoFormaPagamento = pdv.CodigoFormaPagamento

        pdvFormasPagamentoMultiplas.ValorPagamento = pdv.Valor

        pdvFormasPagamentoMultiplas.CodigoEntidadePdvFormasPagamentoMultiplas = pdv.CodigoEntidade

        pdvFormasPagamentoMultiplas.Bandeira = formaPagamentoBandeira.DescricaoBandeira

        pdvFormasPagamentoMultiplas.ValorTroco = 0

        Return pdvFormasPagamentoMultiplas

    End Function

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The steps run in order. Each one needs the result of the one before it, so the NFC-e is only
    ''' requested after the header, item and payment rows exist in the database.
    ''' </summary>
    Private Sub btnTransmitir_Click(sender As Object, e As EventArgs) Handles btnTransmitir.Click

        Try

            If IsNumeric(txtProduto.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txtProduto, "Código do Produto é Obrigatório.")
                Exit Sub
            End If

            Dim pdv As Mivorio.Empresarial.Entities.PDV.Pdv

            ' The item is built before the header, so a missing material, natureza or unit fails
            ' before any sale record is inserted or changed.
            Dim pdvItem As PdvItens = PopularDadosNFCeItem(0)

            pdv = PopularDadosNFCe()

            If pdv.Codigo <= 0 Then
                MsgBox("Não foi possível gravar a venda.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If


            Dim serie As Integer = _pdvRepositorio.ObterImpressora(CInt(Nr_Codigo_Impressora_PDV)).SerieNFCE

            ' Runs after the header has taken its number from the series, using the series read
            ' from the printer again.
            _pdvRepositorio.AtualizarSerieCupom(serie)

            pdvItem.CodigoLancamento = pdv.Codigo
            _pdvRepositorio.InserirPdvItem(pdvItem)
            ' The payment row is inserted only for newly created sales. An existing record keeps
            ' its current payment rows.
            If Not CodigoPdv.HasValue OrElse CodigoPdv.Value <= 0 Then
                _pdvRepositorio.InserirPdvFormasPagamentoMultiplas(PopularPdvFormasPagamentoMultiplasPos(pdv))
            End If

            ''montando e gerando NFCe

            Dim objGera_NFe As New nfe
            Dim xnfe As New nMivorio_NFe.nMivorio_NFe

            ' The NF-e component reads the sale back by its id, using the token and CSC, and puts
            ' the result into xnfe.Util.Validacoes.
            objGera_NFe.XML_NFCe(xnfe, pdv.Codigo, False, NR_TOKEN, NR_TOKEN_CSC, 0, False)

            If xnfe.Util.Validacoes.Sucesso_Solicitacao = True Then

                ' Only status "100" shows the approval and prints the receipt. Any other outcome
                ' shows the returned status and message before the form closes.
                If xnfe.Util.Validacoes.Retorno_Protocolo.cStat = "100" Then

                    ' Marks the DANFE print as coming from this form before the report runs.
                    frm_Chamou = Me.Name & "_Danfe_NFCe"

                    Dim Msg_Autorizada As New System.Text.StringBuilder

                    Msg_Autorizada.AppendLine("Dados Da NFCe")
                    Msg_Autorizada.AppendLine(xnfe.Util.Validacoes.Retorno_Protocolo.chNFe)
                    Msg_Autorizada.AppendLine(xnfe.Util.Validacoes.Retorno_Protocolo.Mensagem_Retorno)

                    MsgBox(Msg_Autorizada.ToString, MsgBoxStyle.Information, My.Application.Info.Title)

                    Relatorio_DANFE_NFCe(Me, pdv.Codigo, New Opcoes_Danfe(xnfe.Util.Validacoes.Retorno_Protocolo.Mensagem_Retorno, _
                                                                       Mid$("1-EMISSÃO NORMAL", 1, 1), _
                                                                       xnfe.Util.Validacoes.Retorno_Protocolo.chNFe, 0))

                Else

                    MsgBox("NFCe não autorizada." & vbCrLf & xnfe.Util.Validacoes.Retorno_Protocolo.cStat & " - " & xnfe.Util.Validacoes.Retorno_Protocolo.Mensagem_Retorno, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                End If

            Else

                MsgBox("A solicitação de autorização da NFCe falhou. A NFCe não foi autorizada.", MsgBoxStyle.Critical, My.Application.Info.Title)

            End If

            ' The form closes after every outcome of the request, authorized or not.
            Me.Close()

        Catch ex As Exception
            ' Any exception, including a failed parse of the amount or a missing lookup, is
            ' reported with the handler's name, and the form closes.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Me.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Opens the generic search over TBL_MATERIAIS. When the dialog reports a selection, the chosen
    ''' code is resolved into the product code box and its label, and the field's error is cleared.
    ''' </summary>
    Private Sub btnProduto_Click(sender As Object, e As EventArgs) Handles btnProduto.Click

        Try

            Dim parametros As jalneMex.ParametrosPesquisa = New jalneMex.ParametrosPesquisa()
            parametros.tituloFormulario = "Pesquisa de Produto"
            parametros.AdicionarColunaGrid("Código", "CD_MATERIAL", False, 80, True, False, DataGridViewContentAlignment.NotSet)
            parametros.AdicionarColunaGrid("Descrição", "DS_MATERIAL", True, 400, True, True, DataGridViewContentAlignment.NotSet)
            parametros.AdicionarColunaGrid("Observação", "DS_OBS", True, 400, True, True, DataGridViewContentAlignment.NotSet)
            parametros.tabelaPesquisa = "TBL_MATERIAIS"
            parametros.sqlPesquisa = "SELECT CD_MATERIAL, DS_MATERIAL, DS_OBS FROM TBL_MATERIAIS"

            Dim formPesquisar As frmPesquisaPadraoPraticagem = New frmPesquisaPadraoPraticagem(parametros)
            formPesquisar.ShowDialog()

            If SelecionouRegistroPesquisa Then
                BuscaNomePesquisaSecundaria(formPesquisar.CodigosPesquisados, "TBL_MATERIAIS", Me.lblProduto, txtProduto, "DS_MATERIAL", "CD_MATERIAL", "", False)
                Provider_Erro(frm_Principal.ErrorProvider, Me.txtProduto, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up one column by a numeric code and shows it in campoReceberConsulta. It returns True
    ''' only when a non-empty value is found. When nothing is found both controls are cleared and,
    ''' if the field is required, an error is flagged. For non-numeric input only the display is
    ''' cleared, and the function ends without Return, which gives False.
    ''' </summary>
    Public Function BuscaNomePesquisaSecundaria(ByVal codigo As String, ByVal nomeTabela As String, ByRef campoReceberConsulta As Control, ByRef campoReceberCodigo As Control, ByVal campoPesquisa As String,
    ByVal campoFiltro As String, Optional filtroAdicional As String = "", Optional ByVal campoObrigatorio As Boolean = True) As Boolean
        If IsNumeric(codigo) Then
            ' The code and optional filter go straight into the SQL text. Only numeric codes reach
            ' this point, because of the IsNumeric check above.
            Dim consultaSql As String = $"SELECT {campoPesquisa} FROM {nomeTabela} WHERE {campoFiltro}  = {codigo} "

            If filtroAdicional <> "" Then
                consultaSql += $" AND {filtroAdicional}"
            End If

            campoReceberConsulta.Enabled = True
            campoReceberConsulta.Text = retornarValorConsulta(Of String)(consultaSql, Nothing, False)
            campoReceberCodigo.Text = codigo

            If (campoReceberConsulta.Text = "") Then
                Provider_Erro(frm_Principal.ErrorProvider, campoReceberCodigo, If(campoObrigatorio, "Nenhum Registro Localizado!", ""))
                campoReceberCodigo.Text = ""
                campoReceberConsulta.Text = ""
                Return False
            Else
                Provider_Erro(frm_Principal.ErrorProvider, campoReceberCodigo, "")
                Return True
            End If

        Else
            campoReceberConsulta.Text = ""

            Provider_Erro(frm_Principal.ErrorProvider, campoReceberCodigo, If(campoObrigatorio, "Campo obrigatório!", ""))

        End If
    End Function

    ''' <summary>
    ''' Each service is given a context from the IoC kernel, while the PDV repository uses the
    ''' shared RepositorioBaseEmpresarial instance.
    ''' </summary>
    Private Sub TransmissaoNFCe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblDataEmissao.Text = DateTime.Now.ToString("d")
        _entidadeRepositorio = New BuscaEntidadeServico(IoC.Kernel.Get(Of BD.BancoContexto))

        _buscaFinanceiroServico = New BuscaFinanceiroServico(IoC.Kernel.Get(Of BD.BancoContexto))

        _buscaMaterialServico = New BuscaMaterialServico(IoC.Kernel.Get(Of BD.BancoContexto))
        _pdvRepositorio = New PdvRepositorio(DBO.RepositorioBaseEmpresarial.ObterInstancia)

    End Sub

    ''' <summary>
    ''' A typed code is resolved to its description on leaving the field. An empty field is flagged
    ''' as required, but focus is not held because e.Cancel is never set.
    ''' </summary>
    Private Sub txtProduto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtProduto.Validating
        If txtProduto.Text <> "" Then
            BuscaNomePesquisaSecundaria(txtProduto.Text, "TBL_MATERIAIS", Me.lblProduto, txtProduto, "DS_MATERIAL", "CD_MATERIAL", "", False)
            Provider_Erro(frm_Principal.ErrorProvider, Me.txtProduto, "")
        Else
            Provider_Erro(frm_Principal.ErrorProvider, Me.txtProduto, "Código do Produto é Obrigatório.")
            Return
        End If
    End Sub

    Private Sub txtProduto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtProduto.KeyPress
        ' Enter acts as Tab, moving focus on and so starting validation.
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txtProduto_KeyDown(sender As Object, e As KeyEventArgs) Handles txtProduto.KeyDown
        If e.KeyCode = Keys.Tab Then
            btnProduto_Click(sender, e)
        End If

        ' Tab or the key held in Cd_Campo_Pesq opens the product search.
        If e.KeyCode = Cd_Campo_Pesq Then
            btnProduto_Click(sender, e)
        End If
    End Sub

    Private Sub txtValorNFCe_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorNFCe.KeyPress
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{TAB}")
            Exit Sub
        End If
        ' Only digits, backspace and the comma decimal separator get through. Every other key is
        ' dropped, so the text stays parseable by Decimal.Parse under a comma-decimal culture.
        Select Case e.KeyChar
            Case "0"c To "9"c
                e.Handled = False
            Case Chr(8) ' BackSpace.
                e.Handled = False
                Exit Sub
            Case Chr(44) 'Virgula
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Sub txtValorNFCe_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtValorNFCe.Validating
        ' On leaving the field the text is rewritten with the "Standard" named format, which the
        ' later Decimal.Parse calls read.
        txtValorNFCe.Text = Format(txtValorNFCe.Text, "Standard")
    End Sub
End Class
