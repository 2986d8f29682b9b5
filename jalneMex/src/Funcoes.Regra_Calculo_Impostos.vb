' Reads the tax-rule expressions stored on one document item and writes their evaluated results
' back into that item's IPI, ICMS and ICMS ST value and base columns, then recomputes the document
' totals. Nr_Origem picks which view, table, key column and totals procedure are used: the ones
' named for purchase entries (0), billing notes (1), issued notes (2) or orders (3). Each rule is
' placed as a raw SQL expression inside an UPDATE SET clause, so the database does the arithmetic.
' Progress is shown on frm_Principal's status bar, and exceptions go to Trata_Erros instead of
' reaching the caller.
Imports ADODB

Partial Public Module Funcoes

    ''' <summary>
    ''' Both keys arrive as strings because they are concatenated unquoted into every WHERE clause
    ''' and procedure call below.
    ''' </summary>
    Public Sub Regra_Calculo_Impostos(ByVal Cod_Lancamento As String, ByVal Cod_Item As String, Nr_Origem As Long)
        ' The six rule strings start empty, so a NULL column or a missing row leaves them empty
        ' and the Trim(...) <> "" tests below skip that update.
        Dim Ds_Regra_Base_Ipi As String = ""
        Dim Ds_Regra_Valor_Ipi As String = ""
        Dim Ds_Regra_Base_Icms As String = ""
        Dim Ds_Regra_Base_Icms_St As String = ""
        Dim Ds_Regra_Valor_Icms As String = ""
        Dim Ds_Regra_Valor_Icms_St As String = ""
        ' Declared before the Try so the Catch block can still reach it and close it.
        Dim Rst_Regra As New ADODB.Recordset

        Try

            ' Both keys must pass IsNumeric before any SQL is built, since they are spliced in
            ' without quotes. A non-numeric key makes the routine return silently, with no status
            ' message and no error report.
            If Not IsNumeric(Cod_Lancamento) Or Not IsNumeric(Cod_Item) Then Exit Sub

            Dim Rst_Lancamentos As New ADODB.Recordset

            Dim Ds_Sql As String = ""

            ' DoEvents lets the form repaint the status text while the database work runs. It also
            ' processes pending user input, so the interface can react during this routine.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Impostos."
            Application.DoEvents()

            With Rst_Regra
                .ActiveConnection = CnBanco
                ' 3 is adUseClient. The client-side cursor is what makes RecordCount usable for
                ' the > 0 test below.
                .CursorLocation = 3

                ' Closing first lets the same Recordset be reopened without an error if it is
                ' already open.
                If .State = 1 Then .Close()

                ' The four queries read the same eight columns and differ only in view and key
                ' column (CD_ENTRADA, CD_LANCAMENTO, CD_NOTA or CD_PEDIDO). Any other Nr_Origem
                ' matches no case and leaves Ds_Sql empty. It also matches none of the later
                ' Select blocks.
                Select Case Nr_Origem
                    Case 0
                        Ds_Sql = "SELECT DS_REGRA_BASE_IPI, DS_REGRA_VALOR_IPI, DS_REGRA_BASE_ICMS, DS_REGRA_BASE_ICMSST, DS_REGRA_VALOR_ICMS, DS_REGRA_VALOR_ICMSST, VL_VALOR_PAUTA, X_ICMS_TOTAL_NF" &
                                 " FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS" &
                                 " WHERE CD_ENTRADA    = " & Cod_Lancamento &
                                 " AND CD_ITEM = " & Cod_Item

                    Case 1
                        Ds_Sql = "SELECT DS_REGRA_BASE_IPI, DS_REGRA_VALOR_IPI, DS_REGRA_BASE_ICMS, DS_REGRA_BASE_ICMSST, DS_REGRA_VALOR_ICMS, DS_REGRA_VALOR_ICMSST, VL_VALOR_PAUTA, X_ICMS_TOTAL_NF" &
                                 " FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS         " &
                                 " WHERE CD_LANCAMENTO = " & Cod_Lancamento &
                                 " AND CD_ITEM = " & Cod_Item

                    Case 2
                        Ds_Sql = "SELECT DS_REGRA_BASE_IPI, DS_REGRA_VALOR_IPI, DS_REGRA_BASE_ICMS, DS_REGRA_BASE_ICMSST, DS_REGRA_VALOR_ICMS, DS_REGRA_VALOR_ICMSST, VL_VALOR_PAUTA, X_ICMS_TOTAL_NF" &
                                 " FROM DBO.SEL_NOTAS_EMITIDAS_ITENS            " &
                                 " WHERE CD_NOTA       = " & Cod_Lancamento &
                                 " AND CD_ITEM = " & Cod_Item

                    Case 3
                        Ds_Sql = "SELECT DS_REGRA_BASE_IPI, DS_REGRA_VALOR_IPI, DS_REGRA_BASE_ICMS, DS_REGRA_BASE_ICMSST, DS_REGRA_VALOR_ICMS, DS_REGRA_VALOR_ICMSST, VL_VALOR_PAUTA, X_ICMS_TOTAL_NF" &
                                 " FROM DBO.SEL_PEDIDOS_ITENS                   " &
                                 " WHERE CD_PEDIDO     = " & Cod_Lancamento &
                                 " AND CD_ITEM = " & Cod_Item

                End Select

                ' CursorType 2 (adOpenDynamic) with LockType 1 (adLockReadOnly). With a
                ' client-side location ADO supplies a static copy, so the row is only read here
                ' and every write goes through CnBanco.Execute.
                .Open(Ds_Sql, , 2, 1)

                Ds_Sql = String.Empty

                ' Only the current first row is used. With no row, nothing is updated and the
                ' routine just closes the recordset.
                If .RecordCount > 0 Then
                    ' Every "@" is stripped from each stored rule, leaving a bare expression. A
                    ' NULL column keeps the empty default, which switches off that rule's update.
                    If Not IsDBNull(.Fields("DS_REGRA_BASE_IPI").Value) Then Ds_Regra_Base_Ipi = Replace(.Fields("DS_REGRA_BASE_IPI").Value, "@", "")
                    If Not IsDBNull(.Fields("DS_REGRA_VALOR_IPI").Value) Then Ds_Regra_Valor_Ipi = Replace(.Fields("DS_REGRA_VALOR_IPI").Value, "@", "")
                    If Not IsDBNull(.Fields("DS_REGRA_BASE_ICMS").Value) Then Ds_Regra_Base_Icms = Replace(.Fields("DS_REGRA_BASE_ICMS").Value, "@", "")
                    If Not IsDBNull(.Fields("DS_REGRA_BASE_ICMSST").Value) Then Ds_Regra_Base_Icms_St = Replace(.Fields("DS_REGRA_BASE_ICMSST").Value, "@", "")
                    If Not IsDBNull(.Fields("DS_REGRA_VALOR_ICMS").Value) Then Ds_Regra_Valor_Icms = Replace(.Fields("DS_REGRA_VALOR_ICMS").Value, "@", "")
                    If Not IsDBNull(.Fields("DS_REGRA_VALOR_ICMSST").Value) Then Ds_Regra_Valor_Icms_St = Replace(.Fields("DS_REGRA_VALOR_ICMSST").Value, "@", "")

                    ' The blocks run in a fixed order: IPI value, ICMS value and ICMS ST value,
                    ' then the IPI, ICMS and ICMS ST bases. Each UPDATE is a separate statement,
                    ' so a value rule that names a base column of the same row reads that base as
                    ' stored before the base blocks below change it.
                    If Trim(Ds_Regra_Valor_Ipi) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor IPI - Regra."
                        Application.DoEvents()

                        ' The placeholder VL_VALOR_PAUTA is replaced by the row's value, converted
                        ' with CDbl and given a dot decimal. Under a comma-decimal culture 1,5
                        ' becomes "1.5", so a rule "VL_VALOR_PAUTA * 2" becomes "1.5 * 2". The
                        ' field is converted only when this rule is non-empty.
                        Ds_Regra_Valor_Ipi = Replace(Ds_Regra_Valor_Ipi, "VL_VALOR_PAUTA", Replace(CDbl(.Fields("VL_VALOR_PAUTA").Value), ",", "."))

                        Select Case Nr_Origem
                            Case 0
                                ' The rule text goes after SET unchanged except that every comma
                                ' in the whole expression becomes a dot. The database then
                                ' evaluates it against the target row. A rule therefore cannot
                                ' rely on commas of its own, since they reach the server as dots.
                                CnBanco.Execute("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS SET VL_IPI = " & Replace(Ds_Regra_Valor_Ipi, ",", ".") &
                                " WHERE CD_ENTRADA    = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 1
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS          SET VL_IPI = " & Replace(Ds_Regra_Valor_Ipi, ",", ".") &
                                " WHERE CD_LANCAMENTO = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 2
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS             SET VL_IPI = " & Replace(Ds_Regra_Valor_Ipi, ",", ".") &
                                " WHERE CD_NOTA       = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 3
                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_ITENS                    SET VL_IPI = " & Replace(Ds_Regra_Valor_Ipi, ",", ".") &
                                " WHERE CD_PEDIDO     = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                        End Select
                    End If

                    ' Writes VL_ICMS. For origins 1 and 2 the same evaluated expression can also
                    ' be copied to VL_ICMS_TOTAL_NF.
                    If Trim(Ds_Regra_Valor_Icms) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor ICMS - Regra."
                        Application.DoEvents()

                        ' VL_VALOR_PAUTA is read and converted again for each rule that is
                        ' present, always from the same fetched row.
                        Ds_Regra_Valor_Icms = Replace(Ds_Regra_Valor_Icms, "VL_VALOR_PAUTA", Replace(CDbl(.Fields("VL_VALOR_PAUTA").Value), ",", "."))

                        Select Case Nr_Origem
                            Case 0
                                CnBanco.Execute("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS SET VL_ICMS = " & Replace(Ds_Regra_Valor_Icms, ",", ".") &
                                " WHERE CD_ENTRADA = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 1
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET VL_ICMS = " & Replace(Ds_Regra_Valor_Icms, ",", ".") &
                                 " WHERE CD_LANCAMENTO = " & Cod_Lancamento &
                                 " AND CD_ITEM = " & Cod_Item)

                                ' Only billing notes (case 1) and issued notes (case 2) also write
                                ' the ICMS result into VL_ICMS_TOTAL_NF, and only when the view's
                                ' X_ICMS_TOTAL_NF flag equals True. Entries and orders never touch
                                ' that column.
                                If .Fields("X_ICMS_TOTAL_NF").Value = True Then

                                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET VL_ICMS_TOTAL_NF = " & Replace(Ds_Regra_Valor_Icms, ",", ".") &
                                     " WHERE CD_LANCAMENTO = " & Cod_Lancamento &
                                     " AND CD_ITEM = " & Cod_Item)
                                End If
                            Case 2
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET VL_ICMS = " & Replace(Ds_Regra_Valor_Icms, ",", ".") &
                                " WHERE CD_NOTA = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                                If .Fields("X_ICMS_TOTAL_NF").Value = True Then

                                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET VL_ICMS_TOTAL_NF = " & Replace(Ds_Regra_Valor_Icms, ",", ".") &
                                    " WHERE CD_NOTA = " & Cod_Lancamento &
                                    " AND CD_ITEM = " & Cod_Item)
                                End If
                            Case 3
                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_ITENS                    SET VL_ICMS = " & Replace(Ds_Regra_Valor_Icms, ",", ".") &
                               " WHERE CD_PEDIDO     = " & Cod_Lancamento &
                               " AND CD_ITEM = " & Cod_Item)

                        End Select
                    End If

                    ' Same substitution and comma handling as the value blocks above, writing
                    ' VL_ICMS_SUBST for the chosen origin.
                    If Trim(Ds_Regra_Valor_Icms_St) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor ICMS ST - Regra."
                        Application.DoEvents()

                        Ds_Regra_Valor_Icms_St = Replace(Ds_Regra_Valor_Icms_St, "VL_VALOR_PAUTA", Replace(CDbl(.Fields("VL_VALOR_PAUTA").Value), ",", "."))

                        Select Case Nr_Origem
                            Case 0
                                CnBanco.Execute("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS SET VL_ICMS_SUBST = " & Replace(Ds_Regra_Valor_Icms_St, ",", ".") &
                                " WHERE CD_ENTRADA    = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 1
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS          SET VL_ICMS_SUBST = " & Replace(Ds_Regra_Valor_Icms_St, ",", ".") &
                                " WHERE CD_LANCAMENTO = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 2
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS             SET VL_ICMS_SUBST = " & Replace(Ds_Regra_Valor_Icms_St, ",", ".") &
                                " WHERE CD_NOTA       = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 3
                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_ITENS                    SET VL_ICMS_SUBST = " & Replace(Ds_Regra_Valor_Icms_St, ",", ".") &
                                " WHERE CD_PEDIDO     = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                        End Select
                    End If

                    ' The base blocks follow the three value blocks. Each writes its column with
                    ' the same placeholder substitution and comma-to-dot conversion.
                    If Trim(Ds_Regra_Base_Ipi) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Base IPI - Regra."
                        Application.DoEvents()

                        Ds_Regra_Base_Ipi = Replace(Ds_Regra_Base_Ipi, "VL_VALOR_PAUTA", Replace(CDbl(.Fields("VL_VALOR_PAUTA").Value), ",", "."))

                        Select Case Nr_Origem
                            Case 0
                                CnBanco.Execute("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS SET VL_BASE_IPI = " & Replace(Ds_Regra_Base_Ipi, ",", ".") &
                                " WHERE CD_ENTRADA    = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 1
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS          SET VL_BASE_IPI = " & Replace(Ds_Regra_Base_Ipi, ",", ".") &
                                " WHERE CD_LANCAMENTO = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 2
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS             SET VL_BASE_IPI = " & Replace(Ds_Regra_Base_Ipi, ",", ".") &
                                " WHERE CD_NOTA       = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 3
                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_ITENS                    SET VL_BASE_IPI = " & Replace(Ds_Regra_Base_Ipi, ",", ".") &
                                " WHERE CD_PEDIDO     = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                        End Select
                    End If

                    ' Writes VL_BASE_ICMS. This block runs only if the ICMS base rule survived the
                    ' "@" stripping as non-blank text.
                    If Trim(Ds_Regra_Base_Icms) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Base ICMS - Regra."
                        Application.DoEvents()

                        Ds_Regra_Base_Icms = Replace(Ds_Regra_Base_Icms, "VL_VALOR_PAUTA", Replace(CDbl(.Fields("VL_VALOR_PAUTA").Value), ",", "."))

                        Select Case Nr_Origem
                            Case 0
                                CnBanco.Execute("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS SET VL_BASE_ICMS = " & Replace(Ds_Regra_Base_Icms, ",", ".") &
                                " WHERE CD_ENTRADA    = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 1
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS          SET VL_BASE_ICMS = " & Replace(Ds_Regra_Base_Icms, ",", ".") &
                                " WHERE CD_LANCAMENTO = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 2
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS             SET VL_BASE_ICMS = " & Replace(Ds_Regra_Base_Icms, ",", ".") &
                                " WHERE CD_NOTA       = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 3
                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_ITENS                    SET VL_BASE_ICMS = " & Replace(Ds_Regra_Base_Icms, ",", ".") &
                                " WHERE CD_PEDIDO     = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                        End Select
                    End If

                    ' Writes VL_BASE_ICMS_SUBST, the last item-level update before the totals
                    ' step.
                    If Trim(Ds_Regra_Base_Icms_St) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Base ICMS ST - Regra."
                        Application.DoEvents()

                        Ds_Regra_Base_Icms_St = Replace(Ds_Regra_Base_Icms_St, "VL_VALOR_PAUTA", Replace(CDbl(.Fields("VL_VALOR_PAUTA").Value), ",", "."))

                        Select Case Nr_Origem
                            Case 0
                                CnBanco.Execute("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS SET VL_BASE_ICMS_SUBST = " & Replace(Ds_Regra_Base_Icms_St, ",", ".") &
                                " WHERE CD_ENTRADA    = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 1
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS          SET VL_BASE_ICMS_SUBST = " & Replace(Ds_Regra_Base_Icms_St, ",", ".") &
                                " WHERE CD_LANCAMENTO = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 2
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS             SET VL_BASE_ICMS_SUBST = " & Replace(Ds_Regra_Base_Icms_St, ",", ".") &
                                " WHERE CD_NOTA       = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                            Case 3
                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS_ITENS                    SET VL_BASE_ICMS_SUBST = " & Replace(Ds_Regra_Base_Icms_St, ",", ".") &
                                " WHERE CD_PEDIDO     = " & Cod_Lancamento &
                                " AND CD_ITEM = " & Cod_Item)

                        End Select
                    End If

                    ' The totals procedure runs once, and only when at least one of the six rules
                    ' was non-empty, so an item without rules leaves its document untouched. It
                    ' runs after all item updates, so the totals see the new values.
                    If Trim(Ds_Regra_Base_Icms) <> "" Or Trim(Ds_Regra_Base_Icms_St) <> "" Or Trim(Ds_Regra_Valor_Icms) <> "" Or Trim(Ds_Regra_Valor_Icms_St) <> "" Or Trim(Ds_Regra_Base_Ipi) <> "" Or Trim(Ds_Regra_Valor_Ipi) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais do Lançamento - Regra."
                        Application.DoEvents()

                        ' Each origin has its own totals procedure. It receives only the document
                        ' key, not Cod_Item, so it recalculates at document level rather than for
                        ' one item.
                        Select Case Nr_Origem
                            Case 0
                                ' The key is appended unquoted as the procedure's single
                                ' positional argument, relying on the IsNumeric check at the top.
                                CnBanco.Execute("SP_TOTAL_COMPRAS_NOTAFISCAL_ENTRADA " & Cod_Lancamento)

                            Case 1
                                CnBanco.Execute("SP_TOTAL_NOTAS_FATURAMENTO " & Cod_Lancamento)

                            Case 2
                                CnBanco.Execute("SP_TOTAL_NOTAS_EMITIDAS " & Cod_Lancamento)

                            Case 3
                                CnBanco.Execute("SP_TOTAL_PEDIDOS " & Cod_Lancamento)

                        End Select
                    End If
                End If
            End With

            ' Reached only when every step succeeded. The Catch path closes the recordset on its
            ' own.
            Rst_Regra.Close()

            Rst_Regra = Nothing
            Rst_Lancamentos = Nothing

        Catch ex As Exception
            ' The State = 1 (adStateOpen) check keeps Close from being called on a recordset that
            ' never opened or is already closed, which would otherwise raise a second error inside
            ' the handler.
            If Rst_Regra IsNot Nothing AndAlso Rst_Regra.State = 1 Then Rst_Regra.Close()
            ' The message is reported with the method name appended and is not rethrown, so
            ' control returns normally to the caller. UPDATEs that ran before the exception are
            ' not rolled back here, so an item can be left partly updated without its totals
            ' recalculated.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

End Module
