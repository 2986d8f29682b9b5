' Startup configuration for the main point-of-sale form. Each method either loads one group of
' settings into shared form fields or shows and hides menus, panels and labels. The settings
' include user permissions, financial options, the scale's serial port, the printer series and the
' fiscal equipment, read from the database or from a local XML file. Menus and labels depend on
' the state in st_UF, the fiscal model in Codigo_Modelo_Impressora and the loaded flags. Because
' the methods share those fields, order matters: ConfigurarMenusPaineisPAF reads a permission set
' by BuscarConfiguracoesUsuario, and VerificarIntegradorMFE relies on IsMfe set by
' ConfigurarInterface.
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports BemaFiscal
Imports nMivorio.Configuracoes
Imports nMivorio.SATCFe
Imports nMivorio.Tools
Imports NFe.Classes
Imports NFe.Classes.Informacoes
Imports NFe.Classes.Informacoes.Total
Imports NFe.Converter
Imports NFe.Danfe.Base
Imports NFe.Danfe.Fast
Imports NFe.Servicos
Imports NFe.Servicos.Retorno
Imports NFe.Utils
Imports NFe.Utils.Email
Imports NFe.Utils.Extensions
Imports NFe.Wsdl
Imports Mivorio
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Negocios.Cadastros
Imports Mivorio.Empresarial.Utilitarios

Imports System.Security.Cryptography.X509Certificates
Imports Mivorio.Empresarial.Entities.Negocios.NotasFiscais.PagamentoDuplicata
Imports Caliburn.Micro
Imports Mivorio.Empresarial.Entities.Negocios.NotasFiscais
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Cadastros
Imports Mivorio.Empresarial.DBO
Imports Mivorio.ViaCep
Imports Mivorio.Mapper
Imports Mivorio.Empresarial.Entities
Imports nMivorio.Tools.Sorter
Imports nMivorio.SATCFe.Expoentes
Imports Mivorio.Empresarial.Design.ViewModels.Cadastros
Imports Mivorio.Empresarial.Design
Imports Mivorio.Empresarial.Negocios.Financeiro
Imports System.Xml

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis"


