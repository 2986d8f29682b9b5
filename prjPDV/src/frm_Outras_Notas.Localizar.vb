' Loads the note whose code is in Codigo_Pesquisado from the SEL_NOTAS_EMITIDAS view into the
' form's ADODB recordset TbNotaEmitida, then copies its columns into text boxes, labels, combo
' boxes and form-level flags. Control passes through shared form state: the caller sets
' Codigo_Pesquisado, Localizar clears it after the query, fills the controls, and runs several
' Validating handlers by hand so that dependent descriptions refresh. If the loaded row has no
' numeric series, it picks one, writes it to TBL_NOTAS_EMITIDAS and calls itself again to reload.
' On the normal path it then checks the series, loads the totals and sets the buttons, and it
' sends any exception to Trata_Erros.
Imports System.ComponentModel
Imports nMivorio.Erros
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design
Imports Mivorio.Empresarial.Design.Converters
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Repositorio
Imports nMivorio.NFe
Imports nMivorio.TabOrder
Imports nMivorio.Orcamento
Imports nMivorio.Config.Objetos
Imports nMivorio.Componentes

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Codigo_Pesquisado must hold a nonzero note code before this is called. Every early exit
    ''' leaves the controls as they were, so stale values from a previous note can remain on screen.
    ''' </summary>
    Private Sub Localizar()

        Try

            ' Zero means no note is pending. The code is reset to zero right after the query, so
            ' calling this again without setting a new code does nothing.
            If Codigo_Pesquisado = 0 Then Exit Sub

            ' The Nothing check that follows means the recordset must exist once this call
            ' returns. Otherwise the method leaves silently, before any status text or loading
            ' indicator is shown.
            Type_Cast(Me)

            If TbNotaEmitida Is Nothing Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            ' DoEvents lets the status bar repaint before the blocking query runs.
            Application.DoEvents()

            Loading_Inicia()

            With TbNotaEmitida

                ' State 1 is ADODB's open state. An open recordset is closed first because calling
                ' Open on a recordset that is already open raises an error.
                If (.State = 1) Then
                    .Close()
                End If

                Loading.LoadingCircleControl.Active = True

                Dim Consulta As String = ""

                ' The numeric code is concatenated straight into the filter. Only the current
                ' record, which is the first row after Open, is read below.
                Consulta = "SELECT * FROM DBO.SEL_NOTAS_EMITIDAS WHERE (CD_NOTA = " & Codigo_Pesquisado & ")"

                ' The recordset is opened with a dynamic cursor and pessimistic locking on the
                ' form-level recordset, so it stays open after this method ends.
                .Open(Consulta, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                ' Cleared here, right after the query, so the reload near the end must set
                ' Codigo_Pesquisado again before it calls Localizar.
                Codigo_Pesquisado = 0

                Consulta = String.Empty

                ' If no row matches, the loading indicator is ended and the method returns without
                ' changing any control.
                If .RecordCount = 0 Then
                    Loading_Fim()
                    Exit Sub
                End If

                ' IsNumeric returns False for DBNull, so a null code column leaves its control's
                ' previous text in place instead of clearing it. For example, a null CD_VEICULO
                ' keeps whatever txt_Veiculo showed before.
                If IsNumeric(TbNotaEmitida.Fields("CD_NOTA").Value) = True Then txt_Codigo.Text = TbNotaEmitida.Fields("CD_NOTA").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_NOTA").Value) = True Then lbl_Cod.Text = TbNotaEmitida.Fields("CD_NOTA").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_SINTEGRA").Value) = True Then lbl_Cod_Modelo.Text = TbNotaEmitida.Fields("CD_SINTEGRA").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_FILIAL").Value) = True Then ed_Filial.Text = TbNotaEmitida.Fields("CD_FILIAL").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_STATUS").Value) = True Then ed_Status.Text = TbNotaEmitida.Fields("CD_STATUS").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_ENTIDADE").Value) = True Then txt_Entidade.Text = TbNotaEmitida.Fields("CD_ENTIDADE").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_CARTEIRA").Value) = True Then txt_Carteira.Text = TbNotaEmitida.Fields("CD_CARTEIRA").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_FORMA_PAGAMENTO").Value) = True Then txt_FrPagto.Text = TbNotaEmitida.Fields("CD_FORMA_PAGAMENTO").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_TRANSPORTADOR").Value) = True Then txt_Transportador.Text = TbNotaEmitida.Fields("CD_TRANSPORTADOR").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_TRANSPORTADOR_REDESPACHO").Value) = True Then txt_Transportador_Redespacho.Text = TbNotaEmitida.Fields("CD_TRANSPORTADOR_REDESPACHO").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_VEICULO").Value) = True Then txt_Veiculo.Text = TbNotaEmitida.Fields("CD_VEICULO").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_TIPODOCUMENTO").Value) = True Then txt_TipoDoc.Text = TbNotaEmitida.Fields("CD_TIPODOCUMENTO").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_SERIE_NF").Value) = True Then txt_SerieNF.Text = TbNotaEmitida.Fields("CD_SERIE_NF").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_MENSAGEM").Value) = True Then txt_OBSSped.Text = TbNotaEmitida.Fields("CD_MENSAGEM").Value
                If IsNumeric(TbNotaEmitida.Fields("CD_TOMADOR_FRETE").Value) = True Then txt_tomador_Frete.Text = TbNotaEmitida.Fields("CD_TOMADOR_FRETE").Value

                ' This is the only code field here whose label is explicitly blanked when the
                ' column is not numeric.
                If IsNumeric(TbNotaEmitida.Fields("CD_SOLICITACAO").Value) = True Then

                    lbl_Solicitacao.Text = "Nota Fiscal Referente à Solicitação de Transferência: " & TbNotaEmitida.Fields("CD_SOLICITACAO").Value

                Else

                    lbl_Solicitacao.Text = ""

                End If

                ' These flags are read without null checks and kept as form-level state rather
                ' than shown in controls.
                X_Conferencia_Produto_Tipo_Documento = TbNotaEmitida.Fields("X_CONFERENCIA_PRODUTO").Value
                X_Nota_Importacao = TbNotaEmitida.Fields("X_NOTA_IMPORTACAO").Value
                X_Estoque_Futuro = TbNotaEmitida.Fields("X_ESTOQUE_FUTURO").Value
                X_Credito_IPI = TbNotaEmitida.Fields("X_CREDITO_IPI").Value
                X_Bloquear_Edicao_Dados = TbNotaEmitida.Fields("X_BLOQUEAR_EDICAO_DADOS").Value
                'Campos da Nota Importacao
                X_Valor_Unitario_Rateio = TbNotaEmitida.Fields("X_VALOR_UNITARIO_RATEIO").Value
                X_Atualiza_Data_Ultima_Compra = TbNotaEmitida.Fields("X_ATUALIZA_DATA_ULTIMA_COMPRA").Value

                ' The additional unit value box can be edited only when the note spreads
                ' additional value per unit.
                If X_Valor_Unitario_Rateio = True Then
                    txt_VlAdicionalUnitario.Enabled = True
                Else
                    txt_VlAdicionalUnitario.Enabled = False
                End If

                ' If X_ESTOQUE_FUTURO is true, arrival can be reported and reversal is off. If it
                ' is false, reversal is on only when X_ESTOQUE_FUTURO_TIPO_DOCUMENTO is true. If
                ' both are false, both buttons are off.
                If TbNotaEmitida.Fields("X_ESTOQUE_FUTURO").Value = True Then

                    btn_Informar_Chegada_Mercadoria.Enabled = True
                    btn_Estornar_Chegada_Mercadoria.Enabled = False

                Else

                    btn_Informar_Chegada_Mercadoria.Enabled = False

                    If TbNotaEmitida.Fields("X_ESTOQUE_FUTURO_TIPO_DOCUMENTO").Value = True Then
                        btn_Estornar_Chegada_Mercadoria.Enabled = True
                    Else
                        btn_Estornar_Chegada_Mercadoria.Enabled = False
                    End If

                End If

                'Habilita, caso seja nota de exportação
                If TbNotaEmitida.Fields("X_NOTA_EXPORTACAO").Value = True Then

                    ' The embarkation place and state fields, with their captions, can be used
                    ' only on export notes.
                    txt_Local_Embarque.Enabled = True
                    txt_UF_Embarque.Enabled = True

                    lab_Local_Embarque.Enabled = True
                    lab_UF_Embarque.Enabled = True

                Else

                    txt_Local_Embarque.Enabled = False
                    txt_UF_Embarque.Enabled = False

                    lab_Local_Embarque.Enabled = False
                    lab_UF_Embarque.Enabled = False

                End If

                ' txt_TipoDoc was filled from this row a few lines above, or kept its old text if
                ' the column was not numeric. Types 1 and 2 show the imported billing note, types
                ' 3 and 4 show the imported entry note, and any other type leaves
                ' ed_Lancamento_Faturamento unchanged.
                Select Case txt_TipoDoc.Text

                    Case "1", "2"

                        If IsNumeric(TbNotaEmitida.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value) = True Then ed_Lancamento_Faturamento.Text = TbNotaEmitida.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value

                    Case "3", "4"

                        If IsNumeric(TbNotaEmitida.Fields("CD_NOTA_ENTRADA_IMPORTADA").Value) = True Then ed_Lancamento_Faturamento.Text = TbNotaEmitida.Fields("CD_NOTA_ENTRADA_IMPORTADA").Value

                End Select

                ' Text columns are guarded with IsDBNull. The document number, NF-e key and
                ' protocol are cleared on null, while the other text fields keep their previous
                ' text.
                If Not IsDBNull(TbNotaEmitida.Fields("NR_DOCUMENTO").Value) Then ed_Documento.Text = TbNotaEmitida.Fields("NR_DOCUMENTO").Value Else ed_Documento.Text = ""
                If Not IsDBNull(TbNotaEmitida.Fields("DS_ESPECIE").Value) Then txt_Especie.Text = TbNotaEmitida.Fields("DS_ESPECIE").Value
                If Not IsDBNull(TbNotaEmitida.Fields("DS_MARCA").Value) Then txt_Marca.Text = TbNotaEmitida.Fields("DS_MARCA").Value
                If Not IsDBNull(TbNotaEmitida.Fields("DS_OBS").Value) Then txt_OBS.Text = TbNotaEmitida.Fields("DS_OBS").Value
                If Not IsDBNull(TbNotaEmitida.Fields("DS_LOCAL_EMBARQUE_EXPORTACAO").Value) Then txt_Local_Embarque.Text = TbNotaEmitida.Fields("DS_LOCAL_EMBARQUE_EXPORTACAO").Value
                If Not IsDBNull(TbNotaEmitida.Fields("DS_UF_EMBARQUE_EXPORTACAO").Value) Then txt_UF_Embarque.Text = TbNotaEmitida.Fields("DS_UF_EMBARQUE_EXPORTACAO").Value

                'Atualiza Numero e Codigo da NFE
                If Not IsDBNull(TbNotaEmitida.Fields("NR_CHAVE_NFE").Value) Then ed_NFE.Text = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value Else ed_NFE.Text = ""
                If Not IsDBNull(TbNotaEmitida.Fields("NR_PROTOCOLO_NFE").Value) Then ed_NrProtocoloNFE.Text = TbNotaEmitida.Fields("NR_PROTOCOLO_NFE").Value Else ed_NrProtocoloNFE.Text = ""
                If Not IsDBNull(TbNotaEmitida.Fields("NR_ORDEM_COMPRA").Value) Then txt_NrOrdemCompra.Text = TbNotaEmitida.Fields("NR_ORDEM_COMPRA").Value

                'Status da NF-e
                If IsNumeric(TbNotaEmitida.Fields("CD_STATUS_NFE_RETORNO").Value) = True Then ed_Status_NFE.Text = TbNotaEmitida.Fields("CD_STATUS_NFE_RETORNO").Value Else ed_Status_NFE.Text = ""

                ' The box becomes "code : description". For example, code 100 with description
                ' "Autorizado" gives "100 : Autorizado". A null description blanks the whole box,
                ' even when the code was set on the line above.
                If Not IsDBNull(TbNotaEmitida.Fields("DS_STATUS_NFE_RETORNO").Value) Then ed_Status_NFE.Text = ed_Status_NFE.Text + " : " & TbNotaEmitida.Fields("DS_STATUS_NFE_RETORNO").Value Else ed_Status_NFE.Text = ""

                If IsDate(TbNotaEmitida.Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value) = True Then

                    ' The cancellation protocol date is appended with " - " only when the status
                    ' text is not blank, so it never appears on its own.
                    If Trim(ed_Status_NFE.Text) <> "" Then ed_Status_NFE.Text = ed_Status_NFE.Text + " - " & TbNotaEmitida.Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value

                End If

                If IsNumeric(TbNotaEmitida.Fields("CD_FRETE").Value) = True Then txt_Frete.Text = TbNotaEmitida.Fields("CD_FRETE").Value

                If IsDate(TbNotaEmitida.Fields("DT_EMISSAO").Value) = True Then txt_DtEmissao.Text = TbNotaEmitida.Fields("DT_EMISSAO").Value
                If IsDate(TbNotaEmitida.Fields("DT_LANCAMENTO").Value) = True Then txt_DtLancamento.Text = TbNotaEmitida.Fields("DT_LANCAMENTO").Value
                If IsDate(TbNotaEmitida.Fields("DT_SAIDA").Value) = True Then txt_DtSaida.Text = TbNotaEmitida.Fields("DT_SAIDA").Value
                If IsDate(TbNotaEmitida.Fields("DT_CADASTRO").Value) = True Then lbl_DtCadastro.Text = TbNotaEmitida.Fields("DT_CADASTRO").Value
                If IsDate(TbNotaEmitida.Fields("DT_ATUALIZACAO").Value) = True Then lbl_DtAtualizacao.Text = TbNotaEmitida.Fields("DT_ATUALIZACAO").Value
                ' The "HH:mm:ss" format renders the saved time in 24-hour form.
                If IsDate(TbNotaEmitida.Fields("HR_SAIDA").Value) = True Then txt_Hora_Saida.Text = Format(TbNotaEmitida.Fields("HR_SAIDA").Value, "HH:mm:ss")

                Set_Informacoes_Extras(Me, TbNotaEmitida.Fields("CD_ORIGEM_DADOS").Value, New Opcoes_Informacoes_Extras(True))

                'Esses campos são muito utilizados na NF-e
                If IsNumeric(TbNotaEmitida.Fields("NR_PESO_LIQUIDO").Value) = True Then txt_NrPeso_Liquido.Text = TbNotaEmitida.Fields("NR_PESO_LIQUIDO").Value
                If IsNumeric(TbNotaEmitida.Fields("NR_PESO_BRUTO").Value) = True Then txt_NrPeso_Bruto.Text = TbNotaEmitida.Fields("NR_PESO_BRUTO").Value
                If IsNumeric(TbNotaEmitida.Fields("NR_PESO_DESTINO").Value) = True Then ed_NrPeso_Destino.Text = TbNotaEmitida.Fields("NR_PESO_DESTINO").Value

                If IsNumeric(TbNotaEmitida.Fields("NR_QUANTIDADE").Value) = True Then txt_QtdeVolumes.Text = TbNotaEmitida.Fields("NR_QUANTIDADE").Value

                If IsNumeric(TbNotaEmitida.Fields("VL_FRETEAP").Value) = True Then txt_VlFrete_Conhecimento.Text = TbNotaEmitida.Fields("VL_FRETEAP").Value
                If IsNumeric(TbNotaEmitida.Fields("VL_FRETE").Value) = True Then txt_VlFrete_NF.Text = TbNotaEmitida.Fields("VL_FRETE").Value
                If IsNumeric(TbNotaEmitida.Fields("VL_SEGURO").Value) = True Then txt_VlSeguro.Text = TbNotaEmitida.Fields("VL_SEGURO").Value

                If IsNumeric(TbNotaEmitida.Fields("VL_TOTAL_ADICIONAL_RATEAR").Value) = True Then txt_VlAdicionalUnitario.Text = TbNotaEmitida.Fields("VL_TOTAL_ADICIONAL_RATEAR").Value

                If IsNumeric(TbNotaEmitida.Fields("VL_OUTRAS").Value) = True Then txt_VlOutras.Text = TbNotaEmitida.Fields("VL_OUTRAS").Value

                If IsNumeric(TbNotaEmitida.Fields("VL_DESCONTO").Value) = True Then txt_VlDesconto.Text = TbNotaEmitida.Fields("VL_DESCONTO").Value

                'Frete que é de responsabilidade da empresa em caso de FOB
                If IsNumeric(TbNotaEmitida.Fields("VL_FRETE_FOB").Value) = True Then txt_VlFrete_FOB.Text = TbNotaEmitida.Fields("VL_FRETE_FOB").Value

                'Cota Capital Cooperado
                If IsNumeric(TbNotaEmitida.Fields("PR_COTA_CAPITAL_FUNRURAL").Value) = True Then Pr_Cota_Capital = TbNotaEmitida.Fields("PR_COTA_CAPITAL_FUNRURAL").Value


                ' These two columns are also read a few lines above. Either read gives the same
                ' text from the same record.
                If Not IsDBNull(TbNotaEmitida.Fields("DS_ESPECIE").Value) Then txt_Especie.Text = TbNotaEmitida.Fields("DS_ESPECIE").Value
                If Not IsDBNull(TbNotaEmitida.Fields("DS_MARCA").Value) Then txt_Marca.Text = TbNotaEmitida.Fields("DS_MARCA").Value
                If Not IsDBNull(TbNotaEmitida.Fields("DS_LACRES").Value) Then txt_Lacres.Text = TbNotaEmitida.Fields("DS_LACRES").Value
                If Not IsDBNull(TbNotaEmitida.Fields("DS_NUMERACAO_VOLUMES").Value) Then txt_NrVolumes.Text = TbNotaEmitida.Fields("DS_NUMERACAO_VOLUMES").Value

                If Not IsDBNull(TbNotaEmitida.Fields("NR_ORDEM_CARREGAMENTO").Value) Then txt_NrOrdemCarregamento.Text = TbNotaEmitida.Fields("NR_ORDEM_CARREGAMENTO").Value

                If Not IsDBNull(TbNotaEmitida.Fields("CD_TABELA_CONTABIL").Value) Then txt_TabelaContabil.Text = TbNotaEmitida.Fields("CD_TABELA_CONTABIL").Value
                If Not IsDBNull(TbNotaEmitida.Fields("DS_TABELA_CONTABIL").Value) Then lbl_TabelaContabil.Text = TbNotaEmitida.Fields("DS_TABELA_CONTABIL").Value

                ' A fresh CancelEventArgs starts with Cancel set to False. Its value after the
                ' handlers run is never checked, so calling them here only refreshes dependent
                ' fields and cannot block loading.
                Dim Dummy_Event As New CancelEventArgs

                'Finalidade da NFe
                If IsNumeric(TbNotaEmitida.Fields("NR_FINALIDADE_NFE").Value) = True Then
                    txt_Finalidade_NFe.Text = TbNotaEmitida.Fields("NR_FINALIDADE_NFE").Value
                    ' The Validating handler is called directly with the form as sender, so it
                    ' runs as if the user had left the field.
                    txt_Finalidade_NFe_Validating(Me, Dummy_Event)

                End If

                'Tipo de NFe
                If IsNumeric(TbNotaEmitida.Fields("NR_TIPO_NFE").Value) = True Then

                    txt_Tipo_NFe.Text = TbNotaEmitida.Fields("NR_TIPO_NFE").Value
                    txt_Tipo_NFe_Validating(Me, Dummy_Event)

                End If

                ' A CD_OPERACAO of 1 is shown as ENTRADA with origin "31", and any other value as
                ' SAÍDA with origin "32". txt_Origem is replaced by a new TextBox that is not
                ' added to the form and only carries the text.
                If TbNotaEmitida.Fields("CD_OPERACAO").Value = 1 Then

                    lbl_Operacao.Text = "ENTRADA"
                    txt_Origem = New TextBox With {.Text = "31"}

                Else

                    lbl_Operacao.Text = "SAÍDA"
                    txt_Origem = New TextBox With {.Text = "32"}

                End If

                X_Contra_Nota = TbNotaEmitida.Fields("X_CONTRA_NOTA_PRODUTOR").Value

                Dim Evento As New CancelEventArgs

                ' A separate event object is used for the embarkation state check. As with the
                ' others, its result is ignored.
                txt_UF_Embarque_Validating(Me, Evento)

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                ' DoEvents again lets the status bar show the new phase before the descriptive
                ' labels are filled.
                Application.DoEvents()

                ' ------------------------------------------------------------------------------------
                ' Labels (Outros Campos)
                ' ------------------------------------------------------------------------------------

                If Not IsDBNull(TbNotaEmitida.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = TbNotaEmitida.Fields("DS_LOGIN").Value

                ' The description labels below follow the same rule as the text fields: a null
                ' column leaves the previous label text unchanged.
                If Not IsDBNull(TbNotaEmitida.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = TbNotaEmitida.Fields("DS_LOGINAT").Value

                'Entidade
                If Not IsDBNull(TbNotaEmitida.Fields("DS_ENTIDADE").Value) Then lbl_Entidade.Text = TbNotaEmitida.Fields("DS_ENTIDADE").Value & "  CNPJ: " & TbNotaEmitida.Fields("NR_CPFCNPJ_ENTIDADE").Value & "  INSC. ESTADUAL: " & TbNotaEmitida.Fields("NR_IE_ENTIDADE").Value & "  -  " & TbNotaEmitida.Fields("DS_CIDADE_ENTIDADE").Value & "/" & TbNotaEmitida.Fields("DS_UF_ENTIDADE").Value

                'Filial
                If Not IsDBNull(TbNotaEmitida.Fields("DS_FILIAL").Value) Then lbl_Filial.Text = TbNotaEmitida.Fields("DS_FILIAL").Value

                'Carteira
                If Not IsDBNull(TbNotaEmitida.Fields("DS_CARTEIRA").Value) Then lbl_Carteira.Text = TbNotaEmitida.Fields("DS_CARTEIRA").Value

                'Forma de Pagamento
                If Not IsDBNull(TbNotaEmitida.Fields("DS_FORMA_PAGAMENTO").Value) Then lbl_FrPagto.Text = TbNotaEmitida.Fields("DS_FORMA_PAGAMENTO").Value

                'Transportador
                If Not IsDBNull(TbNotaEmitida.Fields("DS_TRANSPORTADOR").Value) Then lbl_Transportador.Text = TbNotaEmitida.Fields("DS_TRANSPORTADOR").Value

                'Transportador Redespacho
                If Not IsDBNull(TbNotaEmitida.Fields("DS_TRANSPORTADOR_REDESPACHO").Value) Then lbl_Transportador_Redespacho.Text = TbNotaEmitida.Fields("DS_TRANSPORTADOR_REDESPACHO").Value

                'Status
                If Not IsDBNull(TbNotaEmitida.Fields("DS_STATUS").Value) Then lbl_Status.Text = TbNotaEmitida.Fields("DS_STATUS").Value

                'Tipo de Documento
                If Not IsDBNull(TbNotaEmitida.Fields("DS_TIPODOCUMENTO").Value) Then lbl_TipoDoc.Text = TbNotaEmitida.Fields("DS_TIPODOCUMENTO").Value

                'Veiculo
                If Not IsDBNull(TbNotaEmitida.Fields("DS_VEICULO").Value) Then lbl_Veiculo.Text = TbNotaEmitida.Fields("DS_VEICULO").Value

                'Frete
                If Not IsDBNull(TbNotaEmitida.Fields("DS_FRETE").Value) Then lbl_Frete.Text = TbNotaEmitida.Fields("DS_FRETE").Value

                'Serie de Nota Fiscal
                If Not IsDBNull(TbNotaEmitida.Fields("DS_SERIE_NF").Value) Then lbl_SerieNF.Text = TbNotaEmitida.Fields("DS_SERIE_NF").Value

                'Mensagem da NFe
                If Not IsDBNull(TbNotaEmitida.Fields("DS_MENSAGEM").Value) Then lbl_OBSSped.Text = TbNotaEmitida.Fields("DS_MENSAGEM").Value

                'Tomador do Frete
                If Not IsDBNull(TbNotaEmitida.Fields("DS_TOMADOR_FRETE").Value) Then lbl_tomador_Frete.Text = TbNotaEmitida.Fields("DS_TOMADOR_FRETE").Value

                'ComboBoxes e CheckBoxes
                'Indicador de Presença do Comprador
                cmb_Nr_Ind_Pres.SelectedIndex = Get_Index_Colecao_Nr_Ind_Pres(TbNotaEmitida.Fields("NR_IND_PRES").Value)

                'Destino da Operação
                cmb_Nr_Destino_Operacao.SelectedIndex = Convert.ToInt32(TbNotaEmitida.Fields("NR_DESTINO_OPERACAO").Value)

                'Se o número da Série estiver em branco
                Dim Cd_Serie As String = ""

                ' The series box is still not numeric after loading, so the note has no usable
                ' series. The default series Nr_Serie_Padrao_NF is preferred, and the filial's
                ' series table is searched only when the default is not numeric.
                If Not IsNumeric(txt_SerieNF.Text) Then

                    If IsNumeric(Nr_Serie_Padrao_NF) Then

                        Cd_Serie = Nr_Serie_Padrao_NF

                    Else

                        frm_Principal.st_Status.Text = "Buscando Série NF da Filial."
                        Application.DoEvents()

                        ' The lookup filters TBL_EMPRESAS_FILIAIS_SERIE_NOTAS by the filial just
                        ' loaded, the current company and X_ATIVO = 1, and asks for CD_SERIE.
                        Cd_Serie = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "CD_SERIE", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa & " AND X_ATIVO = 1", "", "", False)

                    End If

                    ' A numeric series is shown and validated, written to TBL_NOTAS_EMITIDAS for
                    ' this note, and then the whole note is reloaded. A non-numeric result closes
                    ' the form.
                    If IsNumeric(Cd_Serie) Then

                        frm_Principal.st_Status.Text = "Buscando dados da Série."
                        Application.DoEvents()

                        txt_SerieNF.Text = Cd_Serie

                        txt_SerieNF_Validating(Me, Dummy_Event)

                        ' txt_DescCampo is cleared after the forced validation, so the captured
                        ' field text does not carry over into the reload.
                        txt_DescCampo = ""

                        frm_Principal.st_Status.Text = "Atualizando Número de  Série."
                        Application.DoEvents()

                        ' lbl_Cod was filled from CD_NOTA of this same row, so the UPDATE targets
                        ' the note just loaded.
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_SERIE_NF = " & Me.txt_SerieNF.Text & " WHERE CD_NOTA = " & Me.lbl_Cod.Text)

                        GravarMD5(String.Format("CD_NOTA = {0}", Me.lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")

                        'Atualiza Informações
                        Codigo_Pesquisado = lbl_Cod.Text

                        ' The recursive call reads the row again from the view, including
                        ' CD_SERIE_NF, and runs the full load with the saved series.
                        Localizar()

                        ' The inner call has already run the closing steps (series check, totals,
                        ' buttons, status). Returning here keeps this outer call from running them
                        ' a second time on older state.
                        Exit Sub

                    Else

                        ' With no series available the note cannot continue, so the user is warned
                        ' and the form is closed.
                        MsgBox("Nenhuma Série de Nota Fiscal esta Vinculada para a Filial Atual.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        Loading_Fim()
                        Me.Close()
                        Exit Sub

                    End If

                End If

                'Mensagen de NFe Denegada
                If Mid(ed_Status_NFE.Text, 1, 3) = "301" Or Mid(ed_Status_NFE.Text, 1, 3) = "302" Then

                    ' The status box begins with the return code. For example, "301 : ..." or "302
                    ' : ..." makes the first three characters match, and the denial mark is
                    ' appended to the status label.
                    lbl_Status.Text = lbl_Status.Text & " [ NF-e DENEGADA ]."

                End If

                ' The series check runs only after the series has been settled above. Every path
                ' that reaches it has a numeric series in txt_SerieNF.
                Verifica_Serie_NF()

                ' The NF-e customization check runs only when the NF-e button is enabled at this
                ' point.
                If btn_NFE.Enabled = True Then

                    Verifica_Personalizacao_NFE()

                End If

                ' The indicator is switched off here only on the path that reaches the end of the
                ' With block. The early exits call Loading_Fim instead.
                Loading.LoadingCircleControl.Active = False

            End With

            ' The active control's text is captured only when neither frm_Chamou nor frm_Nome is
            ' "CHAMOU_CADASTRO". Either one matching skips the capture.
            If frm_Chamou <> "CHAMOU_CADASTRO" And frm_Nome <> "CHAMOU_CADASTRO" Then

                If ActiveControl Is Nothing = False Then txt_DescCampo = ActiveControl.Text

            End If

            ' Totals are loaded after all header fields are filled and the recordset is no longer
            ' needed in the With block.
            Carrega_Totais_NF()

            Controla_Botoes(4)

            ' The status reads "Pronto." only on the full success path. The early exits leave the
            ' earlier "Aguarde..." text in place.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            ' Any exception from the query, field access or the handlers called here is reported
            ' with the method name and the form name. Controls filled before the failure keep
            ' their new values.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

End Class
