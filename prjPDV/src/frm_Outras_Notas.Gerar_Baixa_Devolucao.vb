' Turns a returned-goods note entered on this form into the matching money movements, working
' through the shared ADO connection CnBanco, the form's text boxes and the company, branch and
' user codes in Variaveis. Gerar_Baixa_Devolucao first reads the return type and the branch's
' refund account and history code. It then finds the receivable and the cash-book entry behind the
' original sale or coupon, and from these writes instalment write-offs, a cash-book entry or a
' customer credit, posting them with SP_CONTABIL_CONTABILIZAR when X_Contabilizar is set. The form
' members X_Transferencia_Financeira_Devolucao, X_Baixar_Financeira_Devolucao and
' Nr_Metodo_Adiantamento_Devolucao decide which of these paths run. Codigo_Numerico turns codes
' typed on the form into plain digits before they are concatenated into SQL, and stops the whole
' run through the Catch when a code is not an integer.
Imports ADODB

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Records the financial side of a returned-goods note. Types 1 and 2 trace the sale entry and
    ''' type 7 the referenced coupon. An open receivable is written off, a settled one gets a
    ''' cash-book refund, and a customer credit is then created through Gera_Adiantamento_Devolucao.
    ''' </summary>
    Private Sub Gerar_Baixa_Devolucao()

        ' Any exception, including a FormatException from Codigo_Numerico, ends the remaining
        ' steps and is reported. Rows already inserted by earlier Execute calls are not undone by
        ' this method.
        Try


            ' Sale entry code, copied from ed_Lancamento_Faturamento for types 1 and 2 only. For
            ' type 7 it stays empty, and later IsNumeric tests on it pick the coupon wording of
            ' the history text and the coupon form of the accounting call.
            Dim Nr_CD_Lancamento As String = ""
            ' PDV code of the coupon referenced by this note. It is filled only for type 7, so for
            ' types 1 and 2 it stays empty and the PDV lookups below are never made.
            Dim Nr_CD_LancamentoPDV As String = ""
            ' Return type of the document type typed in txt_TipoDoc, kept as the text that
            ' Busca_Campo_Tabela returns and tested again by several later Select Case blocks.
            Dim st_Tipo_DevolucaoNF As String = ""
            ' Accounting account, fetched again through Busca_Conta_Contabil before each of the
            ' three steps that need it: the receivable branch, the cash-book branch and the final
            ' fallback.
            Dim Nr_Conta_Contabil As String = ""
            ' Amounts are kept as strings and converted with CDbl at each use, so they follow the
            ' current culture's decimal separator.
            Dim Vl_Total_Baixa As String = "0"

            ' Starts False and is set only inside the write-off loop, so any path that never
            ' reaches the loop leaves it False and creates no credit from the write-off branch.
            Dim ln_Baixa As Boolean = False

            ' Each phase writes a message to the main form's status bar before its lookup, so if a
            ' step hangs or fails, the last message shows which lookup was running.
            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento."
            ' DoEvents repaints the status bar during this synchronous work. It also processes
            ' pending input, so other handlers on the form can run while this method is midway.
            System.Windows.Forms.Application.DoEvents()

            ' This is the first database step. If txt_TipoDoc does not hold an integer,
            ' Codigo_Numerico throws here and the Catch reports it before anything has been
            ' written.
            st_Tipo_DevolucaoNF = Funcoes.Busca_Campo_Tabela(
                Reflection.MethodBase.GetCurrentMethod().Name,
                Name,
                "CD_TIPO_DEVOLUCAO",
                "TBL_TIPO_DOCUMENTOS",
                "CD_TIPODOCUMENTO = " & Codigo_Numerico(txt_TipoDoc.Text), "", "", False)

            ' The type code arrives as a string and is matched against numeric cases. Types other
            ' than 1, 2 and 7 leave the method without doing anything.
            Select Case st_Tipo_DevolucaoNF
                ' Every later lookup and write sits inside this case, so the branch settings are
                ' read only for return types 1, 2 and 7.
                Case 1, 2, 7

                    ' The refund account is read once here and used in the cash-book row, in every
                    ' write-off row and as the fourth argument of every
                    ' Gera_Adiantamento_Devolucao call in this method.
                    My.Forms.frm_Principal.st_Status.Text = "Aguarde... Buscando Código Conta Corrente Devolução."
                    System.Windows.Forms.Application.DoEvents()

                    ' Keyed by the current company and branch from Variaveis. A non-numeric result
                    ' shuts the three IsNumeric-guarded steps below, so then no write-off,
                    ' cash-book entry or credit is created.
                    Dim Nr_Conta_CorrenteDev As String = Funcoes.Busca_Campo_Tabela(
                        Reflection.MethodBase.GetCurrentMethod().Name,
                        Name,
                        "CD_CONTA_CORRENTE_DEVOLUCAO",
                        "TBL_EMPRESAS_FILIAIS",
                        "CD_EMPRESA = " & Variaveis.Codigo_Empresa &
                        " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)


                    ' The history code found next goes into CD_HISTORICO of both the cash-book row
                    ' and the write-off rows.
                    My.Forms.frm_Principal.st_Status.Text = "Aguarde... Buscando Código Histórico Devolução."
                    System.Windows.Forms.Application.DoEvents()

                    ' Read from the same branch row as the refund account; it goes through the
                    ' same IsNumeric gate before it is concatenated into any INSERT.
                    Dim Nr_Historico_DevolucaoDev As String = Funcoes.Busca_Campo_Tabela(
                        Reflection.MethodBase.GetCurrentMethod().Name,
                        Name,
                        "CD_HISTORICO_DEVOLUCAO",
                        "TBL_EMPRESAS_FILIAIS",
                        "CD_EMPRESA = " & Variaveis.Codigo_Empresa &
                        " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)


                    ' Sets the reference used to trace the original sale. Types 1 and 2 take it
                    ' from the form, while type 7 reads it from the note's referenced coupon.
                    Select Case st_Tipo_DevolucaoNF
                        Case 1, 2

                            ' Used as typed. The IsNumeric check that follows is what stands
                            ' between this text box and the SQL built further down with this
                            ' value.
                            Nr_CD_Lancamento = ed_Lancamento_Faturamento.Text

                            ' A sale return without a numeric sale entry ends the whole method. No
                            ' write-off and no credit are created, not even the final fallback.
                            If Not IsNumeric(Nr_CD_Lancamento) Then
                                Exit Sub
                            End If

                        ' Type 7 needs no text box; the coupon is found through this note's own
                        ' code in lbl_Cod.
                        Case 7

                            My.Forms.frm_Principal.st_Status.Text = "Aguarde ... Buscando Lançamento PDV."
                            System.Windows.Forms.Application.DoEvents()

                            ' Whatever this lookup returns is checked with IsNumeric before each
                            ' use, in the receivable search and again in the cash-book search.
                            Nr_CD_LancamentoPDV = Funcoes.Busca_Campo_Tabela(
                                Reflection.MethodBase.GetCurrentMethod().Name,
                                Name,
                                "CD_PDV",
                                "TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS",
                                "CD_NOTA = " & Codigo_Numerico(lbl_Cod.Text), "", "", False)

                    End Select

                    ' Declared outside the Select so the final fallback can test it. It stays
                    ' empty when no receivable is found or, for type 7, when the note has no
                    ' referenced coupon.
                    Dim Nr_CD_ParcelaBX As String = ""

                    ' The receivable is located by the sale entry for types 1 and 2 and by the
                    ' coupon for type 7.
                    Select Case st_Tipo_DevolucaoNF
                        Case 1, 2

                            My.Forms.frm_Principal.st_Status.Text = "Aguarde ... Buscando Lançamento CR."
                            System.Windows.Forms.Application.DoEvents()

                            ' Finds the receivable whose CD_NOTA_FATURAMENTO is the sale entry.
                            ' Nr_CD_Lancamento is numeric here, since a non-numeric one ended the
                            ' method earlier.
                            Nr_CD_ParcelaBX = Funcoes.Busca_Campo_Tabela(
                                Reflection.MethodBase.GetCurrentMethod().Name,
                                Name,
                                "CD_LANCAMENTO",
                                "TBL_FINANCEIRO_TITULOS_ARECEBER",
                                "CD_NOTA_FATURAMENTO = " & Nr_CD_Lancamento, "", "", False)

                        Case 7

                            ' Without a referenced coupon the receivable code stays empty, and
                            ' processing falls through to the final fallback credit.
                            If IsNumeric(Nr_CD_LancamentoPDV) Then

                                My.Forms.frm_Principal.st_Status.Text = "Aguarde ... Buscando Lançamento CR."
                                System.Windows.Forms.Application.DoEvents()

                                ' Same receivable table as types 1 and 2, matched on the coupon's
                                ' CD_PDV instead of the sale entry.
                                Nr_CD_ParcelaBX = Funcoes.Busca_Campo_Tabela(
                                    Reflection.MethodBase.GetCurrentMethod().Name,
                                    Name,
                                    "CD_LANCAMENTO",
                                    "TBL_FINANCEIRO_TITULOS_ARECEBER",
                                    "CD_PDV = " & Nr_CD_LancamentoPDV, "", "", False)

                            End If

                    End Select

                    ' A numeric receivable code opens the receivable branch. Otherwise processing
                    ' moves on to the cash-book search, and the fallback credit later becomes
                    ' possible.
                    If IsNumeric(Nr_CD_ParcelaBX) Then

                        ' Fetched only after a receivable is confirmed, because the account is
                        ' needed only for the rows this branch writes.
                        Nr_Conta_Contabil = Busca_Conta_Contabil()

                        ' If a branch setting or the accounting account is not numeric, this step
                        ' is skipped without a message, because all three are spliced into the SQL
                        ' below.
                        If IsNumeric(Nr_Conta_CorrenteDev) And
                            IsNumeric(Nr_Historico_DevolucaoDev) And
                            IsNumeric(Nr_Conta_Contabil) Then

                            ' Looks for instalments of this receivable that are still open, which
                            ' decides between the write-off path and the refund path.
                            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Saldo Financeiro - Devolução CR."
                            System.Windows.Forms.Application.DoEvents()

                            ' Used for both queries of this branch. When instalments are open, the
                            ' write-off loop walks the rows of the first, filtered query without
                            ' reopening it.
                            Dim rc_Financeiro As New Recordset
                            Dim ST_General As String = ""

                            ' Everything in this block, including the write-off path, runs only
                            ' when X_Transferencia_Financeira_Devolucao is set.
                            ' X_Baixar_Financeira_Devolucao is not read otherwise.
                            If X_Transferencia_Financeira_Devolucao Then

                                With rc_Financeiro
                                    ' Uses the shared connection CnBanco, the same one that runs
                                    ' the INSERTs and the accounting procedure below.
                                    .ActiveConnection = CnBanco
                                    ' A client-side cursor makes RecordCount accurate, and the
                                    ' checks below rely on RecordCount rather than on EOF.
                                    .CursorLocation = CursorLocationEnum.adUseClient
                                End With

                                ' The query has no ORDER BY, so the loop visits instalments in
                                ' whatever order the view returns them, and that order decides
                                ' which instalment takes a partial write-off.
                                ST_General = "SELECT NR_PARCELA," &
                                    " VL_SALDO," &
                                    " VL_PARCELA," &
                                    " VL_TITULO" &
                                    " FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS" &
                                    " WHERE CD_LANCAMENTO = " & Nr_CD_ParcelaBX &
                                    " AND VL_SALDO > 0"

                                ' Opens rc_Financeiro on ST_General; RecordCount is read straight
                                ' after, so the open must finish before the next test.
                                Call Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, rc_Financeiro, ST_General)
                                ST_General = String.Empty

                                ' No instalment with a positive balance means the receivable is
                                ' settled. The return is then refunded through a cash-book entry
                                ' and a credit instead of a write-off.
                                If rc_Financeiro.RecordCount <= 0 Then

                                    ' Reached only when no instalment has a positive balance,
                                    ' meaning the customer has already paid the whole receivable.
                                    My.Forms.frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Financeiro - Devolução CR."
                                    System.Windows.Forms.Application.DoEvents()

                                    ' The same Recordset is reused, and ADO will not open a
                                    ' Recordset that is still open, so it is closed first.
                                    If rc_Financeiro.State = 1 Then
                                        rc_Financeiro.Close()
                                    End If

                                    ' Same query as above without the VL_SALDO > 0 filter, so it
                                    ' counts every instalment of the receivable whatever its
                                    ' balance.
                                    ST_General = "SELECT NR_PARCELA," &
                                        " VL_SALDO," &
                                        " VL_PARCELA," &
                                        " VL_TITULO" &
                                        " FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS" &
                                        " WHERE CD_LANCAMENTO = " & Nr_CD_ParcelaBX

                                    ' Reopening replaces the empty filtered result. From here on
                                    ' rc_Financeiro holds the unfiltered rows, and they are used
                                    ' only for the count test.
                                    Call Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, rc_Financeiro, ST_General)
                                    ST_General = String.Empty

                                    ' Reopened without the balance filter to confirm the
                                    ' receivable has instalments at all. With none, nothing is
                                    ' recorded here, and the final fallback does not run either,
                                    ' since a receivable code was found.
                                    If rc_Financeiro.RecordCount > 0 Then

                                        ' Free text for DS_OBS in the cash-book row. Single quotes
                                        ' in it are doubled when it is placed in the SQL literal.
                                        Dim st_Historico_DevCR As String = ""

                                        ' Nr_CD_Lancamento is numeric exactly for types 1 and 2,
                                        ' since non-numeric ones ended the method, so the Else
                                        ' text is used only for type 7.
                                        If IsNumeric(Nr_CD_Lancamento) Then
                                            ' Example: sale entry 55, note 120 and document 3401
                                            ' give "Devolucao de Venda Lancamento Nr.: 55.
                                            ' Lancamento de Devolucao Outras Notas Nr. 120 -
                                            ' Documento Nr.: 3401".
                                            st_Historico_DevCR = "Devolucao de Venda Lancamento Nr.: " &
                                                Nr_CD_Lancamento &
                                                ". Lancamento de Devolucao Outras Notas Nr. " &
                                                lbl_Cod.Text &
                                                " - Documento Nr.: " &
                                                ed_Documento.Text
                                        Else
                                            st_Historico_DevCR = "Devolucao de Cupom Lancamento Nr.: " &
                                                Nr_CD_LancamentoPDV &
                                                ". Lancamento de Devolucao Outras Notas Nr. " &
                                                lbl_Cod.Text &
                                                " - Documento Nr.: " &
                                                ed_Documento.Text
                                        End If

                                        ' The cash-book row written next records the refund as an
                                        ' entry in the branch's refund account, dated on the
                                        ' note's issue date.
                                        My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Devolução - Caixa Diário."
                                        System.Windows.Forms.Application.DoEvents()

                                        ' The INSERT ... SELECT takes the customer (CD_ENTIDADE)
                                        ' from the note's own row in TBL_NOTAS_EMITIDAS; if that
                                        ' row is missing, no entry is written. The amount is the
                                        ' note total minus both freights, e.g. 1000 - 50 - 30 =
                                        ' 920. A decimal comma from the current culture is turned
                                        ' into a dot for SQL, so 920,5 becomes 920.5.
                                        CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS (CD_ENTIDADE," &
                                            "     CD_NOTA," &
                                            "                 CD_CONTA_ENTRADA," &
                                            "       CD_EMPRESA," &
                                            "             CD_FILIAL," &
                                            "             CD_CONTA_CORRENTE," &
                                            "                      CD_USUARIO," &
                                            "             CD_USUARIOAT," &
                                            "           CD_HISTORICO," &
                                            "                CD_ORIGEM_DADOS," &
                                            " DT_LANCAMENTO," &
                                            "                                                                        DT_CONTABIL," &
                                            "                                                                               DS_OBS," &
                                            "          NR_DOCUMENTO," &
                                            "                 VL_ENTRADA)" &
                                            "SELECT " &
                                            "                                                             CD_ENTIDADE, " &
                                            Codigo_Numerico(lbl_Cod.Text) &
                                            ", " &
                                            Nr_Conta_Contabil & ",  " &
                                            Variaveis.Codigo_Empresa & ", " &
                                            Variaveis.Codigo_Filial & ", " &
                                            Nr_Conta_CorrenteDev & ", " &
                                            Variaveis.Codigo_Usuario & ", " &
                                            Variaveis.Codigo_Usuario & ", " &
                                            Nr_Historico_DevolucaoDev &
                                            ", 15," &
                                            "              CONVERT(DATETIME, '" &
                                            Format(CDate(txt_DtEmissao.Text), "yyyy/MM/dd") &
                                            "', 102), CONVERT(DATETIME, '" &
                                            Format(CDate(txt_DtEmissao.Text), "yyyy/MM/dd") &
                                            "', 102), '" &
                                            Replace(st_Historico_DevCR, "'", "''") &
                                            "', " &
                                            Codigo_Numerico(ed_Documento.Text) &
                                            ", " &
                                            Replace(CDbl(ed_VlTotalNF.Text) - CDbl(txt_VlFrete_NF.Text) - CDbl(txt_VlFrete_FOB.Text), ",", ".") &
                                            " FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Codigo_Numerico(lbl_Cod.Text))

                                        ' Must stay directly after the INSERT so the identity
                                        ' refers to the cash-book row just written. The accounting
                                        ' call below posts that row.
                                        Dim iCdLCD As Long = Funcoes.Busca_Identity("TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS")

                                        ' X_Contabilizar comes from Variaveis and gates every
                                        ' SP_CONTABIL_CONTABILIZAR call in this method.
                                        If Variaveis.X_Contabilizar Then

                                            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Lançamentos Contabeis - Devolução."
                                            System.Windows.Forms.Application.DoEvents()

                                            ' Posts the cash-book row created above; skipped
                                            ' entirely when X_Contabilizar is off.
                                            CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & iCdLCD & ", 2, " & Codigo_Numerico(ed_Filial.Text) & ", 1, 1")

                                        End If

                                        ' When X_SOMA_FRETE_ADIANTAMENTO is true, the note's own
                                        ' freight stays in the credit and only FOB freight is
                                        ' deducted. Example: total 1000, NF freight 50 and FOB
                                        ' freight 30 give 970 when true and 920 when false. The
                                        ' same rule is repeated at each credit below.
                                        If CBool(Funcoes.Busca_Campo_Tabela(
                                            Reflection.MethodBase.GetCurrentMethod().Name,
                                            Name,
                                            "X_SOMA_FRETE_ADIANTAMENTO",
                                            "TBL_TIPO_DOCUMENTOS",
                                            "CD_TIPODOCUMENTO = " & Codigo_Numerico(txt_TipoDoc.Text), "", "", False)) Then

                                            ' The credit is the note total minus FOB freight only,
                                            ' while the cash-book row above used both freights.
                                            ' With total 1000, NF freight 50 and FOB freight 30,
                                            ' the row holds 920 and the credit is 970.
                                            Gera_Adiantamento_Devolucao("", CDbl(ed_VlTotalNF.Text) - CDbl(txt_VlFrete_FOB.Text), "", Nr_Conta_CorrenteDev, "", True)

                                        Else

                                            ' Here the credit equals the cash-book amount above:
                                            ' 1000 - 50 - 30 = 920.
                                            Gera_Adiantamento_Devolucao("", CDbl(ed_VlTotalNF.Text) - CDbl(txt_VlFrete_NF.Text) - CDbl(txt_VlFrete_FOB.Text), "", Nr_Conta_CorrenteDev, "", True)

                                        End If

                                    End If

                                Else

                                    ' Reached only when instalments are still open. True writes
                                    ' them off against the note total, while False skips the
                                    ' write-offs and credits the note amount after freight.
                                    If X_Baixar_Financeira_Devolucao Then

                                        ' Reset to empty at the top of each pass, so the
                                        ' accounting call after the write-off fires only for
                                        ' instalments that got a row in that same pass.
                                        Dim Nr_Codigo_ItemBX As String = ""
                                        ' Starts from the full note total with freight included,
                                        ' unlike the credit amounts elsewhere, which deduct
                                        ' freight.
                                        Dim Vl_Total_BaixaTit As String = ed_VlTotalNF.Text
                                        ' Holds the open balance of the instalment being visited,
                                        ' and is the write-off amount when the remaining total
                                        ' covers it.
                                        Dim Vl_Saldo As String = "0"
                                        ' Stays "0" unless method 1 sums earlier payments, so for
                                        ' other methods the credit is the total written off by the
                                        ' loop.
                                        Dim Vl_Baixas_Anteriores As String = "0"

                                        ' Only method 1 is handled. Any other value skips the
                                        ' earlier-payments lookup and leaves Vl_Total_Baixa as the
                                        ' loop's running total.
                                        Select Case Nr_Metodo_Adiantamento_Devolucao
                                            Case 1

                                                My.Forms.frm_Principal.st_Status.Text = "Aguarde ... Buscando Lançamento Caixa."
                                                System.Windows.Forms.Application.DoEvents()

                                                ' Summed before the loop inserts any write-off rows,
                                                ' so it holds only earlier payments. Taking it after
                                                ' the loop would add this return's own write-offs to
                                                ' the credit.
                                                Vl_Baixas_Anteriores = Funcoes.Sum_Campo_Tabela(
                                                    "VL_PAGAMENTO",
                                                    "TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS",
                                                    "CD_LANCAMENTO = " & Nr_CD_ParcelaBX)

                                                ' Any non-numeric result is taken as no earlier
                                                ' payments, so the CDbl calls after the loop get a
                                                ' valid number.
                                                If Not IsNumeric(Vl_Baixas_Anteriores) Then
                                                    Vl_Baixas_Anteriores = "0"
                                                End If

                                        End Select

                                        ' rc_Financeiro here is still the positive-balance result
                                        ' from the first query, positioned at its first row,
                                        ' because it is reopened only on the settled path.
                                        Do While Not rc_Financeiro.EOF

                                            Dim Vl_Parcela_CR As String = rc_Financeiro.Fields("VL_PARCELA").Value
                                            Nr_Codigo_ItemBX = ""
                                            ' The field value is stored as a string and turned
                                            ' back into a number by CDbl in the comparison and
                                            ' amounts below, using the current culture.
                                            Vl_Saldo = rc_Financeiro.Fields("VL_SALDO").Value

                                            ' Once the remaining amount reaches 0, later
                                            ' instalments get no write-off row.
                                            If CDbl(Vl_Total_BaixaTit) > 0 Then

                                                ' The next item number for this receivable and
                                                ' instalment keeps CD_ITEM distinct from earlier
                                                ' write-offs of the same instalment.
                                                My.Forms.frm_Principal.st_Status.Text = "Aguarde ... Buscando Código Item Baixa."
                                                System.Windows.Forms.Application.DoEvents()

                                                ' Looked up per instalment, so the item number is
                                                ' scoped to this instalment's write-offs.
                                                Nr_Codigo_ItemBX = Funcoes.Busca_MaxItem(
                                                    "CD_ITEM",
                                                    "TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS",
                                                    "CD_LANCAMENTO = " &
                                                    Nr_CD_ParcelaBX &
                                                    " AND NR_PARCELA = " &
                                                    rc_Financeiro.Fields("NR_PARCELA").Value)

                                                ' The status message is set once for either of the
                                                ' two INSERTs below, whose only difference is the
                                                ' VL_PAGAMENTO amount.
                                                My.Forms.frm_Principal.st_Status.Text = "Aguarde ... Gerando Baixa Título Devolução."
                                                System.Windows.Forms.Application.DoEvents()

                                                ' Each instalment takes its full open balance while
                                                ' enough remains, and the last one takes what is
                                                ' left. Example: a total of 1000 against balances of
                                                ' 400, 400 and 400 writes off 400, 400 and 200;
                                                ' Vl_Total_Baixa ends at 1000.
                                                If CDbl(Vl_Total_BaixaTit) >= CDbl(Vl_Saldo) Then

                                                    ' Writes off the whole open balance of this
                                                    ' instalment. DT_PAGAMENTO is the note's issue date,
                                                    ' while DT_CADASTRO and DT_ATUALIZACAO take the
                                                    ' server time from GETDATE().
                                                    CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS(" &
                                                        "    CD_LANCAMENTO," &
                                                        "              NR_PARCELA," &
                                                        "                         CD_ITEM," &
                                                        "          CD_NOTA_EMITIDA," &
                                                        "         CD_EMPRESA," &
                                                        "             CD_HISTORICO," &
                                                        "                    CD_CONTA_CORRENTE," &
                                                        "                  CD_ORIGEM_DADOS," &
                                                        " CD_MOEDA," &
                                                        " CD_CONTA_CONTABIL," &
                                                        "     CD_USUARIO," &
                                                        "             CD_USUARIOAT," &
                                                        "       DT_PAGAMENTO," &
                                                        "                                                                         DT_CADASTRO," &
                                                        " DT_ATUALIZACAO," &
                                                        " VL_PAGAMENTO)" & vbNewLine &
                                                        "VALUES                                                (" &
                                                        Nr_CD_ParcelaBX &
                                                        ", " &
                                                        rc_Financeiro.Fields("NR_PARCELA").Value &
                                                        ", " &
                                                        Nr_Codigo_ItemBX &
                                                        ", " &
                                                        Codigo_Numerico(lbl_Cod.Text) &
                                                        ", " &
                                                        Variaveis.Codigo_Empresa &
                                                        ", " &
                                                        Nr_Historico_DevolucaoDev &
                                                        ", " &
                                                        Nr_Conta_CorrenteDev &
                                                        ", 29," &
                                                        "              1," &
                                                        "    " &
                                                        Nr_Conta_Contabil &
                                                        ", " &
                                                        Variaveis.Codigo_Usuario & ", " &
                                                        Variaveis.Codigo_Usuario & ", CONVERT(DATETIME, '" &
                                                        Format(CDate(txt_DtEmissao.Text), "yyyy/MM/dd") &
                                                        "', 102), GETDATE(),   GETDATE(),  " &
                                                        Replace(
                                                            CDbl(Vl_Saldo),
                                                            ",", "."
                                                            ) &
                                                        ")")

                                                    ' Both running totals are stored back into strings
                                                    ' and reparsed by CDbl in the same culture, so the
                                                    ' round trip keeps its value. Example: totals 0 and
                                                    ' 1000 with balance 400 become 400 and 600.
                                                    Vl_Total_Baixa = CDbl(Vl_Total_Baixa) + CDbl(Vl_Saldo)
                                                    ' What remains to write off after this instalment;
                                                    ' when it reaches exactly 0, the check at the top of
                                                    ' the loop skips the rest.
                                                    Vl_Total_BaixaTit = CDbl(Vl_Total_BaixaTit) - CDbl(Vl_Saldo)

                                                Else

                                                    ' Partial write-off: only the remainder is recorded,
                                                    ' leaving part of this instalment's balance open.
                                                    ' Example: a remainder of 200 against a balance of
                                                    ' 400 leaves 200 open.
                                                    CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS(" &
                                                        "    CD_LANCAMENTO," &
                                                        "              NR_PARCELA," &
                                                        "                         CD_ITEM," &
                                                        "          CD_NOTA_EMITIDA," &
                                                        "         CD_EMPRESA," &
                                                        "             CD_HISTORICO," &
                                                        "                    CD_CONTA_CORRENTE," &
                                                        "                  CD_ORIGEM_DADOS," &
                                                        " CD_MOEDA," &
                                                        " CD_CONTA_CONTABIL," &
                                                        "     CD_USUARIO," &
                                                        "             CD_USUARIOAT," &
                                                        "       DT_PAGAMENTO," &
                                                        "                                                                         DT_CADASTRO," &
                                                        " DT_ATUALIZACAO," &
                                                        " VL_PAGAMENTO)" & vbNewLine &
                                                        "VALUES                                                (" &
                                                        Nr_CD_ParcelaBX &
                                                        ", " &
                                                        rc_Financeiro.Fields("NR_PARCELA").Value &
                                                        ", " &
                                                        Nr_Codigo_ItemBX &
                                                        ", " & Codigo_Numerico(lbl_Cod.Text) &
                                                        ", " & Variaveis.Codigo_Empresa &
                                                        ", " &
                                                        Nr_Historico_DevolucaoDev &
                                                        ", " &
                                                        Nr_Conta_CorrenteDev &
                                                        ", 29," &
                                                        "              1," &
                                                        "    " &
                                                        Nr_Conta_Contabil &
                                                        ", " &
                                                        Variaveis.Codigo_Usuario &
                                                        ", " &
                                                        Variaveis.Codigo_Usuario &
                                                        ", CONVERT(DATETIME, '" &
                                                        Format(CDate(txt_DtEmissao.Text), "yyyy/MM/dd") &
                                                        "', 102), GETDATE(),   GETDATE(),  " &
                                                        Replace(CDbl(Vl_Total_BaixaTit), ",", ".") &
                                                        ")")

                                                    ' Adds the remainder to the total written off, so
                                                    ' Vl_Total_Baixa ends equal to the note total
                                                    ' whenever the open balances cover it.
                                                    Vl_Total_Baixa = CDbl(Vl_Total_Baixa) + CDbl(Vl_Total_BaixaTit)
                                                    ' Zeroing the remainder makes the > 0 test fail for
                                                    ' every later instalment, so no further rows are
                                                    ' written.
                                                    Vl_Total_BaixaTit = 0

                                                End If

                                                ' Marks that at least one write-off row was
                                                ' inserted; the credit below requires it.
                                                ln_Baixa = True

                                            End If

                                            ' Posts each write-off as soon as it is inserted, once
                                            ' per instalment, using that instalment's NR_PARCELA
                                            ' and the item number just used.
                                            If Variaveis.X_Contabilizar AndAlso Nr_Codigo_ItemBX <> "" Then

                                                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Lançamentos Contabeis - Devolução."
                                                System.Windows.Forms.Application.DoEvents()

                                                ' Sale returns post against the sale entry, and
                                                ' coupon returns against the receivable entry. Both
                                                ' pass the instalment and the item of the current
                                                ' write-off.
                                                If IsNumeric(Nr_CD_Lancamento) Then
                                                    ' Keyed by the sale entry, which is numeric only for
                                                    ' types 1 and 2.
                                                    CnBanco.Execute(
                                                        "SP_CONTABIL_CONTABILIZAR " &
                                                        Nr_CD_Lancamento &
                                                        ", 9, " &
                                                        Codigo_Numerico(ed_Filial.Text) &
                                                        ", " &
                                                        rc_Financeiro.Fields("NR_PARCELA").Value &
                                                        ", " &
                                                        Nr_Codigo_ItemBX)
                                                Else
                                                    ' For coupons there is no sale entry, so the
                                                    ' receivable code stands in as the first argument.
                                                    CnBanco.Execute(
                                                        "SP_CONTABIL_CONTABILIZAR " &
                                                        Nr_CD_ParcelaBX &
                                                        ", 6, " &
                                                        Codigo_Numerico(ed_Filial.Text) &
                                                        ", " &
                                                        rc_Financeiro.Fields("NR_PARCELA").Value &
                                                        ", " &
                                                        Nr_Codigo_ItemBX)
                                                End If

                                            End If

                                            ' Moves on even when no write-off was made, so the
                                            ' loop always runs to EOF over every open instalment.
                                            rc_Financeiro.MoveNext()

                                        Loop

                                        ' With method 1 the credit is what the customer had
                                        ' already paid before this return, not what the loop just
                                        ' wrote off. Example: a title of 1000 with 300 paid
                                        ' earlier and 700 open; the loop writes off 700, but the
                                        ' credit becomes 300. With no earlier payments the credit
                                        ' is 0, and none is created.
                                        If Nr_Metodo_Adiantamento_Devolucao = 1 Then

                                            If Not IsNumeric(Vl_Baixas_Anteriores) Then
                                                Vl_Baixas_Anteriores = 0
                                            End If

                                            ' Example: 300 paid earlier gives a credit of 300. A
                                            ' sum of 0, or a negative one, gives a credit of 0,
                                            ' which the test below blocks.
                                            If CDbl(Vl_Baixas_Anteriores) > 0 Then
                                                Vl_Total_Baixa = Vl_Baixas_Anteriores
                                            Else
                                                Vl_Total_Baixa = 0
                                            End If

                                            If Not IsNumeric(Vl_Total_Baixa) Then
                                                Vl_Total_Baixa = "0"
                                            End If

                                        End If

                                        ' Under method 1 the amount comes from earlier payments,
                                        ' so it can be positive even when this run wrote nothing
                                        ' off. ln_Baixa keeps the credit tied to an actual
                                        ' write-off.
                                        If ln_Baixa AndAlso CDbl(Vl_Total_Baixa) > 0 Then

                                            ' The first argument is empty here because the credit
                                            ' comes from the receivable write-off rather than from
                                            ' a cash-book entry.
                                            Gera_Adiantamento_Devolucao(
                                                "",
                                                Vl_Total_Baixa,
                                                "",
                                                Nr_Conta_CorrenteDev,
                                                "",
                                                True)

                                        End If

                                    Else

                                        ' Write-offs are turned off, so the open instalments stay
                                        ' as they are and the customer is credited the note
                                        ' amount, following the same freight rule as elsewhere.
                                        If CBool(Funcoes.Busca_Campo_Tabela(
                                            Reflection.MethodBase.GetCurrentMethod().Name,
                                            Name,
                                            "X_SOMA_FRETE_ADIANTAMENTO",
                                            "TBL_TIPO_DOCUMENTOS",
                                            "CD_TIPODOCUMENTO = " & Codigo_Numerico(txt_TipoDoc.Text), "", "", False)) Then

                                            ' Example: total 1000 and FOB freight 30 give a credit
                                            ' of 970.
                                            Gera_Adiantamento_Devolucao(
                                                "",
                                                CDbl(ed_VlTotalNF.Text) - CDbl(txt_VlFrete_FOB.Text),
                                                "",
                                                Nr_Conta_CorrenteDev,
                                                "",
                                                True)

                                        Else

                                            ' Example: total 1000, NF freight 50 and FOB freight
                                            ' 30 give a credit of 920.
                                            Gera_Adiantamento_Devolucao(
                                                "",
                                                CDbl(ed_VlTotalNF.Text) - CDbl(txt_VlFrete_NF.Text) - CDbl(txt_VlFrete_FOB.Text),
                                                "",
                                                Nr_Conta_CorrenteDev,
                                                "",
                                                True)

                                        End If

                                    End If

                                End If

                                ' Closed only while open (State 1), since closing a closed
                                ' Recordset raises an error.
                                If rc_Financeiro.State = 1 Then
                                    ' At this point rc_Financeiro may hold either the filtered or
                                    ' the unfiltered result, depending on the path taken above.
                                    rc_Financeiro.Close()
                                End If

                                ' Releases the reference on every path through this block,
                                ' including when RecordCount was 0 and no write-off was made.
                                rc_Financeiro = Nothing

                            End If

                        End If

                    End If

                    ' Declared outside the If so the final fallback can test it. It stays empty
                    ' when X_Transferencia_Financeira_Devolucao is off or no cash-book entry is
                    ' found.
                    Dim Nr_CD_Diario As String = ""

                    ' Runs whether or not the receivable branch above produced a credit. When the
                    ' sale has both a receivable and a cash-book entry, both paths call
                    ' Gera_Adiantamento_Devolucao.
                    If X_Transferencia_Financeira_Devolucao Then

                        ' Looks up the cash-book entry of the original sale the same way the
                        ' receivable was found: by the sale entry for types 1 and 2 and by the
                        ' coupon for type 7.
                        Select Case st_Tipo_DevolucaoNF
                            Case 1, 2

                                My.Forms.frm_Principal.st_Status.Text = "Aguarde ... Buscando Lançamento Caixa."
                                System.Windows.Forms.Application.DoEvents()

                                ' For types 1 and 2 the sale entry is numeric here, because a
                                ' non-numeric one ended the method earlier.
                                Nr_CD_Diario = Funcoes.Busca_Campo_Tabela(
                                    Reflection.MethodBase.GetCurrentMethod().Name,
                                    Name,
                                    "CD_LANCAMENTO",
                                    "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS",
                                    "CD_NOTA_FATURAMENTO = " &
                                    Nr_CD_Lancamento, "", "", False)

                            Case 7

                                ' For type 7 without a referenced coupon no lookup is made, so
                                ' Nr_CD_Diario stays empty.
                                If IsNumeric(Nr_CD_LancamentoPDV) Then

                                    My.Forms.frm_Principal.st_Status.Text = "Aguarde ... Buscando Lançamento CR."
                                    System.Windows.Forms.Application.DoEvents()

                                    Nr_CD_Diario = Funcoes.Busca_Campo_Tabela(
                                        Reflection.MethodBase.GetCurrentMethod().Name,
                                        Name,
                                        "CD_LANCAMENTO",
                                        "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS",
                                        "CD_PDV = " &
                                        Nr_CD_LancamentoPDV, "", "", False)

                                End If

                        End Select

                        ' A numeric cash-book code means the original sale also moved cash, and
                        ' its amount can be used as the base of the credit.
                        If IsNumeric(Nr_CD_Diario) Then

                            ' Fetched again even if the receivable branch already fetched it, so
                            ' this branch does not depend on that one having run.
                            Nr_Conta_Contabil = Busca_Conta_Contabil()

                            ' Same three-way gate as the receivable branch, since these values are
                            ' passed on to Gera_Adiantamento_Devolucao.
                            If IsNumeric(Nr_Conta_CorrenteDev) And
                                IsNumeric(Nr_Historico_DevolucaoDev) And
                                IsNumeric(Nr_Conta_Contabil) Then

                                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Abrindo Lançameto Caixa."
                                System.Windows.Forms.Application.DoEvents()

                                ' Opened on a client-side cursor like rc_Financeiro, so
                                ' RecordCount below is reliable.
                                Dim rc_Diario As New Recordset
                                Dim ST_General As String = ""

                                With rc_Diario
                                    .ActiveConnection = CnBanco
                                    .CursorLocation = CursorLocationEnum.adUseClient
                                End With

                                ' Reads back the original cash-book row by its code; VL_ENTRADA
                                ' gives the amount used for type 1.
                                ST_General = "SELECT CD_CONTA_CORRENTE," &
                                    " CD_HISTORICO," &
                                    " VL_ENTRADA" &
                                    " FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS" &
                                    " WHERE CD_LANCAMENTO = " &
                                    Nr_CD_Diario

                                Call Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, rc_Diario, ST_General)
                                ST_General = String.Empty

                                ' With no row, no credit is made here. The final fallback is
                                ' skipped as well, since Nr_CD_Diario is numeric.
                                If rc_Diario.RecordCount > 0 Then

                                    ' Only type 1 bases the credit on the cash-book entry's
                                    ' VL_ENTRADA. Types 2 and 7 use the note total.
                                    If st_Tipo_DevolucaoNF = 1 Then

                                        ' The freight flag is read again for each credit rather
                                        ' than cached, so each call queries TBL_TIPO_DOCUMENTOS.
                                        If CBool(Funcoes.Busca_Campo_Tabela(
                                            Reflection.MethodBase.GetCurrentMethod().Name,
                                            Name,
                                            "X_SOMA_FRETE_ADIANTAMENTO",
                                            "TBL_TIPO_DOCUMENTOS",
                                            "CD_TIPODOCUMENTO = " & Codigo_Numerico(txt_TipoDoc.Text), "", "", False)) Then

                                            ' Unlike the other calls, these pass the cash-book
                                            ' entry code as the first argument.
                                            Gera_Adiantamento_Devolucao(
                                                Nr_CD_Diario,
                                                rc_Diario.Fields("VL_ENTRADA").Value - CDbl(txt_VlFrete_FOB.Text),
                                                "",
                                                Nr_Conta_CorrenteDev,
                                                "",
                                                True)

                                        Else

                                            ' Freight is subtracted from the cash-book amount,
                                            ' whether or not that amount already excluded it.
                                            ' Example: VL_ENTRADA 920, NF freight 50 and FOB
                                            ' freight 30 give 840.
                                            Gera_Adiantamento_Devolucao(
                                                Nr_CD_Diario,
                                                rc_Diario.Fields("VL_ENTRADA").Value - CDbl(txt_VlFrete_NF.Text) - CDbl(txt_VlFrete_FOB.Text),
                                                "",
                                                Nr_Conta_CorrenteDev,
                                                "",
                                                True)

                                        End If

                                    Else

                                        ' For types 2 and 7 the cash-book entry only has to exist;
                                        ' its amount is not used, and the credit comes from the
                                        ' note fields as in the other branches.
                                        If CBool(Funcoes.Busca_Campo_Tabela(
                                            Reflection.MethodBase.GetCurrentMethod().Name,
                                            Name,
                                            "X_SOMA_FRETE_ADIANTAMENTO",
                                            "TBL_TIPO_DOCUMENTOS",
                                            "CD_TIPODOCUMENTO = " & Codigo_Numerico(txt_TipoDoc.Text), "", "", False)) Then

                                            ' Example: total 1000 and FOB freight 30 give a credit
                                            ' of 970, linked to the cash-book entry Nr_CD_Diario.
                                            Gera_Adiantamento_Devolucao(
                                                Nr_CD_Diario,
                                                CDbl(ed_VlTotalNF.Text) - CDbl(txt_VlFrete_FOB.Text),
                                                "",
                                                Nr_Conta_CorrenteDev,
                                                "",
                                                True)

                                        Else

                                            ' Example: total 1000, NF freight 50 and FOB freight
                                            ' 30 give a credit of 920, linked to Nr_CD_Diario.
                                            Gera_Adiantamento_Devolucao(
                                                Nr_CD_Diario,
                                                CDbl(ed_VlTotalNF.Text) - CDbl(txt_VlFrete_NF.Text) - CDbl(txt_VlFrete_FOB.Text),
                                                "",
                                                Nr_Conta_CorrenteDev,
                                                "",
                                                True)

                                        End If

                                    End If

                                End If

                                ' Closed only if still open, as with rc_Financeiro above.
                                If rc_Diario.State = 1 Then
                                    rc_Diario.Close()
                                End If

                                rc_Diario = Nothing

                            End If

                        End If

                    End If

                    ' The fallback is tied to the same flag as the two branches above, so with it
                    ' off only the write-off branch can run, and that branch also needs the flag.
                    If X_Transferencia_Financeira_Devolucao Then

                        ' Last resort when neither a receivable nor a cash-book entry was found:
                        ' the note total after freight is credited.
                        If Not IsNumeric(Nr_CD_ParcelaBX) And Not IsNumeric(Nr_CD_Diario) Then

                            ' Fetched here too, because the fallback can run without either
                            ' earlier branch having fetched the account.
                            Nr_Conta_Contabil = Busca_Conta_Contabil()

                            ' Even in the fallback a non-numeric setting means no credit at all,
                            ' and no message is shown.
                            If IsNumeric(Nr_Conta_CorrenteDev) And
                                IsNumeric(Nr_Historico_DevolucaoDev) And
                                IsNumeric(Nr_Conta_Contabil) Then

                                ' The same freight rule again: true keeps the NF freight in the
                                ' credit, false deducts it.
                                If CBool(Funcoes.Busca_Campo_Tabela(
                                    Reflection.MethodBase.GetCurrentMethod().Name,
                                    Name,
                                    "X_SOMA_FRETE_ADIANTAMENTO",
                                    "TBL_TIPO_DOCUMENTOS",
                                    "CD_TIPODOCUMENTO = " & Codigo_Numerico(txt_TipoDoc.Text), "", "", False)) Then


                                    ' Example: total 1000 and FOB freight 30 give a credit of 970,
                                    ' with no linked cash-book entry.
                                    Gera_Adiantamento_Devolucao(
                                            "",
                                            CDbl(ed_VlTotalNF.Text) - CDbl(txt_VlFrete_FOB.Text),
                                            "",
                                            Nr_Conta_CorrenteDev,
                                            "",
                                            True)

                                Else

                                    ' Example: total 1000, NF freight 50 and FOB freight 30 give a
                                    ' credit of 920.
                                    Gera_Adiantamento_Devolucao(
                                        "",
                                        CDbl(ed_VlTotalNF.Text) - CDbl(txt_VlFrete_NF.Text) - CDbl(txt_VlFrete_FOB.Text),
                                        "",
                                        Nr_Conta_CorrenteDev,
                                        "",
                                        True)

                                End If

                            End If

                        End If

                    End If

            End Select

        Catch ex As Exception

            ' The message names this method, so the report points back here.
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the value as plain invariant digits so it can be concatenated into SQL. The Integer
    ''' style accepts surrounding spaces and a leading sign, so " 0042 " gives "42". Empty text,
    ''' decimals, group separators or values beyond the Long range throw a FormatException.
    ''' </summary>
    Private Function Codigo_Numerico(ByVal st_Valor As String) As String

        ' Receives the parsed value; it is read only after TryParse has succeeded.
        Dim nr_Valor As Long

        ' Parsing uses the invariant culture, so the result does not depend on the machine's
        ' regional settings. Example: "+15" parses to 15 because the Integer style allows a
        ' leading sign.
        If Not Long.TryParse(st_Valor, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, nr_Valor) Then
            Throw New FormatException("Valor numérico inválido: " & st_Valor)
        End If

        ' Formatted invariantly, so leading zeros and a plus sign are dropped and a negative value
        ' keeps its minus, e.g. "-7" stays "-7".
        Return nr_Valor.ToString(Globalization.CultureInfo.InvariantCulture)

    End Function

End Class
