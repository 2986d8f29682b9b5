' Runs the delete, save, load, new-record and field-format actions of a received-cheque form,
' through one ADODB recordset, TbChequeRecebidos, that loading and saving share. Localizar opens
' that recordset on the chosen entry and fills the controls. Gravar writes the controls back into
' the row it holds, or appends a row when lbl_Cod has no numeric code, which is how an unsaved
' entry is marked. Novo can first ask to save through Gravar and reads Gravacao_Concluida to
' decide whether to go on clearing the form. Excluir deletes the entry and then calls Novo(2),
' which closes the recordset so the next save opens a new one.
Imports ADODB

Partial Public Class frm_Financeiro_Cheques_Recebidos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gravar sets this False before validating and True only after Update succeeds. Novo sets it
    ''' True before calling Gravar(0), so if Gravar leaves at its first check, that value stays
    ''' True.
    ''' </summary>
    Private Gravacao_Concluida As Boolean

#Region "Controles"

    ''' <summary>
    ''' With a numeric lbl_Cod, the saved entry is deleted after the user confirms; otherwise the
    ''' user is only asked whether to drop the unsaved entry. Both paths end in Novo(2).
    ''' </summary>
    Private Sub Excluir()

        Try

            If Not btn_Excluir.Enabled = True Then Exit Sub
            ' When the branch is numeric and the period check for company, branch and entry date
            ' returns True, the method returns without a message or any change.
            If IsNumeric(txt_Filial.Text) AndAlso Funcoes.Get_Situacao_Periodo_Contabil_Fiscal(Variaveis.Codigo_Empresa, CInt(txt_Filial.Text), txt_DtLancamento.Text) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            If IsNumeric(lbl_Cod.Text) Then

                ' DefaultButton2 makes No the default answer, so pressing Enter keeps the record.
                If MsgBox("Confirma Exclusão do Lançamento : " & lbl_Cod.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                ' Credit-limit rows linked through CD_LANCAMENTO_CHEQUE are removed before the
                ' cheque row itself.
                ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO WHERE (CD_LANCAMENTO_CHEQUE = " & lbl_Cod.Text & ")")
                ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_CHEQUES_RECEBIDOS WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

            Else

                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

            End If

            ' Command 2 skips the save prompt and closes the shared recordset before the form is
            ' reset.
            Novo(2)
            If txt_Entidade.Enabled = True Then txt_Entidade.Focus()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Comando 0 makes a successful save also call Controla_Botoes(4). Every validation check runs,
    ''' so all bad fields are flagged at once; the shared ErrorProvider then decides whether the
    ''' write goes ahead.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)

        Try

            If Not btn_Salvar.Enabled = True Then Exit Sub
            Gravacao_Concluida = False

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."

            ' Each check only marks its control through Provider_Erro. Nothing stops here; the
            ' decision comes after all checks.
            If Not IsNumeric(txt_Entidade.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código do Fornecedor é Obrigatório.")
            End If
            If Not IsNumeric(txt_Filial.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
            End If
            If Not IsDate(txt_DtLancamento.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtLancamento, "A Data de Transferência é Obrigatória.")
            End If
            If Not IsDate(txt_DtBomPara.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtBomPara, "A Data Contábil é Obrigatória.")
            End If
            If Not IsNumeric(txt_Documento.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Documento, "O Número do Documento é Obrigatório.")
            End If
            If Not IsNumeric(txt_Bacen.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Bacen, "Código do Bacen é Obrigatório.")
            End If
            ' A value of zero is flagged. The text is converted with CDbl, not tested with
            ' IsNumeric as the fields around it are.
            If CDbl(txt_VlCheque.Text) = 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlCheque, "O Valor do Cheque tem que ser maior que zero.")
            End If
            If Not IsNumeric(txt_Carteira.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If

            ' The same period check Excluir uses. It exits before the error summary, so no message
            ' is shown from here.
            If IsNumeric(txt_Filial.Text) AndAlso Funcoes.Get_Situacao_Periodo_Contabil_Fiscal(Variaveis.Codigo_Empresa, CInt(txt_Filial.Text), txt_DtLancamento.Text) Then Exit Sub

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Critical, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."

            With TbChequeRecebidos
                ' State 0 is closed. The recordset is then opened on the CD_LANCAMENTO = 0 filter
                ' so a row can be appended. If Localizar left it open, the loaded row is the one
                ' edited below.
                If .State = 0 Then
                    .Open("SELECT DBO.TBL_FINANCEIRO_CHEQUES_RECEBIDOS.* " & _
                          " FROM DBO.TBL_FINANCEIRO_CHEQUES_RECEBIDOS WHERE (CD_LANCAMENTO = 0)", , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                End If

                ' Only a new entry gets AddNew and a creating user. CD_USUARIOAT is overwritten on
                ' every save.
                If Not IsNumeric(lbl_Cod.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                End If

                .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario
                .Fields("CD_CLIENTE").Value = txt_Entidade.Text
                .Fields("CD_EMPRESA").Value = Variaveis.Codigo_Empresa
                .Fields("CD_FILIAL").Value = txt_Filial.Text
                .Fields("CD_BACEN").Value = txt_Bacen.Text
                ' Optional codes are stored only when the text is numeric. Otherwise the column is
                ' set to DBNull, clearing any earlier value.
                If IsNumeric(txt_Vendedor.Text) Then
                    .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                Else
                    .Fields("CD_VENDEDOR").Value = DBNull.Value
                End If
                If IsNumeric(txt_Praca.Text) Then
                    .Fields("CD_PRACA").Value = txt_Praca.Text
                Else
                    .Fields("CD_PRACA").Value = DBNull.Value
                End If
                If IsNumeric(txt_NFVenda.Text) Then
                    .Fields("CD_NOTA_FATURAMENTO").Value = txt_NFVenda.Text
                Else
                    .Fields("CD_NOTA_FATURAMENTO").Value = DBNull.Value
                End If
                .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                .Fields("DT_EMISSAO").Value = txt_DtLancamento.Text
                .Fields("DT_BOMPARA").Value = txt_DtBomPara.Text
                .Fields("DS_EMISSOR_CHEQUE").Value = txt_Emissor.Text
                .Fields("DS_VALOR_EXTENSO").Value = lbl_ValorExtenso.Text
                .Fields("NR_DOCUMENTO").Value = txt_Documento.Text
                .Fields("DS_OBS").Value = txt_OBS.Text
                .Fields("VL_CHEQUE").Value = CDbl(txt_VlCheque.Text)
                ' The combo index itself is stored, so the item order in cmb_Baixado defines the
                ' X_BAIXADO values, and Localizar maps the value straight back to SelectedIndex.
                .Fields("X_BAIXADO").Value = cmb_Baixado.SelectedIndex
                ' The update timestamp comes from Busca_DataHora_Servidor(4), not from the local
                ' clock.
                .Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)
                .Update()
                Gravacao_Concluida = True
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            If Comando = 0 Then Controla_Botoes(4)

            ' After a first save, the new code is read with Busca_Identity and shown in both code
            ' controls. Later saves then skip AddNew and update the row the recordset already
            ' holds.
            If Not IsNumeric(lbl_Cod.Text) Then
                lbl_Cod.Text = Busca_Identity("DBO.TBL_FINANCEIRO_CHEQUES_RECEBIDOS")
                txt_Codigo.Text = lbl_Cod.Text
            End If

            If IsNumeric(lbl_Cod.Text) Then
                ' When index 0 of cmb_Baixado is selected, the credit-limit rows linked to this
                ' cheque are deleted.
                If cmb_Baixado.SelectedIndex = 0 Then
                    ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO WHERE (CD_LANCAMENTO_CHEQUE = " & lbl_Cod.Text & ")")
                End If
            End If

            ' An empty frm_Detalhamento means the form was not opened from another form. Otherwise
            ' the form closes after saving, and for frm_Financeiro_Baixa_Titulos_Baixa the
            ' document number is first copied into that form's cheque number box.
            Select Case frm_Detalhamento

                Case ""
                    frm_Principal.st_Status.Text = "Pronto."

                Case Else

                    Select Case frm_Detalhamento
                        Case "frm_Financeiro_Baixa_Titulos_Baixa"
                            frm_Financeiro_Baixa_Titulos_Baixa.txt_NrCheque.Text = txt_Documento.Text
                    End Select

                    Variaveis.txt_DescCampo = "" : Me.Close()
                    Exit Sub

            End Select

        Catch ex As Exception

            ' State 1 is open. CancelUpdate discards the pending AddNew or edited fields before
            ' the error is reported.
            If TbChequeRecebidos.State = 1 Then TbChequeRecebidos.CancelUpdate()

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the entry whose code is in Variaveis.Codigo_Pesquisado, where 0 means nothing was
    ''' chosen. The code is reset to 0 right after the query, so a later call does nothing until a
    ''' new code is set.
    ''' </summary>
    Private Sub Localizar()

        Try

            If Variaveis.Codigo_Pesquisado = 0 Then Exit Sub

            Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            With TbChequeRecebidos
                ' Any cursor left from a previous load or save is closed first. The query reads
                ' the SEL_ view, which also supplies the description columns used below.
                If .State = 1 Then .Close()
                .Open("SELECT * FROM DBO.SEL_FINANCEIRO_CHEQUES_RECEBIDOS " & _
                      "WHERE (CD_LANCAMENTO = " & Variaveis.Codigo_Pesquisado & ")", , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                Variaveis.Codigo_Pesquisado = 0

                ' Each control is filled only when its column holds a numeric, date or non-null
                ' value. Columns with NULL leave the control as Type_Cast left it.
                If IsNumeric(.Fields("CD_LANCAMENTO").Value) Then txt_Codigo.Text = .Fields("CD_LANCAMENTO").Value
                If IsNumeric(.Fields("CD_LANCAMENTO").Value) Then lbl_Cod.Text = .Fields("CD_LANCAMENTO").Value
                If IsNumeric(.Fields("CD_FILIAL").Value) Then txt_Filial.Text = .Fields("CD_FILIAL").Value
                If IsNumeric(.Fields("CD_CLIENTE").Value) Then txt_Entidade.Text = .Fields("CD_CLIENTE").Value
                If IsNumeric(.Fields("CD_CARTEIRA").Value) Then txt_Carteira.Text = .Fields("CD_CARTEIRA").Value
                If IsNumeric(.Fields("CD_BACEN").Value) Then txt_Bacen.Text = .Fields("CD_BACEN").Value
                If IsNumeric(.Fields("CD_PRACA").Value) Then txt_Praca.Text = .Fields("CD_PRACA").Value
                If IsNumeric(.Fields("CD_VENDEDOR").Value) Then txt_Vendedor.Text = .Fields("CD_VENDEDOR").Value
                If IsNumeric(.Fields("CD_NOTA_FATURAMENTO").Value) Then
                    txt_NFVenda.Text = .Fields("CD_NOTA_FATURAMENTO").Value
                    If Not IsDBNull(.Fields("NR_DOCUMENTO_FATURAMENTO").Value) Then
                        ' The invoice number is padded to seven digits, so 123 becomes "Nota
                        ' Fiscal Nr.: 0000123"; a null number shows "0000000".
                        lbl_NFVenda.Text = "Nota Fiscal Nr.: " & Format(CDbl(.Fields("NR_DOCUMENTO_FATURAMENTO").Value), "0000000")
                    Else
                        lbl_NFVenda.Text = "Nota Fiscal Nr.: 0000000"
                    End If
                End If
                If IsNumeric(.Fields("NR_DOCUMENTO").Value) Then txt_Documento.Text = .Fields("NR_DOCUMENTO").Value
                If Not IsDBNull(.Fields("DS_OBS").Value) Then txt_OBS.Text = .Fields("DS_OBS").Value
                If Not IsDBNull(.Fields("DS_EMISSOR_CHEQUE").Value) Then txt_Emissor.Text = .Fields("DS_EMISSOR_CHEQUE").Value
                If IsDate(.Fields("DT_EMISSAO").Value) Then txt_DtLancamento.Text = .Fields("DT_EMISSAO").Value
                If IsDate(.Fields("DT_BOMPARA").Value) Then txt_DtBomPara.Text = .Fields("DT_BOMPARA").Value
                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                If IsNumeric(.Fields("VL_CHEQUE").Value) Then txt_VlCheque.Text = .Fields("VL_CHEQUE").Value
                cmb_Baixado.SelectedIndex = Convert.ToInt32(.Fields("X_BAIXADO").Value)
                ' The amount in words is rebuilt from the loaded amount rather than read from
                ' DS_VALOR_EXTENSO.
                lbl_ValorExtenso.Text = NumeroToExtenso(CDec(txt_VlCheque.Text))

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                If Not IsDBNull(.Fields("DS_CLIENTE").Value) Then lbl_Entidade.Text = .Fields("DS_CLIENTE").Value
                If Not IsDBNull(.Fields("DS_FILIAL").Value) Then lbl_Filial.Text = .Fields("DS_FILIAL").Value

                ' The bank label joins NR_BANCO and DS_BACEN and is set only when DS_BACEN is not
                ' null.
                If Not IsDBNull(.Fields("DS_BACEN").Value) Then lbl_Bacen.Text = .Fields("NR_BANCO").Value & " - " & .Fields("DS_BACEN").Value
                If Not IsDBNull(.Fields("DS_PRACA").Value) Then lbl_Praca.Text = .Fields("DS_PRACA").Value
                If Not IsDBNull(.Fields("DS_VENDEDOR").Value) Then lbl_Vendedor.Text = .Fields("DS_VENDEDOR").Value
                If Not IsDBNull(.Fields("DS_CARTEIRA").Value) Then lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value

            End With

            ' Copies the focused control's text into Variaveis.txt_DescCampo. Gravar clears this
            ' same value before closing the form.
            Variaveis.txt_DescCampo = Me.ActiveControl.Text

            Controla_Botoes(4)
            Formata_Campos()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Comando 0 means the New button: it requires btn_Novo to be enabled and, while btn_Editar is
    ''' disabled, offers to save first. Comando 2 closes the recordset. Any command then clears the
    ''' fields and calls Controla_Botoes(1).
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            If Comando = 0 Then
                If Not btn_Novo.Enabled = True Then Exit Sub
                If Not btn_Editar.Enabled = True Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                        Gravacao_Concluida = True
                        Gravar(0)
                        ' If the save was attempted and failed, the form is not cleared, so the
                        ' user's input is kept.
                        If Not Gravacao_Concluida Then Exit Sub
                    End If
                End If
            End If

            If Comando = 2 Then
                If TbChequeRecebidos.State = 1 Then TbChequeRecebidos.Close()
            End If

            Type_Cast(Me)
            Formata_Campos()
            Controla_Botoes(1)
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Gives the amount box a consistent look after clearing or loading.
    ''' </summary>
    Private Sub Formata_Campos()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            ' An empty or non-numeric amount becomes 0 before formatting, so the Standard named
            ' format always gets a number.
            If Not IsNumeric(txt_VlCheque.Text) Then txt_VlCheque.Text = 0
            txt_VlCheque.Text = Format(txt_VlCheque.Text, "Standard")

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class
