' Builds receivable installments from a payment form's plan of days and handles the toolbar
' buttons of the settlement form's receivables grid. The grouping button sums the balances of the
' ticked installments of one customer into a new receivable title. It then puts the grouped
' payment form into txt_FrPagto, because Gerar_Parcelas_CR reads the form only from that box, and
' finally tags the source installments with the new title's code. The situation button shows a
' panel whose combo index the apply button turns into one of five exclusive flags on each selected
' installment. The print buttons pass straight to report routines, and four buttons only say their
' function is not available in this module.
Imports ADODB
Imports System.Text

Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

#Region " GERAÇÃO DE PARCELAS CR "

    ''' <summary>
    ''' Inserts one installment per plan row of the payment form in txt_FrPagto, for a title that
    ''' must already be saved under Cd_Lancamento. The value is split evenly to the cent and the
    ''' leftover cents go to the first rows. Errors are caught and reported here, so the caller
    ''' carries on after a failure.
    ''' </summary>
    Private Sub Gerar_Parcelas_CR(ByVal Cd_Lancamento As Long, ByVal Vl_Titulo As String)
        Dim Rst_Financeiro As Recordset = Nothing
        Try
            ' The text is converted to Double implicitly; text that is not numeric throws and
            ' lands in the Catch.
            Dim Total_Titulo As Double = Vl_Titulo
            'Variável que ira guardar os dias adicionais por parcela.
            Dim Dias_Adicionais As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_ADICIONAL_PARCELAS", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text), "", "", False)

            'Verificação caso não preenchido os dias Adicionais. 
            '==========================================================================================
            If Not IsNumeric(Dias_Adicionais) Then
                ' A missing or non-numeric VL_ADICIONAL_PARCELAS counts as zero; the value found
                ' is added to every installment's amount in the insert below.
                Dias_Adicionais = "0"
            End If
            '==========================================================================================

            If Total_Titulo = 0 Then
                ' Only an exact zero stops here; a negative total passes and is turned away later
                ' by the Vl_Da_Parcela > 0 check.
                MsgBox("Valor Total Igual a Zero.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas."
            ' DoEvents lets the status text paint before the blocking database work starts.
            Application.DoEvents()

            Rst_Financeiro = New Recordset
            With Rst_Financeiro
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount a real count, which the split below
                ' divides by.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            'Query que busca as informações (plano de pagamento) cadastradas para o tipo de documento selecionado.
            'Os dados provem das tabelas [TBL_FINANCEIRO_FORMAS_PAGAMENTO *** TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS]
            '===========================================================================================================================================
            Dim Str_Sql As String
            ' Val turns non-numeric text in the box into 0. With no ORDER BY, the server's row
            ' order decides which installments get the extra cent.
            Str_Sql = "SELECT CD_ITEM, NR_DIAS " & _
                      "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS WHERE (CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text) & ")"
            '===========================================================================================================================================

            Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Financeiro, Str_Sql)
            Str_Sql = ""

            Dim Vl_Da_Parcela As Double = 0
            Dim Vl_Conta As Double = 0
            Dim Somar_R As Double

            ' With no plan rows nothing is inserted and no message appears; the status still ends
            ' as Pronto.
            If Rst_Financeiro.RecordCount > 0 Then

                If Total_Titulo > 0 Then
                    '===============================================================================================================================
                    Vl_Da_Parcela = Format(Total_Titulo / Rst_Financeiro.RecordCount, "0.00")
                    ' Format rounds the share to two decimals, and Left keeps the text up to two
                    ' characters past the comma found in the Standard form, which relies on a
                    ' comma decimal separator. Example: 100 over 3 plan rows gives 33.333..., kept
                    ' as 33.33.
                    Vl_Da_Parcela = Strings.Left(Vl_Da_Parcela, InStr(1, Format(Vl_Da_Parcela, "Standard"), ",") + 2)
                    ' Vl_Conta is the rounding remainder: 100 - 33.33 × 3 = 0.01.
                    Vl_Conta = Format(Total_Titulo - (Vl_Da_Parcela * Rst_Financeiro.RecordCount), "0.00")
                    ' Whole cents to hand out: Int(0.01 × 100) = 1. For 200 over 3, each share
                    ' rounds up to 66.67, the remainder is -0.01 and Vl_Conta becomes -1.
                    Vl_Conta = Int(Vl_Conta * 100)

                    '===============================================================================================================================

                End If

                ' A negative total leaves Vl_Da_Parcela at 0 and ends in the message below.
                If Vl_Da_Parcela > 0 Then

                    While Not Rst_Financeiro.EOF
                        ' When Vl_Conta is exactly 0 neither branch runs and Somar_R keeps its
                        ' default of 0.
                        If Vl_Conta > 0 Then
                            ' AbsolutePosition counts from 1, so the first Vl_Conta rows get
                            ' +0.01. For 100 over 3 the amounts are 33.34, 33.33 and 33.33, which
                            ' sum to 100.
                            If Vl_Conta >= Rst_Financeiro.AbsolutePosition Then
                                Somar_R = 0.01
                            Else
                                Somar_R = 0
                            End If
                        ElseIf Vl_Conta < 0 Then
                            ' For a negative remainder the first |Vl_Conta| rows lose a cent. For
                            ' 200 over 3 this gives 66.66, 66.67 and 66.67.
                            If Vl_Conta * -1 >= Rst_Financeiro.AbsolutePosition Then
                                Somar_R = -0.01
                            Else
                                Somar_R = 0
                            End If
                        End If

                        Dim sb_Insert As New StringBuilder

                        sb_Insert.AppendLine("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (  CD_LANCAMENTO,       CD_USUARIO,     CD_USUARIOAT,                           NR_PARCELA,                                                                                                        DT_VENCIMENTO,                                                               VL_PARCELA)")
                        ' NR_PARCELA takes the plan's CD_ITEM. The due date is the server date,
                        ' fetched again for each row, plus NR_DIAS, written year first for CONVERT
                        ' style 102. Replace swaps the culture's decimal comma for the dot SQL
                        ' reads, so 33,34 becomes 33.34.
                        sb_Insert.AppendLine(String.Format("VALUES                                                  ({0}, {1}, {2}, {3}, CONVERT(DATETIME, '{4}',102), {5})", Cd_Lancamento, _
                                                           Variaveis.Codigo_Usuario, Variaveis.Codigo_Usuario, _
                                                           Rst_Financeiro.Fields("Cd_Item").Value, _
                                                                                    Format(Funcoes.Busca_DataHora_Servidor(1).AddDays(CDbl(Rst_Financeiro.Fields("Nr_Dias").Value)), "yyyy/MM/dd"), _
                                                           Replace((Vl_Da_Parcela + Somar_R + CDbl(Dias_Adicionais)), ",", ".")))

                        ' Each installment is its own statement; an error midway leaves the
                        ' earlier rows inserted and goes to the Catch.
                        CnBanco.Execute(sb_Insert.ToString)
                        Rst_Financeiro.MoveNext()
                    End While
                Else
                    MsgBox("Documento sem Valor Financeiro.", MsgBoxStyle.Critical, My.Application.Info.Title)
                End If

                Vl_Da_Parcela = 0 : Vl_Conta = 0 : Somar_R = 0
            End If

            Rst_Financeiro.Close()
            Rst_Financeiro = Nothing
            ' Pronto is set only on the normal path; after an error the status keeps the wait
            ' text.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            ' Closes only an opened recordset, since the error may come before Abrir_RecordSet
            ' runs.
            If Rst_Financeiro IsNot Nothing AndAlso Rst_Financeiro.State <> ADODB.ObjectStateEnum.adStateClosed Then Rst_Financeiro.Close()
        End Try
    End Sub

