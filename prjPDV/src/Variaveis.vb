' Holds application-wide state as public fields of one module, so every form and routine reads and
' writes the same values without passing them around. Most fields are settings, permissions,
' identifiers and running totals that start at a declared default. This module only declares them
' and never loads, validates or resets them. All field initializers run once, when any member of
' the module is first touched. These include the lists, the form, the string builder, the
' certificate object and the service resolved through the Ninject kernel, and each of those
' objects is then shared for the life of the process. Because the state is shared and mutable, the
' order in which callers assign and read a value decides what the next reader sees, and a value
' stays until some code assigns it again.
Imports Ninject
Imports nMivorio.Configuracoes
Imports Mivorio.Empresarial.Classes
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Utilitarios
''' <summary>
''' As a Visual Basic Module, every member is shared and visible across the project without
''' qualification. The initializers below run together before the first access to any member, so an
''' exception in one of them makes every member of the module throw on access.
''' </summary>
Module Variaveis

    ''' <summary>
    ''' Both lists are single instances created at module initialisation, and entries added by any
    ''' caller remain for every later caller until the list is cleared or the field is replaced.
    ''' </summary>
    Public listaDadosTefMfe As New List(Of ListaDadosCartaoTEF)
    Public listaDadosEnvioPos As New List(Of ListaDadosPOS)
    'Variaveis para MFE
    Public VersaoPaf As String = "20.11.0.0"

    ''' <summary>
    ''' iRetorno is an Integer, iRetorno_FiscNet further down is a Long and iRetorno_SITEF is
    ''' another Integer. Each is its own field, so a value stored in one is not visible through the
    ''' others.
    ''' </summary>
    Public iRetorno As Integer
    Public Cd_Novo As Integer
    Public Cd_Editar As Integer
    Public Cd_Excluir As Integer
    Public Cd_Pesquisar As Integer
    Public Cd_Imprimir As Integer
    Public Cd_Salvar As Integer
    Public Cd_Cancelar As Integer
    Public Cd_Ajuda As Integer
    Public Cd_InfoTab As Integer
    Public Cd_Sair As Integer
    Public Cd_Campo_Pesq As Integer
    ''' <summary>
    ''' An Integer without an initializer also starts at 0, so the explicit zeros in this block
    ''' change nothing at runtime.
    ''' </summary>
    Public Valida_Venda_Estoque_PDV As Integer = 0
    ''' <summary>
    ''' These decimal-place counts are Integers starting at 0, while NumeroCasasDecimaisQuantidade
    ''' and NumeroCasasDecimaisValorUnitario are Longs starting at 2, and Qtde_String_Decimal_Item
    ''' and Qtde_String_Decimal_Valor are empty strings. Nothing in this module ties these forms
    ''' together, so updating one leaves the others at their own values.
    ''' </summary>
    Public Qtde_Decimal_Item As Integer = 0
    Public Qtde_Decimal_Valor As Integer = 0
    Public Codigo_Campo As Integer
    Public Tipo_Pesquisa_Orcamentos As Integer = 0
    Public Nr_Padrao_Lei_Transparencia As Integer = 0
    Public Nr_Metodo_Gerar_Obs_Lei_Transparencia As Integer = 0
    Public Nr_Item_Endereco_Entrega_Outras_NF As Integer = 0
    Public Nr_Metodo_Gerar_Observacao_Imposto_Servico As Integer = 0
    Public Nr_Item_Endereco_Entrega_NF As Integer = 0
    Public Ds_Configura_Resultado_SITEF As Integer = 0
    Public iRetorno_SITEF As Integer
    Public Nr_Padrao_Ordenacao_Estoque_Pesquisa_Materiais As Integer = 0
    Public iSt1 As Integer
    Public iAck As Integer
    Public iSt2 As Integer
    Public iSt3 As Integer
    Public Nr_Bits As Integer
    ''' <summary>
    ''' Starts at 115200, a standard serial baud rate, and keeps it unless some code assigns another
    ''' value.
    ''' </summary>
    Public Nr_Velocidade_Porta As Integer = 115200
    Public UsarTruncamentoImpressora As Boolean = False

    Public Codigo_Item_Pesquisado As Long
    Public Cd_CR_Adiantamento As Long
    Public Cd_TRF_Adiantamento As Long
    Public Codigo_Pesquisado As Long
    Public Codigo_Usuario As Long
    Public Codigo_Empresa As Long
    Public Codigo_Filial As Long
    Public Nr_Formato_Letras As Long
    Public Codigo_Usuario_Vendedor As Long
    Public Cd_EANEmpresa As Long
    Public Codigo_Empresa_Mivorio_Tributario As Long
    Public Codigo_Almoxarifado_Padrao As Long = 0
    Public Nr_Configuracao_Colunas_Pesquisas As Long = 0
    Public Nr_Erros_Login As Long = 0
    Public Cd_Serie_NFCe As Long = 0
    Public Cd_Serie_SAT_CFe As Long = 0
    Public Cd_Pdv_Recarregar_Venda As Long = 0
    Public Nr_Minimo_Caracter_Pesquisas As Long = 0
    Public Codigo_Pesquisado_Cupom_Duplicado As Long = 0
    ''' <summary>
    ''' Imp_Estilo_Usuario and Imp_Destino_Usuario are Longs starting at 1 and 2, while Imp_Estilo
    ''' and Imp_Destino are Bytes. Moving a value from the Long fields into the Byte ones throws
    ''' OverflowException for anything outside 0 to 255, for example a stored 300.
    ''' </summary>
    Public Imp_Estilo_Usuario As Long = 1
    Public Imp_Destino_Usuario As Long = 2
    Public Nr_Metodo_Periodo_Contabil As Long = 0
    Public Nr_Dias_Alterar As Long = 0
    Public Nr_Permissao_Gerar_Markup As Long = 0
    ''' <summary>
    ''' Unlike the neighbouring counts, which start at 0, this one starts at -1, so until it is
    ''' assigned a reader comparing it with 0 or a positive number sees a value below both.
    ''' </summary>
    Public Nr_Dias_Logar_Sistema As Long = -1
    Public Nr_Copias_Danfe As Long = 1
    ''' <summary>
    ''' Holds the selected model as a Long. The constants below are Integers, so comparing against
    ''' them widens the constant and matches on the enum member's numeric value.
    ''' </summary>
    Public Codigo_Modelo_Impressora As Long
    ' Model codes of Codigo_Modelo_Impressora (ModeloImpressora) under the names the ECF code reads.
    Public Const Codigo_Pririro As Integer = ModeloImpressora.Pririro
    Public Const Codigo_Daruma As Integer = ModeloImpressora.Daruma
    Public Const Codigo_Urano As Integer = ModeloImpressora.Urano
    Public Const Codigo_Epson As Integer = ModeloImpressora.Epson
    Public Const Codigo_Elgin As Integer = ModeloImpressora.ElginX5
    Public Const Codigo_Sweda As Integer = ModeloImpressora.Sweda
    Public Const Codigo_SID As Integer = ModeloImpressora.ElginFitPadraoFiscnet
    Public Const Codigo_IBM As Integer = ModeloImpressora.PririroUsb
    Public Const CdModeloECFPririro_MP2100 As Integer = ModeloImpressora.Pririro
    Public Const CdModeloECFDaruma_Daruma As Integer = ModeloImpressora.Daruma
    Public Const CdModeloECFUrano_Fiscnet As Integer = ModeloImpressora.Urano
    Public Const CdModeloECFEpson As Integer = ModeloImpressora.Epson
    Public Const CdModeloECFElginX5 As Integer = ModeloImpressora.ElginX5
    Public Const CdModeloECFSweda As Integer = ModeloImpressora.Sweda
    Public Const CdModeloECFElgin As Integer = ModeloImpressora.ElginFitPadraoFiscnet
    ''' <summary>
    ''' CdModeloECFNFCe and CdModeloSAT have no partner in the first group, so a test that checks
    ''' only the first group's names never matches these two models.
    ''' </summary>
    Public Const CdModeloECFNFCe As Integer = ModeloImpressora.Nfce
    Public Const CdModeloECFPririroUSB As Integer = ModeloImpressora.PririroUsb
    Public Const CdModeloSAT As Integer = ModeloImpressora.SatCfe
    Public iRetorno_FiscNet As Long
    Public NumeroCasasDecimaisQuantidade As Long = 2
    Public NumeroCasasDecimaisValorUnitario As Long = 2
    ''' <summary>
    ''' Starts at 1, while the text field Ds_A_Arredonda_T_Trunca starts empty; they are separate
    ''' fields and nothing here derives one from the other.
    ''' </summary>
    Public IndicadorArredondamentoTruncamento As Long = 1
    Public Cd_Cliente As Long
    Public Cd_Forma_Pagamento As Long
    Public Cd_Vendedor As Long
    Public Cd_SPID_BD As Long
    ''' <summary>
    ''' These money fields are Decimals starting at 0. Other amounts in the module, such as
    ''' Vl_Desconto_Item_DAV or the tax totals, are kept as strings and need converting before
    ''' arithmetic.
    ''' </summary>
    Public Vl_Desconto_Item_NFCE As Decimal = 0
    Public vlPosMfe As Decimal = 0
    Public cancelamentoItemDemaisDocumentos As Decimal = 0
    Public descontoDemaisDocumentos As Decimal = 0
    Public acrescimoDemaisDocumentos As Decimal = 0
    Public trocoDemaisDocumentos As Decimal = 0

    Public Imp_Estilo As Byte
    Public Imp_Destino As Byte
    ''' <summary>
    ''' X_UsuarioADM is a Byte and X_Usuario_Administrador further down is a separate Boolean, so
    ''' assigning one does not change the other.
    ''' </summary>
    Public X_UsuarioADM As Byte
    Public X_Controle_por_Lote As Byte = 0
    Public X_Controle_por_Almoxarifado As Byte = 0

    ''' <summary>
    ''' A Boolean without an initializer starts False, so within the False block the explicit
    ''' initializers have no effect at runtime.
    ''' </summary>
    Public X_Metodo As Boolean
    Public X_WebService As Boolean
    Public X_Usa_Atalho_Menu As Boolean
    Public X_Permitir_Venda_ForaUF As Boolean
    Public X_Database_Log As Boolean
    Public X_Permitir_Item_Duplicado_Entrada As Boolean
    Public X_Novo_Registro_Item As Boolean
    Public X_Permitir_Item_Duplicado As Boolean
    Public X_Autorizou_Credito As Boolean
    Public X_Bloquear_Desconto_Cabecalho_Item As Boolean
    Public X_Zerar_Desconto_Item As Boolean
    Public X_Gravar_Item_Orcamento_Pesquisa As Boolean
    Public X_Usuario_Vendedor_Externo As Boolean = False
    Public X_Permite_Impressao_Danfe_Cancelado As Boolean = False
    Public X_Usuario_Administrador As Boolean = False
    Public X_Recepcao_NFE_Eventos As Boolean = False
    Public X_Habilitar_Personalizacao_Menu As Boolean = False
    Public X_Usa_Comissao_Meta As Boolean = False
    Public X_Criar_Conta_Contabil_Plano_Todas_Empresas As Boolean = False
    Public X_Verificar_Limite_Produto_PF_Antes_Data_Vencimento_PF As Boolean = False
    Public X_Validar_Pessoas_Autorizadas As Boolean = False
    Public X_Permite_Alterar_Veiculos_Novos As Boolean = False
    Public X_Sugerir_Almoxarifado_Consulta_Estoque As Boolean = False
    Public X_Controla_Impressao As Boolean = False
    Public X_Permitir_Reimpressao_Danfe As Boolean = False
    Public X_Permitir_Configurar_Colunas As Boolean = False
    Public X_Permitir_Usuario_Desbloquear_Registro As Boolean = False
    Public X_Permitir_Usuario_Editar_Markupt As Boolean = False
    Public X_Sugerir_Data_Atual As Boolean = False
    Public X_EDoc As Boolean = False
    Public X_Permitir_Alterar_Entidade_Saidas As Boolean = False
    Public X_Altera_Orcamento_Vencido As Boolean = False
    Public X_Utilizar_Valor_Promocao As Boolean = False
    Public X_Status_Situacao_Faturamento_Limite_Orcamento As Boolean = False
    Public X_Permitir_Venda_Abaixo_Minimo_Condicoes_Especiais As Boolean = False
    Public X_Utiliza_Desconto_Quantidade As Boolean = False
    Public X_Validar_Natureza_Saida_Grade_Tributaria As Boolean = False
    Public X_Controlar_Estoque_Servicos As Boolean = False
    Public X_Enviar_Email_NFe_Transportador As Boolean = False
    Public X_Configura_Coluna_Pesquisa As Boolean = False
    Public X_Cupom_Aberto_NFCE_SAT As Boolean = False
    Public X_Permitir_Baixar_Adto As Boolean = False
    Public X_Pesquisar_Codigo_Identificacao As Boolean = False
    Public X_Finalizar_Aplicacao As Boolean = False
    Public X_lib_ext_neg As Boolean = False
    Public X_Pesquisa_Codigo_Identificacao_Vinculados As Boolean = False
    Public X_Permite_Alterar_FrPagto_Orcamento As Boolean = False
    Public X_Gerar_XML_Cupom As Boolean = False
    Public X_Exibir_Msg_Produto_Nao_Localizado As Boolean = False
    Public X_Verificar_Pendencias_Financeiras_Grupo_Entidade As Boolean = False

    Public X_Gerar_CR_Operadora_Cartao_Baixa_Via_TEF As Boolean = False
    Public X_Agrupar_Lancamentos_Baixa_Multipla_Via_TEF As Boolean = False
    Public X_Atualizar_Conta_Contabil As Boolean = False
    Public X_Permitir_Entidade_Duplicada As Boolean = False
    Public X_Permissoes_Usuario_por_Filial As Boolean = False
    Public X_Avisar_Produto_Em_Promocao_Desconto_Item As Boolean = False
    Public X_Utiliza_Desconto_Por_Quantidade_PDV As Boolean = False
    Public X_Bloquear_Janela_Orcamento As Boolean = False
    Public X_Utiliza_Produto_Em_Promocao_Na_Balanca As Boolean = False
    Public X_Bloquear_Registros_Edicao As Boolean = False
    Public X_Validar_Clientes_Filial As Boolean = False
    Public X_Desconto_Item_Quantidade As Boolean = False
    Public X_Impressao_Rapida_NFCE As Boolean = False
    Public X_Impressao_Rapida_SATCFe As Boolean = False
    Public X_Permite_Alterar_Valor_Unitario_SAT As Boolean = False
    Public X_Login_Sistema As Boolean = False
    ''' <summary>
    ''' Some facts are stored twice under different types. This Boolean has a String counterpart,
    ''' Informou_Nr_CNPJ_Inicio_Venda_Cupom, and X_Utiliza_Produto_Em_Promocao_Na_Balanca has the
    ''' String Utiliza_Produto_Em_Promocao_Na_Balanca. Each pair is two independent fields.
    ''' </summary>
    Public X_Informou_Nr_CNPJ_Inicio_Venda_Cupom As Boolean = False
    Public InformouCPFCNPJFinalVenda As Boolean
    Public Pesquisou_Produto_Balanca_Codigo_Multipo As Boolean = False
    Public X_Regra_Pis_Cofins_CSLL As Boolean = False
    Public X_Controla_Apenas_Licenca As Boolean = False
    Public X_ERRO_45 As Boolean = False
    Public X_Saiu_Logoff As Boolean = False
    Public X_FullText As Boolean = False
    Public X_Desconto_Importado As Boolean = False
    Public X_Acrescimo_Importado As Boolean = False
    Public X_Sucesso_SITEF As Boolean = False
    ''' <summary>
    ''' From here the flags start True, so any code that reads them before they are assigned sees
    ''' True.
    ''' </summary>
    Public X_Configurar_Impressao As Boolean = True
    Public X_Permitir_Gerar_Cupom_Status_Situacao As Boolean = True
    Public Atualiza_Situacao_Orcamento_Fluxograma As Boolean = True
    Public X_Permite_Desconto_PDV As Boolean = True
    Public X_Permite_Desconto_Item_PDV As Boolean = True
    Public X_Permite_Suprimento_PDV As Boolean = True
    Public X_Permite_Sangria_PDV As Boolean = True
    Public X_Permite_Cancelar_Item_Cupom As Boolean = True
    Public X_Baixar_Titulos_Recebimento_Via_TEF As Boolean = True
    Public X_Exibir_Adiantamentos_Todas_Filiais As Boolean = True
    Public X_Autoriza_Ativar_Inativar_Entidade As Boolean = True
    Public X_Solicitar_Senha_Internet_Proxy As Boolean = True
    Public X_Contabilizar As Boolean = True
    Public X_Visualiza_Produtos_Inativos As Boolean = True
    Public X_Autoriza_Ativar_Inativar_Cliente As Boolean = True
    Public X_Valida_Licenca_Policia_Federal As Boolean = True
    Public X_Validar_Entidades_Especificas_Material As Boolean = True
    Public X_Exibir_Compromissos_Pendentes As Boolean = True
    Public X_Exportar_Obs_Item_Orcamento As Boolean = True
    Public X_Exportar_Obs_Item_Pedido As Boolean = True
    Public X_Validar_Vendas_APrazo_Orcamento As Boolean = True
    Public X_Validar_Vendas_APrazo_Pedidos As Boolean = True
    Public X_Ratear_Desconto_Produto_Promocao As Boolean = True
    Public X_Validar_Desconto_Marca As Boolean = True
    Public X_Bloquear_Visualizar_Pedidos_Outros_Vendedores As Boolean = True
    Public X_Bloquear_Visualizar_Orcamentos_Outros_Vendedores As Boolean = True
    Public X_Bloquear_Visualizar_NF_Outros_Vendedores As Boolean = True
    Public X_Gera_Dados_enderDest_NFCE As Boolean = True
    Public SelecionouRegistroPesquisa As Boolean = False
    Public gerouCarne As Boolean = False
    Public IsMfe As Boolean = False
    ''' <summary>
    ''' Declared without an As clause, so with Option Strict off the field is an Object holding a
    ''' Boolean. The comparison of DateTime.Now against the fixed date literal runs only once, at
    ''' module initialisation, so a process started before that moment keeps False even after the
    ''' moment passes.
    ''' </summary>
    Public IntegradorCanceladoLeiEstadual = DateTime.Now >= #11/1/2022#
    Public Codigo_Conta_CTB As String = String.Empty
    Public Codigo_Conta_CTB_Material As String = String.Empty
    Public Codigo_Conta_CTB_Servico As String = String.Empty
    Public Codigo_Hitorico As String = String.Empty
    Public Codigo_Conta_Corrente As String = String.Empty
    Public Codigo_Conta_Suprimento_CTB As String = String.Empty
    Public Codigo_Hitorico_Recebimento_TEF As String = String.Empty
    Public Codigo_Conta_Corrente_Recebimento_TEF As String = String.Empty
    Public Codigo_Conta_CTB_Recebimento_TEF As String = String.Empty
    Public strTipoDocumento As String = String.Empty
    Public Ds_Pesquisa_Produto As String = String.Empty
    ''' <summary>
    ''' CStr(0) gives "0", so this starts as the text "0" rather than an empty string; the same
    ''' holds for Vl_Servicos_AVista_Orcamento.
    ''' </summary>
    Public Cd_Impressora As String = CStr(0)
    ''' <summary>
    ''' Nr_Porta has no initializer, so unlike its String neighbours it starts as Nothing.
    ''' String.IsNullOrEmpty covers both cases, but a call such as Nr_Porta.Trim throws until the
    ''' field is assigned.
    ''' </summary>
    Public Nr_Porta As String
    Public Nr_Fabricacao As String = String.Empty
    Public Ds_Endereco_WebService As String = String.Empty
    Public X_Nfe_Licenca As String = String.Empty
    Public X_Cte_Licenca As String = String.Empty
    Public X_Nfse_Licenca As String = String.Empty
    Public X_Armazena_XML As String = String.Empty
    Public frm_Nome As String = String.Empty
    Public frm_Chamou As String = String.Empty
    Public txt_DescCampo As String = String.Empty
    Public Ds_Nome_Certificado As String = String.Empty
    ''' <summary>
    ''' Both images are Nothing until assigned. The module never disposes them, so replacing one
    ''' leaves disposal of the previous image to other code.
    ''' </summary>
    Public Ds_Logo_Marca_Empresa As Drawing.Image
    Public Ds_Logo_Marca_Filial As Drawing.Image
    Public Rede_TEF As String = String.Empty
    Public Ds_Tabela As String = String.Empty
    Public Ds_View As String = String.Empty
    Public frm_Chamou_Relatorio As String = String.Empty
    Public Ds_OrderBy As String = String.Empty
    Public Ds_ServerName_Relatorio As String = String.Empty
    Public Ds_DatabaseName_Relatorio As String = String.Empty
    Public Ds_Formula_Relatorio As String = String.Empty
    ''' <summary>
    ''' Created once at module initialisation and shared by every caller, so any state the object
    ''' keeps is seen across the application.
    ''' </summary>
    Public TratamentoErros As Mivorio.Empresarial.Negocios.TratamentoErros.TrataMensagensErroServico = New Mivorio.Empresarial.Negocios.TratamentoErros.TrataMensagensErroServico()

