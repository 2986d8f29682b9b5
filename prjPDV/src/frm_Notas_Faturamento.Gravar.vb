' Validates a billing-note header form and saves it to TBL_NOTAS_FATURAMENTO through the ADODB
' recordset TbNotaFaturamento. Gravar first runs field and business checks. Most of them only flag
' a control on frm_Principal.ErrorProvider, while a few stop the save at once. A single
' Verifica_ErrorProvider test then decides whether anything is written. Writing opens the
' recordset on the current code, or on code 0 for a new row, and copies form values into columns.
' After the update, the tax-rule, totals and MD5 steps run with the row's CD_LANCAMENTO, and
' Localizar reloads the form. Status-bar text plus DoEvents shows progress between stages.
#Region "Option"
Option Explicit On
Option Infer On
#End Region

#Region "IMPORTS"
Imports System.Security.Cryptography
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.SuporteOnline
Imports Mivorio.TEF
Imports Mivorio.ViaCep
Imports nMivorio.SATCFe
#End Region

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

#Region "Metodos"




#End Region



#Region "Procedimento Grava Registros"

    ''' <summary>
    ''' Saves the header shown on the form. Validation comes first, and no column is touched until
    ''' every check has passed the ErrorProvider gate further down.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)

        Try

            ' Returns silently when the save button is disabled, so no other caller of Gravar can
            ' save while the button is off.
            If Not btn_Salvar.Enabled Then
                Exit Sub
            End If

            ' Sending TAB moves focus off the current control, so its leave handling can run and
            ' commit its value before the fields are read.
            SendKeys.Send("{TAB}")

            ' Runs before the checks so that they read the formatted text.
            Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' Provider_Erro only flags the control, and execution continues. This way every
            ' missing field is marked in one pass, and the flags are judged together at the
            ' Verifica_ErrorProvider gate.
            If Not IsNumeric(txt_Cliente.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
            End If

            If Not IsNumeric(ed_Filial.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
            End If

            If Not IsNumeric(txt_Carteira.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If

            If Not IsNumeric(txt_FrPagto.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
            End If

            If Not IsNumeric(txt_Tipo_NFe.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_NFe, "Tipo de NF-e é Obrigatório.")
            End If

            If Not IsNumeric(txt_Frete.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
            End If

            If Not IsDate(txt_DtEmissao.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "A Data de Emissão é Obrigatório.")
            End If

            If Not IsNumeric(txt_SerieNF.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_SerieNF, "Código da Série da NF é Obrigatório.")
            End If

            If Not Valida_Serie_Inativa(txt_SerieNF.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_SerieNF, "Série Inativa, selecione outra.")
            End If

            Call Verificar_Itens_Autorizados_Fr_Pgto()

            Call Verificar_Itens_Autorizados_Carteira()

            ' The chosen payment form must be linked to the chosen wallet, or the payment field is
            ' flagged.
            If Not Get_Forma_Pagamento_Vinculada_Carteira(txt_Carteira.Text, txt_FrPagto.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento Não Vinculado à Carteira.")
            End If

            ' The IsDate guard means Verifica_Dias_Alterar_Dados only receives a valid date. When
            ' it returns False, the save ends at once without the error summary.
            If IsDate(txt_DtEmissao.Text) Then
                If Not Verifica_Dias_Alterar_Dados(Me, txt_DtEmissao.Text) Then
                    Exit Sub
                End If
            End If

            ' A True result for the company, branch and issue date stops the save immediately,
            ' with nothing flagged here.
            If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtEmissao.Text) Then
                Exit Sub
            End If

            ' The discount is checked only when the gross value is above zero. With products 100
            ' and services 50 the gross is 150: a discount of 150 is flagged, and 149.99 passes.
            ' CDbl raises on non-numeric text, which sends control to the Catch.
            If CDbl(ed_VlProdutos.Text) + CDbl(ed_VlServicos.Text) > 0 Then
                If CDbl(txt_VlDesconto.Text) >= CDbl(ed_VlProdutos.Text) + CDbl(ed_VlServicos.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "Valor do Desconto não pode ser Maior que o Valor Total.")
                End If
            End If

            ' When X_Data_Hora_Saida_NF is set, an empty or invalid exit date or time is filled
            ' from the server. Busca_DataHora_Servidor gets argument 1 for the date field and 3
            ' for the time field.
            If X_Data_Hora_Saida_NF Then

                If Not IsDate(txt_DtSaida.Text) Then
                    txt_DtSaida.Text = Busca_DataHora_Servidor(1)
                End If

                If Not IsDate(txt_Hora_Saida.Text) Then
                    txt_Hora_Saida.Text = Busca_DataHora_Servidor(3)
                End If

            End If

            ' Company type 5 always requires both transporter and vehicle. The two configuration
            ' flags below can require each one on its own, with a different message.
            If Cod_Tipo_Empresa = 5 Then
                If Not IsNumeric(txt_Transportador.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "Código do Transportador é Obrigatório.")
                End If
                If Not IsNumeric(txt_Veiculo.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "Código do Veículo é Obrigatório.")
                End If
            End If

            If X_Transportador_Obrigatorio Then

                If Not IsNumeric(txt_Transportador.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "Código do Transportador é Obrigatório de Acordo com as Configurações.")
                End If

            End If

            If X_Veiculo_Obrigatorio Then

                If Not IsNumeric(txt_Veiculo.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "Código do Veículo é Obrigatório de Acordo com as Configurações.")
                End If

            End If

            ' For NF-e type 3, the series row in TBL_EMPRESAS_FILIAIS_SERIE_NOTAS must have
            ' X_CONTINGENCIA_SCAN true. The text "3" is compared to the number 3 through VB
            ' conversion.
            If IsNumeric(txt_Tipo_NFe.Text) And IsNumeric(txt_SerieNF.Text) Then
                If txt_Tipo_NFe.Text = 3 Then

                    frm_Principal.st_Status.Text = "Aguarde... Verificando Série Contingência SCAN."
                    Application.DoEvents()

                    If Not CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_CONTINGENCIA_SCAN", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_SERIE = " & txt_SerieNF.Text, "", "", False)) Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_SerieNF, "Código da Série da NF não pode ser Utilizada para Contingêcia SCAN.")
                    End If

                End If
            End If

            ' A user maximum of zero or less skips this check. Above the maximum the user is
            ' asked: No flags the discount, and Yes opens the credit-authorization form.
            If Pr_Maximo_Desconto_Usuario > 0 Then
                If Pr_Desconto > Pr_Maximo_Desconto_Usuario Then

                    If MsgBox("DESCONTO SUPERIOR AO PERMITIDO PARA O USUÁRIO ATUAL!" & vbCrLf & vbCrLf &
                              "DESEJA AUTORIZAR CRÉDITO/VENDA?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then

                        ' frm_Chamou tells the authorization form who called and why. The
                        ' "_Desconto_Maximo" suffix separates this case from the "_Compra_Vencida"
                        ' one below. X_Autorizou_Credito is read as soon as the call returns.
                        frm_Chamou = Me.Name & "_Desconto_Maximo"
                        Call Procedures.Centra_Pesquisa_Sem_Maximizar(prj_PDV.frm_Autoriza_Credito)

                        If Not X_Autorizou_Credito Then
                            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                        Else
                            ' After authorization this clears the flag on txt_VlDesconto unless the
                            ' discount-over-total check above, which uses the same control, applies.
                            If Not (CDbl(ed_VlProdutos.Text) + CDbl(ed_VlServicos.Text) > 0 AndAlso CDbl(txt_VlDesconto.Text) >= CDbl(ed_VlProdutos.Text) + CDbl(ed_VlServicos.Text)) Then
                                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "")
                            End If
                        End If

                    Else
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                    End If

                End If
            End If

            ' The client-dependent lookups run only with a numeric client code, because the code
            ' is put directly into their filter text.
            If IsNumeric(txt_Cliente.Text) Then
                If X_Exibir_Pendecia_Financeira Then
                    ' When enabled, this shows the client's receivables that still have VL_SALDO
                    ' above zero, passing the payment form and DT_VENCIMENTO.
                    Call Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True)
                End If

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Exige Ordem de Compra."
                Application.DoEvents()

                ' TBL_ENTIDADES.X_EXIGE_ORDEM_COMPRA decides whether the order number is required.
                ' The flag is cleared in both other branches, so a mark left by an earlier attempt
                ' goes away once the condition no longer holds.
                If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_EXIGE_ORDEM_COMPRA", "TBL_ENTIDADES", "CD_ENTIDADE = " & txt_Cliente.Text, "", "", False) Then
                    If Trim(txt_NrOrdemCompra.Text) = "" Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_NrOrdemCompra, "Número da Ordem de Compra é Obrigatório de Acordo com as Configurações.")
                    Else
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_NrOrdemCompra, "")
                    End If
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_NrOrdemCompra, "")
                End If

            End If

            ' Last-sale check. If Bloqueia_Ultima_Venda_Entidade returns True, authorization is
            ' requested, and a refusal flags the client and exits. If it returns False but leaves
            ' X_Dias_Vencidos False, the sale is refused and the save exits. Only a False return
            ' with X_Dias_Vencidos set True lets the save go on with no prompt.
            If X_Bloquear_Lcto_Dias_Venda_Vencido Then

                Dim X_Dias_Vencidos As Boolean = False

                If Bloqueia_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda, X_Dias_Vencidos) Then

                    frm_Chamou = Me.Name & "_Compra_Vencida"

                    Call Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                    If Not X_Autorizou_Credito Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Venda para o Cliente NÃO AUTORIZADA!.")
                        Exit Sub
                    Else
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
                    End If

                ElseIf Not X_Dias_Vencidos Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Venda para o Cliente NÃO AUTORIZADA!.")
                    Exit Sub
                End If

            End If

            ' A False result from Get_Cliente_Bloqueado means credit-sale billing is blocked for
            ' this client. A True result clears any earlier mark on the client field.
            If IsNumeric(txt_Cliente.Text) And IsNumeric(txt_FrPagto.Text) Then
                If Not Get_Cliente_Bloqueado(Me, txt_FrPagto.Text, txt_Cliente.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Faturamento Bloqueado para esse Cliente nas Vendas a Prazo.")
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
                End If
            End If

            Verifica_Ordem_Compra()

            If IsNumeric(lbl_Cod.Text) Then
                Call Procedures.Verifica_Entidade_Lancamento(TbNotaFaturamento, "CD_CLIENTE", txt_Cliente, Me)
            End If

            ' This is the single gate. Any control still flagged stops the save, and
            ' Seta_Foco_Erro moves focus to a flagged control so the user can correct it.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Call Procedures.Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Call Procedures.Loading_Inicia()

            ' State 1 is the ADO open state. The recordset is closed first because ADO will not
            ' Open a recordset that is already open.
            If TbNotaFaturamento.State = 1 Then
                Call TbNotaFaturamento.Close()
            End If

            Dim Qr As String = ""

            ' A numeric lbl_Cod means the note already exists. Otherwise the query on
            ' CD_LANCAMENTO = 0 only gives AddNew a recordset to append to.
            If IsNumeric(lbl_Cod.Text) Then
                Qr = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")"
            Else
                Qr = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = 0)"
            End If

            ' The dynamic cursor with pessimistic locking locks the row while it is edited, until
            ' Update.
            Call TbNotaFaturamento.Open(Qr, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

            Qr = String.Empty

            ' CD_USUARIO and CD_ORIGEM_DADOS are set only on insert, so the creator is kept on
            ' later saves. CD_USUARIOAT, just below, is overwritten on every save.
            If Not IsNumeric(lbl_Cod.Text) Then
                Call TbNotaFaturamento.AddNew()
                TbNotaFaturamento.Fields("CD_USUARIO").Value = Codigo_Usuario
                TbNotaFaturamento.Fields("CD_ORIGEM_DADOS").Value = 0
            End If

            TbNotaFaturamento.Fields("CD_USUARIOAT").Value = Codigo_Usuario
            TbNotaFaturamento.Fields("CD_STATUS").Value = ed_Status.Text
            TbNotaFaturamento.Fields("CD_EMPRESA").Value = Codigo_Empresa
            TbNotaFaturamento.Fields("CD_CLIENTE").Value = txt_Cliente.Text
            TbNotaFaturamento.Fields("CD_FILIAL").Value = ed_Filial.Text
            TbNotaFaturamento.Fields("CD_CARTEIRA").Value = txt_Carteira.Text
            TbNotaFaturamento.Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
            TbNotaFaturamento.Fields("CD_SERIE_NF").Value = txt_SerieNF.Text

            ' Optional codes are stored as NULL when their text is not numeric, instead of failing
            ' conversion.
            If IsNumeric(txt_Transportador.Text) Then
                TbNotaFaturamento.Fields("CD_TRANSPORTADOR").Value = txt_Transportador.Text
            Else
                TbNotaFaturamento.Fields("CD_TRANSPORTADOR").Value = DBNull.Value
            End If
            If IsNumeric(txt_Transportador_Redespacho.Text) Then
                TbNotaFaturamento.Fields("CD_TRANSPORTADOR_REDESPACHO").Value = txt_Transportador_Redespacho.Text
            Else
                TbNotaFaturamento.Fields("CD_TRANSPORTADOR_REDESPACHO").Value = DBNull.Value
            End If
            If IsNumeric(txt_Veiculo.Text) Then
                TbNotaFaturamento.Fields("CD_VEICULO").Value = txt_Veiculo.Text
            Else
                TbNotaFaturamento.Fields("CD_VEICULO").Value = DBNull.Value
            End If

            If IsNumeric(txt_Moeda.Text) Then
                TbNotaFaturamento.Fields("CD_MOEDA").Value = txt_Moeda.Text
            Else
                TbNotaFaturamento.Fields("CD_MOEDA").Value = DBNull.Value
            End If
            If IsNumeric(txt_OBSSped.Text) Then
                TbNotaFaturamento.Fields("CD_MENSAGEM").Value = txt_OBSSped.Text
            Else
                TbNotaFaturamento.Fields("CD_MENSAGEM").Value = DBNull.Value
            End If
            If IsNumeric(txt_tomador_Frete.Text) Then
                TbNotaFaturamento.Fields("CD_TOMADOR_FRETE").Value = txt_tomador_Frete.Text
            Else
                TbNotaFaturamento.Fields("CD_TOMADOR_FRETE").Value = DBNull.Value
            End If
            If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                TbNotaFaturamento.Fields("CD_VENDEDOR_INDICADOR").Value = txt_Vendedor_Indicador_Venda.Text
            Else
                TbNotaFaturamento.Fields("CD_VENDEDOR_INDICADOR").Value = DBNull.Value
            End If
            If IsNumeric(lbl_Convenio.Text) Then
                TbNotaFaturamento.Fields("CD_CONVENIO").Value = lbl_Convenio.Text
            Else
                TbNotaFaturamento.Fields("CD_CONVENIO").Value = DBNull.Value
            End If

            ' These are written as typed because the checks above already required a numeric
            ' freight code and a valid issue date.
            TbNotaFaturamento.Fields("CD_FRETE").Value = txt_Frete.Text
            TbNotaFaturamento.Fields("DT_EMISSAO").Value = txt_DtEmissao.Text
            If IsDate(txt_Hora_Saida.Text) Then
                TbNotaFaturamento.Fields("HR_SAIDA").Value = txt_Hora_Saida.Text
            Else
                TbNotaFaturamento.Fields("HR_SAIDA").Value = DBNull.Value
            End If
            If IsDate(txt_DtSaida.Text) Then
                TbNotaFaturamento.Fields("DT_SAIDA").Value = txt_DtSaida.Text
            Else
                TbNotaFaturamento.Fields("DT_SAIDA").Value = DBNull.Value
            End If
            ' CDbl raises on empty or non-numeric text. The Catch then cancels the pending edit.
            TbNotaFaturamento.Fields("VL_FRETE_FOB").Value = CDbl(txt_VlFrete_FOB.Text)
            TbNotaFaturamento.Fields("VL_COTACAO").Value = CDbl(txt_VlCotacao.Text)
            TbNotaFaturamento.Fields("PR_DESCONTO_FINANCEIRO").Value = CDbl(txt_PrDesconto_Financeiro.Text)

            ' Document number and NF-e key are written only for retroactive entry, and only when
            ' numeric. Otherwise these columns are left untouched.
            If X_Digitacao_Retroativa Then
                If IsNumeric(ed_Documento.Text) Then
                    TbNotaFaturamento.Fields("NR_DOCUMENTO").Value = ed_Documento.Text
                End If
                If IsNumeric(ed_NFE.Text) Then
                    TbNotaFaturamento.Fields("NR_CHAVE_NFE").Value = ed_NFE.Text
                End If
            End If

            ' Descriptive texts that are blank or only spaces become NULL. Any other text is
            ' stored as typed, without trimming.
            If Trim(txt_Especie.Text) <> "" Then
                TbNotaFaturamento.Fields("DS_ESPECIE").Value = txt_Especie.Text
            Else
                TbNotaFaturamento.Fields("DS_ESPECIE").Value = DBNull.Value
            End If
            If Trim(txt_Marca.Text) <> "" Then
                TbNotaFaturamento.Fields("DS_MARCA").Value = txt_Marca.Text
            Else
                TbNotaFaturamento.Fields("DS_MARCA").Value = DBNull.Value
            End If
            If Trim(txt_Lacres.Text) <> "" Then
                TbNotaFaturamento.Fields("DS_LACRES").Value = txt_Lacres.Text
            Else
                TbNotaFaturamento.Fields("DS_LACRES").Value = DBNull.Value
            End If
            If Trim(txt_NrOrdemCompra.Text) <> "" Then
                TbNotaFaturamento.Fields("NR_ORDEM_COMPRA").Value = txt_NrOrdemCompra.Text
            Else
                TbNotaFaturamento.Fields("NR_ORDEM_COMPRA").Value = DBNull.Value
            End If
            If Trim(txt_Local_Embarque.Text) <> "" Then
                TbNotaFaturamento.Fields("DS_LOCAL_EMBARQUE_EXPORTACAO").Value = txt_Local_Embarque.Text
            Else
                TbNotaFaturamento.Fields("DS_LOCAL_EMBARQUE_EXPORTACAO").Value = DBNull.Value
            End If
            If Trim(txt_UF_Embarque.Text) <> "" Then
                TbNotaFaturamento.Fields("DS_UF_EMBARQUE_EXPORTACAO").Value = txt_UF_Embarque.Text
            Else
                TbNotaFaturamento.Fields("DS_UF_EMBARQUE_EXPORTACAO").Value = DBNull.Value
            End If
            If Trim(txt_NrVolumes.Text) <> "" Then
                TbNotaFaturamento.Fields("DS_NUMERACAO_VOLUMES").Value = txt_NrVolumes.Text
            Else
                TbNotaFaturamento.Fields("DS_NUMERACAO_VOLUMES").Value = DBNull.Value
            End If
            If Trim(txt_NrOrdemCarregamento.Text) <> "" Then
                TbNotaFaturamento.Fields("NR_ORDEM_CARREGAMENTO").Value = txt_NrOrdemCarregamento.Text
            Else
                TbNotaFaturamento.Fields("NR_ORDEM_CARREGAMENTO").Value = DBNull.Value
            End If

            ' Only the first character of each combo's text is stored. An empty combo text makes
            ' Substring raise, which ends in the Catch.
            TbNotaFaturamento.Fields("NR_DESTINO_OPERACAO").Value = cmb_Nr_Destino_Operacao.Text.Substring(0, 1)
            TbNotaFaturamento.Fields("NR_IND_PRES").Value = cmb_Nr_Ind_Pres.Text.Substring(0, 1)
            TbNotaFaturamento.Fields("NR_TIPO_NFE").Value = txt_Tipo_NFe.Text
            TbNotaFaturamento.Fields("DS_OBS").Value = txt_OBS.Text
            If IsNumeric(txt_TabelaContabil.Text) Then
                TbNotaFaturamento.Fields("CD_TABELA_CONTABIL").Value = txt_TabelaContabil.Text
            Else
                TbNotaFaturamento.Fields("CD_TABELA_CONTABIL").Value = DBNull.Value
            End If

            ' Money, volume and weight columns are written only when X_Alterou_Valores is set.
            ' Otherwise they keep whatever the row already holds.
            If X_Alterou_Valores Then
                TbNotaFaturamento.Fields("VL_FRETE").Value = CDbl(txt_VlFrete_NF.Text)
                TbNotaFaturamento.Fields("VL_SEGURO").Value = CDbl(txt_VlSeguro.Text)
                TbNotaFaturamento.Fields("VL_OUTRAS").Value = CDbl(txt_VlOutras.Text)
                TbNotaFaturamento.Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                TbNotaFaturamento.Fields("NR_QUANTIDADE").Value = CDbl(txt_QtdeVolumes.Text)
                TbNotaFaturamento.Fields("NR_PESO_LIQUIDO").Value = CDbl(txt_NrPeso_Liquido.Text)
                TbNotaFaturamento.Fields("NR_PESO_BRUTO").Value = CDbl(txt_NrPeso_Bruto.Text)
            End If

            If IsNumeric(txt_Tabela_Preco.Text) Then
                TbNotaFaturamento.Fields("CD_TABELA_PRECO").Value = txt_Tabela_Preco.Text
            Else
                TbNotaFaturamento.Fields("CD_TABELA_PRECO").Value = DBNull.Value
            End If

            ' The delivery-address item is written only when it is positive. It is reset to 0
            ' after a successful save, so one note's address does not carry into the next.
            If Nr_Item_Endereco_Entrega_NF > 0 Then
                TbNotaFaturamento.Fields("NR_ITEM_ENDERECO_ENTREGA_NF").Value = Nr_Item_Endereco_Entrega_NF
            End If

            frm_Principal.st_Status.Text = "Aguarde.. Pesquisando se Filial Possui Inscrição ST."
            Application.DoEvents()

            ' The ST registration is looked up again on every save from client, company and
            ' branch, so changes to that data are picked up.
            TbNotaFaturamento.Fields("NR_IE_ST").Value = Get_IE_ST_Entidade(txt_Cliente.Text, Codigo_Empresa, ed_Filial.Text, Me)

            TbNotaFaturamento.Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

            ' Commits the row. The steps below read CD_LANCAMENTO from the recordset afterwards,
            ' including for a newly added row.
            Call TbNotaFaturamento.Update()

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            Application.DoEvents()

            ' These steps need the committed row, so they must follow Update. Tax rules and the
            ' service calculation base are applied before the totals procedure runs.
            Call Verifica_Regra_Impostos(Me, TbNotaFaturamento.Fields("CD_LANCAMENTO").Value, 1)

            Call Get_Regra_Base_Calculo_Impostos_Servicos(TbNotaFaturamento.Fields("CD_LANCAMENTO").Value, 0)

            ' The header's freight, insurance, other costs and discount enter the note's total.
            ConexaoBd.CnBanco.Execute("SP_TOTAL_NOTAS_FATURAMENTO " & TbNotaFaturamento.Fields("CD_LANCAMENTO").Value, , -1)

            ' Called last, after the totals procedure, with the filter "CD_LANCAMENTO = n" and the
            ' table name. It therefore sees the row in its final state.
            Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", TbNotaFaturamento.Fields("CD_LANCAMENTO").Value), "TBL_NOTAS_FATURAMENTO", "")

            ' For a new note, the generated code is copied into lbl_Cod and txt_Codigo before
            ' Localizar reloads the form from the database.
            If Not IsNumeric(lbl_Cod.Text) Then
                lbl_Cod.Text = TbNotaFaturamento.Fields("CD_LANCAMENTO").Value
                txt_Codigo.Text = lbl_Cod.Text
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            Else
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            End If

            Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()

            ' Cleared so that a later save on this form does not reuse the delivery address chosen
            ' for this one.
            Nr_Item_Endereco_Entrega_NF = 0

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            ' Pending field changes are discarded only when the recordset is open and positioned
            ' on a row. The message is then passed to Trata_Erros together with the method name.
            If TbNotaFaturamento.State = 1 AndAlso Not TbNotaFaturamento.EOF Then
                TbNotaFaturamento.CancelUpdate()
            End If

            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class
