' Builds and runs the receivables search for the settlement form. Contas_AReceber clears the
' user's selection table, checks the user's search permission and the form's validation state,
' then turns each filled filter control into an SQL condition appended to one WHERE string. That
' string feeds two statements against the same view: a grid query that also computes daily
' interest, a flat fine and the balance with both, and an INSERT that copies the same rows into
' the user's temporary table of titles to settle. Numero_Sql and Lista_Codigos_Sql turn typed
' numbers and semicolon-separated code lists into culture-independent SQL text. Errors go to
' Procedures.Trata_Erros.
#Region "imports"

Imports System.Windows.Forms.DataGridViewColumnHeaderCell
Imports RelatoriosTitulosCr
Imports RelatoriosTitulosCp
Imports ADODB

#End Region

Partial Public Class frm_PesqFinanceiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

#Region "Rotinas De Pesquisa"

    ''' <summary>
    ''' Runs the whole search. Exceptions anywhere, including parse failures in Numero_Sql or CDbl,
    ''' end in the Catch below, so later steps are skipped.
    ''' </summary>
    Public Sub Contas_AReceber()
        Try


            '' Limpa A Tabela Temporária
            ConexaoBd.CnBanco.Execute("DELETE FROM TMP_FINANCEIRO_BAIXA_SELECAO WHERE CD_USUARIO = " & Variaveis.Codigo_Usuario)

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissão Do Usuário."
            ' Lets the status bar repaint before the blocking database call that follows.
            Application.DoEvents()

            ' Verifica se o usuário possui permissão para PESQUISAR títulos  a receber. 
            If CBool(Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_PESQUISA_TITULOS_CR", "TBL_USUARIOS", "CD_CODUSUARIO = " & Variaveis.Codigo_Usuario, "", "", False)) = False Then
                MsgBox("Usuário Sem Permissão Para Pesquisar Contas A Receber!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Contas A Receber."
            Application.DoEvents()


            '' TESTE DE ERRO NA VALIDAÇÃO
            If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos Que Ainda Não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Critical, My.Application.Info.Title)
                Procedures.Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            Dim Bl_Filtro As String

            ' Every search starts from these two conditions; each later filter is appended with
            ' AND, so filters only narrow the result.
            Bl_Filtro = "(CD_LANCAMENTO > 0) AND (X_BOLETO_AGRUPADO = 0)"

            ' The status options are exclusive through ElseIf; if none is checked, no balance or
            ' due-date condition is added. The cutoff date comes from the database server, not the
            ' local clock.
            If X_AVencer.Checked = True Then
                Bl_Filtro = Bl_Filtro & " AND (DT_VENCIMENTO >= CONVERT(DATETIME, '" & Format(Funcoes.Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102)) AND VL_SALDO > 0"
            ElseIf X_Vencidos.Checked = True Then
                Bl_Filtro = Bl_Filtro & " AND (DT_VENCIMENTO < CONVERT(DATETIME, '" & Format(Funcoes.Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102)) AND (VL_SALDO > 0)"
            ElseIf X_EmAberto.Checked = True Then
                ' The two date tests cover both sides of the server date, so in practice only
                ' VL_SALDO > 0 narrows this case.
                Bl_Filtro = Bl_Filtro & " AND (DT_VENCIMENTO <= CONVERT(DATETIME, '" & Format(Funcoes.Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102) OR DT_VENCIMENTO > CONVERT(DATETIME, '" & Format(Funcoes.Busca_DataHora_Servidor(1), "yyyy-MM-dd") & "', 102)) AND VL_SALDO > 0"
            ElseIf X_Baixados.Checked = True Then
                Bl_Filtro = Bl_Filtro & " AND (VL_SALDO = 0)"
            End If

            ' Index 0, or any index past 6, adds no condition, meaning any situation.
            Select Case cmb_Situacao_Filtro.SelectedIndex
                Case 1
                    Bl_Filtro = Bl_Filtro & " AND X_DESCONTADO = 1"
                Case 2
                    Bl_Filtro = Bl_Filtro & " AND X_ENDOSSO    = 1"
                Case 3
                    Bl_Filtro = Bl_Filtro & " AND X_SEM_LUCRO  = 1"
                Case 4
                    Bl_Filtro = Bl_Filtro & " AND X_CARTORIO   = 1"
                Case 5
                    Bl_Filtro = Bl_Filtro & " AND X_PROTESTADO = 1"
                Case 6
                    Bl_Filtro = Bl_Filtro & " AND X_LIQUIDACAO_DESCONTO = 1"
            End Select

            ' Only the final date is required; a blank start leaves the range open below.
            If IsDate(txt_DtFinal.Text) = True Then
                ' A start date without an end date is ignored, since this block runs only when the
                ' end date parses.
                If IsDate(txt_DtInicial.Text) = False Then
                    Bl_Filtro = Bl_Filtro & " AND (DT_VENCIMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                Else
                    Bl_Filtro = Bl_Filtro & " AND (DT_VENCIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                End If
            End If

            ' Same rule as the due dates: the emission range needs a valid end date, and a missing
            ' start leaves it open below.
            If IsDate(txt_DtEmissao_Final.Text) = True Then
                If IsDate(txt_DtEmissao_Inicial.Text) = False Then
                    Bl_Filtro = Bl_Filtro & " AND (DT_EMISSAO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtEmissao_Final.Text), "yyyy-MM-dd") & "', 102))"
                Else
                    Bl_Filtro = Bl_Filtro & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtEmissao_Inicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtEmissao_Final.Text), "yyyy-MM-dd") & "', 102))"
                End If
            End If

            ' Settled titles have a zero balance, so their value range is checked on VL_PARCELA;
            ' open titles use VL_SALDO. The range applies only when the final value is above zero.
            If X_Baixados.Checked = True Then
                If String.IsNullOrEmpty(txt_VlFinal.Text) = False AndAlso CDbl(txt_VlFinal.Text) > 0 Then
                    ' CDbl reads the text in the current culture and the implicit string
                    ' conversion writes it back the same way, so Replace swaps a comma separator
                    ' for the dot SQL expects, e.g. 10,50 becomes 10.5.
                    Bl_Filtro = Bl_Filtro & " AND (VL_PARCELA BETWEEN " & Replace(CDbl(txt_VlInicial.Text), ",", ".") & " AND " & Replace(CDbl(txt_VlFinal.Text), ",", ".") & ")"
                End If
            ElseIf String.IsNullOrEmpty(txt_VlFinal.Text) = False AndAlso CDbl(txt_VlFinal.Text) > 0 Then
                Bl_Filtro = Bl_Filtro & " AND (VL_SALDO BETWEEN " & Replace(CDbl(txt_VlInicial.Text), ",", ".") & " AND " & Replace(CDbl(txt_VlFinal.Text), ",", ".") & ")"
            End If

            If Trim(txt_NrDocumento_Final.Text) <> "" Then
                ' Numero_Sql accepts only integers, so non-numeric document numbers throw here
                ' instead of reaching the SQL text. A blank start leaves the range open below.
                If Trim(txt_NrDocumento_Inicial.Text) = "" Then
                    Bl_Filtro = Bl_Filtro & " AND (NR_DOCUMENTO <= " & Numero_Sql(txt_NrDocumento_Final.Text) & ")"
                Else
                    Bl_Filtro = Bl_Filtro & " AND (NR_DOCUMENTO BETWEEN " & Numero_Sql(txt_NrDocumento_Inicial.Text) & " AND " & Numero_Sql(txt_NrDocumento_Final.Text) & ")"
                End If
            End If

            If Trim(ed_Empresa.Text) <> "" Then
                ' Each code list becomes an OR chain; the surrounding parentheses keep that OR
                ' from mixing with the AND conditions around it.
                Bl_Filtro = Bl_Filtro & " AND (" & Lista_Codigos_Sql("CD_EMPRESA", ed_Empresa.Text) & ")"
            End If

            If Trim(ed_Filial.Text) <> "" Then
                Bl_Filtro = Bl_Filtro & " AND (" & Lista_Codigos_Sql("CD_FILIAL", ed_Filial.Text) & ")"
            End If

            ' Exibe As Entidades Que Foram Localizadas
            If Trim(txt_Entidade.Text) <> "" Then
                Bl_Filtro = Bl_Filtro & " AND (" & Lista_Codigos_Sql("CD_CLIENTE", txt_Entidade.Text) & ")"
            End If

            ' Exibe as Contas Correntes Que Foram Localizadas
            If Trim(txt_Conta_Corrente.Text) <> "" Then
                Bl_Filtro = Bl_Filtro & " AND (" & Lista_Codigos_Sql("CD_CONTA_CORRENTE", txt_Conta_Corrente.Text) & ")"
            End If

            ' Exibe As Grupos Que Foram Localizadas
            If Trim(txt_Grupo.Text) <> "" Then
                Bl_Filtro = Bl_Filtro & " AND (" & Lista_Codigos_Sql("CD_GRUPO", txt_Grupo.Text) & ")"
            End If

            ' Exibe As Forma De Pagamentos Que Foram Localizadas
            If Trim(txt_FrPagto.Text) <> "" Then
                Bl_Filtro = Bl_Filtro & " AND (" & Lista_Codigos_Sql("CD_FORMA_PAGAMENTO", txt_FrPagto.Text) & ")"
            End If

            ' Exibe As Carteiras Que Foram Localizadas
            If Trim(txt_Carteira.Text) <> "" Then
                Bl_Filtro = Bl_Filtro & " AND (" & Lista_Codigos_Sql("CD_CARTEIRA", txt_Carteira.Text) & ")"
            End If


            ' Interest and fine columns are shown only when their percentage is above zero.
            If CDbl(txt_PrJuros_Mensal.Text) > 0 Then
                dgv_Contas_AReceber.Columns("VL_JUROS_MENSAL").Visible = True
            Else
                dgv_Contas_AReceber.Columns("VL_JUROS_MENSAL").Visible = False
            End If

            If CDbl(txt_PrMulta_Mensal.Text) > 0 Then
                dgv_Contas_AReceber.Columns("VL_MULTA_MENSAL").Visible = True
            Else
                dgv_Contas_AReceber.Columns("VL_MULTA_MENSAL").Visible = False
            End If

            ' The balance-with-charges column is shown when either percentage is above zero.
            If CDbl(txt_PrJuros_Mensal.Text) > 0 Or CDbl(txt_PrMulta_Mensal.Text) > 0 Then
                dgv_Contas_AReceber.Columns("VL_SALDO_JUROS").Visible = True
            ElseIf CDbl(txt_PrJuros_Mensal.Text) <= 0 Or CDbl(txt_PrMulta_Mensal.Text) <= 0 Then
                dgv_Contas_AReceber.Columns("VL_SALDO_JUROS").Visible = False
            End If

            If IsDate(txt_DtBase_Juros.Text) = False Then
                ' A blank or invalid base date is replaced by the server date and written back to
                ' the text box, so the query below always has a date and the user sees which one
                ' was used.
                txt_DtBase_Juros.Text = Funcoes.Busca_DataHora_Servidor(1)
            End If

            Dim Rst_Contas_AReceber As New ADODB.Recordset
            ' Validated once here and reused in every DATEDIFF of the query.
            Dim Nr_Dias_Tolerancia As String = Numero_Sql(txt_NrDias_Tolerancia.Text)
            ' Paired with Procedures.Loading_Fim after the grid is bound.
            Procedures.Loading_Inicia()

            Ds_Contas_AReceber.Clear()
            ' A new DataSet replaces the old one, so the binding below points at a fresh table
            ' filled by Set_Data_Pesquisa.
            Ds_Contas_AReceber = Nothing
            Ds_Contas_AReceber = New DataSet

            ' X_BAIXAR starts as 0 for every row. Days late are counted from due date plus
            ' tolerance to the base date; with tolerance 5 and a base date 12 days after due,
            ' DATEDIFF gives 7. Interest is monthly rate / 30 per day: at 3%, 7 days and balance
            ' 1000 it gives 0.1 * 7 * 1000 / 100 = 7.00. The fine is flat, 2% of 1000 = 20.00,
            ' whatever the days late. VL_SALDO_JUROS then is 1027.00; when DATEDIFF is not
            ' positive, all charges are 0 and it equals VL_SALDO. DS_SITUACAO takes the first flag
            ' set, in the listed order, and is NULL if none is.
            Procedures.Set_Data_Pesquisa("SELECT 0 AS X_BAIXAR, CD_ID, CD_LANCAMENTO, CD_FILIAL, CD_EMPRESA, " _
                                        & "CD_NOTA_FATURAMENTO, CD_CONTA_CORRENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO,  " _
                                        & "CD_PORTADOR, NR_ATRASO, DT_PAGAMENTO, DT_EMISSAO, NR_DOCUMENTO, DS_ESPECIE, " _
                                        & "NR_PARCELAS, NR_PARCELA, DT_VENCIMENTO,  " _
                                        & "VL_PARCELA, CD_CLIENTE, DS_CLIENTE, CD_CONVENIO, " _
                                        & "CD_MOEDA, DS_CARTEIRA, X_AUTORIZADO_EXTENSO, DS_PORTADOR, " _
                                        & "DS_FANTASIA, VL_COTACAO, NR_NOSSO_NUMERO, " _
                                        & "CASE WHEN DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102)) > 0 " _
                                        & "THEN CAST((((" & Replace(CDbl(txt_PrJuros_Mensal.Text) / 30, ",", ".") & ") * DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102)) * VL_SALDO) / 100) AS DECIMAL(18,2)) " _
                                        & "ELSE 0 END AS VL_JUROS_MENSAL, " _
                                        & "CASE WHEN DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102)) > 0 " _
                                        & "THEN CAST((((" & Replace(CDbl(txt_PrMulta_Mensal.Text) / 1, ",", ".") & ") * 1 * VL_SALDO) / 100) AS DECIMAL(18,2)) " _
                                        & "ELSE 0 END AS VL_MULTA_MENSAL, " _
                                        & "CASE WHEN CD_CARTEIRA_PARCELA IS NULL THEN DS_ABREVIACAO_CARTEIRA ELSE DS_ABREVIACAO_CARTEIRA_PARCELA END AS DS_ABREVIACAO_CARTEIRA, " _
                                        & "CD_NOTA_FATURAMENTO, CD_CONTA_CORRENTE, " _
                                        & "CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_PORTADOR, " _
                                        & "DT_PAGAMENTO, DT_EMISSAO, NR_DOCUMENTO, DS_ESPECIE, " _
                                        & "NR_PARCELAS, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA, CD_CLIENTE, DS_CLIENTE, " _
                                        & "(ISNULL(VL_RECEBIDO, 0) + ISNULL(VL_JURO, 0) - ISNULL(VL_DESCONTO, 0)) AS VL_RECEBIDO, " _
                                        & "VL_DESCONTO, VL_JURO, " _
                                        & "CASE WHEN DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102)) > 0 OR DATEDIFF(DAY, " _
                                        & "DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102)) > 0  " _
                                        & "THEN CAST((((((" & Replace(CDbl(txt_PrJuros_Mensal.Text) / 30, ",", ".") & ") * DATEDIFF(DAY, DT_VENCIMENTO + " & Nr_Dias_Tolerancia & ", CONVERT(DATETIME,'" & Format(CDate(txt_DtBase_Juros.Text), "yyMMdd") & "', 102))) * VL_SALDO) / 100) + (((" & Replace(CDbl(txt_PrMulta_Mensal.Text) / 1, ",", ".") & ") * 1 * VL_SALDO) / 100) + VL_SALDO) AS DECIMAL(18,2)) " _
                                        & "ELSE VL_SALDO END AS VL_SALDO_JUROS, " _
                                        & "VL_SALDO, X_MOVIMENTA_LIMITE_CREDITO, " _
                                        & "CASE WHEN X_DESCONTADO = 1 THEN 'D' WHEN X_ENDOSSO = 1 THEN 'E' WHEN X_SEM_LUCRO = 1 THEN 'LP' " _
                                        & "WHEN X_CARTORIO = 1 THEN 'CT' WHEN X_PROTESTADO = 1 THEN 'PT' WHEN X_SPC = 1 THEN 'SP' " _
                                        & "WHEN X_SERASA = 1 THEN 'SR' WHEN X_SUSTADO = 1 THEN 'SD' WHEN X_BAIXADO = 1 THEN 'BX' " _
                                        & "WHEN X_CANCELADO = 1 THEN 'CD' WHEN X_CHEQUE_DEVOLVIDO = 1 THEN 'CC' WHEN X_LIQUIDACAO_DESCONTO = 1 THEN 'LD' END AS DS_SITUACAO, " _
                                        & "CASE WHEN X_GEROU_REMESSA = 1 THEN 'S' ELSE 'N' END AS X_GEROU_REMESSA, " _
                                        & "X_CHEQUE, NR_NUMERO_NFSE " _
                                        & "FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA  " _
                                        & "WHERE (" & Bl_Filtro & ")", Ds_Contas_AReceber, "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", 0)


            ' Grid and navigator share one BindingSource, so navigating in either moves the
            ' current row in both.
            Bs_Contas_AReceber.DataSource = Ds_Contas_AReceber
            Bs_Contas_AReceber.DataMember = Ds_Contas_AReceber.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA").TableName

            nav_Bar.BindingSource = Bs_Contas_AReceber
            dgv_Contas_AReceber.DataSource = Bs_Contas_AReceber

            Procedures.Loading_Fim()
            ' Runs after binding, so it works on the freshly bound grid.
            Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabela Temporária CR."
            Application.DoEvents()

            ' Only this user's receivable rows are cleared (X_CONTAS_CP = 0); payable rows of the
            ' same user are kept.
            ConexaoBd.CnBanco.Execute("DELETE DBO.TMP_FINANCEIRO_TITULOS_ABAIXAR WHERE X_CONTAS_CP = 0 AND CD_USUARIO = " & Variaveis.Codigo_Usuario)

            frm_Principal.st_Status.Text = "Aguarde... Gravando Espelho Títulos CR."
            Application.DoEvents()

            ' Uses the same Bl_Filtro as the grid query, so the copy holds the same titles as the
            ' grid. CD_CLIENTE goes to CD_ENTIDADE, and VL_PAGAMENTO gets the view's raw
            ' VL_RECEBIDO, not the grid's received-plus-interest-minus-discount value.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_FINANCEIRO_TITULOS_ABAIXAR " & _
                                        "(CD_USUARIO, " & _
                                        "CD_LANCAMENTO, NR_PARCELA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, DS_ENTIDADE, DT_EMISSAO, " & _
                                        "DT_VENCIMENTO, NR_DOCUMENTO, NR_PARCELAS, VL_PARCELA, VL_PAGAMENTO, " & _
                                        "VL_DESCONTO, VL_JURO, VL_SALDO) " & _
                                        "SELECT " & _
                                        Variaveis.Codigo_Usuario & ", " & _
                                        "CD_LANCAMENTO, NR_PARCELA, CD_EMPRESA, CD_FILIAL, CD_CLIENTE,  DS_CLIENTE,  DT_EMISSAO, " & _
                                        "DT_VENCIMENTO, NR_DOCUMENTO, NR_PARCELAS, VL_PARCELA, ISNULL(VL_RECEBIDO, 0), " & _
                                        "VL_DESCONTO, VL_JURO, VL_SALDO " & _
                                        "FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA " & _
                                        "WHERE " & Bl_Filtro)

            Dim Bl_Filtro_Bord As String = String.Empty

            ' Reached only when every step succeeded; after an error the last progress message
            ' stays on the status bar.
            frm_Principal.st_Status.Text = "Pronto."


        Catch ex As Exception
            ' The method name is added so the error report shows which routine failed.
            Procedures.Trata_Erros(ex.Message & vbNewLine & _
                                   "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' Long.Parse uses the current culture and allows surrounding spaces and a sign; the result is
    ''' always written with invariant digits, so only an integer can reach the SQL text. Blank or
    ''' decimal text throws.
    ''' </summary>
    Private Shared Function Numero_Sql(ByVal Texto As String) As String
        Return Long.Parse(Texto).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' For Campo CD_EMPRESA and Valores 1;5;7 it returns CD_EMPRESA = 1 OR CD_EMPRESA = 5 OR
    ''' CD_EMPRESA = 7. An empty item, as from a trailing semicolon, makes Numero_Sql throw.
    ''' </summary>
    Private Shared Function Lista_Codigos_Sql(ByVal Campo As String, ByVal Valores As String) As String
        Dim Itens() As String = Valores.Split(";"c)
        For i As Integer = 0 To Itens.Length - 1
            Itens(i) = Campo & " = " & Numero_Sql(Itens(i))
        Next
        Return String.Join(" OR ", Itens)
    End Function

    ''' <summary>
    ''' Freezes the row or column and gives it a WhiteSmoke background. The new style object
    ''' replaces the band's whole default cell style.
    ''' </summary>
    Private Shared Sub FreezeBand(ByVal band As DataGridViewBand)
        band.Frozen = True
        Dim style As New DataGridViewCellStyle()
        style.BackColor = Color.WhiteSmoke
        band.DefaultCellStyle = style
    End Sub

    ''' <summary>
    ''' Numbers and values are right-aligned, names and document numbers left, and codes and dates
    ''' centered. A column name missing from the grid throws, which skips the remaining lines,
    ''' including AutoGenerateColumns.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Contas_AReceber.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("CD_EMPRESA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("DS_ABREVIACAO_CARTEIRA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("CD_FORMA_PAGAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("CD_PORTADOR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("DS_ESPECIE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("DT_EMISSAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("DT_VENCIMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("NR_ATRASO_CR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("DT_PAGAMENTO_CR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("VL_PARCELA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Contas_AReceber.Columns("NR_PARCELA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("NR_PARCELAS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("NR_DOCUMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Contas_AReceber.Columns("CD_CLIENTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("DS_SITUACAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Contas_AReceber.Columns("DS_CLIENTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Contas_AReceber.Columns("VL_DESCONTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Contas_AReceber.Columns("VL_JURO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Contas_AReceber.Columns("VL_RECEBIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Contas_AReceber.Columns("VL_SALDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Contas_AReceber.Columns("VL_JUROS_MENSAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Contas_AReceber.Columns("VL_MULTA_MENSAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Contas_AReceber.Columns("VL_SALDO_JUROS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Applied after the alignment, so rebinding the grid will not add columns of its own.
            dgv_Contas_AReceber.AutoGenerateColumns = False
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & _
                                   "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
