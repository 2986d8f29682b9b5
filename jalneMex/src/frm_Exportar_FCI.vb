' Lets the user choose a company, branch, date range, optional product filters and an output
' folder, and then writes a pipe-delimited FCI.txt file built from database views. Each code field
' looks up its description on Validating through the shared connection Variaveis.CnBanco. It shows
' the description in a label, or marks the field with the ErrorProvider. The lookup buttons set
' the shared frm_Nome before they open a search form. Execute clears the TreeView and calls
' Gerar_Arquivo_Produtos, which writes blocks 0, 5 and 9 in order and then adds result nodes.
' Double-clicking the generated-file node opens that file.
Imports ADODB
Imports System
Imports System.ComponentModel
Imports System.io
Imports System.Text

''' <summary>
''' Export form: a handler for each field, the lookups, the file writer and the TreeView that lists
''' the result of the last run.
''' </summary>
Public Class frm_Exportar_FCI

    ''' <summary>
    ''' Fills txt_Caminho_Arquivo from the folder browser. Gerar_Arquivo_Produtos later reads that
    ''' text as the output folder.
    ''' </summary>
    Private Sub btn_PesqArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PesqArquivo.Click
        Try

            ' The path is taken only when a folder is confirmed. After Cancel, the current path
            ' stays as it is.
            If fdb_DestinoArquivo.ShowDialog() = DialogResult.OK Then
                txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString
            End If
        Catch excecao As Exception
            ' Every handler in this form reports errors this way: the exception message, then the
            ' name of the failing method, tagged with this form's name.
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form when the configured exit key is pressed. btn_Sair reaches this same path by
    ''' sending that key.
    ''' </summary>
    Private Sub frm_Exportar_FCI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            ' e.Shift is a Boolean compared with 0, so the form closes only when the exit key is
            ' pressed without Shift held.
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Enter_Tab gets every key typed on the form, so Enter handling lives in one shared place and
    ''' not in each field.
    ''' </summary>
    Private Sub frm_Exportar_FCI_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up tab order, images and saved settings, then fills the defaults: output folder,
    ''' current company and branch, and the period shown on the main form.
    ''' </summary>
    Private Sub frm_Exportar_FCI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tof As New nMivorio.TabOrder.TabOrderManager(Me)

        Try
            ' AcrossFirst orders the tab stops from the control positions, so moving a control on
            ' the form changes the tab sequence.
            tof.SetTabOrder(nMivorio.TabOrder.TabOrderManager.TabScheme.AcrossFirst)

            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)

            ' Default output folder. Gerar_Arquivo_Produtos creates it if it does not exist.
            txt_Caminho_Arquivo.Text = "C:\Exp"

            txt_Empresa.Text = Codigo_Empresa
            txt_Filial.Text = Codigo_Filial

            ' The description lookups run only for numeric codes, because each code is pasted into
            ' SQL as a bare number.
            If IsNumeric(txt_Empresa.Text) Then
                lbl_Empresa.Text = Busca_Campo_Tabela(Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & txt_Empresa.Text, "")

                ' The branch is looked up only after the company code is known to be numeric,
                ' because the branch query filters on both codes.
                If IsNumeric(txt_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text, "")
                End If
            End If

            ' The first ten characters of the main form's period label become the start date.
            txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
            ' Text from the 14th character on becomes the end date, so the label is expected to
            ' hold the start date, three more characters, and then the end date.
            txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)

        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Puts icons from img_Menus on the toolbar buttons by fixed index. An index that is out of
    ''' range ends up in the Catch and shows a message box.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = img_Menus
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one export. Nodes are cleared first so the TreeView shows only the result of this run.
    ''' </summary>
    Private Sub btn_Executar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Executar.Click
        TreeView.Nodes.Clear()
        Gerar_Arquivo_Produtos()

        ' Highlights the node whose text starts with the 16-character prefix "Arquivo Gerado: ".
        ' That node is added by Gerar_Arquivo_Produtos and opened by TreeView_DoubleClick.
        For i As Integer = 0 To TreeView.Nodes.Count - 1
            If Mid(TreeView.Nodes(i).Text, 1, 16) = "Arquivo Gerado: " Then
                TreeView.Nodes(i).BackColor = Color.Lavender
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the generated file when its node is double-clicked. Other nodes do nothing.
    ''' </summary>
    Private Sub TreeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView.DoubleClick
        If TreeView.SelectedNode Is Nothing Then Exit Sub

        If Mid(TreeView.Nodes(TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then
            ' Split on the prefix leaves the full path at index 1. Process.Start opens it with the
            ' program that Windows associates with .txt files.
            System.Diagnostics.Process.Start(Split(TreeView.Nodes(TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")(1))
        End If
    End Sub

    ''' <summary>
    ''' Sends the exit key as a keystroke so that closing goes through frm_Exportar_FCI_KeyDown,
    ''' like pressing the key.
    ''' </summary>
    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' Busca_Descricao_Tecla gives the key name that SendKeys expects inside braces.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' ComFocus and SemFocus are called in pairs on focus change for each field. The text passed in
    ''' is the hint for this field.
    ''' </summary>
    Private Sub txt_DtInicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' The character returned by Numeros replaces the typed one, so Numeros decides which keys
        ' reach the date field.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Checks the start date and fills the end date from it when the end date is not yet a date.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            ' An empty field shows the required-date error but does not set e.Cancel, so focus can
            ' still leave.
            If txt_DtInicial.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatório.")
            ElseIf Trim(txt_DtInicial.Text) <> "" Then

                ' When Format_Data rejects the text, e.Cancel keeps focus here until the date is
                ' corrected.
                If Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' Example: start 05/03 with an empty end date gives end 05/03, a one-day range, so
                ' the export always has both ends.
                If Not IsDate(txt_DtFinal.Text) Then
                    txt_DtFinal.Text = txt_DtInicial.Text
                End If
            Else
                ' Reached only when the text is made of spaces. It clears the end date.
                txt_DtFinal.Text = ""
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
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
    ''' Mirror of txt_DtInicial_Validating: it checks the end date and copies it into the start date
    ''' when the start date is not a date.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If txt_DtFinal.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatório.")
            ElseIf Trim(txt_DtFinal.Text) <> "" Then

                If Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' Keeps the pair complete in either order of entry. Whichever date is typed first
                ' also fills the other one.
                If Not IsDate(txt_DtInicial.Text) Then
                    txt_DtInicial.Text = txt_DtFinal.Text
                End If
            Else
                txt_DtFinal.Text = ""
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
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
    ''' The search key set in Variaveis.Cd_Campo_Pesq opens the same lookup as the company button.
    ''' </summary>
    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Empresa_Click(sender, e)
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the company description for a numeric code. An unknown code keeps focus in the
    ''' field. A non-numeric code clears the label and shows the required error without cancelling.
    ''' </summary>
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            ' When the text equals txt_DescCampo, the lookup is skipped entirely.
            If txt_Empresa.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Empresa.Text) Then

                ' DoEvents repaints the status bar before the query blocks the UI thread.
                st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                Dim Rst As New Recordset
                Dim Sql As String

                Rst.ActiveConnection = Variaveis.CnBanco
                ' The client-side cursor makes RecordCount return the real number of rows, and the
                ' branch test below relies on that count.
                Rst.CursorLocation = CursorLocationEnum.adUseClient


                Sql = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text

                ' Opened read-only (lock type 1). The query text is discarded at once because only
                ' the recordset is needed.
                Rst.Open(Sql, , 2, 1)
                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                    ' Cancelling Validating keeps focus in the field while the code matches no
                    ' company.
                    e.Cancel = True
                Else
                    lbl_Empresa.Text = Rst.Fields("DS_EMPRESA").Value
                    ' An empty message clears any error icon left from an earlier failed check.
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "")
                End If

                Rst.Close()
                Rst = Nothing
            Else
                lbl_Empresa.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
                Exit Sub
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sets frm_Nome to this form's name before opening the company search, so the shared search
    ''' form can tell which form called it.
    ''' </summary>
    Private Sub btn_Empresa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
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
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Filial_Click(sender, e)
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Branch lookup. Unlike company, an empty field is caught first and gets its own required
    ''' error. The query also filters by the company code in txt_Empresa.
    ''' </summary>
    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            If txt_Filial.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                Exit Sub
            ElseIf txt_Filial.Text = txt_DescCampo Then
                Exit Sub
            Else

                If IsNumeric(txt_Filial.Text) Then

                    st_Status.Text = "Aguarde... Pesquisando Filial."
                    Application.DoEvents()

                    Dim Rst As New Recordset
                    Dim Sql As String

                    Rst.ActiveConnection = Variaveis.CnBanco
                    Rst.CursorLocation = CursorLocationEnum.adUseClient

                    ' The company code is pasted as typed. The branch description comes from the
                    ' row matching both codes.
                    Sql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text

                    Rst.Open(Sql, , 2, 1)
                    Sql = String.Empty

                    If Rst.RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                        ' e.Cancel keeps focus on the branch field while the company and branch
                        ' pair has no row.
                        e.Cancel = True
                    Else
                        lbl_Filial.Text = Rst.Fields("DS_FILIAL").Value
                        Call Provider_Erro(ErrorProvider, txt_Filial, "")
                    End If

                    Rst.Close()
                    Rst = Nothing
                Else
                    lbl_Filial.Text = ""
                    Call Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                    Exit Sub
                End If
            End If

        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Filial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Filial.Click
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Product filter is optional. Leaving it empty exports every product that passes the other
    ''' filters.
    ''' </summary>
    Private Sub txt_Produto_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Produto.GotFocus
        Call Procedures.ComFocus(txt_Produto, "Código do Produto.", 0)
    End Sub

    Private Sub txt_Produto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Produto.LostFocus
        Call Procedures.SemFocus(txt_Produto, 1)
    End Sub

    Private Sub txt_Produto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Produto.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Produto_Click(sender, e)
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Produto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Produto.KeyPress
        ' Product, subgroup and group keys go through NumerosP, while company, branch, dates and
        ' brand use Numeros.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' An unknown product code cancels. Non-numeric text just clears the label and the error,
    ''' because the product filter is not required.
    ''' </summary>
    Private Sub txt_Produto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Produto.Validating
        Try
            If txt_Produto.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Produto.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Produto."

                Application.DoEvents()

                Dim Rst As New Recordset
                Dim Sql As String

                Rst.ActiveConnection = Variaveis.CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT DS_MATERIAL FROM DBO.SEL_MATERIAIS WHERE CD_MATERIAL = " & txt_Produto.Text

                Rst.Open(Sql, , 2, 1)
                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Produto, "Nenhum Produto com este Código.")
                    e.Cancel = True
                Else
                    lbl_Produto.Text = Rst.Fields("DS_MATERIAL").Value
                    Call Provider_Erro(ErrorProvider, txt_Produto, "")
                End If

                Rst.Close()
                Rst = Nothing
            Else
                lbl_Produto.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Produto, "")
                Exit Sub
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the materials search. frm_Nome tells the search form which screen to return the chosen
    ''' code to.
    ''' </summary>
    Private Sub btn_Produto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Produto.Click
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais", False)
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_SubGrupo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubGrupo.GotFocus
        Call Procedures.ComFocus(txt_SubGrupo, "Código do Sub-Grupo.", 1)
    End Sub

    Private Sub txt_SubGrupo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubGrupo.LostFocus
        Call Procedures.SemFocus(txt_SubGrupo, 1)
    End Sub

    Private Sub txt_SubGrupo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_SubGrupo.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SubGrupo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SubGrupo.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_SubGrupo_Click(sender, e)
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the product lookup, against TBL_MATERIAIS_SUBGRUPO. A non-numeric text
    ''' clears the label and any error without cancelling.
    ''' </summary>
    Private Sub txt_SubGrupo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SubGrupo.Validating
        Try
            If txt_SubGrupo.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_SubGrupo.Text) Then

                st_Status.Text = "Aguarde... Pesquisando SubGrupo."
                Application.DoEvents()

                Dim Rst As New Recordset
                Dim Sql As String

                Rst.ActiveConnection = Variaveis.CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient


                ' Validation accepts a single numeric code. The export itself accepts a semicolon
                ' list through Lista_Codigos.
                Sql = "SELECT CD_SUBGRUPO, DS_SUBGRUPO FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = " & txt_SubGrupo.Text

                Rst.Open(Sql, , 2, 1)
                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_SubGrupo, "Nenhum Sub-Grupo com este Código.")
                    e.Cancel = True
                Else
                    lbl_SubGrupo.Text = Rst.Fields("DS_SUBGRUPO").Value
                    Call Provider_Erro(ErrorProvider, txt_SubGrupo, "")
                End If

                Rst.Close()
                Rst = Nothing
            Else
                lbl_SubGrupo.Text = ""
                Call Provider_Erro(ErrorProvider, txt_SubGrupo, "")
                Exit Sub
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the subgroup search for this form.
    ''' </summary>
    Private Sub btn_SubGrupo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_SubGrupo.Click
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqMateriais_SubGrupo, "frm_Materiais_SubGrupo", False)
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes a semicolon list of codes. Each piece is trimmed and passed through CLng, so "
    ''' 12; 007" becomes "12;7".
    ''' </summary>
    Private Function Lista_Codigos(ByVal Texto As String) As String
        Dim Codigos As New List(Of String)
        For Each Codigo As String In Split(Texto, ";")
            ' A piece that is not numeric, or empty as with a trailing ";", makes CLng throw. In
            ' the export that exception ends up in the outer Catch.
            Codigos.Add(CLng(Trim(Codigo)).ToString)
        Next
        ' The callers replace ";" with " OR CD_x = ", turning "12;7" into "(CD_SUBGRUPO = 12 OR
        ' CD_SUBGRUPO = 7)".
        Return Join(Codigos.ToArray, ";")
    End Function

    ''' <summary>
    ''' Writes FCI.txt in three blocks: block 0 (0000, 0001, 0010, 0990), block 5 (5001, one 5020
    ''' per product, 5990) and block 9 (9001, three 9900, 9990, 9999). The counts in 0990, 5990,
    ''' 9900, 9990 and 9999 are computed as the lines are written.
    ''' </summary>
    Private Sub Gerar_Arquivo_Produtos()
        Dim Nm_Arquivo As String = "FCI"
        ' Every run targets the same file name in the chosen folder, so a new export replaces the
        ' previous one.
        Dim Caminho As String = txt_Caminho_Arquivo.Text & "\" & Nm_Arquivo & ".txt"

        Dim oWrite As System.IO.StreamWriter = Nothing

        Try
            ' CreateDirectory also creates any missing parent folders, so a nested path such as
            ' C:\Exp\A\B works.
            If Not IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then
                IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If

            ' Opening with append False empties any existing FCI.txt at once, before any query runs.
            ' Encoding.UTF8 makes the writer put a byte-order mark at the start. An error while
            ' creating the folder or opening the writer is reported and ends the export.
            oWrite = New System.IO.StreamWriter(Caminho, False, System.Text.Encoding.UTF8)
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            ' With no writer there is nothing to write, so the export stops before any query runs.
            Exit Sub
        End Try

        ' Rst_1 reads the product rows and rst_Count reads the company row. Both are declared
        ' outside the Try so the Catch can close them.
        Dim Rst_1 = New Recordset
        Dim rst_Count = New Recordset

        Try

            Dim Sql As String

            ' Block 0 always has four lines when it is written: 0000, 0001, 0010 and 0990.
            Dim TotLinhas As Integer = 4
            ' Stays 0 when the company query finds no row. The block 9 counts test it to know
            ' whether blocks 0 and 5 were written.
            Dim TotLinhas_5020 As Integer = 0

            '0000|CNPJ|NOME|1.0
            '0001|Texto em caracteres UTF-8: (dígrafo BR)'ção'
            '(dígrafo espanhol-enhe)'ñ',(trema)'Ü', (ordinais)'ªº', (ligamento s+z alemão)'ß'. 
            '0010|CNPJ|NOME|IE|ENDERECO|CEP|CIDADE|UF
            '0990|3
            '5001
            '5020|DESCRICAO|NCM|CODIGO|CODIGO DE BARRAS|UNIDADE|VALOR|PARCELA IMPORTADA|COEFICIENTE
            '5990|3
            '9001
            '9900|5020|3
            '9900|9900|9
            '9990|13
            '9999|20

            Rst_1.ActiveConnection = Variaveis.CnBanco
            Rst_1.CursorLocation = CursorLocationEnum.adUseClient

            rst_Count.ActiveConnection = Variaveis.CnBanco
            rst_Count.CursorLocation = CursorLocationEnum.adUseClient

            '================================================================================================================================================
            Dim sWhere_5020 As String = "(CD_MATERIAL >0)"

            ' Each optional filter is added with AND, and a list inside one filter is joined with
            ' OR. Empty filters leave only CD_MATERIAL > 0 plus the date range.
            If Trim(txt_SubGrupo.Text) <> "" Then sWhere_5020 = sWhere_5020 & " AND (CD_SUBGRUPO = " & Replace(Lista_Codigos(txt_SubGrupo.Text), ";", " OR CD_SUBGRUPO = ") & ")"
            If Trim(txt_Grupo.Text) <> "" Then sWhere_5020 = sWhere_5020 & " AND (CD_GRUPO = " & Replace(Lista_Codigos(txt_Grupo.Text), ";", " OR CD_GRUPO = ") & ")"
            If Trim(txt_Marca.Text) <> "" Then sWhere_5020 = sWhere_5020 & " AND (CD_MARCA = " & Replace(Lista_Codigos(txt_Marca.Text), ";", " OR CD_MARCA = ") & ")"
            ' The product filter takes a single code and is skipped when the text is not numeric.
            If IsNumeric(txt_Produto.Text) Then sWhere_5020 = sWhere_5020 & " AND (CD_MATERIAL = " & txt_Produto.Text & ") "

            Dim sWhere_Data As String = String.Empty
            ' The start date begins at 00:00 and the end date runs up to the start of the next day,
            ' so both whole days are included. The dates are written year first, so the SQL text
            ' does not depend on the screen's date order.
            sWhere_Data = " AND (DT_ATUALIZACAO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text & " 00:00"), "yyyy-MM-dd HH:mm") & "', 102) ) AND "
            sWhere_Data = sWhere_Data & " (DT_ATUALIZACAO < CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text).AddDays(1), "yyyy-MM-dd HH:mm") & "', 102) )"

            ' The date range applies to the product view only. The company query filters by branch
            ' alone.
            sWhere_5020 = sWhere_5020 & sWhere_Data

            '================================================================================================================================================

            With rst_Count
                ' CLng makes a non-numeric branch code throw, and the Catch then closes the file
                ' that is already open.
                Sql = "SELECT * FROM DBO.SEL_EXPORTAR_FCI_REGISTRO_0000 WHERE CD_FILIAL = " & CLng(txt_Filial.Text)
                Call Abrir_RecordSet(rst_Count, Sql)

                ' With no row for the branch, blocks 0 and 5 are skipped and the file holds only
                ' block 9, with zero counts.
                If .RecordCount > 0 Then
                    oWrite.Write("0000")
                    oWrite.Write("|")
                    ' Removes ".", "/" and "-" from the registration number, so 12.345.678/0001-90
                    ' is written as 12345678000190.
                    oWrite.Write(Replace(Replace(Replace(.Fields("NR_CPFCNPJ").Value, ".", ""), "/", ""), "-", ""))
                    oWrite.Write("|")
                    oWrite.Write(.Fields("DS_FANTASIA").Value)
                    oWrite.Write("|")
                    oWrite.Write("1.0")
                    oWrite.WriteLine()

                    oWrite.Write("0001")
                    oWrite.Write("|")
                    ' The fixed 0001 line contains accented and special characters. With the UTF-8
                    ' writer, these are written as multi-byte sequences.
                    oWrite.Write("Texto em caracteres UTF-8: (dígrafo BR)'ção',(dígrafo espanhol-enhe)'ñ',(trema)'Ü',(ordinais)'ªº',(ligamento s+z alemão)'ß'.")
                    oWrite.WriteLine()

                    oWrite.Write("0010")
                    oWrite.Write("|")
                    oWrite.Write(Replace(Replace(Replace(.Fields("NR_CPFCNPJ").Value, ".", ""), "/", ""), "-", ""))
                    oWrite.Write("|")
                    oWrite.Write(.Fields("DS_FANTASIA").Value)
                    oWrite.Write("|")
                    ' The state registration is cleaned of the same three separators as the
                    ' registration number.
                    oWrite.Write(Replace(Replace(Replace(.Fields("NR_IE").Value, ".", ""), "/", ""), "-", ""))
                    oWrite.Write("|")
                    ' Street and house number share one field, joined by " - ".
                    oWrite.Write(.Fields("DS_ENDERECO").Value & " - " & .Fields("NR_NUMERO").Value)
                    oWrite.Write("|")
                    ' Only the hyphen is removed from the postal code.
                    oWrite.Write(Replace(.Fields("NR_CEP").Value, "-", ""))
                    oWrite.Write("|")
                    oWrite.Write(.Fields("DS_CIDADE").Value)
                    oWrite.Write("|")
                    oWrite.Write(.Fields("DS_UF").Value)

                    oWrite.WriteLine()

                    oWrite.Write("0990")
                    oWrite.Write("|")
                    ' 0990 closes block 0 with its line count, which is always 4 here.
                    oWrite.Write(TotLinhas)

                    oWrite.WriteLine()

                    oWrite.Write("5001")
                    oWrite.WriteLine()

                    With Rst_1
                        ' ORDER BY CD_MATERIAL writes the 5020 lines in product-code order.
                        Sql = "SELECT *  FROM DBO.SEL_EXPORTAR_FCI_REGISTRO_5020 where " & sWhere_5020 & " ORDER BY CD_MATERIAL"
                        Call Abrir_RecordSet(Rst_1, Sql)

                        ' The 5001 and 5990 lines are counted with the products, so 3 products
                        ' give 5 and none gives 2.
                        TotLinhas_5020 = .RecordCount + 2

                        If TotLinhas_5020 > 0 Then

                            ' An empty result writes no 5020 lines. The block still gets its 5001
                            ' and 5990 lines.
                            Do While Not .EOF
                                oWrite.Write("5020")
                                oWrite.Write("|")
                                oWrite.Write(.Fields("DS_MATERIAL").Value)
                                oWrite.Write("|")
                                oWrite.Write(.Fields("CD_NCM").Value)
                                oWrite.Write("|")
                                oWrite.Write(.Fields("CD_MATERIAL").Value)
                                oWrite.Write("|")
                                oWrite.Write(.Fields("CD_CODBARRA").Value)
                                oWrite.Write("|")
                                oWrite.Write(.Fields("DS_UNIDADE_FCI").Value)
                                oWrite.Write("|")
                                ' Each amount is formatted with two decimals, so 12.345 is written
                                ' as 12.35. The decimal separator comes from the current culture,
                                ' and a null value makes CDbl throw.
                                oWrite.Write(Format(CDbl(.Fields("VL_VENDA").Value), "0.00"))
                                oWrite.Write("|")
                                oWrite.Write(Format(CDbl(.Fields("VL_PARCELA_IMPORTADA").Value), "0.00"))
                                oWrite.Write("|")
                                oWrite.Write(Format(CDbl(.Fields("PR_COEFICIENTE").Value), "0.00"))
                                oWrite.WriteLine()

                                .MoveNext()
                            Loop
                        End If
                    End With

                    ' 5990 reports the block 5 count, including its own line and the 5001 line.
                    oWrite.Write("5990")
                    oWrite.Write("|")
                    oWrite.Write(TotLinhas_5020)
                    oWrite.WriteLine()
                End If
            End With

            ' Block 9 is written whether or not blocks 0 and 5 were.
            oWrite.Write("9001")
            oWrite.WriteLine()

            oWrite.Write("9900")
            oWrite.Write("|")
            oWrite.Write("0000")
            oWrite.Write("|")
            ' One 0000 line and one 0010 line are written when block 0 is written.
            oWrite.Write(If(TotLinhas_5020 > 0, 1, 0))
            oWrite.WriteLine()

            oWrite.Write("9900")
            oWrite.Write("|")
            oWrite.Write("0010")
            oWrite.Write("|")
            oWrite.Write(If(TotLinhas_5020 > 0, 1, 0))
            oWrite.WriteLine()

            oWrite.Write("9900")
            oWrite.Write("|")
            oWrite.Write("5020")
            oWrite.Write("|")
            ' Subtracting the two frame lines leaves the number of 5020 lines, for example 5 - 2 =
            ' 3.
            oWrite.Write(If(TotLinhas_5020 > 0, TotLinhas_5020 - 2, 0))
            oWrite.WriteLine()

            oWrite.Write("9990")
            oWrite.Write("|")
            ' The five lines of block 9 before 9999: 9001, three 9900 lines and this 9990.
            oWrite.Write(5)
            oWrite.WriteLine()

            oWrite.Write("9999")
            oWrite.Write("|")
            ' Whole file: 4 (block 0) + TotLinhas_5020 (block 5) + 6 (the five block-9 lines and
            ' this 9999). With 3 products that is 4 + 5 + 6 = 15. Without blocks 0 and 5 it is 6.
            oWrite.Write(If(TotLinhas_5020 > 0, TotLinhas + TotLinhas_5020, 0) + 6)
            oWrite.WriteLine()

            ' The four nodes are the run's report. btn_Executar later colours the second node, and
            ' double-clicking it opens the file.
            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & Nm_Arquivo & ".txt")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            Nm_Arquivo = String.Empty
            Caminho = String.Empty

            ' Closing flushes the buffered text to disk. Before this point the file may be
            ' incomplete.
            oWrite.Close()

            ' State 1 is adStateOpen, so only recordsets that were actually opened are closed.
            If Rst_1.State = 1 Then Rst_1.Close()
            Rst_1 = Nothing
            If rst_Count.State = 1 Then rst_Count.Close()

            Sql = String.Empty
            sWhere_5020 = String.Empty

            ' Resets the progress bar, loading indicator and status left by earlier steps, with
            ' DoEvents so they repaint at once.
            ProgressBar.Visible = False
            Call Loading_Fim()
            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch excecao As Exception
            ' The writer is closed here as well, so the file keeps what was written before the
            ' error and is not left locked.
            oWrite.Close()
            ' The Nothing check is needed because the normal path already sets Rst_1 to Nothing
            ' after closing it.
            If Rst_1 IsNot Nothing AndAlso Rst_1.State = 1 Then Rst_1.Close()
            If rst_Count.State = 1 Then rst_Count.Close()
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the group search. frm_Nome is set first, as for the other lookups.
    ''' </summary>
    Private Sub Btn_Grupo_Click(sender As Object, e As EventArgs) Handles btn_Grupo.Click
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqMateriais_Grupo, "frm_Materiais", False)
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Grupo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Grupo.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Grupo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Grupo.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call Btn_Grupo_Click(sender, e)
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Group lookup with the same pattern as subgroup, against TBL_MATERIAIS_GRUPO. A non-numeric
    ''' text clears the label and any error without cancelling.
    ''' </summary>
    Private Sub txt_Grupo_Validating(sender As Object, e As CancelEventArgs) Handles txt_Grupo.Validating
        Try
            If txt_Grupo.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Grupo.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Grupo."
                Application.DoEvents()

                Dim Rst As New Recordset
                Dim Sql As String

                Rst.ActiveConnection = Variaveis.CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient


                Sql = "SELECT CD_GRUPO, DS_GRUPO FROM DBO.TBL_MATERIAIS_GRUPO WHERE CD_GRUPO = " & txt_Grupo.Text

                Rst.Open(Sql, , 2, 1)
                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Grupo, "Nenhum Sub-Grupo com este Código.")
                    e.Cancel = True
                Else
                    lbl_Grupo.Text = Rst.Fields("DS_GRUPO").Value
                    Call Provider_Erro(ErrorProvider, txt_Grupo, "")
                End If

                Rst.Close()
                Rst = Nothing
            Else
                lbl_Grupo.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Grupo, "")
                Exit Sub
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub


    Private Sub txt_Marca_GotFocus(sender As Object, e As EventArgs) Handles txt_Marca.GotFocus
        Call Procedures.ComFocus(txt_Marca, "Código da Marca.", 0)
    End Sub

    Private Sub txt_Marca_LostFocus(sender As Object, e As EventArgs) Handles txt_Marca.LostFocus
        Call Procedures.SemFocus(txt_Marca, 1)
    End Sub

    Private Sub txt_Marca_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Marca.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Marca_Click(sender, e)
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Marca_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Marca.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Brand lookup: an unknown code cancels, and non-numeric text clears the label and the error,
    ''' because the brand filter is optional.
    ''' </summary>
    Private Sub txt_Marca_Validating(sender As Object, e As CancelEventArgs) Handles txt_Marca.Validating
        Try
            If txt_Marca.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Marca.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Marca."
                Application.DoEvents()

                Dim Rst As New Recordset
                Dim Sql As String

                Rst.ActiveConnection = Variaveis.CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                ' Only DS_MARCA is selected, because the label is the only thing filled from the
                ' result.
                Sql = "SELECT DS_MARCA FROM DBO.TBL_MATERIAIS_MARCA WHERE CD_MARCA = " & txt_Marca.Text

                Rst.Open(Sql, , 2, 1)
                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Marca, "Nenhuma Marca com este Código.")
                    e.Cancel = True
                Else
                    lbl_Marca.Text = Rst.Fields("DS_MARCA").Value
                    Call Provider_Erro(ErrorProvider, txt_Marca, "")
                End If

                Rst.Close()
                Rst = Nothing
            Else
                lbl_Marca.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Marca, "")
                Exit Sub
            End If
        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Brand search goes through the general frm_PesqPadrao form, not a search form of its own.
    ''' </summary>
    Private Sub btn_Marca_Click(sender As Object, e As EventArgs) Handles btn_Marca.Click
        Try
            ' Unlike the other lookups, frm_Nome gets the "_Marcas" suffix. This is the value the
            ' general search form receives from this screen.
            frm_Nome = Me.Name & "_Marcas"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Materiais_Marca", False)

        Catch excecao As Exception
            Trata_Erros(excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class
