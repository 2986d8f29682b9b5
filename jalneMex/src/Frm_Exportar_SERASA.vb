' Exports receivables from the database into two fixed-width text files and imports a returned
' text file that updates the exported records. The Executar button chooses the generator from
' cmb_TipoArquivo: Gera_Arquivo_Relato writes one file per run, and Gera_Arquivo_PEFIN writes one
' file per user per day. Both generators read the output folder, the date range, the company code
' and the branch code from this form's text boxes. Field validation works through ErrorProvider:
' the generators refuse to run while Verifica_ErrorProvider reports an error. Progress and results
' go to st_Status and to TreeView, where a double-click on an "Arquivo Gerado: " node opens that
' file. The import side parses a returned text file by column position, finds each matching
' occurrence row and records a description in it.
Imports ADODB
Imports System.ComponentModel
Public Class frm_Exportar_SERASA

    ''' <summary>
    ''' Copies the folder chosen in fdb_DestinoArquivo into txt_Caminho_Arquivo, which both
    ''' generators use as their output directory. If the dialog is cancelled, the previous path
    ''' stays.
    ''' </summary>
    Private Sub btn_PesqArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PesqArquivo.Click

        Try

            If fdb_DestinoArquivo.ShowDialog() = DialogResult.OK Then txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString
        Catch ex As Exception

            ' Every handler in this form reports errors the same way: it passes the exception
            ' message and the running method's name to Trata_Erros, together with the form name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Closes the form when the pressed key equals Cd_Sair and Shift is not held. btn_Sair_Click
    ''' sends that same key, so both ways of leaving go through this handler.
    ''' </summary>
    Private Sub frm_Exportar_SERASA_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        Try

            If e.KeyCode = Cd_Sair And e.Shift = False Then e.Handled = False : Me.Close()

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub frm_Exportar_SERASA_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        Try

            ' Every key press on the form is handed to Enter_Tab together with the form.
            Call Enter_Tab(Me, e)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Prepares the form. It loads the images and saved settings, fills the company, branch and
    ''' period from globals and the main form, and keeps the return-import panel hidden.
    ''' </summary>
    Private Sub frm_Exportar_SERASA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Call Carrega_Imagens() : Call Carrega_Configuracoes_Formulario(Me)
            ' Default output folder. The generators create it if it does not exist yet.
            txt_Caminho_Arquivo.Text = "C:\Exp"

            ' The company and branch codes start from the global values Codigo_Empresa and
            ' Codigo_Filial.
            txt_Empresa.Text = Codigo_Empresa
            txt_Filial.Text = Codigo_Filial

            ' The codes are placed unquoted into the lookup filters, so descriptions are fetched
            ' only for numeric text.
            If IsNumeric(txt_Empresa.Text) = True Then

                lbl_Empresa.Text = Busca_Campo_Tabela(Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & txt_Empresa.Text, "")
                ' This check is nested inside the company check because the branch filter also
                ' needs the company code.
                If IsNumeric(txt_Filial.Text) = True Then lbl_Filial.Text = Busca_Campo_Tabela(Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text, "")


            End If

            ' The main form's period text is split by position: characters 1–10 give the start
            ' date, and everything from character 14 on gives the end date. Mid returns whatever
            ' text is left when fewer than 24 characters remain.
            txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
            txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)

            ' The return-import group stays hidden until btn_Importar_Retorno toggles it.
            gb_Retorno.Visible = False
        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Assigns toolbar and button icons by position in img_Menus. A failure here is shown directly
    ''' in a MsgBox instead of going to Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            Me.bar_Menu.ImageList = img_Menus
            Me.btn_Ajuda.Image = img_Menus.Images(7)
            Me.btn_Executar.Image = img_Menus.Images(20)
            Me.btn_Sair.Image = img_Menus.Images(9)
            Me.btn_Importar_Retorno.Image = img_Menus.Images(78)

        Catch

            MsgBox(Err.Description)

        End Try

    End Sub
    ''' <summary>
    ''' Runs the generator that matches cmb_TipoArquivo, then highlights the output-file node in the
    ''' result tree.
    ''' </summary>
    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        ' Clears the tree first, so it shows only this run's messages.
        Me.TreeView.Nodes.Clear()

        ' Index 0 writes the Relato layout and index 1 writes the PEFIN layout. Any other index,
        ' including no selection, generates nothing.
        Select Case Me.cmb_TipoArquivo.SelectedIndex
            Case 0
                Call Gera_Arquivo_Relato()
            Case 1
                Call Gera_Arquivo_PEFIN()

        End Select

        Dim i As Int32
        ' Scans every top-level node. The 16 characters compared are exactly the length of the
        ' "Arquivo Gerado: " prefix that both generators use.
        For i = 0 To TreeView.Nodes.Count - 1

            If Mid(TreeView.Nodes.Item(i).Text, 1, 16) = "Arquivo Gerado: " Then
                TreeView.Nodes.Item(i).BackColor = Color.Lavender
            End If
        Next i



    End Sub
    ''' <summary>
    ''' Opens a generated file with its associated application when its tree node is double-clicked.
    ''' </summary>
    Private Sub TreeView_DoubleClick(sender As Object, e As EventArgs) Handles TreeView.DoubleClick

        ' A double-click on empty space leaves SelectedNode as Nothing, so the handler stops
        ' there.
        If TreeView.SelectedNode Is Nothing Then Exit Sub

        If Mid(TreeView.Nodes.Item(TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then
            ' Splitting on the prefix leaves the full file path in element 1. For example,
            ' "Arquivo Gerado: C:\Exp\x.txt" gives "C:\Exp\x.txt".
            Dim Path As String = Split(TreeView.Nodes.Item(TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")(1)
            ' Only existing files are started, so a path that has been moved or deleted since the
            ' run is ignored quietly.
            If System.IO.File.Exists(Path) = True Then
                System.Diagnostics.Process.Start(Path)
            End If
        End If
    End Sub
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try

            ' Sends the exit key as a keystroke, named in SendKeys braces by
            ' Busca_Descricao_Tecla. Closing then happens through frm_Exportar_SERASA_KeyDown.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub



#Region "Validações de Campo"

    ''' <summary>
    ''' Each input box pairs ComFocus on GotFocus with SemFocus on LostFocus, passing a hint text
    ''' and a numeric flag.
    ''' </summary>
    Private Sub txt_DtInicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.GotFocus

        Call ComFocus(txt_DtInicial, "Data Inicial.", 0)

    End Sub

    Private Sub txt_DtInicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.LostFocus

        Call SemFocus(txt_DtInicial, 1)

    End Sub

    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress

        ' Replaces the typed character with whatever Numeros returns for its character code. The
        ' same filter is used for both dates, the company and the branch.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    ''' <summary>
    ''' Checks the start date when focus leaves it. An empty box only gets an ErrorProvider message.
    ''' An invalid date cancels the focus change. A valid date is also copied into an unusable end
    ''' date, so the range is never left half filled.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating

        Try

            If txt_DtInicial.Text = "" Then

                Call Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatório.")

            Else

                If Trim(txt_DtInicial.Text) <> "" Then

                    ' Format_Data receives both the box and its text. Only a False result blocks
                    ' leaving the field.
                    If Format_Data(txt_DtInicial, txt_DtInicial.Text) = False Then

                        e.Cancel = True

                    Else

                        ' For example, if the start date is valid and the end box is blank, the
                        ' end box takes the same date, which makes a one-day range.
                        If IsDate(Me.txt_DtFinal.Text) = False Then

                            txt_DtFinal.Text = txt_DtInicial.Text

                        End If

                    End If

                Else

                    ' Reached when the start box holds only spaces. The end date is cleared along
                    ' with it.
                    txt_DtFinal.Text = ""

                End If
            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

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
    ''' Mirror of the start-date check. A valid end date fills in a start box that does not hold a
    ''' date.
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

                        If IsDate(Me.txt_DtInicial.Text) = False Then

                            txt_DtInicial.Text = txt_DtFinal.Text

                        End If

                    End If

                Else

                    ' Reached when the end box holds only spaces.
                    txt_DtFinal.Text = ""

                End If
            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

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

    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown

        ' The Cd_Campo_Pesq key opens the same company search as the button.
        If e.KeyCode = Cd_Campo_Pesq Then Call btn_Empresa_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Checks the typed company code against TBL_EMPRESAS and shows its description. An unknown
    ''' code cancels the focus change. A non-numeric code only sets an error, so focus can still
    ''' move.
    ''' </summary>
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating

        Try

            ' Returns at once when the text equals the global txt_DescCampo, which leaves the
            ' label and error state as they were.
            If txt_Empresa.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Empresa.Text) = True Then

                ' DoEvents lets the status text repaint before the query blocks the UI thread.
                st_Status.Text = "Aguarde... Pesquisando Empresa." : Application.DoEvents()

                Dim sSql As String
                Dim rr_reader As New ADODB.Recordset

                rr_reader.ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount hold the real row count, which the
                ' zero-row check below relies on.
                rr_reader.CursorLocation = CursorLocationEnum.adUseClient

                sSql = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text

                rr_reader.Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                sSql = String.Empty

                If rr_reader.RecordCount = 0 Then

                    Call Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")

                    ' Cancelling keeps focus in the box until a code that exists is entered.
                    e.Cancel = True

                Else

                    lbl_Empresa.Text = rr_reader.Fields("DS_EMPRESA").Value
                    ' An empty message clears any earlier error on this box, so
                    ' Verifica_ErrorProvider no longer counts it.
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "")

                End If

                rr_reader.Close()
                rr_reader = Nothing

            Else

                ' Non-numeric text clears the description and sets an error without cancelling, so
                ' the generators later refuse to run.
                lbl_Empresa.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the company search form through Centra_Pesquisa.
    ''' </summary>
    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click

        Try

            ' frm_Nome is set to this form's name before the search form opens.
            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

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

    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown

        Try

            ' The Cd_Campo_Pesq key opens the branch search, as it does for the company box.
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Filial_Click(sender, e)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Checks the branch code against TBL_EMPRESAS_FILIAIS for the current company. The branch code
    ''' is tied to the company code, so the company box must already hold a number for the query to
    ''' run.
    ''' </summary>
    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating

        Try

            ' An empty branch box only records an error. It does not cancel the focus change.
            If txt_Filial.Text = "" Then

                Call Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")

            Else

                If txt_Filial.Text = txt_DescCampo Then Exit Sub

                If IsNumeric(txt_Filial.Text) = True Then

                    st_Status.Text = "Aguarde... Pesquisando Filial." : Application.DoEvents()

                    Dim sSql As String
                    Dim rr_reader As New Recordset

                    rr_reader.ActiveConnection = CnBanco
                    rr_reader.CursorLocation = CursorLocationEnum.adUseClient

                    ' The filter joins both codes, so the same branch code can exist under
                    ' different companies.
                    sSql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text

                    rr_reader.Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                    sSql = String.Empty

                    If rr_reader.RecordCount = 0 Then

                        Call Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")

                        ' An unknown branch for this company keeps focus in the box.
                        e.Cancel = True

                    Else

                        lbl_Filial.Text = rr_reader.Fields("DS_FILIAL").Value
                        Call Provider_Erro(ErrorProvider, txt_Filial, "")

                    End If

                    rr_reader.Close()
                    rr_reader = Nothing

                Else

                    lbl_Filial.Text = ""
                    ' Non-numeric text clears the description and leaves an error for the
                    ' generators to detect.
                    Call Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")

                End If
            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the branch search with frm_Nome set to this form, in the same way as
    ''' btn_Empresa_Click.
    ''' </summary>
    Private Sub btn_Filial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filial.Click

        Try

            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Writes the Relato file in three passes over the same SEL_EXPORTAR_SERASA selection, sorted
    ''' by NR_CPFCNPJ. Pass one writes the header and one entity line per distinct document of more
    ''' than 11 digits. Pass two writes one transaction line per such row. Pass three counts
    ''' documents and titles for the trailer. The passes share sCampos, sCpfCnpj and sCpfCnpjAnt, so
    ''' their order matters.
    ''' </summary>
    Private Sub Gera_Arquivo_Relato()

        Dim sr As System.IO.StreamWriter
        Dim sNomeArq As String

        ' The file name is fixed, so each run overwrites the previous Relato file in that folder.
        sNomeArq = txt_Caminho_Arquivo.Text & "\" & "Arquivo_SERASARelato.txt"

        Try

            If System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) = False Then System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            ' Append is False, so the file is created or emptied here, before validation runs. A
            ' rejected run therefore leaves an empty file behind.
            sr = New System.IO.StreamWriter(sNomeArq, False, System.Text.Encoding.UTF7)

            ' These checks only record errors. The decision is made by Verifica_ErrorProvider,
            ' which also counts errors left by the field handlers.
            If IsDate(txt_DtInicial.Text) = False Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If IsDate(txt_DtFinal.Text) = False Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If IsNumeric(txt_Empresa.Text) = False Then Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If IsNumeric(txt_Filial.Text) = False Then Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then

                Call MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                ' The writer is closed before leaving, so the empty file is not kept locked.
                sr.Close()
                Exit Sub

            End If

            Dim sCampos As String = ""
            Dim sSql As String = ""
            Dim sDados As String = ""
            Dim dHrInicio As DateTime = Now
            ' A Static local keeps its value between calls. It is overwritten with Now before each
            ' use.
            Static dHrFim As DateTime
            Dim Tempo As TimeSpan
            Dim sCpfCnpj As String = ""
            Dim sCpfCnpjAnt As String = ""
            Dim sNumerosParte_Telefone As String = ""
            Dim bControle As Boolean = False
            ' Holds the formatted parcel value as digits only, before padding.
            Dim nQtdeOperacao As String = "0"
            Dim rs_Totalizadores As String = vbNullString
            Dim sNrCpfCnpj As String = vbNullString

            Dim tmp_dr_Gerado As Recordset
            Dim tmp_dr_Operacao As Recordset

            tmp_dr_Gerado = New Recordset
            tmp_dr_Operacao = New Recordset

            tmp_dr_Gerado.ActiveConnection = CnBanco
            tmp_dr_Gerado.CursorLocation = CursorLocationEnum.adUseClient
            tmp_dr_Operacao.ActiveConnection = CnBanco
            tmp_dr_Operacao.CursorLocation = CursorLocationEnum.adUseClient

            st_Status.Text = "Aguarde... Pesquisando Dados." : Application.DoEvents()

            With tmp_dr_Gerado

                ' The filter selects the company and branch, plus rows whose emission date or
                ' payment date falls in the range. All three passes reuse it, so they see the same
                ' rows.
                sCampos = "(CD_EMPRESA = " & txt_Empresa.Text & ") AND (CD_FILIAL = " & txt_Filial.Text & ") AND ((DT_EMISSAO   BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) OR " _
                    & "(DT_PAGAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))"

                If .State = 1 Then .Close()

                ' Sorting by document puts the rows of each entity next to each other. This is
                ' what makes the change checks against sCpfCnpjAnt detect each document once.
                sSql = "SELECT * FROM DBO.SEL_EXPORTAR_SERASA WHERE (" & sCampos & ") ORDER BY NR_CPFCNPJ "

                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                sSql = String.Empty

                If .RecordCount > 0 Then

                    .MoveFirst()

                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ' The maximum equals the row count, so the bar reaches its end on the last
                    ' row.
                    ProgressBar.Maximum = .RecordCount

                    Do While .EOF = False

                        Dim NUMERO_DIAS As String = DateDiff("D", Busca_DataHora_Servidor(4), !DT_CADASTRO_ENTIDADE)

                        ' The branch document with its punctuation removed. Only the first row's
                        ' value is used, in the header.
                        sNumerosParte_Telefone = Replace(!NR_CPFCNPJ_FILIAL, ".", "")
                        sNumerosParte_Telefone = Replace(sNumerosParte_Telefone, "-", "")
                        sNumerosParte_Telefone = Replace(sNumerosParte_Telefone, "/", "")

                        ' Saves the previous row's document before it is overwritten, so the
                        ' comparison below can tell when a new entity starts.
                        sCpfCnpjAnt = sCpfCnpj
                        sCpfCnpj = Replace(!NR_CPFCNPJ, ".", "")
                        sCpfCnpj = Replace(sCpfCnpj, "-", "")
                        sCpfCnpj = Replace(sCpfCnpj, "/", "")


                        ' The bar is at 0 only on the first row, so exactly one header is written,
                        ' and only when rows exist.
                        If ProgressBar.Value = 0 Then

                            'Monta Cabeçalho
                            sDados = "00"
                            sDados = sDados & "RELATO COMP NEGOCIOS"
                            sDados = sDados & sNumerosParte_Telefone

                            ' Each choice adds 8 characters: either the start date as yyyyMMdd or
                            ' one of two 8-letter words. With no selection, nothing is added and
                            ' the later fields shift.
                            If cmb_Tipo_Movimento.SelectedIndex = 0 Then sDados = sDados & Format(CDate(txt_DtInicial.Text), "yyyyMMdd")
                            If cmb_Tipo_Movimento.SelectedIndex = 1 Then sDados = sDados & "CORRECAO"
                            If cmb_Tipo_Movimento.SelectedIndex = 2 Then sDados = sDados & "CONCILIA"

                            sDados = sDados & Format(CDate(txt_DtFinal.Text), "yyyyMMdd")
                            ' Only the first character of the cmb_Movimento text goes into the
                            ' header.
                            sDados = sDados & Mid(cmb_Movimento.Text, 1, 1)
                            sDados = sDados & Space(15)
                            sDados = sDados & Space(3)
                            sDados = sDados & Space(29)
                            sDados = sDados & "V."
                            sDados = sDados & "01"

                            sDados = sDados & Space(26)

                            sr.WriteLine(sDados)
                            sDados = vbNullString

                        End If

                        ' More than 11 digits means a CNPJ rather than an 11-digit CPF, so rows
                        ' for individuals are left out of every detail line.
                        If Len(sCpfCnpj) > 11 Then

                            ' Records that at least one company document was found. The trailer
                            ' pass depends on it even when movement type 2 suppresses these lines.
                            bControle = True

                            ' Movement type index 2 writes no entity lines. It only feeds the
                            ' transaction and trailer passes.
                            If cmb_Tipo_Movimento.SelectedIndex <> 2 Then

                                'Monta o Registro de Detalhamento
                                If sCpfCnpjAnt <> sCpfCnpj Then

                                    sDados = "01"
                                    sDados = sDados & sCpfCnpj
                                    sDados = sDados & "01"
                                    ' The entity's registration date, followed by a one-digit age
                                    ' class computed against the server date.
                                    sDados = sDados & Format(CDate(!DT_CADASTRO_ENTIDADE), "yyyyMMdd")

                                    ' Registered 400 days before the server date adds 1, and 200
                                    ' days adds 2. A gap of exactly 365 days matches neither
                                    ' branch and adds no digit.
                                    If DateDiff("D", !DT_CADASTRO_ENTIDADE, Busca_DataHora_Servidor(4)) > 365 Then

                                        sDados = sDados & 1
                                    ElseIf DateDiff("D", !DT_CADASTRO_ENTIDADE, Busca_DataHora_Servidor(4)) < 365 Then

                                        sDados = sDados & 2


                                    End If

                                    ' Blank filler after the age digit completes the line.
                                    sDados = sDados & Space(38)
                                    sDados = sDados & Space(34)
                                    sDados = sDados & Space(1)
                                    sDados = sDados & Space(30)

                                    sr.WriteLine(sDados)
                                    sDados = vbNullString

                                End If

                            End If

                        End If


                        ' DoEvents keeps the bar and the window responsive during long exports.
                        ProgressBar.Value = ProgressBar.Value + 1 : Application.DoEvents()

                        .MoveNext()

                    Loop

                End If

                st_Status.Text = "Aguarde... Gerando Detalhamento." : Application.DoEvents()

                ' Second pass: one transaction line per company-document row, using the same
                ' filter and sort as the first pass.
                With tmp_dr_Operacao

                    If .State = 1 Then .Close()
                    sSql = "SELECT * FROM DBO.SEL_EXPORTAR_SERASA WHERE (" & sCampos & ") ORDER BY NR_CPFCNPJ"
                    .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    sSql = String.Empty

                    If .RecordCount > 0 Then

                        .MoveFirst()

                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount

                        Do While .EOF = False

                            sDados = "01"


                            sCpfCnpj = Replace(!NR_CPFCNPJ, ".", "")
                            sCpfCnpj = Replace(sCpfCnpj, "-", "")
                            sCpfCnpj = Replace(sCpfCnpj, "/", "")

                            ' Rows whose document has 11 digits or fewer still advance the bar but
                            ' write nothing.
                            If Len(sCpfCnpj) > 11 Then

                                sDados = sDados & sCpfCnpj

                                'Monta o Registro de Detalhamento

                                sDados = sDados & "05"

                                ' Document, parcel and item are zero-padded to 6, 2 and 2 digits.
                                ' For example, document 123, parcel 4 and item 7 give
                                ' "0001230407". A non-numeric item becomes "00".
                                If IsNumeric(!CD_ITEM) Then

                                    sDados = sDados & Format(!NR_DOCUMENTO, "000000") & Format(!NR_PARCELA, "00") & Format(!CD_ITEM, "00")

                                Else

                                    sDados = sDados & Format(!NR_DOCUMENTO, "000000") & Format(!NR_PARCELA, "00") & "00"

                                End If

                                sDados = sDados & Format(CDate(!DT_EMISSAO), "yyyyMMdd")

                                ' The value is formatted with two decimals, any comma is turned
                                ' into a point, and then all points are removed, whatever the
                                ' decimal separator is. For example, 1234.5 becomes "1234.50" or
                                ' "1234,50", then "123450", which is padded to "0000000123450".
                                nQtdeOperacao = Replace(Replace(Format(CDbl(!VL_PARCELA), "0.00"), ",", "."), ".", "")

                                sDados = sDados & nQtdeOperacao.PadLeft(13, "0")


                                sDados = sDados & Format(!DT_VENCIMENTO, "yyyyMMdd")

                                ' Movement type index 2 writes any payment date as it is.
                                If cmb_Tipo_Movimento.SelectedIndex = 2 Then

                                    If IsDate(!DT_PAGAMENTO) Then

                                        sDados = sDados & Format(!DT_PAGAMENTO, "yyyyMMdd")

                                    Else

                                        sDados = sDados & Space(8)

                                    End If

                                Else

                                    If IsDate(!DT_PAGAMENTO) Then

                                        ' The other movement types write a payment date only if it
                                        ' falls on or before the end of the range. Later payments
                                        ' are left blank.
                                        If CDate(!DT_PAGAMENTO) <= CDate(txt_DtFinal.Text) Then

                                            sDados = sDados & Format(!DT_PAGAMENTO, "yyyyMMdd")

                                        Else

                                            sDados = sDados & Space(8)

                                        End If

                                    Else

                                        sDados = sDados & Space(8)

                                    End If


                                End If

                                ' Fixed blank filler completes the transaction line.
                                sDados = sDados & Space(34)
                                sDados = sDados & Space(2)
                                sDados = sDados & Space(32)
                                sDados = sDados & Space(1)
                                sDados = sDados & Space(24)
                                sDados = sDados & Space(2)
                                sDados = sDados & Space(1)
                                sDados = sDados & Space(1)
                                sDados = sDados & Space(2)

                                sr.WriteLine(sDados)
                                sDados = vbNullString

                            End If

                            ProgressBar.Value = ProgressBar.Value + 1 : Application.DoEvents()

                            .MoveNext()

                        Loop

                    End If

                End With

                ' Trailer totals are written only when a company document was seen in pass one.
                If bControle = True Then

                    st_Status.Text = "Aguarde... Gerando Totalizadores." : Application.DoEvents()
                    ' Assigning 0 to a String gives "0", and the + 1 below relies on numeric
                    ' conversion of that text.
                    rs_Totalizadores = 0

                    With tmp_dr_Operacao

                        If .State = 1 Then .Close()

                        ' Only the document column is read here, to count how often the value
                        ' changes between consecutive rows of the sorted selection.
                        sSql = "SELECT NR_CPFCNPJ FROM DBO.SEL_EXPORTAR_SERASA WHERE (" & sCampos & ") ORDER BY NR_CPFCNPJ"
                        .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        sSql = String.Empty

                        If .RecordCount > 0 Then

                            .MoveFirst()

                            Do While .EOF = False

                                sCpfCnpj = !NR_CPFCNPJ

                                ' Rows of the same document sit together, so each change adds one
                                ' to the count.
                                If sCpfCnpjAnt <> sCpfCnpj Then

                                    rs_Totalizadores = rs_Totalizadores + 1
                                    sCpfCnpjAnt = !NR_CPFCNPJ

                                End If

                                .MoveNext()

                            Loop

                        End If


                        If .State = 1 Then .Close()

                        ' Counts every row matching the filter, individuals included, for the
                        ' titles total.
                        sSql = "SELECT COUNT(*) AS TOTAL_TITULOS FROM DBO.SEL_EXPORTAR_SERASA WHERE (" & sCampos & ")"
                        .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        sSql = String.Empty

                        If .RecordCount > 0 Then

                            sNrCpfCnpj = !TOTAL_TITULOS

                        End If

                        sDados = "99"

                        ' Movement type index 2 reports zero entities, because pass one wrote no
                        ' entity lines for it.
                        If cmb_Tipo_Movimento.SelectedIndex <> 2 Then

                            sDados = sDados & Format(CDbl(rs_Totalizadores), "00000000000")


                        Else

                            sDados = sDados & "00000000000"

                        End If

                        sDados = sDados & Space(44)

                        ' The titles total, zero-padded to 11 digits.
                        sDados = sDados & Format(CDbl(sNrCpfCnpj), "00000000000")
                        sDados = sDados & "00000000000"
                        sDados = sDados & "00000000000"
                        sDados = sDados & "0000000000"
                        sDados = sDados & Space(30)

                        sr.WriteLine(sDados)
                        sDados = vbNullString

                    End With

                End If

            End With

            ' Closing flushes the buffered text to disk before the file path is shown.
            sr.Close()

            ' TotalMinutes and TotalSeconds each express the whole elapsed time. For example, 90
            ' seconds shows as "1.500000 minutos e 90.000000 segundos".
            dHrFim = Now
            Tempo = dHrFim.Subtract(dHrInicio)

            TreeView.Nodes.Add("Informações Arquivo de Integração SERASA.")
            TreeView.Nodes.Add("Arquivo Gerado: " & sNomeArq)
            TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalMinutes.ToString("0.000000") & " minutos " & "e " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")
            st_Status.Text = "Pronto." : Application.DoEvents()

        Catch ex As Exception
            ' On any failure the partly written file is closed before the error is reported.
            If sr IsNot Nothing Then sr.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the PEFIN file. It reads the branch configuration, raises the remittance sequence,
    ''' writes a header, then writes one type-1 record per occurrence in the date range, optionally
    ''' followed by type-2 and type-3 records, and finally a trailer. Contador numbers every record
    ''' in its last seven columns. Each exported row is flagged, and the configuration is updated
    ''' with the new sequence.
    ''' </summary>
    Private Sub Gera_Arquivo_PEFIN()

        Dim sr As System.IO.StreamWriter
        Dim sNomeArq As String

        ' The name includes the user code and the current date, so the same user's second run on
        ' the same day overwrites the first file.
        sNomeArq = txt_Caminho_Arquivo.Text & "\" & "Arquivo_PEFIN_" & Codigo_Usuario & "_" & Format(DateTime.Now, "yyyyMMdd") & ".txt"

        Try

            If System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) = False Then System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            ' ASCII encoding turns any character outside ASCII, such as an accented letter in a
            ' name, into "?".
            sr = New System.IO.StreamWriter(sNomeArq, False, System.Text.Encoding.ASCII)

            If IsDate(txt_DtInicial.Text) = False Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If IsDate(txt_DtFinal.Text) = False Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If IsNumeric(txt_Empresa.Text) = False Then Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If IsNumeric(txt_Filial.Text) = False Then Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then

                Call MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                sr.Close()
                Exit Sub

            End If
            Dim dHrInicio As DateTime = Now
            Static dHrFim As DateTime
            Dim Tempo As TimeSpan

            Dim sDados As String = String.Empty
            Dim sSql As String = String.Empty
            Dim Sequencial As String = String.Empty
            Dim Contador As Int64 = 0
            Dim Var As String = String.Empty
            Dim CpfcnpjParcial As String = String.Empty
            Dim Cpfcnpj As String = String.Empty
            Dim NR_Contrato As String = String.Empty

            Dim Dias_Prorrogacao As Integer = 0

            Dim tmp_dr_Configuracoes As Recordset = New Recordset
            Dim tmp_dr_Header As Recordset = New Recordset
            Dim tmp_dr_Boleto As Recordset = New Recordset
            Dim tmp_dr_Ocorrencia As Recordset = New Recordset

            tmp_dr_Configuracoes.ActiveConnection = CnBanco
            tmp_dr_Configuracoes.CursorLocation = CursorLocationEnum.adUseClient
            tmp_dr_Header.ActiveConnection = CnBanco
            tmp_dr_Header.CursorLocation = CursorLocationEnum.adUseClient
            tmp_dr_Boleto.ActiveConnection = CnBanco
            tmp_dr_Boleto.CursorLocation = CursorLocationEnum.adUseClient
            tmp_dr_Ocorrencia.ActiveConnection = CnBanco
            tmp_dr_Ocorrencia.CursorLocation = CursorLocationEnum.adUseClient

            With tmp_dr_Configuracoes

                If .State = 1 Then .Close()

                ' Reads the last used sequence and the number of extra days for the due date from
                ' the branch's configuration.
                sSql = "SELECT NR_SEQUENCIAL, NUMERO_DIAS_VENCIMENTO_TITULO FROM DBO.SEL_FINANCEIRO_PEFIN_CONFIGURACOES WHERE CD_EMPRESA  = " & txt_Empresa.Text & " AND CD_FILIAL = " & txt_Filial.Text
                Call Abrir_RecordSet(tmp_dr_Configuracoes, sSql)

                sSql = ""

                ' A branch without configuration stops the run before any record is written.
                If .RecordCount > 0 Then

                    Sequencial = !NR_SEQUENCIAL

                    Dias_Prorrogacao = !NUMERO_DIAS_VENCIMENTO_TITULO

                Else

                    Call MsgBox("Configuração do PEFIN não Disponível para a Filial Atual!" & vbNewLine & "Verifique o Cadastro do SERASA." & vbNewLine & "[ Menu / Financeiro / SERASA-PEFIN / Configurações ].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Call Loading_Fim()

                    sr.Close()
                    Exit Sub

                End If

                If .State = 1 Then .Close()

                tmp_dr_Configuracoes = Nothing

            End With

            'Carrega sequencial
            If Sequencial = 0 Then

                ' A stored sequence of 0 starts at 1, and any other value is incremented, so 41
                ' becomes 42. The result goes into the header and is written back at the end.
                Sequencial = 1

            Else

                Sequencial = Sequencial + 1

            End If

            With tmp_dr_Header

                If .State = 1 Then .Close()

                ' Header data for the branch: its document, telephone, contact and logon.
                sSql = "SELECT NR_CPFCNPJ, NR_DDD, NR_TELEFONE, NR_SEQUENCIAL, DS_NOME_CONTATO, DS_RAMAL_CONTATO, DS_LOGON, DT_ULTIMA_GERACAO FROM DBO.SEL_PEFIN_REGISTRO_HEADER WHERE CD_EMPRESA  = " & txt_Empresa.Text & " AND CD_FILIAL = " & txt_Filial.Text
                Call Abrir_RecordSet(tmp_dr_Header, sSql)

                sSql = ""

                If .RecordCount > 0 Then

                    ' The header is record 1. Every later record adds one before it is written.
                    Contador = Contador + 1

                    sDados = "0"

                    ' The first 8 digits of the branch's document, left-padded with zeros to 9
                    ' columns.
                    Cpfcnpj = Mid(Replace(Replace(Replace(!NR_CPFCNPJ, "/", ""), "-", ""), ".", ""), 1, 8)
                    sDados = sDados & Cpfcnpj.PadLeft(9, "0")
                    ' Generation date from the server, as yyyyMMdd.
                    sDados = sDados & Format(Busca_DataHora_Servidor(4), "yyyyMMdd")

                    ' The full digit string is kept because inclusion records later take its
                    ' digits 9 to 14.
                    Cpfcnpj = Replace(Replace(Replace(!NR_CPFCNPJ, "/", ""), "-", ""), ".", "")

                    ' The area code, zero-padded to 4. A longer value is not cut, which would
                    ' shift the rest of the line.
                    CpfcnpjParcial = !NR_DDD
                    sDados = sDados & CpfcnpjParcial.PadLeft(4, "0")

                    If IsDBNull(!NR_TELEFONE) = False Then

                        CpfcnpjParcial = Replace(!NR_TELEFONE, "-", "")
                        sDados = sDados & CpfcnpjParcial.PadLeft(8, "0")

                    Else

                        sDados = sDados & "00000000"

                    End If

                    If IsDBNull(!DS_RAMAL_CONTATO) = False Then

                        CpfcnpjParcial = Replace(!DS_RAMAL_CONTATO, "-", "")
                        sDados = sDados & CpfcnpjParcial.PadLeft(4, "0")

                    Else
                        sDados = sDados & Space(4)
                    End If

                    ' Format {0,-70} left-aligns and pads to 70 columns but does not truncate.
                    sDados = sDados & String.Format("{0,-70}", Trim(!DS_NOME_CONTATO))
                    sDados = sDados & "SERASA-CONVEM04"
                    ' The new sequence number, zero-padded to six digits.
                    sDados = sDados & Format(CDbl(Sequencial), "000000")
                    sDados = sDados & "E"

                    sDados = sDados & Space(4)
                    sDados = sDados & Space(3)

                    If IsDBNull(!DS_LOGON) = False Then
                        sDados = sDados & String.Format("{0,-8}", Trim(!DS_LOGON))
                    Else
                        sDados = sDados & Space(8)
                    End If

                    ' Blank filler. With every field at its nominal width, the header is 600
                    ' columns long.
                    sDados = sDados & Space(383)
                    sDados = sDados & Space(9)
                    sDados = sDados & Space(60)
                    sDados = sDados & Format(CDbl(Contador), "0000000")

                    ' Write followed by an empty WriteLine ends the record with a line break, as
                    ' WriteLine(sDados) would.
                    sr.Write(sDados)
                    sr.WriteLine()

                    With tmp_dr_Boleto

                        If .State = 1 Then .Close()

                        ' Selects the branch's occurrences whose commitment date falls in the
                        ' range.
                        sSql = " SELECT * FROM DBO.SEL_EXPORTA_FINANCEIRO_PEFIN WHERE (CD_EMPRESA  = " & txt_Empresa.Text & ") AND (CD_FILIAL = " & txt_Filial.Text & ") " & " AND (DT_COMPROMISSO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) "
                        ' Index 0 excludes rows already flagged by an earlier remittance, so a
                        ' rerun does not export them again.
                        If cmb_Considerar_Gerados.SelectedIndex = 0 Then sSql = sSql & " AND (X_GERADO_REMESSA = 0) "

                        Call Abrir_RecordSet(tmp_dr_Boleto, sSql)
                        sSql = ""

                        If .RecordCount > 0 Then

                            Do While .EOF = False

                                st_Status.Text = "Aguarde... Gerando Registro Ocorrência PEFIN." : Application.DoEvents()

                                ' Each type-1 record takes the next number in the file-wide count.
                                Contador = Contador + 1

                                sDados = "1"

                                ' NR_OPERACAO 1 is written as "I". Any other value is written as
                                ' "E", and the import turns "I" back into 1 and anything else into
                                ' 2.
                                If !NR_OPERACAO = 1 Then

                                    sDados = sDados & "I"

                                Else

                                    sDados = sDados & "E"

                                End If

                                If !NR_OPERACAO = 1 Then

                                    ' Columns 3–8 take digits 9–14 of the branch's document for
                                    ' inclusions. The import reads these columns back as
                                    ' CpfcnpjParcial.
                                    sDados = sDados & Mid(Cpfcnpj, 9, 6)

                                Else

                                    sDados = sDados & Space(6)

                                End If

                                If !NR_OPERACAO = 1 Then

                                    ' The occurrence date fills columns 9–16. The import reads it
                                    ' as Data.
                                    sDados = sDados & Format(CDate(!DT_OCORRENCIA), "yyyyMMdd")

                                Else

                                    sDados = sDados & Space(8)

                                End If

                                If !NR_OPERACAO = 1 Then

                                    If IsDate(!DT_TERMINO_CONTRATO) Then

                                        sDados = sDados & Format(CDate(!DT_TERMINO_CONTRATO), "yyyyMMdd")

                                    Else

                                        sDados = sDados & Space(8)

                                    End If

                                Else

                                    sDados = sDados & Space(8)

                                End If

                                If !NR_OPERACAO = 1 Then

                                    ' For inclusions, the abbreviation plus one space. For
                                    ' exclusions, three blanks.
                                    sDados = sDados & !DS_ABREVIACAO_CURTA & Space(1)

                                Else

                                    sDados = sDados & Space(3)

                                End If

                                sDados = sDados & Space(4)

                                ' A trimmed document of 18 characters, which is the length of the
                                ' CNPJ mask used on import, is coded "J1". Any other length is
                                ' coded "F2".
                                If Len(Trim(!NR_CPFCNPJ)) = 18 Then

                                    sDados = sDados & "J"
                                    sDados = sDados & "1"

                                Else

                                    sDados = sDados & "F"
                                    sDados = sDados & "2"

                                End If

                                Var = Replace(Replace(Replace(!NR_CPFCNPJ, "/", ""), ".", ""), "-", "")
                                ' The document's digits, zero-padded to 15 in columns 34–48. A CPF
                                ' gets four leading zeros, which is why the import reads a CPF
                                ' from position 5.
                                sDados = sDados & Var.PadLeft(15, "0")

                                ' The write-off reason appears only on exclusions, in columns
                                ' 49–50, where the import reads CodMotivo.
                                If !NR_OPERACAO = 2 Then

                                    CpfcnpjParcial = !CD_MOTIVO_BAIXA
                                    sDados = sDados & CpfcnpjParcial.PadLeft(2, "0")

                                Else

                                    sDados = sDados & Space(2)

                                End If


                                ' Company documents leave the 18-column identity block blank.
                                ' Individuals get "3", the identity number padded to 15, and its
                                ' state.
                                If Len(Trim(!NR_CPFCNPJ)) = 18 Then

                                    sDados = sDados & Space(1)
                                    sDados = sDados & Space(15)
                                    sDados = sDados & Space(2)

                                Else

                                    CpfcnpjParcial = !NR_RG
                                    sDados = sDados & "3"
                                    sDados = sDados & CpfcnpjParcial.PadLeft(15, "0")

                                    If IsDBNull(!DS_UF_RG) = False Then

                                        sDados = sDados & !DS_UF_RG

                                    Else

                                        sDados = sDados & Space(2)

                                    End If

                                End If

                                sDados = sDados & Space(1)
                                sDados = sDados & Space(1)
                                sDados = sDados & Space(15)
                                sDados = sDados & Space(2)
                                sDados = sDados & Space(1)
                                sDados = sDados & Space(15)
                                sDados = sDados & Space(2)

                                ' The entity name is cut to 70 characters and padded with spaces
                                ' to exactly 70.
                                CpfcnpjParcial = Mid(!DS_ENTIDADE, 1, 70)

                                sDados = sDados & CpfcnpjParcial.PadRight(70, " ")

                                If IsDate(!DT_ANIVERSARIO) Then

                                    sDados = sDados & Format(CDate(!DT_ANIVERSARIO), "yyyyMMdd")

                                Else

                                    sDados = sDados & Space(8)

                                End If

                                ' A missing parent name becomes one space, which the padding
                                ' extends to 70 blanks.
                                If IsDBNull(!DS_PAI) = False Then

                                    CpfcnpjParcial = Mid(!DS_PAI, 1, 70)

                                Else

                                    CpfcnpjParcial = " "

                                End If

                                sDados = sDados & CpfcnpjParcial.PadRight(70, " ")

                                If IsDBNull(!DS_MAE) = False Then

                                    CpfcnpjParcial = Mid(!DS_MAE, 1, 70)

                                Else

                                    CpfcnpjParcial = " "

                                End If

                                sDados = sDados & CpfcnpjParcial.PadRight(70, " ")

                                ' Address, district, city, state and postal code are filled only
                                ' for inclusions. Exclusions get blanks of the same widths.
                                If !NR_OPERACAO = 1 Then

                                    CpfcnpjParcial = Mid(Trim(!DS_ENDERECO), 1, 45)
                                    sDados = sDados & CpfcnpjParcial.PadRight(45, " ")

                                Else

                                    sDados = sDados & Space(45)

                                End If

                                If !NR_OPERACAO = 1 Then

                                    CpfcnpjParcial = Mid(Trim(!DS_BAIRRO), 1, 20)
                                    sDados = sDados & CpfcnpjParcial.PadRight(20, " ")

                                Else

                                    sDados = sDados & Space(20)

                                End If

                                If !NR_OPERACAO = 1 Then

                                    CpfcnpjParcial = Mid(Trim(!DS_CIDADE), 1, 25)
                                    sDados = sDados & CpfcnpjParcial.PadRight(25, " ")

                                Else

                                    sDados = sDados & Space(25)

                                End If

                                If !NR_OPERACAO = 1 Then

                                    CpfcnpjParcial = Mid(Trim(!DS_UF), 1, 2)
                                    sDados = sDados & CpfcnpjParcial.PadRight(2, " ")

                                Else

                                    sDados = sDados & Space(2)

                                End If

                                If !NR_OPERACAO = 1 Then

                                    CpfcnpjParcial = Mid(Trim(Replace(Replace(!NR_CEP, "-", ""), ".", "")), 1, 8)
                                    sDados = sDados & CpfcnpjParcial.PadRight(8, " ")

                                Else

                                    sDados = sDados & Space(8)

                                End If

                                If !NR_OPERACAO = 1 Then

                                    ' The occurrence value with its separators removed,
                                    ' zero-padded to 15 in columns 424–438. The import reads the
                                    ' last two digits as decimals.
                                    CpfcnpjParcial = Replace(Replace(!VL_OCORRENCIA, ".", ""), ",", "")
                                    sDados = sDados & CpfcnpjParcial.PadLeft(15, "0")

                                Else

                                    sDados = sDados & Space(15)

                                End If

                                ' Contract and parcel are joined and padded to 16 columns,
                                ' 439–454, where the import looks for a numeric contract.
                                If IsDBNull(!NR_CONTRATO) = False Then

                                    If IsDBNull(!NR_PARCELA_CR) = False Then

                                        NR_Contrato = Trim(!NR_CONTRATO) & Trim(!NR_PARCELA_CR)

                                    Else

                                        NR_Contrato = Trim(!NR_CONTRATO)

                                    End If

                                    CpfcnpjParcial = NR_Contrato

                                Else

                                    CpfcnpjParcial = Space(1)

                                End If

                                sDados = sDados & CpfcnpjParcial.PadRight(16, " ")

                                ' The contract buffer is cleared so the next row cannot reuse it.
                                NR_Contrato = ""

                                sDados = sDados & Space(9)
                                sDados = sDados & Space(25)

                                ' A missing area code or telephone becomes "0", which the padding
                                ' turns into all zeros.
                                If IsDBNull(!NR_DDD) = False Then

                                    CpfcnpjParcial = Trim(!NR_DDD)

                                Else

                                    CpfcnpjParcial = "0"

                                End If

                                sDados = sDados & CpfcnpjParcial.PadLeft(4, "0")

                                If IsDBNull(!NR_TELEFONE) = False Then

                                    CpfcnpjParcial = Trim(Replace(!NR_TELEFONE, "-", ""))

                                Else

                                    CpfcnpjParcial = "0"

                                End If

                                sDados = sDados & CpfcnpjParcial.PadLeft(9, "0")

                                If IsDate(!DT_COMPROMISSO) Then

                                    sDados = sDados & Format(CDate(!DT_COMPROMISSO), "yyyyMMdd")

                                Else

                                    sDados = sDados & Space(8)

                                End If

                                If !NR_OPERACAO = 1 Then

                                    ' The assumed total is written only for inclusions with a
                                    ' positive amount. Otherwise the field is 15 blanks.
                                    If !VL_TOTAL_ASSUMIDO > 0 Then

                                        CpfcnpjParcial = Replace(Replace(!VL_TOTAL_ASSUMIDO, ".", ""), ",", "")
                                        sDados = sDados & CpfcnpjParcial.PadLeft(15, "0")

                                    Else

                                        sDados = sDados & Space(15)

                                    End If

                                Else

                                    sDados = sDados & Space(15)

                                End If

                                sDados = sDados & Space(2)
                                sDados = sDados & Space(4)

                                ' Communication type 1 puts "B" in column 531. The same condition
                                ' decides below whether type-2 records follow.
                                If !NR_TIPO_COMUNICADO = 1 Then

                                    CpfcnpjParcial = "B"
                                    sDados = sDados & CpfcnpjParcial

                                Else

                                    sDados = sDados & Space(1)

                                End If

                                sDados = sDados & Space(2)
                                sDados = sDados & Space(60)

                                ' The record number is converted to text and zero-padded to 7
                                ' columns, 594–600.
                                CpfcnpjParcial = Contador
                                sDados = sDados & CpfcnpjParcial.PadLeft(7, "0")

                                sr.Write(sDados)
                                sr.WriteLine()

                                ' The type-2 and type-3 records follow only inclusions with
                                ' communication type 1.
                                If !NR_OPERACAO = 1 Then

                                    If !NR_TIPO_COMUNICADO = 1 Then

                                        'Monta Ocorrência
                                        With tmp_dr_Ocorrencia

                                            If .State = 1 Then .Close()

                                            ' Finds this occurrence's boleto data. DT_CADASTRO is
                                            ' converted to yyyy-mm-dd text, so comparing it as a
                                            ' string to the range bounds keeps date order.
                                            sSql = "SELECT * FROM DBO.SEL_FINANCEIRO_PEFIN_OCORRENCIAS_BOLETO WHERE (CD_PEFIN = " & tmp_dr_Boleto!CD_PEFIN & ") " & "AND (CD_EMPRESA  = " & txt_Empresa.Text & ") AND (CD_FILIAL = " & txt_Filial.Text & ") " & "AND (CONVERT(VARCHAR, DT_CADASTRO, 23) BETWEEN CONVERT(VARCHAR, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & "AND CONVERT(VARCHAR, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                                            Call Abrir_RecordSet(tmp_dr_Ocorrencia, sSql)

                                            sSql = ""

                                            ' Only the recordset's current row is used. With no
                                            ' rows, no type-2 record is written.
                                            If .RecordCount > 0 Then

                                                st_Status.Text = "Aguarde... Gerando Registro Ocorrência Boletos PEFIN." : Application.DoEvents()

                                                Contador = Contador + 1

                                                sDados = "2"

                                                ' Each field below is padded and then cut with Mid,
                                                ' so it always takes its exact width even when the
                                                ' data is longer.
                                                If IsDBNull(tmp_dr_Ocorrencia!NR_BANCO) = False Then

                                                    CpfcnpjParcial = Trim(tmp_dr_Ocorrencia!NR_BANCO)
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(3, "0"), 1, 3)

                                                Else

                                                    sDados = sDados & Space(3)

                                                End If

                                                If IsDBNull(tmp_dr_Ocorrencia!NR_BANCO_DV) = False Then

                                                    CpfcnpjParcial = Trim(tmp_dr_Ocorrencia!NR_BANCO_DV)
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(1, "0"), 1, 1)

                                                Else

                                                    sDados = sDados & Space(1)

                                                End If

                                                If IsDBNull(tmp_dr_Ocorrencia!DS_BANCO) = False Then

                                                    CpfcnpjParcial = Trim(tmp_dr_Ocorrencia!DS_BANCO)
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(15, " "), 1, 15)

                                                Else

                                                    sDados = sDados & Space(15)

                                                End If

                                                If IsDBNull(tmp_dr_Ocorrencia!NR_LINHA_DIGITAVEL) = False Then

                                                    CpfcnpjParcial = Trim(tmp_dr_Ocorrencia!NR_LINHA_DIGITAVEL)
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(47, " "), 1, 47)

                                                Else

                                                    sDados = sDados & Space(47)

                                                End If

                                                If Trim(tmp_dr_Ocorrencia!DS_INSTRUCOES_PRIMEIRA) <> "" Then

                                                    sDados = sDados & String.Format("{0,-70}", Trim(Mid(tmp_dr_Ocorrencia!DS_INSTRUCOES_PRIMEIRA, 1, 70)))

                                                Else

                                                    sDados = sDados & Space(70)

                                                End If

                                                sDados = sDados & Space(70)

                                                ' The date is the server date. With a positive
                                                ' extension it moves forward; for example, 10
                                                ' extension days give the server date plus 10.
                                                ' Without an extension, the server date is used only
                                                ' when DT_OCORRENCIA is not blank.
                                                Dim Data As Date = Busca_DataHora_Servidor(1)

                                                If Dias_Prorrogacao > 0 Then

                                                    Data = Data.AddDays(Dias_Prorrogacao)

                                                    sDados = sDados & Format(Data, "yyyyMMdd")

                                                Else

                                                    If Trim(tmp_dr_Ocorrencia!DT_OCORRENCIA) <> "" Then

                                                        sDados = sDados & Format(Data, "yyyyMMdd")

                                                    Else

                                                        sDados = sDados & Space(8)

                                                    End If

                                                End If

                                                ' The transferor's document type follows the same
                                                ' 18-character rule as the type-1 record.
                                                If Len(Trim(tmp_dr_Ocorrencia!NR_CPFCNPJ_CEDENTE)) = 18 Then

                                                    sDados = sDados & "J"
                                                    sDados = sDados & "1"

                                                Else

                                                    sDados = sDados & "F"
                                                    sDados = sDados & "2"

                                                End If

                                                Var = Replace(Replace(Replace(tmp_dr_Ocorrencia!NR_CPFCNPJ_CEDENTE, "/", ""), ".", ""), "-", "")
                                                sDados = sDados & Mid(Var.PadLeft(15, "0"), 1, 15)

                                                If IsDBNull(tmp_dr_Ocorrencia!DS_NOME_CEDENTE) = False Then

                                                    sDados = sDados & String.Format("{0,-40}", Trim(Mid(tmp_dr_Ocorrencia!DS_NOME_CEDENTE, 1, 40)))

                                                Else

                                                    sDados = sDados & Space(40)

                                                End If

                                                ' Agency, agency check digit, account and account
                                                ' check digit are joined only when all four are
                                                ' non-blank. The result is right-aligned in 25
                                                ' columns.
                                                If Trim(tmp_dr_Ocorrencia!NR_AGENCIA) <> "" And Trim(tmp_dr_Ocorrencia!NR_AGENCIA_DV) <> "" Then

                                                    If Trim(tmp_dr_Ocorrencia!NR_CONTACORRENTE) <> "" And Trim(tmp_dr_Ocorrencia!NR_CONTACORRENTE_DV) <> "" Then

                                                        CpfcnpjParcial = Trim(tmp_dr_Ocorrencia!NR_AGENCIA) & Trim(tmp_dr_Ocorrencia!NR_AGENCIA_DV) & Trim(tmp_dr_Ocorrencia!NR_CONTACORRENTE) & Trim(tmp_dr_Ocorrencia!NR_CONTACORRENTE_DV)
                                                        sDados = sDados & Mid(CpfcnpjParcial.PadLeft(25, " "), 1, 25)

                                                    Else

                                                        sDados = sDados & Space(25)

                                                    End If

                                                Else

                                                    sDados = sDados & Space(25)

                                                End If

                                                If IsDate(tmp_dr_Ocorrencia!DT_VENCIMENTO) Then

                                                    sDados = sDados & Format(CDate(tmp_dr_Ocorrencia!DT_VENCIMENTO), "yyyyMMdd")

                                                Else

                                                    sDados = sDados & Space(8)

                                                End If

                                                If IsDBNull(tmp_dr_Ocorrencia!NR_DOCUMENTO) = False Then

                                                    CpfcnpjParcial = Trim(tmp_dr_Ocorrencia!NR_DOCUMENTO)
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(25, " "), 1, 25)

                                                Else

                                                    sDados = sDados & Space(25)

                                                End If

                                                NR_Contrato = ""

                                                If Trim(tmp_dr_Ocorrencia!DS_ESPECIE) <> "" Then

                                                    CpfcnpjParcial = Trim(tmp_dr_Ocorrencia!DS_ESPECIE)
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(5, " "), 1, 5)

                                                Else

                                                    sDados = sDados & Space(5)

                                                End If

                                                If IsDBNull(tmp_dr_Ocorrencia!DS_ACEITE) = False Then

                                                    CpfcnpjParcial = Trim(tmp_dr_Ocorrencia!DS_ACEITE)
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(3, " "), 1, 3)

                                                Else

                                                    sDados = sDados & Space(3)

                                                End If

                                                sDados = sDados & Space(17)
                                                sDados = sDados & Space(3)
                                                sDados = sDados & Space(8)

                                                If IsDBNull(tmp_dr_Ocorrencia!NR_NOSSO_NUMERO) = False Then

                                                    CpfcnpjParcial = Trim(tmp_dr_Ocorrencia!NR_NOSSO_NUMERO)
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(25, " "), 1, 25)

                                                Else

                                                    sDados = sDados & Space(25)

                                                End If

                                                If IsDBNull(tmp_dr_Ocorrencia!CD_CARTEIRA) = False Then

                                                    CpfcnpjParcial = Trim(tmp_dr_Ocorrencia!CD_CARTEIRA)
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(5, " "), 1, 5)

                                                Else

                                                    sDados = sDados & Space(5)

                                                End If

                                                sDados = sDados & Space(3)
                                                sDados = sDados & Space(9)
                                                sDados = sDados & Space(1)
                                                sDados = sDados & Space(9)

                                                ' The value strings below keep only digits so they
                                                ' can be summed later. Missing values count as "0".
                                                Dim nValorOcorrencia As String = ""

                                                If IsDBNull(tmp_dr_Ocorrencia!VL_OCORRENCIA) = False Then

                                                    nValorOcorrencia = Replace(Replace(tmp_dr_Ocorrencia!VL_OCORRENCIA, ".", ""), ",", "")
                                                    CpfcnpjParcial = nValorOcorrencia
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(15, "0"), 1, 15)

                                                Else

                                                    nValorOcorrencia = "0"
                                                    sDados = sDados & Space(15)

                                                End If

                                                Dim nValorDesconto As String = ""

                                                If IsDBNull(tmp_dr_Ocorrencia!PR_DESC_BOLETO) = False Then

                                                    ' The discount is VL_OCORRENCIA times the percentage
                                                    ' over 100. For example, 1000 × 5 / 100 = 50,
                                                    ' formatted as "50.00" or "50,00" and stripped to
                                                    ' "5000". Both separators are removed so the result
                                                    ' does not depend on regional settings.
                                                    nValorDesconto = Replace(Replace(Format(CDbl(tmp_dr_Ocorrencia!VL_OCORRENCIA * tmp_dr_Ocorrencia!PR_DESC_BOLETO / 100), "#,##0.00"), ".", ""), ",", "")

                                                    CpfcnpjParcial = nValorDesconto
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(15, "0"), 1, 15)

                                                Else

                                                    nValorDesconto = "0"
                                                    sDados = sDados & Space(15)

                                                End If

                                                sDados = sDados & Space(15)

                                                Dim nValorMulta As String = ""

                                                If IsDBNull(tmp_dr_Ocorrencia!PR_MULTA_BOLETO) = False Then

                                                    nValorMulta = Replace(Replace(Format(CDbl(tmp_dr_Ocorrencia!VL_OCORRENCIA * tmp_dr_Ocorrencia!PR_MULTA_BOLETO / 100), "#,##0.00"), ".", ""), ",", "")

                                                    CpfcnpjParcial = nValorMulta
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(15, "0"), 1, 15)

                                                Else

                                                    nValorMulta = "0"
                                                    sDados = sDados & Space(15)

                                                End If

                                                Dim nValorJuros As String = ""
                                                Dim nValorAcrescimo As String = ""

                                                ' The surcharge field is written only when
                                                ' VL_ACREC_BOLETO exists. Interest computed from
                                                ' PR_JUROS_BOLETO is added to it when positive.
                                                If IsDBNull(tmp_dr_Ocorrencia!VL_ACREC_BOLETO) = False Then

                                                    nValorAcrescimo = Replace(Replace(tmp_dr_Ocorrencia!VL_ACREC_BOLETO, ".", ""), ",", "")

                                                    If IsDBNull(tmp_dr_Ocorrencia!PR_JUROS_BOLETO) = False Then

                                                        nValorJuros = Replace(Replace(Format(CDbl(tmp_dr_Ocorrencia!VL_OCORRENCIA * tmp_dr_Ocorrencia!PR_JUROS_BOLETO / 100), "#,##0.00"), ".", ""), ",", "")

                                                    Else

                                                        nValorJuros = "0"

                                                    End If

                                                    If CDbl(nValorJuros) > 0 Then

                                                        CpfcnpjParcial = CDbl(nValorAcrescimo) + CDbl(nValorJuros)

                                                    Else

                                                        CpfcnpjParcial = CDbl(nValorAcrescimo)

                                                    End If

                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(15, "0"), 1, 15)

                                                Else

                                                    nValorJuros = "0"
                                                    nValorAcrescimo = "0"
                                                    sDados = sDados & Space(15)

                                                End If

                                                Dim nValorTotalTitulo As String = ""

                                                nValorTotalTitulo = ""

                                                ' The total is the stripped occurrence value plus
                                                ' surcharge, fine and interest, minus discount, all
                                                ' read as numbers. A total that is not positive
                                                ' leaves the field blank.
                                                nValorTotalTitulo = CDbl(nValorOcorrencia) + CDbl(nValorAcrescimo) + CDbl(nValorMulta) + CDbl(nValorJuros) - CDbl(nValorDesconto)

                                                If CDbl(nValorTotalTitulo) > 0 Then

                                                    ' Separators are stripped again after converting the
                                                    ' sum back to text.
                                                    CpfcnpjParcial = Replace(Replace(CDbl(nValorTotalTitulo), ".", ""), ",", "")
                                                    sDados = sDados & Mid(CpfcnpjParcial.PadLeft(15, "0"), 1, 15)

                                                Else

                                                    sDados = sDados & Space(15)

                                                End If

                                                ' The payer's document type follows the same
                                                ' 18-character rule.
                                                If Len(Trim(tmp_dr_Ocorrencia!NR_CPFCNPJ_SACADO)) = 18 Then

                                                    sDados = sDados & "J"
                                                    sDados = sDados & "1"

                                                Else

                                                    sDados = sDados & "F"
                                                    sDados = sDados & "2"

                                                End If

                                                Var = Replace(Replace(Replace(tmp_dr_Ocorrencia!NR_CPFCNPJ_SACADO, "/", ""), ".", ""), "-", "")
                                                sDados = sDados & Mid(Var.PadLeft(15, "0"), 1, 15)

                                                If IsDBNull(tmp_dr_Ocorrencia!DS_NOME_SACADO) = False Then

                                                    sDados = sDados & String.Format("{0,-50}", Trim(Mid(tmp_dr_Ocorrencia!DS_NOME_SACADO, 1, 50)))

                                                Else

                                                    sDados = sDados & Space(50)

                                                End If

                                                CpfcnpjParcial = Contador
                                                sDados = sDados & Space(18)
                                                ' The record number goes in the last 7 columns,
                                                ' after 18 blanks.
                                                sDados = sDados & CpfcnpjParcial.PadLeft(7, "0")

                                                sr.Write(sDados)
                                                sr.WriteLine()


                                                'Detalhamento de Instruções do Boleto
                                                If Trim(tmp_dr_Ocorrencia!DS_INSTRUCOES_PRIMEIRA) <> "" Or IsDBNull(tmp_dr_Ocorrencia!DS_INSTRUCOES_SEGUNDA) = False Or IsDBNull(tmp_dr_Ocorrencia!DS_INSTRUCOES_TERCEIRA) = False Then

                                                    ' A type-3 record follows when at least one
                                                    ' instruction line is present. The first instruction
                                                    ' is tested for blank text, and the other two are
                                                    ' tested for null.
                                                    Contador = Contador + 1

                                                    sDados = "3"

                                                    If Trim(tmp_dr_Ocorrencia!DS_INSTRUCOES_PRIMEIRA) <> "" Then

                                                        sDados = sDados & String.Format("{0,-70}", Trim(Mid(tmp_dr_Ocorrencia!DS_INSTRUCOES_PRIMEIRA, 1, 70)))

                                                    Else

                                                        sDados = sDados & Space(70)

                                                    End If

                                                    If IsDBNull(tmp_dr_Ocorrencia!DS_INSTRUCOES_SEGUNDA) = False Then

                                                        sDados = sDados & String.Format("{0,-70}", Trim(Mid(tmp_dr_Ocorrencia!DS_INSTRUCOES_SEGUNDA, 1, 70)))

                                                    Else

                                                        sDados = sDados & Space(70)

                                                    End If

                                                    If IsDBNull(tmp_dr_Ocorrencia!DS_INSTRUCOES_TERCEIRA) = False Then

                                                        sDados = sDados & String.Format("{0,-70}", Trim(Mid(tmp_dr_Ocorrencia!DS_INSTRUCOES_TERCEIRA, 1, 70)))

                                                    Else

                                                        sDados = sDados & Space(70)

                                                    End If

                                                    CpfcnpjParcial = Contador

                                                    ' Blank filler. Three 70-column instructions, these
                                                    ' blanks and the counter make the record 600 columns
                                                    ' long.
                                                    sDados = sDados & Space(350)
                                                    sDados = sDados & Space(32)

                                                    sDados = sDados & CpfcnpjParcial.PadLeft(7, "0")

                                                    sr.Write(sDados)
                                                    sr.WriteLine()

                                                End If

                                            End If

                                        End With

                                    End If

                                End If

                                'Atualiza o campo para não haver conflito com a Remessa de integração com o Sistema Financeiro
                                CnBanco.Execute("UPDATE TBL_FINANCEIRO_PEFIN_OCORRENCIAS SET X_GERADO_REMESSA = 1, NR_SEQUENCIAL_REMESSA = " & Sequencial & " WHERE CD_PEFIN = " & !CD_PEFIN)

                                ' Every boleto row is flagged with the new sequence once its
                                ' records are written, whether it is an inclusion or an exclusion.
                                .MoveNext()

                            Loop

                        End If

                    End With

                    ' Stores the new sequence and the generation time. The next run then continues
                    ' from this number.
                    CnBanco.Execute("UPDATE TBL_FINANCEIRO_PEFIN_CONFIGURACOES SET DT_ULTIMA_GERACAO = GETDATE(), NR_SEQUENCIAL = " & Sequencial & " WHERE CD_EMPRESA = " & txt_Empresa.Text & " AND CD_FILIAL =  " & txt_Filial.Text)

                    'Grava o Rodapé do Arquivo
                    Contador = Contador + 1

                    ' The trailer is the type code, 592 blanks and the total record count, which
                    ' gives 600 columns.
                    sDados = "9"
                    sDados = sDados & Space(592)
                    sDados = sDados & Format(CDbl(Contador), "0000000")

                    ' The trailer is written without a line break, so the file ends right after
                    ' the count.
                    sr.Write(sDados)

                    sr.Close()

                Else

                    ' Reached when the header view returns no row for the branch. The writer is
                    ' closed and no record is written.
                    Call MsgBox("Configuração do PEFIN NÃO ENCONTRADA!", MsgBoxStyle.Information, My.Application.Info.Title)
                    sr.Close()
                    Exit Sub

                End If

            End With

            dHrFim = Now
            Tempo = dHrFim.Subtract(dHrInicio)

            TreeView.Nodes.Add("Informações Arquivo de Integração PEFIN.")
            TreeView.Nodes.Add("Arquivo Gerado: " & sNomeArq)
            TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalMinutes.ToString("0.000000") & " minutos " & "e " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")
            st_Status.Text = "Pronto." : Application.DoEvents()

        Catch ex As Exception
            If sr IsNot Nothing Then sr.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Enables only the options that matter for the chosen layout. Index 0 uses the movement
    ''' combos, and index 1 uses the filter for already generated rows.
    ''' </summary>
    Private Sub Configura_Filtros()

        Try

            Select Case cmb_TipoArquivo.SelectedIndex
                Case 0
                    cmb_Tipo_Movimento.Enabled = True
                    cmb_Movimento.Enabled = True
                    cmb_Considerar_Gerados.Enabled = False
                Case 1
                    cmb_Tipo_Movimento.Enabled = False
                    cmb_Movimento.Enabled = False
                    cmb_Considerar_Gerados.Enabled = True
            End Select

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub cmb_TipoArquivo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_TipoArquivo.SelectedIndexChanged
        ' Re-applies the filter settings whenever the file type changes.
        Call Configura_Filtros()
    End Sub

    ''' <summary>
    ''' Shows or hides the return-import group.
    ''' </summary>
    Private Sub btn_Importar_Retorno_Click(sender As Object, e As EventArgs) Handles btn_Importar_Retorno.Click
        If gb_Retorno.Visible = True Then
            gb_Retorno.Visible = False
        Else
            gb_Retorno.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Reads a returned PEFIN file line by line and updates the matching occurrence rows. It skips
    ''' the header, handles type-1 lines, and stops at the first type-9 line. Each type-1 line is
    ''' decoded by column position, using the positions the remittance wrote, and then matched to an
    ''' entity and to exactly one occurrence.
    ''' </summary>
    Private Sub btn_ImportarRetorno_Click(sender As Object, e As EventArgs) Handles btn_ImportarRetorno.Click
        Try

            ' A missing file stops the import before the confirmation question.
            If System.IO.File.Exists(txt_CaminhoRetorno.Text) = False Then Call MsgBox("Arquivo Não Encontrado!", MsgBoxStyle.Information, My.Application.Info.Title) : Exit Sub
            If MsgBox("Confirma a Importação dos Dados de Retorno do PEFIN? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Call Loading_Fim() : Exit Sub

            Dim Sql As String = ""
            Dim Cpfcnpj As String = ""
            Dim Linha As String = ""
            Dim Cedente_Cupom As String = ""
            Dim Operacao As String = ""
            Dim Contrato As String = ""
            Dim CpfcnpjParcial As String = ""
            Dim Valor As String = ""
            Dim Data As String = ""
            Dim Motivo As String = ""
            Dim CodMotivo As String = ""
            Dim Layout As String = ""

            'Máscaras para o CNPJ
            Dim MaskCpfcnpj As New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
            ' The CNPJ mask produces 18 characters, which is the length the remittance tests to
            ' write "J". The CPF mask produces the formatted individual document.
            Dim MaskCPF As New MaskedTextProvider("999\.999\.999\-99")

            Dim tmp_dr_Pefin As Recordset = New Recordset

            tmp_dr_Pefin.ActiveConnection = CnBanco
            tmp_dr_Pefin.CursorLocation = CursorLocationEnum.adUseClient

            ' All lines are read at once, using the system's default code page.
            Dim ArrStringRead() As String = IO.File.ReadAllLines(txt_CaminhoRetorno.Text, System.Text.Encoding.Default)
            Dim Tronco As New TreeNode

            ' Results are added to the same tree the generators use. Each new node is selected so
            ' the view follows progress.
            Tronco = TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.SelectedNode = Tronco

            TreeView.Nodes.Add("")
            TreeView.Nodes.Add("Arquivo Retorno: " & txt_CaminhoRetorno.Text)

            For Each Linha In ArrStringRead

                Layout = Linha.ToString()
                Dim Tipo_Registro As String = Mid(Layout, 1, 1)

                ' Header lines carry nothing to update and are passed over.
                If Tipo_Registro = 0 Then

                Else

                    If Tipo_Registro = 1 Then

                        ' Column 33 holds the "1" or "2" written after "J" or "F", and columns
                        ' 34–48 hold the zero-padded document.
                        Dim Tipo_Pessoa As String = Mid(Layout, 33, 1)

                        Cpfcnpj = Mid(Layout, 34, 15)

                        If CDbl(Tipo_Pessoa) = 1 Then

                            ' The 14 digits of the CNPJ, which the remittance padded to 15 with a zero.
                            Cpfcnpj = Mid(Cpfcnpj, 2, 14)
                            MaskCpfcnpj.Set(Cpfcnpj)
                            Cpfcnpj = MaskCpfcnpj.ToString

                        Else

                            ' An 11-digit CPF padded to 15 starts at position 5 of the field.
                            Cpfcnpj = Mid(Cpfcnpj, 5, 11)
                            MaskCPF.Set(Cpfcnpj)
                            Cpfcnpj = MaskCPF.ToString

                        End If

                        ' "I" maps to operation 1, and any other letter maps to 2, mirroring the
                        ' remittance.
                        If Mid(Layout, 2, 1) = "I" Then

                            Operacao = 1

                        Else

                            Operacao = 2

                        End If

                        ' The reason comes from columns 49–50 and the occurrence date from columns
                        ' 9–16, as placed by the remittance.
                        CodMotivo = Mid(Layout, 49, 2)
                        Data = Mid(Layout, 9, 8)

                        Valor = Mid(Layout, 424, 15)
                        ' The last two of the 15 digits become decimals. For example,
                        ' "000000000123450" becomes "0000000001234.50".
                        Valor = Mid(Valor, 1, 13) & "." & Mid(Valor, 14, 2)

                        Contrato = Mid(Layout, 439, 16)
                        ' Columns 534–593, which the remittance filled with blanks, provide the
                        ' description stored on the occurrence.
                        Motivo = Mid(Layout, 534, 60)
                        CpfcnpjParcial = Mid(Layout, 3, 6)

                        ' Only digits and the point are kept, so the value can go straight into
                        ' the SQL filter as a number.
                        Valor = New String(Valor.Where(Function(ch) Char.IsDigit(ch) OrElse ch = "."c).ToArray())
                        CodMotivo = New String(CodMotivo.Where(Function(ch) Char.IsDigit(ch)).ToArray())
                        ' Single quotes are doubled because these values are placed inside quoted
                        ' SQL literals.
                        Data = Replace(Data, "'", "''")
                        Contrato = Replace(Contrato, "'", "''")

                        ' The entity is found by its masked document, so the lookup depends on
                        ' TBL_ENTIDADES storing the same punctuation.
                        Cedente_Cupom = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "NR_CPFCNPJ = '" & Replace(Cpfcnpj, "'", "''") & "'", "")

                        If IsNumeric(Cedente_Cupom) = True Then

                            With tmp_dr_Pefin

                                If .State = 1 Then .Close()
                                st_Status.Text = "Aguarde... Pesquisando Ocorrências " : Application.DoEvents()

                                ' A numeric contract matches on NR_CONTRATO alone. Otherwise an
                                ' inclusion matches on entity, value and date, and an exclusion
                                ' matches on entity, operation and reason code.
                                If IsNumeric(Contrato) = True Then

                                    Sql = "SELECT * FROM DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS WHERE NR_CONTRATO ='" & Contrato & "'"

                                Else

                                    If CDbl(Operacao) = 1 Then

                                        Sql = "SELECT * FROM DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS WHERE CD_ENTIDADE  =" & Cedente_Cupom & " AND VL_OCORRENCIA = " & Valor & " AND DT_OCORRENCIA = CONVERT(DATETIME, '" & Data & "',102)"

                                    Else

                                        Sql = "SELECT * FROM DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS WHERE CD_ENTIDADE  =" & Cedente_Cupom & " AND NR_OPERACAO = " & Operacao & " AND CD_MOTIVO_BAIXA = " & CodMotivo

                                    End If

                                End If

                                ' An optimistic lock lets the fields below be changed and saved
                                ' through Update.
                                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                                Sql = String.Empty

                                ' Only a single match is updated. Zero or several matches change
                                ' nothing and add no node.
                                If .RecordCount = 1 Then

                                    Dim Descricao_Motivo As String

                                    st_Status.Text = "Aguarde... Atualizando Ocorrência " : Application.DoEvents()
                                    ' The description is the file's trimmed reason text when
                                    ' present. Otherwise it is a fixed text chosen by the
                                    ' operation.
                                    If Trim(Motivo) <> "" Then Descricao_Motivo = Trim(Motivo) Else If CDbl(Operacao) = 1 Then Descricao_Motivo = "OCORRENCIA CADASTRADA PEFIN" Else Descricao_Motivo = "OCORRENCIA BAIXADA PEFIN"

                                    .Fields("DS_ERROS_RETORNO").Value = Descricao_Motivo
                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                                    ' Saves the description, the user and the server time on the
                                    ' matched row.
                                    .Update()

                                    Tronco = TreeView.Nodes.Add("PEFIN - Ocorrência: " & .Fields("CD_PEFIN").Value & " CPF/CNPJ: " & Cpfcnpj & " - " & Descricao_Motivo)
                                    TreeView.SelectedNode = Tronco

                                End If

                            End With

                        Else

                            ' Lines whose document matches no entity are only listed in the tree.
                            Tronco = TreeView.Nodes.Add("PEFIN - Ocorrência: " & "CPF/CNPJ: " & Cpfcnpj & " - " & "NÃO ENCONTRADA OCORRÊNCIA NO MIVORIO EMPRESARIAL")
                            TreeView.SelectedNode = Tronco

                        End If

                    ElseIf Tipo_Registro = 9 Then

                        ' The first trailer line ends the import. Any lines after it are ignored.
                        Exit For

                    End If

                End If

            Next

            TreeView.Nodes.Add("")

            Tronco = TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.SelectedNode = Tronco

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick a .txt file, starting at C:\, and puts its full path in
    ''' txt_CaminhoRetorno for the import.
    ''' </summary>
    Private Sub btn_Retorno_Click(sender As Object, e As EventArgs) Handles btn_Retorno.Click
        Try

            Dim opd_BuscarArquivo As New OpenFileDialog
            Dim Arquivo As String

            opd_BuscarArquivo.Title = "Selecione o Documento"
            opd_BuscarArquivo.InitialDirectory = "C:\"
            opd_BuscarArquivo.Filter = "Documento (*.txt) |*.txt"

            If opd_BuscarArquivo.ShowDialog = DialogResult.OK Then

                Arquivo = opd_BuscarArquivo.FileName

                Dim FArquivo As New IO.FileInfo(Arquivo)
                txt_CaminhoRetorno.Text = FArquivo.FullName

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try
    End Sub

    Private Sub txt_Caminho_Arquivo_GotFocus(sender As Object, e As EventArgs) Handles txt_Caminho_Arquivo.GotFocus
        ' The output and return paths use the same focus hint pair as the other input boxes.
        Call ComFocus(txt_Caminho_Arquivo, "Caminho do Arquivo.", 1)
    End Sub

    Private Sub txt_Caminho_Arquivo_LostFocus(sender As Object, e As EventArgs) Handles txt_Caminho_Arquivo.LostFocus
        Call SemFocus(txt_Caminho_Arquivo, 1)
    End Sub

    Private Sub txt_CaminhoRetorno_GotFocus(sender As Object, e As EventArgs) Handles txt_CaminhoRetorno.GotFocus
        Call ComFocus(txt_CaminhoRetorno, "Caminho do Arquivo de Retorno.", 1)
    End Sub

    Private Sub txt_CaminhoRetorno_LostFocus(sender As Object, e As EventArgs) Handles txt_CaminhoRetorno.LostFocus
        Call SemFocus(txt_CaminhoRetorno, 1)
    End Sub
End Class
