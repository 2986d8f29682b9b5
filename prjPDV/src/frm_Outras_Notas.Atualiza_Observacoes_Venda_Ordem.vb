' Cross-fills the observation text of a "venda ordem" pair of invoices: the emitted note shown on
' this form and the billing note it references. The method first resolves the linked billing
' launch code and checks it. It then writes the emitted note's party and redispatch-carrier
' details into the billing note's DS_OBS, and afterwards writes the billing note's customer and
' carrier details back into this note's DS_OBS. Both passes share one recordset, which is closed
' between the two queries, and both report progress on the main form's status bar. When no valid
' linked note exists, the work goes to Atualiza_Observacoes_Transportador_Redespacho instead.
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The current note comes from lbl_Cod.Text, which is placed unquoted into every SQL filter
    ''' below, so it is read as a numeric code; anything else makes the statements fail and land in
    ''' the Catch.
    ''' </summary>
    Private Sub Atualiza_Observacoes_Venda_Ordem()
        Try
            ' One recordset serves both passes: first this note's row, then the linked billing
            ' row.
            Dim rsNotas As New ADODB.Recordset
            Dim SQL, DS_OBS As String
            SQL = ""

            DS_OBS = ""
            ' DoEvents after each status change lets the label repaint before the blocking
            ' database calls that follow; it also lets other queued UI events run in the middle of
            ' this method.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando NF Venda Ordem Referenciada."
            System.Windows.Forms.Application.DoEvents()

            ' Reads the linked billing launch code stored on this emitted note; the value comes
            ' back as a string, so it is checked with IsNumeric before being placed into SQL.
            Dim Cod_NF As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "CD_NOTA_FATURAMENTO_VENDA_ORDEM", "TBL_NOTAS_EMITIDAS", "(CD_NOTA = " & Me.lbl_Cod.Text & ")", "", "", False)
            Dim Valido As Boolean = False

            If IsNumeric(Cod_NF) Then
                ' A numeric code alone is not enough: the launch must also exist in
                ' TBL_NOTAS_FATURAMENTO, otherwise Valido stays False and the fallback branch
                ' runs.
                If Funcoes.Busca_Count("TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & Cod_NF) > 0 Then Valido = True
            End If

            If IsNumeric(Cod_NF) And Valido = True Then
                'INICIO CARREGAR OBS A PARTIR DA NOTA FATURAMENTO

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados NF Venda Ordem."
                System.Windows.Forms.Application.DoEvents()
                With rsNotas
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' 3 is adUseClient; a client-side cursor makes RecordCount report the real row
                    ' count, which the RecordCount > 0 tests below depend on.
                    .CursorLocation = 3

                    ' First pass source: this note's row in the SEL_NOTAS_EMITIDAS view.
                    SQL = "SELECT * FROM DBO.SEL_NOTAS_EMITIDAS WHERE (CD_NOTA = " & Me.lbl_Cod.Text & ")"

                    Procedures.Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rsNotas, SQL)
                    SQL = String.Empty

                    ' With no row here nothing is written to the billing note, but execution still
                    ' continues to the second pass.
                    If rsNotas.RecordCount > 0 Then
                        ' Each field is appended only when not NULL, so a missing part drops out
                        ' together with its separator. Example: entity "A", address "Rua X",
                        ' number 10, no district, city "C", UF "SP" gives "EMITENTE: A, Rua X, 10,
                        ' C/SP, ". The city is followed by "/" so that it joins the UF.
                        If Not IsDBNull(rsNotas.Fields.Item("DS_ENTIDADE").Value) Then
                            DS_OBS = "EMITENTE: " & rsNotas.Fields.Item("DS_ENTIDADE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_ENDERECO_ENTIDADE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_ENDERECO_ENTIDADE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_NUMERO_ENTIDADE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_NUMERO_ENTIDADE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_BAIRRO_ENTIDADE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_BAIRRO_ENTIDADE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_CIDADE_ENTIDADE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_CIDADE_ENTIDADE").Value & "/"
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_UF_ENTIDADE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_UF_ENTIDADE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_IE_ENTIDADE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_IE_ENTIDADE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_CPFCNPJ_ENTIDADE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_CPFCNPJ_ENTIDADE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_DOCUMENTO").Value) Then
                            DS_OBS = DS_OBS & "NF - " & rsNotas.Fields.Item("NR_DOCUMENTO").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & "Transportador Redespacho - " & rsNotas.Fields.Item("DS_TRANSPORTADOR_REDESPACHO").Value & ","
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_ENDERECO_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_ENDERECO_TRANSPORTADOR_REDESPACHO").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_NUMERO_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_NUMERO_TRANSPORTADOR_REDESPACHO").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_CIDADE_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_CIDADE_TRANSPORTADOR_REDESPACHO").Value & "/"
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_UF_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_UF_TRANSPORTADOR_REDESPACHO").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_IE_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_IE_TRANSPORTADOR_REDESPACHO").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_CPFCNPJ_TRANSPORTADOR_REDESPACHO").Value) Then
                            ' The last field gets no trailing separator; if it is NULL, the text
                            ' ends with ", " from the previous field.
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_CPFCNPJ_TRANSPORTADOR_REDESPACHO").Value
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações Venda Ordem."
                        System.Windows.Forms.Application.DoEvents()

                        ' The null test reads DS_OBS from the row being updated, not from the
                        ' source row just loaded.
                        If Funcoes.Busca_Count("TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & Cod_NF & " AND DS_OBS IS NOT NULL") = 0 Then
                            ' Replace doubles single quotes so the text can sit inside a SQL
                            ' string literal; in this branch the target DS_OBS is NULL, so it is
                            ' simply set.
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = '" & Replace(DS_OBS, "'", "''") & "' WHERE (CD_LANCAMENTO = " & Cod_NF & ")")
                        Else
                            ' Existing text is kept and the new block is appended after one space,
                            ' e.g. "ABC" becomes "ABC EMITENTE: A, ..."; running the method again
                            ' appends the block again.
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = ISNULL(DS_OBS, '') + ' " & Replace(DS_OBS, "'", "''") & "' WHERE (CD_LANCAMENTO = " & Cod_NF & ")")
                        End If

                        ' Called after either UPDATE, with the same row filter and table that were
                        ' just written.
                        Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cod_NF), "TBL_NOTAS_FATURAMENTO", "")
                    End If
                    'FIM CARREGAR OBS A PARTIR DA NOTA FATURAMENTO
                    'INICIO CARREGAR OBS A PARTIR DA NOTA EMITIDA (CASO EXISTA) 
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados NF Venda."
                    System.Windows.Forms.Application.DoEvents()
                    ' 1 is adStateOpen; an ADO recordset cannot be opened while it is already
                    ' open, so it is closed before the second query.
                    If .State = 1 Then .Close()

                    ' Second pass source: the billing note linked through Cod_NF, read from the
                    ' SEL_NOTAS_FATURAMENTO view.
                    SQL = "SELECT * FROM DBO.SEL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = " & Cod_NF & ")"

                    Procedures.Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rsNotas, SQL)
                    SQL = String.Empty

                    If rsNotas.RecordCount > 0 Then

                        ' Cleared so that text built in the first pass does not carry over into
                        ' this note's observation.
                        DS_OBS = ""
                        ' Same pattern as the first pass, but with the customer columns and NR_IE;
                        ' the label stays "EMITENTE:".
                        If Not IsDBNull(rsNotas.Fields.Item("DS_CLIENTE").Value) Then
                            DS_OBS = "EMITENTE: " & rsNotas.Fields.Item("DS_CLIENTE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_ENDERECO_CLIENTE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_ENDERECO_CLIENTE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_NUMERO_CLIENTE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_NUMERO_CLIENTE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_BAIRRO_CLIENTE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_BAIRRO_CLIENTE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_CIDADE_CLIENTE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_CIDADE_CLIENTE").Value & "/"
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_UF_CLIENTE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_UF_CLIENTE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_IE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_IE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_CPFCNPJ_CLIENTE").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_CPFCNPJ_CLIENTE").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_DOCUMENTO").Value) Then
                            DS_OBS = DS_OBS & "NF - " & rsNotas.Fields.Item("NR_DOCUMENTO").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & "Transportador Redespacho - " & rsNotas.Fields.Item("DS_TRANSPORTADOR_REDESPACHO").Value & ","
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_ENDERECO_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_ENDERECO_TRANSPORTADOR_REDESPACHO").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_NUMERO_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_NUMERO_TRANSPORTADOR_REDESPACHO").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_CIDADE_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_CIDADE_TRANSPORTADOR_REDESPACHO").Value & "/"
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("DS_UF_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("DS_UF_TRANSPORTADOR_REDESPACHO").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_IE_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_IE_TRANSPORTADOR_REDESPACHO").Value & ", "
                        End If
                        If Not IsDBNull(rsNotas.Fields.Item("NR_CPFCNPJ_TRANSPORTADOR_REDESPACHO").Value) Then
                            DS_OBS = DS_OBS & rsNotas.Fields.Item("NR_CPFCNPJ_TRANSPORTADOR_REDESPACHO").Value
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações Venda Ordem."
                        System.Windows.Forms.Application.DoEvents()
                        ' Same null-or-append decision as before, now checking this note's own
                        ' DS_OBS in TBL_NOTAS_EMITIDAS.
                        If Funcoes.Busca_Count("TBL_NOTAS_EMITIDAS", "CD_NOTA = " & Me.lbl_Cod.Text & " AND DS_OBS IS NOT NULL") = 0 Then
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = '" & Replace(DS_OBS, "'", "''") & "'           WHERE (CD_NOTA = " & Me.lbl_Cod.Text & ")")
                        Else
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = ISNULL(DS_OBS, '') + ' " & Replace(DS_OBS, "'", "''") & "' WHERE (CD_NOTA = " & Me.lbl_Cod.Text & ")")
                        End If

                        ' Mirrors the earlier call, this time for the row just updated in
                        ' TBL_NOTAS_EMITIDAS.
                        Procedures.GravarMD5(String.Format("CD_NOTA = {0}", Me.lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")
                    End If
                    ' Reached only on the normal path; an exception skips this Close and goes
                    ' straight to the Catch.
                    .Close()
                End With
                rsNotas = Nothing
                'FIM CARREGAR OBS A PARTIR DA NOTA EMITIDA (CASO EXISTA)
            Else
                ' Reached when the linked code is not numeric or has no billing row.
                Atualiza_Observacoes_Transportador_Redespacho()
            End If
        Catch ex As Exception
            ' Any failure in either pass ends here with the message and the method name. Updates
            ' already executed before the failure stay in the database, because nothing here wraps
            ' them in a transaction.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
