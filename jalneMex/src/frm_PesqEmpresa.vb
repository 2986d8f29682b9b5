' A company lookup form. It searches TBL_EMPRESAS, binds the matching rows to a grid and a
' navigator, and returns the chosen row's code and name. The search runs from Enter in the text
' box, from the search button, or when the method changes while text is present. It is limited to
' the companies listed for Codigo_Usuario in TBL_USUARIOS_ACESSOS_EMPRESAS whenever such rows
' exist. Selecionar raises SelecionarConcluido and then writes the values into the form picked by
' frm_Chamou. frm_Chamou falls back to frm_Nome on show and on search, and both are cleared on
' close, so each opening needs them set anew. Two report routines instead fill named controls
' inside group boxes of the active MDI child.
Imports ADODB

Imports System.Data
Imports System.Object
Imports System.Data.Odbc
Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.ComponentModel

Public Class frm_PesqEmpresa
#Region "Declares"
    ''' <summary>
    ''' Holds the Name of the control that receives the company code. Both report routines compare
    ''' it against every control found inside a GroupBox of the active MDI child.
    ''' </summary>
    Private txt_Relatorio As String
    ''' <summary>
    ''' Holds the Name of the control that receives the company description, matched the same way as
    ''' txt_Relatorio.
    ''' </summary>
    Private lbl_Relatorio As String
#End Region

#Region "Declares Eventos"
    'Retornos
    Public Event SelecionarConcluido(ByVal params As Dictionary(Of String, String))

#End Region

