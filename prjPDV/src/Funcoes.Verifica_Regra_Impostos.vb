' For one document, identified by a numeric code and an origin number from 0 to 5, reads its items
' from the matching database view and keeps only the items where any tax-rule column holds text.
' It then runs Regra_Calculo_Impostos once for each kept item, passing the same code and origin.
' Each origin's query returns every column that the later recordset filter names, and it fills the
' columns its view lacks with empty-string literals, so one filter expression fits all six
' origins. The query runs on the shared connection CnBanco through Abrir_RecordSet. Progress text
' goes to the status bar of frm_Principal, and any exception is handed to Trata_Erros.
Imports System.Reflection
Imports ADODB

Partial Module Funcoes

    ''' <summary>
    ''' Nr_Origem picks both the view to query and the origin value passed on for each item.
    ''' Formulario is only used for its Name when opening the recordset and as the form handed to
    ''' Regra_Calculo_Impostos.
    ''' </summary>
    Public Sub Verifica_Regra_Impostos(ByVal Formulario As Form, ByVal Cod_Lancamento As String, ByVal Nr_Origem As Long)

        ' Cod_Lancamento is concatenated unquoted into the WHERE clause of every query, so only
        ' values IsNumeric accepts go on. Any other value makes the routine return without a
        ' message or status change.
        If IsNumeric(Cod_Lancamento) = True Then
            Try

                Dim Rst As New ADODB.Recordset
                Dim Sql As String = ""

                'Busca Produtos
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens - Regra Impostos Rateio."

                ' The client-side cursor lets RecordCount report the real number of rows and lets
                ' the Filter below work locally on the fetched rows. Both settings must be in
                ' place before Abrir_RecordSet opens the recordset.
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' State 1 is adStateOpen; a recordset has to be closed before it can be opened
                    ' again with new SQL.
                    If .State = 1 Then .Close()
                End With

                'Origem = 0-Entrada 1-Nota Fiscal de Saída 2-Nota Emitida 
                '3-Pedido 4-Itens Produto NFCe e NFe 5-Orçamento/Consignado

                Select Case Nr_Origem

                    ' Purchase entries are keyed by CD_ENTRADA. This view supplies the
                    ' operation-cost and GNRE rule columns, but not the three UF
                    ' destination/sender columns, which come back as empty literals.
                    Case 0
                        Sql = "SELECT CD_ITEM, " &
                                "DS_REGRA_VALOR_COFINS_RETIDO, " &
                                "DS_REGRA_VALOR_PIS_RETIDO, " &
                                "DS_REGRA_BASE_PIS, " &
                                "DS_REGRA_VALOR_PIS, " &
                                "DS_REGRA_BASE_COFINS, " &
                                "DS_REGRA_VALOR_COFINS, " &
                                "DS_REGRA_BASE_IPI, " &
                                "DS_REGRA_VALOR_IPI, " &
                                "DS_REGRA_BASE_ICMS, " &
                                "DS_REGRA_BASE_ICMSST, " &
                                "DS_REGRA_VALOR_ICMS, " &
                                "DS_REGRA_VALOR_ICMSST, " &
                                "DS_REGRA_CUSTO_OPERACAO, " &
                                "DS_REGRA_BASE_ICMS_ST_GNRE, " &
                                "DS_REGRA_VALOR_ICMS_ST_GNRE, " &
                                "DS_REGRA_VALOR_ICMS_GNRE, " &
                                "'' AS DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO, " &
                                "'' AS DS_REGRA_VALOR_ICMS_UF_DESTINO, " &
                                "'' AS DS_REGRA_VALOR_ICMS_UF_REMETENTE                          " & _
                              "FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS                    " & _
                              "WHERE CD_ENTRADA    = " & Cod_Lancamento

                    ' Outgoing invoices are keyed by CD_LANCAMENTO. The UF destination and sender
                    ' columns are real here, while the operation-cost and GNRE columns are empty
                    ' literals.
                    Case 1  'NOTA FISCAL DE SAIDA
                        Sql = "SELECT CD_ITEM, " &
                                "DS_REGRA_VALOR_COFINS_RETIDO, " &
                                "DS_REGRA_VALOR_PIS_RETIDO, " &
                                "DS_REGRA_BASE_PIS, " &
                                "DS_REGRA_VALOR_PIS, " &
                                "DS_REGRA_BASE_COFINS, " &
                                "DS_REGRA_VALOR_COFINS, " &
                                "DS_REGRA_BASE_IPI, " &
                                "DS_REGRA_VALOR_IPI, " &
                                "DS_REGRA_BASE_ICMS, " &
                                "DS_REGRA_BASE_ICMSST, " &
                                "DS_REGRA_VALOR_ICMS, " &
                                "DS_REGRA_VALOR_ICMSST, " &
                                "'' AS DS_REGRA_CUSTO_OPERACAO, " &
                                "'' AS DS_REGRA_BASE_ICMS_ST_GNRE, " &
                                "'' AS DS_REGRA_VALOR_ICMS_ST_GNRE, " &
                                "'' AS DS_REGRA_VALOR_ICMS_GNRE, " &
                                "DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO, " &
                                "DS_REGRA_VALOR_ICMS_UF_DESTINO, " &
                                "DS_REGRA_VALOR_ICMS_UF_REMETENTE                    " & _
                        "FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS                             " & _
                        "WHERE CD_LANCAMENTO = " & Cod_Lancamento

                    ' Issued notes are keyed by CD_NOTA. Only the operation-cost column is real
                    ' beyond the twelve common PIS/COFINS/IPI/ICMS columns.
                    Case 2  'NOTA EMITIDA

                        Sql = "SELECT CD_ITEM, " &
                                "DS_REGRA_VALOR_COFINS_RETIDO, " &
                                "DS_REGRA_VALOR_PIS_RETIDO, " &
                                "DS_REGRA_BASE_PIS, " &
                                "DS_REGRA_VALOR_PIS, " &
                                "DS_REGRA_BASE_COFINS, " &
                                "DS_REGRA_VALOR_COFINS, " &
                                "DS_REGRA_BASE_IPI, " &
                                "DS_REGRA_VALOR_IPI, " &
                                "DS_REGRA_BASE_ICMS, " &
                                "DS_REGRA_BASE_ICMSST, " &
                                "DS_REGRA_VALOR_ICMS, " &
                                "DS_REGRA_VALOR_ICMSST, " &
                                "DS_REGRA_CUSTO_OPERACAO, " &
                                "'' AS DS_REGRA_BASE_ICMS_ST_GNRE, " &
                                "'' AS DS_REGRA_VALOR_ICMS_ST_GNRE, " &
                                "'' AS DS_REGRA_VALOR_ICMS_GNRE, " &
                                "'' AS DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO, " &
                                "'' AS DS_REGRA_VALOR_ICMS_UF_DESTINO, " &
                                "'' AS DS_REGRA_VALOR_ICMS_UF_REMETENTE        " & _
                        "FROM DBO.SEL_NOTAS_EMITIDAS_ITENS                                " & _
                        "WHERE CD_NOTA       = " & Cod_Lancamento

                    ' Orders are keyed by CD_PEDIDO and only the twelve common PIS/COFINS/IPI/ICMS
                    ' rule columns are real.
                    Case 3  'PEDIDO

                        Sql = "SELECT CD_ITEM, " &
                                "DS_REGRA_VALOR_COFINS_RETIDO, " &
                                "DS_REGRA_VALOR_PIS_RETIDO, " &
                                "DS_REGRA_BASE_PIS, " &
                                "DS_REGRA_VALOR_PIS, " &
                                "DS_REGRA_BASE_COFINS, " &
                                "DS_REGRA_VALOR_COFINS, " &
                                "DS_REGRA_BASE_IPI, " &
                                "DS_REGRA_VALOR_IPI, " &
                                "DS_REGRA_BASE_ICMS, " &
                                "DS_REGRA_BASE_ICMSST, " &
                                "DS_REGRA_VALOR_ICMS, " &
                                "DS_REGRA_VALOR_ICMSST, " &
                                "'' AS DS_REGRA_CUSTO_OPERACAO, " &
                                "'' AS DS_REGRA_BASE_ICMS_ST_GNRE, " &
                                "'' AS DS_REGRA_VALOR_ICMS_ST_GNRE, " &
                                "'' AS DS_REGRA_VALOR_ICMS_GNRE, " &
                                "'' AS DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO, " &
                                "'' AS DS_REGRA_VALOR_ICMS_UF_DESTINO, " &
                                "'' AS DS_REGRA_VALOR_ICMS_UF_REMETENTE  " & _
                         "FROM DBO.SEL_PEDIDOS_ITENS                                       " & _
                         "WHERE CD_PEDIDO     = " & Cod_Lancamento

                    ' Keyed by CD_PDV. Here the retained COFINS and PIS columns are empty
                    ' literals. DS_REGRA_RECEITA_PIS_COFINS is selected but the filter does not
                    ' name it, so an item whose only rule text is in that column is not processed.
                    Case 4  'Itens Produto NFCe e NFe - #PDV-Nuvem

                        Sql = "SELECT CD_ITEM, " &
                              "'' AS DS_REGRA_VALOR_COFINS_RETIDO, " &
                              "'' AS DS_REGRA_VALOR_PIS_RETIDO, " &
                              "DS_REGRA_RECEITA_PIS_COFINS, " &
                              "DS_REGRA_BASE_PIS, " &
                              "DS_REGRA_VALOR_PIS, " &
                              "DS_REGRA_BASE_COFINS, " &
                              "DS_REGRA_VALOR_COFINS, " &
                              "DS_REGRA_BASE_IPI, " &
                              "DS_REGRA_VALOR_IPI, " &
                              "DS_REGRA_BASE_ICMS, " &
                              "DS_REGRA_BASE_ICMSST, " &
                              "DS_REGRA_VALOR_ICMS, " &
                              "DS_REGRA_VALOR_ICMSST, " &
                              "'' AS DS_REGRA_CUSTO_OPERACAO, " &
                              "'' AS DS_REGRA_BASE_ICMS_ST_GNRE, " &
                              "'' AS DS_REGRA_VALOR_ICMS_ST_GNRE, " &
                              "'' AS DS_REGRA_VALOR_ICMS_GNRE, " &
                              "'' AS DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO, " &
                              "'' AS DS_REGRA_VALOR_ICMS_UF_DESTINO, " &
                              "'' AS DS_REGRA_VALOR_ICMS_UF_REMETENTE  " &
                              "FROM DBO.SEL_PDV_ITENS  " &
                              "WHERE CD_PDV = " & Cod_Lancamento

                    ' Budgets are keyed by CD_ORCAMENTO and, as with orders, only the twelve
                    ' common rule columns are real.
                    Case 5  'Orçamentos e Vendas SAT

                        Sql = "SELECT CD_ITEM, " &
                                "DS_REGRA_VALOR_COFINS_RETIDO, " &
                                "DS_REGRA_VALOR_PIS_RETIDO, " &
                                "DS_REGRA_BASE_PIS, " &
                                "DS_REGRA_VALOR_PIS, " &
                                "DS_REGRA_BASE_COFINS, " &
                                "DS_REGRA_VALOR_COFINS, " &
                                "DS_REGRA_BASE_IPI, " &
                                "DS_REGRA_VALOR_IPI, " &
                                "DS_REGRA_BASE_ICMS, " &
                                "DS_REGRA_BASE_ICMSST, " &
                                "DS_REGRA_VALOR_ICMS, " &
                                "DS_REGRA_VALOR_ICMSST, " &
                                "'' AS DS_REGRA_CUSTO_OPERACAO, " &
                                "'' AS DS_REGRA_BASE_ICMS_ST_GNRE, " &
                                "'' AS DS_REGRA_VALOR_ICMS_ST_GNRE, " &
                                "'' AS DS_REGRA_VALOR_ICMS_GNRE , " &
                                "'' AS DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO, " &
                                "'' AS DS_REGRA_VALOR_ICMS_UF_DESTINO, " &
                                "'' AS DS_REGRA_VALOR_ICMS_UF_REMETENTE " &
                        "FROM DBO.SEL_ORCAMENTOS_ITENS                                    " & _
                        "WHERE CD_ORCAMENTO  = " & Cod_Lancamento

                End Select

                ' If Nr_Origem is outside 0 to 5, no case above matches and Sql is still the empty
                ' string when it is passed here.
                Call Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Formulario.Name, Rst, Sql)

                Sql = String.Empty

                ' For example, take an order with three items where only item 2 has text in
                ' DS_REGRA_BASE_ICMS. Three rows arrive here, the filter keeps one, and
                ' Regra_Calculo_Impostos runs once, with item 2's CD_ITEM and origin 3.
                If Rst.RecordCount > 0 Then

                    frm_Principal.st_Status.Text = "Aguarde... Filtrando Natureza Estoque - Regra Impostos Rateio."

                    With Rst
                        ' An item passes if any single column is not the empty string. The
                        ' empty-literal columns can never make a row pass on their own, so each
                        ' origin is in effect filtered only on the columns its view really has.
                        .Filter = "(DS_REGRA_VALOR_COFINS_RETIDO <> '') OR " &
                                  "(DS_REGRA_VALOR_PIS_RETIDO <> '') OR " &
                                  "(DS_REGRA_BASE_PIS <> '') OR " &
                                  "(DS_REGRA_VALOR_PIS <> '') OR " &
                                  "(DS_REGRA_BASE_COFINS <> '') OR " &
                                  "(DS_REGRA_VALOR_COFINS <> '') OR " &
                                  "(DS_REGRA_BASE_IPI <> '') OR " &
                                  "(DS_REGRA_VALOR_IPI <> '') OR " &
                                  "(DS_REGRA_BASE_ICMS <> '') OR " &
                                  "(DS_REGRA_BASE_ICMSST <> '') OR " &
                                  "(DS_REGRA_VALOR_ICMS <> '') OR " &
                                  "(DS_REGRA_VALOR_ICMSST <> '') OR " &
                                  "(DS_REGRA_CUSTO_OPERACAO <> '') OR " &
                                  "(DS_REGRA_BASE_ICMS_ST_GNRE <> '') OR " &
                                  "(DS_REGRA_VALOR_ICMS_ST_GNRE <> '') OR " &
                                  "(DS_REGRA_VALOR_ICMS_GNRE <> '') OR " &
                                  "(DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO <> '') OR " &
                                  "(DS_REGRA_VALOR_ICMS_UF_DESTINO <> '') OR " &
                                  "(DS_REGRA_VALOR_ICMS_UF_REMETENTE <> '')"

                        ' After Filter is set, RecordCount counts only the matching rows, and the
                        ' cursor sits on the first of them. That is why the loop can start without
                        ' MoveFirst.
                        If .RecordCount > 0 Then
                            Do While Not .EOF

                                '0-Entrada 1-Nota Fiscal de Saída 2-Nota Emitida 
                                '3-Pedido 4-Itens Produto NFCe e NFe 5-Orçamento/Consignado

                                Select Case Nr_Origem

                                    Case 0 'Entrada
                                        ' The six branches differ only in the literal origin they
                                        ' pass, which always equals Nr_Origem. Each call gets the
                                        ' current row's CD_ITEM and the same Cod_Lancamento, so
                                        ' every call works on one item of the same document.
                                        Call Regra_Calculo_Impostos(Formulario, Cod_Lancamento, !CD_ITEM, 0)
                                    Case 1 'NF Saida
                                        Call Regra_Calculo_Impostos(Formulario, Cod_Lancamento, !CD_ITEM, 1)
                                    Case 2 'NF Emitida
                                        Call Regra_Calculo_Impostos(Formulario, Cod_Lancamento, !CD_ITEM, 2)
                                    Case 3 'Pedido
                                        Call Regra_Calculo_Impostos(Formulario, Cod_Lancamento, !CD_ITEM, 3)
                                    Case 4 'Itens Produto NFCe e NFe - #PDV-Nuvem
                                        Call Regra_Calculo_Impostos(Formulario, Cod_Lancamento, !CD_ITEM, 4)
                                    Case 5 'Orçamento/Consignado
                                        Call Regra_Calculo_Impostos(Formulario, Cod_Lancamento, !CD_ITEM, 5)

                                End Select

                                ' Without this step EOF is never reached and the loop repeats the
                                ' same item forever.
                                .MoveNext()

                            Loop

                        End If

                    End With

                End If

                ' This runs only when no exception was raised. The recordset is closed and its
                ' reference released whether or not any row passed the filter.
                If Rst.State = 1 Then Rst.Close()
                Rst = Nothing

            Catch Ex As Exception

                ' The exception message is passed together with the method name. The status bar
                ' keeps whatever progress text was last written.
                Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, "", Nothing)

            End Try

        End If

    End Sub

End Module