#End Region

    ''' <summary>
    ''' Sets header alignment for the product grid: codes, unit, tax situation and cancel flag are
    ''' centred, and rates, quantities and money values are right-aligned.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            'FUNÇÃO QUE ALINHA AS COLUNAS DO HEADER.
            dgv_Produtos.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Produtos.Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Produtos.Columns("DS_UNIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Produtos.Columns("NR_SITTRIBUTARIA_ECF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Produtos.Columns("AL_ICMS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Produtos.Columns("NR_QUANTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Produtos.Columns("VL_UNITARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Produtos.Columns("VL_DESCONTO_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Produtos.Columns("VL_DESCONTO_RATEADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Produtos.Columns("VL_ACRESCIMO_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Produtos.Columns("VL_ACRESCIMO_RATEADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Produtos.Columns("VL_TOTAL_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Produtos.Columns("X_CANCELADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Produtos.AutoGenerateColumns = False
        Catch ex As Exception
            ' Errors go to Trata_Erros with the message plus the current method's name, so the
            ' failing step can be identified.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Function verificarAppIntegrador() As Boolean
        ' True when at least one running process has the chosen name; the flag
        ' IntegradorCanceladoLeiEstadual switches the process looked for from "Integrador" to
        ' "Monitor".
        Return Process.GetProcessesByName(If(IntegradorCanceladoLeiEstadual, "Monitor", "Integrador")).Length <> 0
    End Function


    ''' <summary>
    ''' Copies the logged-in user's PDV permissions (drawer, discounts, cash in/out, item cancel,
    ''' unit price edit, closing) into form fields. When the query finds nothing, the fields keep
    ''' their previous values.
    ''' </summary>
    Private Sub BuscarConfiguracoesUsuario()
        Dim config = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(RetornarConsultaConfiguracoesUsuario())

        If config IsNot Nothing Then
            X_Permissao_Abrir_Gaveta = config.X_PERMITIR_ABRIR_GAVETA_PDV
            X_Permite_Desconto_PDV = config.X_PERMITE_DESCONTO_PDV
            X_Permite_Desconto_Item_PDV = config.X_PERMITE_DESCONTO_ITEM_PDV
            X_Permite_Suprimento_PDV = config.X_PERMITE_SUPRIMENTO
            X_Permite_Sangria_PDV = config.X_PERMITE_SANGRIA
            X_Permite_Cancelar_Item_Cupom = config.X_CANCELA_ITEM_CUPOM_FISCAL
            X_Permite_Alterar_Valor_Unitario_SAT = config.X_PERMITE_ALTERAR_VALOR_UNITARIO_SAT
            permiteFechamento = config.X_PERMITE_FECHAMENTO_NFCESAT_DAV
        End If
    End Sub

    Private Sub ConfigurarMenusPaineisPAF()

        ' Configuration code for the PAF by state; values above zero turn on the SC-specific
        ' panels, and 2 also hides Bloco X management and locks the fiscal menu message.
        Dim codigoConfig = _entidadeRepositorio.ObterCodigoConfiguracaoPafEcPorEstado(st_UF.Text)

        If st_UF.Text = "SC" AndAlso codigoConfig > 0 Then
            pnlNFPafSC.Visible = True
            pnlNFPafSCAuxiliar.Visible = True
            If codigoConfig = 2 Then
                mensagemPadraoPafNFCe = "MENU FISCAL INACESSÍVEL NESTA TELA"
                GerenciamentoBlocoXToolStripMenuItem.Visible = False
            End If

            If st_UF.Text = "SC" AndAlso codigoConfig = 2 Then
                mnu_Registros_Meios_Pagamento_PAFNFCe.Visible = True
            End If
        End If


        ' The delivery receipt menu is shown for every state except SC, PI, TO and MS; it is never
        ' hidden here, so its designer state applies otherwise.
        If st_UF.Text <> "SC" AndAlso st_UF.Text <> "PI" AndAlso st_UF.Text <> "TO" AndAlso st_UF.Text <> "MS" Then
            mnu_Fiscal_ImprimirComprovanteEntrega.Visible = True
        End If

        ' Exchange receipts are available only for the NFC-e, SAT and MFE models.
        mnu_Fiscal_ImprimirTrocaMercadoria.Visible = (Codigo_Modelo_Impressora = ModeloImpressora.Nfce) Or (Codigo_Modelo_Impressora = ModeloImpressora.SatCfe) Or (Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe)
        mnu_Fiscal_ImprimirCarne.Visible = True

        ' Unit price editing needs both the user permission and a SAT or NFC-e model; this only
        ' enables the box, so it stays as it was when the condition fails. Because it reads
        ' X_Permite_Alterar_Valor_Unitario_SAT, BuscarConfiguracoesUsuario must run first.
        If (X_Permite_Alterar_Valor_Unitario_SAT And (Codigo_Modelo_Impressora = ModeloImpressora.SatCfe Or Codigo_Modelo_Impressora = ModeloImpressora.Nfce)) Then
            txt_VlUnitario.Enabled = True
        End If
    End Sub

    Private Sub VerificarIntegradorMFE()
        ' For the MFE model, warns when the integrator or monitor application is not running; the
        ' sale flow is not blocked here.
        If (Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe) AndAlso Not verificarAppIntegrador() Then
            MsgBox($"Será necessário iniciar o aplicativo do {If(IntegradorCanceladoLeiEstadual, "Monitor", "Integrador")} MFE para efetuar vendas no PDV.", vbInformation, "Atenção")
        End If

        ' CreateDirectory also creates missing parents, so these two calls build C:/Integrador as
        ' well. IsMfe is set only by ConfigurarInterface, which must therefore run before this
        ' method for the folders to be made.
        If Not Directory.Exists("C:/Integrador") AndAlso IsMfe Then
            Directory.CreateDirectory("C:/Integrador/Input")
            Directory.CreateDirectory("C:/Integrador/Output")
        End If
    End Sub

    Private Sub BuscarConfiguracoesIniciaisPDV()
        ' CBool turns the returned text "True" or "False" (default "False") into a Boolean; text
        ' that is neither a boolean nor a number would raise InvalidCastException.
        utilizaPlacaKmObsOS = CBool(Funcoes.retornarValorConsulta(Of String)($"Select X_GERAR_VEICULO_OS_AGRUPADA from SEL_CONFIGURACOES_ORDEM_SERVICO where CD_FILIAL = {Variaveis.Codigo_Filial} And CD_EMPRESA = {Variaveis.Codigo_Empresa}", "False", False))

        X_Ratear_Desconto_Produto_Promocao = Funcoes.retornarValorConsulta(Of Boolean)($"SELECT X_RATEAR_DESCONTO_PRODUTO_PROMOCAO FROM TBL_PDV_CONFIGURACOES WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa} AND CD_FILIAL = {Variaveis.Codigo_Filial}", CBool("False"), False)

        X_Regra_Pis_Cofins_CSLL = CBool(Funcoes.retornarValorConsulta(Of String)($"Select X_REGRA_PIS_COFINS_CSLL_CUMULATIVA FROM DBO.SEL_IMPOSTOS WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa}", "False", False))
    End Sub

    Private Sub BuscarConfiguracoesBalanca()
        ' The scale is configured only when ConfigBalanca.xml sits beside the executable; without
        ' it the port stays unopened and the reader timer stays off.
        If IO.File.Exists(My.Application.Info.DirectoryPath & "\ConfigBalanca.xml") = True Then
            Dim X_Porta_Leitora = String.Empty, X_Bound_Rate = String.Empty, X_Data_Bits = String.Empty
            Dim ds As New DataSet
            ds = RetornaConfiguracoesBalanca()
            ' Only the first row of the first table is used; an empty dataset leaves the port name
            ' blank, which skips the setup below.
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    X_Porta_Leitora = ds.Tables(0).Rows(0)("leitora_porta").ToString
                    X_Bound_Rate = ds.Tables(0).Rows(0)("leitora_boudrate").ToString
                    X_Data_Bits = ds.Tables(0).Rows(0)("leitora_databits").ToString
                End If
            End If

            If X_Porta_Leitora <> "" Then
                ' OpenSerialPort returns an already open port; the values below are applied to the
                ' open port. BaudRate and DataBits come from text through implicit conversion, so
                ' non-numeric text would throw.
                Porta_Leitora_Balanca = My.Computer.Ports.OpenSerialPort(X_Porta_Leitora)
                Porta_Leitora_Balanca.BaudRate = X_Bound_Rate
                Porta_Leitora_Balanca.DataBits = X_Data_Bits
                Porta_Leitora_Balanca.Parity = Parity.None
                ' A read that waits more than 2000 ms throws a TimeoutException instead of
                ' blocking the timer tick forever.
                Porta_Leitora_Balanca.ReadTimeout = 2000
                tim_LeitorBalanca.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the series of the current printer for this company and branch, skipping the
    ''' 'EMULADOR' entry; the default is an empty string when no row matches.
    ''' </summary>
    Private Function BuscarSerieECF() As String
        Return Funcoes.retornarValorConsulta(Of String)("SELECT NR_SERIE FROM DBO.TBL_PDV_IMPRESSORAS WITH (NOLOCK) " &
                                                        "WHERE NR_SERIE <> 'EMULADOR' " &
                                                        "AND CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial &
                                                        " AND CD_IMPRESSORA = " & Cd_Impressora, "", False)
    End Function

    ''' <summary>
    ''' Prepares the screen for a CF-e device, with mfe choosing the "MFE" or "SAT" title used in
    ''' messages and in Label4.
    ''' </summary>
    Private Sub ConfigurarInterfaceCFE(mfe As Boolean)
        Dim tituloEquipamento As String = If(mfe, "MFE", "SAT")

        CodigoDoEquipamentoSAT = (Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "CD_EQUIPAMENTO", "TBL_SAT_ATIVACAO",
                                                             "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False))

        ' A missing equipment code becomes 0. CByte requires a value from 0 to 255, so a code
        ' outside that range raises an exception that the Catch below does not handle.
        If String.IsNullOrWhiteSpace(CodigoDoEquipamentoSAT) Then
            CodigoDoEquipamentoSAT = 0
        End If

        Try
            ' Only NotImplementedException is caught: the user is told to use the activation menu,
            ' EquipamentoSAT keeps its prior value, and the menu and label setup below still runs.
            EquipamentoSAT = SAT.Factory(CByte(CodigoDoEquipamentoSAT), mfe)
        Catch ex As NotImplementedException
            MsgBox("A T E N Ç Ã O!" &
                   vbNewLine & vbNewLine &
                   ex.Message &
                   vbNewLine &
                   $"Menu Fiscal: [{tituloEquipamento} CF-e / Ativação do Equipamento]" &
                   vbNewLine &
                   "Em Caso de Dúvidas Entre em Contato com o Suporte Técnico.",
                   MsgBoxStyle.Exclamation, My.Application.Info.Title)
        End Try

        mnu_Fiscal_SAT_CFE.Visible = True
        mnu_Fiscal_NFCe.Visible = False
        lbl_Cancelar_Cupom.Text = "F6 - CANCELAR VENDA"
        mnu_Outras_Funcoes_CancelarCupom.Text = "F6 - Cancelar Venda"
        lbl_Menu_Fiscal.Text = "[ CTRL + F12 - MENU GERAL ]"
        Label4.Text = $"{tituloEquipamento} CFE - MIVORIO"
    End Sub

    ''' <summary>
    ''' Sets menus and labels for the fiscal model. NFC-e is handled here, SAT and MFE are handed to
    ''' ConfigurarInterfaceCFE, and any other model hides both fiscal menus and the operator report.
    ''' </summary>
    Private Sub ConfigurarInterface()
        If (Codigo_Modelo_Impressora = ModeloImpressora.Nfce) Then
            mnu_Fiscal_NFCe.Visible = True
            mnu_Fiscal_SAT_CFE.Visible = False
            lbl_Cancelar_Cupom.Text = "F6 - CANCELAR VENDA"
            mnu_Outras_Funcoes_CancelarCupom.Text = "F6 - Cancelar Venda"
            lbl_Menu_Fiscal.Text = "[ CTRL + F12 - MENU GERAL ]"

            Label4.Text = "NFCE - MIVORIO"
        ElseIf (Codigo_Modelo_Impressora = ModeloImpressora.SatCfe) Then

            ConfigurarInterfaceCFE(mfe:=False)

            Label4.Text = "SAT CFE - MIVORIO"
        ElseIf (Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe) Then
            ' IsMfe is set before the call so that VerificarIntegradorMFE can later create the
            ' integrator folders.
            IsMfe = True

            ConfigurarInterfaceCFE(mfe:=IsMfe)
        Else
            mnu_Fiscal_NFCe.Visible = False
            mnu_Fiscal_SAT_CFE.Visible = False
            mnu_Outras_Funcoes_Relatorio_Operador.Visible = False
        End If
    End Sub

    Private Sub ValidarPerfilPAF()
        st_Status.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
        lbl_Produto.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."

        ' Adjusts menus by state: BA, ES and PB hide manual NF entry, DF hides fisco uploads, RJ
        ' hides NF-e registrations unless NFC-e, and all other states show manual NF entry.
        Select Case st_UF.Text
            Case "BA", "ES", "PB"
                mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                ToolStripSeparator10.Visible = False
            Case "DF"
                mnu_Fiscal_Envio_FISCO_REDUCAOZ.Visible = False
                mnu_Fiscal_Envio_FISCO_ESTOQUE.Visible = False
            Case "TO"
                MsgBox("CONFORME LAUDO DO PAF-ECF, NÚMERO UNO2352016" & vbNewLine & vbNewLine &
                      "ESTE PAF-ECF NÃO ATENDE AS ESPECIFICAÇÕES DO REQUISITO XII" & vbNewLine &
                      "PARA O ESTADO DE TOCANTIS (TO), PERFIL T" & vbNewLine &
                      "NÃO ATENDE A GERAÇÃO DE ARQUIVO MF E MFD NA PRIMEIRA REDUÇÃO Z DE CADA MÊS" & vbNewLine &
                      "A APLICAÇÃO SERÁ FINALIZADA.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                ' Application.Exit returns to its caller, so code after this method still runs
                ' before the forms close.
                Application.Exit()
            Case "RJ"
                If (Codigo_Modelo_Impressora <> ModeloImpressora.Nfce) Then
                    mnu_Cadastros_NFe.Visible = False
                    mnu_Cadastros_NFe_Outras.Visible = False
                End If
            Case Else
                mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = True
                ToolStripSeparator10.Visible = True
        End Select
    End Sub

    Private Sub VerificarTagForm()
        ' Closes the form when an earlier step has marked its Tag with "Exit".
        If Me.Tag = "Exit" Then
            Me.Close()
        End If
    End Sub

    Private Sub BuscarMelhorDiaVencimento()
        st_Status.Text = "Aguarde... Verificando se usa Melhor Dia Forma de Pagamento."

        ' This filters by company and branch, like the other queries.
        X_Validar_Melhor_Forma_Pagamento = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name,
                                                                      "X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO", "TBL_PDV_CONFIGURACOES",
                                                                      "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial,
                                                                      "", "", False)
    End Sub

    ''' <summary>
    ''' Copies the financial and TEF settleable options and ledger accounts into form fields; a
    ''' Nothing result leaves the previous values.
    ''' </summary>
    Private Sub BuscarConfiguracoesFinanceiras()
        Dim financeiro = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(RetornarSqlPesquisaConfiguracoesFinanceiras())

        If financeiro IsNot Nothing Then
            X_Verificar_Pendencias_Financeiras_Grupo_Entidade = financeiro.X_VERIFICAR_PENDENCIAS_FINANCEIRA_GRUPO_ENTIDADE
            X_Baixar_Titulos_Recebimento_Via_TEF = financeiro.X_BAIXAR_TITULOS_RECEBIMENTO_VIA_TEF
            X_Gerar_CR_Operadora_Cartao_Baixa_Via_TEF = financeiro.X_GERAR_CR_OPERADORA_CARTAO_BAIXA_VIA_TEF
            X_Agrupar_Lancamentos_Baixa_Multipla_Via_TEF = financeiro.X_AGRUPAR_LANCAMENTOS_BAIXA_MULTIPLA_VIA_TEF
            Nr_Conta_CTB_Adiantamento = financeiro.CD_CONTA_CTB_ADIANTAMENTO
            Cd_Conta_Ctb_Cliente_Exterior = financeiro.CD_CONTA_CTB_CLIENTE_EXTERIOR
            PermitirDesdobrarCustosParcelasContasPagarReceber = financeiro.X_DESDOBRAR_CUSTOS_PARCELAS
        End If
    End Sub

    ''' <summary>
    ''' Appends the series, cash register, company and branch to the captions already in the status
    ''' bar. Since += and &amp;= append, calling this twice repeats the values.
    ''' </summary>
    Private Sub ConfigurarLabelsPrincipais()
        st_Serie.Text += BuscarSerieECF()

        st_Caixa.Text += Nr_Caixa_ECF
        st_Cod_Empresa.Text &= Codigo_Empresa
        st_Cod_Filial.Text &= Codigo_Filial

        st_Ultimo_Cupom.Text = st_Ultimo_Cupom.Text
        st_Itens_Cupom.Text = st_Itens_Cupom.Text
    End Sub

    ''' <summary>
    ''' Loads whether financial pendencies are checked on imported quotes, for the current company,
    ''' branch and printer.
    ''' </summary>
    Private Sub ValidarPendenciaOrcamento()
        Dim Situacao_Validar_Pend_Financ = String.Empty

        Situacao_Validar_Pend_Financ = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name,
                                                                  "X_VALIDA_PENDENCIA_FINANCEIRA_ORCAMENTO_IMPORTADO", "SEL_PDV_CONFIGURACOES",
                                                                  "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ") AND (CD_IMPRESSORA = " & Cd_Impressora & ")",
                                                                  "", "", False)

        ' A blank or missing value defaults to True, so checking is on unless the configuration
        ' says otherwise; a stored "False" is converted implicitly to False.
        If Trim(Situacao_Validar_Pend_Financ) <> "" Then
            X_Valida_Pendencia_Financeira_Orcamento_Importado = Situacao_Validar_Pend_Financ
        Else
            X_Valida_Pendencia_Financeira_Orcamento_Importado = True
        End If
    End Sub

    Private Sub ConfigurarMenus()
        Controle.Name = "txt_Desconto_Qtde"

        ' Read-only mode replaces the ready message in both the status bar and the product label.
        If X_Somente_Consulta = True Then
            lbl_Produto.Text = "PAF-ECF SOMENTE PARA CONSULTA"
            st_Status.Text = "PAF-ECF SOMENTE PARA CONSULTA"
        Else
            st_Status.Text = "PRONTO."
            lbl_Produto.Text = "PRONTO."
        End If

        ' For the MFE model this hides the SAT menu that ConfigurarInterfaceCFE made visible, so
        ' whichever of the two runs last decides its visibility.
        If Codigo_Modelo_Impressora = ModeloImpressora.SatCfe Then
            mnu_Fiscal_SAT_CFE.Visible = True
        Else
            mnu_Fiscal_SAT_CFE.Visible = False
        End If

        If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
            mnuMFE.Visible = True
        Else
            mnuMFE.Visible = False
        End If

        ' Advance payment via TEF is offered only when the model is none of NFC-e, SAT or MFE.
        Dim Mostra_Adiantamento = (Codigo_Modelo_Impressora <> ModeloImpressora.Nfce) AndAlso (Codigo_Modelo_Impressora <> ModeloImpressora.SatCfe) AndAlso (Codigo_Modelo_Impressora <> ModeloImpressora.MfeCfe)
        mnu_Fiscal_TEF_Adiantamento.Visible = Mostra_Adiantamento

    End Sub

End Class
