' Records, for one purchase entry, the return note it refers to as SPED C113 data in the fiscal
' database. LctoFisEnt_Compras_NF_Referenciada reads the entry's referenced note through ADO. It
' then goes through that note's messages. For each message it upserts SPEDFIS0450 and an
' LCTOFISENTSPEDC113 row through ConexaoBancoDadosFireBird, with the note's C110 text as the
' complement. Three ADODB recordsets are nested: the entry view picks the note, the message
' recordset drives the loop, and each loop pass reopens the C110 recordset. retornarSQLSpedC113
' separately builds a Postgre or Firebird script that copies an exit document's header fields from
' LCTOFISSAI into the C113 rows that reference it.
Imports System.Xml
Imports System.Text
Imports System.Data.Common

Partial Public Class Mivorio_Tributario

	''' <summary>
	''' Exports the note references of entry Cd_Lancamento. When X_Integracao_WebService is True, no
	''' Firebird write is made, and errors go to Trata_Erros instead of the export log.
	''' </summary>
	Public Sub LctoFisEnt_Compras_NF_Referenciada(ByVal Cd_Lancamento As Integer, _
												  ByVal X_Exportacao_Unica As Boolean, _
												  ByVal X_Integracao_WebService As Boolean)

		Dim Retorno_Envio As String
		Dim Ds_SQL As String = String.Empty

		Dim ds_absolutePath As String = String.Empty

		Procedures.Libera_Memoria()

		Retorno_Envio = ""
		' Shared start time, read by the Catch block to report how long the export ran before
		' failing.
		t_inicioArquivo = Now

		' Client-side cursors make RecordCount return the real row count, which every RecordCount
		' > 0 test below relies on.
		Dim rec_LFiscalSai As New ADODB.Recordset
		Dim rec_LFiscalEnt As New ADODB.Recordset
		Dim rec_Itens_Entsaida As New ADODB.Recordset

		rec_LFiscalSai.ActiveConnection = CnBanco
		rec_LFiscalSai.CursorLocation = ADODB.CursorLocationEnum.adUseClient

		rec_LFiscalEnt.ActiveConnection = CnBanco
		rec_LFiscalEnt.CursorLocation = ADODB.CursorLocationEnum.adUseClient

		rec_Itens_Entsaida.ActiveConnection = CnBanco
		rec_Itens_Entsaida.CursorLocation = ADODB.CursorLocationEnum.adUseClient

		Try

			Dim doc As New XmlDocument

			Dim Ds_SQL_SPED_C113 As String = ""

			Dim Ds_Informacao_Complementar As String = ""

			With rec_Itens_Entsaida

				' Grouping collapses the view's repeated rows into one per distinct reference. The
				' filter keeps only rows that have a fiscal key and at least one return note
				' number above zero.
				Ds_Sql = "SELECT CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
						 "CD_ENTIDADE, " & _
						 "CD_MODELO, " & _
						 "DT_EMISSAO, " & _
						 "NR_DOCUMENTO, " & _
						 "NR_SERIE, " & _
						 "CD_FILIAL_MIVORIO, " & _
						 "CD_MODELO_OUTRAS, " & _
						 "DT_EMISSAO_OUTRAS, " & _
						 "NR_DOCUMENTO_OUTRAS, " & _
						 "NR_SERIE_OUTRAS, " & _
						 "NR_SERIE_FATURAMENTO, " & _
						 "NR_DOCUMENTO_FATURAMENTO, " & _
						 "DT_EMISSAO_FATURAMENTO, " & _
						 "CD_NOTA_FATURAMENTO_DEVOLUCAO, " & _
						 "CD_NOTA_EMITIDA_DEVOLUCAO " & _
						 "FROM " & _
								"DBO.SEL_EXPORTA_SPED_FISCAL_ENTRADAS_C113 " & _
								"WHERE " & _
								"(CD_ENTRADA = " & Cd_Lancamento & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL) AND " & _
								"(CD_NOTA_FATURAMENTO_DEVOLUCAO > 0 OR CD_NOTA_EMITIDA_DEVOLUCAO > 0) GROUP BY " & _
								"CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
								"CD_ENTIDADE, " & _
								"CD_MODELO, " & _
								"DT_EMISSAO, " & _
								"NR_DOCUMENTO, " & _
								"NR_SERIE, " & _
								"CD_FILIAL_MIVORIO, " & _
								"CD_MODELO_OUTRAS, " & _
								"DT_EMISSAO_OUTRAS, " & _
								"NR_DOCUMENTO_OUTRAS, " & _
								"NR_SERIE_OUTRAS, " & _
								"NR_SERIE_FATURAMENTO, " & _
								"NR_DOCUMENTO_FATURAMENTO, " & _
								"DT_EMISSAO_FATURAMENTO, " & _
								"CD_NOTA_FATURAMENTO_DEVOLUCAO, " & _
								"CD_NOTA_EMITIDA_DEVOLUCAO"

				.Open(Ds_Sql, , _
					  ADODB.CursorTypeEnum.adOpenDynamic, _
					  ADODB.LockTypeEnum.adLockReadOnly)

				Ds_SQL = String.Empty

				' Only the current, first grouped row is read, because this recordset is never
				' advanced. An entry that refers to several return notes therefore records just
				' the first one in cursor order.
				If .RecordCount > 0 Then

					With rec_LFiscalSai
						' IsNumeric is False for a Null field, so the source view is picked by
						' which note column is filled. Example: a billing note of Null and an
						' emitted note of 57 queries the OUTRAS view with CD_LANCAMENTO = 57.
						If IsNumeric(rec_Itens_Entsaida.Fields("CD_NOTA_FATURAMENTO_DEVOLUCAO").Value) Then

							Ds_SQL = "SELECT " & _
										"CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
										"CD_MENSAGEM, " & _
										"DT_EMISSAO, " & _
										"DS_MENSAGEM " & _
										"FROM " & _
										"DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_0450 " & _
										"WHERE " & _
										"(CD_LANCAMENTO = " & rec_Itens_Entsaida.Fields("CD_NOTA_FATURAMENTO_DEVOLUCAO").Value & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"

						Else

							Ds_SQL = "SELECT " & _
										"CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
										"CD_MENSAGEM, " & _
										"DT_EMISSAO, " & _
										"DS_MENSAGEM " & _
										"FROM " & _
										"DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_0450 " & _
										"WHERE " & _
										"(CD_LANCAMENTO = " & rec_Itens_Entsaida.Fields("CD_NOTA_EMITIDA_DEVOLUCAO").Value & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"

						End If


						.Open(Ds_Sql, , _
							  ADODB.CursorTypeEnum.adOpenDynamic, _
							  ADODB.LockTypeEnum.adLockReadOnly)

						Ds_SQL = String.Empty

						If .RecordCount > 0 Then

							' In web-service mode the message rows are read but nothing is
							' written, and the loop is skipped entirely.
							If Not X_Integracao_WebService Then

								While Not .EOF

									Ds_Informacao_Complementar = ""


									' The & "" turns a Null code into an empty string, and doubled
									' quotes keep a code containing an apostrophe valid inside the
									' literal.
									Ds_SQL = "SELECT * FROM SPEDFIS0450 " & _
											 "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CODIGOINFCOMPL = '" & Replace(.Fields("CD_MENSAGEM").Value & "", "'", "''") & "'"

									Dim __adapter As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Ds_SQL)
									Dim ds As New DataSet

									__adapter.FillSchema(ds, SchemaType.Source, "SPEDFIS0450")
									__adapter.Fill(ds, "SPEDFIS0450")

									Dim dt As DataTable = ds.Tables("SPEDFIS0450")

									' Upsert of the message keyed on company plus message code: no
									' row inserts it, and an existing row only gets its
									' description replaced.
									If dt.Rows.Count <= 0 Then

										Ds_SQL = "INSERT INTO SPEDFIS0450 " & _
												 "( " & _
													"CODIGOEMPRESA, " & _
													"CODIGOINFCOMPL, " & _
													"DESCRINFCOMPL" & _
												 ")" & _
											   "VALUES " & _
											   vbTab & vbTab & "    " & vbTab & "   " & _
												   "(@CODIGOEMPRESA,@CODIGOINFCOMPL,@DESCRINFCOMPL" & _
												   ")"
									Else

										Ds_SQL = "UPDATE SPEDFIS0450 " & _
												 "SET " & _
												 "DESCRINFCOMPL = @DESCRINFCOMPL " & _
												 "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOINFCOMPL = @CODIGOINFCOMPL"

									End If


									Dim comando As DbCommand = ConexaoBancoDadosFireBird.CriarComando(Ds_SQL)

									' The same three parameters serve both statements. The insert
									' uses all of them as values, while the update uses company
									' and code only in its WHERE clause.
									ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dt)
									ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOINFCOMPL", .Fields("CD_MENSAGEM").Value, dt)
									ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DESCRINFCOMPL", .Fields("DS_MENSAGEM").Value, dt)

									ConexaoBancoDadosFireBird.ExecutarComando(comando)

									' Inside this block the leading dot means rec_LFiscalEnt.
									' After End With it means rec_LFiscalSai again, so later
									' CD_MENSAGEM and DT_EMISSAO reads come from the current
									' message row.
									With rec_LFiscalEnt
										' Closes the recordset left open by the previous loop
										' pass, because ADO will not reopen an open recordset. The
										' lock-type constant compared here has the same value as
										' the open state.
										If .State = ADODB.LockTypeEnum.adLockReadOnly Then
											.Close()
										End If

										' Same Null test as above, so C110 is read from the view
										' matching the note the messages came from.
										If IsNumeric(rec_Itens_Entsaida.Fields("CD_NOTA_FATURAMENTO_DEVOLUCAO").Value) Then

											Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C110 " & _
													 "WHERE (CD_LANCAMENTO = " & rec_Itens_Entsaida.Fields("CD_NOTA_FATURAMENTO_DEVOLUCAO").Value & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"
										Else
											Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C110 " & _
													 "WHERE (CD_LANCAMENTO = " & rec_Itens_Entsaida.Fields("CD_NOTA_EMITIDA_DEVOLUCAO").Value & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"

										End If

										.Open(Ds_Sql, , _
											  ADODB.CursorTypeEnum.adOpenDynamic, _
											  ADODB.LockTypeEnum.adLockReadOnly)

										Ds_SQL = String.Empty

										' Only the first C110 row's text is used. A note without
										' C110 rows leaves the complement empty, and it is later
										' stored as NULL.
										If .RecordCount > 0 Then
											Ds_Informacao_Complementar = Trim(.Fields("DS_MENSAGEM").Value)
										Else
											Ds_Informacao_Complementar = ""
										End If

									End With


									If Not X_Integracao_WebService Then

										If IsNumeric(rec_Itens_Entsaida.Fields("CD_NOTA_FATURAMENTO_DEVOLUCAO").Value) Then
											' Billing-note references are stored on the exit side
											' (CHAVELCTOFISSAIREF) with INDOPER 1.
											Ds_SQL_SPED_C113 = "SELECT * FROM LCTOFISENTSPEDC113 " & _
															   "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " & _
															   "CHAVELCTOFISENT = " & rec_Itens_Entsaida.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " AND " & _
															   "CHAVELCTOFISSAIREF = " & rec_LFiscalSai.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " AND " & _
															   "CODIGOINFCOMPL = '" & Replace(.Fields("CD_MENSAGEM").Value & "", "'", "''") & "' AND " & _
															   "INDOPER = 1"

										ElseIf rec_LFiscalEnt.RecordCount > 0 AndAlso rec_LFiscalEnt.Fields("CD_OPERACAO").Value = 0 Then
											' An emitted note whose C110 row has CD_OPERACAO 0 is
											' stored as an entry-side reference
											' (CHAVELCTOFISENTREF) with INDOPER 0. The lookup must
											' use the same column and indicator that the insert
											' below writes, or every run would insert again.
											Ds_SQL_SPED_C113 = "SELECT * FROM LCTOFISENTSPEDC113 " & _
															   "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " & _
															   "CHAVELCTOFISENT = " & rec_Itens_Entsaida.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " AND " & _
															   "CHAVELCTOFISENTREF = " & rec_LFiscalSai.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " AND " & _
															   "CODIGOINFCOMPL = '" & Replace(.Fields("CD_MENSAGEM").Value & "", "'", "''") & "' AND " & _
															   "INDOPER = 0"
										Else
											' Any other emitted note falls back to the exit-side
											' reference with INDOPER 1, matching the first branch.
											Ds_SQL_SPED_C113 = "SELECT * FROM LCTOFISENTSPEDC113 " & _
															   "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " & _
															   "CHAVELCTOFISENT = " & rec_Itens_Entsaida.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " AND " & _
															   "CHAVELCTOFISSAIREF = " & rec_LFiscalSai.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " AND " & _
															   "CODIGOINFCOMPL = '" & Replace(.Fields("CD_MENSAGEM").Value & "", "'", "''") & "' AND " & _
															   "INDOPER = 1"
										End If

										Dim __adapterC113 As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Ds_SQL_SPED_C113)
										ds = New DataSet

										__adapterC113.FillSchema(ds, SchemaType.Source, "LCTOFISENTSPEDC113")
										__adapterC113.Fill(ds, "LCTOFISENTSPEDC113")

										dt = ds.Tables("LCTOFISENTSPEDC113")

										If dt.Rows.Count <= 0 Then

											' A new row always gets sequence 1. Exactly one of the
											' two reference keys is filled, and the other is bound
											' to NULL below.
											Ds_SQL = "INSERT INTO LCTOFISENTSPEDC113 " & _
											"( " & _
											"CODIGOEMPRESA, " & _
											" CODIGOESTAB, " & _
											" CHAVELCTOFISENT, " & _
											" SEQENTSPEDC113, " & _
											" DATALCTOFIS, " & _
											" INDOPER, " & _
											" CHAVELCTOFISSAIREF, " & _
											" CHAVELCTOFISENTREF, " & _
											" CODIGOINFCOMPL, " & _
											" COMPLINFCOMPL" & _
											")" & _
											"VALUES " & _
											vbTab & vbTab & "    " & vbTab & "          " & _
												"(@CODIGOEMPRESA, " & _
											   "@CODIGOESTAB, " & _
											   "@CHAVELCTOFISENT, " & _
											   "@SEQENTSPEDC113, " & _
											   "@DATALCTOFIS, " & _
											   "@INDOPER, " & _
											   "@CHAVELCTOFISSAIREF, " & _
											   "@CHAVELCTOFISENTREF, " & _
											   "@CODIGOINFCOMPL, " & _
											   "@COMPLINFCOMPL" & _
											   ")"
										Else

											' Matches the row found above by its own sequence.
											' CODIGOINFCOMPL appears in both SET and WHERE, so in
											' effect only COMPLINFCOMPL changes.
											Ds_SQL = "UPDATE LCTOFISENTSPEDC113 " & _
											"SET " & _
											"CODIGOINFCOMPL = @CODIGOINFCOMPL, " & _
											"COMPLINFCOMPL = @COMPLINFCOMPL " & _
											"WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOFISENT = @CHAVELCTOFISENT AND SEQENTSPEDC113 = @SEQENTSPEDC113 AND CODIGOINFCOMPL = @CODIGOINFCOMPL"

										End If


										comando = ConexaoBancoDadosFireBird.CriarComando(Ds_SQL)

										' Company, establishment, entry key, sequence, indicator,
										' reference keys and date are bound for the insert.
										' The update statement receives the company, entry key
										' and found row's sequence, plus the code and
										' complement parameters added after this block.
										If dt.Rows.Count <= 0 Then

											ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dt)
											ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOESTAB", rec_Itens_Entsaida.Fields("CD_FILIAL_MIVORIO").Value, dt)
											ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISENT", rec_Itens_Entsaida.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value, dt)
											ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SEQENTSPEDC113", "1", dt)

											If IsNumeric(rec_Itens_Entsaida.Fields("CD_NOTA_FATURAMENTO_DEVOLUCAO").Value) Then
												ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INDOPER", "1", dt)
												ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAIREF", rec_LFiscalSai.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value, dt)
												ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISENTREF", DBNull.Value, dt)
											ElseIf rec_LFiscalEnt.RecordCount > 0 AndAlso rec_LFiscalEnt.Fields("CD_OPERACAO").Value = 0 Then
												ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INDOPER", "0", dt)
												ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISENTREF", rec_LFiscalSai.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value, dt)
												ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAIREF", DBNull.Value, dt)
											Else
												ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@INDOPER", "1", dt)
												ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISSAIREF", rec_LFiscalSai.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value, dt)
												ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISENTREF", DBNull.Value, dt)
											End If

											' The C113 date is the issue date of the message row,
											' taken from the 0450 view.
											ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@DATALCTOFIS", rec_LFiscalSai.Fields("DT_EMISSAO").Value, dt)
										Else
											ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dt)
											ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CHAVELCTOFISENT", rec_Itens_Entsaida.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value, dt)
											ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@SEQENTSPEDC113", dt.Rows(0)("SEQENTSPEDC113"), dt)
										End If

										ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@CODIGOINFCOMPL", .Fields("CD_MENSAGEM").Value, dt)

										' A blank or whitespace-only complement, such as "   ", is
										' stored as NULL rather than as spaces.
										If Trim(Ds_Informacao_Complementar) <> "" Then
											ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@COMPLINFCOMPL", Ds_Informacao_Complementar, dt)
										Else
											ConexaoBancoDadosFireBird.AdicionarParametro(comando, "@COMPLINFCOMPL", DBNull.Value, dt)
										End If

										ConexaoBancoDadosFireBird.ExecutarComando(comando)

									End If

									' Moves to the next message; each pass repeats the 0450
									' upsert, the C110 read and the C113 upsert.
									.MoveNext()

								End While

							End If

						End If

						' Setting the variable to Nothing makes the Finally block skip this
						' recordset.
						.Close()
						rec_LFiscalSai = Nothing

					End With

				End If

				.Close()
				rec_Itens_Entsaida = Nothing

			End With

			' Reached only when no exception occurred.
			st_Status.Text = "Pronto."
			Application.DoEvents()

		Catch Ex As Exception

			If Not X_Integracao_WebService Then

				t_fimArquivo = Now
				' Both totals measure the same span. For example, 90 seconds is reported as
				' 1.500000 minutos e 90.000000 segundos, not as minutes plus leftover seconds.
				t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
				Dim ds_diferencaArquivo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos" _
									   & " e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

				Call Procedures.Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, Ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & ds_diferencaArquivo, False)

			Else
				' Web-service failures are reported through Trata_Erros with the method name,
				' rather than written to the export log.
				Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & Retorno_Envio, "frm_Integracao_WS_Mivorio_Tributario")
			End If

		Finally
			' Closes whatever is still open after a success or after a failure mid-loop.
			' Recordsets already closed and set to Nothing are skipped by the null test.
			If rec_LFiscalEnt IsNot Nothing AndAlso rec_LFiscalEnt.State = ADODB.ObjectStateEnum.adStateOpen Then rec_LFiscalEnt.Close()
			If rec_LFiscalSai IsNot Nothing AndAlso rec_LFiscalSai.State = ADODB.ObjectStateEnum.adStateOpen Then rec_LFiscalSai.Close()
			If rec_Itens_Entsaida IsNot Nothing AndAlso rec_Itens_Entsaida.State = ADODB.ObjectStateEnum.adStateOpen Then rec_Itens_Entsaida.Close()
		End Try

	End Sub

	''' <summary>
	''' Returns, without executing it, a script that copies exit document chaveLctoFisSai's person,
	''' number, species, model, series, date, value, issuer and electronic key from LCTOFISSAI into
	''' the C113 rows that reference it.
	''' </summary>
	Public Function retornarSQLSpedC113(chaveLctoFisSai As Double) As String
		Dim sbSql As New StringBuilder
		' Postgre gets an anonymous DO block; any other database type gets the Firebird EXECUTE
		' BLOCK form below. Both forms perform the same copy.
		If (RepositorioFirebird._tipoBanco = Mivorio.Empresarial.DBO.Enumeradoes.TipoBanco.Postgre) Then
			sbSql.AppendLine("DO $$")
			sbSql.AppendLine("DECLARE")
			sbSql.AppendLine("    PCHAVELCTOFISSAI NUMERIC(10,0);")
			sbSql.AppendLine("    PCODIGOPESSOA INTEGER;")
			sbSql.AppendLine("    PNUMERONF INTEGER;")
			sbSql.AppendLine("    PESPECIENF VARCHAR(8);")
			sbSql.AppendLine("    PCDMODELO VARCHAR(2);")
			sbSql.AppendLine("    PSERIENF VARCHAR(4);")
			sbSql.AppendLine("    PDATALCTOFIS DATE;")
			sbSql.AppendLine("    PVALORCONTABIL NUMERIC(14,2);")
			sbSql.AppendLine("    PEMITENTENF CHAR(1);")
			sbSql.AppendLine("    PCHAVENFESAI VARCHAR(44);")
			sbSql.AppendLine("BEGIN")
			' The loop runs once per LCTOFISSAI row matching company and key, so it does nothing
			' when the exit document is absent.
			sbSql.AppendLine("    FOR PCHAVELCTOFISSAI, PCODIGOPESSOA, PNUMERONF, PESPECIENF, PCDMODELO, PSERIENF, PDATALCTOFIS, PVALORCONTABIL, PEMITENTENF, PCHAVENFESAI")
			sbSql.AppendLine("    IN")
			sbSql.AppendLine("        SELECT CHAVELCTOFISSAI, CODIGOPESSOA, NUMERONF, ESPECIENF, CDMODELO, SERIENF, DATALCTOFIS, VALORCONTABIL, EMITENTENF, CHAVENFESAI")
			sbSql.AppendLine("        FROM LCTOFISSAI")
			' Company and key are written into the text directly. An integral Double such as 1234
			' formats as 1234.
			sbSql.AppendLine(String.Format("       WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISSAI = {1}", Codigo_Empresa_Mivorio_Tributario, chaveLctoFisSai))
			sbSql.AppendLine("    LOOP")
			sbSql.AppendLine("        UPDATE LCTOFISENTSPEDC113")
			sbSql.AppendLine("        SET")
			sbSql.AppendLine("            CODIGOPESSOASAI = PCODIGOPESSOA,")
			sbSql.AppendLine("            NUMERONFSAI = PNUMERONF,")
			sbSql.AppendLine("            ESPECIENFSAI = PESPECIENF,")
			sbSql.AppendLine("            CDMODELOSAI = PCDMODELO,")
			sbSql.AppendLine("            SERIENFSAI = PSERIENF,")
			sbSql.AppendLine("            DATALCTOFISSAI = PDATALCTOFIS,")
			sbSql.AppendLine("            VALORCONTABILSAI = PVALORCONTABIL,")
			sbSql.AppendLine("            EMITENTENFSAI = PEMITENTENF,")
			sbSql.AppendLine("            CHAVENFESAI = PCHAVENFESAI")
			' Only rows that reference the exit document through CHAVELCTOFISSAIREF are updated.
			' Entry-side references with INDOPER 0 keep that column NULL, so they are untouched.
			sbSql.AppendLine("        WHERE CHAVELCTOFISSAIREF = PCHAVELCTOFISSAI;")
			sbSql.AppendLine("    END LOOP;")
			sbSql.AppendLine("END $$;")
		Else
			' Firebird equivalent of the Postgre block. Its local variables are read with a colon
			' prefix, and FOR SELECT ... INTO ... DO replaces the Postgre FOR ... LOOP.
			sbSql.Append("EXECUTE BLOCK " & vbNewLine)
			sbSql.Append("AS" & vbNewLine)
			sbSql.Append("DECLARE VARIABLE PCHAVELCTOFISSAI NUMERIC(10,0);" & vbNewLine)
			sbSql.Append("DECLARE VARIABLE PCODIGOPESSOA INTEGER;" & vbNewLine)
			sbSql.Append("DECLARE VARIABLE PNUMERONF INTEGER;" & vbNewLine)
			sbSql.Append("DECLARE VARIABLE PESPECIENF VARCHAR(8);" & vbNewLine)
			sbSql.Append("DECLARE VARIABLE PCDMODELO VARCHAR(2);" & vbNewLine)
			sbSql.Append("DECLARE VARIABLE PSERIENF VARCHAR(4);" & vbNewLine)
			sbSql.Append("DECLARE VARIABLE PDATALCTOFIS DATE;" & vbNewLine)
			sbSql.Append("DECLARE VARIABLE PVALORCONTABIL NUMERIC(14,2);" & vbNewLine)
			sbSql.Append("DECLARE VARIABLE PEMITENTENF CHAR(1);" & vbNewLine)
			sbSql.Append("DECLARE VARIABLE PCHAVENFESAI VARCHAR(44);" & vbNewLine)
			sbSql.Append("BEGIN " & vbNewLine)
			sbSql.Append(String.Format("FOR SELECT CHAVELCTOFISSAI, CODIGOPESSOA, NUMERONF, ESPECIENF, CDMODELO, SERIENF, DATALCTOFIS, VALORCONTABIL, EMITENTENF, CHAVENFESAI FROM LCTOFISSAI WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISSAI = {1} ", Codigo_Empresa_Mivorio_Tributario, chaveLctoFisSai) & vbNewLine)
			sbSql.Append("INTO :PCHAVELCTOFISSAI, :PCODIGOPESSOA, :PNUMERONF, :PESPECIENF, :PCDMODELO, :PSERIENF, :PDATALCTOFIS, :PVALORCONTABIL, :PEMITENTENF, :PCHAVENFESAI " & vbNewLine)
			sbSql.Append("DO UPDATE LCTOFISENTSPEDC113 SET " & vbNewLine)
			sbSql.Append("    CODIGOPESSOASAI = :PCODIGOPESSOA, " & vbNewLine)
			sbSql.Append("    NUMERONFSAI = :PNUMERONF, " & vbNewLine)
			sbSql.Append("    ESPECIENFSAI = :PESPECIENF, " & vbNewLine)
			sbSql.Append("    CDMODELOSAI = :PCDMODELO, " & vbNewLine)
			sbSql.Append("    SERIENFSAI = :PSERIENF, " & vbNewLine)
			sbSql.Append("    DATALCTOFISSAI = :PDATALCTOFIS, " & vbNewLine)
			sbSql.Append("    VALORCONTABILSAI = :PVALORCONTABIL, " & vbNewLine)
			sbSql.Append("    EMITENTENFSAI = :PEMITENTENF, " & vbNewLine)
			sbSql.Append("    CHAVENFESAI = :PCHAVENFESAI " & vbNewLine)
			sbSql.Append("WHERE LCTOFISENTSPEDC113.CHAVELCTOFISSAIREF = :PCHAVELCTOFISSAI; " & vbNewLine)
			sbSql.Append("END")
		End If
		Return sbSql.ToString
	End Function

End Class
