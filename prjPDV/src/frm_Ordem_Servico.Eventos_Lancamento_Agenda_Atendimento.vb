' Event handlers for the service order's date, block, time, attendance type, work, third-party and
' price table fields, plus print, tracking and requisition buttons. Text boxes follow the same
' cycle: GotFocus calls ComFocus with a caption, LostFocus calls SemFocus, KeyPress passes each
' key through Numeros or Letras, and Validating either checks a date or time format or looks up a
' code in the database. Code lookups open an ADODB Recordset on the shared CnBanco connection,
' write the description to the matching label, and report problems through
' frm_Principal.ErrorProvider. Search buttons assign frm_Nome before calling Centra_Pesquisa. The
' tracking button joins invoice, order, fiscal coupon and event data keyed by lbl_Cod into one
' message box.
Imports System.Reflection
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

#Region "COMPONENTES"

    Private Sub txt_DtLancamento_GotFocus(sender As Object, e As EventArgs) Handles txt_DtLancamento.GotFocus
        ' The third argument to ComFocus differs by field: 0 for the date, block, time and
        ' third-party fields, and 1 for the attendance type, work and price table fields.
        Call ComFocus(txt_DtLancamento, "Data de Emissão.", 0)
    End Sub

    Private Sub txt_DtLancamento_LostFocus(sender As Object, e As EventArgs) Handles txt_DtLancamento.LostFocus
        Call SemFocus(txt_DtLancamento, 1)
    End Sub

    Private Sub txt_DtLancamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtLancamento.KeyPress
        ' The typed character goes to Numeros as an integer code, and the code it returns is
        ' turned back into a Char that replaces the key. Every numeric field here uses this same
        ' conversion.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtLancamento_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtLancamento.Validating

        Dim bVal As Boolean

        Try

            ' An empty date only shows the required-field message and does not set e.Cancel, so
            ' focus can still leave the field. Text made only of spaces fails both tests, so
            ' neither branch runs for it.
            If txt_DtLancamento.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtLancamento, "A Data de Lançamento é Obrigatório.")
            ElseIf Trim(txt_DtLancamento.Text) <> "" Then
                ' Format_Data receives both the control and its text. A False result cancels
                ' validation, which keeps focus in the date field.
                bVal = Format_Data(txt_DtLancamento, txt_DtLancamento.Text)
                If bVal = False Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            ' The exception is reported through Trata_Erros with the handler name from reflection
            ' and is not rethrown, so validation continues as though it had passed. Every handler
            ' below uses the same pattern.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_NrBloco_GotFocus(sender As Object, e As EventArgs) Handles txt_NrBloco.GotFocus
        Call ComFocus(txt_NrBloco, "Número do Bloco da OS.", 0)
    End Sub

    Private Sub txt_NrBloco_LostFocus(sender As Object, e As EventArgs) Handles txt_NrBloco.LostFocus
        Call SemFocus(txt_NrBloco, 1)
    End Sub

    Private Sub txt_NrBloco_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrBloco.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_HrSaida_GotFocus(sender As Object, e As EventArgs) Handles txt_HrSaida.GotFocus
        Call ComFocus(txt_HrSaida, "Hora de Saída.", 0)
    End Sub

    Private Sub txt_HrSaida_LostFocus(sender As Object, e As EventArgs) Handles txt_HrSaida.LostFocus
        Call SemFocus(txt_HrSaida, 1)
    End Sub

    Private Sub txt_HrSaida_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_HrSaida.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_HrSaida_Validating(sender As Object, e As CancelEventArgs) Handles txt_HrSaida.Validating

        Dim bVal As Boolean

        Try
            ' Exit time is optional: blank text clears the error icon, and only non-blank text
            ' must pass Format_Hora.
            If Trim(txt_HrSaida.Text) <> "" Then
                bVal = Format_Hora(txt_HrSaida, txt_HrSaida.Text)
                If bVal = False Then
                    e.Cancel = True
                End If
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_HrSaida, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_HrChegada_GotFocus(sender As Object, e As EventArgs) Handles txt_HrChegada.GotFocus
        Call ComFocus(txt_HrChegada, "Hora de Chegada.", 0)
    End Sub

    Private Sub txt_HrChegada_LostFocus(sender As Object, e As EventArgs) Handles txt_HrChegada.LostFocus
        Call SemFocus(txt_HrChegada, 1)
    End Sub

    Private Sub txt_HrChegada_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_HrChegada.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Arrival time uses the same optional rule as exit time.
    ''' </summary>
    Private Sub txt_HrChegada_Validating(sender As Object, e As CancelEventArgs) Handles txt_HrChegada.Validating

        Dim bVal As Boolean

        Try
            If Trim(txt_HrChegada.Text) <> "" Then
                bVal = Format_Hora(txt_HrChegada, txt_HrChegada.Text)
                If bVal = False Then
                    e.Cancel = True
                End If
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_HrChegada, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Nova_Anotacao_Agenda_Click(sender As Object, e As EventArgs) Handles btn_Nova_Anotacao_Agenda.Click

    End Sub

    Private Sub btn_Abrir_Agenda_Compromissos_Click(sender As Object, e As EventArgs) Handles btn_Abrir_Agenda_Compromissos.Click

    End Sub

    Private Sub btn_ImprimirOrdemDeServico_Mod2_Click(sender As Object, e As EventArgs) Handles btn_ImprimirOrdemDeServico_Mod2.Click
        ' Relatorio receives a model number: 2 and 3 for the two service order layouts, and 4 for
        ' the packing list below.
        Call Relatorio(2)
    End Sub

    Private Sub btn_ImprimirOrdemDeServico_Mod3_Click(sender As Object, e As EventArgs) Handles btn_ImprimirOrdemDeServico_Mod3.Click
        Call Relatorio(3)
    End Sub

    Private Sub btn_Imprimir_Romaneio_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_Romaneio.Click
        Call Relatorio(4)
    End Sub

    Private Sub txt_Tipo_Atendimento_GotFocus(sender As Object, e As EventArgs) Handles txt_Tipo_Atendimento.GotFocus
        Call ComFocus(txt_Tipo_Atendimento, "Tipo de Atendimento.", 1)
    End Sub

    Private Sub txt_Tipo_Atendimento_LostFocus(sender As Object, e As EventArgs) Handles txt_Tipo_Atendimento.LostFocus
        Call SemFocus(txt_Tipo_Atendimento, 1)
    End Sub

    Private Sub txt_Tipo_Atendimento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tipo_Atendimento.KeyDown

        Try
            ' Pressing the key stored in Cd_Campo_Pesq opens the same search that the button next
            ' to the field opens.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Tipo_Atendimento_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Tipo_Atendimento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Tipo_Atendimento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Tipo_Atendimento_Validating(sender As Object, e As CancelEventArgs) Handles txt_Tipo_Atendimento.Validating

        Dim strSQL As String

        Try

            ' When the text equals txt_DescCampo, validation returns at once, leaving the label
            ' and the error icon as they are.
            If txt_Tipo_Atendimento.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Any non-numeric text, including an empty box, clears the description and the error
            ' instead of cancelling, so the field may stay blank.
            If IsNumeric(txt_Tipo_Atendimento.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tipo de Atendimento."

                ' DoEvents lets the status bar repaint before the blocking query runs.
                Call Application.DoEvents()

                'ABRE RST DO CADASTRO
                Dim RstEstados As New Recordset

                With RstEstados

                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The code is appended to the SQL without quotes, which depends on the
                    ' IsNumeric check above.
                    strSQL = "SELECT DS_TIPO_ATENDIMENTO FROM DBO.TBL_TIPO_ATENDIMENTO WHERE CD_TIPO_ATENDIMENTO = " & txt_Tipo_Atendimento.Text

                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, RstEstados, strSQL)

                    strSQL = String.Empty

                    ' RecordCount is read from a client-side cursor. Zero rows cancels validation
                    ' so the user must correct the code, and otherwise the first row's description
                    ' fills the label.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Atendimento, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Tipo_Atendimento.Text = .Fields("DS_TIPO_ATENDIMENTO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Atendimento, "")
                    End If

                    .Close()

                    RstEstados = Nothing

                End With
            Else
                lbl_Tipo_Atendimento.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Atendimento, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Tipo_Atendimento_Click(sender As Object, e As EventArgs) Handles btn_Tipo_Atendimento.Click
        Try
            ' frm_Nome is assigned before the search form opens, and the suffix differs per field
            ' (_Tipo_Atendimento, _Obras, _Terceiro).
            frm_Nome = Me.Name & "_Tipo_Atendimento"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Tipo_Atendimento")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Detalhamento_Materia_Prima_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Materia_Prima.Click

    End Sub

    Private Sub btn_Gerar_Requisicao_Produtos_Click(sender As Object, e As EventArgs) Handles btn_Gerar_Requisicao_Produtos.Click
        ' Builds the product requisition through Gerar_Requisicao.
        Call Gerar_Requisicao()
    End Sub

    Private Sub btn_Rastreamento_Click(sender As Object, e As EventArgs) Handles btn_Rastreamento.Click

        Dim strSQL, strVenda, strVendaPedido, strCupomFiscal, strEvento, strMsg As String

        Try

            ' Without a numeric order code in lbl_Cod, the button returns with no message and no
            ' query.
            If Not IsNumeric(lbl_Cod.Text) Then
                Exit Sub
            End If

            ' These three strings start empty because the final message includes only the
            ' non-blank ones.
            strVenda = ""
            strVendaPedido = ""
            strCupomFiscal = ""

            frm_Principal.st_Status.Text = "Aguarde... Buscando Nota Faturamento."

            Call Application.DoEvents()

            Dim Rst As New Recordset

            With Rst

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Matches the order either as the invoice's own CD_ORDEM_SERVICO or as a whole
                ' number, not bordered by other digits, inside CD_ORDENS_SERVICO_IMPORTADOS.
                strSQL = "SELECT CD_LANCAMENTO, NR_DOCUMENTO, CD_ORDEM_SERVICO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_ORDEM_SERVICO = " & lbl_Cod.Text & ")" & _
                         " OR ('.' + CD_ORDENS_SERVICO_IMPORTADOS + '.' LIKE '%[^0-9]" & lbl_Cod.Text & "[^0-9]%')"

                ' Example: with lbl_Cod = 12 and the imported list "5,12,30", the wrapped value
                ' ".5,12,30." matches through ",12,". A list holding only "112" does not match.
                ' The added dots give a number at the start or end of the list a non-digit
                ' neighbour on each side.
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst, strSQL)

                strSQL = String.Empty

                If .RecordCount > 0 Then

                    ' Each invoice row with a numeric NR_DOCUMENTO overwrites strVenda. For rows
                    ' (100, 7) then (101, 8), the result is "Nota 101" plus "Lançamento 8", and a
                    ' later row without a document number appends its entry to the previous text.
                    Do While Not .EOF

                        If IsNumeric(.Fields("NR_DOCUMENTO").Value) Then
                            strVenda = "Nota Fiscal de Venda Nr.: " & .Fields("NR_DOCUMENTO").Value
                        End If

                        If Trim(strVenda) <> "" Then
                            If IsNumeric(.Fields("CD_LANCAMENTO").Value) Then
                                strVenda = strVenda & vbNewLine & "Lançamento de Venda Nr.: " & .Fields("CD_LANCAMENTO").Value
                            End If
                        Else
                            If IsNumeric(.Fields("CD_LANCAMENTO").Value) Then
                                strVenda = "Lançamento de Venda Nr.: " & .Fields("CD_LANCAMENTO").Value
                            End If
                        End If

                        .MoveNext()

                    Loop

                End If

                frm_Principal.st_Status.Text = "Aguarde... Buscando Pedidos."

                Call Application.DoEvents()

                ' State 1 means the Recordset is open. The one Recordset is closed here so it can
                ' be reused for the next query.
                If .State = 1 Then .Close()

                strSQL = "SELECT CD_PEDIDO FROM DBO.TBL_PEDIDOS WHERE CD_ORDEM_SERVICO = " & lbl_Cod.Text

                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst, strSQL)

                strSQL = String.Empty

                ' Only the first matching order is reported.
                If .RecordCount > 0 Then
                    strVendaPedido = "Lançamento em Pedidos Nr.: " & .Fields("CD_PEDIDO").Value
                End If

                frm_Principal.st_Status.Text = "Aguarde... Buscando Cupom Fiscal."

                Call Application.DoEvents()

                If .State = 1 Then .Close()

                strSQL = "SELECT NR_SERIE, NR_CUPOM_FISCAL FROM DBO.TBL_PDV WHERE CD_DAV_OS = " & lbl_Cod.Text

                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst, strSQL)

                strSQL = String.Empty

                ' Only the first PDV row is read, and it counts only if NR_CUPOM_FISCAL is
                ' numeric.
                If .RecordCount > 0 Then

                    If IsNumeric(.Fields("NR_CUPOM_FISCAL").Value) Then
                        strCupomFiscal = "Lançamento em Cupom Fiscal Nr.: " & .Fields("NR_CUPOM_FISCAL").Value & " Impressora: " & .Fields("NR_SERIE").Value
                    End If

                End If

            End With

            If Rst.State = 1 Then Rst.Close()

            Rst = Nothing

            strEvento = ""

            ' Busca_Campo_Tabela returns CD_EVENTO for this order as text. The Trim test below
            ' treats a blank result as no event found.
            strEvento = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "CD_EVENTO", "TBL_ENTIDADES_EVENTOS", "CD_ORDEM_SERVICO = " & lbl_Cod.Text, "", "", False)

            If Trim(strEvento) <> "" Then
                strEvento = "Evento Nr.: " & strEvento
            End If

            strMsg = ""

            ' The header is added only when at least one of the four sources produced text. strMsg
            ' then decides between the details box and the not-found warning.
            If Trim(strVenda) <> "" Or Trim(strVendaPedido) <> "" Or Trim(strCupomFiscal) <> "" Or Trim(strEvento) <> "" Then
                strMsg = "Detalhes do Rastreamento." & vbNewLine & vbNewLine
            End If

            ' Sections appear in a fixed order: invoice, order, fiscal coupon, then event, each on
            ' its own line.
            If Trim(strMsg) <> "" Then

                If Trim(strVenda) <> "" Then
                    strMsg = strMsg & vbNewLine & strVenda
                End If

                If Trim(strVendaPedido) <> "" Then
                    strMsg = strMsg & vbNewLine & strVendaPedido
                End If

                If Trim(strCupomFiscal) <> "" Then
                    strMsg = strMsg & vbNewLine & strCupomFiscal
                End If

                If Trim(strEvento) <> "" Then
                    strMsg = strMsg & vbNewLine & strEvento
                End If

                MsgBox(strMsg, MsgBoxStyle.Information, My.Application.Info.Title)

            Else
                MsgBox("NENHUM REGISTRO LOCALIZADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Obra_GotFocus(sender As Object, e As EventArgs) Handles txt_Obra.GotFocus
        ' The work field uses the same focus, key and search-key handling as the attendance type
        ' field.
        Call ComFocus(txt_Obra, "Código do Obra.", 1)
    End Sub

    Private Sub txt_Obra_LostFocus(sender As Object, e As EventArgs) Handles txt_Obra.LostFocus
        Call SemFocus(txt_Obra, 1)
    End Sub

    Private Sub txt_Obra_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Obra.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Obra_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Obra.KeyDown

        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Obra_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Obra_Validating(sender As Object, e As CancelEventArgs) Handles txt_Obra.Validating

        Dim strSQL As String

        Try

            ' The same txt_DescCampo shortcut as in the attendance type lookup skips validation.
            If txt_Obra.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Obra.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Obra."

                Call Application.DoEvents()

                'ABRE RST DO CADASTRO
                Dim RstEstados As New Recordset
                RstEstados.ActiveConnection = CnBanco
                RstEstados.CursorLocation = CursorLocationEnum.adUseClient

                strSQL = "SELECT DS_OBRA FROM DBO.TBL_OBRAS WHERE CD_OBRA = " & txt_Obra.Text

                ' Unlike the other lookups, this one opens the Recordset itself and retries Open
                ' for as long as Get_DeadLock returns True for the error. A False result leaves
                ' the loop.
                While (True)
                    Try
                        RstEstados.Open(strSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        Exit While
                    Catch ex As Exception
                        If Get_DeadLock(MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message & vbNewLine & "Comando: " & strSQL) Then
                            Continue While
                        Else
                            Exit While
                        End If
                    End Try
                End While

                strSQL = String.Empty

                ' Zero rows cancels with an error message. Otherwise DS_OBRA from the first row
                ' fills lbl_Obra and the error is cleared.
                If RstEstados.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "Nenhum Regisro com este Código")
                    e.Cancel = True
                Else
                    lbl_Obra.Text = RstEstados.Fields("DS_OBRA").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "")
                End If

                RstEstados.Close()

                RstEstados = Nothing

            Else
                ' Non-numeric or empty text clears the work description and the error without
                ' cancelling.
                lbl_Obra.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Obra_Click(sender As Object, e As EventArgs) Handles btn_Obra.Click
        Try
            frm_Nome = Me.Name & "_Obras"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Obras")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Itens_NF_Entrada_Vinculados_Click(sender As Object, e As EventArgs) Handles btn_Itens_NF_Entrada_Vinculados.Click

    End Sub

    Private Sub txt_Terceiro_GotFocus(sender As Object, e As EventArgs) Handles txt_Terceiro.GotFocus
        ' Uses caption flag 0, unlike the other lookup fields, which pass 1.
        Call ComFocus(txt_Terceiro, "Código do Vendedor.", 0)
    End Sub

    Private Sub txt_Terceiro_LostFocus(sender As Object, e As EventArgs) Handles txt_Terceiro.LostFocus
        Call SemFocus(txt_Terceiro, 1)
    End Sub

    Private Sub txt_Terceiro_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Terceiro.KeyPress
        ' Letras handles the KeyChar directly rather than through Numeros, so non-numeric text can
        ' reach Validating and trigger the name search below.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Terceiro_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Terceiro.KeyDown

        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Terceiro_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Terceiro_Validating(sender As Object, e As CancelEventArgs) Handles txt_Terceiro.Validating

        Dim strSQL As String

        Try

            ' The same txt_DescCampo shortcut as in the other lookups skips validation.
            If txt_Terceiro.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Terceiro.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."

                Call Application.DoEvents()

                'ABRE RST DO CADASTRO
                Dim RstEstados As New Recordset

                With RstEstados

                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' A numeric code is looked up in TBL_ENTIDADES, and DS_ENTIDADE from the first
                    ' row fills lbl_Terceiro.
                    strSQL = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Terceiro.Text

                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, RstEstados, strSQL)

                    strSQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Terceiro, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Terceiro.Text = .Fields("DS_ENTIDADE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Terceiro, "")
                    End If

                    .Close()

                    RstEstados = Nothing

                End With
            Else

                If txt_Terceiro.Text <> "" Then

                    ' Non-empty, non-numeric text opens the entity search, with frm_Nome and the
                    ' title set the same way btn_Terceiro_Click sets them. Validation is not
                    ' cancelled on this path.
                    frm_Nome = Me.Name & "_Terceiro"
                    frm_PesqEntidades.Text = "Pesquisa Entidades"

                    Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

                    ' Focus returns to the field after the search window closes.
                    txt_Terceiro.Focus()

                ElseIf Not IsNumeric(txt_Terceiro.Text) Then

                    ' Reached only for empty text, because this branch already excludes numeric
                    ' text. The label and the error are cleared.
                    lbl_Terceiro.Text = ""

                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Terceiro, "")

                End If

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Terceiro_Click(sender As Object, e As EventArgs) Handles btn_Terceiro.Click

        Try

            ' frm_Nome and the search form's title must both be set before Centra_Pesquisa. The
            ' typed Validating path repeats these same three steps.
            frm_Nome = Me.Name & "_Terceiro"
            frm_PesqEntidades.Text = "Pesquisa Entidades"

            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Tabela_Preco_GotFocus(sender As Object, e As EventArgs) Handles txt_Tabela_Preco.GotFocus
        ' The price table field has only focus handlers here, with caption flag 1.
        Call ComFocus(txt_Tabela_Preco, "Código da Tabela de Preços.", 1)
    End Sub

    Private Sub txt_Tabela_Preco_LostFocus(sender As Object, e As EventArgs) Handles txt_Tabela_Preco.LostFocus
        Call SemFocus(txt_Tabela_Preco, 1)
    End Sub

#End Region

End Class
