' Holds shared helpers for the sales screens. One helper clears item-level discounts when a header
' discount is present, re-recording checksums through GravarMD5 afterwards. Others build SQL
' filter fragments for material searches and checks that imported items have enough stock. The
' rest check search text before a query and read a terminal setting from an INI file. Most of them
' query the global CnBanco connection through ADODB client-side recordsets and write progress to
' the main form's status bar. Errors are routed to Trata_Erros rather than thrown to the caller.
Partial Module Funcoes

    ''' <summary>
    ''' Both discount fields are ByRef, so the caller sees the normalised values;
    ''' Campo_Desconto_Item becomes "0" when item discounts are cleared. Origem selects the item
    ''' table: 0 invoices, 1, 5 and 6 orders, 2 quotes, 3 pre-sales, 4 service orders.
    ''' </summary>
    Public Sub Zerar_Desconto_Cabecalho_Item(ByRef Campo_Desconto_Cabecalho As String, ByRef Campo_Desconto_Item As String, ByVal Cod_Lancamento As String, ByVal Origem As Long)
        Try
            ' A non-numeric launch code skips all work, but the status bar is still reset to
            ' "Pronto." below.
            If IsNumeric(Cod_Lancamento) = True Then
                ' Non-numeric discount text becomes "0" so the CDbl comparison below cannot fail
                ' on blank or invalid input.
                If IsNumeric(Campo_Desconto_Cabecalho) = False Then
                    Campo_Desconto_Cabecalho = "0"
                End If
                If IsNumeric(Campo_Desconto_Item) = False Then
                    Campo_Desconto_Item = "0"
                End If
                frm_Principal.st_Status.Text = "Aguarde... Validando Desconto Cabeçalho."
                ' Item discounts are only cleared when the X_Zerar_Desconto_Item setting is on and
                ' both header and item discounts are above zero. For example, a header of 5 with
                ' an item of 0 leaves everything untouched.
                If X_Zerar_Desconto_Item = True Then
                    frm_Principal.st_Status.Text = "Aguarde... Validando Zera Desconto Item."
                    If CDbl(Campo_Desconto_Cabecalho) > 0 And CDbl(Campo_Desconto_Item) > 0 Then
                        MsgBox("Lançamento Atual possui Desconto no Detalhamento de Itens!" & vbNewLine & "O Desconto do Detalhamento de Itens será Estornado de Acordo com as Configurações do Sistema.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Campo_Desconto_Item = "0"
                        frm_Principal.st_Status.Text = "Aguarde... Buscando Itens - Zerar Desconto."
                        Dim Sql As String = ""
                        ' An Origem outside 0–6 leaves Sql empty, so the Trim check below skips
                        ' the query and the checksum step.
                        Select Case Origem
                            Case 0
                                Sql = "SELECT CD_ID FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Cod_Lancamento
                            Case 1
                                Sql = "SELECT CD_ID FROM DBO.TBL_PEDIDOS_ITENS           WHERE CD_PEDIDO     = " & Cod_Lancamento
                            Case 2
                                Sql = "SELECT CD_ID FROM DBO.TBL_ORCAMENTOS_ITENS        WHERE CD_ORCAMENTO  = " & Cod_Lancamento
                            Case 3
                                Sql = "SELECT CD_ID FROM DBO.TBL_PDV_PRE_VENDA_ITENS     WHERE CD_PRE_VENDA  = " & Cod_Lancamento
                            Case 4
                                Sql = "SELECT CD_ID FROM DBO.TBL_ORDEM_SERVICO_ITENS     WHERE CD_ORDEM      = " & Cod_Lancamento
                            Case 5
                                Sql = "SELECT CD_ID FROM DBO.TBL_PEDIDOS_ITENS           WHERE CD_PEDIDO     = " & Cod_Lancamento
                            Case 6 'Pedido Delivery
                                Sql = "SELECT CD_ID FROM DBO.TBL_PEDIDOS_ITENS           WHERE CD_PEDIDO     = " & Cod_Lancamento
                        End Select
                        If Trim(Sql) <> "" Then
                            Dim Rst_Itens As New ADODB.Recordset
                            With Rst_Itens
                                .ActiveConnection = CnBanco
                                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                                ' The client-side cursor set just above lets RecordCount give the
                                ' real row count once Abrir_RecordSet has opened the query.
                                Abrir_RecordSet((Reflection.MethodInfo.GetCurrentMethod().Name), "", Rst_Itens, Sql)
                                Sql = String.Empty
                                If .RecordCount > 0 Then
                                    Do While .EOF = False
                                        frm_Principal.st_Status.Text = "Aguarde... Buscando Itens - Zerar Desconto."
                                        Select Case Origem
                                            Case 0
                                                ' Invoice items keep their value discount in
                                                ' VL_DESCONTO_ITEM rather than VL_DESCONTO. Each
                                                ' invoice item also gets its own GravarMD5 call,
                                                ' keyed by launch and item.
                                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET PR_DESCONTO = 0, VL_DESCONTO_ITEM = 0 WHERE CD_ID = " & .Fields("CD_ID").Value)
                                                GravarMD5($"CD_LANCAMENTO = {Cod_Lancamento} AND CD_ITEM = {Rst_Itens.Fields("CD_ID").Value}", "TBL_NOTAS_FATURAMENTO_ITENS", "")
                                            Case 1
                                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_ITENS           SET PR_DESCONTO = 0, VL_DESCONTO      = 0 WHERE CD_ID = " & .Fields("CD_ID").Value)
                                            Case 2
                                                CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_ITENS        SET PR_DESCONTO = 0, VL_DESCONTO      = 0 WHERE CD_ID = " & .Fields("CD_ID").Value)
                                                ' Quote items, and service-order items below, are
                                                ' also passed to Atualiza_Registro_D4 after their
                                                ' discount is cleared. Order and pre-sale items are
                                                ' not.
                                                Atualiza_Registro_D4(Cod_Lancamento, Rst_Itens.Fields("CD_ID").Value, "ORCAMENTO_ITEM", True, 1)
                                            Case 3
                                                CnBanco.Execute("UPDATE DBO.TBL_PDV_PRE_VENDA_ITENS     SET PR_DESCONTO = 0, VL_DESCONTO      = 0 WHERE CD_ID = " & .Fields("CD_ID").Value)
                                            Case 4
                                                CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO_ITENS     SET PR_DESCONTO = 0, VL_DESCONTO      = 0 WHERE CD_ID = " & .Fields("CD_ID").Value)
                                                Atualiza_Registro_D4(Cod_Lancamento, Rst_Itens.Fields("CD_ID").Value, "ORDEM_SERVICO_ITEM", True, 1)
                                            Case 5
                                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_ITENS           SET PR_DESCONTO = 0, VL_DESCONTO      = 0 WHERE CD_ID = " & .Fields("CD_ID").Value)
                                            Case 6
                                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_ITENS           SET PR_DESCONTO = 0, VL_DESCONTO      = 0 WHERE CD_ID = " & .Fields("CD_ID").Value)
                                        End Select
                                        ' The MoveNext at the end of each pass is what advances
                                        ' the recordset; the loop stops at EOF.
                                        .MoveNext()
                                    Loop
                                End If
                                .Close()
                                Rst_Itens = Nothing
                            End With
                            ' After every item is updated, one GravarMD5 call covers all item rows
                            ' of the launch in the table matching Origem.
                            Select Case Origem
                                Case 0
                                    GravarMD5($"CD_LANCAMENTO = {Cod_Lancamento}", "TBL_NOTAS_FATURAMENTO_ITENS", "")
                                Case 1
                                    GravarMD5($"CD_PEDIDO = {Cod_Lancamento}", "TBL_PEDIDOS_ITENS", "")
                                Case 2
                                    GravarMD5($"CD_ORCAMENTO = {Cod_Lancamento}", "TBL_ORCAMENTOS_ITENS", "")
                                Case 3
                                    GravarMD5($"CD_PRE_VENDA = {Cod_Lancamento}", "TBL_PDV_PRE_VENDA_ITENS", "")
                                Case 4
                                    GravarMD5($"CD_ORDEM = {Cod_Lancamento}", "TBL_ORDEM_SERVICO_ITENS", "")
                                Case 5
                                    GravarMD5($"CD_PEDIDO = {Cod_Lancamento}", "TBL_PEDIDOS_ITENS", "")
                                Case 6
                                    GravarMD5($"CD_PEDIDO = {Cod_Lancamento}", "TBL_PEDIDOS_ITENS", "")
                            End Select
                        End If
                    End If
                End If
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Filtro with the LIKE pattern built from the control's text rewritten so that spaces
    ''' act as wildcards. For example, text "ab cd" gives the pattern '%ab cd%', and each "%ab cd%"
    ''' inside Filtro becomes "%ab%cd%". Ds_Campo is late-bound and must expose a Text property.
    ''' </summary>
    Public Function Monta_Filtro_Like(ByVal Filtro As String, ByVal Ds_Campo As Object) As String
        Try
            Dim Valor As String = String.Empty
            Dim Lk_Filtro As String = "'%" & Ds_Campo.Text & "%'"
            Dim Rg As New System.Text.RegularExpressions.Regex("%")
            ' If the typed text itself contains a %, the pattern has more than two percent signs
            ' and Filtro is returned unchanged.
            If Rg.Matches(Lk_Filtro).Count > 2 Then
                Return Filtro
            End If
            If Lk_Filtro.IndexOf("%") >= 0 Then
                ' Scans the pattern and collects everything from the first % through the second %,
                ' leaving out the surrounding quotes. Empty text yields "%%", which the replace
                ' leaves as it is.
                For X As Long = 1 To Len(Lk_Filtro)
                    If Mid(Lk_Filtro, X, 1) = "%" Then
                        If Trim(Valor) = "" Then
                            Valor = "%"
                        Else
                            Valor = Valor & "%"
                            Exit For
                        End If
                    Else
                        If Trim(Valor) <> "" Then
                            Valor = Valor & Mid(Lk_Filtro, X, 1)
                        End If
                    End If
                Next
            End If
            If Trim(Valor) <> "" Then
                Filtro = Replace(Filtro, Valor, Replace(Valor, " ", "%"))
            End If
            Monta_Filtro_Like = Filtro
        Catch
            ' Any failure, including a Ds_Campo without Text, falls back to the unmodified filter.
            Return Filtro
        End Try
    End Function

    ''' <summary>
    ''' Returns an OR-chain of CD_MATERIAL conditions for the materials whose identification code
    ''' matches, or an empty string when the code is blank or nothing matches. X_Like switches from
    ''' exact equality to a contains search. Quotes in the code are doubled before being embedded in
    ''' the SQL.
    ''' </summary>
    Public Function Get_Materiais_Codigo_Identificacao(ByVal Cod_Identificacao As String, Optional ByVal X_Like As Boolean = False, Optional ByVal AliasTabela As String = "") As String
        Dim Filtro As String = String.Empty
        Try
            If Trim(Cod_Identificacao) <> "" Then
                Dim Rst_Cod_Identificacao As New ADODB.Recordset
                Dim Sql As String = ""
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Códigos de Identificação."
                With Rst_Cod_Identificacao
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    If .State = 1 Then .Close()
                    If X_Like = True Then
                        Sql = "SELECT CD_MATERIAL FROM DBO.TBL_MATERIAIS_CODIGOS_IDENTIFICACAO WHERE (CD_IDENTIFICACAO Like '%" & Replace(Cod_Identificacao, "'", "''") & "%')"
                    Else
                        Sql = "SELECT CD_MATERIAL FROM DBO.TBL_MATERIAIS_CODIGOS_IDENTIFICACAO WHERE (CD_IDENTIFICACAO = '" & Replace(Cod_Identificacao, "'", "''") & "')"
                    End If
                    Abrir_RecordSet((Reflection.MethodInfo.GetCurrentMethod().Name), "", Rst_Cod_Identificacao, Sql)
                    Sql = String.Empty
                    If .RecordCount > 0 Then
                        AliasTabela = AliasTabela.Trim()
                        ' A non-empty alias gets a trailing dot so conditions read like
                        ' "M.CD_MATERIAL = 7"; a blank alias leaves the column unqualified.
                        If Not String.IsNullOrEmpty(AliasTabela) Then AliasTabela = $"{AliasTabela}."
                        Do While .EOF = False
                            ' The first condition starts with " OR " so the result can be appended
                            ' directly to a caller's existing WHERE condition. Each condition ends
                            ' with " OR ".
                            If Trim(Filtro) = "" Then
                                Filtro = $" OR {AliasTabela}CD_MATERIAL = {.Fields("CD_MATERIAL").Value} OR "
                            Else
                                Filtro = $"{Filtro} {AliasTabela}CD_MATERIAL = {.Fields("CD_MATERIAL").Value} OR "
                            End If
                            .MoveNext()
                        Loop
                        If Trim(Filtro) <> "" Then
                            ' Removes the trailing " OR ". For example, materials 5 and 7 give "
                            ' OR CD_MATERIAL = 5 OR  CD_MATERIAL = 7".
                            Filtro = Mid(Filtro, 1, Len(Filtro) - 4)
                        End If
                    End If
                    If .State = 1 Then .Close()
                End With
            End If
            Return Filtro
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return Filtro
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when every item of the imported document has at least the requested
    ''' quantity in available stock at the current branch. Origem uses its own numbering here: 0
    ''' pre-sale, 1 quote, 2 service order. A non-numeric code or any other Origem exits early with
    ''' the default False.
    ''' </summary>
    Public Function Valida_Estoque_Importacao(ByVal Cod_Lancamento As String, ByVal Origem As Long) As Boolean
        If IsNumeric(Cod_Lancamento) = False Then Exit Function
        Dim Msg As String = ""
        Try
            Dim Rst As New ADODB.Recordset
            Dim Sql As String = ""
            Dim Vl_Retorno As Boolean = False
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Select Case Origem
                    Case 0 'Pré Venda 
                        Sql = " SELECT CD_PRODUTO AS CD_MATERIAL, DS_PRODUTO AS DS_MATERIAL, NR_QUANTIDADE FROM DBO.SEL_PDV_PRE_VENDA_ITENS WHERE CD_PRE_VENDA = " & Cod_Lancamento
                    Case 1 'Orçamento
                        Sql = " SELECT CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE FROM DBO.TBL_ORCAMENTOS_ITENS    WHERE CD_ORCAMENTO = " & Cod_Lancamento
                    Case 2 'OS
                        Sql = " SELECT CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM     = " & Cod_Lancamento
                    Case Else
                        Exit Function
                End Select
                ' The open is retried for as long as Get_DeadLock returns True for the error; any
                ' other result leaves the loop.
                Do
                    Try
                        .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch Ex As Exception
                        If Get_DeadLock(Reflection.MethodInfo.GetCurrentMethod().Name, "", Ex.Message) = False Then Exit Do
                    End Try
                Loop
                Sql = String.Empty
                If .RecordCount > 0 Then
                    Dim Rst_Estoque As New ADODB.Recordset
                    Rst_Estoque.ActiveConnection = CnBanco
                    Rst_Estoque.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    Do While .EOF = False
                        With Rst_Estoque
                            ' Stock is looked up per item for the branch in Codigo_Filial,
                            ' restricted to materials shown in the PDV that are not services.
                            Sql = "SELECT NR_ESTOQUE_DISPONIVEL FROM DBO.SEL_MATERIAIS_ESTOQUE WHERE (X_EXIBIR_PDV = 1) AND (X_SERVICO = 0) AND (CD_FILIAL = " & Codigo_Filial & ") AND (CD_MATERIAL =  " & Rst.Fields("CD_MATERIAL").Value & ")"
                            Do
                                Try
                                    ' The same stock recordset is reused for every item, so it is
                                    ' closed before each new query.
                                    If .State = 1 Then .Close()
                                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                                    Exit Do
                                Catch Ex As Exception
                                    If Get_DeadLock(Reflection.MethodInfo.GetCurrentMethod().Name, "", Ex.Message) = False Then Exit Do
                                End Try
                            Loop
                            ' An item with no matching stock row is not reported and does not
                            ' block the import.
                            If .RecordCount > 0 Then
                                ' Only a strict shortfall is reported: stock 3 with 5 requested is
                                ' listed, while stock 5 with 5 requested passes.
                                If CDbl(Rst_Estoque.Fields("NR_ESTOQUE_DISPONIVEL").Value) < CDbl(Rst.Fields("NR_QUANTIDADE").Value) Then
                                    Msg = Msg & "PRODUTO: " & Rst.Fields("CD_MATERIAL").Value & " - " & Rst.Fields("DS_MATERIAL").Value & vbNewLine &
                                    "Estoque Disponível: " & Rst_Estoque.Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine &
                                    "Quantidade Solicitada: " & Rst.Fields("NR_QUANTIDADE").Value & vbNewLine & vbNewLine
                                End If
                            End If
                        End With
                        ' This MoveNext falls outside the inner With block, so it advances the
                        ' items recordset Rst, not the stock lookup.
                        .MoveNext()
                    Loop
                    ' Rst_Estoque is only opened inside the loop, and the loop runs at least once
                    ' because RecordCount is above zero here.
                    Rst_Estoque.Close()
                    Rst_Estoque = Nothing
                End If
                Rst.Close()
                Rst = Nothing
            End With
            ' Every shortfall is collected first and shown in one message; the function then
            ' returns False.
            If Msg = "" Then
                Vl_Retorno = True
            Else
                Msg = "Existem Produtos com Quantidade Indisponível no Estoque." & vbNewLine & vbNewLine & Msg
                MsgBox(Msg, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Vl_Retorno = False
            End If
            Return Vl_Retorno
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Valida_Estoque_Importacao = False
        End Try
    End Function

    ''' <summary>
    ''' Removes single quotes from the control's text in place, so the caller's field changes even
    ''' when validation is off. With X_Validar_Caracteres set, numeric or date text always passes.
    ''' Other text must reach Variaveis.Nr_Minimo_Caracter_Pesquisas characters after trimming; for
    ''' example, with a minimum of 3, "ab" shows a warning and returns False. A minimum of 0 turns
    ''' the length check off.
    ''' </summary>
    Public Function Get_Texto_Pesquisa(ByVal Campo As Windows.Forms.Control, Optional ByVal X_Validar_Caracteres As Boolean = False) As Boolean
        Try
            Campo.Text = Replace(Campo.Text, "'", "")
            If X_Validar_Caracteres = True Then
                If IsNumeric(Campo.Text) = True Then
                    Return True
                End If
                If IsDate(Campo.Text) = True Then
                    Return True
                End If
                If IsNumeric(Campo.Text) = False Then
                    If Variaveis.Nr_Minimo_Caracter_Pesquisas > 0 Then
                        If Len(Trim(Campo.Text)) < Variaveis.Nr_Minimo_Caracter_Pesquisas Then
                            MsgBox("Atenção! Você deve Informar no Mínimo [ " & Variaveis.Nr_Minimo_Caracter_Pesquisas & " ] Letras para Realizar sua Pesquisa.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Return False
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name, Campo.FindForm.Name, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads a key from config_tef_dedicado.ini in the application folder using the Win32
    ''' GetPrivateProfileString call. A missing file, section or key yields "". The value is limited
    ''' by the 500-character buffer.
    ''' </summary>
    Public Function Ler_Arquivo_SITEF(ByVal Secao As String, ByVal Chave As String) As String
        Try
            Dim Caminho As String = My.Application.Info.DirectoryPath & "\config_tef_dedicado.ini"
            If System.IO.File.Exists(Caminho) = True Then
                Dim Retorno As New Text.StringBuilder(500)
                API_Windows.GetPrivateProfileString(Secao, Chave, "", Retorno, 500, Caminho)
                Return Retorno.ToString()
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
        ' Reached when the file does not exist or after an error has been reported, so callers
        ' always receive a string.
        Return ""
    End Function

End Module
