' Creates automatic cost-split rows in TBL_CUSTOS_DESDOBRADOS for one invoice, but only when the
' current branch's cost regime field equals 1. Comando 0 handles billing invoices (origin 2): it
' first writes one row per grouped product line that has a sales cost center, then one row per
' grouped service line, resolving that row's cost center and management account from three
' candidate sources. Comando 1 handles other notes (origin 7), picking purchase or sales fields by
' operation type. Each inserted row carries its value, its percentage of the invoice total and a
' running item number. Progress is shown in the main form's status bar, and errors go to
' Trata_Erros.
Imports ADODB

Partial Module Procedures

    ''' <summary>
    ''' Comando 0 reads billing-invoice views and Comando 1 reads other-notes views. Any other value
    ''' inserts nothing but still ends with the "Pronto." status. Cod_Lancamento is concatenated
    ''' directly into every WHERE clause, which is why the numeric check below runs first.
    ''' </summary>
    Public Sub Gera_Desdobramento_Custos_Automatico(Comando As Long, Cod_Lancamento As String)
        ' Both recordsets are declared outside the Try so that the Catch block can close whichever
        ' one is still open.
        Dim Rst_Desdob As Recordset = Nothing
        Dim CustoPerc As Recordset = Nothing
        Try

            Dim Str_SQL As String
            Dim lngItem As Long
            Dim Dta_Atual As String

            ' A non-numeric code returns silently, before any status text is set or any query is
            ' built.
            If Not IsNumeric(Cod_Lancamento) Then
                Exit Sub
            End If
            ' Verifica Regime de Apuração Custos. 1=Por Estabelecimento; 2=Consolidado Empresa.
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Empresa usa Desdobramento de Custos."

            ' The regime field is read for the current branch and company. Any value other than 1
            ' skips all work and goes straight to the "Pronto." status.
            If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "NR_REGIME_APURACAO_CUSTOS", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False) = 1 Then
                Rst_Desdob = New Recordset
                Str_SQL = ""

                Select Case Comando
                    Case 0
                        ' Busca_MaxItem's result is written unchanged as CD_ITEM of the first new
                        ' row and is then incremented per row. The same counter runs through both
                        ' the product loop and the service loop, so all origin-2 rows of this
                        ' invoice are numbered in one sequence.
                        lngItem = Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ORIGEM = 2")

                        frm_Principal.st_Status.Text = "Aguarde... Buscando Dados para Desdobramento Automático."
                        With Rst_Desdob
                            .ActiveConnection = CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                            If .State = 1 Then .Close()
                            ' VL_PRODUTOS and VL_SERVICOS are per-invoice values, so grouping by
                            ' them does not split rows. The result is one row per account, cost
                            ' center and emission date. For example, items of 300 and 200 in
                            ' center 5 plus 500 in center 8 on a 1000 invoice give two rows, each
                            ' with VL_TOTAL 500 and VL_TOTAL_NF 1000.
                            Str_SQL = "SELECT CD_CONTA_GERENCIAL_SAIDA, CD_CENTRO_CUSTO_VENDA, DT_EMISSAO, " &
                                             "(VL_PRODUTOS + VL_SERVICOS) AS VL_TOTAL_NF, " &
                                             "SUM(VL_TOTAL) AS VL_TOTAL " &
                                      "FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS " &
                                      "WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND " &
                                            "CD_CENTRO_CUSTO_VENDA IS NOT NULL " &
                                      "GROUP BY CD_CONTA_GERENCIAL_SAIDA, " &
                                               "CD_CENTRO_CUSTO_VENDA, " &
                                               "DT_EMISSAO, " &
                                               "VL_PRODUTOS, " &
                                               "VL_SERVICOS"
                            ' Opening with a client-side cursor location is what makes RecordCount
                            ' usable in the check that follows.
                            .Open(Str_SQL, , 2, 2)
                            Str_SQL = String.Empty
                            If .RecordCount > 0 Then
                                CustoPerc = New Recordset
                                CustoPerc.ActiveConnection = CnBanco
                                CustoPerc.CursorLocation = CursorLocationEnum.adUseClient
                                ' The server timestamp is fetched once, so every row written in
                                ' this loop gets the same DT_ATUALIZACAO.
                                Dta_Atual = Busca_DataHora_Servidor(4)
                                Do While Not .EOF
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Desdobramento de Custo Automático - Produtos."
                                    With CustoPerc
                                        If .State = 1 Then .Close()
                                        ' The table is reopened for every row with a CD_LANCAMENTO
                                        ' = 0 condition, only to get an updatable recordset with
                                        ' the table's columns to AddNew into. No existing row is
                                        ' edited here.
                                        Str_SQL = "SELECT * " &
                                                  "FROM DBO.TBL_CUSTOS_DESDOBRADOS " &
                                                  "WHERE (CD_LANCAMENTO = 0)"
                                        .Open(Str_SQL, , 2, 2)
                                        Str_SQL = String.Empty

                                        .AddNew()
                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                        .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                        ' The launch date and the competence month both come from
                                        ' the invoice's emission date, not from the server time.
                                        .Fields("DT_LANCAMENTO").Value = Rst_Desdob.Fields("DT_EMISSAO").Value
                                        ' The competence is stored as month/year text. For
                                        ' example, a March emission gives "03/" followed by the
                                        ' four-digit year.
                                        .Fields("DT_COMPETENCIA").Value = Format(CDate(Rst_Desdob.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                        .Fields("CD_ITEM").Value = lngItem
                                        .Fields("CD_ORIGEM").Value = 2 ' Notas de Faturamento
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                        .Fields("DS_NOME_FORMULARIO").Value = "frm_Notas_Faturamento"
                                        .Fields("VL_CUSTO").Value = CDbl(Rst_Desdob.Fields("VL_TOTAL").Value)
                                        ' The percentage is line value over invoice total, times
                                        ' 100, rounded to two decimals by the "Standard" format
                                        ' and parsed back to Double. For example, 500 of 1000
                                        ' gives 50, and 1 of 3 gives 33.33.
                                        .Fields("NR_PERCENTUAL").Value = CDbl(Format(CDbl(Rst_Desdob.Fields("VL_TOTAL").Value / Rst_Desdob.Fields("VL_TOTAL_NF").Value) * 100, "Standard"))
                                        .Fields("CD_CENTRO_CUSTO").Value = Rst_Desdob.Fields("CD_CENTRO_CUSTO_VENDA").Value
                                        ' A null or non-numeric account is stored as DBNull
                                        ' instead of the raw value.
                                        If IsNumeric(Rst_Desdob.Fields("CD_CONTA_GERENCIAL_SAIDA").Value) Then
                                            .Fields("CD_CONTA_GERENCIAL").Value = Rst_Desdob.Fields("CD_CONTA_GERENCIAL_SAIDA").Value
                                        Else
                                            .Fields("CD_CONTA_GERENCIAL").Value = DBNull.Value
                                        End If
                                        .Fields("DT_ATUALIZACAO").Value = Dta_Atual
                                        .Update()
                                    End With
                                    ' The counter advances after every saved row, so the next row
                                    ' never repeats this CD_ITEM.
                                    lngItem = lngItem + 1
                                    .MoveNext()
                                Loop
                                If CustoPerc.State = 1 Then CustoPerc.Close()
                                CustoPerc = Nothing

                            End If
                            ' The same recordset object is closed and reused for the services
                            ' query. Its earlier product rows are no longer needed.
                            If .State = 1 Then .Close()

                            ' Unlike the product query, this one has no null filter. It returns
                            ' the cost center and account from the subgroup, the output TES and
                            ' the service TES, so each row can later choose among them.
                            Str_SQL = "SELECT CD_CONTA_GERENCIAL_SAIDA_SUBGRUPO, " &
                                             "CD_CENTRO_CUSTO_SAIDA_SUBGRUPO, " &
                                             "CD_CONTA_GERENCIAL_SAIDA, " &
                                             "CD_CENTRO_CUSTO_SAIDA, " &
                                             "CD_CONTA_GERENCIAL, " &
                                             "CD_CENTRO_CUSTO, " &
                                             "DT_EMISSAO, " &
                                             "(VL_PRODUTOS + VL_SERVICOS) AS VL_TOTAL_NF, " &
                                             "SUM(VL_TOTAL) AS VL_TOTAL " &
                                      "FROM DBO.SEL_NOTAS_FATURAMENTO_SERVICOS " &
                                      "WHERE CD_LANCAMENTO = " & Cod_Lancamento & " " &
                                      "GROUP BY CD_CONTA_GERENCIAL_SAIDA_SUBGRUPO, " &
                                               "CD_CENTRO_CUSTO_SAIDA_SUBGRUPO, " &
                                               "CD_CONTA_GERENCIAL_SAIDA, " &
                                               "CD_CENTRO_CUSTO_SAIDA, " &
                                               "CD_CONTA_GERENCIAL, " &
                                               "CD_CENTRO_CUSTO, " &
                                               "DT_EMISSAO, " &
                                               "VL_PRODUTOS, " &
                                               "VL_SERVICOS"
                            .Open(Str_SQL, , 2, 2)
                            Str_SQL = String.Empty
                            If .RecordCount > 0 Then
                                ' Verifica se Possui Algum Centro de Custo de Preenchimento Obrigatório
                                Dim Possui_Centro_Custo As Boolean = False
                                ' This first pass only checks whether any service row has at least
                                ' one of the three cost centers filled.
                                Do While Not .EOF
                                    ' The condition is false only when all three cost centers of
                                    ' the row are null, so a single filled field in any row is
                                    ' enough.
                                    If Not (IsDBNull(.Fields("CD_CENTRO_CUSTO_SAIDA").Value) And
                                            IsDBNull(.Fields("CD_CENTRO_CUSTO").Value) And
                                            IsDBNull(.Fields("CD_CENTRO_CUSTO_SAIDA_SUBGRUPO").Value)) Then Possui_Centro_Custo = True
                                    .MoveNext()
                                Loop
                                ' Rewinds the recordset so the insert loop starts again from the
                                ' first service row.
                                .MoveFirst()
                                ' When no service row has any cost center, the method returns
                                ' before inserting service rows. Product rows already saved above
                                ' are kept, and the status is still set to "Pronto.".
                                If Not Possui_Centro_Custo Then
                                    If .State = 1 Then .Close()
                                    Rst_Desdob = Nothing
                                    frm_Principal.st_Status.Text = "Pronto."
                                    Exit Sub
                                End If

                                CustoPerc = New Recordset
                                CustoPerc.ActiveConnection = CnBanco
                                CustoPerc.CursorLocation = CursorLocationEnum.adUseClient
                                ' As in the product loop, all service rows share one server
                                ' timestamp.
                                Dta_Atual = Busca_DataHora_Servidor(4)
                                Do While Not .EOF
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Desdobramento de Custo Automático - Serviços."
                                    With CustoPerc
                                        If .State = 1 Then .Close()
                                        Str_SQL = "SELECT * " &
                                                  "FROM DBO.TBL_CUSTOS_DESDOBRADOS " &
                                                  "WHERE (CD_LANCAMENTO = 0)"
                                        .Open(Str_SQL, , 2, 2)
                                        Str_SQL = String.Empty

                                        ' Rows inside a group that have all three cost centers
                                        ' null are still inserted here, because the check above
                                        ' only required one row in the whole set to have a value.
                                        .AddNew()
                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                        .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                        .Fields("DT_LANCAMENTO").Value = Rst_Desdob.Fields("DT_EMISSAO").Value
                                        .Fields("DT_COMPETENCIA").Value = Format(CDate(Rst_Desdob.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                        .Fields("CD_ITEM").Value = lngItem
                                        .Fields("CD_ORIGEM").Value = 2 ' Notas de Faturamento
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                        .Fields("DS_NOME_FORMULARIO").Value = "frm_Notas_Faturamento"
                                        .Fields("VL_CUSTO").Value = CDbl(Rst_Desdob.Fields("VL_TOTAL").Value)
                                        ' Uses the same two-decimal percentage as the product
                                        ' rows, with VL_TOTAL_NF taken from this row's grouped
                                        ' invoice total.
                                        .Fields("NR_PERCENTUAL").Value = CDbl(Format(CDbl(Rst_Desdob.Fields("VL_TOTAL").Value / Rst_Desdob.Fields("VL_TOTAL_NF").Value) * 100, "Standard"))
                                        '' Trata Conteúdo Default para os Centros de Custos e Contas Gerencias
                                        If IsNumeric(Rst_Desdob.Fields("CD_CENTRO_CUSTO_SAIDA_SUBGRUPO").Value) Then
                                            .Fields("CD_CENTRO_CUSTO").Value = Rst_Desdob.Fields("CD_CENTRO_CUSTO_SAIDA_SUBGRUPO").Value   ' 1º Procurando Info. no SubGrupo
                                        End If
                                        If IsNumeric(Rst_Desdob.Fields("CD_CENTRO_CUSTO_SAIDA").Value) Then   '2º Procurando Info. na TES de Saída
                                            .Fields("CD_CENTRO_CUSTO").Value = Rst_Desdob.Fields("CD_CENTRO_CUSTO_SAIDA").Value
                                        End If
                                        If IsNumeric(Rst_Desdob.Fields("CD_CENTRO_CUSTO").Value) Then         '3º Procurando Info. na TES de Serviço
                                            .Fields("CD_CENTRO_CUSTO").Value = Rst_Desdob.Fields("CD_CENTRO_CUSTO").Value
                                        End If
                                        ' The management account follows the same overwrite order
                                        ' as the cost center. Unlike the product branch, it is not
                                        ' set to DBNull explicitly when no source is numeric.
                                        If IsNumeric(Rst_Desdob.Fields("CD_CONTA_GERENCIAL_SAIDA_SUBGRUPO").Value) Then
                                            .Fields("CD_CONTA_GERENCIAL").Value = Rst_Desdob.Fields("CD_CONTA_GERENCIAL_SAIDA_SUBGRUPO").Value
                                        End If
                                        If IsNumeric(Rst_Desdob.Fields("CD_CONTA_GERENCIAL_SAIDA").Value) Then
                                            .Fields("CD_CONTA_GERENCIAL").Value = Rst_Desdob.Fields("CD_CONTA_GERENCIAL_SAIDA").Value
                                        End If
                                        If IsNumeric(Rst_Desdob.Fields("CD_CONTA_GERENCIAL").Value) Then
                                            .Fields("CD_CONTA_GERENCIAL").Value = Rst_Desdob.Fields("CD_CONTA_GERENCIAL").Value
                                        End If
                                        .Fields("DT_ATUALIZACAO").Value = Dta_Atual
                                        .Update()
                                    End With
                                    ' The item counter continues from where the product loop
                                    ' stopped.
                                    lngItem = lngItem + 1
                                    .MoveNext()
                                Loop
                                If CustoPerc.State = 1 Then CustoPerc.Close()
                                CustoPerc = Nothing

                            End If
                        End With
                    ' Item numbers here are counted only among origin-7 rows for this code, which
                    ' keeps them separate from any billing-invoice rows with the same number.
                    Case 1
                        lngItem = Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ORIGEM = 7")

                        frm_Principal.st_Status.Text = "Aguarde... Buscando Dados para Desdobramento Automático."
                        With Rst_Desdob
                            .ActiveConnection = CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                            ' This query is keyed by CD_NOTA rather than CD_LANCAMENTO. It keeps
                            ' CD_OPERACAO in the grouping so each row knows whether it is a
                            ' purchase or a sale.
                            Str_SQL = "SELECT CD_OPERACAO, CD_CONTA_GERENCIAL_SAIDA, CD_CENTRO_CUSTO_VENDA, " &
                                             "CD_CONTA_GERENCIAL_ENTRADA, CD_CENTRO_CUSTO_COMPRA, DT_EMISSAO, " &
                                             "(VL_PRODUTOS + VL_SERVICOS) AS VL_TOTAL_NF, " &
                                             "SUM(VL_TOTAL) AS VL_TOTAL " &
                                      "FROM DBO.SEL_NOTAS_EMITIDAS_ITENS " &
                                      "WHERE CD_NOTA = " & Cod_Lancamento & " " &
                                      "GROUP BY CD_OPERACAO, " &
                                               "CD_CONTA_GERENCIAL_SAIDA, " &
                                               "CD_CENTRO_CUSTO_VENDA, " &
                                               "CD_CONTA_GERENCIAL_ENTRADA, " &
                                               "CD_CENTRO_CUSTO_COMPRA, " &
                                               "DT_EMISSAO, " &
                                               "VL_PRODUTOS, " &
                                               "VL_SERVICOS"
                            .Open(Str_SQL, , 2, 2)
                            Str_SQL = String.Empty
                            If .RecordCount > 0 Then
                                ' The filter is chosen from the first row's CD_OPERACAO and then
                                ' applied to every row. Operation 1 keeps rows with a purchase
                                ' cost center, and any other value keeps rows with a sales cost
                                ' center.
                                If .Fields("CD_OPERACAO").Value = 1 Then
                                    .Filter = "CD_CENTRO_CUSTO_COMPRA <> NULL"
                                Else
                                    .Filter = "CD_CENTRO_CUSTO_VENDA <> NULL"
                                End If
                                ' After the filter, RecordCount counts only the rows that passed,
                                ' so a note with no matching cost center writes nothing.
                                If .RecordCount > 0 Then
                                    CustoPerc = New Recordset
                                    CustoPerc.ActiveConnection = CnBanco
                                    CustoPerc.CursorLocation = CursorLocationEnum.adUseClient
                                    Dta_Atual = Busca_DataHora_Servidor(4)
                                    ' The filter stays active, so this loop visits only the
                                    ' filtered rows.
                                    Do While Not .EOF
                                        frm_Principal.st_Status.Text = "Aguarde... Gravando Desdobramento de Custo Automático."
                                        With CustoPerc
                                            If .State = 1 Then .Close()
                                            Str_SQL = "SELECT * " &
                                                      "FROM DBO.TBL_CUSTOS_DESDOBRADOS " &
                                                      "WHERE (CD_LANCAMENTO = 0)"
                                            .Open(Str_SQL, , 2, 2)
                                            Str_SQL = String.Empty

                                            .AddNew()
                                            .Fields("CD_USUARIO").Value = Codigo_Usuario
                                            .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                            .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                            .Fields("DT_LANCAMENTO").Value = Rst_Desdob.Fields("DT_EMISSAO").Value
                                            .Fields("DT_COMPETENCIA").Value = Format(CDate(Rst_Desdob.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                            .Fields("CD_ITEM").Value = lngItem
                                            .Fields("CD_ORIGEM").Value = 7 ' Outras Notas
                                            .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                            .Fields("DS_NOME_FORMULARIO").Value = "frm_Outras_Notas"
                                            .Fields("VL_CUSTO").Value = CDbl(Rst_Desdob.Fields("VL_TOTAL").Value)
                                            .Fields("NR_PERCENTUAL").Value = CDbl(Format(CDbl(Rst_Desdob.Fields("VL_TOTAL").Value / Rst_Desdob.Fields("VL_TOTAL_NF").Value) * 100, "Standard"))
                                            ' Each row is checked against its own CD_OPERACAO.
                                            ' Operation 1 takes the purchase center and entry
                                            ' account, and anything else takes the sales center
                                            ' and exit account. A non-numeric account becomes
                                            ' DBNull in both cases.
                                            If Rst_Desdob.Fields("CD_OPERACAO").Value = 1 Then
                                                .Fields("CD_CENTRO_CUSTO").Value = Rst_Desdob.Fields("CD_CENTRO_CUSTO_COMPRA").Value
                                                If IsNumeric(Rst_Desdob.Fields("CD_CONTA_GERENCIAL_ENTRADA").Value) Then
                                                    .Fields("CD_CONTA_GERENCIAL").Value = Rst_Desdob.Fields("CD_CONTA_GERENCIAL_ENTRADA").Value
                                                Else
                                                    .Fields("CD_CONTA_GERENCIAL").Value = DBNull.Value
                                                End If
                                            Else
                                                .Fields("CD_CENTRO_CUSTO").Value = Rst_Desdob.Fields("CD_CENTRO_CUSTO_VENDA").Value
                                                If IsNumeric(Rst_Desdob.Fields("CD_CONTA_GERENCIAL_SAIDA").Value) Then
                                                    .Fields("CD_CONTA_GERENCIAL").Value = Rst_Desdob.Fields("CD_CONTA_GERENCIAL_SAIDA").Value
                                                Else
                                                    .Fields("CD_CONTA_GERENCIAL").Value = DBNull.Value
                                                End If
                                            End If
                                            .Fields("DT_ATUALIZACAO").Value = Dta_Atual
                                            .Update()
                                        End With
                                        ' The counter advances per saved row, as in the origin-2
                                        ' loops.
                                        lngItem = lngItem + 1
                                        .MoveNext()
                                    Loop
                                    If CustoPerc.State = 1 Then CustoPerc.Close()
                                    CustoPerc = Nothing

                                End If
                            End If
                        End With
                End Select

                ' Runs for both branches. For a Comando with no matching Case, the recordset was
                ' never opened, so only the reference is cleared.
                If Rst_Desdob.State = 1 Then Rst_Desdob.Close()
                Rst_Desdob = Nothing
            End If

            ' The status is reset only on normal completion. The Catch block leaves the last
            ' progress message on screen.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' The error is reported with the method's name and is not rethrown, so the caller
            ' continues. This method opens no transaction, so rows already saved with Update
            ' remain in the table.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            ' Each recordset is closed only if it exists and is still open, since the failure may
            ' have happened before either one was created or opened.
            If CustoPerc IsNot Nothing AndAlso CustoPerc.State = 1 Then
                CustoPerc.Close()
            End If
            If Rst_Desdob IsNot Nothing AndAlso Rst_Desdob.State = 1 Then Rst_Desdob.Close()
        End Try

    End Sub

End Module
