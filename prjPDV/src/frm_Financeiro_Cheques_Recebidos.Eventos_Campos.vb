' Handles the field events of the received-cheques form. Focus handlers pass each box to ComFocus
' and SemFocus, and key filters replace each typed character with the result of Numeros or
' NumerosD. Validating handlers check required fields and look up codes through CnBanco, marking
' problems on the shared frm_Principal.ErrorProvider and cancelling when a code is not found, so
' focus stays in the box. The search key Cd_Campo_Pesq goes to the button handlers, which set the
' shared frm_Nome before calling Centra_Pesquisa. Closing offers to save an unsaved record, then
' refuses to close while the provider still holds an error.
Option Explicit On
Imports ADODB

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Imports System.Drawing.Printing

Imports nMivorio.Tools
Imports Mivorio.Empresarial.Design.ViewModels


Partial Public Class frm_Financeiro_Cheques_Recebidos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a user whose permission row has X_Alterar True goes through these checks. Any other
    ''' user closes with no prompt and no error-provider check.
    ''' </summary>
    Private Sub frm_Financeiro_Cheques_Recebidos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    ' A disabled btn_Editar brings up the three-way prompt. DefaultButton3 makes
                    ' Cancel the default, so pressing Enter keeps the form open.
                    Select Case MsgBox(Me.Text & " não salvo." & ChrW(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel
                            ' Exit Sub also skips the error-provider check below, so cancelling
                            ' never reports field errors.
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            ' Any error that Gravar leaves on the provider is found by the check
                            ' after the Select, which then blocks the close.
                            Gravar(0)
                        Case MsgBoxResult.No
                            ' Answering No clears every mark on the shared provider, so the check
                            ' after the Select returns no error and the close goes ahead.
                            Call frm_Principal.ErrorProvider.Clear()
                            ' Only when the MDI parent is closing is the form disposed here,
                            ' inside its own FormClosing.
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                Me.Dispose()
                            End If
                        Case Else
                    End Select
                End If
                ' This also runs when btn_Editar is enabled, so any field error left on the
                ' provider cancels the close.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ' A close validates no box, as under .NET, where Mono's Form.Close validates every one (the
    ' bank's, holding CD_BACEN, would be looked up as a bank's number): FormClosing's checks decide.
    Public Overrides Function ValidateChildren() As Boolean
        Return True
    End Function

#Region "TRATAMENTO DE EVENTOS DOS CAMPOS"

#Region "VALOR DO CHEQUE"
    Private Sub txt_VlCheque_GotFocus(sender As Object, e As EventArgs) Handles txt_VlCheque.GotFocus
        Try
            Call ComFocus(txt_VlCheque, "Valor do Cheque.", 0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlCheque_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlCheque.KeyPress
        ' Unlike the Numeros filters, NumerosD also receives the text already in the active
        ' control, which is this box while it has focus. Its result replaces the typed character.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlCheque_LostFocus(sender As Object, e As EventArgs) Handles txt_VlCheque.LostFocus
        Try
            Call SemFocus(txt_VlCheque, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlCheque_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlCheque.Validating
        Try
            ' Text equal to txt_DescCampo skips every step below, and the label and the error mark
            ' stay as they were.
            If txt_VlCheque.Text = txt_DescCampo Then
                Exit Sub
            End If
            ' Formata_Campos runs before the amount is read back from the box.
            Formata_Campos()

            ' CDec throws on text that is not a number, empty text included. The Catch reports the
            ' error, and the line that clears the mark is not reached.
            lbl_ValorExtenso.Text = NumeroToExtenso(CDec(txt_VlCheque.Text))

            Provider_Erro(frm_Principal.ErrorProvider, txt_VlCheque, "")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "OBSERVAÇÕES"
    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown
        Try
            ' Enter in the notes field saves instead of moving on. SuppressKeyPress keeps the
            ' Enter from reaching the box as a typed character.
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                ' A non-numeric lbl_Cod means the record has no code yet, so it is saved without
                ' asking. If lbl_Cod is still non-numeric afterwards, the save did not complete
                ' and the handler stops.
                If Not IsNumeric(lbl_Cod.Text) Then
                    Call Gravar(0)
                    If Not IsNumeric(lbl_Cod.Text) Then
                        Exit Sub
                    End If
                Else
                    ' An existing record is saved only after confirmation, and only for a user
                    ' with X_ALTERAR whose btn_Editar is disabled.
                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                        If btn_Editar.Enabled = False Then
                            If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                Call Gravar(0)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus
        Try
            Call ComFocus(txt_OBS, "Observações Gerais.", 0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        Try
            Call SemFocus(txt_OBS, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "EMISSOR"
    Private Sub txt_Emissor_GotFocus(sender As Object, e As EventArgs) Handles txt_Emissor.GotFocus
        Call ComFocus(txt_Emissor, "Cheque Nominal.", 0)
    End Sub

    Private Sub txt_Emissor_LostFocus(sender As Object, e As EventArgs) Handles txt_Emissor.LostFocus
        Call SemFocus(txt_Emissor, 1)
    End Sub
#End Region

#Region "DATA DE VIRADA"
    Private Sub txt_DtBomPara_GotFocus(sender As Object, e As EventArgs) Handles txt_DtBomPara.GotFocus
        Try
            Call ComFocus(txt_DtBomPara, "Data de Lançamento Contábil.", 0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtBomPara_LostFocus(sender As Object, e As EventArgs) Handles txt_DtBomPara.LostFocus
        Try
            Call SemFocus(txt_DtBomPara, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtBomPara_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtBomPara.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtBomPara_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtBomPara.Validating
        Try
            ' An empty date only sets the error and does not cancel. Text made of spaces passes
            ' neither test, so it is neither flagged nor formatted.
            If txt_DtBomPara.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtBomPara, "A Data de Contábil é Obrigatória.")
            Else
                If Trim(txt_DtBomPara.Text) <> "" Then
                    ' Format_Data receives the box and its text. A result that CBool turns into
                    ' False keeps focus in the date box.
                    If Not CBool(Format_Data(txt_DtBomPara, txt_DtBomPara.Text)) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "DOCUMENTO"
    Private Sub txt_Documento_Validating(sender As Object, e As CancelEventArgs) Handles txt_Documento.Validating
        Try
            ' Text equal to txt_DescCampo is not checked. Blank or space-only text is flagged, but
            ' focus may still leave.
            If txt_Documento.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_Documento.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Documento, "O número do Documento é Obrigatório.")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Documento, "")
            End If


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "VENDEDOR"
    Private Sub txt_Vendedor_GotFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.GotFocus
        Try
            Call ComFocus(txt_Vendedor, "Código do Vendedor.", 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Vendedor_LostFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.LostFocus
        Try
            Call SemFocus(txt_Vendedor, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Vendedor_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Vendedor.KeyDown
        Try
            ' The field search key opens the same vendor search as the button. The KeyEventArgs is
            ' passed as the EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Vendedor_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Vendedor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Vendedor.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_Validating(sender As Object, e As CancelEventArgs) Handles txt_Vendedor.Validating
        Try
            Dim TbRm As Recordset
            Dim sSQL As String

            If txt_Vendedor.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Non-numeric text, empty included, clears the label and the mark without error, so
            ' the vendor field is optional.
            If IsNumeric(txt_Vendedor.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                System.Windows.Forms.Application.DoEvents()
                TbRm = New Recordset

                With TbRm
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                ' Only entities with X_VENDEDOR = 1 match, plus whatever condition
                ' Get_Filtro_Entidade_Filial appends for this form. An entity code that exists but
                ' is not flagged as a vendor returns no row and gets the no-vendor message.
                sSQL = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor.Text & " AND X_VENDEDOR = 1" & Get_Filtro_Entidade_Filial(Me)
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbRm, sSQL)
                sSQL = ""
                ' The Finally closes the recordset even when reading DS_ENTIDADE throws. The outer
                ' Catch then reports the error.
                Try
                    If TbRm.RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Vendedor com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Vendedor.Text = TbRm.Fields("DS_ENTIDADE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
                    End If
                Finally
                    If TbRm.State = ObjectStateEnum.adStateOpen Then
                        TbRm.Close()
                    End If
                End Try
                TbRm = Nothing
            Else
                lbl_Vendedor.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
            End If


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Vendedor_Click(sender As Object, e As EventArgs) Handles btn_Vendedor.Click
        Try
            ' The entity search also opens frm_PesqEntidades but sets the bare form name. The
            ' _Vendedor suffix and the "frm_Vendedor" argument are what tell the two requests
            ' apart.
            frm_Nome = Me.Name & "_Vendedor"
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "PRACA"
    Private Sub txt_Praca_GotFocus(sender As Object, e As EventArgs) Handles txt_Praca.GotFocus
        Try
            Call ComFocus(txt_Praca, "Código da Praça.", 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Praca_LostFocus(sender As Object, e As EventArgs) Handles txt_Praca.LostFocus
        Try
            Call SemFocus(txt_Praca, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Praca_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Praca.KeyDown
        Try
            ' The field search key opens the same place search as the button.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Praca_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Praca_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Praca.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Praca_Validating(sender As Object, e As CancelEventArgs) Handles txt_Praca.Validating
        Try
            If txt_Praca.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' As with the vendor, non-numeric or empty text clears the label and the mark, so the
            ' place is optional.
            If IsNumeric(txt_Praca.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Praça."
                System.Windows.Forms.Application.DoEvents()
                Dim TbRm As New Recordset
                Dim sSQL As String

                With TbRm
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                ' The place code is a city code. A hit shows the city name, a slash, then the
                ' state, taken from DS_CIDADE and DS_UF.
                sSQL = "SELECT CD_CIDADE, DS_CIDADE, DS_UF FROM DBO.TBL_ENDERECO_CIDADES WHERE CD_CIDADE = " & txt_Praca.Text
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbRm, sSQL)
                sSQL = ""
                If TbRm.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Praca, "Nenhuma Cidade com este Código.")
                    e.Cancel = True
                Else
                    lbl_Praca.Text = TbRm.Fields("DS_CIDADE").Value & "/" & TbRm.Fields("DS_UF").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Praca, "")
                End If

                TbRm.Close()
                TbRm = Nothing
            Else
                lbl_Praca.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Praca, "")
            End If


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Praca_Click(sender As Object, e As EventArgs) Handles btn_Praca.Click
        Try
            ' frm_Nome must name this form before the city search opens.
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqCidade, "frm_Cidade")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "BACEN"
    Private Sub txt_Bacen_GotFocus(sender As Object, e As EventArgs) Handles txt_Bacen.GotFocus
        Call ComFocus(txt_Bacen, "Código do Banco Central.", 1)
    End Sub

    Private Sub txt_Bacen_LostFocus(sender As Object, e As EventArgs) Handles txt_Bacen.LostFocus
        Call SemFocus(txt_Bacen, 1)
    End Sub

    Private Sub txt_Bacen_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Bacen.KeyDown
        Try
            ' The field search key opens the same bank search as the button.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Bacen_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Bacen_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Bacen.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Bacen_Validating(sender As Object, e As CancelEventArgs) Handles txt_Bacen.Validating
        Try

            Dim TbRm As Recordset
            Dim sSQL As String

            ' The bank is required. Empty text is flagged before the txt_DescCampo test, without
            ' cancelling, so focus may leave.
            If txt_Bacen.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Bacen, "Código do Bacen é Obrigatório.")
                Exit Sub
            End If

            If txt_Bacen.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Bacen.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Bacen."
                System.Windows.Forms.Application.DoEvents()
                TbRm = New Recordset

                With TbRm
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The typed text is matched as a quoted string against NR_BANCO, not against
                ' CD_BACEN.
                sSQL = "SELECT CD_BACEN, DS_BANCO, NR_BANCO FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_BACEN WHERE NR_BANCO = '" & txt_Bacen.Text & "'"

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbRm, sSQL)
                sSQL = ""
                If TbRm.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Bacen, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    ' On a hit, the typed bank number in the box is replaced by CD_BACEN. For
                    ' example, typing 341 for a row whose CD_BACEN is 7 leaves 7 in the box and
                    ' "341 - " plus the bank name in the label.
                    txt_Bacen.Text = TbRm.Fields("CD_BACEN").Value
                    lbl_Bacen.Text = TbRm.Fields("NR_BANCO").Value & " - " & TbRm.Fields("DS_BANCO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Bacen, "")
                End If
                TbRm.Close()
                TbRm = Nothing
            Else
                ' Non-numeric text clears the label and is flagged as required, but does not
                ' cancel.
                lbl_Bacen.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Bacen, "Código do Bacen é Obrigatório.")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Bacen_Click(sender As Object, e As EventArgs) Handles btn_Bacen.Click
        Try
            frm_Nome = Me.Name
            ' Unlike the other searches, this one passes an empty second argument to
            ' Centra_Pesquisa.
            Call Centra_Pesquisa(frm_PesqFinanceiro_Conta_Corrente_Bacen, "")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "NOTA FISCAL - VENDA"
    Private Sub txt_NFVenda_GotFocus(sender As Object, e As EventArgs) Handles txt_NFVenda.GotFocus
        Call ComFocus(txt_NFVenda, "Número da Nota Fiscal - Venda.", 0)
    End Sub

    Private Sub txt_NFVenda_LostFocus(sender As Object, e As EventArgs) Handles txt_NFVenda.LostFocus
        Call SemFocus(txt_NFVenda, 1)
    End Sub

    Private Sub txt_NFVenda_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_NFVenda.KeyDown
        Try
            ' The field search key opens the invoice search through btn_NFVenda_Click.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_NFVenda_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NFVenda_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NFVenda.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub


#End Region

#End Region


End Class