#Region "Carrega Imagens"
    ''' <summary>
    ''' Takes each toolbar image from img_Menus by its position. An index outside the list throws,
    ''' and the error goes to MsgBox with Err.Description rather than to Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = img_Menus
            btn_Pesquisar.Image = img_Menus.Images.Item(3)
            btn_Ajuda.Image = img_Menus.Images.Item(7)
            btn_MultiSelecao.Image = img_Menus.Images.Item(11)
            btn_Informacao.Image = img_Menus.Images.Item(8)
            btn_Sair.Image = img_Menus.Images.Item(9)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
#End Region

#Region "Pesquisar"
    ''' <summary>
    ''' Builds a WHERE clause from the access filter plus one optional user condition, and fills a
    ''' DataSet through OLE DB. Example: a user with no access rows chooses the name field and
    ''' method 1, then types ACME. The WHERE becomes ((TBL_EMPRESAS.CD_EMPRESA &gt; 0)) AND
    ''' (DS_EMPRESA Like ?), with the parameter "%ACME%".
    ''' </summary>
    Private Sub Pesquisar()
        Try
            Dim Sql As String
            Dim dta_Dados As OleDbDataAdapter
            Dim dts_Dados As New DataSet
            Dim bds_Dados As New BindingSource
            Dim Empresa As String
            Dim Parametros As New List(Of String)

            ' Without a caller name, Selecionar would match none of its cases, so the form's own
            ' name is used instead.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' Possible results are an OR list of allowed codes, the condition "CD_EMPRESA = -999"
            ' when the user has access rows but none could be read, or an empty string.
            Empresa = Verifica_Acesso_Empresa()

            ' An empty result leaves the search unrestricted, apart from requiring a code greater
            ' than zero.
            If Empresa = "" Then Empresa = "(TBL_EMPRESAS.CD_EMPRESA > 0)"
            ' Parentheses keep the OR list together, so the AND appended below applies to the
            ' whole list. Without them, "A OR B AND C" would bind the AND to B only.
            Empresa = "(" & Empresa & ")"

            ' Single quotes are removed from the text box itself, so the user sees the stripped
            ' text. The value then reaches the query only through a parameter.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")
            If Trim(txt_Texto.Text) <> "" Then
                ' Index 0 matches the code exactly. Index 1 matches the name with LIKE: method 0
                ' is a prefix match ("ACME%"), and any other method matches anywhere ("%ACME%").
                ' Other indexes add no condition.
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        Empresa = Empresa + " AND (CD_EMPRESA = ?)"
                        Parametros.Add(txt_Texto.Text)
                    Case 1
                        If cmb_Metodo.SelectedIndex = 0 Then
                            Empresa = Empresa + " AND (DS_EMPRESA Like ?)"
                            Parametros.Add(txt_Texto.Text + "%")
                        Else
                            Empresa = Empresa + " AND (DS_EMPRESA Like ?)"
                            Parametros.Add("%" + txt_Texto.Text + "%")
                        End If
                End Select
            End If

            Sql = "SELECT CD_EMPRESA, DS_EMPRESA" & _
                  " FROM DBO.TBL_EMPRESAS" & _
                  " WHERE (" & Empresa & ") ORDER BY CD_EMPRESA"

            sta_Info.Text = "Aguarde... Pesquisando Dados."

            ' Lets the status text repaint before Fill blocks the UI thread.
            Application.DoEvents()

            Loading_Inicia()

            dta_Dados = New OleDbDataAdapter(Sql, CnBanco.ConnectionString)
            ' OLE DB parameters are positional and the "?" name is ignored. The order of
            ' Parametros must therefore match the order of the ? markers, and at most one is added
            ' here.
            For Each Valor As String In Parametros
                dta_Dados.SelectCommand.Parameters.AddWithValue("?", Valor)
            Next
            dta_Dados.Fill(dts_Dados, "TBL_EMPRESAS")
            bds_Dados.DataSource = dts_Dados
            ' DataMember is needed because the source is a DataSet. Without it the grid would not
            ' know which table to show.
            bds_Dados.DataMember = dts_Dados.Tables("TBL_EMPRESAS").TableName

            ' The navigator and the grid share one BindingSource, so moving in either one moves
            ' the same current row. Selecionar reads that row through CurrentRow.
            Nav_Bar.BindingSource = bds_Dados
            dgv_Pesquisa.DataSource = bds_Dados

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." + vbCr + _
                       "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            ' The loading indicator is ended on both the empty and the non-empty path.
            Loading_Fim()

            Empresa = String.Empty
            Sql = String.Empty
            sta_Info.Text = "Pronto."
        Catch ex As Exception
            ' Repeated here so a failed query still ends the loading indicator and resets the
            ' status.
            Loading_Fim()
            sta_Info.Text = "Pronto."
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a SQL fragment that restricts CD_EMPRESA to the user's allowed companies. A positive
    ''' Busca_Count on TBL_USUARIOS_ACESSOS_EMPRESAS for this user selects the restricted path.
    ''' Otherwise it returns an empty string, meaning no restriction.
    ''' </summary>
    Private Function Verifica_Acesso_Empresa() As String
        Try
            If Busca_Count("TBL_USUARIOS_ACESSOS_EMPRESAS", "CD_USUARIO = " & Codigo_Usuario) > 0 Then

                st_Status.Text = "Aguarde... Verificando Acesso a Empresa."
                Application.DoEvents()


                Dim Ado As New ADODB.Recordset
                Dim Sql As String
                Dim TODAS As String : TODAS = ""
                Ado.ActiveConnection = CnBanco
                ' With a client-side cursor ADO fills RecordCount. A server cursor can report -1,
                ' which the check below would treat as empty.
                Ado.CursorLocation = CursorLocationEnum.adUseClient
                Sql = "SELECT * FROM DBO.TBL_USUARIOS_ACESSOS_EMPRESAS" & _
                      " WHERE CD_USUARIO = " & Codigo_Usuario
                Ado.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Sql = ""
                ' Returns a condition on code -999 instead of an empty string. An empty string
                ' would widen the search to all companies.
                If Ado.RecordCount <= 0 Then
                    MsgBox("Usuário não possui Acesso a Nenhuma Empresa.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    st_Status.Text = "Pronto."
                    Ado.Close()
                    Return "CD_EMPRESA = -999"
                End If

                ' Seeded from the first record so that every later term can begin with " OR ". The
                ' loop then walks all records, starting again at the first. Example: codes 3 and 7
                ' yield "CD_EMPRESA = 3 OR CD_EMPRESA = 3 OR CD_EMPRESA = 7".
                TODAS = "CD_EMPRESA = " & Ado.Fields("CD_EMPRESA").Value

                Do While Not Ado.EOF
                    TODAS = TODAS & " OR CD_EMPRESA = " & Ado.Fields("CD_EMPRESA").Value
                    Ado.MoveNext()
                Loop

                st_Status.Text = "Pronto."
                Ado.Close()
                Return TODAS
            Else
                st_Status.Text = "Pronto."
                Return ""
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
            Return ""
        End Try
    End Function

#End Region

#Region "Multi Seleção"
    Private Sub Multi_Selecao()
        Try
            ' With an empty grid there is nothing to pick, so the form stays open.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou
                Case ""
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
#End Region

#Region "Selecionar"
    ''' <summary>
    ''' Hands the current grid row back, first through the event and then by writing directly into
    ''' the calling form. It closes this form afterwards, which clears frm_Chamou and frm_Nome.
    ''' </summary>
    Private Sub Selecionar()
        Try
            ' Guards CurrentRow, which has no row to read when the grid is empty.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."

            ' The cell values are Objects that are converted implicitly to String for the
            ' dictionary.
            RaiseEvent SelecionarConcluido(New Dictionary(Of String, String) From {
                                           {"cod", dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value},
                                           {"desc", dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value}
            })

            ' Each case writes into the default instance of a target form. The case text can
            ' differ from that form's name. For example, "frm_Importar_SITEF_Empresa" fills
            ' frm_Importar_SITEF, so the caller must use the suffixed key. The text box gets the
            ' code and the label gets the name. Provider_Erro is called with an empty message on
            ' the text box, and a Tab keystroke is sent.
            Select Case frm_Chamou
                Case "frm_Empresa"

                    ' This caller receives only the code, through the shared Codigo_Pesquisado.
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value

                Case "frm_Exportar_Inventario"

                    frm_Exportar_Inventario.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Exportar_Inventario.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Exportar_Inventario.txt_Empresa, "")
                    ' SendKeys queues a Tab for whichever window has input focus when the
                    ' keystroke is processed.
                    SendKeys.Send("{TAB}")

                Case "frm_Exportar_Contabilidade"

                    frm_Exportar_Contabilidade.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Exportar_Contabilidade.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Exportar_Contabilidade.txt_Empresa, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Exportar_Sintegra"

                    frm_Exportar_Sintegra.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Exportar_Sintegra.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Exportar_Sintegra.txt_Empresa, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Exportar_SPED_Fiscal"

                    frm_Exportar_SPED_Fiscal.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Exportar_SPED_Fiscal.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Exportar_SPED_Fiscal.txt_Empresa, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_Extrato_Bancario_Extrato"

                    frm_Importar_Extrato_Bancario.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Importar_Extrato_Bancario.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Importar_Extrato_Bancario.txt_Empresa, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_Arquivo_Entrada_MD_Empresa_MD"

                    frm_Importar_Arquivo_Entrada_MD.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Importar_Arquivo_Entrada_MD.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Importar_Arquivo_Entrada_MD.txt_Empresa, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_SITEF_Empresa"

                    frm_Importar_SITEF.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Importar_SITEF.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Importar_SITEF.txt_Empresa, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_Arquivo_MFD_PDV_Cotepe_Empresa_PDV"

                    frm_Importar_Arquivo_MFD_PDV_Cotepe.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Importar_Arquivo_MFD_PDV_Cotepe.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Importar_Arquivo_MFD_PDV_Cotepe.txt_Empresa, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_NFCeSAT_Empresa_PDV"

                    frm_Importar_NFCeSAT.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Importar_NFCeSAT.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Importar_NFCeSAT.txt_Empresa, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Integracao_Mivorio_Tributario"

                    frm_Integracao_Mivorio_Tributario.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Integracao_Mivorio_Tributario.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Integracao_Mivorio_Tributario.txt_Empresa, "")
                    SendKeys.Send("{TAB}")


                Case "frm_Exportar_Nota_Paulista_NFP"

                    frm_Exportar_Nota_Paulista.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Exportar_Nota_Paulista.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Exportar_Nota_Paulista.txt_Empresa, "")
                    SendKeys.Send("{TAB}")

                ' This target's controls are named txtEmpresa and lblEmpresa rather than
                ' txt_Empresa and lbl_Empresa.
                Case "frmImportarRetornoRpsNFSe"

                    frmImportarRetornoRpsNFSe.txtEmpresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frmImportarRetornoRpsNFSe.lblEmpresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frmImportarRetornoRpsNFSe.txtEmpresa, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Exportar_Modelo"
                    frm_Exportar_Modelo.txt_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                    frm_Exportar_Modelo.lbl_Empresa.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, frm_Exportar_Modelo.txt_Empresa, "")
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

