' Deletes imported coupon data and its dependent records for a company, branch, printer and date
' range, and switches payment options on the form on or off. Excluir_Movimentos first validates
' the fields and asks for confirmation, then makes two passes over the matching TBL_PDV rows. For
' each coupon it deletes or unlinks receivables, deletes multiple-payment rows, deletes or unlinks
' daily entries, deletes the items and finally deletes the coupon itself. Delete triggers on four
' tables are disabled around each batch and re-enabled afterwards, or in the Catch block on error.
' The shared state is the Variaveis.CnBanco connection, the SqlPesq field, the status label and
' ProgressBar.
Imports System.Globalization
Imports ADODB
Imports nMivorio.IntegracaoContabil
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.GeradorArquivoTexto
Imports System.Xml
Imports System.Xml.Serialization
Imports QAssinador

Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

#Region "Classes"
    ''' <summary>
    ''' Pairs a list of CupomFiscalEletronico objects with a path string.
    ''' </summary>
    Public Class CFe_
        Public cupomFiscalEletronico As List(Of CupomFiscalEletronico)
        Public caminho As String
    End Class

    ''' <summary>
    ''' Extends the CFe type with an extra info object, a key string (chCFe) and raw bytes held in
    ''' xml.
    ''' </summary>
    Public Class CupomFiscalEletronico
        Inherits nMivorio.SATCFe.CFe.CFe
        Public infCFe_ As CFeInfCFe_
        Public chCFe As String
        Public xml As Byte()
    End Class
#End Region

#Region "Variaveis"

#End Region

    ''' <summary>
    ''' Parses text with the form's cultureInfo field, so the decimal and group separators depend on
    ''' that culture. Under a comma-decimal culture "1,5" gives 1.5, but under a culture that uses
    ''' the comma for grouping it gives 15. Text that cannot be parsed throws.
    ''' </summary>
    Function fg(x As String) As Double
        Return Double.Parse(x, cultureInfo)
    End Function

    ''' <summary>
    ''' When X_Completo is True, receivables (with their baixas and parcelas) and daily entries tied
    ''' to each coupon are deleted. When it is False, those rows are kept and only their CD_PDV is
    ''' set to NULL.
    ''' </summary>
    Private Sub Excluir_Movimentos(X_Completo As Boolean)
        Dim Codigo_Formulario As String

        'Variaveis para Log de Alteração
        Dim X_Rs_Excluir, X_Rs_Excluir_Lancamento_Diario, X_Rs_Pesq_Financeiro, X_Rs_PDV, X_Rs_PDV_Itens As ADODB.Recordset
        ' Ends up holding the SELECT text of the pass that found rows. The closing log entry
        ' stores it as its current data.
        Dim S_Chaves_Excluidas As String
        Dim Boo_Registro As Boolean
        ' Set by any pass that finds at least one coupon, and used to choose between the success
        ' message and the "nothing found" message.
        Dim Boo_Achou_PDV As Boolean

        Try
            TreeView.Nodes.Clear()

            ' Each check only marks its control on the error provider and does not stop the
            ' method. The decision to stop is taken below, once all fields have been checked.
            If Not IsNumeric(txt_Empresa.Text) Then
                Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If
            If Not IsNumeric(txt_Filial.Text) Then
                Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If
            If Not IsDate(txt_DtInicial.Text) Then
                Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.")
            End If
            If Not IsDate(txt_DtFinal.Text) Then
                Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.")
            End If
            If Not IsNumeric(txt_Impressora_Movimento.Text) Then
                Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Impressora_Movimento, "O Código da Impressora é Obrigatório.")
            End If

            ' If any field is marked, the method shows a message, moves focus to the first error
            ' and returns. Nothing has been confirmed or written to the database at this point.
            If Funcoes.Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Procedures.Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
                Exit Sub
            End If

            ' The prompt names the printer when the printer code is numeric; otherwise it names
            ' the date period. Answering No at this prompt, or at the next one, returns before any
            ' log entry or deletion.
            If IsNumeric(txt_Impressora_Movimento.Text) Then
                If MsgBox("Atenção, Esta Operação não Poderá ser Desfeita!" & vbNewLine & "Todos os Dados Importados da Impressora " & lbl_Impressora_Movimento.Text & " serão Excluídos." & vbNewLine & "Confirma a Exclusão dos Dados Importados? ", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Application.Info.Title) = vbNo Then Exit Sub
            Else
                If MsgBox("Atenção, Esta Operação não Poderá ser Desfeita!" & vbNewLine & "Todos os Dados Importados do Período (" & txt_DtInicial.Text & " à " & txt_DtFinal.Text & ") da Filial Selecionada serão EXCLUÍDOS!" & vbNewLine & "Confirma a Exclusão dos Dados Importados? ", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Application.Info.Title) = vbNo Then Exit Sub
            End If

            ' Partial mode asks a second time, because the financial rows stay in place but lose
            ' their link to the deleted coupons.
            If Not X_Completo Then
                If MsgBox("Atenção, O Financeiro Vinculado aos Cupons Fiscais NÃO serão excluídos!" & vbNewLine & "Confirma a Exclusão dos Dados Importados? ", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Application.Info.Title) = vbNo Then Exit Sub
            End If

            Variaveis.st_Status.Text = "Aguarde... Buscando Código do Formulário."
            Application.DoEvents()
            ' Looks up this form's code so a log entry can be written. The entry is made only when
            ' database logging is on and the code is numeric. It is written before any row is
            ' removed, so an attempt that later fails is still recorded.
            Codigo_Formulario = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Importar_NFCeSAT'", "")
            If Variaveis.X_Database_Log AndAlso IsNumeric(Codigo_Formulario) Then
                Variaveis.st_Status.Text = "Aguarde... Gravando Log de Alterações."
                Application.DoEvents()
                Variaveis.CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG (    CD_USUARIO,         CD_CHAVE_TABELA, CD_FORMULARIO,           DS_FORMULARIO,      DS_NOMEFORM,       DS_DATABASE_LOG,              DT_LOG,     DS_CAMPO,                 DS_DADOS_ANTERIORES, DS_DADOS_ATUAIS,     DS_TABELA            ,    DS_LOGIN    )" &
                                                   "VALUES                  (" & Variaveis.Codigo_Usuario & ", 1,           " & Codigo_Formulario & ", '" & Me.Name & "',  '" & Me.Text & "', '" & Variaveis.CnBanco.DefaultDatabase & "', GETDATE(), 'EXCLUSÃO DADOS NFCE/CFe', ''                , '',                  'EXCLUIR_NFCE_CFE_PDV','" & frm_Principal.st_Usuario.Text & "')")
            End If

            ' Every recordset uses a client-side cursor on CnBanco. With client-side cursors ADO
            ' reports an accurate RecordCount, which is used both for the progress bar maximum and
            ' for the checks that rows were found.
            X_Rs_Excluir = New Recordset
            X_Rs_Excluir_Lancamento_Diario = New Recordset
            X_Rs_Pesq_Financeiro = New Recordset
            X_Rs_PDV = New Recordset
            X_Rs_PDV_Itens = New Recordset
            Dim X_Rs_Excluir_Cabecalho_Lote As New Recordset

            S_Chaves_Excluidas = ""
            Boo_Registro = True
            Boo_Achou_PDV = False

            X_Rs_Excluir.CursorLocation = CursorLocationEnum.adUseClient
            X_Rs_Excluir.ActiveConnection = Variaveis.CnBanco
            X_Rs_Excluir_Lancamento_Diario.CursorLocation = CursorLocationEnum.adUseClient
            X_Rs_Excluir_Lancamento_Diario.ActiveConnection = Variaveis.CnBanco
            X_Rs_Pesq_Financeiro.CursorLocation = CursorLocationEnum.adUseClient
            X_Rs_Pesq_Financeiro.ActiveConnection = Variaveis.CnBanco
            X_Rs_PDV.CursorLocation = CursorLocationEnum.adUseClient
            X_Rs_PDV.ActiveConnection = Variaveis.CnBanco
            X_Rs_PDV_Itens.CursorLocation = CursorLocationEnum.adUseClient
            X_Rs_PDV_Itens.ActiveConnection = Variaveis.CnBanco
            X_Rs_Excluir_Cabecalho_Lote.CursorLocation = CursorLocationEnum.adUseClient
            X_Rs_Excluir_Cabecalho_Lote.ActiveConnection = Variaveis.CnBanco

            Variaveis.st_Status.Text = "Aguarde... Atribuindo Mudanças no Banco de Dados "
            Application.DoEvents()
            ' Opened here and paired with Loading_Fim, which is called both on normal completion
            ' and in the Catch block.
            Procedures.Loading_Inicia()

            ' Makes two passes. The first pass selects only coupons whose CD_REDUCAO_Z is NULL;
            ' the second selects every coupon in the range. For example, if the range holds 5
            ' coupons and 2 have no reduction, pass 1 deletes those 2 and pass 2 finds the
            ' remaining 3.
            Dim x As Integer = 1
            Do
                With X_Rs_PDV
                    Variaveis.st_Status.Text = "Aguarde... Pesquisando Cupons da Impressora!"
                    Application.DoEvents()

                    If x = 1 Then
                        ' CDate reads the text boxes using the current culture, and Format
                        ' rewrites the result as yyyy-MM-dd. That way the literal sent to SQL
                        ' Server does not depend on the client's date format.
                        SqlPesq = "SELECT CD_PDV, NR_CUPOM_FISCAL FROM DBO.TBL_PDV WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") AND (CD_FILIAL = " & txt_Filial.Text &
                                  ") AND (CD_IMPRESSORA =" & txt_Impressora_Movimento.Text &
                                  ") AND (DT_LANCAMENTO >= CONVERT(DATETIME , '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) AND (DT_LANCAMENTO <= CONVERT(DATETIME , '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (CD_REDUCAO_Z IS NULL) ORDER BY CD_REDUCAO_Z"
                    Else
                        SqlPesq = "SELECT CD_PDV, NR_CUPOM_FISCAL FROM DBO.TBL_PDV WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") AND (CD_FILIAL = " & txt_Filial.Text &
                                  ") AND (CD_IMPRESSORA =" & txt_Impressora_Movimento.Text &
                                  ")AND (DT_LANCAMENTO >= CONVERT(DATETIME , '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) AND (DT_LANCAMENTO <= CONVERT(DATETIME , '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) ORDER BY CD_REDUCAO_Z"
                    End If

                    ' State 1 means the recordset is open. The previous pass's result is closed
                    ' before the recordset is reopened.
                    If .State = 1 Then .Close()

                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    ' Keeps the query text for the closing log entry. Each pass that runs
                    ' overwrites it.
                    S_Chaves_Excluidas = SqlPesq
                    SqlPesq = String.Empty
                    ProgressBar.Value = 0
                    ' The progress bar maximum is the coupon count. It is increased by one per
                    ' coupon further down, so the bar fills when the pass ends.
                    ProgressBar.Maximum = .RecordCount

                    If .RecordCount > 0 Then

                        Boo_Achou_PDV = True

                        ' Disables the delete triggers on four tables only when this pass has
                        ' rows. The same four are re-enabled after the loop, and again in Catch,
                        ' so that a failure in the middle does not leave them disabled.
                        Variaveis.CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS DISABLE TRIGGER TRG_TBL_PDV_ITENS_REGDELETAR")
                        Variaveis.CnBanco.Execute("ALTER TABLE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS DISABLE TRIGGER TRG_TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS_REGDELETAR")
                        Variaveis.CnBanco.Execute("ALTER TABLE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER DISABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_REGDELETAR")
                        Variaveis.CnBanco.Execute("ALTER TABLE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS DISABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS_REGDELETAR")


                        While Not .EOF
                            With X_Rs_Pesq_Financeiro
                                Variaveis.st_Status.Text = "Aguarde... Pesquisando Financeiro do Cupom -  " & X_Rs_PDV.Fields("NR_CUPOM_FISCAL").Value
                                Application.DoEvents()

                                If .State = 1 Then .Close()

                                ' Finds the receivable titles linked to the current coupon through
                                ' CD_PDV.
                                SqlPesq = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV  = " & X_Rs_PDV.Fields("CD_PDV").Value
                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                SqlPesq = String.Empty

                                If .RecordCount > 0 Then
                                    While Not .EOF

                                        ' In full mode, the rows sharing the same CD_LANCAMENTO
                                        ' are removed in the order baixas, parcelas and then the
                                        ' title itself. The title row is therefore deleted last,
                                        ' after the rows that carry its key.
                                        If X_Completo Then
                                            Variaveis.st_Status.Text = "Aguarde... Excluindo Baixas do Financeiro/Contas à Receber do Cupom -  " & X_Rs_PDV.Fields("NR_CUPOM_FISCAL").Value
                                            Application.DoEvents()
                                            Variaveis.CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = " & X_Rs_Pesq_Financeiro.Fields("CD_LANCAMENTO").Value)
                                            Variaveis.st_Status.Text = "Aguarde... Excluindo Parcelas do Financeiro/Contas à Receber do Cupom -  " & X_Rs_PDV.Fields("NR_CUPOM_FISCAL").Value
                                            Application.DoEvents()
                                            Variaveis.CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = " & X_Rs_Pesq_Financeiro.Fields("CD_LANCAMENTO").Value)

                                            Variaveis.st_Status.Text = "Aguarde... Excluindo Financeiro/Contas à Receber do Cupom -  " & X_Rs_PDV.Fields("NR_CUPOM_FISCAL").Value
                                            Application.DoEvents()
                                            Variaveis.CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = " & X_Rs_Pesq_Financeiro.Fields("CD_LANCAMENTO").Value)
                                        Else
                                            Variaveis.st_Status.Text = "Aguarde... Removendo Vínculos do Financeiro/Contas à Receber do Cupom -  " & X_Rs_PDV.Fields("NR_CUPOM_FISCAL").Value
                                            Application.DoEvents()
                                            ' Keeps the receivable but clears CD_PDV, so the title
                                            ' no longer refers to the coupon that is about to be
                                            ' deleted.
                                            Variaveis.CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER SET CD_PDV = NULL WHERE CD_LANCAMENTO = " & X_Rs_Pesq_Financeiro.Fields("CD_LANCAMENTO").Value)

                                        End If

                                        .MoveNext()
                                    End While
                                End If
                            End With

                            Variaveis.st_Status.Text = "Aguarde... Excluindo Pagamentos Múltiplos do Cupom - " & X_Rs_PDV.Fields("CD_PDV").Value
                            Application.DoEvents()
                            ' Multiple-payment rows are deleted in both modes, before the coupon
                            ' row they belong to.
                            Variaveis.CnBanco.Execute("DELETE FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = " & X_Rs_PDV.Fields("CD_PDV").Value)

                            If X_Completo Then
                                Variaveis.st_Status.Text = "Aguarde... Excluindo Lançamentos Diários do Cupom - " & X_Rs_PDV.Fields("NR_CUPOM_FISCAL").Value
                                Application.DoEvents()
                                Variaveis.CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV =" & X_Rs_PDV.Fields("CD_PDV").Value)
                            Else
                                ' The With block for X_Rs_Pesq_Financeiro has ended here, so
                                ' .Fields again refers to X_Rs_PDV and shows the current coupon
                                ' number.
                                Variaveis.st_Status.Text = "Aguarde... Removendo Vínculos dos Lançamentos Diários do Cupom - " & .Fields("NR_CUPOM_FISCAL").Value
                                Application.DoEvents()
                                Variaveis.CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS SET CD_PDV = NULL WHERE CD_PDV =" & X_Rs_PDV.Fields("CD_PDV").Value)
                            End If

                            Variaveis.st_Status.Text = "Aguarde... Excluindo Itens do Cupom - " & X_Rs_PDV.Fields("NR_CUPOM_FISCAL").Value
                            Application.DoEvents()
                            ' Items are deleted before the TBL_PDV row, so the coupon row is the
                            ' last one removed for each CD_PDV.
                            Variaveis.CnBanco.Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & X_Rs_PDV.Fields("CD_PDV").Value)

                            Variaveis.st_Status.Text = "Aguarde... Excluindo Cupom - " & X_Rs_PDV.Fields("NR_CUPOM_FISCAL").Value
                            Application.DoEvents()
                            Variaveis.CnBanco.Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = " & X_Rs_PDV.Fields("CD_PDV").Value)

                            ' Advances the progress bar by one after each coupon is fully
                            ' processed, then moves on to the next coupon.
                            ProgressBar.Value = ProgressBar.Value + 1
                            .MoveNext()
                        End While
                        ' These lines run only inside the same branch that disabled the triggers,
                        ' so each disable in a pass is followed by an enable.
                        Variaveis.CnBanco.Execute("ALTER TABLE TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGDELETAR")
                        Variaveis.CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS ENABLE TRIGGER TRG_TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS_REGDELETAR")
                        Variaveis.CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_TITULOS_ARECEBER ENABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_REGDELETAR")
                        Variaveis.CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS ENABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS_REGDELETAR")


                        Variaveis.st_Status.Text = "Aguarde... Buscando Código do Formulário."
                        Application.DoEvents()
                        ' Writes a second log entry for each pass that deleted rows. Replace
                        ' strips single quotes from the saved SELECT text so that the text does
                        ' not end the string literal inside this INSERT early.
                        Codigo_Formulario = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Importar_NFCeSAT'", "")
                        If Variaveis.X_Database_Log AndAlso IsNumeric(Codigo_Formulario) Then
                            Variaveis.st_Status.Text = "Aguarde... Gravando Log de Alterações."
                            Application.DoEvents()
                            Variaveis.CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG (    CD_USUARIO,         CD_CHAVE_TABELA, CD_FORMULARIO,           DS_FORMULARIO,      DS_NOMEFORM,       DS_DATABASE_LOG,              DT_LOG,     DS_CAMPO,                      DS_DADOS_ANTERIORES,            DS_DADOS_ATUAIS,                    DS_TABELA,                  DS_LOGIN)" &
                                                           "VALUES                  (" & Variaveis.Codigo_Usuario & ", 1,           " & Codigo_Formulario & ", '" & Me.Name & "',  '" & Me.Text & "', '" & Variaveis.CnBanco.DefaultDatabase & "', GETDATE(), 'EXCLUSÃO DADOS NFCE-SAT/PDV', 'NÚMERO CUPONS DELETADOS ', '" & Replace(S_Chaves_Excluidas, "'", "") & "',     'EXCLUIR_NFCE_CFE_PDV', '" & frm_Principal.st_Usuario.Text & "')")
                        End If
                    End If
                End With

                If Not Boo_Registro Then Exit Do
                x += 1
            Loop Until x > 2

            ' The success message appears if either pass found coupons; otherwise the method
            ' reports that nothing was found.
            If Boo_Achou_PDV Then
                MsgBox("Dados excluídos com sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Registro Localizado!", MsgBoxStyle.Information, My.Application.Info.Title)
            End If

            Procedures.Loading_Fim()

        Catch ex As Exception
            ' On any error, the method ends the loading display and re-enables all four triggers,
            ' whether or not they had been disabled, then reports the message together with this
            ' method's name.
            Procedures.Loading_Fim()
            Variaveis.CnBanco.Execute("ALTER TABLE TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGDELETAR")
            Variaveis.CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS ENABLE TRIGGER TRG_TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS_REGDELETAR")
            Variaveis.CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_TITULOS_ARECEBER ENABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_REGDELETAR")
            Variaveis.CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS ENABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS_REGDELETAR")
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        Finally
            ' Closes whichever of the two searched recordsets is still open, on both the success
            ' path and the error path.
            If X_Rs_Pesq_Financeiro IsNot Nothing AndAlso X_Rs_Pesq_Financeiro.State = 1 Then X_Rs_Pesq_Financeiro.Close()
            If X_Rs_PDV IsNot Nothing AndAlso X_Rs_PDV.State = 1 Then X_Rs_PDV.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Each change of payment type re-applies the enable/disable rules below.
    ''' </summary>
    Private Sub CmbTipoPagamento_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTipoPagamento.SelectedIndexChanged
        HabilitarOpcoesTipoPagamento()
    End Sub

    ''' <summary>
    ''' Index 0 forces cmb_GeraFinanceiro to index 1 and then disables the payment form, entity and
    ''' financial-generation controls. Any other index enables those controls and leaves
    ''' cmb_GeraFinanceiro's selection unchanged.
    ''' </summary>
    Private Sub HabilitarOpcoesTipoPagamento()
        If cmbTipoPagamento.SelectedIndex = 0 Then cmb_GeraFinanceiro.SelectedIndex = 1
        btn_FormaPagamento.Enabled = Not cmbTipoPagamento.SelectedIndex = 0
        txt_FormaPagamento.Enabled = Not cmbTipoPagamento.SelectedIndex = 0
        cmb_GeraFinanceiro.Enabled = Not cmbTipoPagamento.SelectedIndex = 0
        txt_Entidade.Enabled = Not cmbTipoPagamento.SelectedIndex = 0
        btn_Entidade.Enabled = Not cmbTipoPagamento.SelectedIndex = 0
    End Sub

End Class
