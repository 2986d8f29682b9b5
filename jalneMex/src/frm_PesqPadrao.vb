' Search form of this part that its callers open (Centra_Pesquisa) and no file of the first commit
' holds; written from those callers in the manner of frm_PesqMateriais_Grupo. Like prjPDV's
' frm_PesqPadrao, one form serves many small tables: the caller key (frm_Nome) picks the table,
' whose code and name are shown as CD_CODIGO and DS_NOME.
Public Class frm_PesqPadrao

    ''' <summary>
    ''' The table the caller key asks for, with its code and name fields; an unknown key leaves
    ''' Tabela empty.
    ''' </summary>
    Private Sub Tabela_Pesquisa(ByRef Titulo As String, ByRef Tabela As String, ByRef Campo_Codigo As String, ByRef Campo_Nome As String)
        ' Several caller keys share one table. Each key that can return a value must also appear
        ' in Selecionar, and a key missing here leaves Tabela empty, so no search runs.
        Select Case frm_Chamou
            Case "frm_Importar_Arquivo_Entrada_MD_Unidade_MD",
                 "frm_Exportar_Outros_Unidade"
                Titulo = "Unidade" : Tabela = "DBO.TBL_MATERIAIS_UNIDADE" : Campo_Codigo = "CD_UNIDADE" : Campo_Nome = "DS_UNIDADE"
            Case "frm_Importar_Arquivo_Entrada_MD_Tipo_Item_MD",
                 "frm_Importar_Arquivo_MFD_PDV_Cotepe_Tipo_Item",
                 "frm_Importar_Dados_Tipo_Item",
                 "frm_Importar_NFCeSAT_Tipo_Item"
                Titulo = "Tipo de Item" : Tabela = "DBO.TBL_MATERIAIS_TIPO_ITEM" : Campo_Codigo = "CD_TIPOITEM" : Campo_Nome = "DS_TIPOITEM"
            Case "frm_Importar_Extrato_Bancario_Conta_Corrente",
                 "frm_Importar_SITEF_Conta_Corrente",
                 "frm_Importar_SITEF_Debito_Conta_Corrente",
                 "frm_Importar_SITEF_Diversos_Conta_Corrente"
                Titulo = "Conta Corrente" : Tabela = "DBO.TBL_FINANCEIRO_CONTA_CORRENTE" : Campo_Codigo = "CD_CONTA_CORRENTE" : Campo_Nome = "DS_CONTA_CORRENTE"
            Case "frm_Exportar_Outros_Marcas",
                 "frm_Exportar_FCI_Marcas"
                Titulo = "Marca" : Tabela = "DBO.TBL_MATERIAIS_MARCA" : Campo_Codigo = "CD_MARCA" : Campo_Nome = "DS_MARCA"
            Case "frm_Importar_Dados_TabelaContabil"
                Titulo = "Tabela Contábil" : Tabela = "DBO.SEL_CONTABIL_TABELA_CONTABIL" : Campo_Codigo = "CD_TABELA_CONTABIL" : Campo_Nome = "DS_TABELA_CONTABIL"
            Case "frm_Importar_SPED_Genero_Importar",
                 "frm_Importar_Dados_Genero"
                Titulo = "Gênero" : Tabela = "DBO.TBL_MATERIAIS_GENERO" : Campo_Codigo = "CD_GENERO" : Campo_Nome = "DS_GENERO"
            Case "frm_Importar_SPED_Tpo_Documento_Importar"
                Titulo = "Tipo de Documento" : Tabela = "DBO.TBL_TIPO_DOCUMENTOS" : Campo_Codigo = "CD_TIPODOCUMENTO" : Campo_Nome = "DS_TIPODOCUMENTO"
            Case "frm_Importar_Dados_ModeloRateio"
                Titulo = "Modelo de Rateio" : Tabela = "DBO.SEL_CONTABIL_MODELO_RATEIO" : Campo_Codigo = "CD_MODELO" : Campo_Nome = "DS_MODELO"
            Case "frm_Importar_SPED_Carteira",
                 "frm_Importar_SPED_Diversos_Carteira",
                 "frm_Importar_SITEF_Carteira",
                 "frm_Importar_SITEF_Debito_Carteira",
                 "frm_Importar_SITEF_Diversos_Carteira",
                 "frm_Importar_Dados_Carteira"
                Titulo = "Carteira" : Tabela = "DBO.TBL_FINANCEIRO_CARTEIRA" : Campo_Codigo = "CD_CARTEIRA" : Campo_Nome = "DS_CARTEIRA"
            Case "frm_Importar_SPED_FormaPagto",
                 "frm_Importar_SPED_Diversos_FormaPagto",
                 "frm_Importar_SITEF_FormaPagto",
                 "frm_Importar_SITEF_Debito_FormaPagto",
                 "frm_Importar_SITEF_Diversos_FormaPagto",
                 "frm_Importar_Dados_FormaPagto",
                 "frm_Importar_NFCeSAT_FormaPagto"
                Titulo = "Forma de Pagamento" : Tabela = "DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO" : Campo_Codigo = "CD_FORMA_PAGAMENTO" : Campo_Nome = "DS_FORMA_PAGAMENTO"
        End Select
    End Sub

    Private Sub Pesquisar()
        Try
            ' Tabela_Pesquisa fills these four values by reference from the caller key.
            Dim Titulo As String = "", Tabela As String = "", Campo_Codigo As String = "", Campo_Nome As String = ""
            Dim Filtro As String
            Dim Comando As String
            Dim Dt_Pesquisa As DataSet = New DataSet
            Dim Bs_Pesquisa As BindingSource = New BindingSource

            ' frm_Chamou and frm_Nome are not declared in this class, and both are cleared when
            ' the form closes. When no caller key has been set, the form's own name key takes its
            ' place.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            Call Tabela_Pesquisa(Titulo, Tabela, Campo_Codigo, Campo_Nome)
            ' For an unknown key the search ends silently: no message appears and the grid keeps
            ' whatever it held.
            If Tabela = "" Then Exit Sub

            ' Get_Texto_Pesquisa decides whether the text may be searched. False stops the search
            ' before any query is built.
            If Get_Texto_Pesquisa(txt_Texto, True) = False Then
                Exit Sub
            End If

            ' Codes of zero or less are never listed, whatever the table.
            Filtro = "(" + Campo_Codigo + " > 0)"

            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' A code is matched exactly, so "007" becomes 7 through Val and gives, for
                        ' units, "(CD_UNIDADE =7)".
                        Filtro = Filtro + " AND (" + Campo_Codigo + " =" + Trim(Str(Val(txt_Texto.Text))) + ")"
                    Case 1
                        If cmb_Metodo.SelectedIndex = 0 Then
                            ' Index 0 of cmb_Metodo means starts-with and any other index means
                            ' contains. Single quotes are doubled so that the text stays inside
                            ' the literal.
                            Filtro = Filtro + " AND (" + Campo_Nome + " Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        Else
                            Filtro = Filtro + " AND (" + Campo_Nome + " Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                        End If
                End Select
            End If

            ' The aliases let one grid and one pair of Retornar methods serve every table. For the
            ' unit key with empty text, this builds "SELECT CD_UNIDADE AS CD_CODIGO, DS_UNIDADE AS
            ' DS_NOME FROM DBO.TBL_MATERIAIS_UNIDADE WHERE ((CD_UNIDADE > 0)) ORDER BY
            ' DS_UNIDADE".
            Comando = "SELECT " + Campo_Codigo + " AS CD_CODIGO, " + Campo_Nome + " AS DS_NOME FROM " + Tabela + " WHERE (" + Filtro + ") ORDER BY " + Campo_Nome

            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            ' DoEvents lets the status text paint before the query blocks the interface thread.
            Application.DoEvents()

            Call Loading_Inicia()
            ' The result goes into a table named "PESQUISA". The DataMember below looks up that
            ' same name, so the two names must match.
            Call Set_Data_Pesquisa(Comando, Dt_Pesquisa, "PESQUISA", 0)

            Bs_Pesquisa.DataSource = Dt_Pesquisa
            Bs_Pesquisa.DataMember = Dt_Pesquisa.Tables("PESQUISA").TableName

            ' The navigation bar and the grid share one BindingSource, so moving the position in
            ' either one moves the other.
            Nav_Bar.BindingSource = Bs_Pesquisa
            dgv_Pesquisa.DataSource = Bs_Pesquisa

            ' With no rows, a message is shown; with rows, focus moves to the grid so that Enter
            ' there selects the current row.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If
            ' Loading_Fim runs on both the success path and the error path, so the loading display
            ' ends even when the query throws.
            Call Loading_Fim()

            st_Pesquisa.Text = "Pronto."
        Catch ex As Exception
            Call Loading_Fim()
            st_Pesquisa.Text = "Pronto."
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Selecionar()
        Try
            ' With an empty grid, nothing is returned and the form stays open.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            ' A key that is not listed here returns nothing, but the form still closes below.
            Select Case frm_Chamou
                Case "frm_Exportar_Outros_Unidade"
                    ' This caller takes several rows at once (Centra_Pesquisa allows it the multiple
                    ' selection), joined by ";" as frm_PesqMateriais_Grupo does for groups.
                    If dgv_Pesquisa.SelectedRows.Count > 1 Then
                        Call Retornar_Varios("frm_Exportar_Outros", "txt_Unidade", "lbl_Unidade")
                    Else
                        ' This branch also handles a single selected row. Retornar reads the
                        ' grid's current row, not the selected rows.
                        Call Retornar("frm_Exportar_Outros", "txt_Unidade", "lbl_Unidade")
                    End If
                Case "frm_Exportar_Outros_Marcas"
                    ' This caller takes several rows at once (Centra_Pesquisa allows it the multiple
                    ' selection), joined by ";" as frm_PesqMateriais_Grupo does for groups.
                    If dgv_Pesquisa.SelectedRows.Count > 1 Then
                        Call Retornar_Varios("frm_Exportar_Outros", "txt_Marca", "lbl_Marca")
                    Else
                        Call Retornar("frm_Exportar_Outros", "txt_Marca", "lbl_Marca")
                    End If
                Case "frm_Importar_Arquivo_Entrada_MD_Unidade_MD"
                    Call Retornar("frm_Importar_Arquivo_Entrada_MD", "txt_Unidade", "lbl_Unidade")
                Case "frm_Importar_Arquivo_Entrada_MD_Tipo_Item_MD"
                    Call Retornar("frm_Importar_Arquivo_Entrada_MD", "txt_Tipo_Item", "lbl_Tipo_Item")
                Case "frm_Importar_Arquivo_MFD_PDV_Cotepe_Tipo_Item"
                    Call Retornar("frm_Importar_Arquivo_MFD_PDV_Cotepe", "txt_Tipo_Item", "lbl_Tipo_Item")
                Case "frm_Importar_Dados_Tipo_Item"
                    Call Retornar("frm_Importar_Dados", "txt_Tipo_Item", "lbl_Tipo_Item")
                Case "frm_Importar_NFCeSAT_Tipo_Item"
                    Call Retornar("frm_Importar_NFCeSAT", "txt_Tipo_Item", "lbl_Tipo_Item")
                Case "frm_Importar_Extrato_Bancario_Conta_Corrente"
                    Call Retornar("frm_Importar_Extrato_Bancario", "txt_Conta_Corrente", "lbl_Conta_Corrente")
                Case "frm_Importar_SITEF_Conta_Corrente"
                    Call Retornar("frm_Importar_SITEF", "txt_Conta_Corrente", "lbl_Conta_Corrente")
                Case "frm_Importar_SITEF_Debito_Conta_Corrente"
                    Call Retornar("frm_Importar_SITEF", "txt_Conta_Corrente_Debito", "lbl_Conta_Corrente_Debito")
                Case "frm_Importar_SITEF_Diversos_Conta_Corrente"
                    Call Retornar("frm_Importar_SITEF", "txt_Conta_Corrente_Diversos", "lbl_Conta_Corrente_Diversos")
                Case "frm_Exportar_FCI_Marcas"
                    Call Retornar("frm_Exportar_FCI", "txt_Marca", "lbl_Marca")
                Case "frm_Importar_Dados_TabelaContabil"
                    Call Retornar("frm_Importar_Dados", "txt_TabelaContabil", "lbl_TabelaContabil")
                Case "frm_Importar_SPED_Genero_Importar"
                    Call Retornar("frm_Importar_SPED", "txt_Genero", "lbl_Genero")
                Case "frm_Importar_Dados_Genero"
                    Call Retornar("frm_Importar_Dados", "txt_Genero", "lbl_Genero")
                Case "frm_Importar_SPED_Tpo_Documento_Importar"
                    Call Retornar("frm_Importar_SPED", "txt_Tpo_Documento", "lbl_Tpo_Documento")
                Case "frm_Importar_Dados_ModeloRateio"
                    Call Retornar("frm_Importar_Dados", "txtModeloRateio", "lblModeloRateio")
                Case "frm_Importar_SPED_Carteira"
                    Call Retornar("frm_Importar_SPED", "txt_Carteira", "lbl_Carteira")
                Case "frm_Importar_SPED_Diversos_Carteira"
                    Call Retornar("frm_Importar_SPED", "txt_Carteira_Diversos", "lbl_Carteira_Diversos")
                Case "frm_Importar_SITEF_Carteira"
                    Call Retornar("frm_Importar_SITEF", "txt_Carteira", "lbl_Carteira")
                Case "frm_Importar_SITEF_Debito_Carteira"
                    Call Retornar("frm_Importar_SITEF", "txt_Carteira_Debito", "lbl_Carteira_Debito")
                Case "frm_Importar_SITEF_Diversos_Carteira"
                    Call Retornar("frm_Importar_SITEF", "txt_Carteira_Diversos", "lbl_Carteira_Diversos")
                Case "frm_Importar_Dados_Carteira"
                    Call Retornar("frm_Importar_Dados", "txt_Carteira", "lbl_Carteira")
                Case "frm_Importar_SPED_FormaPagto"
                    Call Retornar("frm_Importar_SPED", "txt_FormaPagamento", "lbl_FormaPagamento")
                Case "frm_Importar_SPED_Diversos_FormaPagto"
                    Call Retornar("frm_Importar_SPED", "txt_Forma_Pagamento_Diversos", "lbl_Forma_Pagamento_Diversos")
                Case "frm_Importar_SITEF_FormaPagto"
                    Call Retornar("frm_Importar_SITEF", "txt_FormaPagamento", "lbl_FormaPagamento")
                Case "frm_Importar_SITEF_Debito_FormaPagto"
                    Call Retornar("frm_Importar_SITEF", "txt_Forma_Pagamento_Debito", "lbl_Forma_Pagamento_Debito")
                Case "frm_Importar_SITEF_Diversos_FormaPagto"
                    Call Retornar("frm_Importar_SITEF", "txt_Forma_Pagamento_Diversos", "lbl_Forma_Pagamento_Diversos")
                Case "frm_Importar_Dados_FormaPagto"
                    Call Retornar("frm_Importar_Dados", "txt_FormaPagamento", "lbl_FormaPagamento")
                Case "frm_Importar_NFCeSAT_FormaPagto"
                    Call Retornar("frm_Importar_NFCeSAT", "txt_FormaPagamento", "lbl_FormaPagamento")
            End Select

            ' Closing raises FormClosed, which clears frm_Nome and frm_Chamou. Anything that needs
            ' the caller key must therefore run before this line.
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the chosen row back to the screen that opened the search: its code field gets CD_CODIGO and
    ''' its name label DS_NOME. The screen is found among the open forms by name.
    ''' </summary>
    Private Sub Retornar(Formulario As String, Campo_Codigo As String, Campo_Descricao As String)
        ' The target form is looked up by its Name among the open forms. If it is closed, nothing
        ' is written.
        Dim Tela As Form = Application.OpenForms(Formulario)
        If Tela Is Nothing Then Exit Sub

        ' Find with True also searches nested containers. Every control with that name is filled,
        ' and if no control matches, nothing happens.
        For Each Campo As Control In Tela.Controls.Find(Campo_Codigo, True)
            ' Only the current row is sent back: when several rows are selected under a single-row
            ' key, just the row holding the cursor is returned.
            Campo.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value.ToString
            Call Provider_Erro(ErrorProvider, Campo, "")
        Next
        For Each Campo As Control In Tela.Controls.Find(Campo_Descricao, True)
            Campo.Text = dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value.ToString
        Next
        SendKeys.Send("{TAB}")
    End Sub

    ''' <summary>
    ''' This is called only when more than one row is selected, so Codigos is never empty. Codes are
    ''' taken from the CD_CODIGO alias in grid order, so selected rows with codes 4 and 9 give
    ''' "4;9;".
    ''' </summary>
    Private Sub Retornar_Varios(Formulario As String, Campo_Codigo As String, Campo_Descricao As String)
        Dim Tela As Form = Application.OpenForms(Formulario)
        If Tela Is Nothing Then Exit Sub

        Dim Codigos As String = ""
        For i As Integer = 0 To dgv_Pesquisa.RowCount - 1
            If dgv_Pesquisa.Rows(i).Selected Then
                Codigos = Codigos & dgv_Pesquisa.Rows(i).Cells("CD_CODIGO").Value & ";"
            End If
        Next
        For Each Campo As Control In Tela.Controls.Find(Campo_Codigo, True)
            ' The trailing separator is cut, so "4;9;" becomes "4;9".
            Campo.Text = Mid(Codigos, 1, Len(Codigos) - 1)
            Call Provider_Erro(ErrorProvider, Campo, "")
        Next
        For Each Campo As Control In Tela.Controls.Find(Campo_Descricao, True)
            ' One label cannot show several names, so it receives a fixed marker instead.
            Campo.Text = "SELEÇÃO MULTIPLA"
        Next
        SendKeys.Send("{TAB}")
    End Sub

    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = img_Menus
            ' The icons are taken by position in img_Menus, so reordering that list changes the
            ' icon on every one of these buttons.
            btn_Pesquisar.Image = img_Menus.Images(3)
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_MultiSelecao.Image = img_Menus.Images(11)
            btn_Informacao.Image = img_Menus.Images(8)
            btn_Sair.Image = img_Menus.Images(9)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try
            ' This runs at Load, before any search has bound data, so the CD_CODIGO column must
            ' already exist in the grid. If it does not, the lookup fails and the error is passed
            ' to Trata_Erros.
            dgv_Pesquisa.Columns("CD_CODIGO").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            ' With column generation off, later binding adds no columns beyond those the grid
            ' already has.
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)
            ' The status hint follows the field chosen in cmb_Campos: index 0 is the code and
            ' index 1 the name.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código."
                Case 1
                    st_Pesquisa.Text = "Descrição."
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Call SemFocus(txt_Texto, 1)
    End Sub

    Private Sub frm_PesqPadrao_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing both keys ensures the next opening takes its caller from the new frm_Nome
        ' instead of reusing this caller's key.
        frm_Nome = String.Empty
        frm_Chamou = String.Empty
    End Sub

    Private Sub frm_PesqPadrao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' The search shortcut without Shift runs the search. btn_Pesquisar sends this same
            ' key, so the button and the shortcut share one path.
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqPadrao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Select Case Asc(e.KeyChar)
            ' The Enter character is swallowed here. The search itself runs from
            ' txt_Texto_KeyDown, and selection runs from the grid's KeyDown.
            Case 13
                e.Handled = True
            ' Escape closes the form, which also clears the caller keys.
            Case 27
                Me.Close()
        End Select
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        If e.KeyCode = Keys.Enter Then Call Pesquisar()
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' For the code field, the typed character is replaced by what Numeros returns
                    ' for its character code. For the name field, it is replaced by what Letras
                    ' returns.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case Else
                    e.KeyChar = Letras(e.KeyChar, False)
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        ' Changing the method reruns the search only when there is text, so switching modes on an
        ' empty box runs no query.
        If Trim(txt_Texto.Text) <> "" Then Call Pesquisar()
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            ' A code is matched by equality, so the starts-with or contains choice does not apply.
            cmb_Metodo.Enabled = (cmb_Campos.SelectedIndex <> 0)
            ' The text is cleared so that a value typed for one field is not searched against
            ' another.
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_PesqPadrao_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Alinha_Header()
    End Sub

    Private Sub frm_PesqPadrao_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            ' The caller key is settled before Tabela_Pesquisa runs, because the title depends on
            ' it. An unknown key leaves the title as "Pesquisa " alone.
            Call Carrega_Configuracoes_Formulario(Me)
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If
            Dim Titulo As String = "", Tabela As String = "", Campo_Codigo As String = "", Campo_Nome As String = ""
            Call Tabela_Pesquisa(Titulo, Tabela, Campo_Codigo, Campo_Nome)
            Me.Text = "Pesquisa " + Titulo
            ' Setting the field index raises cmb_Campos_SelectedIndexChanged whenever the index
            ' actually changes. That handler clears the text and enables or disables cmb_Metodo
            ' before the method is set below.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        ' The button sends the search shortcut's key, named by Busca_Descricao_Tecla and wrapped
        ' in braces, so the search runs through frm_PesqPadrao_KeyDown.
        SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Pesquisar) + "}")
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        ' This button ends the selection the same way a double-click or Enter on the grid does.
        Call Selecionar()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        If e.KeyCode = Keys.Enter Then Call Selecionar()
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            Dim Titulo As String = "", Tabela As String = "", Campo_Codigo As String = "", Campo_Nome As String = ""
            Call Tabela_Pesquisa(Titulo, Tabela, Campo_Codigo, Campo_Nome)
            ' The "DBO." prefix is removed, so "DBO.TBL_MATERIAIS_MARCA" is passed twice as
            ' "TBL_MATERIAIS_MARCA". An unknown key passes an empty name.
            Call Informacao_Tabelas(Me, Replace(Tabela, "DBO.", ""), Replace(Tabela, "DBO.", ""))
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class
