' Event handlers for the received-cheques form: every toolbar button turns its click into the
' matching function key through SendKeys, and the form's KeyDown maps each key to Novo, Gravar,
' Localizar, Relatorio, Alterar, Excluir, Cancelar, table information or Close, so mouse and
' keyboard take one path. Load reads the user's permissions, binds TbChequeRecebidos to CnBanco
' with a client cursor and starts a blank record, and Shown may then load or pre-fill it depending
' on the shared frm_Nome. The entity and branch fields are checked against the database on
' Validating, with problems reported on the main form's ErrorProvider. Globals frm_Nome,
' frm_Chamou and Codigo_Pesquisado carry the state exchanged with the search and settlement forms,
' and FormClosed releases both recordsets.
Partial Public Class frm_Financeiro_Cheques_Recebidos
    Inherits System.Windows.Forms.Form

#Region "Form"
    Private Sub frm_Financeiro_Cheques_Recebidos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' State 1 is ADO's adStateOpen; calling Close on a recordset that is not open raises
            ' an error, so each recordset is closed only when open and is then released either
            ' way.
            If TbChequeRecebidos.State = 1 Then TbChequeRecebidos.Close()
            TbChequeRecebidos = Nothing
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing
            ' Libera_Form runs only after both recordsets are released; an exception before it
            ' skips it and goes to Trata_Erros.
            Libera_Form(Me)
        Catch ex As Exception
            ' Every handler here reports failures the same way: the exception message plus the
            ' running method's name, passed to Trata_Erros with this form's Name.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Financeiro_Cheques_Recebidos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Each branch also requires e.Shift = 0, which compares the Boolean with zero, so it
            ' holds only when Shift is up; Shift plus a mapped key falls through every branch and
            ' does nothing here.
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False
                Call Novo(0)
                ' After Novo the cursor goes to the entity field, the first required field, but
                ' only when Novo left it enabled.
                If txt_Entidade.Enabled = True Then txt_Entidade.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False
                Call Gravar(0)
            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False
                ' Before searching, a user with X_ALTERAR permission is offered a save when
                ' btn_Editar is disabled and Verifica_Localizar accepts the code in lbl_Cod;
                ' answering No clears the main ErrorProvider so leftover field errors do not block
                ' the search below.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If Verifica_Localizar(lbl_Cod.Text, "TBL_FINANCEIRO_CHEQUES_RECEBIDOS", "CD_LANCAMENTO", 0) Then
                            If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                Call Gravar(0)
                            Else
                                frm_Principal.ErrorProvider.Clear()
                            End If
                        End If
                    End If
                End If
                ' The search is abandoned when Verifica_ErrorProvider returns True for this form,
                ' for example when the Gravar above leaves errors set on the ErrorProvider.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then Exit Sub
                ' frm_Nome is set to this form's Name before the search form opens; Shown and the
                ' lookup buttons also read or overwrite this same global.
                frm_Nome = Name
                Call Centra_Pesquisa(frm_PesqFinanceiro_Cheques_Recebidos, "frm_Financeiro_Cheques_Recebidos")
                Call Localizar()
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = 0 Then
                e.Handled = False
                Call Relatorio()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False
                Call Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False
                Call Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False
                ' Focus moves to the entity field before Cancelar runs, not after.
                If txt_Entidade.Enabled = True Then txt_Entidade.Focus()
                Call Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_FINANCEIRO_CHEQUES_RECEBIDOS", "SEL_FINANCEIRO_CHEQUES_RECEBIDOS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                ' Close raises FormClosed, which releases the recordsets.
                Call Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Financeiro_Cheques_Recebidos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form goes through Enter_Tab, including those already handled
            ' by a field's own KeyPress handler.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Botões"

    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            ' Busca_Descricao_Tecla gives the key name for the code, and the braces make it a
            ' SendKeys key token, so the click re-enters through KeyDown exactly as if the user
            ' had pressed the shortcut.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            ' Only the button path records this form in frm_Chamou; pressing the search key
            ' directly leaves frm_Chamou as it was.
            frm_Chamou = Name

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            ' KeyDown in this class has no branch for Cd_Ajuda, so the key sent here triggers none
            ' of the routines above.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Rotinas"

    Private Sub frm_Financeiro_Cheques_Recebidos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' frm_Nome decides what happens once the form is visible; any value other than the two
            ' cases leaves the blank record made by Novo in Load.
            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    ' Opened from a registration screen, the record is loaded only when
                    ' Codigo_Pesquisado is positive; zero or a negative value leaves the form
                    ' blank.
                    If Codigo_Pesquisado > 0 Then
                        Call Localizar()
                    End If
                Case "frm_Financeiro_Baixa_Titulos_Baixa"
                    ' The settlement form's name is kept in frm_Detalhamento because frm_Nome is
                    ' overwritten by every later search on this form.
                    frm_Detalhamento = frm_Nome
                    ' frm_Chamou still names the receivables grid that opened the settlement: emptied,
                    ' so that this window's searches go by frm_Nome, as when it is opened on its own.
                    frm_Chamou = String.Empty
                    ' Fields are copied as text from the open settlement form; with document 123
                    ' and entry 45 the note reads "Referente ao Baixa do Título Nr. 123 Lancamento
                    ' Contas a Receber Nr: 45".
                    txt_OBS.Text = "Referente ao Baixa do Título Nr. " & frm_Financeiro_Baixa_Titulos_Baixa.ed_Documento.Text & " Lancamento Contas a Receber Nr: " & frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text
                    txt_Entidade.Text = frm_Financeiro_Baixa_Titulos_Baixa.ed_Entidade.Text
                    lbl_Entidade.Text = frm_Financeiro_Baixa_Titulos_Baixa.lbl_Entidade.Text
                    ' The cheque value starts as the amount received on the settlement, still as
                    ' text.
                    txt_VlCheque.Text = frm_Financeiro_Baixa_Titulos_Baixa.txt_VlRecebido.Text
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Financeiro_Cheques_Recebidos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Permissions load first because KeyDown reads TbPermissoes fields, and FormClosed
            ' checks its State.
            Call Get_Permissao_User()
            Dicas_BarraMenu(Me, bar_Menu)
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)
            ' The shared recordset gets its connection and client-side cursor once, before Novo(0)
            ' resets the form for a new entry.
            TbChequeRecebidos.ActiveConnection = CnBanco
            TbChequeRecebidos.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Call Novo(0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        Try
            Call ComFocus(txt_Entidade, "Código da Entidade.", 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        Try
            Call SemFocus(txt_Entidade, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Entidade.KeyPress
        ' The typed character's code goes through Numeros and the returned code replaces the
        ' keystroke; unlike the other handlers there is no Try, so an exception here does not
        ' reach Trata_Erros.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            ' The search key on this field opens the same entity search as the button, passing the
            ' KeyEventArgs as plain EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Entidade_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try
            ' An empty code only shows an error and does not set e.Cancel, so focus may still
            ' leave; only an unknown numeric code keeps the cursor in the field.
            If txt_Entidade.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "O Código da Entidade é Obrigatório.")
            ElseIf txt_Entidade.Text <> txt_DescCampo Then
                If IsNumeric(txt_Entidade.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                    ' DoEvents lets the status text repaint before the query blocks the UI thread.
                    Application.DoEvents()
                    Dim sql As String
                    Dim TbEntidades As New ADODB.Recordset
                    With TbEntidades
                        .ActiveConnection = CnBanco
                        ' A client-side cursor gives an exact RecordCount, which the zero test
                        ' below depends on; a server-side forward-only cursor can report -1
                        ' instead.
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        ' The code is appended unquoted as a numeric literal; execution reaches
                        ' this point only when IsNumeric accepted the text.
                        sql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Entidade.Text & ""
                        Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, TbEntidades,
                                             sql)
                        sql = String.Empty
                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade,
                                               "Nenhuma Entidade com este Código")
                            e.Cancel = True
                        Else
                            lbl_Entidade.Text = .Fields("DS_ENTIDADE").Value
                            ' The entity's name fills both the label and the issuer field,
                            ' replacing any issuer typed earlier.
                            txt_Emissor.Text = .Fields("DS_ENTIDADE").Value
                            ' An empty message clears the error previously set for this control.
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                        End If
                        ' The lookup recordset is local to the handler and is closed and released
                        ' before the handler exits.
                        .Close()
                        TbEntidades = Nothing
                    End With
                Else
                    ' Non-numeric text clears the name label and sets an error but, like the empty
                    ' case, does not cancel validation.
                    lbl_Entidade.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade,
                                       "Código da Entidade é Obrigatório.")
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Filial_GotFocus(sender As Object, e As EventArgs) Handles txt_Filial.GotFocus
        Try
            Call ComFocus(txt_Filial, "Código da Filial.", 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Filial_LostFocus(sender As Object, e As EventArgs) Handles txt_Filial.LostFocus
        Try
            Call SemFocus(txt_Filial, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Filial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Filial_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Filial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            If txt_Filial.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
            ElseIf txt_Filial.Text <> txt_DescCampo Then
                If IsNumeric(txt_Filial.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                    Application.DoEvents()
                    Dim sql As String
                    Dim TbFilial As New ADODB.Recordset
                    With TbFilial
                        .ActiveConnection = CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        ' The branch must also belong to the current Codigo_Empresa: branch 2
                        ' registered only under company 5 is reported as not found while
                        ' Codigo_Empresa is 3, and the field keeps focus.
                        sql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa
                        Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, TbFilial, sql)
                        sql = String.Empty
                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                            e.Cancel = True
                        Else
                            lbl_Filial.Text = .Fields("DS_FILIAL").Value
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "")
                        End If
                        .Close()
                        TbFilial = Nothing
                    End With
                Else
                    lbl_Filial.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Documento_GotFocus(sender As Object, e As EventArgs) Handles txt_Documento.GotFocus
        Try
            Call ComFocus(txt_Documento, "Número do Documento.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Documento_LostFocus(sender As Object, e As EventArgs) Handles txt_Documento.LostFocus
        Try
            Call SemFocus(txt_Documento, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Documento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Documento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtLancamento_GotFocus(sender As Object, e As EventArgs) Handles txt_DtLancamento.GotFocus
        Try
            Call ComFocus(txt_DtLancamento, "Data de Lançamento.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtLancamento_LostFocus(sender As Object, e As EventArgs) Handles txt_DtLancamento.LostFocus
        Try
            Call SemFocus(txt_DtLancamento, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtLancamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtLancamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtLancamento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtLancamento.Validating
        Try
            ' Text of only spaces passes neither test: it is not empty, yet Trim gives "", so no
            ' error is shown and validation is not cancelled.
            If (txt_DtLancamento.Text = "") Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtLancamento, "A Data de Lançamento é " _
                & "Obrigatório.")
            ElseIf Trim(txt_DtLancamento.Text) <> "" Then
                ' Format_Data receives the control and its text; its result, converted with CBool,
                ' decides validity, and False keeps the cursor in the date field.
                If Not CBool(Format_Data(txt_DtLancamento, txt_DtLancamento.Text)) Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        ' frm_Nome becomes this form's Name before the entity search opens, so after it a later
        ' Shown would match neither case; the string passed identifies the caller to
        ' Centra_Pesquisa.
        frm_Nome = Name
        Call Centra_Pesquisa(frm_PesqEntidades, "frm_Fornecedor")
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        ' Same pattern as the entity lookup, with frm_PesqFilial and "frm_Filial" as the caller
        ' string; neither button handler has a Try block.
        frm_Nome = Name
        Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial")
    End Sub

#End Region

End Class
