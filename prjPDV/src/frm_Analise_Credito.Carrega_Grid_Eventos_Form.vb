' Drives the credit-analysis form for one entity. On Load it resolves the entity code, creates its
' TBL_ANALISE_CREDITO row if none exists and loads it through Localizar. Its grid loaders each
' query one view or table into a fresh DataSet and bind it through a BindingSource to a
' DataGridView and, for most grids, a navigator bar. Toolbar buttons send their shortcut key so
' that clicks and keystrokes both end in the KeyDown dispatch. The closing handlers ask about
' unsaved edits, then close the ADO recordsets the form holds.
Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Public Class frm_Analise_Credito

    ''' <summary>
    ''' Loads the bank accounts of the entity held in Cod_Entidade into dgv_Contas and
    ''' nav_Bar_Contas. Unlike the consultation and reference loaders, the entity code is
    ''' concatenated into the SQL text rather than passed as a parameter.
    ''' </summary>
    Private Sub Carrega_Grid_Contas()

        Try

            ' A Bacen code that is blank or non-numeric leaves no description to show, so its
            ' label is cleared before the reload.
            If Not IsNumeric(Me.txt_Bacen.Text) Then

                Me.lbl_Bacen.Text = ""

            End If

            Dim Sql As String
            Dim Ds As New DataSet
            Dim Bs As New BindingSource

            ' The constant 'Remover' column gives every row the same text in X_EXCLUIR, for a grid
            ' column bound to that name. X_UTILIZA_DDA is selected only by this query.
            Sql = "SELECT " &
                  "CD_ID, " &
                  "CD_ENTIDADE, " &
                  "CD_USUARIO, " &
                  "CD_USUARIOAT, " &
                  "CD_BACEN, " &
                  "DS_BACEN, " &
                  "DS_GERENTE, " &
                  "DS_OBS, " &
                  "NR_TELEFONE, " &
                  "NR_AGENCIA, " &
                  "NR_CONTA, " &
                  "DT_ABERTURA, " &
                  "DT_CADASTRO, " &
                  "DT_ATUALIZACAO, " &
                  "'Remover' AS X_EXCLUIR, " &
                  "X_UTILIZA_DDA " &
                  "FROM DBO.SEL_ANALISE_CREDITO_CONTAS " &
                  "WHERE (CD_ENTIDADE = " & Cod_Entidade & ") " &
                  "ORDER BY CD_ID"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Contas."

            ' Lets the status bar repaint with the waiting message before the query blocks the UI
            ' thread.
            Application.DoEvents()

            Loading_Inicia()

            ' The adapter is built from the connection string, so it uses its own connection
            ' rather than the open CnBanco object. Fill opens that connection and closes it again
            ' afterwards.
            Dim da As New OleDb.OleDbDataAdapter(Sql, CnBanco.ConnectionString)

            da.Fill(Ds, "SEL_ANALISE_CREDITO_CONTAS")
            Bs.DataSource = Ds
            ' DataMember must name the filled table. Without it the BindingSource would expose the
            ' DataSet itself rather than its rows.
            Bs.DataMember = Ds.Tables("SEL_ANALISE_CREDITO_CONTAS").TableName

            ' The navigator and the grid share one BindingSource, so moving in either one moves
            ' the current row of the other.
            Me.nav_Bar_Contas.BindingSource = Bs

            Me.dgv_Contas.DataSource = Bs

            If dgv_Contas.RowCount = 0 Then

                frm_Principal.st_Status.Text = "Nenhum Registro Localizado."

            Else

                ' Binding selects the first row by default. Clearing the selection leaves no
                ' highlighted row until the user picks one.
                Me.dgv_Contas.Rows(0).Selected = False

            End If

            Loading_Fim()

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Loads the credit consultations of the entity into dgv_Consultas and nav_Bar_Consultas,
    ''' following the same pattern as Carrega_Grid_Contas.
    ''' </summary>
    Private Sub Carrega_Grid_Consultas()

        Try

            If Not IsNumeric(Me.txt_Bacen.Text) Then

                Me.lbl_Bacen.Text = ""

            End If

            Dim Sql As String
            Dim Ds As New DataSet
            Dim Bs As New BindingSource

            Sql = "SELECT " &
                  "CD_ID, " &
                  "CD_ENTIDADE, " &
                  "CD_USUARIO, " &
                  "CD_USUARIOAT, " &
                  "DS_RESULTADO, " &
                  "DS_OBS, " &
                  "DS_ORGAO, " &
                  "DT_CONSULTA, " &
                  "DT_CADASTRO, " &
                  "DT_ATUALIZACAO, " &
                  "'Remover' AS X_EXCLUIR " &
                  "FROM DBO.TBL_ANALISE_CREDITO_CONSULTAS " &
                  "WHERE (CD_ENTIDADE = ?) " &
                  "ORDER BY CD_ID"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Consultas."

            Application.DoEvents()

            Loading_Inicia()

            Dim da As New OleDb.OleDbDataAdapter(Sql, CnBanco.ConnectionString)
            ' OleDb binds parameters by position, so this value fills the single ? placeholder and
            ' the name "@CD_ENTIDADE" plays no part. The entity code is read from lbl_Cod as text,
            ' which leaves its conversion to the provider.
            da.SelectCommand.Parameters.AddWithValue("@CD_ENTIDADE", Me.lbl_Cod.Text)

            da.Fill(Ds, "TBL_ANALISE_CREDITO_CONSULTAS")
            Bs.DataSource = Ds
            Bs.DataMember = Ds.Tables("TBL_ANALISE_CREDITO_CONSULTAS").TableName

            Me.nav_Bar_Consultas.BindingSource = Bs

            Me.dgv_Consultas.DataSource = Bs

            If dgv_Consultas.RowCount = 0 Then

                frm_Principal.st_Status.Text = "Nenhum Registro Localizado."

            Else

                Me.dgv_Consultas.Rows(0).Selected = False

            End If

            Loading_Fim()

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Loads the personal and commercial references of the entity into dgv_Referencias and
    ''' nav_Bar_Referencias, with the same query, bind and deselect sequence as the other grid
    ''' loaders.
    ''' </summary>
    Private Sub Carrega_Grid_Referencias()

        Try

            If Not IsNumeric(Me.txt_Bacen.Text) Then

                Me.lbl_Bacen.Text = ""

            End If

            Dim Sql As String
            Dim Ds As New DataSet
            Dim Bs As New BindingSource

            Sql = "SELECT " &
                 "CD_ID, " &
                 "CD_ENTIDADE, " &
                 "CD_USUARIO, " &
                 "CD_USUARIOAT, " &
                 "DS_NOME, " &
                 "DS_EMPRESA, " &
                 "NR_TELEFONE, " &
                 "DS_OBS, " &
                 "DT_CADASTRO, " &
                 "DT_ATUALIZACAO, " &
                 "'Remover' AS X_EXCLUIR " &
                 "FROM DBO.TBL_ANALISE_CREDITO_REFERENCIAS " &
                 "WHERE (CD_ENTIDADE = ?) " &
                 "ORDER BY CD_ID"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Referências."

            Application.DoEvents()

            Loading_Inicia()

            Dim da As New OleDb.OleDbDataAdapter(Sql, CnBanco.ConnectionString)
            ' The value is bound positionally to the ? in the WHERE clause, exactly as in
            ' Carrega_Grid_Consultas.
            da.SelectCommand.Parameters.AddWithValue("@CD_ENTIDADE", Me.lbl_Cod.Text)

            da.Fill(Ds, "TBL_ANALISE_CREDITO_REFERENCIAS")
            Bs.DataSource = Ds
            Bs.DataMember = Ds.Tables("TBL_ANALISE_CREDITO_REFERENCIAS").TableName

            Me.nav_Bar_Referencias.BindingSource = Bs

            Me.dgv_Referencias.DataSource = Bs

            If dgv_Referencias.RowCount = 0 Then

                frm_Principal.st_Status.Text = "Nenhum Registro Localizado."

            Else

                Me.dgv_Referencias.Rows(0).Selected = False

            End If

            Loading_Fim()

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' With AutoGenerateColumns off, binding a DataSource adds no columns of its own. Each of these
    ''' seven grids therefore shows only the columns it already has, matched to fields by their
    ''' DataPropertyName. This matters for the history grid, whose query is SELECT *.
    ''' </summary>
    Private Sub Alinha_Header()

        Try

            Me.dgv_Socios.AutoGenerateColumns = False
            Me.dgv_Bens.AutoGenerateColumns = False
            Me.dgv_Contas.AutoGenerateColumns = False
            Me.dgv_Referencias.AutoGenerateColumns = False
            Me.dgv_Consultas.AutoGenerateColumns = False
            Me.dgv_Historico_Alteracoes.AutoGenerateColumns = False
            Me.dgv_Garantia.AutoGenerateColumns = False

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Loads the credit-limit change history of the entity into dgv_Historico_Alteracoes. It has no
    ''' navigator bar and does not touch the Bacen fields.
    ''' </summary>
    Private Sub Carrega_Grid_Historico()

        Try

            Dim Sql As String
            Dim Ds As New DataSet
            Dim Bs As New BindingSource

            Sql = "SELECT * " &
                  "FROM DBO.SEL_ENTIDADES_LIMITE_CREDITO_HISTORICO " &
                  "WHERE (CD_ENTIDADE = ?) " &
                  "ORDER BY CD_HISTORICO"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens."

            Application.DoEvents()

            Loading_Inicia()

            Dim da As New OleDb.OleDbDataAdapter(Sql, CnBanco.ConnectionString)
            da.SelectCommand.Parameters.AddWithValue("@CD_ENTIDADE", Me.lbl_Cod.Text)

            da.Fill(Ds, "SEL_ENTIDADES_LIMITE_CREDITO_HISTORICO")
            Bs.DataSource = Ds
            Bs.DataMember = Ds.Tables("SEL_ENTIDADES_LIMITE_CREDITO_HISTORICO").TableName

            Me.dgv_Historico_Alteracoes.DataSource = Bs

            If dgv_Historico_Alteracoes.RowCount = 0 Then

                frm_Principal.st_Status.Text = "Nenhum Registro Localizado."

            Else

                ' Unlike the other loaders, this grid keeps its first row selected when there are
                ' rows.
                Me.dgv_Historico_Alteracoes.Rows(0).Selected = True

            End If

            Loading_Fim()

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Releases the two ADO recordsets the form holds, then hands the form to Libera_Form.
    ''' </summary>
    Private Sub frm_Analise_Credito_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Try

            ' A State of 1 is ADO's open state. Close is called only on an open recordset, because
            ' closing one that is already closed raises an error.
            If TbAnalise_Credito.State = 1 Then TbAnalise_Credito.Close()
            TbAnalise_Credito = Nothing
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Call Libera_Form(Me)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Maps each configured shortcut code to its action. Each branch fires only when Shift is not
    ''' held. e.Handled stays False, so the key still goes on to normal processing after the action
    ''' runs.
    ''' </summary>
    Private Sub frm_Analise_Credito_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            If e.KeyCode = Cd_Salvar And e.Shift = False Then

                e.Handled = False

                Call Gravar(0)

            ElseIf e.KeyCode = Cd_Editar And e.Shift = False Then

                e.Handled = False

                Call Alterar()

            ElseIf e.KeyCode = Cd_Excluir And e.Shift = False Then

                e.Handled = False

                Call Excluir()

            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = False Then

                e.Handled = False

                ' When the revenue field is enabled it takes focus before Cancelar runs, so that
                ' focus leaves whichever field is being edited.
                If Me.txt_VlFaturamento_Anual.Enabled Then Me.txt_VlFaturamento_Anual.Focus()
                Call Cancelar()

            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = False Then

                e.Handled = False

                Call Relatorio()

            ElseIf e.KeyCode = Cd_Excluir And e.Shift = False Then

                e.Handled = False

                Call Excluir()

            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = False Then

                e.Handled = False

                If Me.txt_VlFaturamento_Anual.Enabled Then Me.txt_VlFaturamento_Anual.Focus()
                Call Cancelar()

            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then

                e.Handled = False

                ' Passes the table and view names this form works on, TBL_ANALISE_CREDITO and
                ' SEL_ANALISE_CREDITO.
                Call Informacao_Tabelas(Me, "TBL_ANALISE_CREDITO", "SEL_ANALISE_CREDITO")

            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then

                e.Handled = False

                ' Closing here raises FormClosing, which may prompt to save or cancel the close.
                Close()

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub frm_Analise_Credito_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' Passes every keypress to Enter_Tab together with the form.
            Call Enter_Tab(Me, e)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click

        Try

            ' Sends the key named for Cd_Editar, wrapped in braces as SendKeys expects, so the
            ' click reaches the same Alterar branch of KeyDown as the keyboard shortcut. The other
            ' toolbar buttons below follow the same pattern with their own codes.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click

        Try

            ' Sends the Cd_Excluir key, so the click reaches the Excluir branch of KeyDown.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click

        Try

            ' Sends the Cd_Imprimir key, so the click reaches the Relatorio branch of KeyDown.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click

        Try

            ' Sends the Cd_Salvar key, so the click ends in Gravar(0) through KeyDown.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click

        Try

            ' Sends the Cd_Cancelar key, so the click reaches the Cancelar branch of KeyDown,
            ' including its focus step.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click

        Try

            ' Sends the key named for Cd_Ajuda.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click

        Try

            ' Sends the Cd_InfoTab key, so the click reaches the Informacao_Tabelas branch of
            ' KeyDown.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click

        Try

            ' Sends the Cd_Sair key, so the click reaches the Close call in KeyDown and therefore
            ' FormClosing.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' The order is significant. Permissions and form configuration load first, then the entity is
    ''' resolved, an analysis row is guaranteed, the record is located, and only then are the grids
    ''' and fields set up. Any exception stops the rest of the sequence and goes to Trata_Erros.
    ''' </summary>
    Private Sub frm_Analise_Credito_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            Call Get_Permissao_Usuario(TbPermissoes, Me)
            Call Dicas_BarraMenu(Me, bar_Menu)
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)

            TbAnalise_Credito.ActiveConnection = CnBanco
            ' A client-side cursor makes ADO fetch the recordset's rows to the client.
            TbAnalise_Credito.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Only a call from frm_Clientes sets the entity here. From any other caller
            ' Cod_Entidade and Desc_Entidade keep whatever values they already held. A non-numeric
            ' client code makes CLng throw, which ends Load in the handler.
            Select Case Variaveis.frm_Chamou

                Case "frm_Clientes"

                    Cod_Entidade = CLng(frm_Clientes.lbl_Cod.Text)
                    Desc_Entidade = frm_Clientes.txt_Entidade.Text

            End Select

            Dim Ds_Permissoes As New DataSet

            Ds_Permissoes = Get_Configuracoes_Usuario()

            ' The permission flag is read only from the first row of the first table. With no
            ' table or no rows, X_Altera_VlLimite_Credito keeps its previous value.
            If Ds_Permissoes.Tables.Count > 0 Then

                If Ds_Permissoes.Tables(0).Rows.Count > 0 Then

                    X_Altera_VlLimite_Credito = CBool(Ds_Permissoes.Tables(0).Rows(0)("X_PERMITE_ALTERAR_VALOR_LIMITE_CREDITO").ToString())

                End If

            End If

            ' Both branches end by locating the entity's record. When no analysis row exists, an
            ' empty one is inserted first, so the form always opens on an existing record.
            If Busca_Count("TBL_ANALISE_CREDITO", "CD_ENTIDADE = " & Cod_Entidade) > 0 Then

                Codigo_Pesquisado = Cod_Entidade
                Call Localizar()

            Else

                frm_Principal.st_Status.Text = "Aguarde... Gravando Análise de Crédito."

                Application.DoEvents()

                ' The new row records the current user as both creator and updater. DT_FUNDACAO is
                ' set to the server's current date.
                CnBanco.Execute("INSERT INTO DBO.TBL_ANALISE_CREDITO " &
                                "(" &
                                    "CD_USUARIO, " &
                                    "CD_USUARIOAT, " &
                                    "CD_ENTIDADE, " &
                                    "DT_FUNDACAO" &
                                ")" &
                                "VALUES " &
                                "(" &
                                    Variaveis.Codigo_Usuario & ", " &
                                    Variaveis.Codigo_Usuario & ", " &
                                    Cod_Entidade & ", " &
                                    "GETDATE()" &
                                ")")

                Codigo_Pesquisado = Cod_Entidade
                Call Localizar()

            End If

            ' Column generation is switched off here, before the first grid load that follows.
            Alinha_Header()

            Call Carrega_Grid_Socios()

            ' Setting SelectedIndex to 0 throws if a combo has no items, and that would skip
            ' Formata_Campos.
            Me.cmb_Tipo_Bem.SelectedIndex = 0
            Me.cmb_OrgaoConsulta.SelectedIndex = 0

            Call Formata_Campos()

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Runs only for users whose X_Alterar permission is True.
    ''' </summary>
    Private Sub frm_Analise_Credito_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Try

            If TbPermissoes.Fields("X_Alterar").Value = True Then

                ' A disabled Editar button is what marks the record as being edited. In that state
                ' the user chooses Yes to save, No to discard, or Cancel to stay; the default
                ' button is Cancel.
                If btn_Editar.Enabled = False Then

                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", vbQuestion + vbYesNoCancel + vbDefaultButton3, My.Application.Info.Title)

                        Case Is = vbNo

                            frm_Principal.ErrorProvider.Clear()

                            If e.CloseReason = Windows.Forms.CloseReason.MdiFormClosing Then

                                ' When the MDI parent is closing, the form is disposed directly
                                ' after discarding.
                                Me.Dispose()

                            End If

                        Case Is = vbCancel

                            ' Cancelling the close keeps the form open, and the exit skips the
                            ' error check below.
                            e.Cancel = True

                            Exit Sub

                        Case Is = vbYes

                            Call Gravar(0)

                    End Select
                End If

                frm_Principal.ErrorProvider.Clear()

                ' The close goes ahead only if Verifica_ErrorProvider reports no outstanding
                ' errors on the form.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub frm_Analise_Credito_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The form is maximized once it is first shown, after Load has finished.
        Me.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub txt_VlLimite_Credito_GotFocus(sender As Object, e As EventArgs) Handles txt_VlLimite_Credito.GotFocus
        ' Passes the hint text for this field to ComFocus.
        Call ComFocus(Me.txt_VlLimite_Credito, "Valor do Limite de Crédito.", 0)
    End Sub

    Private Sub txt_VlLimite_Credito_LostFocus(sender As Object, e As EventArgs) Handles txt_VlLimite_Credito.LostFocus
        Call SemFocus(Me.txt_VlLimite_Credito, 1)
    End Sub

    Private Sub txt_VlLimite_Credito_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlLimite_Credito.KeyPress
        ' The typed character is converted to its code, passed through Numeros, and replaced by
        ' the character for the code Numeros returns. Which keys survive is decided inside
        ' Numeros.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_VlLimite_Credito_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlLimite_Credito.Validating

        Try

            ' Formatting is skipped while the field's text equals txt_DescCampo.
            If Me.txt_VlLimite_Credito.Text = txt_DescCampo Then Exit Sub

            ' Reformats the form's fields through Formata_Campos rather than only this one.
            Call Formata_Campos()

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_VlFaturamento_Anual_GotFocus(sender As Object, e As EventArgs) Handles txt_VlFaturamento_Anual.GotFocus
        Call ComFocus(Me.txt_VlFaturamento_Anual, "Valor do Faturamento Anual.", 0)
    End Sub

    Private Sub txt_VlFaturamento_Anual_LostFocus(sender As Object, e As EventArgs) Handles txt_VlFaturamento_Anual.LostFocus
        Call SemFocus(Me.txt_VlFaturamento_Anual, 1)
    End Sub

    Private Sub txt_VlFaturamento_Anual_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlFaturamento_Anual.KeyPress
        ' Passes typed characters through Numeros, in the same way as the credit-limit field.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_VlFaturamento_Anual_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlFaturamento_Anual.Validating

        Try

            ' As with the credit limit, formatting is skipped when the text equals txt_DescCampo.
            If Me.txt_VlFaturamento_Anual.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Valor_Bem_GotFocus(sender As Object, e As EventArgs) Handles txt_Valor_Bem.GotFocus
        Call ComFocus(Me.txt_Valor_Bem, "Valor do Bem/Propriedade.", 0)
    End Sub

    Private Sub txt_Valor_Bem_LostFocus(sender As Object, e As EventArgs) Handles txt_Valor_Bem.LostFocus
        Call SemFocus(Me.txt_Valor_Bem, 1)
    End Sub

    Private Sub txt_Valor_Bem_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Valor_Bem.KeyPress
        ' Passes typed characters through Numeros, in the same way as the other value fields.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Valor_Bem_Validating(sender As Object, e As CancelEventArgs) Handles txt_Valor_Bem.Validating

        Try

            ' As with the other value fields, formatting is skipped when the text equals
            ' txt_DescCampo.
            If Me.txt_Valor_Bem.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_DtFundacao_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFundacao.GotFocus
        Call ComFocus(Me.txt_DtFundacao, "Data de Constituição da Empresa.", 0)
    End Sub

    Private Sub txt_DtFundacao_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFundacao.LostFocus
        Call SemFocus(Me.txt_DtFundacao, 1)
    End Sub

    Private Sub txt_DtFundacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFundacao.KeyPress
        ' Typing in the date field is also passed through Numeros.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFundacao_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtFundacao.Validating

        Try

            ' An empty or all-space date passes validation. Any other text must be accepted by
            ' Format_Data, otherwise e.Cancel keeps focus in the field.
            If Trim(Me.txt_DtFundacao.Text) <> "" Then

                If Not CBool(Format_Data(Me.txt_DtFundacao, Me.txt_DtFundacao.Text)) Then e.Cancel = True

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_DtSociedade_Socio_GotFocus(sender As Object, e As EventArgs) Handles txt_DtSociedade_Socio.GotFocus
        ' Passes the hint text for the partner's start date to ComFocus. Its LostFocus handler
        ' pairs it with SemFocus, like the other fields.
        Call ComFocus(Me.txt_DtSociedade_Socio, "Data de Início na Sociedade.", 0)
    End Sub

    Private Sub txt_DtSociedade_Socio_LostFocus(sender As Object, e As EventArgs) Handles txt_DtSociedade_Socio.LostFocus
        Call SemFocus(Me.txt_DtSociedade_Socio, 1)
    End Sub

End Class
