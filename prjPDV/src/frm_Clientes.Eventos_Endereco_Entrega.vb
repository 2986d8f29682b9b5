' Event handlers for the customer form's delivery-address tab and nearby fields: freight and
' currency codes, delivery CEP and city, the search-by-code box, phone area codes, producer and
' tax-regime combos, and buttons that open other forms. Focus events call ComFocus and SemFocus,
' and KeyPress handlers pass each typed character through Numeros or Letras. Pressing the
' Cd_Campo_Pesq key in a code box calls that box's button handler, which sets frm_Nome and opens a
' search form through Centra_Pesquisa. Validating handlers query CnBanco through Abrir_RecordSet
' and either fill the matching label or flag the box through frm_Principal.ErrorProvider.
Imports ADODB
Imports Microsoft.VisualBasic.FileIO.FileSystem

Imports Mivorio.Empresarial.Enums
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Extensoes
Imports Mivorio.Empresarial.Mensagens
Imports Mivorio.Empresarial.Imagens

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pressing the Cd_Campo_Pesq key runs the same path as clicking btn_Frete. The KeyEventArgs
    ''' can be passed on because it derives from EventArgs.
    ''' </summary>
    Private Sub txt_Frete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Frete.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then btn_Frete_Click(sender, e)

        Catch ex As Exception
            ' Every handler in this file reports errors the same way: the exception message plus
            ' the name of the failing method, taken by reflection, goes to Trata_Erros along with
            ' this form's name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the typed freight code in TBL_FRETES. If found, its description goes into
    ''' lbl_Frete. If not, an error is shown and focus is held in the box. Non-numeric or empty text
    ''' clears the label and error and lets focus leave.
    ''' </summary>
    Private Sub txt_Frete_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Frete.Validating

        Dim sql As String

        Try

            ' When the box holds the same text as txt_DescCampo, nothing is looked up or changed.
            If txt_Frete.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Frete.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Frete."
                ' DoEvents lets the status bar repaint with the wait message before the query
                ' blocks the UI thread.
                Application.DoEvents()

                Dim Rst As New Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes ADO return a real RecordCount; a server-side
                    ' forward cursor can report -1, which the zero test below would treat as a
                    ' found record.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The typed text is appended directly to the query. IsNumeric above is the only
                ' check on it, so a value such as 7 gives "... WHERE CD_FRETE = 7".
                sql = "SELECT DS_FRETE FROM DBO.TBL_FRETES WHERE CD_FRETE = " & txt_Frete.Text

                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, sql)

                sql = String.Empty

                If Rst.RecordCount = 0 Then

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Nenhum Registro com este Código")
                    ' Cancelling validation keeps focus in txt_Frete until a known code or
                    ' non-numeric text is entered.
                    e.Cancel = True

                Else

                    lbl_Frete.Text = Rst.Fields("DS_FRETE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "")

                End If

                Rst.Close()
                ' The recordset is closed on both branches. An exception before this point skips
                ' the close and goes to the catch.
                Rst = Nothing

            Else

                lbl_Frete.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "")

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Frete_Click(sender As Object, e As EventArgs) Handles btn_Frete.Click

        Try

            ' frm_Nome is set before Centra_Pesquisa is called, so anything that reads it during
            ' that call sees this form's name plus "_Frete", e.g. frm_Clientes_Frete when Name is
            ' frm_Clientes.
            frm_Nome = Me.Name & "_Frete"

            Centra_Pesquisa(frm_PesqPadrao)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Moeda_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Moeda.GotFocus

        ComFocus(txt_Moeda, "Código da Moeda.")

    End Sub

    Private Sub txt_Moeda_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Moeda.LostFocus

        SemFocus(txt_Moeda)

    End Sub

    Private Sub txt_Moeda_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Moeda.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then btn_Moeda_Click(sender, e)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Moeda_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Moeda.KeyPress

        ' The character code of the typed key goes to Numeros, and the number it returns is turned
        ' back into the character the box receives.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    ''' <summary>
    ''' Works the same way as the freight lookup, but reads DS_MOEDA from the SEL_FINANCEIRO_MOEDAS
    ''' view into lbl_Moeda. An unknown numeric code keeps focus in txt_Moeda.
    ''' </summary>
    Private Sub txt_Moeda_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Moeda.Validating

        Dim sql As String

        Try

            If txt_Moeda.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Moeda.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Moeda."
                Application.DoEvents()

                Dim Rst As New Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' For a code of 3 the query becomes "... WHERE CD_MOEDA = 3". Non-numeric text
                ' never reaches this line.
                sql = "SELECT DS_MOEDA FROM DBO.SEL_FINANCEIRO_MOEDAS WHERE CD_MOEDA = " & txt_Moeda.Text

                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, sql)

                sql = String.Empty

                If Rst.RecordCount = 0 Then

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "Nenhuma Registro com este Código.")
                    e.Cancel = True

                Else

                    lbl_Moeda.Text = Rst.Fields("DS_MOEDA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")

                End If

                Rst.Close()
                Rst = Nothing

            Else

                lbl_Moeda.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Moeda_Click(sender As Object, e As EventArgs) Handles btn_Moeda.Click

        Try

            frm_Nome = Me.Name & "_Moeda"

            ' Unlike the freight search, this call also passes the name "frm_Financeiro_Moedas" to
            ' Centra_Pesquisa, and frm_Nome ends in "_Moeda".
            Centra_Pesquisa(frm_PesqPadrao, "frm_Financeiro_Moedas")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_CEP_Entrega_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_CEP_Entrega.GotFocus

        ComFocus(txt_CEP_Entrega, "Número do CEP para Entrega.", 1)

    End Sub

    Private Sub txt_CEP_Entrega_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_CEP_Entrega.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_CEP_Entrega_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_CEP_Entrega.LostFocus

        SemFocus(txt_CEP_Entrega)

    End Sub

    ''' <summary>
    ''' The CEP passes only if it has exactly 8 characters once hyphens are removed. For example,
    ''' "12345-678" becomes "12345678" (8) and passes, while "1234-567" becomes 7 characters and
    ''' gets an error. e.Cancel is never set here, so focus can leave even with an invalid CEP.
    ''' </summary>
    Private Sub txt_CEP_Entrega_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_CEP_Entrega.Validating

        Try

            If txt_CEP_Entrega.Text = txt_DescCampo Then Exit Sub

            If Len(Replace(txt_CEP_Entrega.Text, "-", "")) = 8 Then

                ' CEP_Entrega is given the text as typed, hyphen included, before Get_CEP runs.
                ' Any exception in Get_CEP therefore leaves CEP_Entrega already updated.
                CEP_Entrega = txt_CEP_Entrega.Text

                'Cidade e UF
                Get_CEP(txt_CEP_Entrega, txt_Cidade_Entrega, lbl_Cidade_Entrega, txt_Bairro_Entrega, txt_Endereco_Entrega, Ds_UF_Entrega, False, False)

            Else

                ' An invalid CEP only flags the box. The city, district and address boxes keep
                ' whatever they held.
                Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Entrega, "Número do CEP Informado é Inválido.")

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Cidade_Entrega_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cidade_Entrega.GotFocus

        ComFocus(txt_Cidade_Entrega, "Código da Cidade do Cliente para Entrega.", 1)

    End Sub

    Private Sub txt_Cidade_Entrega_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Cidade_Entrega.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then btn_Cidade_Entrega_Click(sender, e)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Cidade_Entrega_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Cidade_Entrega.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Cidade_Entrega_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cidade_Entrega.LostFocus

        SemFocus(txt_Cidade_Entrega)

    End Sub

    ''' <summary>
    ''' Looks up a city code in TBL_ENDERECO_CIDADES. The label shows city and state joined by a
    ''' slash, e.g. DS_CIDADE "X" and DS_UF "Y" give "X/Y". An unknown numeric code keeps focus
    ''' here.
    ''' </summary>
    Private Sub txt_Cidade_Entrega_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Cidade_Entrega.Validating

        Dim sql As String

        Try

            If txt_Cidade_Entrega.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Cidade_Entrega.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cidade Entrega."
                Application.DoEvents()

                Dim Rst As New Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                sql = "SELECT CD_CIDADE, DS_CIDADE, DS_UF " & _
                      "FROM DBO.TBL_ENDERECO_CIDADES " & _
                      "WHERE CD_CIDADE = " & txt_Cidade_Entrega.Text

                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, sql)

                sql = String.Empty

                If Rst.RecordCount = 0 Then

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Entrega, "Nenhum Registro com este Código.")
                    e.Cancel = True

                Else

                    ' Concatenating with & turns a null field into an empty string, so a row with
                    ' no DS_UF still shows "X/".
                    lbl_Cidade_Entrega.Text = Rst.Fields("DS_CIDADE").Value & "/" & Rst.Fields("DS_UF").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Entrega, "")
                    ' A valid city also clears any error left on the delivery CEP box, e.g. one
                    ' set by txt_CEP_Entrega_Validating for a CEP that was not 8 digits.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Entrega, "")

                End If

                Rst.Close()
                Rst = Nothing

            Else

                lbl_Cidade_Entrega.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Entrega, "")
                ' Emptying or entering non-numeric text in the city box clears the errors on both
                ' the city and the CEP boxes.
                Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Entrega, "")

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Cidade_Entrega_Click(sender As Object, e As EventArgs) Handles btn_Cidade_Entrega.Click

        Try

            frm_Nome = Me.Name & "_Entrega"

            ' The city search uses frm_PesqCidade instead of the standard search form, and
            ' frm_Nome ends in "_Entrega".
            Centra_Pesquisa(frm_PesqCidade, "frm_Cidade")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Endereco_Entrega_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Endereco_Entrega.GotFocus

        ComFocus(txt_Endereco_Entrega, "Endereço para Entrega do Cliente.")

    End Sub

    Private Sub txt_Endereco_Entrega_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Endereco_Entrega.KeyPress

        ' Letras gets the typed character, and its result is turned into the Char the box
        ' receives. The same filter is used for every free-text delivery field below.
        e.KeyChar = CChar(Letras(e.KeyChar))

    End Sub

    Private Sub txt_Endereco_Entrega_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Endereco_Entrega.LostFocus

        SemFocus(txt_Endereco_Entrega)

    End Sub

    Private Sub txt_Numero_Entrega_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Numero_Entrega.GotFocus

        ComFocus(txt_Numero_Entrega, "Número do Endereço para Entrega do Cliente.")

    End Sub

    Private Sub txt_Numero_Entrega_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Numero_Entrega.KeyPress

        e.KeyChar = CChar(Letras(e.KeyChar))

    End Sub

    Private Sub txt_Numero_Entrega_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Numero_Entrega.LostFocus

        SemFocus(txt_Numero_Entrega)

    End Sub

    Private Sub txt_CxPostal_Entrega_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CxPostal_Entrega.GotFocus

        ComFocus(txt_CxPostal_Entrega, "Número para Entrega da Caixa Postal.")

    End Sub

    Private Sub txt_CxPostal_Entrega_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_CxPostal_Entrega.KeyPress

        e.KeyChar = CChar(Letras(e.KeyChar))

    End Sub

    Private Sub txt_CxPostal_Entrega_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CxPostal_Entrega.LostFocus

        SemFocus(txt_CxPostal_Entrega)

    End Sub

    Private Sub txt_Complemento_Entrega_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Complemento_Entrega.GotFocus

        ComFocus(txt_Complemento_Entrega, "Complemento do Endereço para Entrega.")

    End Sub

    Private Sub txt_Complemento_Entrega_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Complemento_Entrega.KeyPress

        e.KeyChar = CChar(Letras(e.KeyChar))

    End Sub

    Private Sub txt_Complemento_Entrega_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Complemento_Entrega.LostFocus

        SemFocus(txt_Complemento_Entrega)

    End Sub

    Private Sub txt_Bairro_Entrega_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Bairro_Entrega.GotFocus

        ComFocus(txt_Bairro_Entrega, "Descrição do Bairro para Entrega.")

    End Sub

    Private Sub txt_Bairro_Entrega_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Bairro_Entrega.KeyPress

        e.KeyChar = CChar(Letras(e.KeyChar))

    End Sub

    Private Sub txt_Bairro_Entrega_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Bairro_Entrega.LostFocus

        SemFocus(txt_Bairro_Entrega)

    End Sub

    Private Sub txt_Letra_Entrega_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Letra_Entrega.GotFocus

        ComFocus(txt_Letra_Entrega, "Letra do Logradouro / Endereço para Entrega.")

    End Sub

    Private Sub txt_Letra_Entrega_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Letra_Entrega.KeyPress

        e.KeyChar = CChar(Letras(e.KeyChar))

    End Sub

    Private Sub txt_Letra_Entrega_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Letra_Entrega.LostFocus

        SemFocus(txt_Letra_Entrega)

    End Sub

    ''' <summary>
    ''' Copies the main address onto the delivery fields. A field is copied only when its source is
    ''' not blank after trimming, so an empty main field leaves the existing delivery value as it
    ''' is.
    ''' </summary>
    Private Sub lkb_Endereco_Entrega_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lkb_Endereco_Entrega.LinkClicked

        Try

            If Trim(txt_Numero.Text) <> "" Then txt_Numero_Entrega.Text = txt_Numero.Text

            If Trim(txt_Complemento.Text) <> "" Then txt_Complemento_Entrega.Text = txt_Complemento.Text

            ' Assigning Text does not raise Validating, so the copied city and CEP are not looked
            ' up again, and CEP_Entrega keeps its previous value.
            If Trim(txt_Cidade.Text) <> "" Then txt_Cidade_Entrega.Text = txt_Cidade.Text

            ' The city label is copied separately because the city lookup never runs for the
            ' copied code.
            If Trim(lbl_Cidade.Text) <> "" Then lbl_Cidade_Entrega.Text = lbl_Cidade.Text

            If Trim(txt_Endereco.Text) <> "" Then txt_Endereco_Entrega.Text = txt_Endereco.Text

            If Trim(txt_CxPostal.Text) <> "" Then txt_CxPostal_Entrega.Text = txt_CxPostal.Text

            If Trim(txt_Bairro.Text) <> "" Then txt_Bairro_Entrega.Text = txt_Bairro.Text

            If Trim(txt_CEP.Text) <> "" Then txt_CEP_Entrega.Text = txt_CEP.Text

            If Trim(txt_Letra.Text) <> "" Then txt_Letra_Entrega.Text = txt_Letra.Text

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_OBS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_OBS.GotFocus

        ComFocus(txt_OBS, "Observações Gerais.")

    End Sub

    Private Sub txt_OBS_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_OBS.LostFocus

        SemFocus(txt_OBS)

    End Sub

    Private Sub txt_Comentarios_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Comentarios.GotFocus

        ComFocus(txt_Comentarios, "Comentário sobre o Cliente.")

    End Sub

    Private Sub txt_Comentarios_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Comentarios.LostFocus

        SemFocus(txt_Comentarios)

    End Sub

    Private Sub txt_OBS_NF_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_OBS_NF.GotFocus

        ComFocus(txt_OBS_NF, "Observações para Nota Fiscal.")

    End Sub

    Private Sub txt_OBS_NF_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_OBS_NF.LostFocus

        SemFocus(txt_OBS_NF)

    End Sub

    ''' <summary>
    ''' The credit-analysis form opens only when lbl_Cod holds a number, so a form with no customer
    ''' loaded ignores the click. frm_Chamou is set first so it already names this form when
    ''' Centra_Detalhamento runs.
    ''' </summary>
    Private Sub btn_AnaliseDeCredito_Click(sender As Object, e As EventArgs) Handles btn_AnaliseDeCredito.Click

        If IsNumeric(lbl_Cod.Text) Then

            frm_Chamou = Me.Name

            Centra_Detalhamento(frm_Analise_Credito)

        End If

    End Sub

    ''' <summary>
    ''' Uses the same guard and caller name as the credit analysis, but opens the short history as a
    ''' modal MDI child.
    ''' </summary>
    Private Sub btn_HistoricoResumido_Click(sender As Object, e As EventArgs) Handles btn_HistoricoResumido.Click

        If IsNumeric(lbl_Cod.Text) Then

            frm_Chamou = Me.Name

            CentraMDIFilho_Modal(frm_Historico_Clientes_Resumido)

        End If

    End Sub

    ''' <summary>
    ''' Index 0 disables and greys the rural producer state-registration box and wipes its text and
    ''' error, so no old value stays behind. Any other index enables it again but restores nothing.
    ''' </summary>
    Private Sub cmb_Produtor_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmb_Produtor.SelectedValueChanged

        If cmb_Produtor.SelectedIndex = 0 Then

            txt_IEProdutor_Rural.Enabled = False
            lab_IEProdutor_Rural.Enabled = False
            txt_IEProdutor_Rural.BackColor = SystemColors.ButtonFace

            txt_IEProdutor_Rural.Text = ""
            Provider_Erro(frm_Principal.ErrorProvider, txt_IEProdutor_Rural, "")

        Else

            txt_IEProdutor_Rural.Enabled = True
            lab_IEProdutor_Rural.Enabled = True
            txt_IEProdutor_Rural.BackColor = SystemColors.Window

        End If

    End Sub

    Private Sub txt_Codigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.GotFocus

        ComFocus(txt_Codigo, "Código para Pesquisar.")

    End Sub

    Private Sub txt_Codigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Codigo.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Codigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.LostFocus

        SemFocus(txt_Codigo)

    End Sub

    ''' <summary>
    ''' Loads a customer by typed code. The entity must exist and be flagged as a customer or a
    ''' rural producer. When a seller user is logged in, the filter from
    ''' Verifica_Vendedores_Entidade is appended as well.
    ''' </summary>
    Private Sub txt_Codigo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Codigo.Validating

        Dim sql As String

        Try

            If txt_Codigo.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Codigo.Text) Then

                Dim Rst As New Recordset

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
                Application.DoEvents()

                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' For code 15 this gives "(CD_ENTIDADE = 15) AND (X_CLIENTE = 1 OR
                ' X_PRODUTOR_RURAL = 1)". The vendor clause is added to the end of this string.
                Dim Condicao As String = "(CD_ENTIDADE = " & txt_Codigo.Text & ") AND (X_CLIENTE = 1 OR X_PRODUTOR_RURAL = 1)"

                If Variaveis.Codigo_Usuario_Vendedor > 0 Then
                    Condicao &= Verifica_Vendedores_Entidade()
                End If

                sql = "SELECT CD_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE " & Condicao

                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, sql)

                sql = String.Empty

                If Rst.RecordCount > 0 Then
                    ' Codigo_Pesquisado is set before Localizar is called, so it already holds the
                    ' found code when Localizar runs.
                    Variaveis.Codigo_Pesquisado = Rst.Fields("CD_ENTIDADE").Value
                    Localizar()
                Else
                    ' On a miss the user is warned, focus goes back to the box if it is enabled,
                    ' the box is emptied and Novo(0) runs. Validation is not cancelled, so focus
                    ' can still move on.
                    MsgBox("Nenhum Registro Localizado!" & vbNewLine & "O Código Digitado é Utilizado Apenas para Pesquisa.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    If txt_Codigo.Enabled Then txt_Codigo.Focus()
                    txt_Codigo.Text = ""
                    Novo(0)
                End If

                Rst.Close()
                Rst = Nothing

            End If

            ' Reached after a numeric lookup or after non-numeric text, so the status bar is reset
            ' on every path that does not throw.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txT_DDD_Fax_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DDD_Fax.GotFocus

        ComFocus(txt_DDD_Fax, "Número do DDD do Fax.")

    End Sub

    Private Sub txT_DDD_Fax_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DDD_Fax.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txT_DDD_Fax_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DDD_Fax.LostFocus

        SemFocus(txt_DDD_Fax)

    End Sub


    Private Sub txT_DDD_Celular_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DDD_Celular.GotFocus

        ComFocus(txt_DDD_Celular, "Número do DDD do Celular.")

    End Sub

    ''' <summary>
    ''' Handles KeyPress for both txt_DDD and txt_DDD_Celular, so both use the Numeros filter.
    ''' </summary>
    Private Sub txT_DDD_Celular_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DDD.KeyPress, txt_DDD_Celular.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txT_DDD_Celular_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DDD_Celular.LostFocus

        SemFocus(txt_DDD_Celular)

    End Sub

    Private Sub lkb_Consulta_Site_Simples_Nacional_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lkb_Consulta_Site_Simples_Nacional.LinkClicked

        Try

            frm_Nome = Me.Name

            ' The CNPJ is put on the clipboard before the query form opens. Clipboard.SetText
            ' throws on an empty string, so an empty CNPJ box ends up in Trata_Erros and
            ' frm_Nfe_Consulta is not opened.
            Clipboard.SetText(txt_NrCNPJ.Text)

            Centra_Pesquisa(frm_Nfe_Consulta)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub cmb_Tributacao_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Tributacao.SelectedIndexChanged

        ' The query link is visible only while the fourth entry (index 3) of cmb_Tributacao is
        ' selected. Any other selection, including none (-1), hides it.
        If cmb_Tributacao.SelectedIndex = 3 Then
            lkb_Consulta_Site_Simples_Nacional.Visible = True
        Else
            lkb_Consulta_Site_Simples_Nacional.Visible = False
        End If

    End Sub

End Class
