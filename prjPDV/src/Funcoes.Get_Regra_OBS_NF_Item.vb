' Builds the tax-observation text for one item of an entry invoice, an issued invoice or an order
' by filling that item's rule template with values from its own row. The item row is read from a
' view chosen by Nr_Origem. If its DS_REGRA_OBS_ITEM template mentions any cost field, a second
' query reads the material's cost and tax figures for the current company and branch. Placeholders
' written as "@" plus a column name are replaced by those values, and template lines marked with
' "#" are turned into numeric expressions and passed to get_Calculo_SQL, whose result takes their
' place. The filled text is appended to the caller's observation and returned with runs of spaces
' collapsed.
Imports ADODB
Imports System.Text.RegularExpressions
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Management

Partial Module Funcoes

    ''' <summary>
    ''' Cod_Lancamento and Cod_Item must be numeric text, since both go through CLng; a value CLng
    ''' rejects throws, lands in the Catch and yields an empty string. Nr_Origem 1, 2 or 3 picks the
    ''' source, and any other value leaves the SQL text empty. When the item has no template, or its
    ''' filled text is blank, the result is an empty string rather than Ds_Observacao.
    ''' </summary>
    Public Function Get_Regra_OBS_NF_Item(Cod_Lancamento As String, Cod_Item As String, Ds_Observacao As String,
                                          Nr_Origem As Long) As String
        ' Holds the template read from the item and, after filling, the text that is appended to
        ' the observation.
        Dim Ws_Regra_OBS_NFI As String = ""
        Dim Ws_Ds_Nota_Fiscal_Item As String = ""
        Dim Ws_Regra_Observacao As String = ""
        ' Working copy of one "#" formula line while its placeholders are filled.
        Dim L_Ws_Regra_OBS_NFI As String = ""
        Dim V_ItensQuery() As String
        ' Column names of the item row, rebuilt with ReDim before each use and then reordered;
        ' placeholders are replaced in this order.
        Dim V_Campos_Permitidos(0) As String
        ' Write index used when copying the reordered names back into V_Campos_Permitidos.
        Dim Wi_Pos As Long = 0

        ' Item recordset. Rst_Consulta is created only when cost fields are needed, which is why
        ' it starts as Nothing and the Catch tests it before closing.
        Dim Rst_Versao As New Recordset
        Dim Rst_Consulta As Recordset = Nothing
        Try
            Dim Wsql As String = ""

            ' The status bar of frm_Principal shows the search while the queries run; the same
            ' text is set again before the observation is assembled.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Observações Impostos."
            With Rst_Versao
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount, tested below, hold the real row count
                ' instead of -1.
                .CursorLocation = CursorLocationEnum.adUseClient

                ' State 1 is adStateOpen.
                If .State = 1 Then .Close()

                ' The three sources return the same column names, so the placeholder logic below
                ' is shared by all of them.
                Select Case Nr_Origem
                    Case 1 '--> Utilizado para Entrada.
                        ' Entry invoices: the item is keyed by CD_LANCAMENTO.
                        Wsql = "SELECT CD_MATERIAL, AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBS_ITEM, " &
                               "VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, " &
                               "NR_QUANTIDADE, VL_TOTAL, VL_IPI, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST " &
                               "FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS " &
                               "WHERE CD_LANCAMENTO = " & CLng(Cod_Lancamento) & " AND " &
                               "CD_ITEM = " & CLng(Cod_Item)

                    Case 2 '--> Utilizado para Saída
                        ' Issued invoices are keyed by CD_NOTA instead.
                        Wsql = "SELECT CD_MATERIAL, AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBS_ITEM, " &
                               "VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, " &
                               "NR_QUANTIDADE, VL_TOTAL, VL_IPI, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST " &
                               "FROM DBO.SEL_NOTAS_EMITIDAS_ITENS    " &
                               "WHERE CD_NOTA       = " & CLng(Cod_Lancamento) & " AND " &
                               "CD_ITEM = " & CLng(Cod_Item)

                    Case 3 '--> Utilizado para PEDIDO
                        ' Orders expose their discount as VL_DESCONTO; the alias lets a template
                        ' written with @VL_DESCONTO_ITEM work for orders too.
                        Wsql = "SELECT CD_MATERIAL, AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBS_ITEM, " &
                               "VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, VL_DESCONTO AS VL_DESCONTO_ITEM, " &
                               "NR_QUANTIDADE, VL_TOTAL, VL_IPI, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST " &
                               "FROM DBO.SEL_PEDIDOS_ITENS           " &
                               "WHERE CD_PEDIDO     = " & CLng(Cod_Lancamento) & " AND " &
                               "CD_ITEM = " & CLng(Cod_Item)
                End Select
            End With
            ' Opens the item query. There is no MoveNext, so only the first row's fields are used
            ' afterwards.
            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Versao, Wsql)
            Wsql = String.Empty
            With Rst_Versao
                ' No matching item leaves the result empty.
                If .RecordCount > 0 Then

                    ' String locals initialised from 0, so they hold "0". A cost placeholder is
                    ' replaced by "0" when the cost query runs but finds no row.
                    Dim Ws_Vl_Ultima_Compra As String = 0
                    Dim Ws_Vl_Custo_Medio As String = 0
                    Dim Ws_Vl_Custo_Final As String = 0
                    Dim Ws_VL_Custo_Final_Medio As String = 0
                    Dim Ws_Al_Icms_Dentro_UF As String = 0
                    Dim Ws_Nr_Margem_Situacao_Tributaria As String = 0

                    ' A NULL template skips all filling; nothing is built and the function returns
                    ' an empty string.
                    If IsDBNull(.Fields("DS_REGRA_OBS_ITEM").Value) = False Then
                        Ws_Regra_OBS_NFI = .Fields("DS_REGRA_OBS_ITEM").Value
                        ' Splitting on CR alone leaves the LF of a CRLF pair at the start of each
                        ' following line; those LFs are removed at the end, before spaces are
                        ' collapsed.
                        V_ItensQuery = Split(Ws_Regra_OBS_NFI, vbCr)
                        ' The cost query runs only when the template names at least one cost
                        ' field, so items whose rule uses only item columns need a single query.
                        If Ws_Regra_OBS_NFI.IndexOf("VL_CUSTO_MEDIO") >= 0 Or _
                           Ws_Regra_OBS_NFI.IndexOf("VL_ULTIMA_COMPRA") >= 0 Or _
                           Ws_Regra_OBS_NFI.IndexOf("AL_ICMS_DENTRO_UF") >= 0 Or _
                           Ws_Regra_OBS_NFI.IndexOf("NR_MARGEM_SITUACAO_TRIBUTARIA") >= 0 Or _
                           Ws_Regra_OBS_NFI.IndexOf("VL_CUSTO_FINAL") >= 0 Or _
                           Ws_Regra_OBS_NFI.IndexOf("VL_CUSTO_FINAL_MEDIO") >= 0 Then
                            Rst_Consulta = New Recordset
                            With Rst_Consulta
                                .ActiveConnection = CnBanco
                                .CursorLocation = CursorLocationEnum.adUseClient
                                ' All three origins read the same cost view, filtered by the
                                ' company and branch in Codigo_Empresa and Codigo_Filial and by
                                ' the item's material code.
                                Select Case Nr_Origem
                                    Case 1 '--> Utilizado para Entrada.
                                        Wsql = "SELECT AL_ICMS_DENTRO_UF, NR_MARGEM_SITUACAO_TRIBUTARIA, VL_CUSTO_MEDIO, " &
                                                "VL_ULTIMA_COMPRA, VL_CUSTO_FINAL, VL_CUSTO_FINAL_MEDIO " &
                                                "FROM DBO.SEL_MATERIAIS_ESTOQUE_CUSTO " &
                                                "WHERE CD_EMPRESA =  " & Codigo_Empresa & " AND " &
                                                "CD_FILIAL = " & Codigo_Filial & " AND " &
                                                "CD_MATERIAL = " & Rst_Versao.Fields("CD_MATERIAL").Value

                                    Case 2 '--> Utilizado para Saída
                                        Wsql = "SELECT AL_ICMS_DENTRO_UF, NR_MARGEM_SITUACAO_TRIBUTARIA, VL_CUSTO_MEDIO, " &
                                                "VL_ULTIMA_COMPRA, VL_CUSTO_FINAL, VL_CUSTO_FINAL_MEDIO " &
                                                "FROM DBO.SEL_MATERIAIS_ESTOQUE_CUSTO " &
                                                "WHERE CD_EMPRESA =  " & Codigo_Empresa & " AND " &
                                                "CD_FILIAL = " & Codigo_Filial & " AND " &
                                                "CD_MATERIAL = " & Rst_Versao.Fields("CD_MATERIAL").Value

                                    Case 3 '--> Utilizado para PEDIDO
                                        Wsql = "SELECT AL_ICMS_DENTRO_UF, NR_MARGEM_SITUACAO_TRIBUTARIA, VL_CUSTO_MEDIO, " &
                                                "VL_ULTIMA_COMPRA, VL_CUSTO_FINAL, VL_CUSTO_FINAL_MEDIO " &
                                                "FROM DBO.SEL_MATERIAIS_ESTOQUE_CUSTO " &
                                                "WHERE CD_EMPRESA =  " & Codigo_Empresa & " AND " &
                                                "CD_FILIAL = " & Codigo_Filial & " AND " &
                                                "CD_MATERIAL = " & Rst_Versao.Fields("CD_MATERIAL").Value

                                End Select
                            End With
                            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Consulta, Wsql)
                            Wsql = String.Empty
                            With Rst_Consulta
                                If .RecordCount > 0 Then
                                    ' Each value is added to the "0" start and formatted with
                                    ' "Standard", which gives two decimals and the current
                                    ' culture's group separators. For example, 1234.5 becomes
                                    ' 1.234,50 under a culture that uses "." for groups and ","
                                    ' for decimals.
                                    Ws_Vl_Ultima_Compra = Format(CDbl(Ws_Vl_Ultima_Compra) + CDbl(.Fields("VL_ULTIMA_COMPRA").Value),
                                                                 "Standard")
                                    Ws_Vl_Custo_Medio = Format(CDbl(Ws_Vl_Custo_Medio) + CDbl(.Fields("VL_CUSTO_MEDIO").Value), "Standard")
                                    Ws_Vl_Custo_Final = Format(CDbl(Ws_Vl_Custo_Final) + CDbl(.Fields("VL_CUSTO_FINAL").Value), "Standard")
                                    Ws_VL_Custo_Final_Medio = Format(CDbl(Ws_VL_Custo_Final_Medio) + CDbl(.Fields("VL_CUSTO_FINAL_MEDIO").Value),
                                                                     "Standard")
                                    Ws_Al_Icms_Dentro_UF = Format(CDbl(Ws_Al_Icms_Dentro_UF) + CDbl(.Fields("AL_ICMS_DENTRO_UF").Value),
                                                                  "Standard")
                                    Ws_Nr_Margem_Situacao_Tributaria =
                                        Format(CDbl(Ws_Nr_Margem_Situacao_Tributaria) + CDbl(.Fields("NR_MARGEM_SITUACAO_TRIBUTARIA").Value),
                                               "Standard")
                                End If

                            End With
                            '--> Fecho rst_Consulta
                            If Rst_Consulta.State = 1 Then Rst_Consulta.Close()

                            ' Clearing the reference keeps the Catch from trying to close it
                            ' again.
                            Rst_Consulta = Nothing

                        End If
                        ' A template with more than one line is handled line by line, so "#"
                        ' formula lines can be evaluated separately from plain text lines. A
                        ' single-line template gets one pass over all columns, after the cost
                        ' placeholders are filled.
                        If V_ItensQuery.Length > 1 Then
                            ' The template is rebuilt from scratch, line by line, into this same
                            ' variable.
                            Ws_Regra_OBS_NFI = ""
                            For Wi_Linha = 0 To V_ItensQuery.Length - 1

                                ' A "#" anywhere marks the line as a formula. It is stripped, and
                                ' the rest, once filled, is evaluated on its own.
                                If V_ItensQuery(Wi_Linha).IndexOf("#") >= 0 Then
                                    L_Ws_Regra_OBS_NFI = Replace(V_ItensQuery(Wi_Linha), "#", "")
                                    If V_ItensQuery(Wi_Linha).IndexOf("VL_CUSTO_MEDIO") >= 0 Or _
                                       V_ItensQuery(Wi_Linha).IndexOf("VL_ULTIMA_COMPRA") >= 0 Or _
                                       V_ItensQuery(Wi_Linha).IndexOf("AL_ICMS_DENTRO_UF") >= 0 Or _
                                       V_ItensQuery(Wi_Linha).IndexOf("NR_MARGEM_SITUACAO_TRIBUTARIA") >= 0 Or _
                                       V_ItensQuery(Wi_Linha).IndexOf("VL_CUSTO_FINAL") >= 0 Or _
                                       V_ItensQuery(Wi_Linha).IndexOf("VL_CUSTO_FINAL_MEDIO") >= 0 Then
                                        L_Ws_Regra_OBS_NFI = Replace(L_Ws_Regra_OBS_NFI, "@VL_CUSTO_MEDIO", Ws_Vl_Custo_Medio)
                                        L_Ws_Regra_OBS_NFI = Replace(L_Ws_Regra_OBS_NFI, "@VL_ULTIMA_COMPRA",
                                                                     Ws_Vl_Ultima_Compra)

                                        L_Ws_Regra_OBS_NFI = Replace(L_Ws_Regra_OBS_NFI, "@AL_ICMS_DENTRO_UF", Ws_Al_Icms_Dentro_UF)
                                        L_Ws_Regra_OBS_NFI = Replace(L_Ws_Regra_OBS_NFI, "@NR_MARGEM_SITUACAO_TRIBUTARIA",
                                                                     Ws_Nr_Margem_Situacao_Tributaria)
                                        ' @VL_CUSTO_FINAL_MEDIO has to be replaced before
                                        ' @VL_CUSTO_FINAL because the shorter name is its prefix;
                                        ' in the other order @VL_CUSTO_FINAL_MEDIO would become
                                        ' the final cost followed by "_MEDIO".
                                        L_Ws_Regra_OBS_NFI = Replace(L_Ws_Regra_OBS_NFI, "@VL_CUSTO_FINAL_MEDIO", Ws_Vl_Custo_Final_Medio)
                                        L_Ws_Regra_OBS_NFI = Replace(L_Ws_Regra_OBS_NFI, "@VL_CUSTO_FINAL", Ws_Vl_Custo_Final)
                                    End If

                                    ' Collects every column name of the item row as a candidate
                                    ' placeholder.
                                    ReDim V_Campos_Permitidos(.Fields.Count - 1)
                                    Wi_Pos = 0
                                    For IX_Wc = 0 To .Fields.Count - 1
                                        V_Campos_Permitidos(IX_Wc) = .Fields(IX_Wc).Name
                                    Next IX_Wc

                                    ' The sequence returned by Ordena_Vetor_String_Por_Tamanho is
                                    ' copied back into the same array, one slot per element, so
                                    ' its order decides which names are replaced first. Order
                                    ' matters where one column name begins another, such as
                                    ' VL_ICMS and VL_ICMS_SUBST or AL_ICMS and AL_ICMS_SUBST.
                                    For Each Linha As String In Ordena_Vetor_String_Por_Tamanho(V_Campos_Permitidos)
                                        V_Campos_Permitidos(Wi_Pos) = Linha
                                        Wi_Pos = Wi_Pos + 1
                                    Next

                                    ' Replacement order follows V_Campos_Permitidos, as sorted by
                                    ' Ordena_Vetor_String_Por_Tamanho, not the column order of the
                                    ' SELECT.
                                    For AX_Wc = 0 To V_Campos_Permitidos.Length - 1
                                        ' Finds the field whose name matches the current name.
                                        ' Each column name appears once in the row, so each name
                                        ' is applied once.
                                        For BX_Wc = 0 To V_Campos_Permitidos.Length - 1
                                            If V_Campos_Permitidos(AX_Wc) = .Fields(BX_Wc).Name Then
                                                Select Case .Fields(BX_Wc).Name
                                                    Case Else
                                                        Dim Ws_Valor_Campo_Query As String = .Fields(BX_Wc).Value
                                                        Dim Ws_Tipo_Campo_Query As String = .Fields(BX_Wc).Type
                                                        Dim Ws_Tipo_Campo_Permitido As String = .Fields(BX_Wc).Type.ToString
                                                        Select Case Ws_Tipo_Campo_Permitido
                                                            ' Decimal and numeric columns are formatted with two
                                                            ' decimals so the normalisation below can turn them
                                                            ' into plain numbers; other types are inserted as
                                                            ' returned.
                                                            Case "adDecimal", "adNumeric"
                                                                L_Ws_Regra_OBS_NFI =
                                                                    Replace(L_Ws_Regra_OBS_NFI, "@" & V_Campos_Permitidos(AX_Wc),
                                                                            Format(CDbl(.Fields(BX_Wc).Value), "Standard"))
                                                            Case Else
                                                                L_Ws_Regra_OBS_NFI =
                                                                    Replace(L_Ws_Regra_OBS_NFI, "@" & V_Campos_Permitidos(AX_Wc),
                                                                            .Fields(BX_Wc).Value)
                                                        End Select
                                                End Select

                                            End If
                                        Next BX_Wc
                                    Next AX_Wc
                                    ' Turns culture-formatted numbers into ones with "." as the
                                    ' decimal point: 1.234,50 loses its group point and then its
                                    ' comma becomes a point, giving 1234.50. Any other "." or ","
                                    ' on the line is changed the same way.
                                    L_Ws_Regra_OBS_NFI = Replace(L_Ws_Regra_OBS_NFI, ".", "")
                                    L_Ws_Regra_OBS_NFI = Replace(L_Ws_Regra_OBS_NFI, ",", ".")
                                    ' The normalised expression is handed to get_Calculo_SQL, and
                                    ' its result takes the place of the line.
                                    L_Ws_Regra_OBS_NFI = get_Calculo_SQL(L_Ws_Regra_OBS_NFI)
                                    ' Formula results are joined with a leading space; the final
                                    ' trim and space collapse tidy the join.
                                    Ws_Regra_OBS_NFI = Ws_Regra_OBS_NFI & " " & L_Ws_Regra_OBS_NFI
                                Else
                                    ' Plain text lines go through the same name collection and
                                    ' reordering as formula lines.
                                    ReDim V_Campos_Permitidos(.Fields.Count - 1)
                                    Wi_Pos = 0
                                    For IX_Wc = 0 To .Fields.Count - 1
                                        V_Campos_Permitidos(IX_Wc) = .Fields(IX_Wc).Name
                                    Next IX_Wc
                                    For Each Linha As String In Ordena_Vetor_String_Por_Tamanho(V_Campos_Permitidos)
                                        V_Campos_Permitidos(Wi_Pos) = Linha
                                        Wi_Pos = Wi_Pos + 1
                                    Next
                                    ' The plain line is appended first, and the placeholders are
                                    ' then filled in the whole accumulated text. Earlier lines
                                    ' have already had their placeholders replaced, so in practice
                                    ' only the new line changes.
                                    If V_ItensQuery(Wi_Linha).IndexOf("VL_CUSTO_MEDIO") >= 0 Or _
                                       V_ItensQuery(Wi_Linha).IndexOf("AL_ICMS_DENTRO_UF") >= 0 Or _
                                       V_ItensQuery(Wi_Linha).IndexOf("NR_MARGEM_SITUACAO_TRIBUTARIA") >= 0 Or _
                                       V_ItensQuery(Wi_Linha).IndexOf("VL_ULTIMA_COMPRA") >= 0 Or _
                                       V_ItensQuery(Wi_Linha).IndexOf("VL_CUSTO_FINAL") >= 0 Or _
                                       V_ItensQuery(Wi_Linha).IndexOf("VL_CUSTO_FINAL_MEDIO") >= 0 Then

                                        If Trim(Ws_Regra_OBS_NFI) = "" Then
                                            Ws_Regra_OBS_NFI = V_ItensQuery(Wi_Linha)
                                        Else
                                            Ws_Regra_OBS_NFI = Ws_Regra_OBS_NFI & " " & V_ItensQuery(Wi_Linha)
                                        End If

                                        ' Same MEDIO-before-FINAL order as the formula path.
                                        Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@VL_CUSTO_MEDIO", Ws_Vl_Custo_Medio)
                                        Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@VL_ULTIMA_COMPRA",
                                                                   Ws_Vl_Ultima_Compra)
                                        Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@AL_ICMS_DENTRO_UF", Ws_Al_Icms_Dentro_UF)
                                        Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@NR_MARGEM_SITUACAO_TRIBUTARIA",
                                                                   Ws_Nr_Margem_Situacao_Tributaria)
                                        Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@VL_CUSTO_FINAL_MEDIO", Ws_VL_Custo_Final_Medio)
                                        Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@VL_CUSTO_FINAL", Ws_Vl_Custo_Final)
                                    Else
                                        If Trim(Ws_Regra_OBS_NFI) = "" Then
                                            Ws_Regra_OBS_NFI = V_ItensQuery(Wi_Linha)
                                        Else
                                            Ws_Regra_OBS_NFI = Ws_Regra_OBS_NFI & " " & V_ItensQuery(Wi_Linha)
                                        End If
                                    End If
                                    ' Both branches fill placeholders across the accumulated text;
                                    ' they differ only in the leading space added on the first
                                    ' name.
                                    For IX_Wc = 0 To V_Campos_Permitidos.Length - 1
                                        If IX_Wc = 0 Then
                                            For BX_Wc = 0 To V_Campos_Permitidos.Length - 1
                                                If V_Campos_Permitidos(IX_Wc) = .Fields(BX_Wc).Name Then
                                                    Select Case .Fields(BX_Wc).Type.ToString
                                                        Case "adDecimal", "adNumeric"
                                                            ' On the first name, a space is put in front of the
                                                            ' accumulated text on each plain line. The final
                                                            ' collapse of spaces removes these.
                                                            Ws_Regra_OBS_NFI =
                                                                " " & Replace(Ws_Regra_OBS_NFI, "@" & V_Campos_Permitidos(IX_Wc),
                                                                              Format(CDbl(.Fields(BX_Wc).Value), "Standard"))
                                                        Case Else
                                                            Ws_Regra_OBS_NFI =
                                                                " " & Replace(Ws_Regra_OBS_NFI, "@" & V_Campos_Permitidos(IX_Wc),
                                                                              .Fields(BX_Wc).Value)
                                                    End Select
                                                End If
                                            Next
                                        Else
                                            For BX_Wc = 0 To V_Campos_Permitidos.Length - 1
                                                If V_Campos_Permitidos(IX_Wc) = .Fields(BX_Wc).Name Then
                                                    Select Case .Fields(BX_Wc).Type.ToString
                                                        Case "adDecimal", "adNumeric"
                                                            Ws_Regra_OBS_NFI =
                                                                Replace(Ws_Regra_OBS_NFI, "@" & V_Campos_Permitidos(IX_Wc),
                                                                        Format(CDbl(.Fields(BX_Wc).Value), "Standard"))
                                                        Case Else
                                                            Ws_Regra_OBS_NFI =
                                                                Replace(Ws_Regra_OBS_NFI, "@" & V_Campos_Permitidos(IX_Wc),
                                                                        .Fields(BX_Wc).Value)
                                                    End Select
                                                End If
                                            Next
                                        End If
                                    Next IX_Wc
                                End If
                            Next Wi_Linha
                        Else
                            ' Single-line template: cost placeholders first, in the same
                            ' MEDIO-before-FINAL order, then every column of the item row.
                            Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@VL_CUSTO_MEDIO", Ws_Vl_Custo_Medio)
                            Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@VL_ULTIMA_COMPRA", Ws_Vl_Ultima_Compra)
                            Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@AL_ICMS_DENTRO_UF", Ws_Al_Icms_Dentro_UF)
                            Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@NR_MARGEM_SITUACAO_TRIBUTARIA",
                                                       Ws_Nr_Margem_Situacao_Tributaria)
                            Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@VL_CUSTO_FINAL_MEDIO", Ws_VL_Custo_Final_Medio)
                            Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "@VL_CUSTO_FINAL", Ws_Vl_Custo_Final)
                            ReDim V_Campos_Permitidos(.Fields.Count - 1)
                            Wi_Pos = 0
                            For IX_Wc = 0 To .Fields.Count - 1
                                V_Campos_Permitidos(IX_Wc) = .Fields(IX_Wc).Name
                            Next IX_Wc

                            For Each Linha As String In Ordena_Vetor_String_Por_Tamanho(V_Campos_Permitidos)
                                V_Campos_Permitidos(Wi_Pos) = Linha
                                Wi_Pos = Wi_Pos + 1
                            Next
                            ' Uses the same name order as the multi-line paths, so prefix names
                            ' such as VL_ICMS are handled the same way.
                            For BX_Wc = 0 To V_Campos_Permitidos.Length - 1
                                For IX_Wc = 0 To .Fields.Count - 1
                                    If V_Campos_Permitidos(BX_Wc) = .Fields(IX_Wc).Name Then
                                        Select Case .Fields(IX_Wc).Type.ToString
                                            Case "adDecimal", "adNumeric"
                                                Ws_Regra_OBS_NFI =
                                                    Replace(Ws_Regra_OBS_NFI, "@" & V_Campos_Permitidos(BX_Wc),
                                                            Format(CDbl(.Fields(IX_Wc).Value), "Standard"))
                                            Case Else
                                                Ws_Regra_OBS_NFI =
                                                    Replace(Ws_Regra_OBS_NFI, "@" & V_Campos_Permitidos(BX_Wc), .Fields(IX_Wc).Value)
                                        End Select
                                    End If
                                Next
                            Next BX_Wc
                        End If
                    End If
                    ' A blank filled text adds nothing, and the result stays empty.
                    If Trim(Ws_Regra_OBS_NFI) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Observações Impostos."
                        ' Formula lines of a multi-line template already had their "#" removed, so
                        ' this is where a single-line formula template is normalised and evaluated
                        ' as a whole.
                        If Ws_Regra_OBS_NFI.IndexOf("#") >= 0 Then
                            Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, "#", "")
                            Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, ".", "")
                            Ws_Regra_OBS_NFI = Replace(Ws_Regra_OBS_NFI, ",", ".")
                            Ws_Regra_OBS_NFI = get_Calculo_SQL(Ws_Regra_OBS_NFI)
                        End If
                        Ws_Ds_Nota_Fiscal_Item = Ds_Observacao
                        ' Removing an existing " " plus rule text before appending keeps the rule
                        ' from appearing twice when Ds_Observacao already carries it. For example,
                        ' "Obs X ICMS 18,00" with rule "ICMS 18,00" becomes "Obs X" and then "Obs
                        ' X ICMS 18,00" again.
                        Ws_Ds_Nota_Fiscal_Item = Replace(Ws_Ds_Nota_Fiscal_Item, " " & Ws_Regra_OBS_NFI, "")
                        Ws_Ds_Nota_Fiscal_Item = Ws_Ds_Nota_Fiscal_Item & " " & Ws_Regra_OBS_NFI
                        If Trim(Ws_Regra_Observacao) = "" Then
                            Ws_Regra_Observacao = Ws_Ds_Nota_Fiscal_Item
                        Else
                            Ws_Regra_Observacao = Ws_Regra_Observacao & " " & Ws_Ds_Nota_Fiscal_Item
                        End If
                    End If
                End If
                ' Closes the item recordset on every path that reaches here, whether a row was
                ' found or not.
                If .State = 1 Then .Close()
            End With
            Rst_Versao = Nothing
            If Trim(Ws_Regra_Observacao) <> "" Then
                ' Removes the LFs left by the CR split and collapses runs of spaces, including the
                ' leading spaces added while joining. For example, " Base  1000.00" + LF + "Aliq"
                ' gives "Base 1000.00 Aliq".
                Ws_Ds_Nota_Fiscal_Item = Replace(Ws_Regra_Observacao, Chr(10), "")
                Ws_Ds_Nota_Fiscal_Item = Trim(Regex.Replace(Ws_Ds_Nota_Fiscal_Item, " +", " "))
            End If
            ' The status text is reset only on success; the Catch leaves the search message in
            ' place.
            frm_Principal.st_Status.Text = "Pronto."

            Get_Regra_OBS_NF_Item = Ws_Ds_Nota_Fiscal_Item

        Catch ex As Exception
            ' Errors are reported through Trata_Erros with the method name appended, and the
            ' function returns instead of rethrowing.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                             Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            ' Either recordset may already be Nothing or closed, depending on where the failure
            ' happened.
            If Rst_Consulta IsNot Nothing AndAlso Rst_Consulta.State = 1 Then Rst_Consulta.Close()
            If Rst_Versao IsNot Nothing AndAlso Rst_Versao.State = 1 Then Rst_Versao.Close()
            ' Returns whatever had been built so far: empty if the failure came before the
            ' observation was assembled.
            Get_Regra_OBS_NF_Item = Ws_Ds_Nota_Fiscal_Item
        End Try

    End Function

End Module
