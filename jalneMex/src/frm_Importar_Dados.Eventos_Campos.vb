' Handles field-level events of the data-import form. Lookup boxes for company, branch, item type
' and genre filter keystrokes, open a search form on a hot key, and on Validating query the
' database through the shared ADO connection CnBanco; they then show the matching description or
' keep focus with an error icon. The file-type combo sets which group boxes and fields are enabled
' in three Select passes run in order, and a later pass overrides an earlier one. The manual combo
' opens a PDF layout guide. Handlers with a Try send the exception message and their own name to
' Trata_Erros.
Imports ADODB
Imports System.Windows.Forms.ListViewItem
Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

#Region "Empresa_PDV"

    ''' <summary>
    ''' When the pressed key equals Cd_Campo_Pesq, this runs the same code as clicking btn_Empresa,
    ''' so the keyboard and the button share one path to the search form. Any other key passes
    ''' through untouched.
    ''' </summary>
    Private Sub txt_Empresa_KeyDown(ByVal sender As System.Object, _
                                    ByVal e As System.Windows.Forms.KeyEventArgs) _
                                    Handles txt_Empresa.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Empresa_Click(sender, e)

        Catch ex As Exception
            ' The method name comes from reflection, so the error text tells which event failed,
            ' and Me.Name tells which form.
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the typed company code into its description. There are three outcomes. Text equal to
    ''' txt_DescCampo, or non-numeric text, returns without cancelling. A number with no matching
    ''' row sets an error and cancels. A found row fills lbl_Empresa and clears the error. Example:
    ''' "12" with a row fills the label from DS_EMPRESA, while "abc" clears the label and lets focus
    ''' leave.
    ''' </summary>
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        ' Declared outside the Try so the Catch block can still reach it and close it.
        Dim Rst_Empresa As New Recordset
        Try
            ' Text equal to txt_DescCampo counts as no entry. The method returns before any query
            ' and leaves the label and the error indicator as they were.
            If txt_Empresa.Text = txt_DescCampo Then Exit Sub

            ' Non-numeric text, including an empty box, clears the description and any error
            ' message but does not set e.Cancel, so focus can leave with no code resolved.
            If IsNumeric(txt_Empresa.Text) = False Then
                lbl_Empresa.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Empresa, "")
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Pesquisando Empresa."
            ' DoEvents lets the status text repaint before the synchronous query blocks the UI
            ' thread.
            Application.DoEvents()

            Dim st_SqlEmpresa As String

            Rst_Empresa.ActiveConnection = CnBanco
            ' A client-side cursor makes ADO fetch the rows, so RecordCount below holds the real
            ' count. A server-side forward-only cursor can report -1 instead.
            Rst_Empresa.CursorLocation = CursorLocationEnum.adUseClient

            ' The code is appended unquoted as a numeric literal. Example: "12" gives WHERE
            ' CD_EMPRESA = 12.
            st_SqlEmpresa = "SELECT CD_EMPRESA, " & _
                            "DS_EMPRESA " & _
                            "FROM DBO.TBL_EMPRESAS " & _
                            "WHERE CD_EMPRESA = " & txt_Empresa.Text

            ' With a client-side cursor ADO supplies a static cursor even though a dynamic one is
            ' requested. The lock is read-only because rows are only read.
            Rst_Empresa.Open(st_SqlEmpresa, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            st_SqlEmpresa = String.Empty

            ' On zero rows, e.Cancel = True keeps focus in the box until a matching code or a
            ' non-numeric value is entered.
            If Rst_Empresa.RecordCount = 0 Then
                Call Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                e.Cancel = True
            Else
                ' If more than one row matched, only the first row's description is shown.
                lbl_Empresa.Text = Rst_Empresa.Fields("DS_EMPRESA").Value
                Call Provider_Erro(ErrorProvider, txt_Empresa, "")
            End If

            Rst_Empresa.Close()
            Rst_Empresa = Nothing

        Catch ex As Exception
            ' State 1 is adStateOpen. Closing only when the recordset is open avoids a second
            ' error when the failure happened before or during Open.
            If Rst_Empresa.State = 1 Then Rst_Empresa.Close()
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                              Me.Name)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click
        Try
            ' frm_Nome lives outside this method. It gets the form name plus "_Empresa_PDV" before
            ' Centra_Pesquisa shows frm_PesqEmpresa, so it records which field asked for the
            ' search.
            frm_Nome = Me.Name & "_Empresa_PDV"
            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub

