' Turns the service order shown on the form into a sales invoice launch (TBL_NOTAS_FATURAMENTO),
' with its product items, service lines, serial numbers and links to the order and its quotations.
' The routine first validates the form and the customer, and may detour through a
' credit-authorization form. It then refuses orders that are grouped, already invoiced or already
' billed at the point of sale. Next it copies the order's rows into the per-user staging table
' TMP_IMPORTAR_LANCAMENTOS, using the export type of the service type. Inside one transaction it
' writes the header, walks the staged rows to write items or services with their CD_CME and tax
' rates, and updates statuses and stock. After the commit it runs the totalling procedures, stores
' the launch number on the order and opens the invoice screen.
Imports System.Reflection

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gives no return value: every outcome, whether an abort, a cancelled transaction or a
    ''' success, is reported through MsgBox or the error provider. A success ends by navigating to
    ''' the new launch. Needs lbl_Cod to hold the code of an order that is loaded or being edited.
    ''' </summary>
    Private Sub Gera_Nota_Venda()

        Try
            Dim Str_Sql As String = ""
            Dim OBS_NF_Item_Regra As String = ""
            ' Declared as Long and set to Nothing, so it starts at 0. When txt_Tipo_Atendimento is
            ' not numeric it is never reassigned, and the Select Case below takes Case 0: items
            ' plus services.
            Dim tipo_faturar As Long = Nothing

            Dim Mensagem As String
            Dim Cd_Status As String
            Dim Rst As DataSet    'Receiptset
            Dim RsOrcamento As ADODB.Recordset

            ' Nothing is loaded on the form, so the routine leaves quietly without a message.
            If IsNumeric(lbl_Cod.Text) = False Then Exit Sub

            ' When the Edit button is disabled the record is still being edited. It is saved with
            ' Gravar(0) and reloaded through Codigo_Pesquisado and Localizar, so every database
            ' query below reads what the user sees.
            If btn_Editar.Enabled = False Then
                Gravar(0)
                Codigo_Pesquisado = CLng(lbl_Cod.Text)
                Localizar()
            End If

            ' Either check returning True, meaning the order was already printed on the ECF as a
            ' non-fiscal or fiscal document, stops the invoice before anything is written.
            If Funcoes.Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) = True Then Exit Sub
            If Funcoes.Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) = True Then Exit Sub

            ' The missing-field checks here only mark the control on the shared ErrorProvider. The
            ' actual abort happens in one place, at the Verifica_ErrorProvider test below, so the
            ' user sees every problem at once.
            If IsNumeric(txt_Vendedor.Text) = False Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Para Gerar Nota Fiscal o Código do Vendedor é Obrigatório.")
            End If

            If IsNumeric(txt_Cliente.Text) = False Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Para Gerar Nota Fiscal o Código do Cliente é Obrigatório.")
            End If

            ' Runs only when both the customer code and the payment method code are numeric. A
            ' False result from Get_Cliente_Bloqueado marks the customer field with the block
            ' message, and True clears that field's error with an empty message so an earlier
            ' block does not linger.
            If IsNumeric(txt_Cliente.Text) And IsNumeric(txt_FrPagto.Text) Then
                If Funcoes.Get_Cliente_Bloqueado(Me, txt_FrPagto.Text, txt_Cliente.Text) = False Then
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Ordem de Serviço Bloqueado para esse Cliente nas Vendas a Prazo.")
                Else
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
                End If
            End If

            ' Any control still carrying an error aborts here, and focus moves to a flagged
            ' control. This happens before Loading_Inicia, so no loading screen needs closing.
            If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Procedures.Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' Runs only when both configuration flags are on. Get_Pendencias_Cliente is asked
            ' about the customer's receivables with VL_SALDO > 0, ordered by DT_VENCIMENTO. When
            ' it reports pending debt, the invoice proceeds only if the user asks for
            ' authorization and frm_Autoriza_Credito sets X_Autorizou_Credito. Every other answer
            ' exits.
            If X_Valida_Pendencia_Financeira_NF = True Then
                If X_Exibir_Pendecia_Financeira = True Then
                    If Funcoes.Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", _
                                  "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, _
                                    "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True) = True Then
                        If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", vbQuestion + vbYesNo _
                                  , My.Application.Info.Title) = vbYes Then
                            ' frm_Chamou tells the authorization form which form opened it, before
                            ' that form is shown centred.
                            frm_Chamou = Me.Name
                            Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            ' The jump to Gerar_NF skips the Exit Sub just below. Without the
                            ' authorization, that Exit Sub ends the routine.
                            If X_Autorizou_Credito = True Then GoTo Gerar_NF
                        End If
                        Exit Sub
                    End If
                End If
            End If
' Reached either by falling through when there are no pending debts or the checks are off, or by
' the GoTo after an authorized credit.
Gerar_NF:

            ' From here on, every early exit before the transaction starts calls Loading_Fim to
            ' close what Loading_Inicia opened.
            Loading_Inicia()

            ' Each status-bar update is followed by Application.DoEvents so the message repaints
            ' while the database calls block the UI thread.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Status de Agrupamento."
            Application.DoEvents()
            ' Reads X_AGRUPAMENTO of the status code in ed_Status. A blank result means no value
            ' was found and the check is skipped. Otherwise the string is compared with True, so a
            ' grouped order stops here.
            Cd_Status = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_AGRUPAMENTO", "TBL_STATUS", "CD_STATUS = " & ed_Status.Text, "", "", False)
            If Trim(Cd_Status) <> "" Then
                If Cd_Status = True Then
                    MsgBox("Ordem de Serviço Agrupada em outro Lançamento. Impossível Gerar Nota Fiscal!", vbExclamation, My.Application.Info.Title)
                    Loading_Fim()
                    Exit Sub
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Forma de Faturamento."
            Application.DoEvents()
            ' The branch's billing mode for service orders. In the row loop, service rows are
            ' written to TBL_NOTAS_FATURAMENTO_SERVICOS only when it is 0. When it is 1,
            ' Gera_Nota_Venda_Servicos is called after the loop, inside the same transaction.
            Dim tipo_faturamento As Long = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_FORMA_FATURAMENTO_ORDEM_SERVICO", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

            ' These rates are Strings holding the text "0". Each is later passed through CDbl
            ' before being written into SQL.
            Dim AL_ICMS As String = 0
            Dim Aliquota_ICMS_Subst As String = 0
            Dim Aliquota_MVA As String = 0
            Dim Aliquota_Red_ICMS As String = 0

            ' Despite its name, this holds the customer's DS_UF from SEL_CLIENTES. Comparing it
            ' with UF_Filial picks the _DUF columns of a material's CD_CME when the customer and
            ' the branch share a state, and the _FUF columns otherwise. It is also the UF passed
            ' to Get_Grade_Tributaria.
            Dim UF_Empresa As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_UF", "DBO.SEL_CLIENTES", "CD_ENTIDADE = " & txt_Cliente.Text, "", "", False)
            ' The branch state comes from the text shown in the main form's status bar, not from a
            ' query.
            Dim UF_Filial As String = frm_Principal.st_UF.Text

            Dim Cd_CME_Saida_Faturamento_Servicos As String = ""
            Dim Ds_CME_Saida_Faturamento_Servicos As String = ""
            ' Set only when product or raw-material rows are staged. It decides between the NF
            ' series (CD_SERIE_PADRAO_NF) and the service series (CD_SERIE_PADRAO_NFS). An order
            ' staged with services only leaves it False.
            Dim Existe_Itens As Boolean = False

            frm_Principal.st_Status.Text = "Aguarde... Verificando Vinculo da Ordem de Serviço com Outra Nota Fiscal."
            Application.DoEvents()
            ' Any launch in TBL_NOTAS_FATURAMENTO already pointing at this order returns a numeric
            ' CD_LANCAMENTO and blocks a second invoice.
            Dim CD_LANCAMENTO_VENDA As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_LANCAMENTO", "TBL_NOTAS_FATURAMENTO", "CD_ORDEM_SERVICO = " & lbl_Cod.Text, "", "", False)
            If IsNumeric(CD_LANCAMENTO_VENDA) Then
                MsgBox("Ordem de Serviço já Faturada no Lançamento de Venda Nr: " & CD_LANCAMENTO_VENDA, vbExclamation, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Cupom Vinculado."
            Application.DoEvents()
            ' A numeric NR_CUPOM_FISCAL in TBL_PDV for this order means it was already billed at
            ' the front-of-house till, so no invoice is generated.
            Dim Cd_Pdv_Fatura_OS As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & lbl_Cod.Text, "", "", False)
            If IsNumeric(Cd_Pdv_Fatura_OS) Then
                MsgBox("Ordem de Serviço já Faturada no Frente de Caixa-PDV" & vbNewLine & _
                       "Cupom Nr.: " & Cd_Pdv_Fatura_OS _
                       , vbExclamation, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            ' vbDefaultButton2 makes No the default, so pressing Enter cancels.
            If MsgBox("Confirma Gerar Nota Fiscal da Ordem de Serviço Nr: " & lbl_Cod.Text & "?", _
                      vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                Loading_Fim()
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' Staging rows are keyed by CD_USUARIO, so each user has a separate set. They are
            ' cleared before any insert: rows left over from an aborted earlier run would
            ' otherwise be invoiced together with this order.
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario)

            'Verifica se Existe Importação para Lançamento
            If IsNumeric(txt_Tipo_Atendimento.Text) Then
                ' The export type comes from the service type of the order. It is only read when
                ' that code is numeric, and otherwise tipo_faturar stays 0.
                frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo Exportação Orçamento."
                Application.DoEvents()
                tipo_faturar = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_FORMA_EXPORTACAO_FATURAMENTO", "TBL_TIPO_ATENDIMENTO", "CD_TIPO_ATENDIMENTO = " & txt_Tipo_Atendimento.Text, "", "", False)
            End If

            '#####################################¬
            '# TIPOS DE EXPORTAÇÃO DE ORÇAMENTOS #¬
            '####################################-------------------------
            '0 - NÃO FATURAR ORÇAMENTO(MIXTA)¬
            '1 - FATURAR COM DESCONTO EM CONTA(FINANCEIRO)¬
            '2 - FATURAR E EXPORTAR MATERIA PRIMAS¬
            '3 - FATURAR COM DESCONTO EM CONTA(FINANCEIRO) E EXPORTAR SOMENTE INSUMOS¬
            '4 - FATURAR SEM DESCONTO EM CONTA(FINANCEIRO) E EXPORTAR MATERIAS PRIMAS¬
            '5 - FATURAR COM DESCONTO EM CONTA (FINANCEIRO) APENAS OS SERVIÇOS
            '######################################################################

            Select Case tipo_faturar
                ' Case 0 stages product items and services. Every staged row gets CD_LANCAMENTO
                ' equal to this order's code. With X_Tecnico_Vendedor on, each row's seller is the
                ' row technician with txt_Vendedor as fallback. For example, with txt_Vendedor
                ' "15" the SQL fragment is ISNULL(CD_TECNICO, 15), so a row without a technician
                ' is credited to seller 15.
                Case 0
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                    Application.DoEvents()
                    ' The insert runs only when the order has item rows. Only then does
                    ' Existe_Itens become True, which later selects the NF series.
                    If Funcoes.Busca_Count("TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                  "(CD_LANCAMENTO,       CD_ITEM, CD_MATERIAL,     CD_USUARIO,             CD_VENDEDOR,                                                                                                  NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, VL_DESCONTO, PR_DESCONTO, PR_COMISSAO, AL_IPI, CD_IMPORTACAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" & _
                                                  "SELECT                                " & lbl_Cod.Text & ", CD_ITEM, CD_MATERIAL, " & Codigo_Usuario & ", " & _
                                               IIf(X_Tecnico_Vendedor = True, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & _
                                               ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, VL_DESCONTO, PR_DESCONTO, PR_COMISSAO, AL_IPI, CD_ORDEM,      X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA FROM DBO.SEL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & lbl_Cod.Text)
                        Existe_Itens = True
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                    Application.DoEvents()
                    ' Services are staged into the same columns as products: CD_SERVICO goes into
                    ' CD_MATERIAL, DS_SERVICO into DS_MATERIAL, the unit is fixed to 'UN' and
                    ' X_SERVICO is set to 1. That flag is what the row loop later uses to separate
                    ' services from products. Services never set Existe_Itens.
                    If Funcoes.Busca_Count("TBL_ORDEM_SERVICO_SERVICOS", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                  "(CD_LANCAMENTO,       CD_IMPORTACAO, CD_ITEM, CD_MATERIAL,    CD_USUARIO,             CD_VENDEDOR,                                                                                                  NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, PR_COMISSAO, AL_ISS, PR_DESCONTO, VL_DESCONTO, DS_MATERIAL,  DS_UNIDADE, X_SERVICO, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" & _
                                                  "SELECT                                " & lbl_Cod.Text & ", CD_ORDEM,      CD_ITEM, CD_SERVICO, " & Codigo_Usuario & ", " & _
                                               IIf(X_Tecnico_Vendedor = True, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & _
                                               ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, PR_COMISSAO, AL_ISS, PR_DESCONTO, VL_DESCONTO, DS_SERVICO,  'UN',        1        , DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA FROM DBO.SEL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = " & lbl_Cod.Text)
                    End If

                ' Case 1 stages product items plus raw materials, and no services.
                Case 1
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                    Application.DoEvents()
                    If Funcoes.Busca_Count("TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                  "(CD_LANCAMENTO,       CD_ITEM, CD_MATERIAL,     CD_USUARIO,             CD_VENDEDOR,                                                                                                  NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, VL_DESCONTO, PR_DESCONTO, PR_COMISSAO, AL_IPI, CD_IMPORTACAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" & _
                                                  "SELECT                                " & lbl_Cod.Text & ", CD_ITEM, CD_MATERIAL, " & Codigo_Usuario & ", " & _
                                               IIf(X_Tecnico_Vendedor = True, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & _
                                               ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, VL_DESCONTO, PR_DESCONTO, PR_COMISSAO, AL_IPI, CD_ORDEM,      X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA FROM DBO.SEL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & lbl_Cod.Text)
                        Existe_Itens = True
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens Matéria Prima."
                    Application.DoEvents()
                    ' The raw-material insert lists no discount, commission, IPI or currency
                    ' columns. Those columns receive whatever the staging table gives unlisted
                    ' columns.
                    If Funcoes.Busca_Count("TBL_ORDEM_SERVICO_MATERIA_PRIMA", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                  "(CD_LANCAMENTO,       CD_ITEM, CD_MATERIAL,     CD_USUARIO,             CD_VENDEDOR,                                                                                                  NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, CD_IMPORTACAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS)" & _
                                                  "SELECT                                " & lbl_Cod.Text & ", CD_ITEM, CD_MATERIAL, " & Codigo_Usuario & ", " & _
                                               IIf(X_Tecnico_Vendedor = True, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & _
                                               ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, CD_ORDEM,      X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS FROM DBO.SEL_ORDEM_SERVICO_MATERIA_PRIMA WHERE CD_ORDEM = " & lbl_Cod.Text)
                        Existe_Itens = True
                    End If

                ' Case 2 stages only the order's product items.
                Case 2
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                    Application.DoEvents()
                    If Funcoes.Busca_Count("TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                  "(CD_LANCAMENTO,       CD_ITEM, CD_MATERIAL,     CD_USUARIO,             CD_VENDEDOR,                                                                                                  NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, VL_DESCONTO, PR_DESCONTO, PR_COMISSAO, AL_IPI, CD_IMPORTACAO, DS_OBS, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" & _
                                                  "SELECT                                " & lbl_Cod.Text & ", CD_ITEM, CD_MATERIAL, " & Codigo_Usuario & ", " & _
                                               IIf(X_Tecnico_Vendedor = True, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & _
                                               ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, VL_DESCONTO, PR_DESCONTO, PR_COMISSAO, AL_IPI, CD_ORDEM,      DS_OBS, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA FROM DBO.SEL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & lbl_Cod.Text)
                        Existe_Itens = True
                    End If

                ' Case 3 stages only services, so Existe_Itens stays False and the service series
                ' is chosen later.
                Case 3
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                    Application.DoEvents()
                    If Funcoes.Busca_Count("TBL_ORDEM_SERVICO_SERVICOS", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                  "(CD_LANCAMENTO,       CD_IMPORTACAO, CD_ITEM, CD_MATERIAL,    CD_USUARIO,             CD_VENDEDOR,                                                                                                  NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, PR_COMISSAO, AL_ISS, PR_DESCONTO, VL_DESCONTO, DS_MATERIAL,  DS_UNIDADE, X_SERVICO, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" & _
                                                  "SELECT                                " & lbl_Cod.Text & ", CD_ORDEM,      CD_ITEM, CD_SERVICO, " & Codigo_Usuario & ", " & _
                                               IIf(X_Tecnico_Vendedor = True, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & _
                                               ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, PR_COMISSAO, AL_ISS, PR_DESCONTO, VL_DESCONTO, DS_SERVICO,  'UN',        1        , DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA FROM DBO.SEL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = " & lbl_Cod.Text)
                    End If

                ' Case 4 stages only raw materials, which count as items for the series choice.
                Case 4
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens Matéria Prima."
                    Application.DoEvents()
                    If Funcoes.Busca_Count("TBL_ORDEM_SERVICO_MATERIA_PRIMA", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                  "(CD_LANCAMENTO,       CD_ITEM, CD_MATERIAL,     CD_USUARIO,             CD_VENDEDOR,                                                                                                  NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, CD_IMPORTACAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS)" & _
                                                  "SELECT                                " & lbl_Cod.Text & ", CD_ITEM, CD_MATERIAL, " & Codigo_Usuario & ", " & _
                                               IIf(X_Tecnico_Vendedor = True, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & _
                                               ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, CD_ORDEM,      X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS FROM DBO.SEL_ORDEM_SERVICO_MATERIA_PRIMA WHERE CD_ORDEM = " & lbl_Cod.Text)
                        Existe_Itens = True
                    End If

                ' Case 5 stages items, services and raw materials, in that order. Any tipo_faturar
                ' value outside 0 to 5 stages nothing, and the empty-staging check below then
                ' aborts.
                Case 5
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                    Application.DoEvents()
                    If Funcoes.Busca_Count("TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                  "(CD_LANCAMENTO,       CD_ITEM, CD_MATERIAL,     CD_USUARIO,             CD_VENDEDOR,                                                                                                  NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, VL_DESCONTO, PR_DESCONTO, PR_COMISSAO, AL_IPI, CD_IMPORTACAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" & _
                                                  "SELECT                                " & lbl_Cod.Text & ", CD_ITEM, CD_MATERIAL, " & Codigo_Usuario & ", " & _
                                               IIf(X_Tecnico_Vendedor = True, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & _
                                               ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, VL_DESCONTO, PR_DESCONTO, PR_COMISSAO, AL_IPI, CD_ORDEM,      X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA FROM DBO.SEL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & lbl_Cod.Text)
                        Existe_Itens = True
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                    Application.DoEvents()
                    If Funcoes.Busca_Count("TBL_ORDEM_SERVICO_SERVICOS", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                  "(CD_LANCAMENTO,       CD_IMPORTACAO, CD_ITEM, CD_MATERIAL,    CD_USUARIO,             CD_VENDEDOR,                                                                                                  NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, PR_COMISSAO, AL_ISS, PR_DESCONTO, VL_DESCONTO, DS_MATERIAL,  DS_UNIDADE, X_SERVICO, DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" & _
                                                  "SELECT                                " & lbl_Cod.Text & ", CD_ORDEM,      CD_ITEM, CD_SERVICO, " & Codigo_Usuario & ", " & _
                                               IIf(X_Tecnico_Vendedor = True, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & _
                                               ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, PR_COMISSAO, AL_ISS, PR_DESCONTO, VL_DESCONTO, DS_SERVICO,  'UN',        1        , DS_OBS, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA FROM DBO.SEL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = " & lbl_Cod.Text)
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens Matéria Prima."
                    Application.DoEvents()
                    If Funcoes.Busca_Count("TBL_ORDEM_SERVICO_MATERIA_PRIMA", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                  "(CD_LANCAMENTO,       CD_ITEM, CD_MATERIAL,     CD_USUARIO,             CD_VENDEDOR,                                                                                                  NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, CD_IMPORTACAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS)" & _
                                                  "SELECT                                " & lbl_Cod.Text & ", CD_ITEM, CD_MATERIAL, " & Codigo_Usuario & ", " & _
                                               IIf(X_Tecnico_Vendedor = True, "ISNULL(CD_TECNICO, " & txt_Vendedor.Text & ")", txt_Vendedor.Text) & _
                                               ", NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, CD_ORDEM,      X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS FROM DBO.SEL_ORDEM_SERVICO_MATERIA_PRIMA WHERE CD_ORDEM = " & lbl_Cod.Text)
                        Existe_Itens = True
                    End If

            End Select

            'Se Existir Serviço de Terceiro ou Consignado o Valor do ISS é Zerado no Faturamento
            Call Atualizar_Aliquota_ISS_Importacao_Dados(txt_Cliente.Text)

            'APÓS A DIGITAÇÃO, PODE SER CONSULTADO O BANCO
            'DE DADOS PARA VERIFICAR SE EXISTE NENHUM PRODUTO OU SERVIÇO SEM CÓDIGO DE MATERIAL
            frm_Principal.st_Status.Text = "Aguarde... Verificando Produtos / Serviços da OS."
            ' The count is over all of this user's staging rows. It reaches zero when the order
            ' has no rows in the tables chosen by the export type.
            Application.DoEvents()

            ' An empty staging set means there is nothing to invoice. The routine stops before any
            ' transaction is opened.
            If Funcoes.Busca_Count("TMP_IMPORTAR_LANCAMENTOS", "CD_USUARIO = " & Codigo_Usuario) <= 0 Then
                MsgBox("Nenhum Produto / Serviço Informado na Ordem de Serviço Atual!" & vbNewLine & _
                       "Nota Fiscal não pode ser Gerada.", vbExclamation, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Série NF/NF-e."
            Application.DoEvents()
            ' The series is read from the service-order configuration of the current company and
            ' branch.
            Dim EntradaNF As String = ""
            If Existe_Itens = True Then
                EntradaNF = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_SERIE_PADRAO_NF", "TBL_CONFIGURACOES_ORDEM_SERVICO", "CD_EMPRESA = " & Codigo_Empresa & _
                                                       " AND CD_FILIAL = " & Codigo_Filial, "", "", False)
            Else
                EntradaNF = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_SERIE_PADRAO_NFS", "TBL_CONFIGURACOES_ORDEM_SERVICO", "CD_EMPRESA = " & Codigo_Empresa & _
                                           " AND CD_FILIAL = " & Codigo_Filial, "", "", False)
            End If
            ' A blank or non-numeric series cannot be written into CD_SERIE_NF, so the invoice is
            ' refused with directions to the configuration screen.
            If IsNumeric(EntradaNF) = False Then
                MsgBox("Nota Fiscal não pode ser Gerada!" & vbNewLine & _
                       "Não Existe Nenhuma Série para NF/NF-e Cadastrado. Verifique as Configurações de Ordem de Serviço." & vbNewLine & _
                       "[Menu / Faturamento / Ordem de Serviço / Configurações]", vbExclamation, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            'LÊ MAIS UMA TABELA PARA SABER SE A DATA E A HORA ATUAL DEVEM SER APRESENTADAS OU NÃO
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Atualiza Data Saída NF."
            ' X_DATA_HORA_SAIDA_NF decides whether the exit date and hour are filled now or left
            ' empty.
            Application.DoEvents()
            ' The configuration value is converted to Boolean on assignment.
            Dim X_DATA_HORA_SAIDA_NF As Boolean = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_DATA_HORA_SAIDA_NF", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)
            Dim Dt_Saida As String = ""
            Dim Hr_Saida As String = ""
            ' When the flag is True, the date comes from the server clock formatted as yyMMdd and
            ' the hour from Busca_DataHora_Servidor(3). When it is False, both stay blank and are
            ' written as SQL NULL in the header insert.
            If X_DATA_HORA_SAIDA_NF = True Then
                Dt_Saida = Format(Busca_DataHora_Servidor(1), "yyMMdd")
                Hr_Saida = Busca_DataHora_Servidor(3)
            End If

            'AJUSTA OS NÚMEROS DE SEQÜÊNCIAS DOS ITENS
            Call Ajusta_NrItens()

            ' By this point the item sequence numbers have been renumbered with Ajusta_NrItens.
            ' The loop below selects staging rows by CD_ITEM, so it reads them after that
            ' renumbering.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Nota Fiscal."
            Application.DoEvents()

            ' The customer's ST state registration is read as an Object so DBNull can be detected.
            ' It becomes NULL in the header, or a quoted string with its apostrophes doubled.
            Dim CD_IE_CLIENTE_NF As Object = Get_IE_ST_Entidade(txt_Cliente.Text, Codigo_Empresa, Codigo_Filial, Me)
            '##############################################################
            '# ---------------- INSERE NA TBL_NOTAS_FATURAMENTO ------------
            '##############################################################
            If Procedures.Transacao_Iniciar(Me) = False Then Exit Sub

            ' The transaction was opened just above, and a failure to open it leaves the routine.
            ' NR_IND_PRES comes from the invoice configuration of the company and branch and is
            ' written unchanged into the header.
            Dim NR_IND_PRES As Integer = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                    "",
                                                                    "NR_IND_PRES",
                                                                    "TBL_NOTAS_FATURAMENTO_CONFIGURACOES",
                                                                    "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial,
                                                                    "", "", False)

            ' Writes the header with CD_STATUS 1 and CD_FRETE 1. DT_EMISSAO is GETDATE() converted
            ' with style 112, eight digits yyyymmdd, which the 10-character SUBSTRING keeps whole.
            ' Decimals pass through CDbl and then have the comma swapped for a dot. Under a
            ' comma-decimal culture, "12,50" becomes 12.5, prints as "12,5" and goes to SQL as
            ' 12.5. DS_OBS ends in " - Ordem de Serviço Nr. ", and the order number is appended
            ' later. A non-numeric customer, portfolio, payment or seller code makes CLng throw,
            ' which lands in the Catch and cancels the transaction.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO " & _
                                      "(    CD_EMPRESA,             CD_FILIAL,             CD_CLIENTE,               CD_STATUS,    CD_ORDEM_SERVICO,        CD_CARTEIRA,                  CD_FORMA_PAGAMENTO,      CD_FRETE, " & _
                                      "   CD_VENDEDOR,                  CD_USUARIO,             CD_USUARIOAT,           DT_SAIDA,                                                        HR_SAIDA,                                                        CD_SERIE_NF,      DT_EMISSAO, " & _
                                      "                                        DT_CADASTRO, VL_FRETE,                                            DT_ATUALIZACAO, CD_TABELA_PRECO,                                                                    NR_IE_ST, " & _
                                      "                                                          DS_OBS, CD_TRANSPORTADOR_REDESPACHO                                                                                                   , CD_MOEDA " & _
                                      "                                                                , VL_COTACAO, CD_VENDEDOR_INDICADOR,                                                                                                                                                                                              NR_IND_PRES)" & _
                                      "VALUES                                (" & Codigo_Empresa & ", " & Codigo_Filial & ", " & CLng(txt_Cliente.Text) & ",  1,        " & lbl_Cod.Text & ", " & CLng(txt_Carteira.Text) & ", " & CLng(txt_FrPagto.Text) & ", 1,       " & CLng(txt_Vendedor.Text) & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & IIf(Trim(Dt_Saida) <> "", "'" & Dt_Saida & "'", "NULL") & ", " & IIf(Trim(Hr_Saida) <> "", "'" & Hr_Saida & "'", "NULL") & ", " & EntradaNF & ", SUBSTRING(CONVERT(VARCHAR, GETDATE(), 112), 1, 10), GETDATE()," & Replace(CDbl(txt_VlFrete_NF.Text), ",", ".") & ",GETDATE(),  " & IIf(IsNumeric(txt_Tabela_Preco.Text), txt_Tabela_Preco.Text, "NULL") & ", " & IIf(IsDBNull(CD_IE_CLIENTE_NF), "NULL", "'" & Replace(CD_IE_CLIENTE_NF.ToString, "'", "''") & "'") & _
                                      "     ,'" & Replace(txt_OBS.Text, "'", "''") & " - Ordem de Serviço Nr. ', " & IIf(IsNumeric(Cd_Transportador_Redespacho) = True, Cd_Transportador_Redespacho, "NULL") & ", " & If(IsNumeric(txt_Moeda.Text) = True, txt_Moeda.Text, "NULL") & ", " & _
                                      If(IsNumeric(MoedaCliente.Vl_Ultima_Cotacao) = True, Replace(MoedaCliente.Vl_Ultima_Cotacao, ",", "."), "NULL") & ", " & If(IsNumeric(txt_Vendedor_Indicador_Venda.Text) = True, txt_Vendedor_Indicador_Venda.Text, "NULL") & "," & NR_IND_PRES & ")")

            ' The new header's CD_LANCAMENTO is obtained through Busca_Identity on
            ' TBL_NOTAS_FATURAMENTO. GravarMD5 is then called for that row, and it is called again
            ' after each later change to this header, its items or the linked records.
            Dim Cd_Lancamento As String = Busca_Identity("TBL_NOTAS_FATURAMENTO")
            GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_Lancamento), "TBL_NOTAS_FATURAMENTO", "")

            ' Holds the last CD_IMPORTACAO handled, so the per-order header updates in the loop
            ' run once per distinct order. Every shown staging insert filters on this form's
            ' order, so the value ends equal to lbl_Cod and is reused at the end to link the
            ' launch back to the order.
            Dim Cd_Ordem As String = ""

            ' With a non-numeric launch code the whole row loop is skipped. The routine still goes
            ' on to the quotation and stock steps.
            If IsNumeric(Cd_Lancamento) = True Then

                ' Applies the financial discount to the new launch according to
                ' X_Deduzir_Desconto_Financeiro.
                Atualiza_Desconto_Financeiro(Me, X_Deduzir_Desconto_Financeiro, txt_Cliente.Text, Cd_Lancamento)

                ' RsNota_Aux1 is opened, read and closed again for each row whose CD_CME must come
                ' from the material register.
                Dim RsItemOS As New ADODB.Recordset
                Dim RsNota_Aux1 As New ADODB.Recordset
                RsNota_Aux1.ActiveConnection = ConexaoBd.CnBanco
                ' CursorLocation 3 is ADO's client-side cursor, which makes RecordCount return the
                ' real row count that the tests below depend on.
                RsNota_Aux1.CursorLocation = 3

                With RsItemOS
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = 3

                    'Executa o sql
                    Str_Sql = "SELECT CD_LANCAMENTO, CD_ITEM, CD_IMPORTACAO, CD_TIPO_DOCUMENTO, DS_MATERIAL, CD_MATERIAL, X_SERVICO, " & _
                              "ISNULL(DS_OBS, '') AS DS_OBS " & _
                              "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                              "WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_IMPORTACAO"

                    ' Rows are ordered by CD_IMPORTACAO so that rows of one order are contiguous.
                    ' The Cd_Ordem change test near the end of the loop relies on this.
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name,
                                         RsItemOS, Str_Sql)

                    Str_Sql = String.Empty

                    If .RecordCount > 0 Then
                        Dim cd_item_nota As Integer = 1
                        Dim cont_item_servico As Integer = 1
                        .MoveFirst()
                        Do While .EOF = False
                            'GRAVA ITEM MATERIAL
                            If RsItemOS.Fields("X_SERVICO").Value = False Then
                                Cd_CME_Saida_Faturamento_Servicos = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & RsItemOS.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & RsItemOS.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)
                                Ds_CME_Saida_Faturamento_Servicos = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & RsItemOS.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & RsItemOS.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)

                                ' When the staging row has no numeric CD_CME, the material
                                ' register supplies it. The _DUF columns are used when customer
                                ' and branch share a state and the _FUF columns otherwise, and
                                ' DBNull becomes a blank string.
                                If IsNumeric(Cd_CME_Saida_Faturamento_Servicos) = False Then
                                    With RsNota_Aux1
                                        ' State 1 is ADO's open state. A recordset left open by an
                                        ' earlier row is closed before Abrir_RecordSet reuses it.
                                        If .State = 1 Then
                                            .Close()
                                        End If

                                        Str_Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF " & _
                                              "FROM DBO.SEL_MATERIAIS " & _
                                              "WHERE (CD_MATERIAL = " & RsItemOS.Fields("CD_MATERIAL").Value & ")"

                                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name,
                                                             RsNota_Aux1, Str_Sql)

                                        Str_Sql = String.Empty

                                        If UF_Empresa = UF_Filial Then
                                            If IsDBNull(.Fields("CD_CME_DUF").Value) = False Then Cd_CME_Saida_Faturamento_Servicos = .Fields("CD_CME_DUF").Value Else Cd_CME_Saida_Faturamento_Servicos = ""
                                            If IsDBNull(.Fields("DS_CME_DUF").Value) = False Then Ds_CME_Saida_Faturamento_Servicos = .Fields("DS_CME_DUF").Value Else Ds_CME_Saida_Faturamento_Servicos = ""
                                        Else
                                            If IsDBNull(.Fields("CD_CME_FUF").Value) = False Then Cd_CME_Saida_Faturamento_Servicos = .Fields("CD_CME_FUF").Value Else Cd_CME_Saida_Faturamento_Servicos = ""
                                            If IsDBNull(.Fields("DS_CME_FUF").Value) = False Then Ds_CME_Saida_Faturamento_Servicos = .Fields("DS_CME_FUF").Value Else Ds_CME_Saida_Faturamento_Servicos = ""
                                        End If

                                        .Close()
                                    End With
                                End If

                                ' Still no numeric CD_CME: the transaction is rolled back and the
                                ' user is told which product lacks it. The row recordset is closed
                                ' and the routine ends, so no partial invoice remains.
                                If IsNumeric(Cd_CME_Saida_Faturamento_Servicos) = False Then
                                    Transacao_Cancelar(Me)

                                    MsgBox("Natureza do Estoque do Produto: " & .Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Produtos!" & vbNewLine & _
                                           "Favor Verificar Configurações [Menu / Estoque / Cadastros / Produtos].", vbExclamation, My.Application.Info.Title)
                                    .Close()
                                    RsItemOS = Nothing

                                    Loading_Fim()
                                    Exit Sub
                                End If
                            End If

                            ' Service rows get the same two-step CD_CME lookup, from the staging
                            ' row first and then from the register. This happens only when
                            ' tipo_faturamento is 0, the only mode that writes service lines in
                            ' this loop.
                            If tipo_faturamento = 0 AndAlso RsItemOS.Fields("X_SERVICO").Value = True Then
                                Cd_CME_Saida_Faturamento_Servicos = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & RsItemOS.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & RsItemOS.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)
                                Ds_CME_Saida_Faturamento_Servicos = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & RsItemOS.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & RsItemOS.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)

                                If IsNumeric(Cd_CME_Saida_Faturamento_Servicos) = False Then
                                    With RsNota_Aux1
                                        If .State = 1 Then
                                            .Close()
                                        End If

                                        Str_Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF " & _
                                              "FROM DBO.SEL_MATERIAIS " & _
                                              "WHERE (CD_MATERIAL = " & RsItemOS.Fields("CD_MATERIAL").Value & ")"

                                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name,
                                                             RsNota_Aux1, Str_Sql)

                                        Str_Sql = String.Empty

                                        If UF_Empresa = UF_Filial Then
                                            If IsDBNull(.Fields("CD_CME_DUF").Value) = False Then Cd_CME_Saida_Faturamento_Servicos = .Fields("CD_CME_DUF").Value Else Cd_CME_Saida_Faturamento_Servicos = ""
                                            If IsDBNull(.Fields("DS_CME_DUF").Value) = False Then Ds_CME_Saida_Faturamento_Servicos = .Fields("DS_CME_DUF").Value Else Ds_CME_Saida_Faturamento_Servicos = ""
                                        Else
                                            If IsDBNull(.Fields("CD_CME_FUF").Value) = False Then Cd_CME_Saida_Faturamento_Servicos = .Fields("CD_CME_FUF").Value Else Cd_CME_Saida_Faturamento_Servicos = ""
                                            If IsDBNull(.Fields("DS_CME_FUF").Value) = False Then Ds_CME_Saida_Faturamento_Servicos = .Fields("DS_CME_FUF").Value Else Ds_CME_Saida_Faturamento_Servicos = ""
                                        End If

                                        .Close()
                                    End With
                                End If

                                ' A service without a numeric CD_CME cancels the whole
                                ' transaction, as for products, with a message naming the service.
                                If IsNumeric(Cd_CME_Saida_Faturamento_Servicos) = False Then
                                    Transacao_Cancelar(Me)

                                    MsgBox("Natureza do Estoque do Serviço: " & .Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Serviços!" & vbNewLine & _
                                           "Favor Verificar Configurações.", vbExclamation, My.Application.Info.Title)
                                    .Close()
                                    RsItemOS = Nothing

                                    Loading_Fim()
                                    Exit Sub
                                End If
                            End If

                            ' A row with a numeric CD_IMPORTACAO takes AL_ICMS from its own
                            ' staging row, and every other row starts at "0,00". The INSS, IRRF
                            ' and CSLL rates are reset to "0,00" for each row either way.
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then
                                AL_ICMS = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS", "TMP_IMPORTAR_LANCAMENTOS", "CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & RsItemOS.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)
                                ' These rate strings use a comma as decimal separator. They are
                                ' later read back through CDbl with the current culture.
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            Else
                                AL_ICMS = "0,00"
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            End If

                            'Obtem Valor Impostos Alíquota
                            Al_COFINS = 0
                            Al_PIS = 0

                            ' Product tax data comes from the tax grid of the customer, material
                            ' and customer state. Its first row can override CD_CME and DS_CME
                            ' when it holds a numeric CD_CME_SAIDA. It always supplies ICMS, ICMS
                            ' subst, MVA and reduction, and supplies PIS and COFINS only when they
                            ' are above zero.
                            If RsItemOS.Fields("X_SERVICO").Value = False Then

                                'Valida Aliquota/Situação
                                Aliquota_ICMS_Subst = 0
                                ' ICMS subst, MVA and reduction start at zero for each product, so
                                ' an empty grid leaves ICMS subst and MVA at zero.
                                Aliquota_MVA = 0
                                Aliquota_Red_ICMS = 0
                                Rst = Funcoes.Get_Grade_Tributaria(Me, "", txt_Cliente.Text, RsItemOS.Fields("CD_MATERIAL").Value, UF_Empresa, False, 0, 0)

                                ' When the grid returns no table or no row, ICMS and reduction
                                ' fall back to Get_Aliquota_ICMS and Validar_Reducao, with the
                                ' current values passed as defaults.
                                If Rst.Tables.Count > 0 Then
                                    If Rst.Tables(0).Rows.Count > 0 Then
                                        If IsNumeric(Rst.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString) Then
                                            Cd_CME_Saida_Faturamento_Servicos = Rst.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString
                                            Ds_CME_Saida_Faturamento_Servicos = Rst.Tables(0).Rows(0).Item("DS_CME_SAIDA").ToString
                                        End If
                                        Aliquota_Red_ICMS = Rst.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString
                                        Aliquota_MVA = Rst.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                                        AL_ICMS = Rst.Tables(0).Rows(0).Item("AL_ICMS").ToString
                                        Aliquota_ICMS_Subst = Rst.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString
                                        If CDbl(Rst.Tables(0).Rows(0).Item("AL_PIS").ToString) > 0 Then Al_PIS = Rst.Tables(0).Rows(0).Item("AL_PIS").ToString
                                        If CDbl(Rst.Tables(0).Rows(0).Item("AL_COFINS").ToString) > 0 Then Al_COFINS = Rst.Tables(0).Rows(0).Item("AL_COFINS").ToString

                                    Else
                                        AL_ICMS = Get_Aliquota_ICMS(.Fields("CD_MATERIAL").Value, AL_ICMS)
                                        Aliquota_Red_ICMS = Validar_Reducao(.Fields("CD_MATERIAL").Value, Aliquota_Red_ICMS)
                                    End If
                                Else
                                    AL_ICMS = Get_Aliquota_ICMS(.Fields("CD_MATERIAL").Value, AL_ICMS)
                                    Aliquota_Red_ICMS = Validar_Reducao(.Fields("CD_MATERIAL").Value, Aliquota_Red_ICMS)
                                End If

                            End If

                            ' This block writes the product to TBL_NOTAS_FATURAMENTO_ITENS using
                            ' the counter cd_item_nota as its item number.
                            If RsItemOS.Fields("X_SERVICO").Value = False Then
                                frm_Principal.st_Status.Text = "Aguarde... Buscando Configurações da Ordem de Serviço."
                                Application.DoEvents()
                                ' The configuration is read again for each product row. When
                                ' X_IMPORTAR_OBS_ITEM_OS_PARA_NF is True, the staging DS_OBS is
                                ' copied into DS_INFO_ADICIONAL_NFE. Otherwise that column is left
                                ' out of the insert.
                                If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_IMPORTAR_OBS_ITEM_OS_PARA_NF", "TBL_CONFIGURACOES_ORDEM_SERVICO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False) = True Then
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                    ' Rates are written as SQL literals after CDbl and a
                                    ' comma-to-dot swap. For example AL_ICMS "18" becomes 18, and
                                    ' "0,00" becomes 0. The row is selected from staging by the
                                    ' user and the staged CD_ITEM.
                                    Application.DoEvents()
                                    '####################################################################################
                                    '# GRAVA NA TBL_NOTAS_FATURAMENTO_ITENS VALOR DO PRODUTO #
                                    '###########################################################
                                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS " & _
                                                              "(CD_LANCAMENTO,          CD_ITEM,     CD_VENDEDOR, CD_MATERIAL,     CD_USUARIO,             CD_USUARIOAT,           CD_CME,           DS_CME,      CD_ENTIDADE_VENDA_ORDEM, CD_TIPO_EMBALAGEM, CD_LOTE, NR_QUANTIDADE,     AL_ICMS,                                      AL_PIS,                                 AL_COFINS,                                  Al_ICMS_SUBST,                                     AL_MARGEM_SUBST,                                 PR_REDUCAO, AL_IPI, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, VL_DESCONTO_ITEM, PR_DESCONTO, DS_UNIDADE, PR_COMISSAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_INFO_ADICIONAL_NFE, DT_ATUALIZACAO, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" & _
                                                              "SELECT                                   " & Cd_Lancamento & ", " & cd_item_nota & ", CD_VENDEDOR, CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Cd_CME_Saida_Faturamento_Servicos & ", '" & Replace(Ds_CME_Saida_Faturamento_Servicos, "'", "''") & "', CD_ENTIDADE_VENDA_ORDEM, CD_TIPO_EMBALAGEM, CD_LOTE, NR_QUANTIDADE, " & Replace(CDbl(AL_ICMS), ",", ".") & ", " & Replace(CDbl(Al_PIS), ",", ".") & " , " & Replace(CDbl(Al_COFINS), ",", ".") & " , " & Replace(CDbl(Aliquota_ICMS_Subst), ",", ".") & ", " & Replace(CDbl(Aliquota_MVA), ",", ".") & ", " & Replace(CDbl(Aliquota_Red_ICMS), ",", ".") & ", AL_IPI, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, VL_DESCONTO, " & _
                                                              "     PR_DESCONTO, DS_UNIDADE, PR_COMISSAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS, " & _
                                                              "               GETDATE()     , VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & RsItemOS.Fields("CD_ITEM").Value)
                                Else
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                    ' Same insert as above, without DS_INFO_ADICIONAL_NFE. The
                                    ' rule-based observation step below may fill it.
                                    Application.DoEvents()
                                    '####################################################################################
                                    '# GRAVA NA TBL_NOTAS_FATURAMENTO_ITENS VALOR DO PRODUTO #
                                    '###########################################################
                                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS " & _
                                                              "(CD_LANCAMENTO,          CD_ITEM,     CD_VENDEDOR, CD_MATERIAL,     CD_USUARIO,             CD_USUARIOAT,           CD_CME,           DS_CME,      CD_ENTIDADE_VENDA_ORDEM, CD_TIPO_EMBALAGEM, CD_LOTE, NR_QUANTIDADE,     AL_ICMS,                                  AL_PIS,                                  AL_COFINS,                                         Al_ICMS_SUBST,                                     AL_MARGEM_SUBST,                                 PR_REDUCAO, AL_IPI, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, VL_DESCONTO_ITEM, PR_DESCONTO, DS_UNIDADE, PR_COMISSAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DT_ATUALIZACAO, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" & _
                                                              "SELECT                                   " & Cd_Lancamento & ", " & cd_item_nota & ", CD_VENDEDOR, CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Cd_CME_Saida_Faturamento_Servicos & ", '" & Replace(Ds_CME_Saida_Faturamento_Servicos, "'", "''") & "', CD_ENTIDADE_VENDA_ORDEM, CD_TIPO_EMBALAGEM, CD_LOTE, NR_QUANTIDADE, " & Replace(CDbl(AL_ICMS), ",", ".") & ", " & Replace(CDbl(Al_PIS), ",", ".") & " , " & Replace(CDbl(Al_COFINS), ",", ".") & " , " & Replace(CDbl(Aliquota_ICMS_Subst), ",", ".") & ", " & Replace(CDbl(Aliquota_MVA), ",", ".") & ", " & Replace(CDbl(Aliquota_Red_ICMS), ",", ".") & ", AL_IPI, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, VL_DESCONTO, " & _
                                                              "     PR_DESCONTO, DS_UNIDADE, PR_COMISSAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, " & _
                                                              "GETDATE()     , VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & RsItemOS.Fields("CD_ITEM").Value)
                                End If
                                ' GravarMD5 is called for the item row just written, identified by
                                ' launch and invoice item number.
                                Call GravarMD5(String.Format("CD_LANCAMENTO = {0} AND CD_ITEM = {1}", Cd_Lancamento, cd_item_nota), "TBL_NOTAS_FATURAMENTO_ITENS", "")

                                'Gera numeros de série
                                frm_Principal.st_Status.Text = "Aguarde... Gravando Número de Série - Item " & cd_item_nota & "."
                                ' Serial numbers are copied from the order's serial table where
                                ' CD_ITEM_ORDEM equals the current invoice item number. The link
                                ' is therefore right only when the order's item numbering matches
                                ' this counter. The quantity sold is taken from
                                ' NR_QUANTIDADE_ORDEM.
                                Application.DoEvents()
                                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS_NUMEROS_SERIE " &
                                                          "(CD_LANCAMENTO,      CD_ITEM,     CD_ITEM_NF,      CD_USUARIO,             CD_USUARIOAT,       CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, DS_NR_SERIE, DS_OBS, NR_QUANTIDADE_VENDA)" &
                                                          "SELECT                                                 " & Cd_Lancamento & ", CD_ITEM, " & cd_item_nota & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, DS_NR_SERIE, DS_OBS, NR_QUANTIDADE_ORDEM FROM DBO.TBL_ORDEM_SERVICO_NUMEROS_SERIE WHERE CD_ORDEM = " & lbl_Cod.Text & " AND CD_ITEM_ORDEM = " & cd_item_nota)

                                'GRAVA OBSERVAÇÃO - CONFIGURAÇÃO REGRA DE NOTAS(E.S.)
                                If X_Regra_OBS_Gerar_NF = True Then
                                    ' When X_Regra_OBS_Gerar_NF is on, Get_Regra_OBS_NF_Item
                                    ' supplies a text for this item. A blank text is ignored.
                                    OBS_NF_Item_Regra = Funcoes.Get_Regra_OBS_NF_Item(Cd_Lancamento, cd_item_nota, "", 1)
                                    If Trim(OBS_NF_Item_Regra) <> "" Then

                                        ' The rule text is not added when the staged observation
                                        ' already contains it, which keeps a copied observation
                                        ' from repeating the rule.
                                        If RsItemOS.Fields("DS_OBS").Value.ToString.IndexOf(OBS_NF_Item_Regra) < 0 Then
                                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                            Application.DoEvents()
                                            ' A NULL DS_INFO_ADICIONAL_NFE receives the rule text
                                            ' alone. Otherwise the text is appended after a space,
                                            ' so "A" with rule "B" becomes "A B".
                                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS " &
                                                                      "SET DS_INFO_ADICIONAL_NFE = CASE WHEN DS_INFO_ADICIONAL_NFE IS NULL THEN '" & Replace(OBS_NF_Item_Regra, "'", "''") & "' " &
                                                                                                  "ELSE DS_INFO_ADICIONAL_NFE + ' " & Replace(OBS_NF_Item_Regra, "'", "''") & "' " &
                                                                                                  "END " &
                                                                      "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ITEM = " & cd_item_nota)

                                            'ATUALIZA SOMENTE QUANDO INCLUIR A OBSERVAÇÃO - CONFIGURAÇÃO REGRA DE NOTAS(E.S.)
                                            Call GravarMD5(String.Format("CD_LANCAMENTO = {0} AND CD_ITEM = {1}", Cd_Lancamento, cd_item_nota), "TBL_NOTAS_FATURAMENTO_ITENS", "")

                                        End If

                                    End If
                                End If

                                ' Lei_Transparencia_Itens is run for each product item once its
                                ' row exists.
                                Call Lei_Transparencia_Itens(Me, "", Cd_Lancamento, cd_item_nota)

                                ' Only product rows advance the item counter, and service rows
                                ' have their own counter.
                                cd_item_nota += 1

                            ElseIf tipo_faturamento = 0 Then

                                ' Get_Aliquota_Impostos is called with the service's CD_CME and
                                ' code before the insert. That insert writes Aliquota_IRRF,
                                ' Aliquota_INSS and Aliquota_CSLL as literals.
                                Call Get_Aliquota_Impostos(Cd_CME_Saida_Faturamento_Servicos, RsItemOS.Fields("CD_MATERIAL").Value)

                                ' The service line uses cont_item_servico as its item number,
                                ' VL_TOTAL as the ISS base and the staging AL_ISS. It also copies
                                ' the staging DS_OBS into DS_INFO_ADICIONAL_NFE.
                                frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                                Application.DoEvents()
                                '#####################################################################################
                                '# GRAVA NA TBL_NOTAS_FATURAMENTO_SERVICOS VALOR DO SERVIÇOS #
                                '############################################################
                                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " & _
                                                           "(CD_LANCAMENTO,          CD_ITEM,             CD_VENDEDOR, CD_SERVICO,      CD_USUARIO,             CD_USUARIOAT,           CD_CME,           DS_CME,      NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, PR_COMISSAO, PR_DESCONTO_ITEM, VL_DESCONTO_ITEM, VL_BASE_ISS, AL_ISS,     AL_IRRF,                                        AL_INSS,                                        AL_CSLL,                                    DS_SERVICO,  DS_UNIDADE, DS_INFO_ADICIONAL_NFE, DT_ATUALIZACAO, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" & _
                                                           "SELECT                                      " & Cd_Lancamento & ", " & cont_item_servico & ", CD_VENDEDOR, CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Cd_CME_Saida_Faturamento_Servicos & ", '" & Replace(Ds_CME_Saida_Faturamento_Servicos, "'", "''") & "', NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, PR_COMISSAO, PR_DESCONTO,      VL_DESCONTO,      VL_TOTAL,    AL_ISS, " & Replace(CDbl(Aliquota_IRRF), ",", ".") & ", " & Replace(CDbl(Aliquota_INSS), ",", ".") & ", " & Replace(CDbl(Aliquota_CSLL), ",", ".") & ", DS_MATERIAL, DS_UNIDADE, DS_OBS,                GETDATE()     , VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & RsItemOS.Fields("CD_ITEM").Value & "")

                                ' Lei_Transparencia_Servicos is run per service line, then the
                                ' service counter advances.
                                Call Lei_Transparencia_Servicos(Me, "", Cd_Lancamento, cont_item_servico)
                                cont_item_servico += 1

                            End If

                            ' Runs when CD_IMPORTACAO changes, which with the current staging
                            ' means on the first row only. It sets the order to status 2, rewrites
                            ' freight and discount on the header when they are positive, and
                            ' appends the order number to DS_OBS. A DS_OBS of "x - Ordem de
                            ' Serviço Nr. " becomes "x - Ordem de Serviço Nr.  123 " for order
                            ' 123.
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then
                                ' The field value is compared as a string because Cd_Ordem starts
                                ' as "" and is a String.
                                If Cd_Ordem <> .Fields("CD_IMPORTACAO").Value.ToString Then

                                    Cd_Ordem = .Fields("CD_IMPORTACAO").Value

                                    frm_Principal.st_Status.Text = "Atualizando Status da Ordem de Serviço."
                                    Application.DoEvents()
                                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & Cd_Ordem)

                                    'OBTER A SOMA DO(S) FRETE(S) E GRAVÁ-LA NA NOTA FISCAL
                                    If CDbl(txt_VlFrete_NF.Text) > 0 Then
                                        frm_Principal.st_Status.Text = "Atualizando Valor do Frete."
                                        Application.DoEvents()
                                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_FRETE = " & Replace(CDbl(txt_VlFrete_NF.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & Cd_Lancamento)
                                    End If

                                    If CDbl(txt_VlDesconto.Text) > 0 Then
                                        frm_Principal.st_Status.Text = "Atualizando Valor do Desconto."
                                        Application.DoEvents()
                                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_DESCONTO =  " & Replace(CDbl(txt_VlDesconto.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & Cd_Lancamento)
                                    End If

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                    Application.DoEvents()
                                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = DS_OBS + ' " & Cd_Ordem & " ' WHERE CD_LANCAMENTO = " & Cd_Lancamento)
                                    Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_Lancamento), "TBL_NOTAS_FATURAMENTO", "")
                                End If
                            End If

                            ' DoEvents keeps the form responsive between rows of a long order.
                            Application.DoEvents()
                            .MoveNext()

                        Loop
                    End If
                    ' The row recordset is closed and both recordset variables are released once
                    ' every staged row is processed.
                    .Close()
                    RsItemOS = Nothing
                    RsNota_Aux1 = Nothing
                End With

            End If

            'Obtem issue do orçamento
            RsOrcamento = New ADODB.Recordset

            ' Linked quotations are found in two directions: TBL_ORCAMENTOS rows pointing to this
            ' order, then the order's own CD_ORCAMENTO.
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
            Application.DoEvents()
            With RsOrcamento
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = 3

                'Executa o sql
                Str_Sql = "SELECT CD_ORDEM_SERVICO, CD_ORCAMENTO " & _
                          "FROM DBO.TBL_ORCAMENTOS " & _
                          "WHERE (CD_ORDEM_SERVICO = " & lbl_Cod.Text & ")"

                ' The recordset is freshly opened, so it already sits on its first row and no
                ' MoveFirst is needed.
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name,
                                     RsOrcamento, Str_Sql)

                Str_Sql = String.Empty

                If .RecordCount > 0 Then
                    Do While .EOF = False
                        ' Each linked quotation gets CD_STATUS 2, followed by a GravarMD5 call for
                        ' that quotation.
                        If IsNumeric(.Fields("CD_ORDEM_SERVICO").Value) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento [" & .Fields("CD_ORCAMENTO").Value & "] Vinculado."
                            Application.DoEvents()
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value)
                            Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", RsOrcamento.Fields("CD_ORCAMENTO").Value), "TBL_ORCAMENTOS", "")
                        End If
                        .MoveNext()

                    Loop
                End If

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
                Application.DoEvents()
                ' The same recordset object is closed and reused for the second lookup.
                If .State = 1 Then .Close()

                'Executa o sql
                Str_Sql = "SELECT CD_ORDEM, CD_ORCAMENTO " & _
                          "FROM DBO.TBL_ORDEM_SERVICO " & _
                          "WHERE (CD_ORDEM = " & lbl_Cod.Text & ")"

                ' Reads the order's own CD_ORCAMENTO. A quotation already updated in the first
                ' pass is set to status 2 again.
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name,
                                     RsOrcamento, Str_Sql)

                Str_Sql = String.Empty

                If .RecordCount > 0 Then
                    If IsNumeric(.Fields("CD_ORCAMENTO").Value) Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento [" & .Fields("CD_ORCAMENTO").Value & "] Vinculado."
                        Application.DoEvents()
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value)
                        Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", RsOrcamento.Fields("CD_ORCAMENTO").Value), "TBL_ORCAMENTOS", "")
                    End If
                End If
                .Close()
                RsOrcamento = Nothing
            End With

            'ATUALIZA O LANÇAMENTO DE VENDA COM O ESTOQUE DA VENDA
            If Calcula_Estoque_OS(CLng(lbl_Cod.Text), Me, False, X_Valida_Estoque_Materia_Prima) = False Then
                Transacao_Cancelar(Me)
                Loading_Fim()
                Exit Sub
            End If

            ' The success text is extended below with the launch number or numbers to report.
            Mensagem = "LANÇAMENTO DE VENDA GERADO COM SUCESSO!"

            ' In mode 1 the service launch is built by Gera_Nota_Venda_Servicos in the same
            ' transaction, and its failure rolls both back. After the commit the code treats
            ' Codigo_Pesquisado as that service launch's number.
            If tipo_faturamento = 1 Then
                'Gera Lancamento de Venda Para Registrar Lançamento de Serviços
                If Gera_Nota_Venda_Servicos() = False Then
                    Transacao_Cancelar(Me)
                    Loading_Fim()
                    Exit Sub
                End If
                If Procedures.Transacao_Finalizar(Me) = False Then Exit Sub
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Itens Lançamento NF Nr.: " & Cd_Lancamento & "."
                Application.DoEvents()
                ' When the product launch received no items, for example because only services
                ' were staged, its header is deleted and the service launch becomes the one
                ' reported and opened. This delete runs after the commit, outside the transaction.
                If Funcoes.Busca_Count("TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & Cd_Lancamento) <= 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Excluindo Lançamento NF Nr.: " & Cd_Lancamento & "."
                    Application.DoEvents()
                    ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Cd_Lancamento)
                    If Codigo_Pesquisado > 0 Then
                        Mensagem = Mensagem & vbNewLine & "Código de Lançamento Número: " & Codigo_Pesquisado
                        Cd_Lancamento = Codigo_Pesquisado
                    End If
                Else
                    ' Both launches have content, so both numbers are shown.
                    If Codigo_Pesquisado > 0 Then
                        Mensagem = Mensagem & vbNewLine & "Códigos de Lançamento Números: " & Cd_Lancamento & " e " & Codigo_Pesquisado
                    Else
                        Mensagem = Mensagem & vbNewLine & "Código de Lançamento Número: " & Cd_Lancamento
                    End If
                End If
            Else
                ' Modes other than 1 just commit, and the single launch number is reported.
                If Not Procedures.Transacao_Finalizar(Me) Then Exit Sub
                Mensagem = Mensagem & vbNewLine & "Código de Lançamento Número: " & Cd_Lancamento
            End If

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Rateios."
            Application.DoEvents()
            ' The cost-apportionment and total procedures run after the commit for the launch that
            ' is kept. In mode 1 they run again for the service launch when there is one.
            ConexaoBd.CnBanco.Execute("EXEC SP_RATEIO_CUSTO_NOTAS_FATURAMENTO " & Cd_Lancamento)
            ConexaoBd.CnBanco.Execute("EXEC SP_TOTAL_NOTAS_FATURAMENTO " & Cd_Lancamento)
            If tipo_faturamento = 1 AndAlso Codigo_Pesquisado > 0 Then
                ConexaoBd.CnBanco.Execute("EXEC SP_RATEIO_CUSTO_NOTAS_FATURAMENTO " & Codigo_Pesquisado)
                ConexaoBd.CnBanco.Execute("EXEC SP_TOTAL_NOTAS_FATURAMENTO " & Codigo_Pesquisado)
            End If

            ' The loading screen closes before the order is reloaded and the result message is
            ' shown.
            Loading_Fim()

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Código da NF na Ordem de Serviço."
            Application.DoEvents()
            ' CD_LANCAMENTO_NF on the order is set through Cd_Ordem, the CD_IMPORTACAO captured in
            ' the loop. It ends up holding whichever launch was kept, including the service launch
            ' in mode 1 when the product header was deleted.
            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_LANCAMENTO_NF = " & Cd_Lancamento & " WHERE (CD_ORDEM = " & Cd_Ordem & ")")
            Call GravarMD5(String.Format("CD_ORDEM = {0}", Cd_Ordem), "TBL_ORDEM_SERVICO", "")
            'APÓS GERAR O LANÇAMENTO DE VENDA EXIBE SUA FICHA
            Codigo_Pesquisado = CLng(lbl_Cod.Text)
            Localizar()

            MsgBox(Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)

            ' Codigo_Pesquisado is reused to carry the launch number, converted to Long, to the
            ' invoice screen. The local strings are cleared afterwards.
            Codigo_Pesquisado = Cd_Lancamento
            Cd_Lancamento = String.Empty
            Cd_Ordem = String.Empty

            ' Any existing invoice form instance is disposed so Get_Tela_Padrao(2) opens it fresh.
            ' frm_Nome tells that screen it was opened from a record.
            If Codigo_Pesquisado > 0 Then
                frm_Nome = "CHAMOU_CADASTRO"
                If frm_Notas_Faturamento.IsDisposed = False Then frm_Notas_Faturamento.Dispose()
                Call Get_Tela_Padrao(2)
            End If

        Catch ex As Exception
            ' Rolling back is attempted first, and any error from it is swallowed, so the original
            ' exception is the one reported.
            Try
                Call Procedures.Transacao_Cancelar(Me)
            Catch
            End Try
            ' The StackTrace built from the exception replaces the first one. Frame 0 is where the
            ' exception was thrown, and GetFileLineNumber returns 0 when no debug symbols are
            ' available.
            Dim st As New StackTrace(True)
            st = New StackTrace(ex, True)
            ' The report passes the exception message, this method's name and the line number to
            ' Trata_Erros, tagged with the form type's name.
            Call Procedures.Trata_Erros(ex.Message & _
                             vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name & _
                             vbNewLine & "Linha: " & st.GetFrame(0).GetFileLineNumber.ToString, _
                             Me.GetType.Name, Nothing)
        End Try

    End Sub

End Class