#Region " Conta/Historico "
    Public Codigo_Conta_Suprimento_CTB_Bko As String = String.Empty
#End Region

    ''' <summary>
    ''' Created once with the module, so every caller that shows or updates it works on this one
    ''' instance.
    ''' </summary>
    Public Loading As New MRG.Controls.UI.LoadingCircleToolStripMenuItem
    ''' <summary>
    ''' Backing field of AmbientePaf. Until it is assigned, it holds the enum value 0, whichever
    ''' member that is.
    ''' </summary>
    Private _AmbientePaf As Mivorio.Empresarial.Entities.Configuracoes.Enum.AmbientePAF

    Public CodTkWs As String = "<TOKEN_WEBSERVICE>"
    Public DS_Sistema_Integracao As String = "1"

    Public Ds_Chave_Privada As String = "<CHAVE_PRIVADA>"
    Public Ds_Chave_Publica As String = "E75220A40E5CE1E8470BEBFA170C3C53C498CD3EDC316E313E5F4C14DC4264DAE16D93D1A4AA8DE224AD14231DC4CC39CE77FCD2C3A20A0CCCD76258FF8FA476F35E644FADA63DD607F18D21C03CA7F406FC0980F51B5FED598711AA46FD2B8916D54EB04B65787CE5EE578E20F43E31E7899943B42425AD6554F460D9213961"

    ''' <summary>
    ''' Space(14) fills these with fourteen spaces, not an empty string, so checks for String.Empty
    ''' or "0" do not match the initial value. Trimming gives an empty string, which conversions
    ''' such as CDec reject. Vl_Desconto_Anterior and Vl_Acrescimo_Anterior start as "0" instead.
    ''' </summary>
    Public Vl_Desconto As String = Space(14)
    Public Vl_Acrescimo As String = Space(14)
    ''' <summary>
    ''' Both numbers are kept as text and must be converted before arithmetic; for example,
    ''' CInt("5") gives 5.
    ''' </summary>
    Public Nr_Segundos_Servidor_Aplicacao As String = "5"
    Public Nr_Zoom As String = "100"

    Public DS_CNPJ_Emissor As String = "12345678000195"
    Public Nr_Usuario_ECF As String = "01"
    Public Flag_ECF As String = "1"
    Public Ds_Versao_ER_ECF As String = "02.04"

    'VARIAVEIS PARA INFORMAÇÕES DA SOFTWARE HOUSE REFERENTE AO PAF-ECF - COD: Z01                   
    '-----------------------------------------------------------------------------------------
    Public Cnpj_Software_House_PAFECF As String = "12345678000195"
    ''' <summary>
    ''' These identification values are ordinary Public fields, not Const, so any code can overwrite
    ''' them at runtime.
    ''' </summary>
    Public IM_Software_House_PAFECF As String = "12345"
    Public Nome_Software_House_PAFECF As String = "SOFTHOUSE MODELO S.A."
    Public Nome_Aplicativo_Software_House_PAFECF As String = "MODELO EMPRESARIAL PDV"
    '-----------------------------------------------------------------------------------------

    Public Ds_Usuario_Master As String = "SUPORTE.MASTER"
    Public Ds_Senha_Master As String = "<SENHA_MASTER>"

    ''' <summary>
    ''' Amounts and rates in this block are strings starting at "0". Arithmetic needs a conversion
    ''' such as CDec, which follows the current culture, so "1.5" may be read as 15 where the comma
    ''' is the decimal separator.
    ''' </summary>
    Public Pr_Desconto_Item_Quantidade As String = "0"
    Public Vl_Desconto_Item_Quantidade As String = "0"

    Public Vl_Solicitar_CPF As String = "0"

    Public Vl_Desconto_Anterior As String = "0"
    Public Vl_Acrescimo_Anterior As String = "0"

    Public Valor_Tributos_Cupom As String = "0"
    Public Aliquota_Tributos_Cupom As String = "0"

    Public Vl_Maximo_Avancar_Situacao_Orcamentos As String = "0"
    Public X_Modelo_Impressao_Carne As String = "0"
    Public Vl_Servicos_AVista_Orcamento As String = CStr(0)
    Public Nr_Indice_Calculo_Peso_Produto As String = "0"

    ''' <summary>
    ''' Tax amounts are split into four value-and-rate pairs by suffix, each its own string starting
    ''' at "0". Nothing here adds them up into Valor_Tributos_Cupom or Aliquota_Tributos_Cupom.
    ''' </summary>
    Public Valor_Tributos_Cupom_Proprio As String = "0"
    Public Aliquota_Tributos_Cupom_Proprio As String = "0"
    Public Valor_Tributos_Cupom_Municipio As String = "0"
    Public Aliquota_Tributos_Cupom_Municipio As String = "0"
    Public Valor_Tributos_Cupom_Estadual As String = "0"
    Public Aliquota_Tributos_Cupom_Estadual As String = "0"
    Public Valor_Tributos_Cupom_Federal As String = "0"
    Public Aliquota_Tributos_Cupom_Federal As String = "0"

    'VARIAVEIS PARA TEF

    Public TefDedicado As TEF_Dedicado
    Public X_TEF_Dedicado As String = String.Empty

    'Variaveis Para SITEF
    Public Ds_Retorno_SITEF As String = String.Empty
    Public Ds_Endereco_IP As String = String.Empty

    Public Ds_Codigo_Loja_SITEF As String = String.Empty
    Public Ds_Numero_Terminal_SITEF As String = String.Empty
    Public NR_TOKEN As String = String.Empty
    Public NR_TOKEN_CSC As String = String.Empty


    Public Nr_CNPJ_ECF As String = String.Empty
    Public Nr_IE_ECF As String = String.Empty
    Public Nr_IM_ECF As String = String.Empty
    Public Ds_Tipo_ECF As String = String.Empty
    Public Ds_Marca_ECF As String = String.Empty
    Public Ds_Modelo_ECF As String = String.Empty
    Public Ds_Firmware_ECF As String = String.Empty
    Public Data_Hora_SW_ECF As String = String.Empty
    Public Data_Hora_Usuario_SW_ECF As String = String.Empty
    Public Ds_MFA_ECF As String = String.Empty
    Public Ds_MFA_Adicional_ECF As String = String.Empty
    Public Nr_Caixa_ECF As String = String.Empty
    Public Nr_Fabricacao_ECF As String = String.Empty
    Public IE_Software_House_PAFECF As String = String.Empty
    Public Ds_Motivo_Cancelamento As String = String.Empty
    Public Nr_Codigo_Impressora_PDV As String = String.Empty
    Public Ds_Impressora_NF As String = String.Empty
    Public Mensagem_Conferencia_PAFECF As String = String.Empty
    Public Ds_MD5_PAF As String = String.Empty
    Public Ds_MD5_EXE As String = String.Empty
    Public Nr_Codigo_Nacional_ECF As String = String.Empty
    Public Cd_Pre_Venda_Mesclada As String = String.Empty
    Public Cd_Dav_Mesclada As String = String.Empty
    Public Pr_Desconto_Item As String = String.Empty
    Public Vl_Cancelamento_Item_DAV As String = String.Empty
    Public Vl_Cancelamento_Item_DAV_OS As String = String.Empty
    Public Vl_Desconto_Item_DAV As String = String.Empty
    Public Vl_Desconto_Item_DAV_OS As String = String.Empty
    Public Ds_Msg_Promocional As String = String.Empty
    ''' <summary>
    ''' Backing field of Ds_Laudo, starting as an empty string.
    ''' </summary>
    Private _Ds_Laudo As String = String.Empty

    Public Cod_Pagamento_TEF_Avulso As String = String.Empty
    Public Cod_Pagamento_TEF_Avulso_NFCe As String = String.Empty
    Public Vl_Pagamento_TEF_Avulso As String = String.Empty
    Public Vl_Juros_TEF_Avulso As String = String.Empty
    Public Ds_Forma_Pagamento_Avulso As String = String.Empty
    Public Ds_Indice_Totalizador_Nao_Fiscal As String = String.Empty
    Public Ds_FrPato_Adiantamento_TEF As String = String.Empty
    Public Ds_Tipo_Adiantamento_TEF As String = String.Empty
    Public X_TEF As String = String.Empty
    ''' <summary>
    ''' Backing field of UtilizaTEF, a Boolean starting False and separate from the text field X_TEF
    ''' above.
    ''' </summary>
    Private _UtilizaTEF As Boolean

    Public Ds_Erro_FiscNet As String = String.Empty
    Public Circuntancia_FiscNet As String = String.Empty

    Public Cod_Status_Situacao_Faturamento_Orcamento As String = String.Empty
    Public Mensagem_Padrao_Lei_Transparencia_Um As String = String.Empty
    Public Mensagem_Padrao_Lei_Transparencia_Dois As String = String.Empty

    Public Cod_Usuario_Cancelou_NC As String = String.Empty
    Public Cod_Usuario_Cancelou_Cupom_Fiscal As String = String.Empty

#Region " Conta/Historico PAF "
    Public Cod_Conta_Corrente_Tarifa_TEF As String = String.Empty
    Public Cod_Conta_Contabil_Tarifa_TEF As String = String.Empty
    Public Cod_Historico_Tarifa_TEF As String = String.Empty
    ''' <summary>
    ''' A Long starting at 0 inside a region otherwise made of strings, so it is never empty and 0
    ''' is its unset value.
    ''' </summary>
    Public CodigoCentroCustoTarifaTef As Long
    Public Cod_Grupo_Usuario As String = String.Empty
    Public Nr_Conta_CTB_Adiantamento As String = String.Empty
    Public Cd_Conta_Ctb_Cliente_Exterior As String = String.Empty
    Public Vl_Solicitar_Sangria As String = String.Empty
    Public Ds_Filial_Nao_Utiliza_PDV As String = String.Empty
    Public Dt_Servidor_Login As String = String.Empty
    Public Utiliza_Produto_Em_Promocao_Na_Balanca As String = String.Empty
    Public Ds_Impressora_Padrao As String = String.Empty
    Public Ds_Database_Log As String = String.Empty
    Public Sessao_ID As String = String.Empty
    Public Nr_Prefixo_Codigo_Barras As String = String.Empty
    Public Ds_Filial_Recibo As String = String.Empty
    Public Ds_Cidade_Recibo As String = String.Empty
    Public Ds_UF_Cidade_Recibo As String = String.Empty
    Public Ds_Cliente As String = String.Empty

#End Region
    Public Nr_CNPJ_Termina_Venda_Cupom As String = String.Empty
    Public Nr_CNPJ_Inicia_Venda_Cupom As String = String.Empty
    Public Informou_Nr_CNPJ_Termina_Venda_Cupom As String = String.Empty
    Public Informou_Nr_CNPJ_Inicio_Venda_Cupom As String = String.Empty
    Public Nr_CNPJ_Cliente_Padrao As String = String.Empty
    Public Ds_Endereco_Cliente As String = String.Empty
    Public Nr_Digitos_Produto_CodBarras As String = String.Empty
    Public Ds_Usuario_Internet_Proxy As String = String.Empty
    Public Ds_Senha_Internet_Proxy As String = String.Empty
    Public sProcessamento As String = String.Empty
    Public Nr_NSU_Transação_TEF As String = String.Empty

    Public Ds_Dados_Lista_MD5_BD As String = String.Empty

    Public Ds_Dados_Lista_PAF_TXT As String = String.Empty

    Public Pr_Acrescimo_Item As String = String.Empty
    Public Mensagem_Numero_NF_Informada_Manualmente_PDV As String = String.Empty
    Public Ds_Origem_Nota_Devolucao As String = String.Empty
    Public DS_UF_Entidade As String = String.Empty
    Public Ds_MD5_PAF_Configuracao As String = String.Empty
    Public Ds_MD5_EXE_Configuracao As String = String.Empty

    Public StringConnAdoNetBancoLOG As String = String.Empty
    Public Cod_Usuario_Autorizou_Desconto As String = String.Empty
    Public Cd_Vendedor_Indicador As String = String.Empty
    Public Qtde_String_Decimal_Item As String = String.Empty
    Public Qtde_String_Decimal_Valor As String = String.Empty
    Public Ds_A_Arredonda_T_Trunca As String = String.Empty
    Public Data_Movimento_ReducaoZ_Global As String = String.Empty
    Public Ds_Forma_Pagamento_ECF_Cartao As String = String.Empty
    Public StringConnAdoNet As String = String.Empty
    Public DS_CHAVE_HASH As String = String.Empty
    Public Ds_Dateformat As String = String.Empty

    ' PARÂMETROS ENVIO
    Public serialPosMfe As String = String.Empty
    Public autorizacaoPosMfe As String = String.Empty
    Public observacaoDav_DavOs As String = String.Empty

    ''' <summary>
    ''' Each list and configuration object here is created once at module initialisation and shared
    ''' by all callers. None is Nothing unless reassigned, and their contents carry over between
    ''' uses until cleared.
    ''' </summary>
    Public Lista_Pendencias_Financeiras As List(Of Pendencias_Financeiras) = New List(Of Pendencias_Financeiras)
    Public Lista_Inscricao_Substituto_Tributario_Filial As New List(Of Mivorio.Empresarial.Entities.Inscricao_Substituto_Tributario_Filial)
    Public ConfiguracoesDoOrcamento As OrcamentoConfiguracao = New OrcamentoConfiguracao
    Public Lista_Forma_Pagamento As List(Of Forma_Pagamentos) = New List(Of Forma_Pagamentos)
    Public Lista_Forma_Pagamento_Vinculadas As List(Of Forma_Pagamentos_Vinculadas) = New List(Of Forma_Pagamentos_Vinculadas)
    Public Lista_Fechamento_Periodo_Contabil As New List(Of Fechamento_Periodo_Contabil)
    Public Lista_Pagamento_TEF_Avulso As List(Of Titulos_Baixa_TEF_Avulso) = New List(Of Titulos_Baixa_TEF_Avulso)
    ''' <summary>
    ''' frm_Pai starts as Nothing, whereas FormularioDeOrigem starts as a new Form that has never
    ''' been shown, so a Nothing check cannot tell whether FormularioDeOrigem was ever assigned.
    ''' </summary>
    Public frm_Pai As Form
    Public FormularioDeOrigem As Form = New Form
    ''' <summary>
    ''' One StringBuilder shared by all callers keeps appended text until some code clears it, so a
    ''' writer that does not clear it first builds on what the previous writer left.
    ''' </summary>
    Public sbImprimir_Direto As New System.Text.StringBuilder
    ''' <summary>
    ''' Nothing until assigned, so every use needs the instance to have been set first.
    ''' </summary>
    Public ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal
    ''' <summary>
    ''' Starts as an empty certificate object rather than Nothing, so a Nothing check passes before
    ''' any real certificate is loaded. Reading properties such as Subject on the empty object
    ''' throws CryptographicException.
    ''' </summary>
    Public Certificado_Digital As New System.Security.Cryptography.X509Certificates.X509Certificate2

