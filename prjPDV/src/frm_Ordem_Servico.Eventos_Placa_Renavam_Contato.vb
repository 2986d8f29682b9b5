' Implements the field and button events of the service-order form: hint text on focus, keystroke
' filtering, lookups, phone and time checks, printing, and the finalize and cancel actions. On
' focus change every field calls ComFocus or SemFocus, and each KeyPress swaps the typed character
' for the one returned by Letras, Numeros or NumerosD. Validating handlers query the shared
' CnBanco connection through client-side ADODB recordsets opened by Abrir_RecordSet, and mark bad
' fields through Provider_Erro on frm_Principal's ErrorProvider. Finalize and cancel both change
' CD_STATUS, recalculate stock, put the old status back if that fails, and reload the order
' through Codigo_Pesquisado and Localizar.
Imports System.ComponentModel

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the model description for a numeric code typed into txt_Modelo and shows it in
    ''' lbl_Modelo, or refuses to let focus leave when no row matches.
    ''' </summary>
    Private Sub txt_Modelo_Validating(sender As Object, e As CancelEventArgs) Handles txt_Modelo.Validating
        Try
            ' When the box still holds the Variaveis.txt_DescCampo text, nothing is checked or
            ' looked up.
            If txt_Modelo.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Modelo.Text) = True Then
                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Pesquisando Modelo."
                ' DoEvents lets the status bar repaint before the query blocks the UI thread.
                System.Windows.Forms.Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim X_Sql As String

                With Rst
                    .ActiveConnection = CnBanco
                    ' A client-side cursor is what makes RecordCount reliable for the zero-row
                    ' test below.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' The code is concatenated straight into the SQL, so only text that passed
                    ' IsNumeric reaches this line.
                    X_Sql = "SELECT DS_MODELO FROM DBO.TBL_MATERIAIS_MODELO WHERE CD_MODELO = " & txt_Modelo.Text

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, X_Sql)
                    X_Sql = ""

                    Try
                        If .RecordCount = 0 Then
                            Call Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_Modelo, "Nenhum Registro com este Código")
                            ' Setting Cancel keeps focus in txt_Modelo until a valid code is typed
                            ' or the box is cleared.
                            e.Cancel = True
                        Else
                            lbl_Modelo.Text = .Fields("DS_MODELO").Value
                            Call Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_Modelo, "")
                        End If
                    Finally
                        ' Closing in Finally releases the recordset even if reading DS_MODELO
                        ' throws; the outer Catch then reports the exception.
                        .Close()
                    End Try
                End With

                Rst = Nothing

            Else
                ' Non-numeric input, including an empty box, is accepted: the description is
                ' cleared and any earlier error mark is removed.
                lbl_Modelo.Text = ""
                Call Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_Modelo, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Modelo_Click(sender As Object, e As EventArgs) Handles btn_Modelo.Click
        Try
            ' Stores this form's name with the suffix "_Modelo" in Variaveis.frm_Nome before
            ' opening the shared search form for frm_Materiais_Modelo.
            Variaveis.frm_Nome = Me.Name & "_Modelo"
            Call Centra_Pesquisa(My.Forms.frm_PesqPadrao, "frm_Materiais_Modelo")

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Enviar_GotFocus(sender As Object, e As EventArgs) Handles cmb_Enviar.GotFocus
        Call ComFocus(cmb_Enviar, "Enviar Orçamento.", 0)
    End Sub

    Private Sub cmb_Enviar_LostFocus(sender As Object, e As EventArgs) Handles cmb_Enviar.LostFocus
        Call SemFocus(cmb_Enviar, 1)
    End Sub

    Private Sub txt_NrSerie_GotFocus(sender As Object, e As EventArgs) Handles txt_NrSerie.GotFocus
        Call ComFocus(txt_NrSerie, "Código/Número de Série.", 1)
    End Sub

    Private Sub txt_NrSerie_LostFocus(sender As Object, e As EventArgs) Handles txt_NrSerie.LostFocus
        Call SemFocus(txt_NrSerie, 1)
    End Sub

    Private Sub txt_NrSerie_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrSerie.KeyPress
        ' The typed character is replaced by whatever Letras returns for it, so the filtering rule
        ' lives in Letras.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_NrTelefone_GotFocus(sender As Object, e As EventArgs) Handles txt_NrTelefone.GotFocus
        Call ComFocus(txt_NrTelefone, "Número de Telefone para Contato.", 1)
    End Sub

    Private Sub txt_NrTelefone_LostFocus(sender As Object, e As EventArgs) Handles txt_NrTelefone.LostFocus
        Call SemFocus(txt_NrTelefone, 1)
    End Sub

    Private Sub txt_NrTelefone_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrTelefone.KeyPress
        ' The key's character code goes through Numeros, and the code it returns replaces the
        ' typed key.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Strips hyphens from the phone number, then puts one back according to the digit count, so
    ''' re-validating a formatted number gives the same result.
    ''' </summary>
    Private Sub txt_NrTelefone_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrTelefone.Validating
        Try
            If txt_NrTelefone.Text = Variaveis.txt_DescCampo Then Exit Sub
            If Len(txt_NrTelefone.Text) > 0 Then
                ' Removing existing hyphens first means "1234-5678" is measured as 8 digits, not
                ' 9.
                txt_NrTelefone.Text = Replace(txt_NrTelefone.Text, "-", "")
                ' Fewer than 8 digits is rejected and keeps focus in the box.
                If Len(txt_NrTelefone.Text) < 8 Then
                    Call Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_NrTelefone, "Nr. de Telefone Informado é Inválido.")
                    e.Cancel = True
                ElseIf Len(txt_NrTelefone.Text) = 8 Then
                    ' Eight digits split 4+4, e.g. "12345678" becomes "1234-5678"; Mid past the
                    ' end of the text just returns the rest.
                    txt_NrTelefone.Text = Mid(txt_NrTelefone.Text, 1, 4) + "-" + Mid(txt_NrTelefone.Text, 5, 8)
                    Call Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_NrTelefone, "")
                ElseIf Len(txt_NrTelefone.Text) = 11 Then
                    ' Eleven digits also split after the fourth character, e.g. "11912345678"
                    ' becomes "1191-2345678".
                    txt_NrTelefone.Text = Mid(txt_NrTelefone.Text, 1, 4) + "-" + Mid(txt_NrTelefone.Text, 5, 11)
                    Call Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_NrTelefone, "")
                ElseIf Len(txt_NrTelefone.Text) = 9 Then
                    ' Nine digits split 5+4, e.g. "912345678" becomes "91234-5678".
                    txt_NrTelefone.Text = Mid(txt_NrTelefone.Text, 1, 5) + "-" + Mid(txt_NrTelefone.Text, 6, 4)
                    Call Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_NrTelefone, "")
                Else
                    ' Ten digits, or more than eleven, are accepted unchanged without a hyphen.
                    Call Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_NrTelefone, "")
                End If
            Else
                Call Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_NrTelefone, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Contato_GotFocus(sender As Object, e As EventArgs) Handles txt_Contato.GotFocus
        Call ComFocus(txt_Contato, "Nome para Contato.", 1)
    End Sub

    Private Sub txt_Contato_LostFocus(sender As Object, e As EventArgs) Handles txt_Contato.LostFocus
        Call SemFocus(txt_Contato, 1)
    End Sub

    Private Sub txt_Contato_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Contato.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    ''' <summary>
    ''' Pressing the key held in Variaveis.Cd_Campo_Pesq runs the contact search button's handler,
    ''' passing these key arguments as its EventArgs.
    ''' </summary>
    Private Sub txt_Contato_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Contato.KeyDown
        Try
            Select Case e.KeyCode
                Case Variaveis.Cd_Campo_Pesq
                    Call btn_Contato_Click(sender, e)
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub lbl_Equipamento_GotFocus(sender As Object, e As EventArgs) Handles lbl_Equipamento.GotFocus
        Call ComFocus(lbl_Equipamento, "Nome do Equipamento.", 1)
    End Sub

    Private Sub lbl_Equipamento_LostFocus(sender As Object, e As EventArgs) Handles lbl_Equipamento.LostFocus
        Call SemFocus(lbl_Equipamento, 1)
    End Sub

    Private Sub lbl_Equipamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles lbl_Equipamento.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    ''' <summary>
    ''' These three handlers are wired to txt_Cliente_Digitado even though their names begin with
    ''' lbl_Cliente.
    ''' </summary>
    Private Sub lbl_Cliente_GotFocus(sender As Object, e As EventArgs) Handles txt_Cliente_Digitado.GotFocus
        Call ComFocus(txt_Cliente_Digitado, "Nome do Cliente.", 1)
    End Sub

    Private Sub lbl_Cliente_LostFocus(sender As Object, e As EventArgs) Handles txt_Cliente_Digitado.LostFocus
        Call SemFocus(txt_Cliente_Digitado, 1)
    End Sub

    Private Sub lbl_Cliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cliente_Digitado.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Codigo_GotFocus(sender As Object, e As EventArgs) Handles txt_Codigo.GotFocus
        Call ComFocus(txt_Codigo, "Código para Pesquisar.", 0)
    End Sub

    Private Sub txt_Codigo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Codigo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Codigo_LostFocus(sender As Object, e As EventArgs) Handles txt_Codigo.LostFocus
        Call SemFocus(txt_Codigo, 1)
    End Sub

    ''' <summary>
    ''' Loads an existing service order from a typed number, which may be the order code itself or
    ''' the code behind its barcode.
    ''' </summary>
    Private Sub txt_Codigo_Validating(sender As Object, e As CancelEventArgs) Handles txt_Codigo.Validating
        Try
            If txt_Codigo.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Codigo.Text) Then
                Dim Rst As New ADODB.Recordset
                Dim X_Sql, X_Filtro As String

                ' The situation filter is optional; when it comes back blank, no extra condition
                ' is added to the query.
                X_Filtro = Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico()

                ' Wrapping the filter in its own parentheses keeps any OR inside it from escaping
                ' the preceding AND conditions.
                If Trim(X_Filtro) <> "" Then X_Filtro = " AND (" & X_Filtro & ")"
                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
                System.Windows.Forms.Application.DoEvents()

                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' A Codigo_Usuario of 0 searches across all companies and branches; any other
                    ' user is limited to the current Codigo_Empresa and Codigo_Filial.
                    If Variaveis.Codigo_Usuario = 0 Then
                        ' A match on CD_ORDEM or on CD_ORDEM_CODBARRA equal to EAN13 of the typed
                        ' number is accepted, so one input serves both ways of identifying an
                        ' order.
                        X_Sql = "SELECT CD_ORDEM FROM DBO.TBL_ORDEM_SERVICO WHERE ((CD_ORDEM = " & txt_Codigo.Text & ") OR (CD_ORDEM_CODBARRA = '" & EAN13(txt_Codigo.Text) & "')) " & X_Filtro
                    Else
                        X_Sql = "SELECT CD_ORDEM FROM DBO.TBL_ORDEM_SERVICO WHERE ((CD_ORDEM = " & txt_Codigo.Text & ") OR (CD_ORDEM_CODBARRA = '" & EAN13(txt_Codigo.Text) & "')) AND (CD_EMPRESA = " & Codigo_Empresa & ")" & " AND (CD_FILIAL = " & Codigo_Filial & ")" & X_Filtro
                    End If

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, X_Sql)
                    X_Sql = ""

                    If .RecordCount > 0 Then
                        ' Only the first returned row is used; Localizar reads Codigo_Pesquisado
                        ' to fill the form.
                        Codigo_Pesquisado = .Fields("CD_ORDEM").Value
                        Call Localizar()
                    Else
                        MsgBox("Nenhum Registro Localizado!" + vbCrLf + "O Código Digitado é Utilizado Apenas para Pesquisa.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                        ' Focus returns to the box and the form is reset with Novo(0), so a missed
                        ' code never leaves a half-loaded order on screen.
                        If txt_Codigo.Enabled Then txt_Codigo.Focus()
                        txt_Codigo.Text = ""
                        Call Novo(0)
                    End If
                    .Close()
                End With

                Rst = Nothing
            End If
            ' The status bar is reset here for every outcome, including non-numeric input that
            ' skipped the query.
            My.Forms.frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub

    Private Sub btn_Custos_Click(sender As Object, e As EventArgs) Handles btn_Custos.Click
        ' Costs can only be opened for a saved order, which is recognised by a numeric lbl_Cod.
        If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
        ' Variaveis.frm_Chamou records this form as the caller before the cost detail form opens.
        Variaveis.frm_Chamou = Me.Name
        Call Centra_Detalhamento(My.Forms.frm_Custos_Desdobramentos, 0)
    End Sub

    Private Sub txt_Ano_Fabricacao_GotFocus(sender As Object, e As EventArgs) Handles txt_Ano_Fabricacao.GotFocus
        Call ComFocus(txt_Ano_Fabricacao, "Ano de Fabricação.", 1)
    End Sub

    Private Sub txt_Ano_Fabricacao_LostFocus(sender As Object, e As EventArgs) Handles txt_Ano_Fabricacao.LostFocus
        Call SemFocus(txt_Ano_Fabricacao, 1)
    End Sub

    Private Sub txt_Ano_Fabricacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Ano_Fabricacao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Ano_Modelo_GotFocus(sender As Object, e As EventArgs) Handles txt_Ano_Modelo.GotFocus
        Call ComFocus(txt_Ano_Modelo, "Ano Modelo Fabricação.", 1)
    End Sub

    Private Sub txt_Ano_Modelo_LostFocus(sender As Object, e As EventArgs) Handles txt_Ano_Modelo.LostFocus
        Call SemFocus(txt_Ano_Modelo, 1)
    End Sub

    Private Sub txt_Ano_Modelo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Ano_Modelo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrPlaca_GotFocus(sender As Object, e As EventArgs) Handles txt_NrPlaca.GotFocus
        Call ComFocus(txt_NrPlaca, "Número da Placa.", 1)
    End Sub

    Private Sub txt_NrPlaca_LostFocus(sender As Object, e As EventArgs) Handles txt_NrPlaca.LostFocus
        Call SemFocus(txt_NrPlaca, 1)
    End Sub

    Private Sub txt_NrPlaca_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrPlaca.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_NrRenavam_GotFocus(sender As Object, e As EventArgs) Handles txt_NrRenavam.GotFocus
        Call ComFocus(txt_NrRenavam, "Número do Renavam.", 1)
    End Sub

    Private Sub txt_NrRenavam_LostFocus(sender As Object, e As EventArgs) Handles txt_NrRenavam.LostFocus
        Call SemFocus(txt_NrRenavam, 1)
    End Sub

    Private Sub txt_NrRenavam_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrRenavam.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub btn_Imprimir_DAV_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_DAV.Click
        ' The DAV report is skipped when either document check returns True; the True argument is
        ' passed to both checks.
        If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub
        If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub
        Call Relatorio_DAV()
    End Sub

    Private Sub btn_ImprimirOrdemDeServico_Click(sender As Object, e As EventArgs) Handles btn_ImprimirOrdemDeServico.Click
        Call Relatorio(0)
    End Sub

    Private Sub txt_Quilometragem_GotFocus(sender As Object, e As EventArgs) Handles txt_Quilometragem.GotFocus
        Call ComFocus(txt_Quilometragem, "Quilometragem/KM do Veículo.", 0)
    End Sub

    Private Sub txt_Quilometragem_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Quilometragem.KeyPress
        ' NumerosD also receives the active control's current text, which is this box while
        ' typing, so its result can depend on what has already been entered.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_Quilometragem_LostFocus(sender As Object, e As EventArgs) Handles txt_Quilometragem.LostFocus
        Call SemFocus(txt_Quilometragem, 1)
    End Sub

    Private Sub txt_Quilometragem_Validating(sender As Object, e As CancelEventArgs) Handles txt_Quilometragem.Validating
        If txt_Quilometragem.Text = Variaveis.txt_DescCampo Then Exit Sub
        ' Formata_Campos is called unless the box still holds the Variaveis.txt_DescCampo text.
        Call Formata_Campos()
    End Sub

    Private Sub txt_Hora_Inicio_GotFocus(sender As Object, e As EventArgs) Handles txt_Hora_Inicio.GotFocus
        Call ComFocus(txt_Hora_Inicio, "Hora de Início do Serviço.", 0)
    End Sub

    Private Sub txt_Hora_Inicio_LostFocus(sender As Object, e As EventArgs) Handles txt_Hora_Inicio.LostFocus
        Call SemFocus(txt_Hora_Inicio, 1)
    End Sub

    Private Sub txt_Hora_Inicio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Hora_Inicio.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Hora_Inicio_Validating(sender As Object, e As CancelEventArgs) Handles txt_Hora_Inicio.Validating
        Try
            If Trim(txt_Hora_Inicio.Text) <> "" Then
                ' Format_Hora receives both the control and its text; a False result keeps focus
                ' in the box.
                If Not Format_Hora(txt_Hora_Inicio, txt_Hora_Inicio.Text) Then
                    e.Cancel = True
                End If
            Else
                ' An empty start time is allowed and clears any earlier error mark.
                Call Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_Hora_Inicio, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Finalizes the loaded order: it checks state and permission, saves pending edits, sets status
    ''' 2, adjusts stock and reloads.
    ''' </summary>
    Private Sub btn_Finalizar_Click(sender As Object, e As EventArgs) Handles btn_Finalizar.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            ' A status of 2 means the order is already finalized, so nothing is written.
            If Val(ed_Status.Text) = 2 Then
                MsgBox("Ordem de Serviço já Encontra-se Finalizada.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Verificando Pemissão de Finalizar OS."
            System.Windows.Forms.Application.DoEvents()

            ' Permission comes from the X_PERMITIR_FINALIZAR_ORDEM_SERVICO column of the current
            ' user's TBL_USUARIOS row, converted with CBool.
            If Not CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_PERMITIR_FINALIZAR_ORDEM_SERVICO", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)) Then
                MsgBox("Usuário sem Permissão de Finalizar Ordem de Serviço!" + vbCrLf + "Verifique as Configurações do Usuário." + vbCrLf + "[Menu / Gerenciador Empresa / Cadastro de Usuários].", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            If MsgBox("Confirma Finalizar Ordem de Serviço?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then Exit Sub

            ' The form is saved first so that finalizing works on what is on screen; any error
            ' mark left afterwards stops the process before the status changes.
            Call Gravar(0)
            If Verifica_ErrorProvider(Me, My.Forms.frm_Principal.ErrorProvider) Then Exit Sub

            ' The status before the update is kept so it can be written back if the stock
            ' calculation fails.
            Dim X_Status_Atual As String = ed_Status.Text

            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Finalizando Ordem de Serviço."
            System.Windows.Forms.Application.DoEvents()

            ' The status is set to 2 before Calcula_Estoque_OS runs; for finalizing, that call
            ' gets False as its third argument.
            CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & lbl_Cod.Text)
            If Not Calcula_Estoque_OS(CLng(lbl_Cod.Text), Me, False, Me.X_Valida_Estoque_Materia_Prima) Then
                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Finalizando Ordem de Serviço."
                System.Windows.Forms.Application.DoEvents()

                ' When the stock calculation reports failure, the previous status is written back
                ' and the order is neither hashed nor reloaded.
                CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = " & X_Status_Atual & " WHERE CD_ORDEM = " & lbl_Cod.Text)
                Exit Sub
            End If

            ' GravarMD5 runs only after the status and stock changes have succeeded, so it covers
            ' the final state of the row.
            Call GravarMD5(String.Format("CD_ORDEM = {0}", lbl_Cod.Text), "TBL_ORDEM_SERVICO", "")

            MsgBox("ORDEM DE SERVIÇO FINALIZADA COM SUCESSO!", vbInformation + vbOKOnly, My.Application.Info.Title)

            ' Reloading through Codigo_Pesquisado and Localizar refreshes the screen with the new
            ' status.
            Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the loaded order: it sets status 4 and calls Calcula_Estoque_OS with True, rolling
    ''' the status back if that call fails. Unlike finalizing, it does not save the form first.
    ''' </summary>
    Private Sub btn_Cancelar_OS_Click(sender As Object, e As EventArgs) Handles btn_Cancelar_OS.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            ' A status of 4 means the order is already cancelled.
            If ed_Status.Text = 4 Then
                MsgBox("Ordem de Serviço já Encontra-se Cancelada.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Verificando Pemissão de Cancelar OS."
            System.Windows.Forms.Application.DoEvents()
            ' Permission is read from the X_PERMITIR_CANCELAR_ORDEM_SERVICO column of the current
            ' user's TBL_USUARIOS row.
            If Not CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_PERMITIR_CANCELAR_ORDEM_SERVICO", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)) Then
                MsgBox("Usuário sem Permissão de Cancelar Ordem de Serviço!" + vbCrLf + "Verifique as Configurações do Usuário." + vbCrLf + "[Menu / Gerenciador Empresa / Cadastro de Usuários].", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' Both document checks run before the confirmation prompt, so a blocked order never
            ' asks the user to confirm.
            If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub
            If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub
            If MsgBox("Confirma Cancelar Ordem de Serviço?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then Exit Sub

            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Cancelando Ordem de Serviço."
            System.Windows.Forms.Application.DoEvents()

            Dim X_Status_Atual As String = ed_Status.Text

            ' Status 4 is written before the stock call so that the call runs against the
            ' cancelled order; X_Status_Atual allows it to be undone.
            CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 4 WHERE CD_ORDEM = " & lbl_Cod.Text)

            'DEVOLVE OS ESTOQUES UTILIZADOS PELA ORDEM DE SERVIÇO OU ENTRADAS À GARANTIA
            If Not Calcula_Estoque_OS(CLng(lbl_Cod.Text), Me, True, Me.X_Valida_Estoque_Materia_Prima) Then
                ' On stock failure the earlier status is restored and the success message, hash
                ' and reload are all skipped.
                CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = " & X_Status_Atual & " WHERE CD_ORDEM = " & lbl_Cod.Text)
                Exit Sub
            End If

            Call GravarMD5(String.Format("CD_ORDEM = {0}", lbl_Cod.Text), "TBL_ORDEM_SERVICO", "")

            MsgBox("ORDEM DE SERVIÇO CANCELADA COM SUCESSO!", vbInformation + vbOKOnly, My.Application.Info.Title)

            Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Vendedor_GotFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.GotFocus
        Call ComFocus(txt_Vendedor, "Código do Vendedor.", 0)
    End Sub

    Private Sub txt_Vendedor_LostFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.LostFocus
        Call SemFocus(txt_Vendedor, 1)
    End Sub

    Private Sub txt_Vendedor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Vendedor.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' The key held in Variaveis.Cd_Campo_Pesq opens the salesperson search by calling its button
    ''' handler directly.
    ''' </summary>
    Private Sub txt_Vendedor_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Vendedor.KeyDown
        Try
            Select Case e.KeyCode
                Case Variaveis.Cd_Campo_Pesq
                    Call btn_Vendedor_Click(sender, e)
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
