' Checks whether a requested quantity of a material is in stock for a filial, optionally for one
' lot and one almoxarifado, and returns False when any check finds too little. Each check runs a
' query through Abrir_RecordSet and compares NR_ESTOQUE_DISPONIVEL with the requested quantity. On
' a shortfall, X_Exibir_MSG chooses the outcome. When it is True the user sees a message box. When
' it is False the shortfall is appended to Variaveis.txt_DescCampo and a row is inserted into
' TMP_VALIDACAO_ESTOQUE. The status bar of frm_Principal reports each stage.
Partial Module Funcoes

    ''' <summary>
    ''' Nr_Quantidade, Cod_Lote and Cod_Almoxarifado arrive as strings and rely on implicit
    ''' conversion in comparisons and arithmetic. The result starts as True and can only be turned
    ''' to False. One recordset is reused for the material-or-lot query and then for the
    ''' almoxarifado query.
    ''' </summary>
    Public Function Verifica_Estoque_Material(ByVal Cd_CME As Long,
                                              ByVal Cd_Material As Long,
                                              ByVal Cd_Filial As Long,
                                              ByVal Nr_Quantidade As String,
                                              ByVal Cod_Lote As String,
                                              ByVal Cod_Almoxarifado As String,
                                              ByVal X_Exibir_MSG As Boolean) As Boolean
        Try
            ' Any non-numeric lot code, such as an empty string or "ABC", becomes "0". The later
            ' "Cod_Lote <= 0" test then takes the query without a lot filter, so the comparison
            ' never has to convert a non-numeric string.
            If Not (IsNumeric(Cod_Lote)) Then
                Cod_Lote = "0"
            End If
            ' Same normalisation for the almoxarifado code. A value of "0" makes the
            ' "Cod_Almoxarifado > 0" test fail, so the almoxarifado check is skipped.
            If Not (IsNumeric(Cod_Almoxarifado)) Then
                Cod_Almoxarifado = "0"
            End If

            ' Every failing branch below sets this to False and nothing sets it back to True. When
            ' several checks fail, the result is still a single False.
            Dim X_Quantidade_Disponivel As Boolean = True

            frm_Principal.st_Status.Text = "Aguarde... Verificando Natureza Processa Estoque."
            Dim X_ProcessaEstoque = False
            ' For a positive CME code, the X_ESTOQUE column of TBL_CME for that CD_CME is fetched
            ' through Busca_Campo_Tabela and decides whether any check runs. A CME code of zero or
            ' less always checks stock. When the flag is False, the function returns True without
            ' querying and leaves the status text unchanged.
            If Cd_CME > 0 Then
                X_ProcessaEstoque = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_ESTOQUE", "TBL_CME", "CD_CME = " & Cd_CME, "", "", False)
            Else
                X_ProcessaEstoque = True
            End If

            If X_ProcessaEstoque Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando Estoque Disponível."

                Dim rs As New ADODB.Recordset
                Dim Qr_Sql As String = ""
                With rs
                    .ActiveConnection = CnBanco
                    ' A client-side cursor is what makes RecordCount reliable in ADO. The later
                    ' "RecordCount > 0" tests depend on it to tell an empty result from a
                    ' populated one.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Without a lot, the material's stock for the filial is read directly from
                    ' NR_ESTOQUE of SEL_CONSULTA_ESTOQUE_KARDEX, and no company filter is applied.
                    ' With a lot, entries minus exits are summed per lot and material, restricted
                    ' to the session company Codigo_Empresa as well. Both queries alias the figure
                    ' as NR_ESTOQUE_DISPONIVEL, so the comparison code below can read either one.
                    If Cod_Lote <= 0 Then
                        Qr_Sql = "SELECT CD_MATERIAL, " _
                               & "DS_MATERIAL, " _
                               & "NR_ESTOQUE AS NR_ESTOQUE_DISPONIVEL " _
                               & "FROM DBO.SEL_CONSULTA_ESTOQUE_KARDEX " _
                               & "WHERE CD_MATERIAL = " & Cd_Material & " " _
                               & "AND CD_FILIAL = " & Cd_Filial

                    Else
                        Qr_Sql = "SELECT CD_LOTE, " _
                               & "DS_LOTE, " _
                               & "CD_MATERIAL, " _
                               & "DS_MATERIAL, " _
                               & "SUM(NR_ENTRADA) - SUM(NR_SAIDA) AS NR_ESTOQUE_DISPONIVEL " _
                               & "FROM DBO.SEL_MATERIAIS_KARDEX_ESTOQUE_LOTES " _
                               & "WHERE (CD_MATERIAL = " & Cd_Material & ") " _
                               & "AND (CD_LOTE = " & Cod_Lote & ") " _
                               & "AND (CD_FILIAL = " & Cd_Filial & ") " _
                               & "AND (CD_EMPRESA = " & Codigo_Empresa & ") " _
                               & "GROUP BY CD_LOTE, DS_LOTE, CD_MATERIAL, DS_MATERIAL"

                    End If
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rs, Qr_Sql)
                    ' The text is cleared once the recordset is open so the same variable can hold
                    ' the almoxarifado query later.
                    Qr_Sql = String.Empty
                    ' Only the first row of the result is examined. An empty result falls to the
                    ' Else branch and is treated as zero stock.
                    If .RecordCount > 0 Then
                        If Cod_Lote <= 0 Then
                            ' Both sides are converted with CDbl so the test is numeric rather
                            ' than textual. For example, 8 available against "10" requested is a
                            ' shortfall, and 10 against "10" passes.
                            If CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value) < CDbl(Nr_Quantidade) Then
                                If X_Exibir_MSG Then
                                    MsgBox("Quantidade Solicitada Indisponível no Estoque." & vbNewLine & vbNewLine _
                                         & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine _
                                         & "Quantidade Solicitada: " & Nr_Quantidade & vbNewLine _
                                         & "PRODUTO: " & .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value, vbExclamation, My.Application.Info.Title)
                                Else
                                    ' The quantity already held by other open order items is
                                    ' summed from SEL_PEDIDOS_ITENS. It covers rows for this
                                    ' material with X_FINALIZACAO, X_PERDIDO and X_ORCAMENTO all
                                    ' zero, for the session company and Variaveis.Codigo_Filial.
                                    Dim X_NR_QUANTIDADE = Sum_Campo_Tabela("NR_QUANTIDADE", "SEL_PEDIDOS_ITENS", "CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND X_FINALIZACAO = 0 AND X_PERDIDO = 0 AND X_ORCAMENTO = 0 AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial)
                                    ' The difference is available minus requested minus other
                                    ' orders. For example, 10 available, 12 requested and 3 on
                                    ' other orders gives 10 - 12 - 3 = -5, the amount recorded as
                                    ' VL_DIFERENCA.
                                    Dim VL_DIFERENCA = .Fields("NR_ESTOQUE_DISPONIVEL").Value - Nr_Quantidade - X_NR_QUANTIDADE
                                    ' The shortfall is appended to txt_DescCampo rather than
                                    ' replacing it. Successive calls in silent mode therefore
                                    ' build one combined text listing every product that failed.
                                    Variaveis.txt_DescCampo = Variaveis.txt_DescCampo & "PRODUTO: " & .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value & vbNewLine _
                                                            & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value & "     Quantidade Solicitada: " & Nr_Quantidade & vbNewLine
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Validação Estoque."
                                    ' Numbers are formatted with CDbl, then any comma is replaced
                                    ' by a dot so the SQL literal uses a dot as the decimal
                                    ' separator regardless of the local format. For example, 2,5
                                    ' becomes 2.5. Apostrophes in the description are doubled to
                                    ' keep the string literal intact.
                                    CnBanco.Execute("INSERT INTO DBO.TMP_VALIDACAO_ESTOQUE (    CD_USUARIO," _
                                                  & "             CD_MATERIAL," _
                                                  & "                            DS_MATERIAL," _
                                                  & "                          NR_QUANTIDADE_DISPONIVEL," _
                                                  & "                                                NR_QUANTIDADE_SOLICITADA," _
                                                  & "                       NR_QUANTIDADE_OUTROS_PEDIDOS," _
                                                  & "                             VL_DIFERENCA) VALUES" _
                                                  & "                                      (" & Codigo_Usuario & ", " _
                                                  & .Fields("CD_MATERIAL").Value & ", " _
                                                  & "'" & Replace(.Fields("DS_MATERIAL").Value & "", "'", "''") & "', " _
                                                  & Replace(CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value), ",", ".") & ", " _
                                                  & Replace(CDbl(Nr_Quantidade), ",", ".") & ", " _
                                                  & Replace(CDbl(X_NR_QUANTIDADE), ",", ".") & ", " _
                                                  & Replace(CDbl(VL_DIFERENCA), ",", ".") & ")")
                                End If
                                ' The shortfall fails the check in both modes: after the message
                                ' box and after the silent insert alike.
                                X_Quantidade_Disponivel = False
                            End If
                        ElseIf CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value) < CDbl(Nr_Quantidade) Then
                            ' This is the lot branch of the same comparison. Its message and its
                            ' inserted row also carry CD_LOTE and DS_LOTE from the grouped query.
                            If X_Exibir_MSG Then
                                MsgBox("Quantidade Solicitada Indisponível no Lote." & vbNewLine & vbNewLine _
                                     & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine _
                                     & "Quantidade Solicitada: " & Nr_Quantidade & vbNewLine _
                                     & "PRODUTO: " & .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value & vbNewLine _
                                     & "LOTE: " & .Fields("CD_LOTE").Value & " - " & .Fields("DS_LOTE").Value, vbExclamation, My.Application.Info.Title)
                            Else
                                Dim X_NR_QUANTIDADE = Sum_Campo_Tabela("NR_QUANTIDADE", "SEL_PEDIDOS_ITENS", "CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND X_FINALIZACAO = 0 AND X_PERDIDO = 0 AND X_ORCAMENTO = 0 AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial)
                                ' This repeats the difference formula of the material branch.
                                ' Available, requested and other-order quantities come from the
                                ' lot row.
                                Dim VL_DIFERENCA = .Fields("NR_ESTOQUE_DISPONIVEL").Value - Nr_Quantidade - X_NR_QUANTIDADE
                                Variaveis.txt_DescCampo = Variaveis.txt_DescCampo & "PRODUTO: " & .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value & vbNewLine _
                                                        & "LOTE: " & .Fields("CD_LOTE").Value & " - " & .Fields("DS_LOTE").Value & vbNewLine _
                                                        & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value & "     Quantidade Solicitada: " & Nr_Quantidade & vbNewLine
                                frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Validação Estoque."
                                CnBanco.Execute("INSERT INTO DBO.TMP_VALIDACAO_ESTOQUE (    CD_USUARIO," _
                                              & "             CD_MATERIAL," _
                                              & "                            DS_MATERIAL," _
                                              & "                           CD_LOTE," _
                                              & "                           DS_LOTE," _
                                              & "                          NR_QUANTIDADE_DISPONIVEL," _
                                              & "                                                NR_QUANTIDADE_SOLICITADA," _
                                              & "                       NR_QUANTIDADE_OUTROS_PEDIDOS," _
                                              & "                             VL_DIFERENCA) VALUES" _
                                              & "                                      (" & Codigo_Usuario & ", " _
                                              & .Fields("CD_MATERIAL").Value & ", " _
                                              & "'" & Replace(.Fields("DS_MATERIAL").Value & "", "'", "''") & "', " _
                                              & .Fields("CD_LOTE").Value & ", " _
                                              & "'" & Replace(.Fields("DS_LOTE").Value & "", "'", "''") & "', " _
                                              & Replace(CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value), ",", ".") & ", " _
                                              & Replace(CDbl(Nr_Quantidade), ",", ".") & ", " _
                                              & Replace(CDbl(X_NR_QUANTIDADE), ",", ".") & ", " _
                                              & Replace(CDbl(VL_DIFERENCA), ",", ".") & ")")

                            End If
                            X_Quantidade_Disponivel = False
                        End If
                    Else
                        ' Cod_Lote was made numeric at the start, so this test holds here. An
                        ' empty result, with or without a lot, is therefore reported as missing
                        ' stock with an available quantity of 0,00.
                        If IsNumeric(Cod_Lote) Then
                            If X_Exibir_MSG Then
                                MsgBox("Não Existe Estoque para o Lote Solicitado." & vbNewLine & vbNewLine _
                                     & "Estoque Disponível: 0,00" & vbNewLine _
                                     & "Quantidade Solicitada: " & Nr_Quantidade & vbNewLine _
                                     & "PRODUTO: " & Cd_Material & vbNewLine _
                                     & "LOTE: " & Cod_Lote, vbExclamation, My.Application.Info.Title)
                            Else
                                Dim X_NR_QUANTIDADE = Sum_Campo_Tabela("NR_QUANTIDADE", "SEL_PEDIDOS_ITENS", "CD_MATERIAL = " & Cd_Material & " AND X_FINALIZACAO = 0 AND X_PERDIDO = 0 AND X_ORCAMENTO = 0 AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial)
                                ' No stock row exists, so zero is the available quantity. For
                                ' example, 5 requested with 2 on other orders gives 0 - 5 - 2 =
                                ' -7.
                                Dim VL_DIFERENCA = 0 - Nr_Quantidade - X_NR_QUANTIDADE
                                Variaveis.txt_DescCampo = Variaveis.txt_DescCampo & "PRODUTO: " & Cd_Material & vbNewLine _
                                                        & "LOTE: " & Cod_Lote & vbNewLine _
                                                        & "Estoque Disponível: 0,00" & "     Quantidade Solicitada: " & Nr_Quantidade & vbNewLine
                                frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Validação Estoque."
                                ' The material and lot descriptions come from no query here, so
                                ' the fixed text 'NAO ENCONTRADO NO ESTOQUE' fills both. The
                                ' literal 0 fills NR_QUANTIDADE_DISPONIVEL.
                                CnBanco.Execute("INSERT INTO DBO.TMP_VALIDACAO_ESTOQUE (    CD_USUARIO," _
                                              & "             CD_MATERIAL," _
                                              & "      DS_MATERIAL," _
                                              & "                    CD_LOTE," _
                                              & "       DS_LOTE," _
                                              & "                    NR_QUANTIDADE_DISPONIVEL," _
                                              & " NR_QUANTIDADE_SOLICITADA," _
                                              & "                        NR_QUANTIDADE_OUTROS_PEDIDOS," _
                                              & "                             VL_DIFERENCA) VALUES" _
                                              & "                                      (" & Codigo_Usuario & ", " _
                                              & Cd_Material & ", " _
                                              & "'NAO ENCONTRADO NO ESTOQUE', " _
                                              & Cod_Lote & ", " _
                                              & "'NAO ENCONTRADO NO ESTOQUE', " _
                                              & "0,                    " _
                                              & Replace(CDbl(Nr_Quantidade), ",", ".") & ", " _
                                              & Replace(CDbl(X_NR_QUANTIDADE), ",", ".") & ", " _
                                              & Replace(CDbl(VL_DIFERENCA), ",", ".") & ")")
                            End If
                            X_Quantidade_Disponivel = False
                        End If
                    End If

                    ' The almoxarifado check runs after the material or lot check, whatever that
                    ' check returned. It needs the global X_Controle_por_Almoxarifado to equal 1
                    ' and a positive almoxarifado code. It can only add another failure to the
                    ' result.
                    If Variaveis.X_Controle_por_Almoxarifado = 1 AndAlso Cod_Almoxarifado > 0 Then
                        ' State 1 is the ADO open state. The recordset must be closed before
                        ' Abrir_RecordSet reopens the same object with the new query.
                        If .State = 1 Then
                            .Close()
                        End If
                        ' This query has the same shape as the lot query: entries minus exits per
                        ' almoxarifado and material, filtered by filial and session company. The
                        ' figure is aliased NR_ESTOQUE_DISPONIVEL again so the comparison code
                        ' matches.
                        Qr_Sql = "SELECT CD_ALMOXARIFADO, " _
                               & "DS_ALMOXARIFADO, " _
                               & "CD_MATERIAL, " _
                               & "DS_MATERIAL, " _
                               & "SUM(NR_ENTRADA) - SUM(NR_SAIDA) AS NR_ESTOQUE_DISPONIVEL " _
                               & "FROM DBO.SEL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO " _
                               & "WHERE (CD_MATERIAL = " & Cd_Material & ") " _
                               & "AND (CD_ALMOXARIFADO = " & Cod_Almoxarifado & ") " _
                               & "AND (CD_FILIAL = " & Cd_Filial & ") " _
                               & "AND (CD_EMPRESA = " & Codigo_Empresa & ") " _
                               & "GROUP BY CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_MATERIAL, DS_MATERIAL"
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rs, Qr_Sql)
                        Qr_Sql = String.Empty
                        If .RecordCount > 0 Then
                            ' Same numeric comparison as above, against the almoxarifado's
                            ' balance. A shortfall either shows a message or is logged silently,
                            ' and the result becomes False either way.
                            If CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value) < CDbl(Nr_Quantidade) Then
                                If X_Exibir_MSG Then
                                    MsgBox("Quantidade Solicitada Indisponível no Almoxarifado." & vbNewLine & vbNewLine _
                                         & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine _
                                         & "Quantidade Solicitada: " & Nr_Quantidade & vbNewLine _
                                         & "PRODUTO: " & .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value & vbNewLine _
                                         & "ALMOXARIFADO: " & .Fields("CD_ALMOXARIFADO").Value & " - " & .Fields("DS_ALMOXARIFADO").Value, vbExclamation, My.Application.Info.Title)
                                Else
                                    Dim X_NR_QUANTIDADE = Sum_Campo_Tabela("NR_QUANTIDADE", "SEL_PEDIDOS_ITENS", "CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND X_FINALIZACAO = 0 AND X_PERDIDO = 0 AND X_ORCAMENTO = 0 AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial)
                                    ' The difference is taken from the almoxarifado balance. For
                                    ' example, 6 available, 4 requested and 5 on other orders
                                    ' gives -3.
                                    Dim VL_DIFERENCA = .Fields("NR_ESTOQUE_DISPONIVEL").Value - Nr_Quantidade - X_NR_QUANTIDADE
                                    Variaveis.txt_DescCampo = Variaveis.txt_DescCampo & "PRODUTO: " & .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value & vbNewLine _
                                                            & "ALMOXARIFADO: " & .Fields("CD_ALMOXARIFADO").Value & " - " & .Fields("DS_ALMOXARIFADO").Value & vbNewLine _
                                                            & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value & "     Quantidade Solicitada: " & Nr_Quantidade & vbNewLine
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Validação Estoque."
                                    CnBanco.Execute("INSERT INTO DBO.TMP_VALIDACAO_ESTOQUE (    CD_USUARIO," _
                                                  & "             CD_MATERIAL," _
                                                  & "                            DS_MATERIAL," _
                                                  & "                           CD_ALMOXARIFADO," _
                                                  & "                           DS_ALMOXARIFADO," _
                                                  & "                          NR_QUANTIDADE_DISPONIVEL," _
                                                  & "                                                NR_QUANTIDADE_SOLICITADA," _
                                                  & "                        NR_QUANTIDADE_OUTROS_PEDIDOS," _
                                                  & "                             VL_DIFERENCA) VALUES" _
                                                  & "                                      (" & Codigo_Usuario & ", " _
                                                  & .Fields("CD_MATERIAL").Value & ", " _
                                                  & "'" & Replace(.Fields("DS_MATERIAL").Value & "", "'", "''") & "', " _
                                                  & .Fields("CD_ALMOXARIFADO").Value & ", " _
                                                  & "'" & Replace(.Fields("DS_ALMOXARIFADO").Value & "", "'", "''") & "', " _
                                                  & Replace(CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value), ",", ".") & ", " _
                                                  & Replace(CDbl(Nr_Quantidade), ",", ".") & ", " _
                                                  & Replace(CDbl(X_NR_QUANTIDADE), ",", ".") & ", " _
                                                  & Replace(CDbl(VL_DIFERENCA), ",", ".") & ")")

                                End If
                                X_Quantidade_Disponivel = False
                            End If
                        Else
                            ' No row for this material in the almoxarifado counts as zero stock.
                            ' The code handles it like the missing-lot case, with the fixed
                            ' description and 0 as the available quantity.
                            If X_Exibir_MSG Then
                                MsgBox("Não Existe Estoque para o Almoxarifado Solicitado." & vbNewLine & vbNewLine _
                                     & "Estoque Disponível: 0,00" & vbNewLine _
                                     & "Quantidade Solicitada: " & Nr_Quantidade & vbNewLine _
                                     & "PRODUTO: " & Cd_Material & vbNewLine _
                                     & "ALMOXARIFADO: " & Cod_Almoxarifado, vbExclamation, My.Application.Info.Title)
                            Else
                                Dim X_NR_QUANTIDADE = Sum_Campo_Tabela("NR_QUANTIDADE", "SEL_PEDIDOS_ITENS", "CD_MATERIAL = " & Cd_Material & " AND X_FINALIZACAO = 0 AND X_PERDIDO = 0 AND X_ORCAMENTO = 0 AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial)
                                Dim VL_DIFERENCA = 0 - Nr_Quantidade - X_NR_QUANTIDADE
                                Variaveis.txt_DescCampo = Variaveis.txt_DescCampo & "PRODUTO: " & Cd_Material & vbNewLine _
                                                        & "ALMOXARIFADO: " & Cod_Almoxarifado & vbNewLine _
                                                        & "Estoque Disponível: 0,00     Quantidade Solicitada: " & Nr_Quantidade & vbNewLine
                                frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Validação Estoque."
                                CnBanco.Execute("INSERT INTO DBO.TMP_VALIDACAO_ESTOQUE (    CD_USUARIO," _
                                              & "             CD_MATERIAL," _
                                              & "      DS_MATERIAL," _
                                              & "                    CD_ALMOXARIFADO," _
                                              & "       DS_ALMOXARIFADO," _
                                              & "            NR_QUANTIDADE_DISPONIVEL," _
                                              & " NR_QUANTIDADE_SOLICITADA," _
                                              & "                        NR_QUANTIDADE_OUTROS_PEDIDOS," _
                                              & "                             VL_DIFERENCA) VALUES" _
                                              & "                                      (" & Codigo_Usuario & ", " _
                                              & Cd_Material & ", " _
                                              & "'NAO ENCONTRADO NO ESTOQUE', " _
                                              & Cod_Almoxarifado & ", " _
                                              & "'NAO ENCONTRADO NO ESTOQUE', " _
                                              & "0,                    " _
                                              & Replace(CDbl(Nr_Quantidade), ",", ".") & ", " _
                                              & Replace(CDbl(X_NR_QUANTIDADE), ",", ".") & ", " _
                                              & Replace(CDbl(VL_DIFERENCA), ",", ".") & ")")

                            End If
                            X_Quantidade_Disponivel = False

                        End If
                    End If
                    ' The recordset is closed and released once both checks are done. This runs
                    ' only when the stock checks ran, since it sits inside the X_ProcessaEstoque
                    ' block.
                    .Close()
                    rs = Nothing
                End With
                ' The shared caller-tracking variable is cleared and the status bar is reset only
                ' after a full check. The skipped-check path leaves both as they were.
                Variaveis.frm_Chamou = ""
                frm_Principal.st_Status.Text = "Pronto."
            End If
            ' True means every check that ran found enough stock, or that the CME flag skipped the
            ' checks entirely.
            Return X_Quantidade_Disponivel
        Catch Ex As Exception
            ' Any exception is passed to Trata_Erros with the method name appended. The function
            ' then ends without a Return, so the caller receives False, the Boolean default.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

End Module
