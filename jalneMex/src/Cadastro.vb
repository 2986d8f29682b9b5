''' <summary>
''' Defines plain record classes that carry cadastro, transport document, purchase, sales, material
''' and tax values between other parts of the program; none has methods, constructors or logic.
''' Almost every value, amounts, quantities, percentages and dates included, is typed String, so
''' nothing is parsed or checked on assignment and an unset field is Nothing. The only Boolean
''' fields are X_ flags, which default to False, while some other X_ fields are String. Related
''' classes repeat key field names such as CD_CONHECIMENTO, CD_ENTRADA, and CD_LANCAMENTO with
''' NR_OPERACAO, so their instances can be matched by equal values. Only NR_OPERACAO, DS_UNIDADE and
''' one NR_CHAVE_NFE have initializers; every other field is whatever the caller assigns, in any
''' order.
''' </summary>
Public Class Carteiras_QE

    Public CD_USUARIO As String
    Public CD_USUARIOAT As String
    Public CD_CARTEIRA As String
    Public CD_CONVENIO As String
    Public DS_CARTEIRA As String
    Public DS_ABREVIACAO As String
    Public VL_MINIMO_PEDIDOS As String
    Public X_REMESSA_BOLETOS As Boolean
    Public X_SOMENTE_VENDA As Boolean
    Public X_SOMENTE_COMPRA As Boolean
    Public X_IMPRIME_BOLETO As Boolean
    Public X_DUPLICATA As Boolean

End Class

''' <summary>
''' Boletos_Carteiras_QE and the four classes after it each have the single field DS_SENHA and
''' nothing else. They are distinct types with the same shape, so a method typed for one of them
''' will not accept another; moving the value between them means copying the field.
''' </summary>
Public Class Boletos_Carteiras_QE

    Public DS_SENHA As String

End Class

Public Class Boletos_Comandos_QE

    Public DS_SENHA As String

End Class

Public Class Boletos_Especies_QE

    Public DS_SENHA As String

End Class

Public Class Boletos_Instrucoes_QE

    Public DS_SENHA As String

End Class

Public Class Boletos_Convenios_QE

    Public DS_SENHA As String

End Class

''' <summary>
''' CD_CFOP is text, so a value is kept exactly as entered, and two instances compare equal with
''' VB's = operator only when their characters match, not when they mean the same number.
''' </summary>
Public Class CFOP_QE

    Public CD_CFOP As String
    Public DS_CFOP_DENTRO As String
    Public DS_CFOP_FORA As String
    Public DS_NATUREZA_OPERACAO As String
    Public DS_NATUREZA_RESUMIDA As String
    Public DS_OBS As String

End Class

''' <summary>
''' One instance holds both CD_CONHECIMENTO and CD_CONHECIMENTO_COMPLEMENTAR, plus CD_ITEM and
''' CD_ID, so it refers to two conhecimento values at once. Matching it to other rows can use any of
''' these, and the code here does not say which one is required.
''' </summary>
Public Class Conhecimento_Transporte_Carga_Frete_Complementar_QE

    Public CD_CONHECIMENTO As String
    Public NR_CHAVE_CTE_COMPLEMENTAR As String
    Public VL_PRESTACAO As String
    Public DS_OBS As String
    Public PR_REDUCAO_BC_ICMS As String
    Public VL_BASE_ICMS As String
    Public VL_ICMS As String
    Public VL_CREDITO_OUTORGADO As String
    Public DS_SITTRIBUTARIA As String
    ''' <summary>
    ''' X_SIMPLES_NACIONAL is a String, unlike the Boolean X_ flags in other classes, so it can be
    ''' Nothing, empty or any text rather than only True or False. A caller that treats it as a flag
    ''' has to decide how to read each of those cases.
    ''' </summary>
    Public X_SIMPLES_NACIONAL As String
    Public CD_CONHECIMENTO_COMPLEMENTAR As String
    Public CD_ITEM As String
    Public AL_ICMS As String
    Public DT_CADASTRO As String
    Public DT_ATUALIZACAO As String
    Public CD_ID As String

End Class

