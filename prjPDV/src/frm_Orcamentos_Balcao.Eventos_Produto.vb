Imports System.ComponentModel
Imports ADODB
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Bibliotecas
Imports prj_PDV.Calculos_Financeiros
Imports prj_PDV.Integracao_PAF
Imports Mivorio.TEF
Imports Mivorio.ViaCep
Imports Mivorio.Empresarial.Negocios
Imports System.Reflection
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports nMivorio.Tools.Lib
Imports nMivorio.Tools.Rpt
Imports Mivorio.SuporteOnline.Lib
Partial Public Class frm_Orcamentos_Balcao
    Private Sub txt_Produto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Produto.Validating
        Dim rsProduto As ADODB.Recordset = Nothing
        Try
            Dim Cmd As String

            If txt_Produto.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            '*** Verifica se O Cliente Já Foi Informado Caso Contrário Cancela O Produto. ***
            If txt_Cliente.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                txt_Produto.Text = ""
                lbl_Produto.Text = ""
                Exit Sub
            End If

            '*** Limpa O Campo Do Motivo Da Alteração Do Preço De Venda E Chama A Rotina Que Formata Os Campos Da Grid De Itens. ***
            txt_Motivo_VlUnitario.Text = ""

            txt_Motivo_VlUnitario.Visible = False
            lab_Motivo_VlUnitario.Visible = False
            lbl_Tabela_Preco.Text = ""
            label39.Text = ""
            Cod_Tabela_Preco_Validar = ""
            txt_PrDesconto_Item.Text = 0
            txt_VlDesconto_Item.Text = 0
            Call Formata_Campos()

            '*** Se O Codigo Do Produto For Numerico Realiza a Consulta No Banco, Caso Contrário Exibe A Tela De Pesquisa De Materiais. ***
            If IsNumeric(txt_Produto.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produto."
                Application.DoEvents()

                rsProduto = New ADODB.Recordset
                Cmd = ""

                With rsProduto
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Cmd = "SELECT CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, X_SERVICO, DS_ABREVIATURA, AL_IPI, NR_INDICE_CALCULO_QUANTIDADE_PESO, " + _
                        "VL_MINIMO_VENDA, VL_VENDA, VL_VENDA_DOIS, VL_CUSTO_GERENCIAL, NR_PERCENTUAL_RED_ICMS, NR_PERCENTUAL_COMISSAO, NR_CERTIFICADO, DS_UF_CERTIFICADO, X_CONTROLADO, " + _
                        "X_LEMBRETE_VENDA_OBS, DS_OBS, DS_OBSNF, X_CALCULA_METRO_QUADRADO, X_CALCULA_METRO_CUBICO, X_CALCULA_METRO_LINEAR, " + _
                        "NR_LARGURA_MINIMA, NR_ALTURA_MINIMA, NR_METRO_QUADRADO_MINIMO " + _
                        "FROM DBO.SEL_MATERIAIS " + _
                        "WHERE (CD_MATERIAL = ? OR CD_CODBARRA = ? OR CD_IDENTIFICACAO = ?) " + _
                        "AND (CD_TIPO_ITEM <> '07') AND (X_ATIVO = 1) " + _
                        "AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
                Do
                    Try
                        rsProduto.Open(Get_Comando_Produto(Cmd, txt_Produto.Text), , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch ex_Bd As Exception
                        If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, ex_Bd.Message & vbNewLine & "Comando: " & Cmd) Then
                            Exit Do
                        End If
                    End Try
                Loop
                Cmd = String.Empty

                '*** Assumido O Tratamento De Produtos Com Códigos Vinculados Por Código De Identificação ***
                If X_Pesquisa_Cod_Identificacao_Vinculado = True AndAlso rsProduto.RecordCount = 0 Then
                    If rsProduto.State = 1 Then rsProduto.Close()
                    rsProduto = New ADODB.Recordset
                    rsProduto.CursorLocation = CursorLocationEnum.adUseClient

                    Cmd = "SELECT CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, X_SERVICO, DS_ABREVIATURA, AL_IPI, NR_INDICE_CALCULO_QUANTIDADE_PESO, " + _
                        "VL_MINIMO_VENDA, VL_VENDA, VL_VENDA_DOIS, VL_CUSTO_GERENCIAL, NR_PERCENTUAL_RED_ICMS, NR_PERCENTUAL_COMISSAO, NR_CERTIFICADO, DS_UF_CERTIFICADO, X_CONTROLADO, " + _
                        "X_LEMBRETE_VENDA_OBS, DS_OBS, DS_OBSNF, X_CALCULA_METRO_QUADRADO, X_CALCULA_METRO_CUBICO, X_CALCULA_METRO_LINEAR, " + _
                        "NR_LARGURA_MINIMA, NR_ALTURA_MINIMA, NR_METRO_QUADRADO_MINIMO " + _
                        "FROM DBO.SEL_MATERIAIS " + _
                        "WHERE (CD_MATERIAL = ? OR CD_CODBARRA = ? OR CD_IDENTIFICACAO = ?" + Get_Materiais_Codigo_Identificacao(txt_Produto.Text, False, "") + ") " + _
                        "AND (CD_TIPO_ITEM <> '07') AND (X_ATIVO = 1) " + _
                        "AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
                    Do
                        Try
                            rsProduto.Open(Get_Comando_Produto(Cmd, txt_Produto.Text), , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            Exit Do
                        Catch ex_Bd As Exception
                            If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, ex_Bd.Message & vbNewLine & "Comando: " & Cmd) Then
                                Exit Do
                            End If
                        End Try
                    Loop
                    Cmd = String.Empty
                End If

                '*** Verifica Somente Se O Produto Existe Na Tabela Materiais Pois Pode Ter Sido Digitado Um Produto Inexistente. ***
                If rsProduto.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Nenhum Produto com este Código.")
                    e.Cancel = True
                Else
                    '*** Chama A Rotina Que Busca Se O Material Autorizado Para A Carteira Selecionada. ***
                    If Get_Produto_Autorizado(txt_Cliente.Text, txt_Produto.Text, txt_Produto, Me) = False Then
                        rsProduto.Close()
                        rsProduto = Nothing
                        Exit Sub
                    End If

                    '*** Bloqueia O Campo Código Da Embalagem Caso Seja Um Serviço. ***
                    If Usa_Tipo_Embalagem = 1 Then
                        If rsProduto.Fields("X_SERVICO").Value = True Then
                            txt_Tipo_Embalagem.Enabled = False
                            lbl_Tipo_Embalagem.Enabled = False
                            btn_Tipo_Embalagem.Enabled = False
                            lab_Tipo_Embalagem.Enabled = False
                        Else
                            txt_Tipo_Embalagem.Enabled = True
                            lbl_Tipo_Embalagem.Enabled = True
                            btn_Tipo_Embalagem.Enabled = True
                            lab_Tipo_Embalagem.Enabled = True
                        End If
                    End If


                    '*** Chama Rotina Que Verifica Se O Produto Está Cadastrado Para Usar Somente Pelos Cliente Nele Especificados. ***
                    If Get_Entidade_Especifica(rsProduto.Fields("CD_MATERIAL").Value, txt_Cliente.Text) = False Then
                        txt_Produto.Text = ""
                        lbl_Produto.Text = ""
                        rsProduto.Close()
                        rsProduto = Nothing
                        Exit Sub
                    End If

                    '*** Joga Na Variavel Nr_Indice_Calculo_Peso_Produto O Indice Do Calculo Do Peso. ***
                    Nr_Indice_Calculo_Peso_Produto = CDbl(rsProduto.Fields("NR_INDICE_CALCULO_QUANTIDADE_PESO").Value)

                    '*** Verifica O Campo Lembrete De Venda. ***
                    If rsProduto.Fields("X_LEMBRETE_VENDA_OBS").Value = True Then
                        If IsDBNull(rsProduto.Fields("DS_OBS").Value) = False Then
                            MsgBox(rsProduto.Fields("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)
                        End If
                    End If

                    txt_Produto.Text = rsProduto.Fields("CD_MATERIAL").Value
                    lbl_Produto.Text = rsProduto.Fields("DS_MATERIAL_NF").Value
                    lbl_Unidade.Text = rsProduto.Fields("DS_ABREVIATURA").Value

                    '*** Na Primeira Validação Executada Por Ocasião Da Saída Do Campo Joga 1 Para O Indice Da Tabela 1. ***
                    If Get_Valor_Venda_Carteira(2) = 2 Then
                        txt_VlUnitario.Text = rsProduto.Fields("VL_VENDA_DOIS").Value
                    Else
                        txt_VlUnitario.Text = rsProduto.Fields("VL_VENDA").Value
                    End If

                    If CDbl(rsProduto.Fields("NR_PERCENTUAL_COMISSAO").Value) > 0 Then
                        txt_PrComissao.Text = rsProduto.Fields("NR_PERCENTUAL_COMISSAO").Value
                    End If

                    '*** Joga Nas Variáveis A Largura, Altura e Metro Quadrado Mínimos Para Se Ter Como Conferir No Caso De Calculo. ***
                    Nr_Largura_Minima_Produto = rsProduto.Fields("NR_LARGURA_MINIMA").Value
                    Nr_Altura_Minima_Produto = rsProduto.Fields("NR_ALTURA_MINIMA").Value
                    Nr_Metro_Quadrado_Minimo_Produto = rsProduto.Fields("NR_METRO_QUADRADO_MINIMO").Value

                    '*** Verifica Se Existe Alguma Condição Especial Para O Produto. ***
                    Call Get_Condicao_Especial(False)

                    X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)
                    txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, txt_FrPagto.Text, txt_DtEmissao.Text)

                    '*** Busca A Tabela De Preço Padrão Para O Produto. ***
                    Call Get_Tabela_Preco()
                    If IsNumeric(txt_Tabela_Preco.Text) = True Then
                        txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, txt_Tabela_Preco.Text, txt_FrPagto.Text, txt_DtEmissao.Text, "", txt_Carteira.Text, "")
                    End If

                    '*** Chama A Rotina Que Colocará O Valor Unitário Pelo Seu Custo Médio. ***
                    If X_Preco_Venda_Custo_Medio = True Then
                        '*** Busca Na Primeira Empresa Com Estoque Disponível ***
                        txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, Variaveis.Codigo_Filial)
                    End If

                    '*** Rotina que verifica se existe promoção para o item ***
                    txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, txt_FrPagto.Text, txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)

                    '*** Calcula O Preço De Venda Para A Forma De Pagamento Selecionada. ***
                    Call Calcula_Venda_Indice_FrPagto(Me, txt_VlUnitario.Text, Pr_Indice_Forma_Pagamento, Nr_Metodo_Calculo_Indice_Forma_Pagamento, txt_NrQuantidade.Text, txt_VlDesconto_Item.Text, txt_PrDesconto_Item.Text)

                    '*** Bloqueia o campo Comissão do vendedor por produto e sugere o valor da porcentagem de comissão registrada no produto caso este seja um serviço. ***
                    If rsProduto.Fields("X_SERVICO").Value = True Then
                        txt_PrComissao.Text = Get_Comissao_Vendedor_Produto_Servico(txt_Vendedor.Text, txt_PrComissao.Text, True)
                    Else
                        txt_PrComissao.Text = Get_Comissao_Vendedor_Produto_Servico(txt_Vendedor.Text, txt_PrComissao.Text, False)
                    End If

                    '*** Mostra Informações De Valor Mínimo De Venda E Estoque Atual. ***
                    frm_Principal.st_Status.Text = "Aguarde... Buscando Valor de Venda Mínimo."
                    Application.DoEvents()
                    Dim Valor_Venda_Minimo As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", "VL_MINIMO_VENDA", "TBL_MATERIAIS", "(CD_MATERIAL = " + txt_Produto.Text + " OR CD_CODBARRA = '" + txt_Produto.Text + "')", "", "", False)

                    frm_Principal.st_Status.Text = "Aguarde... Buscando Estoque Disponível."
                    Application.DoEvents()
                    Dim Quantidade_Disponivel As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", "NR_ESTOQUE_DISPONIVEL", "SEL_MATERIAIS_ESTOQUE", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial & " AND (CD_MATERIAL = " + txt_Produto.Text + " OR CD_CODBARRA = '" + txt_Produto.Text + "')", "", "", False)
                    If Quantidade_Disponivel = "" Then Quantidade_Disponivel = "0"

                    lbl_Estoque.Text = "Vl. Mín. Venda: " + Format(CDbl(Valor_Venda_Minimo), "#,#####0.00000") + " " + "Estoq. Atual: " + Format(CDbl(Quantidade_Disponivel), "Standard")

                    '*** Sugere a Observação de Nota Fiscal Caso o Mesmo possua *** 06/02/2013 - 18:04
                    If X_Sugerir_OBS_NF = True AndAlso IsDBNull(rsProduto.Fields("DS_OBSNF").Value) = False AndAlso Trim(rsProduto.Fields("DS_OBSNF").Value) <> "" Then
                        txt_OBS_Item.Text = rsProduto.Fields("DS_OBSNF").Value
                    End If

                    Variaveis.txt_DescCampo = txt_VlUnitario.Text


                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
                    Call Formata_Campos()

                    '*** Filtra a Carteira de Cobrança e a Forma de Pagamento com relação as autorizadas para o Material *** 28/02/2013 - 14:09
                    Call Get_Carteira_Autorizada_Material(txt_Produto, txt_Carteira.Text)
                    Call Get_Forma_Pagamento_Autorizada_Material(txt_Produto, txt_FrPagto.Text)

                End If

                rsProduto.Close()
                rsProduto = Nothing
            Else
                '*** Caso O Produto Seja Texto Chama A Pesquisa De Produto. ***
                If txt_Produto.Text <> "" Then
                    frm_Nome = Me.Name

                    If X_Gravar_Item_Orcamento_Pesquisa = False Then
                        Call Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
                    Else
                        Call Centra_Pesquisa(frm_PesqMateriais_Gravar_Itens, "frm_Materiais")

                        If txt_Produto.Enabled = True Then txt_Produto.Focus()
                        txt_Produto.Text = ""
                        Call Carrega_Grid_Itens()
                        Call Carrega_Totais_NF()
                        Exit Sub
                    End If

                    If IsNumeric(txt_Produto.Text) = False Then
                        txt_Produto.Text = ""
                        lbl_Produto.Text = ""
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
                    Else
                        '*** Chama A Rotina Que Busca Se O Material Autorizado Para A Carteira Selecionada. ***
                        If Get_Produto_Autorizado(txt_Cliente.Text, txt_Produto.Text, txt_Produto, Me) = False Then
                            Exit Sub
                        End If

                        '*** Filtra a Carteira de Cobrança e a Forma de Pagamento com relação as autorizadas para o Material *** 28/02/2013 - 14:09
                        Call Get_Carteira_Autorizada_Material(txt_Produto, txt_Carteira.Text)
                        Call Get_Forma_Pagamento_Autorizada_Material(txt_Produto, txt_FrPagto.Text)


                        '*** Caso Já Exista Um Registro Filtrado, Caso Contrário Dá Um Retorno. ***
                        If IsNumeric(lbl_Cod.Text) = False Then
                            '*** Chama A Rotina Que Grava Dados No Banco. ***
                            Call Gravar(0)
                            '*** Caso Já Exista Um Registro Filtrado, Caso Contrário Dá Um Retorno. ***
                            If IsNumeric(lbl_Cod.Text) = False Then
                                Exit Sub
                            End If
                        End If

                        '*** Verifica Se Existe Alguma Condição Especial Para O Produto. ***
                        Call Get_Condicao_Especial(False)

                        X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)
                        txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, txt_FrPagto.Text, txt_DtEmissao.Text)

                        '*** Busca A Tabela De Preço Padrão Para O Produto. ***
                        Call Get_Tabela_Preco()

                        If IsNumeric(txt_Tabela_Preco.Text) = True Then
                            txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, txt_Tabela_Preco.Text, txt_FrPagto.Text, txt_DtEmissao.Text, "", txt_Carteira.Text, "")
                        End If

                        '*** Rotina que verifica se existe promoção para o item ***
                        txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, txt_FrPagto.Text, txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)

                        txt_PrComissao.Text = Get_Comissao_Vendedor_Produto_Servico(txt_Vendedor.Text, txt_PrComissao.Text, False)

                        '*** Calcula O Preço De Venda Para A Forma De Pagamento Selecionada. ***
                        Call Calcula_Venda_Indice_FrPagto(Me, txt_VlUnitario.Text, Pr_Indice_Forma_Pagamento, Nr_Metodo_Calculo_Indice_Forma_Pagamento, txt_NrQuantidade.Text, txt_VlDesconto_Item.Text, txt_PrDesconto_Item.Text)

                        '*** Joga Para A Variável o Preço De Venda Para Verificar Se Houve Alterações No Precço E Motivo. ***
                        Variaveis.txt_DescCampo = txt_VlUnitario.Text

                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                    End If
                Else
                    lbl_Produto.Text = ""
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
                End If
            End If

        Catch Ex As Exception
            If rsProduto IsNot Nothing AndAlso rsProduto.State = 1 Then rsProduto.Close()
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Function Get_Comando_Produto(ByVal Sql As String, ByVal Codigo As String) As ADODB.Command
        Dim Comando As New ADODB.Command
        Comando.ActiveConnection = ConexaoBd.CnBanco
        Comando.CommandType = CommandTypeEnum.adCmdText
        Comando.CommandText = Sql
        Comando.Parameters.Append(Comando.CreateParameter("CD_MATERIAL", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, 0, CDbl(Codigo)))
        Comando.Parameters.Append(Comando.CreateParameter("CD_CODBARRA", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(Codigo.Length, 1), Codigo))
        Comando.Parameters.Append(Comando.CreateParameter("CD_IDENTIFICACAO", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(Codigo.Length, 1), Codigo))
        Return Comando
    End Function

    Private Sub btn_Produto_Click(sender As Object, e As EventArgs) Handles btn_Produto.Click
        Try
            '*** Verifica se O Cliente Já Foi Informado Caso Contrário Cancela O Produto. ***
            If txt_Cliente.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                txt_Produto.Text = ""
                lbl_Produto.Text = ""
                Exit Sub
            End If

            '*** Caso Já Exista Um Registro Filtrado, Caso Contrário Dá Um Retorno. ***
            If IsNumeric(lbl_Cod.Text) = False Then
                '*** Chama A Rotina Que Grava Dados No Banco. ***
                Call Gravar(0)
                '*** Caso Já Exista Um Registro Filtrado, Caso Contrário Dá Um Retorno. ***
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            End If

            lbl_Tabela_Preco.Text = ""
            label39.Text = ""
            Cod_Tabela_Preco_Validar = ""

            frm_Nome = Me.Name
            If X_Gravar_Item_Orcamento_Pesquisa = False Then
                Call Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
            Else
                Call Centra_Pesquisa(frm_PesqMateriais_Gravar_Itens, "frm_Materiais")

                If txt_Produto.Enabled = True Then txt_Produto.Focus()
                txt_Produto.Text = ""
                Call Carrega_Grid_Itens()
                Call Carrega_Totais_NF()
                Exit Sub
            End If

            '*** Chama A Rotina Que Busca Se O Material Autorizado Para A Carteira Selecionada. ***
            If Get_Produto_Autorizado(txt_Cliente.Text, txt_Produto.Text, txt_Produto, Me) = False Then
                Exit Sub
            End If

            '*** Filtra a Carteira de Cobrança e a Forma de Pagamento com relação as autorizadas para o Material *** 28/02/2013 - 14:09
            Call Get_Carteira_Autorizada_Material(txt_Produto, txt_Carteira.Text)
            Call Get_Forma_Pagamento_Autorizada_Material(txt_Produto, txt_FrPagto.Text)


            '*** Verifica Se Existe Alguma Condição Especial Para O Produto. ***
            Call Get_Condicao_Especial(False)

            X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)
            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, txt_FrPagto.Text, txt_DtEmissao.Text)

            '*** Busca A Tabela De Preço Padrão Para O Produto. ***
            Call Get_Tabela_Preco()

            If IsNumeric(txt_Tabela_Preco.Text) = True Then
                txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, txt_Tabela_Preco.Text, txt_FrPagto.Text, txt_DtEmissao.Text, "", txt_Carteira.Text, "")
            End If

            '*** Chama A Rotina Que Colocará O Valor Unitário Pelo Seu Custo Médio. ***
            If X_Preco_Venda_Custo_Medio = True Then
                '*** Busca Na Primeira Empresa Com Estoque Disponível ***
                txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, Variaveis.Codigo_Filial)
            End If

            '*** Rotina que verifica se existe promoção para o item ***
            txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, txt_FrPagto.Text, txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)

            txt_PrComissao.Text = Get_Comissao_Vendedor_Produto_Servico(txt_Vendedor.Text, txt_PrComissao.Text, False)

            '*** Calcula O Preço De Venda Para A Forma De Pagamento Selecionada. ***
            Call Calcula_Venda_Indice_FrPagto(Me, txt_VlUnitario.Text, Pr_Indice_Forma_Pagamento, Nr_Metodo_Calculo_Indice_Forma_Pagamento, txt_NrQuantidade.Text, txt_VlDesconto_Item.Text, txt_PrDesconto_Item.Text)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Detalhamento_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv_Detalhamento.CellFormatting
        Try
            If dgv_Detalhamento.RowCount <= 0 OrElse e.RowIndex < 0 Then Exit Sub

            '*** Marca a linha do item se for de promoção ***
            If dgv_Detalhamento.Rows(e.RowIndex).Cells("X_PROMOCAO").Value = 1 Then
                Me.dgv_Detalhamento.Rows(e.RowIndex).DefaultCellStyle.BackColor = Cor_Promocao
            End If

            '*** Marca a linha do item cancelado ***
            If dgv_Detalhamento.Rows(e.RowIndex).Cells("X_ITEM_CANCELADO").Value = True Then
                dgv_Detalhamento.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.MistyRose
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
