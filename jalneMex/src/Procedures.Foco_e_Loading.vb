' Shared helpers for the forms of the program. They seed a user's shortcut key row, highlight a
' field and set the status text on focus, then clean its text when focus leaves. They also handle
' Enter and Escape keys, drive ErrorProvider messages, and add a grid column button to some
' toolstrips. Loading_Inicia and Loading_Fim are meant to be called as a pair around long work:
' they share the formularioAguarde field, and only Loading_Fim turns the menus and MDI children
' back on.
Imports System.Data.OleDb
Imports System.Text
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.IO.Ports

Imports System.Text.RegularExpressions
Imports System.Drawing.Printing
Imports System.Reflection
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web
Imports System.Net.Mail

Imports Mivorio.Empresarial

Partial Public Module Procedures

    ''' <summary>
    ''' Makes sure the user has a row in TBL_TECLAS_USUARIO, inserting a fixed set of default codes
    ''' when the query returns no rows, so later key lookups find one. A row that already exists is
    ''' never updated. If CLng fails or the database call throws, the catch runs and the status bar
    ''' keeps the "Aguarde..." text.
    ''' </summary>
    Private Sub Verifica_Teclas(ByVal Cd_Usuario As Object)

        Try

            Variaveis.st_Status.Text = "Aguarde... Verificando Teclas de Atalho."

            ' Lets the status label repaint before the database call blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            Dim rst_Campo As New ADODB.RecordsetClass

            rst_Campo.ActiveConnection = Variaveis.CnBanco

            rst_Campo.CursorLocation = 3

            Dim SQL = "SELECT * FROM DBO.TBL_TECLAS_USUARIO WHERE CD_USUARIO = " & CLng(Cd_Usuario)

            rst_Campo.Open(SQL, , 2, 1)

            SQL = String.Empty

            If rst_Campo.RecordCount = 0 Then

                Variaveis.CnBanco.Execute("INSERT INTO DBO.TBL_TECLAS_USUARIO (CD_USUARIO, CD_NOVO, CD_EDITAR, CD_EXCLUIR, CD_PESQUISAR, CD_IMPRIMIR, CD_SALVAR, CD_CANCELAR, CD_AJUDA,  CD_INFOTAB, CD_SAIR, CD_CAMPO_PESQ) VALUES (" & CLng(Cd_Usuario) & ", 112, 113, 114, 115, 122, 117, 118, 119, 120, 121, 116)")

            End If

            rst_Campo.Close()

            Variaveis.st_Status.Text = "Pronto."

        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Called when a field gains focus; SemFocus undoes the highlight when focus leaves. Comando 0
    ''' shows Info as it is, and 1 adds the search key description after Info. Any other value
    ''' leaves the status text unchanged, but the text is still stored and the field is still
    ''' highlighted.
    ''' </summary>
    Public Sub ComFocus(ByVal Campo As System.Windows.Forms.Control, ByVal Info As String, ByVal Comando As Integer)

        Try

            ' Keeps the field's text at the time it gained focus in the shared variable.
            Variaveis.txt_DescCampo = Campo.Text
            Campo.BackColor = System.Drawing.Color.Lavender

            Select Case Comando
                Case 0 ' Focus Normal
                    Variaveis.st_Status.Text = Info
                Case 1 ' Pega Focus somente em campos que Podem Pesquisar
                    Variaveis.st_Status.Text = Info & " - " & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Campo_Pesq) & " p/ Pesquisar."
            End Select

        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Same logic as ComFocus, but separate because ToolStripTextBox does not derive from Control.
    ''' </summary>
    Public Sub ComFocus_ToolStrip(ByVal Campo As System.Windows.Forms.ToolStripTextBox, ByVal Info As String, ByVal Comando As Integer)

        Try

            Variaveis.txt_DescCampo = Campo.Text
            Campo.BackColor = System.Drawing.Color.Lavender

            Select Case Comando
                Case 0 ' Focus Normal
                    Variaveis.st_Status.Text = Info
                Case 1 ' Pega Focus somente em campos que Podem Pesquisar
                    Variaveis.st_Status.Text = Info & " - " & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Campo_Pesq) & " p/ Pesquisar."
            End Select

        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Tipo 1 and 2 both reset the color; any other value keeps the current color. The text is
    ''' always normalized.
    ''' </summary>
    Public Sub SemFocus(ByVal Campo As System.Windows.Forms.Control, ByVal Tipo As Byte)

        Try

            Select Case Tipo
                Case 1  ' Combo
                    Campo.BackColor = System.Drawing.Color.White
                Case 2  ' TextBox
                    Campo.BackColor = System.Drawing.Color.White
            End Select

            ' Runs of spaces collapse to one before trimming, so "  ab   cd " becomes " ab cd "
            ' and then "ab cd". Tabs and other whitespace are not touched.
            Campo.Text = Trim(System.Text.RegularExpressions.Regex.Replace(Campo.Text, " +", " "))

        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' ToolStripTextBox counterpart of SemFocus, with the same Tipo rules and text cleanup.
    ''' </summary>
    Public Sub SemFocus_ToolStrip(ByVal Campo As System.Windows.Forms.ToolStripTextBox, ByVal Tipo As Byte)

        Try

            Select Case Tipo
                Case 1  ' Combo
                    Campo.BackColor = System.Drawing.Color.White
                Case 2  ' TextBox
                    Campo.BackColor = System.Drawing.Color.White
            End Select

            Campo.Text = Trim(System.Text.RegularExpressions.Regex.Replace(Campo.Text, " +", " "))

        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Enters the busy state: wait cursor, wait form shown, and every MDI child and all three menus
    ''' disabled. A second call before Loading_Fim reuses the same wait form, and one Loading_Fim
    ''' then ends both.
    ''' </summary>
    Public Sub Loading_Inicia()

        Try

            ' The empty catch lets a failure on the shared Loading control pass silently, so the
            ' cursor and wait form steps still run.
            Try

                Variaveis.Loading.LoadingCircleControl.Active = True

            Catch

            End Try

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Call Procedures.Libera_Memoria()

            ' Errors in this block are swallowed, so a missing menu or parent form does not reach
            ' Trata_Erros.
            Try

                If formularioAguarde Is Nothing Then
                    formularioAguarde = New frm_Aguarde_Processamento
                End If

                formularioAguarde.Loading.LoadingCircleControl.Active = True
                formularioAguarde.ShowInTaskbar = False

                ' A minimized wait form is only restored, not shown again.
                If formularioAguarde.WindowState = FormWindowState.Minimized Then
                    formularioAguarde.WindowState = FormWindowState.Normal
                Else
                    formularioAguarde.Show()
                End If

                For Each sub_Form As Form In Variaveis.frm_Pai.MdiChildren

                    sub_Form.Enabled = False

                Next

                Variaveis.Menu.Enabled = False
                Variaveis.Menu_Suspenso.Enabled = False
                Variaveis.sta_Menu.Enabled = False

                ' Pumps messages so the wait form and the disabled controls paint before the
                ' caller's work starts.
                System.Windows.Forms.Application.DoEvents()

            Catch ex As System.Exception

            End Try

        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Leaves the busy state. The wait form is closed, disposed and set to Nothing, so the next
    ''' Loading_Inicia builds a new one.
    ''' </summary>
    Public Sub Loading_Fim()

        Try

            Try

                Variaveis.Loading.LoadingCircleControl.Active = False

            Catch

            End Try

            System.Windows.Forms.Cursor.Current = Cursors.Default

            Call Procedures.Libera_Memoria()

            Try

                ' Children and menus are turned back on only when a wait form exists. A call with
                ' no Loading_Inicia before it changes only the cursor and the Loading control.
                If formularioAguarde IsNot Nothing Then

                    formularioAguarde.Loading.LoadingCircleControl.Active = False
                    formularioAguarde.Close()
                    formularioAguarde.Dispose()
                    formularioAguarde = Nothing

                    For Each sub_Form As Form In Variaveis.frm_Pai.MdiChildren

                        sub_Form.Enabled = True

                    Next

                    Variaveis.Menu.Enabled = True
                    Variaveis.Menu_Suspenso.Enabled = True
                    Variaveis.sta_Menu.Enabled = True

                    System.Windows.Forms.Application.DoEvents()

                End If

            Catch ex As System.Exception

            End Try

        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Meant for a form's KeyPress handler. Enter is marked handled and sent on as TAB, so focus
    ''' moves to the next control in tab order. Escape closes the whole form.
    ''' </summary>
    Public Sub Enter_Tab(ByVal Formulario As System.Windows.Forms.Form, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Try
            If e.KeyChar = System.Convert.ToChar(Keys.Enter) Then
                e.Handled = True
                System.Windows.Forms.SendKeys.Send("{TAB}")
            End If

            If e.KeyChar = System.Convert.ToChar(Keys.Escape) Then
                e.Handled = True
                Formulario.Close()
            End If
        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Sub

    ''' <summary>
    ''' Shows or clears the error icon on the left of the field. An empty Mensagem clears the
    ''' ErrorProvider entry.
    ''' </summary>
    Public Sub Provider_Erro(ByVal Provider As ErrorProvider, ByVal Campo As Control, ByVal Mensagem As String)

        Try

            Provider.SetIconAlignment(Campo, ErrorIconAlignment.MiddleLeft)
            Provider.SetError(Campo, Mensagem)

            If Mensagem <> "" Then
                Variaveis.txt_DescCampo = Mensagem
            Else
                ' Limpar status Info p/ operador
                Variaveis.txt_DescCampo = Campo.Text
            End If

        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Puts focus on the text box with an error and the lowest TabIndex. Only the form's direct
    ''' controls with the runtime type name "TextBox" are checked, so boxes inside panels or group
    ''' boxes are skipped. For example, errors at TabIndex 5 then 2: the first gets focus and sets
    ''' lTabIndex to 5, then 2 &lt; 5 moves focus there. A box with TabIndex 9999 or more never gets
    ''' focus.
    ''' </summary>
    Public Sub Seta_Foco_Erro(ByVal Provider As ErrorProvider, ByVal Formulario As System.Windows.Forms.Form)
        Try

            Dim cntl As Object
            Dim lTabIndex As Long

            lTabIndex = 9999

            For Each cntl In Formulario.Controls

                If TypeName(cntl) = "TextBox" Then

                    If Provider.GetError(cntl) <> "" Then

                        If lTabIndex > cntl.TabIndex Then

                            cntl.Focus()

                            lTabIndex = cntl.tabindex

                        End If

                    End If
                End If
            Next cntl

        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Sub

    ''' <summary>
    ''' Only the listed form names get the button; every other form is left as it is.
    ''' </summary>
    Private Sub Set_Botao_Configura_Coluna_Grid(ByVal Formulario As System.Windows.Forms.Form)

        Try

            Select Case Formulario.Name
                Case "frm_Consulta_Estoque",
                     "frm_Financeiro_Baixa_Titulos",
                     "frm_Notas_Faturamento_Itens", "frm_Notas_Faturamento_Servicos", "frm_Notas_Faturamento_Parcelas",
                     "frm_Outras_Notas_Itens", "frm_Outras_Notas_Parcelas",
                     "frm_Orcamentos_Itens", "frm_Orcamentos_Parcelas", "frm_Orcamentos_Servicos",
                     "frm_Pedidos_Itens", "frm_Pedidos_Parcelas", "frm_Pedidos_Servicos",
                     "frm_Compras_Cotacao_Itens", "frm_Compras_Ordem_Compra_Itens", "frm_Compras_Ordem_Compra_Parcelas", "frm_Compras_Solicitacao_Itens",
                     "frm_NotaFiscal_Entrada_Itens", "frm_NotaFiscal_Entrada_Parcelas",
                     "frm_Pre_Venda_Itens",
                     "frm_Financeiro_Titulos_APagar_Parcelas", "frm_Financeiro_Titulos_AReceber_Parcelas",
                     "frm_Financeiro_Cheques_Emitidos_Movimentacao", "frm_Financeiro_Cheques_Recebidos_Movimentacao",
                     "frm_Pedidos_Balcao", "frm_Pedidos_Rapido",
                     "frm_Ordem_Servico_Produtos", "frm_Ordem_Servico_Servicos",
                     "frm_Requisicao_Itens", "frm_Requisicao_Servicos",
                     "frm_Fracionamento_Entrada", "frm_Fracionamento_Saida",
                     "frm_Historico_Materiais", "frm_Historico_Clientes"

                    For Each _Control As Object In Formulario.Controls
                        ' TypeName gives the exact runtime class name, so subclasses of ToolStrip
                        ' with another name, such as MenuStrip, do not match.
                        If TypeName(_Control) = "BindingNavigator" Or TypeName(_Control) = "ToolStrip" Then

                            ' A new button is made for each matching strip, and the shared field
                            ' keeps only the one made last.
                            Procedures.btn_Colunas_Grid_Normal = New ToolStripButton

                            Procedures.btn_Colunas_Grid_Normal.Name = "btn_Configura_Coluna_Grid"
                            Procedures.btn_Colunas_Grid_Normal.ToolTipText = "Configurar Visualização das Colunas"
                            Procedures.btn_Colunas_Grid_Normal.Image = Variaveis.img_Menus.Images(113)

                            ' Any button left from an earlier call is removed by name before the
                            ' new one is added, so repeated calls do not pile up buttons.
                            For lngContador As Integer = 0 To _Control.Items.Count - 1
                                If _Control.Items(lngContador).Name = "btn_Configura_Coluna_Grid" Then
                                    _Control.Items.RemoveByKey("btn_Configura_Coluna_Grid")
                                End If
                            Next

                            _Control.Items.Add(Procedures.btn_Colunas_Grid_Normal)

                            ' Runs once for each matching toolstrip on the form, after the button
                            ' is added.
                            Call Procedures.Configura_Colunas_Grid_Normal(Formulario)

                        End If
                    Next

                Case Else
                    ' Não faz nada
            End Select

        Catch ex As System.Exception

            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Sub

End Module
