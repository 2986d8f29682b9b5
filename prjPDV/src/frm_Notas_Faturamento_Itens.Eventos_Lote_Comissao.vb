' Handles the item-entry fields of a billing note: lot, delivered quantity, commission, ICMS rate,
' unit-price reason and notes, plus loading branch settings and the product's FCI number. Each
' lookup builds its SQL from the branch code on frm_Notas_Faturamento, Codigo_Empresa and the
' field text, opens a client-side ADODB recordset through Abrir_RecordSet, reads the first row and
' closes it. Most Validating handlers return early when the field text equals txt_DescCampo, and
' otherwise call Formata_Campos or pass a message to Provider_Erro. Obs_Lote_Anterior carries the
' lot text appended to txt_OBS from one lot validation to the next, so a new lot replaces the old
' text instead of adding to it. Exceptions go to Trata_Erros with the current method name.
Imports ADODB
Imports nMivorio_NFe
Imports Mivorio.Empresarial.Bibliotecas

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets txt_NrFCI from NR_FCI for the product in txt_Produto, the current branch and the
    ''' company; it becomes an empty string when no row exists or the column is NULL.
    ''' </summary>
    Private Sub Get_NroFCI()
        st_Status.Text = "Aguarde... Pesquisando Número FCI do Produto."
        Application.DoEvents()
        Try
            ' The status text is set before this check, so a non-numeric product code returns with
            ' the waiting message still shown and txt_NrFCI unchanged.
            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If
            Dim Tab As ADODB.Recordset = New ADODB.RecordsetClass
            Dim SQL As String = String.Empty
            With Tab
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the test
                ' below relies on; a server-side forward-only ADO cursor reports -1 instead.
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' CLng turns a branch text such as "007" into 7; a non-numeric branch throws and ends
            ' in the Catch block.
            SQL = "SELECT NR_FCI FROM DBO.TBL_MATERIAIS_FCI " &
                  "WHERE CD_FILIAL = " & CStr(CLng(frm_Notas_Faturamento.ed_Filial.Text)) &
                  " AND CD_EMPRESA = " & Codigo_Empresa &
                  " AND CD_MATERIAL = " & txt_Produto.Text
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tab, SQL)
            SQL = String.Empty
            ' Only the first row is read, even if several FCI rows match.
            If Tab.RecordCount > 0 Then
                If Not IsDBNull(Tab.Fields.Item("NR_FCI").Value) Then
                    txt_NrFCI.Text = CStr(Tab.Fields.Item("NR_FCI").Value)
                Else
                    txt_NrFCI.Text = ""
                End If
            Else
                txt_NrFCI.Text = ""
            End If
            Tab.Close()
            Tab = Nothing
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " &
                         System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads branch settings into form-level variables and the grid formats. When the branch row is
    ''' missing, it applies defaults: 2 decimals for quantity and unit price, ST methods 0, product
    ''' sale name off, RENASEM empty, and delivered-quantity controls hidden.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()
        Try
            st_Status.Text = "Aguarde... Carregando Configurações Filial."
            Application.DoEvents()
            Dim Tab As ADODB.Recordset = New ADODB.RecordsetClass
            Dim SQL As String = ""
            With Tab
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            SQL = "SELECT NR_CASAS_DECIMAIS_QUANTIDADES, " &
                  "NR_CASAS_DECIMAIS_VALOR_UNITARIO, " &
                  "X_USA_CONTROLE_ENTREGA, " &
                  "X_NOME_VENDA_MATERIAIS, " &
                  "NR_METODO_CALCULO_ST, " &
                  "NR_METODO_CALCULO_ST_BASE, " &
                  "NR_RENASEM, " &
                  "CD_ALMOXARIFADO_PADRAO, " &
                  "DS_ALMOXARIFADO_PADRAO " &
                  "FROM DBO.SEL_EMPRESAS_FILIAIS_PESQUISA " &
                  "WHERE CD_FILIAL = " & CStr(CLng(frm_Notas_Faturamento.ed_Filial.Text)) &
                  " AND CD_EMPRESA = " & Codigo_Empresa
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name,
                                 Tab, SQL)
            SQL = String.Empty
            If Tab.RecordCount > 0 Then
                ' These IsNumeric guards leave the earlier value in place when the column is NULL
                ' or non-numeric. The not-found defaults below do not apply in that case.
                If IsNumeric(Tab.Fields.Item("NR_CASAS_DECIMAIS_QUANTIDADES").Value) Then
                    Numero_Casas_Decimais_Quantidade = Tab.Fields.Item("NR_CASAS_DECIMAIS_QUANTIDADES").Value
                End If
                If IsNumeric(Tab.Fields.Item("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value) Then
                    Numero_Casas_Decimais_Vl_Unitario = Tab.Fields.Item("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value
                End If
                If Tab.Fields.Item("X_NOME_VENDA_MATERIAIS").Value = True Then
                    X_Nome_Venda_Produto = True
                Else
                    X_Nome_Venda_Produto = False
                End If
                If Not IsDBNull(Tab.Fields.Item("NR_RENASEM").Value) Then
                    Ds_Renasem = Tab.Fields.Item("NR_RENASEM").Value
                Else
                    Ds_Renasem = ""
                End If
                ' Both ST method columns are assigned with no NULL or numeric check, unlike the
                ' decimal counts above.
                Nr_Metodo_Calculo_ST = Tab.Fields.Item("NR_METODO_CALCULO_ST").Value
                Nr_Metodo_Calculo_ST_Base = Tab.Fields.Item("NR_METODO_CALCULO_ST_BASE").Value
                ' The delivered-quantity box and its label are shown only when the branch flag is
                ' True.
                If Tab.Fields.Item("X_USA_CONTROLE_ENTREGA").Value = True Then
                    txt_NrQuantidade_Entregue.Visible = True
                    lab_Quantidade_Entregue.Visible = True
                Else
                    txt_NrQuantidade_Entregue.Visible = False
                    lab_Quantidade_Entregue.Visible = False
                End If
                ' The default warehouse code and description are replaced only when the code is
                ' numeric; otherwise they keep their earlier values, and the not-found branch does
                ' not reset them either.
                If IsNumeric(Tab.Fields.Item("CD_ALMOXARIFADO_PADRAO").Value) Then
                    Cod_Almoxarifado_Padrao = CStr(Tab.Fields.Item("CD_ALMOXARIFADO_PADRAO").Value)
                    Ds_Almoxarifado_Padrao = CStr(Tab.Fields.Item("DS_ALMOXARIFADO_PADRAO").Value)
                End If
            Else
                ' Defaults used when no settings row matches the branch and company.
                Nr_Metodo_Calculo_ST = 0
                Nr_Metodo_Calculo_ST_Base = 0
                X_Nome_Venda_Produto = False
                Numero_Casas_Decimais_Quantidade = 2
                Numero_Casas_Decimais_Vl_Unitario = 2
                txt_NrQuantidade_Entregue.Visible = False
                lab_Quantidade_Entregue.Visible = False
                Ds_Renasem = ""
            End If
            ' The standard "n" numeric format takes the decimal count as its precision, so 3 gives
            ' "n3" and shows 1234.5 as 1,234.500. A count of 0 or less leaves the column's current
            ' format unchanged.
            If Numero_Casas_Decimais_Quantidade > 0 Then
                dgv_Detalhamento.Columns.Item("NR_QUANTIDADE").DefaultCellStyle.Format =
                    "n" & CStr(Numero_Casas_Decimais_Quantidade)
            End If
            If Numero_Casas_Decimais_Vl_Unitario > 0 Then
                dgv_Detalhamento.Columns.Item("VL_UNITARIO").DefaultCellStyle.Format =
                    "n" & CStr(Numero_Casas_Decimais_Vl_Unitario)
            End If
            Tab.Close()
            Tab = Nothing
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " &
                         System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the price-table search for the current product. If the unit price changed afterwards,
    ''' it re-runs txt_VlUnitario_Validating and then restores the price-table code that was on
    ''' screen before that validation.
    ''' </summary>
    Private Sub btn_TabelaPreco_Click(sender As Object, e As EventArgs) Handles btn_TabelaPreco.Click
        Dim Vl_Guarda As String
        Try
            ' Saves the price before the search so the comparison after Centra_Pesquisa can tell
            ' whether the search changed it.
            Vl_Guarda = txt_VlUnitario.Text
            If Not IsNumeric(txt_Produto.Text) Then Exit Sub
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqTabela_Precos_Itens, "frm_Tabela_Precos_Itens")
            If txt_VlUnitario.Text <> Vl_Guarda Then
                Dim Guarda_Cod_Tab_Preco As String = ""
                If IsNumeric(lbl_Tabela_Preco.Text) Then
                    Guarda_Cod_Tab_Preco = lbl_Tabela_Preco.Text
                End If
                ' Puts the pre-search price into txt_DescCampo before calling the Validating
                ' handler directly. The CancelEventArgs passed in is new, and its Cancel value is
                ' never read.
                txt_DescCampo = Vl_Guarda
                Dim Args As New System.ComponentModel.CancelEventArgs
                Call txt_VlUnitario_Validating(Me, Args)
                ' Only a numeric code captured earlier is written back, both to the label and to
                ' Cod_Tabela_Preco_Validar.
                If IsNumeric(Guarda_Cod_Tab_Preco) Then
                    lbl_Tabela_Preco.Text = Guarda_Cod_Tab_Preco
                    Cod_Tabela_Preco_Validar = Guarda_Cod_Tab_Preco
                End If
            End If
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " &
                         System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each GotFocus handler in this file passes its control, a hint text and 0 to ComFocus, and
    ''' each LostFocus handler passes the control and 1 to SemFocus.
    ''' </summary>
    Private Sub txt_NrQuantidade_Entregue_GotFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade_Entregue.GotFocus
        Call ComFocus(txt_NrQuantidade_Entregue, "Informa a Quantidade que foi Entregue.", 0)
    End Sub

    ''' <summary>
    ''' The typed key is replaced by whatever NumerosD returns for the key code and the active
    ''' control's current text.
    ''' </summary>
    Private Sub txt_NrQuantidade_Entregue_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrQuantidade_Entregue.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_NrQuantidade_Entregue_LostFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade_Entregue.LostFocus
        Call SemFocus(txt_NrQuantidade_Entregue, 1)
    End Sub

    ''' <summary>
    ''' Checks that the delivered quantity does not exceed txt_NrQuantidade. CDbl throws on empty or
    ''' non-numeric text in either box, and that exception reaches Trata_Erros.
    ''' </summary>
    Private Sub txt_NrQuantidade_Entregue_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txt_NrQuantidade_Entregue.Validating
        Try
            If txt_NrQuantidade_Entregue.Text = txt_DescCampo Then
                Exit Sub
            End If
            If CDbl(txt_NrQuantidade_Entregue.Text) > 0.0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade_Entregue, "")
            End If
            ' With a quantity of 10, a delivered value of 12 sets the warning and 8 passes an
            ' empty message. e.Cancel is never set, so focus can still leave the field.
            If CDbl(txt_NrQuantidade_Entregue.Text) > CDbl(txt_NrQuantidade.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade_Entregue, "Atenção a Quantidade Entregue não pode ser maior que a Quantidade.")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade_Entregue, "")
            End If
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Lote_GotFocus(sender As Object, e As EventArgs) Handles txt_Lote.GotFocus
        Call ComFocus(txt_Lote, "Código do Lote.", 0)
    End Sub

    ''' <summary>
    ''' The key stored in Cd_Campo_Pesq opens the same lot search as the button.
    ''' </summary>
    Private Sub txt_Lote_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Lote.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Lote_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " &
                         System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Lot keystrokes go through Numeros, which unlike NumerosD receives no current text.
    ''' </summary>
    Private Sub txt_Lote_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Lote.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Lote_LostFocus(sender As Object, e As EventArgs) Handles txt_Lote.LostFocus
        Call SemFocus(txt_Lote, 1)
    End Sub

    ''' <summary>
    ''' Holds the exact text the last successful lot lookup appended to txt_OBS, or empty before any
    ''' lookup.
    ''' </summary>
    Private Obs_Lote_Anterior As String = ""

    ''' <summary>
    ''' Validates the lot code against SEL_LOTES, shows its description and appends its lot,
    ''' harvest, species, sieve and certificate data to txt_OBS. Focus is held only when the lot is
    ''' not found or when Verifica_Lote_Vencido returns True.
    ''' </summary>
    Private Sub txt_Lote_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txt_Lote.Validating
        Try
            ' An empty lot sets the required-field message and clears the label, but does not
            ' cancel, so the user can still move on.
            If txt_Lote.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Código do Lote é Obrigatório.")
                lbl_Lote.Text = ""
                Exit Sub
            End If
            If txt_Lote.Text = txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Lote.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lote."
                Application.DoEvents()
                Dim Tab As ADODB.Recordset = New ADODB.RecordsetClass
                Dim SQL As String
                With Tab
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                SQL = "SELECT CD_LOTE, DS_LOTE, CD_SAFRA, DS_SAFRA, DS_ESPECIE, " &
                      "DS_NOME_TECNICO_EMBARQUE, DS_PENEIRA, DS_CERTIFICADO " &
                      "FROM DBO.SEL_LOTES " &
                      "WHERE CD_LOTE = " & txt_Lote.Text

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tab, SQL)
                SQL = String.Empty
                ' Cancelling keeps focus in txt_Lote until a code that exists is entered.
                If Tab.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Nenhum Registro Encontrado com este Código.")
                    e.Cancel = True
                Else
                    lbl_Lote.Text = CStr(Tab.Fields.Item("DS_LOTE").Value)
                    ' Replace removes every occurrence of the previous lot text, including a copy
                    ' the user may have typed elsewhere in the notes.
                    If Obs_Lote_Anterior <> "" Then txt_OBS.Text = txt_OBS.Text.Replace(Obs_Lote_Anterior, "")
                    ' The length before appending marks where the new lot text starts. For
                    ' example, with notes "Frete pago " (11 characters), Substring(11) below
                    ' captures only the appended part.
                    Dim Inicio_Obs_Lote As Integer = txt_OBS.Text.Length
                    txt_OBS.Text &= "Lote: " & Tab.Fields.Item("DS_LOTE").Value & " "
                    ' A NULL field adds nothing but its trailing space, so missing data leaves
                    ' runs of spaces in the appended text.
                    txt_OBS.Text &= IIf(IsDBNull(Tab.Fields.Item("CD_SAFRA").Value), "", "Safra: " & Tab.Fields.Item("CD_SAFRA").Value) & " "
                    txt_OBS.Text &= IIf(IsDBNull(Tab.Fields.Item("DS_SAFRA").Value), "", Tab.Fields.Item("DS_SAFRA").Value) & " "
                    txt_OBS.Text &= IIf(IsDBNull(Tab.Fields.Item("DS_ESPECIE").Value), "", "Espécie: " & Tab.Fields.Item("DS_ESPECIE").Value) & " "
                    txt_OBS.Text &= IIf(IsDBNull(Tab.Fields.Item("DS_PENEIRA").Value), "", "Peneira: " & Tab.Fields.Item("DS_PENEIRA").Value) & " "
                    txt_OBS.Text &= IIf(IsDBNull(Tab.Fields.Item("DS_CERTIFICADO").Value), "", "Certificado: " & Tab.Fields.Item("DS_CERTIFICADO").Value) & " "
                    Obs_Lote_Anterior = txt_OBS.Text.Substring(Inicio_Obs_Lote)
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "")
                    ' The expiry check runs after the notes and label are already updated, so a
                    ' rejected expired lot still leaves its text in txt_OBS.
                    If Verifica_Lote_Vencido(txt_Lote.Text) = True Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Lote Informado Está Vencido.")
                        e.Cancel = True
                    End If
                End If
                Tab.Close()
                Tab = Nothing
            Else
                ' A non-numeric lot code clears the label and passes an empty message without any
                ' lookup.
                lbl_Lote.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " &
                         System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Requires a numeric product, and sets both frm_Chamou and frm_Nome to this form's name before
    ''' opening the lot stock search.
    ''' </summary>
    Private Sub btn_Lote_Click(sender As Object, e As EventArgs) Handles btn_Lote.Click
        Try
            If Not IsNumeric(txt_Produto.Text) Then Exit Sub
            frm_Chamou = Me.Name
            frm_Nome = Me.Name
            Call Centra_Pesquisa_Sem_Maximizar(frm_Consulta_Estoque_Lotes)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " &
                         System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus
        Call ComFocus(txt_OBS, "Informações Adicionais do Produto. [NF-e]", 0)
    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        Call SemFocus(txt_OBS, 1)
    End Sub

    ''' <summary>
    ''' Any key pressed with Control is ignored, so Ctrl+Enter does not save. Plain Enter asks for
    ''' confirmation with No as the default button, and only Yes calls Gravar(0).
    ''' </summary>
    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown
        If e.Modifiers = Keys.Control Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Enter Then
            If MsgBox("Confirma Gravar o Item?", vbYesNo + vbQuestion + vbDefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                Call Gravar(0)
            End If
        Else
            ' The search key opens the identification-code search, but only when the product code
            ' is numeric.
            If e.KeyCode = Cd_Campo_Pesq Then
                If Not IsNumeric(txt_Produto.Text) Then Exit Sub
                frm_Nome = Me.Name
                Call Centra_Pesquisa(frm_PesqMateriais_Codigos_Identificacao, "frm_Materiais_Codigos_Identificacao")
            End If
        End If
    End Sub

    Private Sub txt_PrComissao_GotFocus(sender As Object, e As EventArgs) Handles txt_PrComissao.GotFocus
        Call ComFocus(txt_PrComissao, "Percentual de Comissão.", 0)
    End Sub

    Private Sub txt_PrComissao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrComissao.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrComissao_LostFocus(sender As Object, e As EventArgs) Handles txt_PrComissao.LostFocus
        Call SemFocus(txt_PrComissao, 1)
    End Sub

    ''' <summary>
    ''' An unchanged commission skips reformatting; any other value goes straight to Formata_Campos
    ''' with no range check.
    ''' </summary>
    Private Sub txt_PrComissao_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txt_PrComissao.Validating
        Try
            If txt_PrComissao.Text = txt_DescCampo Then Exit Sub
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Motivo_VlUnitario_GotFocus(sender As Object, e As EventArgs) Handles txt_Motivo_VlUnitario.GotFocus
        Call ComFocus(txt_Motivo_VlUnitario, "Motivo Valor Unitário Abaixo Valor Mínimo Permitido", 0)
    End Sub

    Private Sub txt_Motivo_VlUnitario_LostFocus(sender As Object, e As EventArgs) Handles txt_Motivo_VlUnitario.LostFocus
        Call SemFocus(txt_Motivo_VlUnitario, 1)
    End Sub

    ''' <summary>
    ''' Text that is only spaces counts as empty. The message is set but focus is not held, and
    ''' there is no Try block here.
    ''' </summary>
    Private Sub txt_Motivo_VlUnitario_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txt_Motivo_VlUnitario.Validating
        If txt_Motivo_VlUnitario.Text = txt_DescCampo Then Exit Sub
        If Trim(txt_Motivo_VlUnitario.Text) = "" Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Motivo Valor Unitário é Obrigatório.")
            Exit Sub
        End If
        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
    End Sub

    Private Sub txt_Aliquota_ICMS_GotFocus(sender As Object, e As EventArgs) Handles txt_Aliquota_ICMS.GotFocus
        Call ComFocus(txt_Aliquota_ICMS, "Aliquota de ICMS.", 0)
    End Sub

    Private Sub txt_Aliquota_ICMS_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Aliquota_ICMS.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_Aliquota_ICMS_LostFocus(sender As Object, e As EventArgs) Handles txt_Aliquota_ICMS.LostFocus
        Call SemFocus(txt_Aliquota_ICMS, 1)
    End Sub

    ''' <summary>
    ''' As with commission, any changed rate is only reformatted through Formata_Campos.
    ''' </summary>
    Private Sub txt_Aliquota_ICMS_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txt_Aliquota_ICMS.Validating
        Try
            If txt_Aliquota_ICMS.Text = txt_DescCampo Then Exit Sub
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Detalhamento_Comissoes_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Comissoes.Click

    End Sub

    Private Sub txt_PrDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto.GotFocus
        Call ComFocus(txt_PrDesconto, "Percentual de Desconto.", 0)
    End Sub

End Class
