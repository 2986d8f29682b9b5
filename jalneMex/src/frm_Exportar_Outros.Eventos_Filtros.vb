' Event handlers for the filter fields of the export form. Each code text box filters its
' keystrokes, and on a configured key it opens the same search form as its button. On Validating
' it looks the code up through the shared ADO connection in Variaveis.CnBanco, then either shows
' the description in the matching label or marks the box through Variaveis.ErrorProvider. Search
' buttons set frm_Nome before calling Centra_Pesquisa. The file-type combo rebuilds the option
' checklist and then always calls Configura_Filtros. The Filial lookup also reads
' txt_Empresa.Text, so that box must already hold a numeric code.
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the typed code in TBL_EMPRESAS. A missing code cancels validation, so focus stays
    ''' in the box. Non-numeric text, including an empty box, only sets an error and lets focus
    ''' leave.
    ''' </summary>
    Private Sub txt_Empresa_Validating(sender As Object, e As CancelEventArgs) Handles txt_Empresa.Validating
        Try
            ' When the box holds the shared Variaveis.txt_DescCampo value, no lookup runs and the
            ' error state is left as it was.
            If txt_Empresa.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            ' IsNumeric decides the branch. For example, "12" goes to the query, while "" or "abc"
            ' goes to the Else branch, which clears lbl_Empresa.
            If IsNumeric(txt_Empresa.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Empresa."
                ' Processes pending messages so the status text is painted before the query blocks
                ' the UI thread.
                Application.DoEvents()
                Dim Rstemp As Recordset
                Dim Rs_Empresa_Titulo As String
                Rstemp = New ADODB.Recordset
                Rstemp.ActiveConnection = Variaveis.CnBanco
                ' A client-side cursor makes ADO fetch the rows locally, which is what lets
                ' RecordCount below report the real row count.
                Rstemp.CursorLocation = CursorLocationEnum.adUseClient
                ' The numeric text is inserted directly into the WHERE clause. For example, "12"
                ' gives "... WHERE CD_EMPRESA = 12".
                Rs_Empresa_Titulo = "SELECT CD_EMPRESA, DS_EMPRESA, NR_CNPJCPF FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text
                Rstemp.Open(Rs_Empresa_Titulo, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Rs_Empresa_Titulo = String.Empty
                ' Zero rows sets the error and cancels the Validating event, so the user cannot
                ' leave the box until the code is changed.
                If Rstemp.RecordCount = 0 Then
                    Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                    e.Cancel = True
                Else
                    ' Takes DS_EMPRESA from the first row returned.
                    lbl_Empresa.Text = Rstemp.Fields("DS_EMPRESA").Value
                    ' An empty message is what every success path passes to reset the box's error
                    ' indicator.
                    Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "")
                End If
                ' The recordset is closed and released on both the found and not-found branches.
                Rstemp.Close()
                Rstemp = Nothing
            Else
                lbl_Empresa.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
            End If
        Catch ex As Exception
            ' Any exception is passed to Trata_Erros with the handler's name appended, so it never
            ' reaches the form. An e.Cancel set earlier in the handler still stands.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click
        Try
            ' frm_Nome is assigned before the search form opens. Product, SubGrupo and Marca
            ' append a suffix, so each of them passes a different value.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_Filial_GotFocus(sender As Object, e As EventArgs) Handles txt_Filial.GotFocus
        ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub
    Private Sub txt_Filial_LostFocus(sender As Object, e As EventArgs) Handles txt_Filial.LostFocus
        SemFocus(txt_Filial, 1)
    End Sub
    Private Sub txt_Filial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Filial.KeyPress
        ' Each keystroke is replaced by whatever Numeros returns for its character code. Filial,
        ' Marca and Unidade use Numeros, while the other boxes use NumerosP.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Filial_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the same search as clicking btn_Filial.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Like the Empresa check, but the query also filters by the current company code.
    ''' </summary>
    Private Sub txt_Filial_Validating(sender As Object, e As CancelEventArgs) Handles txt_Filial.Validating
        Try
            ' An empty box is checked before the txt_DescCampo comparison. It sets the
            ' required-field error and exits without cancelling.
            If txt_Filial.Text = "" Then
                Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                Exit Sub
            End If
            If txt_Filial.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Filial.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()
                Dim Rstemp As Recordset
                Dim Rs_Filial_Titulo As String
                Rstemp = New ADODB.Recordset
                Rstemp.ActiveConnection = Variaveis.CnBanco
                Rstemp.CursorLocation = CursorLocationEnum.adUseClient
                ' The query uses both codes. For example, filial "3" with company "12" gives
                ' "WHERE CD_FILIAL = 3 AND CD_EMPRESA = 12". If txt_Empresa is not numeric, the
                ' statement fails and the Catch reports it.
                Rs_Filial_Titulo = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text
                Rstemp.Open(Rs_Filial_Titulo, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Rs_Filial_Titulo = String.Empty
                If Rstemp.RecordCount = 0 Then
                    Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                    ' Cancelling keeps focus in txt_Filial until a code exists for that company.
                    e.Cancel = True
                Else
                    lbl_Filial.Text = Rstemp.Fields("DS_FILIAL").Value
                    Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "")
                End If
                Rstemp.Close()
                Rstemp = Nothing
            Else
                ' Non-numeric, non-empty text clears the label and shows the same required message
                ' as the empty case, without cancelling.
                lbl_Filial.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the branch search form under this form's plain name.
    ''' </summary>
    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        ComFocus(txt_Entidade, "Código da Entidade.", 1)
    End Sub
    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        SemFocus(txt_Entidade, 1)
    End Sub
    Private Sub txt_Entidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Entidade.KeyPress
        ' NumerosP decides what each typed character becomes.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Entidade_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Same lookup pattern against TBL_ENTIDADES. Unlike Empresa and Filial, a non-numeric value is
    ''' accepted silently.
    ''' </summary>
    Private Sub txt_Entidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_Entidade.Validating
        Try
            If txt_Entidade.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Entidade.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Entidade."
                Application.DoEvents()
                Dim Rstemp As Recordset
                Dim Rs_Entidade_Titulo As String
                Rstemp = New ADODB.Recordset
                Rstemp.ActiveConnection = Variaveis.CnBanco
                Rstemp.CursorLocation = CursorLocationEnum.adUseClient
                Rs_Entidade_Titulo = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Entidade.Text
                Rstemp.Open(Rs_Entidade_Titulo, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Rs_Entidade_Titulo = String.Empty
                If Rstemp.RecordCount = 0 Then
                    Provider_Erro(Variaveis.ErrorProvider, txt_Entidade, "Nenhuma Entidade com este Código.")
                    e.Cancel = True
                Else
                    lbl_Entidade.Text = Rstemp.Fields("DS_ENTIDADE").Value
                    Provider_Erro(Variaveis.ErrorProvider, txt_Entidade, "")
                End If
                Rstemp.Close()
                Rstemp = Nothing
            Else
                lbl_Entidade.Text = ""
                ' Non-numeric text clears both the label and the error, so the box acts as an
                ' optional filter.
                Provider_Erro(Variaveis.ErrorProvider, txt_Entidade, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        Try
            frm_Nome = Me.Name
            ' The entity search is opened with the "frm_Clientes" argument.
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_Cod_Revenda_GotFocus(sender As Object, e As EventArgs) Handles txt_Cod_Revenda.GotFocus
        ' Here the last argument to ComFocus is 0, while SemFocus below receives 1.
        ComFocus(txt_Cod_Revenda, "Código da Revenda.", 0)
    End Sub
    Private Sub txt_Cod_Revenda_LostFocus(sender As Object, e As EventArgs) Handles txt_Cod_Revenda.LostFocus
        SemFocus(txt_Cod_Revenda, 1)
    End Sub
    Private Sub txt_Cod_Revenda_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cod_Revenda.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Only a numeric check runs for this box. There is no database lookup and the event is never
    ''' cancelled, so a wrong code only shows an error.
    ''' </summary>
    Private Sub txt_Cod_Revenda_Validating(sender As Object, e As CancelEventArgs) Handles txt_Cod_Revenda.Validating
        Try
            If Not IsNumeric(txt_Cod_Revenda.Text) Then
                Provider_Erro(Variaveis.ErrorProvider, txt_Cod_Revenda, "Código da Revenda é Obrigatório.")
            Else
                Provider_Erro(Variaveis.ErrorProvider, txt_Cod_Revenda, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the option checklist for the selected export type. The index values are fixed
    ''' positions in cmb_TipoArquivo's item list.
    ''' </summary>
    Private Sub cmb_TipoArquivo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_TipoArquivo.SelectedIndexChanged
        ' The list is cleared first so options from the previously chosen type do not carry over.
        ' Types without a Case end up with an empty list.
        ckd_Opcoes.Items.Clear()
        Select Case cmb_TipoArquivo.SelectedIndex
            ' Indices 0 and 24 offer the same two options.
            Case 0, 24
                ckd_Opcoes.Items.Add("Estoque")
                ckd_Opcoes.Items.Add("Estoque Movimentação")
            Case 1
                ckd_Opcoes.Items.Add("Saidas")
            Case 5
                ' The second argument of CheckedListBox.Items.Add adds the option unchecked.
                ckd_Opcoes.Items.Add("Agrupar Agente Regulado Empresa", False)
            Case 16
                ' Copies the start date into the end date, so type 16 starts with a one-day range.
                txt_DtFinal.Text = txt_DtInicial.Text
            Case 25
                ckd_Opcoes.Items.Add("Venda")
                ckd_Opcoes.Items.Add("Estoque")
                ' Type 25 gets two options and the same one-day date default as type 16.
                txt_DtFinal.Text = txt_DtInicial.Text
            Case 17
                ckd_Opcoes.Items.Add("CANAL")
                ckd_Opcoes.Items.Add("CATEGORIA PRODUTOS")
                ckd_Opcoes.Items.Add("CLIENTES")
                ckd_Opcoes.Items.Add("CONDIÇÕES DE PAGAMENTO")
                ckd_Opcoes.Items.Add("PRODUTOS")
                ckd_Opcoes.Items.Add("TABELAS DE PREÇO")
            Case 22
                ckd_Opcoes.Items.Add("Movimento Livro")
                ckd_Opcoes.Items.Add("Receituário - Resp. Estabelecimento")
                ckd_Opcoes.Items.Add("Receituário - Resp. Técnico")
            Case 26
                ' Months in the combo are zero-based. For example, in March Month is 3, so index 2
                ' is selected.
                cmbMeses.SelectedIndex = Date.Now.Month - 1
                ' Only type 26 calls SelecionarTodosRamosDeAtividade. Type 28 only resets the
                ' month.
                SelecionarTodosRamosDeAtividade()
            Case 28
                cmbMeses.SelectedIndex = Date.Now.Month - 1
            Case 29
                ckd_Opcoes.Items.Add("DPCA1")
                ckd_Opcoes.Items.Add("DPCA2")

                ' For type 29, the product, group, subgroup and brand boxes are disabled after its
                ' two options are added.
                txt_Produto.Enabled = False
                txt_Grupo.Enabled = False
                txt_SubGrupo.Enabled = False
                txt_Marca.Enabled = False
        End Select
        ' Configura_Filtros runs after every selection, including indices with no Case.
        Configura_Filtros()
    End Sub
    Private Sub txt_Produto_GotFocus(sender As Object, e As EventArgs) Handles txt_Produto.GotFocus
        ComFocus(txt_Produto, "Código do Produto.", 0)
    End Sub
    Private Sub txt_Produto_LostFocus(sender As Object, e As EventArgs) Handles txt_Produto.LostFocus
        SemFocus(txt_Produto, 1)
    End Sub
    Private Sub txt_Produto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Produto.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Produto_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_Produto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Produto.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Looks the code up in SEL_MATERIAIS and shows DS_MATERIAL. Non-numeric text clears the label
    ''' and error, so the product filter is optional.
    ''' </summary>
    Private Sub txt_Produto_Validating(sender As Object, e As CancelEventArgs) Handles txt_Produto.Validating
        Try
            ' The txt_DescCampo value skips the lookup, as in the other boxes.
            If txt_Produto.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Produto.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Produto."
                Application.DoEvents()
                Dim Rstemp As Recordset
                Dim Rs_Produtos_Titulo As String
                Rstemp = New ADODB.Recordset
                Rstemp.ActiveConnection = Variaveis.CnBanco
                Rstemp.CursorLocation = CursorLocationEnum.adUseClient
                Rs_Produtos_Titulo = "SELECT DS_MATERIAL FROM DBO.SEL_MATERIAIS WHERE CD_MATERIAL = " & txt_Produto.Text
                Rstemp.Open(Rs_Produtos_Titulo, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Rs_Produtos_Titulo = String.Empty
                If Rstemp.RecordCount = 0 Then
                    Provider_Erro(Variaveis.ErrorProvider, txt_Produto, "Nenhum Produto com este Código.")
                    ' An unknown product code keeps focus in the box.
                    e.Cancel = True
                Else
                    lbl_Produto.Text = Rstemp.Fields("DS_MATERIAL").Value
                    Provider_Erro(Variaveis.ErrorProvider, txt_Produto, "")
                End If
                Rstemp.Close()
                Rstemp = Nothing
            Else
                lbl_Produto.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Produto, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub btn_Produto_Click(sender As Object, e As EventArgs) Handles btn_Produto.Click
        Try
            ' The "_Produtos" suffix makes the value passed through frm_Nome differ from the other
            ' search buttons.
            frm_Nome = Me.Name & "_Produtos"
            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_SubGrupo_GotFocus(sender As Object, e As EventArgs) Handles txt_SubGrupo.GotFocus
        ComFocus(txt_SubGrupo, "Código do Sub-Grupo.", 1)
    End Sub
    Private Sub txt_SubGrupo_LostFocus(sender As Object, e As EventArgs) Handles txt_SubGrupo.LostFocus
        SemFocus(txt_SubGrupo, 1)
    End Sub
    Private Sub txt_SubGrupo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_SubGrupo.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_SubGrupo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_SubGrupo.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_SubGrupo_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern against TBL_MATERIAIS_SUBGRUPO, filtering by CD_SUBGRUPO only.
    ''' </summary>
    Private Sub txt_SubGrupo_Validating(sender As Object, e As CancelEventArgs) Handles txt_SubGrupo.Validating
        Try
            If txt_SubGrupo.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_SubGrupo.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando SubGrupo."
                Application.DoEvents()
                Dim Rstemp As Recordset
                Dim Rs_SubGrupo_Titulo As String
                Rstemp = New ADODB.Recordset
                Rstemp.ActiveConnection = Variaveis.CnBanco
                Rstemp.CursorLocation = CursorLocationEnum.adUseClient
                Rs_SubGrupo_Titulo = "SELECT CD_SUBGRUPO, DS_SUBGRUPO FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = " & txt_SubGrupo.Text
                Rstemp.Open(Rs_SubGrupo_Titulo, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Rs_SubGrupo_Titulo = String.Empty
                If Rstemp.RecordCount = 0 Then
                    Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "Nenhum Sub-Grupo com este Código.")
                    e.Cancel = True
                Else
                    ' The label shows DS_SUBGRUPO from the first matching row.
                    lbl_SubGrupo.Text = Rstemp.Fields("DS_SUBGRUPO").Value
                    Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "")
                End If
                Rstemp.Close()
                Rstemp = Nothing
            Else
                lbl_SubGrupo.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub btn_SubGrupo_Click(sender As Object, e As EventArgs) Handles btn_SubGrupo.Click
        Try
            ' The "_SubGrupos" suffix sets this search apart from the product and brand searches,
            ' which open other forms.
            frm_Nome = Me.Name & "_SubGrupos"
            Centra_Pesquisa(frm_PesqMateriais_SubGrupo, "frm_Materiais_SubGrupo", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_Marca_GotFocus(sender As Object, e As EventArgs) Handles txt_Marca.GotFocus
        ComFocus(txt_Marca, "Código da Marca.", 0)
    End Sub
    Private Sub txt_Marca_LostFocus(sender As Object, e As EventArgs) Handles txt_Marca.LostFocus
        SemFocus(txt_Marca, 1)
    End Sub
    Private Sub txt_Marca_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Marca.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Marca_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_Marca_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Marca.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Same pattern against TBL_MATERIAIS_MARCA. An unknown numeric code cancels validation, and
    ''' non-numeric text is accepted with the label cleared.
    ''' </summary>
    Private Sub txt_Marca_Validating(sender As Object, e As CancelEventArgs) Handles txt_Marca.Validating
        Try
            If txt_Marca.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Marca.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Marca."
                Application.DoEvents()
                Dim Rstemp As Recordset
                Dim Rs_Marca_Titulo As String
                Rstemp = New ADODB.Recordset
                Rstemp.ActiveConnection = Variaveis.CnBanco
                Rstemp.CursorLocation = CursorLocationEnum.adUseClient
                Rs_Marca_Titulo = "SELECT DS_MARCA FROM DBO.TBL_MATERIAIS_MARCA WHERE CD_MARCA = " & txt_Marca.Text
                Rstemp.Open(Rs_Marca_Titulo, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Rs_Marca_Titulo = String.Empty
                If Rstemp.RecordCount = 0 Then
                    Provider_Erro(Variaveis.ErrorProvider, txt_Marca, "Nenhuma Marca com este Código.")
                    e.Cancel = True
                Else
                    lbl_Marca.Text = Rstemp.Fields("DS_MARCA").Value
                    Provider_Erro(Variaveis.ErrorProvider, txt_Marca, "")
                End If
                Rstemp.Close()
                Rstemp = Nothing
            Else
                lbl_Marca.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Marca, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub btn_Marca_Click(sender As Object, e As EventArgs) Handles btn_Marca.Click
        Try
            ' Uses frm_PesqPadrao with "frm_Materiais_Marca" and the "_Marcas" suffix, while the
            ' product and subgroup searches use their own forms.
            frm_Nome = Me.Name & "_Marcas"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Materiais_Marca", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_Unidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Unidade.GotFocus
        ComFocus(txt_Unidade, "Código da Unidade.", 0)
    End Sub
    Private Sub txt_Unidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Unidade.LostFocus
        SemFocus(txt_Unidade, 1)
    End Sub
    ''' <summary>
    ''' The Cd_Campo_Pesq key opens the same search as btn_Unidade.
    ''' </summary>
    Private Sub txt_Unidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Unidade.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Unidade_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_Unidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Unidade.KeyPress
        ' Typed characters pass through Numeros, the same as Filial and Marca.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
End Class