#End Region

#Region "Selecionar Relatórios"
    ''' <summary>
    ''' Acts only for callers whose name starts with "frm_Rel_". It scans the direct children of the
    ''' active MDI child, and only those of type GroupBox, one level deep. Controls outside a group
    ''' box, or nested further down, are never reached. B and A are untyped, so member access is
    ''' late-bound.
    ''' </summary>
    Private Sub Selecionar_Relatorios()
        Dim B

        Try

            ' Mid takes the first eight characters, so "frm_Rel_Vendas" gives "frm_Rel_".
            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then

                For Each B In frm_Pai.ActiveMdiChild.Controls

                    If TypeName(B) = "GroupBox" Then


                        For Each A In B.Controls

                            ' The Case values are the field contents, so a control matches when
                            ' its Name equals txt_Relatorio or lbl_Relatorio.
                            Select Case A.Name

                                Case txt_Relatorio

                                    A.Text = dgv_Pesquisa.CurrentRow.Cells("CD_EMPRESA").Value
                                    Provider_Erro(ErrorProvider, A, "")

                                Case lbl_Relatorio

                                    A.Text = dgv_Pesquisa.CurrentRow.Cells("DS_EMPRESA").Value

                            End Select

                        Next

                    End If

                Next

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
#End Region

#Region "Multi Seleção Relatórios"
    ''' <summary>
    ''' Same traversal as Selecionar_Relatorios. The code control receives every selected row's
    ''' CD_EMPRESA joined by ";", in grid row order rather than click order.
    ''' </summary>
    Private Sub Multi_Selecao_Relatorios()
        Dim B

        Try

            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then

                For Each B In frm_Pai.ActiveMdiChild.Controls

                    If TypeName(B) = "GroupBox" Then


                        For Each A In B.Controls

                            Select Case A.Name

                                Case txt_Relatorio

                                    A.Text = ""
                                    ' Example: rows 0 and 2 are selected, with codes 4 and 9. The
                                    ' text builds up as "4;9;", and the trim below leaves "4;9".
                                    For Contador As Integer = 0 To dgv_Pesquisa.RowCount - 1
                                        If dgv_Pesquisa.Rows(Contador).Selected Then
                                            A.Text = A.Text & dgv_Pesquisa.Rows(Contador).Cells("CD_EMPRESA").Value & ";"
                                        End If
                                    Next
                                    A.Text = Mid(A.Text, 1, Len(A.Text) - 1)
                                    Provider_Erro(ErrorProvider, A, "")

                                Case lbl_Relatorio

                                    ' With several codes there is no single name to show, so the
                                    ' label gets a fixed text.
                                    A.Text = "SELEÇÃO MULTIPLA"

                            End Select

                        Next

                    End If

                Next

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
#End Region

