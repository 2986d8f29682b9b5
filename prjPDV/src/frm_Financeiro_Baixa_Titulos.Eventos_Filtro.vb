' Event handlers for the filter fields of the title write-off form: company, branch, entity,
' due-date range, issue-date range and value range. Each code field follows one pattern: focus
' handlers call ComFocus/SemFocus, KeyPress swaps the typed character for what a filter function
' returns, the key held in Cd_Campo_Pesq opens the lookup through the button handler, and
' Validating queries CnBanco through an ADODB Recordset to fill the description label or flag the
' field. Lookups set the shared Variaveis.frm_Nome first. Entity validation relies on the
' repository created in Load. The initial fields of each range seed their final fields, and the
' final fields compare against the initial ones, so the initial field should be validated first.
Imports ADODB
Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Mivorio.Empresarial.Repositorio.Padroes
Imports Mivorio.Empresarial.Entities.Models
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio

Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    Private Sub frm_Financeiro_Baixa_Titulos_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try
            ' Entity validation reads its settings through this repository, so it depends on Load
            ' having run. If construction throws, the error goes to Trata_Erros and the field
            ' stays unset.
            _configuracoesPadraoRepositorio = New PadroesRepositorio(RepositorioBaseEmpresarial.ObterInstancia)

            ' Appends the shared message in parentheses to the caption, e.g. "Baixa" becomes
            ' "Baixa (msg)". When the message is empty the caption is left unchanged.
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If
        Catch ex As Exception
            ' Every handler in this file reports errors the same way: the exception message plus,
            ' on a new line, the name of the running method obtained through reflection, tagged
            ' with this form's name.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_Empresa_GotFocus(sender As Object, e As EventArgs) Handles ed_Empresa.GotFocus
        Call ComFocus(ed_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(sender As Object, e As EventArgs) Handles ed_Empresa.LostFocus
        Call SemFocus(ed_Empresa, 1)
    End Sub

    Private Sub txt_Empresa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Empresa.KeyPress
        ' Hands the character code to NumerosP and writes the returned code back as the key
        ' character, so the textbox receives whatever NumerosP returns instead of the raw key.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Empresa_KeyDown(sender As Object, e As KeyEventArgs) Handles ed_Empresa.KeyDown
        Try
            ' The search key reuses the button's lookup path. The KeyEventArgs is passed where the
            ' click handler expects EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Empresa_Click(sender, e)

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_Empresa_Validating(sender As Object, e As CancelEventArgs) Handles ed_Empresa.Validating
        ' ######################################################################
        '# Verifica se a Empresa Existe na Tabela_Classificacao                 #
        ' ######################################################################
        Dim sSql As String
        Dim rAlias As Recordset
        Try
            ' When the text equals the shared Variaveis.txt_DescCampo value, validation is skipped
            ' entirely: no query runs, and the label and error marker keep their previous state.
            If ed_Empresa.Text = Variaveis.txt_DescCampo Then Exit Sub

            ' Non-numeric text, including an empty field, does not query the database. It only
            ' clears the label and the error marker, so a blank company is accepted.
            If IsNumeric(ed_Empresa.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Empresa."
                ' Lets the status bar repaint with the wait message before the synchronous query
                ' blocks the UI thread.
                Application.DoEvents()

                rAlias = New Recordset
                With rAlias
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes ADO report the real RecordCount, which the
                    ' zero-row test below depends on.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    sSql = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & ed_Empresa.Text
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rAlias, sSql)

                    sSql = String.Empty

                    ' With no match the error marker is set and e.Cancel keeps focus in the field.
                    ' The label is not cleared, so an earlier description stays visible.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, ed_Empresa, "Nenhuma Empresa com este Código.")

                        e.Cancel = True

                    Else
                        ' Only the first row's DS_EMPRESA is read. Success also clears any earlier
                        ' error marker.
                        lbl_Empresa.Text = .Fields("DS_EMPRESA").Value

                        Call Provider_Erro(frm_Principal.ErrorProvider, ed_Empresa, "")

                    End If

                    ' The recordset is closed and the variable released on both outcomes. An
                    ' exception before this point skips both.
                    .Close()
                End With

                rAlias = Nothing

            Else
                lbl_Empresa.Text = ""

                Call Provider_Erro(frm_Principal.ErrorProvider, ed_Empresa, "")

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click
        Try
            ' The shared Variaveis.frm_Nome is set to this form's name before Centra_Pesquisa
            ' opens the lookup, so it holds this form as the caller while the lookup runs.
            Variaveis.frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Filial_GotFocus(sender As Object, e As EventArgs) Handles ed_Filial.GotFocus
        Call ComFocus(ed_Filial, "Código da Filial.", 1)

    End Sub

    Private Sub txt_Filial_LostFocus(sender As Object, e As EventArgs) Handles ed_Filial.LostFocus
        Call SemFocus(ed_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Filial.KeyPress
        ' Same filtering as the company field: the key code passes through NumerosP and the
        ' returned code replaces the typed character.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(sender As Object, e As KeyEventArgs) Handles ed_Filial.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_Filial_Validating(sender As Object, e As CancelEventArgs) Handles ed_Filial.Validating
        ' #############################################################################
        '# Verifica se a Filial Existe na Tabela_Classificacao                         #
        ' #############################################################################
        Dim sSql As String
        Dim rAlias As Recordset
        Try
            ' Same skip rule as the company field: text equal to Variaveis.txt_DescCampo bypasses
            ' the query and leaves the label and error marker as they are.
            If ed_Filial.Text = Variaveis.txt_DescCampo Then Exit Sub

            If (IsNumeric(ed_Filial.Text)) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()

                rAlias = New Recordset
                With rAlias
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' The branch must belong to Codigo_Empresa, not merely exist. For example,
                    ' branch 2 with Codigo_Empresa 1 queries "CD_FILIAL = 2 AND CD_EMPRESA = 1",
                    ' so a code valid under another company is rejected here.
                    sSql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rAlias, sSql)

                    sSql = String.Empty

                    ' No row for this company/branch pair marks the error and cancels, keeping
                    ' focus. The previous branch description stays in the label.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Nenhuma Filial com este Código")

                        e.Cancel = True

                    Else
                        lbl_Filial.Text = .Fields("DS_FILIAL").Value

                        Call Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "")

                    End If

                    .Close()
                End With

                rAlias = Nothing

            Else
                ' Non-numeric or empty text clears the branch description and error without a
                ' query, so leaving the branch blank is allowed.
                lbl_Filial.Text = ""

                Call Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "")

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try
            Variaveis.frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        Call ComFocus(txt_Entidade, "Código da Entidade.", 1)
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        Call SemFocus(txt_Entidade, 1)
    End Sub

    Private Sub txt_Entidade_KeyPress(sender As Object, e As Windows.Forms.KeyPressEventArgs) Handles txt_Entidade.KeyPress
        ' Unlike the numeric fields, this one passes the character itself to Letras and converts
        ' the result with CChar, so the allowed input differs from the code fields.
        e.KeyChar = CChar(Letras(e.KeyChar))
    End Sub

    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Entidade_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Entidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_Entidade.Validating
        ' ######################################################################
        '# Verifica se a Entidade Existe na Tabela_Classificacao                   #
        ' ######################################################################
        Dim sSql As String
        Dim rAlias As Recordset

        Try
            If txt_Entidade.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            Else

                If IsNumeric(txt_Entidade.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                    Application.DoEvents()

                    rAlias = New Recordset
                    With rAlias
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                        ' The same typed text is compared both as an entity code and, quoted,
                        ' against the CPF/CNPJ cleaned by LIMPAR_CNPJ_ALFANUMERICO. Typing
                        ' 12345678000190 therefore matches either entity 12345678000190 or the
                        ' entity with that document. If both match different entities, only the
                        ' first returned row is used.
                        sSql = "SELECT CD_ENTIDADE, DS_ENTIDADE, VL_LIMITE, DS_OBS FROM DBO.SEL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Entidade.Text & " OR DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & txt_Entidade.Text & "')"
                        Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name,
                                             rAlias,
                                             sSql)

                        sSql = String.Empty

                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nenhuma Entidade com este Código.")
                            e.Cancel = True

                        Else

                            'Efetua a validação de acordo com as regras do cliente filial.
                            If _configuracoesPadraoRepositorio.ObterConfiguracoesPadraoSistema.ValidarClientesFilial Then
                                ' With the branch-client rule switched on in the system defaults,
                                ' the recordset and the branch code (CInt of
                                ' Variaveis.Codigo_Filial) go to ValidarClienteFilialPermitida.
                                ' This branch does not fill the code, label or error marker
                                ' itself. The setting is read again on every validation.
                                ValidarClienteFilialPermitida(rAlias, CInt(Variaveis.Codigo_Filial))

                            Else
                                ' Replaces the typed text with the code from the row, so a search
                                ' by CPF/CNPJ ends with the entity code in the field.
                                txt_Entidade.Text = .Fields("CD_ENTIDADE").Value

                                lbl_Entidade.Text = .Fields("DS_ENTIDADE").Value
                                ' The description is followed by the text from
                                ' Get_Limite_Credito_Extenso for the resolved code, so the label
                                ' shows name plus credit-limit text.
                                lbl_Entidade.Text = lbl_Entidade.Text & Get_Limite_Credito_Extenso(txt_Entidade.Text)

                                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                            End If

                            ' Runs after any match, in either rule branch, while this recordset is
                            ' still open. It opens a separate recordset of its own.
                            Get_Dados_Padrao_Entidade()
                        End If
                        .Close()
                    End With

                    rAlias = Nothing

                ElseIf txt_Entidade.Text <> "" Then

                    ' Non-numeric, non-empty text, such as part of a name, opens the entity lookup
                    ' instead of querying directly. This path never sets e.Cancel, so focus can
                    ' always leave.
                    Variaveis.frm_Nome = Me.Name
                    Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

                    ' Checked after the lookup returns. If the field still holds no numeric code,
                    ' field, label and error are cleared. Otherwise the credit-limit text is
                    ' appended to whatever the label holds at that point.
                    If Not IsNumeric(txt_Entidade.Text) Then
                        txt_Entidade.Text = ""
                        lbl_Entidade.Text = ""

                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")

                    Else
                        lbl_Entidade.Text = lbl_Entidade.Text & Get_Limite_Credito_Extenso(txt_Entidade.Text)

                    End If

                    Get_Dados_Padrao_Entidade()

                Else
                    ' Empty text clears the description and error and leaves the field accepted as
                    ' blank.
                    lbl_Entidade.Text = ""

                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")

                    Exit Sub

                End If

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        Try
            Variaveis.frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
            ' The credit-limit text is appended to the label's current content without resetting
            ' it first. The observation lookup that follows only runs when the field ends up
            ' numeric.
            lbl_Entidade.Text = lbl_Entidade.Text & Get_Limite_Credito_Extenso(txt_Entidade.Text)
            Get_Dados_Padrao_Entidade()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reads DS_OBS for the entity code in txt_Entidade from TBL_ENTIDADES and shows it in an
    ''' information box titled with the application title. Nothing is shown for non-numeric text, no
    ''' row or a null observation. Every path that selects an entity calls it.
    ''' </summary>
    Private Sub Get_Dados_Padrao_Entidade()
        Dim sSql As String
        Dim rAlias As Recordset = Nothing
        Try
            If IsNumeric(txt_Entidade.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Buscando Dados Entidade."
                Application.DoEvents()

                rAlias = New Recordset
                sSql = ""

                With rAlias
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    sSql = "SELECT DS_OBS FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE  = " & txt_Entidade.Text

                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rAlias, sSql)

                    sSql = String.Empty

                    ' Only the first row is examined. RecordCount is reliable here because of the
                    ' client-side cursor.
                    If .RecordCount > 0 Then
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then MsgBox(.Fields("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)
                    End If

                    .Close()
                End With

                rAlias = Nothing
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        ' Date and value fields pass 0 as ComFocus's third argument, while the code fields pass 1.
        Call ComFocus(txt_DtInicial, "Data Inicial.", 0)

    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' Date fields filter keys with Numeros rather than NumerosP, which the code fields use.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If Trim(txt_DtInicial.Text) <> "" Then
                ' Format_Data receives the control and its text, and its result is converted with
                ' CBool. A false result cancels and exits before the error markers are cleared.
                If Not CBool(Format_Data(txt_DtInicial, txt_DtInicial.Text)) Then
                    e.Cancel = True

                    Exit Sub

                Else
                    ' A valid start date is copied into the end date, so a one-day range is the
                    ' default. For example, entering 01/03 sets the final date to 01/03 until the
                    ' user edits it.
                    txt_DtFinal.Text = txt_DtInicial.Text

                End If

            Else
                ' Blanking the start date also blanks the end date, so the range is either fully
                ' open or seeded.
                txt_DtFinal.Text = ""

            End If

            Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(txt_DtFinal, "Data Final.", 0)

    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If Trim(txt_DtFinal.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtFinal, txt_DtFinal.Text)) Then
                    e.Cancel = True

                    Exit Sub
                Else
                    ' The order check only runs when the start field holds a date. An end before
                    ' the start marks the error but does not cancel, so focus can leave with the
                    ' error showing. Equal dates pass.
                    If IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "A Data Final deve ser Maior que a Data Inicial.")

                    Else
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                    End If
                End If
            Else
                ' Blank end text is never a date, so it is refilled from the start field, which
                ' may itself be blank.
                If Not IsDate(txt_DtFinal.Text) Then txt_DtFinal.Text = txt_DtInicial.Text

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_DtEmissao_Inicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao_Inicial.GotFocus
        Call ComFocus(txt_DtEmissao_Inicial, "Data de Emissão Inicial.", 0)
    End Sub

    Private Sub txt_DtEmissao_Inicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao_Inicial.LostFocus
        Call SemFocus(txt_DtEmissao_Inicial, 1)
    End Sub

    Private Sub txt_DtEmissao_Inicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEmissao_Inicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEmissao_Inicial_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtEmissao_Inicial.Validating
        Try
            If Trim(txt_DtEmissao_Inicial.Text) <> "" Then
                ' Same rule as the due-date start: a false Format_Data result cancels and exits
                ' before the markers are cleared.
                If Not CBool(Format_Data(txt_DtEmissao_Inicial, txt_DtEmissao_Inicial.Text)) Then
                    e.Cancel = True

                    Exit Sub
                Else
                    ' Like the due-date start, a valid emission start seeds the emission end with
                    ' the same date.
                    txt_DtEmissao_Final.Text = txt_DtEmissao_Inicial.Text

                End If
            Else
                txt_DtEmissao_Final.Text = ""

            End If

            Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao_Inicial, "")
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao_Final, "")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_DtEmissao_Final_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao_Final.GotFocus
        Call ComFocus(txt_DtEmissao_Final, "Data de Emissão Final.", 0)

    End Sub

    Private Sub txt_DtEmissao_Final_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao_Final.LostFocus
        Call SemFocus(txt_DtEmissao_Final, 1)

    End Sub

    Private Sub txt_DtEmissao_Final_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEmissao_Final.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_DtEmissao_Final_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtEmissao_Final.Validating
        Try
            If Trim(txt_DtEmissao_Final.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtEmissao_Final, txt_DtEmissao_Final.Text)) Then
                    e.Cancel = True
                    Exit Sub
                Else
                    ' Mirrors the due-date check: the end is compared only when the start is a
                    ' date, and an earlier end only marks the error without cancelling.
                    If IsDate(txt_DtEmissao_Inicial.Text) AndAlso CDate(txt_DtEmissao_Final.Text) < CDate(txt_DtEmissao_Inicial.Text) Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao_Final, "A Data de Emissão Final deve ser Maior que a Data de Emissão Inicial.")

                    Else
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao_Inicial, "")
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao_Final, "")

                    End If

                End If
            Else
                ' A blank emission end is refilled from the emission start, as with the due dates.
                If Not IsDate(txt_DtEmissao_Final.Text) Then txt_DtEmissao_Final.Text = txt_DtEmissao_Inicial.Text

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_VlInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_VlInicial.GotFocus
        Call ComFocus(txt_VlInicial, "Valor Inicial de Pesquisa.", 0)
    End Sub

    Private Sub txt_VlInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_VlInicial.LostFocus
        Call SemFocus(txt_VlInicial, 1)
    End Sub

    Private Sub txt_VlInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlInicial.KeyPress
        ' NumerosD gets both the key code and ActiveControl.Text, which during KeyPress is this
        ' box's current text, so the filter can depend on what has already been typed.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlInicial_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlInicial.Validating
        Try
            ' The final value is overwritten with the initial one before Formata_Campos runs, so
            ' both fields go through the same formatting.
            txt_VlFinal.Text = txt_VlInicial.Text

            Call Formata_Campos()

            Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlInicial, "")
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlFinal, "")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_VlFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_VlFinal.GotFocus
        Call ComFocus(txt_VlFinal, "Valor Final de Pesquisa.", 0)
    End Sub

    Private Sub txt_VlFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_VlFinal.LostFocus
        Call SemFocus(txt_VlFinal, 1)
    End Sub

    Private Sub txt_VlFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlFinal.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlFinal_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlFinal.Validating
        Try
            Call Formata_Campos()

            ' Both fields are converted with CDbl under the current culture. A value that cannot
            ' be converted raises an exception, which goes to Trata_Erros. For example, initial
            ' 100,00 and final 50,00 marks the error without cancelling. Equal values pass.
            If CDbl(txt_VlFinal.Text) < CDbl(txt_VlInicial.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlFinal, "Valor Final deve ser Maior que o Valor Inicial.")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlInicial, "")
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlFinal, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        Finally
        End Try
    End Sub

    Private Sub txt_NrDocumento_Inicial_GotFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Inicial.GotFocus
        ' Only the focus hint for the initial document number is handled. It passes 0 to ComFocus
        ' like the date and value fields.
        Call ComFocus(txt_NrDocumento_Inicial, "Número do Documento Inicial.", 0)
    End Sub

End Class
