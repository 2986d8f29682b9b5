' Turns the quotation shown on the form into a sales billing entry: a header row in
' TBL_NOTAS_FATURAMENTO plus product rows, service rows and instalments. It first runs a chain of
' checks, each of which can end the method early. It then copies the quotation's items and
' services into the per-user temporary table TMP_IMPORTAR_LANCAMENTOS, opens a transaction, writes
' the header, and walks the temporary rows to resolve each row's operation code and tax rates
' before inserting it. The form-level Aliquota_INSS, Aliquota_IRRF and Aliquota_CSLL fields are
' shared with Get_Aliquota_Impostos and are reset for every row. After commit it runs the total
' procedures and opens the billing form on the new entry.
Imports ADODB

Partial Public Class frm_Orcamentos_Balcao
    Inherits Form

    ''' <summary>
    ''' Errors flagged with Provider_Erro do not stop the method when they are raised. They are only
    ''' acted on at the Verifica_ErrorProvider check, which runs after the optional save. Every exit
    ''' before Transacao_Iniciar leaves the database unchanged, apart from the temporary-table
    ''' refresh.
    ''' </summary>
    Private Sub Gera_Nota_Venda()
        Try
            Dim DS_SQL As String = ""
            Dim DS_MENSAGEM_ITEM As String = ""
            Dim CD_STATUS_SITUACAO_FINAL As String = ""
            Dim X_PERMITIR_GERAR_NF As String = ""
            Dim X_FINALIZACAO As String = ""
            Dim CD_ITEM_STATUS As String = ""

            ' The quotation code is concatenated directly into every SQL filter below, so a
            ' non-numeric code ends the method before any query is built.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            ' The text is compared with a number through Visual Basic's implicit conversion. A
            ' zero or negative invoice total ends the method without a message.
            If ed_VlTotalNF.Text <= 0 Then Exit Sub

            ' The seller, client and wallet checks only mark the field with an error icon.
            ' Execution continues, and the marks are gathered later by Verifica_ErrorProvider,
            ' which then stops the method.
            If Not IsNumeric(txt_Vendedor.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Para Gerar Nota Fiscal o Código do Vendedor é Obrigatório.")
            End If

            If Not IsNumeric(txt_Cliente.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Para Gerar Nota Fiscal o Código do Cliente é Obrigatório.")
            End If

            If Not IsNumeric(txt_Carteira.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Para Gerar Nota Fiscal o Código da Carteira é Obrigatório.")
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Cupom Vinculado."
            Application.DoEvents()

            ' A quotation that already has a fiscal coupon in TBL_PDV must not also become a note.
            ' Any numeric value returned for NR_CUPOM_FISCAL counts as a linked coupon, and
            ' anything non-numeric counts as none.
            Dim st_Nr_Cupom_ECF As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text)

            If IsNumeric(st_Nr_Cupom_ECF) Then
                MsgBox("JÁ EXISTE UM CUPOM VINCULADO PARA O ORÇAMENTO ATUAL!" & vbNewLine & "Cupom Nr.: " & st_Nr_Cupom_ECF, vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Solicitação."
            Application.DoEvents()
            ' When a purchase request is linked to this quotation, a note from TBL_NOTAS_EMITIDAS
            ' must already exist for that request before billing can go ahead. Without a numeric
            ' request code, this check is skipped entirely.
            Dim CD_SOLICITACAO As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SOLICITACAO", "TBL_COMPRAS_SOLICITACAO", "CD_ORCAMENTO = " & lbl_Cod.Text)

            If IsNumeric(CD_SOLICITACAO) Then
                frm_Principal.st_Status.Text = "Aguarde... Buscando NF de Transferência."
                Application.DoEvents()
                Dim CD_NOTA As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_NOTA", "TBL_NOTAS_EMITIDAS", "CD_SOLICITACAO = " & CD_SOLICITACAO)
                If Not IsNumeric(CD_NOTA) Then
                    MsgBox("Não Existe Nota Fiscal de Transferência Gerada para o Orçamento Atual!" & vbNewLine & "Impossível Gerar Nota Fiscal!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Validade do Orçamento."
            Application.DoEvents()
            ' A validity of zero days or less turns the expiry check off. Example: validity 10,
            ' issue date day 1, server date day 15 gives a difference of 14, and because 14 > 10
            ' the quotation counts as expired. The server date is used instead of the local clock.
            If TbCabecalho.Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value > 0 AndAlso DateDiff(DateInterval.Day, CDate(txt_DtEmissao.Text), CDate(Dt_Servidor)) > TbCabecalho.Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value Then
                MsgBox("VALIDADE DO ORÇAMENTO EXPIROU PARA O CLIENTE ATUAL!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' If either printed-document check returns True, the method stops with no further
            ' message from this code. The non-fiscal check runs first, and the fiscal check only
            ' runs when the non-fiscal one returns False.
            If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text) Then
                Exit Sub
            ElseIf Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text) Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Utiliza Fluxograma do Orçamento."
            Application.DoEvents()

            ' When the company has any rows in its situation flowchart, the quotation's status
            ' must pass the flowchart rules. Otherwise only the status's own permission flag is
            ' checked, on the Else branch.
            If Busca_Count("TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa) > 0 Then
                ' A non-numeric status only marks the field with an error. The flowchart checks
                ' below are skipped, and CD_STATUS_SITUACAO_FINAL stays empty, so the status
                ' update after Transacao_Iniciar does not run.
                If Not IsNumeric(txt_Status_Situacao.Text) Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "Status da Situação é Obrigatório.")
                Else
                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe NF Emitida para o Orçamento Atual."
                    Application.DoEvents()
                    X_PERMITIR_GERAR_NF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_PERMITIR_GERAR_NF", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & txt_Status_Situacao.Text)
                    ' An empty lookup becomes False here, so the CBool calls further down never
                    ' receive an empty string.
                    If Trim(X_PERMITIR_GERAR_NF) = "" Then
                        X_PERMITIR_GERAR_NF = False
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe NF Emitida para o Orçamento Atual."
                    Application.DoEvents()
                    X_FINALIZACAO = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_FINALIZACAO", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & txt_Status_Situacao.Text)
                    If Trim(X_FINALIZACAO) = "" Then
                        X_FINALIZACAO = False
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Buscando Item de Situações de Orçamento."
                    Application.DoEvents()
                    ' This is the position (CD_ITEM) of the current status inside the company
                    ' flowchart. A status that is not in the flowchart becomes 0, which can never
                    ' match the final position computed next.
                    CD_ITEM_STATUS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_ITEM", "TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_STATUS  = " & txt_Status_Situacao.Text)
                    If Not IsNumeric(CD_ITEM_STATUS) Then
                        CD_ITEM_STATUS = "0"
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Situação Final Fluxograma."
                    Application.DoEvents()
                    ' On this line the variable holds a position, not a status: the number of
                    ' flowchart rows minus one. Example: 4 rows gives 3. A single row would give
                    ' 0, which is raised to 1.
                    CD_STATUS_SITUACAO_FINAL = Busca_Count("TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa) - 1
                    If CD_STATUS_SITUACAO_FINAL = "0" Then
                        CD_STATUS_SITUACAO_FINAL = "1"
                    End If

                    ' The position check only applies when the status lacks either the permission
                    ' flag or the finalisation flag. Example: permission True, finalisation False,
                    ' current position 2 and final position 3 are blocked. Position 3 would pass.
                    If Not CBool(X_PERMITIR_GERAR_NF) Or Not CBool(X_FINALIZACAO) Then
                        If CDbl(CD_ITEM_STATUS) <> CDbl(CD_STATUS_SITUACAO_FINAL) Then
                            MsgBox("Situação do Orçamento atual não Permite Faturamento!" & vbNewLine & "Não é Possível Gerar Nota Fiscal." & vbNewLine & "Verifique o Fluxograma de Situações do Orçamento para Continuar o Processo.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Situação Final Fluxograma."
                    Application.DoEvents()
                    ' The variable is now reused to hold the status code of the flowchart step
                    ' with the highest CD_ITEM. This is the value written to the quotation once
                    ' the transaction has started. A returned "0" is replaced with "1".
                    CD_STATUS_SITUACAO_FINAL = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_STATUS", "TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa & " ORDER BY CD_ITEM DESC")
                    If CD_STATUS_SITUACAO_FINAL = "0" Then
                        CD_STATUS_SITUACAO_FINAL = "1"
                    End If
                End If

            Else
                ' Without a flowchart, a non-numeric status skips this check completely. A numeric
                ' status must have its permission flag set, or the method stops.
                If IsNumeric(txt_Status_Situacao.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe NF Emitida para o Orçamento Atual."
                    Application.DoEvents()
                    X_PERMITIR_GERAR_NF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_PERMITIR_GERAR_NF", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & txt_Status_Situacao.Text)
                    If Trim(X_PERMITIR_GERAR_NF) = "" Then
                        X_PERMITIR_GERAR_NF = False
                    End If

                    If Not CBool(X_PERMITIR_GERAR_NF) Then
                        MsgBox("Situação Atual do Orçamento não Permite Gerar Nota Fiscal!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If
            End If

            ' When the edit button is disabled, the screen data is saved with Gravar(0) and the
            ' quotation is reloaded through Localizar. This matters because the items and services
            ' are copied from the database views, not from the screen.
            If Not btn_Editar.Enabled Then
                Call Gravar(0)

                ' Localizar reads Codigo_Pesquisado, so that value has to be set to the quotation
                ' code before the call.
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            End If

            ' This collects every error mark set above, including the seller, client, wallet and
            ' status checks. It stops before any database change and moves focus to the first
            ' marked field.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation + vbOKOnly, My.Application.Info.Title)

                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)

                Exit Sub
            End If

            Dim X_NATUREZA_REMESSA As String = String.Empty
            Dim DS_NATUREZA_REMESSA As String = String.Empty
            ' When the quotation type has a simple-shipment operation code, that code and its
            ' description later replace the operation of every row, and all the rates are zeroed.
            ' With a non-numeric type, both values stay empty and nothing is overridden.
            If IsNumeric(txt_Tipo_Orcamento.Text) Then
                X_NATUREZA_REMESSA = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_NATUREZA_SIMPLES_REMESSA", "SEL_TIPO_ORCAMENTO", "CD_TIPO_ORCAMENTO = " & txt_Tipo_Orcamento.Text)
                DS_NATUREZA_REMESSA = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_NATUREZA_SIMPLES_REMESSA", "SEL_TIPO_ORCAMENTO", "CD_TIPO_ORCAMENTO = " & txt_Tipo_Orcamento.Text)
            End If

            ' The rates are kept as strings. They are reassigned for each temporary row and turned
            ' into SQL numbers with CDbl and a comma-to-dot replacement when each row is inserted.
            Dim AL_ICMS As String = 0

            ' The purchase-order number stays empty here, so the header always receives DBNull for
            ' NR_ORDEM_COMPRA.
            Dim NR_ORDEM_COMPRA As String
            NR_ORDEM_COMPRA = ""

            Dim AL_ICMS_SUBST As String = 0
            Dim AL_MARGEM_SUBST As String = 0
            Dim PR_REDUCAO_BC_ICMS As String = 0
            Dim X_INCLUI_ITEM As Boolean = False

            ' The client's state is taken as the last two characters of the client label. It is
            ' compared with the branch state on the main status bar to choose between the DUF and
            ' FUF operation columns of a material. Example: a label ending in "SP" with branch
            ' "SP" uses the DUF columns.
            Dim UF_Empresa As String = Strings.Right(lbl_Cliente.Text, 2)
            Dim UF_Filial As String = frm_Principal.st_UF.Text
            Dim CD_CME_SAIDA As String = ""
            Dim DS_CME_SAIDA As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe NF Emitida para o Orçamento Atual."
            Application.DoEvents()
            ' The client code is used in SQL without a numeric test. The code only continues when
            ' TBL_ENTIDADES has a matching row.
            If Busca_Count("TBL_ENTIDADES", "CD_ENTIDADE = " & txt_Cliente.Text) <= 0 Then
                MsgBox("Cliente Atual não está Cadastrado no Sistema!" & vbNewLine & "Verifique o Cadastro de Cliente [Menu / Faturamento / Cadastros / Clientes].", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe NF Emitida para o Orçamento Atual."
            Application.DoEvents()

            ' Any numeric launch code already linked to this quotation means it was billed before,
            ' so a second note is refused.
            Dim CD_LANCAMENTO_EMITIDO As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_LANCAMENTO", "TBL_NOTAS_FATURAMENTO", "CD_ORCAMENTO = " & lbl_Cod.Text)

            If IsNumeric(CD_LANCAMENTO_EMITIDO) Then
                MsgBox("Orçamento já Faturado no Lançamento de Venda Nr: " & CD_LANCAMENTO_EMITIDO, vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' The default button is No, so pressing Enter on the prompt cancels.
            If MsgBox("Confirma Gerar Nota Fiscal do Orçamento Nr: " & lbl_Cod.Text & "?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            ' A wallet minimum of zero or less turns this check off. Example: minimum 100 and
            ' products total 80 stops the method with a critical message. A products total of
            ' exactly 100 passes.
            Dim VL_MINIMO As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_MINIMO_ORCAMENTOS", "TBL_FINANCEIRO_CARTEIRA", "CD_CARTEIRA = " & txt_Carteira.Text)
            If VL_MINIMO > 0 Then
                If CDbl(ed_VlProdutos.Text) < VL_MINIMO Then
                    MsgBox("Valor Total do Orçamento é Inferior ao Mínimo Configurado para a Carteira Atual." & vbNewLine & "Verifique o Total do Orçamento!", vbCritical + vbOKOnly, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Forma de Faturamento."
            Application.DoEvents()
            ' This branch setting decides the flow below. At 0, services are inserted into this
            ' entry and instalments are copied from the quotation. At 1, service rows are skipped
            ' in the loop, and Gera_Nota_Venda_Servicos is called before commit, with the product
            ' entry deleted afterwards if it has no items.
            Dim NR_FORMA_FATURAMENTO As Long = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_FORMA_FATURAMENTO_ORCAMENTO", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa)

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' The temporary rows are keyed by user, and every later read filters on CD_USUARIO.
            ' Clearing them first means rows left by an earlier run are never billed again.
            CnBanco.Execute("DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario)

            frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
            Application.DoEvents()

            ' Items go into the temporary table with CD_LANCAMENTO set to the quotation code and
            ' CD_IMPORTACAO taken from CD_ORCAMENTO. X_SERVICO is not set for these rows, and the
            ' loop treats them as products. X_INCLUI_ITEM records that at least one product
            ' exists, which later selects the product note series.
            If Busca_Count("TBL_ORCAMENTOS_ITENS", "CD_ORCAMENTO = " & lbl_Cod.Text) > 0 Then

                CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " &
                "(CD_LANCAMENTO, " &
                "      CD_ITEM, " &
                "      CD_LOTE, " &
                "      CD_VENDEDOR, " &
                "      CD_MATERIAL, " &
                "      CD_USUARIO, " &
                "      CD_TABELA_PRECO, " &
                "      VL_DESCONTO, " &
                "      PR_DESCONTO, " &
                "      NR_QUANTIDADE, " &
                "      VL_UNITARIO, " &
                "      VL_TOTAL, " &
                "      DS_MATERIAL, " &
                "      DS_UNIDADE, " &
                "      CD_CME, " &
                "      DS_CME, " &
                "      CD_IMPORTACAO, " &
                "      PR_COMISSAO, " &
                "      AL_ICMS, " &
                "      AL_IPI, " &
                "      PR_LUCRO_CALCULADO, " &
                "      VL_MARGEM_CALCULADA, " &
                "      PR_MARGEM_CALCULADA, " &
                "      CD_ALMOXARIFADO, " &
                "      DS_OBS, " &
                      "X_PROMOCAO, " &
                      "CD_NOME_PROMOCAO, " &
                      "DT_INICIO_PROMOCAO, " &
                      "DT_FIM_PROMOCAO)" &
                "SELECT                                " & lbl_Cod.Text & ", " &
                         "CD_ITEM, " &
                         "CD_LOTE, " &
                         "CD_VENDEDOR, " &
                         "CD_MATERIAL, " & Codigo_Usuario & ", " &
                         "CD_TABELA_PRECO, " &
                         "VL_DESCONTO, " &
                         "PR_DESCONTO, " &
                         "NR_QUANTIDADE, " &
                         "VL_UNITARIO, " &
                         "VL_TOTAL, " &
                         "DS_MATERIAL, " &
                         "DS_UNIDADE, " &
                         "CD_CME, " &
                         "DS_CME, " &
                         "CD_ORCAMENTO, " &
                         "PR_COMISSAO, " &
                         "AL_ICMS, " &
                         "AL_IPI, " &
                         "PR_LUCRO_CALCULADO, " &
                         "VL_MARGEM_CALCULADA, " &
                         "PR_MARGEM_CALCULADA, " &
                         "CD_ALMOXARIFADO, " &
                         "DS_OBS, " &
                         "X_PROMOCAO, " &
                         "CD_NOME_PROMOCAO, " &
                         "DT_INICIO_PROMOCAO, " &
                         "DT_FIM_PROMOCAO " &
                 "FROM DBO.SEL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & lbl_Cod.Text)

                X_INCLUI_ITEM = True
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
            Application.DoEvents()

            ' The literal 1 written into X_SERVICO marks these rows as services, which is how the
            ' loop below tells them apart from product rows.
            If Busca_Count("TBL_ORCAMENTOS_SERVICOS", "CD_ORCAMENTO = " & lbl_Cod.Text) > 0 Then

                CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " &
                "(CD_LANCAMENTO, " &
                "      CD_IMPORTACAO, " &
                "      CD_VENDEDOR, " &
                "      CD_ITEM, " &
                "      CD_MATERIAL,  " &
                "      CD_USUARIO, " &
                "      CD_CME, " &
                "      DS_CME, " &
                "      NR_QUANTIDADE, " &
                "      VL_UNITARIO, " &
                "      VL_TOTAL, " &
                "      DS_MATERIAL, " &
                "      DS_UNIDADE, " &
                "      AL_ISS, " &
                "      PR_COMISSAO, " &
                "      DS_OBS, " &
                "      X_SERVICO, " &
                "      VL_CUSTO_OS, " &
                "      VL_DESCONTO, " &
                "      PR_DESCONTO)" &
                "SELECT                                " & lbl_Cod.Text & ", " &
                         "CD_ORCAMENTO,  " &
                         "CD_VENDEDOR,  " &
                         "CD_ITEM,  " &
                         "CD_SERVICO,  " & Codigo_Usuario & ", " &
                         "CD_CME, " &
                         "DS_CME, " &
                         "NR_QUANTIDADE, " &
                         "VL_UNITARIO, " &
                         "VL_TOTAL, " &
                         "DS_SERVICO,  " &
                         "DS_UNIDADE, " &
                         "AL_ISS, " &
                         "PR_COMISSAO, " &
                         "DS_OBS, " &
                         "1        , " &
                         "VL_CUSTO_OS, " &
                         "VL_DESCONTO, " &
                         "PR_DESCONTO " &
                 "FROM DBO.SEL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
            End If

            ' This runs after both copies, so it sees the complete set of temporary rows for the
            ' current user.
            Call Atualizar_Numero_FCI(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Série NF/NF-e."
            Application.DoEvents()

            Dim CD_SERIE_NF As String = ""

            ' A product note series is used when the quotation has any products. A quotation with
            ' only services uses the service-note series. In either case, a non-numeric series
            ' stops the method before the transaction starts.
            If X_INCLUI_ITEM Then
                CD_SERIE_NF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SERIE_PADRAO_NF", "TBL_CONFIGURACOES_ORCAMENTOS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial)
            Else
                CD_SERIE_NF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SERIE_PADRAO_NFS", "TBL_CONFIGURACOES_ORCAMENTOS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial)
            End If

            If Not IsNumeric(CD_SERIE_NF) Then
                MsgBox("Nota Fiscal não pode ser Gerada!" & vbNewLine & "Não Existe Nenhuma Série para NF/NF-e Cadastrado. Verifique as Configurações de Orçamento." & vbNewLine & "[Menu / Faturamento / Orçamentos - Dav / Configurações]", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Call Loading_Fim()
                Exit Sub
            End If

            ' The exit date and time are only filled from the server when the branch flag is set.
            ' Otherwise both stay empty, and the header stores DBNull for DT_SAIDA and HR_SAIDA.
            Dim X_DATA_HORA_SAIDA_NF As Boolean
            Dim DT_SAIDA_NF_ATUAL As String
            Dim HR_SAIDA_NF_ATUAL As String

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Atualiza Data Saída NF."
            Application.DoEvents()
            X_DATA_HORA_SAIDA_NF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_DATA_HORA_SAIDA_NF", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa)

            DT_SAIDA_NF_ATUAL = ""
            HR_SAIDA_NF_ATUAL = ""
            If X_DATA_HORA_SAIDA_NF Then
                DT_SAIDA_NF_ATUAL = Busca_DataHora_Servidor(1)
                HR_SAIDA_NF_ATUAL = Busca_DataHora_Servidor(3)
            End If

            ' Both preparation calls run before the transaction begins. Any change they make is
            ' therefore not undone by Transacao_Cancelar.
            Call Verifica_Importa_Obs_Item(Me, 0)

            Call Ajusta_NrItens()

            ' From here on, every early exit inside the loop and the Catch block calls
            ' Transacao_Cancelar. If the transaction cannot start, the method ends with the
            ' temporary rows already filled but no entry created.
            If Not Transacao_Iniciar(Me) Then Exit Sub

            '-----------VERIFICA STATUS DO ORÇAMENTO NO FLUXOGRAMA DE SITUAÇÕES DA EMPRESA -----------------
            If IsNumeric(CD_STATUS_SITUACAO_FINAL) Then
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Situação do Orçamento."
                Application.DoEvents()
                CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS_SITUACAO = " & CDbl(CD_STATUS_SITUACAO_FINAL) & " WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
                Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", lbl_Cod.Text), "TBL_ORCAMENTOS")
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Nota Fiscal."
            Application.DoEvents()
            ' A single server timestamp is used for both the creation date and the update date, so
            ' the two always match on a new header.
            Dim DT_ATUALIZACAO As String = Busca_DataHora_Servidor(4)

            Dim CD_CTO_LANCTO As String = ""
            Dim IE_ST As Object = Get_IE_ST_Entidade(txt_Cliente.Text, Codigo_Empresa, Codigo_Filial, Me)
            Dim XD_IND_PRES As Integer = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_IND_PRES", "TBL_NOTAS_FATURAMENTO_CONFIGURACOES", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial)

            ' The filter CD_LANCAMENTO = 0 opens an empty, updatable recordset that exists only
            ' for AddNew. The pessimistic lock and dynamic cursor let Update write the new row.
            Dim TbCabecalho_Nota As New Recordset : With TbCabecalho_Nota

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                DS_SQL = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = 0)"
                .Open(DS_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                DS_SQL = String.Empty

                .AddNew()

                .Fields("CD_USUARIO").Value = Codigo_Usuario
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("CD_FILIAL").Value = Codigo_Filial
                .Fields("CD_CLIENTE").Value = txt_Cliente.Text
                .Fields("CD_STATUS").Value = 1
                .Fields("CD_ORCAMENTO").Value = lbl_Cod.Text
                .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                .Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
                .Fields("CD_FRETE").Value = txt_Frete.Text
                .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                .Fields("CD_SERIE_NF").Value = CD_SERIE_NF
                .Fields("CD_ORIGEM_DADOS").Value = 18 'ORCAMENTO DE BALCAO
                ' A blank date or hour is stored as DBNull rather than an empty string.
                If Trim(DT_SAIDA_NF_ATUAL) <> "" Then .Fields("DT_SAIDA").Value = DT_SAIDA_NF_ATUAL Else .Fields("DT_SAIDA").Value = DBNull.Value
                If Trim(HR_SAIDA_NF_ATUAL) <> "" Then .Fields("HR_SAIDA").Value = HR_SAIDA_NF_ATUAL Else .Fields("HR_SAIDA").Value = DBNull.Value
                If Trim(Ds_Especie_NFE) <> "" Then .Fields("DS_ESPECIE").Value = Ds_Especie_NFE
                If Trim(Ds_Marca_NFE) <> "" Then .Fields("DS_MARCA").Value = Ds_Marca_NFE

                ' Optional codes that are not numeric are stored as DBNull, so a blank field never
                ' reaches a numeric column.
                If IsNumeric(txt_Obra.Text) Then .Fields("CD_OBRA").Value = txt_Obra.Text Else .Fields("CD_OBRA").Value = DBNull.Value
                If IsNumeric(txt_Transportador.Text) Then .Fields("CD_TRANSPORTADOR").Value = txt_Transportador.Text Else .Fields("CD_TRANSPORTADOR").Value = DBNull.Value
                If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then .Fields("CD_VENDEDOR_INDICADOR").Value = txt_Vendedor_Indicador_Venda.Text Else .Fields("CD_VENDEDOR_INDICADOR").Value = DBNull.Value
                If IsNumeric(lbl_Pessoa_Compradora.Text) Then .Fields("CD_ENTIDADE_AUTORIZADA").Value = lbl_Pessoa_Compradora.Text Else .Fields("CD_ENTIDADE_AUTORIZADA").Value = DBNull.Value

                .Fields("DT_EMISSAO").Value = Dt_Servidor
                .Fields("DT_CADASTRO").Value = DT_ATUALIZACAO
                .Fields("DT_ATUALIZACAO").Value = DT_ATUALIZACAO

                If Trim(NR_ORDEM_COMPRA) <> "" Then .Fields("NR_ORDEM_COMPRA").Value = NR_ORDEM_COMPRA Else .Fields("NR_ORDEM_COMPRA").Value = DBNull.Value

                ' Single quotes are stripped from the observation. Later UPDATE statements append
                ' text to DS_OBS inside quoted SQL literals.
                .Fields("DS_OBS").Value = Replace(txt_OBS.Text, "'", "")
                .Fields("NR_IE_ST").Value = IE_ST

                If IsNumeric(txt_Tabela_Preco.Text) Then .Fields("CD_TABELA_PRECO").Value = txt_Tabela_Preco.Text

                ' IIf evaluates both arguments, which is harmless here because both are plain
                ' values.
                .Fields("CD_TRANSPORTADOR_REDESPACHO").Value = IIf(IsNumeric(Cd_Transportador_Redespacho), Cd_Transportador_Redespacho, DBNull.Value)

                ' Volumes and weights are read with CDbl. Formata_Campos turns these fields into
                ' numbers, setting non-numeric text to 0, so they normally hold numeric text by
                ' this point.
                .Fields("NR_QUANTIDADE").Value = CDbl(txt_NrVolumes.Text)
                .Fields("NR_PESO_LIQUIDO").Value = CDbl(txt_NrPeso_Liquido.Text)
                .Fields("NR_PESO_BRUTO").Value = CDbl(txt_NrPeso_Bruto.Text)
                .Fields("NR_IND_PRES").Value = XD_IND_PRES
                .Update()

                ' The key of the new header is read back from the recordset after Update. Every
                ' item, service, instalment and header adjustment below is tied to this value.
                CD_CTO_LANCTO = .Fields("CD_LANCAMENTO").Value

                .Close()

            End With : TbCabecalho_Nota = Nothing

            Dim DS_NR_ORCA As String = ""
            Dim DS_OBS As String = ""
            ' Everything that fills the entry depends on a numeric key. Without one, the method
            ' skips straight to the service-order updates and the commit.
            If IsNumeric(CD_CTO_LANCTO) Then
                Call Atualiza_Desconto_Financeiro(Me, X_Deduzir_Desconto_Financeiro, txt_Cliente.Text, CD_CTO_LANCTO)
                Dim Tb_Itens_Orca As New Recordset
                Dim TbMaterial As New Recordset
                TbMaterial.ActiveConnection = CnBanco
                TbMaterial.CursorLocation = CursorLocationEnum.adUseClient

                With Tb_Itens_Orca
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Rows are read ordered by CD_IMPORTACAO, so rows from the same quotation
                    ' arrive together. This is what lets the header-level updates at CD_IMPORTACAO
                    ' run once per quotation.
                    DS_SQL = "SELECT CD_LANCAMENTO, CD_ITEM, CD_IMPORTACAO, CD_TIPO_DOCUMENTO, DS_MATERIAL, CD_MATERIAL, X_SERVICO, ISNULL(DS_OBS, '') AS DS_OBS " &
                             "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " &
                             "WHERE (CD_USUARIO = " & Codigo_Usuario & ") " &
                             "ORDER BY CD_IMPORTACAO"
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Itens_Orca, DS_SQL)
                    DS_SQL = String.Empty

                    If .RecordCount > 0 Then
                        ' Products and services each get their own sequential numbering starting
                        ' at 1, independent of the quotation's item codes. CD_ITEM_OBS advances
                        ' only when the observation rule is active and the row is a product, so
                        ' that it points at the product row just inserted.
                        Dim CD_ITEM_NF As Integer = 1
                        Dim CD_ITEM_OBS As Integer = 1
                        Dim CD_SERVICO_NF As Integer = 1
                        .MoveFirst()
                        While Not .EOF
                            ' For a product, the operation code first comes from the temporary row
                            ' itself. If that is not numeric, it comes from the material's
                            ' same-state (DUF) or other-state (FUF) columns, and a DBNull column
                            ' leaves it empty.
                            If .Fields("X_SERVICO").Value = False Then
                                CD_CME_SAIDA = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & Tb_Itens_Orca.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & Tb_Itens_Orca.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario)
                                DS_CME_SAIDA = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & Tb_Itens_Orca.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & Tb_Itens_Orca.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario)

                                If Not IsNumeric(CD_CME_SAIDA) Then
                                    With TbMaterial
                                        ' State 1 is the ADO open state. The material recordset is
                                        ' reused for every row, so it is closed before it is
                                        ' reopened.
                                        If .State = 1 Then .Close()
                                        DS_SQL = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & Tb_Itens_Orca.Fields("CD_MATERIAL").Value & ")"
                                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbMaterial, DS_SQL)
                                        DS_SQL = String.Empty

                                        If UF_Empresa = UF_Filial Then
                                            If Not IsDBNull(.Fields("CD_CME_DUF").Value) Then
                                                CD_CME_SAIDA = .Fields("CD_CME_DUF").Value
                                            Else
                                                CD_CME_SAIDA = ""
                                            End If

                                            If Not IsDBNull(.Fields("DS_CME_DUF").Value) Then
                                                DS_CME_SAIDA = .Fields("DS_CME_DUF").Value
                                            Else
                                                DS_CME_SAIDA = ""
                                            End If
                                        Else
                                            If Not IsDBNull(.Fields("CD_CME_FUF").Value) Then
                                                CD_CME_SAIDA = .Fields("CD_CME_FUF").Value
                                            Else
                                                CD_CME_SAIDA = ""
                                            End If

                                            If Not IsDBNull(.Fields("DS_CME_FUF").Value) Then
                                                DS_CME_SAIDA = .Fields("DS_CME_FUF").Value
                                            Else
                                                DS_CME_SAIDA = ""
                                            End If
                                        End If
                                        .Close()
                                    End With
                                End If

                                ' A product with no operation code from any source cancels the
                                ' whole transaction. The recordset is then closed, and the method
                                ' ends without creating any rows.
                                If Not IsNumeric(CD_CME_SAIDA) Then
                                    Call Transacao_Cancelar(Me)
                                    MsgBox("Natureza do Estoque do Produto: " & .Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Produtos!" & vbNewLine & "Favor Verificar Configurações [Menu / Estoque / Cadastros / Produtos].", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                    .Close()
                                    Tb_Itens_Orca = Nothing
                                    Exit Sub
                                End If
                            End If

                            ' Service rows only resolve an operation code when the setting is 0.
                            ' At 1 they are skipped here and in the insert, and any earlier
                            ' product code left in CD_CME_SAIDA is not used for them.
                            If NR_FORMA_FATURAMENTO = 0 AndAlso Tb_Itens_Orca.Fields("X_SERVICO").Value = True Then
                                CD_CME_SAIDA = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & Tb_Itens_Orca.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & Tb_Itens_Orca.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario)
                                DS_CME_SAIDA = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & Tb_Itens_Orca.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & Tb_Itens_Orca.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario)

                                If Not IsNumeric(CD_CME_SAIDA) Then
                                    With TbMaterial
                                        If .State = 1 Then .Close()
                                        DS_SQL = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & Tb_Itens_Orca.Fields("CD_MATERIAL").Value & ")"
                                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbMaterial, DS_SQL)
                                        DS_SQL = String.Empty

                                        If UF_Empresa = UF_Filial Then
                                            If Not IsDBNull(.Fields("CD_CME_DUF").Value) Then
                                                CD_CME_SAIDA = .Fields("CD_CME_DUF").Value
                                            Else
                                                CD_CME_SAIDA = ""
                                            End If

                                            If Not IsDBNull(.Fields("DS_CME_DUF").Value) Then
                                                DS_CME_SAIDA = .Fields("DS_CME_DUF").Value
                                            Else
                                                DS_CME_SAIDA = ""
                                            End If
                                        Else
                                            If Not IsDBNull(.Fields("CD_CME_FUF").Value) Then
                                                CD_CME_SAIDA = .Fields("CD_CME_FUF").Value
                                            Else
                                                CD_CME_SAIDA = ""
                                            End If

                                            If Not IsDBNull(.Fields("DS_CME_FUF").Value) Then
                                                DS_CME_SAIDA = .Fields("DS_CME_FUF").Value
                                            Else
                                                DS_CME_SAIDA = ""
                                            End If
                                        End If
                                        .Close()
                                    End With
                                End If

                                If Not IsNumeric(CD_CME_SAIDA) Then
                                    Call Transacao_Cancelar(Me)
                                    MsgBox("Natureza do Estoque do Serviço: " & .Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Serviços!" & vbNewLine & "Favor Verificar Configurações [Menu / Estoque / Cadastros / Serviços].", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                    .Close()
                                    Tb_Itens_Orca = Nothing
                                    Exit Sub
                                End If
                            End If

                            ' The ICMS rate is read again from the temporary row, filtered by
                            ' import, item and user. INSS, IRRF and CSLL are reset on every row,
                            ' so a rate loaded for one service never carries over to the next row.
                            ' The literal "0,00" uses a decimal comma, which matches the
                            ' comma-to-dot replacement done at insert time.
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then
                                AL_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ICMS", "TMP_IMPORTAR_LANCAMENTOS", "CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & Tb_Itens_Orca.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario)
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            Else
                                AL_ICMS = "0,00"
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            End If

                            ' PIS and COFINS are reset to 0 on every row. They are only set again
                            ' from the tax grid when its rate is positive.
                            Al_PIS = 0
                            Al_COFINS = 0

                            ' For products, a row in the tax grid overrides the operation code
                            ' only when its CD_CME_SAIDA is numeric. The reduction, margin, ICMS
                            ' and ST rates are always replaced by the grid's values.
                            If Tb_Itens_Orca.Fields("X_SERVICO").Value = False Then
                                Dim DS_GRADE As DataSet = Get_Grade_Tributaria(Me, "", txt_Cliente.Text, Tb_Itens_Orca.Fields("CD_MATERIAL").Value, UF_Empresa, False, 0, 0)
                                If DS_GRADE.Tables.Count > 0 Then
                                    If DS_GRADE.Tables.Item(0).Rows.Count > 0 Then
                                        If IsNumeric(DS_GRADE.Tables.Item(0).Rows(0).Item("CD_CME_SAIDA").ToString) Then
                                            CD_CME_SAIDA = DS_GRADE.Tables.Item(0).Rows(0).Item("CD_CME_SAIDA").ToString
                                            DS_CME_SAIDA = DS_GRADE.Tables.Item(0).Rows(0).Item("DS_CME_SAIDA").ToString
                                        End If

                                        PR_REDUCAO_BC_ICMS = DS_GRADE.Tables.Item(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString
                                        AL_MARGEM_SUBST = DS_GRADE.Tables.Item(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                                        AL_ICMS = DS_GRADE.Tables.Item(0).Rows(0).Item("AL_ICMS").ToString
                                        AL_ICMS_SUBST = DS_GRADE.Tables.Item(0).Rows(0).Item("AL_ICMS_SUBST").ToString

                                        If DS_GRADE.Tables.Item(0).Rows(0).Item("AL_PIS").ToString > 0 Then
                                            Al_PIS = DS_GRADE.Tables.Item(0).Rows(0).Item("AL_PIS").ToString
                                        End If
                                        If DS_GRADE.Tables.Item(0).Rows(0).Item("AL_COFINS").ToString > 0 Then
                                            Al_COFINS = DS_GRADE.Tables.Item(0).Rows(0).Item("AL_COFINS").ToString
                                        End If

                                        ' Grid observations are collected once per distinct text
                                        ' and appended to the header after the loop. Example:
                                        ' DS_OBS holding "A" plus a grid text of "B" gives "A, B".
                                        ' A later grid text of "A" is skipped because it is
                                        ' already contained.
                                        If Trim(DS_GRADE.Tables.Item(0).Rows(0).Item("DS_OBSERVACOES").ToString) <> "" Then
                                            If Not DS_OBS.ToString.IndexOf(DS_GRADE.Tables.Item(0).Rows(0).Item("DS_OBSERVACOES").ToString) >= 0 Then
                                                If Trim(DS_OBS) = "" Then
                                                    DS_OBS = DS_GRADE.Tables.Item(0).Rows(0).Item("DS_OBSERVACOES").ToString
                                                Else
                                                    DS_OBS = DS_OBS & ", " & DS_GRADE.Tables.Item(0).Rows(0).Item("DS_OBSERVACOES").ToString
                                                End If
                                            End If
                                        End If
                                    Else
                                        'OUTROS ESTADOS
                                        PR_REDUCAO_BC_ICMS = Validar_Reducao(Tb_Itens_Orca.Fields("CD_MATERIAL").Value, PR_REDUCAO_BC_ICMS)
                                    End If
                                Else
                                    'OUTROS ESTADOS
                                    PR_REDUCAO_BC_ICMS = Validar_Reducao(Tb_Itens_Orca.Fields("CD_MATERIAL").Value, PR_REDUCAO_BC_ICMS)
                                End If
                            End If

                            ' The shipment operation from the quotation type replaces whatever
                            ' operation was resolved above, and every rate is zeroed for both
                            ' products and services. This happens after the tax grid, so it always
                            ' wins.
                            If IsNumeric(X_NATUREZA_REMESSA) Then
                                CD_CME_SAIDA = X_NATUREZA_REMESSA
                                DS_CME_SAIDA = DS_NATUREZA_REMESSA : AL_ICMS = "0,00" : Aliquota_INSS = "0,00" : Aliquota_IRRF = "0,00" : Aliquota_CSLL = "0,00" : PR_REDUCAO_BC_ICMS = "0,00" : AL_MARGEM_SUBST = "0,00" : AL_ICMS_SUBST = "0,00" : Al_PIS = "0" : Al_COFINS = "0"
                            End If

                            'IMPORTA SOMENTE MATERIAIS
                            If Tb_Itens_Orca.Fields("X_SERVICO").Value = False Then
                                frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                Application.DoEvents()
                                ' Each rate passes through CDbl and then has its comma replaced
                                ' with a dot, so that a value such as "12,5" reaches SQL as 12.5.
                                ' The seller falls back to the screen's seller when the row has
                                ' none. The entry's own item number CD_ITEM_NF replaces the
                                ' quotation's item code.
                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS " &
                                                 "(CD_LANCAMENTO, " &
                                                 "         CD_ITEM, " &
                                                 "         CD_VENDEDOR, " &
                                                 "         CD_MATERIAL, " &
                                                 "         CD_USUARIO, " &
                                                 "         CD_USUARIOAT, " &
                                                 "         CD_CME, " &
                                                 "         DS_CME, " &
                                                 "         CD_ENTIDADE_VENDA_ORDEM, " &
                                                 "         CD_TIPO_EMBALAGEM, " &
                                                 "         CD_TABELA_PRECO, " &
                                                 "         CD_LOTE, " &
                                                 "         NR_QUANTIDADE, " &
                                                 "         AL_ICMS, " &
                                                 "         AL_PIS, " &
                                                 "         AL_COFINS, " &
                                                 "         Al_ICMS_SUBST, " &
                                                 "         AL_MARGEM_SUBST, " &
                                                 "         PR_REDUCAO, " &
                                                 "         AL_IPI, " &
                                                 "         VL_UNITARIO, " &
                                                 "         VL_TOTAL, " &
                                                 "         VL_DESCONTO_ITEM, " &
                                                 "         PR_DESCONTO, " &
                                                 "         DS_MATERIAL, " &
                                                 "         DS_UNIDADE, " &
                                                 "         PR_LUCRO_CALCULADO, " &
                                                 "         VL_MARGEM_CALCULADA, " &
                                                 "         PR_MARGEM_CALCULADA, " &
                                                 "         CD_ALMOXARIFADO, " &
                                                 "         PR_COMISSAO, " &
                                                 "         X_PROMOCAO, " &
                                                 "         CD_NOME_PROMOCAO, " &
                                                 "         DT_INICIO_PROMOCAO, " &
                                                 "         DT_FIM_PROMOCAO, " &
                                                 "         NR_FICHA_IMPORTACAO, " &
                                                 "         DS_INFO_ADICIONAL_NFE, " &
                                                 "         DT_ATUALIZACAO)" &
                                                  "SELECT                                   " & CD_CTO_LANCTO & ", " & CD_ITEM_NF & ", " &
                                                          "CASE WHEN CD_VENDEDOR > 0 THEN CD_VENDEDOR ELSE " & txt_Vendedor.Text & " END, " &
                                                          "CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & CD_CME_SAIDA & ", '" & Replace(DS_CME_SAIDA, "'", "''") & "', " &
                                                          "CD_ENTIDADE_VENDA_ORDEM, " &
                                                          "CD_TIPO_EMBALAGEM, " &
                                                          "CD_TABELA_PRECO, " &
                                                          "CD_LOTE, " &
                                                          "NR_QUANTIDADE, " &
                                                          Replace(CDbl(AL_ICMS), ",", ".") & ", " &
                                                          Replace(CDbl(Al_PIS), ",", ".") & " , " &
                                                          Replace(CDbl(Al_COFINS), ",", ".") & " , " &
                                                          Replace(CDbl(AL_ICMS_SUBST), ",", ".") & ", " &
                                                          Replace(CDbl(AL_MARGEM_SUBST), ",", ".") & ", " &
                                                          Replace(CDbl(PR_REDUCAO_BC_ICMS), ",", ".") & ", " &
                                                          "AL_IPI, " &
                                                          "VL_UNITARIO, " &
                                                          "VL_TOTAL, " &
                                                          "VL_DESCONTO, " &
                                                          "PR_DESCONTO, " &
                                                          "DS_MATERIAL, " &
                                                          "DS_UNIDADE, " &
                                                          "PR_LUCRO_CALCULADO, " &
                                                          "VL_MARGEM_CALCULADA, " &
                                                          "PR_MARGEM_CALCULADA, " &
                                                          "CD_ALMOXARIFADO, " &
                                                          "PR_COMISSAO, " &
                                                          "X_PROMOCAO, " &
                                                          "CD_NOME_PROMOCAO, " &
                                                          "DT_INICIO_PROMOCAO, " &
                                                          "DT_FIM_PROMOCAO, " &
                                                          "NR_FICHA_IMPORTACAO, " &
                                                          "DS_OBS, " &
                                                          "GETDATE() " &
                                                "FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & Tb_Itens_Orca.Fields("CD_ITEM").Value)

                                Call GravarMD5(String.Format("CD_LANCAMENTO = {0} AND CD_ITEM = {1}", CD_CTO_LANCTO, Tb_Itens_Orca.Fields("CD_ITEM").Value), "TBL_NOTAS_FATURAMENTO_ITENS")

                                ' The tax rule and the transparency calculation run for the note
                                ' item just inserted. The counter only advances after both calls,
                                ' so they receive the number of that row.
                                Call Regra_Calculo_Impostos(Me, CD_CTO_LANCTO, CD_ITEM_NF, 1)
                                Call Lei_Transparencia_Itens(Me, "", CD_CTO_LANCTO, CD_ITEM_NF)
                                CD_ITEM_NF = CD_ITEM_NF + 1
                                'IMPORTA SOMENTE SERVIÇOS
                            ElseIf NR_FORMA_FATURAMENTO = 0 Then
                                ' This fills the shared Aliquota_INSS, Aliquota_IRRF and
                                ' Aliquota_CSLL fields from the operation flags, the company tax
                                ' rates and the service settings. It must run before the insert,
                                ' which reads those fields directly.
                                Call Get_Aliquota_Impostos(CD_CME_SAIDA, Tb_Itens_Orca.Fields("CD_MATERIAL").Value)

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                                Application.DoEvents()
                                ' The service total is written both as VL_TOTAL and as the ISS
                                ' base VL_BASE_ISS. The ISS rate comes from the temporary row,
                                ' while IRRF, INSS and CSLL come from the fields filled by
                                ' Get_Aliquota_Impostos.
                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " &
                                                 "(CD_LANCAMENTO, " &
                                                 "         CD_ITEM, " &
                                                 "         CD_VENDEDOR, " &
                                                 "         CD_SERVICO, " &
                                                 "         CD_USUARIO, " &
                                                 "         CD_USUARIOAT, " &
                                                 "         CD_CME, " &
                                                 "         DS_CME, " &
                                                 "         NR_QUANTIDADE, " &
                                                 "         VL_UNITARIO, " &
                                                 "         VL_TOTAL, " &
                                                 "         VL_BASE_ISS, " &
                                                 "         AL_ISS, " &
                                                 "         AL_IRRF, " &
                                                 "         AL_INSS, " &
                                                 "         AL_CSLL, " &
                                                 "         DS_SERVICO, " &
                                                 "         DS_UNIDADE, " &
                                                 "         DS_INFO_ADICIONAL_NFE, " &
                                                 "         PR_COMISSAO, " &
                                                 "         DT_ATUALIZACAO, " &
                                                 "         VL_CUSTO_OS, " &
                                                 "         VL_DESCONTO_ITEM, " &
                                                 "         PR_DESCONTO_ITEM)" &
                                                   "SELECT                                     " & CD_CTO_LANCTO & ", " & CD_SERVICO_NF & ", " &
                                                           "CASE WHEN CD_VENDEDOR > 0 THEN CD_VENDEDOR ELSE " & txt_Vendedor.Text & " END, " &
                                                           "CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & CD_CME_SAIDA & ", '" & Replace(DS_CME_SAIDA, "'", "''") & "', " &
                                                           "NR_QUANTIDADE, " &
                                                           "VL_UNITARIO, " &
                                                           "VL_TOTAL, " &
                                                           "VL_TOTAL, " &
                                                           "AL_ISS, " & Replace(CDbl(Aliquota_IRRF), ",", ".") & ", " & Replace(CDbl(Aliquota_INSS), ",", ".") & ", " & Replace(CDbl(Aliquota_CSLL), ",", ".") & ", " &
                                                           "DS_MATERIAL, " &
                                                           "DS_UNIDADE, " &
                                                           "DS_OBS, " &
                                                           "PR_COMISSAO, " &
                                                           "GETDATE() , " &
                                                           "VL_CUSTO_OS, " &
                                                           "VL_DESCONTO     , " &
                                                           "PR_DESCONTO         " &
                                                 "FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & Tb_Itens_Orca.Fields("CD_ITEM").Value & "")
                                Call Lei_Transparencia_Servicos(Me, "", CD_CTO_LANCTO, CD_SERVICO_NF)
                                CD_SERVICO_NF = CD_SERVICO_NF + 1
                            End If

                            ' The header changes run once per distinct CD_IMPORTACAO, not once per
                            ' row. Example: three rows of quotation 55 trigger the status change,
                            ' the discount, other charges, freight and the observation only on the
                            ' first of those rows. DS_NR_ORCA also decides below whether
                            ' instalments are generated.
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then
                                If DS_NR_ORCA <> .Fields("CD_IMPORTACAO").Value.ToString Then
                                    DS_NR_ORCA = .Fields("CD_IMPORTACAO").Value
                                    frm_Principal.st_Status.Text = "Atualizando Status do Orçamento."
                                    Application.DoEvents()
                                    CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & DS_NR_ORCA)
                                    Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", DS_NR_ORCA), "TBL_ORCAMENTOS")

                                    ' Discount, other charges and freight from the screen are
                                    ' added to the header's existing values, and only when
                                    ' positive. They are turned into SQL numbers with the same
                                    ' comma-to-dot replacement used for the rates.
                                    If txt_VlDesconto.Text > 0 Then
                                        frm_Principal.st_Status.Text = "Atualizando Valor do Desconto."
                                        Application.DoEvents()
                                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_DESCONTO = VL_DESCONTO + " & Replace(CDbl(txt_VlDesconto.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & CD_CTO_LANCTO)
                                        Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", CD_CTO_LANCTO), "TBL_NOTAS_FATURAMENTO")
                                    End If

                                    If txt_VlOutras.Text > 0 Then
                                        frm_Principal.st_Status.Text = "Atualizando Valor de Outras."
                                        Application.DoEvents()
                                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_OUTRAS = VL_OUTRAS + " & Replace(CDbl(txt_VlOutras.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & CD_CTO_LANCTO)
                                        Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", CD_CTO_LANCTO), "TBL_NOTAS_FATURAMENTO")
                                    End If

                                    If txt_VlFrete.Text > 0 Then
                                        frm_Principal.st_Status.Text = "Atualizando Valor do Frete."
                                        Application.DoEvents()
                                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_FRETE = VL_FRETE + " & Replace(CDbl(txt_VlFrete.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & CD_CTO_LANCTO)
                                        Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", CD_CTO_LANCTO), "TBL_NOTAS_FATURAMENTO")
                                    End If

                                    ' The observation always names the quotation. Wallet, payment
                                    ' method and seller are added only when their flags are set,
                                    ' using the label texts shown on the form.
                                    Dim DS_OBS_ORCA As String = "Importado Orçamento Nr. " & DS_NR_ORCA & " "
                                    If X_OBS_Carteira_NF Then
                                        DS_OBS_ORCA = DS_OBS_ORCA & "Carteira: " & lbl_Carteira.Text & " "
                                    End If
                                    If X_OBS_FrPagto_NF Then
                                        DS_OBS_ORCA = DS_OBS_ORCA & "Forma de Pagamento: " & lbl_FrPagto.Text & " "
                                    End If
                                    If X_OBS_Vendedor_NF Then
                                        DS_OBS_ORCA = DS_OBS_ORCA & "Vendedor: " & lbl_Vendedor.Text & " "
                                    End If

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                    Application.DoEvents()
                                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = DS_OBS + ' " & Replace(DS_OBS_ORCA, "'", "''") & "' WHERE CD_LANCAMENTO = " & CD_CTO_LANCTO)
                                    Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", CD_CTO_LANCTO), "TBL_NOTAS_FATURAMENTO")
                                End If
                            End If

                            'REGRA DE OBSERVAÇÃO ITEM NF
                            If Tb_Itens_Orca.Fields("X_SERVICO").Value = False Then
                                If X_Regra_OBS_Gerar_NF Then
                                    DS_MENSAGEM_ITEM = Get_Regra_OBS_NF_Item(CD_CTO_LANCTO, CD_ITEM_OBS, "", 1)
                                    If Trim(DS_MENSAGEM_ITEM) <> "" Then
                                        If Not .Fields("DS_OBS").Value.ToString.IndexOf(DS_MENSAGEM_ITEM) >= 0 Then
                                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                            Application.DoEvents()
                                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET DS_INFO_ADICIONAL_NFE = CASE WHEN DS_INFO_ADICIONAL_NFE IS NULL THEN '" & Replace(DS_MENSAGEM_ITEM, "'", "''") & "' ELSE DS_INFO_ADICIONAL_NFE + ' " & Replace(DS_MENSAGEM_ITEM, "'", "''") & "' END WHERE CD_LANCAMENTO = " & CD_CTO_LANCTO & " AND CD_ITEM = " & CD_ITEM_OBS)
                                            Call GravarMD5(String.Format("CD_LANCAMENTO = {0} AND CD_ITEM = {1}", CD_CTO_LANCTO, CD_ITEM_OBS), "TBL_NOTAS_FATURAMENTO_ITENS")
                                        End If
                                    End If
                                    CD_ITEM_OBS += 1
                                End If
                            End If

                            Application.DoEvents()

                            .MoveNext()
                        End While
                    End If

                    ' The grid observations gathered during the loop are appended to the header in
                    ' a single update, after all rows have been processed.
                    If Trim(DS_OBS) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                        Application.DoEvents()
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = DS_OBS + ' " & Replace(DS_OBS, "'", "''") & "' WHERE CD_LANCAMENTO = " & CD_CTO_LANCTO)
                        Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", CD_CTO_LANCTO), "TBL_NOTAS_FATURAMENTO")
                    End If

                    .Close()
                End With : Tb_Itens_Orca = Nothing : TbMaterial = Nothing

                'GERAR PARCELAS
                If NR_FORMA_FATURAMENTO = 0 Then
                    ' Instalments are copied only when the setting is 0 and at least one row
                    ' carried a quotation code. Each due date is written as yyyy-MM-dd with
                    ' CONVERT style 102, and each amount has its decimal comma turned into a dot.
                    If IsNumeric(DS_NR_ORCA) Then
                        Dim TbParcelas As New Recordset : With TbParcelas
                            frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas."
                            Application.DoEvents()
                            .ActiveConnection = CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                            DS_SQL = "SELECT * FROM DBO.TBL_ORCAMENTOS_PARCELAS WHERE (CD_ORCAMENTO = " & DS_NR_ORCA & ")"
                            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbParcelas, DS_SQL)
                            DS_SQL = String.Empty

                            If .RecordCount > 0 Then
                                .MoveFirst()
                                While Not .EOF
                                    CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_PARCELAS " &
                                                    "(    CD_LANCAMENTO, " &
                                                     "         CD_USUARIO, " &
                                                     "         CD_USUARIOAT, " &
                                                     "         DT_ATUALIZACAO, " &
                                                     "         NR_PARCELA, " &
                                                     "         DT_VENCIMENTO, " &
                                                     "         VL_PARCELA)" &
                                                    "VALUES                                           (" & CD_CTO_LANCTO & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", GETDATE(), " &
                                                             .Fields("NR_PARCELA").Value & ", " &
                                                             "CONVERT(DATETIME, '" & Format(CDate(.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "', 102), " &
                                                             Replace(.Fields("VL_PARCELA").Value, ",", ".") & ")")
                                    Application.DoEvents()
                                    .MoveNext()
                                End While
                            End If
                            .Close()
                        End With : TbParcelas = Nothing
                    End If
                End If
            End If

            ' Service orders are linked to the quotation in two directions. First, the orders
            ' whose CD_ORCAMENTO points at it are updated. Then, the order stored in the
            ' quotation's own CD_ORDEM_SERVICO is updated. All of these receive CD_STATUS 2 inside
            ' the same transaction.
            Dim TbOrdem_Serv_Orc_Serv As New Recordset : With TbOrdem_Serv_Orc_Serv

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Ordem de Serviço Vinculado."
                Application.DoEvents()

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                DS_SQL = "SELECT CD_ORDEM, CD_ORCAMENTO FROM DBO.TBL_ORDEM_SERVICO WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ")"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbOrdem_Serv_Orc_Serv, DS_SQL)
                DS_SQL = String.Empty

                If .RecordCount > 0 Then
                    While Not .EOF
                        If IsNumeric(.Fields("CD_ORCAMENTO").Value) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço [" & .Fields("CD_ORDEM").Value & "] Vinculada."
                            Application.DoEvents()
                            CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & .Fields("CD_ORDEM").Value)
                            Call GravarMD5(String.Format("CD_ORDEM = {0}", TbOrdem_Serv_Orc_Serv.Fields("CD_ORDEM").Value), "TBL_ORDEM_SERVICO")
                        End If
                        .MoveNext()
                    End While
                End If

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Ordem de Serviço Vinculado."
                Application.DoEvents()

                ' The same recordset is reused for the second lookup, so it is closed first if it
                ' is still open.
                If .State = 1 Then .Close()
                DS_SQL = "SELECT CD_ORDEM_SERVICO, CD_ORCAMENTO FROM DBO.TBL_ORCAMENTOS WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ")"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbOrdem_Serv_Orc_Serv, DS_SQL)
                DS_SQL = String.Empty

                If .RecordCount > 0 Then
                    If IsNumeric(.Fields("CD_ORDEM_SERVICO").Value) Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço [" & .Fields("CD_ORDEM_SERVICO").Value & "] Vinculada."
                        Application.DoEvents()
                        CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & .Fields("CD_ORDEM_SERVICO").Value)
                        Call GravarMD5(String.Format("CD_ORDEM = {0}", TbOrdem_Serv_Orc_Serv.Fields("CD_ORDEM_SERVICO").Value), "TBL_ORDEM_SERVICO")
                    End If
                End If

                .Close()
            End With : TbOrdem_Serv_Orc_Serv = Nothing

            Dim Msg1 As String = "LANÇAMENTO DE VENDA GERADO COM SUCESSO!"

            ' With setting 1, the service note is generated by Gera_Nota_Venda_Servicos inside the
            ' same transaction. A False result cancels everything, and the product entry goes with
            ' it.
            If NR_FORMA_FATURAMENTO = 1 Then
                'GERA NF SERVIÇOS
                If Not Gera_Nota_Venda_Servicos() Then
                    Call Transacao_Cancelar(Me)
                    Call Loading_Fim()
                    Exit Sub
                Else
                    If Not Transacao_Finalizar(Me) Then Exit Sub
                End If

                'EXCLUI NF CASO NÃO TENHA ITENS
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Itens Lançamento NF Nr.: " & CD_CTO_LANCTO & "."
                Application.DoEvents()
                ' This check and the delete run after the commit. A header with no product rows is
                ' removed, and Codigo_Pesquisado, as it stands after Gera_Nota_Venda_Servicos,
                ' becomes the code reported and opened. When both entries exist, both codes are
                ' listed in the message.
                If Busca_Count("TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & CD_CTO_LANCTO) <= 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Excluindo Lançamento NF Nr.: " & CD_CTO_LANCTO & "."
                    Application.DoEvents()
                    CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & CD_CTO_LANCTO)
                    If Codigo_Pesquisado > 0 Then
                        Msg1 = Msg1 & vbNewLine & "Código de Lançamento Número: " & Codigo_Pesquisado
                        CD_CTO_LANCTO = Codigo_Pesquisado
                    End If
                Else
                    If Codigo_Pesquisado > 0 Then
                        Msg1 = Msg1 & vbNewLine & "Códigos de Lançamento Números: " & CD_CTO_LANCTO & " e " & Codigo_Pesquisado
                    Else
                        Msg1 = Msg1 & vbNewLine & "Código de Lançamento Número: " & CD_CTO_LANCTO
                    End If
                End If
            Else
                ' With setting 0, the products and services share a single entry, so a single
                ' commit ends the transaction.
                If Not Transacao_Finalizar(Me) Then Exit Sub
                Msg1 = Msg1 & vbNewLine & "Código de Lançamento Número: " & CD_CTO_LANCTO
            End If

            Call Gravar_Log_Manual(lbl_Cod.Text, "TBL_ORCAMENTOS", "", "GEROU NOTA FATURAMENTO - FUNCAO: " & System.Reflection.MethodBase.GetCurrentMethod().Name, , Me)

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Rateios."
            Application.DoEvents()

            ' Both procedures run after the commit on whichever code CD_CTO_LANCTO holds at this
            ' point. Rateio runs first, then the total procedure.
            CnBanco.Execute("EXEC SP_RATEIO_CUSTO_NOTAS_FATURAMENTO " & CD_CTO_LANCTO)

            CnBanco.Execute("EXEC SP_TOTAL_NOTAS_FATURAMENTO " & CD_CTO_LANCTO)

            ' Quick billing suppresses the success message. The tax-rule check and the opening of
            ' the billing form still happen.
            If Not X_Faturamento_Rapido Then MsgBox(Msg1, vbInformation + vbOKOnly, My.Application.Info.Title)

            Call Verifica_Regra_Impostos(Me, CD_CTO_LANCTO, 1)

            ' The quotation is reloaded first, because Localizar reads Codigo_Pesquisado.
            ' Codigo_Pesquisado is then switched to the entry code, which the billing form opened
            ' below reads.
            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()

            Codigo_Pesquisado = CD_CTO_LANCTO

            CD_CTO_LANCTO = String.Empty : DS_NR_ORCA = String.Empty

            If Codigo_Pesquisado > 0 Then
                ' frm_Nome tells the billing form whether it was opened from a normal run or a
                ' quick-billing run. Any existing instance of the form is disposed first, so that
                ' a fresh one is shown.
                If Not X_Faturamento_Rapido Then frm_Nome = "CHAMOU_CADASTRO" Else frm_Nome = "CHAMOU_CADASTRO_RAPIDO"
                If Not frm_Notas_Faturamento.IsDisposed Then frm_Notas_Faturamento.Dispose()
                Call CentraMDIFilho(frm_Principal, frm_Notas_Faturamento, 0)
            End If

        Catch ex As Exception
            ' The Catch block can be reached before the transaction begins or after it has been
            ' committed, so any failure of Transacao_Cancelar itself is swallowed. This ensures
            ' the original error is still reported.
            Try
                Call Transacao_Cancelar(Me)
            Catch
            End Try

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class
