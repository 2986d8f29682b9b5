''' <summary>
''' Client advance received by card (frm_Principal.Recebimento_Avulso_TEF with X_Adiantamento):
''' it asks for the client, the current account that receives the advance (frm_PesqEntidades and
''' frm_PesqFinanceiro_Conta_Corrente, caller "frm_Adiantamento_TEF"), the amount, the payment
''' form, the ECF non-fiscal totalizer and the card network, and hands them on in the variables
''' the receipt reads (Vl_Pagamento_TEF_Avulso, Ds_Forma_Pagamento_Avulso,
''' Ds_Indice_Totalizador_Nao_Fiscal, Rede_TEF, Ds_FrPato_Adiantamento_TEF,
''' Ds_Tipo_Adiantamento_TEF). Once the card transaction is done, Gera_Financeiro writes the
''' receivable title, the transfer into the account and the client's advance, and leaves their
''' codes in Cd_CR_Adiantamento and Cd_TRF_Adiantamento. Written from its callers.
''' </summary>
Public Class frm_Adiantamento_TEF

    ''' <summary>True once the operator confirmed the advance.</summary>
    Public Property ConfirmacaoOperacao As Boolean = False

    Private Sub frm_Adiantamento_TEF_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ConfirmacaoOperacao = False
            Cd_CR_Adiantamento = 0
            Cd_TRF_Adiantamento = 0

            cmb_FormaPagamento.DropDownStyle = ComboBoxStyle.DropDownList
            cmb_Rede.DropDownStyle = ComboBoxStyle.DropDownList
            cmb_Rede.Items.AddRange(New Object() {"VISANET", "REDECARD", "HIPERCARD", "AMEX", "BANRISUL", "TECBAN"})
            cmb_Rede.SelectedIndex = 0

            Dim Ds_Formas As New DataSet
            Set_Data_Pesquisa("SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO ORDER BY CD_FORMA_PAGAMENTO", Ds_Formas, "TBL_FINANCEIRO_FORMAS_PAGAMENTO", 0L)
            For Each Linha As DataRow In Ds_Formas.Tables("TBL_FINANCEIRO_FORMAS_PAGAMENTO").Rows
                cmb_FormaPagamento.Items.Add(Linha("CD_FORMA_PAGAMENTO") & " - " & Linha("DS_FORMA_PAGAMENTO"))
            Next
            If cmb_FormaPagamento.Items.Count > 0 Then cmb_FormaPagamento.SelectedIndex = 0
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        Try
            frm_Nome = Me.Name
            Codigo_Pesquisado = 0
            SelecionouRegistroPesquisa = False
            Centra_Pesquisa(frm_PesqEntidades, "frm_Entidades")
            If Codigo_Pesquisado > 0 Then txt_Entidade.Text = Codigo_Pesquisado
            Codigo_Pesquisado = 0
            txt_Entidade_Validating(txt_Entidade, New System.ComponentModel.CancelEventArgs)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try
            lbl_Entidade.Text = ""
            If IsNumeric(txt_Entidade.Text) Then
                lbl_Entidade.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_ENTIDADE", "TBL_ENTIDADES", "CD_ENTIDADE = " & CLng(txt_Entidade.Text), "", "", False) & ""
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Conta_Corrente_Click(sender As Object, e As EventArgs) Handles btn_Conta_Corrente.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFinanceiro_Conta_Corrente, "frm_Financeiro_Conta_Corrente")
            ' The search writes to the default instance; frm_Principal shows its own instance.
            Dim Padrao As frm_Adiantamento_TEF = My.Forms.frm_Adiantamento_TEF
            If Padrao IsNot Me Then
                txt_Conta_Corrente.Text = Padrao.txt_Conta_Corrente.Text
                lbl_Conta_Corrente.Text = Padrao.lbl_Conta_Corrente.Text
                My.Forms.frm_Adiantamento_TEF = Nothing
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try
            If Not IsNumeric(txt_Entidade.Text) OrElse lbl_Entidade.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Cliente é Obrigatório")
                Exit Sub
            End If
            If Not IsNumeric(txt_Conta_Corrente.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente, "Conta Corrente é Obrigatória")
                Exit Sub
            End If
            If Not IsNumeric(txt_Valor.Text) OrElse CDbl(txt_Valor.Text) <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Valor, "Valor é Obrigatório")
                Exit Sub
            End If
            If cmb_FormaPagamento.SelectedIndex < 0 Then Exit Sub

            Vl_Pagamento_TEF_Avulso = CStr(CDbl(txt_Valor.Text))
            Ds_Forma_Pagamento_Avulso = cmb_FormaPagamento.Text
            Ds_Indice_Totalizador_Nao_Fiscal = Format(Val(txt_Totalizador.Text), "00")
            Rede_TEF = cmb_Rede.Text
            Ds_FrPato_Adiantamento_TEF = cmb_FormaPagamento.Text
            Ds_Tipo_Adiantamento_TEF = "ADIANTAMENTO"

            ConfirmacaoOperacao = True
            Me.Hide()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        ConfirmacaoOperacao = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Writes the advance once the card transaction went through: the receivable title with its
    ''' one installment, the transfer into the chosen account and the client's advance entry.
    ''' </summary>
    Public Sub Gera_Financeiro()
        Try
            Dim Valor As String = Replace(CStr(CDbl(Vl_Pagamento_TEF_Avulso)), ",", ".")
            Dim Forma As String = Split(Ds_Forma_Pagamento_Avulso, " - ")(0)
            Dim Referente As String = "ADIANTAMENTO TEF PDV NR.: " & Replace(frm_Principal.st_PDV.Text, "'", "''")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Título a Receber do Adiantamento."
            CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_FORMA_PAGAMENTO, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO, DT_EMISSAO, DT_LANCAMENTO, NR_PARCELA, NR_PARCELAS, VL_TITULO, VL_TITULO_ORIGINAL, DS_REFERENTE) " &
                            "VALUES (" & Codigo_Empresa & ", " & Codigo_Filial & ", " & CLng(txt_Entidade.Text) & ", " & Val(Forma) & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", GETDATE(), GETDATE(), GETDATE(), GETDATE(), 1, 1, " & Valor & ", " & Valor & ", '" & Referente & "')")
            Cd_CR_Adiantamento = Busca_Identity("TBL_FINANCEIRO_TITULOS_ARECEBER")
            CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, CD_ITEM, NR_PARCELA, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO, DT_LANCAMENTO, DT_VENCIMENTO, VL_PARCELA, VL_SALDO, VL_TITULO) " &
                            "VALUES (" & Cd_CR_Adiantamento & ", 1, 1, " & Codigo_Usuario & ", " & Codigo_Usuario & ", GETDATE(), GETDATE(), GETDATE(), GETDATE(), " & Valor & ", " & Valor & ", " & Valor & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Transferência do Adiantamento."
            CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS (CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE_ENTRADA, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO, DT_TRANSFERENCIA, VL_TRANSFERENCIA, DS_REFERENTE) " &
                            "VALUES (" & Codigo_Empresa & ", " & Codigo_Filial & ", " & CLng(txt_Entidade.Text) & ", " & CLng(txt_Conta_Corrente.Text) & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", GETDATE(), GETDATE(), GETDATE(), " & Valor & ", '" & Referente & "')")
            Cd_TRF_Adiantamento = Busca_Identity("TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS")

            CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_ADIANTAMENTOS (CD_ENTIDADE, CD_ITEM, NR_PARCELA, CD_CONTA_CORRENTE_ENTRADA, CD_EMPRESA, CD_FILIAL, VL_ENTRADA, DT_LANCAMENTO, CD_LCTO_CR, CD_LCTO_TRANSFERENCIA, DS_REFERENTE, X_ADTO_CLIENTE) " &
                            "VALUES (" & CLng(txt_Entidade.Text) & ", 1, 1, " & CLng(txt_Conta_Corrente.Text) & ", " & Codigo_Empresa & ", " & Codigo_Filial & ", " & Valor & ", GETDATE(), " & Cd_CR_Adiantamento & ", " & Cd_TRF_Adiantamento & ", '" & Referente & "', 1)")

            GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_CR_Adiantamento), "TBL_FINANCEIRO_TITULOS_ARECEBER", "")
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
