' Two export routines on a Windows Forms form refresh database tables through the shared ADODB
' connection CnBanco. Gerar_BLUELYNX_DOWNLOAD_MOBILE walks the checked items of ckd_Opcoes. For
' each checked index from 0 to 5 it empties one SGV_ table and refills it from the matching
' SEL_SGV_ view, with company 6 and unit 1 fixed. Gerar_Estoque_Diario_BASF deletes the
' TMP_BASF_PRODUCTSTOCK rows for the branch typed in txt_Filial, then calls
' VerificaMovimentacaoBasf once per material whose brand contains BASF. Both wrap their work in
' Loading_Inicia/Loading_Fim, show progress in St_Status, and pass any exception to Trata_Erros
' with the method name.
Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The item's position, not its caption, picks the table, so reordering the items in ckd_Opcoes
    ''' changes which table each one refreshes. Each step runs its delete and its insert as two
    ''' separate statements. If an insert fails, that table stays empty and the Catch skips every
    ''' checked item after it.
    ''' </summary>
    Private Sub Gerar_BLUELYNX_DOWNLOAD_MOBILE()
        Try

            ' Example: with items 0 and 5 checked, SGV_CANAL and then SGV_TAB_PRECO are rebuilt in
            ' that order. Unchecked items are skipped, and an index above 5 matches no Case and
            ' does nothing.
            For i As Integer = 0 To ckd_Opcoes.Items.Count - 1
                If ckd_Opcoes.GetItemChecked(i) Then
                    Select Case i

                        Case 0 'Canal
                            Loading_Inicia()
                            St_Status.Text = "Aguarde... Limpando SGV_CANAL."
                            ' DoEvents lets the form repaint the new status text before the
                            ' blocking Execute call holds the UI thread.
                            Application.DoEvents()
                            ' The DELETE has no WHERE, so it removes the rows of every LOGIN. The
                            ' insert below must therefore bring back the full set.
                            CnBanco.Execute("DELETE FROM DBO.SGV_CANAL")
                            St_Status.Text = "Aguarde... Inserindo dados na SGV CANAL."
                            Application.DoEvents()

                            ' The literals 6 and 1 fill CD_EMPRESA and CD_UNIDADE on every row.
                            ' ISNULL turns a missing channel code or type into 0.
                            ' LEFT(RTRIM(x),60) drops trailing spaces and then cuts the text, so a
                            ' 75-character description keeps only its first 60 characters.
                            CnBanco.Execute("INSERT INTO SGV_CANAL (CD_EMPRESA, CD_UNIDADE, LOGIN, CD_CANAL,                          DESCR_CANAL,                    CD_TP_CANAL) " &
                                            "SELECT           6,          1, LOGIN, ISNULL(CD_CANAL, 0), (LEFT(RTRIM(DESCR_CANAL), 60)), ISNULL(CD_TP_CANAL, 0) FROM  DBO.SEL_SGV_CANAL ")
                            Loading_Fim()
                            St_Status.Text = "Pronto."
                            Application.DoEvents()
                        Case 1 'Categoria Produto
                            Loading_Inicia()
                            St_Status.Text = "Aguarde... Limpando SGV_CATEGORIA_PROD."
                            Application.DoEvents()
                            CnBanco.Execute("DELETE FROM DBO.SGV_CATEGORIA_PROD ")
                            St_Status.Text = "Aguarde... Inserindo dados na SGV CATEGORIA PROD  ."
                            Application.DoEvents()

                            ' CD_CATEGORIA is cut to 5 characters. Two source codes that share
                            ' their first 5 characters become the same value here, and the product
                            ' insert applies the same cut.
                            CnBanco.Execute("INSERT INTO SGV_CATEGORIA_PROD (CD_EMPRESA , CD_UNIDADE, LOGIN, CD_CATEGORIA,                   DESCR_CATEGORIA) " &
                                            "SELECT                     6,          1, LOGIN, (LEFT(RTRIM(CD_CATEGORIA), 5)), (LEFT(RTRIM(DESCR_CATEGORIA), 60)) " &
                                            "FROM DBO.SEL_SGV_CATEGORIA_PROD  ")
                            Loading_Fim()
                            St_Status.Text = "Pronto."
                            Application.DoEvents()

                        Case 2 'Cliente
                            Loading_Inicia()
                            St_Status.Text = "Aguarde... Limpando SGV CLIENTE."
                            Application.DoEvents()
                            CnBanco.Execute("DELETE FROM DBO.SGV_CLIENTE ")
                            St_Status.Text = "Aguarde... Inserindo dados na SGV_CLIENTE."
                            Application.DoEvents()

                            ' INSERT ... SELECT maps columns by position, not by name, so both
                            ' lists must stay in the same order when a column is added or removed.
                            ' Only the text fields are trimmed and cut: phones and CD_CLIE to 20
                            ' characters, e-mails to 60, NRO_CLIENTE to 7, OBS_CLIE to 300.
                            CnBanco.Execute("INSERT INTO SGV_CLIENTE (CD_EMPRESA, CD_UNIDADE, IDENT_CLIE, TP_CLIE, NOME_CLIE, ENDER_CLIE, BAIRRO_CLIE, CIDADE_CLIE, " &
                                            "CEP_CLIE, ESTADO_CLIE, INSCR_CLIE, CD_CANAL_CLIE, CD_TABPRECO_CLIE, VLR_DCACUMUL_CLIE, COND_PAGA_CLIE, CLIE_POSITIVADO, " &
                                            "PEDIDO_CLIE, STATUS, LIMITE_CRED_TOT_CLIE, LIMITE_CRED_DISP_CLIE, REGRA_CLIE, FONE_CLIE,                    EMAIL_1,                    " &
                                            "EMAIL_2,                    TITULO_ATRASO_CLIE, NRO_CLIENTE,                   COMPL_CLIENTE,                    DIAS_ULT_COMPRA, " &
                                            "PERC_DESC, PERC_COMISS, DIA_ENTREGA_SEG, DIA_ENTREGA_TER, DIA_ENTREGA_QUA, DIA_ENTREGA_QUI, DIA_ENTREGA_SEX, " &
                                            "DIA_ENTREGA_SAB, DIA_ENTREGA_DOM, CD_CLIE,                    COD_REPRES, COND_PAGA_MEDIA, FONE_CLIE_2,                    " &
                                            "TP_PAGTO, VLR_MINIMO_PED, CD_UNIDADE_CLIE, LOGIN, OBS_CLIE)  " &
                                            "SELECT             6,          1, IDENT_CLIE, TP_CLIE, NOME_CLIE, ENDER_CLIE, BAIRRO_CLIE, CIDADE_CLIE, " &
                                            "CEP_CLIE, ESTADO_CLIE, INSCR_CLIE, CD_CANAL_CLIE, CD_TABPRECO_CLIE, VLR_DCACUMUL_CLIE, COND_PAGA_CLIE, CLIE_POSITIVADO, " &
                                            "PEDIDO_CLIE, STATUS, LIMITE_CRED_TOT_CLIE, LIMITE_CRED_DISP_CLIE, REGRA_CLIE, (LEFT(RTRIM(FONE_CLIE), 20)), (LEFT(RTRIM(EMAIL_1), 60)), " &
                                            "(LEFT(RTRIM(EMAIL_2), 60)), TITULO_ATRASO_CLIE, (LEFT(RTRIM(NRO_CLIENTE), 7)), (LEFT(RTRIM(COMPL_CLIENTE), 20)), DIAS_ULT_COMPRA, " &
                                            "PERC_DESC, PERC_COMISS, DIA_ENTREGA_SEG, DIA_ENTREGA_TER, DIA_ENTREGA_QUA, DIA_ENTREGA_QUI, DIA_ENTREGA_SEX, " &
                                            "DIA_ENTREGA_SAB, DIA_ENTREGA_DOM, (LEFT(RTRIM(CD_CLIE), 20)), COD_REPRES, COND_PAGA_MEDIA, (LEFT(RTRIM(FONE_CLIE_2), 20)), " &
                                            "TP_PAGTO, VLR_MINIMO_PED, CD_UNIDADE_CLIE, LOGIN, (LEFT(RTRIM(OBS_CLIE),300)) " &
                                            "FROM  dbo.SEL_SGV_CLIENTE ")
                            Loading_Fim()
                            St_Status.Text = "Pronto."
                            Application.DoEvents()

                        Case 3 'COND_PAG
                            Loading_Inicia()
                            St_Status.Text = "Aguarde... Limpando SGV COND PAG."
                            Application.DoEvents()
                            CnBanco.Execute("DELETE FROM DBO.SGV_COND_PAG ")
                            St_Status.Text = "Aguarde... Inserindo dados na SGV_COND_PAG."
                            Application.DoEvents()
                            ' Grouping by every selected column works like DISTINCT and merges
                            ' duplicate rows from the view. The grouping uses the uncut values, so
                            ' two rows that differ only after the 30th character of DESCR_COND_PAG
                            ' are both inserted and end up identical.
                            CnBanco.Execute(" INSERT INTO SGV_COND_PAG (CD_EMPRESA, CD_UNIDADE, CD_COND_PAG, DESCR_COND_PAG, " &
                                            "                   CD_TABPRECO,                   LOGIN, NRO_DIAS, TAXA_JUROS, TP_COND_PAG, CAD_CLIE, " &
                                            "NRO_PARCELAS ) " &
                                            "SELECT			     6, 1,          CD_COND_PAG, (LEFT(RTRIM(DESCR_COND_PAG), 30)), " &
                                            "(LEFT(RTRIM(CD_TABPRECO), 4)), LOGIN, NRO_DIAS, TAXA_JUROS, TP_COND_PAG, CAD_CLIE, " &
                                            "NRO_PARCELAS " &
                                            " FROM DBO.SEL_SGV_COND_PAG " &
                                            "GROUP BY	 NRO_PARCELAS, LOGIN, CD_TABPRECO, CD_COND_PAG, DESCR_COND_PAG, NRO_DIAS, " &
                                            "TAXA_JUROS, TP_COND_PAG, CAD_CLIE")
                            Loading_Fim()
                            St_Status.Text = "Pronto."
                            Application.DoEvents()
                        Case 4 'PRODUTO_CARTEIRA
                            Loading_Inicia()
                            St_Status.Text = "Aguarde... Limpando SGV_PRODUTO_CARTEIRA."
                            Application.DoEvents()
                            CnBanco.Execute("DELETE FROM DBO.SGV_PRODUTO_CARTEIRA ")
                            St_Status.Text = "Aguarde... Inserindo dados na SGV_PRODUTO_CARTEIRA."
                            Application.DoEvents()

                            ' As with payment terms, grouping by all the columns removes exact
                            ' duplicates from the view. The cuts to 15, 60, 5, 6, 5 and 10
                            ' characters happen after grouping, so they can still create repeated
                            ' rows.
                            CnBanco.Execute(" INSERT INTO SGV_PRODUTO_CARTEIRA (CD_EMPRESA, CD_UNIDADE, LOGIN, CD_PRODUTO, " &
                                            "                   DESCR_PRODUTO, " &
                                            "                   CD_UNID_MEDIDA,                  " &
                                            " QTDE_UNID_MEDIDA, CD_EMBALAGEM,                   ESTOQUE_DIAS, STATUS, QTDE_FRACAO, CD_CATEGORIA, " &
                                            "                  QTDE_MINIMA, ARREDONDA_AUT, CD_NCM, " &
                                            "                   TP_PRODUTO, QTDE_MULTIPLA )  " &
                                            "SELECT									   6,		 1, LOGIN, (LEFT(RTRIM(CD_PRODUTO) ,15)), " &
                                            "(LEFT(RTRIM(DESCR_PRODUTO), 60)), (LEFT(RTRIM(CD_UNID_MEDIDA), 5)), QTDE_UNID_MEDIDA, (LEFT(RTRIM(CD_EMBALAGEM), 6)), " &
                                            "ESTOQUE_DIAS, STATUS, QTDE_FRACAO, (LEFT(RTRIM(CD_CATEGORIA), 5)), QTDE_MINIMA, ARREDONDA_AUT, " &
                                            "(LEFT(RTRIM(CD_NCM), 10)), TP_PRODUTO, QTDE_MULTIPLA " &
                                            "FROM dbo.SEL_SGV_PRODUTO_CARTEIRA " &
                                            "GROUP BY LOGIN, CD_PRODUTO, DESCR_PRODUTO, CD_UNID_MEDIDA, QTDE_UNID_MEDIDA, CD_EMBALAGEM, ESTOQUE_DIAS, " &
                                            "STATUS, QTDE_FRACAO, CD_CATEGORIA, QTDE_MINIMA, ARREDONDA_AUT, CD_NCM, TP_PRODUTO, QTDE_MULTIPLA ")
                            Loading_Fim()
                            St_Status.Text = "Pronto."
                            Application.DoEvents()

                        Case 5 ' TAB_PRECO
                            Loading_Inicia()
                            St_Status.Text = "Aguarde... Limpando SGV_TAB_PRECO."
                            Application.DoEvents()
                            CnBanco.Execute("DELETE FROM DBO.SGV_TAB_PRECO")
                            St_Status.Text = "Aguarde... Inserindo dados na SGV_TAB_PRECO."
                            Application.DoEvents()

                            ' There is no GROUP BY here, so every row the view returns is
                            ' inserted, duplicates included.
                            CnBanco.Execute(" INSERT INTO SGV_TAB_PRECO (CD_EMPRESA, CD_UNIDADE, LOGIN, CD_TABPRECO, " &
                                            "                  CD_PRODUTO,                    VLR_PRODUTO, TP_PRODUTO ) " &
                                            " SELECT	                          6,          1, LOGIN, (LEFT(RTRIM(CD_TABPRECO), 4)), (LEFT(RTRIM(CD_PRODUTO), 15)), VLR_PRODUTO, TP_PRODUTO FROM dbo.SEL_SGV_TAB_PRECO ")
                            Loading_Fim()
                            St_Status.Text = "Pronto."
                            Application.DoEvents()

                    End Select
                End If
            Next


        Catch Ex As Exception
            ' Loading_Fim runs here too, so the loading indicator closes even when a statement
            ' fails. St_Status keeps the last text that was set before the error.
            Loading_Fim()
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Public Sub Gerar_Estoque_Diario_BASF()
        ' The recordset is declared outside the Try so the Catch can still reach it and close it.
        Dim rsDados As New ADODB.Recordset
        Try
            Loading_Inicia()

            St_Status.Text = "Aguarde... Limpando tabela temporária."
            Application.DoEvents()
            Dim cmdLimpa As New ADODB.Command
            Dim registrosAfetados As Object = Nothing
            With cmdLimpa
                .ActiveConnection = CnBanco
                ' The ? placeholder is bound by position to the one parameter appended below. Only
                ' the typed branch's rows are removed, and other branches keep theirs.
                .CommandText = "DELETE FROM dbo.TMP_BASF_PRODUCTSTOCK WHERE CD_FILIAL = ?"
                ' The declared size follows the text length, but Math.Max keeps it at least 1 when
                ' the box is empty and Len returns 0.
                .Parameters.Append(.CreateParameter("CD_FILIAL", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(txt_Filial.Text)), txt_Filial.Text))
                .Execute(registrosAfetados)
            End With

            Dim stSql As String = String.Empty
            With rsDados
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the
                ' check below depends on; a server cursor can report -1. With a client cursor ADO
                ' also serves a static cursor even though adOpenDynamic is requested.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                ' LIKE '%BASF%' matches the text anywhere in DS_MARCA. ORDER BY makes the
                ' per-material calls run in CD_MATERIAL order.
                stSql = "SELECT * FROM dbo.SEL_MATERIAIS WHERE DS_MARCA LIKE '%BASF%' ORDER BY CD_MATERIAL"

                .Open(stSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            End With

            stSql = String.Empty

            ' When no material matches, nothing is processed, but the success message below still
            ' appears.
            If rsDados.RecordCount > 0 Then
                rsDados.MoveFirst()

                Do While rsDados.EOF = False
                    ' Materials are handled one at a time. An exception inside
                    ' VerificaMovimentacaoBasf ends the loop and skips the remaining materials,
                    ' while the branch's deleted rows stay deleted.
                    VerificaMovimentacaoBasf(rsDados.Fields("CD_MATERIAL").Value)
                    rsDados.MoveNext()
                Loop
            End If

            rsDados.Close()
            rsDados = Nothing

            ' This message is reached only when every per-material call has returned without an
            ' exception.
            MsgBox("Dados gerados com sucesso!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

            St_Status.Text = "Pronto."
            Application.DoEvents()
            Loading_Fim()
        Catch ex As Exception
            ' The Nothing check covers a failure that happens after the recordset has been
            ' released above. The state check avoids calling Close on a recordset that never
            ' opened.
            If rsDados IsNot Nothing AndAlso rsDados.State = ADODB.ObjectStateEnum.adStateOpen Then rsDados.Close()
            Loading_Fim()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

End Class
