' Turns the budget shown on the form into a production order inside one database transaction. It
' writes a header row, then one produced-product row per budget item. When the company flag allows
' it, it also writes one consumption row per technical-sheet component of each produced product.
' Gera_Ordem_Producao drives the whole path. It uses Valor_Numerico_Sql to check the budget and
' client codes before they are pasted into SQL, and Get_Regra_Consumo_Sem_Tabela to turn a
' component's rule text into a quantity by having the database evaluate it. Status text on
' frm_Principal is updated before each slow step, and each recordset uses a client-side cursor.
Imports prj_PDV.Procedures
Imports prj_PDV.Funcoes
Imports nMivorio_NFe
Imports BemaFiscal
Imports System.Drawing.Printing

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

#Region "Procedures e Funções"

    ''' <summary>
    ''' Refuses to run twice for the same budget, then writes header, items and consumption in that
    ''' order, because each step reads keys written by the one before: the header identity feeds the
    ''' item rows, and the item rows are read back to drive consumption. Any exception attempts a
    ''' rollback and is reported through Trata_Erros.
    ''' </summary>
    Private Sub Gera_Ordem_Producao()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando se o Orçamento já gerou Ordem de Produção."
            ' DoEvents lets the new status text paint before the blocking query starts; without it
            ' the message would not appear while the database call runs.
            Application.DoEvents()

            Dim rs As New ADODB.Recordset
            Dim sSQL As String = String.Empty
            Dim CD_ENTRADA As String
            ' Validated before use: a label that is not a whole number throws here, before any
            ' transaction starts, and lands in the Catch below.
            Dim sCD_ORCAMENTO As String = Valor_Numerico_Sql(lbl_Cod.Text)

            With rs
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' An existing order is found by its CD_ORCAMENTO link alone; this check is what
                ' keeps the method from creating a second order for the same budget.
                sSQL = "SELECT CD_ENTRADA, CD_ORCAMENTO FROM DBO.TBL_ORDEM_PRODUCAO WHERE CD_ORCAMENTO = " & sCD_ORCAMENTO

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs, sSQL)
                sSQL = String.Empty

                If .RecordCount > 0 Then
                    MsgBox("Atenção! Ordem de Produção Já Gerada." & vbNewLine & _
                           "Código da Ordem de Produção: " & .Fields("CD_ENTRADA").Value, vbExclamation, My.Application.Info.Title)
                    .Close()
                    rs = Nothing
                    Exit Sub
                Else
                    .Close()
                    rs = Nothing
                End If

            End With

            Dim sCD_CLIENTE As String = Valor_Numerico_Sql(txt_Cliente.Text)

            ' From here on every write belongs to one transaction; if it cannot be opened the
            ' method stops with nothing written.
            If Transacao_Iniciar(Me) = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Gerando Ordem de Produção."
            Application.DoEvents()

            ' Origin 18 and status 1 are fixed literals for orders created here. DS_OBS keeps the
            ' user's note with quotes doubled and appends the budget reference, e.g. note Urgente
            ' on budget 123 gives 'Urgente IMPORTADO ORCAMENTO NR. 123', while an empty note gives
            ' only the reference. DT_ENTREGA and DT_ENTRADA both take the delivery date box,
            ' parsed by CDate under the current culture and written year-first for CONVERT style
            ' 102.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_PRODUCAO (" & _
                                       "    CD_USUARIO, " & _
                                       "    CD_USUARIOAT, " & _
                                       "    CD_EMPRESA, " & _
                                       "    CD_FILIAL, " & _
                                       "    CD_ORIGEM_DADOS, " & _
                                       "CD_STATUS, " & _
                                       "CD_CLIENTE, " & _
                                       "CD_ORCAMENTO, " & _
                                       "    DS_OBS, " & _
                                       "    DT_ENTREGA, " & _
                                       "    DT_ENTRADA, " & _
                                       "    DT_CADASTRO, " & _
                                       "    DT_ATUALIZACAO)" & _
                                       "VALUES " & _
                                       "(" & Codigo_Usuario & ", " & _
                                             Codigo_Usuario & ", " & _
                                             Codigo_Empresa & ", " & _
                                             Codigo_Filial & ", " & _
                                             "18, " & _
                                             "1, " & _
                                             "" & sCD_CLIENTE & ", " & _
                                             "" & sCD_ORCAMENTO & ", '" & _
                                              IIf(Trim(txt_OBS.Text) = "", "", Replace(txt_OBS.Text, "'", "''") & " ") & _
                                              "IMPORTADO ORCAMENTO NR. " & sCD_ORCAMENTO & "', " & _
                                             "CONVERT(DATETIME, '" & Format(CDate(txt_DtEntrega.Text), "yyyy/MM/dd") & "',102), " & _
                                             "CONVERT(DATETIME, '" & Format(CDate(txt_DtEntrega.Text), "yyyy/MM/dd") & "',102), " & _
                                             " GETDATE(),  " & _
                                             " GETDATE())")

            ' The new order's key is read back right after the insert, inside the same
            ' transaction, and becomes CD_ENTRADA on every child row below.
            CD_ENTRADA = Busca_Identity("TBL_ORDEM_PRODUCAO")

            If IsNumeric(CD_ENTRADA) = True Then

                Dim rsitens As New ADODB.Recordset
                With rsitens
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    sSQL = "SELECT * FROM DBO.SEL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & sCD_ORCAMENTO

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rsitens, sSQL)
                    sSQL = String.Empty

                    If .RecordCount > 0 Then
                        Dim seq As Long
                        ' CD_ITEM is numbered 1, 2, 3 in the order the view returns the items;
                        ' these numbers are later copied into CD_ITEM_PRODUZIDO on the consumption
                        ' rows.
                        seq = 1
                        While Not .EOF

                            ' Requested and produced quantities both start as the budget quantity.
                            ' CDbl followed by Replace turns a culture-formatted number such as
                            ' 2,5 into the SQL literal 2.5. A null lot is written as the SQL
                            ' keyword NULL.
                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO (" & _
                                                       "    CD_ENTRADA, " & _
                                                       "    CD_MATERIAL, " & _
                                                       "    CD_ITEM, " & _
                                                       "    CD_LOTE, " & _
                                                       "    CD_USUARIO, " & _
                                                       "    CD_USUARIOAT, " & _
                                                       "    DS_MATERIAL, " & _
                                                       "    DS_UNIDADE, " & _
                                                       "    NR_QUANTIDADE_PRODUZIDA, " & _
                                                       "    NR_QUANTIDADE_SOLICITADA, " & _
                                                       "    DT_CADASTRO, " & _
                                                       "    DT_ATUALIZACAO)" & _
                                                       "VALUES " & _
                                                       "(" & CD_ENTRADA & ", " & _
                                                             .Fields("CD_MATERIAL").Value & ", " & _
                                                             seq & ", " & _
                                                             IIf(IsDBNull(.Fields("CD_LOTE").Value) = True, "NULL", .Fields("CD_LOTE").Value) & ", " & _
                                                             Codigo_Usuario & ", " & _
                                                             Codigo_Usuario & ", '" & _
                                                             Replace(.Fields("DS_MATERIAL").Value & "", "'", "''") & "', '" & _
                                                             Replace(.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " & _
                                                             Replace(CDbl(.Fields("NR_QUANTIDADE").Value), ",", ".") & ", " & _
                                                             Replace(CDbl(.Fields("NR_QUANTIDADE").Value), ",", ".") & ", " & _
                                                             " GETDATE(),  " & _
                                                             " GETDATE())")

                            seq = seq + 1

                            .MoveNext()
                        End While
                    Else
                        ' A budget without items cancels the whole transaction, removing the
                        ' header just inserted, and returns without any message.
                        .Close()
                        rsitens = Nothing
                        Call Transacao_Cancelar(Me)
                        Exit Sub
                    End If

                    .Close()
                    rsitens = Nothing

                End With

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando se Empresa Gera Consumo Automático."
                Application.DoEvents()

                ' Consumption rows are generated only when Busca_Campo_Tabela returns True for the
                ' company's X_GERA_MSG_CONSUMO_OP column; otherwise the order is committed with
                ' products only.
                If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, _
                                      "", _
                                      "X_GERA_MSG_CONSUMO_OP", _
                                      "TBL_EMPRESAS", _
                                      "CD_EMPRESA = " & Codigo_Empresa, _
                                      "", _
                                      "", _
                                      False) Then


                    ' Kept as strings so the values read from each produced row can be tested with
                    ' IsNumeric and pasted straight into SQL.
                    Dim CD_MATERIAL As String = ""
                    Dim NR_QUANTIDADE_PRODUZIDA As String = ""
                    Dim CD_ITEM_PRODUZIDO As String = ""
                    Dim NR_QUANTIDADE_APONTADA As String = ""

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produto a Produzir."
                    Application.DoEvents()
                    Dim rsprod As New ADODB.Recordset
                    With rsprod
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        ' Reads back the rows just inserted rather than reusing the budget
                        ' recordset, so material, CD_ITEM and produced quantity come exactly as
                        ' stored.
                        sSQL = "SELECT CD_MATERIAL, CD_ITEM, NR_QUANTIDADE_PRODUZIDA FROM DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO WHERE CD_ENTRADA = " & CD_ENTRADA

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rsprod, sSQL)
                        sSQL = String.Empty

                        If .RecordCount > 0 Then
                            While Not .EOF

                                CD_MATERIAL = .Fields("CD_MATERIAL").Value
                                NR_QUANTIDADE_PRODUZIDA = .Fields("NR_QUANTIDADE_PRODUZIDA").Value
                                CD_ITEM_PRODUZIDO = .Fields("CD_ITEM").Value

                                ' A produced row whose material is not numeric is skipped, with no
                                ' consumption rows and no message.
                                If IsNumeric(CD_MATERIAL) = True Then

                                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Ficha Técnica."
                                    Application.DoEvents()

                                    Dim rsficha As New ADODB.Recordset
                                    With rsficha
                                        .ActiveConnection = ConexaoBd.CnBanco
                                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                                        ' Each row of the view is one component of the product's
                                        ' technical sheet; a product without a sheet adds nothing.
                                        sSQL = "SELECT * FROM DBO.SEL_MATERIAIS_FICHA_TECNICA WHERE CD_MATERIAL = " & CD_MATERIAL

                                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rsficha, sSQL)
                                        sSQL = String.Empty

                                        If .RecordCount > 0 Then
                                            ' Numbering continues from the consumption rows
                                            ' already counted for this order, so components of a
                                            ' second product follow those of the first instead of
                                            ' restarting at 1.
                                            .MoveFirst()
                                            ' AJUSTADO PARA CONSUMIR TODAS AS FICHAS TÉCNICAS
                                            Dim seq As Integer = Busca_Count("TBL_ORDEM_PRODUCAO_CONSUMO", "CD_ENTRADA  = " & CD_ENTRADA) + 1
                                            While Not .EOF
                                                ' Per-unit quantity from the sheet, falling back to
                                                ' 1 when the field is null or not numeric.
                                                NR_QUANTIDADE_APONTADA = IIf(IsNumeric(.Fields("NR_QUANTIDADE").Value), .Fields("NR_QUANTIDADE").Value, 1)
                                                ' AJUSTADO PARA CONSUMIR TODAS AS FICHAS TÉCNICAS
                                                If IsDBNull(.Fields("DS_REGRA_TABELA").Value) = False Then
                                                    ' A rule, when present, overrides that quantity. If
                                                    ' the rule yields nothing or fails, the quantity
                                                    ' above is kept in its place.
                                                    NR_QUANTIDADE_APONTADA = Get_Regra_Consumo_Sem_Tabela(.Fields("CD_MATERIAL_FICHA_TECNICA").Value, .Fields("DS_REGRA_TABELA").Value, NR_QUANTIDADE_APONTADA)
                                                End If

                                                frm_Principal.st_Status.Text = "Aguarde... Buscando Custo Médio do Produto - " & .Fields("CD_MATERIAL_FICHA_TECNICA").Value
                                                Application.DoEvents()

                                                ' Average cost of the component at the current
                                                ' branch; it must convert with CDbl below, otherwise
                                                ' the exception rolls back the whole order.
                                                Dim nCusto As String = Busca_CustoMedio(.Fields("CD_MATERIAL_FICHA_TECNICA").Value, Codigo_Filial)

                                                frm_Principal.st_Status.Text = "Aguarde... Importando Produto - " & .Fields("CD_MATERIAL_FICHA_TECNICA").Value
                                                Application.DoEvents()
                                                ' VL_CUSTO_MEDIO gets the average cost,
                                                ' NR_QUANTIDADE_FT the per-unit quantity, and
                                                ' VL_CUSTO_TOTAL_QUANTIDADE_FT the sheet's VL_CUSTO.
                                                ' NR_QUANTIDADE_APONTADA is per-unit times produced,
                                                ' and the last column is VL_CUSTO times that.
                                                ' Example: 2.5 per unit for 4 produced gives 10, and
                                                ' VL_CUSTO 3 gives 30.
                                                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_CONSUMO (" & _
                                                                       "    CD_ENTRADA, " & _
                                                                       "    CD_MATERIAL, " & _
                                                                       "    CD_ITEM, " & _
                                                                       "    CD_ITEM_PRODUZIDO, " & _
                                                                       "    CD_USUARIO, " & _
                                                                       "    CD_USUARIOAT, " & _
                                                                       "    DS_MATERIAL, " & _
                                                                       "    DS_UNIDADE, " & _
                                                                       "    VL_CUSTO_MEDIO, " & _
                                                                       "    NR_QUANTIDADE_FT, " & _
                                                                       "    VL_CUSTO_TOTAL_QUANTIDADE_FT, " & _
                                                                       "    NR_QUANTIDADE_APONTADA, " & _
                                                                       "    VL_CUSTO_TOTAL_QUANTIDADE_APONTADA)" & _
                                                                       "VALUES " & _
                                                                       "(" & CD_ENTRADA & ", " & _
                                                                             .Fields("CD_MATERIAL_FICHA_TECNICA").Value & ", " & _
                                                                             seq & ", " & _
                                                                             CD_ITEM_PRODUZIDO & ", " & _
                                                                             Codigo_Usuario & ", " & _
                                                                             Codigo_Usuario & ", '" & _
                                                                             Replace(.Fields("DS_MATERIAL_FICHA_TECNICA").Value & "", "'", "''") & "', '" & _
                                                                             Replace(.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " & _
                                                                             Replace(CDbl(nCusto), ",", ".") & ", " & _
                                                                             Replace(CDbl(NR_QUANTIDADE_APONTADA), ",", ".") & ", " & _
                                                                             Replace(CDbl(.Fields("VL_CUSTO").Value), ",", ".") & ", " & _
                                                                             Replace(CDbl(NR_QUANTIDADE_APONTADA) * CDbl(NR_QUANTIDADE_PRODUZIDA), ",", ".") & ", " & _
                                                                             Replace(CDbl(.Fields("VL_CUSTO").Value * (CDbl(NR_QUANTIDADE_APONTADA) * CDbl(NR_QUANTIDADE_PRODUZIDA))), ",", ".") & ")")
                                                seq = seq + 1
                                                .MoveNext()
                                            End While
                                        End If
                                        .Close()
                                        rsficha = Nothing
                                    End With
                                End If

                                ' Advances the outer produced-product recordset, which stays open
                                ' while each sheet recordset is opened and closed inside it.
                                .MoveNext()
                            End While
                        Else
                            ' Nothing was read back, so the holders are cleared and the count
                            ' check below reports the empty result.
                            CD_MATERIAL = ""
                            NR_QUANTIDADE_PRODUZIDA = ""
                            CD_ITEM_PRODUZIDO = ""
                        End If

                        .Close()
                        rsprod = Nothing
                    End With

                    ' Only a warning: an order with no consumption rows is still committed below.
                    If Busca_Count("TBL_ORDEM_PRODUCAO_CONSUMO", "CD_ENTRADA  = " & CD_ENTRADA) <= 0 Then
                        MsgBox("Nenhum Produto de Consumo foi Lançado para Ordem de Produção.", vbExclamation, My.Application.Info.Title)
                    End If
                End If

            End If

            ' The commit happens only here, after all inserts; if finishing fails the method
            ' leaves without the success message.
            If Transacao_Finalizar(Me) = False Then Exit Sub

            MsgBox("Ordem de Produção Gerado com Sucesso." & vbNewLine & _
                   "Código da Ordem de Produção: " & CD_ENTRADA, vbInformation, My.Application.Info.Title)

        Catch ex As Exception
            ' Rollback is attempted even when the failure came before Transacao_Iniciar, so its
            ' own error is swallowed to let the original one be reported.
            Try
                Call Transacao_Cancelar(Me)
            Catch
            End Try
            ' The method name is appended so the report shows where the failure happened.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Makes a code fit to concatenate into SQL as a bare number. Surrounding spaces are trimmed,
    ''' only digits with an optional leading sign are accepted, and the result is rewritten in
    ''' invariant form. Example: ' 0042 ' gives 42 and '-7' gives -7, while '12.5', '1,000' or an
    ''' empty box throw ArgumentException, which the caller's Catch reports.
    ''' </summary>
    Private Function Valor_Numerico_Sql(ByVal Valor As String) As String
        Dim nValor As Long
        If Long.TryParse(Trim(Valor), System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.CultureInfo.InvariantCulture, nValor) = False Then
            Throw New ArgumentException("Valor numérico inválido: " & Valor)
        End If
        Return nValor.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Evaluates a consumption rule for a sheet component by filling its @ placeholders with the
    ''' component's dimensions and letting SQL Server compute the expression. The incoming quantity
    ''' is returned whenever no value comes back.
    ''' </summary>
    Private Function Get_Regra_Consumo_Sem_Tabela(ByVal Cod_Material As String, ByVal Ds_Regra As String, ByVal Nr_Quantidade As String) As String
        Dim Nr_Resultado As String = Nr_Quantidade

        Try
            ' Declared as String so field values and the literal 0 can be spliced into the rule
            ' text. The table quantity and the two item dimensions are never read from anywhere,
            ' so their placeholders always become 0.
            Dim Nr_Largura_Produto As String = 0
            Dim Nr_Altura_Produto As String = 0
            Dim Nr_Indice_Produto As String = 0
            Dim Nr_Comprimento_Produto As String = 0
            Dim Nr_Densidade_Produto As String = 0
            Dim Nr_Espessura_Produto As String = 0
            Dim Nr_Indice_Peso_Produto As String = 0
            Dim Nr_Quantidade_Tabela As String = 0
            Dim Nr_Altura_Item As String = 0
            Dim Nr_Largura_Item As String = 0
            Dim SQL As String = String.Empty

            '== Busca as informações relativas as regras
            Dim rs As New ADODB.Recordset
            With rs
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Dimensions come from the component material passed in, not from the produced
                ' product.
                SQL = "SELECT NR_LARGURA, " & _
                                           "NR_ALTURA, " & _
                                           "NR_INDICE_CALCULO_QUANTIDADE_PESO, " & _
                                           "NR_COMPRIMENTO, " & _
                                           "NR_DENSIDADE, " & _
                                           "NR_ESPESSURA, " & _
                                           "NR_INDICE " & _
                                "FROM DBO.SEL_MATERIAIS " & _
                                "WHERE (CD_MATERIAL = " & Cod_Material & ")"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs, SQL)
                SQL = String.Empty

                ' When the material is missing, every dimension stays 0. A null field cannot be
                ' assigned to a String, so it throws and the incoming quantity is returned.
                If .RecordCount > 0 Then
                    Nr_Largura_Produto = .Fields("NR_LARGURA").Value
                    Nr_Altura_Produto = .Fields("NR_ALTURA").Value
                    Nr_Indice_Peso_Produto = .Fields("NR_INDICE_CALCULO_QUANTIDADE_PESO").Value
                    Nr_Comprimento_Produto = .Fields("NR_COMPRIMENTO").Value
                    Nr_Densidade_Produto = .Fields("NR_DENSIDADE").Value
                    Nr_Espessura_Produto = .Fields("NR_ESPESSURA").Value
                    Nr_Indice_Produto = .Fields("NR_INDICE").Value
                End If

                .Close()
            End With
            rs = Nothing

            ' Plain text substitution. No placeholder name is a prefix of another, so the
            ' replacement order does not change the result. Example: '@NR_LARGURA_PRODUTO *
            ' @NR_ALTURA_PRODUTO' with width 1,2 and height 3 becomes '1,2 * 3'.
            Ds_Regra = Replace(Ds_Regra, "@NR_QUANTIDADE_TABELA", Nr_Quantidade_Tabela)
            Ds_Regra = Replace(Ds_Regra, "@NR_ALTURA_ITEM", Nr_Altura_Item)
            Ds_Regra = Replace(Ds_Regra, "@NR_LARGURA_ITEM", Nr_Largura_Item)
            Ds_Regra = Replace(Ds_Regra, "@NR_LARGURA_PRODUTO", Nr_Largura_Produto)
            Ds_Regra = Replace(Ds_Regra, "@NR_ALTURA_PRODUTO", Nr_Altura_Produto)
            Ds_Regra = Replace(Ds_Regra, "@NR_INDICE_PESO_PRODUTO", Nr_Indice_Peso_Produto)
            Ds_Regra = Replace(Ds_Regra, "@NR_COMPRIMENTO_PRODUTO", Nr_Comprimento_Produto)
            Ds_Regra = Replace(Ds_Regra, "@NR_DENSIDADE_PRODUTO", Nr_Densidade_Produto)
            Ds_Regra = Replace(Ds_Regra, "@NR_ESPESSURA_PRODUTO", Nr_Espessura_Produto)
            Ds_Regra = Replace(Ds_Regra, "@NR_INDICE_PRODUTO", Nr_Indice_Produto)
            frm_Principal.st_Status.Text = "Aguarde... Calculando Tabela Consumo Ficha Técnica."
            Application.DoEvents()

            Dim rs2 As New ADODB.Recordset
            With rs2
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Commas become dots so culture-formatted decimals are valid SQL, turning the
                ' example into SELECT 1.2 * 3 AS NR_CALCULO. Only the first row returned is used,
                ' and an empty table leaves the incoming quantity.
                SQL = "SELECT " & Replace(Ds_Regra, ",", ".") & " AS NR_CALCULO " & _
                      "FROM DBO.TBL_MATERIAIS_TABELA_CONSUMO_ITENS"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs2, SQL)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    Nr_Resultado = .Fields("NR_CALCULO").Value
                End If

                .Close()
            End With

            rs2 = Nothing

            Return Nr_Resultado

        Catch ex As Exception
            ' Any failure, including a rule that is not valid SQL, is reported and the fallback
            ' quantity is returned so the caller keeps inserting.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Return Nr_Resultado
        End Try
    End Function

#End Region

End Class
