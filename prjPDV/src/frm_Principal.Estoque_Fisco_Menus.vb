' Builds and transmits the monthly stock files required by the fiscal PDV for SC, and handles a
' set of menu, invoice-panel and payment-screen events. EnviarEstoqueFisco exits at once unless
' the UF is SC and VerificarCNAE passes. Otherwise it resolves the printer code from its serial
' number and may generate the previous month's file when VerificarNovoLancamentoMensal reports a
' new month. It then walks the untransmitted rows from RetornarSqlPesquisaMovimentacaoEstoque,
' regenerating and sending each month's folder. Most menu handlers open their dialog only when
' Get_Cupom_Aberto(True) returns False. The remaining helpers toggle the SC invoice panels, write
' log rows and text files, and recompute change and compound interest while the amount paid is
' typed.
Imports System.Data.Common
Imports System.Drawing.Text
Imports System.IO.Ports
Imports System.Management
Imports System.Security.Cryptography.X509Certificates
Imports nMivorio.Configuracoes
Imports nMivorio.nMivorio_NFe
Imports nMivorio.Tools
Imports jalneMex
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design.ViewModels.Financeiro.FechamentoCaixa
Imports Mivorio.Empresarial.Design.ViewModels.Financeiro.SangriaReforcoCaixa
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial
Imports System.Runtime.InteropServices
Imports Mivorio.TEF
Imports Mivorio.TEF.Itau
Imports Mivorio.TEF.Bradesco
Imports Mivorio.TEF.Santander

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' executarReducaoZFuncoes gates both the web-service receipt check and the transmission. When
    ''' it is False, the files are only generated. executarValidacao only decides whether the
    ''' external validator is started. The transmission result is returned only for a call aimed at
    ''' one lancamento. Otherwise the result is an empty string, and after a caught exception it is
    ''' Nothing.
    ''' </summary>
    Public Function EnviarEstoqueFisco(executarValidacao As Boolean, Optional lancamento As Integer = 0, Optional executarReducaoZFuncoes As Boolean = True) As String
        Try
            ' Any UF other than SC, or a failed CNAE check, returns an empty string before any
            ' file, folder or database change is made.
            If st_UF.Text <> "SC" OrElse Not VerificarCNAE() Then Return String.Empty
            Dim conexao As jalneMex.Conexao = New jalneMex.Conexao()

            conexao.X_PDV_Principal = True
            conexao.Ds_Usuario = st_Usuario.Text
            conexao.Ds_Periodo = st_Periodo.Text
            conexao.Ds_UF = st_UF.Text
            conexao.st_Status_Principal = st_Status
            conexao.Tag_Exportacao = ""
            conexao.frm_Pai_Principal = Me
            conexao.CnBanco_Principal = ConexaoBd.CnBanco
            conexao.Codigo_Empresa_Principal = Variaveis.Codigo_Empresa
            conexao.Codigo_Filial_Principal = Variaveis.Codigo_Filial
            conexao.Codigo_Usuario_Principal = Variaveis.Codigo_Usuario
            conexao.ErrorProvider_Principal = ErrorProvider
            conexao.img_Menus_Principal = img_Menus
            conexao.sta_Menu_Principal = sta_Menu
            conexao.Loading_Principal = frm_Aguarde_Processamento.Loading
            ' The report path ends in a backslash so that Ds_Nome_Arquivo_Principal, built from
            ' Ds_Laudo, can be appended directly.
            conexao.Ds_Caminho_Arquivo_Principal = $"{My.Application.Info.DirectoryPath}\PafEcf\"
            conexao.Ds_Nome_Arquivo_Principal = $"{Variaveis.Ds_Laudo}.txt"
            ' All three dates are set to the current moment. The periods actually reported are
            ' passed separately to each GerarArquivoEstoque call below.
            conexao.Dt_Inventario_Principal = DateTime.Now
            conexao.Dt_Inicial_Principal = DateTime.Now
            conexao.Dt_Final_Principal = DateTime.Now
            conexao.Codigo_Impressora_Principal = Variaveis.Cd_Impressora
            conexao.X_PDV_Principal = True

            Dim DadosDesenvolvedor As DadosCredenciamentoPAF = New DadosCredenciamentoPAF

            DadosDesenvolvedor.CNPJDesenvolvedor = "11222333000181"
            DadosDesenvolvedor.NomeComercial = "MIVORIO EMPRESARIAL PDV"
            DadosDesenvolvedor.NomeEmpresaDesenvolvedor = "MIVORIO SISTEMAS LTDA"

            ' The credential number is kept per state: the filter selects the row whose DS_UF
            ' matches the UF shown on the form.
            Dim numCredenciamento = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CREDENCIAMENTO", "SEL_PDV_PAF_ECF_CREDENCIAMENTO_UF", "DS_UF = '" & st_UF.Text & "'")

            ' A missing or blank lookup result is replaced by a fixed digit string, so
            ' NumeroCredenciamento is never left empty.
            If String.IsNullOrWhiteSpace(numCredenciamento)
                DadosDesenvolvedor.NumeroCredenciamento = "0000000000000"
            Else
                DadosDesenvolvedor.NumeroCredenciamento = numCredenciamento
            End If

            DadosDesenvolvedor.Versao = Variaveis.VersaoPaf

            ' LerSerieImpressora is called only while the form field numeroSerieImpressora is
            ' empty. That field then becomes the NR_SERIE filter of the next lookup.
            If numeroSerieImpressora = ""
                LerSerieImpressora()
            End If

            ' The code is also kept in codigoImpressoraRecuperado for the rest of the form. An
            ' empty result makes the CInt conversions below throw, which the outer Catch reports.
            Dim codigoImpressora = Funcoes.Busca_Campo_Tabela(Me.Name, Me.Name, "CD_IMPRESSORA", "DBO.TBL_PDV_IMPRESSORAS", $"NR_SERIE = '{numeroSerieImpressora}'")
            codigoImpressoraRecuperado = codigoImpressora

            ' The collection holds the one certificate returned by Funcoes.ObterCertificado. It is
            ' passed to every generate, consult and transmit call below.
            Dim x509Collection = New X509Certificate2Collection()
            x509Collection.Add(Funcoes.ObterCertificado())
            Dim estoque = New Estoque_RZ(conexao, DadosDesenvolvedor, jalneMex.Variaveis.Ds_Nome_Certificado)

            Dim rsMovimentacao As New ADODB.Recordset
            Dim blocoX As WSTransmissaoBlocoX.BlocoX = New WSTransmissaoBlocoX.BlocoX()
            Dim estoqueTransmitidoWS As String = ""

            rsMovimentacao.ActiveConnection = ConexaoBd.CnBanco
            rsMovimentacao.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Files are grouped per user and printer. For example, user 3 with printer 12 writes
            ' under Geradas\3_12, with one "Estoque Mensal MMyyyy" subfolder per month.
            Dim arquivosEstoque As String = String.Format("C:\nMivorioEmp\PafEcf\Estoque\Geradas\{0}_{1}", jalneMex.Variaveis.Codigo_Usuario, codigoImpressora)

            ' The folders by the system's separator, where the files written in them by their Windows
            ' paths are (Mono's CreateDirectory takes a backslash as part of the name).
            If Not System.IO.Directory.Exists(arquivosEstoque.Replace("\", IO.Path.DirectorySeparatorChar)) Then
                System.IO.Directory.CreateDirectory(arquivosEstoque.Replace("\", IO.Path.DirectorySeparatorChar))
            End If

            ' Covers the month before the ECF date. An ECF date of 15 March gives a range from 1
            ' February to the 28th or 29th, and a folder suffix of "02" plus the four-digit year.
            If VerificarNovoLancamentoMensal() Then

                Dim dataECF = ObterDataEcf().AddMonths(-1)
                Dim primeiroDiaDoMesAnterior As DateTime = New DateTime(dataECF.Year, dataECF.Month, 1)
                ' Adding one month to the first day and stepping back one day yields the true last
                ' day whatever the month's length.
                Dim ultimoDiaDoMes As DateTime = primeiroDiaDoMesAnterior.AddMonths(1).AddDays(-1)
                Dim mesAnoEstoqueMensal = (primeiroDiaDoMesAnterior.ToString("MMyyyy"))

                ' Unlike in the loop below, this month folder is written into without being
                ' cleared first.
                estoque.GerarArquivoEstoque(CInt(codigoImpressora), String.Format("{0}\Estoque Mensal {1}", arquivosEstoque, mesAnoEstoqueMensal), primeiroDiaDoMesAnterior.ToString("yyyy-MM-dd"), ultimoDiaDoMes.ToString("yyyy-MM-dd"), x509Collection)
            End If

            Try
            ' The client-side cursor makes RecordCount available before the loop starts.
            Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsMovimentacao, RetornarSqlPesquisaMovimentacaoEstoque(lancamento))

            ' The rows arrive oldest first, so months are generated and sent in chronological
            ' order.
            If Not rsMovimentacao.RecordCount <= 0 Then
                While Not rsMovimentacao.EOF
                    Dim dataInicial As Date = Date.Parse(rsMovimentacao.Fields("DT_INICIAL").Value)
                    Dim dataFinal As Date = Date.Parse(rsMovimentacao.Fields("DT_FINAL").Value)
                    ' The folder's month and year come only from DT_INICIAL, so a row whose range
                    ' crosses a month boundary is filed under its starting month.
                    Dim mesAnoEstoque = (Date.Parse(rsMovimentacao.Fields("DT_INICIAL").Value)).ToString("MMyyyy")

                    Dim pastaEstoque = String.Format("{0}\Estoque Mensal {1}", arquivosEstoque, mesAnoEstoque)

                    ' The month folder is deleted recursively and recreated, so a transmission
                    ' carries only the files generated in this pass.
                    If System.IO.Directory.Exists(pastaEstoque.Replace("\", IO.Path.DirectorySeparatorChar)) Then
                        System.IO.Directory.Delete(pastaEstoque.Replace("\", IO.Path.DirectorySeparatorChar), True)
                    End If

                    System.IO.Directory.CreateDirectory(pastaEstoque.Replace("\", IO.Path.DirectorySeparatorChar))
                    Dim reducaoJaTransmitida As Boolean = False

                    ' Only a row that already holds a receipt number is checked. A web-service
                    ' answer of "1" counts as already received, and that month is neither
                    ' regenerated nor resent.
                    If Not IsDBNull(rsMovimentacao.Fields("NR_RECIBO").Value) Then
                        If executarReducaoZFuncoes = True
                            reducaoJaTransmitida = estoque.consultarWsPafEstoque(rsMovimentacao.Fields("NR_RECIBO").Value, rsMovimentacao.Fields("CD_ID").Value, False, Nothing, x509Collection) = "1"
                        End If
                    End If

                    If reducaoJaTransmitida = False
                        estoque.GerarArquivoEstoque(CInt(codigoImpressora), pastaEstoque, Format(dataInicial, "yyyy-MM-dd"), Format(dataFinal, "yyyy-MM-dd"), x509Collection)

                        If executarReducaoZFuncoes = True
                            ' estoqueTransmitidoWS is overwritten for each transmitted row, so
                            ' only the last row's result survives to be returned.
                            estoqueTransmitidoWS = estoque.TransmitirEstoque(pastaEstoque, Variaveis.AmbientePaf.GetHashCode, rsMovimentacao.Fields("CD_ID").Value, x509Collection)
                        End If
                    End If
                    rsMovimentacao.MoveNext()
                End While
            End If
            Finally
                ' State 1 is the ADO open state. The recordset is closed even when a row throws,
                ' and the exception then reaches the outer Catch.
                If rsMovimentacao.State = 1 Then rsMovimentacao.Close()
            End Try

            rsMovimentacao = Nothing
            conexao = Nothing
            DadosDesenvolvedor = Nothing
            numCredenciamento = Nothing
            codigoImpressora = Nothing
            estoque = Nothing
            lbl_Produto.Text = "VALIDANDO ESTOQUE MENSAL PENDENTES PAF-ECF"
            st_Status.Text = "VALIDANDO ESTOQUE MENSAL PENDENTES PAF-ECF"

            ' The statement has no WHERE clause, so every row of the configuration table gets the
            ' validation type 'Estoque' before the validator may be launched.
            RepositorioBaseEmpresarial.ObterInstancia.Query($"UPDATE TBL_CONFIGURACOES_PAF_ECF SET DS_TIPO_VALIDACAO = 'Estoque'")
            Dim exe As String = $"{My.Application.Info.DirectoryPath}\nMivorioPDVPAFValidacoes.exe"

			' The validator runs only if its executable sits beside the application and the caller
			' asked for validation. Process.Start does not wait for it to finish.
			If IO.File.Exists(exe) Then
                If executarValidacao Then
                    Process.Start(exe)
                End If
			End If

			st_Status.Text = "PRONTO."
            lbl_Produto.Text = "PDV LIVRE"

			' The pending periods for this company and branch are counted after the loop. Four
			' pending rows leave the PDV as it is, while five or more call desabilitarFuncoesPdv.
			If Funcoes.retornarValorConsulta(Of Integer)($"SELECT COUNT(*) FROM TBL_PDV_PAF_REQUISITO_LIX WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa} AND CD_FILIAL = {Variaveis.Codigo_Filial} AND X_TRANSMITIDO = 0") >= 5 Then
				Me.desabilitarFuncoesPdv()
			End If

			If lancamento > 0
                Return estoqueTransmitidoWS
            End If

            Return String.Empty
        Catch excecao As Exception
            ' After the error is reported, the function falls through and returns Nothing.
            Procedures.Trata_Erros(excecao.Message & vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Function

    ''' <summary>
    ''' Compares months as year × 12 + month. If the ECF date is in March, the previous month
    ''' (February) is compared with the latest DT_INICIAL: a January entry gives True, and a
    ''' February entry gives False.
    ''' </summary>
    Private Function VerificarNovoLancamentoMensal() As Boolean
        Dim consulta As Text.StringBuilder = New Text.StringBuilder
        consulta.AppendLine("SELECT DT_INICIAL ")
        consulta.AppendLine("FROM   DBO.TBL_PDV_PAF_REQUISITO_LIX ")
        consulta.AppendLine($"WHERE  CD_EMPRESA = {Variaveis.Codigo_Empresa}")
        consulta.AppendLine($"       AND CD_FILIAL = {Variaveis.Codigo_Filial}")
        ' The descending order puts the most recent DT_INICIAL first.
        consulta.AppendLine("ORDER  BY DT_INICIAL DESC ")

        Dim dataUltimoLancamento = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Date)(consulta.ToString())

        Dim dataEcf As Date = ObterDataEcf()
        dataEcf = dataEcf.AddMonths(-1)
        Return dataEcf.Year * 12 + Integer.Parse(dataEcf.ToString("MM")) > dataUltimoLancamento.Year * 12 + Integer.Parse(dataUltimoLancamento.ToString("MM"))
    End Function

    ''' <summary>
    ''' Selects the untransmitted periods of the current company and branch. A positive lancamento
    ''' narrows the query to that one CD_ID; zero leaves the extra line blank.
    ''' </summary>
    Private Function RetornarSqlPesquisaMovimentacaoEstoque(lancamento As Integer) As String
        Dim dadosPesquisa As Text.StringBuilder = New Text.StringBuilder

        dadosPesquisa.AppendLine("SELECT * ")
        dadosPesquisa.AppendLine("FROM   DBO.TBL_PDV_PAF_REQUISITO_LIX ")
        dadosPesquisa.AppendLine($"WHERE  CD_EMPRESA = {Variaveis.Codigo_Empresa}")
        dadosPesquisa.AppendLine($"       AND CD_FILIAL = {Variaveis.Codigo_Filial}")
        dadosPesquisa.AppendLine($"       AND X_TRANSMITIDO = 0 ")
        dadosPesquisa.AppendLine($"       {If(lancamento > 0, $"AND CD_ID = {lancamento}", "")}")
        dadosPesquisa.AppendLine($"ORDER  BY DT_INICIAL ASC, ")
        dadosPesquisa.AppendLine($"          DT_FINAL ASC ")

        Return dadosPesquisa.ToString
    End Function

    ''' <summary>
    ''' In BA, ES and PB, clicking only hides this menu item and its separator. Elsewhere, the last
    ''' coupon's text from position 12 must be neither empty nor "0". The PDV number in st_PDV must
    ''' also not already have a numeric manual note.
    ''' </summary>
    Private Sub mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Click
        Try
            Dim Nr_Cupom As String
            Dim Nota_Manual_Informada As String
            Dim UF As String = st_UF.Text

            Nr_Cupom = String.Empty
            Nota_Manual_Informada = String.Empty

            If UF = "BA" OrElse UF = "ES" OrElse UF = "PB" Then
                mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Visible = False
                ToolStripSeparator10.Visible = False
            Else
                If mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Enabled = False Then Exit Sub

                ' Mid is 1-based, so this reads up to 20 characters starting at the twelfth
                ' character of the status text.
                If Mid(st_Ultimo_Cupom.Text, 12, 20) = "" Or Mid(st_Ultimo_Cupom.Text, 12, 20) = "0" Then
                    MsgBox("Número do Cupom Fiscal não pode ser Igual a Zero.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                Nr_Cupom = st_PDV.Text


                Nota_Manual_Informada = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_NOTA_EMITIDA_MANUAL", "TBL_PDV", "CD_PDV = " & Trim(Nr_Cupom) & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial)
                If IsNumeric(Nota_Manual_Informada) Then
                    MsgBox("Para Este Cupom Fiscal Já existe a Nota Manual Informada Número: " & Nota_Manual_Informada, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                Else
                    ' Unlike the other menu handlers, this dialog opens only when
                    ' Get_Cupom_Aberto(True) returns True.
                    If (Get_Cupom_Aberto(True)) = True Then
                        Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Informar_NF_Emitida_Manualmente)
                    End If
                End If
            End If

            Nr_Cupom = Nothing
            Nota_Manual_Informada = Nothing
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The total fiscal-memory reading opens only when no coupon is open.
    ''' </summary>
    Private Sub mnu_Leitura_Memoria_Total_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Outras_Funcoes_Leitura_Memoria_Total.Click
        Try
            If (Get_Cupom_Aberto(True)) = False Then
                Procedures.Centra_Pesquisa_Sem_Maximizar(frm_MemoriaFical_Total)
            End If
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub mnu_Fiscal_ImprimirTrocaMercadoria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_ImprimirTrocaMercadoria.Click
        Try
            If (Get_Cupom_Aberto(True)) = True Then
                Exit Sub
            End If
            Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Troca_Mercadoria)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only the MFe and SAT models are queried. For any other printer model the click does nothing.
    ''' </summary>
    Private Sub mnuConsultaStatus_Click(sender As Object, e As EventArgs) Handles mnuConsultaStatus.Click
        If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe OrElse Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.SatCfe
            ConsultarStatusSatMfe()
        End If
    End Sub

    ''' <summary>
    ''' Variaveis.frm_Chamou is cleared once the management dialog has been shown.
    ''' </summary>
    Private Sub mnuGerenciarMFE_Click(sender As Object, e As EventArgs) Handles mnuGerenciarMFE.Click
        If (Get_Cupom_Aberto(True)) = False Then
            Procedures.Centra_Detalhamento_Sem_Maximizar(frm_SATCFe_Gerenciamento, 1)
            Variaveis.frm_Chamou = ""
        End If
    End Sub

	''' <summary>
	''' A fresh session number is generated for each query. The reply is trusted only when it has at
	''' least five parts and a non-empty third part, which is shown as the status text.
	''' </summary>
	Private Sub ConsultarStatusSatMfe()
		Dim numeroSessao = Variaveis.EquipamentoSAT.GeraNumeroSessao()
		Dim retorno = Variaveis.EquipamentoSAT.ConsultarSAT(numeroSessao)

		If retorno.Length >= 5 AndAlso Not String.IsNullOrEmpty(retorno(2))
			MsgBox($"{retorno(2)}", MsgBoxStyle.Information, My.Application.Info.Title)
		Else
			MsgBox("Erro na consulta", MsgBoxStyle.Exclamation, My.Application.Info.Title)
		End If
	End Sub

    Private Sub mnuCadastroPos_Click(sender As Object, e As EventArgs) Handles mnuCadastroPos.Click
        If (Get_Cupom_Aberto(True)) = False Then
            Procedures.Centra_Detalhamento_Sem_Maximizar(frmCadastroPOS, 1)
            Variaveis.frm_Chamou = ""
        End If
    End Sub

    ''' <summary>
    ''' Reads the X_TEF flag of the first selected payment form, with False as the default.
    ''' formaPagamento must hold at least one element.
    ''' </summary>
    Private Function tefDedicadoFormaPagamento()
        Return Funcoes.retornarValorConsulta(Of Boolean)($"SELECT X_TEF FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = {formaPagamento(0)}", False)
    End Function

    ''' <summary>
    ''' Same lookup as tefDedicadoFormaPagamento, but it reads the X_TEF_POS flag.
    ''' </summary>
    Private Function posFormaPagamento()
        Return Funcoes.retornarValorConsulta(Of Boolean)($"SELECT X_TEF_POS FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = {formaPagamento(0)}", False)
    End Function

    Private Sub mnuExportarArquivosXml_Click(sender As Object, e As EventArgs) Handles mnuExportarArquivosXml.Click
        Try
            If Get_Cupom_Aberto(True) Then Exit Sub
            ' frm_Chamou is set to this form's name before the XML export dialog opens.
            Variaveis.frm_Chamou = Me.Name
            Procedures.Centra_Detalhamento_Sem_Maximizar(frm_SATCFe_Gerenciamento_Arquivo_XML, 1)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Both the main and auxiliary SC invoice panels are switched together. When enabling, the
    ''' focus goes to the auxiliary series box if that panel is visible, and otherwise to the main
    ''' one.
    ''' </summary>
    Private Sub ControlarPainelNFPafSC(ativo As Boolean)
        cbxGerarNFPafSC.Checked = ativo

        HabilitarDesabilitarCampo(ativo, txtSerieNota)
        HabilitarDesabilitarCampo(ativo, txtNumeroDocumento)

        cbxGerarNFPafSCAuxiliar.Checked = ativo

        HabilitarDesabilitarCampo(ativo, txtSerieNotaAuxiliar)
        HabilitarDesabilitarCampo(ativo, txtNumeroDocumentoAuxiliar)

        If ativo
            If pnlNFPafSCAuxiliar.Visible
                txtSerieNotaAuxiliar.Focus()
            Else
                txtSerieNota.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A disabled field gets a light grey background and loses its text, so turning a panel off
    ''' also discards what was typed.
    ''' </summary>
    Private Sub HabilitarDesabilitarCampo(ativo As Boolean, ByRef campo As TextBox)
        campo.Enabled = ativo
        campo.BackColor = If(ativo, Color.White, Color.FromArgb(&HF0, &HF0, &HF0))

        If ativo = False
            campo.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The order of steps matters. ControlarPainelNFPafSC runs before the copy, so an unchecked
    ''' auxiliary box clears the auxiliary fields first and the main fields then receive empty text.
    ''' </summary>
    Private Sub CopiarPainelAuxiliar()
        cbxGerarNFPafSC.Checked = cbxGerarNFPafSCAuxiliar.checked
        ControlarPainelNFPafSC(cbxGerarNFPafSCAuxiliar.checked)

        txtSerieNota.Text = txtSerieNotaAuxiliar.Text
        txtNumeroDocumento.Text = txtNumeroDocumentoAuxiliar.Text

        pnlNFPafSCAuxiliar.Visible = False
    End Sub

    ''' <summary>
    ''' Writes one TBL_LOG row stamped with GETDATE() and CD_FORMULARIO 0. The form name is cut to
    ''' 100 and 200 characters. Single quotes are doubled in each text value.
    ''' </summary>
    Private Sub gravarLogsDireto(Split_Dados_Atual As String, Split_Dados_Anterior As String, Tabela As String, DadosCampo As String, Chave_PK_Tabela As Integer)
        RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_LOG (    CD_USUARIO,            CD_CHAVE_TABELA,        CD_FORMULARIO,           DS_FORMULARIO,            DS_NOMEFORM,          DT_LOG,         DS_CAMPO,                      DS_DADOS_ATUAIS,               DS_DADOS_ANTERIORES,              DS_TABELA)" & _
                                      "VALUES                  " & _
                                      "(" & Variaveis.Codigo_Usuario & "," & _
                                      "" & Chave_PK_Tabela & "," & _
                                      "" & 0 & ", " & _
                                      "'" & Mid(Name, 1, 100) & "'," & _
                                      "'" & Mid(Name, 1, 200) & "', " & _
                                      "GETDATE(), " & _
                                      "'" & Replace(DadosCampo, "'", "''") & "'," & _
                                      "'" & Replace(Split_Dados_Atual, "'", "''") & "'," & _
                                      "'" & Replace(Split_Dados_Anterior, "'", "''") & "'," & _
                                      "'" & Replace(Tabela, "'", "''") & "')")
    End Sub

    ''' <summary>
    ''' The SAT registration form opens only after the credit-authorization dialog leaves
    ''' Variaveis.X_Autorizou_Credito set.
    ''' </summary>
    Private Sub AtivaçãoDoEquipamentoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AtivaçãoDoEquipamentoToolStripMenuItem.Click
        Try
            If Get_Cupom_Aberto(True) Then Exit Sub
            Variaveis.frm_Chamou = Me.Name
            Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
            If Variaveis.X_Autorizou_Credito Then Procedures.Centra_Detalhamento_Sem_Maximizar(frm_Cadastro_SATCFe, 1)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line holding the method names of the current call stack, each preceded by "|  =
    ''' ". metodo starts as Nothing, which VB concatenation treats as empty text.
    ''' </summary>
    Private Sub Tim_ImpressoraECF_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timErros.Tick

        Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace()

        Dim targetFrame As System.Diagnostics.StackFrame = st.GetFrame(5)

        Dim metodo As String

        Dim _Frames_Call_Functions() = st.GetFrames()

        For Each _Frame_Call_Functions In _Frames_Call_Functions
            metodo += "|  = " & _Frame_Call_Functions.GetMethod().Name
        Next

        GravarLog(metodo)
    End Sub

    ''' <summary>
    ''' The Logs folder under the application base directory is created on demand. AppendAllText
    ''' creates the file on its first write.
    ''' </summary>
    Private Sub GravarLog(log As String)
        If Not IO.Directory.Exists($"{System.AppDomain.CurrentDomain.BaseDirectory}Logs\") Then
            IO.Directory.CreateDirectory($"{System.AppDomain.CurrentDomain.BaseDirectory}Logs\")
        End If

        IO.File.AppendAllText($"{System.AppDomain.CurrentDomain.BaseDirectory}Logs\GUASCA.TXT", log & Environment.NewLine)
    End Sub

    Private Sub LogReduçaoZToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LogReduçaoZToolStripMenuItem.Click
        If Get_Cupom_Aberto(True) = False Then
            ' The printer's code reaches jalneMex.Variaveis.Codigo_Impressora through the connection.
            ArquivosConexao().Conectar(False)
            ' The Using block disposes the log form once the modal dialog closes.
            Using logReducaoZ As New frmLogReducaoZ(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, jalneMex.Variaveis.Codigo_Impressora)
                logReducaoZ.ShowDialog()
            End Using
        End If
    End Sub

    Private Sub LogEstoqueToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LogEstoqueToolStripMenuItem.Click
        If Get_Cupom_Aberto(True) = False Then
            ' Shows the stock transmission log for the current company and branch as a modal
            ' dialog, but only while no coupon is open.
            Using logEstoque As New frmLogEstoque(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial)
                logEstoque.ShowDialog()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Change is recomputed on each key release, while the compound-interest value follows every
    ''' text change.
    ''' </summary>
    Private Sub txt_VlPagar_KeyUp(sender As Object, e As KeyEventArgs) Handles txt_VlPagar.KeyUp
        CalcularTroco()
    End Sub

    Private Sub txt_VlPagar_TextChanged(sender As Object, e As EventArgs) Handles txt_VlPagar.TextChanged
        AtualizarValorJuroComposto()
    End Sub

    ''' <summary>
    ''' Both interest controls are hidden first. They are shown again only when formaPagamento has
    ''' more than one element and the first form's compound-interest rate is above zero.
    ''' </summary>
    Private Sub AtualizarValorJuroComposto()
        Try
            lblJuroComposto.Visible = False
            txtValorJuroComposto.Visible = False

            If formaPagamento IsNot Nothing AndAlso formaPagamento.Count > 1
                Dim formaPgto As Mivorio.Empresarial.Entities.FormaPagamento = _faturamentoRepositorio.ObterFormaPagamento(formaPagamento(0))

                If formaPgto IsNot Nothing
                    If formaPgto.PercentualJuroComposto > 0
                        ' The number of configured intervals of the payment form is passed as the
                        ' period count for the compound amount.
                        Dim totalIntervalos As Integer = _faturamentoRepositorio.ObterIntervalosFormaPagamento(formaPagamento(0)).Count

                        lblJuroComposto.Visible = True
                        txtValorJuroComposto.Visible = True

                        ' Empty text is sent as 0, so clearing the amount shows the result for a
                        ' zero value.
                        txtValorJuroComposto.Text = ObterMontanteJuroComposto(IIf(String.IsNullOrEmpty(txt_VlPagar.Text), 0, txt_VlPagar.Text), formaPgto.PercentualJuroComposto, totalIntervalos)
                    End If
                End If
            End If
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub mnu_Fiscal_Registros_PafNfceSc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_Registros_PafNfceSc.Click
        Try
            If Get_Cupom_Aberto(True) Then Exit Sub

            ' The PAF-NFC-e SC records dialog opens only when no coupon is open.
            Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Registros_PAF_NFCe_SC)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub


    Private Sub mnu_Registros_Meios_Pagamento_PAFNFCe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Registros_Meios_Pagamento_PAFNFCe.Click
        Try
            If (Get_Cupom_Aberto(True)) = False Then
                Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Registros_Meios_Pagamento_PAF_NFCe)
            End If
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the CPF dialog and then loads the customer from txt_Cliente. No open-coupon check is
    ''' made here.
    ''' </summary>
    Private Sub SHIFTIIdentificarCupomCPFCNPJToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SHIFTIIdentificarCupomCPFCNPJToolStripMenuItem.Click
        Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Informar_CPF)
        Procedures.Get_Dados_Cliente_Terminar_Venda(txt_Cliente.Text)
    End Sub

    Private Sub mnuAbrirCaixa_Click(sender As Object, e As EventArgs) Handles mnuAbriarCaixa.Click
        ' The cash drawer is opened through the closing view model, built for the current user,
        ' company and branch.
        Dim fechamentoCaixaViewModel As New FechamentoCaixaViewModel(DBO.RepositorioBaseEmpresarial.ObterInstancia, Variaveis.Codigo_Usuario, Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial)
        fechamentoCaixaViewModel.AbrirCaixaPDV()
    End Sub

    Private Sub cmb_FormaPagamento_Validated(sender As Object, e As EventArgs) Handles cmb_FormaPagamento.Validated
        Try
            ' A non-empty payment-form text triggers VerificarSaldoAdiantamentoCliente(True,
            ' False). An empty text clears the customer label and shows a warning instead.
            If cmb_FormaPagamento.Text <> "" Then
                VerificarSaldoAdiantamentoCliente(True, False)
            Else
                lbl_Cliente.Text = ""
                MsgBox("CÓDIGO DO CLIENTE É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub


End Class
