' Loads one customer record, picked by the code held in Codigo_Pesquisado, from the SEL_CLIENTES
' view into the controls of frm_Clientes. Localizar opens the form-level recordset TbClientes and
' copies each column into its textbox, combo box or flag. It then runs up to four extra
' TBL_ENTIDADES queries, which show the DS_ENTIDADE of the entity codes just loaded into four
' textboxes. TbClientes stays open on the same row the whole time, so a final pass over it can
' fill the description labels after those lookups. The caller must set Codigo_Pesquisado first;
' the method zeroes it after querying and writes progress text to the main form's status bar as it
' goes.
Partial Public Class frm_Clientes
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Localizar takes no parameters. Its input is the form-level Codigo_Pesquisado, and its output
   ''' is the state of the form's controls plus X_Localizou, X_ESTRANGEIRA, Ds_UF and txt_DescCampo.
   ''' Everything runs inside one Try, so the first failing column or lookup abandons the rest of
   ''' the fill.
   ''' </summary>
   Private Sub Localizar()
      Try
         ' Zero means there is nothing to look up. The method resets Codigo_Pesquisado to 0 after
         ' querying, so a second call without a new code returns here and touches no control, no
         ' status text and no database.
         If Codigo_Pesquisado = 0 Then
            Exit Sub
         End If

         ' ** desmascara os campos antes de pesquisar **
         Type_Cast(Me)

         ' The status text is set before the blocking query. DoEvents then pumps pending window
         ' messages so the label repaints while the UI thread waits on the database; the same
         ' pattern comes before each later lookup.
         prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
         Application.DoEvents()

         Loading_Inicia()

         ' TbClientes is shared form state, not a local. It must stay open on the loaded row until
         ' the label pass further down reads from it again.
         With TbClientes
            Dim Sql As String
            Sql = ""

            ' 1 is ADO's adStateOpen. Open raises an error on a recordset that is already open, so
            ' a recordset left over from an earlier search is closed before it is reused.
            If .State = 1 Then .Close()

            ' The numeric code is turned into text with CStr and written straight into the SQL.
            ' For Codigo_Pesquisado = 1234 the statement ends "WHERE (CD_ENTIDADE = 1234)". Only
            ' the current row of the result is read below.
            Sql = "SELECT * FROM DBO.SEL_CLIENTES WHERE (CD_ENTIDADE = " & CStr(Codigo_Pesquisado) & ")"

            ' No connection argument is passed, so Open uses whatever ActiveConnection TbClientes
            ' already holds. The two 2s are ADO's adOpenDynamic cursor type and adLockPessimistic
            ' lock type.
            .Open(Sql, , 2, 2)

            ' The code is cleared here, before the result is checked, so both the found and the
            ' not-found paths use it up.
            Codigo_Pesquisado = 0
            Sql = String.Empty

            ' When no row matches, the method requests button state and returns. No control
            ' changes, X_Localizou is left as it was, and the later "Pronto." line is never
            ' reached.
            If .RecordCount <= 0 Then
               Controla_Botoes(4)
               Exit Sub
            Else
               ' X_Localizou is only ever set to True here; this method never sets it back to
               ' False.
               X_Localizou = True
            End If

            ' A DBNull or non-numeric value fails IsNumeric, and the control is then left as it
            ' was. The method never blanks controls, so a null column keeps whatever the box
            ' showed before the call. The key goes into both txt_Codigo and lbl_Cod.
            If IsNumeric(.Fields("CD_ENTIDADE").Value) Then txt_Codigo.Text = .Fields("CD_ENTIDADE").Value
            If IsNumeric(.Fields("CD_ENTIDADE").Value) Then lbl_Cod.Text = .Fields("CD_ENTIDADE").Value
            If IsNumeric(.Fields("CD_CIDADE").Value) Then txt_Cidade.Text = .Fields("CD_CIDADE").Value
            If IsNumeric(.Fields("NR_NUMERO").Value) Then txt_Numero.Text = .Fields("NR_NUMERO").Value
            If IsNumeric(.Fields("CD_REGIAO").Value) Then txt_Regiao.Text = .Fields("CD_REGIAO").Value
            If IsNumeric(.Fields("CD_ORIGEM").Value) Then txt_Origem.Text = .Fields("CD_ORIGEM").Value
            If IsNumeric(.Fields("CD_ATIVIDADE_FEDERAL").Value) Then txt_Atividade.Text = .Fields("CD_ATIVIDADE_FEDERAL").Value
            If IsNumeric(.Fields("CD_VENDEDOR").Value) Then txt_Vendedor.Text = .Fields("CD_VENDEDOR").Value
            If IsNumeric(.Fields("CD_VENDEDOR_INDICADOR").Value) Then txt_Vendedor_Indicador_Venda.Text = .Fields("CD_VENDEDOR_INDICADOR").Value
            If IsNumeric(.Fields("CD_TRANSPORTADOR").Value) Then txt_Transportador.Text = .Fields("CD_TRANSPORTADOR").Value
            If IsNumeric(.Fields("CD_CARTEIRA").Value) Then txt_Carteira.Text = .Fields("CD_CARTEIRA").Value
            If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) Then txt_Forma_Pagamento.Text = .Fields("CD_FORMA_PAGAMENTO").Value
            If IsNumeric(.Fields("CD_TABELA_PRECO").Value) Then txt_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
            If IsNumeric(.Fields("CD_FRETE").Value) Then txt_Frete.Text = .Fields("CD_FRETE").Value
            If IsNumeric(.Fields("CD_MOEDA").Value) Then txt_Moeda.Text = .Fields("CD_MOEDA").Value
            If IsNumeric(.Fields("CD_CONVENIO").Value) Then txt_Convenio.Text = .Fields("CD_CONVENIO").Value
            If IsNumeric(.Fields("CD_EMPRESA_CONVENIO").Value) Then txt_Empresa_Convenio.Text = .Fields("CD_EMPRESA_CONVENIO").Value
            ' Date columns are guarded with IsDate instead of IsNumeric. DBNull fails that test,
            ' and a valid date is assigned to the textbox through implicit conversion to text.
            If IsDate(.Fields("DT_LIMITE_CREDITO_CONVENIO").Value) Then txt_DtLimite_Credito.Text = .Fields("DT_LIMITE_CREDITO_CONVENIO").Value
            If IsNumeric(.Fields("VL_LIMITE_CREDITO_CONVENIO").Value) Then txt_VlLimite_Credito.Text = .Fields("VL_LIMITE_CREDITO_CONVENIO").Value
            If IsNumeric(.Fields("NR_MELHOR_DIA").Value) Then txt_NrMelhor_Dia.Text = .Fields("NR_MELHOR_DIA").Value
            If IsNumeric(.Fields("NR_SEQUENCIAL").Value) Then txt_NrSequencial.Text = .Fields("NR_SEQUENCIAL").Value
            ' Text-like columns are tested only for DBNull, so any non-null value overwrites the
            ' control, whatever its content.
            If Not IsDBNull(.Fields("NR_REGISTRO_INTERNACIONAL").Value) Then txt_NrRegistro_Internacional.Text = .Fields("NR_REGISTRO_INTERNACIONAL").Value
            If IsNumeric(.Fields("CD_TIPO").Value) Then txt_Tipo.Text = .Fields("CD_TIPO").Value
            If IsNumeric(.Fields("CD_CLASSIFICACAO").Value) Then txt_Classificacao.Text = .Fields("CD_CLASSIFICACAO").Value
            If IsNumeric(.Fields("CD_GRUPO").Value) Then txt_Grupo.Text = .Fields("CD_GRUPO").Value
            If IsNumeric(.Fields("PR_MULTA_BOLETO").Value) Then txt_PrMulta.Text = .Fields("PR_MULTA_BOLETO").Value 'Dados Adicionais do Boleto
            If IsNumeric(.Fields("PR_JUROS_BOLETO").Value) Then txt_PrJuros.Text = .Fields("PR_JUROS_BOLETO").Value 'Dados Adicionais do Boleto
            If IsNumeric(.Fields("PR_DESC_BOLETO").Value) Then txt_PrDesconto_Boleto.Text = .Fields("PR_DESC_BOLETO").Value 'Dados Adicionais do Boleto
            If IsNumeric(.Fields("PR_COTA_CAPITAL_FUNRURAL").Value) Then txt_PrCota_Capital_Funrural.Text = .Fields("PR_COTA_CAPITAL_FUNRURAL").Value
            If IsNumeric(.Fields("NR_DIAS_DESCONTO_BOLETO").Value) Then txt_NrDias_Desconto_Boleto.Text = .Fields("NR_DIAS_DESCONTO_BOLETO").Value  'Dados Adicionais do Boleto
            If IsNumeric(.Fields("NR_DIAS_PROTESTO").Value) Then txt_NrProtesto.Text = .Fields("NR_DIAS_PROTESTO").Value
            If IsNumeric(.Fields("NR_DIAS_LIBERAR_VENDAS").Value) Then txt_NrDiasLibera_Venda.Text = .Fields("NR_DIAS_LIBERAR_VENDAS").Value
            If IsNumeric(.Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value) Then txt_NrDias_Validade_Orcamento.Text = .Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value
            If IsNumeric(.Fields("NR_PERIODICIDADE_VENDA").Value) Then txt_NrPeriodicidade_Compras.Text = .Fields("NR_PERIODICIDADE_VENDA").Value
            If IsNumeric(.Fields("PR_COMISSAO_VENDEDOR").Value) Then txt_PrComissaoVendedor.Text = .Fields("PR_COMISSAO_VENDEDOR").Value
            If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
            If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
            If IsDate(.Fields("DT_ANIVERSARIO").Value) Then txt_DtAniversario.Text = .Fields("DT_ANIVERSARIO").Value
            If IsDate(.Fields("DT_REGISTRO_JUNTA_COMERCIAL").Value) Then txt_DtRegistro_Junta.Text = .Fields("DT_REGISTRO_JUNTA_COMERCIAL").Value

            If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then txt_Entidade.Text = .Fields("DS_ENTIDADE").Value
            If Not IsDBNull(.Fields("NR_IE").Value) Then txt_IE.Text = .Fields("NR_IE").Value
            If Not IsDBNull(.Fields("NR_CPFCNPJ").Value) Then txt_NrCNPJ.Text = .Fields("NR_CPFCNPJ").Value
            If Not IsDBNull(.Fields("DS_FANTASIA").Value) Then txt_Fantasia.Text = .Fields("DS_FANTASIA").Value
            If Not IsDBNull(.Fields("NR_CEP").Value) Then txt_CEP.Text = .Fields("NR_CEP").Value
            If Not IsDBNull(.Fields("DS_ENDERECO").Value) Then txt_Endereco.Text = .Fields("DS_ENDERECO").Value
            If Not IsDBNull(.Fields("NR_CAIXAPOSTAL").Value) Then txt_CxPostal.Text = .Fields("NR_CAIXAPOSTAL").Value
            If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then txt_Complemento.Text = .Fields("DS_COMPLEMENTO").Value
            If Not IsDBNull(.Fields("DS_BAIRRO").Value) Then txt_Bairro.Text = .Fields("DS_BAIRRO").Value
            If Not IsDBNull(.Fields("DS_LETRA").Value) Then txt_Letra.Text = .Fields("DS_LETRA").Value
            If Not IsDBNull(.Fields("NR_INSCMUNICIPAL").Value) Then txt_InscMunicipal.Text = .Fields("NR_INSCMUNICIPAL").Value
            If Not IsDBNull(.Fields("NR_IE_SUBSTITUTO").Value) Then txt_IE_Subs_Tributario.Text = .Fields("NR_IE_SUBSTITUTO").Value
            If Not IsDBNull(.Fields("NR_IE_SUFRAMA").Value) Then txt_Suframa.Text = .Fields("NR_IE_SUFRAMA").Value
            If Not IsDBNull(.Fields("NR_RG").Value) Then txt_RG.Text = .Fields("NR_RG").Value
            If Not IsDBNull(.Fields("NR_DDD").Value) Then txt_DDD.Text = .Fields("NR_DDD").Value
            If Not IsDBNull(.Fields("NR_DDD_FAX").Value) Then txt_DDD_Fax.Text = .Fields("NR_DDD_FAX").Value
            If Not IsDBNull(.Fields("NR_DDD_CELULAR").Value) Then txt_DDD_Celular.Text = .Fields("NR_DDD_CELULAR").Value
            If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then txt_Telefone.Text = .Fields("NR_TELEFONE").Value
            If Not IsDBNull(.Fields("NR_FAX").Value) Then txt_Fax.Text = .Fields("NR_FAX").Value
            If Not IsDBNull(.Fields("NR_CELULAR").Value) Then txt_Celular.Text = .Fields("NR_CELULAR").Value
            If Not IsDBNull(.Fields("DS_HOME_PAGE").Value) Then txt_Site.Text = .Fields("DS_HOME_PAGE").Value
            If Not IsDBNull(.Fields("DS_EMAIL").Value) Then txt_Email.Text = .Fields("DS_EMAIL").Value
            If Not IsDBNull(.Fields("DS_EMAIL_ORD_COMPRA").Value) Then txt_Email_Ordem_Compra.Text = .Fields("DS_EMAIL_ORD_COMPRA").Value
            If Not IsDBNull(.Fields("DS_PAI").Value) Then txt_Pai.Text = .Fields("DS_PAI").Value
            If Not IsDBNull(.Fields("DS_MAE").Value) Then txt_Mae.Text = .Fields("DS_MAE").Value
            If Not IsDBNull(.Fields("DS_CONJUGUE").Value) Then txt_Conjuge.Text = .Fields("DS_CONJUGUE").Value
            If Not IsDBNull(.Fields("DS_EMPRESAANT").Value) Then txt_EmpresaTrabalho.Text = .Fields("DS_EMPRESAANT").Value
            If Not IsDBNull(.Fields("DS_ESCOLARIDADE").Value) Then txt_Escolaridade.Text = .Fields("DS_ESCOLARIDADE").Value
            If Not IsDBNull(.Fields("DS_NATURALIDADE").Value) Then txt_Naturalidade.Text = .Fields("DS_NATURALIDADE").Value
            If Not IsDBNull(.Fields("DS_PROFISSAO").Value) Then txt_Profissao.Text = .Fields("DS_PROFISSAO").Value
            If Not IsDBNull(.Fields("DS_OBS").Value) Then txt_OBS.Text = .Fields("DS_OBS").Value
            If Not IsDBNull(.Fields("DS_COMENTARIO").Value) Then txt_Comentarios.Text = .Fields("DS_COMENTARIO").Value
            If Not IsDBNull(.Fields("DS_OBS_NF").Value) Then txt_OBS_NF.Text = .Fields("DS_OBS_NF").Value
            If Not IsDBNull(.Fields("DS_CONTATO").Value) Then txt_Contato.Text = .Fields("DS_CONTATO").Value
            If Not IsDBNull(.Fields("NR_IE_PRODUTOR_RURAL").Value) Then txt_IEProdutor_Rural.Text = .Fields("NR_IE_PRODUTOR_RURAL").Value
            If Not IsDBNull(.Fields("NR_INSCRICAO_JUNTA_COMERCIAL").Value) Then txt_NrRegistro_Junta.Text = .Fields("NR_INSCRICAO_JUNTA_COMERCIAL").Value
            If Not IsDBNull(.Fields("DS_EMAIL_BOLETO").Value) Then txt_Email_Boletos.Text = .Fields("DS_EMAIL_BOLETO").Value
            If Not IsDBNull(.Fields("DS_EMAIL_PEDIDO").Value) Then txt_Email_Pedidos.Text = .Fields("DS_EMAIL_PEDIDO").Value
            If Not IsDBNull(.Fields("DS_EMAIL_ORCAMENTO").Value) Then txt_Email_Orcamentos.Text = .Fields("DS_EMAIL_ORCAMENTO").Value

            ' Each flag maps directly to SelectedIndex. A bit read as False converts to 0 and True
            ' to 1, so a stored 0 selects the first item and 1 the second. There is no null guard:
            ' Convert.ToInt32 throws on DBNull, and SelectedIndex throws when the index is past
            ' the item count. Either error jumps to the Catch and leaves the rest of the form
            ' unfilled.
            cmb_FaturamentoBloqueado.SelectedIndex = Convert.ToInt32(.Fields("X_FATURAMENTO_BLOQUEADO").Value)
            cmb_Ativo.SelectedIndex = Convert.ToInt32(.Fields("X_ATIVO").Value)
            cmb_Produtor.SelectedIndex = Convert.ToInt32(.Fields("X_PRODUTOR_RURAL").Value)
            cmb_ExigeOC.SelectedIndex = Convert.ToInt32(.Fields("X_EXIGE_ORDEM_COMPRA").Value)
            cmb_Vender_Preco_Custo_Medio.SelectedIndex = Convert.ToInt32(.Fields("X_PRECO_VENDA_CUSTO_MEDIO").Value)
            cmb_Retem_ISS.SelectedIndex = Convert.ToInt32(.Fields("X_RETEM_ISS").Value)
            cmb_Retem_INSS.SelectedIndex = Convert.ToInt32(.Fields("X_RETEM_INSS").Value)
            cmb_Retem_IRRF.SelectedIndex = Convert.ToInt32(.Fields("X_RETEM_IRRF").Value)
            cmb_Retem_PIS.SelectedIndex = Convert.ToInt32(.Fields("X_RETEM_PIS").Value)
            cmb_Retem_Cofins.SelectedIndex = Convert.ToInt32(.Fields("X_RETEM_COFINS").Value)
            cmb_Retem_CSLL.SelectedIndex = Convert.ToInt32(.Fields("X_RETEM_CSLL").Value)
            cmb_ContruinteICMSRegimeEspecial.SelectedIndex = Convert.ToInt32(.Fields("X_CONTRIBUINTE_REGIME_ESPECIAL").Value)
            cmb_Permite_Gerar_Remessa_Boleto.SelectedIndex = Convert.ToInt32(.Fields("X_PERMITE_GERAR_REMESSA").Value)
            ' The raw field value goes into the form-level X_ESTRANGEIRA rather than into a
            ' control, with whatever implicit conversion that variable's type applies.
            X_ESTRANGEIRA = .Fields("X_ESTRANGEIRA").Value

            ' CD_TRIBUTACAO is 1-based while SelectedIndex is 0-based. Code 1 selects item 0, and
            ' code 4 selects item 3.
            cmb_Tributacao.SelectedIndex = .Fields("CD_TRIBUTACAO").Value - 1

            ' X_ENTIDADE_PUBLICA is assigned without Convert.ToInt32, relying on implicit
            ' conversion of the field value to an Integer index.
            cmb_Entidade_Publica.SelectedIndex = .Fields("X_ENTIDADE_PUBLICA").Value

            ' Index 3 here comes from CD_TRIBUTACAO = 4 through the subtraction above. Only that
            ' option shows the Simples Nacional link, and every other index hides it, so after a
            ' successful load the link's visibility matches the record.
            If cmb_Tributacao.SelectedIndex = 3 Then
               lkb_Consulta_Site_Simples_Nacional.Visible = True
            Else
               lkb_Consulta_Site_Simples_Nacional.Visible = False
            End If

            ' The billing-address block follows the same rules as the main address: codes and
            ' numbers need IsNumeric, and text needs only to be non-null.
            If IsNumeric(.Fields("NR_NUMERO_COBRANCA").Value) Then txt_Numero_Cobranca.Text = .Fields("NR_NUMERO_COBRANCA").Value
            If IsNumeric(.Fields("CD_CIDADE_COBRANCA").Value) Then txt_Cidade_Cobranca.Text = .Fields("CD_CIDADE_COBRANCA").Value
            If Not IsDBNull(.Fields("DS_COMPLEMENTO_COBRANCA").Value) Then txt_Complemento_Cobranca.Text = .Fields("DS_COMPLEMENTO_COBRANCA").Value
            If Not IsDBNull(.Fields("DS_ENDERECO_COBRANCA").Value) Then txt_Endereco_Cobranca.Text = .Fields("DS_ENDERECO_COBRANCA").Value
            If Not IsDBNull(.Fields("NR_CAIXAPOSTAL_COBRANCA").Value) Then txt_CxPostal_Cobranca.Text = .Fields("NR_CAIXAPOSTAL_COBRANCA").Value
            If Not IsDBNull(.Fields("DS_BAIRRO_COBRANCA").Value) Then txt_Bairro_Cobranca.Text = .Fields("DS_BAIRRO_COBRANCA").Value
            If Not IsDBNull(.Fields("NR_CEP_COBRANCA").Value) Then txt_CEP_Cobranca.Text = .Fields("NR_CEP_COBRANCA").Value
            If Not IsDBNull(.Fields("DS_LETRA_COBRANCA").Value) Then txt_Letra_Cobranca.Text = .Fields("DS_LETRA_COBRANCA").Value

            ' Delivery-address columns use the same guards. The text for CD_CIDADE_ENTREGA is
            ' filled later, in the label pass, from DS_CIDADE_ENTREGA.
            If IsNumeric(.Fields("NR_NUMERO_ENTREGA").Value) Then txt_Numero_Entrega.Text = .Fields("NR_NUMERO_ENTREGA").Value
            If IsNumeric(.Fields("CD_CIDADE_ENTREGA").Value) Then txt_Cidade_Entrega.Text = .Fields("CD_CIDADE_ENTREGA").Value
            If Not IsDBNull(.Fields("DS_COMPLEMENTO_ENTREGA").Value) Then txt_Complemento_Entrega.Text = .Fields("DS_COMPLEMENTO_ENTREGA").Value
            If Not IsDBNull(.Fields("DS_ENDERECO_ENTREGA").Value) Then txt_Endereco_Entrega.Text = .Fields("DS_ENDERECO_ENTREGA").Value
            If Not IsDBNull(.Fields("NR_CAIXAPOSTAL_ENTREGA").Value) Then txt_CxPostal_Entrega.Text = .Fields("NR_CAIXAPOSTAL_ENTREGA").Value
            If Not IsDBNull(.Fields("DS_BAIRRO_ENTREGA").Value) Then txt_Bairro_Entrega.Text = .Fields("DS_BAIRRO_ENTREGA").Value
            If Not IsDBNull(.Fields("NR_CEP_ENTREGA").Value) Then txt_CEP_Entrega.Text = .Fields("NR_CEP_ENTREGA").Value
            If Not IsDBNull(.Fields("DS_LETRA_ENTREGA").Value) Then txt_Letra_Entrega.Text = .Fields("DS_LETRA_ENTREGA").Value

            ' Work-address columns; lbl_Cidade_Trabalho gets its description from
            ' DS_CIDADE_TRABALHO in the label pass below.
            If IsNumeric(.Fields("CD_CIDADE_TRABALHO").Value) Then txt_Cidade_Trabalho.Text = .Fields("CD_CIDADE_TRABALHO").Value
            If Not IsDBNull(.Fields("DS_ENDERECO_TRABALHO").Value) Then txt_Endereco_Trabalho.Text = .Fields("DS_ENDERECO_TRABALHO").Value
            If Not IsDBNull(.Fields("NR_DDD_TRABALHO").Value) Then txt_DDD_Trabalho.Text = .Fields("NR_DDD_TRABALHO").Value
            If Not IsDBNull(.Fields("NR_TELEFONE_TRABALHO").Value) Then txt_Telefone_Trabalho.Text = .Fields("NR_TELEFONE_TRABALHO").Value

            ' ** nova pessoa fisica **
            If IsNumeric(.Fields("VL_SALARIO").Value) Then txt_VlSalario.Text = .Fields("VL_SALARIO").Value
            If IsNumeric(.Fields("VL_RENDA_FAMILIAR").Value) Then txt_VlRenda_Familiar.Text = .Fields("VL_RENDA_FAMILIAR").Value
            If Not IsDBNull(.Fields("NR_DDD_RESIDENCIAL").Value) Then txt_NrDDD_Residencia.Text = .Fields("NR_DDD_RESIDENCIAL").Value
            If Not IsDBNull(.Fields("NR_TELEFONE_RESIDENCIAL").Value) Then txt_Telefone_Residencia.Text = .Fields("NR_TELEFONE_RESIDENCIAL").Value
            If Not IsDBNull(.Fields("DS_CONTATO_FONE").Value) Then txt_Pessoa_Contato.Text = .Fields("DS_CONTATO_FONE").Value
            If Not IsDBNull(.Fields("DS_EMPREGO_ANTERIOR").Value) Then txt_Emprego_Anterior.Text = .Fields("DS_EMPREGO_ANTERIOR").Value
            If Not IsDBNull(.Fields("DS_TEMPO_RESIDENCIA").Value) Then txt_Tempo_Residencia.Text = .Fields("DS_TEMPO_RESIDENCIA").Value
            If Not IsDBNull(.Fields("DS_TIPO_RESIDENCIA").Value) Then txt_Tipo_Residencia.Text = .Fields("DS_TIPO_RESIDENCIA").Value
            If Not IsDBNull(.Fields("DS_COMPLEMENTO_ENDERECO_TRABALHO").Value) Then txt_Complemento_Trabalho.Text = .Fields("DS_COMPLEMENTO_ENDERECO_TRABALHO").Value
            If Not IsDBNull(.Fields("DS_BAIRRO_TRABALHO").Value) Then txt_Bairro_Trabalho.Text = .Fields("DS_BAIRRO_TRABALHO").Value
            If Not IsDBNull(.Fields("DS_ESTADO_CIVIL").Value) Then txt_Estado_Civil.Text = .Fields("DS_ESTADO_CIVIL").Value
            If Not IsDBNull(.Fields("NR_CEP_TRABALHO").Value) Then txt_CEP_Trabalho.Text = .Fields("NR_CEP_TRABALHO").Value
            If Not IsDBNull(.Fields("DS_RG_ORGAO_EMISSOR").Value) Then txt_RG_Orgao_Expedidor.Text = .Fields("DS_RG_ORGAO_EMISSOR").Value
            If Not IsDBNull(.Fields("DS_UF_RG").Value) Then txt_RG_UF.Text = .Fields("DS_UF_RG").Value

            ' ** eliminar limitação do controle, apenas para salvar erros SMS.
            If IsDate(.Fields("DT_EMISSAO_RG").Value) Then txt_RG_DtEmissao.Text = .Fields("DT_EMISSAO_RG").Value
            If IsDate(.Fields("DT_ADMISSAO").Value) Then txt_DtAdmissao.Text = .Fields("DT_ADMISSAO").Value
            If IsDate(.Fields("DT_ABERTURA").Value) Then txt_DtAbertura.Text = .Fields("DT_ABERTURA").Value
            If IsNumeric(.Fields("VL_OUTRAS_RENDAS").Value) Then txt_VlOutras_Rendas.Text = .Fields("VL_OUTRAS_RENDAS").Value
            If IsNumeric(.Fields("VL_ALUGUEL").Value) Then txt_VlAluguel.Text = .Fields("VL_ALUGUEL").Value
            If IsNumeric(.Fields("VL_PARCELA_FINANCIAMENTO_RESIDENCIA").Value) Then txt_VlFinanciamento.Text = .Fields("VL_PARCELA_FINANCIAMENTO_RESIDENCIA").Value
            ' X_ENVIAR_SPC has no guard, like the other flags. A null here ends the fill at this
            ' line, and none of the spouse fields after it are loaded.
            cmb_Enviar_SPC.SelectedIndex = Convert.ToInt32(.Fields("X_ENVIAR_SPC").Value)

            If IsNumeric(.Fields("CD_CIDADE_TRABALHO_CONJUGE").Value) Then txt_Cidade_Trabalho_Conjuge.Text = .Fields("CD_CIDADE_TRABALHO_CONJUGE").Value
            If IsNumeric(.Fields("VL_SALARIO_CONJUGE").Value) Then txt_VlSalario_Conjuge.Text = .Fields("VL_SALARIO_CONJUGE").Value
            If IsNumeric(.Fields("PR_DESCONTO_FINANCEIRO").Value) Then txt_PrDesconto_Financeiro.Text = .Fields("PR_DESCONTO_FINANCEIRO").Value 'Dados Adicionais do Boleto
            If Not IsDBNull(.Fields("DS_CONJUGUE").Value) Then txt_Conjuge.Text = .Fields("DS_CONJUGUE").Value
            If Not IsDBNull(.Fields("DS_PROFISSAO_CONJUGE").Value) Then txt_Profissao_Conjuge.Text = .Fields("DS_PROFISSAO_CONJUGE").Value
            If Not IsDBNull(.Fields("DS_EMPRESA_CONJUGE").Value) Then txt_Empresa_Conjuge.Text = .Fields("DS_EMPRESA_CONJUGE").Value
            If Not IsDBNull(.Fields("NR_CEP_TRABALHO_CONJUGE").Value) Then txt_CEP_Trabalho_Conjuge.Text = .Fields("NR_CEP_TRABALHO_CONJUGE").Value
            If Not IsDBNull(.Fields("DS_ENDERECO_TRABALHO_CONJUGE").Value) Then txt_Endereco_Trabalho_Conjuge.Text = .Fields("DS_ENDERECO_TRABALHO_CONJUGE").Value
            If Not IsDBNull(.Fields("DS_COMPLEMENTO_TRABALHO_CONJUGE").Value) Then txt_Complemento_Trabalho_Conjuge.Text = .Fields("DS_COMPLEMENTO_TRABALHO_CONJUGE").Value
            If Not IsDBNull(.Fields("DS_BAIRRO_TRABALHO_CONJUGE").Value) Then txt_Bairro_Trabalho_Conjuge.Text = .Fields("DS_BAIRRO_TRABALHO_CONJUGE").Value
            If Not IsDBNull(.Fields("NR_DDD_EMPRESA_CONJUGE").Value) Then txt_NrDDD_Trabalho_Conjuge.Text = .Fields("NR_DDD_EMPRESA_CONJUGE").Value
            If Not IsDBNull(.Fields("NR_TELEFONE_EMPRESA_CONJUGE").Value) Then txt_Telefone_Trabalho_Conjuge.Text = .Fields("NR_TELEFONE_EMPRESA_CONJUGE").Value
            If Not IsDBNull(.Fields("DS_EMAIL_CONJUGE").Value) Then txt_Email_Conjuge.Text = .Fields("DS_EMAIL_CONJUGE").Value
            If Not IsDBNull(.Fields("NR_RG_CONJUGE").Value) Then txt_RG_Conjuge.Text = .Fields("NR_RG_CONJUGE").Value
            If Not IsDBNull(.Fields("NR_CPF_CONJUGE").Value) Then txt_CPF_Conjuge.Text = .Fields("NR_CPF_CONJUGE").Value
            If IsDate(.Fields("DT_NASCIMENTO_CONJUGE").Value) Then txt_DtNascimento_Conjuge.Text = .Fields("DT_NASCIMENTO_CONJUGE").Value
            ' ** eliminar limitação do controle, apenas para salvar erros SMS.
            If IsDate(.Fields("DT_ADMISSAO_CONJUGE").Value) Then txt_DtAdmissao_Conjuge.Text = .Fields("DT_ADMISSAO_CONJUGE").Value

            ' These flags use the same 0/1-to-index mapping and fail the same way on null or
            ' out-of-range values as the earlier flag combos.
            cmb_Enviar_Danfe_PDF.SelectedIndex = Convert.ToInt32(.Fields("X_ENVIAR_DANFE_PDF").Value)
            cmb_Enviar_Boleto_PDF.SelectedIndex = Convert.ToInt32(.Fields("X_ENVIAR_BOLETO_PDF").Value)
            cmb_IsentoPISCOFINS.SelectedIndex = Convert.ToInt32(.Fields("X_ISENTO_PIS_COFINS").Value)
            cmb_IsentoICMS.SelectedIndex = Convert.ToInt32(.Fields("X_ISENTO_ICMS").Value)

            cmb_Desconta_RetencaoNF.SelectedIndex = Convert.ToInt32(.Fields("X_DESCONTA_RETENCAO_TOTAL_NF").Value)
            cmb_Exibir_Historico_Movimentacao.SelectedIndex = Convert.ToInt32(.Fields("X_EXIBIR_HISTORICO_MOVIMENTACAO").Value)
         End With

         ' Each of the four lookups runs only when its code textbox holds numeric text, which also
         ' keeps non-numeric text out of the joined SQL. That text may come from the row just
         ' loaded or, if the column was null, from whatever the box held before.
         If IsNumeric(txt_Vendedor.Text) = True Then

            prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Buscando Vendedor."
            Application.DoEvents()

            ' Each lookup opens a fresh local recordset, so TbClientes stays on the customer row
            ' for the label pass.
            Dim TbEntidades As New ADODB.Recordset

            With TbEntidades
               Dim Sql As String

               .ActiveConnection = ConexaoBd.CnBanco
               ' 3 is ADO's adUseClient. A client-side cursor fetches the rows locally, which
               ' gives RecordCount a real count for the test below.
               .CursorLocation = 3

               ' With txt_Vendedor = "15", the query ends "WHERE (CD_ENTIDADE = 15)".
               Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Vendedor.Text & ")"

               ' The query is opened through Abrir_RecordSet, which receives this method's name
               ' and the form's name along with the recordset and the SQL.
               Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbEntidades, Sql)
               Sql = String.Empty

               ' When no entity has that code, lbl_Vendedor is left unchanged rather than cleared.
               If .RecordCount > 0 Then
                  lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
               End If

               ' The recordset is closed and released before the next block declares its own
               ' TbEntidades in a new scope.
               .Close()
            End With

            TbEntidades = Nothing
         End If
         ' This lookup follows the seller pattern, keyed on the indicating-seller code and filling
         ' lbl_Vendedor_Indicador_Venda only when a row is found.
         If IsNumeric(txt_Vendedor_Indicador_Venda.Text) = True Then

            prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Buscando Vendedor Indicador."
            Application.DoEvents()

            Dim TbEntidades As New ADODB.Recordset

            With TbEntidades
               Dim Sql As String

               .ActiveConnection = ConexaoBd.CnBanco
               .CursorLocation = 3

               Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Vendedor_Indicador_Venda.Text & ")"

               Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbEntidades, Sql)
               Sql = String.Empty

               If .RecordCount > 0 Then
                  lbl_Vendedor_Indicador_Venda.Text = .Fields("DS_ENTIDADE").Value
               End If

               .Close()
            End With

            TbEntidades = Nothing
         End If
         ' This lookup follows the same pattern for the carrier code and writes only
         ' lbl_Transportador.
         If IsNumeric(txt_Transportador.Text) = True Then

            prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Buscando Transportador."
            Application.DoEvents()

            Dim TbEntidades As New ADODB.Recordset

            With TbEntidades
               Dim Sql As String

               .ActiveConnection = ConexaoBd.CnBanco
               .CursorLocation = 3

               Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Transportador.Text & ")"

               Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbEntidades, Sql)
               Sql = String.Empty

               If .RecordCount > 0 Then
                  lbl_Transportador.Text = .Fields("DS_ENTIDADE").Value
               End If

               .Close()
            End With

            TbEntidades = Nothing
         End If
         ' This is the last lookup, for the agreement-company code; it writes lbl_Empresa_Convenio
         ' only on a match.
         If IsNumeric(txt_Empresa_Convenio.Text) = True Then

            prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Buscando Empresa Convênio."
            Application.DoEvents()

            Dim TbEntidades As New ADODB.Recordset

            With TbEntidades
               Dim Sql As String

               .ActiveConnection = ConexaoBd.CnBanco
               .CursorLocation = 3

               Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Empresa_Convenio.Text & ")"

               Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbEntidades, Sql)
               Sql = String.Empty

               If .RecordCount > 0 Then
                  lbl_Empresa_Convenio.Text = .Fields("DS_ENTIDADE").Value
               End If

               .Close()
            End With

            TbEntidades = Nothing
         End If

         prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
         Application.DoEvents()

         ' Back on TbClientes, which is still open on the same row. The description columns come
         ' from the SEL_CLIENTES result itself, so these labels need no further queries.
         With TbClientes
            If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
            If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
            ' City and state are joined with a slash: DS_CIDADE "Campinas" and DS_UF "SP" show
            ' "Campinas/SP". Only DS_CIDADE is checked for null before the join.
            If Not IsDBNull(.Fields("DS_CIDADE").Value) Then lbl_Cidade.Text = .Fields("DS_CIDADE").Value & "/" & .Fields("DS_UF").Value
            If Not IsDBNull(.Fields("DS_REGIAO").Value) Then lbl_Regiao.Text = .Fields("DS_REGIAO").Value
            If Not IsDBNull(.Fields("DS_CARTEIRA").Value) Then lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
            If Not IsDBNull(.Fields("DS_FORMA_PAGAMENTO").Value) Then lbl_Forma_Pagamento.Text = .Fields("DS_FORMA_PAGAMENTO").Value
            If Not IsDBNull(.Fields("DS_TABELA_PRECO").Value) Then lbl_Tabela_Preco.Text = .Fields("DS_TABELA_PRECO").Value
            If Not IsDBNull(.Fields("DS_ORIGEM").Value) Then lbl_Origem.Text = .Fields("DS_ORIGEM").Value
            If Not IsDBNull(.Fields("DS_ATIVIDADE_FEDERAL").Value) Then lbl_Atividade.Text = .Fields("DS_ATIVIDADE_FEDERAL").Value
            If Not IsDBNull(.Fields("DS_CIDADE_COBRANCA").Value) Then lbl_Cidade_Cobranca.Text = .Fields("DS_CIDADE_COBRANCA").Value
            If Not IsDBNull(.Fields("DS_CIDADE_ENTREGA").Value) Then lbl_Cidade_Entrega.Text = .Fields("DS_CIDADE_ENTREGA").Value
            If Not IsDBNull(.Fields("DS_TIPO").Value) Then lbl_Tipo.Text = .Fields("DS_TIPO").Value
            If Not IsDBNull(.Fields("DS_CLASSIFICACAO").Value) Then lbl_Classificacao.Text = .Fields("DS_CLASSIFICACAO").Value
            If Not IsDBNull(.Fields("DS_FRETE").Value) Then lbl_Frete.Text = .Fields("DS_FRETE").Value
            If Not IsDBNull(.Fields("DS_MOEDA").Value) Then lbl_Moeda.Text = .Fields("DS_MOEDA").Value
            If Not IsDBNull(.Fields("DS_GRUPO").Value) Then lbl_Grupo.Text = .Fields("DS_GRUPO").Value
            If Not IsDBNull(.Fields("DS_CIDADE_TRABALHO").Value) Then lbl_Cidade_Trabalho.Text = .Fields("DS_CIDADE_TRABALHO").Value
            If Not IsDBNull(.Fields("DS_CIDADE_TRABALHO_CONJUGE").Value) Then lbl_Cidade_Trabalho_Conjuge.Text = .Fields("DS_CIDADE_TRABALHO_CONJUGE").Value
            ' *** pega estado da cidade principal ***
            If Not IsDBNull(.Fields("DS_UF").Value) Then Ds_UF = .Fields("DS_UF").Value
            If Not IsDBNull(.Fields("DS_CONVENIO").Value) Then lbl_Convenio.Text = .Fields("DS_CONVENIO").Value

         End With

         ' ActiveControl is Nothing when no control on the form has focus, and txt_DescCampo then
         ' keeps its old value. Otherwise it takes the focused control's text after every field
         ' has been filled, so that text belongs to the loaded record.
         If Me.ActiveControl IsNot Nothing Then

            txt_DescCampo = Me.ActiveControl.Text

         End If

         ' This is the same Controla_Botoes(4) call as on the not-found path, so both outcomes end
         ' with the same button-state request.
         Controla_Botoes(4)

         ' "Pronto." is set only on success. Neither the not-found return nor the Catch block sets
         ' the status text in this method.
         prj_PDV.frm_Principal.st_Status.Text = "Pronto."

      Catch ex As Exception
         ' GetCurrentMethod.Name gives "Localizar", so Trata_Erros receives the exception text
         ' with the method name on a new line. Controls filled before the failure keep their new
         ' values.
         Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
      End Try
   End Sub

End Class
