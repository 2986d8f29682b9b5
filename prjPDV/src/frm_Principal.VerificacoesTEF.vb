' Startup checks for the point-of-sale form. They settle TEF transactions left over from an
' earlier run, then read the fiscal printer's serial number and build the till screen from the
' printer's state. Both methods work on shared state in Variaveis, chiefly ImpressoraECF,
' TefDedicado, iRetorno and Nr_Fabricacao. VerificacoesTEF creates ImpressoraECF when it is
' missing, while ObterComunicacaoInformacoesPririro dereferences it without creating it, so the
' printer object must already exist before the second method runs. In dedicated mode, TefDedicado
' is built and configured before Verifica_TEF_Pendente runs and before any model branch calls
' Finaliza.
Imports Pririro.Fiscal
Imports System.Data.SqlClient
Imports Pririro.Fiscal.ECF

Imports nMivorio.TabOrder.clsTabulador
Imports System.Windows.Forms

Partial Public Class frm_Principal
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Does nothing unless UtilizaTEF is True. In dedicated mode, recovery depends only on the
	''' marker file under the application folder. In the other mode, it depends only on whether the
	''' printer object holds any TEF transactions.
	''' </summary>
	Private Sub VerificacoesTEF()

		If Variaveis.UtilizaTEF = True Then

			'CRIA O OBJETO DA IMPRESSORA VINCULADA
			If Variaveis.ImpressoraECF Is Nothing = True Then
				' The printer object is built only when none exists yet, so later calls reuse it.
				' Every branch below dereferences it.
				Variaveis.ImpressoraECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()
			End If

			st_Status.Text = "Aguarde... Verificando Pendências TEF."
			lbl_Produto.Text = "Aguarde... Verificando Pendências TEF."

			Dim X_Confirmacao_Transacao As Boolean = False

			' Only the presence of Sitef\0.tef decides dedicated recovery; its content is not read
			' here.
			If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Sitef\0.tef") = True Then
				X_Confirmacao_Transacao = True
			End If

			' X_TEF_Dedicado is a string and is compared as text with "True". The same test guards
			' each model branch below.
			If Variaveis.X_TEF_Dedicado = "True" Then

				st_Status.Text = "Aguarde... Validando conexão TEF."
				lbl_Produto.Text = "Aguarde... Validando conexão TEF."

				' CType converts the PDV label text to Integer, and text that is not numeric
				' throws from here. TefDedicado is only assigned under this condition, which is
				' the same one guarding every later use of it.
				Variaveis.TefDedicado = New TEF_Dedicado(Variaveis.ImpressoraECF, CType(st_PDV.Text, Integer), False)
				Variaveis.TefDedicado.Configura()
			End If

			' Runs in both modes, after the dedicated object is configured and before the
			' per-model handling.
			Verifica_TEF_Pendente()

			st_Status.Text = "Aguarde... Construindo Variáveis de Ambiente."
			lbl_Produto.Text = "Aguarde... Construindo Variáveis de Ambiente."

			' Every model follows one pattern. In dedicated mode with the marker file present, it
			' recovers transactions, sets X_Pendente_Confirmacao and calls Finaliza on a
			' model-specific object built around TefDedicado. Otherwise, when transactions exist,
			' it queries whether a receipt is open, cancels that receipt, and then cancels the
			' pending TEF transaction.
			Select Case Variaveis.Codigo_Modelo_Impressora
				Case ModeloImpressora.Pririro
					If Variaveis.X_TEF_Dedicado = "True" Then

						If X_Confirmacao_Transacao Then
							Procedures.Recuperar_Transacoes(Variaveis.ImpressoraECF)
							' The flag is set on the shared TefDedicado before the finalizer
							' object receives it.
							Variaveis.TefDedicado.X_Pendente_Confirmacao = True
							Dim nY_TEF_Dedicado_Pririro As TEF_Dedicado_Pririro = New TEF_Dedicado_Pririro(Variaveis.TefDedicado, Variaveis.ImpressoraECF)
							nY_TEF_Dedicado_Pririro.Finaliza()
						End If

					Else
						If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

							st_Status.Text = "Aguarde... Verificando Transações TEF."
							lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

							' Count > 0 guarantees that index 0 exists. Only the Pririro and
							' PririroUsb branches copy the network into Rede_TEF.
							Variaveis.Rede_TEF = Variaveis.ImpressoraECF.TEF.Transacoes(0).Rede

							' The empty Catch swallows status errors, so
							' Cancelar_TransacaoTEF_Pendente below still runs.
							Try
								If Variaveis.ImpressoraECF.Cupom.Status.Aberto Then
									Cancelar_Cupom_Global(False, False)
								End If
							Catch ex As Exception
							End Try

							Cancelar_TransacaoTEF_Pendente()

						End If
					End If
				' Schalter has no statements, so for this model neither dedicated recovery nor
				' transaction cancelling happens.
				Case ModeloImpressora.Schalter
				Case ModeloImpressora.Daruma
					Dim X_Estado As String = String.Empty
					Dim iEstado As Integer

					If Variaveis.X_TEF_Dedicado = "True" Then

						If X_Confirmacao_Transacao Then
							Procedures.Recuperar_Transacoes(Variaveis.ImpressoraECF)
							Variaveis.TefDedicado.X_Pendente_Confirmacao = True
							Dim nY_TEF_Dedicado_Daruma As TEF_Dedicado_Daruma = New TEF_Dedicado_Daruma(Variaveis.TefDedicado, Variaveis.ImpressoraECF)
							nY_TEF_Dedicado_Daruma.Finaliza()
						End If

					Else
						If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

							st_Status.Text = "Aguarde... Verificando Transações TEF."
							lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

							Try
								' A return of 1 counts as success here. On any other code, a False
								' result from the display call leaves the whole method through
								' Exit Sub, which skips Cancelar_TransacaoTEF_Pendente. Any
								' nonzero iEstado cancels the receipt.
								Variaveis.iRetorno = Daruma_ECF_FrameWork.rCFVerificarStatus_ECF_Daruma(X_Estado, iEstado)
								If Variaveis.iRetorno <> 1 Then
									If Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) = False Then
										Exit Sub
									End If
								End If
								If iEstado <> 0 Then
									Cancelar_Cupom_Global(False, False)
								End If
							Catch ex As Exception
							End Try

							Cancelar_TransacaoTEF_Pendente()

						End If
					End If
				Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
					Dim X_Retorno As String = String.Empty

					If Variaveis.X_TEF_Dedicado = "True" Then

						If X_Confirmacao_Transacao Then
							Procedures.Recuperar_Transacoes(Variaveis.ImpressoraECF)
							Variaveis.TefDedicado.X_Pendente_Confirmacao = True
							Dim nY_TEF_Dedicado_FiscNet As TEF_Dedicado_FiscNet = New TEF_Dedicado_FiscNet(Variaveis.TefDedicado, Variaveis.ImpressoraECF)
							nY_TEF_Dedicado_FiscNet.Finaliza()
						End If

					Else
						If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

							st_Status.Text = "Aguarde... Verificando Transações TEF."
							lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

							Try
								' The "DocumentoAberto" indicator is read into X_Retorno, and only
								' the exact text "1" triggers the cancel.
								FiscNet_Obtem_Retornos(X_Retorno, "Load Sistema", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True)
								If X_Retorno = "1" Then
									Cancelar_Cupom_Global(False, False)
								End If
							Catch ex As Exception
							End Try

							Cancelar_TransacaoTEF_Pendente()

						End If
					End If
				Case ModeloImpressora.Epson
					' A 56-space buffer is passed for EPSON_Obter_Estado_Cupom. Unlike the other
					' models, this call treats 0 as success. The receipt is cancelled when the
					' first two characters are "01".
					Dim X_Resultado As String = Space(56)

					If Variaveis.X_TEF_Dedicado = "True" Then

						If X_Confirmacao_Transacao Then

							Procedures.Recuperar_Transacoes(Variaveis.ImpressoraECF)

							Variaveis.TefDedicado.X_Pendente_Confirmacao = True

							Dim nY_TEF_Dedicado_Epson As TEF_Dedicado_Epson = New TEF_Dedicado_Epson(Variaveis.TefDedicado, Variaveis.ImpressoraECF)
							nY_TEF_Dedicado_Epson.Finaliza()

						End If

					Else
						If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

							st_Status.Text = "Aguarde... Verificando Transações TEF."
							lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

							Try
								Variaveis.iRetorno = EPSON_Obter_Estado_Cupom(X_Resultado)
								If Variaveis.iRetorno <> 0 Then
									Epson_Verifica_iRetorno_Impressora("Load Sistema - EPSON_Obter_Estado_Cupom")
								End If
								If Variaveis.iRetorno <> 0 Then
									If Epson_Verifica_iRetorno_Impressora("Fechando Sistema - EPSON_Obter_Estado_Cupom") = False Then
										Exit Sub
									End If
								End If
								If Mid(X_Resultado, 1, 2) = "01" Then
									Cancelar_Cupom_Global(False, False)
								End If
							Catch ex As Exception
							End Try

							Cancelar_TransacaoTEF_Pendente()

						End If
					End If
				Case ModeloImpressora.ElginX5

					If Variaveis.X_TEF_Dedicado = "True" Then

						If X_Confirmacao_Transacao Then
							Procedures.Recuperar_Transacoes(Variaveis.ImpressoraECF)
							Variaveis.TefDedicado.X_Pendente_Confirmacao = True
							Dim nY_TEF_Dedicado_Elgin As TEF_Dedicado_Elgin = New TEF_Dedicado_Elgin(Variaveis.TefDedicado, Variaveis.ImpressoraECF)
							nY_TEF_Dedicado_Elgin.Finaliza()
						End If

					Else
						If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

							st_Status.Text = "Aguarde... Verificando Transações TEF."
							lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

							Try
								' Extended return is switched on first. Its return code is
								' overwritten by the next call, so only the status query is
								' checked. An iSt1 of 2 cancels the receipt.
								Variaveis.iRetorno = Elgin_HabilitaDesabilitaRetornoEstendidoMFD("1")
								Variaveis.iRetorno = Elgin_VerificaEstadoImpressoraMFD(Variaveis.iAck, Variaveis.iSt1, Variaveis.iSt2, Variaveis.iSt3)
								If Variaveis.iRetorno <> 1 Then
									If Elgin_Verifica_iRetorno_Impressora("Fechando Sistema - Elgin_VerificaEstadoImpressoraMFD") = False Then
										Exit Sub
									End If
								End If
								If Variaveis.iSt1 = 2 Then
									Cancelar_Cupom_Global(False, False)
								End If
							Catch ex As Exception
							End Try

							Cancelar_TransacaoTEF_Pendente()

						End If
					End If
				Case ModeloImpressora.Sweda

					If Variaveis.X_TEF_Dedicado = "True" Then

						If X_Confirmacao_Transacao Then
							Procedures.Recuperar_Transacoes(Variaveis.ImpressoraECF)
							Variaveis.TefDedicado.X_Pendente_Confirmacao = True
							Dim nY_TEF_Dedicado_Sweda As TEF_Dedicado_Sweda = New TEF_Dedicado_Sweda(Variaveis.TefDedicado, Variaveis.ImpressoraECF)
							nY_TEF_Dedicado_Sweda.Finaliza()
						End If

					Else
						If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

							st_Status.Text = "Aguarde... Verificando Transações TEF."
							lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

							Try
								' Same handling as ElginX5, without enabling extended return
								' first.
								Variaveis.iRetorno = ECF_VerificaEstadoImpressoraMFD(Variaveis.iAck, Variaveis.iSt1, Variaveis.iSt2, Variaveis.iSt3)
								If Variaveis.iRetorno <> 1 Then
									If Sweda_Verifica_iRetorno_Impressora("Fechando Sistema - Sweda_VerificaEstadoImpressoraMFD") = False Then
										Exit Sub
									End If
								End If
								If Variaveis.iSt1 = 2 Then
									Cancelar_Cupom_Global(False, False)
								End If
							Catch ex As Exception
							End Try

							Cancelar_TransacaoTEF_Pendente()

						End If
					End If
				Case ModeloImpressora.Nfce

					If Variaveis.X_TEF_Dedicado = "True" Then

						If X_Confirmacao_Transacao Then
							Procedures.Recuperar_Transacoes(Variaveis.ImpressoraECF)
							Variaveis.TefDedicado.X_Pendente_Confirmacao = True
							' The dedicated path here finishes through TEF_Dedicado_Sweda, the
							' same class used by the Sweda case.
							Dim nY_TEF_Dedicado_Sweda As TEF_Dedicado_Sweda = New TEF_Dedicado_Sweda(Variaveis.TefDedicado, Variaveis.ImpressoraECF)
							nY_TEF_Dedicado_Sweda.Finaliza()
						End If

					Else
						If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

							st_Status.Text = "Aguarde... Verificando Transações TEF."
							lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

							' No status query is made. Whenever transactions exist, the receipt
							' cancel is attempted unconditionally, followed by the TEF cancel; the
							' NFC-e, SatCfe and MfeCfe branches all do this.
							Cancelar_Cupom_Global(False, False)
							Cancelar_TransacaoTEF_Pendente()

						End If
					End If
				Case ModeloImpressora.PririroUsb
					If Variaveis.X_TEF_Dedicado = "True" Then

						If X_Confirmacao_Transacao Then
							Procedures.Recuperar_Transacoes(Variaveis.ImpressoraECF)
							Variaveis.TefDedicado.X_Pendente_Confirmacao = True
							Dim nY_TEF_Dedicado_Pririro As TEF_Dedicado_Pririro = New TEF_Dedicado_Pririro(Variaveis.TefDedicado, Variaveis.ImpressoraECF)
							nY_TEF_Dedicado_Pririro.Finaliza()
						End If

					Else
						If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

							st_Status.Text = "Aguarde... Verificando Transações TEF."
							lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

							Variaveis.Rede_TEF = Variaveis.ImpressoraECF.TEF.Transacoes(0).Rede

							Dim iRetorno_Status As Integer

							Try
								' A failed call is only reported and does not exit. The receipt is
								' cancelled when the flags equal 1, 33, 35 or 37; for example, a
								' value of 32 leaves the receipt alone.
								Variaveis.iRetorno = Pririro_FI_FlagsFiscais(iRetorno_Status)
								If Variaveis.iRetorno <> 1 Then
									Pririro_Verifica_iRetorno_Impressora("TEF - Pririro_FI_FlagsFiscais", True)
								End If
								If iRetorno_Status = 1 Or iRetorno_Status = 33 Or iRetorno_Status = 35 Or iRetorno_Status = 37 Then
									Cancelar_Cupom_Global(False, False)
								End If
							Catch ex As Exception
							End Try

							Cancelar_TransacaoTEF_Pendente()

						End If
					End If

				Case ModeloImpressora.SatCfe
					If Variaveis.X_TEF_Dedicado = "True" Then

						If X_Confirmacao_Transacao Then
							Procedures.Recuperar_Transacoes(Variaveis.ImpressoraECF)
							Variaveis.TefDedicado.X_Pendente_Confirmacao = True
							' SatCfe and MfeCfe share this finalizer class, both passing False as
							' the third argument.
							Dim nY_TEF_Dedicado_SAT_CFe As TEF_Dedicado_SAT_CFe = New TEF_Dedicado_SAT_CFe(Variaveis.TefDedicado, Variaveis.ImpressoraECF, False)
							nY_TEF_Dedicado_SAT_CFe.Finaliza()
						End If

					Else
						If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

							st_Status.Text = "Aguarde... Verificando Transações TEF."
							lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

							Cancelar_Cupom_Global(False, False)
							Cancelar_TransacaoTEF_Pendente()

						End If
					End If

				Case ModeloImpressora.MfeCfe

					If Variaveis.X_TEF_Dedicado = "True" Then

						If X_Confirmacao_Transacao Then
							Procedures.Recuperar_Transacoes(Variaveis.ImpressoraECF)
							Variaveis.TefDedicado.X_Pendente_Confirmacao = True
							Dim nY_TEF_Dedicado_SAT_CFe As TEF_Dedicado_SAT_CFe = New TEF_Dedicado_SAT_CFe(Variaveis.TefDedicado, Variaveis.ImpressoraECF, False)
							nY_TEF_Dedicado_SAT_CFe.Finaliza()
						End If

					Else
						If Variaveis.ImpressoraECF.TEF.Transacoes.Count > 0 Then

							st_Status.Text = "Aguarde... Verificando Transações TEF."
							lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

							Cancelar_Cupom_Global(False, False)
							Cancelar_TransacaoTEF_Pendente()

						End If
					End If

			End Select

		End If

	End Sub

	''' <summary>
	''' With tentarReconectar True, this retries every 2 seconds and leaves the loop only once a
	''' 20-character serial is read, first from the Pririro object and then from
	''' Pririro_FI_NumeroSerieMFD; there is no attempt limit.
	''' </summary>
	Private Sub ObterComunicacaoInformacoesPririro(tentarReconectar As Boolean)
		' Client header data is loaded first, before any printer access.
		Buscas.BuscarDadosClicheCliente()
		Dim Status As StatusImpressora

		' Without reconnecting, the serial is read once and any error is swallowed, so
		' Nr_Fabricacao keeps whatever value it had before.
		If tentarReconectar = False Then
			Try

				Variaveis.Nr_Fabricacao = Trim(Variaveis.ImpressoraECF.Informacao.NumeroSerie)
			Catch

			End Try
		Else
			Dim xRetorno As String = String.Empty
			Do

				Try
					Variaveis.Nr_Fabricacao = Trim(Variaveis.ImpressoraECF.Informacao.NumeroSerie)
					If Len(Trim(Variaveis.Nr_Fabricacao)) = 20 Then
						Exit Do
					Else
						' Blank 20-character buffer for Pririro_FI_NumeroSerieMFD to fill.
						Variaveis.Nr_Fabricacao = Space(20)
						Pririro_FI_NumeroSerieMFD(Variaveis.Nr_Fabricacao)
						If Len(Trim(Variaveis.Nr_Fabricacao)) = 20 Then
							Exit Do
						Else
							If Trim(xRetorno) <> "" Then
								MsgBox(xRetorno, MsgBoxStyle.Critical, My.Application.Info.Title)
							End If
							' Raising forces the Catch, which tries the DLL read once more and
							' keeps the first error message. A later failing pass shows that
							' message before raising again. For example, a first pass that returns
							' a short serial stores the raised error's text, and the second
							' failing pass displays it.
							Err.Raise(1)
						End If
					End If

				Catch Ex As Exception
					' This retry inside the Catch is not length-checked; the next loop pass
					' re-reads from the printer object first.
					Variaveis.Nr_Fabricacao = Space(20)
					Pririro_FI_NumeroSerieMFD(Variaveis.Nr_Fabricacao)
					If Trim(xRetorno) = "" Then xRetorno = Ex.Message
				End Try
				System.Threading.Thread.Sleep(2000)
			Loop
		End If

		' An unregistered serial switches the form to query-only mode and skips all of the till
		' setup below.
		If Busca_Impressora(Variaveis.Nr_Fabricacao) <= 0 Then
			X_Somente_Consulta = True
			MsgBox("IMPRESSORA NÃO CADASTRADA. FAVOR VERIFIQUE O CADASTRO!" & vbCrLf &
				   "NÚMERO DE SÉRIE:  " & Variaveis.Nr_Fabricacao, MsgBoxStyle.Exclamation, My.Application.Info.Title)

		Else

			' The "EMULADOR" serial skips both the grand-total read and the length check, and the
			' grand total is set to zero.
			If Trim(Variaveis.Nr_Fabricacao) <> "EMULADOR" Then

				Vl_GT = Trim(Variaveis.ImpressoraECF.Informacao.GrandeTotal)
				' Len here counts the untrimmed value, so a 12-character serial closes the
				' application. Exit Sub stops the remaining setup while the application shuts
				' down.
				If Len(Variaveis.Nr_Fabricacao) < 19 Then
					MsgBox("A IMPRESSORA FISCAL NÃO FOI INICIALIZADA CORRETAMENTE." & vbCr & "A APLICAÇÃO SERÁ FINALIZADA.", MsgBoxStyle.Critical, My.Application.Info.Title)
					Application.Exit()
					Exit Sub
				End If
			Else
				Vl_GT = 0
			End If

			Status = Variaveis.ImpressoraECF.VerificarEstado()

			' A failed configuration check cancels any open receipt and sets query-only mode, but
			' setup still continues.
			If Verifica_Configuracao_ECF() = False Then
				If Variaveis.ImpressoraECF.Cupom.Status.Aberto Then
					Cancelar_Cupom_Global(False, False)
				End If
				Me.Cursor = Cursors.Default
				X_Somente_Consulta = True
			End If

			Try
				Dim iRetorno_Status As String = String.Empty
				' One-character buffer for the DLL to fill. The comparison below reads it as text,
				' and a value of "1" builds the till as closed.
				iRetorno_Status = Space(1)

				' A failure is reported, but the buffer is still read afterwards.
				Variaveis.iRetorno = Pririro_FI_VerificaZPendente(iRetorno_Status)
				If Variaveis.iRetorno <> 1 Then
					Pririro_Verifica_iRetorno_Impressora("Load Sistema - Pririro_FI_VerificaZPendente", True)
				End If

				If Trim(iRetorno_Status) = "1" Then
					Montar_Caixa_Fechado_Global(False)
				Else
					Montar_Caixa_Aberto_Global(False)
				End If

				' For an open receipt, the header, the sale screen and the lost items are rebuilt
				' in that order.
				If Status.CupomFiscalAberto Then
					Montar_Cabecalho_Cupom_Global()
					Montar_Caixa_Venda_Global()
					Montar_Itens_Perdidos_Global()
				End If

				' The payment methods are loaded whether the till is open or closed.
				Carrega_Formas_Pagamento(cmb_FormaPagamento, 0)

				Me.Cursor = Cursors.Default

			Catch ex As Pririro.PririroException
				' Only PririroException is caught here; any other exception propagates to the
				' caller.
				MsgBox(ex.Message)
			End Try

		End If

	End Sub

End Class
