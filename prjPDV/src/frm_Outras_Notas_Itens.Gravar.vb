' Validates and saves one item of an "other notes" invoice into TBL_NOTAS_EMITIDAS_ITENS, reading
' header values such as operation, branch, note code and document type from the open
' frm_Outras_Notas form. Gravar first runs checks that abort at once (stock, sales rule,
' apportionment, editing-days limit). It then collects field errors on frm_Principal's shared
' ErrorProvider and refuses to save while any remain. It writes the row through the form's ADODB
' recordset and applies a note-observation rule if one applies. Finally it recalculates taxes,
' refreshes the MD5 records, reloads the item and updates the note totals.
Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    Private Sub Gravar(ByVal Comando As Byte)
        Try
            ' The disabled Save button acts as the guard for read-only or no-edit states, so
            ' shortcut keys cannot save around it.
            If Not btn_Salvar.Enabled Then Exit Sub
            ' Moves focus off the current control so its pending edit and validation run before
            ' the fields are formatted and read.
            SendKeys.Send("{TAB}")
            Formata_Campos()
            ' Stock is checked only for outgoing notes. A failed check leaves the method without
            ' collecting the remaining field errors.
            If frm_Outras_Notas.lbl_Operacao.Text = "SAÍDA" Then
                If IsNumeric(txt_CME.Text) And IsNumeric(txt_Produto.Text) Then
                    If Not Verifica_Estoque_Material(txt_CME.Text, txt_Produto.Text, frm_Outras_Notas.ed_Filial.Text, txt_NrQuantidade.Text, txt_Lote.Text, txt_Almoxarifado.Text, True) Then Exit Sub
                End If
            End If

            If IsNumeric(txt_CME.Text) And IsNumeric(txt_Produto.Text) Then
                If Not Verifica_Regra_Venda(txt_Produto.Text, txt_CME.Text) Then Exit Sub
            End If

            ' Each check up to here ends the save immediately. From here on, most problems are
            ' only flagged on the ErrorProvider so the user sees them all together.
            If Not Zerar_Valores_Rateio(True) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()
            If Not IsNumeric(txt_Produto.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
            If Not IsNumeric(txt_CME.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_CME, "Código da Natureza é Obrigatório.")
            If Not IsNumeric(txt_Vendedor.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")

            ' The editing-days limit is checked only when the emission date parses, and a refusal
            ' stops the save.
            If IsDate(ed_DtEmissao.Text) Then
                If Not Verifica_Dias_Alterar_Dados(Me, ed_DtEmissao.Text) Then Exit Sub
            End If

            If txt_Lote.Enabled And txt_Lote.Text <> "" Then
                If Verifica_Lote_Vencido(txt_Lote.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Lote Informado Está Vencido.")
            End If

            ' All three flags come from the same TBL_TIPO_DOCUMENTOS row. CLng throws on a
            ' non-numeric document type, and the Catch below handles that.
            Dim X_Credito_ICMS As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_CREDITO_ICMS", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & CLng(frm_Outras_Notas.txt_TipoDoc.Text), "", "", False)
            Dim X_Credito_IPI As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_CREDITO_IPI", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & CLng(frm_Outras_Notas.txt_TipoDoc.Text), "", "", False)
            Dim X_Simples_Remessa As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_SIMPLES_REMESSA", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & CLng(frm_Outras_Notas.txt_TipoDoc.Text), "", "", False)

            ' A user limit of zero disables the discount check. For example, with a limit of 10 a
            ' 15% discount prompts, while 10% passes.
            If Pr_Maximo_Desconto_Usuario > 0 Then
                If CDbl(txt_PrDesconto.Text) > CDbl(Pr_Maximo_Desconto_Usuario) Then
                    If MsgBox("DESCONTO SUPERIOR AO PERMITIDO PARA O USUÁRIO ATUAL!" & vbNewLine & vbNewLine & "DESEJA AUTORIZAR CRÉDITO/VENDA?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                        ' frm_Chamou tells the authorization form which caller opened it. Its
                        ' answer comes back through the shared X_Autorizou_Credito flag, read
                        ' right after the form closes.
                        frm_Chamou = Me.Name & "_Desconto_Maximo"
                        Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        If Not X_Autorizou_Credito Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                        Else
                            Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
                        End If
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                    End If
                End If
            End If

            ' Positive quantity and unit price are required only when the NF-e purpose is 1 and
            ' the document type grants no ICMS or IPI credit and is not a simple shipment.
            ' Otherwise any earlier error on those two fields is cleared.
            If frm_Outras_Notas.txt_Finalidade_NFe.Text = 1 And Not CBool(X_Credito_ICMS) And Not CBool(X_Simples_Remessa) And Not CBool(X_Credito_IPI) Then
                If txt_NrQuantidade.Text <= 0 Then Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "A Quantidade deve ser Maior que Zero.")
                If txt_VlUnitario.Text <= 0 Then Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "O Valor Unitário deve ser Maior que Zero.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "")
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
            End If

            If txt_Lote.Enabled Then
                If Not IsNumeric(txt_Lote.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Código do Lote é Obrigatório.")
            End If

            If txt_Almoxarifado.Enabled Then
                If Not IsNumeric(txt_Almoxarifado.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_Almoxarifado, "Código do Almoxarifado é Obrigatório.")
            End If

            ' The reason field is visible only when a reason is needed, so its visibility decides
            ' whether it is mandatory.
            If txt_Motivo_VlUnitario.Visible Then
                If Trim(txt_Motivo_VlUnitario.Text) = "" Then Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Motivo do Valor Unitário Abaixo do Valor Mínimo é Obrigatório.")
            End If

            ' One CancelEventArgs is shared by both Validating calls below and exists only so the
            ' handlers can be invoked directly.
            Dim Cancelar As New System.ComponentModel.CancelEventArgs

            ' An empty description label means the code was never resolved, so that field's
            ' validation is run again before the final error check.
            If Trim(lbl_Produto.Text) = "" Then txt_Produto_Validating(Me, Cancelar)
            If Trim(lbl_CME.Text) = "" Then txt_CME_Validating(Me, Cancelar)

            If IsNumeric(txt_Unidade_Conversao.Text) And IsNumeric(txt_Produto.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando Unidade de Conversão."
                Application.DoEvents()
                ' A conversion unit equal to the product's registered CD_UNIDADE would make the
                ' conversion pointless, so it is flagged as an error.
                If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_UNIDADE", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False) = txt_Unidade_Conversao.Text Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Unidade_Conversao, "Unidade de Conversão não Pode ser Igual ao do Cadastro do Produto.")
                End If
            End If

            ' lbl_ID is passed so the duplicate-item check against the grid can tell the item
            ' being edited apart from the others.
            Verifica_Permite_Item_Duplicado(lbl_ID.Text, txt_Produto, "CD_MATERIAL", dgv_Detalhamento)

            ' Every error flagged above is gathered here. If any remain, focus moves to the first
            ' one and nothing is written.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Call Loading_Inicia()

            Dim Sql As String = ""

            ' State 1 is adStateOpen. The shared recordset is closed so it can be reopened for
            ' this item.
            If TbNotaEmitidaItens.State = 1 Then TbNotaEmitidaItens.Close()
            If Not IsNumeric(lbl_ID.Text) Then
                ' No note has code 0, so this query opens an empty, updatable set used only to
                ' append the new row with AddNew.
                Sql = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = 0)"
                TbNotaEmitidaItens.Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                TbNotaEmitidaItens.AddNew()
                TbNotaEmitidaItens.Fields("CD_USUARIO").Value = Codigo_Usuario
                ' A new item takes its number from Busca_MaxItem over the items of the header note
                ' lbl_Cod. The creating user is stamped only on insert, while CD_USUARIOAT below
                ' is stamped on every save.
                ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_NOTAS_EMITIDAS_ITENS", "CD_NOTA = " & frm_Outras_Notas.lbl_Cod.Text)
            Else
                ' An existing item is reopened by its note and item keys under a pessimistic lock,
                ' and its fields are then overwritten.
                Sql = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = " & CLng(ed_Nota.Text) & " AND CD_ITEM = " & CLng(ed_Item.Text) & ")"
                TbNotaEmitidaItens.Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
            End If
            TbNotaEmitidaItens.Fields("CD_NOTA").Value = ed_Nota.Text
            TbNotaEmitidaItens.Fields("CD_ITEM").Value = ed_Item.Text
            TbNotaEmitidaItens.Fields("CD_USUARIOAT").Value = Codigo_Usuario
            TbNotaEmitidaItens.Fields("CD_MATERIAL").Value = txt_Produto.Text
            TbNotaEmitidaItens.Fields("DS_MATERIAL").Value = lbl_Produto.Text
            TbNotaEmitidaItens.Fields("DS_UNIDADE").Value = lbl_Unidade.Text
            TbNotaEmitidaItens.Fields("CD_CME").Value = txt_CME.Text
            TbNotaEmitidaItens.Fields("DS_CME").Value = lbl_CME.Text
            TbNotaEmitidaItens.Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
            TbNotaEmitidaItens.Fields("NR_QUANTIDADE").Value = CDbl(txt_NrQuantidade.Text)
            TbNotaEmitidaItens.Fields("VL_UNITARIO").Value = CDbl(txt_VlUnitario.Text)
            ' The converted quantity and unit value come from labels the form has already
            ' computed, not from typed input.
            TbNotaEmitidaItens.Fields("NR_QUANTIDADE_CONVERTIDA").Value = CDbl(lbl_NrQuantidade_Convertida.Text)
            TbNotaEmitidaItens.Fields("VL_UNITARIO_CONVERTIDO").Value = CDbl(lbl_VlUnitario_Convertido.Text)
            TbNotaEmitidaItens.Fields("VL_TOTAL").Value = CDbl(ed_VlTotal.Text)
            TbNotaEmitidaItens.Fields("AL_IPI").Value = CDbl(txt_AliquotaIPI.Text)
            TbNotaEmitidaItens.Fields("PR_REDUCAO").Value = CDbl(txt_PrReducao.Text)
            TbNotaEmitidaItens.Fields("PR_REDUCAO_ST").Value = CDbl(txt_PrReducaoST.Text)

            TbNotaEmitidaItens.Fields("VL_ADUANEIRO").Value = CDbl(txt_VlAduaneiro.Text)
            TbNotaEmitidaItens.Fields("VL_IOF").Value = CDbl(txt_IOF.Text)
            TbNotaEmitidaItens.Fields("AL_ICMS").Value = CDbl(txt_Aliquota_ICMS.Text)
            TbNotaEmitidaItens.Fields("AL_ICMS_SUBST").Value = CDbl(txt_AliquotaICMS_ST.Text)
            TbNotaEmitidaItens.Fields("AL_MARGEM_SUBST").Value = CDbl(txt_PrMargem_ST.Text)
            TbNotaEmitidaItens.Fields("AL_FUNRURAL").Value = CDbl(txt_AliquotaFunrural.Text)
            TbNotaEmitidaItens.Fields("VL_DESCONTO_ITEM").Value = CDbl(txt_VlDesconto.Text)
            TbNotaEmitidaItens.Fields("PR_DESCONTO").Value = CDbl(txt_PrDesconto.Text)

            TbNotaEmitidaItens.Fields("VL_CUSTO_UNITARIO_PRE_CALCULO").Value = CDbl(lbl_VlCusto_Unitario_PreCalculo.Text)

            ' PIS and COFINS rates come from the form-level Al_PIS and Al_COFINS values, not from
            ' a text box.
            TbNotaEmitidaItens.Fields("AL_PIS").Value = CDbl(Al_PIS)
            TbNotaEmitidaItens.Fields("AL_COFINS").Value = CDbl(Al_COFINS)

            ' Optional codes are stored as database NULL when the box does not hold a number,
            ' rather than as zero or an empty string.
            If IsNumeric(txt_Unidade_Conversao.Text) Then
                TbNotaEmitidaItens.Fields("CD_UNIDADE_CONVERSAO").Value = txt_Unidade_Conversao.Text
            Else
                TbNotaEmitidaItens.Fields("CD_UNIDADE_CONVERSAO").Value = System.DBNull.Value
            End If

            If IsNumeric(txt_Lote.Text) Then
                TbNotaEmitidaItens.Fields("CD_LOTE").Value = txt_Lote.Text
            Else
                TbNotaEmitidaItens.Fields("CD_LOTE").Value = System.DBNull.Value
            End If

            If IsNumeric(txt_Almoxarifado.Text) Then
                TbNotaEmitidaItens.Fields("CD_ALMOXARIFADO").Value = txt_Almoxarifado.Text
            Else
                TbNotaEmitidaItens.Fields("CD_ALMOXARIFADO").Value = System.DBNull.Value
            End If

            If IsNumeric(txt_Obra.Text) Then
                TbNotaEmitidaItens.Fields("CD_OBRA").Value = txt_Obra.Text
            Else
                TbNotaEmitidaItens.Fields("CD_OBRA").Value = System.DBNull.Value
            End If

            If Trim(txt_OBS.Text) <> "" Then
                TbNotaEmitidaItens.Fields("DS_INFO_ADICIONAL_NFE").Value = txt_OBS.Text
            Else
                TbNotaEmitidaItens.Fields("DS_INFO_ADICIONAL_NFE").Value = System.DBNull.Value
            End If

            If Trim(txt_Motivo_VlUnitario.Text) <> "" Then
                TbNotaEmitidaItens.Fields("DS_MOTIVO_VL_UNITARIO").Value = txt_Motivo_VlUnitario.Text
            Else
                TbNotaEmitidaItens.Fields("DS_MOTIVO_VL_UNITARIO").Value = System.DBNull.Value
            End If

            If Trim(txt_NrFCI.Text) <> "" Then
                ' Mid keeps at most the first 50 characters of the FCI number.
                TbNotaEmitidaItens.Fields("NR_FICHA_IMPORTACAO").Value = Mid(txt_NrFCI.Text, 1, 50)
            Else
                TbNotaEmitidaItens.Fields("NR_FICHA_IMPORTACAO").Value = System.DBNull.Value
            End If

            If Not X_Produto_Promocao Then
                TbNotaEmitidaItens.Fields("X_PROMOCAO").Value = 0
            Else
                TbNotaEmitidaItens.Fields("X_PROMOCAO").Value = 1
            End If

            ' A Promocao instance is created when none exists, so the property reads below never
            ' hit Nothing.
            If Me.Promocao Is Nothing Then
                Me.Promocao = New Promocao
            End If

            If IsNumeric(Promocao.CodigoPromocao) Then
                TbNotaEmitidaItens.Fields("CD_NOME_PROMOCAO").Value = Promocao.CodigoPromocao
            Else
                TbNotaEmitidaItens.Fields("CD_NOME_PROMOCAO").Value = System.DBNull.Value
            End If

            If IsDate(Promocao.DataInicio) Then
                TbNotaEmitidaItens.Fields("DT_INICIO_PROMOCAO").Value = Promocao.DataInicio
            Else
                TbNotaEmitidaItens.Fields("DT_INICIO_PROMOCAO").Value = System.DBNull.Value
            End If

            If IsDate(Promocao.DataFim) Then
                TbNotaEmitidaItens.Fields("DT_FIM_PROMOCAO").Value = Promocao.DataFim
            Else
                TbNotaEmitidaItens.Fields("DT_FIM_PROMOCAO").Value = System.DBNull.Value
            End If

            ' The update timestamp comes from the server clock, not the workstation clock.
            TbNotaEmitidaItens.Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

            ' The row is committed here, before the observation rule and tax recalculation, which
            ' look it up by note and item.
            TbNotaEmitidaItens.Update()

            'Regra de Observações de Nota de Saída
            Dim Rst_Obs As String
            ' The argument 2 is the same value later passed to Regra_Calculo_Impostos.
            Rst_Obs = Get_Regra_OBS_NF_Item(ed_Nota.Text, ed_Item.Text, txt_OBS.Text, 2)
            If Trim(Rst_Obs) <> "" Then
                ' The rule text is applied only when the current observation does not already
                ' contain it, so saving the same item again does not prompt again.
                If txt_OBS.Text.IndexOf(Rst_Obs) < 0 Then  ' se já não traz a mensagem
                    ' When the automatic-observation flag is set, the rule text is written without
                    ' asking. Otherwise the user decides, and No is the default button.
                    If Not X_Gerar_Observacao_Regra_Automatico Then
                        If MsgBox("Atualizar Observações de Acordo com a Regra?", vbQuestion + vbDefaultButton2 + vbYesNo, My.Application.Info.Title) = vbYes Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                            Application.DoEvents()
                            ' The rule text replaces the whole observation field. Single quotes
                            ' are doubled so the text fits inside the SQL string literal.
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET DS_INFO_ADICIONAL_NFE = '" & Replace(Rst_Obs, "'", "''") & "' WHERE CD_NOTA = " & CLng(ed_Nota.Text) & " AND CD_ITEM = " & CLng(ed_Item.Text))
                        End If
                    Else
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                        Application.DoEvents()
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET DS_INFO_ADICIONAL_NFE = '" & Replace(Rst_Obs, "'", "''") & "' WHERE CD_NOTA = " & CLng(ed_Nota.Text) & " AND CD_ITEM = " & CLng(ed_Item.Text))
                    End If

                    ' The direct UPDATE bypasses the recordset, so the MD5 for every item of the
                    ' note is regenerated.
                    GravarMD5(String.Format("CD_NOTA = {0}", CLng(ed_Nota.Text)), "TBL_NOTAS_EMITIDAS_ITENS", "")
                End If
            End If


            ' Taxes are recalculated only after the row and any observation change are stored.
            Regra_Calculo_Impostos(Me, ed_Nota.Text, ed_Item.Text, 2)

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' For a new item, CD_ID is read back from the recordset after Update and stored in
            ' lbl_ID, so later saves take the edit branch. Both branches then reload the item
            ' through Codigo_Pesquisado and Localizar.
            If Not IsNumeric(lbl_ID.Text) Then
                lbl_ID.Text = TbNotaEmitidaItens.Fields("CD_ID").Value
                Codigo_Pesquisado = ed_Item.Text
                Localizar()
            Else
                Codigo_Pesquisado = ed_Item.Text
                Localizar()
            End If

            ' CD_ITEM is read from the recordset, so the MD5 is regenerated for the item number
            ' actually saved.
            GravarMD5(String.Format("CD_ITEM = {0} AND CD_NOTA = {1} ", TbNotaEmitidaItens.Fields("CD_ITEM").Value, CLng(ed_Nota.Text)), "TBL_NOTAS_EMITIDAS_ITENS", "")
            Carrega_Totais_Itens()

            ' In new-record mode the shortcut key for "new" is sent so the form opens a blank item
            ' right after saving.
            If X_Novo_Registro_Item Then
                SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Pending recordset changes are discarded so a failed save leaves no half-filled row
            ' in the shared recordset, and the error is then reported with this method's name.
            TbNotaEmitidaItens.CancelUpdate()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