''' <summary>
''' Shares CD_CONHECIMENTO, CD_ITEM and CD_ID with
''' Conhecimento_Transporte_Carga_Frete_Complementar_QE and adds CD_ITEM_COMPLEMENTAR. Code that
''' pairs instances of the two classes therefore has several field names in common to compare.
''' </summary>
Public Class Conhecimento_Transporte_Carga_Frete_Complementar_Valores_QE

    Public CD_CONHECIMENTO As String
    Public CD_ITEM_COMPLEMENTAR As String
    Public CD_ITEM As String
    Public DS_COMPONENTE As String
    Public VL_COMPONENTE As String
    Public CD_ID As String
    Public DT_CADASTRO As String
    Public DT_ATUALIZACAO As String

End Class

''' <summary>
''' This class and the detail classes after it each start with CD_CONHECIMENTO, the field that
''' Conhecimento_Transporte_QE also holds. Most add CD_ITEM as a second key, Mensagens uses
''' CD_MENSAGEM and Parcelas uses NR_PARCELA instead, so each detail row is identified by a pair of
''' text values rather than by one.
''' </summary>
Public Class Conhecimento_Transporte_Carga_Qtd_QE

    Public CD_CONHECIMENTO As String
    Public CD_ITEM As String
    Public CD_UNIDADE As String
    Public DS_MEDIDA As String
    Public DT_CADASTRO As String
    Public DT_ATUALIZACAO As String
    ''' <summary>
    ''' NR_QUANTIDADE is stored as text, so how it becomes a number depends on the parsing culture.
    ''' For example, "1.500" parses as 1.5 under a culture that uses "." as the decimal separator,
    ''' and as 1500 under one that uses "." for thousands.
    ''' </summary>
    Public NR_QUANTIDADE As String

End Class

Public Class Conhecimento_Transporte_Componentes_Valor_QE

    Public CD_CONHECIMENTO As String
    Public CD_ITEM As String
    Public DT_CADASTRO As String
    Public DT_ATUALIZACAO As String
    Public DS_COMPONENTE As String
    Public VL_COMPONENTE As String

End Class

Public Class Conhecimento_Transporte_Container_Lacre_QE

    Public CD_CONHECIMENTO As String
    Public CD_ITEM As String
    Public NR_CONTAINER As String
    Public NR_LACRE As String
    ''' <summary>
    ''' Every DT_ field here is a String, so comparing two of them with &lt; orders them character
    ''' by character. With a day-first format that sorts by day before month, which is not the order
    ''' in time.
    ''' </summary>
    Public DT_ENTREGA_PREVISTA As String
    Public DT_CADASTRO As String
    Public DT_ATUALIZACAO As String

End Class

Public Class Conhecimento_Transporte_Mensagens_QE

    Public CD_CONHECIMENTO As String
    Public CD_MENSAGEM As String
    Public DS_MENSAGEM As String

End Class

''' <summary>
''' Holds two document numbers: NR_CPFCNPJ, and NR_CPFCNPJ_DESTINATARIO near the end of the class.
''' They are independent fields, and setting one leaves the other Nothing.
''' </summary>
Public Class Conhecimento_Transporte_Notas_Fiscais_QE

    Public CD_CONHECIMENTO As String
    Public CD_ITEM As String
    Public CD_ORIGEM As String
    Public CD_UNIDADE As String
    Public DS_ENTIDADE As String
    Public DS_CFOP As String
    Public DS_MEDIDA As String
    Public DS_MARCA As String
    Public DS_LOCAL As String
    Public DS_UF As String
    Public DS_PRODUTO_PREDOMINANTE As String
    Public DT_EMISSAO As String
    Public DT_CADASTRO As String
    Public DT_ATUALIZACAO As String
    Public NR_DOCUMENTO As String
    Public NR_PESO As String
    Public NR_QUANTIDADE As String
    Public NR_ROMANEIO As String
    Public NR_PEDIDO As String
    Public NR_CHAVE_NFE As String
    Public NR_CPFCNPJ As String
    Public NR_PLACA As String
    Public PIN_SUFRAMA As String
    Public VL_BASE_ICMS As String
    Public VL_BASE_ICMS_SUBST As String
    ''' <summary>
    ''' Visual Basic identifiers are case-insensitive, so code written as VL_ICMS or VL_ICMS_SUBST
    ''' binds to Vl_ICMS and Vl_ICMS_SUBST. Declaring a second field whose name differs only in case
    ''' would fail to compile.
    ''' </summary>
    Public Vl_ICMS As String
    Public Vl_ICMS_SUBST As String
    Public VL_PRODUTOS As String
    Public VL_TOTAL As String
    Public NR_IE As String
    Public CD_SINTEGRA As String
    Public NR_CPFCNPJ_DESTINATARIO As String
End Class

Public Class Conhecimento_Transporte_Outros_Doc_QE

    Public CD_CONHECIMENTO As String
    Public CD_ITEM As String
    Public CD_TIPO_DOCUMENTO As String
    Public DS_OUTROS As String
    Public NR_DOCUMENTO As String
    Public DT_EMISSAO As String
    Public VL_FISCAL As String
    Public DT_CADASTRO As String
    Public DT_ATUALIZACAO As String

End Class

