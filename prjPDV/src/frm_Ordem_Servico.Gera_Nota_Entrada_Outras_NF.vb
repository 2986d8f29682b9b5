' Turns the open service order into an entry fiscal note and then opens that note in
' frm_Outras_Notas. It first validates the form, optionally checks the client's open receivables,
' and copies the order's items into TMP_IMPORTAR_LANCAMENTOS, a work table scoped by CD_USUARIO.
' Inside one transaction it inserts the note header, reads the new key with Busca_Identity, and
' walks the work rows to write note items and serial numbers with resolved CME and tax rates. It
' then marks the order with status 2 and appends the order number to the note's DS_OBS. After the
' commit it runs the cost-sharing and total procedures, reloads the order and opens the new note.
Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

#Region "Rotinas"

    ''' <summary>
    ''' Every early exit after Loading_Inicia calls Loading_Fim first so the loading indicator is
    ''' not left on; the Catch block cancels the transaction and reports through Trata_Erros.
    ''' </summary>
    Private Sub Gera_Nota_Entrada_Outras_NF()
        Try
            Dim Sql As String = ""

            ' Without a numeric order code there is nothing to invoice. When btn_Editar is
            ' disabled, the pending edits are saved with Gravar(0) and the record is reloaded, so
            ' the steps below read what is stored rather than unsaved screen values.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            If Not btn_Editar.Enabled Then
                Call Gravar(0)
                Codigo_Pesquisado = CLng(lbl_Cod.Text)
                Call Localizar()
            End If
            ' Each missing code only marks its control on the shared ErrorProvider;
            ' Verifica_ErrorProvider then checks all the marks at once, so the user sees every
            ' missing field before focus moves to the first one.
            If Not IsNumeric(txt_Vendedor.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Para Gerar Nota Fiscal o Código do Vendedor é Obrigatório.")
            If Not IsNumeric(txt_Cliente.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Para Gerar Nota Fiscal o Código do Cliente é Obrigatório.")
            If Not IsNumeric(txt_Carteira.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Para Gerar Nota Fiscal o Código da Carteira é Obrigatório.")
            If Not IsNumeric(txt_FrPagto.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Para Gerar Nota Fiscal o Código da Forma de Pagamento é Obrigatório.")
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' The receivables check runs only when both flags are set. It looks for titles of this
            ' client with VL_SALDO > 0; if any exist, the sale goes ahead only when the user
            ' agrees and the authorization form sets X_Autorizou_Credito.
            If X_Valida_Pendencia_Financeira_NF Then
                If X_Exibir_Pendecia_Financeira Then
                    If Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True) Then
                        If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            ' frm_Chamou tells the authorization form which form opened it;
                            ' X_Autorizou_Credito is read right after the form closes.
                            frm_Chamou = Me.Name
                            Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            If Not X_Autorizou_Credito Then Exit Sub
                        Else
                            Exit Sub
                        End If
                    End If
                End If
            End If

            Call Loading_Inicia()

            ' These rates are Strings initialised from the number 0, so they start as "0". Later
            ' they take text values from the tax grid and are passed through CDbl when written to
            ' SQL.
            Dim AL_ICMS As String = 0
            Dim ST_NF As String = 0
            Dim ST_Red_Base As String = 0
            Dim AL_ICMS_Subst As String = 0
            Dim MG_Subst As String = 0
            Dim PR_Red_ICMS As String = 0

            ' AliquotaICMS holds the client's DS_UF value, not a rate. AliquotaST holds the UF
            ' shown on the main form. Comparing the two later decides whether the material's DUF
            ' or FUF CME columns are used.
            Dim AliquotaICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_UF", "DBO.SEL_CLIENTES", "CD_ENTIDADE = " & txt_Cliente.Text, "", "", False)
            Dim AliquotaST = frm_Principal.st_UF.Text
            Dim CME As String = ""
            Dim DSCME As String = ""
            ' DefaultButton2 makes No the default, so pressing Enter cancels the generation.
            If MsgBox("Confirma Gerar Nota Fiscal de Entrada da Ordem de Serviço Nr: " & lbl_Cod.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                Call Loading_Fim()
                Exit Sub
            End If
            ' Application.DoEvents lets the status bar repaint between the long synchronous
            ' database calls; it is repeated before each stage for the same reason.
            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' Clears this user's earlier work rows, so the count and the item query below see only
            ' the rows copied in this run.
            CnBanco.Execute("DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & CStr(Codigo_Usuario))
            ' ITENS
            frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
            Application.DoEvents()
            ' Copies every item of the order into the work table. CD_ORDEM goes into both
            ' CD_LANCAMENTO and CD_IMPORTACAO, and the current user goes into CD_USUARIO, which
            ' scopes all later reads of the work table.
            If Busca_Count("TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then
                CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                "(CD_LANCAMENTO, " & _
                                "      CD_ITEM, " & _
                                "      CD_MATERIAL, " & _
                                "      CD_USUARIO, " & _
                                "      NR_QUANTIDADE, " & _
                                "      VL_UNITARIO, " & _
                                "      VL_TOTAL, " & _
                                "      DS_MATERIAL, " & _
                                "      DS_UNIDADE, " & _
                                "      VL_DESCONTO, " & _
                                "      PR_DESCONTO, " & _
                                "      PR_COMISSAO, " & _
                                "      AL_IPI, " & _
                                "      CD_IMPORTACAO, " & _
                                "      DS_OBS) " & _
                                "SELECT " & _
                                "      " & lbl_Cod.Text & ", " & _
                                "      CD_ITEM, " & _
                                "      CD_MATERIAL, " & _
                                "      " & CStr(Codigo_Usuario) & ", " & _
                                "      NR_QUANTIDADE, " & _
                                "      VL_UNITARIO, " & _
                                "      VL_TOTAL, " & _
                                "      DS_MATERIAL, " & _
                                "      DS_UNIDADE, " & _
                                "      VL_DESCONTO, " & _
                                "      PR_DESCONTO, " & _
                                "      PR_COMISSAO, " & _
                                "      AL_IPI, " & _
                                "      CD_ORDEM, " & _
                                "      DS_OBS " & _
                                " FROM DBO.SEL_ORDEM_SERVICO_ITENS  " & _
                                " WHERE CD_ORDEM = " & lbl_Cod.Text)
            Else
                ' An order with no items stops here, before any transaction is opened, so nothing
                ' needs to be rolled back.
                MsgBox("Nenhum Produto foi Informado na Ordem de Serviço Atual!" & vbNewLine & _
                        "Impossível Gerar Nota Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Loading_Fim()
                Exit Sub
            End If
            frm_Principal.st_Status.Text = "Aguarde... Verificando Produtos / Serviços da OS."
            Application.DoEvents()
            ' Re-counts the rows that actually reached the work table for this user, so an INSERT
            ' that copied nothing also stops the process.
            If Busca_Count("TMP_IMPORTAR_LANCAMENTOS", "CD_USUARIO = " & CStr(Codigo_Usuario)) <= 0 Then
                MsgBox("Nenhum Produto / Serviço Informado na Ordem de Serviço Atual!" & vbNewLine & _
                        "Nota Fiscal não pode ser Gerada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Loading_Fim()
                Exit Sub
            End If
            frm_Principal.st_Status.Text = "Aguarde... Buscando Série NF/NF-e."
            Application.DoEvents()
            ' The note series comes from the service-order configuration of the current company
            ' and branch. A missing row or a non-numeric value stops generation, because
            ' X_Serie_NF is concatenated straight into the header INSERT.
            Dim X_Serie_NF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SERIE_PADRAO_NF", "TBL_CONFIGURACOES_ORDEM_SERVICO", "CD_EMPRESA = " & CStr(Codigo_Empresa) & " AND CD_FILIAL = " & CStr(Codigo_Filial), "", "", False)
            If Not IsNumeric(X_Serie_NF) Then
                MsgBox("Nota Fiscal não pode ser Gerada!" & vbNewLine & _
                        "Não Existe Nenhuma Série para NF/NF-e Cadastrado. Verifique as Configurações de Ordem de Serviço." & vbNewLine & _
                        "[Menu / Faturamento / Ordem de Serviço / Configurações]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Loading_Fim()
                Exit Sub
            End If
            ' Cod_Tipo_Doc_Entrada becomes CD_TIPODOCUMENTO of the header and selects the default
            ' CME below, so it must be numeric.
            If Not IsNumeric(Cod_Tipo_Doc_Entrada) Then
                MsgBox("Nota Fiscal não pode ser Gerada!" & vbNewLine & _
                        "Tipo de Documento de Entrada não Configurado. Verifique as Configurações de Ordem de Serviço." & vbNewLine & _
                        "[Menu / Faturamento / Ordem de Serviço / Configurações]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Loading_Fim()
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Atualiza Data Saída NF."
            Application.DoEvents()
            ' The branch flag is converted to Boolean. When it is set, the exit date is formatted
            ' as two-digit year, month and day with no separators and the exit time is taken from
            ' the server. Otherwise both stay empty and the INSERT writes NULL for them.
            Dim X_Saida_NF As Boolean = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_DATA_HORA_SAIDA_NF", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & CStr(Codigo_Filial) & " AND CD_EMPRESA = " & CStr(Codigo_Empresa), "", "", False)
            Dim X_Data_Saida = ""
            Dim X_Hora_Saida = ""
            If X_Saida_NF Then
                X_Data_Saida = Format(Busca_DataHora_Servidor(1), "yyMMdd")
                X_Hora_Saida = Busca_DataHora_Servidor(3)
            End If

            ' Called before the transaction opens, so its work is not undone if the note insert
            ' later fails.
            Call Ajusta_NrItens()

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Nota Fiscal."
            Application.DoEvents()
            ' From here to Transacao_Finalizar, every header, item, serial and order update
            ' belongs to one transaction. Any exception reaches the Catch block, which cancels it.
            If Not Transacao_Iniciar(Me) Then
                Exit Sub
            End If
            ' The header is written with CD_STATUS 1 and CD_FRETE 1. Style 112 of CONVERT gives an
            ' eight-character yyyymmdd text, which SUBSTRING(…,1,10) keeps whole. Quotes in
            ' txt_OBS are doubled, and DS_OBS ends with " - Ordem de Serviço Nr. " so the loop can
            ' append the order number.
            CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS " & _
                            "(    CD_EMPRESA, " & _
                            "            CD_FILIAL, " & _
                            "    CD_TIPODOCUMENTO, " & _
                            "         CD_ENTIDADE, " & _
                            "           CD_STATUS, " & _
                            "    CD_ORDEM_SERVICO, " & _
                            "        CD_CARTEIRA, " & _
                            "  CD_FORMA_PAGAMENTO, " & _
                            "          CD_FRETE, " & _
                            "        CD_VENDEDOR, " & _
                            "         CD_USUARIO, " & _
                            "       CD_USUARIOAT, " & _
                            "            DT_SAIDA, " & _
                            "          HR_SAIDA, " & _
                            "        CD_SERIE_NF, " & _
                            "          DT_EMISSAO, " & _
                            "        DT_LANCAMENTO, " & _
                            "         DT_CADASTRO, " & _
                            "      DT_ATUALIZACAO, " & _
                            "             DS_OBS) " & _
                            "VALUES " & _
                            "(" & CStr(Codigo_Empresa) & ", " & CStr(Codigo_Filial) & ", " & Cod_Tipo_Doc_Entrada & ", " & txt_Cliente.Text & ", " & _
                            " 1, " & _
                            "        " & lbl_Cod.Text & ", " & txt_Carteira.Text & ", " & txt_FrPagto.Text & ", 1, " & _
                            "       " & txt_Vendedor.Text & ", " & CStr(Codigo_Usuario) & ", " & CStr(Codigo_Usuario) & ", " & _
                            IIf(Trim(X_Data_Saida) <> "", "'" & X_Data_Saida & "'", "NULL") & ", " & _
                            IIf(Trim(X_Hora_Saida) <> "", "'" & X_Hora_Saida & "'", "NULL") & ", " & _
                            X_Serie_NF & _
                            ", SUBSTRING(CONVERT(VARCHAR, GETDATE(), 112), 1, 10), SUBSTRING(CONVERT(VARCHAR, GETDATE(), 112), 1, 10), GETDATE(),   GETDATE(),      '" & Replace(txt_OBS.Text, "'", "''") & " - Ordem de Serviço Nr. ')")

            ' X_Nota is the key of the header just inserted. Every later item, serial and update
            ' statement uses it, and it is also the code opened in frm_Outras_Notas at the end.
            Dim X_Nota As String = Busca_Identity("TBL_NOTAS_EMITIDAS")

            ' The hash is recorded right after the header insert and again after the loop, once
            ' the discount and DS_OBS updates have changed the row.
            Call GravarMD5(String.Format("CD_NOTA = {0}", X_Nota), "TBL_NOTAS_EMITIDAS", "")

            Dim X_Num_Os As String = ""

            ' Items are written only when a numeric note key came back; otherwise the loop is
            ' skipped and execution goes straight to the commit.
            If IsNumeric(X_Nota) Then
                Dim Rst_Traz_Doc As New ADODB.Recordset

                With Rst_Traz_Doc

                    frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento."
                    Application.DoEvents()

                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' The CD_CME and DS_CME of the entry document type are the first choice for
                    ' every item. They are kept in CME_Doc and DSCME_Doc so each pass of the loop
                    ' can start again from them.
                    Sql = "SELECT CD_CME, DS_CME FROM DBO.SEL_TIPO_DOCUMENTOS WHERE (CD_TIPODOCUMENTO = " & _
                               Cod_Tipo_Doc_Entrada & ")"

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Traz_Doc, Sql)

                    Sql = String.Empty

                    If .RecordCount > 0 Then
                        If IsNumeric(.Fields("CD_CME").Value) Then CME = .Fields("CD_CME").Value
                        If Not IsDBNull(.Fields("DS_CME").Value) Then DSCME = .Fields("DS_CME").Value
                    End If
                    .Close()
                End With
                Rst_Traz_Doc = Nothing
                Dim CME_Doc As String = CME
                Dim DSCME_Doc As String = DSCME

                Dim Rst_Itens As New ADODB.Recordset
                Dim Rst_RF As New ADODB.Recordset

                ' Rst_RF is configured once and reused for every item, closing any open result set
                ' before each new material query.
                Rst_RF.ActiveConnection = CnBanco
                Rst_RF.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                With Rst_Itens

                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Ordering by CD_IMPORTACAO and then CD_ITEM keeps the rows of one order
                    ' together, so the change test on X_Num_Os near the end of the loop fires once
                    ' per order, not once per item.
                    Sql = "SELECT CD_LANCAMENTO, CD_ITEM, CD_IMPORTACAO, CD_TIPO_DOCUMENTO, DS_MATERIAL, CD_MATERIAL, X_SERVICO FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE (CD_USUARIO = " & CStr(Codigo_Usuario) & ") ORDER BY CD_IMPORTACAO, CD_ITEM"

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Itens, Sql)

                    Sql = String.Empty

                    If .RecordCount > 0 Then
                        ' Item is the note's own item number. It grows only for rows that are
                        ' written to the note, so a sequence of goods, service, goods is numbered
                        ' 1 and 2 on the note while the order's CD_ITEM values are kept for the
                        ' lookups.
                        Dim Item As Integer = 1
                        .MoveFirst()
                        While Not .EOF
                            ' CME and DSCME are reset from the document-type values on every row,
                            ' so a CME resolved for one material never carries over to the next.
                            CME = CME_Doc
                            DSCME = DSCME_Doc
                            ' Only rows with X_SERVICO False are resolved and written to the note.
                            ' Service rows skip straight to the rate defaults and the order-status
                            ' step.
                            If .Fields("X_SERVICO").Value = False Then

                                ' Second source of the CME: the item's own row in the work table,
                                ' matched by material, order, item and user.
                                If Not IsNumeric(CME) Then
                                    CME = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_CME", "TMP_IMPORTAR_LANCAMENTOS",
                                                             "CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & .Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)
                                    DSCME = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_CME", "TMP_IMPORTAR_LANCAMENTOS",
                                                               "CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & .Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)
                                End If

                                ' Third source: the material record. When the client's UF equals
                                ' the UF on the main form, the DUF columns are used, otherwise the
                                ' FUF columns; a DBNull in either column leaves an empty string.
                                If Not IsNumeric(CME) Then

                                    With Rst_RF
                                        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                        Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & Rst_Itens.Fields("CD_MATERIAL").Value & ")"

                                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_RF, Sql)

                                        Sql = String.Empty

                                        If Not IsNumeric(CME) Then
                                            If AliquotaICMS = AliquotaST Then
                                                If Not IsDBNull(.Fields("CD_CME_DUF").Value) Then
                                                    CME = .Fields("CD_CME_DUF").Value
                                                Else
                                                    CME = ""
                                                End If
                                                If Not IsDBNull(.Fields("DS_CME_DUF").Value) Then
                                                    DSCME = .Fields("DS_CME_DUF").Value
                                                Else
                                                    DSCME = ""
                                                End If
                                            Else
                                                If Not IsDBNull(.Fields("CD_CME_FUF").Value) Then
                                                    CME = .Fields("CD_CME_FUF").Value
                                                Else
                                                    CME = ""
                                                End If
                                                If Not IsDBNull(.Fields("DS_CME_FUF").Value) Then
                                                    DSCME = .Fields("DS_CME_FUF").Value
                                                Else
                                                    DSCME = ""
                                                End If
                                            End If
                                        End If
                                        .Close()
                                    End With
                                End If

                                ' No numeric CME after all three sources makes the note
                                ' impossible. The transaction is cancelled before the message so
                                ' nothing written so far survives, and the item recordset is
                                ' closed before leaving.
                                If Not IsNumeric(CME) Then
                                    Call Transacao_Cancelar(Me)
                                    MsgBox("Natureza do Estoque do Produto: " & .Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Produtos!" & vbNewLine & "Favor Verificar Configurações [Menu / Estoque / Cadastros / Produtos].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    .Close()
                                    Rst_Itens = Nothing
                                    Call Loading_Fim()
                                    Exit Sub
                                End If

                            End If
                            ' Rotina Para Gravar Alíquotas em Itens não Manufaturados
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then
                                AL_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ICMS", "TMP_IMPORTAR_LANCAMENTOS",
                                                                                           "CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & Rst_Itens.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            Else
                                AL_ICMS = "0,00"
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            End If

                            ' PIS and COFINS are reset for every row, because the tax grid below
                            ' replaces them only with values greater than zero.
                            Al_COFINS = 0
                            Al_PIS = 0

                            If .Fields("X_SERVICO").Value = False Then

                                ' The tax grid is looked up per material for this client and the
                                ' client's UF. Only its first row is used; an empty result leaves
                                ' the rates already set above.
                                Dim ItemDataTable = Get_Grade_Tributaria(Me, "",
                                                                         txt_Cliente.Text,
                                                                         .Fields("CD_MATERIAL").Value,
                                                                         AliquotaICMS,
                                                                         False,
                                                                         0,
                                                                         0)
                                If ItemDataTable.Tables.Count > 0 Then
                                    If ItemDataTable.Tables(0).Rows.Count > 0 Then
                                        ' The grid's output CME is taken only when no numeric CME
                                        ' was resolved earlier, so the earlier sources take
                                        ' precedence.
                                        If IsNumeric(ItemDataTable.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString) Then
                                            If Not IsNumeric(CME) Then
                                                CME = ItemDataTable.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString
                                                DSCME = ItemDataTable.Tables(0).Rows(0).Item("DS_CME_SAIDA").ToString
                                            End If
                                        End If
                                        ' These grid values stay in their variables and reach the
                                        ' item INSERT below; AL_ICMS from the grid replaces the
                                        ' work-table value.
                                        ST_Red_Base = ItemDataTable.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString
                                        MG_Subst = ItemDataTable.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                                        AL_ICMS = ItemDataTable.Tables(0).Rows(0).Item("AL_ICMS").ToString
                                        AL_ICMS_Subst = ItemDataTable.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString
                                        If CDbl(ItemDataTable.Tables(0).Rows(0).Item("AL_PIS").ToString) > 0 Then Al_PIS = ItemDataTable.Tables(0).Rows(0).Item("AL_PIS").ToString
                                        If CDbl(ItemDataTable.Tables(0).Rows(0).Item("AL_COFINS").ToString) > 0 Then Al_COFINS = ItemDataTable.Tables(0).Rows(0).Item("AL_COFINS").ToString
                                    End If
                                End If
                            End If

                            If .Fields("X_SERVICO").Value = False Then
                                frm_Principal.st_Status.Text = "Aguarde... Buscando Configurações da Ordem de Serviço."
                                Application.DoEvents()
                                ' The configuration flag decides only whether the order item's
                                ' DS_OBS is copied into DS_INFO_ADICIONAL_NFE; the two INSERTs are
                                ' otherwise the same.
                                If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_IMPORTAR_OBS_ITEM_OS_PARA_NF", "TBL_CONFIGURACOES_ORDEM_SERVICO", "CD_EMPRESA = " & CStr(Codigo_Empresa) & " AND CD_FILIAL = " & CStr(Codigo_Filial), "", "", False) Then
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                    Application.DoEvents()
                                    ' Rates are formatted by passing them through CDbl and
                                    ' replacing the comma with a dot, so a value of "7,6" becomes
                                    ' the SQL literal 7.6, and "18,00" becomes 18. The source row
                                    ' is chosen by user and the order's CD_ITEM, while the note
                                    ' item gets the renumbered Item.
                                    CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                                                    "(CD_NOTA, " & _
                                                    "               CD_ITEM, " & _
                                                    "         CD_VENDEDOR, " & _
                                                    "        CD_MATERIAL, " & _
                                                    "         CD_USUARIO, " & _
                                                    "       CD_USUARIOAT, " & _
                                                    "              CD_CME, " & _
                                                    "             DS_CME, " & _
                                                    "   CD_TIPO_EMBALAGEM, " & _
                                                    "            CD_LOTE, " & _
                                                    "      NR_QUANTIDADE, " & _
                                                    "           AL_ICMS, " & _
                                                    "             AL_PIS, " & _
                                                    "          AL_COFINS, " & _
                                                    "      Al_ICMS_SUBST, " & _
                                                    "      AL_MARGEM_SUBST, " & _
                                                    "          PR_REDUCAO, " & _
                                                    "              AL_IPI, " & _
                                                    "        VL_UNITARIO, " & _
                                                    "           VL_TOTAL, " & _
                                                    "        DS_MATERIAL, " & _
                                                    "   VL_DESCONTO_ITEM, " & _
                                                    "        PR_DESCONTO, " & _
                                                    "         DS_UNIDADE, " & _
                                                    "        PR_COMISSAO, " & _
                                                    "DS_INFO_ADICIONAL_NFE, " & _
                                                    "    DT_ATUALIZACAO) " & _
                                                    "SELECT " & _
                                                    "" & X_Nota & ", " & CStr(Item) & ", " & txt_Vendedor.Text & ", CD_MATERIAL, " & CStr(Codigo_Usuario) & ", " & CStr(Codigo_Usuario) & ", " & CME & ", '" & Replace(DSCME, "'", "''") & "', CD_TIPO_EMBALAGEM, CD_LOTE, NR_QUANTIDADE, " & _
                                                    Replace(CDbl(AL_ICMS), ",", ".") & ", " & Replace(CDbl(Al_PIS), ",", ".") & " , " & Replace(CDbl(Al_COFINS), ",", ".") & " , " & Replace(CDbl(AL_ICMS_Subst), ",", ".") & ", " & Replace(CDbl(MG_Subst), ",", ".") & ", PR_REDUCAO, AL_IPI, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, VL_DESCONTO, " & _
                                                    "     PR_DESCONTO, DS_UNIDADE, PR_COMISSAO, DS_OBS, " & _
                                                    "               GETDATE() " & _
                                                    "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                    "WHERE CD_USUARIO = " & CStr(Codigo_Usuario) & _
                                                    " AND CD_ITEM = " & Rst_Itens.Fields("CD_ITEM").Value)
                                Else
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                    Application.DoEvents()
                                    CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                                                    "(CD_NOTA, " & _
                                                    "               CD_ITEM, " & _
                                                    "         CD_VENDEDOR, " & _
                                                    "        CD_MATERIAL, " & _
                                                    "         CD_USUARIO, " & _
                                                    "       CD_USUARIOAT, " & _
                                                    "              CD_CME, " & _
                                                    "             DS_CME, " & _
                                                    "   CD_TIPO_EMBALAGEM, " & _
                                                    "            CD_LOTE, " & _
                                                    "      NR_QUANTIDADE, " & _
                                                    "           AL_ICMS, " & _
                                                    "             AL_PIS, " & _
                                                    "          AL_COFINS, " & _
                                                    "      Al_ICMS_SUBST, " & _
                                                    "      AL_MARGEM_SUBST, " & _
                                                    "          PR_REDUCAO, " & _
                                                    "              AL_IPI, " & _
                                                    "        VL_UNITARIO, " & _
                                                    "           VL_TOTAL, " & _
                                                    "        DS_MATERIAL, " & _
                                                    "   VL_DESCONTO_ITEM, " & _
                                                    "        PR_DESCONTO, " & _
                                                    "         DS_UNIDADE, " & _
                                                    "        PR_COMISSAO, " & _
                                                    "    DT_ATUALIZACAO) " & _
                                                    "SELECT " & _
                                                    "" & X_Nota & ", " & CStr(Item) & ", " & txt_Vendedor.Text & ", CD_MATERIAL, " & CStr(Codigo_Usuario) & ", " & CStr(Codigo_Usuario) & ", " & CME & ", '" & Replace(DSCME, "'", "''") & "', CD_TIPO_EMBALAGEM, CD_LOTE, NR_QUANTIDADE, " & _
                                                    Replace(CDbl(AL_ICMS), ",", ".") & ", " & Replace(CDbl(Al_PIS), ",", ".") & " , " & Replace(CDbl(Al_COFINS), ",", ".") & " , " & Replace(CDbl(AL_ICMS_Subst), ",", ".") & ", " & Replace(CDbl(MG_Subst), ",", ".") & ", PR_REDUCAO, AL_IPI, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, VL_DESCONTO, " & _
                                                    "     PR_DESCONTO, DS_UNIDADE, PR_COMISSAO, GETDATE() " & _
                                                    "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                                    "WHERE CD_USUARIO = " & CStr(Codigo_Usuario) & _
                                                    " AND CD_ITEM = " & Rst_Itens.Fields("CD_ITEM").Value)
                                End If

                                ' Each note item gets its own hash, keyed by note and item number.
                                Call GravarMD5(String.Format("CD_NOTA = {0} AND CD_ITEM = {1}", X_Nota, Item), "TBL_NOTAS_EMITIDAS_ITENS", "")

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Número de Série - Item " & Item & "."
                                Application.DoEvents()
                                ' Serial numbers are copied from the order's serial table for the
                                ' matching order item. CD_ITEM_NF links them to the renumbered
                                ' note item and NR_QUANTIDADE_ORDEM becomes their quantity. An
                                ' item with no serials inserts nothing.
                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS_NUMEROS_SERIE " & _
                                                "(CD_NOTA, " & _
                                                "           CD_ITEM, " & _
                                                "     CD_ITEM_NF, " & _
                                                "      CD_USUARIO, " & _
                                                "    CD_USUARIOAT, " & _
                                                "      CD_MATERIAL, " & _
                                                "    DS_MATERIAL, " & _
                                                "     DS_UNIDADE, " & _
                                                "     DS_NR_SERIE, " & _
                                                "          DS_OBS, " & _
                                                "    NR_QUANTIDADE) " & _
                                                "SELECT " & _
                                                "                                            " & X_Nota & ", CD_ITEM, " & CStr(Item) & ", " & CStr(Codigo_Usuario) & ", " & CStr(Codigo_Usuario) & ", CD_MATERIAL, " & _
                                                "DS_MATERIAL, DS_UNIDADE, DS_NR_SERIE, DS_OBS, NR_QUANTIDADE_ORDEM " & _
                                                "FROM DBO.TBL_ORDEM_SERVICO_NUMEROS_SERIE " & _
                                                "WHERE CD_ORDEM = " & lbl_Cod.Text & _
                                                " AND CD_ITEM_ORDEM = " & Rst_Itens.Fields("CD_ITEM").Value)

                                ' The counter advances only after a goods item and its serials are
                                ' written, so note item numbers stay consecutive.
                                Item = Item + 1
                            End If


                            ' Runs once per distinct order number in the sorted rows. It sets the
                            ' order's status to 2, adds the form's discount to the note's
                            ' VL_DESCONTO, and appends the number to DS_OBS. For order 123 the
                            ' observation ends with "Ordem de Serviço Nr.  123 ".
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then
                                If X_Num_Os <> .Fields("CD_IMPORTACAO").Value.ToString Then

                                    X_Num_Os = .Fields("CD_IMPORTACAO").Value

                                    frm_Principal.st_Status.Text = "Atualizando Status da Ordem de Serviço."
                                    Application.DoEvents()
                                    CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & X_Num_Os)
                                    Call GravarMD5(String.Format("CD_ORDEM = {0}", X_Num_Os), "TBL_ORDEM_SERVICO", "")

                                    ' CDbl on a non-numeric discount text raises an exception,
                                    ' which is caught below and rolls back the whole note.
                                    If CDbl(txt_VlDesconto.Text) > 0 Then
                                        frm_Principal.st_Status.Text = "Atualizando Valor do Desconto."
                                        Application.DoEvents()
                                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_DESCONTO = VL_DESCONTO + " & Replace(CDbl(txt_VlDesconto.Text), ",", ".") & " WHERE CD_NOTA = " & X_Nota)
                                    End If

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                    Application.DoEvents()
                                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = DS_OBS + ' " & X_Num_Os & " ' WHERE CD_NOTA = " & X_Nota)

                                End If
                            End If

                            Application.DoEvents()

                            .MoveNext()
                        End While
                        Call GravarMD5(String.Format("CD_NOTA = {0}", X_Nota), "TBL_NOTAS_EMITIDAS", "")
                    End If
                    .Close()
                End With
                Rst_Itens = Nothing
                Rst_RF = Nothing
            End If

            ' If the commit fails, the routine leaves without running the procedures below or
            ' opening the note.
            If Not Transacao_Finalizar(Me) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Rateios."
            Application.DoEvents()
            ' The cost-sharing and total procedures run after the commit, outside the transaction,
            ' first for the new note and then for the current Codigo_Pesquisado value.
            CnBanco.Execute("EXEC SP_RATEIO_CUSTO_NOTAS_EMITIDAS " & X_Nota)
            CnBanco.Execute("EXEC SP_TOTAL_NOTAS_EMITIDAS " & X_Nota)
            CnBanco.Execute("EXEC SP_RATEIO_CUSTO_NOTAS_EMITIDAS " & CStr(Codigo_Pesquisado))
            CnBanco.Execute("EXEC SP_TOTAL_NOTAS_EMITIDAS " & CStr(Codigo_Pesquisado))

            Call Loading_Fim()

            ' Fim Gerar Itens para Notas de Entrada
            Codigo_Pesquisado = CLng(lbl_Cod.Text)
            Call Localizar()
            MsgBox("LANÇAMENTO DE GERADO COM SUCESSO!" & vbNewLine & _
                   "Código de Lançamento Número: " & X_Nota, MsgBoxStyle.Information, My.Application.Info.Title)

            ' Chamar Inclusão de Outras Notas
            Codigo_Pesquisado = CLng(X_Nota)

            X_Nota = String.Empty
            X_Num_Os = String.Empty

            If Codigo_Pesquisado > 0 Then
                frm_Nome = "CHAMOU_CADASTRO"
                ' Disposing the existing instance makes the form's default instance be recreated,
                ' so frm_Outras_Notas loads afresh with the new Codigo_Pesquisado.
                If Not frm_Outras_Notas.IsDisposed Then frm_Outras_Notas.Dispose()
                Call CentraMDIFilho(frm_Principal, frm_Outras_Notas, 0)
            End If
            ' Fim Chamar Inclusão de Outras Notas

        Catch ex As Exception
            ' An exception can be raised before Transacao_Iniciar runs or after the commit, so the
            ' cancel is itself guarded and any failure it raises is ignored.
            Try
                Call Transacao_Cancelar(Me)
            Catch

            End Try
            ' The message includes the method name so the error log shows which routine failed.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
