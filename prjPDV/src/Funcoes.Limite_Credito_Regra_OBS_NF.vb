' Holds checks run before an operation is accepted, plus the builder for tax observation text on
' notes. Verifica_Estoque_Material_Sem_Natureza compares a requested quantity with the available
' stock of a material at a branch. Verifica_Limite_Credito combines several checks into one allow
' or deny result: the payment form's credit-check flag, the customer's limit minus open
' receivables and cheques, the age of the last credit analysis, and pending items.
' Get_Regra_OBS_NF reads item totals grouped by tax rates and rule text, fills @field placeholders
' and '#' formulas, and merges the result into an observation string. All three write progress to
' frm_Principal's status bar and pass exceptions to Trata_Erros.
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Text
Imports System.Data.OleDb
Imports System.Runtime
Imports System.Web
Partial Module Funcoes


    ''' <summary>
    ''' Returns True unless a stock row exists and its available quantity is below the requested
    ''' one, so a material with no row at the branch passes. Example: with 5 available, a request of
    ''' 6 shows the message and returns False, while a request of 5 returns True. Nr_Quantidade goes
    ''' through CDbl, so non-numeric text raises and is handled in the Catch. The function then
    ''' returns False by default, and the status bar keeps its waiting text.
    ''' </summary>
    Public Function Verifica_Estoque_Material_Sem_Natureza(ByVal Cd_Material As Long, ByVal Cd_Filial As Long, ByVal Nr_Quantidade As String) As Boolean
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Estoque Disponível."
            Dim Permissao As Boolean = True
            '-----------------------------------------------------------------
            'Pega Estoque Disponível Atual...
            '-----------------------------------------------------------------
            Dim rs As New ADODB.Recordset
            Dim SQL As String

            With rs
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            '------------------------------------------------------------------------------------------------------------------------
            SQL = "SELECT CD_MATERIAL, DS_MATERIAL, NR_ESTOQUE_DISPONIVEL FROM DBO.SEL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL = " & Cd_Material & " AND CD_FILIAL = " & Cd_Filial
            '------------------------------------------------------------------------------------------------------------------------
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rs, SQL)
            SQL = String.Empty
            With rs
                ' Only the current (first) record is compared, and an empty result leaves
                ' Permissao True.
                If .RecordCount > 0 Then
                    If CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value) < CDbl(Nr_Quantidade) Then
                        MsgBox("Quantidade Solicitada Indisponível no Estoque." & vbCrLf & vbCrLf & _
                               "Estoque Disponível: " & Format(CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value), "Standard") & vbCrLf & _
                               "Quantidade Solicitada: " & Format(CDbl(Nr_Quantidade), "Standard") & vbCrLf & _
                               "PRODUTO: " & .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Permissao = False
                    End If
                End If
                .Close()
            End With

            rs = Nothing

            frm_Principal.st_Status.Text = "Pronto."

            Return Permissao
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function
    '--------------------------------------------------------------------------------------------------------------------------------------------------
    'Consiste Limite de Credito do Cliente...
    '--------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function Verifica_Limite_Credito(ByVal X_Mensagem As Boolean, ByVal Cod_Forma_Pagamento As String, ByVal Cod_Entidade As String, ByVal Vl_Total As String, ByVal Tabela As String) As Boolean
        ' Starts allowed, and each failing check sets Permissao to False, so no later step
        ' restores permission once it is denied. All checks still run, and each may show its own
        ' message when X_Mensagem is True. The limit and expiry checks run only when the
        ' X_VERIFICA_CREDITO lookup for the payment form returns True. An exception returns False
        ' by default.
        Try

            ' Any non-numeric code or total skips every check, pending items included, and allows
            ' the operation. The two codes are concatenated into filters below, and Vl_Total is
            ' converted with CDbl.
            If Not IsNumeric(Cod_Forma_Pagamento) Then
                Verifica_Limite_Credito = True
                Exit Function
            End If

            If Not IsNumeric(Cod_Entidade) Then
                Verifica_Limite_Credito = True
                Exit Function
            End If

            If Not IsNumeric(Vl_Total) Then
                Verifica_Limite_Credito = True
                Exit Function
            End If

            Dim Permissao As Boolean = True
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando se usa Verificação Crédito."

            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_VERIFICA_CREDITO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento, "", "", False) Then

                frm_Principal.st_Status.Text = "Aguarde... Verificando Limite Crédito."
                'Pega Valor do Limite de Crédito na Tabela - TBL_ANALISE_CREDITO... 
                Dim Vl_Limite_Credito As String = "0"
                Dim Vl_Recebimentos_Abertos As String = "0"
                Dim Vl_Cheques_Recebimentos_Abertos As String = "0"
                Dim Nr_Dias_Validade_Analise_Credito As String = "0"
                Dim Ds_Data_Analise_Credito As String = ""

                Dim Ds_Dados_Confs_Financeiras As New DataSet
                ' Only the validity days from the first configuration row are used. With no row
                ' the value stays 0 and the expiry check below is skipped.
                Ds_Dados_Confs_Financeiras = Get_Configuracoes_Financeiras()

                If Ds_Dados_Confs_Financeiras.Tables.Count > 0 Then
                    If Ds_Dados_Confs_Financeiras.Tables(0).Rows.Count > 0 Then
                        Nr_Dias_Validade_Analise_Credito = Ds_Dados_Confs_Financeiras.Tables(0).Rows(0).Item("NR_DIAS_VALIDADE_ANALISE_CREDITO").ToString
                    End If
                End If

                Dim Ds_Dados As New DataSet
                ' The returned set is read by table name: TBL_ANALISE_CREDITO,
                ' SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS and SEL_FINANCEIRO_CHEQUES_RECEBIDOS. A
                ' set with no tables at all is treated as a customer without credit analysis.
                Ds_Dados = Get_Saldo_Limite_Credito(Cod_Entidade)
                If Ds_Dados.Tables.Count > 0 Then
                    If Ds_Dados.Tables("TBL_ANALISE_CREDITO").Rows.Count > 0 Then
                        ' A customer with no analysis row keeps the limit at 0 and so falls into
                        ' the zero-limit branch below.
                        Vl_Limite_Credito = Ds_Dados.Tables("TBL_ANALISE_CREDITO").Rows(0).Item("VL_LIMITE").ToString
                        If Not IsNumeric(Vl_Limite_Credito) Then Vl_Limite_Credito = "0"
                    End If
                    '----------------------------------------------------------------------------------------------------------------------
                    If CDbl(Vl_Limite_Credito) > 0 Then
                        If Ds_Dados.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS").Rows.Count > 0 Then
                            Vl_Recebimentos_Abertos = Ds_Dados.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS").Rows(0).Item("VL_SALDO").ToString
                            If Not IsNumeric(Vl_Recebimentos_Abertos) Then Vl_Recebimentos_Abertos = "0"
                        End If

                        If Ds_Dados.Tables("SEL_FINANCEIRO_CHEQUES_RECEBIDOS").Rows.Count > 0 Then
                            Vl_Cheques_Recebimentos_Abertos = Ds_Dados.Tables("SEL_FINANCEIRO_CHEQUES_RECEBIDOS").Rows(0).Item("VL_SALDO").ToString
                            If Not IsNumeric(Vl_Cheques_Recebimentos_Abertos) Then Vl_Cheques_Recebimentos_Abertos = "0"
                        End If

                        ' Available balance is the limit minus open receivable installments and
                        ' open cheques. Example: a limit of 1000 with installments of 300 and
                        ' cheques of 200 gives 500.
                        Dim Vl_Saldo_Atual = CStr(CDbl(Vl_Limite_Credito) - (CDbl(Vl_Recebimentos_Abertos) + CDbl(Vl_Cheques_Recebimentos_Abertos)))

                        If Not IsNumeric(Vl_Saldo_Atual) Then Vl_Saldo_Atual = "0"

                        If CDbl(Vl_Limite_Credito) > 0 Then
                            'Se o Cliente estiver sem Limite de Crédito não bloqueia, apenas exibe alerta...
                            If CDbl(Vl_Saldo_Atual) <= 0 Then
                                If X_Mensagem Then MsgBox("Limite de Crédito Insuficiente!" & vbCrLf & vbCrLf & "Limite de Crédito: " & vbTab & Format(CDbl(Vl_Limite_Credito), "Standard") & vbCrLf & "Saldo Atual: " & vbTab & Format(CDbl(Vl_Saldo_Atual), "Standard"), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Permissao = False
                            Else
                                '--------------------------------
                                'Verifica se o Saldo dará...
                                '--------------------------------
                                If CDbl(Vl_Saldo_Atual) - CDbl(Vl_Total) <= 0 Then
                                    If X_Mensagem Then MsgBox("Limite de Crédito Insuficiente!" & vbCrLf & vbCrLf & "Limite de Crédito: " & vbTab & Format(CDbl(Vl_Limite_Credito), "Standard") & vbCrLf & "Saldo Atual: " & vbTab & Format(CDbl(Vl_Saldo_Atual), "Standard"), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Permissao = False
                                End If
                            End If
                        End If
                    ElseIf Tabela = "TBL_ORCAMENTOS" Then 'Só bloqueio no Orçamento mais não na Baixa de Pagamentos!
                        ' With a zero, negative or missing limit, only quotations (Tabela
                        ' TBL_ORCAMENTOS) are denied, and any other Tabela value passes this step
                        ' silently.
                        If X_Mensagem Then MsgBox("Cliente COM LIMITE DE CRÉDITO ZERADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Permissao = False
                    End If
                Else
                    ' Reached only when the credit lookup returned no tables at all.
                    If X_Mensagem Then MsgBox("Cliente SEM ANÁLISE DE CRÉDITO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Permissao = False
                End If

                Ds_Dados.Clear()
                Ds_Dados = Nothing

                'Verifica se Análise de Crédito está Vencida...
                If CDbl(Nr_Dias_Validade_Analise_Credito) > 0 Then
                    ' Runs only when a positive validity period is configured. A missing or
                    ' non-date analysis date skips the check instead of denying.
                    Ds_Data_Analise_Credito = Get_Data_Ultima_Consulta_Analise_Credito(Cod_Entidade)

                    If IsDate(Ds_Data_Analise_Credito) Then
                        ' Counts calendar days from the last analysis to the server date. With a
                        ' 30-day validity, an analysis exactly 30 days old already counts as
                        ' expired.
                        If DateDiff(DateInterval.Day, CDate(Ds_Data_Analise_Credito), Busca_DataHora_Servidor(1)) >= CDbl(Nr_Dias_Validade_Analise_Credito) Then
                            If X_Mensagem Then MsgBox("Data de Validade da Análise de Crédito Vencida!" & vbCrLf & vbCrLf & _
                                                      "Data da Última Consulta: " & Ds_Data_Analise_Credito, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Permissao = False
                        End If
                    End If
                End If

            End If
            '-------------------------------------------------------------------------------------------------------
            'Pendências...
            '-------------------------------------------------------------------------------------------------------
            If Get_Pendencias_Cliente(Cod_Forma_Pagamento, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", Cod_Entidade, "CD_CLIENTE = " & Cod_Entidade & " AND VL_SALDO > 0", X_Mensagem, True) Then
                Permissao = False
            End If

            frm_Principal.st_Status.Text = "Pronto."

            Return Permissao
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Orders the strings by length, longest first. The query is deferred, so it runs only when the
    ''' result is enumerated.
    ''' </summary>
    Private Function Ordena_Vetor_String_Por_Tamanho(ByVal e As IEnumerable(Of String)) As IEnumerable(Of String)
        Return (From s As String In e
                Order By s.Length Descending
               )
    End Function

    Public Function Get_Regra_OBS_NF(ByVal Cod_Lancamento As String, ByVal Ds_Observacao As String, ByVal Nr_Origem As Long) As String
        '------------------------
        'Validações...
        '------------------------
        Dim Obs_Retorna As String = ""
        Dim Obs_Aux2 As String = ""
        Dim Obs_Aux3 As String = ""
        Dim Obs_Aux4 As String = ""

        Try
            Dim Vetor() As String

            Dim Nr_Lancamento As Long
            ' Accepting only whole numbers keeps the value placed into the SQL numeric.
            If Not Long.TryParse(Cod_Lancamento, Nr_Lancamento) Then
                Return Obs_Retorna
            End If

            Dim rs As New ADODB.Recordset
            Dim SQL As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Observações Impostos."

            With rs
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
            End With

            ' Only origins 1 and 2 build a query. Both group by the same four columns, so each
            ' record is one rate combination with its quantities, totals, bases and taxes summed.
            Select Case Nr_Origem
                Case 1
                    SQL = "SELECT AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBS_NF, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(VL_TOTAL) AS VL_TOTAL, SUM(VL_IPI) AS VL_IPI, SUM(VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(VL_BASE_ICMS_SUBST) AS VL_BASE_ICMS_SUBST, SUM(VL_ICMS) AS VL_ICMS, SUM(VL_ICMS_SUBST) AS VL_ICMS_SUBST FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Nr_Lancamento & " GROUP BY AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBS_NF"
                Case 2
                    SQL = "SELECT AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBS_NF, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(VL_TOTAL) AS VL_TOTAL, SUM(VL_IPI) AS VL_IPI, SUM(VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(VL_BASE_ICMS_SUBST) AS VL_BASE_ICMS_SUBST, SUM(VL_ICMS) AS VL_ICMS, SUM(VL_ICMS_SUBST) AS VL_ICMS_SUBST FROM DBO.SEL_NOTAS_EMITIDAS_ITENS    WHERE CD_NOTA       = " & Nr_Lancamento & " GROUP BY AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBS_NF"
            End Select

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rs, SQL)
            SQL = String.Empty

            With rs
                If .RecordCount > 0 Then
                    ' Placeholders are filled longest name first, so @AL_ICMS does not take the
                    ' start of @AL_ICMS_SUBST.
                    Dim Ordem() As Integer = (From C In Enumerable.Range(0, .Fields.Count) Order By rs.Fields(C).Name.Length Descending).ToArray()

                    While Not .EOF

                        Obs_Aux3 = ""

                        If Not IsDBNull(.Fields("DS_REGRA_OBS_NF").Value) Then
                            Obs_Aux3 = .Fields("DS_REGRA_OBS_NF").Value

                            ' Rules are split on carriage returns. The line feeds of CR LF pairs
                            ' stay in the pieces and are removed at the end.
                            Vetor = Split(Obs_Aux3, vbCr)

                            If Vetor.Length > 1 Then
                                Obs_Aux3 = ""
                                For i As Integer = 0 To Vetor.Length - 1

                                    ' A line containing # is a formula: the marks are dropped, the
                                    ' placeholders filled, and the text evaluated by
                                    ' Get_Calculo_SQL.
                                    If Vetor(i).IndexOf("#") >= 0 Then
                                        Obs_Aux2 = Replace(Vetor(i), "#", "")

                                        For Each Z As Integer In Ordem
                                            Obs_Aux2 = Replace(Obs_Aux2, "@" & .Fields(Z).Name, .Fields(Z).Value)
                                        Next Z

                                        ' Converts the filled formula from comma decimals to dot
                                        ' decimals by removing every period first, so 1.234,56
                                        ' becomes 1234.56. Decimal literals written in the rule
                                        ' itself must therefore use commas.
                                        Obs_Aux2 = Replace(Obs_Aux2, ".", "")
                                        Obs_Aux2 = Replace(Obs_Aux2, ",", ".")

                                        'Executa a calculadora do SQL...
                                        Obs_Aux2 = Get_Calculo_SQL(Obs_Aux2)

                                        ' Formula results are always preceded by a space, even as
                                        ' the first piece, and that leading space is trimmed at
                                        ' the end.
                                        Obs_Aux3 = Obs_Aux3 & " " & Obs_Aux2
                                    Else

                                        ' For a plain text line, the first pass of the Ordem loop
                                        ' (the longest field name) places the substituted line,
                                        ' either starting the text or appending it after a space.
                                        ' Later passes replace the remaining names across the
                                        ' whole accumulated text, earlier pieces included.
                                        If Trim(Obs_Aux3) = "" Then
                                            For Each Z As Integer In Ordem
                                                If Z = Ordem(0) Then
                                                    Obs_Aux3 = Replace(Vetor(i), "@" & .Fields(Z).Name, .Fields(Z).Value)
                                                Else
                                                    Obs_Aux3 = Replace(Obs_Aux3, "@" & .Fields(Z).Name, .Fields(Z).Value)
                                                End If
                                            Next Z
                                        Else
                                            For Each Z As Integer In Ordem
                                                If Z = Ordem(0) Then
                                                    Obs_Aux3 = Obs_Aux3 & " " & Replace(Vetor(i), "@" & .Fields(Z).Name, .Fields(Z).Value)
                                                Else
                                                    Obs_Aux3 = Replace(Obs_Aux3, "@" & .Fields(Z).Name, .Fields(Z).Value)
                                                End If
                                            Next Z
                                        End If

                                    End If

                                Next
                            Else
                                ' A single-line rule is substituted in place, longest field names
                                ' first.
                                For Each Z As Integer In Ordem
                                    Obs_Aux3 = Replace(Obs_Aux3, "@" & .Fields(Z).Name, .Fields(Z).Value)
                                Next Z
                            End If

                        End If

                        ' Groups whose rule is empty or null contribute nothing, and Obs_Aux3 was
                        ' reset at the top of the loop, so text from a previous group is not
                        ' reused.
                        If Trim(Obs_Aux3) <> "" Then

                            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Observações Impostos."

                            'Processo Totalmente Automático...
                            Obs_Retorna = Ds_Observacao

                            ' Removing an existing space-prefixed copy before appending means an
                            ' observation that already contains this text ends up with it once, at
                            ' the end.
                            Obs_Retorna = Replace(Obs_Retorna, " " & Obs_Aux3, "")

                            Obs_Retorna = Obs_Retorna & " " & Obs_Aux3

                            ' Obs_Aux4 carries the result across groups. The first group stores
                            ' the whole observation plus its text. Each later group removes any
                            ' earlier copy of its own text and appends it, so identical texts from
                            ' two groups appear once.
                            If Trim(Obs_Aux4) = "" Then
                                Obs_Aux4 = Obs_Retorna
                            Else
                                Obs_Aux4 = Replace(Obs_Aux4, " " & Obs_Aux3, "") & " " & Obs_Aux3
                            End If

                        End If

                        .MoveNext()
                    End While

                End If
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
            End With

            rs = Nothing

            If Trim(Obs_Aux4) <> "" Then
                ' Removes line feeds left by the split, collapses runs of spaces into one, then
                ' trims.
                Obs_Retorna = Replace(Obs_Aux4, vbLf, "")
                Obs_Retorna = Trim(System.Text.RegularExpressions.Regex.Replace(Obs_Retorna, " +", " "))
            End If

            frm_Principal.st_Status.Text = "Pronto."

            Return Obs_Retorna
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            ' On error, returns whatever Obs_Retorna held at that moment: the observation built
            ' for the latest group that produced text, or empty if none did.
            Get_Regra_OBS_NF = Obs_Retorna
        End Try
    End Function


End Module
