' Validates the client form and saves it as one row of DBO.TBL_ENTIDADES through the form-level
' ADO recordset TbClientes. Each failed check is marked on frm_Principal.ErrorProvider, and one
' check afterwards decides whether saving goes ahead. lbl_Cod is the switch throughout:
' non-numeric means a new row added with AddNew, and numeric means the current row of TbClientes
' is edited in place. After Update the saved code is copied back to the form and reloaded through
' Localizar. Accounting accounts are then created, and the code is handed to the form named in
' frm_Detalhamento, if any.
#Region "Imports"

Imports System.ComponentModel
Imports ADODB
Imports prj_PDV.Design

Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities

Imports Ninject
Imports Mivorio.Empresarial.Bibliotecas
Imports prj_PDV.Configuracoes_Telvivik
Imports Mivorio.Empresarial.Design.ViewModels

#End Region

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

#Region "Variáveis"

#Region "Públicos"

#End Region

#Region "Privados"

#End Region

#End Region

#Region "Métodos"

#Region "Públicos"

    ''' <summary>
    ''' Runs the whole save in one pass: validation, then the contributor lookup, then the gate on
    ''' ErrorProvider, then field mapping, Update, reload and follow-up steps. Any exception in any
    ''' stage goes to the single Catch at the end.
    ''' </summary>
    Private Sub Gravar(Comando As Byte)
        Try

            ' Every caller passes through this guard, not only the button click, so disabling
            ' btn_Salvar is enough to block saving from anywhere.
            If Not btn_Salvar.Enabled Then Exit Sub

            ' Sending TAB moves focus out of the control being edited, so that control's own leave
            ' and validation logic runs before its text is read below.
            SendKeys.Send("{TAB}")

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            ' Pumps the message queue so the queued TAB keystroke and the new status text are
            ' processed before the checks read the text boxes.
            Application.DoEvents()

            ' Each required-field check only marks the control and does not return, so several
            ' missing fields are flagged in one pass. The decision to stop is made once, at the
            ' ErrorProvider check further down. A filled field gets no call here.
            If Trim(txt_Entidade.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Razão Social do Cliente é Obrigatório.")
            End If

            If Trim(txt_Fantasia.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Fantasia, "Nome Fantasia é Obrigatório.")
            End If

            If Trim(txt_NrCNPJ.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "Número do CNPJ/CPF é Obrigatório.")
            End If

            If Trim(txt_CEP.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "Número do CEP é Obrigatório.")
            End If

            ' City must be a numeric code, not merely non-blank: "3550" passes, while "" or "SP"
            ' is marked.
            If Not IsNumeric(txt_Cidade.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Código da Cidade é Obrigatório.")
            End If

            If Trim(txt_Endereco.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Endereco, "Descrição do Endereço é Obrigatório.")
            End If

            If Trim(txt_Bairro.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Bairro, "Descrição do Bairro é Obrigatório.")
            End If

            ' The address number uses IsNumeric, so a text such as "S/N" is marked as missing even
            ' though the box is not empty.
            If Not IsNumeric(txt_Numero.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Numero, "Número do Endereço é Obrigatório.")
            End If

            ' Classification is required only when the X_Classificacao_Obrigatorio setting is on.
            ' With the setting off, a blank or non-numeric classification is accepted and later
            ' stored as NULL.
            If X_Classificacao_Obrigatorio Then
                If Not IsNumeric(txt_Classificacao.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Classificacao, "Classificação do Cliente é Obrigatório de Acordo com as Configurações.")
                End If
            End If

            ' The same setting-driven rule as classification, using X_Grupo_Obrigatorio for the
            ' group code.
            If X_Grupo_Obrigatorio Then
                If Not IsNumeric(txt_Grupo.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Grupo, "Grupo do Cliente é Obrigatório de Acordo com as Configurações.")
                End If
            End If

            ' The convenio company code is checked only when a numeric convenio code is entered.
            ' If a company code is present, the call passes an empty message for that box. With no
            ' convenio, the company box is not touched here.
            If IsNumeric(txt_Convenio.Text) Then
                If Not IsNumeric(txt_Empresa_Convenio.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa_Convenio, "Código Empresa Convênio é Obrigatória.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa_Convenio, "")
                End If
            End If

            ' For a foreign client, the CPF/CNPJ box is overwritten with a fixed mask. This value
            ' is what the duplicate check, the saved fields and the account generation below
            ' receive. The blank-CNPJ check above has already run, and this call with an empty
            ' message follows it for the same box.
            If X_ESTRANGEIRA Then
                txt_NrCNPJ.Text = "00.000.000/0000-00"
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "")
            End If

            ' One CancelEventArgs is shared by both Validating handlers, which are invoked
            ' directly with Me as sender. Its Cancel value is never read afterwards; the only gate
            ' to saving is the ErrorProvider check below.
            Dim Arg As New CancelEventArgs
            txt_IE_Validating(Me, Arg)

            ' The rural producer registration is validated only when its box is enabled. A
            ' disabled box is skipped here but its text is still mapped to NR_IE_PRODUTOR_RURAL
            ' later.
            If txt_IEProdutor_Rural.Enabled Then
                txt_IEProdutor_Rural_Validating(Me, Arg)
            End If

            ' The duplicate CPF/CNPJ check runs only for a new client. On a duplicate the method
            ' returns here, before the ErrorProvider gate and before Loading_Inicia, and nothing
            ' is written.
            If Not IsNumeric(lbl_Cod.Text) Then
                If Verifica_CNPJ_CPF_Duplicado() Then Exit Sub
            End If

            ' T_SQL is reused for every query in this method and reset to empty after each use.
            Dim T_SQL As String = ""
            ' The contributor lookup needs a classification code. With no numeric classification,
            ' the Inscrição Estadual is not required by classification.
            If IsNumeric(txt_Classificacao.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Verificando se é Contribuinte."
                Application.DoEvents()

                Dim R_TBL_CLIENTES_CLASSIFICACAO As New Recordset
                With R_TBL_CLIENTES_CLASSIFICACAO
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The classification text is appended as a numeric literal; the IsNumeric test
                ' above is what keeps only numeric text in this query.
                T_SQL = "SELECT X_CONTRIBUINTE FROM DBO.TBL_ENTIDADES_CLASSIFICACAO WHERE CD_CLASSIFICACAO = " & txt_Classificacao.Text
                ' Abrir_RecordSet receives the current method name and form name together with the
                ' recordset and the query text.
                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, R_TBL_CLIENTES_CLASSIFICACAO, T_SQL)
                T_SQL = String.Empty

                With R_TBL_CLIENTES_CLASSIFICACAO
                    Try
                        ' The client-side cursor set above lets RecordCount report the real row
                        ' count. An unknown classification code returns zero rows and adds no
                        ' requirement.
                        If .RecordCount > 0 Then
                            If .Fields("X_CONTRIBUINTE").Value = True Then
                                ' Example: for a contributor classification, IE left blank or
                                ' typed as "ISENTO" marks txt_IE. Any other text passes here and
                                ' is judged only by txt_IE_Validating.
                                If Trim(txt_IE.Text) = "" Or Trim(txt_IE.Text) = "ISENTO" Then
                                    Provider_Erro(frm_Principal.ErrorProvider, txt_IE, "Inscrição Estadual é Obrigatório de Acordo com a Classificação.")
                                End If
                            End If
                        End If
                    Finally
                        ' Closing in Finally releases the lookup recordset even when reading
                        ' X_CONTRIBUINTE throws; the exception still goes to the outer Catch.
                        .Close()
                    End Try
                End With
                R_TBL_CLIENTES_CLASSIFICACAO = Nothing
            End If

            ' This is the single point where all marks set above, including those from the
            ' Validating handlers, stop the save. On failure, focus goes to a marked control. The
            ' status bar keeps its "Validando" text because nothing resets it on this path.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Call Loading_Inicia()

            ' TbClientes is shared form state; for an edit, the row loaded earlier for lbl_Cod
            ' must still be its current record, because that row is what the assignments below
            ' change.
            With TbClientes
                If .State = ObjectStateEnum.adStateClosed Then
                    ' The filter on code 0 opens the table with no rows in the usual case, giving
                    ' the field layout AddNew needs without loading existing clients. No
                    ' connection argument is passed, so Open uses the ActiveConnection TbClientes
                    ' already has.
                    T_SQL = "SELECT * FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = 0)"

                    .Open(T_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    T_SQL = String.Empty

                ElseIf Not IsNumeric(lbl_Cod.Text) Then
                    ' For a new client, an already open TbClientes, possibly holding a previously
                    ' viewed client, is closed and reopened empty. This keeps AddNew from acting
                    ' alongside that earlier row. For an edit, the open recordset is left as it
                    ' is.
                    .Close()

                    T_SQL = "SELECT * FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = 0)"

                    .Open(T_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    T_SQL = String.Empty
                End If

                ' Creator user and branch are set only on insert, so an edit keeps the original
                ' owner. CD_USUARIOAT on the next line is refreshed on every save.
                If Not IsNumeric(lbl_Cod.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    .Fields("CD_FILIAL").Value = Codigo_Filial
                End If

                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                ' Pattern used for optional codes: numeric text is assigned as text and converted
                ' by ADO to the column type, otherwise the column becomes NULL. For example, "15"
                ' stores 15 and "" stores NULL.
                If IsNumeric(txt_Vendedor.Text) Then
                    .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                Else
                    .Fields("CD_VENDEDOR").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                    .Fields("CD_VENDEDOR_INDICADOR").Value = txt_Vendedor_Indicador_Venda.Text
                Else
                    .Fields("CD_VENDEDOR_INDICADOR").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Transportador.Text) Then
                    .Fields("CD_TRANSPORTADOR").Value = txt_Transportador.Text
                Else
                    .Fields("CD_TRANSPORTADOR").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Carteira.Text) Then
                    .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                Else
                    .Fields("CD_CARTEIRA").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Forma_Pagamento.Text) Then
                    .Fields("CD_FORMA_PAGAMENTO").Value = txt_Forma_Pagamento.Text
                Else
                    .Fields("CD_FORMA_PAGAMENTO").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Tabela_Preco.Text) Then
                    .Fields("CD_TABELA_PRECO").Value = txt_Tabela_Preco.Text
                Else
                    .Fields("CD_TABELA_PRECO").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Frete.Text) Then
                    .Fields("CD_FRETE").Value = txt_Frete.Text
                Else
                    .Fields("CD_FRETE").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Moeda.Text) Then
                    .Fields("CD_MOEDA").Value = txt_Moeda.Text
                Else
                    .Fields("CD_MOEDA").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Convenio.Text) Then
                    .Fields("CD_CONVENIO").Value = txt_Convenio.Text
                Else
                    .Fields("CD_CONVENIO").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Empresa_Convenio.Text) Then
                    .Fields("CD_EMPRESA_CONVENIO").Value = txt_Empresa_Convenio.Text
                Else
                    .Fields("CD_EMPRESA_CONVENIO").Value = System.DBNull.Value
                End If

                ' Optional dates follow the same pattern with IsDate, which judges the text by the
                ' machine's current date settings. Text that is not a date becomes NULL.
                If IsDate(txt_DtLimite_Credito.Text) Then
                    .Fields("DT_LIMITE_CREDITO_CONVENIO").Value = txt_DtLimite_Credito.Text
                Else
                    .Fields("DT_LIMITE_CREDITO_CONVENIO").Value = System.DBNull.Value
                End If

                ' CDbl is applied without a prior test, so an empty or non-numeric box throws
                ' here. The exception goes to the Catch, which cancels the pending row; the same
                ' holds for every CDbl further down.
                .Fields("VL_LIMITE_CREDITO_CONVENIO").Value = CDbl(txt_VlLimite_Credito.Text)

                ' A blank IE is stored as "ISENTO", matching the value the contributor check
                ' treats as absent.
                If Trim(txt_IE.Text) = "" Then
                    .Fields("NR_IE").Value = "ISENTO"
                Else
                    .Fields("NR_IE").Value = txt_IE.Text
                End If

                .Fields("NR_CPFCNPJ").Value = txt_NrCNPJ.Text

                ' Strips dots, slash and hyphen to build the unformatted document number. For
                ' example, "123.456.789-09" becomes "12345678909", and the foreign mask becomes
                ' fourteen zeros.
                .Fields("NR_CPFCNPJ_SEM_FORMATO").Value = Replace(Replace(Replace(txt_NrCNPJ.Text, ".", ""), "/", ""), "-", "")
                .Fields("DS_ENTIDADE").Value = txt_Entidade.Text
                .Fields("DS_FANTASIA").Value = txt_Fantasia.Text
                .Fields("NR_CEP").Value = txt_CEP.Text
                .Fields("CD_CIDADE").Value = txt_Cidade.Text
                ' Only the address is cut to its first 60 characters. A 75-character address loses
                ' its last 15, while other text fields are written at full length.
                .Fields("DS_ENDERECO").Value = Mid(txt_Endereco.Text, 1, 60)

                If IsNumeric(txt_Numero.Text) Then
                    .Fields("NR_NUMERO").Value = txt_Numero.Text
                Else
                    .Fields("NR_NUMERO").Value = System.DBNull.Value
                End If

                ' These fields are written as typed, so a blank box stores an empty string rather
                ' than NULL, unlike the complement just below.
                .Fields("NR_CAIXAPOSTAL").Value = txt_CxPostal.Text
                .Fields("DS_LETRA").Value = txt_Letra.Text
                If Trim(txt_Complemento.Text) <> "" Then
                    .Fields("DS_COMPLEMENTO").Value = txt_Complemento.Text
                Else
                    .Fields("DS_COMPLEMENTO").Value = System.DBNull.Value
                End If

                .Fields("DS_BAIRRO").Value = txt_Bairro.Text

                If Trim(txt_IEProdutor_Rural.Text) <> "" Then
                    .Fields("NR_IE_PRODUTOR_RURAL").Value = txt_IEProdutor_Rural.Text
                Else
                    .Fields("NR_IE_PRODUTOR_RURAL").Value = System.DBNull.Value
                End If

                If Trim(txt_InscMunicipal.Text) <> "" Then
                    .Fields("NR_INSCMUNICIPAL").Value = txt_InscMunicipal.Text
                Else
                    .Fields("NR_INSCMUNICIPAL").Value = System.DBNull.Value
                End If

                If Trim(txt_IE_Subs_Tributario.Text) <> "" Then
                    .Fields("NR_IE_SUBSTITUTO").Value = txt_IE_Subs_Tributario.Text
                Else
                    .Fields("NR_IE_SUBSTITUTO").Value = System.DBNull.Value
                End If

                If Trim(txt_Suframa.Text) <> "" Then
                    .Fields("NR_IE_SUFRAMA").Value = txt_Suframa.Text
                Else
                    .Fields("NR_IE_SUFRAMA").Value = System.DBNull.Value
                End If


                If Trim(txt_NrRegistro_Junta.Text) <> "" Then
                    .Fields("NR_INSCRICAO_JUNTA_COMERCIAL").Value = txt_NrRegistro_Junta.Text
                Else
                    .Fields("NR_INSCRICAO_JUNTA_COMERCIAL").Value = System.DBNull.Value
                End If

                If IsDate(txt_DtRegistro_Junta.Text) Then
                    .Fields("DT_REGISTRO_JUNTA_COMERCIAL").Value = txt_DtRegistro_Junta.Text
                Else
                    .Fields("DT_REGISTRO_JUNTA_COMERCIAL").Value = System.DBNull.Value
                End If

                ' RG, the DDD codes and the phone numbers are likewise written as typed, with
                ' empty text stored as an empty string.
                .Fields("NR_RG").Value = txt_RG.Text
                .Fields("NR_DDD").Value = txt_DDD.Text
                .Fields("NR_DDD_FAX").Value = txt_DDD_Fax.Text
                .Fields("NR_DDD_CELULAR").Value = txt_DDD_Celular.Text

                .Fields("NR_TELEFONE").Value = txt_Telefone.Text
                .Fields("NR_FAX").Value = txt_Fax.Text
                .Fields("NR_CELULAR").Value = txt_Celular.Text

                If Trim(txt_Site.Text) <> "" Then
                    .Fields("DS_HOME_PAGE").Value = txt_Site.Text
                Else
                    .Fields("DS_HOME_PAGE").Value = System.DBNull.Value
                End If

                If Trim(txt_Email.Text) <> "" Then
                    .Fields("DS_EMAIL").Value = txt_Email.Text
                Else
                    .Fields("DS_EMAIL").Value = System.DBNull.Value
                End If

                If Trim(txt_Email_Boletos.Text) <> "" Then
                    .Fields("DS_EMAIL_BOLETO").Value = txt_Email_Boletos.Text
                Else
                    .Fields("DS_EMAIL_BOLETO").Value = System.DBNull.Value
                End If


                If Trim(txt_Email_Pedidos.Text) <> "" Then
                    .Fields("DS_EMAIL_PEDIDO").Value = txt_Email_Pedidos.Text
                Else
                    .Fields("DS_EMAIL_PEDIDO").Value = System.DBNull.Value
                End If


                If Trim(txt_Email_Orcamentos.Text) <> "" Then
                    .Fields("DS_EMAIL_ORCAMENTO").Value = txt_Email_Orcamentos.Text
                Else
                    .Fields("DS_EMAIL_ORCAMENTO").Value = System.DBNull.Value
                End If


                If Trim(txt_Email_Ordem_Compra.Text) <> "" Then
                    .Fields("DS_EMAIL_ORD_COMPRA").Value = txt_Email_Ordem_Compra.Text
                Else
                    .Fields("DS_EMAIL_ORD_COMPRA").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Regiao.Text) Then
                    .Fields("CD_REGIAO").Value = txt_Regiao.Text
                Else
                    .Fields("CD_REGIAO").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Origem.Text) Then
                    .Fields("CD_ORIGEM").Value = txt_Origem.Text
                Else
                    .Fields("CD_ORIGEM").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Atividade.Text) Then
                    .Fields("CD_ATIVIDADE_FEDERAL").Value = txt_Atividade.Text
                Else
                    .Fields("CD_ATIVIDADE_FEDERAL").Value = System.DBNull.Value
                End If

                ' Some numeric fields default to 0 instead of NULL when the box is not numeric:
                ' protest days here, and later best day, sequence, boleto discount days, quote
                ' validity and periodicity.
                If IsNumeric(txt_NrProtesto.Text) Then
                    .Fields("NR_DIAS_PROTESTO").Value = txt_NrProtesto.Text
                Else
                    .Fields("NR_DIAS_PROTESTO").Value = 0
                End If

                ' There is no Else branch, so an invalid or blank birthday leaves DT_ANIVERSARIO
                ' untouched. An edit keeps the earlier date, and an insert keeps whatever the new
                ' row starts with.
                If IsDate(txt_DtAniversario.Text) Then
                    .Fields("DT_ANIVERSARIO").Value = txt_DtAniversario.Text
                End If

                ' Parent, employer, schooling, birthplace and profession names are stored as
                ' typed, with blanks kept as empty strings.
                .Fields("DS_PAI").Value = txt_Pai.Text
                .Fields("DS_MAE").Value = txt_Mae.Text
                .Fields("DS_EMPRESAANT").Value = txt_EmpresaTrabalho.Text
                .Fields("DS_ESCOLARIDADE").Value = txt_Escolaridade.Text

                .Fields("DS_NATURALIDADE").Value = txt_Naturalidade.Text
                .Fields("DS_PROFISSAO").Value = txt_Profissao.Text

                If IsNumeric(txt_NrMelhor_Dia.Text) Then
                    .Fields("NR_MELHOR_DIA").Value = txt_NrMelhor_Dia.Text
                Else
                    .Fields("NR_MELHOR_DIA").Value = 0
                End If

                If IsNumeric(txt_NrSequencial.Text) Then
                    .Fields("NR_SEQUENCIAL").Value = txt_NrSequencial.Text
                Else
                    .Fields("NR_SEQUENCIAL").Value = 0
                End If

                If Trim(txt_NrRegistro_Internacional.Text) <> "" Then
                    .Fields("NR_REGISTRO_INTERNACIONAL").Value = txt_NrRegistro_Internacional.Text
                Else
                    .Fields("NR_REGISTRO_INTERNACIONAL").Value = System.DBNull.Value
                End If

                If Trim(txt_Contato.Text) <> "" Then
                    .Fields("DS_CONTATO").Value = txt_Contato.Text
                Else
                    .Fields("DS_CONTATO").Value = System.DBNull.Value
                End If

                ' Each flag stores the combo's SelectedIndex directly, so the item order in the
                ' combo defines the stored value: the first item is 0 and the second is 1. With no
                ' selection, SelectedIndex is -1 and that is what is written.
                .Fields("X_FATURAMENTO_BLOQUEADO").Value = cmb_FaturamentoBloqueado.SelectedIndex
                .Fields("X_ATIVO").Value = cmb_Ativo.SelectedIndex
                .Fields("X_PRODUTOR_RURAL").Value = cmb_Produtor.SelectedIndex
                .Fields("X_EXIGE_ORDEM_COMPRA").Value = cmb_ExigeOC.SelectedIndex
                .Fields("X_PRECO_VENDA_CUSTO_MEDIO").Value = cmb_Vender_Preco_Custo_Medio.SelectedIndex
                .Fields("X_RETEM_ISS").Value = cmb_Retem_ISS.SelectedIndex
                .Fields("X_RETEM_INSS").Value = cmb_Retem_INSS.SelectedIndex
                .Fields("X_RETEM_IRRF").Value = cmb_Retem_IRRF.SelectedIndex
                .Fields("X_RETEM_PIS").Value = cmb_Retem_PIS.SelectedIndex
                .Fields("X_RETEM_COFINS").Value = cmb_Retem_Cofins.SelectedIndex
                .Fields("X_RETEM_CSLL").Value = cmb_Retem_CSLL.SelectedIndex

                .Fields("X_EXIBIR_HISTORICO_MOVIMENTACAO").Value = cmb_Exibir_Historico_Movimentacao.SelectedIndex
                .Fields("X_ENTIDADE_PUBLICA").Value = cmb_Entidade_Publica.SelectedIndex
                .Fields("X_CONTRIBUINTE_REGIME_ESPECIAL").Value = cmb_ContruinteICMSRegimeEspecial.SelectedIndex

                ' Type, classification and group follow the numeric-or-NULL rule. Classification
                ' and group were checked above only when their settings require them.
                If IsNumeric(txt_Tipo.Text) Then
                    .Fields("CD_TIPO").Value = txt_Tipo.Text
                Else
                    .Fields("CD_TIPO").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Classificacao.Text) Then
                    .Fields("CD_CLASSIFICACAO").Value = txt_Classificacao.Text
                Else
                    .Fields("CD_CLASSIFICACAO").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Grupo.Text) Then
                    .Fields("CD_GRUPO").Value = txt_Grupo.Text
                Else
                    .Fields("CD_GRUPO").Value = System.DBNull.Value
                End If

                ' The tax code is the combo position plus one, so the first item stores 1 and the
                ' third item, index 2, stores 3.
                .Fields("CD_TRIBUTACAO").Value = cmb_Tributacao.SelectedIndex + 1

                ' Percentages for boleto fine, interest, discount, Funrural quota and commission
                ' all go through CDbl, so each box must hold parseable numeric text.
                .Fields("PR_MULTA_BOLETO").Value = CDbl(txt_PrMulta.Text)
                .Fields("PR_JUROS_BOLETO").Value = CDbl(txt_PrJuros.Text)
                .Fields("PR_DESC_BOLETO").Value = CDbl(txt_PrDesconto_Boleto.Text)
                .Fields("PR_COTA_CAPITAL_FUNRURAL").Value = CDbl(txt_PrCota_Capital_Funrural.Text)

                .Fields("PR_COMISSAO_VENDEDOR").Value = CDbl(txt_PrComissaoVendedor.Text)

                If IsNumeric(txt_NrDias_Desconto_Boleto.Text) Then
                    .Fields("NR_DIAS_DESCONTO_BOLETO").Value = txt_NrDias_Desconto_Boleto.Text
                Else
                    .Fields("NR_DIAS_DESCONTO_BOLETO").Value = 0
                End If

                ' Unlike the neighbouring day counts, a non-numeric value for days to release
                ' sales is stored as NULL rather than 0.
                If IsNumeric(txt_NrDiasLibera_Venda.Text) Then
                    .Fields("NR_DIAS_LIBERAR_VENDAS").Value = txt_NrDiasLibera_Venda.Text
                Else
                    .Fields("NR_DIAS_LIBERAR_VENDAS").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_NrDias_Validade_Orcamento.Text) Then
                    .Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value = txt_NrDias_Validade_Orcamento.Text
                Else
                    .Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value = 0
                End If


                If IsNumeric(txt_NrPeriodicidade_Compras.Text) Then
                    .Fields("NR_PERIODICIDADE_VENDA").Value = txt_NrPeriodicidade_Compras.Text
                Else
                    .Fields("NR_PERIODICIDADE_VENDA").Value = 0
                End If


                ' The billing address block stores NULL for each blank or non-numeric part. None
                ' of these fields is validated as required.
                If IsNumeric(txt_Numero_Cobranca.Text) Then
                    .Fields("NR_NUMERO_COBRANCA").Value = txt_Numero_Cobranca.Text
                Else
                    .Fields("NR_NUMERO_COBRANCA").Value = System.DBNull.Value
                End If

                If Trim(txt_Complemento_Cobranca.Text) <> "" Then
                    .Fields("DS_COMPLEMENTO_COBRANCA").Value = txt_Complemento_Cobranca.Text
                Else
                    .Fields("DS_COMPLEMENTO_COBRANCA").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Cidade_Cobranca.Text) Then
                    .Fields("CD_CIDADE_COBRANCA").Value = txt_Cidade_Cobranca.Text
                Else
                    .Fields("CD_CIDADE_COBRANCA").Value = System.DBNull.Value
                End If

                If Trim(txt_Endereco_Cobranca.Text) <> "" Then
                    .Fields("DS_ENDERECO_COBRANCA").Value = txt_Endereco_Cobranca.Text
                Else
                    .Fields("DS_ENDERECO_COBRANCA").Value = System.DBNull.Value
                End If

                If Trim(txt_CxPostal_Cobranca.Text) <> "" Then
                    .Fields("NR_CAIXAPOSTAL_COBRANCA").Value = txt_CxPostal_Cobranca.Text
                Else
                    .Fields("NR_CAIXAPOSTAL_COBRANCA").Value = System.DBNull.Value
                End If

                If Trim(txt_Bairro_Cobranca.Text) <> "" Then
                    .Fields("DS_BAIRRO_COBRANCA").Value = txt_Bairro_Cobranca.Text
                Else
                    .Fields("DS_BAIRRO_COBRANCA").Value = System.DBNull.Value
                End If

                If Trim(txt_CEP_Cobranca.Text) <> "" Then
                    .Fields("NR_CEP_COBRANCA").Value = txt_CEP_Cobranca.Text
                Else
                    .Fields("NR_CEP_COBRANCA").Value = System.DBNull.Value
                End If

                If Trim(txt_Letra_Cobranca.Text) <> "" Then
                    .Fields("DS_LETRA_COBRANCA").Value = txt_Letra_Cobranca.Text
                Else
                    .Fields("DS_LETRA_COBRANCA").Value = System.DBNull.Value
                End If

                ' The delivery address block follows the same NULL rules as the billing block.
                If IsNumeric(txt_Numero_Entrega.Text) Then
                    .Fields("NR_NUMERO_ENTREGA").Value = txt_Numero_Entrega.Text
                Else
                    .Fields("NR_NUMERO_ENTREGA").Value = System.DBNull.Value
                End If

                If Trim(txt_Complemento_Entrega.Text) <> "" Then
                    .Fields("DS_COMPLEMENTO_ENTREGA").Value = txt_Complemento_Entrega.Text
                Else
                    .Fields("DS_COMPLEMENTO_ENTREGA").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Cidade_Entrega.Text) Then
                    .Fields("CD_CIDADE_ENTREGA").Value = txt_Cidade_Entrega.Text
                Else
                    .Fields("CD_CIDADE_ENTREGA").Value = System.DBNull.Value
                End If

                If Trim(txt_Endereco_Entrega.Text) <> "" Then
                    .Fields("DS_ENDERECO_ENTREGA").Value = txt_Endereco_Entrega.Text
                Else
                    .Fields("DS_ENDERECO_ENTREGA").Value = System.DBNull.Value
                End If

                If Trim(txt_CxPostal_Entrega.Text) <> "" Then
                    .Fields("NR_CAIXAPOSTAL_ENTREGA").Value = txt_CxPostal_Entrega.Text
                Else
                    .Fields("NR_CAIXAPOSTAL_ENTREGA").Value = System.DBNull.Value
                End If

                If Trim(txt_Bairro_Entrega.Text) <> "" Then
                    .Fields("DS_BAIRRO_ENTREGA").Value = txt_Bairro_Entrega.Text
                Else
                    .Fields("DS_BAIRRO_ENTREGA").Value = System.DBNull.Value
                End If

                If Trim(txt_CEP_Entrega.Text) <> "" Then
                    .Fields("NR_CEP_ENTREGA").Value = txt_CEP_Entrega.Text
                Else
                    .Fields("NR_CEP_ENTREGA").Value = System.DBNull.Value
                End If

                If Trim(txt_Letra_Entrega.Text) <> "" Then
                    .Fields("DS_LETRA_ENTREGA").Value = txt_Letra_Entrega.Text
                Else
                    .Fields("DS_LETRA_ENTREGA").Value = System.DBNull.Value
                End If

                ' The general notes, comments and invoice notes are each stored as NULL when
                ' blank.
                If Trim(txt_OBS.Text) <> "" Then
                    .Fields("DS_OBS").Value = txt_OBS.Text
                Else
                    .Fields("DS_OBS").Value = System.DBNull.Value
                End If

                If Trim(txt_Comentarios.Text) <> "" Then
                    .Fields("DS_COMENTARIO").Value = txt_Comentarios.Text
                Else
                    .Fields("DS_COMENTARIO").Value = System.DBNull.Value
                End If

                If Trim(txt_OBS_NF.Text) <> "" Then
                    .Fields("DS_OBS_NF").Value = txt_OBS_NF.Text
                Else
                    .Fields("DS_OBS_NF").Value = System.DBNull.Value
                End If

                ' Every save through this form sets the entity's client flag to 1, both on insert
                ' and on edit.
                .Fields("X_CLIENTE").Value = 1

                ' The work, residence, civil status and RG issuer fields use the usual rules:
                ' numeric-or-NULL for the city code and text-or-NULL for the rest.
                If IsNumeric(txt_Cidade_Trabalho.Text) Then
                    .Fields("CD_CIDADE_TRABALHO").Value = txt_Cidade_Trabalho.Text
                Else
                    .Fields("CD_CIDADE_TRABALHO").Value = System.DBNull.Value
                End If

                If Trim(txt_Endereco_Trabalho.Text) <> "" Then
                    .Fields("DS_ENDERECO_TRABALHO").Value = txt_Endereco_Trabalho.Text
                Else
                    .Fields("DS_ENDERECO_TRABALHO").Value = System.DBNull.Value
                End If

                If Trim(txt_DDD_Trabalho.Text) <> "" Then
                    .Fields("NR_DDD_TRABALHO").Value = txt_DDD_Trabalho.Text
                Else
                    .Fields("NR_DDD_TRABALHO").Value = System.DBNull.Value
                End If

                If Trim(txt_Telefone_Trabalho.Text) <> "" Then
                    .Fields("NR_TELEFONE_TRABALHO").Value = txt_Telefone_Trabalho.Text
                Else
                    .Fields("NR_TELEFONE_TRABALHO").Value = System.DBNull.Value
                End If

                If Trim(txt_NrDDD_Residencia.Text) <> "" Then
                    .Fields("NR_DDD_RESIDENCIAL").Value = txt_NrDDD_Residencia.Text
                Else
                    .Fields("NR_DDD_RESIDENCIAL").Value = System.DBNull.Value
                End If

                If Trim(txt_Telefone_Residencia.Text) <> "" Then
                    .Fields("NR_TELEFONE_RESIDENCIAL").Value = txt_Telefone_Residencia.Text
                Else
                    .Fields("NR_TELEFONE_RESIDENCIAL").Value = System.DBNull.Value
                End If

                If Trim(txt_Pessoa_Contato.Text) <> "" Then
                    .Fields("DS_CONTATO_FONE").Value = txt_Pessoa_Contato.Text
                Else
                    .Fields("DS_CONTATO_FONE").Value = System.DBNull.Value
                End If

                If Trim(txt_Emprego_Anterior.Text) <> "" Then
                    .Fields("DS_EMPREGO_ANTERIOR").Value = txt_Emprego_Anterior.Text
                Else
                    .Fields("DS_EMPREGO_ANTERIOR").Value = System.DBNull.Value
                End If

                If Trim(txt_Tempo_Residencia.Text) <> "" Then
                    .Fields("DS_TEMPO_RESIDENCIA").Value = txt_Tempo_Residencia.Text
                Else
                    .Fields("DS_TEMPO_RESIDENCIA").Value = System.DBNull.Value
                End If

                If Trim(txt_Tipo_Residencia.Text) <> "" Then
                    .Fields("DS_TIPO_RESIDENCIA").Value = txt_Tipo_Residencia.Text
                Else
                    .Fields("DS_TIPO_RESIDENCIA").Value = System.DBNull.Value
                End If

                If Trim(txt_Complemento_Trabalho.Text) <> "" Then
                    .Fields("DS_COMPLEMENTO_ENDERECO_TRABALHO").Value = txt_Complemento_Trabalho.Text
                Else
                    .Fields("DS_COMPLEMENTO_ENDERECO_TRABALHO").Value = System.DBNull.Value
                End If

                If Trim(txt_Bairro_Trabalho.Text) <> "" Then
                    .Fields("DS_BAIRRO_TRABALHO").Value = txt_Bairro_Trabalho.Text
                Else
                    .Fields("DS_BAIRRO_TRABALHO").Value = System.DBNull.Value
                End If

                If Trim(txt_Estado_Civil.Text) <> "" Then
                    .Fields("DS_ESTADO_CIVIL").Value = txt_Estado_Civil.Text
                Else
                    .Fields("DS_ESTADO_CIVIL").Value = System.DBNull.Value
                End If

                If Trim(txt_CEP_Trabalho.Text) <> "" Then
                    .Fields("NR_CEP_TRABALHO").Value = txt_CEP_Trabalho.Text
                Else
                    .Fields("NR_CEP_TRABALHO").Value = System.DBNull.Value
                End If

                If Trim(txt_RG_Orgao_Expedidor.Text) <> "" Then
                    .Fields("DS_RG_ORGAO_EMISSOR").Value = txt_RG_Orgao_Expedidor.Text
                Else
                    .Fields("DS_RG_ORGAO_EMISSOR").Value = System.DBNull.Value
                End If

                If Trim(txt_RG_UF.Text) <> "" Then
                    .Fields("DS_UF_RG").Value = txt_RG_UF.Text
                Else
                    .Fields("DS_UF_RG").Value = System.DBNull.Value
                End If

                If IsDate(txt_RG_DtEmissao.Text) Then
                    .Fields("DT_EMISSAO_RG").Value = txt_RG_DtEmissao.Text
                Else
                    .Fields("DT_EMISSAO_RG").Value = System.DBNull.Value
                End If

                If IsDate(txt_DtAdmissao.Text) Then
                    .Fields("DT_ADMISSAO").Value = txt_DtAdmissao.Text
                Else
                    .Fields("DT_ADMISSAO").Value = System.DBNull.Value
                End If

                If IsDate(txt_DtAbertura.Text) Then
                    .Fields("DT_ABERTURA").Value = txt_DtAbertura.Text
                Else
                    .Fields("DT_ABERTURA").Value = System.DBNull.Value
                End If

                ' Salary, income, rent and financing values use CDbl without a test, so a blank
                ' box aborts the save through the Catch.
                .Fields("VL_SALARIO").Value = CDbl(txt_VlSalario.Text)
                .Fields("VL_RENDA_FAMILIAR").Value = CDbl(txt_VlRenda_Familiar.Text)
                .Fields("VL_OUTRAS_RENDAS").Value = CDbl(txt_VlOutras_Rendas.Text)
                .Fields("VL_ALUGUEL").Value = CDbl(txt_VlAluguel.Text)
                .Fields("VL_PARCELA_FINANCIAMENTO_RESIDENCIA").Value = CDbl(txt_VlFinanciamento.Text)
                ' The SPC flag is the combo's SelectedIndex, like the other flags.
                .Fields("X_ENVIAR_SPC").Value = cmb_Enviar_SPC.SelectedIndex

                ' The spouse data block follows the same text-or-NULL, date-or-NULL and
                ' numeric-or-NULL rules as the rest of the row.
                If Trim(txt_Conjuge.Text) <> "" Then
                    .Fields("DS_CONJUGUE").Value = txt_Conjuge.Text
                Else
                    .Fields("DS_CONJUGUE").Value = System.DBNull.Value
                End If

                If IsDate(txt_DtNascimento_Conjuge.Text) Then
                    .Fields("DT_NASCIMENTO_CONJUGE").Value = txt_DtNascimento_Conjuge.Text
                Else
                    .Fields("DT_NASCIMENTO_CONJUGE").Value = System.DBNull.Value
                End If

                If IsDate(txt_DtAdmissao_Conjuge.Text) Then
                    .Fields("DT_ADMISSAO_CONJUGE").Value = txt_DtAdmissao_Conjuge.Text
                Else
                    .Fields("DT_ADMISSAO_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_Profissao_Conjuge.Text) <> "" Then
                    .Fields("DS_PROFISSAO_CONJUGE").Value = txt_Profissao_Conjuge.Text
                Else
                    .Fields("DS_PROFISSAO_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_Empresa_Conjuge.Text) <> "" Then
                    .Fields("DS_EMPRESA_CONJUGE").Value = txt_Empresa_Conjuge.Text
                Else
                    .Fields("DS_EMPRESA_CONJUGE").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Cidade_Trabalho_Conjuge.Text) Then
                    .Fields("CD_CIDADE_TRABALHO_CONJUGE").Value = txt_Cidade_Trabalho_Conjuge.Text
                Else
                    .Fields("CD_CIDADE_TRABALHO_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_CEP_Trabalho_Conjuge.Text) <> "" Then
                    .Fields("NR_CEP_TRABALHO_CONJUGE").Value = txt_CEP_Trabalho_Conjuge.Text
                Else
                    .Fields("NR_CEP_TRABALHO_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_Endereco_Trabalho_Conjuge.Text) <> "" Then
                    .Fields("DS_ENDERECO_TRABALHO_CONJUGE").Value = txt_Endereco_Trabalho_Conjuge.Text
                Else
                    .Fields("DS_ENDERECO_TRABALHO_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_Complemento_Trabalho_Conjuge.Text) <> "" Then
                    .Fields("DS_COMPLEMENTO_TRABALHO_CONJUGE").Value = txt_Complemento_Trabalho_Conjuge.Text
                Else
                    .Fields("DS_COMPLEMENTO_TRABALHO_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_Bairro_Trabalho_Conjuge.Text) <> "" Then
                    .Fields("DS_BAIRRO_TRABALHO_CONJUGE").Value = txt_Bairro_Trabalho_Conjuge.Text
                Else
                    .Fields("DS_BAIRRO_TRABALHO_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_NrDDD_Trabalho_Conjuge.Text) <> "" Then
                    .Fields("NR_DDD_EMPRESA_CONJUGE").Value = txt_NrDDD_Trabalho_Conjuge.Text
                Else
                    .Fields("NR_DDD_EMPRESA_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_Telefone_Trabalho_Conjuge.Text) <> "" Then
                    .Fields("NR_TELEFONE_EMPRESA_CONJUGE").Value = txt_Telefone_Trabalho_Conjuge.Text
                Else
                    .Fields("NR_TELEFONE_EMPRESA_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_Email_Conjuge.Text) <> "" Then
                    .Fields("DS_EMAIL_CONJUGE").Value = txt_Email_Conjuge.Text
                Else
                    .Fields("DS_EMAIL_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_RG_Conjuge.Text) <> "" Then
                    .Fields("NR_RG_CONJUGE").Value = txt_RG_Conjuge.Text
                Else
                    .Fields("NR_RG_CONJUGE").Value = System.DBNull.Value
                End If

                If Trim(txt_CPF_Conjuge.Text) <> "" Then
                    .Fields("NR_CPF_CONJUGE").Value = txt_CPF_Conjuge.Text
                Else
                    .Fields("NR_CPF_CONJUGE").Value = System.DBNull.Value
                End If

                ' The spouse salary and financial discount also use CDbl with no test. The DANFE,
                ' boleto, PIS/COFINS, ICMS, retention and remittance flags that follow store combo
                ' indexes.
                .Fields("VL_SALARIO_CONJUGE").Value = CDbl(txt_VlSalario_Conjuge.Text)
                .Fields("PR_DESCONTO_FINANCEIRO").Value = CDbl(txt_PrDesconto_Financeiro.Text)
                .Fields("X_ENVIAR_DANFE_PDF").Value = cmb_Enviar_Danfe_PDF.SelectedIndex
                .Fields("X_ENVIAR_BOLETO_PDF").Value = cmb_Enviar_Boleto_PDF.SelectedIndex
                .Fields("X_ISENTO_PIS_COFINS").Value = cmb_IsentoPISCOFINS.SelectedIndex
                .Fields("X_ISENTO_ICMS").Value = cmb_IsentoICMS.SelectedIndex

                .Fields("X_DESCONTA_RETENCAO_TOTAL_NF").Value = cmb_Desconta_RetencaoNF.SelectedIndex
                .Fields("X_PERMITE_GERAR_REMESSA").Value = cmb_Permite_Gerar_Remessa_Boleto.SelectedIndex

                ' The update timestamp comes from Busca_DataHora_Servidor and is the last field
                ' assigned before Update.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                ' Update writes the new or edited row. Every assignment above is pending until
                ' this call, so an exception before it leaves nothing written once the Catch
                ' cancels.
                .Update()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' For a new client, the code is read back from TbClientes after Update and copied to
            ' lbl_Cod and txt_Codigo. The account generation below uses both, so this copy must
            ' happen first. Both branches then reload the client through Codigo_Pesquisado and
            ' Localizar.
            If IsNumeric(lbl_Cod.Text) = False Then
                lbl_Cod.Text = TbClientes.Fields("CD_ENTIDADE").Value
                txt_Codigo.Text = lbl_Cod.Text
                Codigo_Pesquisado = lbl_Cod.Text
                Localizar()
            Else
                Codigo_Pesquisado = lbl_Cod.Text
                Localizar()
            End If

            ' Exactly one of the two account routines runs, chosen by
            ' Verifica_Empresa_Gera_Conta_Ctb_Automatica. They run after Update, so an exception
            ' here is reported by the Catch but is not undone by its CancelUpdate.
            If Verifica_Empresa_Gera_Conta_Ctb_Automatica() Then
                Call Gera_Conta_CTB_Clientes(txt_NrCNPJ.Text, txt_Entidade.Text, X_ESTRANGEIRA, txt_Codigo.Text)
            Else
                Call Gerar_Conta_CTB_Clientes_Diversos(Me, lbl_Cod.Text, X_ESTRANGEIRA)
            End If

            ' The extra account is created only when X_Gera_Conta_Adto is set, using
            ' Cod_Conta_CTB_Adto together with the saved client code and name.
            If X_Gera_Conta_Adto Then
                Call Gerar_Conta_Corrente_Aditantamento(Cod_Conta_CTB_Adto, lbl_Cod.Text, txt_Entidade.Text)
            End If

            ' When frm_Detalhamento is not empty, the saved code is written into the matching
            ' form's field, txt_DescCampo is cleared and this form closes. A name matching none of
            ' the three cases still clears and closes. This path returns before the status becomes
            ' "Pronto.".
            If frm_Detalhamento <> "" Then
                Select Case frm_Detalhamento
                    Case "frm_Ordem_Servico_Produtos"
                        frm_Ordem_Servico_Produtos.txt_Tecnico.Text = lbl_Cod.Text
                    Case "frm_Ordem_Servico_Servicos"
                        frm_Ordem_Servico_Servicos.txt_Tecnico.Text = lbl_Cod.Text
                    Case "frm_Entidades_Pessoas_Autorizadas"
                        frm_Entidades_Pessoas_Autorizadas.txt_Pessoa_Autorizada.Text = lbl_Cod.Text
                End Select
                txt_DescCampo = ""
                Me.Close()
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' If TbClientes is open, its pending edits or the row begun by AddNew are discarded so
            ' the recordset is not left mid-edit. The error is then reported with this method's
            ' name.
            If TbClientes.State <> ObjectStateEnum.adStateClosed Then TbClientes.CancelUpdate()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Privados"

#End Region
#End Region

End Class
