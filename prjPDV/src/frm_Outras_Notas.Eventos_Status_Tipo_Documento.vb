' Event handlers and helpers for the status, document-type, species and brand fields of the notes
' form. Lookups share one pattern: the code typed in a box is added to a SQL query, read through a
' client-side ADODB recordset opened by Abrir_RecordSet, and used to fill the matching label or
' flag an error on frm_Principal.ErrorProvider. Choosing a document type, by typing it or through
' the search button, stores the type's X_ flags in form-level fields and enables or disables the
' future-stock and export controls. It then runs Get_Cupom_Referenciado,
' Importacao_Dados_Automaticos and Valida_Serie in that order, so later steps see the flags and
' fields already set.
Imports System.ComponentModel
Imports ADODB
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    Private Sub ed_Status_GotFocus(sender As Object, e As EventArgs) Handles ed_Status.GotFocus
        Call ComFocus(ed_Status, "Código do Cliente.", 1)
    End Sub
    Private Sub ed_Status_LostFocus(sender As Object, e As EventArgs) Handles ed_Status.LostFocus
        Call SemFocus(ed_Status, 1)
    End Sub
    Private Sub ed_Status_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Status.KeyPress
        ' The typed character is replaced by whatever Numeros returns for its character code, so
        ' any filtering of keys is decided there and applies to every keystroke.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Looks up the typed status code and shows its description. A missing code only sets the error
    ''' text and never sets e.Cancel, so focus may still leave the box.
    ''' </summary>
    Private Sub ed_Status_Validating(sender As Object, e As CancelEventArgs) Handles ed_Status.Validating
        Try
            ' IsNumeric is False for an empty box, so clearing the field takes the Else branch and
            ' removes both the description and the error.
            If IsNumeric(ed_Status.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Status."
                ' DoEvents lets the status bar repaint before the query blocks the UI thread.
                Application.DoEvents()

                Dim D As New Recordset
                Dim Tabela As Recordset
                Dim SQL As String

                ' Tabela and D are two references to the same Recordset object, so the connection
                ' and cursor settings made through Tabela apply to the recordset that
                ' Abrir_RecordSet opens through D.
                Tabela = D
                Tabela.ActiveConnection = CnBanco
                ' A client-side cursor is used because the RecordCount checks below rely on it
                ' reporting the real row count.
                Tabela.CursorLocation = CursorLocationEnum.adUseClient

                SQL = "SELECT CD_STATUS, DS_STATUS FROM DBO.TBL_STATUS WHERE CD_STATUS = " & ed_Status.Text
                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, D, SQL)
                SQL = String.Empty
                ' An empty result leaves lbl_Status holding whatever it showed before, and only
                ' the error text is set.
                If Tabela.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Nenhum Status com este Código")
                Else
                    lbl_Status.Text = Tabela.Fields("DS_STATUS").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")
                End If
                Tabela.Close()
                D = Nothing
                Tabela = Nothing
            Else
                lbl_Status.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")
            End If

        Catch ex As Exception
            ' Errors are passed to Trata_Erros with the message, the failing method's name and the
            ' form name, and are not rethrown. Every handler in this file follows the same
            ' pattern.
            Call Trata_Erros("" & ex.Message & vbCrLf &
                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_CancelaNF_Click(sender As Object, e As EventArgs) Handles btn_CancelaNF.Click
        Try
            ' All cancellation logic is in Documento_Cancela; this handler only sends its
            ' exceptions to the shared error report.
            Call Documento_Cancela()
        Catch ex As Exception
            Call Trata_Erros("" & ex.Message & vbCrLf &
                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_TipoDoc_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_TipoDoc.GotFocus
        Call ComFocus(txt_TipoDoc, "Código da Operação - Tipo de Documento.", 1)
    End Sub
    Private Sub txt_TipoDoc_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_TipoDoc.LostFocus
        Call SemFocus(txt_TipoDoc, 1)
    End Sub
    Private Sub txt_TipoDoc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_TipoDoc.KeyDown
        Try
            ' Pressing the key stored in Cd_Campo_Pesq opens the same search as the button, with
            ' the KeyEventArgs passed on as plain EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_TipoDoc_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros("" & ex.Message & vbCrLf &
                      "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_TipoDoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_TipoDoc.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Checks the typed document type against SEL_TIPO_DOCUMENTOS for the current company
    ''' (Codigo_Empresa) with X_ATIVO = 1. It copies the type's flags into form fields, fills the
    ''' default carteira, payment form, series and message, and sets the state of the dependent
    ''' controls.
    ''' </summary>
    Private Sub txt_TipoDoc_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_TipoDoc.Validating
        Try
            ' When the text equals txt_DescCampo the check is skipped entirely. Valida_Serie sets
            ' txt_DescCampo to "" after its own validation.
            If txt_TipoDoc.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_TipoDoc.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tipo Documento."
                Application.DoEvents()

                Dim D As New Recordset
                Dim Tabela As Recordset
                Dim SQL As String

                Tabela = D
                Tabela.ActiveConnection = CnBanco
                Tabela.CursorLocation = CursorLocationEnum.adUseClient

                SQL = "SELECT CD_TIPODOCUMENTO, X_ZERAR_FRETE_DOCUMENTO_ORIGEM,  DS_TIPODOCUMENTO, " &
                      "X_BUSCAR_FORMA_PAGAMENTO_ENTIDADE, X_BUSCAR_CARTEIRA_ENTIDADE, CD_SERIE_NF, " &
                      "DS_SERIE_NF, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_CARTEIRA, DS_FORMA_PAGAMENTO, " &
                      "CD_OPERACAO, X_CONTRA_NOTA_PRODUTOR, X_CUPOM_REFERENCIADO, X_NOTA_EXPORTACAO, " &
                      "X_NOTA_IMPORTACAO, X_ESTOQUE_FUTURO, X_CREDITO_IPI, X_VALOR_UNITARIO_RATEIO, " &
                      "CD_MENSAGEM, DS_MENSAGEM " &
                      "FROM DBO.SEL_TIPO_DOCUMENTOS WHERE CD_TIPODOCUMENTO = " & txt_TipoDoc.Text &
                      " AND CD_EMPRESA = " & Codigo_Empresa & " AND X_ATIVO = 1"

                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, D, SQL)
                ' The inner Finally closes the recordset even if reading a field throws. The outer
                ' Catch then reports the error.
                Try
                SQL = String.Empty
                If Tabela.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_TipoDoc, "Nenhum Tipo de Documento com este Código")
                    ' Setting Cancel keeps focus in the box until a valid type is entered or the
                    ' box is emptied.
                    e.Cancel = True
                Else
                    lbl_TipoDoc.Text = Tabela.Fields("DS_TIPODOCUMENTO").Value
                    ' These form-level flags are read later by the other steps.
                    ' Get_Dados_Tipo_Documento refreshes most of them, but not X_Contra_Nota or
                    ' X_Valor_Unitario_Rateio.
                    X_Nota_Importacao = Tabela.Fields("X_NOTA_IMPORTACAO").Value
                    X_Estoque_Futuro = Tabela.Fields("X_ESTOQUE_FUTURO").Value
                    X_Credito_IPI = Tabela.Fields("X_CREDITO_IPI").Value
                    X_Contra_Nota = Tabela.Fields("X_CONTRA_NOTA_PRODUTOR").Value
                    X_Buscar_Forma_Pagamento = Tabela.Fields("X_BUSCAR_FORMA_PAGAMENTO_ENTIDADE").Value
                    X_Buscar_Carteira = Tabela.Fields("X_BUSCAR_CARTEIRA_ENTIDADE").Value
                    X_Valor_Unitario_Rateio = Tabela.Fields("X_VALOR_UNITARIO_RATEIO").Value
                    X_Zerar_Frete_Documento_Origem = Tabela.Fields("X_ZERAR_FRETE_DOCUMENTO_ORIGEM").Value

                    ' Codes are copied only when numeric and descriptions only when not null, so a
                    ' type with no default keeps what the user already entered.
                    If IsNumeric(Tabela.Fields("CD_CARTEIRA").Value) Then
                        txt_Carteira.Text = Tabela.Fields("CD_CARTEIRA").Value
                    End If
                    If Not IsDBNull(Tabela.Fields("DS_CARTEIRA").Value) Then
                        lbl_Carteira.Text = Tabela.Fields("DS_CARTEIRA").Value
                    End If
                    If IsNumeric(Tabela.Fields("CD_FORMA_PAGAMENTO").Value) Then
                        txt_FrPagto.Text = Tabela.Fields("CD_FORMA_PAGAMENTO").Value
                    End If
                    If Not IsDBNull(Tabela.Fields("DS_FORMA_PAGAMENTO").Value) Then
                        lbl_FrPagto.Text = Tabela.Fields("DS_FORMA_PAGAMENTO").Value
                    End If
                    If IsNumeric(Tabela.Fields("CD_SERIE_NF").Value) Then
                        txt_SerieNF.Text = Tabela.Fields("CD_SERIE_NF").Value
                    End If
                    If Not IsDBNull(Tabela.Fields("DS_SERIE_NF").Value) Then
                        lbl_SerieNF.Text = Tabela.Fields("DS_SERIE_NF").Value
                    End If
                    If IsNumeric(Tabela.Fields("CD_MENSAGEM").Value) Then
                        txt_OBSSped.Text = Tabela.Fields("CD_MENSAGEM").Value
                    End If
                    If Not IsDBNull(Tabela.Fields("DS_MENSAGEM").Value) Then
                        lbl_OBSSped.Text = Tabela.Fields("DS_MENSAGEM").Value
                    End If

                    If X_Contra_Nota = True Then
                        btn_ReferenciarNF_Produtor_Rural.Enabled = True
                    Else
                        btn_ReferenciarNF_Produtor_Rural.Enabled = False
                    End If

                    ' With future stock the goods-arrival buttons are enabled, and the exit date
                    ' and time are blanked and greyed out. Without it, those fields are re-enabled
                    ' but their previous text is not restored.
                    If Tabela.Fields("X_ESTOQUE_FUTURO").Value = True Then
                        btn_Informar_Chegada_Mercadoria.Enabled = True
                        btn_Estornar_Chegada_Mercadoria.Enabled = True
                        txt_DtSaida.Enabled = False
                        txt_Hora_Saida.Enabled = False
                        lab_DtSaida.Enabled = False
                        lab_Hora_Saida.Enabled = False
                        txt_DtSaida.Text = ""
                        txt_Hora_Saida.Text = ""
                        txt_DtSaida.BackColor = SystemColors.ButtonFace
                        txt_Hora_Saida.BackColor = SystemColors.ButtonFace
                    Else
                        btn_Informar_Chegada_Mercadoria.Enabled = False
                        btn_Estornar_Chegada_Mercadoria.Enabled = False
                        txt_DtSaida.Enabled = True
                        txt_Hora_Saida.Enabled = True
                        lab_DtSaida.Enabled = True
                        lab_Hora_Saida.Enabled = True
                        txt_DtSaida.BackColor = SystemColors.Window
                        txt_Hora_Saida.BackColor = SystemColors.Window
                    End If

                    ' Export types unlock the loading place and state fields. Any other type
                    ' clears and locks them, so values from an earlier export type do not remain.
                    If Tabela.Fields("X_NOTA_EXPORTACAO").Value = True Then
                        txt_Local_Embarque.Enabled = True
                        txt_UF_Embarque.Enabled = True
                        lab_Local_Embarque.Enabled = True
                        lab_UF_Embarque.Enabled = True
                        txt_UF_Embarque.BackColor = SystemColors.Window
                        txt_Local_Embarque.BackColor = SystemColors.Window
                    Else
                        txt_UF_Embarque.Text = ""
                        txt_Local_Embarque.Text = ""
                        txt_Local_Embarque.Enabled = False
                        txt_UF_Embarque.Enabled = False
                        lab_Local_Embarque.Enabled = False
                        lab_UF_Embarque.Enabled = False
                        txt_UF_Embarque.BackColor = SystemColors.ButtonFace
                        txt_Local_Embarque.BackColor = SystemColors.ButtonFace
                    End If

                    ' Only operation code 1 counts as entry; any other value, for example 2, is
                    ' shown as "SAÍDA".
                    If Tabela.Fields("CD_OPERACAO").Value = 1 Then
                        lbl_Operacao.Text = "ENTRADA"
                    Else
                        lbl_Operacao.Text = "SAÍDA"
                    End If

                    If X_Valor_Unitario_Rateio = True Then
                        txt_VlAdicionalUnitario.Enabled = True
                    Else
                        txt_VlAdicionalUnitario.Enabled = False
                    End If

                    ' These steps run after the flags and defaults above are stored.
                    ' Get_Cupom_Referenciado may clear txt_TipoDoc if no coupon is chosen, and the
                    ' next two calls still run afterwards.
                    Call Get_Cupom_Referenciado()
                    Call Importacao_Dados_Automaticos()
                    Call Valida_Serie()
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_TipoDoc, "")
                End If

                Finally
                Tabela.Close()
                D = Nothing
                Tabela = Nothing
                End Try
            Else
                ' An empty or non-numeric code clears the labels and shows the required-field
                ' error, but does not cancel validation.
                lbl_TipoDoc.Text = ""
                lbl_Operacao.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_TipoDoc, "Código do Tipo de Documento é Obrigatório.")
            End If
        Catch ex As Exception
            Call Trata_Erros("" & ex.Message & vbCrLf &
                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the document-type search and then runs the same follow-up steps as validation. Here
    ''' the flags come from Get_Dados_Tipo_Documento, which does not filter by company or X_ATIVO.
    ''' </summary>
    Private Sub btn_TipoDoc_Click(sender As Object, e As EventArgs) Handles btn_TipoDoc.Click
        Try
            ' frm_Nome is set to this form's name before the search form opens.
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqTipo_Documentos, "frm_Tipo_Documentos")
            Call Get_Cupom_Referenciado()
            Call Importacao_Dados_Automaticos()
            Call Get_Dados_Tipo_Documento()
            Call Valida_Serie()
        Catch ex As Exception
            Call Trata_Erros("" & ex.Message & vbCrLf &
                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Re-validates the series only when it differs from Nr_Serie_Padrao_NF. It calls the series
    ''' Validating handler directly with a new CancelEventArgs whose Cancel result is not checked.
    ''' </summary>
    Private Sub Valida_Serie()
        Try
            If Not (txt_SerieNF.Text = Nr_Serie_Padrao_NF) Then
                Dim e As New CancelEventArgs
                txt_SerieNF_Validating(Me, e)
                ' Clearing txt_DescCampo afterwards means the next document-type validation is no
                ' longer skipped by its txt_DescCampo guard.
                txt_DescCampo = ""
            End If
        Catch ex As Exception
            Call Trata_Erros("" & ex.Message & vbCrLf &
                      "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Especie_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Especie.GotFocus
        Call ComFocus(txt_Especie, "Espécie do Documento.", 0)
    End Sub
    Private Sub txt_Especie_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Especie.LostFocus
        Call SemFocus(txt_Especie, 1)
    End Sub
    Private Sub txt_Marca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Marca.GotFocus
        Call ComFocus(txt_Marca, "Informe a Marca.", 0)
    End Sub
    Private Sub txt_Marca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Marca.LostFocus
        Call SemFocus(txt_Marca, 1)
    End Sub
    ''' <summary>
    ''' Reloads the document type's flags from TBL_TIPO_DOCUMENTOS by code alone and reapplies the
    ''' future-stock and export control states. It does nothing when the code is not numeric.
    ''' </summary>
    Private Sub Get_Dados_Tipo_Documento()
        Try
            If Not IsNumeric(txt_TipoDoc.Text) Then Exit Sub

            Dim D As New Recordset
            Dim Tabela As Recordset
            Dim SQL As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento."
            Application.DoEvents()

            Tabela = D
            Tabela.ActiveConnection = CnBanco
            Tabela.CursorLocation = CursorLocationEnum.adUseClient

            SQL = "SELECT X_BUSCAR_FORMA_PAGAMENTO_ENTIDADE, " &
                  "X_ZERAR_FRETE_DOCUMENTO_ORIGEM, " &
                  "X_BUSCAR_CARTEIRA_ENTIDADE, X_CUPOM_REFERENCIADO, " &
                  "X_NOTA_EXPORTACAO, " &
                  "X_NOTA_IMPORTACAO, " &
                  "X_ESTOQUE_FUTURO, " &
                  "X_CREDITO_IPI FROM DBO.TBL_TIPO_DOCUMENTOS WHERE (CD_TIPODOCUMENTO = " & txt_TipoDoc.Text & ")"

            Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, D, SQL)
            SQL = String.Empty
            ' When no row matches, the flags and controls keep their previous state and no error
            ' is shown.
            If Tabela.RecordCount > 0 Then
                X_Nota_Importacao = Tabela.Fields("X_NOTA_IMPORTACAO").Value
                X_Estoque_Futuro = Tabela.Fields("X_ESTOQUE_FUTURO").Value
                X_Credito_IPI = Tabela.Fields("X_CREDITO_IPI").Value
                X_Buscar_Forma_Pagamento = Tabela.Fields("X_BUSCAR_FORMA_PAGAMENTO_ENTIDADE").Value
                X_Buscar_Carteira = Tabela.Fields("X_BUSCAR_CARTEIRA_ENTIDADE").Value
                X_Zerar_Frete_Documento_Origem = Tabela.Fields("X_ZERAR_FRETE_DOCUMENTO_ORIGEM").Value

                If Tabela.Fields("X_ESTOQUE_FUTURO").Value = True Then
                    btn_Informar_Chegada_Mercadoria.Enabled = True
                    btn_Estornar_Chegada_Mercadoria.Enabled = True
                    txt_DtSaida.Enabled = False
                    txt_Hora_Saida.Enabled = False
                    lab_DtSaida.Enabled = False
                    lab_Hora_Saida.Enabled = False
                    txt_DtSaida.Text = ""
                    txt_Hora_Saida.Text = ""
                    txt_DtSaida.BackColor = SystemColors.ButtonFace
                    txt_Hora_Saida.BackColor = SystemColors.ButtonFace
                Else
                    btn_Informar_Chegada_Mercadoria.Enabled = False
                    btn_Estornar_Chegada_Mercadoria.Enabled = False
                    txt_DtSaida.Enabled = True
                    txt_Hora_Saida.Enabled = True
                    lab_DtSaida.Enabled = True
                    lab_Hora_Saida.Enabled = True
                    txt_DtSaida.BackColor = SystemColors.Window
                    txt_Hora_Saida.BackColor = SystemColors.Window
                End If

                If Tabela.Fields("X_NOTA_EXPORTACAO").Value = True Then
                    txt_Local_Embarque.Enabled = True
                    txt_UF_Embarque.Enabled = True
                    lab_Local_Embarque.Enabled = True
                    lab_UF_Embarque.Enabled = True
                    txt_UF_Embarque.BackColor = SystemColors.Window
                    txt_Local_Embarque.BackColor = SystemColors.Window
                Else
                    txt_UF_Embarque.Text = ""
                    txt_Local_Embarque.Text = ""
                    txt_Local_Embarque.Enabled = False
                    txt_UF_Embarque.Enabled = False
                    lab_Local_Embarque.Enabled = False
                    lab_UF_Embarque.Enabled = False
                    txt_UF_Embarque.BackColor = SystemColors.ButtonFace
                    txt_Local_Embarque.BackColor = SystemColors.ButtonFace
                End If
            End If

            ' D.Close closes the same object that Tabela refers to.
            D.Close()
            D = Nothing
            Tabela = Nothing
            ' "Pronto." is only reached on success; after an exception the status bar keeps its
            ' "Aguarde..." text.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros("" & ex.Message & vbCrLf &
                      "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the NF-e purpose from the document type. When the type references coupons or has return
    ''' type 7, it opens the coupon import form and clears the type if no coupon ends up in lbl_Cod.
    ''' </summary>
    Private Sub Get_Cupom_Referenciado()
        Try
            If Not IsNumeric(txt_TipoDoc.Text) Then Exit Sub

            ' These locals default to False and 0, so when the type is not found no purpose is set
            ' and the import form is not shown.
            Dim X_Cupom_Referenciado As Boolean = False
            Dim X_CD_Tipo_Devolucao As Long = 0

            Dim D As New Recordset
            Dim Tabela As Recordset
            Dim SQL As String = ""

            Tabela = D
            Tabela.ActiveConnection = CnBanco
            Tabela.CursorLocation = CursorLocationEnum.adUseClient

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento."
            Application.DoEvents()

            SQL = "SELECT X_CUPOM_REFERENCIADO, " &
                  "NR_FINALIDADE_NFE, " &
                  "CD_TIPO_DEVOLUCAO " &
                  "FROM DBO.TBL_TIPO_DOCUMENTOS WHERE (CD_TIPODOCUMENTO = " & txt_TipoDoc.Text & ")"

            Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, D, SQL)
            SQL = String.Empty
            If Tabela.RecordCount > 0 Then
                X_Cupom_Referenciado = Tabela.Fields("X_CUPOM_REFERENCIADO").Value
                X_CD_Tipo_Devolucao = Tabela.Fields("CD_TIPO_DEVOLUCAO").Value
                ' A stored purpose of 0 means "derive it": return types 1 to 7 give purpose 4, and
                ' any other return type leaves txt_Finalidade_NFe unchanged. For example, purpose
                ' 0 with return type 3 gives "4", while a stored purpose of 2 is copied as "2"
                ' whatever the return type.
                If CInt(Tabela.Fields("NR_FINALIDADE_NFE").Value) = 0 Then
                    Select Case X_CD_Tipo_Devolucao
                        Case 1, 2, 3, 4, 5, 6, 7
                            txt_Finalidade_NFe.Text = 4
                    End Select
                Else
                    txt_Finalidade_NFe.Text = Tabela.Fields("NR_FINALIDADE_NFE").Value
                End If
                ' The label is refreshed even when the purpose text was left unchanged, so it
                ' always matches the box.
                lbl_Finalidade_NFe.Text = Get_Finalidade_NFe(txt_Finalidade_NFe.Text)

            End If

            Tabela.Close()
            D = Nothing
            Tabela = Nothing

            ' Return type 7 opens the import form even when X_CUPOM_REFERENCIADO is false, and
            ' retitles it for returns.
            If X_Cupom_Referenciado Or X_CD_Tipo_Devolucao = 7 Then

                If X_CD_Tipo_Devolucao = 7 Then
                    frm_Importar_Cupom.Text = "Importar Cupons Fiscais - Devolução"
                End If

                Call Centra_Detalhamento(frm_Importar_Cupom, 0)

                ' Localizar runs after the import form step, and lbl_Cod is then checked for the
                ' chosen coupon's code.
                Call Localizar()

                ' With no numeric code in lbl_Cod, the type, its description and the operation
                ' label are cleared and focus returns to the type box, so the user must choose
                ' again.
                If Not IsNumeric(lbl_Cod.Text) Then
                    txt_TipoDoc.Text = ""
                    lbl_TipoDoc.Text = ""
                    lbl_Operacao.Text = ""
                    txt_TipoDoc.Focus()
                End If

            End If
        Catch ex As Exception
            Call Trata_Erros("" & ex.Message & vbCrLf &
                      "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