#Region "SAT"

    ''' <summary>
    ''' Resolved through the Ninject kernel's Get when the module initialises, not when first used.
    ''' IoC.Kernel must therefore hold a binding for this interface before any member of the module
    ''' is first touched; otherwise Get throws and the module's initialisation fails with it.
    ''' </summary>
    Public CentralCertificadosServico As Mivorio.Empresarial.Entities.CentralCertificados.ICentralCertificadosServico = IoC.Kernel.Get(Of Mivorio.Empresarial.Entities.CentralCertificados.ICentralCertificadosServico)()
    Public CodigoDoEquipamentoSAT As String = ""
    ''' <summary>
    ''' SessaoSAT is an Int32 starting at 0, and both equipment references below start as Nothing
    ''' until assigned.
    ''' </summary>
    Public SessaoSAT As Int32 = 0
    Public EquipamentoSAT As nMivorio.SATCFe.ISAT = Nothing
    Public PDVSat As SATCFe.IAtivacaoSAT = Nothing

#End Region

#Region "DIFAL"

    ''' <summary>
    ''' Starts False, and the two group codes below start as empty strings.
    ''' </summary>
    Public Gera_Grupo_Difal_NFe As Boolean = False

    Public Grupo_Tributacao_ICMS_PR_ICMS_Destino As String = String.Empty
    Public Grupo_Tributacao_ICMS_PR_ICMS_Remetente As String = String.Empty

#End Region

    ''' <summary>
    ''' Plain get and set over _AmbientePaf with no checks, so it behaves like a field and accepts
    ''' any value of the enum's type, including numbers that name no member.
    ''' </summary>
    Public Property AmbientePaf As Mivorio.Empresarial.Entities.Configuracoes.Enum.AmbientePAF
        Get
            Return _AmbientePaf
        End Get
        Set(value As Mivorio.Empresarial.Entities.Configuracoes.Enum.AmbientePAF)
            _AmbientePaf = value
        End Set
    End Property

    ''' <summary>
    ''' Plain get and set over _Ds_Laudo, which starts empty, so reading it before any assignment
    ''' gives "" rather than Nothing.
    ''' </summary>
    Public Property Ds_Laudo As String
        Get
            Return _Ds_Laudo
        End Get
        Set(value As String)
            _Ds_Laudo = value
        End Set
    End Property

    ''' <summary>
    ''' Plain get and set over _UtilizaTEF, starting False; nothing links it to X_TEF or
    ''' X_TEF_Dedicado.
    ''' </summary>
    Public Property UtilizaTEF As Boolean
        Get
            Return _UtilizaTEF
        End Get
        Set(value As Boolean)
            _UtilizaTEF = value
        End Set
    End Property

End Module
