' Drives the export screen: it takes a destination folder, company and branch codes and a date
' range, then starts Gera_Arquivo_Sintegra and shows its results in a TreeView. Load fills
' defaults from shared values and the main form's period, looks up the company and branch names,
' and sets the toolbar images. The Validating handlers keep the two dates together, so that
' filling one valid date copies it into the other when that one is not a valid date. Keyboard
' shortcuts and the Sair button go through the same KeyDown handler, and double-clicking a
' highlighted result node opens the generated file.
Imports System.IO

Partial Public Class frm_Exportar_Sintegra
    Inherits System.Windows.Forms.Form

#Region " btn_PesqArquivo_Click "
    ''' <summary>
    ''' The text box changes only when the dialog returns OK, so cancelling keeps the earlier path,
    ''' such as the C:\Exp default set in Load.
    ''' </summary>
    Private Sub btn_PesqArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PesqArquivo.Click
        Try
            If Me.fdb_DestinoArquivo.ShowDialog() = DialogResult.OK Then Me.txt_Caminho_Arquivo.Text = Me.fdb_DestinoArquivo.SelectedPath.ToString
        Catch ex As Exception
            ' Every handler reports errors the same way: the exception message plus the name of
            ' the running method, passed with the form name to Trata_Erros.
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region " frm_Exportar_Sintegra_KeyDown "
    Private Sub frm_Exportar_Sintegra_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Only an unshifted key counts: Cd_Sair closes the form and Cd_Imprimir runs the
            ' export exactly as the Executar button does.
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If

            If e.KeyCode = Cd_Imprimir And e.Shift = False Then
                e.Handled = False
                ' The KeyEventArgs is passed on as plain EventArgs, which btn_Executar_Click
                ' accepts without using it.
                Call btn_Executar_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region " frm_Exportar_Sintegra_KeyPress "
    Private Sub frm_Exportar_Sintegra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Enter_Tab receives the whole form along with the key press, so it can act on
            ' whichever control has focus.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region " frm_Exportar_Sintegra_Load "
    Private Sub frm_Exportar_Sintegra_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Images and saved form settings are applied before the fields get their defaults.
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)

            Me.txt_Caminho_Arquivo.Text = "C:\Exp"
            Me.txt_Empresa.Text = Codigo_Empresa
            Me.txt_Filial.Text = Codigo_Filial

            ' The IsNumeric checks keep non-numeric text out of the filter condition that is built
            ' by concatenation. The branch lookup runs only inside the company check because its
            ' filter needs both codes.
            If IsNumeric(Me.txt_Empresa.Text) Then
                Me.lbl_Empresa.Text = Busca_Campo_Tabela(Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & Me.txt_Empresa.Text, "")

                If IsNumeric(Me.txt_Filial.Text) Then
                    Me.lbl_Filial.Text = Busca_Campo_Tabela(Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Me.txt_Filial.Text & " AND CD_EMPRESA = " & Me.txt_Empresa.Text, "")
                End If
            End If

            ' The main form's period text holds a start date in characters 1 to 10 and an end date
            ' from character 14 onward; characters 11 to 13 are the separator that gets skipped.
            ' Mid returns whatever is left if the text is shorter.
            Me.txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
            Me.txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region " Carrega_Imagens "
    Private Sub Carrega_Imagens()
        Try
            ' The toolbar needs the ImageList assigned, and the buttons take fixed positions 7, 20
            ' and 9 from it. A failure here shows a message box instead of going through
            ' Trata_Erros.
            Me.bar_Menu.ImageList = img_Menus
            Me.btn_Ajuda.Image = img_Menus.Images.Item(7)
            Me.btn_Executar.Image = img_Menus.Images.Item(20)
            Me.btn_Sair.Image = img_Menus.Images.Item(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub
#End Region

#Region " btn_Executar_Click "
    Private Sub btn_Executar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Executar.Click
        ' Clearing first means that the loop below only sees top-level nodes added during this
        ' generation run.
        Me.TreeView.Nodes.Clear()

        Call Gera_Arquivo_Sintegra()

        For i As Integer = 0 To Me.TreeView.Nodes.Count - 1

            ' "Arquivo Gerado: " is exactly 16 characters, so the first 16 characters of a node's
            ' text are compared to mark file result nodes.
            If Mid(Me.TreeView.Nodes.Item(i).Text, 1, 16) = "Arquivo Gerado: " Then
                Me.TreeView.Nodes.Item(i).BackColor = Color.Lavender
            End If

        Next
    End Sub
#End Region

#Region " TreeView_DoubleClick "
    Private Sub TreeView_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeView.DoubleClick
        ' With nothing selected, SelectedNode is Nothing and its Index would fail, so the handler
        ' exits.
        If Me.TreeView.SelectedNode Is Nothing Then Exit Sub

        ' SelectedNode.Index is used to look up the top-level Nodes collection, so this match only
        ' works for top-level nodes.
        If Mid(Me.TreeView.Nodes.Item(Me.TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then

            ' Splitting on the prefix gives an empty first element and the path second. For
            ' example, "Arquivo Gerado: C:\Exp\a.txt" gives ("", "C:\Exp\a.txt").
            Dim ArraySplit As String() = Split(Me.TreeView.Nodes.Item(Me.TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")
            Dim ST_Arq As String = ArraySplit(1)

            ' The file is opened with its associated program only if it still exists on disk.
            If File.Exists(ST_Arq) Then
                System.Diagnostics.Process.Start(ST_Arq)
            End If
        End If
    End Sub
#End Region

#Region " btn_Sair_Click "
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' Sending the Cd_Sair key rather than calling Close sends the button through the same
            ' KeyDown path as the keyboard shortcut.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region " txt_DtInicial_GotFocus "
    Private Sub txt_DtInicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.GotFocus
        ' ComFocus gets the field, a hint text and a number; the date fields pass 0 and the
        ' company field passes 1.
        Call ComFocus(Me.txt_DtInicial, "Data Inicial.", 0)
    End Sub
#End Region

#Region " txt_DtInicial_LostFocus "
    Private Sub txt_DtInicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(Me.txt_DtInicial, 1)
    End Sub
#End Region

#Region " txt_DtInicial_KeyPress "
    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' Each typed character is replaced by whatever Numeros returns for its character code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
#End Region

#Region " txt_DtInicial_Validating "
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            ' An empty date is flagged through the error provider without setting Cancel, so focus
            ' can still leave the field.
            If Me.txt_DtInicial.Text = "" Then
                Call Provider_Erro(Variaveis.ErrorProvider, Me.txt_DtInicial, "A Data Inicial é Obrigatório.")
                Exit Sub
            End If

            ' This check fails only for text made of spaces, which sends the code to the Else
            ' branch.
            If Trim(Me.txt_DtInicial.Text) <> "" Then
                ' When Format_Data returns False, Cancel keeps focus in the field until the date
                ' is corrected.
                If Not Format_Data(Me.txt_DtInicial, Me.txt_DtInicial.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' When the final date is not a valid date yet, it takes the initial date, so both
                ' ends of the range are filled.
                If Not IsDate(Me.txt_DtFinal.Text) Then
                    Me.txt_DtFinal.Text = Me.txt_DtInicial.Text
                End If
            Else
                Me.txt_DtFinal.Text = ""
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region " txt_DtFinal_GotFocus "
    Private Sub txt_DtFinal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(Me.txt_DtFinal, "Data Final.", 0)
    End Sub
#End Region

#Region " txt_DtFinal_LostFocus "
    Private Sub txt_DtFinal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(Me.txt_DtFinal, 1)
    End Sub
#End Region

#Region " txt_DtFinal_KeyPress "
    Private Sub txt_DtFinal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
#End Region

#Region " txt_DtFinal_Validating "
    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            ' This handler mirrors the initial-date rules: empty is flagged, a bad format keeps
            ' focus, and a valid date fills an invalid initial date.
            If Me.txt_DtFinal.Text = "" Then
                Call Provider_Erro(Variaveis.ErrorProvider, Me.txt_DtFinal, "A Data Final é Obrigatório.")
                Exit Sub
            End If

            If Trim(Me.txt_DtFinal.Text) <> "" Then
                If Not Format_Data(Me.txt_DtFinal, Me.txt_DtFinal.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If

                If Not IsDate(Me.txt_DtInicial.Text) Then
                    Me.txt_DtInicial.Text = Me.txt_DtFinal.Text
                End If
            Else
                Me.txt_DtFinal.Text = ""
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region " txt_Empresa_GotFocus "
    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus
        Call ComFocus(Me.txt_Empresa, "Código da Empresa.", 1)
    End Sub
#End Region

#Region " txt_Empresa_LostFocus "
    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus
        Call SemFocus(Me.txt_Empresa, 1)
    End Sub
#End Region

#Region " txt_Empresa_KeyPress "
    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
#End Region

#Region " txt_Empresa_KeyDown "
    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        ' The lookup key opens the company search as if btn_Empresa was clicked, passing the key
        ' event along as the arguments.
        If e.KeyCode = Cd_Campo_Pesq Then
            Call btn_Empresa_Click(sender, e)
        End If
    End Sub
#End Region

End Class
