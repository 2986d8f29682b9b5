' Issues the NFC-e for the current sale (the TBL_PDV row keyed by st_PDV.Text) and holds a few
' screen helpers. TransmitirNfceAutomaticamente is the entry point. It updates the row, builds and
' sends the XML through nMivorio_NFe, and prints the DANFE when cStat is "100". It falls back to
' TransmitirNfceContingenciaAutomaticamente when there is no connection, no certificate, a
' contingency code, or a failure under automatic mode. The contingency routine marks the row as
' type 9 and prints it, so both paths end in Relatorio_DANFE_NFCe and Procedures.GravarMD5. The
' remaining functions validate stock, pick the product image, build a service-list query and check
' whether the coupon can accept items.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports nMivorio.Configuracoes
Imports Mivorio.ViaCep
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Auxiliares
Imports Mivorio.Empresarial.Entities.Faturamento
Imports Mivorio.Empresarial.Entities.Repositorios
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Faturamento
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.TEF
Imports Mivorio.TEF.Entities
Imports Mivorio.TEF.Entities.Comandas
Imports Mivorio.TEF.Entities.Emitentes
Imports Mivorio.TEF.Entities.Extratos
Imports Mivorio.TEF.Negocios
Imports System.Linq
Imports Mivorio.SuporteOnline
Imports System.Reflection
Imports Mivorio.Empresarial.Bibliotecas
Imports nMivorio_NF_Devolucao
Imports Ninject
Imports nMivorio.Tools

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region " Declarações de Variáveis e Etc. "


#End Region