''' <summary>
''' DS_PARCELA_EXTENSO and DS_INTERVALOS_VENCIMENTOS are text stored next to the numeric-looking
''' VL_PARCELA. Nothing here derives them from it, so they stay whatever was assigned, and the same
''' trio appears again in Notas_Emitidas_Parcelas_QE.
''' </summary>
Public Class Conhecimento_Transporte_Parcelas_QE

    Public CD_CONHECIMENTO As String
    Public NR_PARCELA As String
    Public DT_VENCIMENTO As String
    Public VL_PARCELA As String
    Public DT_CADASTRO As String
    Public DT_ATUALIZACAO As String
    Public DS_PARCELA_EXTENSO As String
    Public DS_INTERVALOS_VENCIMENTOS As String

End Class

''' <summary>
''' Carries both CD_CONHECIMENTO, the field the Conhecimento_Transporte_* detail classes repeat, and
''' a separate NR_CONHECIMENTO. No field has an initializer, so a new instance has every field
''' Nothing until each one is assigned.
''' </summary>
Public Class Conhecimento_Transporte_QE

    Public CD_CONHECIMENTO As String
    Public CD_EMPRESA As String
    Public CD_FILIAL As String
    Public CD_REMETENTE As String
    Public CD_DESTINATARIO As String
    Public CD_FORMA_PAGAMENTO As String
    Public CD_TRANSPORTADOR_EXPEDIDOR As String
    Public CD_TRANSPORTADOR_RECEBEDOR As String
    Public CD_CONSIGNATARIO As String
    Public CD_REDESPACHO As String
    Public CD_MOTORISTA As String
    Public CD_VEICULO As String
    Public CD_CME As String
    Public CD_CFOP As String
    Public CD_TOMADOR_SERVICO As String
    Public CD_TIPO_SERVICO As String
    Public CD_TIPO_CTE As String
    Public CD_TIPO_CONHECIMENTO As String
    Public CD_STATUS_CTE As String
    Public CD_STATUS_CTE_RETORNO As String
    Public CD_CIDADE_INICIAL As String
    Public CD_CIDADE_FINAL As String
    Public CD_FRETE As String
    Public DS_PRODUTO_PREDOMINANTE As String
    Public DS_CARACTERISTICAS_CARGA As String
    Public DS_OBS As String
    Public DS_NATUREZA_CARGA As String
    Public DS_SEC_CAT As String
    Public DS_MARCA As String
    Public DS_LOCAL As String
    Public DS_UF As String
    Public DT_EMISSAO As String
    Public DT_CADASTRO As String
    Public DT_ATUALIZACAO As String
    Public DT_PREVISAO_ENTREGA As String
    Public DS_STATUS_RETORNO_CTE As String
    Public DS_DIGEST_VALUE_CTE As String
    Public DS_CFOP As String
    Public HR_EMISSAO As String
    Public NR_CONHECIMENTO As String
    Public NR_PESO As String
    Public NR_COMPOE_CHAVE_CTE As String
    Public NR_LOTE_CTE As String
    Public NR_RECIBO_CTE As String
    Public NR_CHAVE_CTE As String
    Public NR_PROTOCOLO_CTE As String
    Public NR_PLACA As String
    Public PR_REDUCAO As String
    Public VL_CREDITO_OUTORGADO As String
    Public VL_FRETE As String
    Public AL_ICMS As String
    Public VL_DESPACHO As String
    Public VL_PEDAGIO As String
    Public VL_OUTROS As String
    Public VL_DESCONTO As String
    Public VL_TOTAL As String
    Public VL_BASE_ICMS As String
    Public VL_ICMS As String
    ''' <summary>
    ''' X_RETIRA, X_CONSIGNATARIO_PAGO and X_REDESPACHO_PAGO are Strings, not Booleans. With VB's =
    ''' operator a Nothing field compares equal to "", but calling a member such as Trim on a
    ''' Nothing field throws a NullReferenceException.
    ''' </summary>
    Public X_RETIRA As String
    Public X_CONSIGNATARIO_PAGO As String
    Public X_REDESPACHO_PAGO As String
    Public CD_STATUS As String
    Public DS_MOTIVO_CANCELAMENTO As String
    Public NR_FINALIDADE_CTE As String
    Public NR_TIPO_CTE As String
    Public DT_PROTOCOLO_CTE As String
    Public NR_AMBIENTE_CTE As String
    Public DS_VERSAO_CTE As String
    Public CD_MODALIDADE_CTE As String
    Public DS_SEGURADORA As String
    Public NR_APOLICE As String
    Public NR_AVERBACAO As String
    Public VL_MERCADORIA_SEGURO As String
    Public NR_RESPONSAVEL_SEGURO As String
    Public NR_SERIE As String
    Public CD_CARTEIRA As String
    Public PR_PIS As String
    Public PR_COFINS As String
    Public VL_PIS As String
    Public VL_COFINS As String
    Public VL_TOTAL_MERCADORIA As String
    Public CD_SERIE_NF As String
    Public CD_ENTIDADE_TITULOS_RECEBER As String
    Public DS_OBS_INTERNA As String
    Public VL_BASE_COMISSAO_MOTORISTA As String
    Public DT_CARREGAMENTO_CTE As String
    Public NR_TIPO_FORPAG As String
    Public NR_TIPO_MODAL_RODOVIARIO As String
    Public NR_CIOT As String
    Public VL_KMINICIAL As String
    Public VL_KMFINAL As String
    Public CD_REGIAO As String
    Public NR_CHAVE_CTE_ANULACAO As String
    Public DT_CTE_ANULACAO As String
    Public VL_TOTAL_TRIBUTOS As String
    Public NR_CHAVE_CONTINGENCIA As String
    Public CD_OUTROS_TOMADOR As String
    Public VL_RECEBER As String


End Class

#Region "Compras"

''' <summary>
''' Shares CD_ENTRADA with Notas_Compras_Parcelas_QE and Notas_Compras_QE, so items and parcelas can
''' be matched to a purchase header by equal CD_ENTRADA text.
''' </summary>
Public Class Notas_Compras_Itens_QE

    Public CD_ENTRADA As String
    Public CD_ITEM As String
    Public CD_MATERIAL As String
    Public CD_NATUREZA As String
    Public DS_MATERIAL As String
    ''' <summary>
    ''' Initialized to "UN", so New Notas_Compras_Itens_QE() gives DS_UNIDADE = "UN" while every
    ''' other field is Nothing. An item whose unit is never assigned still carries "UN", not an
    ''' empty value.
    ''' </summary>
    Public DS_UNIDADE As String = "UN"
    Public DS_NATUREZA As String
    Public DS_OBS As String
    Public NR_QUANTIDADE As String
    Public VL_UNITARIO As String
    Public VL_TOTAL As String
    Public AL_ICMS As String
    Public AL_ICMS_SUBST As String
    Public AL_MARGEM_SUBST As String
    Public AL_IPI As String
    Public AL_PIS As String
    Public AL_COFINS As String
    Public PR_REDUCAO As String
    Public PR_DESCONTO As String

