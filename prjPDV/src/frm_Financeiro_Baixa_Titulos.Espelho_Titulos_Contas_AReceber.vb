' Searches receivable titles for the write-off form and prepares the per-user temporary data that
' the titles report reads. Contas_AReceber runs in this order: it checks the user's flag, builds a
' WHERE clause from the filter controls, and queries titles with late interest, fine and updated
' balance computed in SQL. It then binds the result to the grid and navigator, clears the user's
' receivable rows in TMP_FINANCEIRO_TITULOS_ABAIXAR, and passes the same WHERE clause to
' InserBaixaFinanceiro. Espelho_Titulos prints a report filtered to the current user and to either
' payable or receivable rows of that table. Formata_Lista_Codigos normalizes the
' semicolon-separated code lists used by the filters.
Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data
Imports System.Drawing.Imaging
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Mivorio.Empresaria.DBO.ADODB

Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the permission row for this form's Name and the current user. If the include, delete
    ''' and alter flags are all False, it appends " - SOMENTE LEITURA" to the caption. Any error is
    ''' reported through Trata_Erros with the method name.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."

            Application.DoEvents()

            Dim Ds_String_Query As String = String.Empty

            With TbPermissoes
                ' The connection and a client-side cursor are set before
                ' Procedures.Abrir_RecordSet opens the recordset, because ADO reads the cursor
                ' location when the recordset is opened.
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Ds_String_Query = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
                Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, TbPermissoes, Ds_String_Query)

                Ds_String_Query = String.Empty

                ' The flags are read from the current record. With no matching row, ADO fails on
                ' the field read and control passes to the Catch, so the caption stays unchanged.
                If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                    Me.Text = Me.Text & " - " & "SOMENTE LEITURA"
                End If
            End With

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Splits the list on ";" and rewrites each piece as a Long. For example, "007; 12" becomes
    ''' "7;12", since Long.Parse allows surrounding spaces. An empty or non-numeric piece, such as
    ''' one left by a trailing ";", throws, and the caller's Catch handles it.
    ''' </summary>
    Private Function Formata_Lista_Codigos(ByVal Ds_Lista As String) As String
        Dim Ds_Codigos() As String = Split(Ds_Lista, ";")
        For i As Integer = 0 To Ds_Codigos.Length - 1
            Ds_Codigos(i) = Long.Parse(Ds_Codigos(i)).ToString()
        Next
        ' The pieces are rejoined with ";" so callers can turn each separator into an " OR CD_...
        ' = " clause.
        Return Join(Ds_Codigos, ";")
    End Function

    ''' <summary>
    ''' X_Contas_APagar chooses between payable and receivable rows of the temporary table. Only the
    ''' receivable path requires the grid to have rows.
    ''' </summary>
    Private Sub Espelho_Titulos(ByVal X_Contas_APagar As Boolean)

        Try

            If X_Contas_APagar = False AndAlso dgv_Contas_AReceber.RowCount <= 0 Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."

            Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The formula limits the report to the current user and to one kind of row. For user 5
            ' and receivables it reads "{TMP_FINANCEIRO_TITULOS_ABAIXAR.CD_USUARIO} = 5 AND
            ' {TMP_FINANCEIRO_TITULOS_ABAIXAR.X_CONTAS_CP} = FALSE". It is assigned before
            ' Centra_Relatorio is called.
            Ds_Formula_Relatorio = "{TMP_FINANCEIRO_TITULOS_ABAIXAR.CD_USUARIO} = " & Codigo_Usuario & IIf(X_Contas_APagar = True, " AND {TMP_FINANCEIRO_TITULOS_ABAIXAR.X_CONTAS_CP} = TRUE", " AND {TMP_FINANCEIRO_TITULOS_ABAIXAR.X_CONTAS_CP} = FALSE")

            ' The report caption is chosen by the same flag as the formula, so the title and the
            ' filtered rows always match.
            Centra_Relatorio("rel_Financeiro_Titulos_ABaixar.lay", "TITULOS A BAIXAR.", IIf(X_Contas_APagar = True, "Títulos a Baixar do Contas a Pagar", "Títulos a Baixar do Contas a Receber"), True, 0)

            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the receivables search. It refreshes the grid and rewrites the user's receivable rows
    ''' in the temporary table. A failed check, a blank required field or a parse error stops it at
    ''' the point where it occurs.
    ''' </summary>
    Public Sub Contas_AReceber()

        Try

            ' Veririca Permissão para o Usuario

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissão do Usuário."

            Application.DoEvents()

            LimparCampos()

            ' Reads X_PESQUISA_TITULOS_CR from TBL_USUARIOS for the current user. If it converts
            ' to False, the search stops after LimparCampos and before any table is changed.
            If Not CBool(Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, "X_PESQUISA_TITULOS_CR", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)) Then
                MsgBox("Usuário sem Permissão para Pesquisar Contas a Receber!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Contas a Receber."

            Application.DoEvents()

            ' Verifica se Todos os Campos Obrigatórios Foram Digitados
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Critical, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' Clears this user's rows in the selection table before each search, so earlier
            ' selections don't carry over. The delete runs even if the method later exits at the
            ' blank-field checks.
            ConexaoBd.CnBanco.Execute("DELETE FROM TMP_FINANCEIRO_BAIXA_SELECAO WHERE CD_USUARIO = " & Codigo_Usuario)

            Dim Ds_String_Query As String = String.Empty, Ds_String_Where As String = String.Empty

            ' (0 = Títulos a Vencer; 1 = Títulos Vencidos; 2 = Títulos em Aberto; 3 = Títulos Baixados)

            Ds_String_Where = "(CD_LANCAMENTO > 0) AND (X_BOLETO_AGRUPADO = 0)"

            ' Only the first checked status option adds a condition. "Today" comes from
            ' Busca_DataHora_Servidor(1) and is formatted yyyy-MM-dd for style 102. "A vencer"
            ' keeps titles due today or later with a balance, and "Vencidos" keeps titles due
            ' before today.
            If X_AVencer.Checked = True Then
                Ds_String_Where = Ds_String_Where & " AND (DT_VENCIMENTO >= CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102)) AND VL_SALDO > 0"
            ElseIf X_Vencidos.Checked = True Then
                Ds_String_Where = Ds_String_Where & " AND (DT_VENCIMENTO < CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102)) AND (VL_SALDO > 0)"
            ElseIf X_EmAberto.Checked = True Then
                ' The two date tests together match every non-null due date, so this option keeps
                ' every title with a positive balance and a due date.
                Ds_String_Where = Ds_String_Where & " AND (DT_VENCIMENTO <= CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102) OR DT_VENCIMENTO > CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102)) AND VL_SALDO > 0"
            ElseIf X_Baixados.Checked = True Then
                ' Paid titles are chosen by zero balance alone, whatever their due date.
                Ds_String_Where = Ds_String_Where & " AND (VL_SALDO = 0)"
            End If

            ' (0 = Todas as Situações; 1 = Descontados; 2 = Em Endosso; 3 = Em Cobrança; 4 = Em Cartório; 5 = Protestado)
            Select Case cmb_Situacao_Filtro.SelectedIndex
                ' Index 0 adds no condition. "Em Cobrança" (index 3) filters on the X_SEM_LUCRO
                ' column.
                Case 1 : Ds_String_Where = Ds_String_Where & " AND X_DESCONTADO = 1"
                Case 2 : Ds_String_Where = Ds_String_Where & " AND X_ENDOSSO    = 1"
                Case 3 : Ds_String_Where = Ds_String_Where & " AND X_SEM_LUCRO  = 1"
                Case 4 : Ds_String_Where = Ds_String_Where & " AND X_CARTORIO   = 1"
                Case 5 : Ds_String_Where = Ds_String_Where & " AND X_PROTESTADO = 1"
            End Select

            ' Only the final date is required; a blank start leaves the range open below.
            If IsDate(txt_DtFinal.Text) = True Then
                If IsDate(txt_DtInicial.Text) = False Then
                    Ds_String_Where = Ds_String_Where & " AND (DT_VENCIMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                Else
                    ' BETWEEN includes both end dates.
                    Ds_String_Where = Ds_String_Where & " AND (DT_VENCIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                End If
            End If
            ' Emission dates follow the same rule as due dates. An initial date with a blank or
            ' invalid final date adds no filter at all.
            If IsDate(txt_DtEmissao_Final.Text) = True Then
                If IsDate(txt_DtEmissao_Inicial.Text) = False Then
                    Ds_String_Where = Ds_String_Where & " AND (DT_EMISSAO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtEmissao_Final.Text), "yyyy-MM-dd") & "', 102))"
                Else
                    Ds_String_Where = Ds_String_Where & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtEmissao_Inicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtEmissao_Final.Text), "yyyy-MM-dd") & "', 102))"
                End If
            End If

            If X_Baixados.Checked = True Then
                ' Paid titles are filtered on VL_PARCELA and open titles on VL_SALDO, and only
                ' when the final value is above zero. CDbl follows the current culture, so a comma
                ' decimal is turned into a dot for SQL; for example, "1234,5" becomes 1234.5.
                If String.IsNullOrEmpty(txt_VlFinal.Text) = False AndAlso CDbl(txt_VlFinal.Text) > 0 Then
                    Ds_String_Where = Ds_String_Where & " AND (VL_PARCELA BETWEEN " & Replace(CDbl(txt_VlInicial.Text), ",", ".") & " AND " & Replace(CDbl(txt_VlFinal.Text), ",", ".") & ")"
                End If
            Else
                If String.IsNullOrEmpty(txt_VlFinal.Text) = False Then
                    If CDbl(txt_VlFinal.Text) > 0 Then
                        Ds_String_Where = Ds_String_Where & " AND (VL_SALDO BETWEEN " & Replace(CDbl(txt_VlInicial.Text), ",", ".") & " AND " & Replace(CDbl(txt_VlFinal.Text), ",", ".") & ")"
                    End If
                End If
            End If

            ' Only the final number is required; a blank start leaves the range open below.
            If Trim(txt_NrDocumento_Final.Text) <> "" Then
                If Trim(txt_NrDocumento_Inicial.Text) = "" Then
                    ' Long.Parse makes sure the document numbers reach the SQL text as plain
                    ' digits.
                    Ds_String_Where = Ds_String_Where & " AND (NR_DOCUMENTO <= " & Long.Parse(txt_NrDocumento_Final.Text).ToString() & ")"
                Else
                    Ds_String_Where = Ds_String_Where & " AND (NR_DOCUMENTO BETWEEN " & Long.Parse(txt_NrDocumento_Inicial.Text).ToString() & " AND " & Long.Parse(txt_NrDocumento_Final.Text).ToString() & ")"
                End If
            End If

            ' Each code list becomes a parenthesized OR group, so it stays within the AND chain.
            ' For example, "1;3" becomes "(CD_EMPRESA = 1 OR CD_EMPRESA = 3)".
            If Trim(ed_Empresa.Text) <> "" Then Ds_String_Where = Ds_String_Where & " AND (CD_EMPRESA = " & Replace(Formata_Lista_Codigos(ed_Empresa.Text), ";", " OR CD_EMPRESA = ") & ")"
            If Trim(ed_Filial.Text) <> "" Then Ds_String_Where = Ds_String_Where & " AND (CD_FILIAL = " & Replace(Formata_Lista_Codigos(ed_Filial.Text), ";", " OR CD_FILIAL = ") & ")"
            If Trim(txt_Entidade.Text) <> "" Then Ds_String_Where = Ds_String_Where & " AND (CD_CLIENTE = " & Replace(Formata_Lista_Codigos(txt_Entidade.Text), ";", " OR CD_CLIENTE = ") & ")"
            If Trim(txt_Conta_Corrente.Text) <> "" Then Ds_String_Where = Ds_String_Where & " AND (CD_CONTA_CORRENTE = " & Replace(Formata_Lista_Codigos(txt_Conta_Corrente.Text), ";", " OR CD_CONTA_CORRENTE = ") & ")"
            If Trim(txt_Grupo.Text) <> "" Then Ds_String_Where = Ds_String_Where & " AND (CD_GRUPO = " & Replace(Formata_Lista_Codigos(txt_Grupo.Text), ";", " OR CD_GRUPO = ") & ")"
            If Trim(txt_FrPagto.Text) <> "" Then Ds_String_Where = Ds_String_Where & " AND (CD_FORMA_PAGAMENTO = " & Replace(Formata_Lista_Codigos(txt_FrPagto.Text), ";", " OR CD_FORMA_PAGAMENTO = ") & ")"
            If Trim(txt_Carteira.Text) <> "" Then Ds_String_Where = Ds_String_Where & " AND (CD_CARTEIRA = " & Replace(Formata_Lista_Codigos(txt_Carteira.Text), ";", " OR CD_CARTEIRA = ") & ")"


            ' The barcode field is rebuilt from its own entries. The normalized text is what goes
            ' into the query and what stays in the control.
            If txt_Cod_Barras_Carne.Text <> "" Then

                Dim Ds_Conteudo() As String = Split(txt_Cod_Barras_Carne.Text, ";")

                txt_Cod_Barras_Carne.Text = ""

                For x As Long = 0 To Ds_Conteudo.Length - 1
                    ' With at least one ';' every numeric entry is kept and followed by ';', and
                    ' non-numeric entries are dropped. Otherwise only 13-character entries are
                    ' kept, with no separator. In both cases a 13-character entry is cut to its
                    ' first 12.
                    If Ds_Conteudo.Count > 1 Then
                        If IsNumeric(Ds_Conteudo(x)) Then
                            If Len(Ds_Conteudo(x)) = 13 Then
                                txt_Cod_Barras_Carne.Text = txt_Cod_Barras_Carne.Text & Mid(Ds_Conteudo(x), 1, 12) & ";"
                            Else
                                txt_Cod_Barras_Carne.Text = txt_Cod_Barras_Carne.Text & Ds_Conteudo(x) & ";"
                            End If
                        End If
                    ElseIf Len(Ds_Conteudo(x)) = 13 Then
                        txt_Cod_Barras_Carne.Text = txt_Cod_Barras_Carne.Text & Mid(Ds_Conteudo(x), 1, 12)
                    End If
                Next

                ' Quotes are doubled and each ";" opens a new OR comparison. For example, a single
                ' entry "1234567890123" becomes "123456789012", which gives "(NR_CODIGO_BARRAS =
                ' '123456789012')".
                Ds_String_Where = Ds_String_Where & " AND (NR_CODIGO_BARRAS = '" & Replace(Replace(txt_Cod_Barras_Carne.Text, "'", "''"), ";", "' OR NR_CODIGO_BARRAS = '") & "')"

                ' A single 12-character code gets a ";" added. The next search then splits it into
                ' that code and an empty piece; the empty piece is dropped as non-numeric, and the
                ' field stays the same.
                If Len(txt_Cod_Barras_Carne.Text) = 12 Then txt_Cod_Barras_Carne.Text = txt_Cod_Barras_Carne.Text & ";"

            End If

            ' Atualizando Taxas de Juros e Multa
            If String.IsNullOrEmpty(txt_PrJuros_Mensal.Text) = False Then
                ' Column visibility changes only when the rate field has text. A blank field
                ' leaves the column as it was.
                If CDbl(txt_PrJuros_Mensal.Text) > 0 Then
                    dgv_Contas_AReceber.Columns("VL_JUROS_MENSAL").Visible = True
                Else
                    dgv_Contas_AReceber.Columns("VL_JUROS_MENSAL").Visible = False
                End If
            End If
            If String.IsNullOrEmpty(txt_PrMulta_Mensal.Text) = False Then
                If CDbl(txt_PrMulta_Mensal.Text) > 0 Then
                    dgv_Contas_AReceber.Columns("VL_MULTA_MENSAL").Visible = True
                Else
                    dgv_Contas_AReceber.Columns("VL_MULTA_MENSAL").Visible = False
                End If
            End If
            If String.IsNullOrEmpty(txt_PrJuros_Mensal.Text) = False AndAlso String.IsNullOrEmpty(txt_PrMulta_Mensal.Text) = False Then
                ' The updated-balance column needs both rate fields filled. It is shown when
                ' either rate is above zero and hidden otherwise.
                If CDbl(txt_PrJuros_Mensal.Text) > 0 Or CDbl(txt_PrMulta_Mensal.Text) > 0 Then
                    dgv_Contas_AReceber.Columns("VL_SALDO_JUROS").Visible = True
                ElseIf CDbl(txt_PrJuros_Mensal.Text) <= 0 Or CDbl(txt_PrMulta_Mensal.Text) <= 0 Then
                    dgv_Contas_AReceber.Columns("VL_SALDO_JUROS").Visible = False
                End If
            End If

            ' When the base date is missing or invalid, the server date is used, so the query
            ' always has a reference date.
            If IsDate(txt_DtBase_Juros.Text) = False Then txt_DtBase_Juros.Text = Busca_DataHora_Servidor(1)

            ' Without tolerance days or a monthly interest rate, the method returns here. The grid
            ' and the temporary report table then stay unchanged, but the selection table was
            ' already cleared.
            If (String.IsNullOrWhiteSpace(txt_NrDias_Tolerancia.Text)) Then
                Exit Sub
            End If

            If (String.IsNullOrEmpty(txt_DtBase_Juros.Text)) Then
                Exit Sub
            End If

            If (String.IsNullOrEmpty(txt_PrJuros_Mensal.Text)) Then
                Exit Sub
            End If

            Dim rs As New ADODB.Recordset

            ' The loading indicator started here is ended in the Finally block, so it closes even
            ' when the query fails. The exception still reaches the outer Catch.
            Loading_Inicia()

            Try

            ' A fresh DataSet and BindingSource are created so each search starts with an empty
            ' table.
            Ds_Contas_AReceber.Clear() : Ds_Contas_AReceber = Nothing : Ds_Contas_AReceber = New DataSet()
            Bs_Contas_AReceber = New BindingSource()

            Dim Nr_Dias_Tolerancia As Integer = Integer.Parse(txt_NrDias_Tolerancia.Text)

            ' Every row starts with X_BAIXAR = 0. Interest uses a daily rate of monthly/30 for
            ' each day past (due date + tolerance) up to the base date. The fine is a flat percent
            ' of VL_SALDO once that point is passed. For example, 3% monthly, 2% fine, zero
            ' tolerance, a balance of 100 and 10 days late give 1.00 interest, 2.00 fine and
            ' 103.00 VL_SALDO_JUROS. DS_SITUACAO takes the first true flag and is NULL when none
            ' is set.
            Ds_String_Query = "SELECT 0 AS X_BAIXAR, CD_ITEM, CD_ID_BAIXA, CD_LANCAMENTO, CD_FILIAL, CD_EMPRESA, NR_ATRASO, " & _
                                    "CASE " & _
                                        "WHEN DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102)) > 0 " & _
                                        "THEN CAST((((" & Replace(CStr(CDbl(txt_PrJuros_Mensal.Text) / 30), ",", ".") & ") * DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102)) * VL_SALDO) / 100) AS DECIMAL(18,2)) " & _
                                        "ELSE 0 " & _
                                    "END AS VL_JUROS_MENSAL, " & _
                                    "CASE " & _
                                        "WHEN DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102)) > 0 " & _
                                        "THEN CAST((((" & Replace(CStr(CDbl(txt_PrMulta_Mensal.Text) / 1), ",", ".") & ") * 1 * VL_SALDO) / 100) AS DECIMAL(18,2)) " & _
                                        "ELSE 0 " & _
                                    "END AS VL_MULTA_MENSAL, " & _
                                    "CASE WHEN CD_CARTEIRA_PARCELA IS NULL THEN DS_ABREVIACAO_CARTEIRA ELSE DS_ABREVIACAO_CARTEIRA_PARCELA END AS DS_ABREVIACAO_CARTEIRA, " & _
                                    "CD_NOTA_FATURAMENTO, CD_FORMA_PAGAMENTO, CD_PORTADOR, DT_PAGAMENTO, DT_EMISSAO, NR_DOCUMENTO, DS_ESPECIE, " & _
                                    "NR_PARCELAS, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA, CD_CLIENTE, DS_CLIENTE, (ISNULL(VL_RECEBIDO, 0) + ISNULL(VL_JURO, 0) - ISNULL(VL_DESCONTO, 0)) AS VL_RECEBIDO, VL_DESCONTO, VL_JURO, " & _
                                    "CASE " & _
                                       "WHEN DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102)) > 0 " & _
                                        "OR DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102)) > 0  " & _
                                        "THEN CAST((((((" & Replace(CStr(CDbl(txt_PrJuros_Mensal.Text) / 30), ",", ".") & ") * DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102))) * VL_SALDO) / 100) + (((" & Replace(CStr(CDbl(txt_PrMulta_Mensal.Text) / 1), ",", ".") & ") * 1 * VL_SALDO) / 100) + VL_SALDO) AS DECIMAL(18,2)) " & _
                                        "ELSE VL_SALDO " & _
                                    "END AS VL_SALDO_JUROS, VL_SALDO, X_MOVIMENTA_LIMITE_CREDITO, " & _
                                    "CASE WHEN X_DESCONTADO = 1 THEN 'D' WHEN X_ENDOSSO = 1 THEN 'E' WHEN X_SEM_LUCRO = 1 THEN 'LP' WHEN X_CARTORIO = 1 THEN 'CT' WHEN X_PROTESTADO = 1 THEN 'PT' WHEN X_SPC = 1 THEN 'SP' WHEN X_SERASA = 1 THEN 'SR' WHEN X_SUSTADO = 1 THEN 'SD' WHEN X_BAIXADO = 1 THEN 'BX' WHEN X_CANCELADO = 1 THEN 'CD' WHEN X_CHEQUE_DEVOLVIDO = 1 THEN 'CC' WHEN X_LIQUIDACAO_DESCONTO = 1 THEN 'LD' END AS DS_SITUACAO, CD_ID " & _
                                    "FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA  " & _
                                    "WHERE (" & Ds_String_Where & ")"

            ' When the system setting ValidarClientesFilial is on, the text returned by
            ' ValidarListaClientesFilialPermitida for this WHERE clause is appended to the query.
            ' Both paths load into the same table name used by the binding below.
            If _configuracoesPadraoRepositorio.ObterConfiguracoesPadraoSistema().ValidarClientesFilial Then
                Set_Data_Pesquisa($"{Ds_String_Query}{ValidarListaClientesFilialPermitida(Ds_String_Where)}", Ds_Contas_AReceber, "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", 0)
            Else
                Set_Data_Pesquisa(Ds_String_Query, Ds_Contas_AReceber, "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", 0)
            End If

            ' The BindingSource is pointed at the new DataSet before the navigator and grid are
            ' bound to it.
            Bs_Contas_AReceber.Clear() : Bs_Contas_AReceber.DataSource = Ds_Contas_AReceber : Bs_Contas_AReceber.DataMember = Ds_Contas_AReceber.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA").TableName
            nav_Bar.BindingSource = Bs_Contas_AReceber : dgv_Contas_AReceber.DataSource = Bs_Contas_AReceber

            Finally
                Loading_Fim()
            End Try

            ' Formata_Campos runs after binding, once the grid has its columns.
            Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabela Temporária CR."

            Application.DoEvents()

            ' Only receivable rows (X_CONTAS_CP = 0) of this user are deleted, so the user's
            ' payable rows stay. This matches the FALSE branch of the report formula.
            ConexaoBd.CnBanco.Execute("DELETE DBO.TMP_FINANCEIRO_TITULOS_ABAIXAR WHERE X_CONTAS_CP = 0 AND CD_USUARIO = " & Codigo_Usuario)

            frm_Principal.st_Status.Text = "Aguarde... Gravando Espelho Títulos CR."

            Application.DoEvents()

            ' InserBaixaFinanceiro is given the same WHERE clause that filled the grid.
            InserBaixaFinanceiro(Ds_String_Where)

            Ds_String_Query = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            ' listaTitulos is cleared only when the whole search succeeds.
            Me.listaTitulos.Clear()

        Catch Ex As Exception
            ' On any failure the status bar keeps its last "Aguarde..." message, because "Pronto."
            ' is set only on the success path.
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try

    End Sub

End Class