#Region "Métodos de contingência Automática, manual, etc"

    Public Sub TransmitirNfceContingenciaAutomaticamente()

        st_Status.Text = "Aguarde... Atualizando Dados Cupom Fiscal."
        ' The values are formatted straight into the SQL text, so st_PDV.Text, cdFrete and
        ' Cd_Serie_NFCe must already hold numeric codes. The row is flagged NR_TIPO_NFE 9,
        ' CD_STATUS 2 and X_CUPOM_CONTINGENCIA 1.
        RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE DBO.TBL_PDV SET NR_TIPO_NFE = 9, CD_FRETE = {0}, CD_SERIE_NF = {1}, CD_STATUS = 2, X_CUPOM_CONTINGENCIA = 1 " &
                                                                      " WHERE CD_PDV = {2}", cdFrete, Variaveis.Cd_Serie_NFCe, st_PDV.Text))

        ' The 24-hour warning is shown only when tipoEmissao is 1. For any other tipoEmissao the
        ' note goes to contingency silently.
        If Me.tipoEmissao = 1 Then
            Funcoes.MsgBoxTimer(String.Format("NFC-e emitida em modo contingência!{0}Você tem prazo de 24 horas para ajustá-la e refazer o envio", vbCrLf), {"OK"}, 5000)
        End If

        'ESPELHO CUPOM FISCAL
        Procedures.GravarMD5(String.Format("CD_PDV = {0}", st_PDV.Text), "TBL_PDV", "")

        'Imprimir Cupom Fiscal
        Variaveis.frm_Chamou = "frmNFCEAutomaticaContingencia"
        ' Nr_Tipo_NFE 9 mirrors the value just written to TBL_PDV, so the printed DANFE matches
        ' the stored row.
        Dim opcoes As New Opcoes_Danfe
        opcoes.Nr_Tipo_NFE = 9
        opcoes.ConfiguracaoImpressaoPOS = _configuracaoFaturamento.ImprimirNfce
        Relatorio_DANFE_NFCe(Me, st_PDV.Text, opcoes)
    End Sub


    ''' <summary>
    ''' Each branch that does not reach an authorization calls
    ''' TransmitirNfceContingenciaAutomaticamente, unless modoContingencia is Manual or neither
    ''' mode. Any exception is routed to Procedures.Trata_Erros with the method name, and nothing is
    ''' rethrown.
    ''' </summary>
    Public Sub TransmitirNfceAutomaticamente()

        Try

            'SE EXISTIR CONEXAO COM A INTERNET, VERIFICAR CORRETAMENTE SE EXISTEM ARQUIVOS DE CONTINGENCIA
            'SE NÃO EMITIR A NOTA AUTOMATICAMENTE
            Dim isConectadoInternet = tipoEmissao = 1 AndAlso verificaConexaoInternet()
            Loading_Fim()

            #Region "Processamento da NFC-e"
            ' AndAlso means the web probe runs only when tipoEmissao is 1. Any other mode goes
            ' straight to contingency at the Else branch.
            If isConectadoInternet Then

                st_Status.Text = "Aguarde... Atualizando Dados Cupom Fiscal."
                ' The timestamps, NR_TIPO_NFE 1 and series are written before XML_NFCe is called
                ' with the same st_PDV.Text.
                RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE DBO.TBL_PDV SET DT_CUPOM_FISCAL = GETDATE(), HR_CUPOM_FISCAL = GETDATE(), DT_LANCAMENTO = GETDATE(), HR_LANCAMENTO = GETDATE(), " &
                                                                              " NR_TIPO_NFE = 1, CD_FRETE = {0}, CD_SERIE_NF = {1} WHERE CD_PDV = {2}", cdFrete, Variaveis.Cd_Serie_NFCe, st_PDV.Text))

                ' If Get_Certificado_NFCe returns False, no XML is built and the sale goes to
                ' contingency.
                Dim Nota As New nfe

                'GERA A NOTA NO BD PARA EMISSÃO VIA NFCE
                If Nota.Get_Certificado_NFCe Then

                    Dim nfe As New nMivorio_NFe.nMivorio_NFe
                    ' This flag is also set True for the contingency codes, so the fallback block
                    ' below does not run a second contingency.
                    Dim isAutorizada As Boolean = False

                    Nota.XML_NFCe(nfe, st_PDV.Text, False, Variaveis.NR_TOKEN, Variaveis.NR_TOKEN_CSC, 0, False)

                    ' If Sucesso_Solicitacao is False, isAutorizada stays False and the
                    ' modoContingencia handling below decides what happens.
                    If nfe.Util.Validacoes.Sucesso_Solicitacao Then

                        ' Example: cStat "100" prints the authorized DANFE, and "108" or "109"
                        ' goes to contingency. Any other code, such as "204", leaves isAutorizada
                        ' False.
                        Dim isNotaAutorizada = nfe.Util.Validacoes.Retorno_Protocolo.cStat = "100"
                        Dim isNotaContingencia = nfe.Util.Validacoes.Retorno_Protocolo.cStat = "108" OrElse
                                                 nfe.Util.Validacoes.Retorno_Protocolo.cStat = "109"

                        If isNotaAutorizada Then
                            isAutorizada = True

                            lblSucessoTransmissao.Text = nfe.Util.Validacoes.Retorno_Protocolo.Mensagem_Retorno
                            ' The tick handler stops and disposes its own timer, so the success
                            ' label is cleared exactly once, one second later.
                            Dim timerMensagem As New System.Windows.Forms.Timer With {.Interval = 1000}
                            AddHandler timerMensagem.Tick, Sub()
                                                               timerMensagem.Stop()
                                                               timerMensagem.Dispose()
                                                               lblSucessoTransmissao.Text = String.Empty
                                                           End Sub
                            timerMensagem.Start()

                            Variaveis.frm_Chamou = "frmNFCEAutomatica"
                            ' The authorized print carries the protocol message, type 1 and the
                            ' access key chNFe, unlike the contingency print.
                            Dim opcoes As New Opcoes_Danfe(nfe.Util.Validacoes.Retorno_Protocolo.Mensagem_Retorno, 1, nfe.Util.Validacoes.Retorno_Protocolo.chNFe, _configuracaoFaturamento.ImprimirNfce)
                            Relatorio_DANFE_NFCe(Me, st_PDV.Text, opcoes)

                        ElseIf isNotaContingencia Then
                            ' This is set before the call so the If Not isAutorizada block is
                            ' skipped and contingency is not triggered twice.
                            isAutorizada = True
                            TransmitirNfceContingenciaAutomaticamente()

                        End If

                    End If

                    'Caso tenha ocorrido algum erro ao processar a nota no método acima, sera verificado se o caixa so
                    'deseja que o sistema processe a nota automaticamente depois caso a nota nao tenha sido gerada. O sistema
                    'segue caso nao tenha sido possivel gerar e nnao foi gerado nenhum aviso ao caixa e a nota fica pendente
                    If Not isAutorizada Then
                        ' In Automatic mode, contingency is forced. In Manual mode, the operator
                        ' gets the transmit form. Otherwise, only the SEFAZ message is shown and
                        ' the sale is left as it stands.
                        If Me.modoContingencia = TipoContingencia.Automatica Then
                            TransmitirNfceContingenciaAutomaticamente()
                        ElseIf Me.modoContingencia = TipoContingencia.Manual Then
                            ' frm_Nome is set before frm_NFCe_Transmitir is opened.
                            Variaveis.frm_Nome = String.Format("{0}_Transmitir", Me.Name)
                            Procedures.Centra_Pesquisa_Sem_Maximizar(frm_NFCe_Transmitir)
                        Else
                            MsgBox(nfe.Util.Validacoes.Retorno_Protocolo.Mensagem_Retorno, vbInformation, My.Application.Info.Title)
                        End If
                    End If

                Else
                    TransmitirNfceContingenciaAutomaticamente()
                End If

                'ESPELHO CUPOM FISCAL
                Procedures.GravarMD5(String.Format("CD_PDV = {0}", st_PDV.Text), "TBL_PDV", "")
            Else
                ' In the offline path, GravarMD5 runs once, inside the contingency routine. In the
                ' online fallback paths, it runs there and again after the If.
                TransmitirNfceContingenciaAutomaticamente()
            End If
            #End Region

        Catch ex As Exception
            'Trata os possíveis erros na mensagem
            Procedures.Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbCrLf, MethodBase.GetCurrentMethod.Name), Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True as soon as a response stream opens, and the Using blocks dispose the stream and
    ''' client. Any exception, such as a timeout or DNS failure, yields False.
    ''' </summary>
    Public Function verificaConexaoInternet() As Boolean
        Try
            Using client = New WebClient()
                Using stream = client.OpenRead("http://www.google.com")
                    Return True
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function