End Class

''' <summary>
''' VL_PARCELA and VL_PARCELA_MOEDA are two independent text values. Nothing in the class derives
''' one from the other.
''' </summary>
Public Class Notas_Compras_Parcelas_QE

    Public CD_ENTRADA As String
    Public NR_PARCELA As String
    Public DT_VENCIMENTO As String
    Public VL_PARCELA As String
    Public VL_PARCELA_MOEDA As String

End Class

Public Class Notas_Compras_QE

    Public CD_ENTRADA As String
    Public CD_EMPRESA As String
    Public CD_FILIAL As String
    Public CD_ENTIDADE As String
    Public CD_TRANSPORTADOR As String
    Public CD_CARTEIRA As String
    Public CD_FORMA_PAGAMENTO As String
    Public CD_FRETE As String
    Public CD_STATUS As String
    Public DT_EMISSAO As String
    Public DT_ENTRADA As String
    Public DS_ESPECIE As String
    Public DS_OBS As String
    Public NR_DOCUMENTO As String
    Public NR_CHAVE_NFE As String
    Public DS_SERIE As String
    Public DS_SUBSERIE As String
    Public NR_PLACA As String
    Public VL_FRETENF As String
    Public VL_FRETEAP As String
    Public VL_SEGURO As String
    Public VL_OUTRAS As String
    Public VL_DESCONTO As String
    Public CD_SINTEGRA As String

End Class

''' <summary>
''' CD_VEICULO also appears in Conhecimento_Transporte_QE and Notas_Emitidas_QE, so instances of
''' those classes can reference a vehicle here by equal text.
''' </summary>
Public Class Veiculos_QE

    Public CD_VEICULO As String
    Public DS_VEICULO As String
    Public CD_TRANSPORTADOR As String
    Public DS_MOTORISTA As String
    Public NR_PLACA As String
    Public CD_UF_PLACA As String
    Public NR_ANTT As String

End Class

