' Generates and prints payment receipts for the titles ticked on the accounts-receivable grid,
' plus the keyboard handling for this form. Relatorio_Recibos walks the grid once, inserting a row
' into TBL_FINANCEIRO_RECIBO for each ticked, paid title that has no receipt yet. In the same pass
' it builds the shared Ds_Formula_Relatorio selection formula. A second pass confirms that
' something is ticked before handing off to the print configuration form and Centra_Relatorio.
' Sql_Numero and Sql_Texto turn grid values into literals for the SQL strings assembled inline.
Imports ADODB
Imports System.Globalization

Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits Form

    ''' <summary>
    ''' Formats with the invariant culture so the decimal separator is always a dot, whatever the
    ''' workstation's regional settings; for example 1234,5 held as a decimal yields "1234.5", never
    ''' "1234,5". Convert.ToDecimal turns Nothing into 0 but throws on DBNull.Value, and that
    ''' exception ends up in the caller's Catch.
    ''' </summary>
    Private Function Sql_Numero(ByVal Valor As Object) As String
        Return Convert.ToDecimal(Valor).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, for example
    ''' D'AGUA becomes D''AGUA. Concatenating with "" first turns Nothing into an empty string.
    ''' </summary>
    Private Function Sql_Texto(ByVal Valor As Object) As String
        Return Replace(Valor & "", "'", "''")
    End Function

    ''' <summary>
    ''' Only the "Contas a Receber" tab is handled; on any other tab the formula stays empty and the
    ''' user sees "Nenhum Recibo a Imprimir.". Any exception is reported through Trata_Erros.
    ''' Receipts inserted for earlier rows are not removed by this method when a later row fails.
    ''' </summary>
    Private Sub Relatorio_Recibos()
        Try

            ' Set only by the second pass over the grid; it decides whether the report is opened
            ' or the "Nenhum Pedido a Imprimir." message is shown.
            Dim Banco_Impressao As Boolean = False
            Dim ii As Integer = 0

            ' Early exit when the receivables grid has no rows, so neither the status bar nor the
            ' formula is touched.
            Select Case tab_Titulos.SelectedTab.Text
                Case "Contas a Receber"
                    If dgv_Contas_AReceber.RowCount <= 0 Then Exit Sub
            End Select

            Banco_Impressao = False

            ii = 0
            ' Ds_Formula_Relatorio is shared beyond this method, so it is cleared here; otherwise
            ' the filters from a previous print would be OR-ed into this one.
            Ds_Formula_Relatorio = ""

            '--------------------------Montando Filtros--------------------------------------------------
            ' Relatório via Banco

            Select Case tab_Titulos.SelectedTab.Text
                Case "Contas a Receber"
                    ' Commits any pending cell edit so that a checkbox the user has just clicked
                    ' is already in X_BAIXAR when the loop reads it.
                    dgv_Contas_AReceber.EndEdit()
                    Ds_Contas_AReceber.Tables(0).GetChanges()
                    For ii = 0 To dgv_Contas_AReceber.RowCount - 1
                        ' A row qualifies only if X_BAIXAR is not DBNull, equals 1 and VL_RECEBIDO
                        ' is above zero. Rows ticked with nothing received get no receipt and no
                        ' filter entry.
                        If IsDBNull(dgv_Contas_AReceber.Rows(ii).Cells("X_BAIXAR").Value) = False Then
                            If dgv_Contas_AReceber.Rows(ii).Cells("X_BAIXAR").Value = 1 AndAlso dgv_Contas_AReceber.Rows(ii).Cells("VL_RECEBIDO").Value > 0 Then
                                ' Two keying schemes. When the row carries a CD_ID_BAIXA, the
                                ' existing-receipt check and the filter use lancamento, parcela,
                                ' item and baixa id. Without it, they use only lancamento and
                                ' parcela. In both cases a receipt is inserted only when
                                ' Busca_Count returns zero or less, so running the report again
                                ' does not duplicate receipts.
                                If dgv_Contas_AReceber.Rows(ii).Cells("CD_ID_BAIXA").Value IsNot Nothing AndAlso Not IsDBNull(dgv_Contas_AReceber.Rows(ii).Cells("CD_ID_BAIXA").Value) Then
                                    'Verifica se existe recibo cadastrado para este título 
                                    If Busca_Count("TBL_FINANCEIRO_RECIBO", "CD_LANCAMENTO_CR = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_LANCAMENTO").Value) & " AND NR_PARCELA = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("NR_PARCELA").Value) & " AND CD_ITEM = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_ITEM").Value) & "AND CD_ID_BAIXA = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_ID_BAIXA").Value)) <= 0 Then
                                        'Não existe Recibo para este título, gera um novo recibo
                                        frm_Principal.st_Status.Text = "Aguarde... Gerando Recibo."
                                        ' Lets the status label repaint before the blocking
                                        ' database call.
                                        Application.DoEvents()

                                        ' Column mapping: CD_ENTIDADE takes CD_CLIENTE, VL_RECIBO
                                        ' takes VL_RECEBIDO, VL_TOTAL takes VL_PARCELA and
                                        ' DT_RECIBO takes DT_PAGAMENTO_CR. DS_EXTENSO holds
                                        ' NumeroToExtenso of the received amount, and that literal
                                        ' starts with a space. Dates are written as yyyy-MM-dd so
                                        ' the text does not depend on the client culture. CDate
                                        ' throws on a DBNull date, which aborts the whole run into
                                        ' the Catch. NR_DOCUMENTO goes through Sql_Numero here, so
                                        ' it must be numeric, while DS_REFERENTE uses its text
                                        ' form.
                                        CnBanco.Execute("INSERT INTO " _
                                                        & "DBO.TBL_FINANCEIRO_RECIBO " _
                                                        & "(    CD_EMPRESA, " _
                                                        & "            CD_FILIAL, " _
                                                        & "            CD_USUARIO, " _
                                                        & "            CD_USUARIOAT, " _
                                                        & "            CD_LANCAMENTO_CR, " _
                                                        & "                                                           CD_ENTIDADE, " _
                                                        & "                                                             CD_ITEM, " _
                                                        & "                                                                DS_EXTENSO, " _
                                                        & "                                                                              DS_REFERENTE, " _
                                                        & "                                                                                     DT_CADASTRO, DT_ATUALIZACAO, VL_RECIBO, " _
                                                        & "                                                                                         VL_JURO, " _
                                                        & "                                                                                 VL_TOTAL, " _
                                                        & "                                                                                   VL_DESCONTO, " _
                                                        & "                                                                                 VL_SALDO, " _
                                                        & "                                                                                 NR_DOCUMENTO, " _
                                                        & "                                                                                              NR_PARCELA, " _
                                                        & "                                                                                                          DT_VENCIMENTO, " _
                                                        & "                                                                                                                     DT_RECIBO, " _
                                                        & "                                                                                                                                DS_NOMINAL, " _
                                            & "                                                                CD_ID_BAIXA)VALUES " _
                                            & "                                (" & Codigo_Empresa & ", " & Codigo_Filial & "," & Codigo_Usuario & ", " & Codigo_Usuario & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_LANCAMENTO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_CLIENTE").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_ITEM").Value) & ", " _
                                            & "' " & Sql_Texto(NumeroToExtenso(dgv_Contas_AReceber.Rows(ii).Cells("VL_RECEBIDO").Value)) & "', " _
                                            & "'RECEBIMENTO DOCUMENTO " & Sql_Texto(dgv_Contas_AReceber.Rows(ii).Cells("NR_DOCUMENTO").Value) & "', " _
                                            & "GETDATE(),   GETDATE(),  " _
                                            & "" & Sql_Numero(CDbl(dgv_Contas_AReceber.Rows(ii).Cells("VL_RECEBIDO").Value)) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("VL_JURO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("VL_PARCELA").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("VL_DESCONTO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("VL_SALDO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("NR_DOCUMENTO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("NR_PARCELA").Value) & ", " _
                                            & "CONVERT(DATETIME, '" & Format(CDate(dgv_Contas_AReceber.Rows(ii).Cells("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "', 102), " _
                                            & "CONVERT(DATETIME, '" & Format(CDate(dgv_Contas_AReceber.Rows(ii).Cells("DT_PAGAMENTO_CR").Value), "yyyy-MM-dd") & "', 102), " _
                                            & "'" & Sql_Texto(dgv_Contas_AReceber.Rows(ii).Cells("DS_CLIENTE").Value) & "' , " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_ID_BAIXA").Value) & ")")
                                    End If
                                Else
                                    ' Fallback check without an item or baixa id: any receipt
                                    ' already stored for this lancamento and parcela counts as
                                    ' existing, whatever its item.
                                    If Busca_Count("TBL_FINANCEIRO_RECIBO", "CD_LANCAMENTO_CR = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_LANCAMENTO").Value) & " AND NR_PARCELA = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("NR_PARCELA").Value)) <= 0 Then
                                        'Não existe Recibo para este título, gera um novo recibo
                                        frm_Principal.st_Status.Text = "Aguarde... Gerando Recibo."
                                        Application.DoEvents()

                                        ' Same insert as the branch above, except CD_ITEM is the
                                        ' literal 1 and CD_ID_BAIXA is left out of the column
                                        ' list.
                                        CnBanco.Execute("INSERT INTO " _
                                                        & "DBO.TBL_FINANCEIRO_RECIBO " _
                                                        & "(    CD_EMPRESA, " _
                                                        & "            CD_FILIAL, " _
                                                        & "            CD_USUARIO, " _
                                                        & "            CD_USUARIOAT, " _
                                                        & "            CD_LANCAMENTO_CR, " _
                                                        & "                                                           CD_ENTIDADE, " _
                                                        & "                                                         CD_ITEM, DS_EXTENSO, " _
                                                        & "                                                                               DS_REFERENTE, " _
                                                        & "                                                                                     DT_CADASTRO, DT_ATUALIZACAO, VL_RECIBO, " _
                                                        & "                                                                                   VL_JURO, " _
                                                        & "                                                                                 VL_TOTAL, " _
                                                        & "                                                                                   VL_DESCONTO, " _
                                                        & "                                                                                 VL_SALDO, " _
                                                        & "                                                                                 NR_DOCUMENTO, " _
                                                        & "                                                                                              NR_PARCELA, " _
                                                        & "                                                                                                          DT_VENCIMENTO, " _
                                                        & "                                                                                                                     DT_RECIBO, " _
                                                        & "                                                                                                                                DS_NOMINAL)VALUES " _
                                            & "                                (" & Codigo_Empresa & ", " & Codigo_Filial & "," & Codigo_Usuario & ", " & Codigo_Usuario & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_LANCAMENTO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_CLIENTE").Value) & ", " _
                                            & "1, " _
                                            & "' " & Sql_Texto(NumeroToExtenso(dgv_Contas_AReceber.Rows(ii).Cells("VL_RECEBIDO").Value)) & "', " _
                                            & "'RECEBIMENTO DOCUMENTO " & Sql_Texto(dgv_Contas_AReceber.Rows(ii).Cells("NR_DOCUMENTO").Value) & "', " _
                                            & "GETDATE(),   GETDATE(),  " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("VL_RECEBIDO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("VL_JURO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("VL_PARCELA").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("VL_DESCONTO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("VL_SALDO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("NR_DOCUMENTO").Value) & ", " _
                                            & "" & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("NR_PARCELA").Value) & ", " _
                                            & "CONVERT(DATETIME, '" & Format(CDate(dgv_Contas_AReceber.Rows(ii).Cells("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "', 102), " _
                                            & "CONVERT(DATETIME, '" & Format(CDate(dgv_Contas_AReceber.Rows(ii).Cells("DT_PAGAMENTO_CR").Value), "yyyy-MM-dd") & "', 102), " _
                                            & "'" & Sql_Texto(dgv_Contas_AReceber.Rows(ii).Cells("DS_CLIENTE").Value) & "')")
                                    End If
                                End If

                                ' Reached for every qualifying row whether or not a receipt was
                                ' just inserted, so receipts that already existed are printed
                                ' again along with the new ones.
                                frm_Principal.st_Status.Text = "Aguarde... Montando Filtros."
                                Application.DoEvents()

                                ' Must use the same key fields as the existence check above, so
                                ' that the filter selects exactly the receipt that was found or
                                ' inserted for this row.
                                If dgv_Contas_AReceber.Rows(ii).Cells("CD_ID_BAIXA").Value IsNot Nothing AndAlso Not IsDBNull(dgv_Contas_AReceber.Rows(ii).Cells("CD_ID_BAIXA").Value) Then
                                    If Ds_Formula_Relatorio = "" Then
                                        ' The first row starts the formula. For example,
                                        ' lancamento 10, parcela 2, item 1, baixa 5 gives
                                        ' "{SRE_FINANCEIRO_RECIBO.CD_LANCAMENTO_CR} = 10 AND
                                        ' {SRE_FINANCEIRO_RECIBO.NR_PARCELA} = 2 AND
                                        ' {SRE_FINANCEIRO_RECIBO.CD_ITEM} = 1 AND
                                        ' {SRE_FINANCEIRO_RECIBO.CD_ID_BAIXA} = 5".
                                        Ds_Formula_Relatorio = "{SRE_FINANCEIRO_RECIBO.CD_LANCAMENTO_CR} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_LANCAMENTO").Value) & " AND {SRE_FINANCEIRO_RECIBO.NR_PARCELA} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("NR_PARCELA").Value) & " AND {SRE_FINANCEIRO_RECIBO.CD_ITEM} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_ITEM").Value) & " AND {SRE_FINANCEIRO_RECIBO.CD_ID_BAIXA} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_ID_BAIXA").Value)
                                    Else
                                        ' Each later row adds its own AND group, prefixed with "
                                        ' OR ". Continuing the example, a row with lancamento 11,
                                        ' parcela 1 and no baixa id appends " OR
                                        ' {SRE_FINANCEIRO_RECIBO.CD_LANCAMENTO_CR} = 11 AND
                                        ' {SRE_FINANCEIRO_RECIBO.NR_PARCELA} = 1".
                                        Ds_Formula_Relatorio = Ds_Formula_Relatorio & " OR {SRE_FINANCEIRO_RECIBO.CD_LANCAMENTO_CR} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_LANCAMENTO").Value) & " AND {SRE_FINANCEIRO_RECIBO.NR_PARCELA} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("NR_PARCELA").Value) & " AND {SRE_FINANCEIRO_RECIBO.CD_ITEM} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_ITEM").Value) & "  AND {SRE_FINANCEIRO_RECIBO.CD_ID_BAIXA} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_ID_BAIXA").Value)
                                    End If
                                Else
                                    If Ds_Formula_Relatorio = "" Then
                                        ' Shorter group for rows without a baixa id, matching the
                                        ' lancamento-and-parcela check used for them above.
                                        Ds_Formula_Relatorio = "{SRE_FINANCEIRO_RECIBO.CD_LANCAMENTO_CR} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_LANCAMENTO").Value) & " AND {SRE_FINANCEIRO_RECIBO.NR_PARCELA} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("NR_PARCELA").Value)
                                    Else
                                        Ds_Formula_Relatorio = Ds_Formula_Relatorio & " OR {SRE_FINANCEIRO_RECIBO.CD_LANCAMENTO_CR} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("CD_LANCAMENTO").Value) & " AND {SRE_FINANCEIRO_RECIBO.NR_PARCELA} = " & Sql_Numero(dgv_Contas_AReceber.Rows(ii).Cells("NR_PARCELA").Value)
                                    End If
                                End If
                            End If
                        End If
                    Next
            End Select

            ' An empty formula means no row passed the tick and amount test, so nothing is
            ' printed. This also covers every tab other than receivables.
            If Trim(Ds_Formula_Relatorio) = "" Then
                MsgBox("Nenhum Recibo a Imprimir.", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub
            End If

            Select Case tab_Titulos.SelectedTab.Text
                Case "Contas a Receber"
                    dgv_Contas_AReceber.EndEdit()
                    Ds_Contas_AReceber.Tables(0).GetChanges()
                    ' Second pass over the same grid. It looks only at X_BAIXAR, without the
                    ' VL_RECEBIDO condition, and sets the flag if any row is ticked.
                    For ii = 0 To dgv_Contas_AReceber.RowCount - 1
                        If IsDBNull(dgv_Contas_AReceber.Rows(ii).Cells("X_BAIXAR").Value) = False Then
                            If dgv_Contas_AReceber.Rows(ii).Cells("X_BAIXAR").Value = 1 Then Banco_Impressao = True
                        End If
                    Next
            End Select

            ' Printing starts only after all receipts are inserted, because the report reads them
            ' back from the database through Ds_Formula_Relatorio.
            If Banco_Impressao Then
                frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
                Application.DoEvents()

                ' Calls Centra_Pesquisa_Sem_Maximizar with frm_Configuracoes_Impressao, then
                ' Centra_Relatorio with the receipt layout file, the two titles, True and 0.
                Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
                Centra_Relatorio("rel_Financeiro_Recibo.lay", "RECIBOS COLETIVOS.", "Emissão de Recibos Coletivos", True, 0)
            Else
                MsgBox("Nenhum Pedido a Imprimir.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

        Catch ex As Exception
            ' The message includes the running method's name, obtained by reflection, so the log
            ' shows which routine failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Key codes Cd_Pesquisar, Cd_InfoTab and Cd_Sair come from outside this class, and each one
    ''' acts only when Shift is not held. The form receives keys typed inside its child controls
    ''' only when its KeyPreview property is True.
    ''' </summary>
    Private Sub frm_Financeiro_Baixa_Titulos_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

        Try

            ' e.Handled stays False in every branch, so the key still goes on to normal processing
            ' after the action runs.
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                Select Case tab_Titulos.SelectedTab.Text
                    Case "Contas a Receber"
                        lab_DtColetiva.Text = "Data Recebimento"
                        ' On the receivables tab, the selection totals and the date caption are
                        ' reset before Contas_AReceber reloads the grid, so figures from the old
                        ' selection are not shown against the new data.
                        lbl_VlSaldo_Selecionado.Text = 0
                        lbl_VlJuros_Selecionado.Text = 0
                        lbl_VlMulta_Selecionado.Text = 0
                        lbl_VlSaldo_Total_Selecionado.Text = 0

                        Contas_AReceber()

                End Select

            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Passes the form with two empty strings to Informacao_Tabelas.
                Informacao_Tabelas(Me, "", "")

            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                ' Closes the form; nothing here asks for confirmation first.
                Me.Close()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Every key press on the form is handed to Enter_Tab together with the form itself.
    ''' </summary>
    Private Sub frm_Financeiro_Baixa_Titulos_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' Errors raised by Enter_Tab are caught and reported here rather than reaching the
            ' message loop.
            Enter_Tab(Me, e)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
