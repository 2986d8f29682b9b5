' Exports the service-tax book for one company and branch over a date range to a text file, in one
' of two layouts chosen by cmb_Boleto. On load the header fields are filled from the global
' company and branch codes and from the period shown on frm_Principal. Each code box checks itself
' against the database when focus leaves it. btn_Executar clears the result tree, runs
' Gerar_Arquivo_Betha or Gerar_Arquivo_Livro_IPM, and highlights the tree nodes that hold a
' generated path; double-clicking such a node opens the file. Both generators re-check the inputs,
' build one WHERE clause from the form fields, read ADODB recordsets over the shared connection
' CnBanco, and write lines through an ASCII StreamWriter.
Imports System.IO
Imports System.Text
Imports nMivorio.Tools
Public Class frm_Exportar_Arquivo_Livro_ISS_Eletronico

    ''' <summary>
    ''' Copies the folder chosen in fdb_DestinoArquivo into the path box. The dialog result is not
    ''' checked, so cancelling writes back whatever SelectedPath already held. Both generators later
    ''' append a backslash and the file name to this text.
    ''' </summary>
    Private Sub btn_PesqArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PesqArquivo.Click
        Try
            fdb_DestinoArquivo.ShowDialog()

            txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Closes the form when the key held in Cd_Sair is pressed without Shift; with Shift down the
    ''' same key is ignored here. btn_Sair_Click sends this key, so button and keyboard close the
    ''' form the same way.
    ''' </summary>
    Private Sub frm_Exportar_Arquivo_Livro_ISS_Eletronico_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub frm_Exportar_Arquivo_Livro_ISS_Eletronico_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            Call Enter_Tab(Me, e)

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Fills the defaults in a fixed order: images, shared form settings, output folder, then
    ''' company and branch codes from the globals Codigo_Empresa and Codigo_Filial, their
    ''' description labels, and last the date range.
    ''' </summary>
    Private Sub frm_Exportar_Arquivo_Livro_ISS_Eletronico_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            Call Carrega_Imagens()

            Call Carrega_Configuracoes_Formulario(Me)

            ' Default output folder. The generators build the full path by appending a backslash
            ' and the file name to whatever this box holds when the export runs.
            txt_Caminho_Arquivo.Text = "C:\Exp"

            '======================================================================
            '=== Inicio da Carga dos Parametros ===================================
            '======================================================================

            txt_Empresa.Text = Codigo_Empresa
            txt_Filial.Text = Codigo_Filial

            '======================================================================
            '=== Inicio da Atualizacao das Variaveis ==============================
            '======================================================================

            If IsNumeric(txt_Empresa.Text) Then
                ' The description lookup runs only for a numeric company code. The branch lookup
                ' is nested inside it because its filter also needs CD_EMPRESA. A non-numeric
                ' company code leaves both labels as they were.
                lbl_Empresa.Text = Busca_Campo_Tabela(Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & txt_Empresa.Text, "")

                If IsNumeric(txt_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text, "")
                End If
            End If


            ' Splits the period text of frm_Principal.st_Periodo: the first ten characters become
            ' the start date, and the text from the fourteenth character on becomes the end date,
            ' so the three characters between the two dates are skipped.
            txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
            txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Binds the menu bar to img_Menus and takes the help, run and exit images by fixed index, so
    ''' reordering img_Menus changes which pictures the buttons show. Errors here go to a plain
    ''' MsgBox with Err.Description, not through Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            bar_Menu.ImageList = img_Menus

            btn_Ajuda.Image = img_Menus.Images.Item(7)
            btn_Executar.Image = img_Menus.Images.Item(20)
            btn_Sair.Image = img_Menus.Images.Item(9)

        Catch

            MsgBox(Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Runs the export chosen in cmb_Boleto and then highlights the file path nodes. Neither
    ''' generator returns a status, so success is visible only through the nodes they add to the
    ''' tree.
    ''' </summary>
    Private Sub btn_Executar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Executar.Click

        Dim Cont As Integer

        ' Clearing the tree first means the highlight loop below and later double-clicks see only
        ' the nodes of this run.
        treeView.Nodes.Clear()

        ' Index 0 of cmb_Boleto gives the fixed-width layout and index 1 the semicolon layout.
        ' With no selection (index -1) or any other index nothing is written and the tree stays
        ' empty.
        Select Case cmb_Boleto.SelectedIndex()
            Case 0
                Gerar_Arquivo_Betha()
            Case 1
                Gerar_Arquivo_Livro_IPM()
        End Select

        ' Colours in lavender every node whose text starts with the 16-character prefix "Arquivo
        ' Gerado: ". TreeView_DoubleClick tests the same prefix, so the text the generators add
        ' and these two checks must change together.
        For Cont = 0 To (treeView.Nodes.Count - 1)
            If Mid(treeView.Nodes.Item(Cont).Text, 1, 16) = "Arquivo Gerado: " Then
                treeView.Nodes.Item(Cont).BackColor = Color.Lavender
            End If
        Next

    End Sub

    ''' <summary>
    ''' Opens the generated file when the selected node is a path node. Splitting on the prefix
    ''' leaves an empty string at index 0 and the path at index 1. Process.Start hands that path to
    ''' the shell, which opens it with the program set for .txt files.
    ''' </summary>
    Private Sub TreeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView.DoubleClick

        If treeView.SelectedNode IsNot Nothing AndAlso Mid(treeView.Nodes.Item(treeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then
            System.Diagnostics.Process.Start(Split(treeView.Nodes.Item(treeView.SelectedNode.Index).Text, "Arquivo Gerado: ")(1))
        End If

    End Sub

    ''' <summary>
    ''' Exits by sending the Cd_Sair key as a SendKeys code: Busca_Descricao_Tecla gives the key's
    ''' name and it is wrapped in braces. Closing therefore goes through the form's KeyDown handler
    ''' instead of calling Close here.
    ''' </summary>
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try

            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Each input box uses the same pair of focus helpers: ComFocus on entry with a prompt text and
    ''' a flag (0 for the two date boxes, 1 for the code boxes), and SemFocus with 1 on leave.
    ''' </summary>
    Private Sub txt_DtInicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.GotFocus

        Call ComFocus(txt_DtInicial, "Data Inicial.", 0)

    End Sub

    Private Sub txt_DtInicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.LostFocus

        Call SemFocus(txt_DtInicial, 1)

    End Sub

    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress

        ' The typed character is replaced by the character whose code Numeros returns for it.
        ' Which keys get through depends entirely on that helper; the same call guards the end
        ' date, company, branch and city boxes.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    ''' <summary>
    ''' An empty box only flags an error and does not cancel, so focus may still leave. A date that
    ''' Format_Data rejects cancels and keeps focus in the box. A valid start date is copied into
    ''' the end box when that box holds no date yet, which leaves a one-day range ready.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating

        Try

            If txt_DtInicial.Text = "" Then

                Call Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatório.")

            Else

                ' Text made only of spaces gets past the empty test above and lands in the Else
                ' branch, which clears the end date box.
                If Trim(txt_DtInicial.Text) <> "" Then

                    If Format_Data(txt_DtInicial, txt_DtInicial.Text) = False Then
                        e.Cancel = True

                    Else

                        If IsDate(txt_DtFinal.Text) = False Then
                            txt_DtFinal.Text = txt_DtInicial.Text
                        End If

                    End If

                Else

                    txt_DtFinal.Text = ""

                End If

            End If

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_DtFinal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.GotFocus

        Call ComFocus(txt_DtFinal, "Data Final.", 0)

    End Sub

    Private Sub txt_DtFinal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.LostFocus

        Call SemFocus(txt_DtFinal, 1)

    End Sub

    Private Sub txt_DtFinal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    ''' <summary>
    ''' Mirrors txt_DtInicial_Validating: empty text flags an error without cancelling, a rejected
    ''' date cancels, and a valid end date is copied into the start box when that box holds no date.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating

        Try

            If txt_DtFinal.Text = "" Then

                Call Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatório.")

            Else

                If Trim(txt_DtFinal.Text) <> "" Then

                    If Format_Data(txt_DtFinal, txt_DtFinal.Text) = False Then
                        e.Cancel = True

                    Else

                        If IsDate(txt_DtInicial.Text) = False Then
                            txt_DtInicial.Text = txt_DtFinal.Text
                        End If

                    End If

                Else

                    ' Text made only of spaces clears this same box, so the later IsDate checks in
                    ' the generators see it as missing.
                    txt_DtFinal.Text = ""

                End If

            End If

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus

        Call ComFocus(txt_Empresa, "Código da Empresa.", 1)

    End Sub

    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus

        Call SemFocus(txt_Empresa, 1)

    End Sub

    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    ''' <summary>
    ''' Pressing the key held in Cd_Campo_Pesq opens the company lookup, just as clicking
    ''' btn_Empresa does.
    ''' </summary>
    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Empresa_Click(sender, e)
            End If

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Checks the typed company code against TBL_EMPRESAS and shows its description. Text equal to
    ''' txt_DescCampo skips the check. A numeric code with no matching row flags an error and
    ''' cancels, keeping focus. A non-numeric entry clears the label and flags an error but does not
    ''' cancel, so the generators' own checks are what finally block it.
    ''' </summary>
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating

        Try

            'Procura Codigo da Empresa.

            If txt_Empresa.Text <> txt_DescCampo Then

                If IsNumeric(txt_Empresa.Text) Then

                    ' The status text is set and DoEvents runs before the query so the message is
                    ' painted while the database call holds the UI thread.
                    st_Status.Text = "Aguarde... Pesquisando Empresa."

                    System.Windows.Forms.Application.DoEvents()

                    Dim rst_Consulta As New ADODB.Recordset
                    Dim Str_Sql As String

                    'Definindo o Objeto Recordset	

                    rst_Consulta.ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount return the real number of rows, which
                    ' the zero test below depends on; a server-side cursor may report -1 instead.
                    rst_Consulta.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    'Definindo o Clausula SELECT

                    Str_Sql = "SELECT CD_EMPRESA, DS_EMPRESA " & _
                              "FROM DBO.TBL_EMPRESAS " & _
                              "WHERE CD_EMPRESA = " & txt_Empresa.Text

                    rst_Consulta.Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                    'Verificando se o Select foi Executado

                    Str_Sql = String.Empty

                    ' No matching company: the error is shown and e.Cancel keeps focus in the box
                    ' until a valid code is typed.
                    If rst_Consulta.RecordCount = 0 Then

                        Call Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                        e.Cancel = True

                    Else

                        lbl_Empresa.Text = rst_Consulta("DS_EMPRESA").Value
                        ' On success an empty message goes to Provider_Erro, which replaces any
                        ' earlier error text on this box.
                        Call Provider_Erro(ErrorProvider, txt_Empresa, "")

                    End If

                    ' The recordset is closed and released on both the found and not-found paths;
                    ' an exception before this point skips both and goes to Trata_Erros.
                    rst_Consulta.Close()

                    rst_Consulta = Nothing

                Else

                    lbl_Empresa.Text = ""
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")

                End If

            End If

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Stores this form's name in the shared frm_Nome before the company lookup opens through
    ''' Centra_Pesquisa. txt_Empresa_KeyDown reaches this same handler, so the order of these two
    ''' steps applies to both entry points.
    ''' </summary>
    Private Sub btn_Empresa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click

        Try

            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_Filial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.GotFocus

        Call ComFocus(txt_Filial, "Código da Filial.", 1)

    End Sub

    Private Sub txt_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.LostFocus

        Call SemFocus(txt_Filial, 1)

    End Sub

    Private Sub txt_Filial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    ''' <summary>
    ''' Pressing the key held in Cd_Campo_Pesq opens the branch lookup, just as clicking btn_Filial
    ''' does.
    ''' </summary>
    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Filial_Click(sender, e)
            End If

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Empty text flags an error and returns at once without cancelling. Text equal to
    ''' txt_DescCampo returns without a query and leaves the label as it was.
    ''' </summary>
    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating

        Try

            'Procura Codigo da Filial.

            If txt_Filial.Text = "" Then

                Call Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                Exit Sub

            Else

                If txt_Filial.Text = txt_DescCampo Then
                    Exit Sub
                End If

            End If

            ' The query filters on the branch and on the company, so the branch is checked against
            ' the company currently in txt_Empresa; that box is expected to hold a numeric code by
            ' the time this runs.
            If IsNumeric(txt_Filial.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Filial."

                System.Windows.Forms.Application.DoEvents()

                Dim rst_Consulta As New ADODB.Recordset
                Dim Str_Sql As String

                'Definindo o Objeto Recordset	

                rst_Consulta.ActiveConnection = CnBanco
                rst_Consulta.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                'Definindo o Clausula SELECT

                Str_Sql = "SELECT DS_FILIAL " & _
                          "FROM DBO.TBL_EMPRESAS_FILIAIS " & _
                          "WHERE CD_FILIAL = " & txt_Filial.Text & _
                          " AND CD_EMPRESA = " & txt_Empresa.Text

                rst_Consulta.Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                'Verificando se o Select foi Executado

                Str_Sql = String.Empty

                ' No branch for this company: the error is shown and e.Cancel keeps focus in the
                ' box.
                If rst_Consulta.RecordCount = 0 Then

                    Call Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                    e.Cancel = True

                Else

                    lbl_Filial.Text = rst_Consulta("DS_FILIAL").Value
                    Call Provider_Erro(ErrorProvider, txt_Filial, "")

                End If

                rst_Consulta.Close()

                rst_Consulta = Nothing

            Else

                ' A non-numeric branch clears the label and flags the box without cancelling.
                lbl_Filial.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")

            End If


        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_Cidade_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cidade.GotFocus

        Call ComFocus(txt_Cidade, "Código da Cidade da Prestação.", 1)

    End Sub

    ''' <summary>
    ''' Pressing the key held in Cd_Campo_Pesq opens the city lookup, just as clicking Btn_Cidade
    ''' does.
    ''' </summary>
    Private Sub txt_Cidade_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Cidade.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                Btn_Cidade_Click(sender, e)
            End If

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub txt_Cidade_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Cidade.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Cidade_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cidade.LostFocus

        Call SemFocus(txt_Cidade, 1)

    End Sub

    ''' <summary>
    ''' Unlike the company and branch boxes, an empty or non-numeric city is accepted without any
    ''' message. This matches both generators, where a non-numeric city adds no city filter and
    ''' gives a file name without a city part. A numeric code must exist in TBL_ENDERECO_CIDADES.
    ''' </summary>
    Private Sub txt_Cidade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Cidade.Validating

        Try

            'Procura Codigo da Cidade da Prestação do Serviço.

            If txt_Cidade.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Cidade.Text) Then

                ' This status message goes to the main form's status bar, not to this form's
                ' st_Status as in the company and branch checks.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cidade."

                System.Windows.Forms.Application.DoEvents()

                Dim rst_Consulta As New ADODB.Recordset
                Dim Str_Sql As String

                'Definindo o Objeto Recordset	

                rst_Consulta.ActiveConnection = CnBanco
                rst_Consulta.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                'Definindo o Clausula SELECT

                Str_Sql = "SELECT CD_CIDADE, DS_CIDADE, DS_UF " & _
                          "FROM DBO.TBL_ENDERECO_CIDADES " & _
                          "WHERE CD_CIDADE = " & txt_Cidade.Text

                rst_Consulta.Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                'Verificando se o Select foi Executado

                Str_Sql = String.Empty

                If rst_Consulta.RecordCount = 0 Then

                    Call Provider_Erro(ErrorProvider, txt_Cidade, "Nenhuma Cidade com este Código.")
                    e.Cancel = True

                Else

                    ' The label becomes "DS_CIDADE/DS_UF". The generators reuse it in the file
                    ' name with the slash turned into an underscore, so a label CITY/UF gives
                    ' Livro_ISS_Betha_CITY_UF.txt or Livro_ISS_IPM_CITY_UF.txt.
                    lbl_Cidade.Text = rst_Consulta("DS_CIDADE").Value & "/" & rst_Consulta("DS_UF").Value
                    Call Provider_Erro(ErrorProvider, txt_Cidade, "")

                End If

                rst_Consulta.Close()

            End If

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as btn_Empresa_Click: frm_Nome is set to this form's name first, then the
    ''' branch lookup is opened through Centra_Pesquisa.
    ''' </summary>
    Private Sub btn_Filial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filial.Click

        Try

            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Same pattern for the city lookup. txt_Cidade_KeyDown also reaches this handler.
    ''' </summary>
    Private Sub Btn_Cidade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cidade.Click

        Try

            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqCidade, "frm_Cidade", False)

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub Configura_Filtros()

        Try
            Select Case cmb_Boleto.SelectedIndex()


            End Select

        Catch exc_erro As Exception

            Call Trata_Erros(exc_erro.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Writes the fixed-width layout. The first document row supplies one type 0 line and one type
    ''' 1 line; then each document gets a type 2 line followed by its type 3 service lines.
    ''' Answering No returns before anything is checked or written. Every early return after the
    ''' writer exists closes it and calls Loading_Fim, and the file already on disk keeps whatever
    ''' was written up to that point.
    ''' </summary>
    Private Sub Gerar_Arquivo_Betha()

        Dim Resp As MsgBoxResult
        Dim Arquivo_Saida As String
        Dim Arquivo_Txt As StreamWriter

        Resp = MsgBox("Confirmar Gerar Arquivo?", vbQuestion + vbYesNo, My.Application.Info.Title)

        If Resp <> vbNo Then

            Dim Nome_Arquivo As String = ""

            ' The city part of the file name comes from lbl_Cidade, so it reflects the last
            ' successful city lookup.
            If IsNumeric(txt_Cidade.Text) Then
                Nome_Arquivo = "Livro_ISS_Betha_" & Replace(Trim(lbl_Cidade.Text), "/", "_")
            Else
                Nome_Arquivo = "Livro_ISS_Betha"
            End If

            Arquivo_Saida = txt_Caminho_Arquivo.Text & "\" & Nome_Arquivo & ".txt"

            Try

                '» Verificacao antes da pesquisa

                If IsDate(txt_DtInicial.Text) = False Then
                    Call Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.")
                End If

                If IsDate(txt_DtFinal.Text) = False Then
                    Call Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.")
                End If

                If IsNumeric(txt_Empresa.Text) = False Then
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
                End If

                If IsNumeric(txt_Filial.Text) = False Then
                    Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
                End If

                ' The date order is compared only when both boxes parse as dates. An end date
                ' earlier than the start puts the error on the start box.
                If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then
                    If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                        Call Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
                    End If
                End If

                ' When Verifica_ErrorProvider reports true, the user is told, Seta_Foco_Erro moves
                ' focus, and the method returns before the StreamWriter is created, so no file is
                ' created or overwritten.
                If Verifica_ErrorProvider(Me, ErrorProvider) Then

                    MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                    Call Seta_Foco_Erro(ErrorProvider, Me)
                    Exit Sub
                End If

                ' Append is False, so an existing file with the same name is truncated.
                ' Encoding.ASCII writes any non-ASCII character, such as accented letters in
                ' names, as '?'.
                Arquivo_Txt = New StreamWriter(Arquivo_Saida, False, Encoding.ASCII)

                Dim rst_Documentos As New ADODB.Recordset
                Dim rst_Servicos As New ADODB.Recordset
                Dim rst_Cabecalho As New ADODB.Recordset

                Dim Str_Sql As String = ""
                Dim Str_Where As String = ""
                Dim vCont As Long = 1
                Dim Inicio As Date = Now
                Static Fim As Date

                rst_Documentos.ActiveConnection = CnBanco
                rst_Documentos.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                rst_Servicos.ActiveConnection = CnBanco
                rst_Servicos.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                rst_Cabecalho.ActiveConnection = CnBanco
                rst_Cabecalho.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                With rst_Documentos

                    Call Loading_Inicia()

                    ' The base filter keeps rows with a positive CD_LANCAMENTO and a positive
                    ' VL_TOTAL. The date range, company, branch and the optional city are ANDed
                    ' onto it.
                    Str_Where = "(CD_LANCAMENTO > 0) AND (VL_TOTAL > 0)"

                    ' The dates are sent as yyyy-MM-dd text and converted on the server with
                    ' CONVERT style 102, so the client's regional date format never reaches the
                    ' query. BETWEEN includes both bounds.
                    If IsDate(txt_DtInicial.Text) Then
                        Str_Where = Str_Where & " AND (DT_EMISSAO BETWEEN" & _
                                    " CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND" & _
                                    " CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                    End If

                    Str_Where = Str_Where & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    Str_Where = Str_Where & " AND (CD_FILIAL  = " & txt_Filial.Text & ")"

                    If IsNumeric(txt_Cidade.Text) Then
                        Str_Where = Str_Where & " AND (CD_CIDADE_ENTIDADE  = " & txt_Cidade.Text & ")"
                    End If

                    ' State 1 is adStateOpen. Closing an open recordset first means Open below
                    ' will not fail on a recordset that is already open.
                    If rst_Documentos.State = 1 Then rst_Documentos.Close()

                    'Irá Seelcionar os Documentos do Arquivo

                    Str_Sql = "SELECT CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CIDADE_ENTIDADE, CD_CIDADE_SERVICO, " & _
                                     "DT_EMISSAO, NR_CPFCNPJ_PREFEITURA, NR_CPFCNPJ_FILIAL, DS_FILIAL, NR_CPFCNPJ_ENTIDADE, DS_ENTIDADE, DS_SERIE, NR_DOCUMENTO, VL_TOTAL, " & _
                                     "DS_UF_ENTIDADE, DS_UF_FILIAL, CD_RAIS_ENTIDADE, CD_RAIS_SIAFI_ENTIDADE, CD_STATUS, " & _
                                     "DS_MOTIVO_CANCELAMENTO, SITUACAO_DOCUMENTO, NR_SERIE_DANFE FROM DBO.SEL_EXPORTAR_LIVRO_ISS_FATURAMENTO " & _
                               "WHERE (" & Str_Where & ")"

                    .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                    Str_Sql = String.Empty

                    ' The progress bar counts documents and steps once per document in the loop
                    ' below.
                    If rst_Documentos.RecordCount > 0 Then

                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount

                        'Variaveis da Rotina
                        Dim Cnpj_Pref As String = ""
                        Dim Cnpj_Filial As String = ""
                        Dim Cnpj_Ent As String = ""
                        Dim cnae As String = String.Empty
                        Dim valor As String = String.Empty

                        ' The prefecture CNPJ comes from the first document row only and is
                        ' required. Dots, slashes and hyphens are stripped and the result is
                        ' left-padded with '0' to 14, e.g. 1.234/5-6 becomes 123456 and is written
                        ' as 00000000123456.
                        If IsDBNull(rst_Documentos("NR_CPFCNPJ_PREFEITURA").Value) = False Then
                            Cnpj_Pref = Replace(rst_Documentos("NR_CPFCNPJ_PREFEITURA").Value, ".", "")
                            Cnpj_Pref = Replace(Cnpj_Pref, "/", "")
                            Cnpj_Pref = Replace(Cnpj_Pref, "-", "")
                        Else
                            MsgBox("ATENÇÃO! CNPJ DA PREFEITURA NÃO FOI INFORMADO.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            Arquivo_Txt.Close()
                            Call Loading_Fim()
                            Exit Sub
                        End If

                        ' The branch CNPJ is also read from the first row only and is stripped the
                        ' same way; this value is used for the one type 1 line.
                        Cnpj_Filial = Replace(rst_Documentos("NR_CPFCNPJ_FILIAL").Value, ".", "")
                        Cnpj_Filial = Replace(Cnpj_Filial, "/", "")
                        Cnpj_Filial = Replace(Cnpj_Filial, "-", "")

                        '************************************************************
                        '* Gerar Registro Tipo "0" (Cabeçalho do Arquivo de Texto da Prefeitura)
                        '************************************************************

                        Arquivo_Txt.Write("0")                                          ' Código do Registro Tipo 0
                        Arquivo_Txt.Write(Cnpj_Pref.PadLeft(14, Chr(48)))               ' CNPJ da Prefeitura
                        Arquivo_Txt.Write("001")                                        ' Versão do arquivo layout (001 Por Enquanto Não Temos Outro Layout)
                        Arquivo_Txt.WriteLine()

                        ' vCont counts lines but is never written or shown.
                        vCont = vCont + 1

                        '************************************************************
                        '* Gerar Registro Tipo "1" (Cabeçalho do Estabelecimento do Prestador)
                        '************************************************************

                        Arquivo_Txt.Write("1")                                          ' Código do Registro Tipo 1
                        Arquivo_Txt.Write("P")                                          ' P = Prestador
                        Arquivo_Txt.Write("1")                                          ' Versão do Layout (1 Por Enquanto Não Temos Outro Layout)
                        ' A 14-character branch number is written as it is. Anything else is cut
                        ' to 14 and left-aligned with trailing spaces, e.g. an 11-digit number is
                        ' followed by three spaces, so the field always takes 14 characters.
                        If Len(Cnpj_Filial) = 14 Then
                            Arquivo_Txt.Write(Cnpj_Filial)                              ' CPF/CNPJ do Estabelecimento
                        Else
                            Arquivo_Txt.Write(String.Format("{0,-14}", Mid(Cnpj_Filial, 1, 14))) ' CPF/CNPJ do Estabelecimento
                        End If
                        ' Mid cuts the name to 50 characters and {0,-50} pads it with spaces, so
                        ' the field is exactly 50 wide.
                        Arquivo_Txt.Write(String.Format("{0,-50}", Mid(CStr(rst_Documentos("DS_FILIAL").Value), 1, 50))) ' Raz. Soc. do Estabelecimento
                        ' The period written in the type 1 line comes from the form's date boxes,
                        ' not from the documents, in ddMMyyyy format.
                        Arquivo_Txt.Write(Format(CDate(txt_DtInicial.Text), "ddMMyyyy"))                                 ' Data Inicial
                        Arquivo_Txt.Write(Format(CDate(txt_DtFinal.Text), "ddMMyyyy"))                                   ' Data Final
                        Arquivo_Txt.WriteLine()


                        While rst_Documentos.EOF = False

                            ' The taker's CPF or CNPJ is stripped of dots, hyphens and slashes. It
                            ' then gets the same 14-character rule as the branch number in the
                            ' type 1 line.
                            Cnpj_Ent = Replace(Replace(Replace(rst_Documentos("NR_CPFCNPJ_ENTIDADE").Value, ".", ""), "-", ""), "/", "")

                            '************************************************************
                            '* Gerar Registro Tipo "2" (Cabeçalho do Tomador)
                            '************************************************************

                            Arquivo_Txt.Write("2")                                  ' Código do Registro Tipo 2
                            If Len(Cnpj_Ent) = 14 Then
                                Arquivo_Txt.Write(Cnpj_Ent)                         ' CNPJ/CPF do Tomador
                            Else
                                Arquivo_Txt.Write(String.Format("{0,-14}", Mid(Cnpj_Ent, 1, 14))) ' CPF/CNPJ do Tomador
                            End If
                            Arquivo_Txt.Write(String.Format("{0,-50}", Mid(rst_Documentos("DS_ENTIDADE").Value, 1, 50))) ' Razão do Tomador
                            ' SINOP (4550) UTILIZA O NR DA SERIE DA DANFE
                            If rst_Documentos("CD_CIDADE_ENTIDADE").Value = 4550 Then
                                If IsDBNull(rst_Documentos("NR_SERIE_DANFE").Value) = False Then
                                    Arquivo_Txt.Write(Utilidades.Preencher(rst_Documentos("NR_SERIE_DANFE").Value, 6, True, True))
                                Else
                                    Arquivo_Txt.Write(Utilidades.Preencher(" ", 6, True, True))
                                End If
                            Else
                                Arquivo_Txt.Write(String.Format("{0,-6}", Mid(CStr(rst_Documentos("DS_SERIE").Value), 1, 6)))           ' Série
                            End If
                            ' Dots are removed and the number is zero-padded to nine digits, e.g.
                            ' 1.234 becomes 1234 and is written as 000001234. A null number
                            ' becomes nine zeros.
                            If IsDBNull(rst_Documentos("NR_DOCUMENTO").Value) = False Then
                                Arquivo_Txt.Write(Format(CDbl(Replace(rst_Documentos("NR_DOCUMENTO").Value, ".", "")), "000000000"))    ' Nota
                            Else
                                Arquivo_Txt.Write("000000000")
                            End If                                                                                                  ' Nota
                            ' Nine spaces fill the sub-series slot. The issue date follows as
                            ' ddMMyyyy, then a fixed N, then the status letter.
                            Arquivo_Txt.Write(Space(9))                                          ' Subserie da Nota
                            Arquivo_Txt.Write(Format(CDate(rst_Documentos("DT_EMISSAO").Value), "ddMMyyyy"))                        ' Data da Emissão do Documento
                            Arquivo_Txt.Write("N")
                            ' CD_STATUS 4 writes C. Status 2 takes N or R from SITUACAO_DOCUMENTO.
                            ' Any other status writes a single space.
                            If rst_Documentos("CD_STATUS").Value = "4" Then
                                Arquivo_Txt.Write("C")                              ' Código Situação da Nota (C Cancelada)
                            ElseIf rst_Documentos("CD_STATUS").Value = "2" Then
                                If rst_Documentos("SITUACAO_DOCUMENTO").Value = "N" Then
                                    Arquivo_Txt.Write("N")                                      ' Código Situação da Nota (N Normal)
                                ElseIf rst_Documentos("SITUACAO_DOCUMENTO").Value = "R" Then
                                    Arquivo_Txt.Write("R")                                     ' Código Situação da Nota (R Retida na Fonte)
                                End If
                            Else
                                Arquivo_Txt.Write(Space(1))
                            End If
                            ' Commas are removed before padding to 15 digits, so the two decimal
                            ' places turn into the last two digits when the value's text uses a
                            ' comma as decimal separator: 150,75 becomes 15075, written as
                            ' 000000000015075.
                            Arquivo_Txt.Write(Format(CDbl(Replace(rst_Documentos("VL_TOTAL").Value, ",", "")), "000000000000000"))  ' Valor Total da Nota
                            ' The in/out flag compares the service city with CD_RAIS_ENTIDADE when
                            ' a service city exists: different gives F, equal gives D. With no
                            ' service city, the taker's and branch's states are compared instead.
                            If IsDBNull(rst_Documentos("CD_CIDADE_SERVICO").Value) = False Then
                                If rst_Documentos("CD_CIDADE_SERVICO").Value <> rst_Documentos("CD_RAIS_ENTIDADE").Value Then
                                    Arquivo_Txt.Write("F")                              ' Código Município Gerador (F Fora)
                                Else
                                    Arquivo_Txt.Write("D")                              ' Código Município Gerador (D Dentro)
                                End If
                            Else
                                If rst_Documentos("DS_UF_ENTIDADE").Value = rst_Documentos("DS_UF_FILIAL").Value Then
                                    Arquivo_Txt.Write("D")
                                Else
                                    Arquivo_Txt.Write("F")
                                End If
                            End If
                            ' The service city code falls back from CD_CIDADE_SERVICO to
                            ' CD_RAIS_ENTIDADE to CD_RAIS_SIAFI_ENTIDADE, with dots removed and
                            ' zero-padded to seven digits. When all three are null it is seven
                            ' zeros.
                            If IsDBNull(rst_Documentos("CD_CIDADE_SERVICO").Value) = False Then
                                Arquivo_Txt.Write(Format(CDbl(Replace(rst_Documentos("CD_CIDADE_SERVICO").Value, ".", "")), "0000000")) 'Cód. Cidade do Serviço Prestado
                            ElseIf IsDBNull(rst_Documentos("CD_RAIS_ENTIDADE").Value) = False Then
                                Arquivo_Txt.Write(Format(CDbl(Replace(rst_Documentos("CD_RAIS_ENTIDADE").Value, ".", "")), "0000000")) 'Cód. Cidade do Serviço Prestado
                            ElseIf IsDBNull(rst_Documentos("CD_RAIS_SIAFI_ENTIDADE").Value) = False Then
                                Arquivo_Txt.Write(Format(CDbl(Replace(rst_Documentos("CD_RAIS_SIAFI_ENTIDADE").Value, ".", "")), "0000000")) 'Cód. Cidade do Serviço Prestado
                            Else
                                Arquivo_Txt.Write("0000000")
                            End If
                            ' A space follows the city code. The cancellation reason is appended,
                            ' unpadded, only for status 4 with a non-null reason, so line lengths
                            ' vary for cancelled documents.
                            Arquivo_Txt.Write(Space(1))
                            If rst_Documentos("CD_STATUS").Value = "4" Then
                                If IsDBNull(rst_Documentos("DS_MOTIVO_CANCELAMENTO").Value) = False Then
                                    Arquivo_Txt.Write(rst_Documentos("DS_MOTIVO_CANCELAMENTO").Value)                                         ' Motivo Cancelamento
                                End If
                            End If
                            Arquivo_Txt.WriteLine()

                            ' The services for each document are queried separately by
                            ' CD_LANCAMENTO. The recordset is closed and reopened for every
                            ' document, and Loading_Inicia is called again each time.
                            With rst_Servicos

                                Call Loading_Inicia()

                                If rst_Servicos.State = 1 Then rst_Servicos.Close()

                                Str_Sql = "SELECT CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CIDADE_ENTIDADE, CD_CIDADE_SERVICO, " & _
                                                 "DT_EMISSAO, DS_CODIGO_LISTA, VL_TOTAL, CD_RAIS_ENTIDADE, CD_RAIS_SIAFI_ENTIDADE, AL_ISS, NR_CNAE FROM DBO.SEL_EXPORTAR_LIVRO_ISS_FATURAMENTO_SERVICOS " & _
                                          "WHERE ( CD_LANCAMENTO = " & rst_Documentos("CD_LANCAMENTO").Value & "  )"

                                .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                                Str_Sql = String.Empty

                                Dim vl_tot As String = "0"

                                ' A document with no service rows stops the whole export with a
                                ' message. The writer is closed, and the lines already written
                                ' stay in the file.
                                If rst_Servicos.RecordCount > 0 Then

                                    While rst_Servicos.EOF = False

                                        vl_tot = 0
                                        ' With index 0 of cmb_Considerar_Servico_Aliquota_Zero,
                                        ' only services whose AL_ISS is above zero get a type 3
                                        ' line. Any other choice writes every service and always
                                        ' uses DS_CODIGO_LISTA as the service code, whatever
                                        ' cmb_GeraLC_CNAE says.
                                        If cmb_Considerar_Servico_Aliquota_Zero.SelectedIndex = 0 Then
                                            If CDbl(rst_Servicos("AL_ISS").Value) > 0 Then
                                                Arquivo_Txt.Write("3")  ' Código do Registro Tipo 3
                                                ' Index 0 of cmb_GeraLC_CNAE uses the service list
                                                ' code. Otherwise the CNAE is used, and the list
                                                ' code only when the CNAE is null. Both go through
                                                ' Utilidades.Preencher with a size of seven.
                                                If cmb_GeraLC_CNAE.SelectedIndex = 0 Then
                                                    Arquivo_Txt.Write(Utilidades.Preencher(rst_Servicos("DS_CODIGO_LISTA").Value, 7, True, True))
                                                Else
                                                    'Caso o CNAE venha diferente de nulo e esteja selecionado gerar por CNAE,
                                                    'remove ponto, barra e traço do CNAE (00.00-0/00)
                                                    If IsDBNull(rst_Servicos("NR_CNAE").Value) = False Then
                                                        cnae = rst_Servicos("NR_CNAE").Value
                                                        Arquivo_Txt.Write(Utilidades.Preencher(Replace(Replace(Replace(cnae, "/", ""), "-", ""), ".", ""), 7, True, True))
                                                    Else
                                                        'Caso o CNAE VENHA NULO E ESTEJA  SELECIONADO GERAR LC POR CNAE, ELE Buscara  O CODIGO LEI. (01.09)
                                                        Arquivo_Txt.Write(Utilidades.Preencher(rst_Servicos("DS_CODIGO_LISTA").Value, 7, True, True))
                                                    End If
                                                End If
                                                ' The service value is multiplied by 100 to drop the
                                                ' decimals and then zero-padded to 15 digits, e.g.
                                                ' 150.75 gives 15075, written as 000000000015075.
                                                vl_tot = CDbl(rst_Servicos("VL_TOTAL").Value) * 100
                                                vl_tot = Replace(vl_tot, ",", "")
                                                Arquivo_Txt.Write(Format(CDbl(vl_tot), "000000000000000"))

                                                ' Same fallback order as the type 2 city code:
                                                ' service city, then CD_RAIS_ENTIDADE, then
                                                ' CD_RAIS_SIAFI_ENTIDADE, then seven zeros.
                                                If IsDBNull(rst_Documentos("CD_CIDADE_SERVICO").Value) = False Then
                                                    Arquivo_Txt.Write(Format(CDbl(Replace(.Fields("CD_CIDADE_SERVICO").Value, ".", "")), "0000000"))   'Cód. Cidade do Serviço Prestado
                                                ElseIf IsDBNull(rst_Servicos("CD_RAIS_ENTIDADE").Value) = False Then
                                                    Arquivo_Txt.Write(Format(CDbl(Replace(.Fields("CD_RAIS_ENTIDADE").Value, ".", "")), "0000000"))   'Cód. Cidade do Serviço Prestado
                                                ElseIf IsDBNull(rst_Servicos("CD_RAIS_SIAFI_ENTIDADE").Value) = False Then
                                                    Arquivo_Txt.Write(Format(CDbl(Replace(rst_Servicos("CD_RAIS_SIAFI_ENTIDADE").Value, ".", "")), "0000000")) 'Cód. Cidade do Serviço Prestado
                                                Else
                                                    Arquivo_Txt.Write("0000000")
                                                End If
                                                'ALIQUOTA COM SOMENTE DUAS CASAS INTEIRAS
                                                If txt_Cidade.Text = "4458" Then
                                                    If rst_Servicos("AL_ISS").Value < "10" Then
                                                        valor = rst_Servicos("AL_ISS").Value
                                                        valor = Replace(Format(CDbl(rst_Servicos("AL_ISS").Value), "##.00"), ",", "")
                                                        Arquivo_Txt.Write("0" & valor)
                                                    Else
                                                        valor = rst_Servicos("AL_ISS").Value
                                                        valor = Replace(Format(CDbl(rst_Servicos("AL_ISS").Value), "##.00"), ",", "")
                                                        Arquivo_Txt.Write(valor)
                                                    End If
                                                Else
                                                    ' For any other city, dots are removed from the rate
                                                    ' text and the number is written zero-padded to at
                                                    ' least four digits.
                                                    Arquivo_Txt.Write(Format(CDbl(Replace(rst_Servicos("AL_ISS").Value, ".", "")), "0000"))               ' Aliquota Do Servico Prestado
                                                End If
                                                Arquivo_Txt.WriteLine()

                                            End If
                                        Else
                                            ' Same type 3 line as above, with no rate filter and
                                            ' always using the list code.
                                            Arquivo_Txt.Write("3")  ' Código do Registro Tipo 3
                                            Arquivo_Txt.Write(Utilidades.Preencher(rst_Servicos("DS_CODIGO_LISTA").Value, 7, True, True))
                                            vl_tot = CDbl(rst_Servicos("VL_TOTAL").Value) * 100
                                            vl_tot = Replace(vl_tot, ",", "")
                                            Arquivo_Txt.Write(Format(CDbl(vl_tot), "000000000000000"))

                                            If IsDBNull(rst_Documentos("CD_CIDADE_SERVICO").Value) = False Then
                                                Arquivo_Txt.Write(Format(CDbl(Replace(.Fields("CD_CIDADE_SERVICO").Value, ".", "")), "0000000"))   'Cód. Cidade do Serviço Prestado
                                            ElseIf IsDBNull(rst_Servicos("CD_RAIS_ENTIDADE").Value) = False Then
                                                Arquivo_Txt.Write(Format(CDbl(Replace(.Fields("CD_RAIS_ENTIDADE").Value, ".", "")), "0000000"))   'Cód. Cidade do Serviço Prestado
                                            ElseIf IsDBNull(rst_Servicos("CD_RAIS_SIAFI_ENTIDADE").Value) = False Then
                                                Arquivo_Txt.Write(Format(CDbl(Replace(rst_Servicos("CD_RAIS_SIAFI_ENTIDADE").Value, ".", "")), "0000000")) 'Cód. Cidade do Serviço Prestado
                                            Else
                                                Arquivo_Txt.Write("0000000")
                                            End If
                                            'ALIQUOTA COM SOMENTE DUAS CASAS INTEIRAS
                                            If txt_Cidade.Text = "4458" Then
                                                If rst_Servicos("AL_ISS").Value < "10" Then
                                                    valor = rst_Servicos("AL_ISS").Value
                                                    valor = Replace(Format(CDbl(rst_Servicos("AL_ISS").Value), "##.00"), ",", "")
                                                    Arquivo_Txt.Write("0" & valor)
                                                Else
                                                    valor = rst_Servicos("AL_ISS").Value
                                                    valor = Replace(Format(CDbl(rst_Servicos("AL_ISS").Value), "##.00"), ",", "")
                                                    Arquivo_Txt.Write(valor)
                                                End If
                                            Else
                                                Arquivo_Txt.Write(Format(CDbl(Replace(rst_Servicos("AL_ISS").Value, ".", "")), "0000"))               ' Aliquota Do Servico Prestado
                                            End If
                                            Arquivo_Txt.WriteLine()

                                        End If
                                        ' The service cursor must advance inside the loop,
                                        ' including for services skipped by the zero-rate filter,
                                        ' or the While never ends.
                                        rst_Servicos.MoveNext()

                                    End While

                                Else
                                    MsgBox("NENHUM REGISTRO DE DETALHAMENTO ENCONTRADO.", vbExclamation, My.Application.Info.Title)
                                    Arquivo_Txt.Close()
                                    Call Loading_Fim()
                                    Exit Sub

                                End If

                            End With

                            ' The progress bar moves once per document after all of its services
                            ' are written.
                            vCont = vCont + 1

                            ProgressBar.Value = ProgressBar.Value + 1

                            rst_Documentos.MoveNext()

                        End While

                    Else

                        ' No matching documents: the message is shown, and the empty file just
                        ' created is closed and left on disk.
                        MsgBox("NENHUM REGISTRO ENCONTRADO.", vbExclamation, My.Application.Info.Title)
                        Arquivo_Txt.Close()
                        Call Loading_Fim()
                        Exit Sub

                    End If

                End With

                ' Fim is Static, but it is assigned just before use on every run, so the elapsed
                ' time is always measured from this call's Inicio.
                Fim = Now

                Dim Tempo As TimeSpan = Fim.Subtract(Inicio)

                TreeView.Nodes.Add("Informações Arquivo Livro ISS Betha.")
                TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & Nome_Arquivo & ".txt")
                ' The same span is shown both in minutes and in seconds, not split between them,
                ' e.g. a 90-second run shows 1.500000 minutes and 90.000000 seconds.
                TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalMinutes.ToString("0.000000") & " minutos e " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
                ' The count shown is the number of document rows, not the number of lines written;
                ' each document adds one type 2 line plus its type 3 lines.
                TreeView.Nodes.Add("Número de Registros Gerados: " & rst_Documentos.RecordCount)
                TreeView.Nodes.Add("Operação Concluída com Sucesso.")
                TreeView.Nodes.Add("")

                Inicio = Now
                Tempo = Inicio.Subtract(Inicio)
                Tempo = Nothing
                Nome_Arquivo = String.Empty
                Arquivo_Saida = String.Empty
                vCont = Nothing

                ' StreamWriter buffers its output, so the last lines reach the disk only when
                ' Close runs here or on one of the early exits.
                Arquivo_Txt.Close()

                If rst_Documentos.State = 1 Then rst_Documentos.Close()
                rst_Documentos = Nothing

                If rst_Servicos.State = 1 Then rst_Servicos.Close()
                rst_Servicos = Nothing

                ProgressBar.Visible = False

                Call Loading_Fim()

            Catch exc_erro As Exception

                ' On any exception the writer is closed if it was created and the loading
                ' indicator is ended before the error goes to Trata_Erros.
                If Arquivo_Txt IsNot Nothing Then Arquivo_Txt.Close()
                Arquivo_Txt = Nothing
                Call Loading_Fim()

                Call Trata_Erros(exc_erro.Message & vbNewLine & _
                                 "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Writes the semicolon-separated layout in three passes over the same filter: a type 10 line
    ''' for each document, then a type 20 line for each row of the services view, then a type 30
    ''' line with taker registration data for each document row. There is no file header. Unlike
    ''' Gerar_Arquivo_Betha, an empty service or taker result is skipped and does not stop the
    ''' export.
    ''' </summary>
    Private Sub Gerar_Arquivo_Livro_IPM()

        Dim Resp As MsgBoxResult
        Dim Arquivo_Saida As String
        Dim Arquivo_Txt As StreamWriter

        Resp = MsgBox("Confirmar Gerar Arquivo?", vbQuestion + vbYesNo, My.Application.Info.Title)

        If Resp <> vbNo Then

            Dim Nome_Arquivo As String = ""

            If IsNumeric(txt_Cidade.Text) Then
                Nome_Arquivo = "Livro_ISS_IPM_" & Replace(Trim(lbl_Cidade.Text), "/", "_")
            Else
                Nome_Arquivo = "Livro_ISS_IPM"
            End If

            Arquivo_Saida = txt_Caminho_Arquivo.Text & "\" & Nome_Arquivo & ".txt"

            Try

                '» Verificacao antes da pesquisa

                If IsDate(txt_DtInicial.Text) = False Then
                    Call Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.")
                End If

                If IsDate(txt_DtFinal.Text) = False Then
                    Call Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.")
                End If

                If IsNumeric(txt_Empresa.Text) = False Then
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
                End If

                If IsNumeric(txt_Filial.Text) = False Then
                    Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
                End If

                If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then
                    If CDate(Me.txt_DtFinal.Text) < CDate(Me.txt_DtInicial.Text) Then
                        Call Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
                    End If
                End If

                ' Same gate as in Gerar_Arquivo_Betha: the method returns before the file is
                ' opened when Verifica_ErrorProvider reports true.
                If Verifica_ErrorProvider(Me, ErrorProvider) Then

                    MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                    Call Seta_Foco_Erro(ErrorProvider, Me)
                    Exit Sub
                End If

                ' As in the other layout, append False truncates an existing file and ASCII
                ' encoding turns non-ASCII characters into '?'.
                Arquivo_Txt = New StreamWriter(Arquivo_Saida, False, Encoding.ASCII)

                Dim rst_Documentos As New ADODB.Recordset
                Dim rst_Servicos As New ADODB.Recordset
                Dim rst_Cabecalho As New ADODB.Recordset

                Dim Str_Sql As String = ""
                Dim Str_Where As String = ""
                Dim vCont As Long = 1
                Dim Inicio As Date = Now
                Static Fim As Date

                rst_Documentos.ActiveConnection = CnBanco
                rst_Documentos.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                rst_Servicos.ActiveConnection = CnBanco
                rst_Servicos.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                rst_Cabecalho.ActiveConnection = CnBanco
                rst_Cabecalho.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                With rst_Documentos

                    Call Loading_Inicia()

                    ' This WHERE text is built once and reused for the services and taker queries
                    ' below, so every view queried must expose CD_LANCAMENTO, VL_TOTAL,
                    ' DT_EMISSAO, CD_EMPRESA, CD_FILIAL and CD_CIDADE_ENTIDADE.
                    Str_Where = "(CD_LANCAMENTO > 0) AND (VL_TOTAL > 0)"

                    If IsDate(txt_DtInicial.Text) Then
                        Str_Where = Str_Where & " AND (DT_EMISSAO BETWEEN" & _
                                    " CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND" & _
                                    " CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                    End If

                    Str_Where = Str_Where & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    Str_Where = Str_Where & " AND (CD_FILIAL  = " & txt_Filial.Text & ")"

                    If IsNumeric(txt_Cidade.Text) Then
                        Str_Where = Str_Where & " AND (CD_CIDADE_ENTIDADE  = " & txt_Cidade.Text & ")"
                    End If

                    If rst_Documentos.State = 1 Then rst_Documentos.Close()

                    'Irá Seelcionar os Documentos do Arquivo

                    Str_Sql = "SELECT CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CIDADE_ENTIDADE, CD_CIDADE_SERVICO, " & _
                                     "DT_EMISSAO, NR_CPFCNPJ_PREFEITURA, NR_CPFCNPJ_FILIAL, DS_FILIAL, NR_CPFCNPJ_ENTIDADE, DS_ENTIDADE, DS_SERIE, NR_DOCUMENTO, VL_TOTAL, " & _
                                     "DS_UF_ENTIDADE, DS_UF_FILIAL, CD_RAIS_ENTIDADE, CD_RAIS_SIAFI_ENTIDADE, CD_STATUS, " & _
                                     "DS_MOTIVO_CANCELAMENTO FROM DBO.SEL_EXPORTAR_LIVRO_ISS_FATURAMENTO " & _
                               "WHERE (" & Str_Where & ")"

                    .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                    Str_Sql = String.Empty

                    If rst_Documentos.RecordCount > 0 Then

                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount

                        'Variaveis da Rotina
                        Dim Cnpj_Pref As String = ""
                        Dim Cnpj_Filial As String = ""
                        Dim Cnpj_Ent As String = ""
                        Dim Cnpj_Tom As String = ""
                        Dim Cnpj_Prest As String = ""

                        ' The prefecture CNPJ must be present on the first row for the export to
                        ' go on. When it is null the message is shown and the empty file is
                        ' closed.
                        If IsDBNull(rst_Documentos("NR_CPFCNPJ_PREFEITURA").Value) = False Then
                            Cnpj_Pref = Replace(rst_Documentos("NR_CPFCNPJ_PREFEITURA").Value, ".", "")
                            Cnpj_Pref = Replace(Cnpj_Pref, "/", "")
                            Cnpj_Pref = Replace(Cnpj_Pref, "-", "")
                        Else
                            MsgBox("ATENÇÃO! CNPJ DA PREFEITURA NÃO FOI INFORMADO.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            Arquivo_Txt.Close()
                            Call Loading_Fim()
                            Exit Sub
                        End If

                        ' The branch CNPJ from the first row is used for the provider fields of
                        ' every type 10 line.
                        Cnpj_Filial = Replace(rst_Documentos("NR_CPFCNPJ_FILIAL").Value, ".", "")
                        Cnpj_Filial = Replace(Cnpj_Filial, "/", "")
                        Cnpj_Filial = Replace(Cnpj_Filial, "-", "")


                        While rst_Documentos.EOF = False

                            Cnpj_Ent = Replace(rst_Documentos("NR_CPFCNPJ_ENTIDADE").Value, ".", "")
                            Cnpj_Ent = Replace(Cnpj_Ent, "/", "")
                            Cnpj_Ent = Replace(Cnpj_Ent, "-", "")

                            '************************************************************
                            '* Gerar Registro Tipo "10" (Registro Mestre)
                            '************************************************************

                            Arquivo_Txt.Write("10")                                 '; Código do Registro Tipo 10 (Mestre)
                            Arquivo_Txt.Write(";")
                            Arquivo_Txt.Write("1")                                  '; Tipo Livro (1 Serviço)
                            Arquivo_Txt.Write(";")
                            Arquivo_Txt.Write("1")                                  '; Versão do Arquivo (1 Por Enquanto Não Temos Outro Layout)
                            Arquivo_Txt.Write(";")
                            ' The document number is cut to 18 characters, stripped of dots,
                            ' zero-padded to 15 digits and then right-padded with spaces to 18,
                            ' e.g. 1234 becomes 000000000001234 followed by three spaces. A null
                            ' number becomes 18 spaces.
                            If IsDBNull(rst_Documentos("NR_DOCUMENTO").Value) = False Then
                                Arquivo_Txt.Write(String.Format("{0,-18}", Format(CDbl(Replace(Mid(rst_Documentos("NR_DOCUMENTO").Value, 1, 18), ".", "")), "000000000000000"))) 'Número do Documento
                            Else
                                Arquivo_Txt.Write(Space(18))
                            End If
                            Arquivo_Txt.Write(";")
                            ' The reference month and year come from the start date box as
                            ' MM/yyyy, the same for every line.
                            Arquivo_Txt.Write(Format(CDate(txt_DtInicial.Text), "MM/yyyy"))                                 '; Mês e Ano de Apuração
                            Arquivo_Txt.Write(";")
                            ' A 14-character number is marked J and written as it is. Any other
                            ' length is marked F, cut to 14 and zero-padded to 15 digits, e.g. an
                            ' 11-digit number gets four leading zeros.
                            If Len(Cnpj_Filial) = 14 Then
                                Arquivo_Txt.Write("J")                              ' J - Pessoa Juridica   F - Pessoa Fisica
                            Else
                                Arquivo_Txt.Write("F")
                            End If
                            Arquivo_Txt.Write(";")
                            If Len(Cnpj_Filial) = 14 Then
                                Arquivo_Txt.Write(Cnpj_Filial)                              ' CPF/CNPJ do Estabelecimento
                            Else
                                Arquivo_Txt.Write(Format(CDbl(Mid(Cnpj_Filial, 1, 14)), "000000000000000")) ' CPF/CNPJ do Estabelecimento
                            End If
                            Arquivo_Txt.Write(";")
                            If Len(Cnpj_Ent) = 14 Then
                                Arquivo_Txt.Write("J")                              ' J - Pessoa Juridica   F - Pessoa Fisica
                            Else
                                Arquivo_Txt.Write("F")
                            End If
                            Arquivo_Txt.Write(";")
                            If Len(Cnpj_Ent) = 14 Then
                                Arquivo_Txt.Write(Cnpj_Ent)                         '; CPF/CNPJ do Tomador
                            Else
                                Arquivo_Txt.Write(Format(CDbl(Mid(Cnpj_Ent, 1, 14)), "000000000000000")) '; CPF/CNPJ do Tomador
                            End If
                            Arquivo_Txt.Write(";")
                            Arquivo_Txt.Write(Format(CDate(rst_Documentos("DT_EMISSAO").Value), "dd/MM/yyyy")) ' Data da Emissão do Documento
                            Arquivo_Txt.Write(";")
                            ' The total has its comma replaced by a dot before conversion and is
                            ' zero-padded to 18 digits.
                            Arquivo_Txt.Write(Format(CDbl(Replace(rst_Documentos("VL_TOTAL").Value, ",", ".")), "000000000000000000")) ' Valor Total Do Documento
                            Arquivo_Txt.Write(";")
                            ' Status 4 is written as C and every other status as E.
                            If rst_Documentos("CD_STATUS").Value = "4" Then
                                Arquivo_Txt.Write("C")                              ' C - Cancelada E - Escritural
                            Else
                                Arquivo_Txt.Write("E")
                            End If
                            Arquivo_Txt.Write(";")
                            ' The cancellation reason is cut and left-aligned to 100 characters.
                            ' Non-cancelled documents and null reasons get 100 spaces, so the
                            ' field keeps its width.
                            If rst_Documentos("CD_STATUS").Value = "4" Then
                                If IsDBNull(rst_Documentos("DS_MOTIVO_CANCELAMENTO").Value) = False Then
                                    Arquivo_Txt.Write(String.Format("{0,-100}", Mid(CStr(rst_Documentos("DS_MOTIVO_CANCELAMENTO").Value), 1, 100))) ' Motivo Cancelamento
                                Else
                                    Arquivo_Txt.Write(Space(100))
                                End If
                            Else
                                Arquivo_Txt.Write(Space(100))
                            End If
                            Arquivo_Txt.WriteLine()

                            vCont = vCont + 1

                            ProgressBar.Value = ProgressBar.Value + 1

                            rst_Documentos.MoveNext()

                        End While

                        ' The services pass runs after the document loop is over and queries the
                        ' whole filtered range at once, not one document at a time.
                        With rst_Servicos

                            Call Loading_Inicia()

                            If rst_Servicos.State = 1 Then rst_Servicos.Close()

                            'Irá Selecionar os Serviços dos Documentos

                            Str_Sql = "SELECT CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CIDADE_ENTIDADE, CD_CIDADE_SERVICO, " & _
                                             "DT_EMISSAO, NR_CPFCNPJ_FILIAL, NR_CPFCNPJ_ENTIDADE, NR_DOCUMENTO, DS_CODIGO_LISTA, VL_TOTAL, AL_ISS, " & _
                                             "CD_RAIS_ENTIDADE, CD_RAIS_SIAFI_ENTIDADE FROM DBO.SEL_EXPORTAR_LIVRO_ISS_FATURAMENTO_SERVICOS " & _
                                       "WHERE (" & Str_Where & ")"

                            .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                            Str_Sql = String.Empty

                            ' The progress bar is reset and now counts service rows. The provider
                            ' number is taken once from the first service row.
                            If rst_Servicos.RecordCount > 0 Then

                                ProgressBar.Visible = True
                                ProgressBar.Value = 0
                                ProgressBar.Maximum = .RecordCount

                                Cnpj_Prest = Replace(rst_Servicos("NR_CPFCNPJ_FILIAL").Value, ".", "")
                                Cnpj_Prest = Replace(Cnpj_Prest, "/", "")
                                Cnpj_Prest = Replace(Cnpj_Prest, "-", "")

                                While rst_Servicos.EOF = False

                                    ' The taker number is stripped per row and gets the same J/F
                                    ' and 14-character rules as in type 10.
                                    Cnpj_Tom = Replace(rst_Servicos("NR_CPFCNPJ_ENTIDADE").Value, ".", "")
                                    Cnpj_Tom = Replace(Cnpj_Tom, "/", "")
                                    Cnpj_Tom = Replace(Cnpj_Tom, "-", "")

                                    '************************************************************
                                    '* Gerar Registro Tipo "20" (Serviços do Documento)
                                    '************************************************************

                                    Arquivo_Txt.Write("20")                                 '; Código do Registro Tipo 20
                                    Arquivo_Txt.Write(";")
                                    ' The two fixed 1 fields here match the second and third
                                    ' fields of the type 10 line.
                                    Arquivo_Txt.Write("1")
                                    Arquivo_Txt.Write(";")
                                    Arquivo_Txt.Write("1")
                                    Arquivo_Txt.Write(";")
                                    If IsDBNull(rst_Servicos("NR_DOCUMENTO").Value) = False Then
                                        Arquivo_Txt.Write(String.Format("{0,-18}", Format(CDbl(Replace(Mid(rst_Servicos("NR_DOCUMENTO").Value, 1, 18), ".", "")), "000000000000000"))) 'Número do Documento
                                    Else
                                        Arquivo_Txt.Write("000000000000000000")
                                    End If
                                    Arquivo_Txt.Write(";")
                                    Arquivo_Txt.Write(Format(CDate(txt_DtInicial.Text), "MM/yyyy"))                                 '; Mês e Ano de Apuração
                                    Arquivo_Txt.Write(";")
                                    If Len(Cnpj_Prest) = 14 Then
                                        Arquivo_Txt.Write("J")                              ' J - Pessoa Juridica   F - Pessoa Fisica
                                    Else
                                        Arquivo_Txt.Write("F")
                                    End If
                                    Arquivo_Txt.Write(";")
                                    If Len(Cnpj_Prest) = 14 Then
                                        Arquivo_Txt.Write(Cnpj_Prest)                       ' CPF/CNPJ do Prestador
                                    Else
                                        Arquivo_Txt.Write(Format(CDbl(Mid(Cnpj_Prest, 1, 14)), "000000000000000"))
                                    End If
                                    Arquivo_Txt.Write(";")
                                    If Len(Cnpj_Tom) = 14 Then
                                        Arquivo_Txt.Write("J")
                                    Else
                                        Arquivo_Txt.Write("F")
                                    End If
                                    Arquivo_Txt.Write(";")
                                    If Len(Cnpj_Tom) = 14 Then
                                        Arquivo_Txt.Write(Cnpj_Tom)                         '; CPF/CNPJ do Tomador
                                    Else
                                        Arquivo_Txt.Write(Format(CDbl(Mid(Cnpj_Tom, 1, 14)), "000000000000000"))
                                    End If
                                    Arquivo_Txt.Write(";")
                                    ' Dots are removed from the service list code and the result
                                    ' is zero-padded to seven digits, e.g. 01.09 becomes 109,
                                    ' written as 0000109.
                                    Arquivo_Txt.Write(Format(CDbl(Replace(rst_Servicos("DS_CODIGO_LISTA").Value, ".", "")), "0000000"))     ' Código do Serviço
                                    Arquivo_Txt.Write(";")
                                    ' The rate text is cut to seven characters, stripped of dots,
                                    ' zero-padded to six digits and right-padded to seven, e.g. 5
                                    ' becomes 000005 followed by one space.
                                    Arquivo_Txt.Write(String.Format("{0,-7}", Format(CDbl(Replace(Mid(rst_Servicos("AL_ISS").Value, 1, 7), ".", "")), "000000"))) ' Aliquota
                                    Arquivo_Txt.Write(";")
                                    ' Commas are removed and the value is zero-padded to 18
                                    ' digits, so 150,75 becomes 15075, written as
                                    ' 000000000000015075.
                                    Arquivo_Txt.Write(Format(CDbl(Replace(rst_Servicos("VL_TOTAL").Value, ",", "")), "000000000000000000")) ' Valor do Serviço
                                    Arquivo_Txt.Write(";")
                                    ' Two blank 18-character fields follow the service value.
                                    Arquivo_Txt.Write(Space(18))
                                    Arquivo_Txt.Write(";")
                                    Arquivo_Txt.Write(Space(18))
                                    Arquivo_Txt.Write(";")
                                    ' Same service city fallback as in the other layout, but
                                    ' commas rather than dots are removed before the seven-digit
                                    ' padding.
                                    If IsDBNull(rst_Servicos("CD_CIDADE_SERVICO").Value) = False Then
                                        Arquivo_Txt.Write(Format(CDbl(Replace(rst_Servicos("CD_CIDADE_SERVICO").Value, ",", "")), "0000000")) 'Cód. Cidade do Serviço Prestado
                                    ElseIf IsDBNull(rst_Servicos("CD_RAIS_ENTIDADE").Value) = False Then
                                        Arquivo_Txt.Write(Format(CDbl(Replace(rst_Servicos("CD_RAIS_ENTIDADE").Value, ",", "")), "0000000"))
                                    ElseIf IsDBNull(rst_Servicos("CD_RAIS_SIAFI_ENTIDADE").Value) = False Then
                                        Arquivo_Txt.Write(Format(CDbl(Replace(rst_Servicos("CD_RAIS_SIAFI_ENTIDADE").Value, ",", "")), "0000000"))
                                    Else
                                        Arquivo_Txt.Write("0000000")
                                    End If
                                    Arquivo_Txt.Write(";")
                                    ' The line ends with a two-space field.
                                    Arquivo_Txt.Write(Space(2))
                                    Arquivo_Txt.WriteLine()

                                    vCont = vCont + 1

                                    ProgressBar.Value = ProgressBar.Value + 1

                                    rst_Servicos.MoveNext()

                                End While

                            End If

                            ' The taker pass queries the document view with the same filter and
                            ' writes one type 30 line for each row returned.
                            With rst_Cabecalho

                                Call Loading_Inicia()

                                If rst_Cabecalho.State = 1 Then rst_Cabecalho.Close()

                                'Irá Selecionar os Tomadores dos Documentos

                                Str_Sql = "SELECT CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CIDADE_ENTIDADE, DT_EMISSAO, NR_CPFCNPJ_FILIAL, NR_CPFCNPJ_ENTIDADE, " & _
                                                 "DS_ENTIDADE, DS_ENDERECO_ENTIDADE, NR_NUMERO_ENTIDADE, DS_COMPLEMENTO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CIDADE_ENTIDADE, " & _
                                                 "DS_UF_ENTIDADE, NR_CEP_ENTIDADE, NR_TELEFONE_ENTIDADE, NR_FAX_ENTIDADE FROM DBO.SEL_EXPORTAR_LIVRO_ISS_FATURAMENTO " & _
                                           "WHERE (" & Str_Where & ")"

                                .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                                Str_Sql = String.Empty

                                If rst_Cabecalho.RecordCount > 0 Then

                                    ProgressBar.Visible = True
                                    ProgressBar.Value = 0
                                    ' The progress bar is reset again and now counts the taker
                                    ' rows.
                                    ProgressBar.Maximum = .RecordCount

                                    Cnpj_Prest = Replace(rst_Cabecalho("NR_CPFCNPJ_FILIAL").Value, ".", "")
                                    Cnpj_Prest = Replace(Cnpj_Prest, "/", "")
                                    Cnpj_Prest = Replace(Cnpj_Prest, "-", "")

                                    While rst_Cabecalho.EOF = False

                                        Cnpj_Tom = Replace(rst_Cabecalho("NR_CPFCNPJ_ENTIDADE").Value, ".", "")
                                        Cnpj_Tom = Replace(Cnpj_Tom, "/", "")
                                        Cnpj_Tom = Replace(Cnpj_Tom, "-", "")

                                        '************************************************************
                                        '* Gerar Registro Tipo "30" (Cadastro do Tomador)
                                        '************************************************************

                                        Arquivo_Txt.Write("30")                                 '; Código do Registro Tipo 30
                                        Arquivo_Txt.Write(";")
                                        If Len(Cnpj_Tom) = 14 Then
                                            Arquivo_Txt.Write("J")                              ' J - Pessoa Juridica   F - Pessoa Fisica
                                        Else
                                            Arquivo_Txt.Write("F")
                                        End If
                                        Arquivo_Txt.Write(";")
                                        If Len(Cnpj_Tom) = 14 Then
                                            Arquivo_Txt.Write(Cnpj_Tom)                         '; CPF/CNPJ do Tomador
                                        Else
                                            Arquivo_Txt.Write(Format(CDbl(Mid(Cnpj_Tom, 1, 14)), "000000000000000"))
                                        End If
                                        Arquivo_Txt.Write(";")
                                        ' The name, address, complement, district, city, phone and
                                        ' fax fields are each cut to their width and left-aligned
                                        ' with spaces. The nullable ones become that many spaces
                                        ' when null, so every type 30 line keeps its field widths.
                                        Arquivo_Txt.Write(String.Format("{0,-40}", Mid(CStr(rst_Cabecalho("DS_ENTIDADE").Value), 1, 40)))     ' Razão do Tomador
                                        Arquivo_Txt.Write(";")
                                        If IsDBNull(.Fields("DS_ENDERECO_ENTIDADE").Value) = False Then
                                            Arquivo_Txt.Write(String.Format("{0,-40}", Mid(CStr(rst_Cabecalho("DS_ENDERECO_ENTIDADE").Value), 1, 40))) ' Endereço
                                        Else
                                            Arquivo_Txt.Write(Space(40))
                                        End If
                                        Arquivo_Txt.Write(";")
                                        If IsDBNull(.Fields("NR_NUMERO_ENTIDADE").Value) = False Then
                                            Arquivo_Txt.Write(String.Format("{0,-6}", Mid(CStr(rst_Cabecalho("NR_NUMERO_ENTIDADE").Value), 1, 6)))    ' Número
                                        Else
                                            Arquivo_Txt.Write(Space(6))
                                        End If
                                        Arquivo_Txt.Write(";")
                                        If IsDBNull(.Fields("DS_COMPLEMENTO_ENTIDADE").Value) = False Then
                                            Arquivo_Txt.Write(String.Format("{0,-20}", Mid(CStr(rst_Cabecalho("DS_COMPLEMENTO_ENTIDADE").Value), 1, 20))) ' Complemento
                                        Else
                                            Arquivo_Txt.Write(Space(20))
                                        End If
                                        Arquivo_Txt.Write(";")
                                        If IsDBNull(.Fields("DS_BAIRRO_ENTIDADE").Value) = False Then
                                            Arquivo_Txt.Write(String.Format("{0,-20}", Mid(CStr(rst_Cabecalho("DS_BAIRRO_ENTIDADE").Value), 1, 20)))  ' Bairro
                                        Else
                                            Arquivo_Txt.Write(Space(20))
                                        End If
                                        Arquivo_Txt.Write(";")
                                        Arquivo_Txt.Write(String.Format("{0,-30}", Mid(CStr(rst_Cabecalho("DS_CIDADE_ENTIDADE").Value), 1, 30)))  ' Cidade
                                        Arquivo_Txt.Write(";")
                                        Arquivo_Txt.Write(String.Format("{0,-2}", Mid(CStr(rst_Cabecalho("DS_UF_ENTIDADE").Value), 1, 2)))        ' UF
                                        Arquivo_Txt.Write(";")
                                        ' Hyphens are removed from the postal code and it is
                                        ' zero-padded to eight digits, e.g. 12345-678 becomes
                                        ' 12345678; a null code becomes eight spaces.
                                        If IsDBNull(.Fields("NR_CEP_ENTIDADE").Value) = False Then
                                            Arquivo_Txt.Write(Format(CDbl(Replace(rst_Cabecalho("NR_CEP_ENTIDADE").Value, "-", "")), "00000000"))      ' CEP
                                        Else
                                            Arquivo_Txt.Write(Space(8))
                                        End If
                                        Arquivo_Txt.Write(";")
                                        If IsDBNull(.Fields("NR_TELEFONE_ENTIDADE").Value) = False Then
                                            Arquivo_Txt.Write(String.Format("{0,-12}", Mid(CStr(rst_Cabecalho("NR_TELEFONE_ENTIDADE").Value), 1, 12))) ' Telefone
                                        Else
                                            Arquivo_Txt.Write(Space(12))
                                        End If
                                        Arquivo_Txt.Write(";")
                                        If IsDBNull(.Fields("NR_FAX_ENTIDADE").Value) = False Then
                                            Arquivo_Txt.Write(String.Format("{0,-12}", Mid(CStr(rst_Cabecalho("NR_FAX_ENTIDADE").Value), 1, 12)))     ' Fax
                                        Else
                                            Arquivo_Txt.Write(Space(12))
                                        End If
                                        Arquivo_Txt.WriteLine()

                                        vCont = vCont + 1

                                        ProgressBar.Value = ProgressBar.Value + 1

                                        rst_Cabecalho.MoveNext()

                                    End While

                                End If

                            End With

                        End With

                    Else

                        MsgBox("NENHUM REGISTRO ENCONTRADO.", vbExclamation, My.Application.Info.Title)
                        Arquivo_Txt.Close()
                        Call Loading_Fim()
                        Exit Sub

                    End If

                End With

                ' Timing and tree nodes follow the same pattern as in Gerar_Arquivo_Betha; the
                ' "Arquivo Gerado: " prefix is what btn_Executar_Click and TreeView_DoubleClick
                ' look for.
                Fim = Now

                Dim Tempo As TimeSpan = Fim.Subtract(Inicio)

                TreeView.Nodes.Add("Informações Arquivo Livro ISS IPM.")
                TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & Nome_Arquivo & ".txt")
                TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalMinutes.ToString("0.000000") & " minutos e " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
                ' The count is the number of document rows only; the type 20 and type 30 lines are
                ' not included.
                TreeView.Nodes.Add("Número de Registros Gerados: " & rst_Documentos.RecordCount)
                TreeView.Nodes.Add("Operação Concluída com Sucesso.")
                TreeView.Nodes.Add("")

                Inicio = Now
                Tempo = Inicio.Subtract(Inicio)
                Tempo = Nothing

                Nome_Arquivo = String.Empty
                Arquivo_Saida = String.Empty
                vCont = Nothing

                ' Closing flushes the buffered lines to disk. The three recordsets are closed only
                ' if they are still open.
                Arquivo_Txt.Close()

                If rst_Documentos.State = 1 Then rst_Documentos.Close()
                rst_Documentos = Nothing

                If rst_Servicos.State = 1 Then rst_Servicos.Close()
                rst_Servicos = Nothing

                If rst_Cabecalho.State = 1 Then rst_Cabecalho.Close()
                rst_Cabecalho = Nothing

                ProgressBar.Visible = False

                Call Loading_Fim()

            Catch exc_erro As Exception

                If Arquivo_Txt IsNot Nothing Then Arquivo_Txt.Close()
                Arquivo_Txt = Nothing
                Call Loading_Fim()

                Call Trata_Erros(exc_erro.Message & vbNewLine & _
                                 "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            End Try

        End If
    End Sub

    Private Sub txt_DtInicial_TextChanged(sender As Object, e As EventArgs) Handles txt_DtInicial.TextChanged

    End Sub
End Class
