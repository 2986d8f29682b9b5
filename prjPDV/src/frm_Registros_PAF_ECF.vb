' The form takes a date range and a choice between total and partial stock, and passes them to
' GeracaoRegistrosPaf. GeracaoRegistrosPaf writes a file, and the form shows its path and opens
' it. Choosing partial stock enlarges the form to show a grid panel, which Get_Estoque_Parcial
' fills from the material repository using the codes of the ticked grid rows. A product code is
' either looked up directly in the database or chosen through the material search form, and both
' routes then refresh the grid. A Ctrl+Shift+F12 shortcut runs the same generator with different
' flags, and each handler sends exceptions to Trata_Erros together with its method name.
Imports Mivorio.Empresarial.Entities.Materiais
Imports Mivorio.Empresarial.Repositorio.Materiais
Imports Mivorio.Empresarial.DBO
Imports System.Text

Public Class frm_Registros_PAF_ECF
    Private Ds_Pesquisa_Estoque As New DataSet
    Private Dt_Adapter_Estoque As OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Holds the list returned by the latest Get_Estoque_Parcial call and stays Nothing until
    ''' partial stock is first loaded; the grid is bound to a ToList copy of it.
    ''' </summary>
    Private _estoquesParciais As List(Of MaterialDadosEstoqueParcial)
    ''' <summary>
    ''' The repository is created once per form instance over the object that
    ''' RepositorioBaseEmpresarial.ObterInstancia returns.
    ''' </summary>
    Private ReadOnly _materiais As New MaterialRepositorio(RepositorioBaseEmpresarial.ObterInstancia)

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Gerar_Registros_PAF_ECF()
    End Sub

    ''' <summary>
    ''' Asks for confirmation, validates both dates, then hands generation to GeracaoRegistrosPaf.
    ''' Equal dates count as a valid range, so a range that starts and ends on the same day passes.
    ''' </summary>
    Public Sub Gerar_Registros_PAF_ECF()

        ' DefaultButton2 makes No the default button, so pressing Enter on the prompt cancels
        ' instead of starting generation.
        If MsgBox("Confirma geração do arquivo PAF?", MsgBoxStyle.Question Or
           MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
            Exit Sub
        End If

        Try
            If Not (IsDate(txt_DtInicial.Text)) Then
                MsgBox("A DATA INICIAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If Not (IsDate(txt_DtFinal.Text)) Then
                MsgBox("A DATA FINAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Both fields are converted with CDate so the comparison is by calendar value rather
            ' than by text order.
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                MsgBox("A DATA INICIAL NÃO PODE SER MAIOR QUE A DATA FINAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The dates go in as raw text. The fourth argument carries the partial-stock choice,
            ' and the shortcut at the end of the class passes False there and True as the last
            ' argument.
            Dim geracaoRegistros As New GeracaoRegistrosPaf(txt_DtInicial.Text, txt_DtFinal.Text, True, X_Estoque_Parcial.Checked, False)

            ' The path is shown and opened only when Gerar returns True; Process.Start opens the
            ' file with the shell's default handler for its type.
            If geracaoRegistros.Gerar Then
                MsgBox($"Arquivo gerado com sucesso.{vbCrLf}{vbCrLf}CAMINHO: {geracaoRegistros.ObterCaminhoArquivoRegistroPaf}", MsgBoxStyle.Information, My.Application.Info.Title)
                Process.Start(geracaoRegistros.ObterCaminhoArquivoRegistroPaf)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the file name from the PafEcf folder under the application directory,
    ''' Nr_Codigo_Nacional_ECF, the last 14 characters of Nr_Fabricacao and the final date with
    ''' slashes, colons and spaces removed, plus .txt. A final date typed as dd/mm/yyyy therefore
    ''' contributes eight digits. When no such file exists the method does nothing.
    ''' </summary>
    Private Sub Assina_Registros()

        Try

            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & Nr_Codigo_Nacional_ECF & Strings.Right(Nr_Fabricacao, 14) & Replace(Replace(Replace(txt_DtFinal.Text, "/", ""), ":", ""), " ", "") & ".txt") = True Then

                ' generateEAD receives a 256-character buffer as its output argument. A return of
                ' 0 shows an error message, but the file is opened afterwards either way.
                Dim sRet As String = Space(256)

                iRetorno = generateEAD(My.Application.Info.DirectoryPath & "\PafEcf\" & Nr_Codigo_Nacional_ECF & Strings.Right(Nr_Fabricacao, 14) & Replace(Replace(Replace(txt_DtFinal.Text, "/", ""), ":", ""), " ", "") & ".txt",
                                            Ds_Chave_Publica, Ds_Chave_Privada, sRet, 1)

                If iRetorno = 0 Then
                    MsgBox("ERRO DE EXECUÇÃO!", 64 + 0, "ATENÇÃO")
                End If

                Process.Start(My.Application.Info.DirectoryPath & "\PafEcf\" & Nr_Codigo_Nacional_ECF & Strings.Right(Nr_Fabricacao, 14) & Replace(Replace(Replace(txt_DtFinal.Text, "/", ""), ":", ""), " ", "") & ".txt")

            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Returns at once while partial stock is unchecked. Each ticked row's code is added with
    ''' AppendLine, and a semicolon goes before every code after the first. Ticked codes 12 and 34
    ''' therefore become 12, a line break, ;34 and another line break.
    ''' </summary>
    Private Sub Get_Estoque_Parcial()
        Try

            Dim codMateriais As New StringBuilder

            If X_Estoque_Parcial.Checked = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."

            For Each row As DataGridViewRow In dgv_Pesquisa.Rows

                If CBool(row.Cells("SelecionarLinhaGrid").Value) = True Then
                    codMateriais.AppendLine(If(codMateriais.ToString = "", "", ";") & $"{row.Cells("CodigoMaterial").Value}")
                End If

            Next

            ' The result replaces the grid's data source, so the grid then shows the repository
            ' rows instead of the rows that were ticked.
            _estoquesParciais = _materiais.RetornarDadosEstoqueParcial(Codigo_Usuario, codMateriais.ToString)

            dgv_Pesquisa.DataSource = _estoquesParciais.ToList()

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Registros_PAF_ECF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Type_Cast runs first, and both dates default to Dt_Servidor_Login. Checking total stock
    ''' fires its CheckedChanged handler, which collapses the form to the short layout. Turning off
    ''' AutoGenerateColumns keeps later bindings limited to the columns defined in the designer.
    ''' </summary>
    Private Sub frm_Registros_PAF_ECF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Type_Cast(Me)

            txt_DtInicial.Text = Dt_Servidor_Login
            txt_DtFinal.Text = Dt_Servidor_Login

            X_Estoque_Total.Checked = True

            dgv_Pesquisa.Columns("SelecionarLinhaGrid").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False

            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = $"{Me.Text} ({frm_Principal.mensagemPadraoPafNFCe})"
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Disposing the form closes it without generating anything.
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Call Dispose()
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(txt_DtInicial, "Data Inicial.", 1)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub

    ''' <summary>
    ''' Enter moves focus to the next control by sending a Tab. Every typed character is then
    ''' replaced with whatever Numeros returns for its code.
    ''' </summary>
    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        If e.KeyChar = CChar(ChrW(Keys.Enter)) Then SendKeys.Send("{TAB}")
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            ' Blank text skips validation, so an empty date leaves the field freely;
            ' Gerar_Registros_PAF_ECF reports it later.
            If Trim(txt_DtInicial.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtInicial, txt_DtInicial.Text)) Then
                    e.Cancel = True
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
                    ' Whenever an initial date is accepted, it is copied into the final field,
                    ' which resets the range to a single day.
                    txt_DtFinal.Text = txt_DtInicial.Text
                    If (CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text)) Then
                        MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        e.Cancel = True
                    End If
                End If
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(txt_DtFinal, "Data Final.", 1)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        If e.KeyChar = CChar(ChrW(Keys.Enter)) Then SendKeys.Send("{TAB}")
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If Trim(txt_DtFinal.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtFinal, txt_DtFinal.Text)) Then
                    e.Cancel = True
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                    ' IsDate guards the CDate call, so an empty or invalid initial field cannot
                    ' throw here.
                    If (IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text)) Then
                        MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        e.Cancel = True
                    End If
                End If
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' This handler runs on both check and uncheck. Get_Estoque_Parcial tests the box itself, so
    ''' the grid refresh is skipped on uncheck, but resizing to 647 by 517 and showing the panel
    ''' happen either way.
    ''' </summary>
    Private Sub X_Estoque_Parcial_CheckedChanged(sender As Object, e As EventArgs) Handles X_Estoque_Parcial.CheckedChanged
        Call Get_Estoque_Parcial()
        Me.Size = New System.Drawing.Size(647, 517)
        Me.pnl_Estoque.Visible = True
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Shrinks the form to 160 pixels high and hides the stock panel, the compact layout used by
    ''' total stock.
    ''' </summary>
    Private Sub X_Estoque_Total_CheckedChanged(sender As Object, e As EventArgs) Handles X_Estoque_Total.CheckedChanged
        Me.Size = New System.Drawing.Size(647, 160)
        Me.pnl_Estoque.Visible = False
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub txt_Produto_GotFocus(sender As Object, e As EventArgs) Handles txt_Produto.GotFocus
        Call ComFocus(txt_Produto, "Código do Produto.", 0)
    End Sub

    Private Sub txt_Produto_LostFocus(sender As Object, e As EventArgs) Handles txt_Produto.LostFocus
        Call SemFocus(txt_Produto, 1)
    End Sub

    ''' <summary>
    ''' The key stored in Cd_Campo_Pesq opens the same material search as the button.
    ''' </summary>
    Private Sub txt_Produto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Produto.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Produto_Click(sender, e)
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Produto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Produto.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Produto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Produto.Validating
        Try

            ' Text equal to txt_DescCampo is treated as no entry, and validation stops there.
            If txt_Produto.Text = txt_DescCampo Then Exit Sub
            ' There are three branches. A numeric code is queried directly, other non-empty text
            ' opens the search form, and empty text clears the error and refreshes the grid.
            If IsNumeric(txt_Produto.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Material."
                ' DoEvents lets the status text repaint before the blocking query runs.
                System.Windows.Forms.Application.DoEvents()

                Dim rst As New ADODB.Recordset
                Dim STR As String = ""

                With rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' The query matches active non-service materials whose branch field is null,
                    ' equals Codigo_Filial or holds it inside a semicolon list. With Codigo_Filial
                    ' 3, the values 3, 1;3;5, 1;3 and 3;5 all match, while 13 does not, because
                    ' each LIKE pattern needs a semicolon or string edge around the code.
                    STR = "SELECT DS_MATERIAL FROM DBO.SEL_MATERIAIS WHERE (X_SERVICO = 0) AND (CD_MATERIAL = " & txt_Produto.Text & ") AND (X_ATIVO = 1) AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rst, STR)
                    STR = String.Empty

                    ' The client-side cursor set above is what lets RecordCount give a real row
                    ' count here.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        ' Inside the With block, !DS_MATERIAL reads that field of the recordset's
                        ' current row.
                        lbl_Produto.Text = CStr(!DS_MATERIAL.Value)
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
                        Call Get_Estoque_Parcial()
                    End If

                    .Close()
                    rst = Nothing
                End With

            ElseIf txt_Produto.Text <> "" Then

                frm_Nome = Me.Name
                Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")

                ' After the search form closes, the grid refreshes only when the product field is
                ' still non-empty.
                If Trim(txt_Produto.Text) <> "" Then
                    Call Get_Estoque_Parcial()
                End If

            Else
                Call Get_Estoque_Parcial()
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Produto_Click(sender As Object, e As EventArgs) Handles btn_Produto.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
            Call Get_Estoque_Parcial()
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Registros_PAF_ECF_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' LIMPEZA DAS EVIDENCIAS DO PAF
            If e.Control And e.Shift And e.KeyCode = Keys.F12 Then
                If MessageBox.Show("Confirma a utilização da função de Testes Limpar Evidências?", "Title", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    AcionaAtalhoLimparEvidenciasPAF()
                End If
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the current date fields without the checks that Gerar_Registros_PAF_ECF applies. It
    ''' passes False for partial stock and True as the last flag, and it ignores Gerar's result,
    ''' showing no message and opening no file.
    ''' </summary>
    Private Sub AcionaAtalhoLimparEvidenciasPAF()
        Dim geracaoRegistros As New GeracaoRegistrosPaf(txt_DtInicial.Text, txt_DtFinal.Text, True, False, True)
        geracaoRegistros.Gerar()
    End Sub

End Class