#Region "Alinhar Header DataGrid"
    ''' <summary>
    ''' Centers the first column's header. With AutoGenerateColumns off, binding a new source
    ''' creates no columns. The Cells("CD_EMPRESA") and Cells("DS_EMPRESA") lookups therefore rely
    ''' on designer columns with those names.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns.Item(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "Eventos"

    ''' <summary>
    ''' Clears the shared caller names so the next opening does not inherit this caller's routing.
    ''' </summary>
    Private Sub frm_PesqEmpresa_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqEmpresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Enter (13) is marked handled so the character goes no further. Esc (27) closes the
            ' form.
            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' A change of method only matters for a name search that has text, so an empty box
            ' triggers no query.
            If Trim(txt_Texto.Text) <> "" Then Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' A code search has no prefix or contains option, so the method combo is disabled for
            ' index 0. The text is cleared so text from the previous field is not searched against
            ' the new one.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            ' KeyCode 13 is the Enter key.
            If e.KeyCode = 13 Then Pesquisar()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            ' The typed character is replaced by the value from Numeros for the code field, or
            ' from Letras for the name field. Other indexes leave the keystroke unchanged.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Letras(e.KeyChar, False)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        Try
            ' Called with the text box, an empty string and 0; SemFocus undoes this state on
            ' LostFocus.
            ComFocus(txt_Texto, "", 0)
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código da Empresa."
                Case 1
                    st_Pesquisa.Text = "Nome da Empresa."
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. Setting cmb_Campos.SelectedIndex from Codigo_Campo fires its handler,
    ''' which clears the text and enables or disables the method combo. Setting cmb_Metodo then
    ''' fires the method handler, which finds empty text and runs no query. X_Metodo must convert to
    ''' a valid index, or the error goes to Trata_Erros.
    ''' </summary>
    Private Sub frm_PesqEmpresa_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)
            If frm_Chamou = "" Then frm_Chamou = frm_Nome
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus
        Try
            SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' This button returns the current row through the same path as a double-click.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' Needs no Try here because Selecionar catches its own errors.
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            ' Enter in the grid picks the current row, like a double-click.
            If e.KeyCode = 13 Then Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        ' Needs no Try here because Pesquisar catches its own errors.
        Pesquisar()
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            ' Passes the form, the table name, and the second name "SEL_EMPRESAS" to the shared
            ' Informacao_Tabelas routine.
            Informacao_Tabelas(Me, "TBL_EMPRESAS", "SEL_EMPRESAS")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

End Class