''' <summary>
''' CD_SERIE is the field that CD_SERIE_NF in Notas_Emitidas_QE and Conhecimento_Transporte_QE can
''' be compared against. NR_ULTIMA_NOTA holds text, so a next-number step must convert it to a
''' number and back; nothing here increments it.
''' </summary>
Public Class Serie_NF_QE

    Public CD_SERIE As String
    Public DS_SERIE As String
    Public CD_EMPRESA As String
    Public CD_FILIAL As String
    Public DS_SPED As String
    Public DS_ESPECIE_NF As String
    Public NR_ULTIMA_NOTA As String
    Public NR_SERIE_DANFE As String
    Public NR_LOTE_NFSE As String
End Class

#End Region

#Region "Vendas"

''' <summary>
''' Header for the sales classes that follow. All four classes pair CD_LANCAMENTO with NR_OPERACAO,
''' and all four default NR_OPERACAO to "1".
''' </summary>
Public Class Notas_Emitidas_QE

    Public CD_LANCAMENTO As String
    ''' <summary>
    ''' Initialized to "1", so a header created without setting NR_OPERACAO still matches items,
    ''' servicos and parcelas created the same way. If any one of them is changed, the others must
    ''' be changed to the same value to keep matching.
    ''' </summary>
    Public NR_OPERACAO As String = "1"
    Public CD_EMPRESA As String
    Public CD_FILIAL As String
    Public CD_ENTIDADE As String
    Public CD_TRANSPORTADOR As String
    Public CD_CARTEIRA As String
    Public CD_FORMA_PAGAMENTO As String
    Public CD_FRETE As String
    Public CD_STATUS As String
    Public CD_STATUS_NFE_RETORNO As String
    Public CD_SERIE_NF As String
    Public DT_EMISSAO As String
    Public DT_SAIDA As String
    Public HR_SAIDA As String
    Public DS_ESPECIE As String
    Public DS_MARCA As String
    Public DS_OBS As String
    Public DS_STATUS_RETORNO_NFE As String
    Public DS_DIGEST_VALUE_NFE As String
    Public DT_GERACAO_NSU As String
    Public NR_DOCUMENTO As String
    Public NR_COMPOE_CHAVE_NFE As String
    Public NR_NSU As String
    Public NR_PLACA As String
    Public NR_QUANTIDADE As String
    Public NR_PESO_BRUTO As String
    Public NR_PESO_LIQUIDO As String
    Public NR_LOTE_NFE As String
    Public NR_RECIBO_NFE As String
    ''' <summary>
    ''' Starts as an empty String, not Nothing, so members such as Length can be called on a new
    ''' instance without a null check. Every other String field in this class starts as Nothing.
    ''' </summary>
    Public NR_CHAVE_NFE As String = ""
    Public NR_PROTOCOLO_NFE As String
    Public VL_FRETE As String
    Public VL_SEGURO As String
    Public VL_OUTRAS As String
    Public VL_DESCONTO As String
    Public CD_VEICULO As String
    Public NR_FINALIDADE_NFE As String
    Public NR_TIPO_NFE As String
    Public DT_PROTOCOLO_NFE As String
    Public NR_AMBIENTE_NFE As String
    Public DS_VERSAO_NFE As String
    Public DS_MOTIVO_CANCELAMENTO As String
    Public NR_PROTOCOLO_NFSE As String
    Public DT_PROTOCOLO_NFSE As String
    Public CD_STATUS_NFSE As String
    Public DS_VERIFICACAO_NFSE As String
    Public DT_EMISSAO_NFSE As String
    Public NR_NUMERO_NFSE As String
    Public X_CANCELAMENTO_NFSE As String
    Public DT_CANCELAMENTO_NFSE As String
    Public NR_LOTE_NFSE As String
    Public NR_PROTOCOLO_NFE_CANCELAMENTO As String
    Public DT_PROTOCOLO_NFE_CANCELAMENTO As String
    Public DS_VERSAO_NFE_CANCELAMENTO As String
End Class

''' <summary>
''' A new item has NR_OPERACAO = "1" and DS_UNIDADE = "UN", matching the defaults of
''' Notas_Emitidas_QE and Notas_Compras_Itens_QE. Every other field is Nothing.
''' </summary>
Public Class Notas_Emitidas_Itens_QE

    Public CD_LANCAMENTO As String
    Public NR_OPERACAO As String = "1"
    Public CD_ITEM As String
    Public CD_MATERIAL As String
    Public CD_NATUREZA As String
    Public CD_VENDEDOR As String
    Public DS_MATERIAL As String
    Public DS_UNIDADE As String = "UN"
    Public DS_NATUREZA As String
    Public DS_OBS As String
    Public NR_QUANTIDADE As String
    Public VL_UNITARIO As String
    Public VL_TOTAL As String
    Public AL_ICMS As String
    Public AL_ICMS_SUBST As String
    Public AL_MARGEM_SUBST As String
    Public AL_IPI As String
    Public AL_PIS As String
    Public AL_COFINS As String
    Public PR_REDUCAO As String
    Public PR_COMISSAO As String
    Public PR_REDUCAO_ST As String
    Public PR_DESCONTO As String
    Public AL_FUNRURAL As String
End Class

''' <summary>
''' Uses the same two defaults as Notas_Emitidas_Itens_QE, NR_OPERACAO "1" and DS_UNIDADE "UN", so
''' service rows made without setting them line up with the header default.
''' </summary>
Public Class Notas_Emitidas_Servicos_QE
    Public CD_LANCAMENTO As String
    Public NR_OPERACAO As String = "1"
    Public CD_ITEM As String
    Public CD_NATUREZA As String
    Public CD_SERVICO As String
    Public CD_VENDEDOR As String
    Public DS_NATUREZA As String
    Public DS_SERVICO As String
    Public DS_UNIDADE As String = "UN"
    Public NR_QUANTIDADE As String
    Public VL_UNITARIO As String
    Public VL_TOTAL As String
    Public PR_COMISSAO As String
    Public AL_ISS As String
    Public AL_PIS As String
    Public AL_COFINS As String
    Public AL_IRRF As String
    Public AL_INSS As String
    Public AL_CSLL As String
    Public DS_OBS As String
