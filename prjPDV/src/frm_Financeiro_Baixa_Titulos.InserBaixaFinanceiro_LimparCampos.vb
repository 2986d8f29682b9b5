' Builds the working data for settling receivables on this form. It copies filtered titles into a
' per-user temporary table with late interest and penalty computed as of a base date, and it
' narrows a client filter to those allowed for the logged branch. InserBaixaFinanceiro and
' ValidarListaClientesFilialPermitida both take a raw SQL condition on the same receivables view,
' and the second returns an AND clause meant to be appended to such a condition. Formata_Campos
' puts 0 into non-numeric inputs and reformats them, so once it has run, the rate fields read by
' InserBaixaFinanceiro hold numeric text. Alinha_Header and FreezeBand only style the grid.
Imports System.Text

Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the titles matching Filtro from the receivables view into
    ''' TMP_FINANCEIRO_TITULOS_ABAIXAR under the current user's code, with interest and penalty
    ''' computed by SQL Server. Filtro is placed after WHERE as given, so it must be a non-empty SQL
    ''' condition. If the tolerance, the base date or the monthly rate is empty, nothing is inserted
    ''' and no message is shown.
    ''' </summary>
    Private Sub InserBaixaFinanceiro(Filtro As String)
        Dim lConnection As ADODB.Connection
        Dim mCd_Usuario As String
        Dim nNr_Dias_Tolerancia As String
        Dim dDt_Base_Juros As String
        Dim nPr_Juros_Mensal As String
        Dim mySQL As StringBuilder
        ' Every inserted row carries this user code as its first column, which keeps one user's
        ' rows apart from another's in the shared table.
        mCd_Usuario = CStr(Codigo_Usuario)
        nNr_Dias_Tolerancia = txt_NrDias_Tolerancia.Text
        dDt_Base_Juros = txt_DtBase_Juros.Text
        nPr_Juros_Mensal = txt_PrJuros_Mensal.Text
        If Not String.IsNullOrEmpty(nNr_Dias_Tolerancia) AndAlso Not String.IsNullOrEmpty(dDt_Base_Juros) AndAlso Not String.IsNullOrEmpty(nPr_Juros_Mensal) Then
            ' Passing the text through CInt sends the tolerance as a plain integer, so "05"
            ' becomes "5" before it shifts DT_VENCIMENTO by that many days in the SQL.
            nNr_Dias_Tolerancia = CStr(CInt(nNr_Dias_Tolerancia))
            mySQL = New StringBuilder
            ' The columns pair by position with the SELECT below. CD_CLIENTE and DS_CLIENTE fill
            ' the entity columns, ISNULL(VL_RECEBIDO,0) fills VL_PAGAMENTO, and the two CASE
            ' results fill VL_JUROS_MENSAL and VL_MULTA_MENSAL, so adding or moving a column means
            ' changing both lists.
            mySQL.AppendLine("INSERT INTO DBO.TMP_FINANCEIRO_TITULOS_ABAIXAR")
            mySQL.AppendLine("            (CD_USUARIO, ")
            mySQL.AppendLine("             CD_LANCAMENTO, ")
            mySQL.AppendLine("             NR_PARCELA, ")
            mySQL.AppendLine("             CD_EMPRESA, ")
            mySQL.AppendLine("             CD_FILIAL, ")
            mySQL.AppendLine("             CD_ENTIDADE, ")
            mySQL.AppendLine("             DS_ENTIDADE, ")
            mySQL.AppendLine("             DT_EMISSAO, ")
            mySQL.AppendLine("             DT_VENCIMENTO, ")
            mySQL.AppendLine("             NR_DOCUMENTO, ")
            mySQL.AppendLine("             NR_NOSSO_NUMERO, ")
            mySQL.AppendLine("             CD_CONVENIO, ")
            mySQL.AppendLine("             NR_PARCELAS, ")
            mySQL.AppendLine("             VL_PARCELA, ")
            mySQL.AppendLine("             VL_PAGAMENTO, ")
            mySQL.AppendLine("             VL_DESCONTO, ")
            mySQL.AppendLine("             VL_JURO, ")
            mySQL.AppendLine("             VL_JUROS_MENSAL, ")
            mySQL.AppendLine("             VL_MULTA_MENSAL, ")
            mySQL.AppendLine("             VL_TITULO, ")
            mySQL.AppendLine("             VL_SALDO, ")
            mySQL.AppendLine("             NR_NUMERO_NFSE, ")
            mySQL.AppendLine("             CD_ID_BAIXA) ")
            ' Placeholders 1, 4, 6 and 9 take the tolerance, and 2, 5, 7 and 10 take the base date
            ' as yyMMdd digits. Placeholder 3 is the daily rate (monthly percent / 30) and 8 is
            ' the penalty percent, with commas from CStr swapped for dots. Interest example: 3%,
            ' saldo 1000, due Jan 1, tolerance 5, base Jan 16 gives 10 days past Jan 6, so
            ' 0.1*10*1000/100 = 10.00. Penalty uses DATEDIFF in months, which counts month
            ' boundaries crossed: 2%, due Jan 20+5, base Feb 3 gives 1, so 20.00. Zero or negative
            ' differences give 0.
            mySQL.AppendLine(String.Format("" & _
                "SELECT                 {0}, " & _
                "       CD_LANCAMENTO, " & _
                "       NR_PARCELA, " & _
                "       CD_EMPRESA, " & _
                "       CD_FILIAL, " & _
                "       CD_CLIENTE, " & _
                "       DS_CLIENTE, " & _
                "       DT_EMISSAO, " & _
                "       DT_VENCIMENTO, " & _
                "       NR_DOCUMENTO, " & _
                "       NR_NOSSO_NUMERO, " & _
                "       CD_CONVENIO, " & _
                "       NR_PARCELAS, " & _
                "       VL_PARCELA, " & _
                "       ISNULL(VL_RECEBIDO,0), " & _
                "       VL_DESCONTO, " & _
                "       VL_JURO, " & _
                "       CASE WHEN DATEDIFF(DAY, DT_VENCIMENTO + {1}, CONVERT(DATETIME,'{2}', 102)) > 0 " & _
                "            THEN CAST(((({3}) * DATEDIFF(DAY, DT_VENCIMENTO + {4}, CONVERT(DATETIME,'{5}', 102)) * VL_SALDO) / 100) AS DECIMAL(18,2)) " & _
                "            ELSE 0 " & _
                "       END, " & _
                "       CASE WHEN DATEDIFF(MONTH, DT_VENCIMENTO + {6}, CONVERT(DATETIME,'{7}', 102)) > 0 " & _
                "            THEN CAST(((({8}) * DATEDIFF(MONTH, DT_VENCIMENTO + {9}, CONVERT(DATETIME,'{10}', 102)) * VL_SALDO) / 100) AS DECIMAL(18,2)) " & _
                "            ELSE 0 " & _
                "       END, " & _
                "       VL_TITULO, " & _
                "       VL_SALDO, " & _
                "       NR_NUMERO_NFSE, " & _
                "       CD_ID_BAIXA " & _
                "", mCd_Usuario, nNr_Dias_Tolerancia, Format(CDate(dDt_Base_Juros), "yyMMdd"), Replace(CStr(CDbl(nPr_Juros_Mensal) / 30), ",", "."), nNr_Dias_Tolerancia, Format(CDate(dDt_Base_Juros), "yyMMdd"), nNr_Dias_Tolerancia, Format(CDate(dDt_Base_Juros), "yyMMdd"), Replace(CStr(CDbl(txt_PrMulta_Mensal.Text) / 1), ",", "."), nNr_Dias_Tolerancia, Format(CDate(dDt_Base_Juros), "yyMMdd")))
            mySQL.AppendLine("FROM SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA")
            mySQL.AppendLine("WHERE " & Filtro)
            lConnection = CnBanco
            lConnection.Execute(mySQL.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Returns " AND CD_CLIENTE IN(...)" listing the distinct clients matching filtroBase for which
    ''' FilialLogadaEstaPermitida accepts the logged branch Codigo_Filial, or an empty string when
    ''' none is accepted. The leading space and AND let the caller append it to an existing WHERE
    ''' condition. For example, clients 3, 5 and 7 with 5 rejected give " AND CD_CLIENTE IN(3,7)".
    ''' </summary>
    Private Function ValidarListaClientesFilialPermitida(filtroBase As String) As String
        Dim rsValidar As New ADODB.Recordset
        Dim SQL As String = ""
        SQL = "SELECT DISTINCT CD_CLIENTE FROM SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA WHERE " & filtroBase

        Dim _filtroClientes = ""
        Dim _clienteAtual As Integer = 0

        With rsValidar
            .ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount report the real row count, whereas
            ' server-side cursors can report -1.
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rsValidar, SQL)

            If .RecordCount > 0 Then
                If Not .EOF Then
                    While Not .EOF
                        ' VERIFICA SE O CLIENTE ESTÁ PERMITIDO PARA A FILIAL LOGADA
                        If FilialLogadaEstaPermitida(CInt(.Fields("CD_CLIENTE").Value), Codigo_Filial) Then
                            ' This counts accepted clients rather than rows read, so a rejected
                            ' first client does not leave a leading comma.
                            If _clienteAtual > 0 Then
                                ' NO FILTRO CONCATENA UMA VIRGULA COM O CODIGO DO ITEM
                                _filtroClientes = String.Format("{0},{1}", _filtroClientes, .Fields("CD_CLIENTE").Value)
                            Else
                                ' NO FILTRO INCLUI O CODIGO DO ITEM
                                _filtroClientes = String.Format("{0}", .Fields("CD_CLIENTE").Value)
                            End If

                            _clienteAtual += 1
                        End If

                        .MoveNext()
                    End While
                End If
            End If

            .Close()
        End With

        rsValidar = Nothing

        If Not String.IsNullOrEmpty(_filtroClientes) Then
            Return String.Format(" AND CD_CLIENTE IN({0})", _filtroClientes)
        Else
            Return _filtroClientes
        End If
    End Function

    ''' <summary>
    ''' Resets the date label and the four selection totals to 0, the same values the search hotkey
    ''' sets before reloading the list.
    ''' </summary>
    Private Sub LimparCampos()
        ' LIMPA OS CAMPOS
        lab_DtColetiva.Text = "Data Recebimento"

        lbl_VlSaldo_Selecionado.Text = 0
        lbl_VlJuros_Selecionado.Text = 0
        lbl_VlMulta_Selecionado.Text = 0
        lbl_VlSaldo_Total_Selecionado.Text = 0
    End Sub


    ''' <summary>
    ''' Freezes a row or column so it stays visible while the grid scrolls, and gives it a
    ''' WhiteSmoke background. A new style object is assigned, so the band's previous default style
    ''' is replaced rather than changed.
    ''' </summary>
    Private Shared Sub FreezeBand(ByVal band As DataGridViewBand)
        band.Frozen = True
        Dim cellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        cellStyle1.BackColor = Color.WhiteSmoke
        band.DefaultCellStyle = cellStyle1
    End Sub
    ''' <summary>
    ''' Aligns the grid headers: money columns right, names and document numbers left, codes, dates
    ''' and counters centered. Each column is looked up by name, so if one is absent that line
    ''' throws, the remaining lines are skipped, and Trata_Erros reports the error.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Contas_AReceber.Columns("X_BAIXAR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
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
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Formata_Campos()

        Try

            ' DoEvents lets the status bar repaint before the formatting runs.
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."

            Application.DoEvents()

            ' Each empty or non-numeric entry becomes 0 first, so every field holds a number
            ' before Format is applied below.
            If Not IsNumeric(txt_VlInicial.Text) Then txt_VlInicial.Text = 0

            If Not IsNumeric(txt_VlFinal.Text) Then txt_VlFinal.Text = 0

            If Not IsNumeric(txt_PrJuros_Mensal.Text) Then txt_PrJuros_Mensal.Text = 0

            If Not IsNumeric(txt_PrMulta_Mensal.Text) Then txt_PrMulta_Mensal.Text = 0

            ' The tolerance is zero-filled but not reformatted, so it keeps integer text for the
            ' CInt in InserBaixaFinanceiro.
            If Not IsNumeric(txt_NrDias_Tolerancia.Text) Then txt_NrDias_Tolerancia.Text = 0


            If Not IsNumeric(lbl_VlJuros_Selecionado.Text) Then lbl_VlJuros_Selecionado.Text = 0
            If Not IsNumeric(lbl_VlSaldo_Selecionado.Text) Then lbl_VlSaldo_Selecionado.Text = 0
            If Not IsNumeric(lbl_VlMulta_Selecionado.Text) Then lbl_VlMulta_Selecionado.Text = 0

            If Not IsNumeric(lbl_VlSaldo_Total_Selecionado.Text) Then lbl_VlSaldo_Total_Selecionado.Text = 0


            ' "Standard" gives two decimals with the locale's separators, so 1234.5 becomes
            ' 1,234.50 or 1.234,50 depending on regional settings. InserBaixaFinanceiro later
            ' reads the rate text back with CDbl.
            lbl_VlJuros_Selecionado.Text = Format(lbl_VlJuros_Selecionado.Text, "Standard")
            lbl_VlSaldo_Selecionado.Text = Format(lbl_VlSaldo_Selecionado.Text, "Standard")
            lbl_VlSaldo_Total_Selecionado.Text = Format(lbl_VlSaldo_Total_Selecionado.Text, "Standard")
            lbl_VlMulta_Selecionado.Text = Format(lbl_VlMulta_Selecionado.Text, "Standard")


            txt_VlInicial.Text = Format(txt_VlInicial.Text, "Standard")
            txt_VlFinal.Text = Format(txt_VlFinal.Text, "Standard")
            txt_PrJuros_Mensal.Text = Format(txt_PrJuros_Mensal.Text, "Standard")
            txt_PrMulta_Mensal.Text = Format(txt_PrMulta_Mensal.Text, "Standard")

            ' This line is only reached without an error; after a failure the status keeps the
            ' "Aguarde..." text.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
