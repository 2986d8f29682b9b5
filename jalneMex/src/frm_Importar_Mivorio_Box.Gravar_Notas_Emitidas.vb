' Copies each entry of Lista_Notas_Emitidas into the database, one row per entry, choosing
' TBL_NOTAS_FATURAMENTO when NR_OPERACAO is "1" and TBL_NOTAS_EMITIDAS otherwise. For each entry
' it opens the form-level recordset TbGravar_Dados on CnBanco with the SQL from Montar_SQL_Gravar,
' inserts a row when the query returns none, and otherwise overwrites the row it found. Only
' source values that are not blank after trimming are written, so an existing row keeps its
' current value for any blank field. After each Update it sets IDENTITY_INSERT OFF for the table
' just written; on any error it cancels the pending edit, closes the recordset, resets both tables
' and reports through Trata_Erros.
Imports Microsoft.VisualBasic.ControlChars
Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

    Private Sub Gravar_Notas_Emitidas()
        Try
            Dim Sql As String
            TbGravar_Dados = New ADODB.Recordset
            ' The status text is set and DoEvents is called before the loop so the label repaints
            ' while this long synchronous write holds the UI thread.
            Variaveis.st_Status.Text = "Aguarde... Gravando Notas Emitidas."
            Application.DoEvents()
            Sql = String.Empty

            With TbGravar_Dados
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount exact after Open, which the
                ' insert-or-update test below depends on.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                For Each ItemProduto In Lista_Notas_Emitidas

                    ' State 1 is adStateOpen. The recordset still holds the previous entry's row,
                    ' and Open fails on a recordset that is already open, so it must be closed
                    ' first.
                    If .State = 1 Then .Close()

                    ' Both branches filter on the same source value, CD_LANCAMENTO, but against a
                    ' different key column. CLng then CStr makes the filter a bare number, so
                    ' "0042" becomes "CD_LANCAMENTO = 42". A non-numeric value throws here and
                    ' goes to the Catch block.
                    If ItemProduto.NR_OPERACAO = "1" Then
                        Sql = Montar_SQL_Gravar("TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & CStr(CLng(ItemProduto.CD_LANCAMENTO)), True)
                    Else
                        ' This runs only for TBL_NOTAS_EMITIDAS entries, because only that branch
                        ' writes CD_TIPODOCUMENTO. It runs before that value is used below.
                        If Not IsNumeric(Cod_Tipo_Documento_Entrada) Then Gravar_Tipo_Documento_Entrada_QE()

                        Sql = Montar_SQL_Gravar("TBL_NOTAS_EMITIDAS", "CD_NOTA = " & CStr(CLng(ItemProduto.CD_LANCAMENTO)), True)
                    End If

                    ' A dynamic cursor with pessimistic locking lets the same recordset be edited
                    ' in place or receive AddNew.
                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                    Sql = String.Empty

                    ' No row for this key means a new record. DT_CADASTRO and the key column are
                    ' set only here, so an existing row keeps its original creation date and key.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("DT_CADASTRO").Value = Dt_Servidor

                        If ItemProduto.NR_OPERACAO = "1" Then
                            .Fields("CD_LANCAMENTO").Value = ItemProduto.CD_LANCAMENTO
                        Else
                            .Fields("CD_NOTA").Value = ItemProduto.CD_LANCAMENTO
                        End If
                    End If

                    ' These user codes, the update date and the company/branch are written on
                    ' every pass, for both new and existing rows.
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Dt_Servidor
                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                    .Fields("CD_FILIAL").Value = Codigo_Filial

                    ' The entity code goes to CD_CLIENTE in TBL_NOTAS_FATURAMENTO and to
                    ' CD_ENTIDADE in TBL_NOTAS_EMITIDAS. Only the emitidas table also gets
                    ' CD_TIPODOCUMENTO and a copy of DT_EMISSAO in DT_LANCAMENTO.
                    If ItemProduto.NR_OPERACAO = "1" Then
                        If Trim(ItemProduto.CD_ENTIDADE) <> String.Empty Then
                            .Fields("CD_CLIENTE").Value = ItemProduto.CD_ENTIDADE
                        End If
                    Else
                        .Fields("CD_TIPODOCUMENTO").Value = Cod_Tipo_Documento_Entrada
                        If Trim(ItemProduto.CD_ENTIDADE) <> String.Empty Then
                            .Fields("CD_ENTIDADE").Value = ItemProduto.CD_ENTIDADE
                        End If

                        If Trim(ItemProduto.DT_EMISSAO) <> String.Empty Then
                            .Fields("DT_LANCAMENTO").Value = ItemProduto.DT_EMISSAO
                        End If
                    End If

                    ' From here every field follows the same rule: a value that is blank after
                    ' Trim is skipped. On an update the stored column keeps its value. On an
                    ' insert the column gets whatever the table supplies.
                    If Trim(ItemProduto.CD_TRANSPORTADOR) <> String.Empty Then
                        .Fields("CD_TRANSPORTADOR").Value = ItemProduto.CD_TRANSPORTADOR
                    End If

                    If Trim(ItemProduto.CD_CARTEIRA) <> String.Empty Then
                        .Fields("CD_CARTEIRA").Value = ItemProduto.CD_CARTEIRA
                    End If

                    If Trim(ItemProduto.CD_FORMA_PAGAMENTO) <> String.Empty Then
                        .Fields("CD_FORMA_PAGAMENTO").Value = ItemProduto.CD_FORMA_PAGAMENTO
                    End If

                    If Trim(ItemProduto.CD_FRETE) <> String.Empty Then
                        .Fields("CD_FRETE").Value = ItemProduto.CD_FRETE
                    End If

                    If Trim(ItemProduto.CD_STATUS) <> String.Empty Then
                        .Fields("CD_STATUS").Value = ItemProduto.CD_STATUS
                    End If

                    If Trim(ItemProduto.CD_STATUS_NFE_RETORNO) <> String.Empty Then
                        .Fields("CD_STATUS_NFE_RETORNO").Value = ItemProduto.CD_STATUS_NFE_RETORNO
                    End If

                    If Trim(ItemProduto.CD_SERIE_NF) <> String.Empty Then
                        .Fields("CD_SERIE_NF").Value = ItemProduto.CD_SERIE_NF
                    End If

                    If Trim(ItemProduto.DT_EMISSAO) <> String.Empty Then
                        .Fields("DT_EMISSAO").Value = ItemProduto.DT_EMISSAO
                    End If

                    If Trim(ItemProduto.DT_SAIDA) <> String.Empty Then
                        .Fields("DT_SAIDA").Value = ItemProduto.DT_SAIDA
                    End If

                    If Trim(ItemProduto.HR_SAIDA) <> String.Empty Then
                        .Fields("HR_SAIDA").Value = ItemProduto.HR_SAIDA
                    End If

                    If Trim(ItemProduto.DS_ESPECIE) <> String.Empty Then
                        .Fields("DS_ESPECIE").Value = ItemProduto.DS_ESPECIE
                    End If

                    If Trim(ItemProduto.DS_MARCA) <> String.Empty Then
                        .Fields("DS_MARCA").Value = ItemProduto.DS_MARCA
                    End If

                    If Trim(ItemProduto.DS_OBS) <> String.Empty Then
                        .Fields("DS_OBS").Value = ItemProduto.DS_OBS
                    End If

                    If Trim(ItemProduto.DS_STATUS_RETORNO_NFE) <> String.Empty Then
                        .Fields("DS_STATUS_RETORNO_NFE").Value = ItemProduto.DS_STATUS_RETORNO_NFE
                    End If

                    If Trim(ItemProduto.DS_DIGEST_VALUE_NFE) <> String.Empty Then
                        .Fields("DS_DIGEST_VALUE_NFE").Value = ItemProduto.DS_DIGEST_VALUE_NFE
                    End If

                    If Trim(ItemProduto.DT_GERACAO_NSU) <> String.Empty Then
                        .Fields("DT_GERACAO_NSU").Value = ItemProduto.DT_GERACAO_NSU
                    End If

                    If Trim(ItemProduto.NR_DOCUMENTO) <> String.Empty Then
                        .Fields("NR_DOCUMENTO").Value = ItemProduto.NR_DOCUMENTO
                    End If

                    If Trim(ItemProduto.NR_COMPOE_CHAVE_NFE) <> String.Empty Then
                        .Fields("NR_COMPOE_CHAVE_NFE").Value = ItemProduto.NR_COMPOE_CHAVE_NFE
                    End If

                    If Trim(ItemProduto.NR_NSU) <> String.Empty Then
                        .Fields("NR_NSU").Value = ItemProduto.NR_NSU
                    End If

                    If Trim(ItemProduto.NR_PLACA) <> String.Empty Then
                        .Fields("NR_PLACA").Value = ItemProduto.NR_PLACA
                    End If

                    If Trim(ItemProduto.NR_LOTE_NFE) <> String.Empty Then
                        .Fields("NR_LOTE_NFE").Value = ItemProduto.NR_LOTE_NFE
                    End If

                    If Trim(ItemProduto.NR_RECIBO_NFE) <> String.Empty Then
                        .Fields("NR_RECIBO_NFE").Value = ItemProduto.NR_RECIBO_NFE
                    End If

                    If Trim(ItemProduto.NR_CHAVE_NFE) <> String.Empty Then
                        .Fields("NR_CHAVE_NFE").Value = ItemProduto.NR_CHAVE_NFE
                    End If

                    If Trim(ItemProduto.NR_PROTOCOLO_NFE) <> String.Empty Then
                        .Fields("NR_PROTOCOLO_NFE").Value = ItemProduto.NR_PROTOCOLO_NFE
                    End If

                    If Trim(ItemProduto.CD_VEICULO) <> String.Empty Then
                        .Fields("CD_VEICULO").Value = ItemProduto.CD_VEICULO
                    End If

                    If Trim(ItemProduto.NR_FINALIDADE_NFE) <> String.Empty Then
                        .Fields("NR_FINALIDADE_NFE").Value = ItemProduto.NR_FINALIDADE_NFE
                    End If

                    If Trim(ItemProduto.NR_TIPO_NFE) <> String.Empty Then
                        .Fields("NR_TIPO_NFE").Value = ItemProduto.NR_TIPO_NFE
                    End If

                    If Trim(ItemProduto.DT_PROTOCOLO_NFE) <> String.Empty Then
                        .Fields("DT_PROTOCOLO_NFE").Value = ItemProduto.DT_PROTOCOLO_NFE
                    End If

                    If Trim(ItemProduto.NR_AMBIENTE_NFE) <> String.Empty Then
                        .Fields("NR_AMBIENTE_NFE").Value = ItemProduto.NR_AMBIENTE_NFE
                    End If

                    If Trim(ItemProduto.DS_VERSAO_NFE) <> String.Empty Then
                        .Fields("DS_VERSAO_NFE").Value = ItemProduto.DS_VERSAO_NFE
                    End If

                    If Trim(ItemProduto.DS_MOTIVO_CANCELAMENTO) <> String.Empty Then
                        .Fields("DS_MOTIVO_CANCELAMENTO").Value = ItemProduto.DS_MOTIVO_CANCELAMENTO
                    End If

                    If Trim(ItemProduto.NR_PROTOCOLO_NFE_CANCELAMENTO) <> String.Empty Then
                        .Fields("NR_PROTOCOLO_NFE_CANCELAMENTO").Value = ItemProduto.NR_PROTOCOLO_NFE_CANCELAMENTO
                    End If

                    If Trim(ItemProduto.DT_PROTOCOLO_NFE_CANCELAMENTO) <> String.Empty Then
                        .Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value = ItemProduto.DT_PROTOCOLO_NFE_CANCELAMENTO
                    End If

                    If Trim(ItemProduto.DS_VERSAO_NFE_CANCELAMENTO) <> String.Empty Then
                        .Fields("DS_VERSAO_NFE_CANCELAMENTO").Value = ItemProduto.DS_VERSAO_NFE_CANCELAMENTO
                    End If

                    ' Numeric fields are converted with CDbl, which reads the current culture's
                    ' decimal separator. Under a comma-decimal culture "1,5" becomes 1.5. Text
                    ' that is not numeric throws and ends the whole import in the Catch block.
                    If Trim(ItemProduto.NR_QUANTIDADE) <> String.Empty Then
                        .Fields("NR_QUANTIDADE").Value = CDbl(ItemProduto.NR_QUANTIDADE)
                    End If

                    If Trim(ItemProduto.NR_PESO_BRUTO) <> String.Empty Then
                        .Fields("NR_PESO_BRUTO").Value = CDbl(ItemProduto.NR_PESO_BRUTO)
                    End If

                    If Trim(ItemProduto.NR_PESO_LIQUIDO) <> String.Empty Then
                        .Fields("NR_PESO_LIQUIDO").Value = CDbl(ItemProduto.NR_PESO_LIQUIDO)
                    End If

                    If Trim(ItemProduto.VL_FRETE) <> String.Empty Then
                        .Fields("VL_FRETE").Value = CDbl(ItemProduto.VL_FRETE)
                    End If

                    If Trim(ItemProduto.VL_SEGURO) <> String.Empty Then
                        .Fields("VL_SEGURO").Value = CDbl(ItemProduto.VL_SEGURO)
                    End If

                    If Trim(ItemProduto.VL_OUTRAS) <> String.Empty Then
                        .Fields("VL_OUTRAS").Value = CDbl(ItemProduto.VL_OUTRAS)
                    End If

                    If Trim(ItemProduto.VL_DESCONTO) <> String.Empty Then
                        .Fields("VL_DESCONTO").Value = CDbl(ItemProduto.VL_DESCONTO)
                    End If

                    ' The NFS-e columns are written only for TBL_NOTAS_FATURAMENTO entries. For
                    ' the other table they are skipped entirely, not just when blank.
                    If ItemProduto.NR_OPERACAO = "1" Then
                        If Trim(ItemProduto.NR_PROTOCOLO_NFSE) <> String.Empty Then
                            .Fields("NR_PROTOCOLO_NFSE").Value = ItemProduto.NR_PROTOCOLO_NFSE
                        End If

                        If Trim(ItemProduto.DT_PROTOCOLO_NFSE) <> String.Empty Then
                            .Fields("DT_PROTOCOLO_NFSE").Value = ItemProduto.DT_PROTOCOLO_NFSE
                        End If

                        If Trim(ItemProduto.CD_STATUS_NFSE) <> String.Empty Then
                            .Fields("CD_STATUS_NFSE").Value = ItemProduto.CD_STATUS_NFSE
                        End If

                        If Trim(ItemProduto.DS_VERIFICACAO_NFSE) <> String.Empty Then
                            .Fields("DS_VERIFICACAO_NFSE").Value = ItemProduto.DS_VERIFICACAO_NFSE
                        End If

                        If Trim(ItemProduto.DT_EMISSAO_NFSE) <> String.Empty Then
                            .Fields("DT_EMISSAO_NFSE").Value = ItemProduto.DT_EMISSAO_NFSE
                        End If

                        If Trim(ItemProduto.NR_NUMERO_NFSE) <> String.Empty Then
                            .Fields("NR_NUMERO_NFSE").Value = ItemProduto.NR_NUMERO_NFSE
                        End If

                        If Trim(ItemProduto.X_CANCELAMENTO_NFSE) <> String.Empty Then
                            .Fields("X_CANCELAMENTO_NFSE").Value = ItemProduto.X_CANCELAMENTO_NFSE
                        End If

                        If Trim(ItemProduto.DT_CANCELAMENTO_NFSE) <> String.Empty Then
                            .Fields("DT_CANCELAMENTO_NFSE").Value = ItemProduto.DT_CANCELAMENTO_NFSE
                        End If

                        If Trim(ItemProduto.NR_LOTE_NFSE) <> String.Empty Then
                            .Fields("NR_LOTE_NFSE").Value = ItemProduto.NR_LOTE_NFSE
                        End If
                    End If

                    ' Update sends the insert or update for this entry before the next one starts.
                    ' Entries written before a failure have already gone through Update when the
                    ' loop stops.
                    .Update()

                    ' IDENTITY_INSERT OFF is sent for the table this entry used, once per entry.
                    ' SQL Server allows only one table per session to have IDENTITY_INSERT ON, so
                    ' leaving it on for one table would block explicit-key inserts into the other.
                    If ItemProduto.NR_OPERACAO = "1" Then
                        CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_NOTAS_FATURAMENTO OFF")
                    Else
                        CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_NOTAS_EMITIDAS OFF")
                    End If

                Next

                ' This close releases the last entry's row. With an empty list the recordset was
                ' never opened, so the State check simply skips it.
                If .State = 1 Then .Close()

                ' The field is cleared only on success. The Catch block checks for Nothing because
                ' an error can occur before or after the recordset is created.
                TbGravar_Dados = Nothing
            End With
        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                ' If the failure happened while fields were being filled, the recordset is still
                ' in AddNew or edit mode. CancelUpdate drops those unsaved values before Close.
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            ' Both tables are reset here because the failing entry's table is not tracked. The
            ' inner empty Catch keeps a failure of these statements from hiding the original
            ' exception.
            Try
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_NOTAS_FATURAMENTO OFF")
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_NOTAS_EMITIDAS OFF")
            Catch
            End Try
            ' Trata_Erros receives the exception message, a "Natureza do Evento" line with this
            ' method's name, and the form name. The exception is not rethrown, so the caller
            ' continues as if the method had returned normally.
            Call Trata_Erros(ex.Message & NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
End Class
