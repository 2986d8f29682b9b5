''' <summary>
''' Imports a semicolon-separated return file for service invoices and writes each line's
''' verification code, invoice number and status 4 onto the matching billing record. The load
''' handler fills company, branch, series and the branch's NFSe module from the session codes. The
''' file button reads the chosen file into ArrayArquivo. Executar checks the fields, walks those
''' lines and updates the database, listing each updated lancamento in the TreeView. The Validating
''' handlers look up descriptions as codes are typed and set ErrorProvider messages, which Executar
''' checks before it does any work. The lookup buttons and search key pass control to
''' Centra_Pesquisa after recording frm_Nome and txt_DescCampo.
''' </summary>
Public Class frmImportarRetornoRpsNFSe
    ''' <summary>
    ''' Holds the lines of the chosen file. Only the file button fills it and only
    ''' btn_Executar_Click reads it, and it stays Nothing until a file is picked.
    ''' </summary>
    Private ArrayArquivo() As String

    ''' <summary>
    ''' Holds the branch's NFSe module as read at load. cmbModuloNFSe_Validating compares the combo
    ''' against it, and it is not reloaded when the branch code is changed later.
    ''' </summary>
    Dim DsSoftwareNfse As String

    Private Sub frmImportarRetornoRpsNFSe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Carrega_Imagens()

        txtEmpresa.Text = Codigo_Empresa
        ' Lookups here use Nothing as the default, so an unknown code leaves the label with that
        ' default instead of raising an error.
        lblEmpresa.Text = retornarValorConsulta(Of String)($"SELECT DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = {txtEmpresa.Text}", Nothing, False)

        txtFilial.Text = Codigo_Filial
        lblFilial.Text = retornarValorConsulta(Of String)($"SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = {txtFilial.Text}", Nothing, False)

        ' The series defaults to 0 when the branch has no configuration row. It must be set before
        ' the next line, because that query reads txtSerie.Text.
        txtSerie.Text = retornarValorConsulta(Of Integer)($"SELECT CD_SERIE_PADRAO_NFS FROM TBL_NOTAS_FATURAMENTO_CONFIGURACOES WHERE CD_FILIAL = {Codigo_Filial} AND CD_EMPRESA = {Codigo_Empresa}", 0, False)
        lblSerie.Text = retornarValorConsulta(Of String)($"SELECT DS_SERIE FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = {txtSerie.Text} AND CD_FILIAL = {txtFilial.Text} AND CD_EMPRESA = {txtEmpresa.Text} AND X_ATIVO = 1", Nothing, False)

        DsSoftwareNfse = retornarValorConsulta(Of String)($"SELECT DS_SOFTWARE_NFSE FROM TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = {Codigo_Filial} AND CD_EMPRESA = {Codigo_Empresa}", Nothing, False)
        ' Preselecting the branch's own module makes cmbModuloNFSe_Validating pass until the user
        ' picks a different one.
        cmbModuloNFSe.SelectedItem = DsSoftwareNfse
    End Sub

    Private Sub btn_PesqArquivo_Click(sender As Object, e As EventArgs) Handles btnPesqArquivo.Click
        Try
            Dim Dialogo As New OpenFileDialog
            Dialogo.Title = "Selecione o Retorno da NFSe"

            Dialogo.Title = "Selecione o Arquivo"
            Dialogo.InitialDirectory = My.Application.Info.DirectoryPath
            ' The trailing "*" in the pattern also matches extensions that only begin with csv.
            Dialogo.Filter = "(*.csv*)|*.csv*"

            If Dialogo.ShowDialog = DialogResult.OK Then
                ' The whole file is read into memory once, in the system code page. It is read here,
                ' not when Executar runs.
                ArrayArquivo = IO.File.ReadAllLines(Dialogo.FileName, System.Text.Encoding.Default)

                txtCaminhoArquivo.Text = Dialogo.FileName
            End If
        Catch ex As Exception
            ' Errors are passed to Trata_Erros with the current method name appended. Every
            ' handler below follows this same pattern.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = img_Menus
            ' The numbers are positions in img_Menus, so reordering that image list changes which
            ' icon each button shows.
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)
            btn_Historico_Alteracoes.Image = img_Menus.Images(96)
            btn_SalvarTreeView.Image = img_Menus.Images(5)
        Catch
            ' Errors here go straight to a message box instead of Trata_Erros.
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        Try
            ' Clearing the tree first means each run shows only its own results.
            Me.TreeView.Nodes.Clear()

            Dim ExistemRegistros = False

            ' Each check below only sets an error on its control. Verifica_ErrorProvider then
            ' looks at all of them together, together with any messages left by the Validating
            ' handlers, such as an unknown code.
            If Not IsNumeric(txtEmpresa.Text) Then
                Call Provider_Erro(ErrorProvider, txtEmpresa, "A Empresa é Obrigatória.")
            End If

            If Not IsNumeric(txtFilial.Text) Then
                Call Provider_Erro(ErrorProvider, txtFilial, "A Filial é Obrigatória.")
            End If

            If Not IsNumeric(txtSerie.Text) Then
                Call Provider_Erro(ErrorProvider, txtSerie, "A Série é Obrigatória.")
            End If

            If txtCaminhoArquivo.Text = "" Then
                Call Provider_Erro(ErrorProvider, txtCaminhoArquivo, "O Caminho do Arquivo é Obrigatório.")
            End If

            ' When this returns True, the user is told and focus moves to a control in error, and
            ' no line is imported.
            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
            Else
                Call Loading_Inicia()

                ProgressBar.Value = 0
                ' The maximum is the full line count, but Value only advances for lines that pass
                ' the field check. A file with a header or short lines therefore leaves the bar
                ' short of full.
                ProgressBar.Maximum = ArrayArquivo.Count

                Dim strArquivoSplit() As String

                ' Only "PRÓPRIO DO MUNICÍPIO" processes lines. An empty selection or any other
                ' module imports nothing, so the run ends with the "no records" node.
                Select Case cmbModuloNFSe.SelectedItem
                    Case "PRÓPRIO DO MUNICÍPIO"

                        Dim cd_rais_filial = retornarValorConsulta(Of String)($"SELECT CD_RAIS_FILIAL FROM SEL_EMPRESAS_FILIAIS WHERE CD_EMPRESA  = {txtEmpresa.Text} AND CD_FILIAL = {txtFilial.Text}", Nothing, False)

                        ' The file layout below is applied only when the branch's CD_RAIS_FILIAL
                        ' equals this code. Under this module, other branches import nothing.
                        If cd_rais_filial = "3550308" Then
                            For Each item In ArrayArquivo

                                strArquivoSplit = Split(item.ToString, ";")

                                ' Fields are zero-based after splitting on ";". Field 6 holds the
                                ' number and field 3 the verification code. For
                                ' "a;b;c;XYZ9;d;e;1234", field 3 is "XYZ9" and field 6 is "1234".
                                ' A line with fewer than seven fields is skipped, as is a
                                ' non-numeric field 6, such as a header line.
                                If strArquivoSplit.Length > 6 AndAlso IsNumeric(strArquivoSplit(6)) Then

                                    ' The record is matched by document number, branch and series.
                                    ' When nothing matches, the default 0 skips the update, but
                                    ' the line still advances the progress bar.
                                    Dim lan = retornarValorConsulta(Of Integer)($"SELECT CD_LANCAMENTO FROM TBL_NOTAS_FATURAMENTO WHERE NR_DOCUMENTO = {strArquivoSplit(6)} AND CD_FILIAL = {txtFilial.Text} AND CD_SERIE = {txtSerie.Text}", 0, False)
                                    If lan > 0 Then

                                        ' Doubling single quotes keeps the code inside the SQL
                                        ' string literal, so O'X is sent as O''X.
                                        Dim verificacao = Replace(strArquivoSplit(3), "'", "''")
                                        ' Field 6 was already checked as numeric, so it goes into
                                        ' the statement unquoted. The update is issued inside the
                                        ' loop, one line at a time.
                                        CnBanco.Execute($"UPDATE TBL_NOTAS_FATURAMENTO SET DS_VERIFICACAO_NFSE = '{verificacao}', NR_NUMERO_NFSE = {strArquivoSplit(6)}, CD_STATUS_NFSE = 4 WHERE CD_LANCAMENTO = {lan} ")
                                        Me.TreeView.Nodes.Add($"Lancamento {lan} atualizado.")
                                        ' Set only when at least one record was updated. A file
                                        ' whose lines all fail to match still ends with the "no
                                        ' records" node.
                                        ExistemRegistros = True
                                    End If
                                    ProgressBar.Value += 1
                                End If

                            Next
                        End If

                    Case ""

                End Select

                ' Also reached for modules and branches that skip the loop.
                If Not ExistemRegistros Then
                    Me.TreeView.Nodes.Add("Nenhuma registro encontrado.")
                End If

                Call Loading_Fim()
            End If

        Catch ex As Exception
            ' Any exception ends processing at that point. The
            ' message appears as a node, and the loading state is closed the same way as on
            ' success.
            Me.TreeView.Nodes.Add($"Falha: {ex.Message}")
            ' Any exception ends processing at this point.
            Call Loading_Fim()
        End Try

    End Sub

    Private Sub btnEmpresa_Click(sender As Object, e As EventArgs) Handles btnEmpresa.Click
        Try
            ' frm_Nome tells the search form which form to return to. txt_DescCampo keeps the
            ' current text, and the Validating handlers compare against it to skip a repeat
            ' lookup.
            frm_Nome = Me.Name
            txt_DescCampo = txtEmpresa.Text

            Call Centra_Pesquisa(frm_PesqEmpresa, "frmImportarRetornoRpsNFSe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btnFilial_Click(sender As Object, e As EventArgs) Handles btnFilial.Click
        Try
            frm_Nome = Me.Name
            txt_DescCampo = txtFilial.Text

            Call Centra_Pesquisa(frm_PesqFilial, "frmImportarRetornoRpsNFSe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btnSerie_Click(sender As Object, e As EventArgs) Handles btnSerie.Click
        Try
            frm_Nome = Me.Name
            txt_DescCampo = txtSerie.Text

            Call Centra_Pesquisa(frm_PesqFilial_Serie_NF, "frmImportarRetornoRpsNFSe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txtFilial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtFilial.Validating
        Try
            'Validação de Campos Obrigatórios
            If txtFilial.Text = "" Then
                Call Provider_Erro(ErrorProvider, txtFilial, "Código da Filial é Obrigatório.")
            Else
                ' When the text still equals txt_DescCampo, as after returning from a search with
                ' the same code, the lookup is skipped and the label and error state stay as they
                ' were.
                If txtFilial.Text = txt_DescCampo Then Exit Sub

                If IsNumeric(txtFilial.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                    ' DoEvents lets the status bar repaint before the queries block the form.
                    Application.DoEvents()

                    Dim Descricao = retornarValorConsulta(Of String)($"SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = {txtFilial.Text}", Nothing, False)
                    ' A branch that belongs to a company replaces the company fields. For example,
                    ' branch 5 of company 2 sets txtEmpresa to 2. The series and DsSoftwareNfse
                    ' are left untouched.
                    Dim CD_Empresa = retornarValorConsulta(Of Integer)($"SELECT CD_EMPRESA FROM TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = {txtFilial.Text}", 0, False)

                    ' In Visual Basic, Nothing compares equal to "", so a missing row also counts
                    ' as not found.
                    If Descricao = "" Then
                        Call Provider_Erro(ErrorProvider, txtFilial, "Nenhuma Filial com este Código")
                    Else
                        lblFilial.Text = Descricao
                        ' Passing an empty message clears the error, so Verifica_ErrorProvider no
                        ' longer counts this field.
                        Call Provider_Erro(ErrorProvider, txtFilial, "")
                    End If

                    ' A missing company gives the default 0, so the company fields stay as they
                    ' were.
                    If CD_Empresa > 0 Then
                        Dim DsEmpresa = retornarValorConsulta(Of String)($"SELECT DS_EMPRESA FROM TBL_EMPRESAS WHERE CD_EMPRESA = {CD_Empresa}", Nothing, False)
                        txtEmpresa.Text = CD_Empresa
                        lblEmpresa.Text = DsEmpresa
                    End If
                Else
                    lblFilial.Text = ""
                    Call Provider_Erro(ErrorProvider, txtFilial, "Código da Filial é Obrigatório.")
                End If

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txtEmpresa_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtEmpresa.Validating
        Try
            'Validação de Campos Obrigatórios
            If txtEmpresa.Text = "" Then
                Call Provider_Erro(ErrorProvider, txtEmpresa, "Código da Empresa é Obrigatório.")
            Else
                ' Same early exit as the branch handler, keyed on the text captured when the
                ' search opened.
                If txtEmpresa.Text = txt_DescCampo Then Exit Sub

                If IsNumeric(txtEmpresa.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Empresa."
                    Application.DoEvents()

                    Dim Descricao = retornarValorConsulta(Of String)($"SELECT DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = {txtEmpresa.Text}", Nothing, False)
                    If Descricao = "" Then
                        Call Provider_Erro(ErrorProvider, txtEmpresa, "Nenhuma Empresa com este Código")
                    Else
                        lblEmpresa.Text = Descricao
                        Call Provider_Erro(ErrorProvider, txtEmpresa, "")
                    End If
                Else
                    lblEmpresa.Text = ""
                    Call Provider_Erro(ErrorProvider, txtEmpresa, "Código da Empresa é Obrigatório.")
                End If

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txtSerie_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtSerie.Validating
        Try
            If txtSerie.Text = "" Then
                Call Provider_Erro(ErrorProvider, txtSerie, "Código da Série da NF é Obrigatório.")
                lblSerie.Text = ""
            Else
                If txtSerie.Text = txt_DescCampo Then Exit Sub

                If IsNumeric(txtSerie.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Série Nota Fiscal."
                    Application.DoEvents()

                    ' The series is checked against the current branch and company text. Changing
                    ' the branch after the series does not revalidate the series.
                    Dim Descricao = retornarValorConsulta(Of String)($"SELECT DS_SERIE FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = {txtSerie.Text} AND CD_FILIAL = {txtFilial.Text} AND CD_EMPRESA = {txtEmpresa.Text} AND X_ATIVO = 1", Nothing, False)

                    If Descricao = "" Then
                        Call Provider_Erro(ErrorProvider, txtSerie, "Nenhum Registro com este Código")
                    Else
                        lblSerie.Text = Descricao
                        Call Provider_Erro(ErrorProvider, txtSerie, "")
                    End If
                Else
                    lblSerie.Text = ""
                    Call Provider_Erro(ErrorProvider, txtSerie, "Código da Série é Obrigatório.")
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txtFilial_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFilial.KeyDown
        Try
            ' The Cd_Campo_Pesq key opens the same search as the button beside the field. The
            ' other two code fields do the same.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btnFilial_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txtFilial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFilial.KeyPress
        ' The typed character is replaced by whatever Numeros returns for its code, so the
        ' filtering rule lives in Numeros.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txtEmpresa_KeyDown(sender As Object, e As KeyEventArgs) Handles txtEmpresa.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btnEmpresa_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txtEmpresa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtEmpresa.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txtSerie_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSerie.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btnSerie_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txtSerie_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSerie.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            ' Sends the Cd_Sair key instead of closing directly, so the exit button and the key
            ' take the same path through the form's key handling.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frmImportarRetornoRpsNFSe_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Cd_Pesquisar without Shift is left unhandled so it passes on to the focused control.
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
            End If

            ' Cd_Sair without Shift closes the form, which raises FormClosed and its cleanup.
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frmImportarRetornoRpsNFSe_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Each key press on the form goes through Enter_Tab.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frmImportarRetornoRpsNFSe_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Libera_Memoria runs once, after the form has closed.
            Call Libera_Memoria()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub cmbModuloNFSe_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmbModuloNFSe.Validating
        Try
            ' A mismatch with the branch's module sets an error that stops btn_Executar_Click at
            ' its ErrorProvider check. Choosing the matching module again clears it.
            If DsSoftwareNfse <> cmbModuloNFSe.SelectedItem Then
                Call Provider_Erro(ErrorProvider, cmbModuloNFSe, "Modulo de Nfse não corresponde ao da filial.")
            Else
                Call Provider_Erro(ErrorProvider, cmbModuloNFSe, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
End Class
