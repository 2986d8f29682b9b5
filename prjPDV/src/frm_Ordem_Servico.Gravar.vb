' Saves the service order shown on the form into TBL_ORDEM_SERVICO through the ADODB recordset
' TbOrdem_Servico. Gravar first validates the form: required-field checks post messages on the
' main form's shared ErrorProvider, while the customer gates (overdue sale with credit
' authorization, blocked customer, pending receivables) either exit at once or add their own
' messages. If any message remains on the ErrorProvider, the save stops before the recordset is
' touched. Otherwise the recordset is opened or reused, a row is added when lbl_Cod holds no
' numeric code, the form values are copied into the columns and Update commits them. The saved
' code is then written back to the form, currency-priced items and services are refreshed, an MD5
' is recorded and the record is reloaded through Localizar.
Imports ADODB
Imports Pririro.Fiscal.ECF
Imports Mivorio.Empresarial.Entities
Imports nMivorio.Configuracoes
Imports System.Drawing.Printing
Imports prj_PDV.Financeiro.Moedas

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every gate exits before any column is written, so a rejected save leaves the recordset
    ''' untouched. Any exception thrown after that point goes to the Catch, which cancels the
    ''' pending edit.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try
            ' The disabled save button doubles as a guard, so a shortcut or another caller cannot
            ' save while the form is not in an editable state.
            If btn_Salvar.Enabled = False Then Exit Sub
            ' The TAB moves focus off the current control so its leave handlers commit the value
            ' before the fields are read. SendKeys only queues the keystroke, and the DoEvents
            ' below lets it be processed.
            SendKeys.Send("{TAB}")
            Formata_Campos()
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' These checks do not exit. Each one only posts a message on the shared ErrorProvider,
            ' and all of them are evaluated together at the Verifica_ErrorProvider step, so the
            ' user sees every missing field at once.
            If Not IsNumeric(ed_Status.Text) Then Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Código do Status é Obrigatório.")
            If Not IsNumeric(txt_Carteira.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            If Not IsNumeric(txt_FrPagto.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
            If Not IsDate(txt_DtEmissao.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "Data de Emissão é Obrigatório.")
            If Not IsDate(txt_DtLancamento.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_DtLancamento, "Data de Lançamento é Obrigatório.")
            If Not IsDate(txt_DtEntrega.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_DtEntrega, "Data de Entrega é Obrigatório.")
            ' These calls return nothing to this method, so they can only block the save through
            ' state read later, such as the ErrorProvider.
            Verificar_Itens_Autorizados_Fr_Pgto()
            Verificar_Itens_Autorizados_Carteira()

            ' Unlike the field checks, this gate aborts immediately when
            ' Verifica_Dias_Alterar_Dados returns False. It runs only when the emission date
            ' parses, because an invalid date has already been flagged above.
            If IsDate(txt_DtEmissao.Text) Then
                If Verifica_Dias_Alterar_Dados(Me, txt_DtEmissao.Text) = False Then
                    Exit Sub
                End If
            End If

            If IsNumeric(txt_Cliente.Text) Then
                ' The overdue-sale gate runs only when X_Bloquear_Lcto_Dias_Venda_Vencido is set.
                ' A True result opens the credit authorization dialog, and the save continues only
                ' if X_Autorizou_Credito is True afterwards. A False result rejects the sale
                ' unless VlVencido reads True after the call.
                If X_Bloquear_Lcto_Dias_Venda_Vencido Then
                    Dim VlVencido = False
                    If Bloqueia_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda, VlVencido) Then
                        ' frm_Chamou is Me.Name plus the "_Compra_Vencida" suffix. It is set
                        ' before the dialog opens, so the value is already in place while the
                        ' dialog runs.
                        Variaveis.frm_Chamou = Me.Name + "_Compra_Vencida"
                        Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        If Not X_Autorizou_Credito Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Venda para o Cliente NÃO AUTORIZADA!.")
                            Exit Sub
                        Else
                            ' An empty message clears any earlier error on txt_Cliente, so
                            ' Verifica_ErrorProvider no longer counts it.
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
                        End If
                    ElseIf VlVencido = False Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Venda para o Cliente NÃO AUTORIZADA!.")
                        Exit Sub
                    End If
                End If
            End If

            If IsNumeric(txt_Cliente.Text) = True And IsNumeric(txt_FrPagto.Text) = True Then
                ' A False result means the customer is blocked. This only flags the field, so the
                ' save stops later at the ErrorProvider check rather than here.
                If Get_Cliente_Bloqueado(Me, txt_FrPagto.Text, txt_Cliente.Text) = False Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Ordem de Serviço Bloqueado para esse Cliente nas Vendas a Prazo.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
                End If
            End If

            If IsNumeric(txt_Cliente.Text) AndAlso X_Exibir_Pendecia_Financeira Then
                ' The filter is built from the customer code, which passed IsNumeric just above.
                ' For example, customer 15 gives "CD_CLIENTE = 15 AND VL_SALDO > 0", which selects
                ' that customer's titles with an open balance.
                Get_Pendencias_Cliente(Me.txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", Me.txt_Cliente.Text, "CD_CLIENTE = " & Me.txt_Cliente.Text & " AND VL_SALDO > 0", True, True)
            End If

            ' The customer is required only by configuration. Without it, a blank customer is
            ' saved as a walk-in order with CD_CLIENTE set to NULL.
            If X_Cliente_Obrigatorio = True Then
                If Not IsNumeric(txt_Cliente.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório de Acordo com as Configurações.")
            End If

            If IsNumeric(lbl_Cod.Text) Then
                ' This runs only when a saved order is loaded. It passes the open recordset's
                ' CD_CLIENTE column together with the textbox.
                Verifica_Entidade_Lancamento(TbOrdem_Servico, "CD_CLIENTE", txt_Cliente, Me)
            End If

            ' This is the single decision point for all collected errors. Any message still on the
            ' ErrorProvider for this form stops the save and moves focus to a flagged control.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()
            Loading_Inicia()

            Dim SQL As String = ""
            With TbOrdem_Servico
                ' State 0 means the recordset is closed. It is then opened with the CD_ORDEM = 0
                ' query, which serves as an updatable target for AddNew, using a dynamic cursor
                ' and a pessimistic lock. When the recordset is already open and lbl_Cod is
                ' numeric, it stays positioned on the loaded order and is edited in place.
                If .State = 0 Then
                    SQL = "SELECT * FROM DBO.TBL_ORDEM_SERVICO WHERE (CD_ORDEM = 0)"
                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SQL = String.Empty
                ElseIf Not IsNumeric(lbl_Cod.Text) Then
                    ' For a new order on an already open recordset, the recordset is reopened so
                    ' AddNew does not work against the rows of a previously loaded order.
                    .Close()
                    SQL = "SELECT * FROM DBO.TBL_ORDEM_SERVICO WHERE (CD_ORDEM = 0)"
                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SQL = String.Empty
                End If

                If Not IsNumeric(lbl_Cod.Text) Then
                    ' The creator user and CD_ORIGEM_DADOS are written only on insert.
                    ' CD_USUARIOAT below is written on every full save.
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                    .Fields("CD_ORIGEM_DADOS").Value = 0
                End If

                ' Status "2" on an existing order limits the update to the transport notes, and
                ' every other column keeps its stored value. New orders and all other statuses
                ' take the Else branch and write the full set of fields.
                If ed_Status.Text = "2" AndAlso IsNumeric(lbl_Cod.Text) Then

                    If Trim(txt_Observacoes_Transporte.Text) <> "" Then
                        .Fields("DS_OBS_TRANSPORTE").Value = txt_Observacoes_Transporte.Text
                    Else
                        .Fields("DS_OBS_TRANSPORTE").Value = DBNull.Value
                    End If

                Else

                    .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario
                    .Fields("CD_EMPRESA").Value = Variaveis.Codigo_Empresa
                    .Fields("CD_FILIAL").Value = Variaveis.Codigo_Filial
                    .Fields("CD_STATUS").Value = ed_Status.Text

                    ' Optional code fields follow one pattern: numeric text is stored, anything
                    ' else becomes NULL. For example, "12" stores 12, while "" or "abc" stores
                    ' NULL.
                    If IsNumeric(txt_Cliente.Text) Then
                        .Fields("CD_CLIENTE").Value = txt_Cliente.Text
                    Else 'Balcão
                        .Fields("CD_CLIENTE").Value = DBNull.Value
                    End If
                    If IsNumeric(txt_Tipo_Atendimento.Text) Then
                        .Fields("CD_TIPO_ATENDIMENTO").Value = txt_Tipo_Atendimento.Text
                    Else
                        .Fields("CD_TIPO_ATENDIMENTO").Value = DBNull.Value
                    End If
                    If IsNumeric(txt_Status_Situacao.Text) Then
                        .Fields("CD_STATUS_SITUACAO").Value = txt_Status_Situacao.Text
                    Else
                        .Fields("CD_STATUS_SITUACAO").Value = DBNull.Value
                    End If
                    If IsNumeric(txt_Terceiro.Text) Then
                        .Fields("CD_TERCEIRO").Value = txt_Terceiro.Text
                    Else
                        .Fields("CD_TERCEIRO").Value = DBNull.Value
                    End If
                    If IsDBNull(txt_Cliente_Digitado.Text) = False Then
                        ' The typed text is stored as it is, so an empty box writes an empty
                        ' string rather than NULL.
                        .Fields("DS_CLIENTE").Value = txt_Cliente_Digitado.Text
                    Else
                        .Fields("DS_CLIENTE").Value = DBNull.Value
                    End If
                    If IsDBNull(txt_Contato.Text) = False Then
                        .Fields("DS_CONTATO").Value = txt_Contato.Text
                    Else
                        .Fields("DS_CONTATO").Value = DBNull.Value
                    End If
                    If IsDBNull(txt_NrTelefone.Text) = False Then
                        .Fields("NR_TELEFONE").Value = txt_NrTelefone.Text
                    Else
                        .Fields("NR_TELEFONE").Value = DBNull.Value
                    End If
                    ' These fields are written without tests because the required-field validation
                    ' has already forced them to be numeric or valid dates.
                    .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                    .Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
                    .Fields("DT_EMISSAO").Value = txt_DtEmissao.Text
                    .Fields("DT_LANCAMENTO").Value = txt_DtLancamento.Text
                    ' CDbl throws on empty or non-numeric text. That exception reaches the Catch,
                    ' which cancels the row before anything is committed.
                    .Fields("NR_QUILOMETRAGEM").Value = CDbl(txt_Quilometragem.Text)
                    .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                    .Fields("PR_DESCONTO").Value = CDbl(txt_PrDesconto.Text)
                    .Fields("VL_FRETE").Value = CDbl(txt_VlFrete_NF.Text)
                    If IsNumeric(txt_Veiculo.Text) Then
                        .Fields("CD_VEICULO").Value = txt_Veiculo.Text
                    Else
                        .Fields("CD_VEICULO").Value = DBNull.Value
                    End If
                    If IsNumeric(txt_Equipamento.Text) Then
                        .Fields("CD_EQUIPAMENTO").Value = txt_Equipamento.Text
                    Else
                        .Fields("CD_EQUIPAMENTO").Value = DBNull.Value
                    End If
                    If IsNumeric(txt_Vendedor.Text) Then
                        .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                    Else
                        .Fields("CD_VENDEDOR").Value = DBNull.Value
                    End If
                    If IsDBNull(lbl_Equipamento.Text) = False Then
                        .Fields("DS_EQUIPAMENTO").Value = lbl_Equipamento.Text
                    Else
                        .Fields("DS_EQUIPAMENTO").Value = DBNull.Value
                    End If
                    If IsNumeric(txt_Marca.Text) Then
                        .Fields("CD_MARCA").Value = txt_Marca.Text
                    Else
                        .Fields("CD_MARCA").Value = DBNull.Value
                    End If
                    If IsNumeric(txt_Modelo.Text) Then
                        .Fields("CD_MODELO").Value = txt_Modelo.Text
                    Else
                        .Fields("CD_MODELO").Value = DBNull.Value
                    End If

                    ' Free-text identifiers use a Trim test: blank or whitespace-only text becomes
                    ' NULL, but other text is stored untrimmed. For example, " ABC1234 " keeps its
                    ' spaces.
                    If Trim(txt_NrSerie.Text) <> "" Then
                        .Fields("NR_SERIE").Value = txt_NrSerie.Text
                    Else
                        .Fields("NR_SERIE").Value = DBNull.Value
                    End If

                    If IsNumeric(txt_Ano_Fabricacao.Text) Then
                        .Fields("NR_ANO_FABRICACAO").Value = txt_Ano_Fabricacao.Text
                    Else
                        .Fields("NR_ANO_FABRICACAO").Value = DBNull.Value
                    End If
                    If IsNumeric(txt_Ano_Modelo.Text) Then
                        .Fields("NR_ANO_MODELO").Value = txt_Ano_Modelo.Text
                    Else
                        .Fields("NR_ANO_MODELO").Value = DBNull.Value
                    End If

                    If Trim(txt_NrPlaca.Text) <> "" Then
                        .Fields("NR_PLACA").Value = txt_NrPlaca.Text
                    Else
                        .Fields("NR_PLACA").Value = DBNull.Value
                    End If

                    If Trim(txt_NrRenavam.Text) <> "" Then
                        .Fields("NR_RENAVAM").Value = txt_NrRenavam.Text
                    Else
                        .Fields("NR_RENAVAM").Value = DBNull.Value
                    End If

                    If Trim(txt_Documento.Text) <> "" Then
                        .Fields("NR_DOCUMENTO_ENTRADA").Value = txt_Documento.Text
                    Else
                        .Fields("NR_DOCUMENTO_ENTRADA").Value = DBNull.Value
                    End If

                    ' DT_ENTREGA was validated as required and is written directly. The warranty
                    ' date and the hour fields are optional and become NULL when IsDate fails, for
                    ' example "25:00".
                    .Fields("DT_ENTREGA").Value = txt_DtEntrega.Text
                    If IsDate(txt_DtGarantia.Text) Then
                        .Fields("DT_GARANTIA").Value = txt_DtGarantia.Text
                    Else
                        .Fields("DT_GARANTIA").Value = DBNull.Value
                    End If
                    If IsDate(txt_HrEntrega.Text) Then
                        .Fields("HR_ENTREGA").Value = txt_HrEntrega.Text
                    Else
                        .Fields("HR_ENTREGA").Value = DBNull.Value
                    End If
                    If IsDate(txt_Hora_Inicio.Text) Then
                        .Fields("HR_INICIO").Value = txt_Hora_Inicio.Text
                    Else
                        .Fields("HR_INICIO").Value = DBNull.Value
                    End If

                    If IsDate(txt_HrChegada.Text) Then
                        .Fields("HR_CHEGADA").Value = txt_HrChegada.Text
                    Else
                        .Fields("HR_CHEGADA").Value = DBNull.Value
                    End If

                    If IsDate(txt_HrSaida.Text) Then
                        .Fields("HR_SAIDA").Value = txt_HrSaida.Text
                    Else
                        .Fields("HR_SAIDA").Value = DBNull.Value
                    End If

                    ' X_ENVIAR stores the combo's position, not its text, so reordering cmb_Enviar
                    ' items changes the meaning of stored values. With nothing selected, the value
                    ' is -1.
                    .Fields("X_ENVIAR").Value = cmb_Enviar.SelectedIndex
                    .Fields("DS_OBS").Value = txt_OBS.Text

                    If Trim(txt_Observacoes_Internas.Text) <> "" Then
                        .Fields("DS_OBS_INTERNA").Value = txt_Observacoes_Internas.Text
                    Else
                        .Fields("DS_OBS_INTERNA").Value = DBNull.Value
                    End If

                    If Trim(txt_Observacoes_Transporte.Text) <> "" Then
                        .Fields("DS_OBS_TRANSPORTE").Value = txt_Observacoes_Transporte.Text
                    Else
                        .Fields("DS_OBS_TRANSPORTE").Value = DBNull.Value
                    End If

                    If IsNumeric(txt_NrBloco.Text) Then
                        .Fields("NR_BLOCO_OS").Value = txt_NrBloco.Text
                    Else
                        .Fields("NR_BLOCO_OS").Value = DBNull.Value
                    End If
                    If IsNumeric(txt_Obra.Text) Then
                        .Fields("CD_OBRA").Value = txt_Obra.Text
                    Else
                        .Fields("CD_OBRA").Value = DBNull.Value
                    End If
                    If IsNumeric(txt_Tabela_Preco.Text) Then
                        .Fields("CD_TABELA_PRECO").Value = txt_Tabela_Preco.Text
                    Else
                        .Fields("CD_TABELA_PRECO").Value = DBNull.Value
                    End If

                    ' The port and cargo block uses the same rules inline. Country and numeric
                    ' codes become NULL when the text is not numeric, and the descriptive fields
                    ' receive the text as it is.
                    .Fields("NR_ATRACACAO").Value = If(IsNumeric(txt_Nr_Atracacao.Text) = False, DBNull.Value, txt_Nr_Atracacao.Text)
                    .Fields("NR_BERCO").Value = If(IsNumeric(txt_Berco.Text) = False, DBNull.Value, txt_Berco.Text)
                    .Fields("CD_PAIS_ORIGEM").Value = If(IsNumeric(txt_Pais_De_Orgiem.Text) = False, DBNull.Value, txt_Pais_De_Orgiem.Text)
                    .Fields("DS_PORTO_ORIGEM").Value = If(IsDBNull(txt_Porto_De_Origem.Text), DBNull.Value, txt_Porto_De_Origem.Text)
                    .Fields("CD_PAIS_DESTINO").Value = If(IsNumeric(txt_Pais_De_Destino.Text) = False, DBNull.Value, txt_Pais_De_Destino.Text)
                    .Fields("DS_PORTO_DESTINO").Value = If(IsDBNull(txt_Porto_De_Destino.Text), DBNull.Value, txt_Porto_De_Destino.Text)
                    ' These amounts use CDbl just like the discount fields, so non-numeric text
                    ' ends in the Catch.
                    .Fields("VL_LOA").Value = CDbl(txt_LOA.Text)
                    .Fields("NR_IMO").Value = If(IsNumeric(txt_IMO.Text) = False, DBNull.Value, txt_IMO.Text)
                    .Fields("DS_NACIONALIDADE").Value = If(IsDBNull(txt_Nacionalidade.Text), DBNull.Value, txt_Nacionalidade.Text)
                    .Fields("DS_NAVEGACAO").Value = If(IsDBNull(txt_Navegacao.Text), DBNull.Value, txt_Navegacao.Text)
                    .Fields("DS_TIPO_CARGA").Value = If(IsDBNull(txt_Tipo_De_Carga.Text), DBNull.Value, txt_Tipo_De_Carga.Text)
                    .Fields("DS_MATERIAL_CARGA").Value = If(IsDBNull(txt_Material_Da_Carga.Text), DBNull.Value, txt_Material_Da_Carga.Text)
                    .Fields("VL_CARREGADO").Value = CDbl(txt_Carregado.Text)
                    .Fields("VL_DESCARREGADO").Value = CDbl(txt_Descarregado.Text)
                    .Fields("DS_ARMADOR").Value = If(IsDBNull(txt_Armador.Text), DBNull.Value, txt_Armador.Text)
                    .Fields("CD_PAIS_ORIGEM_CARGA").Value = If(IsNumeric(txt_Pais_Origem_Carga.Text) = False, DBNull.Value, txt_Pais_Origem_Carga.Text)
                    .Fields("DS_PORTO_ORIGEM_CARGA").Value = If(IsDBNull(txt_Porto_Origem_Carga.Text), DBNull.Value, txt_Porto_Origem_Carga.Text)
                    .Fields("CD_PAIS_DESTINO_CARGA").Value = If(IsNumeric(txt_Pais_Destino_Carga.Text) = False, DBNull.Value, txt_Pais_Destino_Carga.Text)
                    .Fields("DS_PORTO_DESTINO_CARGA").Value = If(IsDBNull(txt_Porto_Destino_Carga.Text), DBNull.Value, txt_Porto_Destino_Carga.Text)
                    If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                        .Fields("CD_VENDEDOR_INDICADOR").Value = txt_Vendedor_Indicador_Venda.Text
                    Else
                        .Fields("CD_VENDEDOR_INDICADOR").Value = DBNull.Value
                    End If

                    ' The typed quote is stored first. With a currency code, that quote seeds the
                    ' currency load, with 0 replaced by 1 so the currency is never loaded with a
                    ' zero quote.
                    .Fields("VL_COTACAO").Value = CDbl(txt_VlCotacao.Text)

                    If IsNumeric(txt_Moeda.Text) Then
                        MoedaCliente = Moeda.CarregarMoeda(txt_Moeda.Text, If(.Fields("VL_COTACAO").Value = 0, 1, .Fields("VL_COTACAO").Value))

                        ' A non-zero Cd_Moeda means the currency was found. AndAlso shows the
                        ' prompt only when the stored quote differs from the latest one. For
                        ' example, stored 5.1 and latest 5.3 shows both values with four decimals,
                        ' and Yes adopts 5.3.
                        If MoedaCliente.Cd_Moeda <> 0 Then
                            .Fields("CD_MOEDA").Value = txt_Moeda.Text

                            If MoedaCliente.Vl_Ultima_Cotacao <> MoedaCliente.UltimaCotacao.Vl_Cotacao AndAlso
                               MsgBox("Existe uma nova cotação disponível!" & vbNewLine &
                               "Deseja atualizar o valor do " & MoedaCliente.Ds_Moeda &
                               " cotado anteriormente em:" & vbNewLine &
                               "    R$ " & Format(MoedaCliente.Vl_Ultima_Cotacao, "#,####0.0000") &
                               " para R$ " & Format(MoedaCliente.UltimaCotacao.Vl_Cotacao, "#,####0.0000") & "?", MsgBoxStyle.YesNo +
                               MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                MoedaCliente.Vl_Ultima_Cotacao = MoedaCliente.UltimaCotacao.Vl_Cotacao
                            Else
                                ' If the user answers No, or the quotes already match, the
                                ' form-level Vl_Cotacao is used, not the value just read from
                                ' txt_VlCotacao.
                                MoedaCliente.Vl_Ultima_Cotacao = Vl_Cotacao
                            End If

                            ' The chosen quote goes both to the column and to Vl_Cotacao, so later
                            ' saves of this form start from it.
                            .Fields("VL_COTACAO").Value = MoedaCliente.Vl_Ultima_Cotacao
                            Vl_Cotacao = MoedaCliente.Vl_Ultima_Cotacao
                        Else
                            ' An unknown currency, or no currency at all, stores a NULL CD_MOEDA
                            ' and forces the quote to 1.
                            .Fields("CD_MOEDA").Value = DBNull.Value
                            .Fields("VL_COTACAO").Value = 1D
                        End If
                    Else
                        .Fields("CD_MOEDA").Value = DBNull.Value
                        .Fields("VL_COTACAO").Value = 1D
                    End If
                End If

                ' The timestamp comes from the server's clock, not the workstation's. Update then
                ' commits the row, and for an insert the CD_ORDEM read below becomes available
                ' only after this call.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                .Update()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            ' Only new orders copy the code assigned by the database back into the form.
            ' Codigo_Pesquisado is set before Localizar runs.
            If Not IsNumeric(lbl_Cod.Text) Then
                lbl_Cod.Text = TbOrdem_Servico.Fields("CD_ORDEM").Value
                txt_Codigo.Text = lbl_Cod.Text
            End If
            Codigo_Pesquisado = lbl_Cod.Text
            If Not String.IsNullOrEmpty(lbl_Cod.Text) Then
                ' CBool is True for any non-zero code, such as "125". The refresh runs only with a
                ' numeric currency, which is the same condition under which MoedaCliente was
                ' loaded during this save. The header is committed first, so the quote is already
                ' stored when both the item and service tables are updated by CD_ORDEM.
                If CBool(lbl_Cod.Text) AndAlso IsNumeric(txt_Moeda.Text) Then
                    frm_Principal.st_Status.Text = "Atualizando Itens."
                    MoedaCliente.AtualizarItensComUltimaCotacao(NomeTela,
                                     "TBL_ORDEM_SERVICO",
                                     "TBL_ORDEM_SERVICO_ITENS",
                                     "CD_ORDEM",
                                     lbl_Cod.Text)
                    MoedaCliente.AtualizarItensComUltimaCotacao(NomeTela,
                                     "TBL_ORDEM_SERVICO",
                                     "TBL_ORDEM_SERVICO_SERVICOS",
                                     "CD_ORDEM",
                                     lbl_Cod.Text)
                    frm_Principal.st_Status.Text = "Pronto."
                End If
            End If

            ' The MD5 is recorded after every write, including the item updates, and then
            ' Localizar reloads the saved order into the form.
            GravarMD5(String.Format("CD_ORDEM = {0}", lbl_Cod.Text), "TBL_ORDEM_SERVICO", "")
            Localizar()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' State 1 means the recordset is open. When it has a current row, CancelUpdate
            ' discards the half-written fields so the next save does not start from a dirty edit.
            ' Trata_Erros receives the message and the name of the current method.
            If TbOrdem_Servico.State = 1 AndAlso Not TbOrdem_Servico.EOF Then TbOrdem_Servico.CancelUpdate()
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