#End Region

#Region "Filial"

    Private Sub txt_Filial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.GotFocus
        ' The prompt text and flag 1 go to ComFocus. LostFocus passes the same flag to SemFocus.
        Call ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.LostFocus
        Call SemFocus(txt_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress
        ' The typed character is turned into its code, passed through NumerosP, and the returned
        ' code replaces the key. This box uses NumerosP, while the other numeric boxes here use
        ' Numeros.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(ByVal sender As System.Object, _
                                   ByVal e As System.Windows.Forms.KeyEventArgs) _
                                   Handles txt_Filial.KeyDown
        Try
            ' The search hot key shares btn_Filial_Click with the button.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Filial_Click(sender, e)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the company Validating but reads TBL_EMPRESAS_FILIAIS. Only CD_FILIAL is
    ''' filtered; the code in txt_Empresa is not part of the WHERE, so the first branch row with
    ''' that code is shown.
    ''' </summary>
    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Dim Rst_Empresa As New Recordset
        Try
            If txt_Filial.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Filial.Text) = False Then
                lbl_Filial.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Filial, "")
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Pesquisando Empresa."
            Application.DoEvents()

            Dim st_SqlEmpresa As String

            Rst_Empresa.ActiveConnection = CnBanco
            Rst_Empresa.CursorLocation = CursorLocationEnum.adUseClient

            ' The branch code is appended unquoted, as for the company, after the IsNumeric check
            ' above.
            st_SqlEmpresa = "SELECT CD_FILIAL, " & _
                            "DS_FILIAL " & _
                            "FROM DBO.TBL_EMPRESAS_FILIAIS " & _
                            "WHERE CD_FILIAL = " & txt_Filial.Text

            Rst_Empresa.Open(st_SqlEmpresa, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            st_SqlEmpresa = String.Empty

            ' Zero rows cancel validation and keep focus in txt_Filial.
            If Rst_Empresa.RecordCount = 0 Then
                Call Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código.")
                e.Cancel = True
            Else
                lbl_Filial.Text = Rst_Empresa.Fields("DS_FILIAL").Value
                Call Provider_Erro(ErrorProvider, txt_Filial, "")
            End If

            Rst_Empresa.Close()
            Rst_Empresa = Nothing

        Catch ex As Exception
            ' Closes the recordset only if it is still open, as in the other Validating handlers.
            If Rst_Empresa.State = 1 Then Rst_Empresa.Close()
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                              Me.Name)
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try
            ' The "_Filial" suffix in frm_Nome marks this request before frm_PesqFilial is centred
            ' and shown.
            frm_Nome = Me.Name & "_Filial"
            Call Centra_Pesquisa(frm_PesqFilial, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub

#End Region

#Region "Tipo de Item"

    Private Sub txt_Tipo_Item_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tipo_Item.GotFocus
        ' This box passes flag 0 to ComFocus but 1 to SemFocus on leave.
        Call ComFocus(txt_Tipo_Item, "Código do Tipo de Item.", 0)
    End Sub

    Private Sub txt_Tipo_Item_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tipo_Item.LostFocus
        Call SemFocus(txt_Tipo_Item, 1)
    End Sub

    Private Sub txt_Tipo_Item_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Tipo_Item.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Tipo_Item_Click(sender, e)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub

    Private Sub txt_Tipo_Item_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tipo_Item.KeyPress
        ' Keystrokes are filtered through Numeros rather than NumerosP.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Looks up the item-type description in TBL_MATERIAIS_TIPO_ITEM, with the same early exits and
    ''' cancel rule as the other Validating handlers.
    ''' </summary>
    Private Sub txt_Tipo_Item_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Tipo_Item.Validating
        Dim Rst_Tipo_Item As New Recordset
        Try
            If txt_Tipo_Item.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Tipo_Item.Text) = False Then
                lbl_Tipo_Item.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "")
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Pesquisando Tipo de Item."
            Application.DoEvents()

            Dim st_SQL_Tipo_Item As String

            Rst_Tipo_Item.ActiveConnection = CnBanco
            Rst_Tipo_Item.CursorLocation = CursorLocationEnum.adUseClient

            ' Unlike company and branch, the code is sent as a quoted string. Each apostrophe is
            ' doubled so it stays inside the literal.
            st_SQL_Tipo_Item = "SELECT DS_TIPOITEM " & _
                               "FROM DBO.TBL_MATERIAIS_TIPO_ITEM " & _
                               "WHERE CD_TIPOITEM = '" & Replace(txt_Tipo_Item.Text, "'", "''") & "'"

            Rst_Tipo_Item.Open(st_SQL_Tipo_Item, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            st_SQL_Tipo_Item = String.Empty

            If Rst_Tipo_Item.RecordCount = 0 Then
                Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "Nenhum Registro com este Código.")
                e.Cancel = True
            Else
                ' Only the description is filled; the box keeps the text as typed.
                lbl_Tipo_Item.Text = Rst_Tipo_Item.Fields("DS_TIPOITEM").Value
                Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "")
            End If

            Rst_Tipo_Item.Close()
            Rst_Tipo_Item = Nothing

        Catch ex As Exception
            If Rst_Tipo_Item.State = 1 Then Rst_Tipo_Item.Close()
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                              Me.Name)
        End Try
    End Sub

    Private Sub btn_Tipo_Item_Click(sender As Object, e As EventArgs) Handles btn_Tipo_Item.Click
        Try
            frm_Nome = Me.Name & "_Tipo_Item"
            ' frm_PesqPadrao is also used by the genre field, so the "_Tipo_Item" suffix in
            ' frm_Nome is what tells the two requests apart here.
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_Dados", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub

#End Region

#Region "Gênero"

    Private Sub txt_Genero_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Genero.GotFocus
        ' Same focus pattern as the item type: flag 0 on enter, 1 on leave.
        Call ComFocus(txt_Genero, "Código do Gênero.", 0)
    End Sub

    Private Sub txt_Genero_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Genero.LostFocus
        Call SemFocus(txt_Genero, 1)
    End Sub

    Private Sub txt_Genero_KeyDown(ByVal sender As System.Object, _
                                   ByVal e As System.Windows.Forms.KeyEventArgs) _
                                   Handles txt_Genero.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Genero_Click(sender, e)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub

    Private Sub txt_Genero_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Genero.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Resolves the genre code against TBL_MATERIAIS_GENERO. On a match it also rewrites the box
    ''' itself.
    ''' </summary>
    Private Sub txt_Genero_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Genero.Validating
        Dim Rst_Genero As New Recordset
        Try
            If txt_Genero.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Genero.Text) = False Then
                lbl_Genero.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Genero, "")
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Pesquisando Gênero."
            Application.DoEvents()

            Dim st_SQL_Genero As String

            Rst_Genero.ActiveConnection = CnBanco
            Rst_Genero.CursorLocation = CursorLocationEnum.adUseClient

            ' The code is sent as a quoted string with apostrophes doubled, as for the item type.
            st_SQL_Genero = "SELECT CD_GENERO, " & _
                            "DS_GENERO " & _
                            "FROM DBO.TBL_MATERIAIS_GENERO " & _
                            "WHERE CD_GENERO = '" & Replace(txt_Genero.Text, "'", "''") & "'"

            Rst_Genero.Open(st_SQL_Genero, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            st_SQL_Genero = String.Empty

            If Rst_Genero.RecordCount = 0 Then
                Call Provider_Erro(ErrorProvider, txt_Genero, "Nenhum Registro com este Código.")
                e.Cancel = True
            Else
                ' Writes CD_GENERO back into the box, so the box ends with the code as the table
                ' stores it. This happens inside Validating, before focus moves.
                txt_Genero.Text = Rst_Genero.Fields("CD_GENERO").Value
                lbl_Genero.Text = Rst_Genero.Fields("DS_GENERO").Value
                Call Provider_Erro(ErrorProvider, txt_Genero, "")
            End If

            Rst_Genero.Close()
            Rst_Genero = Nothing

        Catch ex As Exception
            If Rst_Genero.State = 1 Then Rst_Genero.Close()
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub

    Private Sub btn_Genero_Click(sender As Object, e As EventArgs) Handles btn_Genero.Click
        Try
            frm_Nome = Me.Name & "_Genero"
            ' The "_Genero" suffix distinguishes this search from the item-type search, which uses
            ' the same frm_PesqPadrao.
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_Dados", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Reapplies enabled and visible states each time the file type changes. Example for index 3:
    ''' the first pass enables gb_ContasReceber, Label17 and the ignore option and disables rateio;
    ''' the second shows the TreeView and disables rateio again; the third enables rateio. Index 3
    ''' is the only one that ends with rateio enabled.
    ''' </summary>
    Private Sub cmb_TipoArquivo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_TipoArquivo.SelectedIndexChanged
        ' Espécie is hidden on every change. Only indexes 4, 5 and 9 show it again below.
        OcultarCampoEspecie()

        ' Resets the accounting-table field on every change, so a previous choice of 8, which
        ' disables it in the second pass, does not carry over.
        txt_TabelaContabil.Enabled = True
        btn_TabelaContabil.Enabled = True
        Label16.Enabled = True

        ' The first pass sets the group boxes, the rateio trio and the ignore-existing option for
        ' each index.
        Select Case cmb_TipoArquivo.SelectedIndex
            Case 0
                gb_Pedidos.Enabled = True
                gb_Produtos.Enabled = True
                gb_ContasReceber.Enabled = False
                gb_SIS_Commerce.Enabled = False

                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False
                Label17.Enabled = False
                cmb_IgnorarLancamentosExistentes.Enabled = False
                Label18.Enabled = False
            Case 1
                gb_Pedidos.Enabled = False
                gb_Produtos.Enabled = False
                gb_ContasReceber.Enabled = False
                gb_SIS_Commerce.Enabled = False

                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False
                Label17.Enabled = False
                cmb_IgnorarLancamentosExistentes.Enabled = False
                Label18.Enabled = False
            ' Indexes 2 and 3 are the only ones that enable the ignore-existing option.
            Case 2, 3
                gb_Pedidos.Enabled = False
                gb_Produtos.Enabled = False
                gb_ContasReceber.Enabled = True
                gb_SIS_Commerce.Enabled = False

                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False
                Label17.Enabled = True
                cmb_IgnorarLancamentosExistentes.Enabled = True
                Label18.Enabled = True
            Case 4
                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False

                gb_Pedidos.Enabled = False
                gb_Produtos.Enabled = False
                gb_ContasReceber.Enabled = True
                gb_SIS_Commerce.Enabled = False
                Label17.Enabled = False
                cmb_IgnorarLancamentosExistentes.Enabled = False
                Label18.Enabled = False

                ' After the receivables group is enabled, Espécie is shown and
                ' AjustaGroupBoxContasReceber disables the payment and wallet fields inside it.
                ExibirCampoEspecie()
                AjustaGroupBoxContasReceber()
            ' Same as 2 and 3, except that the ignore-existing option stays disabled.
            Case 7, 8
                gb_Pedidos.Enabled = False
                gb_Produtos.Enabled = False
                gb_ContasReceber.Enabled = True
                gb_SIS_Commerce.Enabled = False

                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False
                Label17.Enabled = False
                cmb_IgnorarLancamentosExistentes.Enabled = False
                Label18.Enabled = False
            Case 5, 9
                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False

                gb_Pedidos.Enabled = False
                gb_Produtos.Enabled = False
                gb_ContasReceber.Enabled = True
                gb_SIS_Commerce.Enabled = False
                Label17.Enabled = False
                cmb_IgnorarLancamentosExistentes.Enabled = False
                Label18.Enabled = False

                ExibirCampoEspecie()
                AjustaGroupBoxContasReceber()

            Case 6
                gb_Pedidos.Enabled = False
                gb_Produtos.Enabled = False
                gb_ContasReceber.Enabled = False
                gb_SIS_Commerce.Enabled = False
                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False
                Label17.Enabled = False
                cmb_IgnorarLancamentosExistentes.Enabled = False
                Label18.Enabled = False
            ' Index 10 enables the orders group and the genre trio but disables the salesperson
            ' and service-nature fields. The second pass has no case for 10, so the genre fields
            ' stay enabled, and TreeView, dgv_Pesquisa and the file path keep whatever state the
            ' previous selection left.
            Case 10
                gb_Pedidos.Enabled = True
                txt_Genero.Enabled = True
                btn_Genero.Enabled = True
                lbl_Genero.Enabled = True
                gb_Produtos.Enabled = True
                gb_ContasReceber.Enabled = False
                gb_SIS_Commerce.Enabled = False
                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False
                Label10.Enabled = False
                txt_Vendedor.Enabled = False
                btn_Vendedor.Enabled = False
                lbl_Vendedor.Enabled = False
                Label7.Enabled = False
                txt_Natureza_Servicos.Enabled = False
                btn_Natureza_Servicos.Enabled = False
                lbl_Natureza_Servicos.Enabled = False
                Label13.Enabled = False
                cmb_DesconsiderarNaturezas.Enabled = False
                Label15.Enabled = False
                Label17.Enabled = False
                cmb_IgnorarLancamentosExistentes.Enabled = False
                Label18.Enabled = False
        End Select

        ' The second pass chooses between the TreeView and dgv_Pesquisa. The visible one is docked
        ' Fill and the hidden one Bottom. It also sets the file path, Confirmar, service nature
        ' and genre.
        Select Case cmb_TipoArquivo.SelectedIndex
            ' For these indexes Confirmar stays disabled and genre is disabled, while service
            ' nature is re-enabled even after index 10 had disabled it.
            Case 0, 1, 2, 3, 5, 7, 9
                TreeView.Visible = True
                TreeView.Dock = DockStyle.Fill
                dgv_Pesquisa.Visible = False
                dgv_Pesquisa.Dock = DockStyle.Bottom
                txt_Caminho_Arquivo.Enabled = True
                btn_PesqArquivo.Enabled = True
                btn_Confirmar.Enabled = False
                txt_Natureza_Servicos.Enabled = True
                btn_Natureza_Servicos.Enabled = True
                txt_Genero.Enabled = False
                btn_Genero.Enabled = False
                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False
            ' Index 4 shows the grid instead of the tree, enables Confirmar at once and enables
            ' genre. The file-path field is not touched here and keeps its prior state.
            Case 4
                TreeView.Visible = False
                TreeView.Dock = DockStyle.Bottom
                dgv_Pesquisa.Visible = True
                dgv_Pesquisa.Dock = DockStyle.Fill
                btn_Confirmar.Enabled = True
                txt_Natureza_Servicos.Enabled = False
                btn_Natureza_Servicos.Enabled = False
                txt_Genero.Enabled = True
                btn_Genero.Enabled = True
                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False
            ' Index 6 disables only the file path and its button. The tree and grid keep their
            ' previous layout.
            Case 6
                txt_Caminho_Arquivo.Enabled = False
                btn_PesqArquivo.Enabled = False
                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False
            Case 8
                TreeView.Visible = True
                TreeView.Dock = DockStyle.Fill
                dgv_Pesquisa.Visible = False
                dgv_Pesquisa.Dock = DockStyle.Bottom
                txt_Caminho_Arquivo.Enabled = True
                btn_PesqArquivo.Enabled = True
                btn_Confirmar.Enabled = False
                txt_Natureza_Servicos.Enabled = True
                btn_Natureza_Servicos.Enabled = True
                txt_Genero.Enabled = False
                btn_Genero.Enabled = False
                ' Index 8 overrides the reset at the top and disables the accounting-table field.
                txt_TabelaContabil.Enabled = False
                btn_TabelaContabil.Enabled = False
                Label16.Enabled = False
                LblModeloRateio.Enabled = False
                txtModeloRateio.Enabled = False
                btnModeloRateio.Enabled = False
        End Select

        ' The third pass runs last, so enabling rateio for index 3 wins over the disables in both
        ' earlier passes.
        Select Case cmb_TipoArquivo.SelectedIndex
            Case 3
                LblModeloRateio.Enabled = True
                txtModeloRateio.Enabled = True
                btnModeloRateio.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Narrows the receivables group to the accounting table. It disables the payment method, the
    ''' wallet fields and the ignore-existing option, and it runs only for indexes 4, 5 and 9.
    ''' </summary>
    Private Sub AjustaGroupBoxContasReceber()
        txt_TabelaContabil.Enabled = True
        txt_FormaPagamento.Enabled = False
        txt_Carteira.Enabled = False
        btn_Carteira.Enabled = False
        btn_FormaPagamento.Enabled = False
        lbl_Carteira.Enabled = False
        lbl_FormaPagamento.Enabled = False
        Label3.Enabled = False
        Label4.Enabled = False
        Label17.Enabled = False
        cmb_IgnorarLancamentosExistentes.Enabled = False
        Label18.Enabled = False
    End Sub

    Private Sub ExibirCampoEspecie()
        ' Sets the label text each time, before showing the label and box together.
        lblEspecie.Text = "Espécie"
        lblEspecie.Show()
        txtEspecie.Show()
    End Sub

    Private Sub OcultarCampoEspecie()
        lblEspecie.Hide()
        txtEspecie.Hide()
        ' DoEvents repaints the hidden controls before the rest of the combo handler changes other
        ' states.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Opens the PDF guide matching the chosen index from Layouts\PDF under the application folder;
    ''' Process.Start with a file path hands it to the associated program. A missing file or missing
    ''' association raises an error that goes to Trata_Erros. Index -1 or above 6 does nothing.
    ''' Picking the already selected item does not raise SelectedIndexChanged.
    ''' </summary>
    Private Sub tscb_Manual_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tscb_Manual.SelectedIndexChanged
        Try
            Select Case tscb_Manual.SelectedIndex
                Case 0
                    Process.Start(My.Application.Info.DirectoryPath & "\Layouts\PDF\IntegracaoPedidos.pdf")
                Case 1
                    Process.Start(My.Application.Info.DirectoryPath & "\Layouts\PDF\IntegracaoServicoVariavel.pdf")
                Case 2
                    Process.Start(My.Application.Info.DirectoryPath & "\Layouts\PDF\IntegracaoContasReceber.pdf")
                Case 3
                    Process.Start(My.Application.Info.DirectoryPath & "\Layouts\PDF\IntegracaoContasPagar.pdf")
                Case 4
                    Process.Start(My.Application.Info.DirectoryPath & "\Layouts\PDF\IntegracaoLctoDiario.pdf")
                Case 5
                    Process.Start(My.Application.Info.DirectoryPath & "\Layouts\PDF\IntegracaoTransferenciaEntreContas.pdf")
                Case 6
                    Process.Start(My.Application.Info.DirectoryPath & "\Layouts\PDF\IntegracaoOrdemDeCompra.pdf")
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub

#Region "Carteiras"

    Private Sub txt_Carteira_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Carteira.GotFocus
        ' Wallet code box: flag 1 both on enter and on leave.
        Call ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Carteira.LostFocus
        Call SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress
        ' Keystrokes are filtered through Numeros, as for item type and genre.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_KeyDown(ByVal sender As System.Object, _
                                     ByVal e As System.Windows.Forms.KeyEventArgs) _
                                     Handles txt_Carteira.KeyDown
        Try
            ' The search hot key runs btn_Carteira_Click, the same path as the wallet button.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Carteira_Click(sender, e)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, _
                             Me.Name)
        End Try
    End Sub

#End Region

End Class
