' Exports accounting entries and registration records through the shared integration routines.
' Entries are either filtered by their Cd_Origem code or loaded by a company, branch and date
' query. They are then converted by ObterLancamentosContabeisQE and passed to
' GerarLancamentosIntegracaoContabil, which receives a folder, a file name, a query name, a
' cost-centre split flag and a flag that turns file output on or off. Client and supplier exports
' instead build a SQL filter on registration date and pass it to
' ProcessarIntegracaoPessoaContabil. Those two methods also set the shared Ds_Nome_Arquivo_Log
' before processing and reuse it if logging a failure.
Imports nMivorio.IntegracaoContabil
Imports nMivorio.IntegracaoContabil.Contabilidade
Imports Mivorio.Empresarial

Namespace Contabilidade

	Partial Public Class LancamentoContabil
		Inherits LancamentoCtbQE

#Region " Atributos Locais "

#End Region

#Region "Definições"

		''' <summary>
		''' Loads received-cheque movements for one company, branch and inclusive date range
		''' straight from the export view. It then generates the integration with file output
		''' switched on, using the given folder and file name, an empty query name and no
		''' cost-centre split.
		''' </summary>
		Public Shared Sub IntegrarArquivosMovimentacaoChequesRecebidos(Empresa As String, Filial As String, DtInicial As String, DtFinal As String, CaminhoPasta As String, NomeArquivo As String)

			Dim ConsultaSQL As String = String.Empty

			' Val turns the codes into numbers, so "12" gives 12 and a non-numeric string gives 0.
			' Formatting with InvariantCulture keeps any decimal separator as a dot. The dates are
			' rewritten as year-month-day so the SQL text does not depend on how the client's
			' regional settings wrote them. CDate throws on an unreadable date, and because this
			' runs before the Try, that exception reaches the caller instead of Trata_Erros.
			Dim cSQL As String = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_MOVIMENTACAO_CHEQUES_RECEBIDOS " &
						   "WHERE (CD_EMPRESA = " & Val(Empresa).ToString(System.Globalization.CultureInfo.InvariantCulture) & ") AND (CD_FILIAL = " & Val(Filial).ToString(System.Globalization.CultureInfo.InvariantCulture) & ") " &
						   "AND (CD_LANCAMENTO > 0) " &
						   "AND (DT_LANCAMENTO BETWEEN " &
						   "CONVERT(DATETIME, '" & Format(CDate(DtInicial), "yyyy-MM-dd") & "', 102) AND " &
						   "CONVERT(DATETIME, '" & Format(CDate(DtFinal), "yyyy-MM-dd") & "', 102))"

			' CarregarOutrosLancamentos executes the query and its result is copied into a new
			' list. A database failure here is also outside the Try.
			Dim lstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(New LancamentoContabil().CarregarOutrosLancamentos(cSQL, GetType(LancamentoContabil).Name).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				' Only the conversion and the generation are covered by the error handler below.
				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(lstLancamentosExportar), CaminhoPasta, NomeArquivo, ConsultaSQL, False, True)

			Catch erro As Exception

				' The first trace is replaced by one built from the exception itself, so frame 0
				' is the point where the error was thrown rather than this catch block.
				' GetFileLineNumber returns 0 when no debug symbols are available.
				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				' The message sent to Trata_Erros joins the exception text, the name of the
				' current method and the line number, each on its own line. GetType(...).Name
				' supplies the class name as the source.
				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

		''' <summary>
		''' Exports only requisition entries and always writes a file. It passes the requisition
		''' cost-centre query name and lets the caller decide whether cost centres are split.
		''' </summary>
		Public Shared Sub IntegrarArquivosRequisicaoContabilizacao(Lancamentos As List(Of LancamentoContabil), CaminhoPasta As String, NomeArquivo As String, DesdobrarCentroDeCustos As Boolean)

			Dim ConsultaSQL As String = "SEL_EXPORTAR_MIVORIO_REQUISICAO_CENTRO_CUSTOS"

			' An empty input list gives an empty export list. A Nothing list throws here, before
			' the Try.
			Dim LstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = ORIGEM_REQUISICAO).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(LstLancamentosExportar), CaminhoPasta, NomeArquivo, ConsultaSQL, DesdobrarCentroDeCustos, True)

			Catch erro As Exception

				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

		''' <summary>
		''' Exports client registrations created within the given period. The True passed to
		''' ProcessarIntegracaoPessoaContabil is the only difference from the supplier export
		''' besides the flag column and the log prefix.
		''' </summary>
		Public Shared Sub IntegrarContasPessoaCliente(DataInicial As String, DataFinal As String, codigoEmpresa As Integer)

			Dim ConsultaSQL As String = String.Empty
			Dim condicao As String = ""

			' The log name embeds the current 24-hour time without colons, so a TimeString of
			' 14:05:09 gives CTB_CLI_Exp_140509_.txt. It is assigned outside the Try, so the catch
			' block can always reuse it.
			Ds_Nome_Arquivo_Log = "CTB_CLI_Exp_" & Replace(TimeString, ":", "") & "_.txt"

			Try

				Dim descricao As String = "Cliente"

				' DT_CADASTRO is cast to date, so its time part is ignored and both ends of
				' BETWEEN match whole days.
				condicao = "(CD_ENTIDADE > 0) AND (X_CLIENTE = 1) " & _
							"AND (CAST(DT_CADASTRO as date) BETWEEN '{0}' AND '{1}') "

				' Each date becomes eight digits plus a time, such as a day followed by 00:00:00
				' when the input has no time. After casting to date, SQL Server reads that as the
				' whole day.
				condicao = String.Format(condicao, Format(CDate(DataInicial), "yyyyMMdd HH:mm:ss"), Format(CDate(DataFinal), "yyyyMMdd HH:mm:ss"))

				ProcessarIntegracaoPessoaContabil(descricao, Ds_Nome_Arquivo_Log, condicao, True, codigoEmpresa)

			Catch ex As Exception

				' Elapsed time is measured from t_inicioArquivo on the form, which has to have
				' been set before this export started for the figure to be meaningful.
				frm_Integracao_Mivorio_Tributario.t_fimArquivo = Now
				frm_Integracao_Mivorio_Tributario.t_diferencaArquivo = frm_Integracao_Mivorio_Tributario.t_fimArquivo.Subtract(frm_Integracao_Mivorio_Tributario.t_inicioArquivo)
				' Both numbers are totals of the same span rather than minutes plus leftover
				' seconds. For example, 90 seconds prints as 1.500000 minutos e 90.000000
				' segundos.
				Dim TempoDecorrido As String = frm_Integracao_Mivorio_Tributario.t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & frm_Integracao_Mivorio_Tributario.t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
				' The failure is written to the file named in Ds_Nome_Arquivo_Log and shown in the
				' form's TreeView, with start, end and elapsed time.
				Gravar_Log_Exportacao(True,
									  Ds_Nome_Arquivo_Log,
									  frm_Integracao_Mivorio_Tributario.TreeView,
									  ex.Message,
									  System.Reflection.MethodBase.GetCurrentMethod.Name,
									  "Inicio: " & frm_Integracao_Mivorio_Tributario.t_inicioArquivo.ToString & "  Fim: " & frm_Integracao_Mivorio_Tributario.t_fimArquivo.ToString & " Tempo Decorrido: " & TempoDecorrido,
									  False)

			End Try

		End Sub

		''' <summary>
		''' Exports supplier registrations created within the given period, filtering on
		''' X_FORNECEDOR and passing False to ProcessarIntegracaoPessoaContabil.
		''' </summary>
		Public Shared Sub IntegrarContasPessoaFornecedor(DataInicial As String, DataFinal As String, codigoEmpresa As Integer)

			Dim ConsultaSQL As String = String.Empty
			Dim condicao As String = ""

			' Same naming rule as the client export, with the CTB_FOR prefix, so a client and a
			' supplier log started in the same second still get different names.
			Ds_Nome_Arquivo_Log = "CTB_FOR_Exp_" & Replace(TimeString, ":", "") & "_.txt"

			Try

				Dim descricao As String = "Fornecedor"

				condicao = "(CD_ENTIDADE > 0) AND (X_FORNECEDOR = 1) " & _
							"AND (CAST(DT_CADASTRO as date) BETWEEN '{0}' AND '{1}') "

				condicao = String.Format(condicao, Format(CDate(DataInicial), "yyyyMMdd HH:mm:ss"), Format(CDate(DataFinal), "yyyyMMdd HH:mm:ss"))

				ProcessarIntegracaoPessoaContabil(descricao, Ds_Nome_Arquivo_Log, condicao, False, codigoEmpresa)

			Catch ex As Exception

				' Same elapsed-time logging as the client export, and it also depends on
				' t_inicioArquivo having been set earlier.
				frm_Integracao_Mivorio_Tributario.t_fimArquivo = Now
				frm_Integracao_Mivorio_Tributario.t_diferencaArquivo = frm_Integracao_Mivorio_Tributario.t_fimArquivo.Subtract(frm_Integracao_Mivorio_Tributario.t_inicioArquivo)
				Dim TempoDecorrido As String = frm_Integracao_Mivorio_Tributario.t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & frm_Integracao_Mivorio_Tributario.t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
				Gravar_Log_Exportacao(True,
									  Ds_Nome_Arquivo_Log,
									  frm_Integracao_Mivorio_Tributario.TreeView,
									  ex.Message,
									  System.Reflection.MethodBase.GetCurrentMethod.Name,
									  "Inicio: " & frm_Integracao_Mivorio_Tributario.t_inicioArquivo.ToString & "  Fim: " & frm_Integracao_Mivorio_Tributario.t_fimArquivo.ToString & " Tempo Decorrido: " & TempoDecorrido,
									  False)

			End Try


		End Sub

		''' <summary>
		''' Exports entries whose origin code is 8. The folder, file name and query name are empty
		''' and file output is off, so only the integration itself is generated.
		''' </summary>
		Public Shared Sub IntegrarContasAPagar(Lancamentos As List(Of LancamentoContabil), Optional DesdobrarCentroDeCustos As Boolean = False)

			Dim LstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = 8).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(LstLancamentosExportar), "", "", "", DesdobrarCentroDeCustos, False)

			Catch erro As Exception

				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

		''' <summary>
		''' Exports only entries with the ORIGEM_SAIDA_BAIXA_CP origin, with no file output.
		''' </summary>
		Public Shared Sub IntegrarContasAPagarBaixas(Lancamentos As List(Of LancamentoContabil), Optional DesdobrarCentroDeCustos As Boolean = False)

			Dim LstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = ORIGEM_SAIDA_BAIXA_CP).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(LstLancamentosExportar), "", "", "", DesdobrarCentroDeCustos, False)

			Catch erro As Exception

				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

		''' <summary>
		''' Exports entries whose origin code is 7, with no file output. The caller chooses whether
		''' cost centres are split.
		''' </summary>
		Public Shared Sub IntegrarContasAReceber(Lancamentos As List(Of LancamentoContabil), Optional DesdobrarCentroDeCustos As Boolean = False)

			Dim LstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = 7).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(LstLancamentosExportar), "", "", "", DesdobrarCentroDeCustos, False)

			Catch erro As Exception

				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

		''' <summary>
		''' Accepts two origins, ORIGEM_ENTRA_BAIXA_CR and ORIGEM_SAIDA_BAIXA_CR_FAT. An entry
		''' matching either one is exported.
		''' </summary>
		Public Shared Sub IntegrarContasAReceberBaixas(Lancamentos As List(Of LancamentoContabil), Optional DesdobrarCentroDeCustos As Boolean = False)

			Dim LstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = ORIGEM_ENTRA_BAIXA_CR Or lcto.Cd_Origem = ORIGEM_SAIDA_BAIXA_CR_FAT).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(LstLancamentosExportar), "", "", "", DesdobrarCentroDeCustos, False)

			Catch erro As Exception

				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

		''' <summary>
		''' Selects daily entries of both directions, entry and exit origins, and exports them
		''' without writing a file.
		''' </summary>
		Public Shared Sub IntegrarLancamentosDiarios(Lancamentos As List(Of LancamentoContabil), Optional DesdobrarCentroDeCustos As Boolean = False)

			Dim LstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = ORIGEM_LANC_DIARIO_ENTRADA Or lcto.Cd_Origem = ORIGEM_LANC_DIARIO_SAIDA).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(LstLancamentosExportar), "", "", "", DesdobrarCentroDeCustos, False)

			Catch erro As Exception

				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

		''' <summary>
		''' Runs the same received-cheque query as IntegrarArquivosMovimentacaoChequesRecebidos, but
		''' generates the integration with file output off and no cost-centre split.
		''' </summary>
		Public Shared Sub IntegrarMovimentacaoChequesRecebidos(Empresa As String, Filial As String, DtInicial As String, DtFinal As String)

			Dim ConsultaSQL As String = String.Empty

			Dim cSQL As String = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_MOVIMENTACAO_CHEQUES_RECEBIDOS " &
						   "WHERE (CD_EMPRESA = " & Val(Empresa).ToString(System.Globalization.CultureInfo.InvariantCulture) & ") AND (CD_FILIAL = " & Val(Filial).ToString(System.Globalization.CultureInfo.InvariantCulture) & ") " &
						   "AND (CD_LANCAMENTO > 0) " &
						   "AND (DT_LANCAMENTO BETWEEN " &
						   "CONVERT(DATETIME, '" & Format(CDate(DtInicial), "yyyy-MM-dd") & "', 102) AND " &
						   "CONVERT(DATETIME, '" & Format(CDate(DtFinal), "yyyy-MM-dd") & "', 102))"

			' As in the file-writing variant, query and date-conversion failures happen before the
			' Try and reach the caller.
			Dim lstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(New LancamentoContabil().CarregarOutrosLancamentos(cSQL, GetType(LancamentoContabil).Name).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(lstLancamentosExportar), "", "", "", False, False)

			Catch erro As Exception

				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

		''' <summary>
		''' Exports inbound invoice entries. The caller decides whether a file is written and
		''' whether cost centres are split.
		''' </summary>
		Public Shared Sub IntegrarNotaFiscalDeEntrada(Lancamentos As List(Of LancamentoContabil), Optional CaminhoPasta As String = "", Optional NomeArquivo As String = "", Optional ConsultaSQL As String = "", Optional DesdobrarCentroDeCustos As Boolean = False,
													  Optional GerarArquivo As Boolean = False)

			' The ConsultaSQL argument is always overwritten here, so any value the caller passes
			' has no effect.
			ConsultaSQL = "SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CENTRO_CUSTO"

			' Only entries with the ORIGEM_NOTAFISCAL_ENTRADA origin are kept.
			Dim LstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = ORIGEM_NOTAFISCAL_ENTRADA).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(LstLancamentosExportar), CaminhoPasta, NomeArquivo, ConsultaSQL, DesdobrarCentroDeCustos, GerarArquivo)

			Catch erro As Exception

				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

		''' <summary>
		''' Exports sales invoice entries using the sales cost-centre query name. Any ConsultaSQL
		''' the caller passes is replaced.
		''' </summary>
		Public Shared Sub IntegrarNotaFiscalDeVenda(Lancamentos As List(Of LancamentoContabil), Optional CaminhoPasta As String = "", Optional NomeArquivo As String = "", Optional ConsultaSQL As String = "", Optional DesdobrarCentroDeCustos As Boolean = False, Optional GerarArquivo As Boolean = False)

			ConsultaSQL = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS"

			' Only entries with the ORIGEM_NOTAFISCAL_SAIDA origin pass the filter.
			Dim LstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = ORIGEM_NOTAFISCAL_SAIDA).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(LstLancamentosExportar), CaminhoPasta, NomeArquivo, ConsultaSQL, DesdobrarCentroDeCustos, GerarArquivo)

			Catch erro As Exception

				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

		''' <summary>
		''' Exports other-invoice entries of both directions with the issued-notes cost-centre
		''' query. ConsultaSQL is replaced on entry.
		''' </summary>
		Public Shared Sub IntegrarOutrasNotas(Lancamentos As List(Of LancamentoContabil), Optional CaminhoPasta As String = "", Optional NomeArquivo As String = "", Optional ConsultaSQL As String = "", Optional DesdobrarCentroDeCustos As Boolean = False, Optional GerarArquivo As Boolean = False)

			ConsultaSQL = "SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_CENTRO_CUSTO"

			' An entry is kept when its origin is either ORIGEM_OUTRASNOTAS_ENTRADA or
			' ORIGEM_OUTRASNOTAS_SAIDA.
			Dim LstLancamentosExportar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = ORIGEM_OUTRASNOTAS_ENTRADA Or lcto.Cd_Origem = ORIGEM_OUTRASNOTAS_SAIDA).ToList)

			Dim lancamento As New nMivorio.IntegracaoContabil.LctoCtbQE
			Dim integracoes As New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
			Try

				GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(LstLancamentosExportar), CaminhoPasta, NomeArquivo, ConsultaSQL, DesdobrarCentroDeCustos, GerarArquivo)

			Catch erro As Exception

				Dim trace As New System.Diagnostics.StackTrace(True)
				trace = New System.Diagnostics.StackTrace(erro, True)

				Trata_Erros(erro.Message & ControlChars.NewLine &
							"Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.NewLine &
							"Linha: " & trace.GetFrame(0).GetFileLineNumber.ToString,
							GetType(LancamentoContabil).Name)

			End Try

		End Sub

#End Region

	End Class

End Namespace
