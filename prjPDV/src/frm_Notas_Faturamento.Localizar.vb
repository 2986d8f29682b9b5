' Loads one invoicing note, chosen by the code in Codigo_Pesquisado, from the
' SEL_NOTAS_FATURAMENTO view and copies its columns into the form's text boxes, labels and combos.
' Most controls are written only when the column passes an IsNumeric, IsDate or IsDBNull test, so
' a control without an Else branch keeps whatever it held before. When no NF-e key is present, the
' NFS-e columns drive the RPS label instead. If the note has no numeric series, the filial's
' default series is stored on the note and Localizar calls itself to reload it; if there is no
' default series, the form is closed. After a full load, totals, button state and the status bar
' are refreshed.
Imports System.Management
Imports Pririro.Fiscal
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.TEF
Imports Mivorio.Tools.Criptografia
Imports BemaFiscal.Funcoes

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Requires a non-zero Codigo_Pesquisado and a TbNotaFaturamento that is not Nothing after
    ''' Type_Cast; otherwise it returns without touching the form. Any exception goes to Trata_Erros
    ''' with this method's name.
    ''' </summary>
    Private Sub Localizar()
        Try
            ' Zero means no lookup was requested; because the code is reset after the query, a
            ' repeated call with no new code stops here.
            If Codigo_Pesquisado = 0 Then Exit Sub
            Call Type_Cast(Me)
            If TbNotaFaturamento Is Nothing Then Exit Sub

            ' DoEvents lets the status bar repaint before the query blocks the UI thread.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Call Loading_Inicia()

            With TbNotaFaturamento
                Dim vSql As String = ""

                'verifica se o objeto esta fechado 
                If .State = 1 Then .Close()

                ' On the normal path the spinner is turned off at the end of the With block; the
                ' early exits call Loading_Fim instead.
                Loading.LoadingCircleControl.Active = True

                ' The code is concatenated into the filter, e.g. Codigo_Pesquisado = 125 gives
                ' "WHERE (CD_LANCAMENTO = 125)", so at most the rows for that one launch code are
                ' read.
                vSql = "SELECT  * " &
                       "FROM DBO.SEL_NOTAS_FATURAMENTO " &
                       "WHERE (CD_LANCAMENTO = " & Codigo_Pesquisado & ")"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbNotaFaturamento, vSql)

                'reset evita repetir inumeras vezes o select
                Codigo_Pesquisado = 0
                vSql = String.Empty

                ' No matching row: the form keeps its current contents and only the loading
                ' indicator is ended.
                If .RecordCount = 0 Then
                    Call Loading_Fim()
                    Exit Sub
                End If

                'cabecalho
                If IsNumeric(.Fields("CD_LANCAMENTO").Value) = True Then txt_Codigo.Text = .Fields("CD_LANCAMENTO").Value
                If IsNumeric(.Fields("CD_LANCAMENTO").Value) = True Then lbl_Cod.Text = .Fields("CD_LANCAMENTO").Value
                If IsNumeric(.Fields("CD_SINTEGRA").Value) = True Then lbl_Cod_Modelo.Text = .Fields("CD_SINTEGRA").Value
                If IsNumeric(.Fields("CD_FILIAL").Value) = True Then ed_Filial.Text = .Fields("CD_FILIAL").Value
                If IsNumeric(.Fields("CD_STATUS").Value) = True Then ed_Status.Text = .Fields("CD_STATUS").Value
                If IsNumeric(.Fields("CD_CLIENTE").Value) = True Then txt_Cliente.Text = .Fields("CD_CLIENTE").Value
                If IsNumeric(.Fields("CD_CARTEIRA").Value) = True Then txt_Carteira.Text = .Fields("CD_CARTEIRA").Value
                If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) = True Then txt_FrPagto.Text = .Fields("CD_FORMA_PAGAMENTO").Value
                If IsNumeric(.Fields("CD_TRANSPORTADOR").Value) = True Then txt_Transportador.Text = .Fields("CD_TRANSPORTADOR").Value
                If IsNumeric(.Fields("CD_TRANSPORTADOR_REDESPACHO").Value) = True Then txt_Transportador_Redespacho.Text = .Fields("CD_TRANSPORTADOR_REDESPACHO").Value
                If IsNumeric(.Fields("CD_SERIE_NF").Value) = True Then txt_SerieNF.Text = .Fields("CD_SERIE_NF").Value
                If IsNumeric(.Fields("CD_MOEDA").Value) = True Then txt_Moeda.Text = .Fields("CD_MOEDA").Value
                If IsNumeric(.Fields("CD_VEICULO").Value) = True Then txt_Veiculo.Text = .Fields("CD_VEICULO").Value
                If IsNumeric(.Fields("CD_FRETE").Value) = True Then txt_Frete.Text = .Fields("CD_FRETE").Value
                If IsNumeric(.Fields("CD_MENSAGEM").Value) = True Then txt_OBSSped.Text = .Fields("CD_MENSAGEM").Value
                If IsNumeric(.Fields("CD_TOMADOR_FRETE").Value) = True Then txt_tomador_Frete.Text = .Fields("CD_TOMADOR_FRETE").Value
                If IsNumeric(.Fields("CD_VENDEDOR_INDICADOR").Value) = True Then txt_Vendedor_Indicador_Venda.Text = .Fields("CD_VENDEDOR_INDICADOR").Value
                If IsNumeric(.Fields("CD_CONVENIO").Value) = True Then lbl_Convenio.Text = .Fields("CD_CONVENIO").Value
                ' CD_ORCAMENTOS_IMPORTADOS, when present, overwrites the single-budget text set
                ' here, so imported budgets take precedence.
                If IsNumeric(.Fields("CD_ORCAMENTO").Value) = True Then lbl_Orcamento.Text = "Nota Fiscal Referente ao Orçamento: " & .Fields("CD_ORCAMENTO").Value Else lbl_Orcamento.Text = ""
                If IsDBNull(.Fields("CD_ORCAMENTOS_IMPORTADOS").Value) <> True Then lbl_Orcamento.Text = "Nota Fiscal Referente ao Orçamento: " & .Fields("CD_ORCAMENTOS_IMPORTADOS").Value
                ' ed_Status_NFE is built in three steps as "code : description - cancellation
                ' date", e.g. code 7 with description "Abc" gives "7 : Abc". A null description
                ' clears the whole text even if a code was read, and the date is appended only
                ' when the text is not blank.
                If IsNumeric(.Fields("CD_STATUS_NFE_RETORNO").Value) = True Then ed_Status_NFE.Text = .Fields("CD_STATUS_NFE_RETORNO").Value Else ed_Status_NFE.Text = ""
                If IsDBNull(.Fields("DS_STATUS_NFE_RETORNO").Value) <> True Then ed_Status_NFE.Text = ed_Status_NFE.Text & " : " & .Fields("DS_STATUS_NFE_RETORNO").Value Else ed_Status_NFE.Text = ""
                If IsDate(.Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value) = True Then If Trim(ed_Status_NFE.Text) <> "" Then ed_Status_NFE.Text = ed_Status_NFE.Text & " - " & .Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value
                If IsDBNull(.Fields("NR_CHAVE_NFE").Value) <> True Then ed_NFE.Text = .Fields("NR_CHAVE_NFE").Value Else ed_NFE.Text = ""
                If IsDBNull(.Fields("NR_PROTOCOLO_NFE").Value) <> True Then ed_NrProtocoloNFE.Text = .Fields("NR_PROTOCOLO_NFE").Value Else ed_NrProtocoloNFE.Text = ""
                If IsDBNull(.Fields("NR_DOCUMENTO").Value) <> True Then ed_Documento.Text = .Fields("NR_DOCUMENTO").Value Else ed_Documento.Text = ""
                If IsDBNull(.Fields("DS_OBS").Value) <> True Then txt_OBS.Text = .Fields("DS_OBS").Value
                If IsDBNull(.Fields("NR_ORDEM_COMPRA").Value) <> True Then txt_NrOrdemCompra.Text = .Fields("NR_ORDEM_COMPRA").Value
                If IsDate(.Fields("DT_EMISSAO").Value) = True Then txt_DtEmissao.Text = .Fields("DT_EMISSAO").Value
                If IsDate(.Fields("DT_SAIDA").Value) = True Then txt_DtSaida.Text = .Fields("DT_SAIDA").Value
                If IsDate(.Fields("DT_CADASTRO").Value) = True Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) = True Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                ' Only the time part is shown, e.g. a value holding 14:05:09 displays "14:05:09".
                If IsDate(.Fields("HR_SAIDA").Value) = True Then txt_Hora_Saida.Text = Format(.Fields("HR_SAIDA").Value, "HH:mm:ss")
                If IsNumeric(.Fields("NR_PESO_LIQUIDO").Value) = True Then txt_NrPeso_Liquido.Text = .Fields("NR_PESO_LIQUIDO").Value
                If IsNumeric(.Fields("NR_PESO_BRUTO").Value) = True Then txt_NrPeso_Bruto.Text = .Fields("NR_PESO_BRUTO").Value
                If IsNumeric(.Fields("NR_QUANTIDADE").Value) = True Then txt_QtdeVolumes.Text = .Fields("NR_QUANTIDADE").Value
                If IsNumeric(.Fields("NR_PESO_DESTINO").Value) = True Then ed_NrPeso_Destino.Text = .Fields("NR_PESO_DESTINO").Value
                If IsNumeric(.Fields("VL_FRETE").Value) = True Then txt_VlFrete_NF.Text = .Fields("VL_FRETE").Value
                If IsNumeric(.Fields("VL_SEGURO").Value) = True Then txt_VlSeguro.Text = .Fields("VL_SEGURO").Value
                If IsNumeric(.Fields("VL_OUTRAS").Value) = True Then txt_VlOutras.Text = .Fields("VL_OUTRAS").Value
                If IsNumeric(.Fields("VL_DESCONTO").Value) = True Then txt_VlDesconto.Text = .Fields("VL_DESCONTO").Value
                If IsNumeric(.Fields("VL_FRETE_FOB").Value) = True Then txt_VlFrete_FOB.Text = .Fields("VL_FRETE_FOB").Value
                If IsNumeric(.Fields("VL_TOTAL").Value) = True Then ed_VlTotalNF.Text = .Fields("VL_TOTAL").Value
                If IsNumeric(.Fields("VL_COTACAO").Value) = True Then txt_VlCotacao.Text = .Fields("VL_COTACAO").Value
                If IsNumeric(.Fields("PR_DESCONTO_FINANCEIRO").Value) = True Then txt_PrDesconto_Financeiro.Text = .Fields("PR_DESCONTO_FINANCEIRO").Value
                If IsDBNull(.Fields("DS_ESPECIE").Value) <> True Then txt_Especie.Text = .Fields("DS_ESPECIE").Value
                If IsDBNull(.Fields("DS_MARCA").Value) <> True Then txt_Marca.Text = .Fields("DS_MARCA").Value
                If IsDBNull(.Fields("DS_LACRES").Value) <> True Then txt_Lacres.Text = .Fields("DS_LACRES").Value
                If IsDBNull(.Fields("DS_NUMERACAO_VOLUMES").Value) <> True Then txt_NrVolumes.Text = .Fields("DS_NUMERACAO_VOLUMES").Value
                If IsDBNull(.Fields("NR_ORDEM_CARREGAMENTO").Value) <> True Then txt_NrOrdemCarregamento.Text = .Fields("NR_ORDEM_CARREGAMENTO").Value
                If IsNumeric(.Fields("NR_TIPO_NFE").Value) = True Then txt_Tipo_NFe.Text = .Fields("NR_TIPO_NFE").Value

                ' NR_IND_PRES goes through a lookup to get its combo position, while
                ' NR_DESTINO_OPERACAO is used directly as the index. A null there makes
                ' Convert.ToInt32 throw, and a value outside the item range makes SelectedIndex
                ' throw; both end in Trata_Erros.
                cmb_Nr_Ind_Pres.SelectedIndex = Get_Index_Colecao_Nr_Ind_Pres(.Fields("NR_IND_PRES").Value)
                cmb_Nr_Destino_Operacao.SelectedIndex = Convert.ToInt32(.Fields("NR_DESTINO_OPERACAO").Value)

                Set_Informacoes_Extras(Me, .Fields("CD_ORIGEM_DADOS").Value, New Opcoes_Informacoes_Extras(True))

                If IsDBNull(.Fields("CD_TABELA_PRECO").Value) <> True Then txt_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
                If IsDBNull(.Fields("DS_TABELA_PRECO").Value) <> True Then lbl_Tabela_Preco.Text = .Fields("DS_TABELA_PRECO").Value
                If IsDBNull(.Fields("CD_TABELA_CONTABIL").Value) <> True Then txt_TabelaContabil.Text = .Fields("CD_TABELA_CONTABIL").Value
                If IsDBNull(.Fields("DS_TABELA_CONTABIL").Value) <> True Then lbl_TabelaContabil.Text = .Fields("DS_TABELA_CONTABIL").Value

                ' The NFS-e columns are used only when no NF-e key was loaded above; in that case
                ' the protocol box is replaced by the NFS-e protocol.
                If Trim(ed_NFE.Text) = "" Then
                    If IsDBNull(.Fields("NR_PROTOCOLO_NFSE").Value) <> True Then ed_NrProtocoloNFE.Text = .Fields("NR_PROTOCOLO_NFSE").Value Else ed_NrProtocoloNFE.Text = ""
                    ' For status 4 the label reads e.g. "NFS-e Nr.: 55  Lote: 9  Cód. Verificação:
                    ' X   LOTE NFS-e PROCESSADO COM SUCESSO."; statuses 1, 2, 3 and 5 replace the
                    ' assembled text with a fixed message. Nr_Documento_RPS and Ds_Codigo_RPS are
                    ' still set in those cases.
                    If .Fields("CD_STATUS_NFSE").Value <> 0 Then
                        If IsDBNull(.Fields("NR_NUMERO_NFSE").Value) <> True Then
                            lbl_RPS.Text = "NFS-e Nr.: " & .Fields("NR_NUMERO_NFSE").Value
                            Nr_Documento_RPS = .Fields("NR_NUMERO_NFSE").Value
                        End If
                        If IsDBNull(.Fields("NR_LOTE_NFSE").Value) <> True Then lbl_RPS.Text = lbl_RPS.Text & "  Lote: " & .Fields("NR_LOTE_NFSE").Value
                        If IsDBNull(.Fields("DS_VERIFICACAO_NFSE").Value) <> True Then
                            lbl_RPS.Text = lbl_RPS.Text & "  Cód. Verificação: " & .Fields("DS_VERIFICACAO_NFSE").Value
                            Ds_Codigo_RPS = .Fields("DS_VERIFICACAO_NFSE").Value
                        End If
                        Select Case .Fields("CD_STATUS_NFSE").Value
                            Case 1 : lbl_RPS.Text = "LOTE NFS-e NÃO RECEBIDO."
                            Case 2 : lbl_RPS.Text = "LOTE NFS-e NÃO PROCESSADO."
                            Case 3 : lbl_RPS.Text = "LOTE NFS-e PROCESSADO COM ERRO."
                            Case 4 : lbl_RPS.Text &= "   LOTE NFS-e PROCESSADO COM SUCESSO."
                            Case 5 : lbl_RPS.Text = "NFS-e CANCELADA."
                        End Select
                        If IsNumeric(.Fields("CD_LANCAMENTO").Value) = True Then
                            Cod_Lancamento_RPS = .Fields("CD_LANCAMENTO").Value
                        End If
                    End If
                End If

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()
                ' Descriptions for the codes loaded above come from the same row, so no extra
                ' queries are needed here.
                If IsDBNull(.Fields("DS_LOGIN").Value) <> True Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If IsDBNull(.Fields("DS_LOGINAT").Value) <> True Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value

                If IsDBNull(.Fields("DS_FILIAL").Value) <> True Then lbl_Filial.Text = .Fields("DS_FILIAL").Value
                If IsDBNull(.Fields("DS_CARTEIRA").Value) <> True Then lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                If IsDBNull(.Fields("DS_FORMA_PAGAMENTO").Value) <> True Then lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                If IsDBNull(.Fields("DS_TRANSPORTADOR").Value) <> True Then lbl_Transportador.Text = .Fields("DS_TRANSPORTADOR").Value
                If IsDBNull(.Fields("DS_TRANSPORTADOR_REDESPACHO").Value) <> True Then lbl_Transportador_Redespacho.Text = .Fields("DS_TRANSPORTADOR_REDESPACHO").Value
                If IsDBNull(.Fields("DS_STATUS").Value) <> True Then lbl_Status.Text = .Fields("DS_STATUS").Value
                If IsDBNull(.Fields("DS_VEICULO").Value) <> True Then lbl_Veiculo.Text = .Fields("DS_VEICULO").Value
                ' The whole client line, including CNPJ, IE and city/UF, is written only when
                ' DS_CLIENTE is not null.
                If IsDBNull(.Fields("DS_CLIENTE").Value) <> True Then lbl_Cliente.Text = .Fields("DS_CLIENTE").Value & "  CNPJ: " & .Fields("NR_CPFCNPJ_CLIENTE").Value & "  INSC. ESTADUAL: " & .Fields("NR_IE_CLIENTE").Value & "  -  " & .Fields("DS_CIDADE_CLIENTE").Value & "/" & .Fields("DS_UF_CLIENTE").Value
                If IsDBNull(.Fields("DS_FRETE").Value) <> True Then lbl_Frete.Text = .Fields("DS_FRETE").Value
                If IsDBNull(.Fields("DS_SERIE_NF").Value) <> True Then lbl_SerieNF.Text = .Fields("DS_SERIE_NF").Value
                If IsDBNull(.Fields("DS_MOEDA").Value) <> True Then lbl_Moeda.Text = .Fields("DS_MOEDA").Value
                If IsDBNull(.Fields("DS_LOCAL_EMBARQUE_EXPORTACAO").Value) <> True Then txt_Local_Embarque.Text = .Fields("DS_LOCAL_EMBARQUE_EXPORTACAO").Value
                If IsDBNull(.Fields("DS_UF_EMBARQUE_EXPORTACAO").Value) <> True Then txt_UF_Embarque.Text = .Fields("DS_UF_EMBARQUE_EXPORTACAO").Value
                If IsDBNull(.Fields("DS_MENSAGEM").Value) <> True Then lbl_OBSSped.Text = .Fields("DS_MENSAGEM").Value
                If IsDBNull(.Fields("DS_TOMADOR_FRETE").Value) <> True Then lbl_tomador_Frete.Text = .Fields("DS_TOMADOR_FRETE").Value
                If IsDBNull(.Fields("DS_VENDEDOR_INDICADOR").Value) <> True Then lbl_Vendedor_Indicador_Venda.Text = .Fields("DS_VENDEDOR_INDICADOR").Value
                If IsDBNull(.Fields("DS_USUARIO_AUTORIZOU_CREDITO").Value) <> True Then lbl_UsuarioAutorizou_Credito.Text = .Fields("DS_USUARIO_AUTORIZOU_CREDITO").Value

                ' Uses the client code written into txt_Cliente from CD_CLIENTE, and appends after
                ' the address text built just above.
                lbl_Cliente.Text = lbl_Cliente.Text & Get_Limite_Credito_Extenso(txt_Cliente.Text)

                ' This is filled only when txt_Tipo_NFe holds a number, as filled from NR_TIPO_NFE above.
                If IsNumeric(txt_Tipo_NFe.Text) = True Then lbl_Tipo_NFe.Text = Get_Tipo_NFe(CLng(txt_Tipo_NFe.Text))

                ' The Validating handler is called directly with a new CancelEventArgs so its
                ' logic runs for the loaded UF; the Cancel flag it may set is not read.
                Call txt_UF_Embarque_Validating(Me, New System.ComponentModel.CancelEventArgs)

                ' Cod_OS_Vinculado holds the linked service order code, or an empty string when
                ' the column is not numeric.
                If IsNumeric(.Fields("CD_ORDEM_SERVICO").Value) = True Then
                    Cod_OS_Vinculado = .Fields("CD_ORDEM_SERVICO").Value
                Else
                    Cod_OS_Vinculado = String.Empty
                End If

                Dim Serie_Padrao_Filial = ""

                ' A note without a numeric series gets a default one. The in-memory
                ' Nr_Serie_Padrao_NF is preferred; otherwise the active series of the filial is
                ' read, e.g. filial 2 and empresa 1 give "CD_FILIAL = 2 AND CD_EMPRESA = 1 AND
                ' X_ATIVO = 1".
                If IsNumeric(txt_SerieNF.Text) = False Then
                    If IsNumeric(Nr_Serie_Padrao_NF) = True Then
                        Serie_Padrao_Filial = Nr_Serie_Padrao_NF
                    Else
                        frm_Principal.st_Status.Text = "Buscando Série NF da Filial."
                        Application.DoEvents()
                        Serie_Padrao_Filial = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name,
                                                                         "CD_SERIE",
                                                                         "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS",
                                                                         "CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa & " AND X_ATIVO = 1")
                    End If
                    ' Running the series Validating handler refreshes the controls that depend on
                    ' the series before it is saved.
                    If IsNumeric(Serie_Padrao_Filial) = True Then
                        frm_Principal.st_Status.Text = "Buscando dados da Série."
                        Application.DoEvents()
                        txt_SerieNF.Text = Serie_Padrao_Filial
                        Call txt_SerieNF_Validating(Me, New System.ComponentModel.CancelEventArgs)

                        txt_DescCampo = ""
                        frm_Principal.st_Status.Text = "Atualizando Número de  Série."
                        Application.DoEvents()

                        ' The series is written to TBL_NOTAS_FATURAMENTO, then GravarMD5 is called
                        ' with the same CD_LANCAMENTO condition, so it runs after the row has
                        ' changed.
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET CD_SERIE_NF = " & txt_SerieNF.Text &
                                       " WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                        Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO")

                        ' The code is restored because it was reset after the query. The recursive
                        ' call re-reads the note, and Exit Sub leaves the rest of this pass
                        ' (totals, buttons) to the inner call. This branch repeats only while
                        ' CD_SERIE_NF still reads as non-numeric.
                        Codigo_Pesquisado = lbl_Cod.Text

                        Localizar()

                        Exit Sub
                    Else
                        ' With no series to assign, the user is warned and the form is closed
                        ' instead of showing a note without a series.
                        MsgBox("Nenhuma Série de Nota Fiscal esta Vinculada para a Filial Atual.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Call Loading_Fim()
                        Me.Close()
                        Exit Sub
                    End If

                End If

                ' The first three characters are the return code placed at the start of
                ' ed_Status_NFE, e.g. "301 : ..." appends " [ NF-e DENEGADA ]." to the status
                ' label.
                If Mid(ed_Status_NFE.Text, 1, 3) = "301" _
                   Or Mid(ed_Status_NFE.Text, 1, 3) = "302" Then lbl_Status.Text = lbl_Status.Text & " [ NF-e DENEGADA ]."
                Call Verifica_Serie_NF()

                ' btn_NFE's enabled state, read after Verifica_Serie_NF, decides whether
                ' Verifica_Personalizacao_NFE runs.
                If btn_NFE.Enabled = True Then
                    Call Verifica_Personalizacao_NFE()
                End If

                Loading.LoadingCircleControl.Active = False

            End With

            ' txt_DescCampo is captured from the active control before the totals are loaded,
            ' except when either caller flag is "CHAMOU_CADASTRO".
            If frm_Chamou <> "CHAMOU_CADASTRO" And frm_Nome <> "CHAMOU_CADASTRO" AndAlso Me.ActiveControl IsNot Nothing Then txt_DescCampo = Me.ActiveControl.Text

            Call Carrega_Totais_NF()

            ' Captured again after Carrega_Totais_NF, so this value replaces the one taken above
            ' whenever a control is active.
            If Me.ActiveControl IsNot Nothing Then txt_DescCampo = Me.ActiveControl.Text
            ' Reached only after a complete load; the early exits and the recursive branch leave
            ' button state and the "Pronto." status to other paths.
            Call Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception : Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento:  " & (System.Reflection.MethodBase.GetCurrentMethod.Name), Me.Name)
        End Try
    End Sub

End Class
