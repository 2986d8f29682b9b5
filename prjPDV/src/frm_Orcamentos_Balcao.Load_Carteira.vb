' Opens and prepares the counter quotation screen, then validates the wallet code in its header.
' Load reads company, branch, user, order, quotation, billing and system settings into form-level
' flags and defaults. It also binds the header, totals and item recordsets to the shared
' connection, enables or disables buttons from user rights, and finishes by calling Novo(0) to
' start a blank entry. Shown runs after Load and closes the form when the current branch has no
' quotation setup, or opens a searched record when the form was launched from a registration
' screen. The wallet and payment-method handlers share the same focus hints, numeric-only
' keystroke filter and search-key shortcut.
Imports ADODB
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Negocios
Imports System.ComponentModel


Partial Public Class frm_Orcamentos_Balcao
  Inherits System.Windows.Forms.Form

#Region "Formulário"

  ''' <summary>
  ''' Runs after Load has already filled every setting, so a record opened here through Localizar
  ''' sees the defaults in place.
  ''' </summary>
  Private Sub frm_Orcamentos_Balcao_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    Try

      ' The status text is written and DoEvents is pumped so the message paints before the
      ' database count runs.
      frm_Principal.st_Status.Text = "Aguarde... Verificando Configurações Orçamentos."
      Application.DoEvents()

      '_____VERIFICAR CONFIGURAÇÃO ORÇAMENTO PARA A FILIAL ATUAL____

      If Funcoes.Busca_Count("TBL_CONFIGURACOES_ORCAMENTOS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial) <= 0 Then
        ' A zero or negative count means no quotation configuration row exists for this company
        ' and branch pair.
        MsgBox("Configuração dos Orçamentos não Configurado para a Filial Atual!" & vbNewLine &
                         "Verifique as Configurações [Menu / Faturamento / Orçamentos / Configurações].", MsgBoxStyle.Exclamation, My.Application.Info.Title)

        ' The form is disposed and the method exits at once, so none of the later steps run on a
        ' form that is being torn down.
        Me.Dispose()
        Exit Sub
      End If

      ' frm_Nome is a shared value set by the calling screen; only the "CHAMOU_CADASTRO" case
      ' changes the path here.
      Select Case frm_Nome

        Case "CHAMOU_CADASTRO"

          ' With a searched code above zero the record is loaded and the method exits, so the
          ' client focus and the hiding of tab_Principal below are skipped on that path.
          If Codigo_Pesquisado > 0 Then
            Localizar()
            Exit Sub
          End If

      End Select

      ' The client field takes focus only when enabled, because focusing a disabled control has no
      ' effect.
      If txt_Cliente.Enabled = True Then txt_Cliente.Focus()

      tab_Principal.Visible = False

    Catch ex As Exception

      Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)

    End Try

  End Sub

  ''' <summary>
  ''' Every setting read here is stored in form-level fields that later handlers read, so the order
  ''' matters: configuration first, button states next, and Novo(0) last once all defaults are
  ''' known.
  ''' </summary>
  Private Sub frm_Orcamentos_Balcao_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    Dim Objeto_TabOrder As New nMivorio.TabOrder.TabOrderManager(Me)
    Dim Tipo_TabOrder As nMivorio.TabOrder.TabOrderManager.TabScheme

    Try

      ' When the form is opened from the pending-quotations search, the main tab starts hidden;
      ' Shown also hides it later unless the Localizar path exits first.
      If Not String.IsNullOrEmpty(Called) And Called = "frm_Busca_Orcamentos_Pendentes" Then
        tab_Principal.Visible = False
      End If

      ' The tab order is rebuilt across the rows first, before permissions can disable any
      ' controls.
      Tipo_TabOrder = nMivorio.TabOrder.TabOrderManager.TabScheme.AcrossFirst
      Objeto_TabOrder.SetTabOrder(Tipo_TabOrder)

      Get_Permissao_Usuario(TbPermissoes, Me)
      Dicas_BarraMenu(Me, bar_Menu)

      '_____CONFIGURAÇÕES PADRÃO SISTEMA____

      frm_Principal.st_Status.Text = "Aguarde... Buscando Data Servidor."
      Application.DoEvents()

      ' The server date and time are fetched once and kept in Dt_Servidor, so later dates come
      ' from the server clock and not from the workstation.
      Dt_Servidor = (Funcoes.Busca_DataHora_Servidor(1))

      Carrega_Imagens()

      Carrega_Configuracoes_Formulario(Me)
      Carrega_Configuracoes_Empresa()
      Carrega_Configuracoes_Filial()
      Carrega_Configuracoes_Usuario()

      Cria_TxtFoco(Me)

      '___DEFINIR CURSOR____

      TbCabecalho.ActiveConnection = CnBanco
      ' The three recordsets use client-side cursors. ADO requires CursorLocation to be set before
      ' a recordset is opened, so these lines must stay ahead of any Open call.
      TbCabecalho.CursorLocation = CursorLocationEnum.adUseClient

      TbTotais.ActiveConnection = CnBanco
      TbTotais.CursorLocation = CursorLocationEnum.adUseClient

      TbItens.ActiveConnection = CnBanco
      TbItens.CursorLocation = CursorLocationEnum.adUseClient

      '____CONFIGURAÇÕES PEDIDOS_____

      Dim Tabela_Configuracao_Pedido_PDV As New DataSet
      ' The DataSet created on the line above is replaced by the returned one. Each block below
      ' reads only row 0 of table 0 and skips everything when that row is missing, leaving the
      ' fields at their previous values.
      Tabela_Configuracao_Pedido_PDV = Funcoes.Get_Configuracoes_Pedidos()

      If Tabela_Configuracao_Pedido_PDV.Tables.Count > 0 Then
        If Tabela_Configuracao_Pedido_PDV.Tables(0).Rows.Count > 0 Then
          ' CBool on the text accepts "True", "False" or a numeric string such as "1". A null
          ' column gives an empty string, which CBool rejects. That exception goes to the Catch
          ' and skips every later step, including Novo(0).
          X_Exibir_Dados_Estoque = CBool(Tabela_Configuracao_Pedido_PDV.Tables(0).Rows(0).Item("X_EXIBIR_DADOS_ESTOQUE").ToString)
          X_Ordem_Alfabetica = CBool(Tabela_Configuracao_Pedido_PDV.Tables(0).Rows(0).Item("X_GERAR_ITENS_ORDEM_ALFABETICA").ToString)
          X_Finaliza_Ordem_Producao = CBool(Tabela_Configuracao_Pedido_PDV.Tables(0).Rows(0).Item("X_FINALIZA_ORDEM_PRODUCAO_GERADA").ToString)
          X_Exportar_OBS_Ordem_Producao = CBool(Tabela_Configuracao_Pedido_PDV.Tables(0).Rows(0).Item("X_EXPORTAR_OBS_ORDEM_PRODUCAO").ToString)
        End If
      End If

      '____CONFIGURAÇÕES ORÇAMENTOS____

      Dim Tabela_Configuracao_Orcamento_PDV As New DataSet
      ' The quotation settings supply most defaults used by the entry screen: default status and
      ' situation, validity and tax text, default wallet, payment method and freight, and the
      ' validation switches.
      Tabela_Configuracao_Orcamento_PDV = Funcoes.Get_Configuracoes_Orcamentos()

      If Tabela_Configuracao_Orcamento_PDV.Tables.Count > 0 Then
        If Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows.Count > 0 Then

          X_Sugerir_OBS_NF = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_SUGERIR_OBS_NF_PRODUTO").ToString)
          X_Valida_Estoque = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_VALIDA_ESTOQUE").ToString)
          X_Valida_Estoque_Gerar_Pedido = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_VALIDAR_ESTOQUE_GERAR_PEDIDO").ToString)
          Cod_Status_Padrao = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("CD_STATUS_PADRAO").ToString
          Ds_Status_Padrao = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("DS_STATUS_PADRAO").ToString
          Cd_Situacao = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("CD_STATUS_SITUACAO").ToString
          Ds_Situacao = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("DS_STATUS_SITUACAO").ToString
          X_Obrigar_Situacao = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_OBRIGAR_INFORMAR_SITUACAO").ToString)
          X_OBS_Carteira_NF = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_OBS_CARTEIRA_NF").ToString)
          X_OBS_FrPagto_NF = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_OBS_FORMA_PAGAMENTO_NF").ToString)
          X_OBS_Vendedor_NF = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_OBS_VENDEDOR_NF").ToString)
          Ds_Validade_Padrao = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("DS_VALIDADE_PADRAO").ToString()
          Ds_Impostos_Padrao = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("DS_IMPOSTOS_PADRAO").ToString()
          X_Gravar_Item_Orcamento_Pesquisa = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_GRAVAR_ITENS_PESQUISA").ToString)
          ' CLng is used here and on the due-days field, so these two columns must hold whole
          ' numbers; a decimal text is rounded by CLng.
          Nr_Relatorio_Padrao = CLng(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("NR_RELATORIO_PADRAO").ToString)
          X_Validar_Carteira_Forma_Pagamento = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_VALIDAR_CARTEIRA_FORMA_PAGAMENTO").ToString)
          X_Atualizar_Valores_Tabela_Preco = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_ATUALIZAR_VALORES_TABELA_PRECO_ALTERAR_FR_PAGTO").ToString)
          Vl_Servicos_AVista_Orcamento = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("VL_SERVICOS_AVISTA").ToString

          X_Finalizar_Orcamento_Gerar_Pedido = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_FINALIZAR_ORCAMENTO_GERAR_PEDIDO").ToString)

          X_Validar_Vencimento = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_VALIDAR_VENCIMENTO").ToString)
          Nr_Dias_Validar_Vencimento = CLng(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("NR_DIAS_PADRAO_VENCIMENTO").ToString)
          X_Atualizar_Orcamento_Vencido = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_ATUALIZAR_VALORES_FATURAR_ORCAMENTO_VENCIDO").ToString)

          X_Validar_Vendas_APrazo_Orcamento = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_VALIDAR_VENDAS_APRAZO").ToString)
          X_Validar_Comissao_Tabela_Preco = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_VALIDAR_COMISSAO_TABELA_PRECO").ToString)
          X_Validar_Desconto_Vl_Minimo_Venda = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_VALIDAR_DESCONTO_VL_MINIMO_VENDA").ToString)
          X_Exportar_Obs_Item_Orcamento = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_EXPORTAR_OBS_ITEM").ToString)
          X_Gerar_Codigo_Nome_Obs_NF = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_GERAR_CODIGO_NOME_CLIENTE_OBS_NF").ToString)
          X_Status_Situacao_Faturamento_Limite_Orcamento = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_STATUS_SITUACAO_FATURAMENTO_LIMITE_CREDITO_DISPONIVEL").ToString)
          X_Atualiza_Valor_Unitario_Vencimento = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_ATUALIZA_VALOR_ORCAMENTO_VENCIMENTO").ToString)
          X_Faturamento_Rapido = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_FATURAMENTO_RAPIDO").ToString)
          X_Regra_OBS_Gerar_NF = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_ATUALIZA_REGRA_OBS_GERAR_NF").ToString)

          Cd_FrPagamento = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("CD_FORMA_PAGAMENTO").ToString()
          Cd_Carteira = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("CD_CARTEIRA").ToString()

          X_Utiliza_Custo_Digitado = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_UTILIZAR_VL_CUSTO_DIGITADO").ToString)
          X_Habilitar_Comissao = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_HABILITAR_COMISSAO").ToString)
          Vl_Frete = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("VL_FRETE").ToString
          X_Obrigatorio_Informar_Tipo_Orcamento = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_OBRIGATORIO_INFORMAR_TIPO_ORCAMENTO").ToString)
          X_Obrigar_Indicador_Venda = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_OBRIGAR_INDICADOR_VENDA").ToString)

          ' The default quotation type is taken only when its code is numeric; otherwise
          ' Cod_Tipo_Orcamento_Padrao and Ds_Tipo_Orcamento_Padrao keep their previous values.
          If IsNumeric(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("CD_TIPO_ORCAMENTO_PADRAO").ToString()) Then
            Cod_Tipo_Orcamento_Padrao = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("CD_TIPO_ORCAMENTO_PADRAO").ToString
            Ds_Tipo_Orcamento_Padrao = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("DS_TIPO_ORCAMENTO_PADRAO").ToString
            ' AndAlso keeps the "> 0" comparison from running on non-numeric text. For example,
            ' with VL_FRETE "10" and a type freight of "25", Vl_Frete becomes "25". With a type
            ' freight of "0", it stays "10".
            If IsNumeric(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("Vl_FRETE_TIPO_ORCAMENTO").ToString) AndAlso Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("Vl_FRETE_TIPO_ORCAMENTO").ToString > 0 Then
              Vl_Frete = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("Vl_FRETE_TIPO_ORCAMENTO").ToString
            End If
          End If

          X_Metodo_Calculo_Margem = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_METODO_CALCULO_MARGEM").ToString)
          Nr_Registro_Ultimas_Vendas = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("NR_REGISTROS_HISTORICO_ULTIMAS_VENDAS_ORCAMENTOS").ToString
          Cod_Frete_Padrao = Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("CD_FRETE").ToString
          X_Cancelar_Nota_Fiscal_Vinculada = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_CANCELAR_NOTA_FISCAL_VINCULADA").ToString)
          X_Exibir_Adiantamento_Cliente = CBool(Tabela_Configuracao_Orcamento_PDV.Tables(0).Rows(0).Item("X_EXIBIR_ADIANTAMENTO_CLIENTE").ToString)
        End If
      End If

      '___CONFIGURAÇÃO FATURAMENTO____

      Dim Tabela_Configuracao_Faturamento_PDV As New DataSet
      ' The billing settings provide the invoice species and brand text, the financial-discount
      ' deduction flag, and the number of days for the last-sale warning.
      Tabela_Configuracao_Faturamento_PDV = Funcoes.Get_Configuracoes_Faturamento()

      If Tabela_Configuracao_Faturamento_PDV.Tables.Count > 0 Then
        If Tabela_Configuracao_Faturamento_PDV.Tables(0).Rows.Count > 0 Then
          Ds_Especie_NFE = Tabela_Configuracao_Faturamento_PDV.Tables(0).Rows(0).Item("DS_ESPECIE").ToString
          Ds_Marca_NFE = Tabela_Configuracao_Faturamento_PDV.Tables(0).Rows(0).Item("DS_MARCA").ToString
          X_Deduzir_Desconto_Financeiro = CBool(Tabela_Configuracao_Faturamento_PDV.Tables(0).Rows(0).Item("X_DEDUZIR_PR_DESCONTO_FINANCEIRO").ToString)
          Nr_Dias_Verificar_Ultima_Venda = Tabela_Configuracao_Faturamento_PDV.Tables(0).Rows(0).Item("NR_DIAS_AVISO_ULTIMA_VENDA").ToString
          X_Permitir_Desconto_Condicao_Especial_Superior_Usuario = CBool(Tabela_Configuracao_Faturamento_PDV.Tables(0).Rows(0).Item("X_PERMITIR_DESCONTO_CONDICAO_ESPECIAL_SUPERIOR_USUARIO").ToString)
        End If
      End If

      frm_Principal.st_Status.Text = "Aguarde... Verificando Último Status Fluxograma Situações."
      Application.DoEvents()

      ' The subquery picks the item just below the highest CD_ITEM for the company. For example,
      ' with items 1 to 5 the status of item 4 is stored; with one item 1, MAX - 1 is 0, which
      ' matches only an item numbered 0.
      Cod_Status_Situacao_Faturamento_Orcamento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_STATUS",
                                        "TBL_EMPRESAS_FLUXOGRAMA_SITUACOES",
                                        "CD_EMPRESA = " & Codigo_Empresa & " AND CD_ITEM  = (SELECT MAX(CD_ITEM) - 1 FROM TBL_EMPRESAS_FLUXOGRAMA_SITUACOES WHERE CD_EMPRESA = " & Codigo_Empresa & ")",
                                        "", "", False)

      '___CONFIGURAÇÃO SISTEMA___ 

      Dim Tabela_Configuracao_Sistema_PDV As New DataSet
      Tabela_Configuracao_Sistema_PDV = Funcoes.Get_Configuracoes_Padrao_Sistema()
      If Tabela_Configuracao_Sistema_PDV.Tables.Count > 0 Then
        If Tabela_Configuracao_Sistema_PDV.Tables(0).Rows.Count > 0 Then
          X_Pesquisa_Cod_Identificacao_Vinculado = CBool(Tabela_Configuracao_Sistema_PDV.Tables(0).Rows(0).Item("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString)
          X_Bloquear_Lcto_Dias_Venda_Vencido = CBool(Tabela_Configuracao_Sistema_PDV.Tables(0).Rows(0).Item("X_BLOQUEAR_LCTO_DIAS_VENDA_VENCIDO").ToString)
        End If
      End If

      frm_Principal.st_Status.Text = "Aguarde... Verificando se Utiliza Permissões Situação."
      Application.DoEvents()

      '___FLUXOGRAMA SITUAÇÃO____

      If Funcoes.Busca_Count("TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa) > 0 Then
        X_Fluxograma_Situacoes = True
      End If

      '________VERIFICAR CONFIGURAÇÕES USUÁRIO____

      Dim Tabela_Configuracao_Usuario_PDV As New DataSet
      ' The user settings decide which buttons this user can reach, plus the margin, copy,
      ' financial-pending, commission and product-check flags.
      Tabela_Configuracao_Usuario_PDV = Funcoes.Get_Configuracoes_Usuario

      If Tabela_Configuracao_Usuario_PDV.Tables.Count > 0 Then

        If Tabela_Configuracao_Usuario_PDV.Tables(0).Rows.Count > 0 Then

          'Gerar NF____

          If CBool(Tabela_Configuracao_Usuario_PDV.Tables(0).Rows(0).Item("X_BLOQUEAR_GERAR_NF_AUTOMATICA").ToString) = True Then
            btn_Nota.Enabled = False
          End If

          'Vl_Unitário Custo Médio / Vl_Venda_Cad_Produto____

          Select Case CLng(Tabela_Configuracao_Usuario_PDV.Tables(0).Rows(0).Item("X_PERMITIR_FUNCAO_ATUALIZAR_VL_UNITARIO").ToString)

            Case 0
              btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Enabled = False
              btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Enabled = False

            Case 1
              btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Enabled = True
              btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Enabled = True

            Case 2
              btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Enabled = True
              btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Enabled = False


            Case 3
              btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Enabled = False
              btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Enabled = True

          End Select

          'Exibir Margem____

          X_Exibir_Margem = CBool(Tabela_Configuracao_Usuario_PDV.Tables(0).Rows(0).Item("X_EXIBIR_MARGEM_ORCAMENTOS").ToString)

          'Copiar____

          X_Copiar = CBool(Tabela_Configuracao_Usuario_PDV.Tables(0).Rows(0).Item("X_COPIAR_ORCAMENTO").ToString)

          'Bloquear Solicitação Produtos Estoque____

          If CBool(Tabela_Configuracao_Usuario_PDV.Tables(0).Rows(0).Item("X_PERMITIR_GERAR_SOLICITACAO_TRF").ToString) = False Then
            ' Each transfer-request button is only disabled here and never enabled, so a button
            ' that Get_Permissao_Usuario turned off stays off.
            btn_Solicitacao_Transferencia_Produtos_Estoque.Enabled = False
          End If

          If CBool(Tabela_Configuracao_Usuario_PDV.Tables(0).Rows(0).Item("X_PERMITIR_GERAR_SOLICITACAO_TRF_SEM_ESTOQUE").ToString) = False Then
            btn_Solicitacao_Transferencia_Produtos_Sem_Estoque.Enabled = False
          End If


          If CBool(Tabela_Configuracao_Usuario_PDV.Tables(0).Rows(0).Item("X_PERMITIR_GERAR_SOLICITACAO_TRF_DIFERENCA_ESTOQUE").ToString) = False Then
            btn_Solicitacao_Transferencia_Produtos_Diferenca_Estoque.Enabled = False
          End If

          X_Exibir_Pendecia_Financeira_Orcamentos = CBool(Tabela_Configuracao_Usuario_PDV.Tables(0).Rows(0).Item("X_EXIBIR_PENDENCIAS_FINANCEIRAS_ORCAMENTOS").ToString)

          X_Comissao_Orcamento = CBool(Tabela_Configuracao_Usuario_PDV.Tables(0).Rows(0).Item("X_COMISSAO_ORCAMENTO").ToString)

          X_Conferencia = CBool(Tabela_Configuracao_Usuario_PDV.Tables(0).Rows(0).Item("X_CONFERENCIA_PRODUTOS").ToString)

        End If
      End If

      ' X_Utiliza_Custo_Digitado comes from the quotation settings above; when that block found no
      ' row, the previous value of the flag decides the button.
      If X_Utiliza_Custo_Digitado = True Then
        btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado.Enabled = True
      Else
        btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado.Enabled = False
      End If

      Alinha_Header()

      lbl_PrDesconto_Cascata.Text = ""

      ' The changed-values flag is cleared so that the settings loaded above are not treated as
      ' user edits.
      X_Alterou_Valores = False

      ' X_Copiar is filled only from the user settings row, so without that row the button follows
      ' the flag's previous value.
      If X_Copiar = False Then btn_Copiar.Enabled = False

      '_____VERIFICAR PERFIL VALIDÇÕES PAF-ECF_____'

      frm_Principal.st_Status.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
      frm_Principal.lbl_Produto.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
      Application.DoEvents()

      ' The branch state code shown in the main window's status bar decides the DAV print button:
      ' it is hidden for "ES" and "PB" and shown for every other code.
      Select Case frm_Principal.st_UF.Text

        Case "ES", "PB"
          btn_Imprimir_DAV.Visible = False
        Case Else
          btn_Imprimir_DAV.Visible = True
      End Select

      '___PREPARAR AMBIENTE PARA NOVO LANÇAMENTO___

      Novo(0)

    Catch ex As Exception

      Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)

    End Try

  End Sub

#End Region

#Region "Dados Cabeçalho Lançamento"

#Region "Carteira"

  ''' <summary>
  ''' The focus handlers pass the hint text and the mode value 1 to the shared ComFocus and SemFocus
  ''' helpers.
  ''' </summary>
  Private Sub txt_Carteira_GotFocus(sender As Object, e As EventArgs) Handles txt_Carteira.GotFocus
    ComFocus(txt_Carteira, "Código da Carteira.", 1)
  End Sub

  Private Sub txt_Carteira_LostFocus(sender As Object, e As EventArgs) Handles txt_Carteira.LostFocus
    SemFocus(txt_Carteira, 1)
  End Sub

  Private Sub txt_Carteira_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Carteira.KeyPress
    ' Each typed character is mapped through Numeros by its character code, and the character
    ' returned replaces the keystroke.
    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
  End Sub

  Private Sub txt_Carteira_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Carteira.KeyDown

    Try

      ' Pressing the key stored in Cd_Campo_Pesq opens the same wallet search as the button.
      If e.KeyCode = Cd_Campo_Pesq Then btn_Carteira_Click(sender, e)

    Catch ex As Exception

      Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)

    End Try

  End Sub

  ''' <summary>
  ''' An empty or non-numeric code shows an error but does not set e.Cancel, so focus may leave.
  ''' Only a numeric code that is not found keeps focus in the field.
  ''' </summary>
  Private Sub txt_Carteira_Validating(sender As Object, e As CancelEventArgs) Handles txt_Carteira.Validating

    Try

      If txt_Carteira.Text = "" Then

        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")

        lbl_Carteira.Text = ""

        Exit Sub

      End If

      ' When the text equals txt_DescCampo, validation stops with no lookup and the label left
      ' unchanged.
      If txt_Carteira.Text = txt_DescCampo Then Exit Sub

      If IsNumeric(txt_Carteira.Text) = True Then

        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira."
        Application.DoEvents()

        Dim SQL As String
        Dim Tb As New Recordset
        Tb.ActiveConnection = CnBanco
        Tb.CursorLocation = CursorLocationEnum.adUseClient

        ' The code is concatenated into the SQL only after IsNumeric accepted it. The query
        ' matches only wallets flagged as active and as sale-only.
        SQL = "SELECT DS_CARTEIRA " &
              "FROM DBO.TBL_FINANCEIRO_CARTEIRA " &
              "WHERE CD_CARTEIRA = " & txt_Carteira.Text & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"

        ' The open is retried in a loop. Success exits at once, and after a failure Get_DeadLock
        ' decides whether to try again; a False result ends the loop.
        Do While 1

          Try

            ' The arguments 2 and 1 are the ADO dynamic cursor and read-only lock values. With the
            ' client-side cursor set above, ADO supplies a static cursor, which gives the
            ' RecordCount check below an exact count.
            Tb.Open(SQL, , 2, 1)
            Exit Do

          Catch Excpt_Sql As Exception

            If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Excpt_Sql.Message & vbNewLine & "Comando: " & SQL) = False Then Exit Do

          End Try

        Loop

        SQL = ""

        If Tb.RecordCount = 0 Then

          Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")

          ' Cancelling validation keeps the user in the wallet field until a valid code is entered
          ' or the field is cleared.
          e.Cancel = True

        Else
          lbl_Carteira.Text = Tb.Fields("DS_CARTEIRA").Value

          Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")

          If IsNumeric(txt_Cliente.Text) Then

            ' When a numeric client is present, the description is replaced by
            ' Get_Carteira_Autorizada's result, which receives the wallet box, the current
            ' description and the client code.
            lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)

          End If

        End If

        ' The recordset is closed and released in both the found and not-found branches.
        Tb.Close()
        Tb = Nothing

        ' The items already in the grid are checked against the new wallet only when at least one
        ' row exists.
        If dgv_Detalhamento.RowCount > 0 Then

          Verificar_Itens_Autorizados_Carteira()

        End If

      Else

        ' Non-numeric text clears the description and shows the required-field message, the same
        ' as an empty field.
        lbl_Carteira.Text = ""

        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")

      End If

    Catch ex As Exception

      Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)

    End Try

  End Sub

  ''' <summary>
  ''' The search requires a numeric client code first, because the chosen wallet is then passed
  ''' through Get_Carteira_Autorizada together with that client.
  ''' </summary>
  Private Sub btn_Carteira_Click(sender As Object, e As EventArgs) Handles btn_Carteira.Click

    Try

      If IsNumeric(txt_Cliente.Text) = False Then

        Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")

        Exit Sub

      End If

      ' frm_Nome is set to this form's name plus "_Carteira" before the standard search opens, so
      ' the search form can tell which caller and field it is serving.
      frm_Nome = Name & "_Carteira"

      Centra_Pesquisa(frm_PesqPadrao, "frm_Carteira")

      ' This runs after Centra_Pesquisa returns, so the description reflects whatever code is in
      ' txt_Carteira at that point.
      lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)

    Catch ex As Exception

      Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)

    End Try

  End Sub

#End Region

#Region "Forma Pagamento"

  ''' <summary>
  ''' The payment-method field uses the same hint, focus-mode and numeric keystroke handling as the
  ''' wallet field.
  ''' </summary>
  Private Sub txt_FrPagto_GotFocus(sender As Object, e As EventArgs) Handles txt_FrPagto.GotFocus
    ComFocus(txt_FrPagto, "Código da Forma de Pagamento.", 1)
  End Sub

  Private Sub txt_FrPagto_LostFocus(sender As Object, e As EventArgs) Handles txt_FrPagto.LostFocus
    SemFocus(txt_FrPagto, 1)
  End Sub

  Private Sub txt_FrPagto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_FrPagto.KeyPress
    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
  End Sub

#End Region

#End Region

End Class
