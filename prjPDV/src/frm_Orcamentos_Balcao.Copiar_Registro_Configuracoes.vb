' Holds the counter quote form's routines that duplicate the loaded quote and load user and
' company settings into form-level fields. Copiar_Registro first checks that a quote is loaded,
' that its status allows copying, and the client check, then asks the user to confirm. It then
' copies the header, each product line and each service line with INSERT ... SELECT statements
' from the source key in lbl_Cod to the new key kept in Codigo_Pesquisado, and recomputes
' promotion data for every product. After that it applies the tax rules, runs the totals procedure
' and calls GravarMD5 on the three tables. All database work shares the CnBanco connection, and
' progress text goes to the main form's status bar.
Imports Mivorio.Empresarial.DBO

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the quote shown on the form into a new quote owned by the current user and reloads
    ''' the form when done. The validations run before the confirmation prompt, so the user is only
    ''' asked once copying is allowed. The header must be inserted first, because its returned key
    ''' is written into every item and service row. The totals and the GravarMD5 calls run last,
    ''' after all child rows exist.
    ''' </summary>
    Private Sub Copiar_Registro()
        Try

            ' lbl_Cod holds the key of the quote to copy and is pasted straight into every WHERE
            ' clause below, so anything non-numeric stops here before any SQL is built.
            If IsNumeric(lbl_Cod.Text) = False Then
                MsgBox("Nenhum Registro Carregado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The copy permission is looked up only when the status box holds a number. With an
            ' empty or non-numeric status the check is skipped and copying goes ahead.
            If IsNumeric(txt_Status_Situacao.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Permite Cópia."
                ' DoEvents lets the status bar repaint before the blocking database call that
                ' follows; the same pattern repeats before each later step.
                Application.DoEvents()
                ' Reads X_PERMITIR_COPIA for the current status code and converts it with CBool. A
                ' False result blocks the copy.
                If CBool(Busca_Campo_Tabela(Reflection.MethodInfo.GetCurrentMethod.Name, "", "X_PERMITIR_COPIA", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & txt_Status_Situacao.Text, "", "", False)) = False Then
                    MsgBox("Situação Atual do Lançamento não Permite Cópia.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            ' When this client check returns False the copy stops without any further message from
            ' this method.
            If Get_Entidade_Inativa(txt_Cliente.Text, Me.Name) = False Then Exit Sub
            If MsgBox("Confirma Copiar Registro Atual?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub



            ' The server date is fetched only when the cached login value is not a valid date. The
            ' copy uses it for the due date and as the reference date for promotions.
            If Not IsDate(Dt_Servidor_Login) Then
                Dt_Servidor_Login = CStr(Busca_DataHora_Servidor(1))
            End If

            frm_Principal.st_Status.Text = "Validando Status."
            Application.DoEvents()
            ' The new quote starts in status 1 unless a numeric default status is configured in
            ' Cod_Status_Padrao. The source quote's own status is not carried over.
            Dim Ln_Cod_Status As Long = 1
            If IsNumeric(Cod_Status_Padrao) Then
                Ln_Cod_Status = CLng(Cod_Status_Padrao)
            End If


            Dim STR_SQL As String

            ' An empty string here means "no due date". The header INSERT then writes NULL instead
            ' of a quoted literal.
            Dim Str_Data_Validade_Orcamentos As String = ""
            Dim p_DataServidor As Date
            Dim p_CodigoPromocao As String
            Dim p_DataInicioPromocao As String
            Dim p_DataFimPromocao As String

            ' When due-date checking is on, the due date is the server date plus
            ' Nr_Dias_Validar_Vencimento days. For example, with 15 days the result lands 15 days
            ' after the server date. It is then rewritten as a six-digit yyMMdd text that SQL
            ' Server reads as a date literal.
            If X_Validar_Vencimento = True Then
                If IsDate(Dt_Servidor_Login) = True Then
                    p_DataServidor = CDate(Dt_Servidor_Login)

                    ' AddDays returns a Date that is implicitly turned into text here. The next
                    ' line converts it back with CDate so that Format can apply the yyMMdd
                    ' pattern.
                    Str_Data_Validade_Orcamentos = p_DataServidor.AddDays(Nr_Dias_Validar_Vencimento)
                    Str_Data_Validade_Orcamentos = Format(CDate(Str_Data_Validade_Orcamentos), "yyMMdd")
                End If
            End If


            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Cabeçalho."
            Application.DoEvents()


            ' Builds a single-row INSERT ... SELECT that reads the source header and overrides
            ' several fields. Status and due date come from the values above, and both user
            ' columns get Codigo_Usuario. Both creation and update timestamps get GETDATE(),
            ' CD_ORIGEM_DADOS is fixed at 1, and CD_LANCAMENTO_ORIGEM records the source key.
            ' DT_EMISSAO + DATEDIFF(D, DT_EMISSAO, GETDATE()) moves the emission date to today
            ' while keeping its time of day. For example, an emission at 14:30 three days ago
            ' gives DATEDIFF = 3, so the result is today at 14:30. Totals are copied as they are
            ' and recalculated later.
            STR_SQL = "INSERT INTO DBO.TBL_ORCAMENTOS " &
                      "(CD_EMPRESA, " &
                      "CD_FILIAL, " &
                      "CD_STATUS, " &
                      "DT_VENCIMENTO, " &
                      "CD_OBRA, " &
                      "CD_VENDEDOR_INDICADOR, " &
                      "CD_ENTIDADE, " &
                      "CD_FORMA_PAGAMENTO, " &
                      "CD_CARTEIRA, " &
                      "CD_FRETE, " &
                      "CD_TRANSPORTADOR, " &
                      "CD_PRAZO_ENTREGA, " &
                      "CD_VENDEDOR, " &
                      "CD_USUARIO, " &
                      "CD_USUARIOAT, " &
                      "DS_IMPOSTOS, " &
                      "DS_CABECALHO, " &
                      "DS_OBS, " &
                      "DS_VALIDADE, " &
                      "DT_CADASTRO, " &
                      "DT_ATUALIZACAO, " &
                      "DT_EMISSAO, " &
                      "DT_ENTREGA, " &
                      "DS_ATENCAO, " &
                      "VL_TOTAL, " &
                      "NR_ITENS, " &
                      "DS_ENTIDADE_DIGITADA, " &
                      "VL_ICMS, " &
                      "VL_IPI, " &
                      "VL_SERVICOS, " &
                      "VL_MATERIAIS, " &
                      "VL_DESCONTO_ITENS, " &
                      "CD_ORIGEM_DADOS, " &
                      "CD_LANCAMENTO_ORIGEM," &
                      "DS_MD5_INTEGRIDADE, " &
                      "VL_DIFERIMENTO_IBS_MUNICIPAL," &
                      "VL_DIFERIMENTO_IBS_ESTADUAL," &
                      "VL_DIFERIMENTO_CBS" &
                      " )" &
                      "SELECT " &
                      "CD_EMPRESA, " &
                      "CD_FILIAL, " &
                      Ln_Cod_Status & ", " &
                      IIf(Trim(Str_Data_Validade_Orcamentos) <> "", "'" & Str_Data_Validade_Orcamentos & "'", "NULL") &
                      ", CD_OBRA, " &
                      "CD_VENDEDOR_INDICADOR, " &
                      "CD_ENTIDADE, " &
                      "CD_FORMA_PAGAMENTO, " &
                      "CD_CARTEIRA, " &
                      "CD_FRETE, " &
                      "CD_TRANSPORTADOR, " &
                      "CD_PRAZO_ENTREGA, " &
                      "CD_VENDEDOR, " &
                      "" & Codigo_Usuario & ", " &
                      "" & Codigo_Usuario & ", " &
                      "DS_IMPOSTOS, " &
                      "DS_CABECALHO, " &
                      "DS_OBS, " &
                      "DS_VALIDADE, " &
                      "GETDATE(),  " &
                      " GETDATE(),     " &
                      " DT_EMISSAO + DATEDIFF(D, DT_EMISSAO, GETDATE()), " &
                      "DT_ENTREGA, " &
                      "DS_ATENCAO, " &
                      "VL_TOTAL, " &
                      "NR_ITENS, " &
                      "DS_ENTIDADE_DIGITADA, " &
                      "VL_ICMS, " &
                      "VL_IPI, " &
                      "VL_SERVICOS, " &
                      "VL_MATERIAIS, " &
                      "VL_DESCONTO_ITENS, " &
                      "1, " &
                      "" & lbl_Cod.Text & "," &
                      "DS_MD5_INTEGRIDADE, " &
                      "VL_DIFERIMENTO_IBS_MUNICIPAL," &
                      "VL_DIFERIMENTO_IBS_ESTADUAL," &
                      "VL_DIFERIMENTO_CBS " &
                      " FROM DBO.TBL_ORCAMENTOS " & _
                      "WHERE (CD_ORCAMENTO = " & _
                      lbl_Cod.Text & _
                      ")"
            ' The value returned by Inserir is used as the new quote's CD_ORCAMENTO by every
            ' statement that follows, so it must be read before any child rows are copied.
            Codigo_Pesquisado = RepositorioBaseEmpresarial.ObterInstancia.Inserir(STR_SQL)

            ' CD_STATUS_SITUACAO is not in the header INSERT column list, so it is set only by
            ' this update, and only when Cd_Situacao holds a number.
            If IsNumeric(Cd_Situacao) Then
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Situação."
                Application.DoEvents()
                CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS " &
                                "SET CD_STATUS_SITUACAO = " & Cd_Situacao & " " &
                                "WHERE CD_ORCAMENTO = " & Codigo_Pesquisado)
            End If

            ' Called on the new header right after it is inserted. It is called again at the end,
            ' after the totals procedure has changed the row.
            GravarMD5($"CD_ORCAMENTO = {Codigo_Pesquisado}", "TBL_ORCAMENTOS", "")


            ' One client-side recordset is reused for the product pass and then the service pass.
            ' The client cursor makes RecordCount return the real row count, which the guards
            ' below rely on.
            Dim Rst_Regs = New ADODB.Recordset
            With Rst_Regs
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' The promotion values are reset before the loop, and again for every item, so one
            ' product's promotion can never leak into the next row.
            p_CodigoPromocao = String.Empty
            p_DataFimPromocao = String.Empty
            p_DataInicioPromocao = String.Empty

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Produtos."
            Application.DoEvents()
            'PRODUTOS

            With Rst_Regs
                ' Closes any earlier open state so that Abrir_RecordSet can reopen the same object
                ' with a new query.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                ' Only the row id, item number and material are read here. Each row is then copied
                ' on its own by CD_ID, so that promotion data can be recalculated per material.
                STR_SQL = "SELECT CD_ID, CD_ITEM, CD_MATERIAL FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & _
                lbl_Cod.Text

                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Regs, STR_SQL)

                STR_SQL = String.Empty

                ' When the source quote has no products, nothing is inserted and the items
                ' GravarMD5 call inside this block is skipped.
                If .RecordCount > 0 Then
                    ' Stored into X_PROMOCAO of the copied row: 1 when the material is on
                    ' promotion, 0 otherwise. Both branches below assign it on every pass.
                    Dim Cd_Promocao As Integer
                    Do While Not .EOF
                        ' Checks the material against the payment method in txt_FrPagto and the
                        ' server date. The code then reads X_Produto_Promocao and Promocao as this
                        ' call leaves them, so the copy reflects promotions valid today rather
                        ' than those stored on the source row.
                        Call Get_Produto_Promocao(Me, False,
                                                   .Fields("CD_MATERIAL").Value, txt_FrPagto.Text, Dt_Servidor_Login,
                                                   txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, False, Promocao)
                        ' Each promotion field is kept only if it has the right shape: a numeric
                        ' code and valid dates. Otherwise it stays empty and becomes NULL in the
                        ' INSERT, so a promotion with no valid code still gets X_PROMOCAO = 1 but
                        ' a NULL CD_NOME_PROMOCAO.
                        If X_Produto_Promocao = True Then
                            Cd_Promocao = 1
                            p_CodigoPromocao = String.Empty
                            p_DataFimPromocao = String.Empty
                            p_DataInicioPromocao = String.Empty
                            If IsNumeric(Promocao.CodigoPromocao) Then
                                p_CodigoPromocao = Promocao.CodigoPromocao
                            End If
                            If IsDate(Promocao.DataFim) Then
                                p_DataFimPromocao = Promocao.DataFim
                            End If
                            If IsDate(Promocao.DataInicio) Then
                                p_DataInicioPromocao = Promocao.DataInicio
                            End If
                        Else
                            Cd_Promocao = 0
                            p_CodigoPromocao = String.Empty
                            p_DataFimPromocao = String.Empty
                            p_DataInicioPromocao = String.Empty
                        End If



                        ' Copies one source item by CD_ID into the new quote and keeps its item
                        ' number, prices, taxes and discounts. It replaces the quote key, both
                        ' user columns and both timestamps, and sets the promotion flag, code and
                        ' dates from the values computed above. The promotion dates are sent as
                        ' text with CONVERT style 103, which SQL Server parses as day/month/year.
                        ' A day-first text such as 05/03 is therefore read as the 5th of March,
                        ' not May 3rd.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ORCAMENTOS_ITENS " &
                                        "(CD_ORCAMENTO, " &
                                        "         CD_ITEM, " &
                                        "CD_CME, " &
                                        "DS_CME, " &
                                        "CD_MATERIAL, " &
                                        "    CD_USUARIO, " &
                                        "            CD_USUARIOAT, " &
                                        "      DS_MATERIAL, " &
                                        "DS_UNIDADE, " &
                                        "CD_DEPARTAMENTO, " &
                                        "CD_SUBDEPARTAMENTO, " &
                                        "DT_CADASTRO, " &
                                        "DT_ATUALIZACAO, " &
                                        "NR_QUANTIDADE, " &
                                        "VL_UNITARIO, " &
                                        "VL_TOTAL, " &
                                        "AL_IPI, " &
                                        "AL_ICMS, " &
                                        "VL_IPI, " &
                                        "VL_ICMS, " &
                                        "DS_MOTIVO_VL_UNITARIO, " &
                                        "CD_LOTE, " &
                                        "VL_DESCONTO," &
                                        "PR_DESCONTO," &
                                        "VL_ACRESCIMO," &
                                        "PR_ACRESCIMO," &
                                        "DS_MD5_INTEGRIDADE ," &
                                        "DS_OBS, " &
                                        "    X_PROMOCAO, " &
                                        "           CD_TABELA_PRECO, " &
                                        "VL_OUTRAS, " &
                                        "VL_FRETE, " &
                                        "X_CANCELADO, " &
                                        "X_ALTEROU_DADO_BANCO, " &
                                        "Al_ICMS_SUBST, " &
                                        "AL_MARGEM_SUBST, " &
                                        "AL_PIS, " &
                                        "AL_COFINS, " &
                                        "VL_BASE_ICMS, " &
                                        "VL_BASE_ICMS_SUBST, " &
                                        "VL_ICMS_SUBST, " &
                                        "VL_BASE_IPI, " &
                                        "Vl_PIS, " &
                                        "Vl_COFINS, " &
                                        "VL_BASE_PIS, " &
                                        "VL_BASE_COFINS, " &
                                        "AL_ICMS_ANTIGA, " &
                                        "VL_SEGURO, " &
                                        "PR_REDUCAO, " &
                                        "PR_REDUCAO_ST, " &
                                        "PR_COMISSAO, " &
                                        "VL_COMISSAO, " &
                                        "VL_PRE_EMPREGO, " &
                                        "VL_MARGEM_CALCULADA, " &
                                        "PR_MARGEM_CALCULADA, " &
                                        "PR_LUCRO_CALCULADO, " &
                                        "VL_UNITARIO_LIQUIDO, " &
                                        "VL_TOTAL_LIQUIDO, " &
                                        "CD_VENDEDOR, " &
                                        "CD_ALMOXARIFADO, " &
                                        "NR_INDICADOR_DESCONTO, " &
                                        "NR_SITTRIBUTARIA_ECF, " &
                                        "CD_NOME_PROMOCAO, " &
                                        "DT_INICIO_PROMOCAO, " &
                                        "DT_FIM_PROMOCAO," &
                                        "AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL," &
                                        "AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL," &
                                        "AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS" &
                                        ")" &
                                        "SELECT " &
                                        "                            " & Codigo_Pesquisado & ", " &
                                        "CD_ITEM, " &
                                                "CD_CME, " &
                                                "DS_CME, " &
                                                "CD_MATERIAL, " &
                                                "" & Codigo_Usuario & ", " &
                                                "" & Codigo_Usuario & ", " &
                                                "DS_MATERIAL, " &
                                                "DS_UNIDADE, " &
                                                "CD_DEPARTAMENTO, " &
                                                "CD_SUBDEPARTAMENTO, " &
                                                "GETDATE(),  " &
                                                 " GETDATE(),     " &
                                                "NR_QUANTIDADE, " &
                                                "VL_UNITARIO, " &
                                                "VL_TOTAL, " &
                                                "AL_IPI, " &
                                                "AL_ICMS, " &
                                                "VL_IPI, " &
                                                "VL_ICMS, " &
                                                "DS_MOTIVO_VL_UNITARIO, " &
                                                "CD_LOTE, " &
                                                "VL_DESCONTO," &
                                                "PR_DESCONTO," &
                                                "VL_ACRESCIMO," &
                                                "PR_ACRESCIMO," &
                                                "DS_MD5_INTEGRIDADE , " &
                                                "DS_OBS, " &
                                                "" & Cd_Promocao & ", " &
                                                "CD_TABELA_PRECO, " &
                                                "VL_OUTRAS, " &
                                                "VL_FRETE, " &
                                                "X_CANCELADO, " &
                                                "X_ALTEROU_DADO_BANCO, " &
                                                "Al_ICMS_SUBST, " &
                                                "AL_MARGEM_SUBST, " &
                                                "AL_PIS, " &
                                                "AL_COFINS, " &
                                                "VL_BASE_ICMS, " &
                                                "VL_BASE_ICMS_SUBST, " &
                                                "VL_ICMS_SUBST, " &
                                                "VL_BASE_IPI, " &
                                                "Vl_PIS, " &
                                                "Vl_COFINS, " &
                                                "VL_BASE_PIS, " &
                                                "VL_BASE_COFINS, " &
                                                "AL_ICMS_ANTIGA, " &
                                                "VL_SEGURO, " &
                                                "PR_REDUCAO, " &
                                                "PR_REDUCAO_ST, " &
                                                "PR_COMISSAO, " &
                                                "VL_COMISSAO, " &
                                                "VL_PRE_EMPREGO, " &
                                                "VL_MARGEM_CALCULADA, " &
                                                "PR_MARGEM_CALCULADA, " &
                                                "PR_LUCRO_CALCULADO, " &
                                                "VL_UNITARIO_LIQUIDO, " &
                                                "VL_TOTAL_LIQUIDO, " &
                                                "CD_VENDEDOR, " &
                                                "CD_ALMOXARIFADO, " &
                                                "NR_INDICADOR_DESCONTO, " &
                                                "NR_SITTRIBUTARIA_ECF," &
                                  IIf(Trim(p_CodigoPromocao) <> "", p_CodigoPromocao, "NULL") & ", " &
                                  IIf(Trim(p_DataInicioPromocao) <> "", "CONVERT(DATETIME,'" & p_DataInicioPromocao & "', 103)", "NULL") & "," &
                                  IIf(Trim(p_DataFimPromocao) <> "", "CONVERT(DATETIME,'" & p_DataFimPromocao & "', 103)", "NULL") & ", " &
                                  "AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL," &
                                                "AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL," &
                                                "AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS" &
                                  " FROM DBO.TBL_ORCAMENTOS_ITENS WITH (NOLOCK) " & _
                                        "WHERE (CD_ID = " & _
                                        .Fields("CD_ID").Value & _
                                        ")")
                        ' Runs once for each copied product, with the new quote key, that
                        ' product's item number and the "ORCAMENTO_ITEM" tag. It must run after
                        ' the INSERT for that row.
                        Atualiza_Registro_D4(Codigo_Pesquisado, CStr(Rst_Regs.Fields("CD_ITEM").Value), "ORCAMENTO_ITEM", False, 0)
                        .MoveNext()
                    Loop
                    ' Runs only when txt_Codigo holds a number, and uses that value as the filter
                    ' for the items table.
                    If IsNumeric(txt_Codigo.Text) Then
                        GravarMD5($"CD_ORCAMENTO = {txt_Codigo.Text}", "TBL_ORCAMENTOS_ITENS", "")
                    End If
                End If
            End With

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Serviços."
            Application.DoEvents()
            'SERVIÇOS
            With Rst_Regs
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                ' Services are read with all columns, but only CD_ITEM is used to drive the loop.
                ' The actual copy selects by source quote plus item number, and services get no
                ' promotion handling.
                STR_SQL = "SELECT * FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = " & _
                lbl_Cod.Text

                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Regs, STR_SQL)

                STR_SQL = String.Empty

                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' Copies the service row with the same item number into the new quote,
                        ' keeping its values, ISS, discount and DS_MD5_INTEGRIDADE. It replaces
                        ' the quote key, both user columns and both timestamps. If several source
                        ' services share one CD_ITEM, this statement copies all of them on each
                        ' pass.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ORCAMENTOS_SERVICOS " &
                                        "(CD_ORCAMENTO, " &
                                        "         CD_ITEM,DS_MD5_INTEGRIDADE, " &
                                        "CD_CME, " &
                                        "DS_CME, " &
                                        "CD_SERVICO, " &
                                        "DS_SERVICO, " &
                                        "DS_UNIDADE, " &
                                        "    CD_USUARIO, " &
                                        "            CD_USUARIOAT, " &
                                        "      CD_VENDEDOR, " &
                                        "NR_QUANTIDADE, " &
                                        "VL_UNITARIO, " &
                                        "VL_TOTAL, " &
                                        "AL_ISS, " &
                                        "VL_ISS, " &
                                        "DT_CADASTRO, " &
                                        "DT_ATUALIZACAO, " &
                                        "DS_OBS, " &
                                        "VL_DESCONTO," &
                                        "PR_DESCONTO" &
                                        ")" &
                                        "SELECT " &
                                        "                               " & Codigo_Pesquisado & ", " &
                                        "CD_ITEM,DS_MD5_INTEGRIDADE, " &
                                                "CD_CME, " &
                                                "DS_CME, " &
                                                "CD_SERVICO, " &
                                                "DS_SERVICO, " &
                                                "DS_UNIDADE, " &
                                                "" & Codigo_Usuario & ", " &
                                                "" & Codigo_Usuario & ", " &
                                                "CD_VENDEDOR, " &
                                                "NR_QUANTIDADE, " &
                                                "VL_UNITARIO, " &
                                                "VL_TOTAL, " &
                                                "AL_ISS, " &
                                                "VL_ISS, " &
                                                "GETDATE(),  " &
                                                 " GETDATE(),     " &
                                                "DS_OBS, " &
                                                "VL_DESCONTO," &
                                                "PR_DESCONTO" &
                                                " FROM DBO.TBL_ORCAMENTOS_SERVICOS " &
                                        "WHERE (CD_ORCAMENTO = " & _
                                        lbl_Cod.Text & ") AND (" &
                                        "CD_ITEM = " & _
                                        .Fields("CD_ITEM").Value & _
                                        ")")
                        ' Same per-row call as for products, tagged "ORCAMENTO_SERVICO", for each
                        ' copied service.
                        Atualiza_Registro_D4(Codigo_Pesquisado, CStr(Rst_Regs.Fields("CD_ITEM").Value), "ORCAMENTO_SERVICO", False, 0)
                        .MoveNext()
                    Loop
                End If
            End With


            ' Tax rules are applied to the new quote only after every product and service row
            ' exists, and before the totals are recomputed.
            Verifica_Regra_Impostos(Me, CStr(Codigo_Pesquisado), 5)

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais."
            Application.DoEvents()
            ' The totals procedure receives the new key once all child rows and the tax
            ' adjustments are in place, so the header totals copied earlier get refreshed from the
            ' new rows.
            CnBanco.Execute("SP_TOTAL_ORCAMENTOS " & Codigo_Pesquisado)


            ' The final GravarMD5 calls cover the header, items and services of the new quote
            ' after every change above, which is why they come after the totals procedure.
            GravarMD5($"CD_ORCAMENTO = {Codigo_Pesquisado}", "TBL_ORCAMENTOS", "")
            GravarMD5($"CD_ORCAMENTO = {Codigo_Pesquisado}", "TBL_ORCAMENTOS_ITENS", "")
            GravarMD5($"CD_ORCAMENTO = {Codigo_Pesquisado}", "TBL_ORCAMENTOS_SERVICOS", "")


            ' The recordset is always open at this point, because the service pass reopened it
            ' just before.
            Rst_Regs.Close()
            Rst_Regs = Nothing
            MsgBox("Cópia Efetuada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)

            ' Localizar runs only after the success message, so the form reloads data once the
            ' whole copy has finished.
            Me.Localizar()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Any exception from any step ends up here and is passed to Trata_Erros with the
            ' method name. The status bar keeps the last progress text that was shown.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads three user permissions for Codigo_Usuario into form-level fields: whether quote values
    ''' may be changed, the maximum output discount, and whether item discounts are allowed. It
    ''' expects exactly one user row. With no row, reading Fields at EOF raises an ADO error, which
    ''' is routed to Trata_Erros and leaves the fields unchanged.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Usuario()
        Try
            Dim Rst_Regs = New ADODB.Recordset
            With Rst_Regs
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Dim STR_SQL As String
                STR_SQL = "SELECT X_ALTERA_VALOR_ORCAMENTO, PR_MAXIMO_DESCONTO_SAIDAS, X_PERMITIR_DESCONTO_ITEM FROM DBO.TBL_USUARIOS WHERE CD_CODUSUARIO = " & Codigo_Usuario

                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Regs, STR_SQL)

                STR_SQL = String.Empty

                ' These are plain assignments from the field values, with no conversion or null
                ' handling, so the field types decide what is stored.
                X_Altera_Valor_Orcamento = .Fields("X_ALTERA_VALOR_ORCAMENTO").Value
                Pr_Maximo_Desconto_Usuario = .Fields("PR_MAXIMO_DESCONTO_SAIDAS").Value
                X_Permitir_Desconto_Item = .Fields("X_PERMITIR_DESCONTO_ITEM").Value
                .Close()

                Rst_Regs = Nothing
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads company flags for Codigo_Empresa and stores them as integer switches. A column equal
    ''' to True gives 1, and False gives 0. Like the user loader, it assumes that the company row
    ''' exists.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Empresa()
        Try
            ' The status text shown here is left in place after the load, since this method never
            ' resets it.
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Empresa."
            Application.DoEvents()

            Dim Rst_Regs = New ADODB.Recordset
            With Rst_Regs
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Dim STR_SQL As String
                STR_SQL = "SELECT X_USA_CONTROLE_LOTES, X_USA_CONTROLE_ALMOXARIFADO, X_USA_TIPO_EMBALAGEM, X_NATUREZA_ESTOQUE_USUARIO FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Codigo_Empresa

                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Regs, STR_SQL)

                STR_SQL = String.Empty
                ' The boolean column is mapped to 1 or 0 rather than stored as it is, so
                ' Usa_Tipo_Embalagem holds an integer switch.
                If .Fields("X_USA_TIPO_EMBALAGEM").Value = True Then
                    Usa_Tipo_Embalagem = 1
                Else
                    Usa_Tipo_Embalagem = 0
                End If

                ' Same 1/0 mapping for almoxarifado control, stored in
                ' Usa_Controle_por_Almoxarifado.
                If .Fields("X_USA_CONTROLE_ALMOXARIFADO").Value = True Then
                    Usa_Controle_por_Almoxarifado = 1
                Else
                    Usa_Controle_por_Almoxarifado = 0
                End If
                .Close()

                Rst_Regs = Nothing
            End With

        Catch ex As Exception
            ' Errors from the query or from reading the fields are reported through Trata_Erros.
            ' Whatever values the switches held before the failure stay as they were.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