End Class

''' <summary>
''' Besides NR_OPERACAO "1", each parcela carries its own CD_CARTEIRA, a field name Carteiras_QE
''' also uses. This value is independent of CD_CARTEIRA on the header.
''' </summary>
Public Class Notas_Emitidas_Parcelas_QE

    Public CD_LANCAMENTO As String
    Public NR_OPERACAO As String = "1"
    Public NR_PARCELA As String
    Public DT_VENCIMENTO As String
    Public VL_PARCELA As String
    Public DS_PARCELA_EXTENSO As String
    Public DS_INTERVALOS_VENCIMENTOS As String
    Public VL_PARCELA_MOEDA As String
    Public CD_CARTEIRA As String


End Class

#End Region

#Region "MateriasPrimas"

''' <summary>
''' Several key fields share names with the lookup classes below: CD_UNIDADE, CD_SUBGRUPO, CD_MARCA,
''' CD_GENERO and CD_CLASSIFICACAO. CD_TIPO_ITEM does not match Materiais_QE_Tipo_Item, whose field
''' is CD_TIPOITEM without the underscore, so code that pairs fields by name will not link those
''' two.
''' </summary>
Public Class Materiais_QE


    Public CD_MATERIAL As String
    Public CD_UNIDADE As String
    Public CD_SUBGRUPO As String
    Public CD_TIPO_ITEM As String
    Public CD_NATUREZA_DUF As String
    Public CD_NATUREZA_FUF As String
    Public CD_CODBARRA As String
    Public CD_MARCA As String
    Public CD_NCM As String
    Public CD_GENERO As String
    Public CD_IDENTIFICACAO As String
    Public CD_ORIGEM As String
    Public CD_LISTA_SERVICO As String
    Public CD_INTELIGENTE As String
    Public CD_CLASSIFICACAO As String
    Public CD_MUNICIPIO_SERVICO As String
    Public CD_CONTA_CTB As String
    Public DS_MATERIAL As String
    Public DS_MATERIAL_NF As String
    Public DS_OBSNF As String
    Public DS_OBS As String
    Public DS_CODIGO_TRIBUTACAO_NFSE As String
    Public AL_ISS As String
    Public AL_IPI As String
    Public AL_ICMS_DENTRO_UF As String
    Public NR_PERCENTUAL_COMISSAO As String
    Public NR_ESTOQUE_DISPONIVEL As String
    Public NR_ESTOQUE_RESERVADO As String
    Public NR_ESTOQUE_MINIMO As String
    Public NR_ESTOQUE_MAXIMO As String
    Public NR_DIAS_REPOSICAO As String
    Public NR_PESO_BRUTO As String
    Public NR_PESO_LIQUIDO As String
    Public NR_MARGEM_SITUACAO_TRIBUTARIA As String
    Public NR_PERCENTUAL_RED_ICMS As String
    Public NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES As String
    Public PR_INSS As String
    Public PR_II As String
    Public PR_IRRF As String
    Public VL_CUSTO_REPOSICAO As String
    Public VL_VENDA As String
    Public VL_MINIMO_VENDA As String
    Public VL_VALOR_PAUTA As String
    Public NR_SITTRIBUTARIA_ECF As String
    Public NR_INDICADOR_ARREDONDAMENTO As String
    Public NR_INDICADOR_PRODUCAO As String
    Public VL_MINIMO_RETENCAO_INSS As String
    Public VL_MINIMO_RETENCAO_INSS_PF As String
    Public VL_MINIMO_RETENCAO_ISS As String
    Public VL_MINIMO_RETENCAO_ISS_PF As String
    Public VL_MINIMO_RETENCAO_IRRF As String
    Public VL_MINIMO_RETENCAO_IRRF_PF As String
    Public AL_TRIBUTOS_NF As String
    Public AL_TRIBUTOS_NF_IMPORTACAO As String
    Public CD_NBS As String
    Public NR_PERCENTUAL_LUCRO As String
    ''' <summary>
    ''' All X_ flags from here down are Boolean and start False. A new material therefore reads as
    ''' every flag off, and "not set" cannot be told apart from False.
    ''' </summary>
    Public X_INCENTIVO_FISCAL As Boolean
    Public X_SERVICO As Boolean
    Public X_RETEM_IRRF As Boolean
    Public X_RETEM_INSS As Boolean
    Public X_RETEM_COFINS As Boolean
    Public X_RETEM_PIS As Boolean
    Public X_RETEM_CSSL As Boolean
    Public X_ISENTO_COFINS As Boolean
    Public X_ISENTO_PIS As Boolean
    Public X_RETEM_ISS As Boolean
    Public X_EXIBIR_PDV As Boolean

