' Sets up the counter-quote form's item area: it applies branch decimal settings to the item grid,
' renumbers a saved quote's items and services, aligns grid headers, and switches the item editing
' controls by user permission and mode. Carrega_Configuracoes_Filial reads the branch row into
' form fields such as the decimal counts and the default warehouse, and then turns those counts
' into grid column formats. Atualiza_Item reopens one ADO Recordset twice, first for items and
' then for services, and runs direct UPDATE statements through ConexaoBd.CnBanco before calling
' GravarMD5. Controla_Botoes_Itens expects TbPermissoes to be open on a row, and it acts on
' Comando 1 (new), 3 (edit) and 4 (cancel). Every method sends exceptions to Trata_Erros with its
' own name.
Imports Caliburn.Micro
Imports MRG.Controls.UI
Imports Mivorio.Empresarial.Design
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Relatorios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Services.ServicoPagamento
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Fiscal
Imports System.Globalization
Imports System.Management
Imports System.Reflection
Imports nMivorio.Configuracoes.Entidades
Imports Mivorio.Empresarial.Entidades
Imports nMivorio.NFe

Partial Public Class frm_Orcamentos_Balcao
	Inherits Form

	''' <summary>
	''' Loads the decimal places and the default warehouse for the current company and branch, then
	''' formats the quantity and value columns of dgv_Detalhamento with them.
	''' </summary>
	Private Sub Carrega_Configuracoes_Filial()
		Try

			' DoEvents lets the status bar repaint before the blocking query runs.
			frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Filial."
			Application.DoEvents()

			' CursorLocation 3 is the ADO client-side cursor, which gives a usable RecordCount for
			' the checks below.
			Dim TbConfiguracoesFilial As ADODB.Recordset = New ADODB.Recordset With {
				.ActiveConnection = ConexaoBd.CnBanco,
				.CursorLocation = 3
			}
			Dim Sql_TbConfiguracoesFilial As String
			With TbConfiguracoesFilial
				Sql_TbConfiguracoesFilial = "SELECT CD_ALMOXARIFADO_PADRAO, NR_CASAS_DECIMAIS_QUANTIDADES, NR_CASAS_DECIMAIS_VALOR_UNITARIO " &
											"FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Codigo_Filial &
											" AND CD_EMPRESA = " & Codigo_Empresa
				Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Name, TbConfiguracoesFilial, Sql_TbConfiguracoesFilial)
				Sql_TbConfiguracoesFilial = String.Empty

				If .RecordCount > 0 Then
					' A null or non-numeric field leaves the earlier value in place. Both counts
					' fall back to 2 only when the branch row is missing entirely.
					If IsNumeric(.Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value) Then Numero_Casas_Decimais_Quantidade = .Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value
					If IsNumeric(.Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value) Then Numero_Casas_Decimais_Vl_Unitario = .Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value
				Else
					Numero_Casas_Decimais_Quantidade = 2
					Numero_Casas_Decimais_Vl_Unitario = 2
				End If

				' The default warehouse changes only when a row exists and its value is numeric.
				' Otherwise the previously held code stays.
				If .RecordCount > 0 AndAlso IsNumeric(.Fields("CD_ALMOXARIFADO_PADRAO").Value) Then
					Cod_Almoxarifado_Padrao = .Fields("CD_ALMOXARIFADO_PADRAO").Value
				End If
				' The format is "n" plus the count, so 3 gives "n3", and 1234.5 then shows with
				' group separators and three decimals in the current culture. A count of zero or
				' less leaves the column's existing format. The three value columns below all
				' share the unit-value count.
				If Numero_Casas_Decimais_Quantidade > 0 Then dgv_Detalhamento.Columns("NR_QUANTIDADE").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Quantidade
				If Numero_Casas_Decimais_Vl_Unitario > 0 Then dgv_Detalhamento.Columns("VL_UNITARIO").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Vl_Unitario
				If Numero_Casas_Decimais_Vl_Unitario > 0 Then dgv_Detalhamento.Columns("VL_VENDA").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Vl_Unitario
				If Numero_Casas_Decimais_Vl_Unitario > 0 Then dgv_Detalhamento.Columns("VL_UNITARIO_LIQUIDO").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Vl_Unitario

				.Close()
			End With
			TbConfiguracoesFilial = Nothing

		Catch Ex As Exception
			Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
		End Try

	End Sub
	''' <summary>
	''' Renumbers the CD_ITEM values of the quote in lbl_Cod to run 1, 2, 3… in their current order.
	''' Items and services each get their own sequence, and the hashes of both tables are then
	''' rewritten.
	''' </summary>
	Private Sub Atualiza_Item()
		Try
			' Val followed by invariant-culture ToString puts a plain number into the SQL, so an
			' empty or non-numeric label becomes "0".
			Dim Cd_Orcamento As String = Val(Me.lbl_Cod.Text).ToString(CultureInfo.InvariantCulture)

			Dim TbOrcamentoItem As ADODB.Recordset = New ADODB.Recordset With {
				.ActiveConnection = ConexaoBd.CnBanco,
				.CursorLocation = 3
			}
			Dim Sql_TbOrcamentoItem As String
			With TbOrcamentoItem

				Sql_TbOrcamentoItem = "SELECT * FROM DBO.TBL_ORCAMENTOS_ITENS WHERE (CD_ORCAMENTO = " & Cd_Orcamento & ") ORDER BY CD_ITEM"
				Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbOrcamentoItem, Sql_TbOrcamentoItem)
				Sql_TbOrcamentoItem = String.Empty

				Dim i_cont As Integer
				If .RecordCount > 0 Then
					i_cont = 1

					.MoveFirst()
					Do While .EOF = False
						' Each row is updated by its old CD_ITEM to the running counter. With
						' stored items 2, 5 and 7 in ascending order, the updates set 2→1, 5→2 and
						' 7→3.
						ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_ITENS SET CD_ITEM = " & i_cont & " WHERE (CD_ORCAMENTO = " & Cd_Orcamento & ") AND (CD_ITEM = " & TbOrcamentoItem.Fields("CD_ITEM").Value & ")")

						' The item number passed here is the CD_ITEM read from the recordset row,
						' meaning the value before this pass, not i_cont.
						Atualiza_Registro_D4(Me.lbl_Cod.Text, TbOrcamentoItem.Fields("CD_ITEM").Value, "ORCAMENTO_ITEM", True, 1)

						i_cont = i_cont + 1
						.MoveNext()
					Loop
					' Runs only when items exist and keys on txt_Codigo. The calls after both
					' loops hash the items table again on Cd_Orcamento regardless of the count.
					Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", Val(txt_Codigo.Text).ToString(CultureInfo.InvariantCulture)), "TBL_ORCAMENTOS_ITENS", "")
				End If

				' State 1 means open. The same Recordset object is reopened for services next, so
				' it has to be closed first.
				If .State = 1 Then
					.Close()
				End If
			End With

			' Services are numbered independently from 1, so an item and a service can share the
			' same CD_ITEM.
			With TbOrcamentoItem
				Sql_TbOrcamentoItem = "SELECT * FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE (CD_ORCAMENTO = " & Cd_Orcamento & ") ORDER BY CD_ITEM"
				Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbOrcamentoItem, Sql_TbOrcamentoItem)
				Sql_TbOrcamentoItem = String.Empty

				If .RecordCount > 0 Then
					Dim i_cont As Integer
					i_cont = 1
					.MoveFirst()
					Do While .EOF = False
						ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_SERVICOS SET CD_ITEM = " & i_cont & " WHERE (CD_ORCAMENTO = " & Cd_Orcamento & ") AND (CD_ITEM = " & TbOrcamentoItem.Fields("CD_ITEM").Value & ")")
						Atualiza_Registro_D4(Me.lbl_Cod.Text, TbOrcamentoItem.Fields("CD_ITEM").Value, "ORCAMENTO_SERVICO", True, 1)

						i_cont = i_cont + 1
						.MoveNext()
					Loop
				End If
				.Close()
			End With
			TbOrcamentoItem = Nothing

			' These run after all updates, so the hashes are recorded on the final numbering even
			' when a table had no rows.
			Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", Cd_Orcamento), "TBL_ORCAMENTOS_ITENS", "")
			Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", Cd_Orcamento), "TBL_ORCAMENTOS_SERVICOS", "")

		Catch Ex As Exception
			Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
		End Try
	End Sub
	''' <summary>
	''' Aligns the grid headers: codes, dates and units are centred, descriptions are left-aligned
	''' and amounts are right-aligned. It also turns off column auto-generation so that binding a
	''' data source fills only the designed columns instead of adding one per source field.
	''' </summary>
	Private Sub Alinha_Header()
		Try
			dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
			dgv_Detalhamento.Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
			dgv_Detalhamento.Columns("DS_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
			dgv_Detalhamento.Columns("NR_QUANTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("VL_UNITARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("VL_CUSTO_FINAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("VL_DESCONTO_RATEADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("PR_LUCRO_CALCULADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("PR_DESCONTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("VL_MARGEM_CALCULADA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("PR_MARGEM_CALCULADA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("VL_UNITARIO_LIQUIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("VL_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Detalhamento.Columns("DS_UNIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
			dgv_Detalhamento.AutoGenerateColumns = False

			dgv_Ultimos_Orcamentos.Columns("DT_EMISSAO_ULTIMOS_ORCAMENTOS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
			dgv_Ultimos_Orcamentos.Columns("VL_UNITARIO_ULTIMOS_ORCAMENTOS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Ultimos_Orcamentos.Columns("NR_QUANTIDADE_ULTIMOS_ORCAMENTOS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Orcamentos_Clientes.Columns("DT_EMISSAO_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
			dgv_Orcamentos_Clientes.Columns("DS_STATUS_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_Orcamentos_Clientes.Columns("VL_TOTAL_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_UltimaVenda.Columns("DS_ENTIDADE_ULTIMA_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
			dgv_UltimaVenda.Columns("DT_EMISSAO_ULTIMA_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
			dgv_UltimaVenda.Columns("VL_UNITARIO_ULTIMA_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
			dgv_UltimaVenda.Columns("NR_QUANTIDADE_ULTIMA_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

			dgv_Historico_Alteracoes.AutoGenerateColumns = False
			dgv_Contas_AReceber.AutoGenerateColumns = False
			dgv_Ultimos_Orcamentos.AutoGenerateColumns = False
			dgv_Orcamentos_Clientes.AutoGenerateColumns = False
			dgv_Pedidos_Itens.AutoGenerateColumns = False
			dgv_UltimaVenda.AutoGenerateColumns = False

		Catch Ex As Exception
			Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
		End Try
	End Sub
	''' <summary>
	''' Sets the enabled and visible state of the item fields and buttons. Comando 1 prepares a
	''' blank new item, 3 opens the current item for editing and 4 cancels. Any other value changes
	''' only the status text.
	''' </summary>
	Private Sub Controla_Botoes_Itens(Comando As Byte)
		Try
			frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
			Application.DoEvents()
			' When the user has none of the include, delete or alter permissions, everything is
			' locked whatever Comando is. btn_Cancelar is not touched on this path.
			If TbPermissoes.Fields("X_INCLUIR").Value = False And
				   TbPermissoes.Fields("X_EXCLUIR").Value = False And
				   TbPermissoes.Fields("X_ALTERAR").Value = False Then
				Call Habilita_Campo(2, Me)
				btn_Novo.Enabled = False
				btn_Salvar.Enabled = False
				btn_Editar.Enabled = False
				btn_Excluir.Enabled = False
			Else
				Select Case Comando
					Case = 1 'Novo
						If TbPermissoes.Fields("X_INCLUIR").Value = True Then
							' Mode 1 is used when inclusion is allowed and mode 2 otherwise.
							' Configura_Campos runs in both cases.
							Call Habilita_Campo(1, Me)
							btn_Salvar.Enabled = True
							btn_Excluir.Enabled = True
						Else
							Call Habilita_Campo(2, Me)
							btn_Salvar.Enabled = False
							btn_Excluir.Enabled = False
						End If
						Call Configura_Campos(Me)

						' New String(0) {} creates a one-element array, not an empty one. This
						' resets both item snapshots for the new entry.
						Vetor_Dados_Atual_Itens = New String(0) {}
						Vetor_Dados_Anterior_Itens = New String(0) {}

						lbl_Tabela_Preco.Text = ""

						Me.label39.Text = ""

						Cod_Tabela_Preco_Validar = ""
						txt_Motivo_VlUnitario.Text = ""
						txt_Motivo_VlUnitario.Visible = False
						lab_Motivo_VlUnitario.Visible = False

						btn_Editar.Enabled = False

						btn_Cancelar.Enabled = True
						' Focus is given only when txt_Produto is enabled, since the
						' Habilita_Campo call above may have left it disabled.
						If txt_Produto.Enabled = True Then
							txt_Produto.Focus()
						End If

						If X_Altera_Valor_Orcamento = False Then
							txt_VlUnitario.Enabled = False
						Else
							txt_VlUnitario.Enabled = True
						End If

						If Variaveis.X_Altera_Orcamento_Vencido = False Then
							txt_DtVencimento.Enabled = False
						Else
							txt_DtVencimento.Enabled = True
						End If

						' Enabling the commission field follows X_Comissao_Orcamento, while its
						' visibility below follows X_Habilitar_Comissao. The field can therefore
						' end up enabled but hidden.
						If X_Comissao_Orcamento = True Then
							txt_PrComissao.Enabled = True
							lab_PrComissao.Enabled = True
						Else
							txt_PrComissao.Enabled = False
							lab_PrComissao.Enabled = False
						End If

						If X_Permitir_Desconto_Item = True Then
							txt_VlDesconto_Item.Enabled = True
							lab_VlDesconto_Item.Enabled = True
							txt_PrDesconto_Item.Enabled = True
							lab_PrDesconto_Item.Enabled = True
						Else
							txt_VlDesconto_Item.Enabled = False
							lab_VlDesconto_Item.Enabled = False
							txt_PrDesconto_Item.Enabled = False
							lab_PrDesconto_Item.Enabled = False
						End If
						If X_Utiliza_Custo_Digitado = True Then
							txt_VlCusto.Visible = True
							lab_VlCusto.Visible = True
						Else
							txt_VlCusto.Visible = False
							lab_VlCusto.Visible = False
						End If
						If X_Habilitar_Comissao = True Then
							txt_PrComissao.Visible = True
							lab_PrComissao.Visible = True
						Else
							txt_PrComissao.Visible = False
							lab_PrComissao.Visible = False
						End If
						If Usa_Tipo_Embalagem = 1 Then
							txt_Tipo_Embalagem.Enabled = True
							lbl_Tipo_Embalagem.Enabled = True
							btn_Tipo_Embalagem.Enabled = True
							lab_Tipo_Embalagem.Enabled = True
						Else
							txt_Tipo_Embalagem.Enabled = False
							lbl_Tipo_Embalagem.Enabled = False
							btn_Tipo_Embalagem.Enabled = False
							lab_Tipo_Embalagem.Enabled = False
						End If

						' The result of this check is always overwritten by the X_Exibir_Margem
						' test right after it, so the panel's final visibility depends only on
						' X_Exibir_Margem.
						If dgv_Detalhamento.Columns("PR_LUCRO_CALCULADO").Visible = True Or
							  dgv_Detalhamento.Columns("PR_MARGEM_CALCULADA").Visible = True Or
							  dgv_Detalhamento.Columns("VL_MARGEM_CALCULADA").Visible = True Then
							pnl_Media_Valores.Visible = True
						Else
							pnl_Media_Valores.Visible = False
						End If

						If X_Exibir_Margem = True Then
							pnl_Media_Valores.Visible = True
						Else
							pnl_Media_Valores.Visible = False
						End If

						ed_VlTotal_Media_Lucro.Enabled = False
						ed_VlTotal_Media_Margem.Enabled = False
						ed_PrTotal_Media_Margem.Enabled = False

						X_Produto_Condicao_Especial = False

						' The surcharge boxes get the text "0,00" with a comma decimal. The fields
						' below get the integer 0, which converts to the text "0".
						txtValorAcrescimo.Text = "0,00"
						txtPercentualAcrescimo.Text = "0,00"

						txt_VlUnitario.Text = 0
						txt_NrQuantidade.Text = 0
						txt_VlDesconto_Item.Text = 0
						txt_PrDesconto_Item.Text = 0
						txt_VlCusto.Text = 0
						txt_PrComissao.Text = 0
						ed_VlTotal.Text = 0

						lbl_ID.Text = ""

						' A new item starts with the number "1" in ed_Item.
						ed_Item.Text = "1"

						Vl_Unitario_Condicao_Especial = 0

						lbl_Estoque.Text = ""
						txt_Produto.Text = ""
						lbl_Produto.Text = ""
						lbl_Unidade.Text = ""
						txt_Tipo_Embalagem.Text = ""
						lbl_Tipo_Embalagem.Text = ""
						lbl_PrDesconto_Cascata_Item.Text = ""

						' Formata_Campos runs after all the values are reset, so it formats the
						' cleared fields.
						Formata_Campos()
						Call frm_Principal.ErrorProvider.Clear()

					' When X_ALTERAR is False, nothing here changes, and the buttons keep their
					' previous states. Unlike case 1, editing does not clear the fields or reset
					' the item snapshots, so the current item's values stay in place. The
					' commission-enabled and margin-panel logic matches case 1, and the panel
					' again ends up following X_Exibir_Margem.
					Case = 3 'Editar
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

							If X_Altera_Valor_Orcamento = False Then
								txt_VlUnitario.Enabled = False
							Else
								txt_VlUnitario.Enabled = True
							End If

							If Variaveis.X_Altera_Orcamento_Vencido = False Then
								txt_DtVencimento.Enabled = False
							Else
								txt_DtVencimento.Enabled = True
							End If

							If X_Permitir_Desconto_Item = True Then
								txt_VlDesconto_Item.Enabled = True
								lab_VlDesconto_Item.Enabled = True
								txt_PrDesconto_Item.Enabled = True
								lab_PrDesconto_Item.Enabled = True
							Else
								txt_VlDesconto_Item.Enabled = False
								lab_VlDesconto_Item.Enabled = False
								txt_PrDesconto_Item.Enabled = False
								lab_PrDesconto_Item.Enabled = False
							End If
							If X_Utiliza_Custo_Digitado = True Then
								txt_VlCusto.Visible = True
								lab_VlCusto.Visible = True
							Else
								txt_VlCusto.Visible = False
								lab_VlCusto.Visible = False
							End If
							If X_Habilitar_Comissao = True Then
								txt_PrComissao.Visible = True
								lab_PrComissao.Visible = True
							Else
								txt_PrComissao.Visible = False
								lab_PrComissao.Visible = False
							End If
							If Usa_Tipo_Embalagem = 1 Then
								txt_Tipo_Embalagem.Enabled = True
								lbl_Tipo_Embalagem.Enabled = True
								btn_Tipo_Embalagem.Enabled = True
								lab_Tipo_Embalagem.Enabled = True
							Else
								txt_Tipo_Embalagem.Enabled = False
								lbl_Tipo_Embalagem.Enabled = False
								btn_Tipo_Embalagem.Enabled = False
								lab_Tipo_Embalagem.Enabled = False
							End If
							If dgv_Detalhamento.Columns("PR_LUCRO_CALCULADO").Visible = True Or
								  dgv_Detalhamento.Columns("PR_MARGEM_CALCULADA").Visible = True Or
								  dgv_Detalhamento.Columns("VL_MARGEM_CALCULADA").Visible = True Then
								pnl_Media_Valores.Visible = True
							Else
								pnl_Media_Valores.Visible = False
							End If

							If X_Exibir_Margem = True Then
								pnl_Media_Valores.Visible = True
							Else
								pnl_Media_Valores.Visible = False
							End If
							If X_Comissao_Orcamento = True Then
								txt_PrComissao.Enabled = True
								lab_PrComissao.Enabled = True
							Else
								txt_PrComissao.Enabled = False
								lab_PrComissao.Enabled = False
							End If

							ed_VlTotal_Media_Lucro.Enabled = False
							ed_VlTotal_Media_Margem.Enabled = False
							ed_PrTotal_Media_Margem.Enabled = False
						End If

					' Cancel disables the fields along with Salvar, Excluir and Cancelar, and sets
					' Novo and Editar from the permissions. It then looks up the promotion again,
					' passing the current product, payment and emission-date text, the unit-price
					' box and the form's promotion fields.
					Case = 4 'Cancelar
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

						Call frm_Principal.ErrorProvider.Clear()

						Call Get_Produto_Promocao(Me, False,
														txt_Produto.Text,
														txt_FrPagto.Text,
														txt_DtEmissao.Text,
														txt_VlUnitario,
														X_Produto_Promocao,
														Ds_Mensagem_Promocao,
														Pr_Maximo_Desconto_Promocao,
														False,
														Promocao)
				End Select
			End If
			' "Pronto." is set only when no exception occurs. After an error, the status bar keeps
			' its "Aguarde..." text.
			frm_Principal.st_Status.Text = "Pronto."

		Catch Ex As Exception
			Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
		End Try
	End Sub

End Class
