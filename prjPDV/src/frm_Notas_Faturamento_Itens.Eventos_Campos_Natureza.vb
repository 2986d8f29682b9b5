' Handles the focus, keystroke and validation events for an invoice item's total, IPI rate, ICMS
' base reduction and salesperson code, and looks up the item's CME code and the user and company
' settings. Each value field follows the same cycle: GotFocus calls ComFocus with a caption,
' KeyPress filters the character through NumerosD or Numeros, LostFocus calls SemFocus, and
' Validating calls Formata_Campos unless the text equals txt_DescCampo. The salesperson and CME
' lookups query the database through Abrir_RecordSet with client-side cursors and write the
' results straight into the form's fields. The settings loaders copy database columns into shared
' variables. Exceptions are passed to Trata_Erros with the handler's name instead of being
' rethrown.
Imports System.ComponentModel

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

#Region "Declarações - Gerais"

#End Region

#Region "Quando o Campo Receber o Foco"

    ''' <summary>
    ''' ComFocus receives the control and the caption shown for it. The caption differs for each
    ''' field that uses this handler pattern below.
    ''' </summary>
    Private Sub txt_VlTotal_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles ed_VlTotal.GotFocus
        Call ComFocus(ed_VlTotal, "Valor Total do Produtos.", 0)
    End Sub

#End Region

#Region "Teclas Pressionadas no campo"

    Private Sub txt_VlTotal_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ed_VlTotal.KeyPress
        ' The keystroke's character code and the active control's current text go to NumerosD. The
        ' character code it returns replaces the typed key. While this field has focus, the active
        ' control is this field.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

#End Region

#Region "Quando o Campo Perder o Foco"

    Private Sub txt_VlTotal_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles ed_VlTotal.LostFocus

        ' Every field in this file calls SemFocus with the same argument, 1.
        Call SemFocus(ed_VlTotal, 1)

    End Sub

    Private Sub txt_VlTotal_Validating(sender As Object, e As CancelEventArgs) Handles ed_VlTotal.Validating

        Try

            ' When the text equals txt_DescCampo, nothing is reformatted. Exit Sub inside a Try
            ' leaves the handler normally.
            If ed_VlTotal.Text = txt_DescCampo Then Exit Sub

            ' Formata_Campos takes no argument naming this field, so the same call serves every
            ' field's Validating handler.
            Call Formata_Campos()

        Catch ex As Exception
            ' Errors are reported here, not rethrown, and e.Cancel is left unset, so focus can
            ' still leave the field after a failure.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Quando o Campo Receber o Foco"

    Private Sub txt_AliquotaIPI_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_AliquotaIPI.GotFocus

        Call ComFocus(txt_AliquotaIPI, "Aliquota de IPI.", 0)

    End Sub

#End Region

#Region "Teclas Pressionadas no campo"

    Private Sub txt_AliquotaIPI_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_AliquotaIPI.KeyPress

        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))

    End Sub

#End Region

#Region "Quando o Campo Perder o Foco"

    Private Sub txt_AliquotaIPI_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_AliquotaIPI.LostFocus

        Call SemFocus(txt_AliquotaIPI, 1)

    End Sub

    Private Sub txt_AliquotaIPI_Validating(sender As Object, e As CancelEventArgs) Handles txt_AliquotaIPI.Validating

        Try

            If txt_AliquotaIPI.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Quando o Campo Receber o Foco"

    Private Sub txt_PrReducao_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_PrReducao.GotFocus

        Call ComFocus(txt_PrReducao, "Percentual de Redução da Base de Calculo do ICMS.", 0)

    End Sub

#End Region

#Region "Teclas Pressionadas no campo"

    Private Sub txt_PrReducao_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_PrReducao.KeyPress

        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))

    End Sub

#End Region