End Class

''' <summary>
''' Forma_Pagamento_Intervalos_QE repeats CD_FORMA_PAGAMENTO together with its own CD_ITEM, so one
''' instance here can correspond to several interval instances. The Boolean flags below start False.
''' </summary>
Public Class Forma_Pagamento_QE

    Public CD_FORMA_PAGAMENTO As String
    Public DS_FORMA_PAGAMENTO As String
    Public DS_ABREVIACAO As String
    Public DS_FORMA_PAGAMENTO_ECF As String
    Public CD_TIPO_PAGAMENTO As String
    Public CD_ENTIDADE_TEF As String
    Public CD_CARTEIRA_PDV As String
    Public X_DESCONTA_RETENCAO_PARCELAS As Boolean
    Public X_PDV As Boolean
    Public X_PDV_CONSULTA_CHEQUE As Boolean
    Public X_TEF As Boolean
    Public X_COPIA_CUPOM As Boolean
    Public X_ABRE_GAVETA_PDV As Boolean
    Public X_CARNE As Boolean

End Class

#Region "Tributos"
Public Class Materiais_QE_Classificacao

    Public CD_CLASSIFICACAO As String
    Public DS_CLASSIFICACAO As String
    Public DS_OBS As String

End Class

''' <summary>
''' X_SUBSTITUICAO is a String, unlike the Boolean flags in Materiais_QE, so it holds whatever text
''' was assigned.
''' </summary>
Public Class Materiais_SitTributaria_QE

    Public CD_SITTRIBUTARIA As String
    Public DS_SITTRIBUTARIA As String
    Public X_SUBSTITUICAO As String

End Class

Public Class Materiais_SitTributaria_ISS_QE

    Public CD_SITTRIBUTARIA_ISS As String
    Public DS_SITTRIBUTARIA_ISS As String

End Class

Public Class Materiais_SitTributaria_PIS_COFINS_QE

    Public CD_SITTRIBUTARIA_PIS_COFINS As String
    Public DS_SITTRIBUTARIA_PIS_COFINS As String

End Class

Public Class Materiais_SitTributaria_IPI_QE

    Public CD_SITTRIBUTARIA_IPI As String
    Public DS_SITTRIBUTARIA_IPI As String

End Class

#End Region

