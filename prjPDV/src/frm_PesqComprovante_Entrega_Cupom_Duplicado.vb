''' <summary>
''' Lets the user pick one sale record, located by a coupon number, from the SEL_PDV view. The
''' number comes in through the shared Codigo_Pesquisado_Cupom_Duplicado and the chosen CD_PDV goes
''' back out through the same variable. Shown runs Pesquisar, which queries the database, zeroes the
''' shared value and binds the result through Bs_Pesquisa to the grid and navigation bar. Selecionar
''' writes the current row's CD_PDV and closes the form. The caller therefore reads 0 when the form
''' is closed without a choice after a search.
''' </summary>
Public Class frm_PesqComprovante_Entrega_Cupom_Duplicado
    ''' <summary>
    ''' Holds the SEL_PDV table filled by each search; Pesquisar clears its rows before every
    ''' refill.
    ''' </summary>
    Private Ds_Pesquisa As New DataSet
    ''' <summary>
    ''' Shared source for both dgv_Pesquisa and Nav_Bar, so navigating in either moves the same
    ''' current row.
    ''' </summary>
    Private Bs_Pesquisa As New BindingSource

#Region "Rotinas de Uso Geral"
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Selecionar.Image = frm_Principal.img_Menus.Images.Item(11)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
        Catch Ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Ends with the grid bound to the rows whose coupon number equals the incoming shared value,
    ''' excluding CD_STATUS 1 and limited to this ECF's serial number.
    ''' </summary>
    Private Sub Pesquisar()
        Try

            Dim cmd As String

            ' The caller-name global is filled only when empty, so a value set by the caller is
            ' kept.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Ds_Pesquisa.Clear()

            ' The filtered column depends on the printer model. For example, a non-NFC-e model
            ' with an input of 1234 yields "WHERE NR_CONTADOR_CUPOM_FISCAL = 1234". Single quotes
            ' in the serial number are doubled so the value stays inside its SQL literal.
            cmd = String.Format("SELECT CD_PDV, CD_FILIAL, CD_CLIENTE, DS_ENTIDADE, NR_CPFCNPJ_ENTIDADE, " & _
                  "DS_ENDERECO_ENTIDADE_PDV, CD_VENDEDOR, DS_VENDEDOR, DT_LANCAMENTO, CD_STATUS, " & _
                  "NR_CONTADOR_CUPOM_FISCAL, VL_TOTAL_CUPOM FROM DBO.SEL_PDV WHERE {0} = ", _
                  IIf(Codigo_Modelo_Impressora = ModeloImpressora.Nfce, "NR_CUPOM_FISCAL", "NR_CONTADOR_CUPOM_FISCAL")) & _
                  CStr(Codigo_Pesquisado_Cupom_Duplicado) & " AND CD_STATUS <> 1 " & _
                  "AND NR_SERIE = '" & Replace(Nr_Fabricacao_ECF, "'", "''") & "' ORDER BY " & _
                  "NR_CONTADOR_CUPOM_FISCAL DESC"

            sta_Info.Text = "Aguarde... Pesquisando Dados."
            ' Zeroed once the query text is built, so a later close without selection hands 0 back
            ' to the caller.
            Codigo_Pesquisado_Cupom_Duplicado = 0

            Call Loading_Inicia()

            Set_Data_Pesquisa(cmd, Ds_Pesquisa, "SEL_PDV", 0)

            Bs_Pesquisa.DataSource = Ds_Pesquisa
            ' DataMember selects the table by the name that Set_Data_Pesquisa was given, so both
            ' calls must use "SEL_PDV".
            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("SEL_PDV").TableName
            Nav_Bar.BindingSource = Bs_Pesquisa
            dgv_Pesquisa.DataSource = Bs_Pesquisa

            ' An empty result only shows a message and leaves the form open for the user to close.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr &
                       "Verifique Seus Critérios De Pesquisa.", vbInformation, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()

            End If

            Call Loading_Fim()

            sta_Info.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selection to the caller through the shared variable and closes the form. With an
    ''' empty grid it does nothing.
    ''' </summary>
    Private Sub Selecionar()
        Try

            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            sta_Info.Text = "Aguarde... Selecionando Dados."

            ' Lets the status text repaint before the form closes.
            Application.DoEvents()

            ' CD_PDV, not the searched coupon number, is what the caller receives.
            Codigo_Pesquisado_Cupom_Duplicado = CLng(dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value)

            Me.Close()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Every listed name must exist as a grid column; a missing one throws and is reported through
    ''' Trata_Erros. The method runs on Load and again after binding in Shown.
    ''' </summary>
    Private Sub Alinha_Header()
        Try

            dgv_Pesquisa.Columns("CD_PDV").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_CLIENTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_CPFCNPJ_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_STATUS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_CONTADOR_CUPOM_FISCAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DT_LANCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("VL_TOTAL_CUPOM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Once disabled, later rebinding does not add columns for the query's other fields.
            dgv_Pesquisa.AutoGenerateColumns = False

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Forms"
    ''' <summary>
    ''' Ending the loading indicator here also covers a search that failed before reaching its own
    ''' Loading_Fim. The form-name globals are cleared so the next form starts without them.
    ''' </summary>
    Private Sub frm_PesqComprovante_Entrega_Cupom_Duplicado_FormClosed(ByVal sender As Object,
                                                                       ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Try

            Call Loading_Fim()

            frm_Nome = String.Empty
            frm_Chamou = String.Empty

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enter is marked handled at form level because selection by Enter happens in the grid's
    ''' KeyDown. Escape closes without selecting.
    ''' </summary>
    Private Sub frm_PesqComprovante_Entrega_Cupom_Duplicado_KeyPress(ByVal sender As Object,
                                                                     ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try

            Select Case Asc(e.KeyChar)
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqComprovante_Entrega_Cupom_Duplicado_Load(ByVal sender As Object,
                                                                  ByVal e As System.EventArgs) Handles Me.Load
        Try

            Call Carrega_Configuracoes_Formulario(Me)
            Call Alinha_Header()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The search runs here rather than in Load, so the form is already visible while the query and
    ''' loading indicator run.
    ''' </summary>
    Private Sub frm_PesqComprovante_Entrega_Cupom_Duplicado_Shown(ByVal sender As Object,
                                                                  ByVal e As System.EventArgs) Handles Me.Shown
        Try

            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Call Pesquisar()

            Call Alinha_Header()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Botões/Menus"
    Private Sub btn_Selecionar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Selecionar.Click
        Try

            Call Selecionar()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closing this way leaves the shared value as Pesquisar set it.
    ''' </summary>
    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try

            Call Loading_Fim()

            Me.Close()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Objetos e Controles"
    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        Try

            Call Selecionar()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' KeyDown is used so Return selects the row the grid is on.
    ''' </summary>
    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try

            If e.KeyCode = Keys.Return Then Call Selecionar()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " &
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
