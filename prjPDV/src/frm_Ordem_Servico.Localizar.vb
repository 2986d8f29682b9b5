' Loads one service order, chosen by the form-level Codigo_Pesquisado, from the SEL_ORDEM_SERVICO
' view through the ADODB recordset TbOrdem_Servico and copies its columns into the form's text
' boxes, labels and currency state. Localizar is the only method. It runs a fixed sequence: guard
' checks, close and reopen the recordset, fill the codes, texts and dates, fill the joined
' descriptions, then resolve the currency and the linked budget. It finishes by recalculating
' totals and setting the button state. Status-bar text and the loading indicator report progress,
' and any exception is passed to Trata_Erros.
Imports System.Data.SqlClient
Imports ADODB

Imports Mivorio.Empresarial.Bibliotecas

Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Biblioteca

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    Private Sub Localizar()

        Try

            ' Codigo_Pesquisado must be set before this call, and zero means there is nothing to
            ' look up. It is reset to 0 right after the query, so a second call without a new code
            ' exits here.
            If Codigo_Pesquisado = 0 Then Exit Sub
            Type_Cast(Me)
            ' The recordset is checked only after Type_Cast(Me) has run. If it is still Nothing,
            ' the form is left as it is.
            If TbOrdem_Servico Is Nothing Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            ' DoEvents lets the status bar repaint before the query blocks the UI thread.
            Application.DoEvents()

            Loading_Inicia()

            Dim WsTexto As String
            ' A State of 1 means the recordset is open, and ADO raises an error when Open is
            ' called on a recordset that is already open, so it is closed first.
            If TbOrdem_Servico.State = 1 Then TbOrdem_Servico.Close()

            Loading.LoadingCircleControl.Active = True

            WsTexto = "SELECT * FROM DBO.SEL_ORDEM_SERVICO WHERE (CD_ORDEM = " & CStr(Codigo_Pesquisado) & ")"
            ' No connection argument is passed, so Open uses the connection already attached to
            ' TbOrdem_Servico. The requested code is built straight into the WHERE clause as a
            ' number.
            TbOrdem_Servico.Open(WsTexto, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

            Codigo_Pesquisado = 0
            WsTexto = String.Empty

            ' A count of -1, which ADO returns when it cannot tell the count, is handled here the
            ' same way as 0. In both cases the indicator is stopped and the form keeps its earlier
            ' contents.
            If TbOrdem_Servico.RecordCount <= 0 Then
                Loading_Fim()
                Exit Sub
            End If

            ' Each IsNumeric guard skips Null or non-numeric values. A skipped control is not
            ' cleared and keeps whatever it showed before. For example, if CD_CLIENTE is Null,
            ' txt_Cliente keeps its previous text. The same code fills both txt_Codigo and
            ' lbl_Cod, and lbl_Cod is used later in the budget lookup.
            If IsNumeric(TbOrdem_Servico.Fields("CD_ORDEM").Value) Then txt_Codigo.Text = TbOrdem_Servico.Fields("CD_ORDEM").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_ORDEM").Value) Then lbl_Cod.Text = TbOrdem_Servico.Fields("CD_ORDEM").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_STATUS").Value) Then ed_Status.Text = TbOrdem_Servico.Fields("CD_STATUS").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_CLIENTE").Value) Then txt_Cliente.Text = TbOrdem_Servico.Fields("CD_CLIENTE").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_EQUIPAMENTO").Value) Then txt_Equipamento.Text = TbOrdem_Servico.Fields("CD_EQUIPAMENTO").Value
            If IsNumeric(TbOrdem_Servico.Fields("NR_ANO_FABRICACAO").Value) Then txt_Ano_Fabricacao.Text = TbOrdem_Servico.Fields("NR_ANO_FABRICACAO").Value
            If IsNumeric(TbOrdem_Servico.Fields("NR_ANO_MODELO").Value) Then txt_Ano_Modelo.Text = TbOrdem_Servico.Fields("NR_ANO_MODELO").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_MARCA").Value) Then txt_Marca.Text = TbOrdem_Servico.Fields("CD_MARCA").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_MODELO").Value) Then txt_Modelo.Text = TbOrdem_Servico.Fields("CD_MODELO").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_CARTEIRA").Value) Then txt_Carteira.Text = TbOrdem_Servico.Fields("CD_CARTEIRA").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_FORMA_PAGAMENTO").Value) Then txt_FrPagto.Text = TbOrdem_Servico.Fields("CD_FORMA_PAGAMENTO").Value
            If IsNumeric(TbOrdem_Servico.Fields("VL_DESCONTO").Value) Then txt_VlDesconto.Text = TbOrdem_Servico.Fields("VL_DESCONTO").Value
            If IsNumeric(TbOrdem_Servico.Fields("PR_DESCONTO").Value) Then txt_PrDesconto.Text = TbOrdem_Servico.Fields("PR_DESCONTO").Value
            If IsNumeric(TbOrdem_Servico.Fields("VL_FRETE").Value) Then txt_VlFrete_NF.Text = TbOrdem_Servico.Fields("VL_FRETE").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_VENDEDOR").Value) Then txt_Vendedor.Text = TbOrdem_Servico.Fields("CD_VENDEDOR").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_STATUS_SITUACAO").Value) Then txt_Status_Situacao.Text = TbOrdem_Servico.Fields("CD_STATUS_SITUACAO").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_TERCEIRO").Value) Then txt_Terceiro.Text = TbOrdem_Servico.Fields("CD_TERCEIRO").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_VEICULO").Value) Then txt_Veiculo.Text = TbOrdem_Servico.Fields("CD_VEICULO").Value
            If IsNumeric(TbOrdem_Servico.Fields("NR_BLOCO_OS").Value) Then txt_NrBloco.Text = TbOrdem_Servico.Fields("NR_BLOCO_OS").Value
            If IsNumeric(TbOrdem_Servico.Fields("NR_QUILOMETRAGEM").Value) Then txt_Quilometragem.Text = TbOrdem_Servico.Fields("NR_QUILOMETRAGEM").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_TIPO_ATENDIMENTO").Value) Then txt_Tipo_Atendimento.Text = TbOrdem_Servico.Fields("CD_TIPO_ATENDIMENTO").Value
            If IsNumeric(TbOrdem_Servico.Fields("CD_OBRA").Value) Then txt_Obra.Text = TbOrdem_Servico.Fields("CD_OBRA").Value

            ' Text columns are checked only for Null, so an empty string is still written and does
            ' clear the control.
            If Not IsDBNull(TbOrdem_Servico.Fields("NR_TELEFONE").Value) Then txt_NrTelefone.Text = TbOrdem_Servico.Fields("NR_TELEFONE").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("NR_SERIE").Value) Then txt_NrSerie.Text = TbOrdem_Servico.Fields("NR_SERIE").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("NR_PLACA").Value) Then txt_NrPlaca.Text = TbOrdem_Servico.Fields("NR_PLACA").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("NR_RENAVAM").Value) Then txt_NrRenavam.Text = TbOrdem_Servico.Fields("NR_RENAVAM").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_OBS").Value) Then txt_OBS.Text = TbOrdem_Servico.Fields("DS_OBS").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("NR_DOCUMENTO_ENTRADA").Value) Then txt_Documento.Text = TbOrdem_Servico.Fields("NR_DOCUMENTO_ENTRADA").Value

            If Not IsDBNull(TbOrdem_Servico.Fields("DS_OBS_INTERNA").Value) Then txt_Observacoes_Internas.Text = TbOrdem_Servico.Fields("DS_OBS_INTERNA").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_OBS_TRANSPORTE").Value) Then txt_Observacoes_Transporte.Text = TbOrdem_Servico.Fields("DS_OBS_TRANSPORTE").Value

            ' The IsDate checks skip Null. A date is turned into text by implicit conversion,
            ' which follows the current culture's date format.
            If IsDate(TbOrdem_Servico.Fields("DT_EMISSAO").Value) Then txt_DtEmissao.Text = TbOrdem_Servico.Fields("DT_EMISSAO").Value
            If IsDate(TbOrdem_Servico.Fields("DT_LANCAMENTO").Value) Then txt_DtLancamento.Text = TbOrdem_Servico.Fields("DT_LANCAMENTO").Value
            If IsDate(TbOrdem_Servico.Fields("DT_GARANTIA").Value) Then txt_DtGarantia.Text = TbOrdem_Servico.Fields("DT_GARANTIA").Value
            If IsDate(TbOrdem_Servico.Fields("DT_ENTREGA").Value) Then txt_DtEntrega.Text = TbOrdem_Servico.Fields("DT_ENTREGA").Value
            ' The time columns are shown as 24-hour text, so 2:05 PM becomes 14:05:00. Only
            ' HR_ENTREGA goes through CDate first, and the other three pass the raw field value to
            ' Format.
            If IsDate(TbOrdem_Servico.Fields("HR_ENTREGA").Value) Then txt_HrEntrega.Text = Format(CDate(TbOrdem_Servico.Fields("HR_ENTREGA").Value), "HH:mm:ss")
            If IsDate(TbOrdem_Servico.Fields("HR_INICIO").Value) Then txt_Hora_Inicio.Text = Format(TbOrdem_Servico.Fields("HR_INICIO").Value, "HH:mm:ss")
            If IsDate(TbOrdem_Servico.Fields("HR_CHEGADA").Value) Then txt_HrChegada.Text = Format(TbOrdem_Servico.Fields("HR_CHEGADA").Value, "HH:mm:ss")
            If IsDate(TbOrdem_Servico.Fields("HR_SAIDA").Value) Then txt_HrSaida.Text = Format(TbOrdem_Servico.Fields("HR_SAIDA").Value, "HH:mm:ss")

            ' X_ENVIAR is used directly as the item index, so 0 selects the first entry and 1 the
            ' second. The value must fall inside the combo's item range.
            cmb_Enviar.SelectedIndex = Convert.ToInt32(TbOrdem_Servico.Fields("X_ENVIAR").Value)
            If IsNumeric(TbOrdem_Servico.Fields("VL_COTACAO").Value) Then txt_VlCotacao.Text = TbOrdem_Servico.Fields("VL_COTACAO").Value

            ' The DT_CADASTRO and DT_ATUALIZACAO assignments are repeated below. Only the credit
            ' authorization date is new in the second group.
            If IsDate(TbOrdem_Servico.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = TbOrdem_Servico.Fields("DT_CADASTRO").Value
            If IsDate(TbOrdem_Servico.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = TbOrdem_Servico.Fields("DT_ATUALIZACAO").Value

            If IsDate(TbOrdem_Servico.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = TbOrdem_Servico.Fields("DT_CADASTRO").Value
            If IsDate(TbOrdem_Servico.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = TbOrdem_Servico.Fields("DT_ATUALIZACAO").Value
            If IsDate(TbOrdem_Servico.Fields("DT_AUTORIZACAO_CREDITO").Value) Then lbl_DtAutorizacao_Credito.Text = TbOrdem_Servico.Fields("DT_AUTORIZACAO_CREDITO").Value


            If Not IsDBNull(TbOrdem_Servico.Fields("CD_VENDEDOR_INDICADOR").Value) Then txt_Vendedor_Indicador_Venda.Text = TbOrdem_Servico.Fields("CD_VENDEDOR_INDICADOR").Value

            ' The form and the row's CD_ORIGEM_DADOS value go to Set_Informacoes_Extras, along
            ' with an options object built with True.
            Set_Informacoes_Extras(Me, TbOrdem_Servico.Fields("CD_ORIGEM_DADOS").Value, New Opcoes_Informacoes_Extras(True))

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
            Application.DoEvents()

            ' The user and description columns below come from the view's joined columns. They
            ' fill labels next to the code boxes filled above, and each one is skipped when it is
            ' Null.
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = TbOrdem_Servico.Fields("DS_LOGIN").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = TbOrdem_Servico.Fields("DS_LOGINAT").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_USUARIO_AUTORIZOU_CREDITO").Value) Then lbl_Usuario_Autorizou_Credito.Text = TbOrdem_Servico.Fields("DS_USUARIO_AUTORIZOU_CREDITO").Value

            If Not IsDBNull(TbOrdem_Servico.Fields("DS_CARTEIRA").Value) Then lbl_Carteira.Text = TbOrdem_Servico.Fields("DS_CARTEIRA").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_FORMA_PAGAMENTO").Value) Then lbl_FrPagto.Text = TbOrdem_Servico.Fields("DS_FORMA_PAGAMENTO").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_STATUS").Value) Then lbl_Status.Text = TbOrdem_Servico.Fields("DS_STATUS").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_MODELO").Value) Then lbl_Modelo.Text = TbOrdem_Servico.Fields("DS_MODELO").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_MARCA").Value) Then lbl_Marca.Text = TbOrdem_Servico.Fields("DS_MARCA").Value

            If Not IsDBNull(TbOrdem_Servico.Fields("DS_EQUIPAMENTO").Value) Then lbl_Equipamento.Text = TbOrdem_Servico.Fields("DS_EQUIPAMENTO").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_CLIENTE").Value) Then txt_Cliente_Digitado.Text = TbOrdem_Servico.Fields("DS_CLIENTE").Value
            ' The client label combines name, tax number, state registration and city/UF. For a
            ' name "X", number "1", registration "2", city "Y" and UF "SP", the result is "X
            ' CNPJ: 1  INSC. ESTADUAL: 2  -  Y/SP". Only DS_CLIENTE is tested for Null.
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_CLIENTE").Value) Then lbl_Cliente.Text = TbOrdem_Servico.Fields("DS_CLIENTE").Value & "  CNPJ: " & TbOrdem_Servico.Fields("NR_CPFCNPJ_CLIENTE").Value & "  INSC. ESTADUAL: " & TbOrdem_Servico.Fields("NR_IE_CLIENTE").Value & "  -  " & TbOrdem_Servico.Fields("DS_CIDADE_CLIENTE").Value & "/" & TbOrdem_Servico.Fields("DS_UF_CLIENTE").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_CONTATO").Value) Then txt_Contato.Text = TbOrdem_Servico.Fields("DS_CONTATO").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_VENDEDOR").Value) Then lbl_Vendedor.Text = TbOrdem_Servico.Fields("DS_VENDEDOR").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_STATUS_SITUACAO").Value) Then lbl_Status_Situacao.Text = TbOrdem_Servico.Fields("DS_STATUS_SITUACAO").Value

            If Not IsDBNull(TbOrdem_Servico.Fields("DS_VEICULO").Value) Then lbl_Veiculo.Text = TbOrdem_Servico.Fields("DS_VEICULO").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_TIPO_ATENDIMENTO").Value) Then lbl_Tipo_Atendimento.Text = TbOrdem_Servico.Fields("DS_TIPO_ATENDIMENTO").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_OBRA").Value) Then lbl_Obra.Text = TbOrdem_Servico.Fields("DS_OBRA").Value
            If Not IsDBNull(TbOrdem_Servico.Fields("DS_TERCEIRO").Value) Then lbl_Terceiro.Text = TbOrdem_Servico.Fields("DS_TERCEIRO").Value

            If Not IsDBNull(TbOrdem_Servico.Fields("DS_VENDEDOR_INDICADOR").Value) Then lbl_Vendedor_Indicador_Venda.Text = TbOrdem_Servico.Fields("DS_VENDEDOR_INDICADOR").Value

            ' The credit-limit text is appended to the client label. It depends on txt_Cliente
            ' having been filled from CD_CLIENTE earlier. If CD_CLIENTE was Null, the previous
            ' client code is used.
            lbl_Cliente.Text += Get_Limite_Credito_Extenso(txt_Cliente.Text)

            If Not IsDBNull(TbOrdem_Servico.Fields("CD_TABELA_PRECO").Value) Then txt_Tabela_Preco.Text = TbOrdem_Servico.Fields("CD_TABELA_PRECO").Value
            ' The price-table description is written only when a table code exists. In that case a
            ' Null description gives an empty label.
            If Not IsDBNull(TbOrdem_Servico.Fields("CD_TABELA_PRECO").Value) Then lbl_Tabela_Preco.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_TABELA_PRECO").Value), TbOrdem_Servico.Fields("DS_TABELA_PRECO").Value, "")

            ' Unlike the guarded assignments above, the fields from here on are always written.
            ' Null becomes "0" for the numeric-looking fields such as atracação, berço and IMO,
            ' and "" for the rest, so earlier values are cleared.
            txt_Nr_Atracacao.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("NR_ATRACACAO").Value), TbOrdem_Servico.Fields("NR_ATRACACAO").Value, 0)
            txt_Berco.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("NR_BERCO").Value), TbOrdem_Servico.Fields("NR_BERCO").Value, 0)

            txt_Pais_De_Orgiem.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("CD_PAIS_ORIGEM").Value), TbOrdem_Servico.Fields("CD_PAIS_ORIGEM").Value, "")
            lbl_Pais_De_Orgiem.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_PAIS_ORIGEM").Value), TbOrdem_Servico.Fields("DS_PAIS_ORIGEM").Value, "")
            txt_Porto_De_Origem.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_PORTO_ORIGEM").Value), TbOrdem_Servico.Fields("DS_PORTO_ORIGEM").Value, "")

            txt_Pais_De_Destino.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("CD_PAIS_DESTINO").Value), TbOrdem_Servico.Fields("CD_PAIS_DESTINO").Value, "")
            lbl_Pais_De_Destino.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_PAIS_DESTINO").Value), TbOrdem_Servico.Fields("DS_PAIS_DESTINO").Value, "")
            txt_Porto_De_Destino.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_PORTO_DESTINO").Value), TbOrdem_Servico.Fields("DS_PORTO_DESTINO").Value, "")

            txt_LOA.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("VL_LOA").Value), TbOrdem_Servico.Fields("VL_LOA").Value, "")
            txt_IMO.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("NR_IMO").Value), TbOrdem_Servico.Fields("NR_IMO").Value, 0)

            txt_Nacionalidade.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_NACIONALIDADE").Value), TbOrdem_Servico.Fields("DS_NACIONALIDADE").Value, "")
            txt_Navegacao.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_NAVEGACAO").Value), TbOrdem_Servico.Fields("DS_NAVEGACAO").Value, "")
            txt_Tipo_De_Carga.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_TIPO_CARGA").Value), TbOrdem_Servico.Fields("DS_TIPO_CARGA").Value, "")
            txt_Material_Da_Carga.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_MATERIAL_CARGA").Value), TbOrdem_Servico.Fields("DS_MATERIAL_CARGA").Value, "")
            txt_Carregado.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("VL_CARREGADO").Value), TbOrdem_Servico.Fields("VL_CARREGADO").Value, "")
            txt_Descarregado.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("VL_DESCARREGADO").Value), TbOrdem_Servico.Fields("VL_DESCARREGADO").Value, "")
            txt_Armador.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_ARMADOR").Value), TbOrdem_Servico.Fields("DS_ARMADOR").Value, "")
            txt_Pais_Origem_Carga.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("CD_PAIS_ORIGEM_CARGA").Value), TbOrdem_Servico.Fields("CD_PAIS_ORIGEM_CARGA").Value, "")
            lbl_Pais_Origem_Carga.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_PAIS_ORIGEM_CARGA").Value), TbOrdem_Servico.Fields("DS_PAIS_ORIGEM_CARGA").Value, "")
            txt_Porto_Origem_Carga.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_PORTO_ORIGEM_CARGA").Value), TbOrdem_Servico.Fields("DS_PORTO_ORIGEM_CARGA").Value, "")
            txt_Pais_Destino_Carga.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("CD_PAIS_DESTINO_CARGA").Value), TbOrdem_Servico.Fields("CD_PAIS_DESTINO_CARGA").Value, "")
            lbl_Pais_Destino_Carga.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_PAIS_DESTINO_CARGA").Value), TbOrdem_Servico.Fields("DS_PAIS_DESTINO_CARGA").Value, "")
            txt_Porto_Destino_Carga.Text = If(Not IsDBNull(TbOrdem_Servico.Fields("DS_PORTO_DESTINO_CARGA").Value), TbOrdem_Servico.Fields("DS_PORTO_DESTINO_CARGA").Value, "")


            ' Currency state is loaded only when CD_MOEDA is present. CarregarMoeda receives the
            ' code and the rate as a Decimal. MoedaCliente then supplies the code and singular
            ' name shown on the form.
            If Not IsDBNull(TbOrdem_Servico.Fields("CD_MOEDA").Value) Then
                MoedaCliente = Financeiro.Moedas.Moeda.CarregarMoeda(TbOrdem_Servico.Fields("CD_MOEDA").Value, CDec(TbOrdem_Servico.Fields("VL_COTACAO").Value))
                ' Vl_Cotacao replaces a rate of zero with 1, so the stored rate is never zero. A
                ' rate of 0 gives 1, and 5.25 stays 5.25.
                Vl_Cotacao = If(CDbl(TbOrdem_Servico.Fields("VL_COTACAO").Value) = 0, 1, CDbl(TbOrdem_Servico.Fields("VL_COTACAO").Value))
                txt_Moeda.Text = MoedaCliente.Cd_Moeda
                lbl_Moeda.Text = MoedaCliente.Ds_Moeda_Singular
            End If

            ' A numeric CD_ORCAMENTO on the order means it was created from that budget. Otherwise
            ' the reverse link is searched.
            If IsNumeric(TbOrdem_Servico.Fields("CD_ORCAMENTO").Value) Then
                lbl_Orcamento.Text = "Ordem de Serviço Gerada Através do Orçamento Nr.: " & TbOrdem_Servico.Fields("CD_ORCAMENTO").Value

            Else
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
                Application.DoEvents()
                ' This lookup reads CD_ORCAMENTO from TBL_ORCAMENTOS where CD_ORDEM_SERVICO equals
                ' lbl_Cod.Text, which was filled from CD_ORDEM above. The current method name is
                ' passed as the first argument.
                Dim mCD_ORCAMENTO As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_ORCAMENTO", "TBL_ORCAMENTOS", "CD_ORDEM_SERVICO = " & lbl_Cod.Text, "", "", False)
                If IsNumeric(mCD_ORCAMENTO) Then
                    lbl_Orcamento.Text = "Orçamento Vinculado Nr.: " & mCD_ORCAMENTO

                Else
                    ' A result that is not numeric clears the label, so a previous order's budget
                    ' text does not carry over.
                    lbl_Orcamento.Text = ""

                End If

            End If

            ' On this path the indicator is switched off directly instead of through Loading_Fim,
            ' which the empty-result path uses.
            Loading.LoadingCircleControl.Active = False

            ' The active control's text is copied into txt_DescCampo only when neither frm_Chamou
            ' nor frm_Nome holds "CHAMOU_CADASTRO". When there is no active control, nothing is
            ' copied.
            If frm_Chamou <> "CHAMOU_CADASTRO" And frm_Nome <> "CHAMOU_CADASTRO" Then
                If Me.ActiveControl IsNot Nothing Then
                    txt_DescCampo = Me.ActiveControl.Text
                End If

            End If

            ' Totals are recalculated only after every field and Vl_Cotacao has been set from the
            ' loaded row.
            Carrega_Totais_NF()

            ' Controla_Botoes is called with 4 once a record has been loaded successfully.
            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            ' Any exception in the load stops the remaining steps and is sent to Trata_Erros with
            ' its message, this method's name and the form name. The status text and loading
            ' indicator stay as they were when the error occurred.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

End Class
