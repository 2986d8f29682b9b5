' Builds a return invoice from the service order shown on the form and opens it in the other-notes
' screen. After checking the seller, the customer, pending credit and that no invoice already
' points at the order, it copies the order items into the per-user table TMP_IMPORTAR_LANCAMENTOS.
' It then reads the series, date and IE settings, opens a transaction and writes the header to
' TBL_NOTAS_EMITIDAS. Next it walks the copied rows in CD_IMPORTACAO order, picking a CME for each
' product and writing the item and its serial numbers. The work is committed before the
' cost-sharing and total procedures run. One CME value and one set of tax rates are kept in locals
' and carry from row to row, so each lookup runs only while the CME is still not numeric.
Imports ADODB

Partial Public Class frm_Ordem_Servico

    ''' <summary>
    ''' Every early exit returns without a message of its own except where a MsgBox is shown. Any
    ''' exception in the body lands in the Catch at the end, which rolls back whatever transaction
    ''' may be open and reports the error.
    ''' </summary>
    Private Sub Gera_Nota_Devolucao_Outras_NF()

        Try
            Dim st_Sql As String

            ' Series code from the service-order configuration. It is placed unquoted in the
            ' header INSERT, so it must pass IsNumeric first.
            Dim Cod_Serie As String

            Dim Cod_Tipo_embalagem As String
            Dim Alq_ICMS As String
            Dim Alq_ICMS_Subst As String

            ' Tax-grid result for the current product. Only row 0 of table 0 is read, and only
            ' when that row exists.
            Dim cds_Grade_Tributaria As DataSet
            Dim st_UF_Empresa As String
            Dim st_UF_Cliente As String

            Dim Pr_Reducao_Base_ICMS_Item As String
            Dim Al_Margem As String

            ' Declared as Object because Get_IE_ST_Entidade can hand back DBNull, which the header
            ' INSERT turns into SQL NULL instead of a quoted string.
            Dim st_IE_ST_Cliente_Cabecalho As Object

            Dim st_Cod_Importacao As String

            Dim St_Data As String
            Dim St_hora As String

            Dim Cod_NF As String

            ' Item number written to the invoice. It starts at 1 and grows only after a product
            ' row (X_SERVICO false) is written, so service rows never use a number.
            Dim I As Int32

            ' Resolved CME code and description. They are not reset inside the loop, so once a
            ' product resolves them, every later product reuses the same pair.
            Dim Cod_CME_Saida As String

            Dim Des_CME_Saida As String
            ' Last CD_IMPORTACAO handled. Because the rows come ordered by CD_IMPORTACAO,
            ' comparing against it runs the order-status, discount and observation updates once
            ' per distinct value.
            Dim st_Cod_Importacao_Anterior As String

            Dim rs_Tipo_Documento As ADODB.Recordset

            Dim st_Tipo_Doc_Devolucao As String

            Dim rs_Itens1 As ADODB.Recordset
            Dim rs_CFOP_UF As ADODB.Recordset

            st_Sql = ""

            ' With no saved order code there is nothing to copy, because every query below filters
            ' by lbl_Cod.
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            ' When btn_Editar is disabled the order is saved with Gravar(0) and reloaded.
            ' Codigo_Pesquisado has to be set before Localizar, the same order used again after
            ' the invoice is created.
            If btn_Editar.Enabled = False Then
                Gravar(0)
                Variaveis.Codigo_Pesquisado = CLng(lbl_Cod.Text)
                Localizar()
            End If

            ' Both required fields are flagged on the ErrorProvider before the single check below,
            ' so the user sees every missing field at once rather than one per attempt.
            If IsNumeric(txt_Vendedor.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Para Gerar Nota Fiscal o Código do Vendedor é Obrigatório.")
            End If

            If IsNumeric(txt_Cliente.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Para Gerar Nota Fiscal o Código do Cliente é Obrigatório.")
            End If

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' The credit check runs only when both flags are on. If the customer has open
            ' receivables with VL_SALDO > 0, the user must answer Yes and the authorisation form
            ' must leave X_Autorizou_Credito true. Any other outcome leaves before the wait
            ' indicator starts.
            If X_Valida_Pendencia_Financeira_NF = True Then
                If X_Exibir_Pendecia_Financeira = True Then
                    If Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True) = True Then
                        If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            Variaveis.frm_Chamou = Me.Name
                            Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            If Variaveis.X_Autorizou_Credito = False Then
                                Exit Sub
                            End If
                        Else
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' The wait indicator starts here, and the validation exits that follow call
            ' Loading_Fim before they return.
            Loading_Inicia()

            ' These rate strings start at "0" so that CDbl in the item INSERT has a number even
            ' when the first product finds no tax-grid row.
            Alq_ICMS = 0
            Cod_Tipo_embalagem = 0
            Pr_Reducao_Base_ICMS_Item = 0
            Alq_ICMS_Subst = 0
            Al_Margem = 0
            st_Cod_Importacao_Anterior = 0

            ' The customer's state is compared with the company's state from the main form to
            ' choose between the same-state and other-state CME columns of the product.
            st_UF_Cliente = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "DS_UF", "DBO.SEL_CLIENTES", "CD_ENTIDADE = " & txt_Cliente.Text, "", "", False)

            st_UF_Empresa = frm_Principal.st_UF.Text

            st_Tipo_Doc_Devolucao = ""

            Cod_CME_Saida = ""
            Des_CME_Saida = ""
            ' Set to empty so that the first numeric CD_IMPORTACAO always counts as a change and
            ' triggers the order updates.
            st_Cod_Importacao_Anterior = ""

            frm_Principal.st_Status.Text = "Aguarde... Verificando Vinculo da Ordem de Serviço com Outra Nota Fiscal."
            Application.DoEvents()

            ' An order may back only one invoice. Any numeric CD_NOTA already linked through
            ' CD_ORDEM_SERVICO stops the process and shows that number.
            Cod_NF = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_NOTA", "TBL_NOTAS_EMITIDAS", "CD_ORDEM_SERVICO = " & lbl_Cod.Text, "", "", False)

            If IsNumeric(Cod_NF) = True Then

                MsgBox("Ordem de Serviço já Lançada no Lançamento de Outras Notas Nr: " & Cod_NF, vbExclamation, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub

            End If

            ' vbDefaultButton2 makes No the default, so pressing Enter cancels the generation.
            If MsgBox("Confirma Gerar Nota Fiscal de Devolução da Ordem de Serviço Nr: " & lbl_Cod.Text & "?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                Loading_Fim()
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            ' The work table is shared by all users and keyed by CD_USUARIO. Clearing this user's
            ' rows first keeps rows from an earlier run out of the item loop and of the per-item
            ' lookups.
            st_Sql = "DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario
            ConexaoBd.CnBanco.Execute(st_Sql)

            frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
            Application.DoEvents()

            ' The count reads the base item table, while the copy below reads the view
            ' SEL_ORDEM_SERVICO_ITENS.
            If Busca_Count("TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM = " & lbl_Cod.Text) > 0 Then

                ' The order code is written both as CD_LANCAMENTO and, through CD_ORDEM, as
                ' CD_IMPORTACAO. The loop later uses CD_IMPORTACAO as the order number when it
                ' updates TBL_ORDEM_SERVICO.
                st_Sql = "INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                        "(CD_LANCAMENTO, " & _
                                        "      CD_ITEM, " & _
                                        "CD_MATERIAL, " & _
                                        "    CD_USUARIO, " & _
                                        "        NR_QUANTIDADE, " & _
                                        "VL_UNITARIO, " & _
                                        "VL_TOTAL, " & _
                                        "DS_MATERIAL, " & _
                                        "DS_UNIDADE, " & _
                                        "VL_DESCONTO, " & _
                                        "PR_DESCONTO, " & _
                                        "PR_COMISSAO, " & _
                                        "AL_IPI, " & _
                                        "CD_IMPORTACAO, " & _
                                        "DS_OBS)" & _
                              "SELECT                                " & lbl_Cod.Text & ", " & _
                                                        "CD_ITEM, " & _
                                                     "CD_MATERIAL, " & _
                                     Codigo_Usuario & ", " & _
                                                 "NR_QUANTIDADE, " & _
                                                    "VL_UNITARIO, " & _
                                                      "VL_TOTAL, " & _
                                                   "DS_MATERIAL, " & _
                                                     "DS_UNIDADE, " & _
                                                    "VL_DESCONTO, " & _
                                                    "PR_DESCONTO, " & _
                                                    "PR_COMISSAO, " & _
                                                         "AL_IPI, " & _
                                                         "CD_ORDEM, " & _
                                                        "     DS_OBS " & _
                                                   "FROM DBO.SEL_ORDEM_SERVICO_ITENS " & _
                                                  "WHERE CD_ORDEM = " & lbl_Cod.Text

                ConexaoBd.CnBanco.Execute(st_Sql)

            Else
                ' An order with no rows in TBL_ORDEM_SERVICO_ITENS cannot produce an invoice, and
                ' no transaction has started yet, so leaving needs no rollback.
                MsgBox("Nenhum Produto foi Informado na Ordem de Serviço Atual!" & vbNewLine & _
                       "Impossível Gerar Nota Fiscal.", vbExclamation, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Produtos / Serviços da OS."
            Application.DoEvents()

            ' The temp table is counted again because it was filled from the view rather than from
            ' the table counted above. Zero copied rows ends the process the same way.
            If Busca_Count("TMP_IMPORTAR_LANCAMENTOS", "CD_USUARIO = " & Codigo_Usuario) <= 0 Then
                MsgBox("Nenhum Produto / Serviço Informado na Ordem de Serviço Atual!" & vbNewLine & _
                       "Nota Fiscal não pode ser Gerada.", vbExclamation, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If


            frm_Principal.st_Status.Text = "Aguarde... Buscando Série NF/NF-e."
            Application.DoEvents()

            ' The series is read per company and branch from TBL_CONFIGURACOES_ORDEM_SERVICO. A
            ' non-numeric result stops the process and points to the configuration menu.
            Cod_Serie = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_SERIE_PADRAO_NF", "TBL_CONFIGURACOES_ORDEM_SERVICO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            If IsNumeric(Cod_Serie) = False Then
                MsgBox("Nota Fiscal não pode ser Gerada!" & vbNewLine & _
                           "Não Existe Nenhuma Série para NF/NF-e Cadastrado. Verifique as Configurações de Ordem de Serviço." & vbNewLine & _
                           "[Menu / Faturamento / Ordem de Serviço / Configurações]", vbExclamation, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            'TIPO DE DOCUMENTO DE DEVOLUÇÃO
            If IsNumeric(Cod_Tipo_Doc_Devolucao) = False Then
                ' Cod_Tipo_Doc_Devolucao is not declared in this method. It is used unquoted as
                ' the header's CD_TIPODOCUMENTO and again to look up the document type's default
                ' CME, so it must be numeric.
                MsgBox("Nota Fiscal não pode ser Gerada!" & vbNewLine & _
                       "Tipo de Documento de Devolução não Configurado. Verifique as Configurações de Ordem de Serviço." & vbNewLine & _
                       "[Menu / Faturamento / Ordem de Serviço / Configurações]", vbExclamation, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Atualiza Data Saída NF."
            Application.DoEvents()

            ' When the branch flag X_DATA_HORA_SAIDA_NF is true, the departure date (server date
            ' as yyMMdd) and time are filled in. Otherwise both stay empty and the header INSERT
            ' writes NULL for DT_SAIDA and HR_SAIDA.
            If CBool(Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "X_DATA_HORA_SAIDA_NF", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)) = True Then
                St_Data = Format(Busca_DataHora_Servidor(1), "yyMMdd")
                St_hora = Busca_DataHora_Servidor(3)
            Else
                St_Data = ""
                St_hora = ""
            End If

            ' Runs before any transaction starts and before the temp rows are read by the item
            ' loop.
            Ajusta_NrItens()

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Nota Fiscal."
            Application.DoEvents()

            ' The customer's IE ST is read before the transaction so that the header INSERT can
            ' embed it directly.
            st_IE_ST_Cliente_Cabecalho = Get_IE_ST_Entidade(txt_Cliente.Text, Codigo_Empresa, Codigo_Filial, Me)

            ' Every write from the header INSERT to Transacao_Finalizar belongs to this
            ' transaction. If it cannot start, the method leaves before writing anything.
            If Transacao_Iniciar(Me) = False Then
                Exit Sub
            End If

            ' The header is written with literal status 1 and freight 1, the customer, the order,
            ' the wallet and the payment form. CONVERT style 112 gives an 8-character yyyymmdd
            ' string, so SUBSTRING 1..10 keeps it whole. Quotes in the observation are doubled,
            ' and the text ends with " - Ordem de Serviço Nr. ", to which the loop later appends
            ' the order code.
            st_Sql = "INSERT INTO DBO.TBL_NOTAS_EMITIDAS " & _
                                    "(    CD_EMPRESA,             " & _
                                    "CD_FILIAL,             " & _
                                    "CD_TIPODOCUMENTO,               " & _
                                    "CD_ENTIDADE,              " & _
                                    "CD_STATUS,    " & _
                                    "CD_ORDEM_SERVICO,        " & _
                                    "CD_CARTEIRA,                  " & _
                                    "CD_FORMA_PAGAMENTO,      " & _
                                    "CD_FRETE,    " & _
                                    "CD_VENDEDOR,                  " & _
                                    "CD_USUARIO,             " & _
                                    "CD_USUARIOAT,           " & _
                                    "DT_SAIDA,                                                        " & _
                                    "HR_SAIDA,                                                        " & _
                                    "CD_SERIE_NF,      " & _
                                    "DT_EMISSAO,                                         " & _
                                    "DT_LANCAMENTO,                                      " & _
                                    "DT_CADASTRO, " & _
                                    "DT_ATUALIZACAO,  " & _
                                    "NR_IE_ST,                                                       " & _
                                    "DS_OBS)" & _
                           "VALUES                             " & _
                                    "(" & Codigo_Empresa & ", " & _
                                           Codigo_Filial & ", " & _
                                           Cod_Tipo_Doc_Devolucao & ", " & _
                                           txt_Cliente.Text & ", " & _
                                            " 1,        " & _
                                           lbl_Cod.Text & ", " & _
                                            CLng(txt_Carteira.Text) & ", " & _
                                            CLng(txt_FrPagto.Text) & ", " & _
                                            "1,       " & _
                                           txt_Vendedor.Text & ", " & _
                                           Codigo_Usuario & ", " & _
                                           Codigo_Usuario & ", " & _
                               IIf(Trim(St_Data) <> "", "'" & St_Data & "'", "NULL") & ", " & _
                               IIf(Trim(St_hora) <> "", "'" & St_hora & "'", "NULL") & ", " & _
                                           Cod_Serie & ", " & _
                                           "SUBSTRING(CONVERT(VARCHAR, GETDATE(), 112), 1, 10), " & _
                                           "SUBSTRING(CONVERT(VARCHAR, GETDATE(), 112), 1, 10), " & _
                                           "GETDATE(), " & _
                                           "  GETDATE(),   " & _
                                           IIf(IsDBNull(st_IE_ST_Cliente_Cabecalho), "NULL", "'" & st_IE_ST_Cliente_Cabecalho & "'") & ", " & _
                                           "'" & Replace(txt_OBS.Text, "'", "''") & " - Ordem de Serviço Nr. " & "')"

            ConexaoBd.CnBanco.Execute(st_Sql)

            ' Busca_Identity must run right after the INSERT, on the same connection and inside
            ' the transaction, so that it returns the key of the header just written. That key
            ' then ties the items, serial numbers, updates and procedures to this header.
            Cod_NF = Busca_Identity("TBL_NOTAS_EMITIDAS")

            ' The header hash is written now and written again after the loop, because the loop
            ' changes VL_DESCONTO and DS_OBS on this row.
            GravarMD5(String.Format("CD_NOTA = {0}", Cod_NF), "TBL_NOTAS_EMITIDAS", "")

            st_Cod_Importacao = ""

            If IsNumeric(Cod_NF) = True Then

                rs_Tipo_Documento = New Recordset

                With rs_Tipo_Documento

                    frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento."
                    Application.DoEvents()

                    ' A client-side cursor makes RecordCount hold the real row count, which the
                    ' RecordCount > 0 tests rely on.
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    st_Sql = "SELECT CD_CME, DS_CME FROM DBO.SEL_TIPO_DOCUMENTOS WHERE (CD_TIPODOCUMENTO = " & Cod_Tipo_Doc_Devolucao & ")"
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rs_Tipo_Documento, st_Sql)
                    st_Sql = String.Empty

                    ' The document type's CME, when numeric, takes priority. Every later lookup is
                    ' skipped while Cod_CME_Saida is numeric, so this value then applies to all
                    ' products.
                    If .RecordCount > 0 Then

                        If IsNumeric(.Fields("CD_CME").Value) = True Then
                            Cod_CME_Saida = .Fields("CD_CME").Value
                        End If

                        If IsDBNull(.Fields("DS_CME").Value) = False Then
                            Des_CME_Saida = .Fields("DS_CME").Value
                        End If

                    End If

                    .Close()

                    rs_Tipo_Documento = Nothing

                End With

                ' rs_CFOP_UF is opened once per product that still lacks a CME. It is closed
                ' before each reopen and again after use, so one object serves the whole loop.
                rs_Itens1 = New Recordset

                rs_CFOP_UF = New Recordset

                rs_CFOP_UF.ActiveConnection = ConexaoBd.CnBanco
                rs_CFOP_UF.CursorLocation = CursorLocationEnum.adUseClient

                With rs_Itens1

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' ORDER BY CD_IMPORTACAO keeps rows of the same origin next to each other. The
                    ' change test against st_Cod_Importacao_Anterior depends on this order.
                    st_Sql = "SELECT CD_LANCAMENTO, " & _
                                     "CD_ITEM, " & _
                                     "CD_IMPORTACAO, " & _
                                     "CD_TIPO_DOCUMENTO, " & _
                                     "DS_MATERIAL, " & _
                                     "CD_MATERIAL, " & _
                                     "X_SERVICO " & _
                                "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                               "WHERE (CD_USUARIO = " & Codigo_Usuario & ") " & _
                               "ORDER BY CD_IMPORTACAO"
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rs_Itens1, st_Sql)
                    st_Sql = String.Empty

                    If .RecordCount > 0 Then

                        I = 1

                        .MoveFirst()

                        Do While .EOF = False

                            ' Only products take part in the CME search, the tax grid, the item
                            ' and serial inserts and the item numbering. Service rows fall through
                            ' to the origin update only.
                            If rs_Itens1.Fields("X_SERVICO").Value = False Then

                                ' Second source for the CME: the temp-table row matched by
                                ' material, origin, item and user.
                                If IsNumeric(Cod_CME_Saida) = False Then

                                    Cod_CME_Saida = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & rs_Itens1.Fields("CD_MATERIAL").Value &
                                                                                                                                                                      " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value &
                                                                                                                                                                      " AND CD_ITEM = " & rs_Itens1.Fields("CD_ITEM").Value &
                                                                                                                                                                      " AND CD_USUARIO = " & Variaveis.Codigo_Usuario, "", "", False)

                                    Des_CME_Saida = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "DS_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & rs_Itens1.Fields("CD_MATERIAL").Value &
                                                                                                                                                                      " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value &
                                                                                                                                                                      " AND CD_ITEM = " & rs_Itens1.Fields("CD_ITEM").Value &
                                                                                                                                                                      " AND CD_USUARIO = " & Variaveis.Codigo_Usuario, "", "", False)

                                End If

                                ' Third source: the product record. The same-state or other-state
                                ' column is chosen by comparing the customer's state with the
                                ' company's state.
                                If IsNumeric(Cod_CME_Saida) = False Then

                                    With rs_CFOP_UF

                                        If .State = ObjectStateEnum.adStateOpen Then

                                            .Close()

                                        End If

                                        st_Sql = "SELECT CD_CME_DUF, " & _
                                                        "CD_CME_FUF, " & _
                                                        "DS_CME_DUF, " & _
                                                        "DS_CME_FUF " & _
                                                   "FROM DBO.SEL_MATERIAIS " & _
                                                  "WHERE (CD_MATERIAL = " & rs_Itens1.Fields("CD_MATERIAL").Value & ")"
                                        Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rs_CFOP_UF, st_Sql)
                                        st_Sql = String.Empty

                                        If IsNumeric(Cod_CME_Saida) = False Then

                                            ' Example: if the customer's state equals the
                                            ' company's, CD_CME_DUF and DS_CME_DUF are used. Any
                                            ' other state uses the FUF columns. A NULL column
                                            ' leaves the value empty, so the check below fails.
                                            If st_UF_Cliente = st_UF_Empresa Then

                                                If IsDBNull(.Fields("CD_CME_DUF").Value) = False Then
                                                    Cod_CME_Saida = .Fields("CD_CME_DUF").Value
                                                Else
                                                    Cod_CME_Saida = ""
                                                End If

                                                If IsDBNull(.Fields("DS_CME_DUF").Value) = False Then
                                                    Des_CME_Saida = .Fields("DS_CME_DUF").Value
                                                Else
                                                    Des_CME_Saida = ""
                                                End If

                                            Else

                                                If IsDBNull(.Fields("CD_CME_FUF").Value) = False Then
                                                    Cod_CME_Saida = .Fields("CD_CME_FUF").Value
                                                Else
                                                    Cod_CME_Saida = ""
                                                End If

                                                If IsDBNull(.Fields("DS_CME_FUF").Value) = False Then
                                                    Des_CME_Saida = .Fields("DS_CME_FUF").Value
                                                Else
                                                    Des_CME_Saida = ""
                                                End If

                                            End If

                                        End If

                                        .Close()

                                    End With

                                End If

                                ' A product still without a numeric CME aborts everything. The
                                ' transaction is cancelled, which also removes the header already
                                ' inserted, and the message names the product and the menu where
                                ' the setting lives.
                                If IsNumeric(Cod_CME_Saida) = False Then

                                    Transacao_Cancelar(Me)

                                    MsgBox("Natureza do Estoque do Produto: " & .Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Produtos!" & vbNewLine & _
                                           "Favor Verificar Configurações [Menu / Estoque / Cadastros / Produtos].", vbExclamation, My.Application.Info.Title)

                                    .Close()

                                    rs_Itens1 = Nothing

                                    Loading_Fim()

                                    Exit Sub

                                End If

                            End If

                            ' Rows with a numeric origin take AL_ICMS from the temp table. Others
                            ' get "0,00". INSS, IRRF and CSLL are set to "0,00" in both cases, and
                            ' the strings use a comma as the decimal mark.
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) = True Then

                                Alq_ICMS = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "AL_ICMS", "TMP_IMPORTAR_LANCAMENTOS", "CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value &
                                                                                                                                                                        " AND CD_ITEM = " & rs_Itens1.Fields("CD_ITEM").Value &
                                                                                                                                                                        " AND CD_USUARIO = " & Variaveis.Codigo_Usuario, "", "", False)

                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"

                            Else

                                Alq_ICMS = "0,00"

                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"

                            End If

                            ' PIS and COFINS go back to 0 on every row and are replaced only by
                            ' positive grid values, so a product with no grid row writes 0 for
                            ' both.
                            Al_PIS = 0
                            Al_COFINS = 0

                            If rs_Itens1.Fields("X_SERVICO").Value = False Then

                                ' The tax grid is looked up by customer, product and customer
                                ' state. When it returns a row, its reduction, margin, ICMS and
                                ' ICMS-ST rates replace the current values. Its CME is used only
                                ' if no earlier source gave one.
                                cds_Grade_Tributaria = Get_Grade_Tributaria(Me, "", txt_Cliente.Text, rs_Itens1.Fields("CD_MATERIAL").Value, st_UF_Cliente, False, 0, 0)

                                If cds_Grade_Tributaria.Tables.Count > 0 Then

                                    If cds_Grade_Tributaria.Tables(0).Rows.Count > 0 Then

                                        If IsNumeric(cds_Grade_Tributaria.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString) = True Then

                                            If IsNumeric(Cod_CME_Saida) = False Then

                                                Cod_CME_Saida = cds_Grade_Tributaria.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString
                                                Des_CME_Saida = cds_Grade_Tributaria.Tables(0).Rows(0).Item("DS_CME_SAIDA").ToString

                                            End If

                                        End If

                                        Pr_Reducao_Base_ICMS_Item = cds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString
                                        Al_Margem = cds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString

                                        Alq_ICMS = cds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS").ToString
                                        Alq_ICMS_Subst = cds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString

                                        If CDbl(cds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_PIS").ToString) > 0 Then
                                            Al_PIS = cds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_PIS").ToString
                                        End If

                                        If CDbl(cds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_COFINS").ToString) > 0 Then
                                            Al_COFINS = cds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_COFINS").ToString
                                        End If

                                    End If

                                End If

                            End If

                            If rs_Itens1.Fields("X_SERVICO").Value = False Then

                                frm_Principal.st_Status.Text = "Aguarde... Buscando Configurações da Ordem de Serviço."
                                Application.DoEvents()

                                ' The configuration flag decides whether the order item's DS_OBS
                                ' is copied into DS_INFO_ADICIONAL_NFE. Apart from that column,
                                ' both INSERTs are the same.
                                If CBool(Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "X_IMPORTAR_OBS_ITEM_OS_PARA_NF", "TBL_CONFIGURACOES_ORDEM_SERVICO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)) = True Then

                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                    Application.DoEvents()

                                    ' One invoice item is built from the temp row whose CD_ITEM
                                    ' matches the current row. The invoice code, I, the seller,
                                    ' the user and the CME are placed in as literals. Each rate is
                                    ' converted with CDbl and its comma replaced by a dot for SQL:
                                    ' "17,5" becomes 17.5, formats back as "17,5" under a comma
                                    ' culture, and is written as 17.5.
                                    st_Sql = "INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                                                         "(CD_NOTA,                " & _
                                                    "CD_ITEM,         " & _
                                                    "CD_VENDEDOR,              " & _
                                                    "CD_MATERIAL,     " & _
                                                    "CD_USUARIO,             " & _
                                                   "CD_USUARIOAT,           " & _
                                                        "CD_CME,           " & _
                                                        "DS_CME,      " & _
                                            "CD_TIPO_EMBALAGEM, " & _
                                                    "CD_LOTE, " & _
                                            "NR_QUANTIDADE,     " & _
                                                    "AL_ICMS,                                         " & _
                                                     "AL_PIS,                               " & _
                                                  "AL_COFINS,                                    " & _
                                               "Al_ICMS_SUBST,                                     " & _
                                              "AL_MARGEM_SUBST,                                 " & _
                                                  "PR_REDUCAO, " & _
                                                      "AL_IPI, " & _
                                                 "VL_UNITARIO, " & _
                                                    "VL_TOTAL, " & _
                                                "DS_MATERIAL, " & _
                                            "VL_DESCONTO_ITEM, " & _
                                                 "PR_DESCONTO, " & _
                                                 "DS_UNIDADE, " & _
                                               "PR_COMISSAO, " & _
                                  "DS_INFO_ADICIONAL_NFE, " & _
                                            "DT_ATUALIZACAO)" & _
                                        "SELECT                                " & Cod_NF & ", " & _
                                                                  I & ", " & _
                                                                  txt_Vendedor.Text & ", " & _
                                                                  "CD_MATERIAL, " & _
                                                                  Codigo_Usuario & ", " & _
                                                                  Codigo_Usuario & ", " & _
                                                                  Cod_CME_Saida & ", " & _
                                                                 "'" & Replace(Des_CME_Saida, "'", "''") & "', " & _
                                                                  "CD_TIPO_EMBALAGEM, " & _
                                                                  "CD_LOTE, " & _
                                                                  "NR_QUANTIDADE, " & _
                                                                  Replace(CDbl(Alq_ICMS), ",", ".") & ", " & _
                                                                  Replace(CDbl(Al_PIS), ",", ".") & " , " & _
                                                                  Replace(CDbl(Al_COFINS), ",", ".") & " ,  " & _
                                                                  Replace(CDbl(Alq_ICMS_Subst), ",", ".") & ", " & _
                                                                  Replace(CDbl(Al_Margem), ",", ".") & ", " & _
                                                                  "PR_REDUCAO, " & _
                                                                  "AL_IPI, " & _
                                                                  "VL_UNITARIO, " & _
                                                                  "VL_TOTAL, " & _
                                                                  "DS_MATERIAL, " & _
                                                                  "VL_DESCONTO, " & _
                                                                  "     PR_DESCONTO, " & _
                                                                  "DS_UNIDADE, " & _
                                                                  "PR_COMISSAO, " & _
                                                                  "DS_OBS, " & _
                                                                  "               GETDATE() " & _
                                                             "FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & rs_Itens1.Fields("CD_ITEM").Value

                                Else

                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                    Application.DoEvents()

                                    ' Same item INSERT without the additional-information column,
                                    ' used when the configuration flag is false.
                                    st_Sql = "INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                                                         "(CD_NOTA,                " & _
                                                    "CD_ITEM,         " & _
                                                    "CD_VENDEDOR,              " & _
                                                    "CD_MATERIAL,     " & _
                                                    "CD_USUARIO,             " & _
                                                   "CD_USUARIOAT,           " & _
                                                        "CD_CME,           " & _
                                                        "DS_CME,      " & _
                                            "CD_TIPO_EMBALAGEM, " & _
                                                    "CD_LOTE, " & _
                                            "NR_QUANTIDADE,     " & _
                                                    "AL_ICMS,                                             " & _
                                                     "AL_PIS,                          " & _
                                                  "AL_COFINS,                                     " & _
                                               "Al_ICMS_SUBST,                                     " & _
                                              "AL_MARGEM_SUBST,                                 " & _
                                                  "PR_REDUCAO, " & _
                                                      "AL_IPI, " & _
                                                 "VL_UNITARIO, " & _
                                                    "VL_TOTAL, " & _
                                                "DS_MATERIAL, " & _
                                            "VL_DESCONTO_ITEM, " & _
                                                 "PR_DESCONTO, " & _
                                                 "DS_UNIDADE, " & _
                                               "PR_COMISSAO, " & _
                                            "DT_ATUALIZACAO)" & _
                                        "SELECT                                " & Cod_NF & ", " & _
                                                                  I & ", " & _
                                                                  txt_Vendedor.Text & ", " & _
                                                                  "CD_MATERIAL, " & _
                                                                  Codigo_Usuario & ", " & _
                                                                  Codigo_Usuario & ", " & _
                                                                  Cod_CME_Saida & ", " & _
                                                                 "'" & Replace(Des_CME_Saida, "'", "''") & "', " & _
                                                                  "CD_TIPO_EMBALAGEM, " & _
                                                                  "CD_LOTE, " & _
                                                                  "NR_QUANTIDADE, " & _
                                                                  Replace(CDbl(Alq_ICMS), ",", ".") & ", " & _
                                                                  Replace(CDbl(Al_PIS), ",", ".") & " , " & _
                                                                  Replace(CDbl(Al_COFINS), ",", ".") & " ,  " & _
                                                                  Replace(CDbl(Alq_ICMS_Subst), ",", ".") & ", " & _
                                                                  Replace(CDbl(Al_Margem), ",", ".") & ", " & _
                                                                  "PR_REDUCAO, " & _
                                                                  "AL_IPI, " & _
                                                                  "VL_UNITARIO, " & _
                                                                  "VL_TOTAL, " & _
                                                                  "DS_MATERIAL, " & _
                                                                  "VL_DESCONTO, " & _
                                                                  "     PR_DESCONTO, " & _
                                                                  "DS_UNIDADE, " & _
                                                                  "PR_COMISSAO, " & _
                                                                  "GETDATE() " & _
                                                             "FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & rs_Itens1.Fields("CD_ITEM").Value

                                End If

                                ' The item INSERT built in either branch runs here, inside the
                                ' open transaction.
                                ConexaoBd.CnBanco.Execute(st_Sql)

                                GravarMD5(String.Format("CD_NOTA = {0} AND CD_ITEM = {1}", Cod_NF, I), "TBL_NOTAS_EMITIDAS_ITENS", "")

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Número de Série - Item " & I & "."
                                Application.DoEvents()

                                st_Sql = "INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS_NUMEROS_SERIE " & _
                                                                         "(CD_NOTA,            " & _
                                                                    "CD_ITEM,     " & _
                                                                 "CD_ITEM_NF,      " & _
                                                              "CD_USUARIO,             " & _
                                                             "CD_USUARIOAT,       " & _
                                                               "CD_MATERIAL, " & _
                                                              "DS_MATERIAL, " & _
                                                              "DS_UNIDADE, " & _
                                                             "DS_NR_SERIE, " & _
                                                                  "DS_OBS, " & _
                                                         "NR_QUANTIDADE)" & _
                                                         "SELECT                                              " & Cod_NF & ", " & _
                                                                                           "CD_ITEM, " & _
                                                                                             I & ", " & _
                                                                                             Codigo_Usuario & ", " & _
                                                                                             Codigo_Usuario & ", " & _
                                                                                            "CD_MATERIAL, " & _
                                                                                           "DS_MATERIAL, " & _
                                                                                           "DS_UNIDADE, " & _
                                                                                          "DS_NR_SERIE, " & _
                                                                                               "DS_OBS, " & _
                                                                                      "NR_QUANTIDADE_ORDEM " & _
                                                                                "FROM DBO.TBL_ORDEM_SERVICO_NUMEROS_SERIE " & _
                                                                               "WHERE CD_ORDEM = " & lbl_Cod.Text & " AND CD_ITEM_ORDEM = " & I

                                ConexaoBd.CnBanco.Execute(st_Sql)

                                ' The counter advances only here, so invoice items are numbered 1,
                                ' 2, 3… over product rows alone.
                                I = I + 1

                            End If

                            ' For each new origin code (the order number copied from CD_ORDEM),
                            ' the order gets status 2 and a fresh hash, and the form's discount is
                            ' added to the invoice. The code is also appended to the observation.
                            ' Example: rows with origin 10, 10 run this block only for the first
                            ' row.
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) = True Then

                                If st_Cod_Importacao_Anterior <> .Fields("CD_IMPORTACAO").Value.ToString Then

                                    st_Cod_Importacao_Anterior = .Fields("CD_IMPORTACAO").Value

                                    frm_Principal.st_Status.Text = "Atualizando Status da Ordem de Serviço."
                                    Application.DoEvents()

                                    st_Sql = "UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & st_Cod_Importacao_Anterior
                                    ConexaoBd.CnBanco.Execute(st_Sql)

                                    GravarMD5(String.Format("CD_ORDEM = {0}", st_Cod_Importacao_Anterior), "TBL_ORDEM_SERVICO", "")

                                    ' The discount is added to the existing VL_DESCONTO rather
                                    ' than replacing it. The same comma-to-dot conversion keeps
                                    ' the decimal valid in SQL.
                                    If txt_VlDesconto.Text > 0 Then

                                        frm_Principal.st_Status.Text = "Atualizando Valor do Desconto."
                                        Application.DoEvents()

                                        st_Sql = "UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_DESCONTO = VL_DESCONTO + " & Replace(CDbl(txt_VlDesconto.Text), ",", ".") & " WHERE CD_NOTA = " & Cod_NF

                                        ConexaoBd.CnBanco.Execute(st_Sql)

                                    End If

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                    Application.DoEvents()

                                    ' Appends the origin code with a space on each side. Example:
                                    ' an observation of "abc" becomes "abc - Ordem de Serviço Nr.
                                    ' 10 " for order 10.
                                    st_Sql = "UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = DS_OBS + ' " & st_Cod_Importacao_Anterior & " ' WHERE CD_NOTA = " & Cod_NF
                                    ConexaoBd.CnBanco.Execute(st_Sql)

                                End If

                            End If

                            Application.DoEvents()

                            .MoveNext()

                        Loop

                        ' The header hash is recomputed after the loop's discount and observation
                        ' updates so that it matches the final row.
                        GravarMD5(String.Format("CD_NOTA = {0}", Cod_NF), "TBL_NOTAS_EMITIDAS", "")

                    End If

                    .Close()

                    rs_Itens1 = Nothing

                    rs_CFOP_UF = Nothing

                End With

            End If

            ' Commits every write made since Transacao_Iniciar. If it reports failure the method
            ' leaves at once.
            If Transacao_Finalizar(Me) = False Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Rateios."
            Application.DoEvents()

            ' The cost-sharing and totals procedures run after the commit, so an error here still
            ' leaves the invoice saved and goes to the Catch. The pair runs in the order rateio
            ' then total, twice in a row.
            st_Sql = "EXEC SP_RATEIO_CUSTO_NOTAS_EMITIDAS " & Cod_NF
            ConexaoBd.CnBanco.Execute(st_Sql)

            st_Sql = "EXEC SP_TOTAL_NOTAS_EMITIDAS " & Cod_NF
            ConexaoBd.CnBanco.Execute(st_Sql)

            st_Sql = "EXEC SP_RATEIO_CUSTO_NOTAS_EMITIDAS " & Cod_NF
            ConexaoBd.CnBanco.Execute(st_Sql)

            st_Sql = "EXEC SP_TOTAL_NOTAS_EMITIDAS " & Cod_NF
            ConexaoBd.CnBanco.Execute(st_Sql)

            Loading_Fim()

            ' Reloads the service order so the form shows it as it now stands after the commit,
            ' including the new status.
            Variaveis.Codigo_Pesquisado = lbl_Cod.Text

            Localizar()

            MsgBox("LANÇAMENTO DE GERADO COM SUCESSO!" & vbNewLine &
                       "Código de Lançamento Número: " & Cod_NF, vbInformation, My.Application.Info.Title)

            ' Codigo_Pesquisado is repointed to the new invoice code before the other-notes form
            ' opens with frm_Nome set to "CHAMOU_CADASTRO".
            Variaveis.Codigo_Pesquisado = Cod_NF

            Cod_NF = String.Empty
            st_Cod_Importacao_Anterior = String.Empty

            If Variaveis.Codigo_Pesquisado > 0 Then

                Variaveis.frm_Nome = "CHAMOU_CADASTRO"

                ' Disposing an open instance makes CentraMDIFilho work with a new instance of the
                ' other-notes form rather than one already open.
                If frm_Outras_Notas.IsDisposed = False Then
                    frm_Outras_Notas.Dispose()
                End If

                CentraMDIFilho(frm_Principal, frm_Outras_Notas, 0)

            End If

        Catch ex As Exception

            ' The rollback sits in its own Try because the error may occur before any transaction
            ' was opened. Its empty Catch swallows any rollback error so that the original message
            ' still reaches Trata_Erros.
            Try
                Transacao_Cancelar(Me)
            Catch
            End Try

            ' The message passed to Trata_Erros carries the exception text plus this method's
            ' name, together with the form name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

End Class