''' <summary>
''' CD_CME is the field name Conhecimento_Transporte_QE also uses. The DS_REGRA_* fields are plain
''' text, and nothing in this class evaluates them. The Boolean X_ flags start False, including
''' X_DESABILITA_CALCULO_IMPOSTOS.
''' </summary>
Public Class Naturezas_QE

    Public CD_CME As String
    Public CD_EMPRESA As String
    Public CD_TRANSACAO As String
    Public CD_CFOP_CONTRIBUINTE As String
    Public CD_CFOP_NAO_CONTRIBUINTE As String
    Public CD_CFOP_SERVICO As String
    Public CD_SITTRIBUTARIA_IPI_ENTRADA As String
    Public CD_SITTRIBUTARIA_IPI_SAIDA As String
    Public CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA As String
    Public CD_SITTRIBUTARIA_PIS_COFINS_SAIDA As String
    Public CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS As String
    Public CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS As String
    Public DS_SITTRIBUTARIA As String
    Public DS_CME As String
    Public DS_EXTENSAO_CONTABIL_AVISTA As String
    Public NR_MOD_BC As String
    Public NR_MOD_BCST As String
    Public NR_TRIBUTACAO_ISSQN As String
    Public CD_SITTRIBUTARIA_ISS As String
    Public DS_REGRA_BASE_ICMS As String
    Public DS_REGRA_VALOR_ICMS As String
    Public DS_REGRA_BASE_IPI As String
    Public DS_REGRA_VALOR_IPI As String
    Public DS_REGRA_BASE_PIS As String
    Public DS_REGRA_VALOR_PIS As String
    Public DS_REGRA_BASE_COFINS As String
    Public DS_REGRA_VALOR_COFINS As String
    Public CD_TIPO_BASE_INSS As String
    Public DS_REGRA_OBS_ITEM As String
    Public X_ESTOQUE As Boolean
    Public X_ATIVO As Boolean
    Public X_FATURAMENTO As Boolean
    Public X_CUSTO_MEDIO As Boolean
    Public X_DESABILITA_CALCULO_IMPOSTOS As Boolean
    Public X_TOTAL_PRODUTO_NFE As Boolean
    Public X_SITTRIBUTARIA As Boolean

End Class

Public Class Sped_Grupos_QE

    Public CD_GRUPO_SPED As String
    Public DS_GRUPO_SPED As String

End Class

''' <summary>
''' CD_GRUPO_SPED is also the only field of Sped_Grupos_QE besides its own DS_GRUPO_SPED, so a
''' Sped_QE instance can be matched to a group by equal text.
''' </summary>
Public Class Sped_QE

    Public CD_TABELA_SPED As String
    Public CD_GRUPO_SPED As String
    Public DS_TABELA_SPED As String
    Public DS_NCM As String
    Public NR_TIPO_REGISTRO As String
    Public DS_CLASSIFICACAO As String

End Class

#End Region

#Region "Cadastros de Materiais ."

#Region "Tipos de Itens ."

Public Class Materiais_QE_Tipo_Item

    Public CD_TIPOITEM As String
    Public DS_TIPOITEM As String

End Class

#End Region

#End Region

#Region "Tabelas de Genero ."
Public Class Materiais_QE_Generos

    Public CD_GENERO As String
    Public DS_GENERO As String
    Public DS_OBS As String

End Class

#End Region

#Region "Intervalos de Prazos de Formas de Pagamento ."

''' <summary>
''' NR_DIAS and NR_DIAS_LIMITE are text per CD_ITEM. Nothing here orders the items or checks one
''' value against the other.
''' </summary>
Public Class Forma_Pagamento_Intervalos_QE

    Public CD_FORMA_PAGAMENTO As String
    Public CD_ITEM As String
    Public NR_DIAS As String
    Public NR_DIAS_LIMITE As String

End Class

#End Region

#Region "Entidades Classificadas"

' Define os contribuintes ou classificações das entidades
Public Class Entidades_QE

    ''' <summary>
    ''' CD_ENTIDADE is the field that Notas_Compras_QE and Notas_Emitidas_QE also carry. The five X_
    ''' flags at the end are independent Booleans that all start False, so one entity can have
    ''' several of them set at once.
    ''' </summary>
    Public CD_ENTIDADE As String
    Public DS_ENTIDADE As String
    Public CD_CIDADE As String
    Public CD_FILIAL As String
    Public CD_CARTEIRA As String
    Public CD_FORMA_PAGAMENTO As String
    Public CD_FRETE As String
    Public DS_FANTASIA As String
    Public DS_ENDERECO As String
    Public DS_BAIRRO As String
    Public DS_LETRA As String
    ''' <summary>
    ''' Keeping NR_CEP and the NR_DDD and NR_TELEFONE fields as String preserves leading zeros and
    ''' punctuation. For example, "0123" stays "0123", where storing it in an Integer would turn it
    ''' into 123.
    ''' </summary>
    Public NR_CEP As String
    Public NR_NUMERO As String
    Public DS_COMPLEMENTO As String
    Public DS_HOME_PAGE As String
    Public DS_EMAIL As String
    Public DS_OBS As String
    Public NR_DDD As String
    Public NR_TELEFONE As String
    Public NR_DDD_FAX As String
    Public NR_FAX As String
    Public NR_DDD_CELULAR As String
    Public NR_CELULAR As String
    Public NR_CPFCNPJ As String
    Public NR_IE As String
    Public X_CLIENTE As Boolean
    Public X_FORNECEDOR As Boolean
    Public X_TRANSPORTADOR As Boolean
    Public X_VENDEDOR As Boolean
    Public X_FUNCIONARIO As Boolean

End Class

#End Region

#Region "SubGrupos de Materiais ."

''' <summary>
''' CD_GRUPO is the field Materiais_QE_Grupos holds, so a subgroup can be matched to its group by
''' equal text.
''' </summary>
Public Class Materiais_QE_SubGrupo

    Public CD_SUBGRUPO As String
    Public CD_GRUPO As String
    Public CD_CME_DUF As String
    Public CD_CME_FUF As String
    Public DS_SUBGRUPO As String
    Public DS_OBS As String

End Class

#End Region

#Region "Grupos de Materiais ."

Public Class Materiais_QE_Grupos

    Public CD_GRUPO As String
    Public DS_GRUPO As String
    Public DS_OBS As String

End Class

#End Region

#Region "Marcas de Materiais ."

Public Class Materiais_QE_Marca

    Public CD_MARCA As String
    Public DS_MARCA As String
    Public DS_OBS As String

End Class

#End Region

#Region "Unidade de Materiais ."

''' <summary>
''' NR_FATOR_CONVERSAO, NR_DOSAGEM and NR_CAPACIDADE are text. The only Boolean here is X_INTEIRA,
''' which starts False.
''' </summary>
Public Class Materiais_QE_Unidade

    Public CD_UNIDADE As String
    Public DS_UNIDADE As String
    Public DS_ABREVIATURA As String
    Public DS_OBS As String
    Public DS_UNIDADE_CTE As String
    Public NR_DOSAGEM As String
    Public NR_CAPACIDADE As String
    Public NR_FATOR_CONVERSAO As String
    Public AL_PIS As String
    Public AL_COFINS As String
    Public X_INTEIRA As Boolean

End Class

#End Region
