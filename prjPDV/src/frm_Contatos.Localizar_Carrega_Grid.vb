' Loads contact records for the contacts form by two routes: Localizar opens one contact, by code,
' in the shared ADODB recordset TbContatos and copies its columns into the edit controls, while
' Carrega_Grid fills an OleDb dataset with every contact of the typed entity and binds it to the
' grid and navigator through Bs_Pesquisa. All actions run from the form's KeyDown handler, and the
' toolbar buttons reach it by sending the mapped key. Load has to prepare the recordset's
' connection and cursor before Localizar can open it. Closing can prompt to save first, and then
' closes both recordsets.
Imports System.Data.OleDb
Imports System.Resources
Imports Mivorio.Empresarial.Classes
Imports Mivorio.Empresarial.Classes.clGestorEmpresarial

Partial Public Class frm_Contatos
    Inherits System.Windows.Forms.Form

#Region "Funcoes"

    ''' <summary>
    ''' Reads only the first row the query returns. Codigo_Pesquisado must hold a number before the
    ''' call, because it is pasted straight into the SQL text. Columns that fail their check are
    ''' skipped, so the control keeps whatever text it already had.
    ''' </summary>
    Private Sub Localizar()
        Try
            Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Loading_Inicia()

            With TbContatos

                Dim vSQL As String = ""

                ' ADO raises an error when Open is called on a recordset that is already open, so
                ' a second search has to close the previous one first.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                ' With Codigo_Pesquisado = 15 the text becomes "SELECT * FROM
                ' DBO.SEL_ENTIDADES_CONTATOS WHERE (CD_CONTATO = 15)".
                vSQL = "SELECT * FROM DBO.SEL_ENTIDADES_CONTATOS WHERE (CD_CONTATO = " & Codigo_Pesquisado & ")"

                ' Uses the connection and client-side cursor location assigned in
                ' frm_Contatos_Load, so Load must have run before this.
                .Open(vSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                ' Cleared once the query is open, so a later call without a new search asks for
                ' code 0.
                Codigo_Pesquisado = 0

                vSQL = String.Empty

                ' If no row matched, the recordset is at EOF and reading a field raises an error.
                ' The Catch block reports it, and Finally still stops the loading indicator.
                If IsNumeric(.Fields("CD_CONTATO").Value) Then lbl_Cod.Text = .Fields("CD_CONTATO").Value
                If IsNumeric(.Fields("CD_ENTIDADE").Value) Then txt_Entidade.Text = .Fields("CD_ENTIDADE").Value
                If IsNumeric(.Fields("CD_DEPARTAMENTO").Value) Then txt_Departamento.Text = .Fields("CD_DEPARTAMENTO").Value
                If IsNumeric(.Fields("CD_TIPO").Value) Then txt_Tipo.Text = .Fields("CD_TIPO").Value
                If IsNumeric(.Fields("CD_CLASSIFICACAO").Value) Then txt_Classificacao.Text = .Fields("CD_CLASSIFICACAO").Value

                If Not IsDBNull(.Fields("NR_DDD").Value) Then txt_DDD.Text = .Fields("NR_DDD").Value
                If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then txt_Telefone.Text = .Fields("NR_TELEFONE").Value
                If Not IsDBNull(.Fields("DS_CONTATO").Value) Then txt_Contato.Text = .Fields("DS_CONTATO").Value
                If Not IsDBNull(.Fields("DS_EMAIL").Value) Then txt_Email.Text = .Fields("DS_EMAIL").Value
                If Not IsDBNull(.Fields("DS_HOBBY").Value) Then txt_Hobby.Text = .Fields("DS_HOBBY").Value
                If Not IsDBNull(.Fields("DS_TIME").Value) Then txt_Time.Text = .Fields("DS_TIME").Value
                If Not IsDBNull(.Fields("DS_GRUPO_CONTATO").Value) Then txt_Grupo.Text = .Fields("DS_GRUPO_CONTATO").Value
                If Not IsDBNull(.Fields("DS_OBS").Value) Then txt_OBS.Text = .Fields("DS_OBS").Value

                ' IsDate also skips DBNull, so a missing date leaves the label or box unchanged.
                If IsDate(.Fields("DT_NASCIMENTO").Value) Then txt_DtNascimento.Text = .Fields("DT_NASCIMENTO").Value
                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                ' Convert.ToInt32 throws on DBNull. The value must also be a valid item index of
                ' the combo, or setting SelectedIndex throws. Either way control jumps to Catch,
                ' and the login and description labels below are left unfilled. A Boolean True
                ' converts to 1 and False to 0.
                cmb_Segunda.SelectedIndex = Convert.ToInt32(.Fields("X_SEGUNDA").Value)
                cmb_Terca.SelectedIndex = Convert.ToInt32(.Fields("X_TERCA").Value)
                cmb_Quarta.SelectedIndex = Convert.ToInt32(.Fields("X_QUARTA").Value)
                cmb_Quinta.SelectedIndex = Convert.ToInt32(.Fields("X_QUINTA").Value)
                cmb_Sexta.SelectedIndex = Convert.ToInt32(.Fields("X_SEXTA").Value)
                cmb_Sabado.SelectedIndex = Convert.ToInt32(.Fields("X_SABADO").Value)
                cmb_Domingo.SelectedIndex = Convert.ToInt32(.Fields("X_DOMINGO").Value)

                ' DoEvents lets the status bar repaint while the rest of the fields are copied.
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then lbl_Entidade.Text = .Fields("DS_ENTIDADE").Value
                If Not IsDBNull(.Fields("DS_DEPARTAMENTO").Value) Then lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                If Not IsDBNull(.Fields("DS_TIPO").Value) Then lbl_Tipo.Text = .Fields("DS_TIPO").Value
                If Not IsDBNull(.Fields("DS_CLASSIFICACAO").Value) Then lbl_Classificacao.Text = .Fields("DS_CLASSIFICACAO").Value

            End With

            If ActiveControl IsNot Nothing Then
                txt_DescCampo = ActiveControl.Text
            End If

            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        Finally
            ' Runs whether the load succeeds or fails, so the loading indicator is always closed.
            Loading_Fim()
        End Try
    End Sub

    ''' <summary>
    ''' A column name not found in the grid returns Nothing, which throws and is reported.
    ''' AutoGenerateColumns is turned off here, before Load binds the grid, so only the grid's
    ''' defined columns appear and not every column that SELECT * returns.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Detalhamento.Columns("NR_DDD").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DT_CADASTRO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DT_NASCIMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows all contacts of the entity typed in txt_Entidade. The rows go into table
    ''' SEL_ENTIDADES_CONTATOS of Ds_Pesquisa, and Bs_Pesquisa feeds both the navigator and the
    ''' grid, so moving in one moves the other.
    ''' </summary>
    Private Sub Carrega_Grid()
        Try

            ' An empty or non-numeric code marks the box through the shared ErrorProvider and
            ' returns before any query or loading indicator starts.
            If Not IsNumeric(txt_Entidade.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código da Entidade é Obrigatório.")
                txt_Entidade.Focus()
                Exit Sub
            End If

            'Monta Filtro
            Dim vFiltro As String = "(CD_ENTIDADE = " & txt_Entidade.Text & ")"

            ' For entity code 7 this gives "SELECT * FROM DBO.SEL_ENTIDADES_CONTATOS WHERE
            ' ((CD_ENTIDADE = 7)) ORDER BY CD_CONTATO".
            Dim vSQL As String = "SELECT * FROM DBO.SEL_ENTIDADES_CONTATOS " &
                                      "WHERE (" & vFiltro & ") ORDER BY CD_CONTATO"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            Loading_Inicia()

            ' Clearing first makes a repeated search replace the grid rows; otherwise Fill would
            ' add the new rows to those already in the table.
            Ds_Pesquisa.Clear()

            ' A new adapter is built on each search from CnBanco's connection string. Fill opens
            ' that adapter's own connection and closes it again when it finishes.
            Dt_Adapter = New OleDb.OleDbDataAdapter(vSQL, CnBanco.ConnectionString)

            Dt_Adapter.Fill(Ds_Pesquisa, "SEL_ENTIDADES_CONTATOS")

            Bs_Pesquisa.DataSource = Ds_Pesquisa
            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("SEL_ENTIDADES_CONTATOS").TableName

            Nav_Bar.BindingSource = Bs_Pesquisa

            dgv_Detalhamento.DataSource = Bs_Pesquisa

            Loading_Fim()

            vFiltro = String.Empty
            vSQL = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Closes each recordset only if it is open, because Close on a closed ADODB recordset raises
    ''' an error. The With block keeps its reference, so setting the field to Nothing inside it does
    ''' not affect the Close call.
    ''' </summary>
    Private Sub frm_Contatos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            With TbContatos
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                TbContatos = Nothing
            End With

            With TbPermissoes
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                TbPermissoes = Nothing
            End With

            Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Select Case True runs the first Case whose expression is True, and every action requires
    ''' Shift to be up. These form-level key events see keys typed in child controls only when the
    ''' form's KeyPreview is on. Buttons send the same keys, so this handler is the single route
    ''' into every action.
    ''' </summary>
    Private Sub frm_Contatos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case True

                ' After resetting with Novo, focus goes to the entity box only when it is enabled,
                ' because Focus on a disabled control does nothing.
                Case e.KeyCode = Cd_Novo And e.Shift = False 'ok
                    e.Handled = False
                    Novo(0)

                    If txt_Entidade.Enabled Then
                        txt_Entidade.Focus()
                    End If

                    Exit Sub

                Case e.KeyCode = Cd_Salvar And e.Shift = False 'ok
                    e.Handled = False
                    Gravar(0)
                    Exit Sub

                Case e.KeyCode = Cd_Editar And e.Shift = False 'ok
                    e.Handled = False
                    Alterar()
                    Exit Sub

                Case e.KeyCode = Cd_Excluir And e.Shift = False 'ok
                    e.Handled = False
                    Excluir()
                    Exit Sub

                ' Focus moves to the entity box before Cancelar runs.
                Case e.KeyCode = Cd_Cancelar And e.Shift = False 'ok
                    e.Handled = False

                    If txt_Entidade.Enabled Then
                        txt_Entidade.Focus()
                    End If

                    Cancelar()
                    Exit Sub

                ' The search key reloads the grid from whatever code is in txt_Entidade.
                Case e.KeyCode = Cd_Pesquisar And e.Shift = False 'ok
                    e.Handled = False
                    Carrega_Grid()
                    Exit Sub

                Case e.KeyCode = Cd_Imprimir And e.Shift = False 'ok
                    e.Handled = False
                    Relatorio()
                    Exit Sub

                Case e.KeyCode = Cd_Excluir And e.Shift = False 'ok
                    e.Handled = False
                    Excluir()
                    Exit Sub

                Case e.KeyCode = Cd_Cancelar And e.Shift = False 'ok
                    e.Handled = False

                    If txt_Entidade.Enabled Then
                        txt_Entidade.Focus()
                    End If

                    Cancelar()
                    Exit Sub

                Case e.KeyCode = Cd_InfoTab And e.Shift = False 'ok
                    e.Handled = False
                    Informacao_Tabelas(Me, "TBL_ENTIDADES_CONTATOS", "SEL_ENTIDADES_CONTATOS")
                    Exit Sub

                ' Close raises FormClosing, so the save prompt there still applies.
                Case e.KeyCode = Cd_Sair And e.Shift = False 'ok
                    e.Handled = False
                    Me.Close()
                    Exit Sub

            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Contatos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "Botões"

    ''' <summary>
    ''' Each button sends its action's key name wrapped in braces, the SendKeys form for named keys.
    ''' It reaches this form because it is the active window after the click, and so runs the
    ''' KeyDown case for that action.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Order matters. Permissions are loaded into TbPermissoes first because FormClosing reads
    ''' them. Novo clears the form before the entity code is copied in, and the headers are set up
    ''' before the grid is bound.
    ''' </summary>
    Private Sub frm_Contatos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Get_Permissao_Usuario(TbPermissoes, Me)
            Dicas_BarraMenu(Me, bar_Menu)

            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)

            Cria_TxtFoco(Me)

            ' Binds TbContatos to the shared connection with a client cursor before Localizar
            ' opens it.
            With TbContatos
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Me.frm_Chamou_Local = frm_Nome

            Novo(0)

            Alinha_Header()

            ' The entity code is copied in only when the form was opened from frm_Clientes. From
            ' any other caller the box keeps what Novo left in it.
            Select Case Me.frm_Chamou_Local
                Case "frm_Clientes"
                    txt_Entidade.Text = frm_Clientes.lbl_Cod.Text
            End Select

            frm_Principal.st_Status.Text = "Buscando Dados da Entidade."
            Application.DoEvents()

            ' Runs the entity box's Validating handler directly, as if the user had left the box,
            ' before the code is tested.
            txt_Entidade_Validating(Me, New System.ComponentModel.CancelEventArgs())

            ' The grid is loaded only for a numeric code, and that code is also stored in
            ' Cod_Entidade.
            If IsNumeric(txt_Entidade.Text) Then
                Cod_Entidade = txt_Entidade.Text
                Carrega_Grid()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' The prompt appears only when the permission row allows editing and btn_Editar is disabled.
    ''' </summary>
    Private Sub frm_Contatos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then

                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?",
                                vbQuestion + vbAbortRetryIgnore + MsgBoxStyle.DefaultButton3 + vbOKCancel, My.Application.Info.Title)

                        Case vbYes
                            Gravar(0)
                        ' Exit Sub keeps the check below from overwriting e.Cancel and letting the
                        ' form close anyway.
                        Case vbCancel
                            e.Cancel = True
                            Exit Sub
                        Case vbAbort
                        Case vbRetry
                        Case vbIgnore

                        Case vbNo

                            frm_Principal.ErrorProvider.Clear()

                            ' Dispose is called only when the MDI parent is closing.
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                Me.Dispose()
                            End If

                    End Select

                End If

                ' Clears old marks, then cancels the close if Verifica_ErrorProvider reports True
                ' for this form.
                frm_Principal.ErrorProvider.Clear()
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Entering and leaving the entity box call the shared ComFocus and SemFocus helpers, and
    ''' entering passes the box's hint text.
    ''' </summary>
    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        ComFocus(txt_Entidade, "Código da Entidade.", 0)
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        SemFocus(txt_Entidade, 1)
    End Sub

End Class
