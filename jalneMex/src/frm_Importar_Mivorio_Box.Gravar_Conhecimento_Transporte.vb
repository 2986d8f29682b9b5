' Saves each imported transport bill held in Lista_Conhecimento_Transporte into
' TBL_TRANSPORTES_CONHECIMENTO_FRETE, inserting a row when its CD_CONHECIMENTO is not found and
' overwriting the found row otherwise. All rows go through the form-level recordset TbGravar_Dados
' on the shared connection CnBanco, reopened once per item and then committed with Update. Company
' and branch come from Codigo_Empresa and Codigo_Filial rather than from the item. On both the
' normal and the error path, IDENTITY_INSERT for the table is switched OFF on the connection. The
' file also opens generated files from the tree view and turns the exit button into a keystroke.
Imports ADODB
Imports System.Math
Imports System.Convert

Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upserts every item of Lista_Conhecimento_Transporte. Any exception stops the loop at the
    ''' failing item, and the Catch block closes the recordset. Items already passed through Update
    ''' stay written, since nothing here undoes them.
    ''' </summary>
    Private Sub Gravar_Conhecimento_Transporte()
        Try
            ' Kept in a form-level field rather than a local so the Catch block can cancel a
            ' pending edit and close it.
            TbGravar_Dados = New ADODB.Recordset
            Variaveis.St_Status.Text = "Aguarde... Gravando Conhecimento de Transporte."
            ' Lets the status label repaint before the loop keeps the UI thread busy.
            Application.DoEvents()

            Dim Condicao As String = String.Empty
            With TbGravar_Dados

                .ActiveConnection = CnBanco
                ' A value of 3 is adUseClient. A client-side cursor gives a usable RecordCount,
                ' which the insert-or-update test below depends on.
                .CursorLocation = 3

                For Each I In Lista_Conhecimento_Transporte

                    ' Open raises an error on a recordset that is already open (State 1), so the
                    ' previous item's query is closed first.
                    If .State = 1 Then .Close()

                    ' The key is converted with CLng and formatted with the invariant culture, so
                    ' no locale separators reach the SQL. For example, 1234 gives "CD_CONHECIMENTO
                    ' = 1234". A value CLng cannot convert throws and ends the whole import in the
                    ' Catch block.
                    Condicao = Montar_SQL_Gravar("TBL_TRANSPORTES_CONHECIMENTO_FRETE", "CD_CONHECIMENTO = " & CLng(I.CD_CONHECIMENTO).ToString(System.Globalization.CultureInfo.InvariantCulture), True)
                    ' The arguments 2, 2 are adOpenDynamic and adLockPessimistic, which allow the
                    ' returned row to be edited.
                    .Open(Condicao, , 2, 2)

                    Condicao = String.Empty
                    ' No matching row means a new one is added with the imported key. Otherwise
                    ' the found row is overwritten field by field. If a key appears twice in the
                    ' list, the second pass finds the row written by the first and replaces its
                    ' values.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CONHECIMENTO").Value = I.CD_CONHECIMENTO
                    End If

                    ' Both user codes are forced to 0 on every save, including updates of existing
                    ' rows.
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                    .Fields("CD_FILIAL").Value = Codigo_Filial
                    .Fields("DT_CADASTRO").Value = I.DT_CADASTRO
                    .Fields("DT_ATUALIZACAO").Value = I.DT_ATUALIZACAO
                    .Fields("CD_REMETENTE").Value = I.CD_REMETENTE
                    .Fields("CD_DESTINATARIO").Value = I.CD_DESTINATARIO
                    .Fields("CD_FORMA_PAGAMENTO").Value = I.CD_FORMA_PAGAMENTO
                    ' Optional codes are written only when numeric. A blank or non-numeric value
                    ' leaves the column as it was: its current value on an update, or the database
                    ' default on an insert.
                    If IsNumeric(I.CD_TRANSPORTADOR_EXPEDIDOR) Then
                        .Fields("CD_TRANSPORTADOR_EXPEDIDOR").Value = I.CD_TRANSPORTADOR_EXPEDIDOR
                    End If
                    If IsNumeric(I.CD_TRANSPORTADOR_RECEBEDOR) Then
                        .Fields("CD_TRANSPORTADOR_RECEBEDOR").Value = I.CD_TRANSPORTADOR_RECEBEDOR
                    End If
                    If IsNumeric(I.CD_REDESPACHO) Then
                        .Fields("CD_REDESPACHO").Value = I.CD_REDESPACHO
                    End If
                    If IsNumeric(I.CD_MOTORISTA) Then
                        .Fields("CD_MOTORISTA").Value = I.CD_MOTORISTA
                    End If
                    .Fields("CD_VEICULO").Value = I.CD_VEICULO
                    .Fields("CD_CME").Value = I.CD_CME
                    .Fields("CD_CFOP").Value = I.CD_CFOP
                    If IsNumeric(I.CD_TOMADOR_SERVICO) Then
                        .Fields("CD_TOMADOR_SERVICO").Value = I.CD_TOMADOR_SERVICO
                    End If
                    .Fields("CD_TIPO_SERVICO").Value = I.CD_TIPO_SERVICO
                    .Fields("CD_TIPO_CTE").Value = I.CD_TIPO_CTE
                    .Fields("CD_TIPO_CONHECIMENTO").Value = I.CD_TIPO_CONHECIMENTO
                    If IsNumeric(I.CD_STATUS_CTE) Then
                        .Fields("CD_STATUS_CTE").Value = I.CD_STATUS_CTE
                    End If
                    If IsNumeric(I.CD_STATUS_CTE_RETORNO) Then
                        .Fields("CD_STATUS_CTE_RETORNO").Value = I.CD_STATUS_CTE_RETORNO
                    End If

                    .Fields("CD_CIDADE_INICIAL").Value = I.CD_CIDADE_INICIAL
                    .Fields("CD_CIDADE_FINAL").Value = I.CD_CIDADE_FINAL
                    .Fields("CD_FRETE").Value = I.CD_FRETE
                    ' Text fields follow the same rule. A blank or whitespace-only value leaves
                    ' the column untouched instead of clearing it.
                    If Trim(I.DS_PRODUTO_PREDOMINANTE) <> "" Then
                        .Fields("DS_PRODUTO_PREDOMINANTE").Value = I.DS_PRODUTO_PREDOMINANTE
                    End If
                    If Trim(I.DS_CARACTERISTICAS_CARGA) <> "" Then
                        .Fields("DS_CARACTERISTICAS_CARGA").Value = I.DS_CARACTERISTICAS_CARGA
                    End If
                    ' Unlike the other text fields, DS_OBS always receives a value, with "."
                    ' standing in for a blank observation.
                    If Trim(I.DS_OBS) <> "" Then
                        .Fields("DS_OBS").Value = I.DS_OBS
                    Else
                        .Fields("DS_OBS").Value = "."
                    End If
                    If Trim(I.DS_NATUREZA_CARGA) <> "" Then
                        .Fields("DS_NATUREZA_CARGA").Value = I.DS_NATUREZA_CARGA
                    End If
                    If Trim(I.DS_SEC_CAT) <> "" Then
                        .Fields("DS_SEC_CAT").Value = I.DS_SEC_CAT
                    End If
                    If Trim(I.DS_MARCA) <> "" Then
                        .Fields("DS_MARCA").Value = I.DS_MARCA
                    End If
                    If Trim(I.DS_LOCAL) <> "" Then
                        .Fields("DS_LOCAL").Value = I.DS_LOCAL
                    End If
                    If Trim(I.DS_UF) <> "" Then
                        .Fields("DS_UF").Value = I.DS_UF
                    End If
                    ' Dates are copied only when IsDate accepts them, so an empty or malformed
                    ' date keeps the existing column value.
                    If IsDate(I.DT_EMISSAO) Then
                        .Fields("DT_EMISSAO").Value = I.DT_EMISSAO
                    End If

                    .Fields("DT_CADASTRO").Value = I.DT_CADASTRO
                    .Fields("DT_ATUALIZACAO").Value = I.DT_ATUALIZACAO
                    If IsDate(I.DT_PREVISAO_ENTREGA) Then
                        .Fields("DT_PREVISAO_ENTREGA").Value = I.DT_PREVISAO_ENTREGA
                    End If
                    If Trim(I.DS_STATUS_RETORNO_CTE) <> "" Then
                        .Fields("DS_STATUS_RETORNO_CTE").Value = I.DS_STATUS_RETORNO_CTE
                    End If
                    If Trim(I.DS_DIGEST_VALUE_CTE) <> "" Then
                        .Fields("DS_DIGEST_VALUE_CTE").Value = I.DS_DIGEST_VALUE_CTE
                    End If
                    .Fields("DS_CFOP").Value = I.DS_CFOP
                    .Fields("HR_EMISSAO").Value = I.HR_EMISSAO
                    If IsNumeric(I.NR_CONHECIMENTO) Then
                        .Fields("NR_CONHECIMENTO").Value = I.NR_CONHECIMENTO
                    End If

                    ' CDbl parses using the current culture. Replace then turns the Double back
                    ' into text and swaps a comma for a point. Under a comma-decimal culture,
                    ' "12,5" becomes 12.5, then "12,5", then "12.5". A blank or non-numeric weight
                    ' makes CDbl throw.
                    .Fields("NR_PESO").Value = Replace(CDbl(I.NR_PESO), ",", ".")
                    .Fields("NR_COMPOE_CHAVE_CTE").Value = I.NR_COMPOE_CHAVE_CTE
                    If Trim(I.NR_LOTE_CTE) <> "" Then
                        .Fields("NR_LOTE_CTE").Value = I.NR_LOTE_CTE
                    End If
                    If Trim(I.NR_RECIBO_CTE) <> "" Then
                        .Fields("NR_RECIBO_CTE").Value = I.NR_RECIBO_CTE
                    End If
                    If Trim(I.NR_CHAVE_CTE) <> "" Then
                        .Fields("NR_CHAVE_CTE").Value = I.NR_CHAVE_CTE
                    End If
                    If Trim(I.NR_PROTOCOLO_CTE) <> "" Then
                        .Fields("NR_PROTOCOLO_CTE").Value = I.NR_PROTOCOLO_CTE
                    End If
                    .Fields("NR_PLACA").Value = I.NR_PLACA
                    ' Every percentage and monetary field below goes through the same CDbl and
                    ' point-decimal conversion, so each of them must hold a parseable number.
                    .Fields("PR_REDUCAO").Value = Replace(CDbl(I.PR_REDUCAO), ",", ".")
                    .Fields("VL_CREDITO_OUTORGADO").Value = Replace(CDbl(I.VL_CREDITO_OUTORGADO), ",", ".")
                    .Fields("AL_ICMS").Value = Replace(CDbl(I.AL_ICMS), ",", ".")
                    .Fields("VL_DESPACHO").Value = Replace(CDbl(I.VL_DESPACHO), ",", ".")
                    .Fields("VL_PEDAGIO").Value = Replace(CDbl(I.VL_PEDAGIO), ",", ".")
                    .Fields("VL_OUTROS").Value = Replace(CDbl(I.VL_OUTROS), ",", ".")
                    .Fields("VL_DESCONTO").Value = Replace(CDbl(I.VL_DESCONTO), ",", ".")
                    .Fields("VL_TOTAL").Value = Replace(CDbl(I.VL_TOTAL), ",", ".")
                    .Fields("VL_BASE_ICMS").Value = Replace(CDbl(I.VL_BASE_ICMS), ",", ".")
                    .Fields("VL_ICMS").Value = Replace(CDbl(I.VL_ICMS), ",", ".")
                    ' Flags and the remaining codes are copied as they are, with no blank or
                    ' numeric check.
                    .Fields("X_RETIRA").Value = I.X_RETIRA
                    .Fields("X_CONSIGNATARIO_PAGO").Value = I.X_CONSIGNATARIO_PAGO
                    .Fields("X_REDESPACHO_PAGO").Value = I.X_REDESPACHO_PAGO
                    .Fields("CD_STATUS").Value = I.CD_STATUS
                    If Trim(I.DS_MOTIVO_CANCELAMENTO) <> "" Then
                        .Fields("DS_MOTIVO_CANCELAMENTO").Value = I.DS_MOTIVO_CANCELAMENTO
                    End If
                    .Fields("NR_FINALIDADE_CTE").Value = I.NR_FINALIDADE_CTE
                    .Fields("NR_TIPO_CTE").Value = I.NR_TIPO_CTE
                    If IsDate(I.DT_PROTOCOLO_CTE) Then
                        .Fields("DT_PROTOCOLO_CTE").Value = I.DT_PROTOCOLO_CTE
                    End If
                    .Fields("NR_AMBIENTE_CTE").Value = I.NR_AMBIENTE_CTE
                    .Fields("DS_VERSAO_CTE").Value = I.DS_VERSAO_CTE
                    .Fields("CD_MODALIDADE_CTE").Value = I.CD_MODALIDADE_CTE
                    If Trim(I.DS_SEGURADORA) <> "" Then
                        .Fields("DS_SEGURADORA").Value = I.DS_SEGURADORA
                    End If
                    .Fields("NR_APOLICE").Value = I.NR_APOLICE
                    .Fields("NR_AVERBACAO").Value = I.NR_AVERBACAO
                    .Fields("VL_MERCADORIA_SEGURO").Value = Replace(CDbl(I.VL_MERCADORIA_SEGURO), ",", ".")
                    .Fields("NR_RESPONSAVEL_SEGURO").Value = I.NR_RESPONSAVEL_SEGURO
                    .Fields("NR_SERIE").Value = I.NR_SERIE
                    .Fields("CD_CARTEIRA").Value = I.CD_CARTEIRA
                    .Fields("PR_PIS").Value = Replace(CDbl(I.PR_PIS), ",", ".")
                    .Fields("PR_COFINS").Value = Replace(CDbl(I.PR_COFINS), ",", ".")
                    .Fields("VL_PIS").Value = Replace(CDbl(I.VL_PIS), ",", ".")
                    .Fields("VL_COFINS").Value = Replace(CDbl(I.VL_COFINS), ",", ".")
                    .Fields("VL_TOTAL_MERCADORIA").Value = Replace(CDbl(I.VL_TOTAL_MERCADORIA), ",", ".")
                    .Fields("CD_SERIE_NF").Value = I.CD_SERIE_NF
                    .Fields("CD_ENTIDADE_TITULOS_RECEBER").Value = I.CD_ENTIDADE_TITULOS_RECEBER
                    If Trim(I.DS_OBS_INTERNA) <> "" Then
                        .Fields("DS_OBS_INTERNA").Value = I.DS_OBS_INTERNA
                    End If

                    .Fields("VL_BASE_COMISSAO_MOTORISTA").Value = Replace(CDbl(I.VL_BASE_COMISSAO_MOTORISTA), ",", ".")
                    If IsDate(I.DT_CARREGAMENTO_CTE) Then
                        .Fields("DT_CARREGAMENTO_CTE").Value = I.DT_CARREGAMENTO_CTE
                    End If
                    .Fields("NR_TIPO_FORPAG").Value = I.NR_TIPO_FORPAG
                    .Fields("NR_TIPO_MODAL_RODOVIARIO").Value = I.NR_TIPO_MODAL_RODOVIARIO

                    If Trim(I.NR_CIOT) <> "" Then
                        .Fields("NR_CIOT").Value = I.NR_CIOT
                    End If

                    ' The kilometre readings skip the numeric conversion used for the monetary
                    ' fields, so they reach the field exactly as stored in the item.
                    .Fields("VL_KMINICIAL").Value = I.VL_KMINICIAL
                    .Fields("VL_KMFINAL").Value = I.VL_KMFINAL

                    If IsNumeric(I.CD_REGIAO) Then
                        .Fields("CD_REGIAO").Value = I.CD_REGIAO
                    End If

                    If Trim(I.NR_CHAVE_CTE_ANULACAO) <> "" Then
                        .Fields("NR_CHAVE_CTE_ANULACAO").Value = I.NR_CHAVE_CTE_ANULACAO
                    End If

                    If IsDate(I.DT_CTE_ANULACAO) Then
                        .Fields("DT_CTE_ANULACAO").Value = I.DT_CTE_ANULACAO
                    End If

                    .Fields("VL_TOTAL_TRIBUTOS").Value = Replace(CDbl(I.VL_TOTAL_TRIBUTOS), ",", ".")

                    If Trim(I.NR_CHAVE_CONTINGENCIA) <> "" Then
                        .Fields("NR_CHAVE_CONTINGENCIA").Value = I.NR_CHAVE_CONTINGENCIA
                    End If

                    If IsNumeric(I.CD_OUTROS_TOMADOR) Then
                        .Fields("CD_OUTROS_TOMADOR").Value = I.CD_OUTROS_TOMADOR
                    End If

                    .Fields("VL_RECEBER").Value = Replace(CDbl(I.VL_RECEBER), ",", ".")

                    ' Commits this item's row before the next iteration closes and reopens the
                    ' recordset for the next key.
                    .Update()
                Next
                ' Runs after the last item, and also when the list is empty.
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE OFF")
                If .State = 1 Then .Close()
                TbGravar_Dados = Nothing
            End With
        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                ' A failure between AddNew or field edits and Update leaves the row in edit mode.
                ' CancelUpdate discards it before Close.
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            TbGravar_Dados = Nothing
            ' Repeats the IDENTITY_INSERT reset so the connection is left in the same state
            ' whichever path the method exits by.
            CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE OFF")
            ' The report includes the current method's name, taken by reflection, and the form
            ' name, so the message identifies where the failure happened.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
    Private Sub TreeView_DoubleClick(sender As Object, e As System.EventArgs) Handles TreeView.DoubleClick
        ' Only nodes whose first 16 characters are exactly "Arquivo Gerado: " carry a file path.
        ' Other nodes ignore the double-click.
        If TreeView.SelectedNode IsNot Nothing AndAlso Mid(TreeView.SelectedNode.Text, 1, 16) = "Arquivo Gerado: " Then
            ' The path is the text after the prefix, so "Arquivo Gerado: relatorio.txt" opens
            ' relatorio.txt with the program associated with its type.
            Process.Start(Split(TreeView.SelectedNode.Text, "Arquivo Gerado: ")(1))
        End If
    End Sub
    Private Sub btn_Sair_Click(sender As System.Object, e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' Busca_Descricao_Tecla maps Cd_Sair to a key description. The braces make SendKeys
            ' read that description as a named key rather than as literal characters.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
End Class
