' Handles the freight, NF-e type and purpose, invoice series and related actions of the
' other-notes form, and holds the routines that post its accounting and delivery-control rows.
' Codes typed into boxes are checked in Validating handlers, which query the shared CnBanco
' connection through client-side ADODB recordsets and report problems through
' frm_Principal.ErrorProvider and the main status bar. The series lookup decides whether the NF-e
' controls are enabled, and several later steps read that enabled state. lbl_Cod holds the saved
' record's key, and actions that need a stored note stop while it is not numeric. frm_Nome is set
' before each shared search form opens, and X_Alterou_Valores and X_Contabilizar are flags shared
' with the rest of the form.
Imports Mivorio.Empresarial.Bibliotecas
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports Mivorio.Empresarial
Imports ADODB
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    Private Sub btn_Finalidade_NFe_Click(sender As Object, e As EventArgs) Handles btn_Finalidade_NFe.Click
        Try
            ' Shows a read-only list of the NF-e purpose codes, one per line. It does not write
            ' anything into the form.
            MsgBox("1 - Normal" & vbCrLf &
                   "2 - Complementar" & vbCrLf &
                   "3 - Ajustes" & vbCrLf &
                   "4 - Devolução de Mercadoria", MsgBoxStyle.Information, My.Application.Info.Title)


        Catch ex As System.Exception
            ' Catch blocks in this form pass the exception message, the current method name from
            ' reflection and the form Name to Trata_Erros, so the reported text always names the
            ' handler that failed.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tipo_NFe_GotFocus(sender As Object, e As EventArgs) Handles txt_Tipo_NFe.GotFocus
        ' The help text is passed to ComFocus for this box. SemFocus on LostFocus undoes what
        ' ComFocus set up.
        Call ComFocus(txt_Tipo_NFe, "Código do Tipo de NF-e.", 1)
    End Sub

    Private Sub txt_Tipo_NFe_LostFocus(sender As Object, e As EventArgs) Handles txt_Tipo_NFe.LostFocus
        Call SemFocus(txt_Tipo_NFe, 1)
    End Sub

    Private Sub txt_Tipo_NFe_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tipo_NFe.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the same code list as the button beside
            ' the field.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Tipo_NFe_Click(sender, e)
            End If
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tipo_NFe_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Tipo_NFe.KeyPress
        ' The typed character is replaced by whatever code Numeros returns for it, so Numeros
        ' decides which keystrokes reach the box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Tipo_NFe_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Tipo_NFe.Validating
        Try
            ' An empty or non-numeric entry clears both the box and its label. e.Cancel is not
            ' set, so the user can still leave the field while the error icon stays.
            If IsNumeric(txt_Tipo_NFe.Text) = False Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_NFe, "Tipo da NF-e é Obrigatória.")
                txt_Tipo_NFe.Text = ""
                lbl_Tipo_NFe.Text = ""
                Exit Sub

            Else
                If IsNumeric(txt_Tipo_NFe.Text) Then
                    ' Select Case compares the text against the integers 1 to 7. A numeric entry
                    ' outside that range, such as "9" or "1.5", matches no case and is cleared as
                    ' invalid.
                    Select Case txt_Tipo_NFe.Text

                        Case 1, 2, 3, 4, 5, 6, 7
                        Case Else
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_NFe, "Tipo da NF-e INVÁLIDA!.")
                            txt_Tipo_NFe.Text = ""
                            lbl_Tipo_NFe.Text = ""
                            Exit Sub

                    End Select
                End If
            End If

            ' This runs only for codes 1 to 7, because both failure branches exit first. The label
            ' gets the description from Funcoes.Get_Tipo_NFe, and the empty message clears any
            ' error icon left by an earlier attempt.
            lbl_Tipo_NFe.Text = Funcoes.Get_Tipo_NFe(CLng(txt_Tipo_NFe.Text))
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_NFe, "")

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Tipo_NFe_Click(sender As Object, e As EventArgs) Handles btn_Tipo_NFe.Click
        Try
            ' Lists only codes 1, 3, 5, 6 and 7 as guidance. The Validating handler accepts any
            ' code from 1 to 7.
            MsgBox("1 - NORMAL" & vbCrLf & vbCrLf &
                   "3 - CONTINGÊNCIA - SCAN" & vbCrLf & vbCrLf &
                   "5 - CONTINGÊNCIA - FS DA" & vbCrLf & vbCrLf &
                   "6 - CONTINGÊNCIA - SVC-AN" & vbCrLf & vbCrLf &
                   "7 - CONTINGÊNCIA - SVC-RS", MsgBoxStyle.Information, My.Application.Info.Title)


        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlFrete_Conhecimento_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_VlFrete_Conhecimento.GotFocus
        Try
            ' The help text is passed with 0 as the third argument, where the other boxes in this
            ' form pass 1.
            Call ComFocus(txt_VlFrete_Conhecimento, "Valor do Frete a Pagar.", 0)

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlFrete_Conhecimento_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlFrete_Conhecimento.KeyPress
        ' Handled is set to what Verifica_Itens returns, and a True result suppresses the
        ' keystroke. The character is then mapped by NumerosD, which also receives the focused
        ' control's current text, so its decision can depend on what has already been typed.
        e.Handled = Verifica_Itens()
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlFrete_Conhecimento_LostFocus(sender As Object, e As System.EventArgs) Handles txt_VlFrete_Conhecimento.LostFocus
        Try
            Call SemFocus(txt_VlFrete_Conhecimento, 1)

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlFrete_Conhecimento_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlFrete_Conhecimento.Validating
        Try
            ' When the box still holds the value in Variaveis.txt_DescCampo, Formata_Campos is
            ' skipped. Any other content is reformatted before focus leaves.
            If txt_VlFrete_Conhecimento.Text = Variaveis.txt_DescCampo Then
                Exit Sub

            Else
                Call Formata_Campos()

            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlFrete_Conhecimento_TextChanged(sender As Object, e As System.EventArgs) Handles txt_VlFrete_Conhecimento.TextChanged
        ' Any edit, including text set from code, raises X_Alterou_Valores so other parts of the
        ' form can tell the values changed.
        X_Alterou_Valores = True
    End Sub

    Private Sub btn_NFe_VisualizarXML_Click(sender As Object, e As System.EventArgs) Handles btn_NFe_VisualizarXML.Click
        Try
            ' Only a saved record, one whose lbl_Cod is numeric, has an XML to open. The key and
            ' the ed_NFE text are passed to nfe.Abrir_XML.
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub

            Else
                Dim NewNFe As New nfe
                Call NewNFe.Abrir_XML(CLng(lbl_Cod.Text), ed_NFE.Text, 0, True, "")

            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Posts the accounting entries for the current note. It needs a numeric record key, filial and
    ''' payment form, and it also needs X_Contabilizar to be True. If any of these fails, it returns
    ''' quietly without changing the status bar.
    ''' </summary>
    Private Sub Gera_Contabilizacao()
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            If IsNumeric(ed_Filial.Text) = False Then
                Exit Sub
            End If

            If IsNumeric(txt_FrPagto.Text) = False Then
                Exit Sub

            Else
                If X_Contabilizar = False Then
                    Exit Sub

                End If

            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Contabilização do Lançamento."
            ' DoEvents lets the status bar repaint before the blocking database work starts.
            System.Windows.Forms.Application.DoEvents()

            ' With an accounting table code filled in, the Contabilizacao class processes the
            ' entry. Without one, a stored procedure is called directly. Both paths use origin 31
            ' for ENTRADA and 32 for any other operation text.
            If IsNumeric(txt_TabelaContabil.Text) Then
                'Ok utilização do Assistente.
                Dim NewContabilizacao As New Contabilizacao
                ' CInt raises an exception for a key beyond the Integer range. The Catch below
                ' reports it, and the success message is never shown.
                NewContabilizacao.Lancamento = CInt(lbl_Cod.Text)
                If lbl_Operacao.Text = "ENTRADA" Then
                    NewContabilizacao.Origem = 31
                Else
                    NewContabilizacao.Origem = 32
                End If

                NewContabilizacao.Processa_Lancamento()

            Else
                If lbl_Operacao.Text = "ENTRADA" Then
                    ' As an example, key 1500 with filial 2 on an ENTRADA note sends
                    ' "SP_CONTABIL_CONTABILIZAR 1500, 31,2, 1, 1". The last two arguments are
                    ' always 1 here.
                    CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & lbl_Cod.Text & ", 31," & ed_Filial.Text & ", 1, 1")
                Else
                    CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & lbl_Cod.Text & ", 32," & ed_Filial.Text & ", 1, 1")
                End If

            End If

            ' Reached only when neither path raised an exception.
            frm_Principal.st_Status.Text = "Contabilização Efetuada Com Sucesso."


        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the delivery-control rows for this note from the
    ''' SEL_GERA_CONTROLE_ENTREGA_OUTRAS_NOTAS view into TBL_CONTROLE_ENTREGAS with a single INSERT
    ''' ... SELECT. Each view row for the note becomes one new row.
    ''' </summary>
    Private Sub Gera_Controle_Entrega()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Gerando Débitos do Lançamento."
            System.Windows.Forms.Application.DoEvents()

            ' The columns pair up by position. The current user code fills both CD_USUARIO and
            ' CD_USUARIOAT, DS_CME becomes DS_HISTORICO, NR_QUANTIDADE becomes
            ' NR_QUANTIDADE_VENDIDA, and CD_NOTA becomes CD_OUTRAS_NOTAS.
            CnBanco.Execute("INSERT INTO dbo.TBL_CONTROLE_ENTREGAS(CD_ENTIDADE, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, " &
                                                                   "CD_USUARIO, " &
                                                                   "CD_USUARIOAT, " &
                                                                   "DS_ORIGEM, CD_TRANSPORTADOR, DS_HISTORICO, " &
                                                                   "DT_LANCAMENTO, NR_DOCUMENTO, NR_QUANTIDADE_DEBITO, " &
                                                                   "VL_LANCAMENTO, NR_QUANTIDADE_VENDIDA, CD_OUTRAS_NOTAS) " &
                            "SELECT " &
                            "CD_ENTIDADE, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, " &
                             Codigo_Usuario & ", " &
                             Codigo_Usuario & ", " &
                             "DS_ORIGEM, CD_TRANSPORTADOR, DS_CME,  " &
                             "DT_LANCAMENTO, NR_DOCUMENTO, NR_QUANTIDADE_DEBITO, " &
                             "VL_LANCAMENTO, NR_QUANTIDADE, " &
                             "CD_NOTA " &
                             "FROM DBO.SEL_GERA_CONTROLE_ENTREGA_OUTRAS_NOTAS WHERE CD_NOTA = " & lbl_Cod.Text)

            ' Shown even when the view returned no rows for the note and nothing was inserted.
            frm_Principal.st_Status.Text = "Créditos Gerados com Sucesso."


        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Receituario_Click(sender As System.Object, e As System.EventArgs) Handles btn_Receituario.Click
        Try
            ' Nothing happens until a numeric document number exists.
            If IsNumeric(ed_Documento.Text) = False Then
                Exit Sub

            Else
                If IsNumeric(lbl_Cod.Text) = False Then
                    ' An unsaved note is saved first. The key is checked again afterwards because
                    ' Gravar may leave it empty, and in that case the handler stops.
                    Call Gravar(0)

                    If IsNumeric(lbl_Cod.Text) = False Then
                        Exit Sub

                    End If

                ElseIf TbPermissoes("X_ALTERAR").Value = True AndAlso btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                        Exit Sub

                    Else
                        Call Gravar(0)

                    End If
                End If
            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Frete_GotFocus(sender As Object, e As EventArgs) Handles txt_Frete.GotFocus
        ' The help text is passed to ComFocus for this box. Keystrokes are filtered through
        ' Numeros as in the NF-e type box.
        Call ComFocus(txt_Frete, "Código do Frete.", 1)
    End Sub

    Private Sub txt_Frete_LostFocus(sender As Object, e As EventArgs) Handles txt_Frete.LostFocus
        Call SemFocus(txt_Frete, 1)
    End Sub

    Private Sub txt_Frete_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Frete.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Frete_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Frete.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                ' The search key opens the freight search, as the button does.
                Call btn_Frete_Click(sender, e)
            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Frete_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Frete.Validating
        Try
            ' An empty code flags the error and clears the description. e.Cancel is not set, so
            ' focus may still leave the field.
            If txt_Frete.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
                lbl_Frete.Text = ""
                Exit Sub

            Else
                ' The value in Variaveis.txt_DescCampo is left untouched and is not looked up.
                If txt_Frete.Text = Variaveis.txt_DescCampo Then
                    Exit Sub

                Else
                    If IsNumeric(txt_Frete.Text) Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Frete."
                        System.Windows.Forms.Application.DoEvents()

                        Dim rst_Pesquisa As New ADODB.Recordset
                        With rst_Pesquisa
                            .ActiveConnection = CnBanco
                            ' A client-side cursor makes RecordCount report the real number of
                            ' rows, and the check below depends on that count.
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                        End With

                        Dim sSql As String = "SELECT DS_FRETE FROM DBO.TBL_FRETES WHERE CD_FRETE = " & txt_Frete.Text

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Name, rst_Pesquisa, sSql)

                        sSql = String.Empty

                        ' An unknown code keeps focus in the box through e.Cancel. A found code
                        ' copies DS_FRETE into the label and clears the error.
                        If rst_Pesquisa.RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Nenhum Registro com este Código")
                            e.Cancel = True

                        Else
                            lbl_Frete.Text = rst_Pesquisa("DS_FRETE").Value
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "")

                        End If

                        ' The recordset is closed and released on both the found and the not-found
                        ' branch.
                        rst_Pesquisa.Close()
                        rst_Pesquisa = Nothing

                    Else
                        ' Non-numeric text is never sent to the database. It only clears the label
                        ' and shows the required-field error.
                        lbl_Frete.Text = ""
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")

                    End If
                End If
            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Frete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Frete.Click
        Try
            ' The shared frm_Nome is set before frm_PesqPadrao opens. The "_Frete" suffix sets
            ' this lookup apart from the series and NF-e searches, which pass the plain form Name.
            frm_Nome = Name & "_Frete"
            Call Centra_Pesquisa(frm_PesqPadrao, "")

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_ReferenciarNFe_Click(sender As System.Object, e As System.EventArgs) Handles btn_ReferenciarNFe.Click
        Try
            ' A note can reference another NF-e only after it has been saved.
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            frm_Nome = Name
            Call Centra_Pesquisa(frm_PesqNFe, "")

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajustar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Ajustar.Click
    End Sub

    Private Sub txt_SerieNF_GotFocus(sender As Object, e As EventArgs) Handles txt_SerieNF.GotFocus
        Call ComFocus(txt_SerieNF, "Código da Série da NF.", 1)
    End Sub

    Private Sub txt_SerieNF_LostFocus(sender As Object, e As EventArgs) Handles txt_SerieNF.LostFocus
        Call SemFocus(txt_SerieNF, 1)
    End Sub

    Private Sub txt_SerieNF_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_SerieNF.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SerieNF_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_SerieNF.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_SerieNF_Click(sender, e)
            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_SerieNF_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SerieNF.Validating
        Try
            ' Validation follows the same order as the freight code: empty, then the
            ' Variaveis.txt_DescCampo value, then a numeric database lookup, then any other text.
            If txt_SerieNF.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_SerieNF, "Código da Série da NF é Obrigatório.")
                lbl_SerieNF.Text = ""
                Exit Sub

            Else
                If txt_SerieNF.Text = Variaveis.txt_DescCampo Then
                    Exit Sub

                Else
                    If IsNumeric(txt_SerieNF.Text) Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Série Nota Fiscal."
                        System.Windows.Forms.Application.DoEvents()

                        Dim rst_Pesquisa As New ADODB.Recordset
                        With rst_Pesquisa
                            .ActiveConnection = CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                        End With

                        ' Only an active series is found, and it must belong to the current
                        ' company and to the filial typed in ed_Filial. The same series code under
                        ' another filial counts as not found.
                        Dim sSql As String = "SELECT CD_SINTEGRA, DS_SERIE, DS_ESPECIE_NF, " &
                                             "      X_DIGITACAO_RETROATIVA " &
                                             "FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " &
                                             "WHERE CD_SERIE = " & txt_SerieNF.Text & " AND " &
                                             "      CD_FILIAL = " & ed_Filial.Text & " AND " &
                                             "      CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND " &
                                             "      X_ATIVO = 1"

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Name, rst_Pesquisa, sSql)

                        sSql = String.Empty

                        If rst_Pesquisa.RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_SerieNF, "Nenhum Registro com este Código")
                            e.Cancel = True

                        Else
                            ' Species NFE, NFSE and NF/NFE enable the NF-e actions and the type
                            ' and purpose fields, and any other species disables them. A NULL
                            ' species leaves them in their previous state.
                            If IsDBNull(rst_Pesquisa("DS_ESPECIE_NF").Value) = False Then
                                If rst_Pesquisa("DS_ESPECIE_NF").Value = "NFE" Or
                                   rst_Pesquisa("DS_ESPECIE_NF").Value = "NFSE" Or
                                   rst_Pesquisa("DS_ESPECIE_NF").Value = "NF/NFE" Then
                                    btn_NFE.Enabled = True
                                    btn_NFe_VisualizarXML.Enabled = True
                                    btn_Consulta_ReciboNFE.Enabled = True
                                    btn_ConsultaNFE.Enabled = True
                                    btn_Carta_Correcao_Eletronica.Enabled = True
                                    btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = True

                                    txt_Finalidade_NFe.Enabled = True

                                    txt_Tipo_NFe.Enabled = True
                                    lbl_Finalidade_NFe.Enabled = True
                                    btn_Finalidade_NFe.Enabled = True
                                    btn_Tipo_NFe.Enabled = True

                                Else
                                    btn_NFE.Enabled = False
                                    btn_NFe_VisualizarXML.Enabled = False
                                    btn_Consulta_ReciboNFE.Enabled = False
                                    btn_ConsultaNFE.Enabled = False
                                    btn_Carta_Correcao_Eletronica.Enabled = False
                                    btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = False

                                    txt_Finalidade_NFe.Enabled = False

                                    txt_Tipo_NFe.Enabled = False
                                    lbl_Finalidade_NFe.Enabled = False
                                    btn_Finalidade_NFe.Enabled = False
                                    btn_Tipo_NFe.Enabled = False

                                End If

                            End If

                            lbl_SerieNF.Text = rst_Pesquisa("DS_SERIE").Value
                            lbl_Cod_Modelo.Text = rst_Pesquisa("CD_SINTEGRA").Value

                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_SerieNF, "")

                            ' Verifica_Serie_NF runs for every series that is found.
                            ' Verifica_Personalizacao_NFE runs only when the NF-e controls are now
                            ' enabled.
                            Call Verifica_Serie_NF()

                            If btn_NFE.Enabled = True Then
                                Call Verifica_Personalizacao_NFE()
                            End If

                            ' When the NF-e type field is disabled, a TAB is sent so focus moves
                            ' past it.
                            If txt_Tipo_NFe.Enabled = False Then
                                SendKeys.Send("{TAB}")
                            End If

                        End If

                        rst_Pesquisa.Close()
                        rst_Pesquisa = Nothing

                    Else
                        lbl_SerieNF.Text = ""
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_SerieNF, "Código da Série da NF é Obrigatório.")

                    End If
                End If
            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_SerieNF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SerieNF.Click
        Try
            frm_Nome = Name
            ' After the series search, the same follow-up steps as in the Validating handler run:
            ' Verifica_Serie_NF, the NF-e customization check when btn_NFE is enabled, and the TAB
            ' past a disabled type field.
            Call Centra_Pesquisa(frm_PesqFilial_Serie_NF, "frm_Filial_Serie_NF")

            Call Verifica_Serie_NF()

            If btn_NFE.Enabled Then
                Call Verifica_Personalizacao_NFE()
            End If

            If txt_Tipo_NFe.Enabled = False Then
                SendKeys.Send("{TAB}")
            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles btn_ImprimirEtiquetasNF.Click
        ' Labels print only when ed_Status evaluates to 2. Val returns 0 for non-numeric text, so
        ' such text prints nothing.
        If Val(ed_Status.Text) = 2 Then
            Call Relatorio_Etiqueta()
        End If
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles btn_ImprimirEtiquetasMateriais.Click
    End Sub

    Private Sub txt_VlFrete_FOB_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_VlFrete_FOB.GotFocus
        ' The FOB box uses the same help, focus and keystroke handling as the other freight value.
        Call ComFocus(txt_VlFrete_FOB, "Valor do Frete FOB.", 1)
    End Sub

    Private Sub txt_VlFrete_FOB_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlFrete_FOB.KeyPress
        ' Unlike the freight-to-pay box, no Verifica_Itens check runs first, so keystrokes are
        ' never suppressed here before NumerosD maps them.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlFrete_FOB_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt_VlFrete_FOB.LostFocus
        Call SemFocus(txt_VlFrete_FOB, 1)
    End Sub

    Private Sub txt_VlFrete_FOB_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlFrete_FOB.Validating
        ' Formata_Campos runs every time focus leaves. No Variaveis.txt_DescCampo check or Try
        ' block guards it.
        Call Formata_Campos()
    End Sub

End Class
