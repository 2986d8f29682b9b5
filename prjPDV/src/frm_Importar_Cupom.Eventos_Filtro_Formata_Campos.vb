' Sets up the coupon-import form's filter panel, its two grids' headers and its form-wide keys.
' Company, branch and entity boxes share one pattern: focus events go to
' Procedures.ComFocus/SemFocus, KeyPress filters keys through Funcoes, the Cd_Campo_Pesq key runs
' the matching button's search, and Validating looks the typed code up through an ADODB recordset
' on CnBanco. A valid code fills the label beside the box, while an unknown one sets an error and
' keeps focus there. A valid entity also pulls its default wallet and payment codes through
' Get_Dados_Padrao_Cliente. Every handler sends failures to Procedures.Trata_Erros along with the
' method name.
Imports System.ComponentModel

Partial Public Class frm_Importar_Cupom
    Inherits Form


    ''' <summary>
    ''' Code and date headers are centred, descriptions left-aligned and money columns
    ''' right-aligned. Columns are looked up by name, so a missing name throws and the catch skips
    ''' every alignment after it.
    ''' </summary>
    Private Sub Alinha_Header()
        Try

            dgv_Cupom.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom.Columns("CD_CARTEIRA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom.Columns("DT_LANCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom.Columns("DS_FORMA_PAGAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom.Columns("VL_TOTAL_CUPOM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            dgv_Cupom.Columns("CD_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom.Columns("DS_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Cupom.Columns("NR_CUPOM_FISCAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom.Columns("VL_TOTAL_CUPOM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Cupom.Columns("X_GERAR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom.Columns("CD_IMPRESSORA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Cupom_Importado.Columns("CD_FILIAL_IMPORTADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom_Importado.Columns("CD_CARTEIRA_IMPORTADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom_Importado.Columns("DT_LANCAMENTO_IMPORTADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom_Importado.Columns("DS_FORMA_PAGAMENTO_IMPORTADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom_Importado.Columns("VL_TOTAL_CUPOM_IMPORTADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            dgv_Cupom_Importado.Columns("CD_CLIENTE_IMPORTADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom_Importado.Columns("DS_CLIENTE_IMPORTADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Cupom_Importado.Columns("NR_CUPOM_FISCAL_IMPORTADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom_Importado.Columns("NR_DOCUMENTO_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom_Importado.Columns("DT_EMISSAO_NF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Cupom_Importado.Columns("VL_TOTAL_CUPOM_IMPORTADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Cupom_Importado.Columns("CD_IMPRESSORA_IMPORTADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter


            ' With AutoGenerateColumns off, binding a data source adds no columns beyond the
            ' designed ones, so the named columns above stay the only columns.
            dgv_Cupom.AutoGenerateColumns = False
            dgv_Cupom_Importado.AutoGenerateColumns = False

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Normalises the value-range filter boxes so they always hold formatted numbers.
    ''' </summary>
    Private Sub Formata_Campos()
        Try

            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            ' DoEvents lets the status bar repaint with the wait message before the formatting
            ' runs.
            Application.DoEvents()

            ' Non-numeric text, empty text included, is replaced by 0 first, so Format always gets
            ' numeric text.
            If IsNumeric(txt_VlInicial.Text) = False Then
                txt_VlInicial.Text = 0
            End If

            If IsNumeric(txt_VlFinal.Text) = False Then
                txt_VlFinal.Text = 0
            End If

            ' The "Standard" named format gives two decimal places with group separators in the
            ' current culture.
            txt_VlInicial.Text = Format(txt_VlInicial.Text, "Standard")
            txt_VlFinal.Text = Format(txt_VlFinal.Text, "Standard")


            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Releases the permissions recordset before handing the form to Procedures.Libera_Form.
    ''' </summary>
    Private Sub frm_Importar_Cupom_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' State 1 is ADO's open state; the recordset is closed only when open, because closing one
        ' that is already closed raises an error.
        If TbPermissoes.State = 1 Then
            TbPermissoes.Close()
        End If
        TbPermissoes = Nothing

        Call Procedures.Libera_Form(Me)
    End Sub

    ''' <summary>
    ''' Form-level shortcuts, each active only when Shift is not held: search, table information and
    ''' close.
    ''' </summary>
    Private Sub frm_Importar_Cupom_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try

            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False

                ' The query is chosen by the selected tab's caption text, so these strings must
                ' match the tab captions exactly; any other tab does nothing.
                Select Case tab_Titulos.SelectedTab.Text
                    Case "Relação de Cupons Emitidos"
                        Get_Cupom()
                    Case "Relação Cupons já Importados"
                        Get_Cupom_Importado()
                End Select

            End If

            'informacao das tabelas
            If e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Shows information for the referenced-coupons table, then leaves, so the close
                ' check below is not reached for this key.
                Call Procedures.Informacao_Tabelas(Me, "TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS", "")
                Exit Sub
            End If

            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Importar_Cupom_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Each key press on the form goes through Procedures.Enter_Tab.
            Call Procedures.Enter_Tab(Me, e)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the permission lookup first, then the menu hints, header alignment, images and saved
    ''' form settings.
    ''' </summary>
    Private Sub frm_Importar_Cupom_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' Linha_Atual is set before anything else, so it already holds 999 when the later
            ' handlers run.
            Linha_Atual = 999

            Call Get_Permissao_User()

            Call Procedures.Dicas_BarraMenu(Me, nav_Bar)
            Call Alinha_Header()
            Call Carrega_Imagens()

            Call Procedures.Carrega_Configuracoes_Formulario(Me)

            ' TbCabNF_Fat is tied to the shared connection here, so later code can open it without
            ' setting a connection again.
            TbCabNF_Fat.ActiveConnection = CnBanco
            ' Cursor location 3 is ADO's client-side cursor. With it RecordCount returns the real
            ' row count, which the Validating handlers depend on.
            TbCabNF_Fat.CursorLocation = 3

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Empresa_GotFocus(sender As Object, e As EventArgs) Handles txt_Empresa.GotFocus
        Call Procedures.ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(sender As Object, e As EventArgs) Handles txt_Empresa.LostFocus
        Call Procedures.SemFocus(txt_Empresa, 1)
    End Sub

    Private Sub txt_Empresa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Empresa.KeyPress
        ' The character code returned by Funcoes.NumerosP replaces the typed key, so that function
        ' decides which keys reach the box.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Lets the search key open the company search from the text box itself; the box passes itself
    ''' as the sender.
    ''' </summary>
    Private Sub txt_Empresa_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Empresa.KeyDown
        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Empresa_Click(sender, e)
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the typed company code against TBL_EMPRESAS and shows its description in lbl_Empresa.
    ''' </summary>
    Private Sub txt_Empresa_Validating(sender As Object, e As CancelEventArgs) Handles txt_Empresa.Validating
        Try

            ' When the text equals txt_DescCampo the lookup is skipped, and the label and error
            ' marker keep their earlier state.
            If txt_Empresa.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Empresa.Text) Then
                Dim TbPesquisa As New ADODB.Recordset
                Dim strSQL As String
                With TbPesquisa
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    ' The IsNumeric check above ensures only numeric text is concatenated into
                    ' this query.
                    strSQL = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text
                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPesquisa, strSQL)

                    strSQL = String.Empty

                    ' No matching row marks the box with an error, and e.Cancel keeps focus in it
                    ' until the user enters a valid code or clears it.
                    If .RecordCount = 0 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Empresa.Text = .Fields("DS_EMPRESA").Value
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "")
                    End If

                    .Close()
                End With
                TbPesquisa = Nothing
            Else
                ' Blank or non-numeric text clears the label and error without cancelling, so the
                ' user can leave the company filter empty.
                lbl_Empresa.Text = ""
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "")
            End If

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click

        Try

            ' The form's name is stored in the shared frm_Nome before the company search form is
            ' centred and shown.
            frm_Nome = Me.Name

            Call Procedures.Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa")
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Filial_GotFocus(sender As Object, e As EventArgs) Handles txt_Filial.GotFocus
        Try
            Call Procedures.ComFocus(txt_Filial, "Código da Filial.", 1)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Filial_LostFocus(sender As Object, e As EventArgs) Handles txt_Filial.LostFocus
        Try
            Call Procedures.SemFocus(txt_Filial, 1)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Filial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as the company check, but looks the code up in TBL_EMPRESAS_FILIAIS.
    ''' </summary>
    Private Sub txt_Filial_Validating(sender As Object, e As CancelEventArgs) Handles txt_Filial.Validating
        Try
            If txt_Filial.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Filial.Text) Then
                Dim TbPesquisa As New ADODB.Recordset
                Dim strSQL As String
                With TbPesquisa
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    ' The query also filters by Codigo_Empresa, so a branch code is accepted only
                    ' if it belongs to the current company. For example, branch 2 fails if it
                    ' exists only under another company.
                    strSQL = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa
                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPesquisa, strSQL)

                    strSQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                        ' Cancelling keeps focus on the branch box while the error marker is
                        ' shown.
                        e.Cancel = True
                    Else
                        lbl_Filial.Text = .Fields("DS_FILIAL").Value
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "")
                    End If

                    .Close()
                End With
                TbPesquisa = Nothing
            Else
                lbl_Filial.Text = ""
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "")
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click

        Try

            ' Stores this form's name in frm_Nome before opening the branch search, the same as
            ' the company button.
            frm_Nome = Me.Name

            Call Procedures.Centra_Pesquisa(frm_PesqFilial, "frm_Filial")
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        Call Procedures.ComFocus(txt_Entidade, "Código da Entidade.", 1)
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        Call Procedures.SemFocus(txt_Entidade, 1)
    End Sub

    Private Sub txt_Entidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Entidade.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Entidade_Click(sender, e)
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the entity code against SEL_CLIENTES. On success it shows the description and then
    ''' loads the customer's defaults.
    ''' </summary>
    Private Sub txt_Entidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_Entidade.Validating

        Try

            If txt_Entidade.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Entidade.Text) Then
                Dim TbPesquisa As New ADODB.Recordset
                Dim strSQL As String
                With TbPesquisa
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    ' Wallet and payment columns are selected here, but only DS_ENTIDADE is read.
                    ' The defaults come from the separate query in Get_Dados_Padrao_Cliente.
                    strSQL = "SELECT CD_ENTIDADE, DS_ENTIDADE, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO FROM DBO.SEL_CLIENTES WHERE CD_ENTIDADE = " & txt_Entidade.Text
                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPesquisa, strSQL)

                    strSQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Entidade.Text = .Fields("DS_ENTIDADE").Value
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")

                        ' Runs only after a valid code, so the wallet and payment boxes are not
                        ' changed while the entity code is wrong.
                        Call Get_Dados_Padrao_Cliente()

                    End If

                    .Close()
                End With
                TbPesquisa = Nothing
            Else
                lbl_Entidade.Text = ""
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
            End If

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click

        Try

            frm_Nome = Me.Name

            Call Procedures.Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

            ' Runs after the search form returns. If the entity box is not numeric afterwards,
            ' such as when it was left empty, Get_Dados_Padrao_Cliente exits without changing
            ' anything.
            Call Get_Dados_Padrao_Cliente()

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the wallet and payment-method boxes and labels from the current entity's row in
    ''' SEL_CLIENTES.
    ''' </summary>
    Private Sub Get_Dados_Padrao_Cliente()
        Try

            ' Non-numeric entity text leaves the current wallet and payment values untouched,
            ' rather than clearing them.
            If IsNumeric(txt_Entidade.Text) = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Buscando Dados Padrão."
            Application.DoEvents()

            '---------------------------------------------------------------------------------------------------
            Dim TbPesquisa As New ADODB.Recordset
            Dim strSQL As String
            With TbPesquisa
                .ActiveConnection = CnBanco
                .CursorLocation = 3

                strSQL = "SELECT CD_FRETE, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DS_OBS, CD_TRANSPORTADOR FROM DBO.SEL_CLIENTES WHERE CD_ENTIDADE  = " & txt_Entidade.Text
                Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPesquisa, strSQL)

                strSQL = String.Empty

                ' No row clears all four wallet and payment fields. The recordset is closed here
                ' because the early exit skips the close at the end.
                If .RecordCount = 0 Then
                    txt_Carteira.Text = ""
                    txt_FrPagto.Text = ""
                    lbl_Carteira.Text = ""
                    lbl_FrPagto.Text = ""
                    .Close()
                    TbPesquisa = Nothing
                    Exit Sub
                End If

                ' A NULL code is not numeric, so the box is cleared instead of showing a null.
                If IsNumeric(.Fields("CD_CARTEIRA").Value) Then
                    txt_Carteira.Text = .Fields("CD_CARTEIRA").Value
                    ' The error marker is cleared only when a code was filled. An empty code keeps
                    ' any earlier marker on that box.
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                Else
                    txt_Carteira.Text = ""
                End If

                If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) Then
                    txt_FrPagto.Text = .Fields("CD_FORMA_PAGAMENTO").Value
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                Else
                    txt_FrPagto.Text = ""
                End If

                ' Descriptions are checked only for DBNull, so a NULL shows as an empty label.
                If IsDBNull(.Fields("DS_CARTEIRA").Value) = False Then
                    lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                Else
                    lbl_Carteira.Text = ""
                End If

                If IsDBNull(.Fields("DS_FORMA_PAGAMENTO").Value) = False Then
                    lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                Else
                    lbl_FrPagto.Text = ""
                End If

                .Close()
            End With
            TbPesquisa = Nothing
            '---------------------------------------------------------------------------------------------------

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Date boxes call ComFocus with 0, where the numeric code boxes pass 1.
    ''' </summary>
    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        Call Procedures.ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        Call Procedures.SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' Date boxes filter keys through Funcoes.Numeros, while the code boxes use NumerosP.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A non-empty start date must pass Funcoes.Format_Data. If its result converts to False, focus
    ''' stays here and the end date is left as it was.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtInicial.Validating

        Try

            If Trim(txt_DtInicial.Text) <> "" Then
                If Not CBool(Funcoes.Format_Data(txt_DtInicial, txt_DtInicial.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' Each valid start date overwrites the end date, which makes a one-day range. For
                ' example, entering 05/03 sets both boxes to 05/03, and the user must widen the
                ' end afterwards.
                txt_DtFinal.Text = txt_DtInicial.Text
            Else
                ' Clearing the start date also clears the end date, so the date filter is never
                ' left half filled.
                txt_DtFinal.Text = ""
            End If

            ' Both date boxes have their error markers cleared, since the copy above changed the
            ' end date too.
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The end date has the same focus and key handling as the start date, but it has no Validating
    ''' handler here.
    ''' </summary>
    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        Call Procedures.ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        Call Procedures.SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        ' Same key filter as the start date, so both date boxes accept the same characters.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
End Class
