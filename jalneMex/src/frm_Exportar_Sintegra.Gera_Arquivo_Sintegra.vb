' Writes a fixed-width Sintegra text file for one company and branch over the form's date range,
' one line per record, in a fixed sequence: 10 and 11, then 50, 51, 53, 54, the 60 group, 61, 70
' and 71, 74, 75, 85 and 86, and finally 90. Most record types run only when the matching flag
' column on the branch's 10/11 row is true. Each block builds a SQL filter from the form's codes
' and dates, opens a client-side ADO recordset and pads or zero-fills every field to a fixed
' width. Per-type counters feed the 90 totals, and the TreeView nodes added at the end are what
' the form's click and double-click handlers act on.
Imports System.Reflection
Imports System.Text, System.IO

Partial Public Class frm_Exportar_Sintegra
	Inherits Form

	''' <summary>
	''' Runs entirely on the UI thread and calls Application.DoEvents between rows so the status
	''' text and progress bar repaint. It returns before creating any file when the error provider
	''' still holds a message. Once the writer is open, the early exits for a missing configuration
	''' row, a non-numeric counter code or a missing inventory date close the writer first, so the
	''' file exists but is empty. Any exception inside the Try closes the writer and goes to
	''' Trata_Erros, which leaves a partly written file.
	''' </summary>
	Public Sub Gera_Arquivo_Sintegra()

		Dim Ln_Registro_50, Ln_Registro_51 As Integer
		Dim Ln_Registro_53, Ln_Registro_54 As Integer
		Dim Ln_Registro_60M, Ln_Registro_61 As Integer
		Dim Ln_Registro_70, Ln_Registro_71 As Integer
		Dim Ln_Inventario_Estoque, Ln_Registro_75 As Integer
		Dim Ln_Registro_85, Ln_Registro_86 As Integer

		' The default name combines the company description shown on the form with the shared
		' branch code. For example, a label of Mercado and branch 3 give
		' Sintegra_Mercado_Filial_3.
		Dim Arquivo_Executar As String = "Sintegra_" & lbl_Empresa.Text & "_Filial_" & Codigo_Filial

		' For PR the name is replaced by Sintegra followed by the year of the value
		' Busca_DataHora_Servidor(1) returns, so the company and branch no longer appear in the
		' name.
		If frm_Principal.st_UF.Text.ToUpper = "PR" Then : Arquivo_Executar = "Sintegra" & Year(Busca_DataHora_Servidor(1)) : End If

		' The full path is the chosen folder, a backslash, the name and .txt. The X_PDV branch
		' below replaces it before the writer is opened.
		Dim Arquivo_Atual As String = txt_Caminho_Arquivo.Text & "\" & Arquivo_Executar & ".txt"

		Dim CodigoCfop As String = ""
		Dim spw As System.IO.StreamWriter

		' In X_PDV mode the form is filled from shared values before any check, so the export uses
		' those values rather than anything typed on the form.
		If X_PDV = True Then
			' Index 2 is the entry the SQL branches below handle as sales, and index 0 is the
			' first finalidade entry, which the header maps to a code in its Select Case.
			cmb_Tipo_Movimento.SelectedIndex = 2
			cmb_Finalidade_Apresentacao.SelectedIndex = 0
			txt_Caminho_Arquivo.Text = Ds_Caminho_Arquivo
			txt_DtInicial.Text = Dt_Inicial
			txt_DtFinal.Text = Dt_Final
			' In this mode the inventory date is set to the final date, so the register 74 date
			' check below is satisfied whenever the final date is valid.
			txt_DtInventario.Text = Dt_Final
			txt_Empresa.Text = CStr(Codigo_Empresa)
			txt_Filial.Text = CStr(Codigo_Filial)
			' One CancelEventArgs is shared by both handlers and never read afterwards, so a
			' Cancel set by either does not stop the export; only the error provider messages they
			' set are checked later.
			Dim e As New System.ComponentModel.CancelEventArgs
			' The branch is validated before the company. Both handlers query with the codes just
			' placed in the text boxes and update lbl_Filial, lbl_Empresa and the error provider.
			txt_Filial_Validating(Me, e)
			txt_Empresa_Validating(Me, e)
			' Here the file name is Ds_Nome_Arquivo exactly as given, with no .txt added, inside
			' the folder Ds_Caminho_Arquivo.
			Arquivo_Executar = Ds_Nome_Arquivo
			Arquivo_Atual = Ds_Caminho_Arquivo & "\" & Arquivo_Executar
		End If

		' Reads the register 74 flag from the branch's configuration using the shared
		' Codigo_Empresa and Codigo_Filial, not the text boxes. When that flag is true, a valid
		' inventory date is required before anything is written.
		If CBool(Busca_Campo_Tabela("", "X_REGISTRO_74", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "")) Then
			If Not IsDate(txt_DtInventario.Text) Then
				Provider_Erro(ErrorProvider, txt_DtInventario, "A Data do Inventário é Obrigatória Para o Registro 74.")
			End If
		End If

		' A blank path is flagged. Otherwise the folder is created when missing, including any
		' parent folders, so the StreamWriter below can create the file.
		If Trim(txt_Caminho_Arquivo.Text) = "" Then
			Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "O Caminho do Arquivo é Obrigatório.")
		Else
			Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "")
			If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
		End If

		' These checks only set messages and do not return, so every missing field is flagged in
		' one pass before Verifica_ErrorProvider inspects them all together.
		If Not IsDate(txt_DtInicial.Text) Then
			Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.")
		End If

		If Not IsDate(txt_DtFinal.Text) Then
			Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.")
		End If

		If Not IsNumeric(txt_Empresa.Text) Then
			Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
		End If

		If Not IsNumeric(txt_Filial.Text) Then
			Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
		End If

		' Any pending message, including those left by the Validating handlers, stops the run here
		' and moves focus to the first field in error. No file has been opened yet.
		If Verifica_ErrorProvider(Me, ErrorProvider) Then
			MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
			Seta_Foco_Erro(ErrorProvider, Me)
			Exit Sub
		End If

		' Append is False, so an existing file with the same name is truncated. ASCII encoding
		' writes any non-ASCII character, such as an accented letter in a name or address, as a
		' question mark.
		spw = New System.IO.StreamWriter(Arquivo_Atual, False, Encoding.ASCII)

		' Each record type has its own recordset, except that the 60R lines reuse Rst_Registro_60A
		' and the transport 70 lines reuse Rst_Registro_70. The Finally block closes whichever of
		' these is still open.
		Dim Rst_Registro_10_11, Rst_Registro_50, Rst_Registro_51 As New ADODB.Recordset
		Dim Rst_Registro_53, Rst_Registro_54, Rst_Registro_60 As New ADODB.Recordset
		Dim Rst_Registro_60A, Rst_Registro_60D, Rst_Registro_60I As New ADODB.Recordset
		Dim Rst_Registro_60R, Rst_Registro_70, Rst_Registro_71 As New ADODB.Recordset
		Dim Rst_Registro_74, Rst_Registro_75 As New ADODB.Recordset
		Dim Rst_Registro_85, Rst_Registro_86 As New ADODB.Recordset

		Try
			Dim Ds_SQL As String = ""
			Dim Cd_filtro_filial As String = ""
			Dim Nr_CnpjCpf As String = ""
			Dim Nr_InscEstadual As String = ""
			Dim Nf_Parceiro As String = ""
			Dim Ic_Parceiro As String = ""
			Dim Ds_Serie_Nota As String = ""

			' Inicio and Final time the run for the summary node. Final is Static, but it is
			' always assigned before it is read.
			Dim Inicio As DateTime = Now
			Static Final As DateTime
			Dim Tempo As TimeSpan

			Rst_Registro_10_11.ActiveConnection = CnBanco
			Rst_Registro_10_11.CursorLocation = 3 ' Use client-side cursors

			With Rst_Registro_10_11
				' The base filter uses the codes in the text boxes. For branch 2 and company 1 it
				' reads (CD_FILIAL = 2 AND CD_EMPRESA = 1). Later blocks append the date range to
				' it or rebuild it.
				Cd_filtro_filial = "(CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text & ")"

				Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_10_11 WHERE (" & Cd_filtro_filial & ")"

				' The arguments 2 and 1 are the ADO dynamic cursor and read-only lock values, the
				' same ones the company lookup passes by name. With the client-side location,
				' RecordCount below is a real count.
				.Open(Ds_SQL, , 2, 1)

				Ds_SQL = String.Empty

				' A branch with no configuration row ends the run here. The writer is closed, so
				' the file is left created but empty. Loading_Inicia has not run yet, so nothing
				' needs undoing.
				If .RecordCount = 0 Then
					MsgBox("Atenção! Filial não Configurada para Geração do SINTEGRA.", MsgBoxStyle.Critical, My.Application.Info.Title)
					spw.Close()

					Exit Sub
				End If

				' A non-numeric CD_CONTADOR, including a null, stops the run before any line is
				' written.
				If Not IsNumeric(.Fields("CD_CONTADOR").Value) Then
					MsgBox("Atenção! Contador da Filial não informado.", MsgBoxStyle.Critical, My.Application.Info.Title)
					spw.Close()

					Exit Sub
				End If

				' This repeats the register 74 inventory-date check using the flag on this row,
				' and it also closes the header recordset before leaving.
				If .Fields("X_REGISTRO_74").Value = True Then
					If Not IsDate(txt_DtInventario.Text) Then
						MsgBox("A DATA DO INVENTÁRIO DEVE SER INFORMADA DE ACORDO COM AS CONFIGURAÇÕES!" & vbCrLf & vbCrLf &
						 "INFORME A DATA DO INVENTÁRIO OU VERIFIQUE AS CONFIGURAÇÕES PARA GERAÇÃO DO SINTEGRA.",
						 MsgBoxStyle.Exclamation, My.Application.Info.Title)

						spw.Close()
						If .State = 1 Then
							.Close()
						End If
						Rst_Registro_10_11 = Nothing

						Exit Sub
					End If
				End If

				' Starts the loading indicator. Loading_Fim at the end of the Try, or in the
				' empty-result branch, is its counterpart.
				Call Loading_Inicia()


				' The count is at least one here, because zero rows returned earlier. The progress
				' bar is sized to the header rows, and the header advances it once.
				If .RecordCount > 0 Then
					ProgressBar.Visible = True
					ProgressBar.Value = 0
					ProgressBar.Maximum = .RecordCount

					' Dots, dashes and slashes are removed from the branch's CNPJ/CPF and IE. For
					' example, 12.345-6/7 becomes 1234567. Both values are kept for the 90 trailer
					' as well as for this header.
					Nf_Parceiro = Replace(.Fields("NR_CPFCNPJ").Value, ".", "")
					Nf_Parceiro = Replace(Nf_Parceiro, "-", "")
					Nf_Parceiro = Replace(Nf_Parceiro, "/", "")
					Ic_Parceiro = Replace(.Fields("NR_IE").Value, ".", "")
					Ic_Parceiro = Replace(Ic_Parceiro, "-", "")
					Ic_Parceiro = Replace(Ic_Parceiro, "/", "")

					' Ds_Serie_Nota holds the branch's UF, not a series. Register 74 writes it as
					' its two-character state field.
					Ds_Serie_Nota = .Fields("DS_UF").Value

					st_Status.Text = "Aguarde... Gerando Registro 10 e 11"
					Application.DoEvents()

					' Register 10 is 2 + 14 + 14 + 35 + 30 + 2 + 10 + 8 + 8 + 2 + 1 = 126
					' characters when every value fits its width. The CNPJ/CPF is zero-filled on
					' the left to 14.
					spw.Write("10")
					spw.Write(Nf_Parceiro.PadLeft(14, CChar("0")))
					' The IE is space-padded on the right to 14. An IE longer than 14 characters
					' gives Space a negative count, which raises an error and ends the run through
					' the Catch.
					spw.Write(Ic_Parceiro & Space(14 - Len(Ic_Parceiro)))
					' Left followed by padding both truncates and fills. A 40-character name is
					' cut to 35, and a 10-character name gets 25 trailing spaces.
					spw.Write(Strings.Left(.Fields("DS_ENTIDADE").Value, 35) & Space(35 - Len(Strings.Left(.Fields("DS_ENTIDADE").Value, 35))))
					spw.Write(Strings.Left(.Fields("DS_CIDADE").Value, 30) & Space(30 - Len(Strings.Left(.Fields("DS_CIDADE").Value, 30))))
					spw.Write(Strings.Left(.Fields("DS_UF").Value, 2))
					' Dashes are removed and the rest is converted to a number, so any other
					' punctuation in the phone makes CDbl fail. For example, 3333-4444 becomes
					' 0033334444; a number with more than ten digits prints in full and widens the
					' line.
					spw.Write(Format(CDbl(Replace(.Fields("NR_TELEFONE").Value, "-", "")), "0000000000"))
					spw.Write(Format(CDate(txt_DtInicial.Text), "yyyyMMdd"))
					spw.Write(Format(CDate(txt_DtFinal.Text), "yyyyMMdd"))
					spw.Write("33") 'Tabela 4.2.1, pag 58. Convênio 57/95 inserido pela versão 3.0.11
					' The combo text is mapped to a one-digit code. If the text matches none of
					' these five entries, nothing is written and the header is one character
					' short.
					Select Case cmb_Finalidade_Apresentacao.Text
						Case "Normal" : spw.Write("1")
						Case "Retificação Total de Arquivo" : spw.Write("2")
						Case "Retificação Aditiva de Arquivo" : spw.Write("3")
						Case "Retificação Corretiva de Arquivo" : spw.Write("4")
						Case "Desfazimento de Negócio" : spw.Write("5")
					End Select
					spw.WriteLine()

					' Register 11 is 2 + 34 + 5 + 22 + 15 + 8 + 28 + 12 = 126 characters, with the
					' same truncate-and-pad rule for the text fields.
					spw.Write("11")
					spw.Write(Strings.Left(.Fields("DS_ENDERECO").Value, 34) & Space(34 - Len(Strings.Left(.Fields("DS_ENDERECO").Value, 34))))
					' The street number is cut to five characters and must be numeric. For
					' example, 123 becomes 00123, while a value such as S/N makes CDbl fail and
					' ends the run.
					spw.Write(Format(CDbl(Strings.Left(.Fields("NR_NUMERO").Value, 5)), "00000"))
					' A null complement is written as 22 spaces so the following columns keep
					' their positions.
					If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then
						spw.Write(Strings.Left(.Fields("DS_COMPLEMENTO").Value, 22) & Space(22 - Len(Strings.Left(.Fields("DS_COMPLEMENTO").Value, 22))))
					Else
						spw.Write(Space(22))
					End If
					spw.Write(Strings.Left(.Fields("DS_BAIRRO").Value, 15) & Space(15 - Len(Strings.Left(.Fields("DS_BAIRRO").Value, 15))))
					' The CEP loses its dash and is zero-filled to eight digits. The accountant's
					' phone below follows the same rule but with twelve digits.
					spw.Write(Format(CDbl(Replace(.Fields("NR_CEP").Value, "-", "")), "00000000"))
					spw.Write(Strings.Left(.Fields("DS_CONTADOR").Value, 28) & Space(28 - Len(Strings.Left(.Fields("DS_CONTADOR").Value, 28))))
					spw.Write(Format(CDbl(Replace(.Fields("NR_TELEFONE_CONTADOR").Value, "-", "")), "000000000000"))
					spw.WriteLine()

					ProgressBar.Value += 1
				Else
					MsgBox("Nenhum Registro a Gerar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
					Call Loading_Fim()
					Exit Sub
				End If
			End With


			Rst_Registro_50.ActiveConnection = CnBanco
			Rst_Registro_50.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_51.ActiveConnection = CnBanco
			Rst_Registro_51.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_53.ActiveConnection = CnBanco
			Rst_Registro_53.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_54.ActiveConnection = CnBanco
			Rst_Registro_54.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_60.ActiveConnection = CnBanco
			Rst_Registro_60.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_60A.ActiveConnection = CnBanco
			Rst_Registro_60A.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_60D.ActiveConnection = CnBanco
			Rst_Registro_60D.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_60I.ActiveConnection = CnBanco
			Rst_Registro_60I.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_60R.ActiveConnection = CnBanco
			Rst_Registro_60R.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_70.ActiveConnection = CnBanco
			Rst_Registro_70.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_71.ActiveConnection = CnBanco
			Rst_Registro_71.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_74.ActiveConnection = CnBanco
			Rst_Registro_74.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_75.ActiveConnection = CnBanco
			Rst_Registro_75.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_85.ActiveConnection = CnBanco
			Rst_Registro_85.CursorLocation = 3 ' Use client-side cursors
			Rst_Registro_86.ActiveConnection = CnBanco
			Rst_Registro_86.CursorLocation = 3 ' Use client-side cursors

			' Register 50 comes from a UNION of sources tagged by CD_ORIGEM: 1 purchases, 3 sales,
			' 5 issued notes, 7 cancelled issued notes and 8 cancelled sales. Those tags later
			' choose the T/P and S/N columns.
			If Rst_Registro_10_11.Fields("X_REGISTRO_50").Value = True Then
				Dim rst As ADODB.Recordset
				rst = Rst_Registro_50

				' Adds the period with SQL Server CONVERT style 102. The end bound is midnight of
				' the final date, so only rows on that day with no time part match, whereas
				' register 75 extends the end to 23:59:59. Later blocks append the same clause
				' again, which repeats the condition without changing which rows match.
				Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

				If Not X_PDV Then
					' Index 1 selects purchases and issued notes with CD_OPERACAO 1, and index 2
					' selects sales and issued notes with CD_OPERACAO 2. Any other index takes
					' every source without an operation filter. UNION removes rows that are
					' identical in every column.
					Select Case cmb_Tipo_Movimento.SelectedIndex
						Case 1 'COMPRAS
							Ds_SQL = "SELECT 1 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, " &
							 "DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, 0 AS X_CONTRA_NOTA_PRODUTOR " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_COMPRAS " &
							 "WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, " &
							 "     X_CONTRA_NOTA_PRODUTOR FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS " &
							 "          WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 1)) " &
							 "UNION " &
							 "SELECT 7 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, " &
							 "     X_CONTRA_NOTA_PRODUTOR FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS_CANCELADAS " &
							 "          WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 1)) " &
							 "     ORDER BY DT_MOVIMENTO, NR_DOCUMENTO"
						Case 2 'VENDAS
							Ds_SQL = "SELECT 3 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, 0 AS X_CONTRA_NOTA_PRODUTOR " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS " &
							 "     WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, " &
							 "     X_CONTRA_NOTA_PRODUTOR FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS " &
							 "          WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 2)) " &
							 "UNION " &
							 "SELECT 7 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, " &
							 "     X_CONTRA_NOTA_PRODUTOR FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS_CANCELADAS " &
							 "          WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 2)) " &
							 "UNION " &
							 "SELECT 8 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, 0 AS X_CONTRA_NOTA_PRODUTOR " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS_CANCELADAS " &
							 "          WHERE (" & Cd_filtro_filial & ") " &
							 "     ORDER BY DT_MOVIMENTO, NR_DOCUMENTO"
						Case Else 'TODAS
							Ds_SQL = "SELECT 3 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, 0 AS X_CONTRA_NOTA_PRODUTOR " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS " &
							 "     WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT 1 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, " &
							 "DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, 0 AS X_CONTRA_NOTA_PRODUTOR " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_COMPRAS " &
							 "     WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, " &
							 "     X_CONTRA_NOTA_PRODUTOR FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS " &
							 "          WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT 7 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, " &
							 "     X_CONTRA_NOTA_PRODUTOR FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS_CANCELADAS " &
							 "          WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT 8 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, 0 AS X_CONTRA_NOTA_PRODUTOR " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS_CANCELADAS " &
							 "          WHERE (" & Cd_filtro_filial & ") " &
							 "     ORDER BY DT_MOVIMENTO, NR_DOCUMENTO"
					End Select
				Else
					' In X_PDV mode the sales query is used whatever the combo shows.
					Ds_SQL = "SELECT 3 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, 0 AS X_CONTRA_NOTA_PRODUTOR " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS " &
							 "     WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, " &
							 "     X_CONTRA_NOTA_PRODUTOR FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS " &
							 "          WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 2)) " &
							 "UNION " &
							 "SELECT 7 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, " &
							 "     X_CONTRA_NOTA_PRODUTOR FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS_CANCELADAS " &
							 "          WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 2)) " &
							 "UNION " &
							 "SELECT 8 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, Al_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, 0 AS X_CONTRA_NOTA_PRODUTOR " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS_CANCELADAS " &
							 "          WHERE (" & Cd_filtro_filial & ") " &
							 "     ORDER BY DT_MOVIMENTO, NR_DOCUMENTO"
				End If

				rst.Open(Ds_SQL, , 2, 1)

				Ds_SQL = String.Empty

				Dim st_Nota_Serie As String = String.Empty
				Dim NotaFiscalAnterior As String

				If rst.RecordCount > 0 Then

					Application.DoEvents()

					ProgressBar.Value = 0
					ProgressBar.Maximum = rst.RecordCount

					Ln_Registro_50 = 0
					' Writes one 50 line per row, in the order the query gives: date, then
					' document number.
					While Not rst.EOF
						st_Status.Text = "Aguarde... Gerando Registro 50"
						Application.DoEvents()

						Nr_CnpjCpf = Replace(rst.Fields("NR_CPFCNPJ").Value, ".", "")
						Nr_CnpjCpf = Replace(Nr_CnpjCpf, "-", "")
						Nr_CnpjCpf = Replace(Nr_CnpjCpf, "/", "")

						' An empty CNPJ/CPF becomes 0, which the padding below turns into 14
						' zeros.
						If (Trim(Nr_CnpjCpf) = "") Then
							Nr_CnpjCpf = CStr(0)
						End If

						Nr_InscEstadual = Replace(rst.Fields("NR_IE").Value, ".", "")
						Nr_InscEstadual = Replace(Nr_InscEstadual, "-", "")
						Nr_InscEstadual = Replace(Nr_InscEstadual, "/", "")

						' An empty IE is written as ISENTO. The {0,-14} format below left-aligns
						' it in 14 characters and does not cut longer values.
						If (Trim(Nr_InscEstadual) = "") Then
							Nr_InscEstadual = "ISENTO"
						End If

						spw.Write("50")
						spw.Write(Nr_CnpjCpf.PadLeft(14, CChar("0")))
						spw.Write(String.Format("{0,-14}", Nr_InscEstadual))
						spw.Write(Format(CDate(rst.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
						spw.Write(Strings.Left(rst.Fields("DS_UF").Value, 2))
						' The first two characters of the model become a two-digit number, so a
						' one-digit model such as 1 prints as 01.
						spw.Write(Format(CDbl(Strings.Left(rst.Fields("CD_MODELO").Value, 2)), "00"))
						' Only the first three characters of the series are kept, and shorter
						' series are padded with spaces on the right to three.
						st_Nota_Serie = Mid(rst.Fields("DS_SERIE").Value, 1, 3)

						spw.Write(st_Nota_Serie.PadRight(3, " "))

						' Only the last six characters of the document number are used, so 1234567
						' is written as 234567.
						spw.Write(Format(CDbl(Strings.Right(rst.Fields("NR_DOCUMENTO").Value, 6)), "000000"))
						' Dots and spaces are stripped from the CFOP, so 1.234 is written as 1234.
						' A null CFOP is written as 0000.
						If Not IsDBNull(rst.Fields("DS_CFOP").Value) Then
							CodigoCfop = Replace(rst.Fields("DS_CFOP").Value, ".", "")
							CodigoCfop = Replace(CodigoCfop, " ", "")
							spw.Write(CodigoCfop)
						Else
							spw.Write("0000")
						End If
						' Only rows from the purchase source, origin 1, get T; every other origin
						' gets P.
						If rst.Fields("CD_ORIGEM").Value = 1 Then : spw.Write("T") : Else : spw.Write("P") : End If
						' Producer counter-notes use the products value instead of the note total.
						' The comma is removed from the value's text form, so with a comma decimal
						' separator 1234,56 becomes 123456 and is zero-filled to 13 digits.
						If rst.Fields("X_CONTRA_NOTA_PRODUTOR").Value = False Then
							spw.Write(Format(CDbl(Replace(rst.Fields("VL_TOTAL").Value, ",", "")), "0000000000000"))
						Else
							spw.Write(Format(CDbl(Replace(rst.Fields("VL_PRODUTOS").Value, ",", "")), "0000000000000"))
						End If
						spw.Write(Format(CDbl(Replace(rst.Fields("VL_BASE_ICMS").Value, ",", "")), "0000000000000"))
						spw.Write(Format(CDbl(Replace(rst.Fields("VL_ICMS").Value, ",", "")), "0000000000000"))
						' Formatting to two decimals first keeps cents in the last two digits.
						' With a comma decimal separator, 10,5 becomes 10,50, then 1050, then
						' 0000000001050.
						spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_ISENTAS_ICMS").Value), "#,##0.00"), ",", "")), "0000000000000"))
						spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_OUTRAS_ICMS").Value), "#,##0.00"), ",", "")), "0000000000000"))
						' The rate's comma is removed and the result is zero-filled to four
						' digits, so a rate whose text is 18,00 is written as 1800.
						spw.Write(Format(CDbl(Replace(rst.Fields("AL_ICMS").Value, ",", "")), "0000"))
						Dim Cancel = rst.Fields("CD_ORIGEM").Value
						' Origins 7 and 8, the two cancelled sources, are written as S; all others
						' are written as N.
						If CBool(Cancel = 7) OrElse CBool(Cancel = 8) Then
							spw.Write("S")
						Else
							spw.Write("N")
						End If

						NotaFiscalAnterior = rst.Fields("NR_DOCUMENTO").Value

						spw.WriteLine()
						Ln_Registro_50 += 1

						ProgressBar.Value += 1


						rst.MoveNext()
					End While

				End If

				' Setting rst to Nothing only drops the local alias. Rst_Registro_50 still holds
				' the open recordset, and the cleanup at the end of the Try closes it.
				rst = Nothing

			End If

			' Register 51 takes only rows with VL_IPI above zero from the same source views,
			' without the cancelled sources. Its filter now carries the date clause a second time
			' when register 50 also ran.
			If Rst_Registro_10_11.Fields("X_REGISTRO_51").Value = True Then
				Dim st_Nota_Serie As String = String.Empty
				Dim rst As ADODB.Recordset
				rst = Rst_Registro_51

				Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

				' State 1 means open. The recordset is closed before reopening so the block can
				' run against the same object.
				If rst.State = 1 Then rst.Close()

				If Not X_PDV Then
					Select Case cmb_Tipo_Movimento.SelectedIndex
						Case 1 'COMPRAS
							Ds_SQL = "SELECT 1 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, " &
						 "DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_IPI FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_COMPRAS " &
						  "       WHERE (" & Cd_filtro_filial & ") AND (VL_IPI > 0) " &
						 "UNION " &
						 "SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_IPI FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS " &
						  "       WHERE (" & Cd_filtro_filial & ") AND (VL_IPI > 0) AND (CD_OPERACAO = 1) " &
						 " ORDER BY DT_MOVIMENTO, NR_DOCUMENTO "
						Case 2 'VENDAS
							Ds_SQL = "SELECT 3 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_IPI FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS" &
						" WHERE (" & Cd_filtro_filial & ") AND (VL_IPI > 0) " &
						"UNION " &
						"SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_IPI " &
							 " FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS" &
					   " WHERE (" & Cd_filtro_filial & ") AND (VL_IPI > 0) AND (CD_OPERACAO = 2)" &
					   " ORDER BY DT_MOVIMENTO, NR_DOCUMENTO "
						Case Else 'TODAS
							Ds_SQL = "SELECT 3 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_IPI FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS" &
						  " WHERE (" & Cd_filtro_filial & ") AND (VL_IPI > 0) " &
						 "UNION " &
						 "SELECT 1 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, " &
						 "DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_IPI FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_COMPRAS " &
						  "       WHERE (" & Cd_filtro_filial & ") AND (VL_IPI > 0) " &
						 "UNION " &
						 "SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_IPI FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS " &
						  "       WHERE (" & Cd_filtro_filial & ") AND (VL_IPI > 0) " &
						 " ORDER BY DT_MOVIMENTO, NR_DOCUMENTO "
					End Select
				Else
					Ds_SQL = "SELECT 3 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_IPI FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS" &
						  " WHERE (" & Cd_filtro_filial & ") AND (VL_IPI > 0) " &
						 "UNION " &
						 "SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_TOTAL, VL_IPI " &
						" FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS" &
					  " WHERE (" & Cd_filtro_filial & ") AND (VL_IPI > 0) AND (CD_OPERACAO = 2)" &
					  " ORDER BY DT_MOVIMENTO, NR_DOCUMENTO "
				End If

				rst.Open(Ds_SQL, , 2, 1)

				Ds_SQL = String.Empty

				If rst.RecordCount > 0 Then

					Application.DoEvents()

					ProgressBar.Value = 0
					ProgressBar.Maximum = rst.RecordCount

					While Not rst.EOF
						st_Status.Text = "Aguarde... Gerando Registro 51"
						Application.DoEvents()

						Nr_CnpjCpf = Replace(rst.Fields("NR_CPFCNPJ").Value, ".", "")
						Nr_CnpjCpf = Replace(Nr_CnpjCpf, "-", "")
						Nr_CnpjCpf = Replace(Nr_CnpjCpf, "/", "")
						Nr_InscEstadual = Replace(rst.Fields("NR_IE").Value, ".", "")
						Nr_InscEstadual = Replace(Nr_InscEstadual, "-", "")
						Nr_InscEstadual = Replace(Nr_InscEstadual, "/", "")

						' Unlike register 50, no model is written, and an empty IE stays as 14
						' spaces rather than ISENTO.
						spw.Write("51")
						spw.Write(Nr_CnpjCpf.PadLeft(14, CChar("0")))
						spw.Write(Nr_InscEstadual & Space(14 - Len(Nr_InscEstadual)))
						spw.Write(Format(CDate(rst.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
						spw.Write(Strings.Left(rst.Fields("DS_UF").Value, 2))
						st_Nota_Serie = Mid(rst.Fields("DS_SERIE").Value, 1, 3)


						spw.Write(st_Nota_Serie.PadRight(3, " "))
						spw.Write(Format(CDbl(Strings.Right(rst.Fields("NR_DOCUMENTO").Value, 6)), "000000"))
						If Not IsDBNull(rst.Fields("DS_CFOP").Value) Then
							CodigoCfop = Replace(rst.Fields("DS_CFOP").Value, ".", "")
							CodigoCfop = Replace(CodigoCfop, " ", "")
							spw.Write(CodigoCfop)
						Else
							spw.Write("0000")
						End If
						spw.Write(Format(CDbl(Replace(rst.Fields("VL_TOTAL").Value, ",", "")), "0000000000000"))
						spw.Write(Format(CDbl(Replace(rst.Fields("VL_IPI").Value, ",", "")), "0000000000000"))

						' Two 13-digit zero fields, then 20 spaces and N, are written for every
						' row whatever the data.
						spw.Write("0000000000000")
						spw.Write("0000000000000")

						spw.Write("                    N")

						spw.WriteLine()
						Ln_Registro_51 += 1

						ProgressBar.Value += 1

						rst.MoveNext()
					End While
				End If

				rst = Nothing

			End If

			' Register 53 takes rows with VL_ICMS_SUBST above zero, with the same T/P rule as
			' register 50 for origin 1.
			If Rst_Registro_10_11.Fields("X_REGISTRO_53").Value = True Then
				Dim st_Nota_Serie As String = String.Empty
				Dim rst As ADODB.Recordset
				rst = Rst_Registro_53


				Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

				If rst.State = 1 Then rst.Close()

				If Not X_PDV Then

					Select Case cmb_Tipo_Movimento.SelectedIndex
						Case 1 'COMPRAS
							Ds_SQL = "SELECT 1 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, " &
						 "DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, 1 AS CD_OPERACAO FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_COMPRAS " &
						 "WHERE (" & Cd_filtro_filial & ") AND (VL_ICMS_SUBST > 0) " &
						 "UNION " &
						 "SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, CD_OPERACAO FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS " &
						 "WHERE (" & Cd_filtro_filial & ") AND (VL_ICMS_SUBST > 0) AND (CD_OPERACAO = 1) ORDER BY DT_MOVIMENTO, NR_DOCUMENTO "
						Case 2 'VENDAS
							Ds_SQL = "SELECT 3 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, 2 AS CD_OPERACAO FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS" &
						" WHERE (" & Cd_filtro_filial & ") AND (VL_ICMS_SUBST > 0) " &
						" UNION " &
							" SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, CD_OPERACAO FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS" &
										   " WHERE (" & Cd_filtro_filial & ") AND (VL_ICMS_SUBST > 0) AND (CD_OPERACAO = 2)" &
										   " ORDER BY DT_MOVIMENTO, NR_DOCUMENTO "
						Case Else 'TODAS
							Ds_SQL = "SELECT 3 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, 2 AS CD_OPERACAO FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS" &
						" WHERE (" & Cd_filtro_filial & ") AND (VL_ICMS_SUBST > 0) " &
						 "UNION " &
						 "SELECT 1 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, " &
						 "DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, 1 AS CD_OPERACAO FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_COMPRAS " &
						 "WHERE (" & Cd_filtro_filial & ") AND (VL_ICMS_SUBST > 0) " &
						 "UNION " &
						 "SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, CD_OPERACAO FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS " &
						 "WHERE (" & Cd_filtro_filial & ") AND (VL_ICMS_SUBST > 0) ORDER BY DT_MOVIMENTO, NR_DOCUMENTO "
					End Select
				Else
					Ds_SQL = "SELECT 3 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, 2 AS CD_OPERACAO FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS" &
					   " WHERE (" & Cd_filtro_filial & ") AND (VL_ICMS_SUBST > 0) " &
					   " UNION " &
						   " SELECT 5 AS CD_ORIGEM, NR_CPFCNPJ, NR_IE, DT_MOVIMENTO, DS_UF, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, CD_OPERACAO FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS" &
										" WHERE (" & Cd_filtro_filial & ") AND (VL_ICMS_SUBST > 0) AND (CD_OPERACAO = 2)" &
										" ORDER BY DT_MOVIMENTO, NR_DOCUMENTO "
				End If

				rst.Open(Ds_SQL, , 2, 1)

				Ds_SQL = String.Empty

				If rst.RecordCount > 0 Then

					Application.DoEvents()

					ProgressBar.Value = 0
					ProgressBar.Maximum = rst.RecordCount

					Ln_Registro_53 = 0
					While Not rst.EOF
						st_Status.Text = "Aguarde... Gerando Registro 53"
						Application.DoEvents()

						Nr_CnpjCpf = Replace(rst.Fields("NR_CPFCNPJ").Value, ".", "")
						Nr_CnpjCpf = Replace(Nr_CnpjCpf, "-", "")
						Nr_CnpjCpf = Replace(Nr_CnpjCpf, "/", "")
						Nr_InscEstadual = Replace(rst.Fields("NR_IE").Value, ".", "")
						Nr_InscEstadual = Replace(Nr_InscEstadual, "-", "")
						Nr_InscEstadual = Replace(Nr_InscEstadual, "/", "")

						spw.Write("53")
						spw.Write(Nr_CnpjCpf.PadLeft(14, CChar("0")))
						spw.Write(Nr_InscEstadual & Space(14 - Len(Nr_InscEstadual)))
						spw.Write(Format(CDate(rst.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
						spw.Write(Strings.Left(rst.Fields("DS_UF").Value, 2))
						spw.Write(Format(CDbl(Strings.Left(rst.Fields("CD_MODELO").Value, 2)), "00"))

						st_Nota_Serie = Mid(rst.Fields("DS_SERIE").Value, 1, 3)


						spw.Write(st_Nota_Serie.PadRight(3, " "))
						spw.Write(Format(CDbl(Strings.Right(rst.Fields("NR_DOCUMENTO").Value, 6)), "000000"))
						If Not IsDBNull(rst.Fields("DS_CFOP").Value) Then
							CodigoCfop = Replace(rst.Fields("DS_CFOP").Value, ".", "")
							CodigoCfop = Replace(CodigoCfop, " ", "")
							spw.Write(CodigoCfop)
						Else
							spw.Write("0000")
						End If
						If rst.Fields("CD_ORIGEM").Value = 1 Then : spw.Write("T") : Else : spw.Write("P") : End If
						spw.Write(Format(CDbl(Replace(rst.Fields("VL_BASE_ICMS_SUBST").Value, ",", "")), "0000000000000"))
						spw.Write(Format(CDbl(Replace(rst.Fields("VL_ICMS_SUBST").Value, ",", "")), "0000000000000"))
						' The tail of each 53 line is fixed text: 13 zeros, N and 30 spaces.
						spw.Write("0000000000000")
						spw.Write("N")
						spw.Write(Space(1))
						spw.Write(Space(29))

						spw.WriteLine()
						Ln_Registro_53 += 1

						ProgressBar.Value += 1

						rst.MoveNext()
					End While
				End If
				rst = Nothing
			End If

			' Register 54 is item-level, and UNION ALL keeps repeated item rows. The order by
			' CNPJ, series, document and item keeps each note's items together.
			If Rst_Registro_10_11.Fields("X_REGISTRO_54").Value = True Then
				Dim st_Nota_Serie As String = String.Empty
				Dim rst As ADODB.Recordset
				rst = Rst_Registro_54

				Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

				If rst.State = 1 Then rst.Close()

				If Not X_PDV Then

					Select Case cmb_Tipo_Movimento.SelectedIndex
						Case 1 'COMPRAS

							Ds_SQL = "SELECT 1 AS CD_ORIGEM, CD_ITEM, CD_MATERIAL, DS_SITTRIBUTARIA, DS_MATERIAL, NR_QUANTIDADE, NR_CPFCNPJ, DT_MOVIMENTO, CD_MODELO, " &
						 "DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, VL_DESCONTO, 0 AS VL_PRODUTOS, 0 AS X_CONTRA_NOTA_PRODUTOR, 1 AS CD_OPERACAO " &
						"FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_54_COMPRAS " &
						  " WHERE (" & Cd_filtro_filial & ") " &
						 "UNION ALL " &
						 "SELECT 5 AS CD_ORIGEM, CD_ITEM, CD_MATERIAL, DS_SITTRIBUTARIA, DS_MATERIAL, NR_QUANTIDADE, NR_CPFCNPJ, DT_MOVIMENTO, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, VL_DESCONTO, " &
						 "     VL_PRODUTOS, " &
						 "     X_CONTRA_NOTA_PRODUTOR, CD_OPERACAO " &
						 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_54_NOTAS_EMITIDAS " &
						  "WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 1)) " &
						 " ORDER BY NR_CPFCNPJ, DS_SERIE, NR_DOCUMENTO, CD_ITEM"
						Case 2 'VENDAS
							Ds_SQL = "SELECT 3 AS CD_ORIGEM, CD_ITEM, CD_MATERIAL, DS_SITTRIBUTARIA, DS_MATERIAL, NR_QUANTIDADE, NR_CPFCNPJ, DT_MOVIMENTO, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, VL_DESCONTO, 0 AS VL_PRODUTOS, 0 AS X_CONTRA_NOTA_PRODUTOR, 2 AS CD_OPERACAO " &
						"FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_54_VENDAS " &
					   "WHERE (" & Cd_filtro_filial & ") " &
						" UNION ALL " &
										" SELECT 5 AS CD_ORIGEM, CD_ITEM, CD_MATERIAL, DS_SITTRIBUTARIA, DS_MATERIAL, NR_QUANTIDADE, NR_CPFCNPJ, DT_MOVIMENTO, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, VL_DESCONTO, " &
												 "     VL_PRODUTOS, " &
												 "     X_CONTRA_NOTA_PRODUTOR, CD_OPERACAO " &
												 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_54_NOTAS_EMITIDAS " &
												 "WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 2)) " &
												 " ORDER BY NR_CPFCNPJ, DS_SERIE, NR_DOCUMENTO, CD_ITEM"
						Case Else 'TODAS
							Ds_SQL = "SELECT 3 AS CD_ORIGEM, CD_ITEM, CD_MATERIAL, DS_SITTRIBUTARIA, DS_MATERIAL, NR_QUANTIDADE, NR_CPFCNPJ, DT_MOVIMENTO, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, VL_DESCONTO, 0 AS VL_PRODUTOS, 0 AS X_CONTRA_NOTA_PRODUTOR, 2 AS CD_OPERACAO " &
						 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_54_VENDAS " &
						 "        WHERE (" & Cd_filtro_filial & ") " &
						 "UNION  ALL " &
						 "SELECT 1 AS CD_ORIGEM, CD_ITEM, CD_MATERIAL, DS_SITTRIBUTARIA, DS_MATERIAL, NR_QUANTIDADE, NR_CPFCNPJ, DT_MOVIMENTO, CD_MODELO, " &
						 "DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, VL_DESCONTO, 0 AS VL_PRODUTOS, 0 AS X_CONTRA_NOTA_PRODUTOR, 1 AS CD_OPERACAO " &
						 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_54_COMPRAS " &
						 "        WHERE (" & Cd_filtro_filial & ") " &
						 "UNION  ALL " &
						 "SELECT 5 AS CD_ORIGEM, CD_ITEM, CD_MATERIAL, DS_SITTRIBUTARIA, DS_MATERIAL, NR_QUANTIDADE, NR_CPFCNPJ, DT_MOVIMENTO, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, VL_DESCONTO, " &
						 "     VL_PRODUTOS, " &
						 "     X_CONTRA_NOTA_PRODUTOR, CD_OPERACAO " &
						 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_54_NOTAS_EMITIDAS" &
						 " WHERE (" & Cd_filtro_filial & ") ORDER BY NR_CPFCNPJ, DS_SERIE, NR_DOCUMENTO, CD_ITEM"
					End Select
				Else
					Ds_SQL = "SELECT 3 AS CD_ORIGEM, CD_ITEM, CD_MATERIAL, DS_SITTRIBUTARIA, DS_MATERIAL, NR_QUANTIDADE, NR_CPFCNPJ, DT_MOVIMENTO, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, VL_DESCONTO, 0 AS VL_PRODUTOS, 0 AS X_CONTRA_NOTA_PRODUTOR, 2 AS CD_OPERACAO " &
							"FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_54_VENDAS " &
							"WHERE (" & Cd_filtro_filial & ") " &
						 "UNION ALL " &
						 "SELECT 5 AS CD_ORIGEM, CD_ITEM, CD_MATERIAL, DS_SITTRIBUTARIA, DS_MATERIAL, NR_QUANTIDADE, NR_CPFCNPJ, DT_MOVIMENTO, CD_MODELO, CONVERT(VARCHAR, DS_SERIE) AS DS_SERIE, NR_DOCUMENTO, DS_CFOP, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, VL_DESCONTO, " &
						 "     VL_PRODUTOS, " &
						 "     X_CONTRA_NOTA_PRODUTOR, CD_OPERACAO " &
						 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_54_NOTAS_EMITIDAS " &
						  "WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 2)) " &
						 "ORDER BY NR_CPFCNPJ, DS_SERIE, NR_DOCUMENTO, CD_ITEM"
				End If

				rst.Open(Ds_SQL, , 2, 1)

				Ds_SQL = String.Empty

				If rst.RecordCount > 0 Then

					Application.DoEvents()

					ProgressBar.Value = 0
					ProgressBar.Maximum = rst.RecordCount

					Ln_Registro_54 = 0
					While Not rst.EOF
						st_Status.Text = "Aguarde... Gerando Registro 54"
						Application.DoEvents()

						Nr_CnpjCpf = Replace(rst.Fields("NR_CPFCNPJ").Value, ".", "")
						Nr_CnpjCpf = Replace(Nr_CnpjCpf, "-", "")
						Nr_CnpjCpf = Replace(Nr_CnpjCpf, "/", "")

						spw.Write("54")
						spw.Write(Nr_CnpjCpf.PadLeft(14, CChar("0")))
						spw.Write(Format(CDbl(Strings.Left(rst.Fields("CD_MODELO").Value, 2)), "00"))

						st_Nota_Serie = Mid(rst.Fields("DS_SERIE").Value, 1, 3)

						spw.Write(st_Nota_Serie.PadRight(3, " "))
						spw.Write(Format(CDbl(Strings.Right(rst.Fields("NR_DOCUMENTO").Value, 6)), "000000"))
						If Not IsDBNull(rst.Fields("DS_CFOP").Value) Then
							CodigoCfop = Replace(rst.Fields("DS_CFOP").Value, ".", "")
							CodigoCfop = Replace(CodigoCfop, " ", "")
							spw.Write(CodigoCfop)
						Else
							spw.Write("0000")
						End If
						' The tax situation and item number are zero-filled to three digits, and
						' the material code to fourteen.
						spw.Write(Format(CDbl(rst.Fields("DS_SITTRIBUTARIA").Value), "000"))
						spw.Write(Format(CDbl(rst.Fields("CD_ITEM").Value), "000"))
						spw.Write(Format(CDbl(rst.Fields("CD_MATERIAL").Value), "00000000000000"))
						' Quantity is fixed at three decimals before the comma is removed. For
						' example, 2,5 becomes 2,500, then 2500, then 00000002500 in 11 digits.
						spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("NR_QUANTIDADE").Value), "#,###0.000"), ",", "")), "00000000000"))
						If rst.Fields("X_CONTRA_NOTA_PRODUTOR").Value = False Then
							' The Standard named format gives two decimals, so with a comma
							' decimal separator 10,5 becomes 10,50 and is written as 000000001050
							' in 12 digits.
							spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_TOTAL").Value), "Standard"), ",", "")), "000000000000"))
						Else
							spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_PRODUTOS").Value), "Standard"), ",", "")), "000000000000"))
						End If
						spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_DESCONTO").Value), "Standard"), ",", "")), "000000000000"))
						spw.Write(Format(CDbl(Replace(rst.Fields("VL_BASE_ICMS").Value, ",", "")), "000000000000"))
						spw.Write(Format(CDbl(Replace(rst.Fields("VL_BASE_ICMS_SUBST").Value, ",", "")), "000000000000"))
						' Rst_Registro_54 is the same object as rst here. The IPI value is
						' formatted with N2, its commas removed and the result left-padded with
						' zeros to 12.
						spw.Write(CDbl(Rst_Registro_54.Fields("VL_IPI").Value).ToString("N2").Replace(",", "").PadLeft(12, "0"))
						spw.Write(Format(CDbl(Replace(rst.Fields("AL_ICMS").Value, ",", "")), "0000"))
						spw.WriteLine()
						Ln_Registro_54 += 1

						ProgressBar.Value += 1

						rst.MoveNext()
					End While
				End If
				rst = Nothing
			End If



			' The 60 and 61 group runs only for index 0 or 2, so a purchases-only export has no 60
			' or 61 lines.
			If cmb_Tipo_Movimento.SelectedIndex = 0 Or cmb_Tipo_Movimento.SelectedIndex = 2 Then
				If Rst_Registro_10_11.Fields("X_REGISTRO_60").Value = True Then

					Dim rst As ADODB.Recordset
					rst = Rst_Registro_60

					Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

					' In X_PDV mode the summaries are limited to the current printer code.
					If X_PDV Then : Cd_filtro_filial &= " AND (CD_IMPRESSORA = " & Codigo_Impressora & ")" : End If

					If rst.State = 1 Then rst.Close()

					' Grouping on every selected column returns one row per distinct summary, even
					' when the view repeats it.
					Ds_SQL = "SELECT CD_EMPRESA, CD_FILIAL, DT_MOVIMENTO, NR_SERIE, NR_DOCUMENTO_INICIAL, NR_DOCUMENTO_FINAL, NR_CONTADOR_REDUCAO_Z, NR_CONTADOR_REINICIO, VL_TOTAL_BRUTO, VL_TOTAL_GERAL, NR_EQUIPAMENTO, VL_VENDA_LIQUIDA, CD_IMPRESSORA " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_60M WHERE " & Cd_filtro_filial & " " &
							 "GROUP BY CD_EMPRESA, CD_FILIAL, DT_MOVIMENTO, NR_SERIE, NR_DOCUMENTO_INICIAL, NR_DOCUMENTO_FINAL, NR_CONTADOR_REDUCAO_Z, NR_CONTADOR_REINICIO, VL_TOTAL_BRUTO, VL_TOTAL_GERAL, NR_EQUIPAMENTO, VL_VENDA_LIQUIDA, CD_IMPRESSORA"

					rst.Open(Ds_SQL, , 2, 1)

					Ds_SQL = String.Empty

					If rst.RecordCount > 0 Then

						Dim FiltroCupom As String = ""

						Application.DoEvents()

						ProgressBar.Value = 0
						ProgressBar.Maximum = rst.RecordCount

						While Not rst.EOF
							st_Status.Text = "Aguarde... Gerando Registro 60M"
							Application.DoEvents()
							' A 60M line is 2 + 1 + 8 + 20 + 3 + 2 + 6 + 6 + 6 + 3 + 16 + 16 + 37
							' = 126 characters when the serial fits in 20.
							spw.Write("60")
							spw.Write("M")
							spw.Write(Format(CDate(rst.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
							spw.Write(String.Format("{0,-20}", rst.Fields("NR_SERIE").Value))
							' A non-numeric equipment number is written as 001.
							If IsNumeric(rst.Fields("NR_EQUIPAMENTO").Value) Then
								spw.Write(Format(CDbl(rst.Fields("NR_EQUIPAMENTO").Value), "000"))
							Else
								spw.Write("001")
							End If
							spw.Write("2D")
							spw.Write(Format(CDbl(rst.Fields("NR_DOCUMENTO_INICIAL").Value), "000000"))
							spw.Write(Format(CDbl(rst.Fields("NR_DOCUMENTO_FINAL").Value), "000000"))
							spw.Write(Format(CDbl(rst.Fields("NR_CONTADOR_REDUCAO_Z").Value), "000000"))
							spw.Write(Format(CDbl(rst.Fields("NR_CONTADOR_REINICIO").Value), "000"))
							spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_TOTAL_BRUTO").Value), "#,##0.00"), ",", "")), "0000000000000000"))
							spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_TOTAL_GERAL").Value), "#,##0.00"), ",", "")), "0000000000000000"))

							spw.Write(Space(37))
							spw.WriteLine()

							' For each 60M row, the 60A, 60D and 60I queries are filtered by that
							' row's printer and date, so their lines follow their summary line.
							' Company and branch come from the text boxes.
							Dim rs60A As ADODB.Recordset = Rst_Registro_60A
							FiltroCupom = "(CD_FILIAL = " & txt_Filial.Text & ") AND (CD_EMPRESA = " & txt_Empresa.Text & ") AND (CD_IMPRESSORA = " & Rst_Registro_60.Fields("CD_IMPRESSORA").Value & ") AND (DT_MOVIMENTO = CONVERT(DATETIME, '" & Format(CDate(Rst_Registro_60.Fields("DT_MOVIMENTO").Value), "yyyy-MM-dd") & "', 102))"

							' This adds to Cd_filtro_filial, not FiltroCupom, so it does not
							' change the 60A query. In X_PDV mode the printer clause is appended
							' once more per 60M row and carries into the 60R filter below.
							If X_PDV Then : Cd_filtro_filial &= " AND (CD_IMPRESSORA = " & Codigo_Impressora & ")" : End If

							' The same recordset object is closed and reopened for every 60M row.
							If rs60A.State = 1 Then rs60A.Close()

							Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_60A WHERE " & FiltroCupom

							rs60A.Open(Ds_SQL, , 2, 1)

							Ds_SQL = String.Empty

							If rs60A.RecordCount > 0 Then
								Application.DoEvents()
								' The F, I, N, CANC and DESC lines are taken only from the first
								' 60A row of each summary. Rate lines with a positive accumulated
								' value come from every row.
								Dim _flagEscritoLinha As Boolean = False
								While Not rs60A.EOF
									st_Status.Text = "Aguarde... Gerando Registro 60A"
									Application.DoEvents()

									' The rate is written with two decimals and no comma, so 18
									' becomes 18,00 and then 1800. The line is 2 + 1 + 8 + 20 + 4
									' + 12 + 79 = 126 characters.
									If CDbl(rs60A.Fields("VL_ACUMULADO").Value) > 0 Then
										spw.Write("60")
										spw.Write("A")
										spw.Write(Format(CDate(rs60A.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
										spw.Write(String.Format("{0,-20}", rs60A.Fields("NR_SERIE").Value))
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60A.Fields("NR_ALIQUOTA").Value), "#,##0.00"), ",", "")), "0000"))
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60A.Fields("VL_ACUMULADO").Value), "#,##0.00"), ",", "")), "000000000000"))
										spw.Write(Space(79))
										spw.WriteLine()
										Ln_Registro_60M += 1
									End If
									If Not _flagEscritoLinha Then
										If CDbl(rs60A.Fields("VL_ICMS_SUBSTITUICAO_TRIBUTARIA").Value) > 0 Then
											spw.Write("60")
											spw.Write("A")
											spw.Write(Format(CDate(rs60A.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
											spw.Write(String.Format("{0,-20}", rs60A.Fields("NR_SERIE").Value))
											' The letter is left-aligned in the four-character
											' rate field, so F is written as F followed by three
											' spaces.
											spw.Write(String.Format("{0,-4}", "F"))
											spw.Write(Format(CDbl(Replace(Format(CDbl(rs60A.Fields("VL_ICMS_SUBSTITUICAO_TRIBUTARIA").Value), "#,##0.00"), ",", "")), "000000000000"))
											spw.Write(Space(79))
											spw.WriteLine()
											Ln_Registro_60M += 1
										End If
										If CDbl(rs60A.Fields("VL_ICMS_ISENTO").Value) > 0 Then
											spw.Write("60")
											spw.Write("A")
											spw.Write(Format(CDate(rs60A.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
											spw.Write(String.Format("{0,-20}", rs60A.Fields("NR_SERIE").Value))
											spw.Write(String.Format("{0,-4}", "I"))
											spw.Write(Format(CDbl(Replace(Format(CDbl(rs60A.Fields("VL_ICMS_ISENTO").Value), "#,##0.00"), ",", "")), "000000000000"))
											spw.Write(Space(79))
											spw.WriteLine()
											Ln_Registro_60M += 1
										End If
										If CDbl(rs60A.Fields("VL_ICMS_NAO_INCIDENCIA").Value) > 0 Then
											spw.Write("60")
											spw.Write("A")
											spw.Write(Format(CDate(rs60A.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
											spw.Write(String.Format("{0,-20}", rs60A.Fields("NR_SERIE").Value))
											spw.Write(String.Format("{0,-4}", "N"))
											spw.Write(Format(CDbl(Replace(Format(CDbl(rs60A.Fields("VL_ICMS_NAO_INCIDENCIA").Value), "#,##0.00"), ",", "")), "000000000000"))
											spw.Write(Space(79))
											spw.WriteLine()
											Ln_Registro_60M += 1
										End If
										If CDbl(rs60A.Fields("VL_ICMS_CANCELADO").Value) > 0 Then
											spw.Write("60")
											spw.Write("A")
											spw.Write(Format(CDate(rs60A.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
											spw.Write(String.Format("{0,-20}", rs60A.Fields("NR_SERIE").Value))
											spw.Write("CANC")
											' The ICMS and ISSQN cancelled amounts are added
											' before formatting. For example, 10,00 plus 2,50 is
											' written as 000000001250.
											spw.Write(Format(CDbl(Replace(Format(CDbl(rs60A.Fields("VL_ICMS_CANCELADO").Value) + CDbl(rs60A.Fields("VL_ISSQN_CANCELADO").Value), "#,##0.00"), ",", "")), "000000000000"))
											spw.Write(Space(79))
											spw.WriteLine()
											Ln_Registro_60M += 1
										End If
										If CDbl(rs60A.Fields("VL_ICMS_DESCONTO").Value) > 0 Then
											spw.Write("60")
											spw.Write("A")
											spw.Write(Format(CDate(rs60A.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
											spw.Write(String.Format("{0,-20}", rs60A.Fields("NR_SERIE").Value))
											spw.Write("DESC")
											spw.Write(Format(CDbl(Replace(Format(CDbl(rs60A.Fields("VL_ICMS_DESCONTO").Value) + CDbl(rs60A.Fields("VL_ISSQN_DESCONTO").Value), "#,##0.00"), ",", "")), "000000000000"))
											spw.Write(Space(79))
											spw.WriteLine()
											Ln_Registro_60M += 1
										End If
										_flagEscritoLinha = True
									End If
									rs60A.MoveNext()
								End While
							End If
							' The same recordset is reopened on the ISSQN view with the same
							' summary filter, and each positive total gets an ISS line.
							If rs60A.State = 1 Then rs60A.Close()
							Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_60A_ISSQN WHERE " & FiltroCupom
							rs60A.Open(Ds_SQL, , 2, 1)
							Ds_SQL = String.Empty
							If rs60A.RecordCount > 0 Then
								Application.DoEvents()
								While Not rs60A.EOF
									st_Status.Text = "Aguarde... Gerando Registro 60A - ISSQN"
									Application.DoEvents()
									If CDbl(rs60A.Fields("VL_ACUMULADO").Value) > 0 Then
										spw.Write("60")
										spw.Write("A")
										spw.Write(Format(CDate(rs60A.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
										spw.Write(String.Format("{0,-20}", rs60A.Fields("NR_SERIE").Value))
										spw.Write(String.Format("{0,-4}", "ISS"))
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60A.Fields("VL_ACUMULADO").Value), "#,##0.00"), ",", "")), "000000000000"))
										spw.Write(Space(79))
										spw.WriteLine()
										Ln_Registro_60M += 1
									End If

									rs60A.MoveNext()
								End While
							End If

							' Only the alias is dropped. Rst_Registro_60A stays open until the
							' next summary row closes it or the Finally block does.
							rs60A = Nothing

							Dim rs60D As ADODB.Recordset
							If Rst_Registro_10_11.Fields("X_REGISTRO_60D").Value = True Then
								' The 60D and 60I views are filtered on DT_LANCAMENTO, matched to
								' the summary row's DT_MOVIMENTO.
								FiltroCupom = "(CD_FILIAL = " & txt_Filial.Text & ") AND (CD_EMPRESA = " & txt_Empresa.Text & ") AND (CD_IMPRESSORA = " & Rst_Registro_60.Fields("CD_IMPRESSORA").Value & ") AND (DT_LANCAMENTO = CONVERT(DATETIME, '" & Format(CDate(Rst_Registro_60.Fields("DT_MOVIMENTO").Value), "yyyy-MM-dd") & "', 102))"
								rs60D = Rst_Registro_60D
								If rs60D.State = 1 Then rs60D.Close()
								Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_60D WHERE " & FiltroCupom
								rs60D.Open(Ds_SQL, , 2, 1)
								Ds_SQL = String.Empty
								If rs60D.RecordCount > 0 Then
									Application.DoEvents()
									st_Status.Text = "Aguarde... Gerando Registro 60D"
									Application.DoEvents()
									rs60D.MoveFirst()
									While Not rs60D.EOF
										spw.Write("60")
										spw.Write("D")
										' A 60D line is 2 + 1 + 8 + 20 + 14 + 13 + 16 + 16 + 4 +
										' 13 + 19 = 126 characters. The material code is
										' left-aligned and space-padded, not zero-filled.
										spw.Write(Format(CDate(rs60D.Fields("DT_LANCAMENTO").Value), "yyyyMMdd"))
										spw.Write(String.Format("{0,-20}", rs60D.Fields("NR_SERIE").Value))
										spw.Write(String.Format("{0,-14}", rs60D.Fields("CD_MATERIAL").Value))
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60D.Fields("NR_QUANTIDADE").Value), "#,##0.000"), ",", "")), "0000000000000"))
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60D.Fields("VL_TOTAL_CUPOM").Value), "#,##0.00"), ",", "")), "0000000000000000"))
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60D.Fields("VL_BASE_ICMS").Value), "#,##0.00"), ",", "")), "0000000000000000"))
										' A positive rate is written as four digits. Otherwise the
										' ECF tax situation text is written, left-aligned in four
										' characters.
										If CDbl(rs60D.Fields("AL_ICMS").Value) > 0 Then
											spw.Write(Format(CDbl(Replace(Format(CDbl(rs60D.Fields("AL_ICMS").Value), "#,##0.00"), ",", "")), "0000"))
										Else
											spw.Write(String.Format("{0,-4}", rs60D.Fields("NR_SITTRIBUTARIA_ECF").Value))
										End If
										' The ICMS value uses three decimals here, while the other
										' amounts on this line use two.
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60D.Fields("VL_ICMS").Value), "#,##0.000"), ",", "")), "0000000000000"))
										spw.Write(Space(19))
										spw.WriteLine()
										Ln_Registro_60M += 1
										rs60D.MoveNext()
									End While
								End If
								rs60D = Nothing
							End If
							Dim rs60I As ADODB.Recordset
							If Rst_Registro_10_11.Fields("X_REGISTRO_60I").Value = True Then
								FiltroCupom = "(CD_FILIAL = " & txt_Filial.Text & ") AND (CD_EMPRESA = " & txt_Empresa.Text & ") AND (CD_IMPRESSORA = " & Rst_Registro_60.Fields("CD_IMPRESSORA").Value & ") AND (DT_LANCAMENTO = CONVERT(DATETIME, '" & Format(CDate(Rst_Registro_60.Fields("DT_MOVIMENTO").Value), "yyyy-MM-dd") & "', 102))"
								rs60I = Rst_Registro_60I
								If rs60I.State = 1 Then rs60I.Close()
								Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_60I WHERE " & FiltroCupom
								rs60I.Open(Ds_SQL, , 2, 1)
								Ds_SQL = String.Empty
								If rs60I.RecordCount > 0 Then
									Application.DoEvents()
									st_Status.Text = "Aguarde... Gerando Registro 60I"
									Application.DoEvents()
									rs60I.MoveFirst()
									While Not rs60I.EOF
										spw.Write("60")
										spw.Write("I")
										' A 60I line is 2 + 1 + 8 + 20 + 2 + 6 + 3 + 14 + 13 + 13
										' + 12 + 4 + 12 + 16 = 126 characters. The receipt number
										' and item are space-padded, not zero-filled.
										spw.Write(Format(CDate(rs60I.Fields("DT_LANCAMENTO").Value), "yyyyMMdd"))
										spw.Write(String.Format("{0,-20}", rs60I.Fields("NR_SERIE").Value))
										spw.Write("2D")
										spw.Write(String.Format("{0,-6}", rs60I.Fields("NR_CUPOM_FISCAL").Value))
										spw.Write(String.Format("{0,-3}", rs60I.Fields("CD_ITEM").Value))
										spw.Write(String.Format("{0,-14}", rs60I.Fields("CD_MATERIAL").Value))
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60I.Fields("NR_QUANTIDADE").Value), "#,##0.000"), ",", "")), "0000000000000"))
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60I.Fields("VL_UNITARIO").Value), "#,##0.000"), ",", "")), "0000000000000"))
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60I.Fields("VL_BASE_ICMS").Value), "#,##0.00"), ",", "")), "000000000000"))
										If CDbl(rs60I.Fields("AL_ICMS").Value) > 0 Then
											spw.Write(Format(CDbl(Replace(Format(CDbl(rs60I.Fields("AL_ICMS").Value), "#,##0.00"), ",", "")), "0000"))
										Else
											spw.Write(String.Format("{0,-4}", rs60I.Fields("NR_SITTRIBUTARIA_ECF").Value))
										End If
										spw.Write(Format(CDbl(Replace(Format(CDbl(rs60I.Fields("VL_ICMS").Value), "#,##0.000"), ",", "")), "000000000000"))
										spw.Write(Space(16))
										spw.WriteLine()
										Ln_Registro_60M += 1
										rs60I.MoveNext()
									End While
								End If
								rs60I = Nothing
							End If
							' The progress bar advances once per 60M summary, after its 60A, 60D
							' and 60I lines.
							ProgressBar.Value += 1

							rst.MoveNext()
						End While

						' The 60A, 60D and 60I lines were counted inside the loop; this adds the
						' 60M lines themselves. For example, two summaries with three rate lines
						' each give 6 + 2 = 8.
						Ln_Registro_60M += rst.RecordCount

					End If

					rst = Nothing

					If Rst_Registro_10_11.Fields("X_REGISTRO_60").Value = True Then
						' 60R lines are written only when at least one 60 line was counted, so a
						' period without summaries has none.
						If Ln_Registro_60M > 0 Then
							Dim rs60R As ADODB.Recordset
							' The 60R query borrows the Rst_Registro_60A object; Rst_Registro_60R
							' is never opened.
							rs60R = Rst_Registro_60A

							Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

							If X_PDV Then : Cd_filtro_filial &= " AND (CD_IMPRESSORA = " & Codigo_Impressora & ")" : End If

							If rs60R.State = 1 Then rs60R.Close()

							Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_60R WHERE " & Cd_filtro_filial &
									  " ORDER BY DT_MOVIMENTO, CD_MATERIAL, VL_TOTAL"

							rs60R.Open(Ds_SQL, , 2, 1)

							Ds_SQL = String.Empty

							If rs60R.RecordCount > 0 Then

								Application.DoEvents()

								ProgressBar.Value = 0
								ProgressBar.Maximum = rs60R.RecordCount

								While Not rs60R.EOF
									st_Status.Text = "Aguarde... Gerando Registro 60R"
									Application.DoEvents()
									spw.Write("60")
									spw.Write("R")
									' The 60R period is month and year only, and its results are
									' ordered by date, material and total.
									spw.Write(Format(CDate(rs60R.Fields("DT_MOVIMENTO").Value), "MMyyyy"))
									spw.Write(Format(CDbl(rs60R.Fields("CD_MATERIAL").Value), "00000000000000"))
									spw.Write(Format(CDbl(Replace(Format(CDbl(rs60R.Fields("NR_QUANTIDADE").Value), "#,###0.000"), ",", "")), "0000000000000"))
									' VL_TOTAL is written twice, each time as 16 digits with two
									' implied decimals.
									spw.Write(Format(CDbl(Replace(Format(CDbl(rs60R.Fields("VL_TOTAL").Value), "#,##0.00"), ",", "")), "0000000000000000"))
									spw.Write(Format(CDbl(Replace(Format(CDbl(rs60R.Fields("VL_TOTAL").Value), "#,##0.00"), ",", "")), "0000000000000000"))
									If rs60R.Fields("X_SERVICO").Value = False Then
										If (Not IsDBNull(rs60R.Fields("NR_SITTRIBUTARIA_ECF").Value)) Then
											Select Case rs60R.Fields("NR_SITTRIBUTARIA_ECF").Value
												Case "T" : spw.Write(Format(CDbl(Replace(Format(CDbl(rs60R.Fields("AL_ICMS").Value), "#,##0.00"), ",", "")), "0000"))
												Case "F" : spw.Write(String.Format("{0,-4}", "F"))
												Case "I" : spw.Write(String.Format("{0,-4}", "I"))
												Case "N" : spw.Write(String.Format("{0,-4}", "N"))
											End Select
										Else
											Select Case rs60R.Fields("NR_SITTRIBUTARIA_ECF_CADASTRO_MATERIAL").Value

												Case "T" : spw.Write(Format(CDbl(Replace(Format(CDbl(rs60R.Fields("AL_ICMS_DENTRO_UF").Value), "#,##0.00"), ",", "")), "0000"))
												Case "F" : spw.Write(String.Format("{0,-4}", "F"))
												Case "I" : spw.Write(String.Format("{0,-4}", "I"))
												Case "N" : spw.Write(String.Format("{0,-4}", "N"))
												Case Else
													spw.Write(String.Format("{0,-4}", "I"))
											End Select
										End If
									Else
										spw.Write(String.Format("{0,-4}", "ISS"))
									End If
									' With a four-character tax field the 60R line is 2 + 1 + 6 +
									' 14 + 13 + 16 + 16 + 4 + 54 = 126 characters.
									spw.Write(Space(54))
									spw.WriteLine()
									ProgressBar.Value += 1

									rs60R.MoveNext()
								End While

								Ln_Registro_60M += rs60R.RecordCount

							End If

							rs60R = Nothing

						End If

					End If

				End If

				If Rst_Registro_10_11.Fields("X_REGISTRO_61").Value = True Then
					' Register 61 is skipped for index 1, purchases. Its SQL comes from
					' ObterConsultaRegistro61, and it uses its own local recordset, which is
					' closed after the loop.
					If cmb_Tipo_Movimento.SelectedIndex <> 1 Then 'EXCETO COMPRAS
						Dim rst_Registro_61 As ADODB.Recordset = New ADODB.Recordset()
						rst_Registro_61.ActiveConnection = CnBanco
						rst_Registro_61.CursorLocation = 3 ' Use client-side cursors
						rst_Registro_61.Open(ObterConsultaRegistro61(), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
						If rst_Registro_61.RecordCount > 0 Then
							While (Not rst_Registro_61.EOF)
								spw.Write("61")
								' The first two 14-character fields are always spaces. MODELO is
								' written as it comes, and the series is left-padded with zeros to
								' three, then followed by two spaces.
								spw.Write(Space(14))
								spw.Write(Space(14))
								spw.Write(Format(CDate(rst_Registro_61.Fields("DATAEMISSAO").Value), "yyyyMMdd"))
								spw.Write(rst_Registro_61.Fields("MODELO").Value)
								spw.Write(rst_Registro_61.Fields("SERIE").Value.ToString.PadLeft(3, "0"))
								spw.Write(Space(2))
								spw.Write(ValidarPosicaoNumero(rst_Registro_61.Fields("NUMEROINICIAL").Value))
								spw.Write(ValidarPosicaoNumero(rst_Registro_61.Fields("NUMEROFINAL").Value))
								' Both commas and dots are removed after formatting, so thousands
								' separators of either culture disappear. For example, 1234,56
								' becomes 1.234,56, then 123456, then 0000000123456.
								spw.Write(Replace(Format(CDbl(rst_Registro_61.Fields("VALORTOTAL").Value), "#,##0.00"), ",", "").Replace(".", "").PadLeft(13, "0"))
								spw.Write(Replace(Format(CDbl(rst_Registro_61.Fields("BASECALCULOICMS").Value), "#,##0.00"), ",", "").Replace(".", "").PadLeft(13, "0"))
								spw.Write(Replace(Format(CDbl(rst_Registro_61.Fields("VALORICMS").Value), "#,##0.00"), ",", "").Replace(".", "").PadLeft(12, "0"))
								spw.Write(Replace(Format(CDbl(rst_Registro_61.Fields("VALORISENTA").Value), "#,##0.00"), ",", "").Replace(".", "").PadLeft(13, "0"))
								spw.Write(Replace(Format(CDbl(rst_Registro_61.Fields("VALOROUTRAS").Value), "#,##0.00"), ",", "").Replace(".", "").PadLeft(13, "0"))
								spw.Write(Replace(Format(CDbl(rst_Registro_61.Fields("AL_ICMS").Value), "#,##0.00"), ",", "").Replace(".", "").PadLeft(4, "0"))
								spw.Write(Space(1))
								spw.WriteLine()
								Ln_Registro_61 += 1
								rst_Registro_61.MoveNext()
							End While

						End If
						If rst_Registro_61.State = 1 Then rst_Registro_61.Close()
					End If
				End If

				' 61R lines are added to the same counter as 61. The month is zero-padded to two
				' digits and followed by ANO, so with a four-digit year the line is 126
				' characters.
				If Rst_Registro_10_11.Fields("X_REGISTRO_61R").Value = True Then
					If cmb_Tipo_Movimento.SelectedIndex <> 1 Then 'EXCETO COMPRAS
						Dim rst_Registro_61R As ADODB.Recordset = New ADODB.Recordset()
						rst_Registro_61R.ActiveConnection = CnBanco
						rst_Registro_61R.CursorLocation = 3 ' Use client-side cursors
						rst_Registro_61R.Open(ObterConsultaRegistro61R(), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
						If rst_Registro_61R.RecordCount > 0 Then
							While (Not rst_Registro_61R.EOF)
								spw.Write("61")
								spw.Write("R")
								spw.Write(String.Format("{0}{1}", rst_Registro_61R.Fields("MES").Value.ToString.PadLeft(2, "0"), rst_Registro_61R.Fields("ANO").Value))
								spw.Write(rst_Registro_61R.Fields("CODIGOPRODUTO").Value.ToString.PadLeft(14, "0"))
								' Quantity is fixed at three decimals before separators are
								' removed, so 2,5 becomes 2500 padded to 13.
								spw.Write(Replace(Format(CDbl(rst_Registro_61R.Fields("QUANTIDADE").Value), "#,###0.000"), ",", "").Replace(".", "").PadLeft(13, "0"))
								spw.Write(Replace(Format(CDbl(rst_Registro_61R.Fields("VALORUNITARIO").Value), "#,##0.00"), ",", "").Replace(".", "").PadLeft(16, "0"))
								spw.Write(Replace(Format(CDbl(rst_Registro_61R.Fields("BASECALCULO").Value), "#,##0.00"), ",", "").Replace(".", "").PadLeft(16, "0"))
								spw.Write(Replace(Format(CDbl(rst_Registro_61R.Fields("ALIQUOTAPRODUTO").Value), "#,##0.00"), ",", "").Replace(".", "").PadLeft(4, "0"))
								spw.Write(Space(54))
								spw.WriteLine()
								rst_Registro_61R.MoveNext()
								Ln_Registro_61 += 1
							End While
						End If
						If rst_Registro_61R.State = 1 Then rst_Registro_61R.Close()
					End If
				End If

			End If

			' Registers 70, 71, 74, 85 and 86 are skipped entirely in X_PDV mode.
			If Not X_PDV Then
				If Rst_Registro_10_11.Fields("X_REGISTRO_70").Value = True Then
					' Purchase 70 lines run for every index except 2, sales. The filter is rebuilt
					' from scratch, dropping the clauses added by earlier blocks.
					If cmb_Tipo_Movimento.SelectedIndex <> 2 Then 'EXCETO VENDAS
						Dim rst As ADODB.Recordset
						rst = Rst_Registro_70
						Cd_filtro_filial =
						 "(CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text & ")"
						Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

						If rst.State = 1 Then rst.Close()

						Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_70_COMPRAS WHERE " & Cd_filtro_filial

						rst.Open(Ds_SQL, , 2, 1)

						Ds_SQL = String.Empty

						If rst.RecordCount > 0 Then
							ProgressBar.Value = 0
							ProgressBar.Maximum = rst.RecordCount

							While Not rst.EOF

								st_Status.Text = "Aguarde... Gerando Registro 70"
								Application.DoEvents()

								Nr_CnpjCpf = Replace(rst.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
								Nr_CnpjCpf = Replace(Nr_CnpjCpf, "-", "")
								Nr_CnpjCpf = Replace(Nr_CnpjCpf, "/", "")
								Nr_CnpjCpf = Format(Nr_CnpjCpf.PadLeft(14, "0"))

								Nr_InscEstadual = Replace(rst.Fields("NR_IE_FORNECEDOR").Value, ".", "")
								Nr_InscEstadual = Replace(Nr_InscEstadual, "-", "")
								Nr_InscEstadual = Replace(Nr_InscEstadual, "/", "")

								spw.Write("70")
								spw.Write(Nr_CnpjCpf)
								' With a two-character UF and a one-character freight code, a 70
								' line is 2 + 14 + 14 + 8 + 2 + 2 + 1 + 2 + 6 + 4 + 13 + 14 + 14 +
								' 14 + 14 + 1 + 1 = 126 characters.
								spw.Write(Nr_InscEstadual & Space(14 - Len(Nr_InscEstadual)))
								spw.Write(Format(CDate(rst.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
								spw.Write(rst.Fields("DS_UF_FORNECEDOR").Value)
								spw.Write(Format(CDbl(rst.Fields("CD_SINTEGRA").Value), "00"))
								' Only the first character of the series is written, followed by
								' two spaces to fill a three-character field.
								spw.Write(Mid(rst.Fields("DS_SERIE").Value, 1, 1))
								spw.Write(Space(2))
								spw.Write(Format(CDbl(Strings.Right(rst.Fields("NR_DOCUMENTO").Value, 6)), "000000"))
								If Not IsDBNull(rst.Fields("DS_CFOP").Value) Then
									CodigoCfop = Replace(rst.Fields("DS_CFOP").Value, ".", "")
									CodigoCfop = Replace(CodigoCfop, " ", "")
									spw.Write(CodigoCfop)
								Else
									spw.Write("0000")
								End If
								spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_TOTAL").Value), "#,##0.00"), ",", "")), "0000000000000"))
								spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_BASE_ICMS").Value), "#,##0.00"), ",", "")), "00000000000000"))
								spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_ICMS").Value), "#,##0.00"), ",", "")), "00000000000000"))
								spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_ISENTAS_ICMS").Value), "#,##0.00"), ",", "")), "00000000000000"))
								spw.Write(Format(CDbl(Replace(Format(CDbl(rst.Fields("VL_OUTRAS_ICMS").Value), "#,##0.00"), ",", "")), "00000000000000"))
								spw.Write(rst.Fields("CD_FRETE").Value)
								' Status 4 is written as S and any other status as N.
								If rst.Fields("CD_STATUS").Value = 4 Then
									spw.Write("S")
								Else
									spw.Write("N")
								End If
								spw.WriteLine()

								ProgressBar.Value += 1

								rst.MoveNext()
							End While

							' Assigns rather than adds. The transport block below then adds its
							' own rows to this count.
							Ln_Registro_70 = rst.RecordCount

						End If

						rst = Nothing
					End If

				End If

				If Rst_Registro_10_11.Fields("X_REGISTRO_70").Value = True Then
					' Vou gerar o 70 e o 71 em um lugar só pois a TAG serve para os dois registros

					Dim rst_CTE As ADODB.Recordset
					' The transport block reuses Rst_Registro_70 and runs whatever the movement
					' index is, as long as the flag is set.
					rst_CTE = Rst_Registro_70
					Cd_filtro_filial =
					 "(CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text & ")"
					Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

					If rst_CTE.State = 1 Then rst_CTE.Close()

					Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_70_CTE WHERE " & Cd_filtro_filial

					rst_CTE.Open(Ds_SQL, , 2, 1)

					Ds_SQL = String.Empty

					If rst_CTE.RecordCount > 0 Then
						ProgressBar.Value = 0
						ProgressBar.Maximum = rst_CTE.RecordCount

						While Not rst_CTE.EOF

							st_Status.Text = "Aguarde... Gerando Registro 70"
							Application.DoEvents()

							Nr_CnpjCpf = Replace(rst_CTE.Fields("NR_CPFCNPJ_REMETENTE").Value, ".", "")
							Nr_CnpjCpf = Replace(Nr_CnpjCpf, "-", "")
							Nr_CnpjCpf = Replace(Nr_CnpjCpf, "/", "")
							Nr_CnpjCpf = Format(Nr_CnpjCpf.PadLeft(14, "0"))

							Nr_InscEstadual = Replace(rst_CTE.Fields("NR_IE_REMETENTE").Value, ".", "")
							Nr_InscEstadual = Replace(Nr_InscEstadual, "-", "")
							Nr_InscEstadual = Replace(Nr_InscEstadual, "/", "")

							spw.Write("70")
							spw.Write(Nr_CnpjCpf)
							spw.Write(Nr_InscEstadual & Space(14 - Len(Nr_InscEstadual)))
							spw.Write(Format(CDate(rst_CTE.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
							spw.Write(rst_CTE.Fields("DS_UF_REMETENTE").Value)
							spw.Write(Format(CDbl(rst_CTE.Fields("CD_SINTEGRA").Value), "00"))
							spw.Write(Mid(rst_CTE.Fields("NR_SERIE").Value, 1, 1))
							spw.Write(Space(2))
							spw.Write(Format(CDbl(Strings.Right(rst_CTE.Fields("NR_DOCUMENTO").Value, 6)), "000000"))
							If Not IsDBNull(rst_CTE.Fields("DS_CFOP").Value) Then
								CodigoCfop = Replace(rst_CTE.Fields("DS_CFOP").Value, ".", "")
								CodigoCfop = Replace(CodigoCfop, " ", "")
								spw.Write(CodigoCfop)
							Else
								spw.Write("0000")
							End If
							spw.Write(Format(CDbl(Replace(Format(CDbl(rst_CTE.Fields("VL_TOTAL").Value), "#,##0.00"), ",", "")), "0000000000000"))
							spw.Write(Format(CDbl(Replace(Format(CDbl(rst_CTE.Fields("VL_BASE_ICMS").Value), "#,##0.00"), ",", "")), "00000000000000"))
							spw.Write(Format(CDbl(Replace(Format(CDbl(rst_CTE.Fields("VL_ICMS").Value), "#,##0.00"), ",", "")), "00000000000000"))
							' Exempt and other amounts are always 14 zeros on the transport lines.
							spw.Write("00000000000000")
							spw.Write("00000000000000")
							spw.Write(rst_CTE.Fields("CD_FRETE").Value)
							If rst_CTE.Fields("CD_STATUS").Value = 4 Then
								spw.Write("S")
							Else
								spw.Write("N")
							End If
							spw.WriteLine()

							ProgressBar.Value += 1

							rst_CTE.MoveNext()
						End While

						Ln_Registro_70 += rst_CTE.RecordCount

					End If

					rst_CTE = Nothing

					Dim rs71 As ADODB.Recordset
					rs71 = Rst_Registro_71
					Cd_filtro_filial =
					 "(CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text & ")"
					Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

					If rs71.State = 1 Then rs71.Close()

					Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_71_CTE WHERE " & Cd_filtro_filial

					rs71.Open(Ds_SQL, , 2, 1)

					Ds_SQL = String.Empty

					If rs71.RecordCount > 0 Then
						ProgressBar.Value = 0
						ProgressBar.Maximum = rs71.RecordCount

						While Not rs71.EOF

							st_Status.Text = "Aguarde... Gerando Registro 71"
							Application.DoEvents()

							' The taker's CNPJ and IE are written first. Then the recipient's CNPJ
							' and IE follow the recipient's UF, which falls back to the sender's
							' UF when null.
							Nr_CnpjCpf = Replace(rs71.Fields("NR_CPFCNPJ_DESTINATARIO_TOMADOR").Value, ".", "")
							Nr_CnpjCpf = Replace(Nr_CnpjCpf, "-", "")
							Nr_CnpjCpf = Replace(Nr_CnpjCpf, "/", "")
							Nr_CnpjCpf = Format(Nr_CnpjCpf.PadLeft(14, "0"))

							Nr_InscEstadual = Replace(rs71.Fields("NR_IE_DESTINATARIO_TOMADOR").Value, ".", "")
							Nr_InscEstadual = Replace(Nr_InscEstadual, "-", "")
							Nr_InscEstadual = Replace(Nr_InscEstadual, "/", "")

							spw.Write("71")
							spw.Write(Nr_CnpjCpf)
							spw.Write(Nr_InscEstadual & Space(14 - Len(Nr_InscEstadual)))
							spw.Write(Format(CDate(rs71.Fields("DT_MOVIMENTO").Value), "yyyyMMdd"))
							spw.Write(rs71.Fields("DS_UF_DESTINATARIO_TOMADOR").Value)
							spw.Write(Format(CDbl(rs71.Fields("CD_SINTEGRA").Value), "00"))
							spw.Write(Mid(rs71.Fields("DS_SERIE").Value, 1, 1))
							spw.Write(Space(2))
							spw.Write(Format(CDbl(Strings.Right(rs71.Fields("NR_DOCUMENTO").Value, 6)), "000000"))

							Nr_CnpjCpf = Replace(rs71.Fields("NR_CPFCNPJ_DESTINATARIO").Value, ".", "")
							Nr_CnpjCpf = Replace(Nr_CnpjCpf, "-", "")
							Nr_CnpjCpf = Replace(Nr_CnpjCpf, "/", "")
							Nr_CnpjCpf = Format(Nr_CnpjCpf.PadLeft(14, "0"))

							Nr_InscEstadual = Replace(rs71.Fields("NR_IE_DESTINATARIO").Value, ".", "")
							Nr_InscEstadual = Replace(Nr_InscEstadual, "-", "")
							Nr_InscEstadual = Replace(Nr_InscEstadual, "/", "")

							If IsDBNull(rs71.Fields("DS_UF_DESTINATARIO").Value) Then
								spw.Write(rs71.Fields("DS_UF_REMETENTE").Value)
							Else
								spw.Write(rs71.Fields("DS_UF_DESTINATARIO").Value)
							End If

							spw.Write(Nr_CnpjCpf)
							spw.Write(Nr_InscEstadual & Space(14 - Len(Nr_InscEstadual)))
							spw.Write(Format(CDate(rs71.Fields("DT_EMISSAO_NF").Value), "yyyyMMdd"))
							spw.Write(Format(CDbl(rs71.Fields("CD_SINTEGRA_NF").Value), "00"))
							' A note series up to three characters is space-padded to three; a
							' longer series is cut to its first three characters.
							If Len(rs71.Fields("DS_SERIE_NF").Value.ToString) <= 3 Then
								spw.Write(rs71.Fields("DS_SERIE_NF").Value & Space(3 - Len(rs71.Fields("DS_SERIE_NF").Value.ToString)))
							Else
								spw.Write(Mid(rs71.Fields("DS_SERIE_NF").Value, 1, 3))
							End If
							spw.Write(Format(CDbl(rs71.Fields("NR_DOCUMENTO_NF").Value), "000000"))
							' A 71 line is 2 + 14 + 14 + 8 + 2 + 2 + 1 + 2 + 6 + 2 + 14 + 14 + 8 +
							' 2 + 3 + 6 + 14 + 12 = 126 characters.
							spw.Write(Format(CDbl(Replace(Format(CDbl(rs71.Fields("VL_TOTAL_NF").Value), "#,##0.00"), ",", "")), "00000000000000"))
							spw.Write(Space(12))
							spw.WriteLine()

							ProgressBar.Value += 1

							rs71.MoveNext()
						End While

						Ln_Registro_71 = rs71.RecordCount

					End If

					rs71 = Nothing

				End If

				If Rst_Registro_10_11.Fields("X_REGISTRO_74").Value = True Then
					' Cd_Parceiro starts as the branch filter and, in the non-consolidated path,
					' grows into the material list for the inventory insert.
					Dim Cd_Parceiro As String = "(CD_FILIAL = " & txt_Filial.Text & ") AND (CD_EMPRESA = " & txt_Empresa.Text & ")"

					Cd_filtro_filial = "(CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text & ")"

					Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

					st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
					Application.DoEvents()

					' Rows in TMP_INVENTARIO are keyed by Codigo_Usuario, so this clears only the
					' current user's rows left from an earlier run.
					CnBanco.Execute("DELETE FROM DBO.TMP_INVENTARIO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

					st_Status.Text = "Aguarde... Gerando Inventário de Estoque."
					Application.DoEvents()

					' The non-consolidated inventory covers only materials that moved in the
					' period through sales, PDV, purchases or issued notes.
					If (Rst_Registro_10_11.Fields("X_REGISTRO_74_CONSOLIDADO").Value = False) Then

						Dim FiltroRegistro74 As Boolean = False
						Dim rst_Registro75_Cope As New ADODB.Recordset
						Dim Rst As ADODB.Recordset = rst_Registro75_Cope
						Rst.ActiveConnection = CnBanco
						Rst.CursorLocation = 3 ' Use client-side cursors
						If Rst.State = 1 Then Rst.Close()
						Ds_SQL = "SELECT CD_MATERIAL FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_VENDAS  WHERE (" & Cd_filtro_filial & ") " &
						" UNION " &
						  "SELECT CD_MATERIAL FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_PDV     WHERE (" & Cd_filtro_filial & ") " &
						" UNION " &
						  "SELECT CD_MATERIAL FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_COMPRAS WHERE (" & Cd_filtro_filial & ") " &
						" UNION " &
						  "SELECT CD_MATERIAL FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_NOTAS_EMITIDAS WHERE (" & Cd_filtro_filial & ") GROUP BY CD_MATERIAL"

						Rst.Open(Ds_SQL, , 2, 1)

						Ds_SQL = String.Empty

						If Rst.RecordCount > 0 Then
							While Not Rst.EOF
								st_Status.Text = "Montando Filtro Registro 74 - Inventário"
								Application.DoEvents()
								' The first material opens the clause and later ones join it with
								' OR. For example, materials 5 and 9 give AND (CD_MATERIAL = 5 OR
								' CD_MATERIAL = 9) once the parenthesis is closed below.
								If (Cd_Parceiro.ToString().IndexOf("AND (CD_MATERIAL = ") >= 0) Then
									Cd_Parceiro = Cd_Parceiro & " OR CD_MATERIAL = " & Rst.Fields("CD_MATERIAL").Value
								Else
									Cd_Parceiro = Cd_Parceiro & " AND (CD_MATERIAL = " & Rst.Fields("CD_MATERIAL").Value
								End If
								FiltroRegistro74 = True
								Rst.MoveNext()
							End While
						End If
						' If no material moved, no material clause is added, so the insert takes
						' every material of the branch.
						If FiltroRegistro74 Then
							Cd_Parceiro &= ")"
						Else
							Cd_Parceiro = Cd_Parceiro
						End If
						rst_Registro75_Cope.Close()
						rst_Registro75_Cope = Nothing
						Rst = Nothing

						' The stock and cost positions are the NR_SALDO and VL_CUSTO_MEDIO of the
						' kardex entry with the highest CD_CONTADOR dated on or before the final
						' date, with 0 when none exists.
						CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO (CD_USUARIO, " &
						"        CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, CD_IDENTIFICACAO, NR_INDICE, NR_ESTOQUE_ATUAL, " &
					 "      VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)" &
					 "SELECT " &
					 "                                     " & Codigo_Usuario & ", CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, CD_IDENTIFICACAO, NR_INDICE, NR_ESTOQUE_DISPONIVEL, " &
					 " VL_CUSTO_MEDIO, ISNULL((SELECT TOP 1 NR_SALDO " &
					 "             FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE " &
					 "  WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0), " &
					 "ISNULL((SELECT TOP 1 VL_CUSTO_MEDIO " &
					 "       FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO " &
					 "    WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0)" &
					 "FROM DBO.SEL_MATERIAIS_ESTOQUE " &
					"WHERE (" & Cd_Parceiro & ")")

					Else
						' The consolidated path takes every material of the branch with a code
						' above zero and positions it at the inventory date instead of the final
						' date.
						CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO (CD_USUARIO, " &
						  "        CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_ATUAL, " &
					  "      VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)" &
					  "SELECT " &
					  "                      " & Codigo_Usuario & ", CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_DISPONIVEL, " &
					  " VL_CUSTO_MEDIO, ISNULL((SELECT TOP 1 NR_SALDO " &
					  "            FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE " &
					  " WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInventario.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0), " &
					  "ISNULL((SELECT TOP 1 VL_CUSTO_MEDIO " &
					  "      FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO " &
					  "    WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInventario.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0)" &
				  "FROM DBO.SEL_MATERIAIS_ESTOQUE " &
					"WHERE (CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text & " AND CD_MATERIAL > 0)")
					End If
					Dim _rs As ADODB.Recordset
					_rs = Rst_Registro_74
					If _rs.State = 1 Then _rs.Close()


					Ds_SQL = "SELECT CD_MATERIAL, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO FROM DBO.TMP_INVENTARIO WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_MATERIAL"

					_rs.Open(Ds_SQL, , 2, 1)

					Ds_SQL = String.Empty

					If _rs.RecordCount > 0 Then

						ProgressBar.Value = 0
						ProgressBar.Maximum = _rs.RecordCount

						While Not _rs.EOF

							st_Status.Text = "Aguarde... Gerando Registro 74"
							Application.DoEvents()

							' Only positive stock is written and counted, so zero or negative
							' positions produce no 74 line.
							If CDbl(_rs.Fields("NR_ESTOQUE_POSICAO").Value) > 0 Then
								spw.Write("74")
								' The date written matches the date used for the position: the
								' final date when not consolidated, and the inventory date when
								' consolidated.
								If Rst_Registro_10_11.Fields("X_REGISTRO_74_CONSOLIDADO").Value = False Then
									spw.Write(Format(CDate(txt_DtFinal.Text), "yyyyMMdd"))
								Else
									spw.Write(Format(CDate(txt_DtInventario.Text), "yyyyMMdd"))
								End If
								spw.Write(Format(CDbl(_rs.Fields("CD_MATERIAL").Value), "00000000000000"))
								spw.Write(Format(CDbl(Replace(Format(CDbl(_rs.Fields("NR_ESTOQUE_POSICAO").Value), "#,###0.000"), ",", "")), "0000000000000"))
								' The value is cost times quantity at two decimals. For example, a
								' cost of 2,50 and a quantity of 4 give 10,00, written as
								' 0000000001000.
								spw.Write(Format(CDbl(Replace(Format(CDbl(_rs.Fields("VL_CUSTO_MEDIO_POSICAO").Value) * CDbl(_rs.Fields("NR_ESTOQUE_POSICAO").Value), "#,##0.00"), ",", "")), "0000000000000"))
								' A 74 line is 2 + 8 + 14 + 13 + 13 + 1 + 14 + 14 + 2 + 45 = 126
								' characters. The fixed fields and the UF held in Ds_Serie_Nota
								' fill its tail.
								spw.Write("1")
								spw.Write("00000000000000")
								spw.Write(Space(14))
								spw.Write(Ds_Serie_Nota)
								spw.Write(Space(45))

								spw.WriteLine()
								ProgressBar.Value += 1
								Ln_Inventario_Estoque += 1
							End If
							_rs.MoveNext()
						End While
					End If

					_rs = Nothing

				Else
					' Even when register 74 is off, this user's temporary inventory rows are
					' cleared.
					CnBanco.Execute("DELETE FROM DBO.TMP_INVENTARIO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
				End If
			End If

			' Register 75 has no flag check: it runs for every export that gets this far,
			' including X_PDV mode.
			Dim rs75 As ADODB.Recordset
			rs75 = Rst_Registro_75

			Cd_filtro_filial = "(CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text & ")"

			' The end bound is 23:59:59 of the final date, so movements at any time on that day
			' are included.
			Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(String.Format("{0} 23:59:59", txt_DtFinal.Text)), "yyyy-MM-dd HH:mm:ss") & "', 102))"

			If rs75.State = 1 Then rs75.Close()
			' UNION removes rows that match in every column, so a material whose columns differ
			' between sources is listed once per variant. GROUP BY applies only to the last SELECT
			' in each query.
			Select Case cmb_Tipo_Movimento.SelectedIndex
				Case 1 'COMPRAS
					Ds_SQL = "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_COMPRAS WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_NOTAS_EMITIDAS " &
							 "WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 1)) " &
							 "GROUP BY CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF"
				Case 2 'VENDAS
					If Not X_PDV Then
						Ds_SQL = "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_VENDAS  WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_PDV     WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_NOTAS_EMITIDAS " &
							 "WHERE (" & Cd_filtro_filial & " AND (CD_OPERACAO = 2)) " &
							 "GROUP BY CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF"
					Else
						' In X_PDV mode with sales, only the PDV view is read, limited to the
						' current printer.
						Cd_filtro_filial &= " AND (CD_IMPRESSORA = " & Codigo_Impressora & ")"
						Ds_SQL = "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_PDV WHERE (" & Cd_filtro_filial & ") " &
							 "GROUP BY CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF"
					End If

				Case Else 'TODAS
					If (Rst_Registro_10_11.Fields("X_REGISTRO_74_CONSOLIDADO").Value = False) Then
						Ds_SQL = "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_VENDAS  WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_PDV     WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_COMPRAS WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_NOTAS_EMITIDAS " &
							 "WHERE (" & Cd_filtro_filial & ") " &
							 "GROUP BY CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF"
					Else
						' The consolidated path adds the materials from the user's consolidated
						' inventory view, so items listed in register 74 also get a 75 line.
						Ds_SQL = "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
								"FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_INVENTARIO_CONSOLIDADO WHERE (CD_USUARIO =" & Codigo_Usuario & " ) " &
							 "UNION " &
							 "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_VENDAS  WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_PDV     WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_COMPRAS WHERE (" & Cd_filtro_filial & ") " &
							 "UNION " &
							 "SELECT CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF " &
							 "FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_75_NOTAS_EMITIDAS WHERE (" & Cd_filtro_filial & ") " &
							 "GROUP BY CD_MATERIAL, CD_NCM, DS_MATERIAL, DS_ABREVIATURA, AL_IPI, NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_ICMS_DENTRO_UF"
					End If
			End Select

			rs75.Open(Ds_SQL, , 2, 1)

			Ds_SQL = String.Empty

			If rs75.RecordCount > 0 Then

				Application.DoEvents()

				ProgressBar.Value = 0
				ProgressBar.Maximum = rs75.RecordCount

				Ln_Registro_75 = 0
				While Not rs75.EOF
					st_Status.Text = "Aguarde... Gerando Registro 75"
					Application.DoEvents()

					' A 75 line is 2 + 8 + 8 + 14 + 8 + 53 + 6 + 5 + 4 + 5 + 13 = 126 characters
					' when the rate and value fields fit their widths.
					spw.Write("75")
					spw.Write(Format(CDate(txt_DtInicial.Text), "yyyyMMdd"))
					spw.Write(Format(CDate(txt_DtFinal.Text), "yyyyMMdd"))
					spw.Write(Format(CDbl(rs75.Fields("CD_MATERIAL").Value), "00000000000000"))
					' The NCM is cut or space-padded to eight characters, and a null NCM is
					' written as eight spaces.
					If Not IsDBNull(rs75.Fields("CD_NCM").Value) Then
						spw.Write(Strings.Left(rs75.Fields("CD_NCM").Value, 8) & Space(8 - Len(Strings.Left(rs75.Fields("CD_NCM").Value, 8))))
					Else
						spw.Write(Space(8))
					End If

					spw.Write(Strings.Left(rs75.Fields("DS_MATERIAL").Value, 53) & Space(53 - Len(Strings.Left(rs75.Fields("DS_MATERIAL").Value, 53))))

					spw.Write(Strings.Left(rs75.Fields("DS_ABREVIATURA").Value, 6) & Space(6 - Len(Strings.Left(rs75.Fields("DS_ABREVIATURA").Value, 6))))
					' The rates lose the comma of their text form and are zero-filled, to five
					' digits for IPI and four for in-state ICMS.
					spw.Write(Format(CDbl(Replace(CStr(rs75.Fields("AL_IPI").Value), ",", "")), "00000"))
					spw.Write(Format(CDbl(Replace(CStr(rs75.Fields("AL_ICMS_DENTRO_UF").Value), ",", "")), "0000"))

					' The reduction percentage and sale price are rounded to two places, converted
					' to text, stripped of the comma and left-padded with zeros to 5 and 13
					' characters.
					spw.Write(Replace(CStr(Decimal.Round(CDec(rs75.Fields("NR_PERCENTUAL_RED_ICMS").Value), 2)), ",", "").PadLeft(5, "0"))


					spw.Write(Replace(CStr(Decimal.Round(CDec(rs75.Fields("VL_VENDA").Value), 2)), ",", "").PadLeft(13, "0"))

					spw.WriteLine()

					Ln_Registro_75 += 1
					ProgressBar.Value += 1

					rs75.MoveNext()
				End While
			End If

			rs75 = Nothing


			If Not X_PDV Then
				If Rst_Registro_10_11.Fields("X_REGISTRO_85").Value = True Then
					' Registers 85 and 86 need the 85 flag and index 0 or 2. Register 86 also
					' needs its own flag and is nested inside the 85 block.
					If cmb_Tipo_Movimento.SelectedIndex = 0 Or cmb_Tipo_Movimento.SelectedIndex = 2 Then

						Cd_filtro_filial = "(CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text & ")"

						Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

						Dim rst_85 As ADODB.Recordset
						rst_85 = Rst_Registro_85

						If rst_85.State = 1 Then rst_85.Close()

						Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_85_VENDAS " &
										   "WHERE " & Cd_filtro_filial


						rst_85.Open(Ds_SQL, , 2, 1)

						Ds_SQL = String.Empty

						If rst_85.RecordCount > 0 Then

							Application.DoEvents()

							ProgressBar.Value = 0
							ProgressBar.Maximum = rst_85.RecordCount

							While Not rst_85.EOF

								st_Status.Text = "Aguarde... Gerando Registro 85 - Notas de Faturamento"
								Application.DoEvents()

								spw.Write("85")
								' A non-numeric declaration number becomes 11 zeros. Otherwise the
								' first 11 characters are read as a number and zero-filled.
								If Not IsNumeric(rst_85.Fields("NR_DECLARACAO").Value) Then
									spw.Write("00000000000")
								Else
									spw.Write(Format(CDbl(Mid(rst_85.Fields("NR_DECLARACAO").Value, 1, 11)), "00000000000"))
								End If
								If Not IsDate(rst_85.Fields("DT_DECLARACAO").Value) Then
									spw.Write("00000000")
								Else
									spw.Write(Format(rst_85.Fields("DT_DECLARACAO").Value, "yyyyMMdd"))
								End If
								' The format string 1 or 2 has no digit placeholder, so the
								' literal is written: a nature of 0 is written as 1 and any other
								' value as 2.
								If CDbl(rst_85.Fields("DS_NATUREZA_EXPORTACAO").Value) = 0 Then
									spw.Write(Format(CDbl(rst_85.Fields("DS_NATUREZA_EXPORTACAO").Value), "1"))
								Else
									spw.Write(Format(CDbl(rst_85.Fields("DS_NATUREZA_EXPORTACAO").Value), "2"))
								End If

								If Not IsNumeric(rst_85.Fields("NR_REGISTRO_EXPORTACAO").Value) Then
									spw.Write("000000000000")
								Else
									spw.Write(Format(CDbl(Mid(rst_85.Fields("NR_REGISTRO_EXPORTACAO").Value, 1, 12)), "000000000000"))
								End If

								If IsDate(rst_85.Fields("DT_REGISTRO_EXPORTACAO").Value) Then
									spw.Write(Format(rst_85.Fields("DT_REGISTRO_EXPORTACAO").Value, "yyyyMMdd"))
								Else
									spw.Write("00000000")
								End If

								' A shipment document is cut to 16 characters and left-aligned
								' with spaces; a null one becomes 16 zeros.
								If Not IsDBNull(rst_85.Fields("NR_CONHECIMENTO_EMBARQUE").Value) Then
									spw.Write(String.Format("{0,-16}", Mid(rst_85.Fields("NR_CONHECIMENTO_EMBARQUE").Value, 1, 16)))
								Else
									spw.Write("0000000000000000")
								End If

								If Not IsDate(rst_85.Fields("DT_CONHECIMENTO_EMBARQUE").Value) Then
									spw.Write("00000000")
								Else
									spw.Write(Format(rst_85.Fields("DT_CONHECIMENTO_EMBARQUE").Value, "yyyyMMdd"))
								End If

								If Not IsDBNull(rst_85.Fields("DS_TIPO_CONHECIMENTO_EMBARQUE").Value) Then
									spw.Write(Format(CDbl(Mid(rst_85.Fields("DS_TIPO_CONHECIMENTO_EMBARQUE").Value, 1, 2)), "00"))
								Else
									spw.Write("00")
								End If

								If Not IsDBNull(rst_85.Fields("CD_PAIS_DESTINO").Value) Then
									spw.Write(Format(CDbl(rst_85.Fields("CD_PAIS_DESTINO").Value), "0000"))
								Else
									spw.Write("0000")
								End If

								' An 85 line is 2 + 11 + 8 + 1 + 12 + 8 + 16 + 8 + 2 + 4 + 8 + 8 +
								' 6 + 8 + 2 + 3 + 19 = 126 characters. This eight-zero field is
								' always written as zeros.
								spw.Write("00000000")

								If Not IsDate(rst_85.Fields("DT_AVERBACAO_DECLARACAO_EXPORTACAO").Value) Then
									spw.Write("00000000")
								Else
									spw.Write(Format(rst_85.Fields("DT_AVERBACAO_DECLARACAO_EXPORTACAO").Value, "yyyyMMdd"))
								End If

								If Not IsNumeric(rst_85.Fields("NR_DOCUMENTO").Value) Then
									spw.Write("000000")
								Else
									spw.Write(Format(CDbl(rst_85.Fields("NR_DOCUMENTO").Value), "000000"))
								End If

								If Not IsDate(rst_85.Fields("DT_MOVIMENTO").Value) Then
									spw.Write("00000000")
								Else
									spw.Write(Format(rst_85.Fields("DT_MOVIMENTO").Value, "yyyyMMdd"))
								End If

								'SÉRIE "SINTEGRA"
								If IsDBNull(rst_85.Fields("CD_SINTEGRA").Value) Then
									spw.Write("00")
								Else
									spw.Write(Format(CDbl(rst_85.Fields("CD_SINTEGRA").Value), "00"))
								End If

								If IsDBNull(rst_85.Fields("NR_SERIE_DANFE").Value) Then
									spw.Write("000")
								Else
									spw.Write(Format(CDbl(rst_85.Fields("NR_SERIE_DANFE").Value), "000"))
								End If

								spw.Write(Space(19))

								spw.WriteLine()

								ProgressBar.Value += 1

								Ln_Registro_85 += 1

								rst_85.MoveNext()
							End While
						End If
						rst_85 = Nothing

						' The same recordset object is reopened on the other-notes view, with the
						' same filter and the same layout.
						rst_85 = Rst_Registro_85

						If rst_85.State = 1 Then rst_85.Close()

						Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_85_OUTRAS " &
										   "WHERE " & Cd_filtro_filial


						rst_85.Open(Ds_SQL, , 2, 1)

						Ds_SQL = String.Empty

						If rst_85.RecordCount > 0 Then

							Application.DoEvents()

							ProgressBar.Value = 0
							ProgressBar.Maximum = rst_85.RecordCount

							While Not rst_85.EOF

								st_Status.Text = "Aguarde... Gerando Registro 85 - Outras Notas"
								Application.DoEvents()

								spw.Write("85")
								If Not IsNumeric(rst_85.Fields("NR_DECLARACAO").Value) Then
									spw.Write("00000000000")
								Else
									spw.Write(Format(CDbl(Mid(rst_85.Fields("NR_DECLARACAO").Value, 1, 11)), "00000000000"))
								End If
								If Not IsDate(rst_85.Fields("DT_DECLARACAO").Value) Then
									spw.Write("00000000")
								Else
									spw.Write(Format(rst_85.Fields("DT_DECLARACAO").Value, "yyyyMMdd"))
								End If
								If CDbl(rst_85.Fields("DS_NATUREZA_EXPORTACAO").Value) = 0 Then
									spw.Write(Format(CDbl(rst_85.Fields("DS_NATUREZA_EXPORTACAO").Value), "1"))
								Else
									spw.Write(Format(CDbl(rst_85.Fields("DS_NATUREZA_EXPORTACAO").Value), "2"))
								End If

								If Not IsNumeric(rst_85.Fields("NR_REGISTRO_EXPORTACAO").Value) Then
									spw.Write("000000000000")
								Else
									spw.Write(Format(CDbl(Mid(rst_85.Fields("NR_REGISTRO_EXPORTACAO").Value, 1, 12)), "000000000000"))
								End If

								If IsDate(rst_85.Fields("DT_REGISTRO_EXPORTACAO").Value) Then
									spw.Write(Format(rst_85.Fields("DT_REGISTRO_EXPORTACAO").Value, "yyyyMMdd"))
								Else
									spw.Write("00000000")
								End If

								If Not IsDBNull(rst_85.Fields("NR_CONHECIMENTO_EMBARQUE").Value) Then
									spw.Write(String.Format("{0,-16}", Mid(rst_85.Fields("NR_CONHECIMENTO_EMBARQUE").Value, 1, 16)))
								Else
									spw.Write("0000000000000000")
								End If

								If Not IsDate(rst_85.Fields("DT_CONHECIMENTO_EMBARQUE").Value) Then
									spw.Write("00000000")
								Else
									spw.Write(Format(rst_85.Fields("DT_CONHECIMENTO_EMBARQUE").Value, "yyyyMMdd"))
								End If

								If Not IsDBNull(rst_85.Fields("DS_TIPO_CONHECIMENTO_EMBARQUE").Value) Then
									spw.Write(Format(CDbl(Mid(rst_85.Fields("DS_TIPO_CONHECIMENTO_EMBARQUE").Value, 1, 2)), "00"))
								Else
									spw.Write("00")
								End If

								If Not IsDBNull(rst_85.Fields("CD_PAIS_DESTINO").Value) Then
									spw.Write(Format(CDbl(rst_85.Fields("CD_PAIS_DESTINO").Value), "0000"))
								Else
									spw.Write("0000")
								End If

								spw.Write("00000000")

								If Not IsDate(rst_85.Fields("DT_AVERBACAO_DECLARACAO_EXPORTACAO").Value) Then
									spw.Write("00000000")
								Else
									spw.Write(Format(rst_85.Fields("DT_AVERBACAO_DECLARACAO_EXPORTACAO").Value, "yyyyMMdd"))
								End If

								If Not IsNumeric(rst_85.Fields("NR_DOCUMENTO").Value) Then
									spw.Write("000000")
								Else
									spw.Write(Format(CDbl(rst_85.Fields("NR_DOCUMENTO").Value), "000000"))
								End If

								If Not IsDate(rst_85.Fields("DT_MOVIMENTO").Value) Then
									spw.Write("00000000")
								Else
									spw.Write(Format(rst_85.Fields("DT_MOVIMENTO").Value, "yyyyMMdd"))
								End If

								'SÉRIE "SINTEGRA"
								If IsDBNull(rst_85.Fields("CD_SINTEGRA").Value) Then
									spw.Write("00")
								Else
									spw.Write(Format(CDbl(rst_85.Fields("CD_SINTEGRA").Value), "00"))
								End If

								If IsDBNull(rst_85.Fields("NR_SERIE_DANFE").Value) Then
									spw.Write("000")
								Else
									spw.Write(Format(CDbl(rst_85.Fields("NR_SERIE_DANFE").Value), "000"))
								End If

								spw.Write(Space(19))

								spw.WriteLine()

								ProgressBar.Value += 1

								Ln_Registro_85 += 1

								rst_85.MoveNext()
							End While
						End If
						rst_85 = Nothing

						If Rst_Registro_10_11.Fields("X_REGISTRO_86").Value = True Then
							Dim FilialCnpj As String = ""
							Dim FilialInscricao As String = ""
							Dim FilialQuantidade As String = ""
							Cd_filtro_filial = "(CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text & ")"

							Cd_filtro_filial &= " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

							Dim _rst_86 As ADODB.Recordset
							_rst_86 = Rst_Registro_86

							If _rst_86.State = 1 Then _rst_86.Close()

							Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_86_VENDAS " &
											   "WHERE " & Cd_filtro_filial

							_rst_86.Open(Ds_SQL, , 2, 1)

							Ds_SQL = String.Empty

							If _rst_86.RecordCount > 0 Then
								Application.DoEvents()

								ProgressBar.Value = 0
								ProgressBar.Maximum = _rst_86.RecordCount

								While Not _rst_86.EOF
									st_Status.Text = "Aguarde... Gerando Registro 86 - Notas de Faturamento"
									Application.DoEvents()

									spw.Write("86")
									spw.Write(Format(CDbl(Mid(_rst_86.Fields("NR_REGISTRO_EXPORTACAO").Value, 1, 12)), "000000000000"))
									spw.Write(Format(_rst_86.Fields("DT_REGISTRO_EXPORTACAO").Value, "yyyyMMdd"))

									FilialCnpj = Replace(_rst_86.Fields("NR_CPFCNPJ").Value, "-", "")
									FilialCnpj = Replace(FilialCnpj, ".", "")
									FilialCnpj = Replace(FilialCnpj, "/", "")

									' The CNPJ must be digits once separators are removed, because
									' CDbl converts it before it is zero-filled to 14.
									spw.Write(Format(CDbl(FilialCnpj), "00000000000000"))

									FilialInscricao = Replace(_rst_86.Fields("NR_IE").Value, "-", "")
									FilialInscricao = Replace(FilialInscricao, ".", "")
									FilialInscricao = Replace(FilialInscricao, "/", "")

									spw.Write(FilialInscricao & Space(14 - Len(FilialInscricao)))

									spw.Write(_rst_86.Fields("DS_UF").Value)
									spw.Write(Format(CDbl(_rst_86.Fields("NR_DOCUMENTO").Value), "000000"))
									spw.Write(Format(_rst_86.Fields("DT_MOVIMENTO").Value, "yyyyMMdd"))
									spw.Write(Format(CDbl(_rst_86.Fields("CD_SINTEGRA").Value), "00"))
									spw.Write(Format(CDbl(_rst_86.Fields("NR_SERIE_DANFE").Value), "000"))
									spw.Write(Format(CDbl(_rst_86.Fields("CD_MATERIAL").Value), "00000000000000"))

									' FormatNumber fixes three decimals, and the commas are then
									' removed. For example, 2,5 becomes 2,500 and is written as
									' 00000002500.
									FilialQuantidade = FormatNumber(_rst_86.Fields("NR_QUANTIDADE").Value, 3)

									spw.Write(Format(CDbl(Replace(FilialQuantidade, ",", "")), "00000000000"))
									spw.Write(Format(CDbl(Replace(_rst_86.Fields("VL_UNITARIO").Value, ",", "")), "000000000000"))
									spw.Write(Format(CDbl(Replace(_rst_86.Fields("VL_TOTAL").Value, ",", "")), "000000000000"))
									' An 86 line is 2 + 12 + 8 + 14 + 14 + 2 + 6 + 8 + 2 + 3 + 14
									' + 11 + 12 + 12 + 1 + 5 = 126 characters with a two-character
									' UF.
									spw.Write("0")
									spw.Write(Space(5))
									spw.WriteLine()

									ProgressBar.Value += 1

									Ln_Registro_86 += 1

									_rst_86.MoveNext()
								End While

							End If

							_rst_86 = Nothing

							_rst_86 = Rst_Registro_86

							If _rst_86.State = 1 Then _rst_86.Close()

							Ds_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_86_OUTRAS " &
											   "WHERE " & Cd_filtro_filial

							_rst_86.Open(Ds_SQL, , 2, 1)

							Ds_SQL = String.Empty

							If _rst_86.RecordCount > 0 Then
								Application.DoEvents()

								ProgressBar.Value = 0
								ProgressBar.Maximum = _rst_86.RecordCount

								While Not _rst_86.EOF
									st_Status.Text = "Aguarde... Gerando Registro 86 - Notas de Faturamento"
									Application.DoEvents()

									spw.Write("86")
									spw.Write(Format(CDbl(Mid(_rst_86.Fields("NR_REGISTRO_EXPORTACAO").Value, 1, 12)), "000000000000"))
									spw.Write(Format(_rst_86.Fields("DT_REGISTRO_EXPORTACAO").Value, "yyyyMMdd"))

									FilialCnpj = Replace(_rst_86.Fields("NR_CPFCNPJ").Value, "-", "")
									FilialCnpj = Replace(FilialCnpj, ".", "")
									FilialCnpj = Replace(FilialCnpj, "/", "")

									spw.Write(Format(CDbl(FilialCnpj), "00000000000000"))

									FilialInscricao = Replace(_rst_86.Fields("NR_IE").Value, "-", "")
									FilialInscricao = Replace(FilialInscricao, ".", "")
									FilialInscricao = Replace(FilialInscricao, "/", "")

									spw.Write(FilialInscricao & Space(14 - Len(FilialInscricao)))

									spw.Write(_rst_86.Fields("DS_UF").Value)
									spw.Write(Format(CDbl(_rst_86.Fields("NR_DOCUMENTO").Value), "000000"))
									spw.Write(Format(_rst_86.Fields("DT_MOVIMENTO").Value, "yyyyMMdd"))
									spw.Write(Format(CDbl(_rst_86.Fields("CD_SINTEGRA").Value), "00"))
									spw.Write(Format(CDbl(_rst_86.Fields("NR_SERIE_DANFE").Value), "000"))
									spw.Write(Format(CDbl(_rst_86.Fields("CD_MATERIAL").Value), "00000000000000"))
									FilialQuantidade = FormatNumber(_rst_86.Fields("NR_QUANTIDADE").Value, 3)
									spw.Write(Format(CDbl(Replace(FilialQuantidade, ",", "")), "00000000000"))
									spw.Write(Format(CDbl(Replace(_rst_86.Fields("VL_UNITARIO").Value, ",", "")), "000000000000"))
									spw.Write(Format(CDbl(Replace(_rst_86.Fields("VL_TOTAL").Value, ",", "")), "000000000000"))
									spw.Write("0")
									spw.Write(Space(5))
									spw.WriteLine()

									ProgressBar.Value += 1

									Ln_Registro_86 += 1

									_rst_86.MoveNext()
								End While

							End If

							_rst_86 = Nothing

						End If

					End If
				End If
			End If

			' The trailer lists a type code and an eight-digit count only for types with lines,
			' then 99 and the grand total. For example, 4 lines of 50 and 2 of 75 give 5000000004,
			' 7500000002 and 9900000009.
			Dim Ds_Registro_90 As String = "90" & Nf_Parceiro.PadLeft(14, CChar("0")) & Ic_Parceiro & Space(14 - Len(Ic_Parceiro)) &
				IIf(Ln_Registro_50 > 0, "50" & Format(CDbl(Ln_Registro_50), "00000000"), "") &
				IIf(Ln_Registro_51 > 0, "51" & Format(CDbl(Ln_Registro_51), "00000000"), "") &
				IIf(Ln_Registro_53 > 0, "53" & Format(CDbl(Ln_Registro_53), "00000000"), "") &
				IIf(Ln_Registro_54 > 0, "54" & Format(CDbl(Ln_Registro_54), "00000000"), "") &
				IIf(Ln_Registro_60M > 0, "60" & Format(CDbl(Ln_Registro_60M), "00000000"), "") &
				IIf(Ln_Registro_61 > 0, "61" & Format(CDbl(Ln_Registro_61), "00000000"), "") &
				IIf(Ln_Registro_70 > 0, "70" & Format(CDbl(Ln_Registro_70), "00000000"), "") &
				IIf(Ln_Registro_71 > 0, "71" & Format(CDbl(Ln_Registro_71), "00000000"), "") &
				IIf(Ln_Inventario_Estoque > 0, "74" & Format(CDbl(Ln_Inventario_Estoque), "00000000"), "") &
				IIf(Ln_Registro_75 > 0, "75" & Format(CDbl(Ln_Registro_75), "00000000"), "") &
				IIf(Ln_Registro_85 > 0, "85" & Format(CDbl(Ln_Registro_85), "00000000"), "") &
				IIf(Ln_Registro_86 > 0, "86" & Format(CDbl(Ln_Registro_86), "00000000"), "") &
				"99" &
				Format(3 + Ln_Registro_50 + Ln_Registro_51 + Ln_Registro_53 + Ln_Registro_54 + Ln_Registro_60M + Ln_Registro_61 + Ln_Registro_70 + Ln_Registro_71 + Ln_Inventario_Estoque + Ln_Registro_75 + Ln_Registro_85 + Ln_Registro_86, "00000000")

			' Short trailers are padded to 125 characters and end with 1, making 126. For example,
			' 30 characters of identifiers plus two 10-character entries fill 60, so 65 spaces
			' come before the 1. A longer trailer is written unpadded with 1 appended.
			If Len(Ds_Registro_90) <= 126 Then
				spw.Write(Ds_Registro_90 & Space(125 - Len(Ds_Registro_90)) & "1")
			Else
				spw.Write(Ds_Registro_90 & "1")
			End If
			Ds_Registro_90 = String.Empty
			spw.WriteLine()

			Final = Now
			Tempo = Final.Subtract(Inicio)
			TreeView.Nodes.Add("Informações Arquivo SINTEGRA.")
			' The path shown is rebuilt from txt_Caminho_Arquivo and Arquivo_Executar with .txt
			' appended, not taken from Arquivo_Atual. Its fixed prefix is the one the double-click
			' handler splits on.
			TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & Arquivo_Executar & ".txt")
			' Both figures are totals of the same span, so a run of 90 seconds shows 1.5 minutes
			' and 90 seconds.
			TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalMinutes.ToString("0.000000") & " minutos e " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
			TreeView.Nodes.Add("Operação Concluída com Sucesso.")
			TreeView.Nodes.Add("")

			Inicio = Now
			Tempo = Inicio.Subtract(Inicio)

			Tempo = Nothing

			Arquivo_Executar = String.Empty
			Arquivo_Atual = String.Empty

			' Closing flushes the buffered text to disk. Everything written so far stays in the
			' writer's buffer until this point or the close in the Catch.
			spw.Close()

			' Only the main recordsets are closed here. The 60 family, 74, 85 and 86 recordsets
			' are closed by the Finally block.
			If Rst_Registro_10_11.State = 1 Then Rst_Registro_10_11.Close()
			Rst_Registro_10_11 = Nothing

			If Rst_Registro_50.State = 1 Then Rst_Registro_50.Close()
			Rst_Registro_50 = Nothing

			If Rst_Registro_51.State = 1 Then Rst_Registro_51.Close()
			Rst_Registro_51 = Nothing

			If Rst_Registro_53.State = 1 Then Rst_Registro_53.Close()
			Rst_Registro_53 = Nothing

			If Rst_Registro_54.State = 1 Then Rst_Registro_54.Close()
			Rst_Registro_54 = Nothing

			If Rst_Registro_70.State = 1 Then Rst_Registro_70.Close()
			Rst_Registro_70 = Nothing

			If Rst_Registro_71.State = 1 Then Rst_Registro_71.Close()
			Rst_Registro_71 = Nothing

			If Rst_Registro_75.State = 1 Then Rst_Registro_75.Close()
			Rst_Registro_75 = Nothing


			Ds_SQL = String.Empty
			Cd_filtro_filial = String.Empty
			Nr_CnpjCpf = String.Empty
			Nr_InscEstadual = String.Empty

			Ln_Registro_50 = 0
			Ln_Registro_51 = 0
			Ln_Registro_53 = 0
			Ln_Registro_54 = 0
			Ln_Registro_60M = 0
			Ln_Inventario_Estoque = 0
			Ln_Registro_70 = 0
			Ln_Registro_71 = 0
			Ln_Registro_75 = 0

			ProgressBar.Visible = False

			Call Loading_Fim()

			st_Status.Text = "Pronto."
			Application.DoEvents()

		Catch ex As Exception
			' On any error the writer is closed, so the lines written so far remain in the file,
			' and the message goes to Trata_Erros with the method name.
			spw.Close()
			Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
		Finally
			' Finally also runs after the early Exit Sub paths inside the Try. The IsNot Nothing
			' checks are needed because the success path has already set several of these
			' variables to Nothing.
			If Rst_Registro_10_11 IsNot Nothing AndAlso Rst_Registro_10_11.State = 1 Then Rst_Registro_10_11.Close()
			If Rst_Registro_50 IsNot Nothing AndAlso Rst_Registro_50.State = 1 Then Rst_Registro_50.Close()
			If Rst_Registro_51 IsNot Nothing AndAlso Rst_Registro_51.State = 1 Then Rst_Registro_51.Close()
			If Rst_Registro_53 IsNot Nothing AndAlso Rst_Registro_53.State = 1 Then Rst_Registro_53.Close()
			If Rst_Registro_54 IsNot Nothing AndAlso Rst_Registro_54.State = 1 Then Rst_Registro_54.Close()
			If Rst_Registro_60 IsNot Nothing AndAlso Rst_Registro_60.State = 1 Then Rst_Registro_60.Close()
			If Rst_Registro_60A IsNot Nothing AndAlso Rst_Registro_60A.State = 1 Then Rst_Registro_60A.Close()
			If Rst_Registro_60D IsNot Nothing AndAlso Rst_Registro_60D.State = 1 Then Rst_Registro_60D.Close()
			If Rst_Registro_60I IsNot Nothing AndAlso Rst_Registro_60I.State = 1 Then Rst_Registro_60I.Close()
			If Rst_Registro_60R IsNot Nothing AndAlso Rst_Registro_60R.State = 1 Then Rst_Registro_60R.Close()
			If Rst_Registro_70 IsNot Nothing AndAlso Rst_Registro_70.State = 1 Then Rst_Registro_70.Close()
			If Rst_Registro_71 IsNot Nothing AndAlso Rst_Registro_71.State = 1 Then Rst_Registro_71.Close()
			If Rst_Registro_74 IsNot Nothing AndAlso Rst_Registro_74.State = 1 Then Rst_Registro_74.Close()
			If Rst_Registro_75 IsNot Nothing AndAlso Rst_Registro_75.State = 1 Then Rst_Registro_75.Close()
			If Rst_Registro_85 IsNot Nothing AndAlso Rst_Registro_85.State = 1 Then Rst_Registro_85.Close()
			If Rst_Registro_86 IsNot Nothing AndAlso Rst_Registro_86.State = 1 Then Rst_Registro_86.Close()
		End Try

	End Sub

End Class
