' Sends or cancels a fiscal coupon for a PDV sale, choosing its mode at Load from the global
' frm_Nome. Load keeps that name in Nome_Origem, sets the button caption and the sale key
' Cod_Lancamento, or, for batch sending, listaCupom. The button click branches on that caption to
' transmission or cancellation. Transmission checks the freight field, may ask about contingency
' printing, then calls gerarXmlEnvioMFe for each coupon. On close, the emission type and series
' chosen are written back to TBL_PDV for Cod_Lancamento.
Imports ADODB
Imports Pririro
Imports Pririro.Fiscal
Imports Mivorio.Empresarial.Utilitarios
Imports System.ComponentModel
Public Class frmTransmitirMFe

    ''' <summary>
    ''' CD_PDV of the sale row the form acts on; the multiple-transmission mode never assigns it, so
    ''' it stays 0 there.
    ''' </summary>
    Dim Cod_Lancamento As Long = 0
    Dim codEquipamento As String = String.Empty
    ''' <summary>
    ''' Snapshot of frm_Nome taken at Load, so later writes to the global do not change which caller
    ''' the form serves.
    ''' </summary>
    Dim Nome_Origem As String = String.Empty
    Private Sub frm_SATCFe_Transmitir_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try

            ' NR_TIPO_NFE receives the first character of the selected emission-type text, so the
            ' stored type depends on how the combo items begin.
            CnBanco.Execute("UPDATE DBO.TBL_PDV " &
                            "SET NR_TIPO_NFE = " & Mid(cmb_Tipo_Emissao_SATCFe.Text, 1, 1) &
                            ", CD_SERIE_NF = " & Cd_Serie_SAT_CFe &
                            " WHERE CD_PDV = " & Cod_Lancamento)

            ' Runs with the same CD_PDV filter and table as the UPDATE, after the row already
            ' holds its new values.
            GravarMD5(String.Format("CD_PDV = {0}", Cod_Lancamento), "TBL_PDV", "")

            ' Reached only when the statements above succeed; an exception skips it and goes to
            ' Trata_Erros.
            Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Transmitir_Click(sender As Object, e As EventArgs) Handles btn_Transmitir.Click

        ' Disabled while the call runs so a second click cannot start it again. The caption picks
        ' the action, and "Consultar SAT CF-e" matches no Case, so in that mode a click does
        ' nothing.
        btn_Transmitir.Enabled = False
        Select Case btn_Transmitir.Text
            Case "Transmitir SAT CF-e"
                Transmitir_SATCFe()
            Case "Cancelar SAT CF-e"
                Cancelar_SATCFe()

        End Select
        btn_Transmitir.Enabled = True
    End Sub

    ''' <summary>
    ''' In batch mode Load points this at the managing form's list, so both forms share the same
    ''' List object.
    ''' </summary>
    Public listaCupom As New List(Of Integer)

    Private Sub Transmitir_SATCFe()

        ' Runs before any validation, so a session number is generated even when the send is
        ' stopped below.
        EquipamentoSAT.GeraNumeroSessao()

        Try
            ' Only non-numeric codes are flagged here; empty or unknown codes are flagged by
            ' txt_Frete_Validating. When Verifica_ErrorProvider returns True, nothing is sent and
            ' focus moves to the flagged field.
            If IsNumeric(txt_Frete.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
            End If

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' Only the frm_Principal_Transmitir origin with emission index 1 (contingency) can set
            ' this False, and answering No there aborts the whole send.
            Dim fInutilizarDanfe As Boolean = True

            Select Case Nome_Origem
                Case "frm_Principal_Transmitir"
                    If cmb_Tipo_Emissao_SATCFe.SelectedIndex = 1 Then
                        If MsgBox("IMPRIMIR DANFE MFE CF-e EM CONTINGÊNCIA [OFF-LINE]?", vbYesNo + vbQuestion, My.Application.Info.Title) = vbYes Then
                            fInutilizarDanfe = False
                        Else
                            Exit Sub
                        End If
                    End If
            End Select

            ' Contingency only adds this reminder; XML generation below still runs.
            If fInutilizarDanfe = False Then
                MsgBox("A TRANSMISSÃO DO MFE CF-e DEVE SER REALIZADA VIA SITE SEFAZ-SP " & vbCrLf &
                       "DE ACORDO COM O PRAZO DA LEGISLAÇÃO EM VIGOR." & vbCrLf, vbInformation + vbOKOnly, My.Application.Info.Title)
            End If

            ' Batch codes are processed in list order. An exception on one stops the loop, skips
            ' the success message and leaves the form open.
            If (listaCupom.Count > 0) Then
                For Each c In listaCupom
                    gerarXmlEnvioMFe(c, cmb_Modelo_Impressao.Text)
                Next
            Else
                gerarXmlEnvioMFe(Cod_Lancamento, cmb_Modelo_Impressao.Text)
            End If

            ' Shown whenever no exception escaped the generation calls.
            MsgBox("MF-e transmitida com sucesso!", vbInformation, "Sucesso")
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Cancellation skips the freight check and session number used by transmission and closes the
    ''' form right after the call.
    ''' </summary>
    Private Sub Cancelar_SATCFe()
        gerarXmlCancelamentoMFe(Cod_Lancamento, cmb_Modelo_Impressao.Text)
        Me.Close()
    End Sub

    Private Sub frm_SATCFe_Transmitir_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Carrega_Configuracoes_Formulario(Me)

            ' Compact size is the default; the two transmit modes enlarge to 503x418 and show
            ' pnl_Principal.
            Me.Size = New Size(503, 220)

            Nome_Origem = frm_Nome
            ' Both combos start at their first item; Get_Dados_SATCFe may then move the emission
            ' type to index 1.
            cmb_Modelo_Impressao.SelectedIndex = 0
            cmb_Tipo_Emissao_SATCFe.SelectedIndex = 0
            Select Case frm_Nome
                Case "frm_Principal_Transmitir"
                    Me.Size = New Size(503, 418)
                    pnl_Principal.Visible = True
                    btn_Transmitir.Text = "Transmitir SAT CF-e"
                    ' The status text is converted implicitly to Long; non-numeric text throws and
                    ' is handled by the Catch.
                    Cod_Lancamento = frm_Principal.st_PDV.Text

                Case "frm_Principal_Cancelar"
                    btn_Transmitir.Text = "Cancelar SAT CF-e"
                    Cod_Lancamento = frm_Principal.st_PDV.Text
                    Get_Dados_SATCFe()

                Case "frm_SATCFe_Gerenciamento_Transmitir"
                    Me.Size = New Size(503, 418)
                    pnl_Principal.Visible = True
                    btn_Transmitir.Text = "Transmitir SAT CF-e"
                    Cod_Lancamento = frm_SATCFe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value
                    Get_Dados_SATCFe()

                Case "frm_SATCFe_Gerenciamento_Cancelar"
                    btn_Transmitir.Text = "Cancelar SAT CF-e"
                    Cod_Lancamento = frm_SATCFe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value
                    Get_Dados_SATCFe()

                Case "frm_SATCFe_Gerenciamento_Consultar"
                    btn_Transmitir.Text = "Consultar SAT CF-e"
                    Cod_Lancamento = frm_SATCFe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value
                    Get_Dados_SATCFe()

                ' Batch mode sets neither caption nor Cod_Lancamento here, and takes the list only
                ' when it is non-empty.
                Case "frm_SATCFe_Gerenciamento_TransmitirMultiplos"

                    If (frm_SATCFe_Gerenciamento.listaCupomTransmissao.Count > 0) Then
                        listaCupom = frm_SATCFe_Gerenciamento.listaCupomTransmissao
                    End If
            End Select
            Dim C As New CancelEventArgs

            frm_Principal.st_Status.Text = "Definindo Tipo de Frete."
            ' Freight defaults to code 9 and validation is called directly with a fresh
            ' CancelEventArgs, so lbl_Frete is filled or the error set before the user touches the
            ' field; any Cancel it sets is ignored.
            txt_Frete.Text = 9
            txt_Frete_Validating(Me, C)

            ' Validating skips the lookup when the text equals txt_DescCampo; clearing it keeps
            ' the next validation from being skipped by a stale value.
            txt_DescCampo = ""

            ' Only a warning: the form stays open and Cd_Serie_SAT_CFe is still written on close.
            If Cd_Serie_SAT_CFe <= 0 Then MsgBox("NENHUMA SÉRIE SAT CF-e LOCALIZADA!" & vbCrLf &
                                                 "CADASTRE UMA SÉRIE SAT CF-e.", vbExclamation +
                                                 vbOKOnly, My.Application.Info.Title)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Get_Dados_SATCFe()
        Dim SQL As String

        Try
            '=========================== Definindo Status
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados CF-e."
            ' Lets the status bar repaint before the blocking query.
            Application.DoEvents()


            Dim RST As New Recordset    'Cria o Recordset
            SQL = ""

            With RST
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the
                ' checks below rely on.
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            SQL = "SELECT CD_STATUS_NFE_RETORNO, DS_STATUS_NFE_RETORNO, NR_CHAVE_NFE, NR_TIPO_NFE FROM DBO.SEL_PDV_PESQUISA_NFCE WHERE CD_PDV = " & Cod_Lancamento

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RST, SQL)

            SQL = String.Empty
            If RST.RecordCount > 0 Then
                If Not IsDBNull(RST.Fields("NR_CHAVE_NFE").Value) Then ed_SATCFe.Text = RST.Fields("NR_CHAVE_NFE").Value

                ' A stored type other than 1 (for example 2) locks both combos and forces
                ' contingency index 1; 1 or a non-numeric value leaves them editable, so the type
                ' written on close follows this choice.
                If (IsNumeric(RST.Fields("NR_TIPO_NFE").Value)) Then
                    If RST.Fields("NR_TIPO_NFE").Value <> 1 Then
                        'Desativando
                        cmb_Modelo_Impressao.Enabled = False
                        lab_Modelo_Impressao.Enabled = False
                        cmb_Tipo_Emissao_SATCFe.Enabled = False
                        lab_Tipo_Emissao_SATCFe.Enabled = False
                        'Contingência
                        cmb_Tipo_Emissao_SATCFe.SelectedIndex = 1
                    End If
                End If


            Else
                ' This runs from Load, so Close is queued rather than called; the form closes
                ' after Load ends, and FormClosed still writes the row.
                MsgBox("NENHUM DOCUMENTO LOCALIZADO!" & vbCrLf &
                       "CÓDIGO LANÇAMENTO: " & Cod_Lancamento, vbExclamation + vbOKOnly, My.Application.Info.Title)
                ' With no matching row, only this form is closed.
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            End If

            RST.Close()
            RST = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Frete_GotFocus(sender As Object, e As EventArgs) Handles txt_Frete.GotFocus
        ComFocus(txt_Frete, "Código do Frete.", 1)
    End Sub

    Private Sub txt_Frete_LostFocus(sender As Object, e As EventArgs) Handles txt_Frete.LostFocus
        SemFocus(txt_Frete, 1)
    End Sub

    Private Sub txt_Frete_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Frete.KeyPress
        ' The key is replaced by whatever character Numeros returns for its code, so that helper
        ' decides what can be typed.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Frete_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Frete.KeyDown
        Try
            ' A key equal to Cd_Campo_Pesq opens the freight search, the same as the button.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Frete_Click(sender, e)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Frete_Validating(sender As Object, e As CancelEventArgs) Handles txt_Frete.Validating
        Dim SQL As String = ""

        Try

            ' Empty text sets the error and clears the label but does not cancel, so focus can
            ' still leave the field.
            If txt_Frete.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
                lbl_Frete.Text = ""
            Else
                If txt_Frete.Text = txt_DescCampo Then Exit Sub
                If IsNumeric(txt_Frete.Text) Then
                    '=============================== Definindo Status
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Frete."
                    Application.DoEvents()

                    '=============================== Status Sistema
                    Dim RST As New Recordset    'Cria o Recordset

                    With RST
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                    End With

                    SQL = "SELECT DS_FRETE FROM DBO.TBL_FRETES WHERE CD_FRETE = " & txt_Frete.Text

                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RST, SQL)
                    SQL = String.Empty
                    ' An unknown code cancels validation, keeping focus in the field; a found code
                    ' shows DS_FRETE and clears the error by passing an empty message.
                    If RST.RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        lbl_Frete.Text = RST.Fields("DS_FRETE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "")
                    End If

                    RST.Close()
                    RST = Nothing

                Else
                    lbl_Frete.Text = ""
                    ' Non-numeric text is flagged without cancelling, so the send is blocked later
                    ' by the error check instead.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
                End If

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Frete_Click(sender As Object, e As EventArgs) Handles btn_Frete.Click
        Try
            ' This overwrites frm_Nome with "frmTransmitirMFe_Frete". The contingency prompt
            ' in Transmitir_SATCFe uses the name saved at Load, so it still matches
            ' "frm_Principal_Transmitir".
            frm_Nome = Me.Name & "_Frete"
            Centra_Pesquisa(frm_PesqPadrao, "")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_SATCFe_Transmitir_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Focus goes to the button only when it is enabled, because a disabled control cannot take
        ' focus.
        If btn_Transmitir.Enabled Then btn_Transmitir.Focus()
    End Sub
End Class
