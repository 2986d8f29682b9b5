' Saves a customer from the simplified customer form into TBL_ENTIDADES. Checks are marked on the
' main form's shared ErrorProvider and then tested in one gate, so every bad field is flagged in
' one pass. After that gate, the form-level ADODB recordset TbClientes either adds a row or edits
' the loaded one, depending on whether lbl_Cod holds a number. Once saved, the record is reloaded
' and accounting accounts are generated. If another form opened this one, the new code is handed
' back to it and this form closes.
#Region "Imports"

Imports ADODB
Imports System.ComponentModel

#End Region

Partial Public Class frm_Clientes_Simplificado
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region

#Region "Controles"

#End Region

#Region "Procedimentos"

    Private Sub Gravar(ByVal Comando As Byte)
        Try

            ' Returns without doing anything while the save button is disabled, so callers need
            ' not check its state.
            If Not btn_Salvar.Enabled Then Exit Sub

            ' The TAB keystroke is only queued. The DoEvents below lets it run, along with the
            ' status text, so the control being left can finish its own handling before fields are
            ' read.
            SendKeys.Send("{TAB}")

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."

            System.Windows.Forms.Application.DoEvents()

            ' None of these checks exit. Each one only marks its field, and whitespace-only text
            ' counts as empty after Trim.
            If Trim(txt_Entidade.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Razão Social do Cliente é Obrigatório.")
            If Trim(txt_Fantasia.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Fantasia, "Nome Fantasia é Obrigatório.")
            If Trim(txt_NrCNPJ.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "Número do CNPJ/CPF é Obrigatório.")

            If Trim(txt_CEP.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "Número do CEP é Obrigatório.")

            ' City, number and DDD must be numeric, not merely filled in. A number typed as "S/N",
            ' for example, is flagged.
            If Not IsNumeric(txt_Cidade.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Código da Cidade é Obrigatório.")

            If Trim(txt_Endereco.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Endereco, "Descrição do Endereço é Obrigatório.")
            If Trim(txt_Bairro.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Bairro, "Descrição do Bairro é Obrigatório.")

            If Not IsNumeric(txt_Numero.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Numero, "Número do Endereço é Obrigatório.")
            If Not IsNumeric(txt_DDD.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_DDD, "DDD do Cliente é Obrigatório.")
            If Trim(txt_Telefone.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "Telefone do Cliente é Obrigatório.")

            ' Classification is required only when this flag is set. Any numeric classification is
            ' still looked up further down for the contributor rule.
            If X_Classificacao_Obrigatorio = True Then
                If Not IsNumeric(txt_Classificacao.Text) Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Classificacao, "Classificação do Cliente é Obrigatório de Acordo com as Configurações.")
            End If

            ' For foreign customers, whatever was typed as CNPJ/CPF is replaced by a fixed mask.
            ' Provider_Erro is then called with an empty message for that field, after the
            ' blank-CNPJ check above has already run.
            If X_ESTRANGEIRA = True Then
                txt_NrCNPJ.Text = "00.000.000/0000-00"
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "")
            End If

            ' Calls the IE Validating handler directly, so the state registration is checked even
            ' if its box never had focus. A fresh CancelEventArgs is passed, and its Cancel flag
            ' is not read here.
            Dim e As New System.ComponentModel.CancelEventArgs
            Call txt_IE_Validating(Me, e)

            ' The duplicate CNPJ/CPF check applies only to new customers, meaning no numeric code
            ' in lbl_Cod. When it reports a duplicate, the save ends here with no further message
            ' from this method.
            If (Not IsNumeric(lbl_Cod.Text)) Then

                If Verifica_CNPJ_CPF_Duplicado() = True Then Exit Sub

            End If

            Dim Comando_SQL As String = ""

            ' *** Classificacao / Contribuinte
            If IsNumeric(txt_Classificacao.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Verificando se é Contribuinte."

                System.Windows.Forms.Application.DoEvents()

                Dim TbContribuinte As New ADODB.Recordset
                With TbContribuinte

                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' *** Classificacao
                    Comando_SQL = "SELECT X_CONTRIBUINTE FROM DBO.TBL_ENTIDADES_CLASSIFICACAO WHERE CD_CLASSIFICACAO = " & txt_Classificacao.Text

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbContribuinte, Comando_SQL)

                    Comando_SQL = String.Empty

                    ' With no matching classification row, nothing is checked. When the row's
                    ' X_CONTRIBUINTE is true, an IE that is blank or exactly "ISENTO" is flagged.
                    ' For example, a contributor classification with IE "ISENTO" is rejected.
                    If .RecordCount > 0 Then
                        ' *** Contribuinte
                        If .Fields("X_CONTRIBUINTE").Value = True Then
                            If ((Trim(txt_IE.Text) = "") Or (Trim(txt_IE.Text) = "ISENTO")) Then
                                Call Provider_Erro(frm_Principal.ErrorProvider, txt_IE, "Inscrição Estadual é Obrigatório de Acordo com a Classificação.")
                            End If
                        End If
                    End If

                    .Close()
                End With
                TbContribuinte = Nothing
            End If

            ' This is the single gate for all checks above. Any flagged field shows the message,
            ' hands the ErrorProvider to Seta_Foco_Erro, and leaves without writing.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."

            System.Windows.Forms.Application.DoEvents()

            Call Loading_Inicia()

            With TbClientes

                ' State 0 is adStateClosed. A closed recordset is opened on the CD_ENTIDADE = 0
                ' filter, used only as the target for AddNew. An open recordset is reopened the
                ' same way for a new customer, so AddNew never runs against a previously loaded
                ' row. For an existing customer, the row already in TbClientes is edited in place.
                If .State = 0 Then
                    Comando_SQL = "SELECT * FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = 0)"
                    .Open(Comando_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    Comando_SQL = String.Empty
                Else
                    If Not IsNumeric(lbl_Cod.Text) Then
                        .Close()
                        Comando_SQL = "SELECT * FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = 0)"
                        .Open(Comando_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                        Comando_SQL = String.Empty
                    End If
                End If

                ' Creator user, branch and the billing-blocked flag are set only on insert, so an
                ' update keeps the values stored originally.
                If Not IsNumeric(lbl_Cod.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    .Fields("CD_FILIAL").Value = Codigo_Filial
                    .Fields("X_FATURAMENTO_BLOQUEADO").Value = 1
                End If

                ' The updating user is stamped on every save, both insert and update.
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                If IsNumeric(txt_Vendedor.Text) Then
                    .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                Else
                    .Fields("CD_VENDEDOR").Value = DBNull.Value
                End If

                ' *** Forma de Pagamento 
                If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) = False Then

                    ' A payment method is filled in only when the current row has none, which
                    ' covers new rows and existing rows with a null value.
                    frm_Principal.st_Status.Text = "Aguarde... Buscando Forma Pagamento à Vista."

                    System.Windows.Forms.Application.DoEvents()

                    ' The ORDER BY sits inside the filter argument, so the value taken is the
                    ' lowest CD_FORMA_PAGAMENTO whose CD_TIPO_PAGAMENTO is 0. Anything non-numeric
                    ' becomes NULL.
                    Dim FormaPagamento_Avista As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_FORMA_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_TIPO_PAGAMENTO = 0 ORDER BY CD_FORMA_PAGAMENTO", "", "", False)

                    If IsNumeric(FormaPagamento_Avista) Then
                        .Fields("CD_FORMA_PAGAMENTO").Value = FormaPagamento_Avista
                    Else
                        .Fields("CD_FORMA_PAGAMENTO").Value = DBNull.Value
                    End If
                End If

                ' A blank IE is stored as "ISENTO", the same word the contributor check treats as
                ' having no registration.
                If Trim(txt_IE.Text) = "" Then
                    .Fields("NR_IE").Value = "ISENTO"
                Else
                    .Fields("NR_IE").Value = txt_IE.Text
                End If

                .Fields("NR_CPFCNPJ").Value = txt_NrCNPJ.Text
                .Fields("DS_ENTIDADE").Value = txt_Entidade.Text
                .Fields("DS_FANTASIA").Value = txt_Fantasia.Text
                .Fields("NR_CEP").Value = txt_CEP.Text

                .Fields("CD_CIDADE").Value = txt_Cidade.Text

                ' Only the first 60 characters are kept. Mid is 1-based, so a 75-character address
                ' keeps characters 1 to 60.
                .Fields("DS_ENDERECO").Value = Mid(txt_Endereco.Text, 1, 60)
                ' *** Numero
                If IsNumeric(txt_Numero.Text) Then
                    .Fields("NR_NUMERO").Value = txt_Numero.Text
                Else
                    .Fields("NR_NUMERO").Value = DBNull.Value
                End If

                .Fields("DS_BAIRRO").Value = txt_Bairro.Text

                .Fields("NR_DDD").Value = txt_DDD.Text
                .Fields("NR_TELEFONE").Value = txt_Telefone.Text

                ' Mobile DDD and number are written as typed, even when empty. Email, contact,
                ' notes and complement become NULL when blank.
                .Fields("NR_DDD_CELULAR").Value = txt_DDD_Celular.Text
                .Fields("NR_CELULAR").Value = txt_Celular.Text

                If Trim(txt_Email.Text) <> "" Then
                    .Fields("DS_EMAIL").Value = txt_Email.Text
                Else
                    .Fields("DS_EMAIL").Value = DBNull.Value
                End If

                If Trim(txt_Contato.Text) <> "" Then
                    .Fields("DS_CONTATO").Value = txt_Contato.Text
                Else
                    .Fields("DS_CONTATO").Value = DBNull.Value
                End If

                ' *** Classificacao
                If IsNumeric(txt_Classificacao.Text) Then
                    .Fields("CD_CLASSIFICACAO").Value = txt_Classificacao.Text
                Else
                    .Fields("CD_CLASSIFICACAO").Value = DBNull.Value
                End If

                ' A quote validity that is not numeric is stored as 0 days rather than NULL.
                If IsNumeric(txt_NrDias_Validade_Orcamento.Text) Then
                    .Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value = txt_NrDias_Validade_Orcamento.Text
                Else
                    .Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value = 0
                End If

                ' *** Observacoes
                If Trim(txt_OBS.Text) <> "" Then
                    .Fields("DS_OBS").Value = txt_OBS.Text
                Else
                    .Fields("DS_OBS").Value = DBNull.Value
                End If

                ' *** DT Aniversario
                If IsDate(txt_DtAniversario.Text) Then

                    ' The date is assigned as the typed text, after IsDate has accepted it under
                    ' the current culture.
                    .Fields("DT_ANIVERSARIO").Value = txt_DtAniversario.Text

                Else
                    .Fields("DT_ANIVERSARIO").Value = DBNull.Value
                End If

                ' *** Complemento
                If Trim(txt_Complemento.Text) <> "" Then
                    .Fields("DS_COMPLEMENTO").Value = txt_Complemento.Text
                Else
                    .Fields("DS_COMPLEMENTO").Value = DBNull.Value
                End If

                ' These flags are fixed on every save. The update time comes from
                ' Busca_DataHora_Servidor, not from the local clock.
                .Fields("X_CLIENTE").Value = 1
                .Fields("X_EXIBIR_HISTORICO_MOVIMENTACAO").Value = 0
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                .Update()

            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' For a new row, CD_ENTIDADE is read back from TbClientes after Update and copied into
            ' lbl_Cod and txt_Codigo. The account steps below read those controls, and the next
            ' save then takes the update path. Localizar reloads the record in both branches.
            If Not IsNumeric(lbl_Cod.Text) Then
                lbl_Cod.Text = TbClientes.Fields("CD_ENTIDADE").Value
                txt_Codigo.Text = lbl_Cod.Text
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            Else
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            End If

            ' *** Verifica se Gera Conta CTB automática para Cliente
            If Verifica_Empresa_Gera_Conta_Ctb_Automatica() Then

                Call Gera_Conta_CTB_Clientes(txt_NrCNPJ.Text, txt_Entidade.Text, X_ESTRANGEIRA, txt_Codigo.Text)

            Else

                ' *** Gerar Conta CTB para Cliente
                Call Gerar_Conta_CTB_Clientes_Diversos(Me, lbl_Cod.Text, X_ESTRANGEIRA)

            End If

            ' *** Verifica se precisa Gerar Conta de Adiantmento para Cliente
            If X_Gera_Conta_Adto = True Then

                ' An advance account is created only when X_Gera_Conta_Adto is set. It uses
                ' Cod_Conta_CTB_Adto together with the saved code and name.
                Call Gerar_Conta_Corrente_Aditantamento(Cod_Conta_CTB_Adto, lbl_Cod.Text, txt_Entidade.Text)

            End If

            ' A non-empty frm_Detalhamento means another form opened this one. The saved code is
            ' written into that form's txt_Tecnico, txt_DescCampo is cleared and this form closes,
            ' so "Pronto." is shown only when no caller is set.
            If frm_Detalhamento <> "" Then
                Select Case frm_Detalhamento
                    Case "frm_Ordem_Servico_Produtos"
                        frm_Ordem_Servico_Produtos.txt_Tecnico.Text = lbl_Cod.Text
                    Case "frm_Ordem_Servico_Servicos"
                        frm_Ordem_Servico_Servicos.txt_Tecnico.Text = lbl_Cod.Text
                End Select

                txt_DescCampo = ""

                Me.Close()

                Exit Sub

            Else

                frm_Principal.st_Status.Text = "Pronto."

            End If

        Catch ex As Exception

            ' Discards pending field changes so the recordset is not left mid-edit. A failure in
            ' the account steps after Update lands here too, with the customer row already saved.
            ' The recordset may be closed or have no edit pending; the error is still reported below.
            Try
                TbClientes.CancelUpdate()
            Catch
            End Try
            ' The reported message has the current method's name appended.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region

End Class
