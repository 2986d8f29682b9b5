' Manages the item screen of an "other notes" form: it sets which buttons and fields are enabled
' for new, edit and save/cancel states, and it handles the report, edit, cancel and delete
' actions. Controla_Botoes is the hub. Alterar calls it with 3, Cancelar calls it with 1 for an
' unsaved item, and command 4 takes a snapshot of the screen and compares it with the previous
' snapshot for Grava_Vetor_Dados_Tela. A numeric lbl_ID marks an item already stored, and the
' actions branch on it. Excluir removes the item's dependent rows and then the item row, then
' calls Zerar_Valores_Rateio to clear the header's apportioned freight values. Permissions come
' from TbPermissoes, and header data is read from and written to frm_Outras_Notas.
Imports System.Data.SqlClient
Imports MRG.Controls.UI
Imports Mivorio.Empresarial.Bibliotecas
Imports System.Math

Partial Public Class frm_Outras_Notas_Itens
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Command 1 prepares a new item, 3 prepares editing and 4 is for after a save or cancel. Any
	''' other value skips the Select, but the total-value rule at the end still runs.
	''' </summary>
	Private Sub Controla_Botoes(ByVal Comando As Byte)
		' 1 - Habilita e Desabilita para Novo
		' 3 - Habilita e Desabilita para Editar
		' 4 - Ao Salvar ou Cancelar
		Try
			st_Status.Text = "Aguarde... Configurando Menu."
			System.Windows.Forms.Application.DoEvents()
			Me.Tag = ""
			' When the user lacks all three permissions, every field is locked and Comando is
			' ignored, so the screen can only be viewed.
			If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
				Call Habilita_Campo(2, Me)
				btn_Novo.Enabled = False
				btn_Salvar.Enabled = False
				btn_Editar.Enabled = False
				btn_Excluir.Enabled = False
			Else
				Select Case Comando
					Case 1 ' botoes setados para Novo
						If TbPermissoes.Fields("X_INCLUIR").Value = True Then
							Call Habilita_Campo(1, Me)
							btn_Salvar.Enabled = True
							btn_Excluir.Enabled = True
						Else
							Call Habilita_Campo(2, Me)
							btn_Salvar.Enabled = False
							btn_Excluir.Enabled = False
						End If

						Call Configura_Campos(Me)

						' ReDim(0) leaves one element in each array. Command 4 then sees Length =
						' 1, which is not greater than 1, so the first save of a new item writes
						' no change record.
						ReDim Vetor_Dados_Atual(0)
						ReDim Vetor_Dados_Anterior(0)

						X_Produto_Promocao = False
						Promocao = Nothing
						Ds_Mensagem_Promocao = ""

						btn_Novo.Enabled = False
						btn_Editar.Enabled = False
						btn_Cancelar.Enabled = True

						If txt_Produto.Enabled Then txt_Produto.Focus()

						Get_Vendedor_Cliente()

						'2021_06_11
						txt_Aliquota_ICMS.Enabled = True
						lab_Aliquota_ICMS.Enabled = True

						' Unit conversion is offered only when Cod_Operacao is 1. Every other
						' operation disables all four conversion controls.
						If Cod_Operacao <> 1 Then
							txt_Unidade_Conversao.Enabled = False
							lbl_Unidade_Conversao.Enabled = False
							lab_Unidade_Conversao.Enabled = False
							btn_Unidade_Conversao.Enabled = False
						Else
							txt_Unidade_Conversao.Enabled = True
							lbl_Unidade_Conversao.Enabled = True
							lab_Unidade_Conversao.Enabled = True
							btn_Unidade_Conversao.Enabled = True
						End If

						lbl_VlCusto_Unitario_PreCalculo.Visible = False
						lbl_VlCusto_Unitario_PreCalculo.Tag = Nothing
						txt_Motivo_VlUnitario.Visible = False
						lab_Motivo_VlUnitario.Visible = False

						If Usa_Controle_por_Lote = 1 Then
							txt_Lote.Enabled = True
							lbl_Lote.Enabled = True
							btn_Lote.Enabled = True
							lkb_Lote.Enabled = True
						Else
							txt_Lote.Enabled = False
							lbl_Lote.Enabled = False
							btn_Lote.Enabled = False
							lkb_Lote.Enabled = False
						End If

						If Usa_Controle_por_Almoxarifado = 1 Then
							If X_Permitir_Usuario_Almoxarifado = True Then
								txt_Almoxarifado.Enabled = True
								lbl_Almoxarifado.Enabled = True
								btn_Almoxarifado.Enabled = True
								lab_Almoxarifado.Enabled = True
							Else
								txt_Almoxarifado.Enabled = False
								lbl_Almoxarifado.Enabled = False
								btn_Almoxarifado.Enabled = False
								lab_Almoxarifado.Enabled = False
							End If
						Else
							txt_Almoxarifado.Enabled = False
							lbl_Almoxarifado.Enabled = False
							btn_Almoxarifado.Enabled = False
							lab_Almoxarifado.Enabled = False
						End If

						' The default warehouse is filled in even when the warehouse fields were
						' just disabled, so a new item still carries it.
						If IsNumeric(Cod_Almoxarifado_Padrao) = True Then
							txt_Almoxarifado.Text = Cod_Almoxarifado_Padrao
							lbl_Almoxarifado.Text = Ds_Almoxarifado_Padrao
						End If

						Nr_Fator_Conversao = 0

						Call Formata_Campos()

						Call Carrega_Dados_Cabecalho()

						' With Codigo_Usuario = 0 the per-user rights below are skipped. CME keeps
						' whatever Habilita_Campo and Configura_Campos set, and ICMS stays enabled
						' from the lines above.
						If Codigo_Usuario <> 0 Then '2022_11_04 Parametros de Acesso
							If X_Altera_CME = True Then
								lkb_CME.Enabled = True
							Else
								lkb_CME.Enabled = False
							End If
							If X_Altera_CME = True Then
								txt_CME.Enabled = True
							Else
								txt_CME.Enabled = False
							End If
							If X_Altera_CME = True Then
								btn_CME.Enabled = True
							Else
								btn_CME.Enabled = False
							End If
							If X_Altera_ICMS = True Then
								txt_Aliquota_ICMS.Enabled = True
							Else
								txt_Aliquota_ICMS.Enabled = False
							End If
							If X_Altera_ICMS = True Then
								lab_Aliquota_ICMS.Enabled = True
							Else
								lab_Aliquota_ICMS.Enabled = False
							End If
						End If

						frm_Principal.ErrorProvider.Clear()
						txt_DescCampo = ""

					' Without X_ALTERAR this case changes nothing, and the form keeps its previous
					' button state.
					Case 3 ' botoes setados para Editar
						If TbPermissoes.Fields("X_ALTERAR").Value = True Then
							Call Habilita_Campo(1, Me)
							btn_Salvar.Enabled = True
							btn_Editar.Enabled = False

							Call Configura_Campos(Me)

							If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
								btn_Excluir.Enabled = True
							Else
								btn_Excluir.Enabled = False
							End If
							btn_Cancelar.Enabled = True

							If Usa_Controle_por_Lote = 1 Then
								txt_Lote.Enabled = True
								lbl_Lote.Enabled = True
								btn_Lote.Enabled = True
								lkb_Lote.Enabled = True
							Else
								txt_Lote.Enabled = False
								lbl_Lote.Enabled = False
								btn_Lote.Enabled = False
								lkb_Lote.Enabled = False
							End If

							If Usa_Controle_por_Almoxarifado = 1 Then
								If X_Permitir_Usuario_Almoxarifado = True Then
									txt_Almoxarifado.Enabled = True
									lbl_Almoxarifado.Enabled = True
									btn_Almoxarifado.Enabled = True
									lab_Almoxarifado.Enabled = True
								Else
									txt_Almoxarifado.Enabled = False
									lbl_Almoxarifado.Enabled = False
									btn_Almoxarifado.Enabled = False
									lab_Almoxarifado.Enabled = False
								End If
							Else
								txt_Almoxarifado.Enabled = False
								lbl_Almoxarifado.Enabled = False
								btn_Almoxarifado.Enabled = False
								lab_Almoxarifado.Enabled = False
							End If

							If Cod_Operacao <> 1 Then
								txt_Unidade_Conversao.Enabled = False
								lbl_Unidade_Conversao.Enabled = False
								lab_Unidade_Conversao.Enabled = False
								btn_Unidade_Conversao.Enabled = False
							Else
								txt_Unidade_Conversao.Enabled = True
								lbl_Unidade_Conversao.Enabled = True
								lab_Unidade_Conversao.Enabled = True
								btn_Unidade_Conversao.Enabled = True
							End If

							' These run before the per-user block, so when Codigo_Usuario <> 0,
							' X_Altera_ICMS overrides whatever Bloqueia_Aliquota_ICMS set on
							' txt_Aliquota_ICMS.
							Call Bloqueia_Aliquota_ICMS()

							Call Bloqueia_Aliquota_Funrural()

							If Codigo_Usuario <> 0 Then '2022_11_04 Parametros de Acesso
								If X_Altera_CME = True Then
									lkb_CME.Enabled = True
								Else
									lkb_CME.Enabled = False
								End If
								If X_Altera_CME = True Then
									txt_CME.Enabled = True
								Else
									txt_CME.Enabled = False
								End If
								If X_Altera_CME = True Then
									btn_CME.Enabled = True
								Else
									btn_CME.Enabled = False
								End If
								If X_Altera_ICMS = True Then
									txt_Aliquota_ICMS.Enabled = True
								Else
									txt_Aliquota_ICMS.Enabled = False
								End If
								If X_Altera_ICMS = True Then
									lab_Aliquota_ICMS.Enabled = True
								Else
									lab_Aliquota_ICMS.Enabled = False
								End If
							End If

						End If

					' After a save or cancel, fields are locked. Novo and Editar follow the insert
					' and update rights, and Salvar, Excluir and Cancelar are always disabled.
					Case 4 ' Botoes setados para cancelar ou salvar
						Call Habilita_Campo(2, Me)
						If TbPermissoes.Fields("X_INCLUIR").Value = True Then
							btn_Novo.Enabled = True
						Else
							btn_Novo.Enabled = False
						End If
						btn_Salvar.Enabled = False
						If TbPermissoes.Fields("X_ALTERAR").Value = True Then
							btn_Editar.Enabled = True
						Else
							btn_Editar.Enabled = False
						End If
						btn_Excluir.Enabled = False
						btn_Cancelar.Enabled = False
						' When a conversion unit code is present, the converted quantity and unit
						' value are appended to the label text.
						If IsNumeric(txt_Unidade_Conversao.Text) = True Then
							lbl_Unidade_Conversao.Text = lbl_Unidade_Conversao.Text + " Qtde Convert.: " + lbl_NrQuantidade_Convertida.Text + "  Vl. Convert.: " + lbl_VlUnitario_Convertido.Text + "  "
						End If

						' A non-numeric cost is normalised to "0" so CDbl cannot fail. For
						' example, "12,50" makes the label visible, while "" becomes "0" and hides
						' it.
						If IsNumeric(lbl_VlCusto_Unitario_PreCalculo.Text) = False Then lbl_VlCusto_Unitario_PreCalculo.Text = "0"
						lbl_VlCusto_Unitario_PreCalculo.Tag = Nothing

						If CDbl(lbl_VlCusto_Unitario_PreCalculo.Text) > 0 Then
							lbl_VlCusto_Unitario_PreCalculo.Visible = True
						Else
							lbl_VlCusto_Unitario_PreCalculo.Visible = False
						End If

						' The promotion lookup runs only for exit notes. It refreshes
						' X_Produto_Promocao, the message, the maximum discount and Promocao for
						' the current product.
						If frm_Outras_Notas.lbl_Operacao.Text = "SAÍDA" Then
							Call Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Outras_Notas.txt_FrPagto.Text, frm_Outras_Notas.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, False, Promocao)
						End If

						frm_Principal.ErrorProvider.Clear()

						' The current screen values are compared with the previous snapshot, and
						' changes are written only when that snapshot came from a loaded record
						' (more than one element). The current snapshot then becomes the baseline
						' for the next comparison.
						Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
						If Vetor_Dados_Anterior.Length > 1 Then
							Call Grava_Vetor_Dados_Tela(Me, "TBL_NOTAS_EMITIDAS_ITENS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
						End If
						Vetor_Dados_Anterior = Vetor_Dados_Atual
				End Select
			End If

			' This runs for every command, including the no-permission path. Finalidade 1 locks
			' the item total, but X_Altera_Valor_Total_Item reopens it regardless.
			If frm_Outras_Notas.txt_Finalidade_NFe.Text = 1 Then
				ed_VlTotal.Enabled = False
			Else
				ed_VlTotal.Enabled = True
			End If

			If X_Altera_Valor_Total_Item = True Then
				ed_VlTotal.Enabled = True
			End If

			st_Status.Text = "Pronto."
		Catch ex As Exception
			' On an error, the controls changed before the failing line keep their new state.
			Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try
	End Sub

	''' <summary>
	''' Before the report, an unsaved item is saved first, and the method stops if it still has no
	''' ID. A stored item that is being edited, shown by btn_Editar being off, is saved only if the
	''' user agrees. Here 36 means Yes/No buttons with a question icon.
	''' </summary>
	Private Sub Relatorio()

		Try

			If IsNumeric(lbl_ID.Text) = False Then
				Call Gravar(0)
				If IsNumeric(lbl_ID.Text) = False Then Exit Sub
			Else
				If TbPermissoes.Fields("X_ALTERAR").Value = True Then
					If btn_Editar.Enabled = False Then
						If MsgBox("Salvar Registro?", 36, My.Application.Info.Title) = vbYes Then
							Call Gravar(0)
						End If
					End If
				End If
			End If

			st_Status.Text = "Aguarde... Configurando Relatório."
			System.Windows.Forms.Application.DoEvents()

			'** Chama Tela de Configurações de Impressão (SETUP)
			Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

			' The report filter limits output to the current note's CD_NOTA, taken from ed_Nota.
			Ds_Formula_Relatorio = "{SRE_NOTAS_EMITIDAS.CD_NOTA} = " + ed_Nota.Text

		Catch ex As Exception
			Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try
	End Sub

	''' <summary>
	''' Edit mode is entered only after every guard passes, in this order: document type, note
	''' status, automatic document type, cancelled NF-e, denied NF-e, the edit button, then the day
	''' limit.
	''' </summary>
	Private Sub Alterar()

		Try

			If X_Bloquear_Edicao_Dados = True Then
				MsgBox("Tipo de Documento não Permite Edição de Dados!" + vbCrLf + "Verifique as Configurações." + vbCrLf + "[Menu / Faturamento / Cadastros / Tipo de Documento]", vbExclamation + vbOKOnly, My.Application.Info.Title)
				Exit Sub
			End If

			' Status 2 or 99 means the note is finalised or invoiced, so its items are read-only.
			If frm_Outras_Notas.ed_Status.Text = 2 Or frm_Outras_Notas.ed_Status.Text = 99 Then
				MsgBox("Atenção... Nota Fiscal Nr. " + ed_Documento.Text + " FINALIZADA OU FATURADA." + Chr(13) + "IMPOSSÍVEL FAZER ALTERAÇÕES.", vbExclamation + vbOKOnly, My.Application.Info.Title)
				Exit Sub
			End If

			'LANÇAMENTO GERADO AUTOMATICAMENTE PARA NÃO MOVIMENTAR E NEM ALTERAR E GERAR DUPLICIDADE
			If frm_Outras_Notas.txt_TipoDoc.Text = 1 Or frm_Outras_Notas.txt_TipoDoc.Text = 3 Then
				MsgBox("Atenção... Você não pode Alterar. Lançamento Gerado Automático. Se estiver tudo certo emita a Nota." + Chr(13) + "IMPOSSÍVEL FAZER ALTERAÇÕES.", vbExclamation + vbOKOnly, My.Application.Info.Title)
				Exit Sub
			End If

			' Only the first three characters of the NF-e status are compared. For example, "101
			' ..." yields "101" and is rejected as cancelled.
			If Mid(frm_Outras_Notas.ed_Status_NFE.Text, 1, 3) = "101" Then
				MsgBox("Atenção... NF-e Nr. " + ed_Documento.Text + " CANCELADA." + Chr(13) + "IMPOSSÍVEL FAZER ALTERAÇÕES.", vbExclamation + vbOKOnly, My.Application.Info.Title)
				Exit Sub
			End If

			If Mid(frm_Outras_Notas.ed_Status_NFE.Text, 1, 3) = "301" Or Mid(frm_Outras_Notas.ed_Status_NFE.Text, 1, 3) = "302" Then
				MsgBox("Atenção... NF-e Nr. " + ed_Documento.Text + " DENEGADA." + Chr(13) + "IMPOSSÍVEL FAZER ALTERAÇÕES.", vbExclamation + vbOKOnly, My.Application.Info.Title)
				Exit Sub
			End If

			' A disabled edit button means the form is already in edit mode or the user has no
			' update right, so nothing happens.
			If btn_Editar.Enabled = False Then Exit Sub

			If Verifica_Dias_Alterar_Dados(Me, ed_DtCadastro.Text) = False Then Exit Sub

			' Command 3 enables the fields, and the focus is then moved to the product.
			Call Controla_Botoes(3)

			If txt_Produto.Enabled Then txt_Produto.Focus()

			st_Status.Text = "Pronto."
		Catch ex As Exception
			Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try
	End Sub

	''' <summary>
	''' A stored item is reloaded by its item code, discarding edits. An unsaved one is cleared with
	''' Type_Cast and returned to the new-item state.
	''' </summary>
	Private Sub Cancelar()
		Try
			If IsNumeric(lbl_ID.Text) = True Then
				Codigo_Pesquisado = ed_Item.Text
				Call Localizar()
			Else
				Call Type_Cast(Me)
				Call Controla_Botoes(1)
			End If
		Catch ex As Exception
			Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try
	End Sub

	Private Sub Excluir()
		Try
			' This is the same gate the button uses, so keyboard or menu paths cannot delete while
			' the button is off.
			If btn_Excluir.Enabled = False Then Exit Sub

			st_Status.Text = "Aguarde... Excluíndo Dados."
			Application.DoEvents()

			' For a stored item, the imported documents, serial numbers, import declarations and
			' their additions, and export rows are removed before the item row itself. The
			' imported-documents table keys on CD_ITEM, while the others use CD_ITEM_NF.
			If IsNumeric(lbl_ID.Text) = True Then
				If MsgBox("Confirma Exclusão do Item : " + lbl_Produto.Text + "?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
					Exit Sub
				Else
					Call Loading_Inicia()

					Call Deleta_Dados("TBL_NOTAS_EMITIDAS_DOCUMENTOS_IMPORTADOS", "(CD_NOTA = " & CLng(ed_Nota.Text) & ") AND (CD_ITEM = " & CLng(ed_Item.Text) & ")")

					Call Deleta_Dados("TBL_NOTAS_EMITIDAS_ITENS_NUMEROS_SERIE", "CD_NOTA = " & CLng(ed_Nota.Text) & " AND CD_ITEM_NF = " & CLng(ed_Item.Text))

					Call Deleta_Dados("TBL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO", "CD_NOTA = " & CLng(ed_Nota.Text) & " AND CD_ITEM_NF = " & CLng(ed_Item.Text))

					Call Deleta_Dados("TBL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO_ADICOES", "CD_NOTA = " & CLng(ed_Nota.Text) & " AND CD_ITEM_NF = " & CLng(ed_Item.Text))

					Call Deleta_Dados("TBL_NOTAS_EMITIDAS_ITENS_EXPORTACAO", "CD_NOTA = " & CLng(ed_Nota.Text) & " AND CD_ITEM_NF = " & CLng(ed_Item.Text))

					Call Deleta_Dados("TBL_NOTAS_EMITIDAS_ITENS", "(CD_NOTA = " & CLng(ed_Nota.Text) & ") AND (CD_ITEM = " & CLng(ed_Item.Text) & ")")

					' Passing False clears the apportioned header values without asking, because
					' removing an item invalidates the previous apportionment.
					Call Zerar_Valores_Rateio(False)

					' Linha_Atual is decremented to account for the removed item before
					' Atualiza_Item runs.
					Linha_Atual = Linha_Atual - 1

					Call Atualiza_Item()

				End If
			Else
				' For an unsaved item only a confirmation is asked. Answering Yes falls through to
				' the same totals refresh and new-item reset.
				If MsgBox("Cancelar Cadastro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub
			End If

			' Totals are recalculated and a fresh item started whether a stored row was deleted or
			' an unsaved entry was discarded.
			Call Carrega_Totais_Itens()

			Call Novo(2)

			If txt_Produto.Enabled Then txt_Produto.Focus()

			st_Status.Text = "Pronto."

		Catch ex As Exception
			Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try
	End Sub

	''' <summary>
	''' Returns False only when the user declines the prompt. When Verifica_Frete is False nothing
	''' changes and the result is True. After an exception it keeps the value set before the
	''' failure.
	''' </summary>
	Private Function Zerar_Valores_Rateio(ByVal X_Mensagem As Boolean) As Boolean

		Zerar_Valores_Rateio = True

		Try

			If Verifica_Frete() = True Then

				' The prompt appears only when X_Mensagem is True. Callers passing False, such as
				' Excluir, get the reset unconditionally.
				If X_Mensagem = True Then
					If MsgBox("Os Valores de Frete, Valor de Outras e Seguro serão Apagados devido o Calculo do Rateio?" + Chr(13) + "Confirma Operação?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
						Zerar_Valores_Rateio = False
					End If
				End If

				If Zerar_Valores_Rateio = True Then

					' Frete, FreteAP, Seguro, Outras, Desconto and the additional amount to
					' apportion are all zeroed on the note header row, before its MD5 is recorded.
					ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_FRETE = 0, VL_FRETEAP = 0, VL_SEGURO = 0, VL_OUTRAS = 0, VL_DESCONTO = 0, VL_TOTAL_ADICIONAL_RATEAR = 0 WHERE CD_NOTA = " & CLng(ed_Nota.Text))

					' Chama MD5 para gravar registro em questão, passando o Titulo e o Código do registro
					Call GravarMD5(String.Format("CD_NOTA = {0}", ed_Nota.Text), "TBL_NOTAS_EMITIDAS", "")

					' The on-screen header fields are set to match the zeroed database values,
					' using the comma decimal format the form displays.
					frm_Outras_Notas.txt_VlFrete_NF.Text = "0,00"
					frm_Outras_Notas.txt_VlOutras.Text = "0,00"
					frm_Outras_Notas.txt_VlSeguro.Text = "0,00"
					frm_Outras_Notas.txt_VlDesconto.Text = "0,00"
					frm_Outras_Notas.txt_VlFrete_Conhecimento.Text = "0,00"
					frm_Outras_Notas.txt_VlAdicionalUnitario.Text = "0,00"

				End If

			End If

		Catch ex As Exception
			Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try

	End Function

End Class
