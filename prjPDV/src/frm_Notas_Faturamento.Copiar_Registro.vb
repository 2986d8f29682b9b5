' Duplicates the billing note loaded in the form into a new note. It copies the header, product
' items, service items and commissions, and optionally the standard messages, using INSERT…SELECT
' statements that read the source rows by the code shown in lbl_Cod. The header is copied first
' because the key read back right after it, kept in Codigo_Pesquisado, becomes CD_LANCAMENTO of
' every child row. All copies and the per-service tax and total procedures run between
' Transacao_Iniciar and Transacao_Finalizar, and Transacao_Cancelar is called on any exception.
' After Transacao_Finalizar the item taxes are recalculated on the new note, the MD5 stamps are
' rewritten and the form reloads through Localizar.
Imports System.Data.SqlClient
Imports Pririro
Imports Pririro.Fiscal
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities
Imports nMivorio_NFe
Imports Mivorio.Empresarial.Repositorio
Imports System.Runtime.InteropServices.WindowsRuntime
Imports sefaz.net
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Utilitarios
Imports CrystalDecisions.Shared

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. It reads the source key from lbl_Cod, the client from txt_Cliente, and
    ''' the user code, login date and behaviour flags from shared variables. It leaves the new
    ''' note's key in the shared Codigo_Pesquisado before Localizar is called at the end.
    ''' </summary>
    Private Sub Copiar_Registro()
        ' Any exception from the checks, the SQL statements or the helper calls lands in the
        ' single Catch at the end, which cancels the transaction and reports the error; nothing is
        ' rethrown to the caller.
        Try
            ' An empty or non-numeric label means no note is loaded. The label text is later
            ' placed unquoted into every WHERE clause as the source key, so the copy only goes on
            ' when the text reads as a number.
            If IsNumeric(lbl_Cod.Text) = False Then
                ' Only a warning is shown here; no transaction has been opened yet, so there is
                ' nothing to undo.
                MsgBox("Nenhum Registro Carregado.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Else
                ' The copy permission is checked before the client check, the confirmation and any
                ' database work.
                If X_Permitir_Copiar_NF_Venda = False Then
                    MsgBox("Usuário sem permissão para efetuar cópia de NF de venda!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    ' Loading_Fim is called on this exit path only; the other early returns below
                    ' leave without calling it.
                    Call Loading_Fim()
                    Exit Sub
                Else
                    ' Get_Entidade_Inativa receives the client code from the form and the form
                    ' name; a False result ends the copy before the user is asked to confirm.
                    If Funcoes.Get_Entidade_Inativa(txt_Cliente.Text, Me.Name) = False Then
                        Exit Sub
                    End If
                End If

                ' Answering No here is the last point where the copy can be dropped before a
                ' transaction is opened.
                If MsgBox("Confirma Copiar Registro Atual?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
                ' Every insert and stored procedure call up to Transacao_Finalizar runs inside
                ' this transaction; if it cannot be started, the method returns with nothing
                ' written.
                If Transacao_Iniciar(Me) = False Then Exit Sub

                ' The shared flag is set to False for the rest of this operation and is not set
                ' back by this method.
                X_Faturar_Automaticamente = False

                ' Each stage writes its name to the main form's status bar before its SQL runs, so
                ' a failure leaves the text of the stage that was in progress.
                frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Cabeçalho."
                ' DoEvents lets the status bar repaint, because the SQL calls that follow block
                ' the UI thread.
                Application.DoEvents()


                ' CD_LANCAMENTO is missing from the column list, so the new header row gets its
                ' key from the table, and Busca_Identity reads it back next. Most columns copy
                ' straight across. CD_STATUS and CD_ORIGEM_DADOS are fixed to 1, both user columns
                ' take Codigo_Usuario, and DT_EMISSAO and DT_SAIDA take the login date as a quoted
                ' yyMMdd string. The two registration dates take GETDATE(). Columns left out of
                ' the list are not copied. Both lists match by position, so a new column needs an
                ' entry in the same place in each.
                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO " & _
                                           "(CD_EMPRESA, " & _
                                           "CD_FILIAL, " & _
                                           "CD_CLIENTE, " & _
                                           "CD_SERIE, " & _
                                           "CD_TRANSPORTADOR, " & _
                                           "CD_CARTEIRA, " & _
                                           "CD_FORMA_PAGAMENTO, " & _
                                           "PR_DESCONTO_FINANCEIRO, " & _
                                           "CD_FRETE, " & _
                                           "CD_STATUS, " & _
                                           "CD_VENDEDOR, " & _
                                           "    CD_USUARIO, " & _
                                           "    CD_USUARIOAT, " & _
                                           "DS_LOCAL_EMBARQUE_EXPORTACAO, " & _
                                           "DS_UF_EMBARQUE_EXPORTACAO, " & _
                                           " DT_EMISSAO, " & _
                                           " DT_SAIDA, " & _
                                           "DS_ESPECIE, " & _
                                           "DS_MARCA, " & _
                                           "DS_OBS, " & _
                                           "    DT_CADASTRO, " & _
                                           "    DT_ATUALIZACAO, " & _
                                           "NR_PLACA, " & _
                                           "NR_QUANTIDADE, " & _
                                           "NR_PESO_BRUTO, " & _
                                           "NR_PESO_LIQUIDO, " & _
                                           "NR_ITENS, " & _
                                           "VL_FRETE, " & _
                                           "VL_SEGURO, " & _
                                           "VL_OUTRAS, " & _
                                           "VL_DESCONTO, " & _
                                           "CD_VEICULO, " & _
                                           "NR_FINALIDADE_NFE, " & _
                                           "NR_TIPO_NFE, " & _
                                           "CD_SINTEGRA, " & _
                                           "CD_SERIE_NF, " & _
                                           "VL_FRETE_FOB, " & _
                                           "CD_TRANSPORTADOR_REDESPACHO, " & _
                                           "NR_IE_ST, " & _
                                           "CD_ORIGEM_DADOS, " & _
                                           "VL_ICMS_TOTAL_FCP_UF_DEST, " & _
                                           "VL_ICMS_TOTAL_UF_DEST, " & _
                                           "VL_ICMS_TOTAL_UF_REMET, " & _
                                           "NR_IND_PRES, " & _
                                           "NR_DESTINO_OPERACAO, " & _
                                           "VL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_CBS, " & _
                                           "AL_IBS_MUNICIPAL_REGULAR, " & _
                                           "VL_IBS_MUNICIPAL_REGULAR, " & _
                                           "AL_IBS_ESTADUAL_REGULAR, " & _
                                           "VL_IBS_ESTADUAL_REGULAR, " & _
                                           "AL_CBS_REGULAR, " & _
                                           "VL_CBS_REGULAR)" & _
                                           "SELECT                                                                                                                                " & _
                                           "CD_EMPRESA, " & _
                                           "CD_FILIAL, " & _
                                           "CD_CLIENTE, " & _
                                           "CD_SERIE, " & _
                                           "CD_TRANSPORTADOR, " & _
                                           "CD_CARTEIRA, " & _
                                           "CD_FORMA_PAGAMENTO, " & _
                                           "PR_DESCONTO_FINANCEIRO, " & _
                                           "CD_FRETE, " & _
                                          "1, " & _
                                           "CD_VENDEDOR, " & _
                                           "" & Codigo_Usuario & ", " & _
                                           "" & Codigo_Usuario & ", " & _
                                           "DS_LOCAL_EMBARQUE_EXPORTACAO, " & _
                                           "DS_UF_EMBARQUE_EXPORTACAO, " & _
                                           "'" & Format(CDate(Dt_Servidor_Login), "yyMMdd") & "', " & _
                                           "'" & Format(CDate(Dt_Servidor_Login), "yyMMdd") & "', " & _
                                           "DS_ESPECIE, " & _
                                           "DS_MARCA, " & _
                                           "DS_OBS, " & _
                                           "GETDATE(), " & _
                                           "GETDATE(), " & _
                                           "NR_PLACA, " & _
                                           "NR_QUANTIDADE, " & _
                                           "NR_PESO_BRUTO, " & _
                                           "NR_PESO_LIQUIDO, " & _
                                           "NR_ITENS, " & _
                                           "VL_FRETE, " & _
                                           "VL_SEGURO, " & _
                                           "VL_OUTRAS, " & _
                                           "VL_DESCONTO, " & _
                                           "CD_VEICULO, " & _
                                           "NR_FINALIDADE_NFE, " & _
                                           "NR_TIPO_NFE, " & _
                                           "CD_SINTEGRA, " & _
                                           "CD_SERIE_NF, " & _
                                           "VL_FRETE_FOB, " & _
                                           "CD_TRANSPORTADOR_REDESPACHO, " & _
                                           "NR_IE_ST, " & _
                                           "1, " & _
                                           "VL_ICMS_TOTAL_FCP_UF_DEST, " & _
                                           "VL_ICMS_TOTAL_UF_DEST, " & _
                                           "VL_ICMS_TOTAL_UF_REMET, " & _
                                           "NR_IND_PRES, " & _
                                           "NR_DESTINO_OPERACAO, " & _
                                          "VL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_CBS, " & _
                                           "AL_IBS_MUNICIPAL_REGULAR, " & _
                                           "VL_IBS_MUNICIPAL_REGULAR, " & _
                                           "AL_IBS_ESTADUAL_REGULAR, " & _
                                           "VL_IBS_ESTADUAL_REGULAR, " & _
                                           "AL_CBS_REGULAR, " & _
                                           "VL_CBS_REGULAR " & _
                                           "FROM DBO.TBL_NOTAS_FATURAMENTO " & _
                                           "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")", , -1)

                ' The read happens right after the header insert and before any other insert. The
                ' returned key replaces the source key in every child copy below; for example,
                ' copying note 120 into new note 457 makes each child statement select rows of 120
                ' and write them with 457.
                Codigo_Pesquisado = Busca_Identity("TBL_NOTAS_FATURAMENTO")

                ' The new header is stamped at once and stamped again after Transacao_Finalizar,
                ' once the stored procedures below have run on the new note.
                GravarMD5("CD_LANCAMENTO = " & Codigo_Pesquisado & "", "TBL_NOTAS_FATURAMENTO", "")

                ' One recordset is reused to list the source products and then the source
                ' services.
                Dim Rst1 As New ADODB.Recordset
                Rst1.ActiveConnection = ConexaoBd.CnBanco
                ' CursorLocation 3 is ADO's client-side cursor, which gives RecordCount a real
                ' count; the If tests below depend on that count.
                Rst1.CursorLocation = 3

                frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Produtos."
                Application.DoEvents()

                With Rst1
                    ' State 1 means open, so a recordset left open is closed before it is reopened
                    ' with a new query.
                    If .State = 1 Then .Close()
                    ' This listing of the source note's items is used only to walk each CD_ITEM;
                    ' the column values are copied by the INSERT…SELECT, not read from this
                    ' recordset.
                    Dim Sql As String = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & lbl_Cod.Text

                    ' Abrir_RecordSet also receives the method and form names along with the
                    ' recordset and the query text.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst1, Sql)
                    ' The query text is not needed once the recordset is open.
                    Sql = String.Empty

                    ' A note with no products skips the loop, the items MD5 stamp and
                    ' Verifica_Regra_Impostos in this stage.
                    If .RecordCount > 0 Then
                        ' One INSERT is issued for each source item row, in the order the
                        ' recordset returns them.
                        While .EOF = False
                            ' Each statement copies one item, filtered by the source key and the
                            ' current CD_ITEM, and writes Codigo_Pesquisado as CD_LANCAMENTO while
                            ' keeping CD_ITEM. Copying item 3 of note 120 into note 457 therefore
                            ' writes the row (457, 3, …), so item numbers match between the two
                            ' notes. The user columns take Codigo_Usuario and the registration
                            ' dates take GETDATE(). All tax values are copied as they are and
                            ' recalculated after Transacao_Finalizar. The column lists match by
                            ' position.
                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS " & _
                                                      "(CD_LANCAMENTO, " & _
                                                      "        CD_ITEM, " & _
                                                       "CD_MATERIAL, " & _
                                                      "  CD_CME, " & _
                                                       "CD_VENDEDOR, " & _
                                                      "    CD_USUARIO, " & _
                                                      "    CD_USUARIOAT, " & _
                                                       "DS_MATERIAL, " & _
                                                       "DS_UNIDADE," & _
                                                       "DS_SITTRIBUTARIA, " & _
                                                       "DS_NATUREZA, " & _
                                                       "DS_CFOP, " & _
                                                       "DS_CME, " & _
                                                       "NR_QUANTIDADE, " & _
                                                       "VL_UNITARIO, " & _
                                                       "VL_TOTAL, " & _
                                                        "Al_ICMS, " & _
                                                        "Al_ICMS_SUBST, " & _
                                                        "AL_MARGEM_SUBST, " & _
                                                        "AL_IPI, " & _
                                                        "AL_PIS, " & _
                                                        "AL_COFINS, " & _
                                                       "PR_REDUCAO, " & _
                                                       "PR_COMISSAO, " & _
                                                       "PR_DESCONTO, " & _
                                                       "VL_BASE_ICMS, " & _
                                                       "VL_BASE_ICMS_SUBST, " & _
                                                       "VL_ICMS, " & _
                                                       "VL_ICMS_SUBST, " & _
                                                       "VL_BASE_IPI, " & _
                                                        "Vl_IPI, " & _
                                                        "Vl_PIS, " & _
                                                        "Vl_COFINS, " & _
                                                       "VL_COMISSAO, " & _
                                                       "VL_DESCONTO_ITEM, " & _
                                                       "VL_FRETE, " & _
                                                       "VL_SEGURO, " & _
                                                       "VL_OUTRAS, " & _
                                                       "VL_DESCONTO_RATEADO, " & _
                                           "    DT_CADASTRO, " & _
                                           "    DT_ATUALIZACAO, " & _
                                                       "VL_PRE_EMPREGO, " & _
                                                       "CD_LOTE, " & _
                                                       "VL_ROYLATIE, " & _
                                                       "NR_CERTIFICADO, " & _
                                                       "DS_UF_CERTIFICADO, " & _
                                                       "DS_INFO_ADICIONAL_NFE, " & _
                                                       "DS_MOTIVO_VL_UNITARIO, " & _
                                                       "CD_CONTA_CTB, " & _
                                                       "CD_TIPO_EMBALAGEM, " & _
                                                       "VL_BASE_CREDITO_ICMS_ST_RETIDO, " & _
                                                       "VL_CREDITO_ICMS_ST_RETIDO, " & _
                                                       "VL_BC_ICMS_UF_DEST, " & _
                                                       "PR_ICMS_FCP_UF_DEST, " & _
                                                       "PR_ICMS_INTERNA_UF_DEST, " & _
                                                       "PR_ICMS_INTEREST_UFS_ENVOL, " & _
                                                       "PR_ICMS_PARTILHA, " & _
                                                       "VL_ICMS_RELATIVO_FCP_UF_DEST, " & _
                                                       "VL_ICMS_UF_DEST, VL_ICMS_UF_REMET, " & _
                                                       "AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL,AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL,AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS, " & _
                                                        "AL_IBS_MUNICIPAL_REGULAR, " & _
                                                        "VL_IBS_MUNICIPAL_REGULAR, " & _
                                                        "AL_IBS_ESTADUAL_REGULAR, " & _
                                                        "VL_IBS_ESTADUAL_REGULAR, " & _
                                                        "AL_CBS_REGULAR, " & _
                                                        "VL_CBS_REGULAR " & _
                                                       ")" & _
                                                       "SELECT " & _
                                                       "  " & Codigo_Pesquisado & ", " & _
                                                       "CD_ITEM, " & _
                                                       "CD_MATERIAL, " & _
                                                       "CD_CME, " & _
                                                       "CD_VENDEDOR, " & _
                                                       "" & Codigo_Usuario & ", " & _
                                                       "" & Codigo_Usuario & ", " & _
                                                       "DS_MATERIAL, " & _
                                                       "DS_UNIDADE," & _
                                                       "DS_SITTRIBUTARIA, " & _
                                                       "DS_NATUREZA, " & _
                                                       "DS_CFOP, " & _
                                                       "DS_CME, " & _
                                                       "NR_QUANTIDADE, " & _
                                                       "VL_UNITARIO, " & _
                                                       "VL_TOTAL, " & _
                                                        "Al_ICMS, " & _
                                                        "Al_ICMS_SUBST, " & _
                                                        "AL_MARGEM_SUBST, " & _
                                                        "AL_IPI, " & _
                                                        "AL_PIS, " & _
                                                        "AL_COFINS, " & _
                                                       "PR_REDUCAO, " & _
                                                       "PR_COMISSAO, " & _
                                                       "PR_DESCONTO, " & _
                                                       "VL_BASE_ICMS, " & _
                                                       "VL_BASE_ICMS_SUBST, " & _
                                                       "VL_ICMS, " & _
                                                       "VL_ICMS_SUBST, " & _
                                                       "VL_BASE_IPI, " & _
                                                        "Vl_IPI, " & _
                                                        "Vl_PIS, " & _
                                                        "Vl_COFINS, " & _
                                                       "VL_COMISSAO, " & _
                                                       "VL_DESCONTO_ITEM, " & _
                                                       "VL_FRETE, " & _
                                                       "VL_SEGURO, " & _
                                                       "VL_OUTRAS, " & _
                                                       "VL_DESCONTO_RATEADO, " & _
                                           "GETDATE(), " & _
                                           "GETDATE(), " & _
                                                       "VL_PRE_EMPREGO, " & _
                                                       "CD_LOTE, " & _
                                                       "VL_ROYLATIE, " & _
                                                       "NR_CERTIFICADO, " & _
                                                       "DS_UF_CERTIFICADO, " & _
                                                       "DS_INFO_ADICIONAL_NFE, " & _
                                                       "DS_MOTIVO_VL_UNITARIO, " & _
                                                       "CD_CONTA_CTB, " & _
                                                       "CD_TIPO_EMBALAGEM, " & _
                                                       "VL_BASE_CREDITO_ICMS_ST_RETIDO, " & _
                                                       "VL_CREDITO_ICMS_ST_RETIDO, " & _
                                                       "VL_BC_ICMS_UF_DEST, " & _
                                                       "PR_ICMS_FCP_UF_DEST, " & _
                                                       "PR_ICMS_INTERNA_UF_DEST, " & _
                                                       "PR_ICMS_INTEREST_UFS_ENVOL, " & _
                                                       "PR_ICMS_PARTILHA, " & _
                                                       "VL_ICMS_RELATIVO_FCP_UF_DEST, " & _
                                                       "VL_ICMS_UF_DEST, VL_ICMS_UF_REMET, " & _
                                                       "AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL,AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL,AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS, " & _
                                                           "AL_IBS_MUNICIPAL_REGULAR, " & _
                                                           "VL_IBS_MUNICIPAL_REGULAR, " & _
                                                           "AL_IBS_ESTADUAL_REGULAR, " & _
                                                           "VL_IBS_ESTADUAL_REGULAR, " & _
                                                           "AL_CBS_REGULAR, " & _
                                                           "VL_CBS_REGULAR " & _
                                                       "FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS " & _
                                                       "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ") AND " & _
                                                       "(CD_ITEM = " & .Fields("CD_ITEM").Value & ")", , -1)

                            ' Without MoveNext, EOF would never turn True and the same item would
                            ' be inserted again and again.
                            .MoveNext()
                        End While

                        ' The new note's items are stamped once, after all of them are inserted,
                        ' and stamped again at the end after their taxes are recalculated.
                        GravarMD5("CD_LANCAMENTO = " & Codigo_Pesquisado & "", "TBL_NOTAS_FATURAMENTO_ITENS", "")
                        ' Runs once for the whole new note, with the same last argument 1 that is
                        ' used for the recalculation after Transacao_Finalizar.
                        Funcoes.Verifica_Regra_Impostos(Me, Codigo_Pesquisado, 1)

                    End If

                End With

                ' The services stage follows the products stage on the same recordset.
                frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Serviços."
                Application.DoEvents()

                ' The recordset still holds the product listing here, so the State test closes it
                ' before it is reused.
                With Rst1
                    If .State = 1 Then .Close()
                    ' Lists the source note's services only to walk each CD_ITEM and to read the
                    ' codes passed to the tax procedure.
                    Dim Sql As String = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = " & lbl_Cod.Text

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst1, Sql)
                    Sql = String.Empty

                    ' A note with no services skips the loop and both procedures after it; its
                    ' totals are still calculated once near the end.
                    If .RecordCount > 0 Then
                        ' For each service row, the copy, the tax procedure, the base-rule call
                        ' and the optional IRRF reprocessing run in that order before moving on.
                        While .EOF = False
                            ' Copies one service row by source key and CD_ITEM into the new note,
                            ' keeping CD_ITEM. User columns take Codigo_Usuario and registration
                            ' dates take GETDATE(). Tax and retention values are copied first and
                            ' then recalculated by the procedure that follows. The column lists
                            ' match by position, as in the item copy.
                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " & _
                                                      "(CD_LANCAMENTO, " & _
                                                      "        CD_ITEM, " & _
                                                      "  CD_CME, " & _
                                                       "CD_SERVICO, " & _
                                                       "CD_VENDEDOR, " & _
                                                      "    CD_USUARIO, " & _
                                                      "    CD_USUARIOAT, " & _
                                                       "DS_CME, " & _
                                                       "DS_SERVICO, " & _
                                                       "DS_UNIDADE, " & _
                                                       "DS_NATUREZA, " & _
                                                       "DS_CFOP, " & _
                                                       "NR_QUANTIDADE, " & _
                                                       "VL_UNITARIO, " & _
                                                       "VL_TOTAL, " & _
                                                       "VL_BASE_ISS, " & _
                                                       "AL_ISS, " & _
                                                        "AL_PIS, " & _
                                                        "AL_COFINS, " & _
                                                        "VL_ISS, " & _
                                                        "VL_PIS, " & _
                                                        "VL_COFINS, " & _
                                                       "VL_COMISSAO, " & _
                                                       "PR_COMISSAO, " & _
                                                       "VL_INSS, " & _
                                                       "VL_ISS_RETIDO, " & _
                                                       "VL_IRRF, " & _
                                           "    DT_CADASTRO, " & _
                                           "    DT_ATUALIZACAO, " & _
                                                       "DS_INFO_ADICIONAL_NFE, " & _
                                                       "AL_IRRF, " & _
                                                       "AL_INSS, " & _
                                                       "AL_CSLL, " & _
                                                       "VL_CSLL, " & _
                                                       "VL_INSS_RETIDO, " & _
                                                       "VL_CSLL_RETIDO, " & _
                                                       "VL_PIS_RETIDO, " & _
                                                       "VL_COFINS_RETIDO, " & _
                                                       "VL_IRRF_RETIDO, " & _
                                                       "VL_BASE_PIS, " & _
                                                       "VL_BASE_COFINS, " & _
                                                       "VL_BASE_IRRF, " & _
                                                       "VL_BASE_CSLL, " & _
                                                       "VL_BASE_INSS, " & _
                                                       "PR_DESCONTO_ITEM, " & _
                                                       "VL_DESCONTO_ITEM, " & _
                                                        "AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL,AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL,AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS " & _
                                                       ")" & _
                                                       "SELECT " & _
                                                       "   " & Codigo_Pesquisado & ", " & _
                                                       "CD_ITEM, " & _
                                                       "CD_CME, " & _
                                                       "CD_SERVICO, " & _
                                                       "CD_VENDEDOR, " & _
                                                       "" & Codigo_Usuario & ", " & _
                                                       "" & Codigo_Usuario & ", " & _
                                                       "DS_CME, " & _
                                                       "DS_SERVICO, " & _
                                                       "DS_UNIDADE, " & _
                                                       "DS_NATUREZA, " & _
                                                       "DS_CFOP, " & _
                                                       "NR_QUANTIDADE, " & _
                                                       "VL_UNITARIO, " & _
                                                       "VL_TOTAL, " & _
                                                       "VL_BASE_ISS, " & _
                                                       "AL_ISS, " & _
                                                        "AL_PIS, " & _
                                                        "AL_COFINS, " & _
                                                        "VL_ISS, " & _
                                                        "VL_PIS, " & _
                                                        "VL_COFINS, " & _
                                                       "VL_COMISSAO, " & _
                                                       "PR_COMISSAO, " & _
                                                       "VL_INSS, " & _
                                                       "VL_ISS_RETIDO, " & _
                                                       "VL_IRRF, " & _
                                           "GETDATE(), " & _
                                           "GETDATE(), " & _
                                                       "DS_INFO_ADICIONAL_NFE, " & _
                                                       "AL_IRRF, " & _
                                                       "AL_INSS, " & _
                                                       "AL_CSLL, " & _
                                                       "VL_CSLL, " & _
                                                       "VL_INSS_RETIDO, " & _
                                                       "VL_CSLL_RETIDO, " & _
                                                       "VL_PIS_RETIDO, " & _
                                                       "VL_COFINS_RETIDO, " & _
                                                       "VL_IRRF_RETIDO, " & _
                                                       "VL_BASE_PIS, " & _
                                                       "VL_BASE_COFINS, " & _
                                                       "VL_BASE_IRRF, " & _
                                                       "VL_BASE_CSLL, " & _
                                                       "VL_BASE_INSS, " & _
                                                       "PR_DESCONTO_ITEM, " & _
                                                       "VL_DESCONTO_ITEM, " & _
                                                       "AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL,AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL,AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS  " & _
                                                       "FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " & _
                                                       "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ") AND " & _
                                                       "(CD_ITEM = " & .Fields("CD_ITEM").Value & ")", , -1)

                            ' Receives the new note key plus CD_ITEM, CD_CME and CD_SERVICO read
                            ' from the source row. The copy keeps all three values, so they
                            ' identify the row just inserted, and this call must stay after that
                            ' insert. This Execute passes no options argument, unlike the others.
                            ConexaoBd.CnBanco.Execute("    EXEC SP_CALCULA_IMPOSTOS_NOTAS_FATURAMENTO_SERVICOS " & Codigo_Pesquisado & "," & .Fields("CD_ITEM").Value & "," & .Fields("CD_CME").Value & "," & .Fields("CD_SERVICO").Value)

                            ' Both the new key and the item code are passed as strings, and the
                            ' call runs after the tax procedure for the same service.
                            Call Funcoes.Get_Regra_Base_Calculo_Impostos_Servicos(CStr(Codigo_Pesquisado), CStr(.Fields("CD_ITEM").Value))

                            ' When the shared flag is set, the retained IRRF of the whole new note
                            ' is reprocessed once for each service row rather than once after the
                            ' loop.
                            If X_Reprocessar_IRRF_NF = True Then
                                Call Reprocessar_IRRF_Retido(Codigo_Pesquisado)
                            End If

                            ' Advances to the next source service; the loop ends when EOF turns
                            ' True.
                            .MoveNext()
                        End While


                        ' The note total is calculated before the retained taxes are apportioned,
                        ' once, after all services are copied and calculated.
                        ConexaoBd.CnBanco.Execute("    EXEC SP_TOTAL_NOTAS_FATURAMENTO " & Codigo_Pesquisado & "", , -1)
                        ConexaoBd.CnBanco.Execute("    EXEC SP_RATEIO_IMPOSTO_RETIDO_NOTAS_FATURAMENTO " & Codigo_Pesquisado & "", , -1)

                    End If
                End With

                ' Commissions are copied after items and services, whatever the earlier stages
                ' found.
                frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Comissões Agrupada."
                Application.DoEvents()
                ' All commission rows of the source note are copied in one statement, with no
                ' per-row loop. CD_ITEM_VENDA and CD_ITEM are kept, so each row still refers to
                ' the item number used in the new note. A source note without commissions inserts
                ' nothing here.
                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES " & _
                                          "(CD_LANCAMENTO, " & _
                                          "        CD_ITEM_VENDA, " & _
                                          "  CD_ITEM, " & _
                                          "CD_VENDEDOR, " & _
                                          "    CD_USUARIO, " & _
                                          "    CD_USUARIOAT, " & _
                                          "    DT_CADASTRO, " & _
                                          "    DT_ATUALIZACAO, " & _
                                          "PR_COMISSAO" & _
                                          ")" & _
                                          "SELECT " & _
                                          "  " & Codigo_Pesquisado & ", " & _
                                          "CD_ITEM_VENDA, " & _
                                          "CD_ITEM, " & _
                                          "CD_VENDEDOR, " & _
                                          "" & Codigo_Usuario & ", " & _
                                          "" & Codigo_Usuario & ", " & _
                                          "GETDATE(), " & _
                                          "GETDATE(), " & _
                                          "PR_COMISSAO" & _
                                          " FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES " & _
                                          "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")", , -1)

                ' The question is asked only when Busca_Count finds messages on the source note.
                If Busca_Count("TBL_NOTAS_FATURAMENTO_MENSAGENS", "CD_LANCAMENTO = " & lbl_Cod.Text) > 0 Then
                    ' DefaultButton2 makes No the default answer, so pressing Enter skips the
                    ' messages. The prompt appears while the transaction is still open.
                    If MsgBox("Copiar Mensagens Padronizadas?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Mensagens."
                        Application.DoEvents()
                        ' Only the message code and text are copied, under the new key; this table
                        ' gets no user or date columns here.
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_MENSAGENS " & _
                                                  "(CD_LANCAMENTO,        CD_MENSAGEM, DS_MENSAGEM)" & _
                                                  "SELECT " & _
                                                  " " & Codigo_Pesquisado & ", " & _
                                                  "CD_MENSAGEM, " & _
                                                  "DS_MENSAGEM" & _
                                                  " FROM DBO.TBL_NOTAS_FATURAMENTO_MENSAGENS " & _
                                                  "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")", , -1)
                    End If
                End If

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais."
                Application.DoEvents()
                ' Totals run whether or not the note had products or services. For a note with
                ' services this is the second run, after the commission and message copies.
                ConexaoBd.CnBanco.Execute("SP_TOTAL_NOTAS_FATURAMENTO " & Codigo_Pesquisado, , -1)

                ' The recordset is closed and released before the transaction ends; a fresh one is
                ' built for the recalculation.
                Rst1.Close()
                Rst1 = Nothing

                ' When Transacao_Finalizar returns False, the method leaves without an exception.
                ' The MD5 stamps, the recalculation, the success message and Localizar are then
                ' skipped, and the Catch does not run.
                If Transacao_Finalizar(Me) = False Then Exit Sub

                ' Re-stamps the header after the totals procedures have changed the new note.
                GravarMD5("CD_LANCAMENTO = " & Codigo_Pesquisado & "", "TBL_NOTAS_FATURAMENTO", "")


                Rst1 = Nothing
                ' The new recordset uses the same connection and client-side cursor as before, so
                ' RecordCount again drives the If test.
                Rst1 = New ADODB.Recordset
                Rst1.ActiveConnection = ConexaoBd.CnBanco
                Rst1.CursorLocation = 3

                'ATUALIZA OS IMPOSTOS DOS ITENS
                With Rst1
                    If .State = 1 Then .Close()
                    ' This query reads the new note's items by Codigo_Pesquisado instead of the
                    ' source note's.
                    Dim Sql As String = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo_Pesquisado
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst1, Sql)
                    Sql = String.Empty

                    ' A new note without items skips both the per-item recalculation and the rule
                    ' check.
                    If .RecordCount > 0 Then
                        While .EOF = False
                            ' Recalculates the taxes of each copied item, passing the new key as a
                            ' string and the item code as read from the field, with the same last
                            ' argument 1.
                            Funcoes.Regra_Calculo_Impostos(Me, CStr(Codigo_Pesquisado), .Fields("CD_ITEM").Value, 1)
                            .MoveNext()
                        End While
                        ' The rule check runs once after every item has been recalculated.
                        Funcoes.Verifica_Regra_Impostos(Me, Codigo_Pesquisado, 1)
                    End If
                End With

                ' The items stamp runs even when the note had no items.
                Call GravarMD5("CD_LANCAMENTO = " & Codigo_Pesquisado & " ", "TBL_NOTAS_FATURAMENTO_ITENS", "")

                ' The success message is shown before the form reloads.
                MsgBox("Cópia Efetuada com Sucesso!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                ' Codigo_Pesquisado holds the new note's key when the form reloads.
                Call Localizar()

                ' The status text is reset only on this success path; early returns and errors
                ' leave the previous text in place.
                frm_Principal.st_Status.Text = "Pronto."

            End If

        Catch ex As Exception
                ' Any exception raised by Transacao_Cancelar is swallowed, so the exception that
                ' reached this Catch is still the one reported.
                Try
                    Call Transacao_Cancelar(Me)
                Catch

                End Try

                ' The error text passed on is the exception message followed by the name of this
                ' method.
                Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
