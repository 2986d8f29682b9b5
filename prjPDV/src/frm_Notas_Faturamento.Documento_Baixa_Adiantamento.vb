' Uses a client's open advance balance to pay off the receivable installments of the invoice shown
' in the form, and reports whether that invoice has installment rows. The advance routine adds up
' the client's outgoing and incoming amounts in TBL_ENTIDADES_ADIANTAMENTOS. When the incoming
' total is larger and the user agrees, it spreads the difference over the installments of the
' invoice's receivable title. Each amount applied writes a payment row, runs the accounting
' procedure for that installment and writes an outgoing advance row, so later balance queries see
' that part of the advance as used. Both methods read the invoice code from lbl_Cod and pass
' failures to Trata_Erros instead of raising them.
Imports System.Drawing.Printing
Imports ADODB
Imports nMivorio_NFe
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresaria.DBO
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs lbl_Cod to hold the invoice code, txt_Cliente a numeric client code and txt_DtEmissao
    ''' a valid date. A conversion failure on any of them jumps to the catch block. Nothing is
    ''' written unless all of these hold: the balance is positive, X_Permitir_Baixar_Adto is set,
    ''' the invoice has a receivable title with installments, the user answers Yes and a numeric
    ''' accounting account is found. No transaction is opened here, so each INSERT and procedure
    ''' call runs as its own statement on ConexaoBd.CnBanco.
    ''' </summary>
    Private Sub Documento_Baixa_Adiantamento()
        Try

            ' Amounts are held as strings and turned into Double with CDbl at every use. The
            ' initial 0 becomes the string "0".
            Dim Vl_Adto_Saida As String = 0
            Dim Vl_Adto_Entrada As String = 0
            Dim Vl_Adto_Saldo As String = 0
            Dim VL_Baixa_Adto As String = 0
            Dim Vl_Parcela_Titulo As String = 0
            Dim Cd_Conta_Corrente As String = ""

            ' Setting the status text and calling DoEvents lets the form repaint before the
            ' queries hold the UI thread.
            frm_Principal.st_Status.Text = "Aguarde... Verificando se o Cliente Atual tem Adiantamentos."
            Application.DoEvents()

            ' Rst_Baixas_Adto serves both sum queries in turn. Rst_Parcelas_Adto holds the
            ' installments of the receivable title.
            Dim Rst_Baixas_Adto As New Recordset
            Dim Rst_Parcelas_Adto As New Recordset

            Dim Sql As String = ""

            With Rst_Baixas_Adto
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor gives a real RecordCount and allows the MoveFirst after the
                ' second sum loop.
                .CursorLocation = CursorLocationEnum.adUseClient

                ' When X_Exibir_Adiantamentos_Todas_Filiais is true, the query adds a CD_FILIAL
                ' filter for Codigo_Filial. When it is false, every branch of Codigo_Empresa is
                ' summed. The GROUP BY yields one row per outgoing current account, and the HAVING
                ' clause keeps only this client's rows flagged as client advances.
                If X_Exibir_Adiantamentos_Todas_Filiais Then
                    Sql = "SELECT ISNULL(SUM(VL_SAIDA),0) AS VL_SAIDA, CD_CONTA_CORRENTE_SAIDA FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS " &
                                                      "WHERE (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ") GROUP BY CD_CONTA_CORRENTE_SAIDA," &
                                                      " CD_ENTIDADE, X_ADTO_CLIENTE HAVING CD_ENTIDADE = " & CLng(txt_Cliente.Text) & " AND X_ADTO_CLIENTE = 1 "
                Else
                    Sql = "SELECT ISNULL(SUM(VL_SAIDA),0) AS VL_SAIDA, CD_CONTA_CORRENTE_SAIDA FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS " &
                                         "WHERE (CD_EMPRESA = " & Codigo_Empresa & ") GROUP BY CD_CONTA_CORRENTE_SAIDA," &
                                         " CD_ENTIDADE, X_ADTO_CLIENTE HAVING CD_ENTIDADE = " & CLng(txt_Cliente.Text) & " AND X_ADTO_CLIENTE = 1 "
                End If

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst_Baixas_Adto, Sql)

                Sql = String.Empty

                ' Each row is one current account, so the loop folds the per-account totals into
                ' one outgoing total. With no rows the total stays 0.
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        Vl_Adto_Saida = CDbl(Vl_Adto_Saida) + CDbl(.Fields("VL_SAIDA").Value)
                        .MoveNext()
                    Loop
                End If

                ' State 1 is adStateOpen. The recordset must be closed before it is opened again
                ' with the second query.
                If .State = 1 Then
                    .Close()
                End If

                ' Uses the same grouping and filters as the first query, but sums VL_ENTRADA
                ' instead.
                If X_Exibir_Adiantamentos_Todas_Filiais Then
                    Sql = "SELECT ISNULL(SUM(VL_ENTRADA),0) AS VL_ENTRADA, CD_CONTA_CORRENTE_SAIDA FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS " &
                                         "WHERE (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ") GROUP BY CD_CONTA_CORRENTE_SAIDA," &
                                         " CD_ENTIDADE, X_ADTO_CLIENTE HAVING CD_ENTIDADE = " & CLng(txt_Cliente.Text) & " AND X_ADTO_CLIENTE = 1"
                Else
                    Sql = "SELECT ISNULL(SUM(VL_ENTRADA),0) AS VL_ENTRADA, CD_CONTA_CORRENTE_SAIDA FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS " &
                                         "WHERE (CD_EMPRESA = " & Codigo_Empresa & ") GROUP BY CD_CONTA_CORRENTE_SAIDA," &
                                         " CD_ENTIDADE, X_ADTO_CLIENTE HAVING CD_ENTIDADE = " & CLng(txt_Cliente.Text) & " AND X_ADTO_CLIENTE = 1"
                End If

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst_Baixas_Adto, Sql)

                Sql = String.Empty

                If .RecordCount > 0 Then
                    Do While Not .EOF
                        Vl_Adto_Entrada = CDbl(Vl_Adto_Entrada) + CDbl(.Fields("VL_ENTRADA").Value)
                        .MoveNext()
                    Loop
                    ' MoveFirst returns to the first row, whose CD_CONTA_CORRENTE_SAIDA is read
                    ' later as the account for every payment.
                    .MoveFirst()
                End If

                ' Example: incoming 1500 and outgoing 300.50 give 1199.50. Format with "Standard"
                ' turns this into text with two decimals and the culture's separators, and that
                ' text is what the user sees in the question.
                Vl_Adto_Saldo = CDbl(Vl_Adto_Entrada) - CDbl(Vl_Adto_Saida)
                Vl_Adto_Saldo = Format(Vl_Adto_Saldo, "Standard")

                ' If the formatted text is not recognised as a number, it is reset to "0", and the
                ' method then does nothing more.
                If Not IsNumeric(Vl_Adto_Saldo) Then
                    Vl_Adto_Saldo = "0"
                End If

                ' Only a positive balance is offered. A zero balance, or a negative one where more
                ' was used than received, leaves everything unchanged.
                If CDbl(Vl_Adto_Saldo) <> 0 Then
                    If CDbl(Vl_Adto_Saldo) > 0 Then
                        If X_Permitir_Baixar_Adto Then

                            frm_Principal.st_Status.Text = "Aguarde ... Buscando Lançamento CR."
                            Application.DoEvents()

                            ' Looks up the receivable title created for this invoice. A
                            ' non-numeric result means no title was found, and the user is not
                            ' asked.
                            Dim Lancamento_CR As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "CD_LANCAMENTO", "TBL_FINANCEIRO_TITULOS_ARECEBER", "CD_NOTA_FATURAMENTO = " & lbl_Cod.Text, "", "", False)

                            If IsNumeric(Lancamento_CR) Then
                                ' DefaultButton2 makes No the default answer.
                                If MsgBox("Atenção! O Cliente Atual Possui Adiantamento em Aberto." & vbCrLf &
                                       "Saldo de Adiantamentos em Aberto: " & Vl_Adto_Saldo & vbCrLf &
                                       "Deseja usar o Saldo de Adiantamento?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then

                                    ' Only the first row's account is taken, even when the
                                    ' client's advances span several current accounts. It is used
                                    ' in the payment rows and as both the entry and the exit
                                    ' account of the new advance rows.
                                    Cd_Conta_Corrente = Rst_Baixas_Adto.Fields("CD_CONTA_CORRENTE_SAIDA").Value

                                    Dim Conta_Contabil As String = ""
                                    Dim Codigo_Historico_Adto As String = ""

                                    frm_Principal.st_Status.Text = "Aguarde ... Gerando Adiantamento ao Cliente informado."
                                    Application.DoEvents()

                                    With Rst_Parcelas_Adto
                                        .ActiveConnection = ConexaoBd.CnBanco
                                        .CursorLocation = CursorLocationEnum.adUseClient

                                        ' No ORDER BY is given, so installments are used up in
                                        ' whatever order the database returns them.
                                        Sql = "SELECT NR_PARCELA, VL_PARCELA FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = " & Lancamento_CR

                                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst_Parcelas_Adto, Sql)

                                        Sql = String.Empty

                                        If .RecordCount > 0 Then
                                            ' A non-numeric accounting account skips the whole
                                            ' allocation and shows the message in the Else branch
                                            ' instead.
                                            Conta_Contabil = Busca_Conta_Contabil()
                                            If IsNumeric(Conta_Contabil) Then

                                                ' VL_Baixa_Adto starts at the full balance and drops
                                                ' by each amount applied.
                                                VL_Baixa_Adto = CDbl(Vl_Adto_Saldo)

                                                Dim dtsRetorno_Empresa As New DataSet
                                                dtsRetorno_Empresa = Get_Configuracoes_Filial()

                                                ' The history code comes from
                                                ' CD_HISTORICO_ADIANTAMENTO_CLIENTE in the branch
                                                ' configuration, when that value is numeric.
                                                If dtsRetorno_Empresa.Tables.Count > 0 Then
                                                    If dtsRetorno_Empresa.Tables(0).Rows.Count > 0 Then
                                                        If IsNumeric(dtsRetorno_Empresa.Tables(0).Rows(0).Item("CD_HISTORICO_ADIANTAMENTO_CLIENTE").ToString) Then
                                                            Codigo_Historico_Adto = dtsRetorno_Empresa.Tables(0).Rows(0).Item("CD_HISTORICO_ADIANTAMENTO_CLIENTE").ToString
                                                        End If
                                                    End If
                                                End If

                                                ' Without a configured code the user is warned. The
                                                ' code then falls back to whatever CD_HISTORICO the
                                                ' lookup returns from TBL_CONTABIL_HISTORICO among
                                                ' codes above zero, and the allocation still goes
                                                ' on.
                                                If Not IsNumeric(Codigo_Historico_Adto) Then
                                                    MsgBox("Histórico de Adiantamentos não Configurado!" & vbCrLf &
                                                       "Verifique o Cadastro de Filiais." & vbCrLf &
                                                       "[Menu / Gerenciador Empresa / Cadastro de Filiais].", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                                                    frm_Principal.st_Status.Text = "Aguarde ... Buscando Código do Histórico."
                                                    Application.DoEvents()

                                                    Codigo_Historico_Adto = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "CD_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO > 0", "", "", False)

                                                End If

                                                ' The balance is applied greedily. Example: balance
                                                ' 250 and installments of 100, 100 and 100. The
                                                ' first two take 100 each, leaving 50. The third
                                                ' takes the remaining 50, leaving 0. A fourth
                                                ' installment would reach the Exit Do because
                                                ' nothing is left.
                                                Do While Not Rst_Parcelas_Adto.EOF

                                                    If CDbl(VL_Baixa_Adto) > 0 Then

                                                        frm_Principal.st_Status.Text = "Aguarde ... Gerando Baixa Título/Adiantamento."
                                                        Application.DoEvents()

                                                        ' The test is strictly greater. When the balance
                                                        ' equals the installment, the Else branch applies
                                                        ' the balance, which is the same amount.
                                                        If CDbl(VL_Baixa_Adto) > CDbl(Rst_Parcelas_Adto.Fields("VL_PARCELA").Value) Then

                                                            ' The whole installment is paid, and the balance
                                                            ' keeps the rest.
                                                            Vl_Parcela_Titulo = Rst_Parcelas_Adto.Fields("VL_PARCELA").Value

                                                            ' Writes the payment row for this installment: item
                                                            ' 1, currency 1, origin 37, the invoice's emission
                                                            ' date as the payment date, and the current user as
                                                            ' both creator and updater. The date is written as
                                                            ' yyyy/MM/dd and read by CONVERT style 102. The
                                                            ' comma is replaced by a dot because CDbl turned
                                                            ' back into text uses the culture's decimal
                                                            ' separator, so 1199,5 becomes 1199.5 in the SQL.
                                                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS" &
                                                                                      "(    CD_LANCAMENTO," &
                                                                                      "             NR_PARCELA," &
                                                                                      "                                  CD_ITEM," &
                                                                                      " CD_EMPRESA," &
                                                                                      "             CD_HISTORICO," &
                                                                                      "          CD_CONTA_CORRENTE," &
                                                                                      "      CD_MOEDA," &
                                                                                      " CD_CONTA_CONTABIL," &
                                                                                      "     CD_USUARIO," &
                                                                                      "             CD_USUARIOAT," &
                                                                                      "       DT_PAGAMENTO," &
                                                                                      "                                                                         CD_ORIGEM_DADOS," &
                                                                                      " DT_CADASTRO," &
                                                                                      " DT_ATUALIZACAO," &
                                                                                      " VL_PAGAMENTO)" & vbCrLf &
                                                                                      "VALUES" &
                                                                                      "                                                (" & Lancamento_CR & ", " &
                                                                                      Rst_Parcelas_Adto.Fields("NR_PARCELA").Value & ", " &
                                                                                      "1,   " &
                                                                                      Codigo_Empresa & ", " &
                                                                                      Codigo_Historico_Adto & ", " &
                                                                                      Cd_Conta_Corrente & ", " &
                                                                                      "1,    " &
                                                                                      Conta_Contabil & ", " &
                                                                                      Codigo_Usuario & ", " &
                                                                                      Codigo_Usuario & ", " &
                                                                                      "CONVERT(DATETIME, '" & Format(CDate(txt_DtEmissao.Text), "yyyy/MM/dd") & "', 102), " &
                                                                                      "37,              " &
                                                                                      "GETDATE(),   " &
                                                                                      "GETDATE(),  " &
                                                                                      Replace(CDbl(Vl_Parcela_Titulo), ",", ".") & ")")

                                                            ' Runs the accounting procedure for this invoice and
                                                            ' installment, with the branch code from ed_Filial,
                                                            ' after the payment row exists.
                                                            ConexaoBd.CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & lbl_Cod.Text & ", 9, " & CLng(ed_Filial.Text) & ", " & Rst_Parcelas_Adto.Fields("NR_PARCELA").Value & ", 1")

                                                            frm_Principal.st_Status.Text = "Aguarde ... Gerando Adiantamento ao Cliente informado."
                                                            Application.DoEvents()

                                                            ' Records the applied amount as VL_SAIDA for the
                                                            ' client with X_ADTO_CLIENTE = 1. The next sum query
                                                            ' then counts it as used, and the balance shrinks by
                                                            ' the same amount. Single quotes in the document
                                                            ' number are doubled to keep the text literal
                                                            ' intact.
                                                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_ADIANTAMENTOS" &
                                                                    "(    CD_ENTIDADE," &
                                                                    "             CD_ITEM," &
                                                                    " NR_PARCELA," &
                                                                    "                                     CD_CONTA_CORRENTE_ENTRADA," &
                                                                    "  CD_CONTA_CORRENTE_SAIDA," &
                                                                    "    CD_EMPRESA," &
                                                                    "             CD_FILIAL," &
                                                                    "             VL_SAIDA," &
                                                                    "                                  DT_LANCAMENTO," &
                                                                    "                                                                            CD_LCTO_CR," &
                                                                    "             DS_REFERENTE," &
                                                                    "                                          X_ADTO_CLIENTE)" &
                                                                    "VALUES" &
                                                                    "                                     (" & CLng(txt_Cliente.Text) & ", 1 ,  " &
                                                                    Rst_Parcelas_Adto.Fields("NR_PARCELA").Value & "," &
                                                                    Cd_Conta_Corrente & ", " &
                                                                    Cd_Conta_Corrente & ", " &
                                                                    Codigo_Empresa & ", " &
                                                                    Codigo_Filial & ", " &
                                                                    Replace(CDbl(Vl_Parcela_Titulo), ",", ".") & ", " &
                                                                    "CONVERT(DATETIME, '" & Format(CDate(txt_DtEmissao.Text), "yyyy/MM/dd") & "', 102), " &
                                                                    Lancamento_CR & ", " &
                                                                    "'BAIXA DO ADTO NA NF NR.:" & Replace(ed_Documento.Text, "'", "''") & "'" & ", " &
                                                                    "1)")

                                                        Else

                                                            ' The remaining balance is smaller than or equal to
                                                            ' the installment, so only the balance is paid. When
                                                            ' it is smaller, the installment stays partly open.
                                                            Vl_Parcela_Titulo = CDbl(VL_Baixa_Adto)

                                                            ' Writes the same payment row as the other branch,
                                                            ' with the remaining balance as the amount.
                                                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS" &
                                                                                      "(    CD_LANCAMENTO," &
                                                                                      "             NR_PARCELA," &
                                                                                      "                                  CD_ITEM," &
                                                                                      " CD_EMPRESA," &
                                                                                      "             CD_HISTORICO," &
                                                                                      "          CD_CONTA_CORRENTE," &
                                                                                      "      CD_MOEDA," &
                                                                                      " CD_CONTA_CONTABIL," &
                                                                                      "     CD_USUARIO," &
                                                                                      "             CD_USUARIOAT," &
                                                                                      "       DT_PAGAMENTO," &
                                                                                      "                                                                         CD_ORIGEM_DADOS," &
                                                                                      " DT_CADASTRO," &
                                                                                      " DT_ATUALIZACAO," &
                                                                                      " VL_PAGAMENTO)" & vbCrLf &
                                                                                      "VALUES" &
                                                                                      "                                                (" & Lancamento_CR & ", " &
                                                                                      Rst_Parcelas_Adto.Fields("NR_PARCELA").Value & ", " &
                                                                                      "1,   " &
                                                                                      Codigo_Empresa & ", " &
                                                                                      Codigo_Historico_Adto & ", " &
                                                                                      Cd_Conta_Corrente & ", " &
                                                                                      "1,    " &
                                                                                      Conta_Contabil & ", " &
                                                                                      Codigo_Usuario & ", " &
                                                                                      Codigo_Usuario & ", " &
                                                                                      "CONVERT(DATETIME, '" & Format(CDate(txt_DtEmissao.Text), "yyyy/MM/dd") & "', 102), " &
                                                                                      "37,              " &
                                                                                      "GETDATE(),   " &
                                                                                      "GETDATE(),  " &
                                                                                      Replace(CDbl(Vl_Parcela_Titulo), ",", ".") & ")")

                                                            ' Makes the same accounting call as the other
                                                            ' branch.
                                                            ConexaoBd.CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & lbl_Cod.Text & ", 9, " & CLng(ed_Filial.Text) & ", " & Rst_Parcelas_Adto.Fields("NR_PARCELA").Value & ", 1")

                                                            frm_Principal.st_Status.Text = "Aguarde ... Gerando Adiantamento ao Cliente informado."
                                                            Application.DoEvents()

                                                            ' Writes the same advance row as the other branch,
                                                            ' with the partial amount as VL_SAIDA.
                                                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_ADIANTAMENTOS" &
                                                                     "(    CD_ENTIDADE," &
                                                                     "             CD_ITEM," &
                                                                     " NR_PARCELA," &
                                                                     "                                     CD_CONTA_CORRENTE_ENTRADA," &
                                                                     "  CD_CONTA_CORRENTE_SAIDA," &
                                                                     "    CD_EMPRESA," &
                                                                     "             CD_FILIAL," &
                                                                     "             VL_SAIDA," &
                                                                     "                                  DT_LANCAMENTO," &
                                                                     "                                                                            CD_LCTO_CR," &
                                                                     "             DS_REFERENTE," &
                                                                     "                                          X_ADTO_CLIENTE)" &
                                                                     "VALUES" &
                                                                     "                                     (" & CLng(txt_Cliente.Text) & ", 1,   " &
                                                                     Rst_Parcelas_Adto.Fields("NR_PARCELA").Value & "," &
                                                                     Cd_Conta_Corrente & ", " &
                                                                     Cd_Conta_Corrente & ", " &
                                                                     Codigo_Empresa & ", " &
                                                                     Codigo_Filial & ", " &
                                                                     Replace(CDbl(Vl_Parcela_Titulo), ",", ".") & ", " &
                                                                     "CONVERT(DATETIME, '" & Format(CDate(txt_DtEmissao.Text), "yyyy/MM/dd") & "', 102), " &
                                                                     Lancamento_CR & ", " &
                                                                     "'BAIXA DO ADTO NA NF NR.:" & Replace(ed_Documento.Text, "'", "''") & "'" & ", " &
                                                                     "1)")

                                                        End If

                                                        ' After a partial payment this reaches 0, which
                                                        ' stops the loop through the Exit Do on the next
                                                        ' pass.
                                                        VL_Baixa_Adto = CDbl(VL_Baixa_Adto) - CDbl(Vl_Parcela_Titulo)

                                                    Else
                                                        Exit Do
                                                    End If

                                                    Rst_Parcelas_Adto.MoveNext()

                                                Loop

                                            Else
                                                MsgBox("Saldo de Adiantamento não pode ser Utilizado!" & vbCrLf &
                                                       "Entidade não Possui Nenhuma Conta Contábil Vinculada.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                            End If

                                        End If
                                    End With

                                    ' The installment recordset is closed here whichever branch
                                    ' was taken inside the With block.
                                    If Rst_Parcelas_Adto.State = 1 Then
                                        Rst_Parcelas_Adto.Close()
                                    End If

                                    Rst_Parcelas_Adto = Nothing

                                End If
                            End If
                        End If
                    End If
                End If

                ' Reached on every path through the outer With block, including when no balance is
                ' offered.
                If Rst_Baixas_Adto.State = 1 Then
                    Rst_Baixas_Adto.Close()
                End If

                Rst_Baixas_Adto = Nothing
            End With

        Catch ex As Exception
            ' Errors, such as a non-numeric client code in CLng or an invalid date in CDate, are
            ' reported here and not rethrown.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the invoice's own code as a Long when TBL_NOTAS_FATURAMENTO_PARCELAS has at least
    ''' one row for lbl_Cod, and 0 when it has none. Example: lbl_Cod "1234" with three installment
    ''' rows returns 1234. After an error the catch block reports it and the function falls through,
    ''' returning the Long default of 0. Callers therefore cannot tell an error apart from an
    ''' invoice without installments.
    ''' </summary>
    Private Function Documento_Verifica_Parcela() As Long
        Try

            Dim Lancamento As Long = 0

            Dim Rst_Documentos As New Recordset
            Dim Sql As String = ""
            With Rst_Documentos
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor gives a real RecordCount, which the zero check below relies
                ' on.
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT CD_LANCAMENTO FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst_Documentos, Sql)

                Sql = String.Empty

                If .RecordCount = 0 Then
                    Lancamento = 0
                Else
                    ' Every row carries the same CD_LANCAMENTO that the WHERE clause asked for, so
                    ' reading the first row is enough.
                    Lancamento = .Fields("CD_LANCAMENTO").Value
                End If

                .Close()
                Rst_Documentos = Nothing
            End With

            Return Lancamento

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Function

End Class
