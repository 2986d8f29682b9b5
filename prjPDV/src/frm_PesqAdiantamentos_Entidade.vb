' Lists rows of the SEL_ENTIDADES_ADIANTAMENTOS view for the entity whose code is on frm_Clientes,
' filtered by company, optionally by branch, and by a code or account-name typed by the user, then
' totals VL_ENTRADA and VL_SAIDA into entry, exit and balance labels. On Shown the form loads
' images and settings, restores the saved field and method choices and runs a first search. Enter
' in the text box, the search shortcut key, the search button and changing the match method all
' lead back to Pesquisar. The form shares the globals frm_Nome and frm_Chamou with the rest of the
' program and empties both when it closes.
Imports System.Windows.Forms

Public Class frm_PesqAdiantamentos_Entidade

    '=== CARREGA IMAGENS ===
    Private Sub Carrega_Imagens()
        Try
            ' The toolbar and every button take their pictures from the main form's shared image
            ' list by fixed index, so reordering that list changes these icons.
            Nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    '=== ROTINAS DE CARGA E PESQUISA DA TABELA ===
    Private Sub Pesquisar()
        Try

            ' Pesquisar takes its caller from frm_Nome on every run, so the Select Case below only
            ' builds the entity filter when frm_Nome is "frm_Clientes".
            frm_Chamou = frm_Nome

            Dim X_Consulta As String = ""
            Dim X_Pesquisa As String = ""

            Dim ds_Produto As New DataSet()
            Dim bs_Produto As New BindingSource()

            ' Tratamento para BINDING SOURCE
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            '============================================================================================================================================================================================
            ' CONSULTA DO BD2
            Select Case frm_Chamou
                Case Is = "frm_Clientes"
                    ' The entity code is read straight from the client form's label, so that form
                    ' must be loaded with a numeric code shown.
                    X_Consulta = "(CD_ID > 0) AND (CD_ENTIDADE = " & frm_Clientes.lbl_Cod.Text & ") AND (CD_EMPRESA = " & Codigo_Empresa & ")"
                    X_Consulta = X_Consulta & " AND (X_ADTO_CLIENTE = 1)"
            End Select

            ' When this flag is True the list is narrowed to the current branch, Codigo_Filial;
            ' when False every branch of the company is included.
            If X_Exibir_Adiantamentos_Todas_Filiais = True Then
                X_Consulta = X_Consulta & " AND (CD_FILIAL = " & Codigo_Filial & ")"
            End If

            ' A blank or all-space search box adds no text condition, which is the case on the
            ' first search after Shown, since setting cmb_Campos clears the box.
            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' CÓDIGO
                        X_Consulta = X_Consulta & " AND (CD_ID =" & CLng(txt_Texto.Text) & ")"
                    Case 1
                        ' NOME DA CONTA
                        If cmb_Metodo.SelectedIndex = 0 Then
                            ' Method index 0 is a prefix match ("CAIXA" becomes 'CAIXA%'); any
                            ' other method matches anywhere in the name ('%CAIXA%').
                            X_Consulta = X_Consulta & " AND (DS_CONTA Like '" & txt_Texto.Text & "%')"
                        Else
                            X_Consulta = X_Consulta & " AND (DS_CONTA Like '%" & txt_Texto.Text & "%')"
                        End If
                End Select
            End If
            '============================================================================================================================================================================================

            ' FILTRO FINAL
            X_Pesquisa = Filtro_Binding_Source_Pesquisa(X_Consulta)

            ' CONSULTA
            X_Consulta = "SELECT * FROM DBO.SEL_ENTIDADES_ADIANTAMENTOS " & _
                         "WHERE (" & X_Pesquisa & ") ORDER BY DT_LANCAMENTO DESC"

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the status bar repaint the waiting message before the database call
            ' blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            ' PESQUISA NO BD
            Dim BDTabela As New OleDb.OleDbDataAdapter(X_Consulta, ConexaoBd.CnBanco.ConnectionString)
            ' Fill creates the table inside the new DataSet under this name, which the binding and
            ' the Compute calls below look up.
            BDTabela.Fill(ds_Produto, "SEL_ENTIDADES_ADIANTAMENTOS")

            bs_Produto.DataSource = ds_Produto
            bs_Produto.DataMember = ds_Produto.Tables("SEL_ENTIDADES_ADIANTAMENTOS").TableName

            ' The navigator and the grid share one BindingSource, so moving in either keeps the
            ' current row in step.
            Nav_Bar.BindingSource = bs_Produto

            dgv_Pesquisa.DataSource = bs_Produto

            ' VERIFICA SE HOUVE RETORNO DE DADOS
            If dgv_Pesquisa.RowCount = 0 Then
                ' An empty result only shows a message; the totals block below is skipped, so the
                ' labels keep the values from the previous search.
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            ' SOMAS VALORES
            If dgv_Pesquisa.RowCount > 0 Then
                Dim X_Soma_Modelo As String
                Dim X_Soma_Modelo_dv As String

                ' Compute returns an Object that is stored as text and converted back with CDbl;
                ' e.g. entries summing 150 and exits 40 give a balance of 110, shown by Format
                ' "Standard" with two decimals and group separators.
                X_Soma_Modelo = ds_Produto.Tables("SEL_ENTIDADES_ADIANTAMENTOS").Compute("Sum(VL_ENTRADA)", "")
                X_Soma_Modelo_dv = ds_Produto.Tables("SEL_ENTIDADES_ADIANTAMENTOS").Compute("Sum(VL_SAIDA)", "")

                lbl_VlEntrada.Text = "Entradas: " & Format(CDbl(X_Soma_Modelo), "Standard")
                lbl_VlSaida.Text = "Saídas: " & Format(CDbl(X_Soma_Modelo_dv), "Standard")
                lbl_VlSaldo.Text = "Saldo: " & Format(CDbl(X_Soma_Modelo) - CDbl(X_Soma_Modelo_dv), "Standard")
            End If

            ' Loading_Fim is placed after the totals, so the loading state covers both the query
            ' and the summing.
            Loading_Fim()

            '============================================================================================================================================================================================

            X_Consulta = String.Empty
            X_Pesquisa = String.Empty
            st_Pesquisa.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Multi_Selecao()

        Try
            ' Nothing is selected from an empty grid; the form then stays open.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case Is = ""
            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Called from the grid's double-click and Enter key and from the multi-selection button; with
    ''' at least one row it updates the status text and closes the form.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case Is = ""
            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try

            ' Columns are looked up by name at Load, before any data is bound, so the grid must
            ' already hold columns named CD_FILIAL, DT_LANCAMENTO, VL_ENTRADA and VL_SAIDA or the
            ' lookup throws.
            dgv_Pesquisa.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DT_LANCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("VL_ENTRADA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("VL_SAIDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight


            ' Turning off auto-generation stops the later DataSource assignment from adding a
            ' column for every field of the view, so only the grid's own columns show.
            dgv_Pesquisa.AutoGenerateColumns = False

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try

            ' The status text below tells the user which field the typed text will be matched
            ' against.
            Call Procedures.ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código."
                Case 1
                    st_Pesquisa.Text = "Nome da Conta Contábil."
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqAdiantamentos_Entidade_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try

            ' Clearing both shared names keeps the next search form from picking up this form's
            ' caller.
            frm_Nome = String.Empty
            frm_Chamou = String.Empty

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqAdiantamentos_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' e.Shift = 0 compares the Boolean with zero, so the search runs only when the
            ' shortcut key is pressed without Shift.
            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqAdiantamentos_Entidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                ' Enter is marked handled at form level; Esc (27) closes the form from any
                ' control.
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' The key code passes through a filter chosen by the search field:
                    ' Funcoes.Numeros for code (index 0), Funcoes.Letras for account name (index
                    ' 1).
                    e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Funcoes.Letras(e.KeyChar)
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' A method change with an empty box does not search, so the match method only has
            ' effect when there is text to match.
            If Trim(txt_Texto.Text) = "" Then Exit Sub
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Code searches are always exact, so the match method is disabled; clearing
                    ' the box keeps text typed for one field from being used against the other.
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            Call Procedures.SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqAdiantamentos_Entidade_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The balance label starts at zero before any search; the entry and exit labels keep their
        ' designer text until rows are found.
        lbl_VlSaldo.Text = "Saldo: 0,00"
        Alinha_Header()
    End Sub

    Private Sub frm_PesqAdiantamentos_Entidade_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            Call Carrega_Imagens()

            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)

            ' Falls back to frm_Nome only if no caller was set, although Pesquisar reassigns
            ' frm_Chamou from frm_Nome anyway.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' Setting these indexes can fire the SelectedIndexChanged handlers above: the field
            ' change clears the text box and the method change then finds it empty and skips
            ' searching, leaving the single search to the call below.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            ' The button sends the configured search key so a click follows the same KeyDown path
            ' as the keyboard shortcut.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            Call Selecionar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Call Selecionar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            ' Passes both the base table name and the view name used for the grid.
            Call Informacao_Tabelas(Me, "TBL_ENTIDADES_ADIANTAMENTOS", "SEL_ENTIDADES_ADIANTAMENTOS")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