#End Region

#Region " BOTÕES DO TOOLSTRIP "

    ''' <summary>
    ''' One receivable title for the ticked ones of a customer: its balance is theirs, its wallet, payment
    ''' form and agreement are the financial settings' BOLETO_AGRUPADO ones, its installments follow that
    ''' payment form's plan, and the grouped installments leave the lists (CD_LANCAMENTO_AGRUPADO: X_BOLETO_AGRUPADO in the views).
    ''' </summary>
    Private Sub btn_GeraCR_Agrupado_Click(sender As Object, e As EventArgs) Handles btn_GeraCR_Agrupado.Click
        Try
            ' Titulos holds distinct title codes for the reference text, Parcelas holds every
            ' ticked row's CD_ID for tagging later, and Vl_Titulo holds the sum of their balances.
            Dim Titulos As New List(Of Long), Parcelas As New List(Of Integer), Cd_Cliente As Object = Nothing, Vl_Titulo As Double = 0
            For Each Linha As DataGridViewRow In dgv_Contas_AReceber.Rows
                ' X_BAIXAR is the tick column; DBNull rows are skipped before the comparison.
                If Not IsDBNull(Linha.Cells("X_BAIXAR").Value) AndAlso Linha.Cells("X_BAIXAR").Value = 1 Then
                    ' The first ticked row fixes the customer; a later ticked row of another
                    ' customer aborts before anything is written.
                    If Cd_Cliente IsNot Nothing AndAlso Cd_Cliente <> Linha.Cells("CD_CLIENTE").Value Then
                        MsgBox("Selecione Títulos de um Único Cliente!", vbExclamation, My.Application.Info.Title) : Exit Sub
                    End If
                    Cd_Cliente = Linha.Cells("CD_CLIENTE").Value
                    ' Several installments of one title add its code only once, while each of
                    ' their balances still adds to the sum.
                    If Not Titulos.Contains(Linha.Cells("CD_LANCAMENTO").Value) Then Titulos.Add(Linha.Cells("CD_LANCAMENTO").Value)
                    Vl_Titulo += CDbl(Linha.Cells("VL_SALDO").Value)
                    Parcelas.Add(Linha.Cells("CD_ID").Value)
                End If
            Next
            If Titulos.Count = 0 Then
                MsgBox("NENHUM TÍTULO SELECIONADO!", vbExclamation, My.Application.Info.Title) : Exit Sub
            End If

            Dim Configuracao As DataTable = Get_Configuracoes_Financeiras().Tables(0)
            ' Wallet and payment form must be numeric; the agreement is copied as it stands, with
            ' no check.
            If Configuracao.Rows.Count = 0 OrElse Not IsNumeric(Configuracao.Rows(0)("CD_CARTEIRA_BOLETO_AGRUPADO").ToString()) OrElse Not IsNumeric(Configuracao.Rows(0)("CD_FORMA_PAGAMENTO_BOLETO_AGRUPADO").ToString()) Then
                MsgBox("Carteira e Forma de Pagamento do Boleto Agrupado não Configuradas!", vbExclamation, My.Application.Info.Title) : Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Lançamento Agrupado."
            Application.DoEvents()

            Dim Data_Servidor As Date = Busca_DataHora_Servidor(1)
            Dim Rst_Titulo As New Recordset
            With Rst_Titulo
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' CD_LANCAMENTO = 0 opens an empty set so that AddNew gets the table's columns;
                ' the new row's CD_LANCAMENTO is read back from this recordset after Update.
                .Open("SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_LANCAMENTO = 0)", , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                .AddNew()
                .Fields("CD_USUARIO").Value = Codigo_Usuario
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("CD_FILIAL").Value = Codigo_Filial
                .Fields("CD_CLIENTE").Value = Cd_Cliente
                .Fields("CD_CARTEIRA").Value = Configuracao.Rows(0)("CD_CARTEIRA_BOLETO_AGRUPADO")
                .Fields("CD_FORMA_PAGAMENTO").Value = Configuracao.Rows(0)("CD_FORMA_PAGAMENTO_BOLETO_AGRUPADO")
                .Fields("CD_CONVENIO").Value = Configuracao.Rows(0)("CD_CONVENIO_BOLETO_AGRUPADO")
                .Fields("DT_EMISSAO").Value = Data_Servidor
                .Fields("DT_LANCAMENTO").Value = Data_Servidor
                .Fields("DT_CADASTRO").Value = Data_Servidor
                .Fields("VL_TITULO").Value = Vl_Titulo
                .Fields("DS_REFERENTE").Value = "TÍTULOS AGRUPADOS: " & String.Join(", ", Titulos)
                ' Its species is its payment form's abbreviation, as a till sale's title takes it.
                .Fields("DS_ESPECIE").Value = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_ABREVIACAO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(Configuracao.Rows(0)("CD_FORMA_PAGAMENTO_BOLETO_AGRUPADO")), "", "", False)
                ' The new title itself is not flagged as grouped, and it does count against the
                ' credit limit.
                .Fields("X_BOLETO_AGRUPADO").Value = 0
                .Fields("X_MOVIMENTA_LIMITE_CREDITO").Value = 1
                .Update()
            End With
            Dim Cd_Lancamento As Long = Rst_Titulo.Fields("CD_LANCAMENTO").Value
            Rst_Titulo.Close()

            ' The installments follow the grouped payment form's plan, the search's own form kept.
            Dim Filtro_FrPagto As String = txt_FrPagto.Text
            ' The swap must wrap the call, and the restore still runs if generation fails, because
            ' Gerar_Parcelas_CR catches its own errors.
            txt_FrPagto.Text = Configuracao.Rows(0)("CD_FORMA_PAGAMENTO_BOLETO_AGRUPADO").ToString()
            ' The Double goes into the String parameter and is converted back inside.
            Gerar_Parcelas_CR(Cd_Lancamento, Vl_Titulo)
            txt_FrPagto.Text = Filtro_FrPagto
            ' The title is numbered by its own code and counts the installments its plan made, which the
            ' lists and the pending check read.
            Dim Cmd_Titulo As New Command With {.ActiveConnection = CnBanco, .CommandText = "UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER SET NR_DOCUMENTO = CD_LANCAMENTO, NR_PARCELAS = (SELECT COUNT(*) FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = ?) WHERE CD_LANCAMENTO = ?"}
            ' Both placeholders take the same code: the first for the subquery's count, the second
            ' for the title row. A plan with no rows leaves NR_PARCELAS at 0.
            Cmd_Titulo.Parameters.Append(Cmd_Titulo.CreateParameter("", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Cd_Lancamento))
            Cmd_Titulo.Parameters.Append(Cmd_Titulo.CreateParameter("", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Cd_Lancamento))
            Cmd_Titulo.Execute()

            ' Tagging by CD_ID marks exactly the ticked installments, not the other installments
            ' of their titles.
            For Each Parcela As Integer In Parcelas
                Dim Cmd As New Command With {.ActiveConnection = CnBanco, .CommandText = "UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET CD_LANCAMENTO_AGRUPADO = ? WHERE CD_ID = ?"}
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Cd_Lancamento))
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , Parcela))
                Cmd.Execute()
            Next

            MsgBox("Lançamento Agrupado Nr. " & Cd_Lancamento & " Gerado no Contas a Receber!", vbInformation, My.Application.Info.Title)
            Contas_AReceber()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the situation chosen in cmb_Situacao to every selected grid row (row selection, not
    ''' the X_BAIXAR tick). The installment is matched by CD_LANCAMENTO and NR_PARCELA.
    ''' </summary>
    Private Sub btn_Atualiza_Situacao_Titulo_Click(sender As Object, e As EventArgs) Handles btn_Atualiza_Situacao_Titulo.Click
        Try
            ' DefaultButton2 makes No the default answer, so pressing Enter cancels.
            If MsgBox("Confirma Atualizar Situação dos Títulos Selecionados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            For i As Integer = 0 To dgv_Contas_AReceber.RowCount - 1
                If dgv_Contas_AReceber.Rows(i).Selected Then
                    ' Indexes 0 to 4 set one of the five flags and clear the other four, so at
                    ' most one flag holds. Index 5 clears all of them, and any other index, such
                    ' as -1, leaves the row unchanged.
                    Select Case cmb_Situacao.SelectedIndex
                        Case 0 'Desconto
                            CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET X_DESCONTADO = 1, X_ENDOSSO = 0, X_SEM_LUCRO = 0, X_CARTORIO = 0, X_PROTESTADO = 0 " & _
                                            "   WHERE CD_LANCAMENTO = " & Val(dgv_Contas_AReceber.Rows(i).Cells("CD_LANCAMENTO").Value) & _
                                            " AND NR_PARCELA = " & Val(dgv_Contas_AReceber.Rows(i).Cells("NR_PARCELA").Value))
                        Case 1 'Endosso
                            CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET X_ENDOSSO    = 1, X_DESCONTADO = 0, X_SEM_LUCRO = 0, X_CARTORIO = 0, X_PROTESTADO = 0 " & _
                                            "WHERE CD_LANCAMENTO = " & Val(dgv_Contas_AReceber.Rows(i).Cells("CD_LANCAMENTO").Value) & _
                                            " AND NR_PARCELA = " & Val(dgv_Contas_AReceber.Rows(i).Cells("NR_PARCELA").Value))
                        Case 2 'Sem Lucro
                            CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET X_SEM_LUCRO  = 1, X_DESCONTADO = 0, X_ENDOSSO = 0, X_CARTORIO = 0, X_PROTESTADO = 0   " & _
                                            "WHERE CD_LANCAMENTO = " & Val(dgv_Contas_AReceber.Rows(i).Cells("CD_LANCAMENTO").Value) & _
                                            " AND NR_PARCELA = " & Val(dgv_Contas_AReceber.Rows(i).Cells("NR_PARCELA").Value))
                        Case 3 'Cartório
                            CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET X_CARTORIO   = 1, X_DESCONTADO = 0, X_ENDOSSO = 0, X_SEM_LUCRO = 0, X_PROTESTADO = 0  " & _
                                            "WHERE CD_LANCAMENTO = " & Val(dgv_Contas_AReceber.Rows(i).Cells("CD_LANCAMENTO").Value) & _
                                            " AND NR_PARCELA = " & Val(dgv_Contas_AReceber.Rows(i).Cells("NR_PARCELA").Value))
                        Case 4 'Protestado
                            CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET X_PROTESTADO = 1, X_DESCONTADO = 0, X_ENDOSSO = 0, X_SEM_LUCRO = 0, X_CARTORIO = 0    " & _
                                            "WHERE CD_LANCAMENTO = " & Val(dgv_Contas_AReceber.Rows(i).Cells("CD_LANCAMENTO").Value) & _
                                            " AND NR_PARCELA = " & Val(dgv_Contas_AReceber.Rows(i).Cells("NR_PARCELA").Value))
                        Case 5
                            CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET X_DESCONTADO = 0, X_ENDOSSO = 0, X_SEM_LUCRO = 0, X_CARTORIO = 0, X_PROTESTADO = 0    " & _
                                                               "WHERE CD_LANCAMENTO = " & Val(dgv_Contas_AReceber.Rows(i).Cells("CD_LANCAMENTO").Value) & _
                                                               " AND NR_PARCELA = " & Val(dgv_Contas_AReceber.Rows(i).Cells("NR_PARCELA").Value))
                    End Select

                End If
            Next
            ' The message shows even when no row was selected, and the grid is not reloaded here.
            MsgBox("Atualização Realizada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The button's Checked state shows or hides the situation panel; with an empty grid the button
    ''' is unchecked again and the panel stays closed.
    ''' </summary>
    Private Sub btn_SituacaoTitulos_Click(sender As Object, e As EventArgs) Handles btn_SituacaoTitulos.Click
        Try
            If dgv_Contas_AReceber.RowCount <= 0 Then
                btn_SituacaoTitulos.Checked = False
                Exit Sub
            End If

            If btn_SituacaoTitulos.Checked Then
                gb_Situacao_Titulo.Visible = True
                ' Opening the panel always resets the combo to index 0, Desconto.
                cmb_Situacao.SelectedIndex = 0
                cmb_Situacao.Focus()

            Else
                gb_Situacao_Titulo.Visible = False
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Imprimir_Recibos_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_Recibos.Click
        Relatorio_Recibos()
    End Sub

    Private Sub btn_Imprimir_Espelho_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_Espelho.Click

        ' The tab's caption picks the mirror report: True for payables, False for receivables. Any
        ' other caption prints nothing, so a renamed tab stops printing.
        Select Case tab_Titulos.SelectedTab.Text

            Case "Contas a Receber"
                Espelho_Titulos(False)

            Case "Contas a Pagar"
                Espelho_Titulos(True)

        End Select

    End Sub

#End Region

    ''' <summary>
    ''' This handler and the next three only report that the function is not available in the PDV
    ''' module.
    ''' </summary>
    Private Sub btn_Abrir_LancamentoSelecionado_Click(sender As Object, e As EventArgs) Handles btn_Abrir_LancamentoSelecionado.Click
        MsgBox("FUNÇÃO NÃO DISPONÍVEL NO MÓDULO PDV!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

    End Sub

    Private Sub btn_brirCadastroDaEntidadeSelecionada_Click(sender As Object, e As EventArgs) Handles btn_brirCadastroDaEntidadeSelecionada.Click
        MsgBox("FUNÇÃO NÃO DISPONÍVEL NO MÓDULO PDV!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

    End Sub

    Private Sub btn_AbrirHistoricoResumidoDaEntidadeSelecionada_Click(sender As Object, e As EventArgs) Handles btn_AbrirHistoricoResumidoDaEntidadeSelecionada.Click
        MsgBox("FUNÇÃO NÃO DISPONÍVEL NO MÓDULO PDV!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

    End Sub

    Private Sub AbrirNotaFiscal_VendaSelecionada_Click(sender As Object, e As EventArgs) Handles AbrirNotaFiscal_VendaSelecionada.Click
        MsgBox("FUNÇÃO NÃO DISPONÍVEL NO MÓDULO PDV!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

    End Sub

End Class
