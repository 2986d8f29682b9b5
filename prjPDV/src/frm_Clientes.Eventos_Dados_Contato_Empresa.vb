' Event handlers for the contact and company sections of the client form. Most text boxes follow
' one cycle: GotFocus passes a prompt and a numeric flag to ComFocus, KeyPress replaces each typed
' character with what Letras returns, and LostFocus calls SemFocus. Validating handlers check
' required fields, dates or the activity code against the database. They show or clear messages
' through Provider_Erro on frm_Principal.ErrorProvider and set e.Cancel when focus must stay in
' the box. Verifica_CNPJ_CPF_Duplicado looks up an existing entity with the same CNPJ/CPF,
' optionally with the same IE, and can load that record with Localizar. Exceptions go to
' Trata_Erros with the handler's name.
Imports System.ComponentModel

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

#Region "DECLARAÇÃO DE VARIÁVEIS"
#End Region

#Region "DADOS DE CONTATO"

    ''' <summary>
    ''' Entering the box calls ComFocus with the box, its prompt text and 0 as the third argument,
    ''' the value most fields here use.
    ''' </summary>
    Private Sub txt_Conjuge_GotFocus(sender As Object, e As EventArgs) Handles txt_Conjuge.GotFocus
        Try
            Call ComFocus(Me.txt_Conjuge, "Nome do Cônjuge.", 0)
        Catch Ex As Exception
            ' The message passed to Trata_Erros is the exception text, a line break and the
            ' current method's name from reflection, here "txt_Conjuge_GotFocus", with the form's
            ' Name as the source.
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Whatever character Letras returns is written back into e.KeyChar, so that character, not the
    ''' typed one, reaches the box.
    ''' </summary>
    Private Sub txt_Conjuge_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Conjuge.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    ''' <summary>
    ''' Leaving the box calls SemFocus with 1 as its second argument, the same value every LostFocus
    ''' handler in this file uses.
    ''' </summary>
    Private Sub txt_Conjuge_LostFocus(sender As Object, e As EventArgs) Handles txt_Conjuge.LostFocus
        Try
            Call SemFocus(Me.txt_Conjuge, 1)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_EmpresaTrabalho_GotFocus(sender As Object, e As EventArgs) Handles txt_EmpresaTrabalho.GotFocus
        Try
            Call ComFocus(Me.txt_EmpresaTrabalho, "Nome da Empresa de Trabalho.", 0)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_EmpresaTrabalho_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_EmpresaTrabalho.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_EmpresaTrabalho_LostFocus(sender As Object, e As EventArgs) Handles txt_EmpresaTrabalho.LostFocus
        Try
            Call SemFocus(Me.txt_EmpresaTrabalho, 1)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Escolaridade_GotFocus(sender As Object, e As EventArgs) Handles txt_Escolaridade.GotFocus
        Try
            Call ComFocus(Me.txt_Escolaridade, "Nível de Escolaridade.", 0)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Escolaridade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Escolaridade.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Escolaridade_LostFocus(sender As Object, e As EventArgs) Handles txt_Escolaridade.LostFocus
        Try
            Call SemFocus(Me.txt_Escolaridade, 1)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Naturalidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Naturalidade.GotFocus
        Try
            Call ComFocus(Me.txt_Naturalidade, "Descrição da Naturalidade.", 0)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Naturalidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Naturalidade.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Naturalidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Naturalidade.LostFocus
        Try
            Call SemFocus(Me.txt_Naturalidade, 1)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The handlers for txt_Profissao and txt_Contato have no Try block, so an exception from
    ''' ComFocus or SemFocus leaves the event handler instead of reaching Trata_Erros.
    ''' </summary>
    Private Sub txt_Profissao_GotFocus(sender As Object, e As EventArgs) Handles txt_Profissao.GotFocus
        Call ComFocus(Me.txt_Profissao, "Descrição da Profissão.", 0)
    End Sub
    Private Sub txt_Profissao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Profissao.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Profissao_LostFocus(sender As Object, e As EventArgs) Handles txt_Profissao.LostFocus
        Call SemFocus(Me.txt_Profissao, 1)
    End Sub

    Private Sub txt_Contato_GotFocus(sender As Object, e As EventArgs) Handles txt_Contato.GotFocus
        Call ComFocus(Me.txt_Contato, "Nome da Pessoa para Contato.", 0)
    End Sub
    Private Sub txt_Contato_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Contato.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Contato_LostFocus(sender As Object, e As EventArgs) Handles txt_Contato.LostFocus
        Call SemFocus(Me.txt_Contato, 1)
    End Sub

    Private Sub txt_Atividade_GotFocus(sender As Object, e As EventArgs) Handles txt_Atividade.GotFocus
        ' Unlike the other fields, the activity box passes 1 as ComFocus's third argument.
        Call ComFocus(Me.txt_Atividade, "Código da Atividade Econômica.", 1)
    End Sub
    ''' <summary>
    ''' Pressing the key whose code equals Cd_Campo_Pesq opens the same activity search as the
    ''' button next to the box; the KeyEventArgs is passed on as the click's EventArgs.
    ''' </summary>
    Private Sub txt_Atividade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Atividade.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Atividade_Click(sender, e)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Atividade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Atividade.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Atividade_LostFocus(sender As Object, e As EventArgs) Handles txt_Atividade.LostFocus
        Call SemFocus(Me.txt_Atividade, 1)
    End Sub
    ''' <summary>
    ''' Accepts a numeric activity code only when a matching row exists and shows its description in
    ''' lbl_Atividade. A non-numeric or empty entry clears the label and is accepted.
    ''' </summary>
    Private Sub txt_Atividade_Validating(sender As Object, e As CancelEventArgs) Handles txt_Atividade.Validating
        Try

            ' When the text equals txt_DescCampo, the handler returns without querying and without
            ' touching the label or the error indicator.
            If txt_Atividade.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' The query is built only after IsNumeric passes, because the code is put into the SQL
            ' without quotes as a numeric literal.
            If IsNumeric(txt_Atividade.Text) Then
                With frm_Principal
                    .st_Status.Text = "Aguarde... Pesquisando Atividade Federal."
                    ' DoEvents lets the status bar repaint its "please wait" text before the query
                    ' blocks the UI thread.
                    System.Windows.Forms.Application.DoEvents()
                End With
                Dim X_Recordset As New ADODB.Recordset
                Dim X_Consulta As String
                With X_Recordset
                    .ActiveConnection = CnBanco
                    ' A client-side cursor lets ADO report the real RecordCount, which the
                    ' zero-row test below relies on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    X_Consulta = "SELECT CD_ATIVIDADE_FEDERAL, DS_ATIVIDADE_FEDERAL FROM DBO.TBL_ATIVIDADE_FEDERAL WHERE CD_ATIVIDADE_FEDERAL = " & _
                                              Me.txt_Atividade.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, X_Recordset, X_Consulta)
                    X_Consulta = ""
                    ' For example, typing 999 with no matching row shows the error and sets
                    ' e.Cancel, so focus stays in the box until the code is corrected or removed.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Atividade, "Nenhuma Atividade com este Código.")
                        e.Cancel = True
                    Else
                        ' A match takes the description from the first returned row and clears any
                        ' earlier error on the box.
                        lbl_Atividade.Text = .Fields("DS_ATIVIDADE_FEDERAL").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Atividade, "")
                    End If
                    .Close()
                End With
                X_Recordset = Nothing
            Else
                lbl_Atividade.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Atividade, "")
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Atividade_Click(sender As Object, e As EventArgs) Handles btn_Atividade.Click
        Try
            ' frm_Nome is set to Me.Name followed by "_Atividade_Federal" before Centra_Pesquisa
            ' opens the three-column search form with "frm_Atividade_Federal".
            frm_Nome = Me.Name & "_Atividade_Federal"
            Call Centra_Pesquisa(My.Forms.frm_PesqPadrao_Tres_Colunas, "frm_Atividade_Federal")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtAniversario_GotFocus(sender As Object, e As EventArgs) Handles txt_DtAniversario.GotFocus
        Try
            Call ComFocus(Me.txt_DtAniversario, "Data de Aniversário.", 0)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_DtAniversario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtAniversario.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_DtAniversario_LostFocus(sender As Object, e As EventArgs) Handles txt_DtAniversario.LostFocus
        Try
            Call SemFocus(Me.txt_DtAniversario, 1)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The birthday is optional. An empty or blank box clears the error, while non-empty text must
    ''' pass Format_Data or focus is held.
    ''' </summary>
    Private Sub txt_DtAniversario_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtAniversario.Validating
        Try
            If Trim(txt_DtAniversario.Text) <> "" Then
                ' Format_Data gets both the box and its text, and its result is converted with
                ' CBool; only a False result cancels validation.
                If Not CBool(Format_Data(txt_DtAniversario, txt_DtAniversario.Text)) Then
                    e.Cancel = True
                End If
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtAniversario, "")
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "DADOS DA EMPRESA"

    ''' <summary>
    ''' Returns True when an existing entity with the same CNPJ/CPF was found and loaded into the
    ''' form. Returns False when none exists or when the user chose to go on.
    ''' </summary>
    Private Function Verifica_CNPJ_CPF_Duplicado() As Boolean

        Try

            ' When lbl_Cod already holds a number, a record is loaded, so the check is skipped and
            ' the function returns the Boolean default, False.
            If IsNumeric(lbl_Cod.Text) Then Exit Function

            With frm_Principal
                .st_Status.Text = "Aguarde... Verificando CNPJ/CPF."
                System.Windows.Forms.Application.DoEvents()
            End With

            Dim X_Recordset As New ADODB.Recordset
            Dim X_Consulta As String

            With X_Recordset
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' With an IE filled in, a row matches only if both its CNPJ/CPF and its IE match.
                ' Without one, the CNPJ/CPF alone decides. Stored and typed values pass through
                ' the same database functions, and single quotes are doubled so typed text stays
                ' inside the SQL string literal.
                If Trim(txt_IE.Text) <> "" Then
                    X_Consulta = "SELECT CD_ENTIDADE, NR_CPFCNPJ, DS_ENTIDADE, NR_IE " & _
                                 "FROM DBO.TBL_ENTIDADES " & _
                                 "WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = DBO.LIMPAR_CNPJ_ALFANUMERICO('" & Replace(txt_NrCNPJ.Text, "'", "''") & "') AND " & _
                                       "DBO.NUMEROS_STRING(NR_IE) = DBO.NUMEROS_STRING('" & Replace(txt_IE.Text, "'", "''") & "')"
                Else
                    X_Consulta = "SELECT CD_ENTIDADE, NR_CPFCNPJ, DS_ENTIDADE, NR_IE " & _
                                 "FROM DBO.TBL_ENTIDADES " & _
                                 "WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = DBO.LIMPAR_CNPJ_ALFANUMERICO('" & Replace(txt_NrCNPJ.Text, "'", "''") & "')"
                End If
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, X_Recordset, X_Consulta)
                X_Consulta = ""
                ' Only the first returned row is reported and loaded, even when several entities
                ' match.
                If .RecordCount > 0 Then
                    ' When duplicates are not permitted, the user is only told. The existing
                    ' record is then loaded and put into edit mode, and True is returned.
                    If Not X_Permitir_Entidade_Duplicada Then
                        MsgBox("CNPJ JÁ CADASTRADO. PARA A ENTIDADE: " & .Fields("CD_ENTIDADE").Value & " - " & .Fields("DS_ENTIDADE").Value, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        If txt_Codigo.Enabled = True Then
                            txt_Codigo.Focus()
                        End If
                        ' Codigo_Pesquisado is assigned the found code before Localizar is called,
                        ' and the edit key is sent only after Localizar returns; keep this order.
                        Codigo_Pesquisado = .Fields("CD_ENTIDADE").Value
                        Call Localizar()
                        ' The key name from Busca_Descricao_Tecla(Cd_Editar) is wrapped in braces,
                        ' the SendKeys syntax for a named key, and queued to the focused window.
                        Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
                        Verifica_CNPJ_CPF_Duplicado = True
                        .Close()
                        Exit Function
                    Else
                        ' When duplicates are permitted, the question defaults to No. Yes loads
                        ' the existing record as above, and No returns False so the caller can go
                        ' on with the duplicate.
                        If MsgBox("CNPJ Já Cadastrado. Para a Entidade: " & .Fields("CD_ENTIDADE").Value & " - " & .Fields("DS_ENTIDADE").Value & Chr(13) & Chr(13) & "Pesquisando Registro." & vbCrLf & vbCrLf & "Confirma Localizar o Cadastro?", _
                                  MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            If txt_Codigo.Enabled = True Then
                                txt_Codigo.Focus()
                            End If
                            Codigo_Pesquisado = .Fields("CD_ENTIDADE").Value
                            Call Localizar()
                            Call SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
                            Verifica_CNPJ_CPF_Duplicado = True
                            .Close()
                            Exit Function
                        Else
                            Verifica_CNPJ_CPF_Duplicado = False
                            .Close()
                            Exit Function
                        End If
                    End If
                End If
                ' No matching row: the recordset is closed and False is returned.
                .Close()
            End With
            X_Recordset = Nothing
            Verifica_CNPJ_CPF_Duplicado = False

        Catch Ex As Exception
            ' After an exception the function returns whatever was last assigned, which is False
            ' unless a duplicate branch had already set True.
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' A blank trade name shows a required-field error but does not set e.Cancel, so the user can
    ''' still leave the box.
    ''' </summary>
    Private Sub txt_Fantasia_Validating(sender As Object, e As CancelEventArgs) Handles txt_Fantasia.Validating
        Try
            If Trim(txt_Fantasia.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Fantasia, "Nome Fantasia é Obrigatório.")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Fantasia, "")
                If txt_Fantasia.Text = "" Then txt_Fantasia.Text = txt_Entidade.Text
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' As with the trade name, a blank district only shows the required-field message and does not
    ''' hold focus.
    ''' </summary>
    Private Sub txt_Bairro_Validating(sender As Object, e As CancelEventArgs) Handles txt_Bairro.Validating
        Try
            If Trim(txt_Bairro.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Bairro, "Nome do Bairro é Obrigatório.")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Bairro, "")
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "DECLARAÇÃO DE METODO"
    Private Sub web_DocumentCompleted()
    End Sub

    ''' <summary>
    ''' Disposes the frm_PesqInscricoes instance; any exception from Dispose is reported through
    ''' Trata_Erros.
    ''' </summary>
    Private Sub frm_PesqInscricoes_Closed()
        Try
            frm_PesqInscricoes.Dispose()
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
End Class