#Region "Quando o Campo Perder o Foco"

    ''' <summary>
    ''' Unlike the other LostFocus handlers in this file, this one wraps SemFocus in a Try, so a
    ''' failure there is reported through Trata_Erros.
    ''' </summary>
    Private Sub txt_PrReducao_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_PrReducao.LostFocus

        Try

            Call SemFocus(txt_PrReducao, 1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_PrReducao_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrReducao.Validating

        Try

            If txt_PrReducao.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Quando o Campo Receber o Foco"

    Private Sub txt_Vendedor_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Vendedor.GotFocus

        Call ComFocus(txt_Vendedor, "Código do Vendedor.", 0)

    End Sub

#End Region

#Region "Quando o Campo Perder o Foco"

    Private Sub txt_Vendedor_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Vendedor.LostFocus

        Call SemFocus(txt_Vendedor, 1)

    End Sub

#End Region

#Region "Teclas Pressionadas no campo"

    Private Sub txt_Vendedor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Vendedor.KeyPress

        ' Codes use Numeros, which gets only the character code and not the current text, as
        ' NumerosD does.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Vendedor_Validating(sender As Object, e As CancelEventArgs) Handles txt_Vendedor.Validating

        Try

            ' An empty code shows the error and clears the name but does not set e.Cancel, so the
            ' user can still leave the field blank.
            If txt_Vendedor.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
                lbl_Vendedor.Text = ""
            Else

                ' The IsNumeric check comes before the text is concatenated, unquoted, into the
                ' WHERE clause below.
                If IsNumeric(txt_Vendedor.Text) Then

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                    ' DoEvents lets the status message repaint before the blocking query runs.
                    Application.DoEvents()

                    Dim Rst_QConsulta As New ADODB.Recordset
                    Dim Consulta As String

                    With Rst_QConsulta
                        .ActiveConnection = CnBanco
                        ' A client-side cursor is what makes RecordCount below report the actual
                        ' number of rows.
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        ' The row must be a salesperson (X_VENDEDOR = 1). It must also have no
                        ' branch restriction, match the current branch exactly, or list the branch
                        ' in a semicolon-separated list. Wrapping the list in semicolons lets the
                        ' first and last entries match. For example, "2;5;9" becomes ";2;5;9;",
                        ' which branch 5 matches with "%;5;%" and branch 55 does not.
                        ' Get_Filtro_Entidade_Filial appends any further condition.
                        Consulta = "SELECT DS_ENTIDADE, PR_COMISSAO, CD_ALMOXARIFADO, DS_ALMOXARIFADO FROM DBO.SEL_VENDEDORES_PESQUISA_SIMPLIFICADA " & _
                                   "WHERE CD_ENTIDADE = " & txt_Vendedor.Text & " " & _
                                   "AND X_VENDEDOR = 1 " & _
                                   "AND (DS_FILIAIS_ACESSO IS NULL OR " & _
                                        "DS_FILIAIS_ACESSO = '" & Codigo_Filial & "' OR " & _
                                        "';' + DS_FILIAIS_ACESSO + ';' LIKE '%;" & Codigo_Filial & ";%')" & _
                                   Get_Filtro_Entidade_Filial(Me)

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_QConsulta, Consulta)

                        Consulta = String.Empty

                        ' The inner Finally closes the recordset even if reading a field throws.
                        ' The outer Catch then reports the error.
                        Try
                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Vendedor com este Código.")
                            ' Cancelling keeps focus in the field until an existing salesperson
                            ' code is entered.
                            e.Cancel = True
                        Else
                            lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
                            ' The commission is copied only when it is positive. A zero commission
                            ' leaves whatever txt_PrComissao already holds.
                            If CDbl(.Fields("PR_COMISSAO").Value) > 0 Then
                                txt_PrComissao.Text = .Fields("PR_COMISSAO").Value
                            End If
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")

                            ' The salesperson's own warehouse takes priority. Without one, the
                            ' default warehouse is used if its code is numeric. Otherwise both
                            ' warehouse fields keep their current values.
                            If Not IsDBNull(.Fields("CD_ALMOXARIFADO").Value) Then
                                txt_Almoxarifado.Text = .Fields("CD_ALMOXARIFADO").Value
                                lbl_Almoxarifado.Text = .Fields("DS_ALMOXARIFADO").Value
                            ElseIf IsNumeric(Cod_Almoxarifado_Padrao) Then
                                txt_Almoxarifado.Text = Cod_Almoxarifado_Padrao
                                lbl_Almoxarifado.Text = Ds_Almoxarifado_Padrao
                            End If

                        End If

                        Finally
                        .Close()
                        Rst_QConsulta = Nothing
                        End Try
                    End With

                Else
                    lbl_Vendedor.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Botao Pesquisar Entidades"

    Private Sub btn_Vendedor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Vendedor.Click

        Try

            ' frm_Nome is set to the plain form name before the search opens. The buy-order
            ' customer and warehouse buttons of this class add suffixes, so the three lookups
            ' leave different values in frm_Nome.
            frm_Nome = Me.Name

            frm_PesqEntidades.Text = "Pesquisa Vendedores"
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Evento Tecla Pressionada"

    Private Sub txt_Vendedor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Vendedor.KeyDown

        Try

            ' The configured search key opens the salesperson search by calling the button handler
            ' directly, passing the KeyEventArgs as its EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Vendedor_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Busca CME Produto"

    ''' <summary>
    ''' Resolves the item's CME code in four tiers, in this order: the product's company-specific
    ''' row, the product row, the product's subgroup, and the branch. The first tier whose chosen
    ''' column holds a numeric code fills txt_CME and lbl_CME, clears txt_DescCampo, closes its
    ''' recordset and exits. The DUF columns are used when the customer's state equals the branch's
    ''' state, and the FUF columns otherwise.
    ''' </summary>
    Private Sub Busca_Natureza()

        Try

            st_Status.Text = "Aguarde... Buscando Natureza - Conforme Configurações."
            Application.DoEvents()

            Dim Consulta As String
            Dim Rst_QConsulta As ADODB.Recordset
            ' Codigo_Grupo starts at 0, so the subgroup query still has a value when the product
            ' row is not found. Assigning 0 to a String stores "0".
            Dim Codigo_Grupo As String = 0
            Dim Codigo_Produto As String

            Codigo_Produto = txt_Produto.Text

            ' A non-numeric product code skips every tier, and only the final status reset runs.
            If IsNumeric(Codigo_Produto) Then

                'CONFIGURADO POR ITEM (PRODUTO)
                Rst_QConsulta = New ADODB.Recordset
                With Rst_QConsulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Consulta = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS_CME_EMPRESA WHERE CD_MATERIAL = " & Codigo_Produto & " AND CD_EMPRESA = " & Codigo_Empresa

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_QConsulta, Consulta)

                    Consulta = String.Empty

                    If .RecordCount > 0 Then

                        ' For example, a customer and a branch in the same state read CD_CME_DUF.
                        ' Different states read CD_CME_FUF.
                        If Ds_UF_Entidade = Ds_UF_Filial Then

                            If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                txt_CME.Text = .Fields("CD_CME_DUF").Value
                                lbl_CME.Text = .Fields("DS_CME_DUF").Value
                                If txt_CME.Enabled = True Then
                                    ' Tab is sent only when txt_CME is enabled, moving focus past
                                    ' it once it is filled. The branch tier further down does not
                                    ' send Tab.
                                    SendKeys.Send("{TAB}")
                                End If
                                txt_DescCampo = ""
                                .Close()
                                Rst_QConsulta = Nothing
                                Exit Sub
                            End If

                        Else

                            If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                txt_CME.Text = .Fields("CD_CME_FUF").Value
                                lbl_CME.Text = .Fields("DS_CME_FUF").Value
                                If txt_CME.Enabled = True Then
                                    SendKeys.Send("{TAB}")
                                End If
                                txt_DescCampo = ""
                                .Close()
                                Rst_QConsulta = Nothing
                                Exit Sub
                            End If

                        End If
                    End If
                    ' With no row or no numeric code, the recordset is closed and the next tier
                    ' creates a new one.
                    .Close()
                End With

                'CONFIGURADO POR ITEM
                Rst_QConsulta = New ADODB.Recordset
                With Rst_QConsulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Consulta = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF, CD_SUBGRUPO FROM DBO.SEL_MATERIAIS WHERE CD_MATERIAL = " & Codigo_Produto

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_QConsulta, Consulta)

                    Consulta = String.Empty

                    If .RecordCount > 0 Then

                        ' The subgroup is captured before the state check, so the subgroup tier
                        ' can use it even when this tier has no numeric code.
                        Codigo_Grupo = .Fields("CD_SUBGRUPO").Value

                        If Ds_UF_Entidade = Ds_UF_Filial Then

                            If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                txt_CME.Text = .Fields("CD_CME_DUF").Value
                                lbl_CME.Text = .Fields("DS_CME_DUF").Value
                                If txt_CME.Enabled = True Then
                                    SendKeys.Send("{TAB}")
                                End If
                                txt_DescCampo = ""
                                .Close()
                                Rst_QConsulta = Nothing
                                Exit Sub
                            End If

                        Else

                            If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                txt_CME.Text = .Fields("CD_CME_FUF").Value
                                lbl_CME.Text = .Fields("DS_CME_FUF").Value
                                If txt_CME.Enabled = True Then
                                    SendKeys.Send("{TAB}")
                                End If
                                txt_DescCampo = ""
                                .Close()
                                Rst_QConsulta = Nothing
                                Exit Sub
                            End If

                        End If
                    End If
                    .Close()
                End With

                'CONFIGURADO POR GRUPO
                Rst_QConsulta = New ADODB.Recordset
                With Rst_QConsulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' If the product row was missing, Codigo_Grupo is still "0", and subgroup 0 is
                    ' queried.
                    Consulta = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = " & Codigo_Grupo

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_QConsulta, Consulta)

                    Consulta = String.Empty

                    If .RecordCount > 0 Then

                        If Ds_UF_Entidade = Ds_UF_Filial Then

                            If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                txt_CME.Text = .Fields("CD_CME_DUF").Value
                                lbl_CME.Text = .Fields("DS_CME_DUF").Value
                                If txt_CME.Enabled = True Then
                                    SendKeys.Send("{TAB}")
                                End If
                                txt_DescCampo = ""
                                .Close()
                                Rst_QConsulta = Nothing
                                Exit Sub
                            End If

                        Else

                            If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                txt_CME.Text = .Fields("CD_CME_FUF").Value
                                lbl_CME.Text = .Fields("DS_CME_FUF").Value
                                If txt_CME.Enabled = True Then
                                    SendKeys.Send("{TAB}")
                                End If
                                txt_DescCampo = ""
                                .Close()
                                Rst_QConsulta = Nothing
                                Exit Sub
                            End If

                        End If

                    End If
                    .Close()
                End With

                'CONFIGURADO PARA FILIAL
                Rst_QConsulta = New ADODB.Recordset
                With Rst_QConsulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' The last tier depends only on Codigo_Filial. A branch with no numeric code
                    ' leaves txt_CME unchanged.
                    Consulta = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Codigo_Filial

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_QConsulta, Consulta)

                    Consulta = String.Empty

                    If .RecordCount > 0 Then

                        If Ds_UF_Entidade = Ds_UF_Filial Then

                            If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                txt_CME.Text = .Fields("CD_CME_DUF").Value
                                lbl_CME.Text = .Fields("DS_CME_DUF").Value
                                txt_DescCampo = ""
                                .Close()
                                Rst_QConsulta = Nothing
                                Exit Sub
                            End If

                        Else

                            If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                txt_CME.Text = .Fields("CD_CME_FUF").Value
                                lbl_CME.Text = .Fields("DS_CME_FUF").Value
                                txt_DescCampo = ""
                                .Close()
                                Rst_QConsulta = Nothing
                                Exit Sub
                            End If

                        End If

                    End If
                    .Close()
                End With

            End If

            ' This is reached only when no tier supplied a code or the product code was
            ' non-numeric. The early exits leave the "Aguarde..." message in place.
            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Localizar um Determinado Item"

    Private Sub dgv_Detalhamento_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dgv_Detalhamento.DoubleClick

        Try

            With dgv_Detalhamento

                ' The first visible row is saved before Localizar and Carrega_Valores_Item run, so
                ' the grid can be scrolled back to it afterwards.
                iTopRow = .FirstDisplayedScrollingRowIndex     'Posiciona no Topo

                ' An empty grid exits here, after the top row has already been saved.
                If dgv_Detalhamento.RowCount <= 0 Then Exit Sub

                ' Codigo_Pesquisado and Codigo_Item_Pesquisado both receive the same CD_ITEM value
                ' from the current row.
                Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells.Item("CD_ITEM").Value          'Recebe o Codigo
                Codigo_Item_Pesquisado = dgv_Detalhamento.CurrentRow.Cells.Item("CD_ITEM").Value          'Recebe o Codigo

                ' The row index is saved so that the same position can be reselected after the
                ' item is loaded.
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index

                Call Localizar()

                Call Carrega_Valores_Item(Codigo_Item_Pesquisado)

                .FirstDisplayedScrollingRowIndex = iTopRow   'Posiciona no Topo novamente
                ' The first cell of the saved row index is selected again, after the scroll
                ' position is restored.
                .Rows(Linha_Atual).Cells.Item(0).Selected = True

            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region


#Region "Carrega Configurações Usuário"

    ''' <summary>
    ''' Reads the current user's row and copies six permission and limit columns into shared
    ''' variables. No RecordCount check is made. With no matching row, the first field read raises
    ''' an error that goes to Trata_Erros, and the variables keep their earlier values.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Usuario()

        Try

            ' This status text goes to frm_Principal's status bar. Busca_Natureza and
            ' Carrega_Configuracoes_Empresa write to this form's own st_Status.
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações do Usuário."
            Application.DoEvents()

            Dim Rst_QConfig As New ADODB.Recordset
            Dim Consulta As String = ""

            With Rst_QConfig
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Consulta = "SELECT X_PERMITIR_INFORMAR_ALMOXARIFADO, X_ALTERA_VALOR_FATURAMENTO, X_COMISSAO_NF, X_ALTERAR_CME, X_ALTERAR_ICMS, PR_MAXIMO_DESCONTO_SAIDAS FROM DBO.TBL_USUARIOS WHERE CD_CODUSUARIO = " & Codigo_Usuario

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_QConfig, Consulta)

                Consulta = String.Empty

                ' The values are assigned as read, with no conversion. The company flags further
                ' down are turned into 1 or 0.
                X_Comissao_NF = .Fields("X_COMISSAO_NF").Value
                X_Altera_ICMS = .Fields("X_ALTERAR_ICMS").Value
                X_Altera_CME = .Fields("X_ALTERAR_CME").Value
                Pr_Maximo_Desconto_Usuario = .Fields("PR_MAXIMO_DESCONTO_SAIDAS").Value
                X_Permitir_Usuario_Almoxarifado = .Fields("X_PERMITIR_INFORMAR_ALMOXARIFADO").Value
                X_Altera_Valor_Faturamento = .Fields("X_ALTERA_VALOR_FATURAMENTO").Value

                .Close()
                Rst_QConfig = Nothing
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Carrega Configurações Empresa"

    ''' <summary>
    ''' Reads three company flags for Codigo_Empresa and stores each one as an integer: 1 when the
    ''' column is True, 0 otherwise.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Empresa()

        Try

            st_Status.Text = "Aguarde... Carregando Configurações Empresa."
            Application.DoEvents()

            Dim Rst_QConfig As New ADODB.Recordset
            Dim Consulta As String = ""

            With Rst_QConfig
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Consulta = "SELECT X_USA_CONTROLE_LOTES, X_USA_CONTROLE_ALMOXARIFADO, X_NATUREZA_ESTOQUE_USUARIO FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Codigo_Empresa

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_QConfig, Consulta)

                Consulta = String.Empty

                ' The comparison with True chooses between 1 and 0. For example,
                ' X_USA_CONTROLE_LOTES = False gives Usa_Controle_por_Lote = 0.
                If .Fields("X_USA_CONTROLE_LOTES").Value = True Then
                    Usa_Controle_por_Lote = 1
                Else
                    Usa_Controle_por_Lote = 0
                End If

                If .Fields("X_USA_CONTROLE_ALMOXARIFADO").Value = True Then
                    Usa_Controle_por_Almoxarifado = 1
                Else
                    Usa_Controle_por_Almoxarifado = 0
                End If

                If .Fields("X_NATUREZA_ESTOQUE_USUARIO").Value = True Then
                    Usa_Controle_Natureza_Estoque = 1
                Else
                    Usa_Controle_Natureza_Estoque = 0
                End If

                ' The recordset is closed and released only on the normal path. An exception while
                ' reading jumps straight to the Catch.
                .Close()
                Rst_QConfig = Nothing
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class
