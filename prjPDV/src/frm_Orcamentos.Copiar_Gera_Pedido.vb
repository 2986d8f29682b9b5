' Copies a loaded quote into a new quote inside one database transaction. The header is copied
' first, then each product item and each service item, each pointed at the new header code held in
' Codigo_Pesquisado. Tax rules, the totals procedure and MD5 records for the three tables follow
' before the commit. Any exception closes the open recordset, cancels the transaction and reports
' the error. A second routine renumbers the current user's rows in the import staging table.
Imports ADODB
Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

#Region "Declarações"
#End Region
#Region "PROCEDIMENTOS"
    ''' <summary>
    ''' The checks run in this order: a loaded quote, a status that allows copying, an active
    ''' client, user confirmation, and a started transaction. Every write happens after the last of
    ''' these checks.
    ''' </summary>
    Private Sub Copiar_Registro()
        Dim rst_Produtos As Recordset = Nothing
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                MsgBox("Nenhum Registro Carregado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            Else
                ' A non-numeric status skips the permission check, so the copy is allowed.
                If IsNumeric(txt_Status_Situacao.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Permite Cópia."
                    Application.DoEvents()
                    ' Reads the X_PERMITIR_COPIA flag of the current status row; when that flag is
                    ' false, nothing has been written yet.
                    If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "X_PERMITIR_COPIA", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & txt_Status_Situacao.Text, "", "", False) = False Then
                        MsgBox("Situação Atual do Lançamento não Permite Cópia.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If
            End If

            If Get_Entidade_Inativa(txt_Cliente.Text, Me.Name) = False Then Exit Sub

            If MsgBox("Confirma Copiar Registro Atual?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            ' An early exit here leaves the database untouched, because no write happens before
            ' this point.
            If Transacao_Iniciar(Me) = False Then Exit Sub

            ' The server date is fetched only when the cached value is not a date. It feeds both
            ' the expiry date and the promotion lookup below.
            If IsDate(Dt_Servidor_Login) = False Then Dt_Servidor_Login = Busca_DataHora_Servidor(1)
            frm_Principal.st_Status.Text = "Validando Status."
            Application.DoEvents()

            ' The new quote starts at status 1 unless Cod_Status_Padrao is numeric.
            Dim Cod_Status As Long = 1
            If IsNumeric(Cod_Status_Padrao) Then Cod_Status = Cod_Status_Padrao

            Dim Data_Validade As String = ""
            ' With Nr_Dias_Validar_Vencimento at 10, the expiry is the server date plus 10 days,
            ' written as six digits in the form yyMMdd. When the flag is off, or the server date
            ' is not a date, the expiry is written as NULL.
            If X_Validar_Vencimento AndAlso IsDate(Dt_Servidor_Login) Then
                Data_Validade = CDate(Dt_Servidor_Login).AddDays(Nr_Dias_Validar_Vencimento)
                Data_Validade = Format(CDate(Data_Validade), "yyMMdd")
            End If
            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Cabeçalho."
            Application.DoEvents()
            ' Most header columns are copied from the source row. Status, situation, expiry, both
            ' user codes, both stamps and CD_ORIGEM_DADOS (set to 1) are replaced. The emission
            ' date is moved to today with its time of day kept: an emission three days ago at
            ' 14:00 becomes today at 14:00. A blank Cd_Situacao becomes NULL.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORCAMENTOS (CD_EMPRESA, CD_FILIAL,     CD_STATUS,          CD_STATUS_SITUACAO,                                        DT_VENCIMENTO,                                                         CD_OBRA, CD_ENTIDADE, CD_FORMA_PAGAMENTO, CD_CARTEIRA, CD_FRETE, CD_TRANSPORTADOR, CD_PRAZO_ENTREGA, CD_VENDEDOR,     CD_USUARIO,             CD_USUARIOAT,       DS_IMPOSTOS, DS_CABECALHO, DS_OBS, DS_VALIDADE, DT_CADASTRO, DT_ATUALIZACAO, DT_EMISSAO,                                      DT_ENTREGA, VL_FRETE, VL_OUTRAS, DS_ATENCAO, VL_TOTAL, NR_ITENS, DS_ENTIDADE_DIGITADA, VL_ICMS, VL_IPI, VL_SERVICOS, VL_MATERIAIS, CD_ORIGEM_DADOS, CD_VENDEDOR_INDICADOR, VL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_CBS )" & _
                            "SELECT                          CD_EMPRESA, CD_FILIAL, " & Cod_Status & ", " & IIf(Trim(Cd_Situacao) <> "", Cd_Situacao, "NULL") & ", " & IIf(Trim(Data_Validade) <> "", "'" & Data_Validade & "'", "NULL") & ", CD_OBRA, CD_ENTIDADE, CD_FORMA_PAGAMENTO, CD_CARTEIRA, CD_FRETE, CD_TRANSPORTADOR, CD_PRAZO_ENTREGA, CD_VENDEDOR, " & Codigo_Usuario & ", " & Codigo_Usuario & ", DS_IMPOSTOS, DS_CABECALHO, DS_OBS, DS_VALIDADE, GETDATE(),   GETDATE(),      DT_EMISSAO + DATEDIFF(D, DT_EMISSAO, GETDATE()), DT_ENTREGA, VL_FRETE, VL_OUTRAS, DS_ATENCAO, VL_TOTAL, NR_ITENS, DS_ENTIDADE_DIGITADA, VL_ICMS, VL_IPI, VL_SERVICOS, VL_MATERIAIS, 1 ,              CD_VENDEDOR_INDICADOR, VL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_CBS  FROM DBO.TBL_ORCAMENTOS WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ")")
            ' Taken right after the header insert and before any item row is written, so the items
            ' below attach to the new header.
            Codigo_Pesquisado = Busca_Identity("TBL_ORCAMENTOS")
            ' Hashed here and hashed again at the end, after the totals procedure has changed the
            ' header.
            GravarMD5(String.Format("CD_ORCAMENTO = {0}", Codigo_Pesquisado), "TBL_ORCAMENTOS", "")
            rst_Produtos = New Recordset
            With rst_Produtos
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor is used so that RecordCount holds the real row count.
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Produtos."
            Application.DoEvents()
            With rst_Produtos
                ' A State of 1 means the recordset is open.
                If .State = 1 Then .Close()
                ' Only keys are read here; the server copies each full row by its CD_ID.
                Dim Criterio As String = "SELECT CD_ID, CD_ITEM, CD_MATERIAL FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & lbl_Cod.Text
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rst_Produtos, Criterio)
                Criterio = ""
                If .RecordCount > 0 Then
                    Dim Achou_Promocao_Plano_Pagto As Boolean = False
                    Dim RegistroPromocao_Plano_Pagto As Promocao = Nothing

                    Dim Tp_Promocao As String = ""
                    Dim Cd_Promocao As String = ""
                    Dim Txt_Promocao As New TextBox

                    While .EOF = False
                        ' Runs for each material before its row is copied, using the current
                        ' payment method and the server date.
                        Get_Produto_Promocao(Me, False, .Fields("CD_MATERIAL").Value, txt_FrPagto.Text, Dt_Servidor_Login, Txt_Promocao, Achou_Promocao_Plano_Pagto, Tp_Promocao, Cd_Promocao, False, RegistroPromocao_Plano_Pagto)
                        ' CD_ITEM is kept, so the item numbers in the copy match the source. Only
                        ' the quote code, users and stamps change.
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORCAMENTOS_ITENS (CD_ORCAMENTO,          CD_ITEM, CD_MATERIAL,     CD_USUARIO,             CD_USUARIOAT,       DS_MATERIAL, DS_UNIDADE, CD_CME, DS_CME, CD_DEPARTAMENTO, CD_SUBDEPARTAMENTO, DT_CADASTRO, DT_ATUALIZACAO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, AL_IPI, AL_ICMS, VL_IPI, VL_ICMS, DS_MOTIVO_VL_UNITARIO, CD_LOTE, VL_DESCONTO, PR_DESCONTO, VL_DESCONTO_RATEADO, DS_OBS, X_PROMOCAO, CD_TABELA_PRECO, VL_OUTRAS, VL_FRETE, X_CANCELADO, X_ALTEROU_DADO_BANCO, Al_ICMS_SUBST, AL_MARGEM_SUBST, AL_PIS, AL_COFINS, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_BASE_IPI, Vl_PIS, Vl_COFINS, VL_BASE_PIS, VL_BASE_COFINS, AL_ICMS_ANTIGA, VL_SEGURO, PR_REDUCAO, PR_REDUCAO_ST, PR_COMISSAO, VL_COMISSAO, VL_PRE_EMPREGO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, PR_LUCRO_CALCULADO, VL_UNITARIO_LIQUIDO, VL_TOTAL_LIQUIDO, CD_VENDEDOR, CD_ALMOXARIFADO, NR_SITTRIBUTARIA_ECF, AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL,AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL,AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS )" & _
                                                  "SELECT                            " & Codigo_Pesquisado & ", CD_ITEM, CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", DS_MATERIAL, DS_UNIDADE, CD_CME, DS_CME, CD_DEPARTAMENTO, CD_SUBDEPARTAMENTO, GETDATE(),   GETDATE(),      NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, AL_IPI, AL_ICMS, VL_IPI, VL_ICMS, DS_MOTIVO_VL_UNITARIO, CD_LOTE, VL_DESCONTO, PR_DESCONTO, VL_DESCONTO_RATEADO, DS_OBS, X_PROMOCAO, CD_TABELA_PRECO, VL_OUTRAS, VL_FRETE, X_CANCELADO, X_ALTEROU_DADO_BANCO, Al_ICMS_SUBST, AL_MARGEM_SUBST, AL_PIS, AL_COFINS, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_BASE_IPI, Vl_PIS, Vl_COFINS, VL_BASE_PIS, VL_BASE_COFINS, AL_ICMS_ANTIGA, VL_SEGURO, PR_REDUCAO, PR_REDUCAO_ST, PR_COMISSAO, VL_COMISSAO, VL_PRE_EMPREGO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, PR_LUCRO_CALCULADO, VL_UNITARIO_LIQUIDO, VL_TOTAL_LIQUIDO, CD_VENDEDOR, CD_ALMOXARIFADO, NR_SITTRIBUTARIA_ECF, AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL,AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL,AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS FROM DBO.TBL_ORCAMENTOS_ITENS WITH (NOLOCK) WHERE (CD_ID = " & .Fields("CD_ID").Value & ")")
                        ' Receives the source quote code together with the item number of the row
                        ' just copied.
                        Atualiza_Registro_D4(lbl_Cod.Text, rst_Produtos.Fields("CD_ITEM").Value, "ORCAMENTO_ITEM", False, 0)
                        .MoveNext()
                    End While
                End If
            End With

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Serviços."
            Application.DoEvents()
            With rst_Produtos
                If .State = 1 Then .Close()
                ' Each service row is copied by source quote and item number rather than by an id.
                Dim Criterio As String = "SELECT * FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = " & lbl_Cod.Text
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rst_Produtos, Criterio)
                Criterio = ""
                If .RecordCount > 0 Then
                    While .EOF = False
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORCAMENTOS_SERVICOS (CD_ORCAMENTO,          CD_ITEM, CD_SERVICO, DS_SERVICO, DS_UNIDADE,     CD_USUARIO,             CD_USUARIOAT,       CD_CME, DS_CME, CD_VENDEDOR, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, AL_ISS, VL_ISS, DT_CADASTRO, DT_ATUALIZACAO, DS_OBS)" & _
                                                  "SELECT                               " & Codigo_Pesquisado & ", CD_ITEM, CD_SERVICO, DS_SERVICO, DS_UNIDADE, " & Codigo_Usuario & ", " & Codigo_Usuario & ", CD_CME, DS_CME, CD_VENDEDOR, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, AL_ISS, VL_ISS, GETDATE(),   GETDATE(),      DS_OBS FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ")")
                        Atualiza_Registro_D4(lbl_Cod.Text, rst_Produtos.Fields("CD_ITEM").Value, "ORCAMENTO_SERVICO", False, 0)
                        .MoveNext()
                    End While

                End If
            End With

            ' Runs once every item and service row of the new quote exists.
            Verifica_Regra_Impostos(Me, Codigo_Pesquisado, 5)

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais."
            Application.DoEvents()
            ' Recalculates the new quote's totals from the rows copied above.
            ConexaoBd.CnBanco.Execute("SP_TOTAL_ORCAMENTOS " & Codigo_Pesquisado)
            rst_Produtos.Close()
            rst_Produtos = Nothing

            ' Rewritten after the totals procedure, so the hashes reflect the final stored values.
            GravarMD5(String.Format("CD_ORCAMENTO = {0}", Codigo_Pesquisado), "TBL_ORCAMENTOS", "")
            GravarMD5(String.Format("CD_ORCAMENTO = {0}", Codigo_Pesquisado), "TBL_ORCAMENTOS_ITENS", "")
            GravarMD5(String.Format("CD_ORCAMENTO = {0}", Codigo_Pesquisado), "TBL_ORCAMENTOS_SERVICOS", "")

            ' If the commit fails, the routine exits with no success message and no reload.
            If Transacao_Finalizar(Me) = False Then Exit Sub

            MsgBox("Cópia Efetuada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
            ' Reloads the screen after the commit.
            Me.Localizar()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception

            ' Errors from closing the recordset are swallowed so the rollback below still runs.
            Try
                If rst_Produtos IsNot Nothing AndAlso rst_Produtos.State = 1 Then rst_Produtos.Close()
            Catch
            End Try

            Try
                ' Errors from the rollback are swallowed so the original error is still reported.
                Transacao_Cancelar(Me)
            Catch
            End Try

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Renumbers the current user's staging rows from 1 upward in their existing CD_ITEM order. For
    ''' example, items 3, 7 and 9 become 1, 2 and 3. It also sets Codigo_Pesquisado to 0.
    ''' </summary>
    Private Sub Ajusta_NrItens()
        Dim rstItens As Recordset = Nothing
        Try
            frm_Principal.st_Status.Text = "Aguarde... Ajustando Itens."
            Application.DoEvents()
            rstItens = New Recordset
            With rstItens
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            Dim Criterio As String = "SELECT * FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_ITEM"
            ' The cursor is read-only; each row is changed by its own UPDATE statement keyed on
            ' CD_ID, not through this recordset.
            rstItens.Open(Criterio, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Codigo_Pesquisado = 0
            Criterio = ""
            ' With no staging rows for the user, nothing is updated and only the status text
            ' changes.
            If rstItens.RecordCount > 0 Then
                rstItens.MoveFirst()
                Dim Nr_Item As Long = 1

                While Not rstItens.EOF
                    ' The update leaves the order of the open recordset as it was, so the
                    ' numbering follows the order that was read at the start.
                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TMP_IMPORTAR_LANCAMENTOS SET CD_ITEM = " & Nr_Item & " WHERE CD_ID = " & rstItens.Fields("CD_ID").Value)
                    Nr_Item += 1
                    rstItens.MoveNext()
                End While

            End If
            rstItens.Close()
            rstItens = Nothing
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Try
                If rstItens IsNot Nothing AndAlso rstItens.State = 1 Then rstItens.Close()
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Gera_Pedido()

        Exit Sub
    End Sub

#End Region
End Class