#End Region
#Region "Métodos da Tela "

    ''' <summary>
    ''' With Valida_Venda_Estoque_PDV 0, the check uses the passed stock. With 1 and a default
    ''' warehouse above 0, it queries that warehouse. Any other value, or 1 with no warehouse,
    ''' returns True without checking.
    ''' </summary>
    Private Function ValidarEstoque(CodigoProduto As Long, DescricaoProduto As String, EstoqueDisponivelProduto As Double) As Boolean
        'Se o caixa não quer vender itens em falta pode validar o estoque tanto no atual quanto no almoxarifado padrão.
        If Variaveis.Valida_Venda_Estoque_PDV <> 0 Then
            If Not (Variaveis.Valida_Venda_Estoque_PDV = 1 AndAlso Variaveis.Codigo_Almoxarifado_Padrao > 0) Then
                Return True
            End If
        End If

        Dim estoqueDisponivel As Double
        If Variaveis.Valida_Venda_Estoque_PDV = 0 Then
            'Caixa não quer vender itens em falta e isso está pegando do estoque atual original.
            estoqueDisponivel = EstoqueDisponivelProduto
        Else
            'Caixa não quer vender itens em falta e isso está pegando do almoxarifado padrão.
            estoqueDisponivel = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Double)(
                $"SELECT NR_ESTOQUE FROM TBL_MATERIAIS_ESTOQUE_ALMOXARIFADO WHERE CD_ALMOXARIFADO = {Variaveis.Codigo_Almoxarifado_Padrao} AND CD_MATERIAL = {CodigoProduto}")
        End If

        ' txt_NrQuantidade converts to 0 when it is not numeric, which always passes. Example:
        ' available 2 and requested 3 shows the message and returns False.
        If estoqueDisponivel < Funcoes.ToDouble(txt_NrQuantidade.Text, 0) Then
            Dim msg As New StringBuilder
            lbl_Produto.Text = $"Quantidade Solicitada Indisponível no Estoque{(IIf(Variaveis.Valida_Venda_Estoque_PDV = 0, ".", " do Almoxarifado."))}"
            msg.Append($"QUANTIDADE SOLICITADA INDISPONÍVEL NO {IIf(Variaveis.Valida_Venda_Estoque_PDV = 0, "ESTOQUE.", $"{vbCrLf}ESTOQUE DO ALMOXARIFADO.")}{vbCrLf}")
            msg.Append($"ESTOQUE DISPONÍVEL: {Format(estoqueDisponivel, "Standard")}{vbCrLf}")
            msg.Append($"QUANTIDADE SOLICITADA: {txt_NrQuantidade.Text}{vbCrLf}")
            msg.Append($"PRODUTO: {CodigoProduto} - {DescricaoProduto}{vbCrLf}")
            If Variaveis.Valida_Venda_Estoque_PDV = 1 Then
                msg.Append($"ALMOXARIFADO: {Variaveis.Codigo_Almoxarifado_Padrao}")
            End If

            MsgBox(msg.ToString, vbExclamation, My.Application.Info.Title)
            ' The discount-cancel flag is raised and the inputs are reset to an empty barcode and
            ' quantity 1 before refocusing.
            X_CancelaDesconto_Item = True
            txt_Codigo_Barra.Text = ""
            txt_NrQuantidade.Text = "1"
            txt_Codigo_Barra.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The image order is product bytes, then the branch logo, then the company logo, then none.
    ''' The bytes must be a valid image, or Image.FromStream throws.
    ''' </summary>
    Private Sub DefinirImagem(ImagemProduto As Object)

        If ImagemProduto IsNot Nothing Then

            Dim img As Byte() = CType(ImagemProduto, Byte())

            pb_Produto.Image = Image.FromStream(New MemoryStream(img))
        ElseIf Variaveis.Ds_Logo_Marca_Filial IsNot Nothing Then
            Me.pb_Produto.Image = Variaveis.Ds_Logo_Marca_Filial
        ElseIf Variaveis.Ds_Logo_Marca_Empresa IsNot Nothing Then
            Me.pb_Produto.Image = Variaveis.Ds_Logo_Marca_Empresa
        Else
            pb_Produto.Image = Nothing
        End If

    End Sub

    Private Sub GravarDadosLogItem()

    End Sub

    ''' <summary>
    ''' Only builds the SQL text. Running it is up to the caller, and codigoMaterial is interpolated
    ''' as a number.
    ''' </summary>
    Private Function RetornarPesquisaItemServico(codigoMaterial As Integer) As String
        Dim pesquisa As New StringBuilder

        pesquisa.AppendLine("SELECT DS_CODIGO_LISTA ")
        pesquisa.AppendLine("FROM DBO.TBL_SERVICOS_LISTA_SERVICOS ")
        pesquisa.AppendLine("INNER JOIN TBL_MATERIAIS ON TBL_MATERIAIS.CD_LISTA_SERVICO = TBL_SERVICOS_LISTA_SERVICOS.CD_LISTA")
        pesquisa.AppendLine($"WHERE CD_MATERIAL = {codigoMaterial}")

        Return pesquisa.ToString
    End Function

    ''' <summary>
    ''' This passes the first gate for an Nfce or SatCfe model with a nonzero item id, or whenever
    ''' the barcode box is numeric. If neither holds, it returns False without further checks.
    ''' </summary>
    Private Function VerificarStatusCupom(Optional CD_ID_Item As Integer = 0) As Boolean
        'Verifica se o Cupom Fiscal está Aberto ou Fechado
        If (Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora,
            New Long() {ModeloImpressora.Nfce, ModeloImpressora.SatCfe}) And CD_ID_Item <> 0) OrElse IsNumeric(txt_Codigo_Barra.Text) Then

            ' An MfeCfe model requires the integrator app to be running, and the app's label
            ' depends on IntegradorCanceladoLeiEstadual.
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                If Not verificarAppIntegrador() Then
                    MsgBox($"Inicie o aplicativo do {(If(Variaveis.IntegradorCanceladoLeiEstadual, "Monitor", "Integrador"))} MFE para efetuar vendas no PDV.", vbInformation + vbOKOnly, "Atenção")
                    Return False
                End If
            End If

            If Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora,
                New Long() {ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.Nfce, ModeloImpressora.PririroUsb}) Then

                ' For the listed printer models, a failed configuration check cancels the whole
                ' coupon before False is returned.
                If Verifica_Configuracao_ECF() = False Then
                    Call Cancelar_Cupom_Global(False, False)
                    Return False
                End If
            End If
            Return True
        End If
        Return False

    End Function

#End Region
End Class
