' A search dialog that looks up branches in the view DBO.SEL_EMPRESAS_FILIAIS by code or by name
' and returns the chosen row to whichever form opened it. When the form is shown it sets up icons
' and configuration, resolves the calling form into the shared frm_Chamou and restores the field
' and method combos from the shared Codigo_Campo and X_Metodo. Pesquisar builds the filter, fills
' a DataSet and binds it to both the grid and the navigator. Selecionar raises
' SelecionarConcluido, writes the code and name into controls of the caller named by frm_Chamou,
' and closes the form. FormClosed then clears frm_Chamou and frm_Nome so the next search starts
' without a stale caller.
Imports jalneMex.Variaveis
Imports jalneMex.Procedures
Public Class frm_PesqFilial
    ''' <summary>
    ''' Subscribers receive a dictionary with keys "cod" (CD_FILIAL) and "desc" (DS_FILIAL) from the
    ''' current row. It is raised before the caller-specific Select Case, so they get the values
    ''' even when frm_Chamou matches no case.
    ''' </summary>
    Public Event SelecionarConcluido(ByVal params As Dictionary(Of String, String))

    Dim txt_Relatorio As String
    Dim lbl_Relatorio As String

    ''' <summary>
    ''' Assigns toolbar icons by fixed positions in the shared image list. Unlike the other methods,
    ''' a failure here is shown with MsgBox(Err.Description) instead of being passed to Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = Variaveis.img_Menus
            btn_Pesquisar.Image = Variaveis.img_Menus.Images.Item(3)
            btn_Ajuda.Image = Variaveis.img_Menus.Images.Item(7)
            btn_MultiSelecao.Image = Variaveis.img_Menus.Images.Item(11)
            btn_Informacao.Image = Variaveis.img_Menus.Images.Item(8)
            btn_Sair.Image = Variaveis.img_Menus.Images.Item(9)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the WHERE clause in two stages, a base access filter plus at most one parameterised
    ''' search condition, then fills a fresh DataSet and rebinds it. Each run replaces the previous
    ''' result set entirely.
    ''' </summary>
    Private Sub Pesquisar()
        Try
            Dim DA As OleDb.OleDbDataAdapter, DT As DataSet
            Dim sSql As String, sFiltro As String
            Dim BS As BindingSource
            Dim sParametro As String = Nothing

            ' Resolves the caller here too, so the frm_Usuarios_Acessos test below works even if
            ' Shown has not set frm_Chamou yet.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            DT = New DataSet
            BS = New BindingSource

            ' Quotes are removed from the text box itself, so the user sees the cleaned text and
            ' later runs reuse it.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "", , , CompareMethod.Binary)

            ' A non-empty result from Verifica_Permissao_Acesso_Filial is used as the whole base
            ' filter, and the default branch and company restriction below is then not added.
            sFiltro = Verifica_Permissao_Acesso_Filial()

            If sFiltro = "" Then
                ' With Codigo_Empresa = 5 and any other caller this gives "(CD_FILIAL > 0) AND
                ' (CD_EMPRESA = 5)". For frm_Usuarios_Acessos the company condition is left off,
                ' so branches of every company are listed.
                sFiltro = "(CD_FILIAL > 0)"
                If frm_Chamou <> "frm_Usuarios_Acessos" Then
                    sFiltro = sFiltro & " AND (CD_EMPRESA = " & Codigo_Empresa & ")"
                End If
            End If


            ' Blank or whitespace-only text adds no condition, and every row allowed by the base
            ' filter is returned.
            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex

                    'Código da Filial
                    Case 0
                        ' An exact match on the code. OleDb binds "?" markers by position, so the
                        ' name "@p1" given below has no effect on matching.
                        sFiltro = sFiltro & " AND (CD_FILIAL = ?)"
                        sParametro = txt_Texto.Text

                        'Nome da Filial
                    Case 1
                        ' Method index 0 is a prefix match and any other index is a contains
                        ' match. For example, typing ABC gives "ABC%" or "%ABC%".
                        If cmb_Metodo.SelectedIndex = 0 Then
                            sFiltro = sFiltro & " AND (DS_FILIAL Like ?)"
                            sParametro = txt_Texto.Text & "%"
                        Else
                            sFiltro = sFiltro & " AND (DS_FILIAL Like ?)"
                            sParametro = "%" & txt_Texto.Text & "%"
                        End If

                End Select
            End If

            ' Example: "SELECT CD_FILIAL, DS_FILIAL, NR_CPFCNPJ FROM DBO.SEL_EMPRESAS_FILIAIS
            ' WHERE ((CD_FILIAL > 0) AND (CD_EMPRESA = 5) AND (DS_FILIAL Like ?)) ORDER BY
            ' CD_FILIAL".
            sSql = "SELECT CD_FILIAL, DS_FILIAL, NR_CPFCNPJ FROM DBO.SEL_EMPRESAS_FILIAIS WHERE (" & sFiltro & ") ORDER BY CD_FILIAL"

            sta_Info.Text = "Aguarde... Pesquisando Dados."
            ' Lets the status text repaint before the blocking Fill call.
            Application.DoEvents()

            Call Loading_Inicia()

            ' The adapter is built from the connection string, so Fill opens and closes its own
            ' connection instead of using CnBanco's.
            DA = New OleDb.OleDbDataAdapter(sSql, CnBanco.ConnectionString)
            ' The filter contains at most one "?" marker. If cmb_Campos has an index other than 0
            ' or 1, sParametro stays Nothing and no marker was added.
            If sParametro IsNot Nothing Then
                DA.SelectCommand.Parameters.AddWithValue("@p1", sParametro)
            End If
            DA.Fill(DT, "SEL_EMPRESAS_FILIAIS")

            BS.DataSource = DT
            ' The table name must match the one passed to Fill, or the Tables lookup returns
            ' nothing.
            BS.DataMember = DT.Tables("SEL_EMPRESAS_FILIAIS").TableName

            Nav_Bar.BindingSource = BS
            dgv_Pesquisa.DataSource = BS

            ' Focusing the grid on success lets Enter (dgv_Pesquisa_KeyDown) select the current
            ' row right away.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Call Loading_Fim()

            sFiltro = String.Empty
            sSql = String.Empty

            sta_Info.Text = "Pronto."
        Catch ex As Exception
            ' The catch path also ends the loading indicator and resets the status, so a failed
            ' query does not leave the form in its busy state.
            Call Loading_Fim()
            sta_Info.Text = "Pronto."
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns when the grid is empty; otherwise it updates the status and closes the form without
    ''' passing any row back.
    ''' </summary>
    Private Sub Multi_Selecao()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou

                Case Else

            End Select

            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the grid's current row and closes the form. It does nothing when the grid is empty,
    ''' so the dialog stays open.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."

            ' Each cell Value is converted to String for the dictionary, so a null cell would fail
            ' here and be handled by the catch block.
            RaiseEvent SelecionarConcluido(New Dictionary(Of String, String)() From {
                {"cod", dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value},
                {"desc", dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value}
            })

            ' Each case copies CD_FILIAL into the caller's code box and DS_FILIAL into its label,
            ' then clears the ErrorProvider on that box. Some keys differ from the form they write
            ' to, so callers must set frm_Chamou to exactly these strings. Callers not listed get
            ' only the event.
            Select Case frm_Chamou
                Case "frm_Filial"
                    ' For frm_Filial no controls are written; the code is left in the shared
                    ' Codigo_Pesquisado for that form to read.
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value

                Case "frm_Exportar_Inventario"
                    frm_Exportar_Inventario.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Exportar_Inventario.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Exportar_Inventario.txt_Filial, "")
                    ' SendKeys.Send queues a Tab keystroke for whichever window is active; it is
                    ' queued before Me.Close runs.
                    SendKeys.Send("{TAB}")

                Case "frm_Exportar_Contabilidade"
                    frm_Exportar_Contabilidade.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Exportar_Contabilidade.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Exportar_Contabilidade.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Exportar_Sintegra"
                    frm_Exportar_Sintegra.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Exportar_Sintegra.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Exportar_Sintegra.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Exportar_SPED_Fiscal"
                    frm_Exportar_SPED_Fiscal.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Exportar_SPED_Fiscal.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Exportar_SPED_Fiscal.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_Extrato_Bancario_Extrato"
                    ' The key "frm_Importar_Extrato_Bancario_Extrato" targets
                    ' frm_Importar_Extrato_Bancario, so this form name alone does not match.
                    frm_Importar_Extrato_Bancario.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Importar_Extrato_Bancario.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Importar_Extrato_Bancario.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_Arquivo_MFD_PDV_Cotepe_Filial"
                    frm_Importar_Arquivo_MFD_PDV_Cotepe.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Importar_Arquivo_MFD_PDV_Cotepe.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Importar_Arquivo_MFD_PDV_Cotepe.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_NFCeSAT_Filial"
                    frm_Importar_NFCeSAT.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Importar_NFCeSAT.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Importar_NFCeSAT.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_SITEF_Filial"
                    frm_Importar_SITEF.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Importar_SITEF.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Importar_SITEF.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_Arquivo_Entrada_MD_Filial_MD"
                    frm_Importar_Arquivo_Entrada_MD.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Importar_Arquivo_Entrada_MD.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Importar_Arquivo_Entrada_MD.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Integracao_Mivorio_Tributario"
                    frm_Integracao_Mivorio_Tributario.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Integracao_Mivorio_Tributario.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Integracao_Mivorio_Tributario.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Exportar_Nota_Paulista"
                    frm_Exportar_Nota_Paulista.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Exportar_Nota_Paulista.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Exportar_Nota_Paulista.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                ' This caller names its controls txtFilial and lblFilial, without the underscore
                ' used by most other callers.
                Case "frmImportarRetornoRpsNFSe"
                    frmImportarRetornoRpsNFSe.txtFilial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frmImportarRetornoRpsNFSe.lblFilial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frmImportarRetornoRpsNFSe.txtFilial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Exportar_Modelo"
                    frm_Exportar_Modelo.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Exportar_Modelo.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Exportar_Modelo.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "FrmTransmitirMovimentacoesAgrotoxicos"
                    FrmTransmitirMovimentacoesAgrotoxicos.txtFilial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    FrmTransmitirMovimentacoesAgrotoxicos.lblFilial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, FrmTransmitirMovimentacoesAgrotoxicos.txtFilial, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Importar_Dados_Filial"
                    frm_Importar_Dados.txt_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    frm_Importar_Dados.lbl_Filial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, frm_Importar_Dados.txt_Filial, "")
                    SendKeys.Send("{TAB}")

                Case "FrmTransmitirReceituarios"
                    FrmTransmitirReceituarios.txtFilial.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                    FrmTransmitirReceituarios.lblFilial.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                    Call Procedures.Provider_Erro(ErrorProvider, FrmTransmitirReceituarios.txtFilial, "")
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Applies only to callers whose name starts with "frm_Rel_". It walks the controls of
    ''' frm_Pai's active MDI child and looks just one level inside each GroupBox. Fields placed
    ''' directly on the form or nested more deeply are not filled.
    ''' </summary>
    Private Sub Selecionar_Relatorios()
        Try
            ' "frm_Rel_" is 8 characters, so Mid(frm_Chamou, 1, 8) compares exactly that prefix.
            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then
                For Each Ctr In frm_Pai.ActiveMdiChild.Controls
                    Select Case TypeName(Ctr)
                        Case "GroupBox"
                            For Each CtrGroup In Ctr.Controls
                                Select Case CtrGroup.Name
                                    ' Report forms may name the code field either ed_Filial or
                                    ' txt_Filial; both receive the code and have their error
                                    ' cleared.
                                    Case "ed_Filial"
                                        CtrGroup.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                                        Call Procedures.Provider_Erro(ErrorProvider, CtrGroup, "")

                                    Case "txt_Filial"
                                        CtrGroup.Text = dgv_Pesquisa.CurrentRow.Cells("CD_FILIAL").Value
                                        Call Procedures.Provider_Erro(ErrorProvider, CtrGroup, "")

                                    Case "lbl_Filial"
                                        CtrGroup.Text = dgv_Pesquisa.CurrentRow.Cells("DS_FILIAL").Value
                                End Select
                            Next
                    End Select
                Next
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Like Selecionar_Relatorios, but it writes every selected grid row into the report's code
    ''' field as a ";"-separated list.
    ''' </summary>
    Private Sub Multi_Selecao_Relatorios()
        Try
            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then
                For Each Ctr In frm_Pai.ActiveMdiChild.Controls
                    Select Case TypeName(Ctr)
                        Case "GroupBox"
                            For Each CtrGroup In Ctr.Controls
                                Select Case CtrGroup.Name
                                    Case "ed_Filial"
                                        CtrGroup.Text = ""
                                        ' Rows are visited in grid order, not in the order they
                                        ' were selected. Selecting codes 4 then 1 builds "1;4;".
                                        For X = 0 To dgv_Pesquisa.RowCount - 1
                                            If dgv_Pesquisa.Rows(X).Selected = True Then
                                                CtrGroup.Text = CtrGroup.Text & dgv_Pesquisa.Rows(X).Cells("CD_FILIAL").Value & ";"
                                            End If
                                        Next
                                        ' Drops the trailing separator, so "1;4;" becomes "1;4".
                                        CtrGroup.Text = Mid(CtrGroup.Text, 1, Len(CtrGroup.Text) - 1)
                                        Call Procedures.Provider_Erro(ErrorProvider, CtrGroup, "")

                                    Case "txt_Filial"
                                        CtrGroup.Text = ""
                                        For X = 0 To dgv_Pesquisa.RowCount - 1
                                            If dgv_Pesquisa.Rows(X).Selected = True Then
                                                CtrGroup.Text = CtrGroup.Text & dgv_Pesquisa.Rows(X).Cells("CD_FILIAL").Value & ";"
                                            End If
                                        Next
                                        CtrGroup.Text = Mid(CtrGroup.Text, 1, Len(CtrGroup.Text) - 1)
                                        Call Procedures.Provider_Erro(ErrorProvider, CtrGroup, "")

                                    Case "lbl_Filial"
                                        ' Several names cannot fit in the label, so it gets fixed
                                        ' text instead.
                                        CtrGroup.Text = "SELEÇÃO MULTIPLA"
                                End Select
                            Next
                    End Select
                Next
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Clearing both shared variables matters because Shown and Pesquisar fall back to frm_Nome
    ''' only when frm_Chamou is empty. A leftover value would route the next selection to the wrong
    ''' form.
    ''' </summary>
    Sub frm_PesqFilial_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' When the form receives key presses, Esc closes it, and Enter is marked handled so the
    ''' character goes no further.
    ''' </summary>
    Private Sub frm_PesqFilial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                Case 27 'Fechar
                    Close()
                Case 13
                    e.Handled = True
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs at Load, before any binding. With AutoGenerateColumns off, the bound DataSet fills the
    ''' designer-defined columns instead of adding new ones.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Reruns the search when the match method changes, but only if there is text to match.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            If Trim(txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Code search is always exact, so the method combo is disabled for index 0. The text is
    ''' cleared because text typed for one field may not suit the other.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' KeyCode 13 is Enter. Pressing it in the search box runs the search.
    ''' </summary>
    Private Sub txt_Texto_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = 13 Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Each typed character is replaced by the result of Numeros (code field, passed and returned
    ''' as a character code) or Letras (name field), depending on the selected field.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Letras(e.KeyChar)
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Calls ComFocus, then shows a status hint for the selected search field.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    sta_Info.Text = "Código da Empresa."
                Case 1
                    sta_Info.Text = "Nome da Empresa."
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only header setup happens at Load; everything that depends on the caller waits for Shown.
    ''' </summary>
    Private Sub frm_PesqFilial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Alinha_Header()
    End Sub

    ''' <summary>
    ''' Order matters. Configuration is loaded first, and the combos are set last. When cmb_Campos
    ''' changes index, its handler clears txt_Texto, so when cmb_Metodo's handler then fires it
    ''' finds no text and no search starts.
    ''' </summary>
    Private Sub frm_PesqFilial_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            Call Carrega_Imagens()
            Call Procedures.Dicas_BarraMenu(Me, Nav_Bar)
            Call Procedures.Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            cmb_Campos.SelectedIndex = Codigo_Campo
            ' X_Metodo is converted with Convert.ToInt32, so a value that cannot be converted ends
            ' in Trata_Erros.
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Calls SemFocus when the search box loses focus.
    ''' </summary>
    Private Sub txt_Texto_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus
        Try
            Call SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same search as pressing Enter in the text box.
    ''' </summary>
    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Routes to Selecionar, so the current row is returned and the form closes.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try
            Call Selecionar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Call Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' No Try block here; Selecionar catches its own exceptions.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub

    ''' <summary>
    ''' Enter in the grid selects the current row, the same as a double-click.
    ''' </summary>
    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            If e.KeyCode = 13 Then
                Call Selecionar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the table name and the view name that the search reads from to Informacao_Tabelas.
    ''' </summary>
    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            Call Procedures.Informacao_Tabelas(Me, "TBL_EMPRESAS_FILIAIS", "SEL_EMPRESAS_FILIAIS")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
End Class
