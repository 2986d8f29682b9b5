' Reads every row of the freight-document table through the form's CnBanco_Box connection with
' ADODB and turns each row into a Conhecimento_Transporte_QE. The objects are collected in the
' form-level Lista_Conhecimento_Transporte, which is the method's only result, since it returns
' nothing. The loop also relies on the shared recordset field TbPesquisa_Dados and on the global
' values in Variaveis for company, branch and the status bar. CnBanco_Box must already be ready
' for queries before this runs. Any exception is passed to Trata_Erros and not rethrown, so the
' list may hold only the rows read before the failure.
Imports ADODB

Imports Mivorio.Utilitarios

Imports TalneTix ' Variaveis Publicas
Imports TalneTix.Negocios
Imports TalneTix.Repositorio
Imports TalneTix.Entities

Imports nMivorio.IntegracaoContabil.KIT
Imports nMivorio.Utils
Imports nMivorio.Configuracoes

Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Lista_Conhecimento_Transporte in a single pass: it builds a fixed SELECT, opens a
    ''' read-only client-side recordset, copies each row's fields into a new entity and appends it,
    ''' then closes the recordset. Callers read the list afterwards; an empty table gives an empty
    ''' but non-null list, while a failure midway leaves the list partly filled.
    ''' </summary>
    Private Sub Get_Conhecimento_Transporte()
        Try
            ' A single variable is used as the row buffer; it is replaced with a fresh instance
            ' after each Add further down, so each list entry is its own object.
            Dim Conhecimento_Transporte As New Conhecimento_Transporte_QE

            ' The list is recreated on every call, so calling the method twice replaces the
            ' earlier results instead of appending duplicates.
            Lista_Conhecimento_Transporte = New List(Of Conhecimento_Transporte_QE)

            ' A new recordset is created on each call and stored in the shared form field, which
            ' the Catch block inspects to decide whether it must be closed.
            TbPesquisa_Dados = New ADODB.Recordset

            ' Coloca mensagem no Statusbar
            Variaveis.st_Status.Text = "Aguarde... Carregando Conhecimentos de Transporte - PE."
            ' DoEvents lets the form repaint so the status text becomes visible before the query
            ' blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            Dim SQL_Texto As String = ""

            ' The connection is assigned before Open, which is why Open below passes no connection
            ' argument.
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                ' With a client-side cursor ADO fetches the whole result locally, so RecordCount
                ' below is an accurate count rather than -1. ADO also gives a static cursor
                ' whatever type is requested in Open.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' The query is built by concatenation from fixed column names, with no WHERE clause
            ' and no user input, so every row in the table is returned. Each column piece except
            ' the last must end in a comma and a space, or the SQL breaks.
            SQL_Texto = "SELECT "

            ' The loop reads fields by name, so the order of columns here does not matter. Every
            ' name read in the loop must still appear in this list, or the Fields lookup fails at
            ' run time.
            SQL_Texto = SQL_Texto + "CD_CONHECIMENTO, "

            SQL_Texto = SQL_Texto + "CD_EMPRESA, "

            SQL_Texto = SQL_Texto + "CD_USUARIO, "
            SQL_Texto = SQL_Texto + "CD_USUARIOAT, "
            SQL_Texto = SQL_Texto + "CD_REMETENTE, "
            SQL_Texto = SQL_Texto + "CD_DESTINATARIO, "
            SQL_Texto = SQL_Texto + "CD_FORMA_PAGAMENTO, "
            SQL_Texto = SQL_Texto + "CD_TRANSPORTADOR_EXPEDIDOR, "
            SQL_Texto = SQL_Texto + "CD_TRANSPORTADOR_RECEBEDOR, "
            SQL_Texto = SQL_Texto + "CD_CONSIGNATARIO, "
            SQL_Texto = SQL_Texto + "CD_REDESPACHO, "
            SQL_Texto = SQL_Texto + "CD_MOTORISTA, "
            SQL_Texto = SQL_Texto + "CD_VEICULO, "
            SQL_Texto = SQL_Texto + "CD_NATUREZA, "
            SQL_Texto = SQL_Texto + "CD_CFOP, "
            SQL_Texto = SQL_Texto + "CD_TOMADOR_SERVICO, "
            SQL_Texto = SQL_Texto + "CD_TIPO_SERVICO, "
            SQL_Texto = SQL_Texto + "CD_TIPO_CTE, "
            SQL_Texto = SQL_Texto + "CD_TIPO_CONHECIMENTO, "
            SQL_Texto = SQL_Texto + "CD_STATUS, "
            SQL_Texto = SQL_Texto + "CD_STATUS_CTE_RETORNO, "
            SQL_Texto = SQL_Texto + "CD_CIDADE_INICIAL, "
            SQL_Texto = SQL_Texto + "CD_CIDADE_FINAL, "
            SQL_Texto = SQL_Texto + "CD_FRETE, "
            SQL_Texto = SQL_Texto + "DS_PRODUTO_PREDOMINANTE, "
            SQL_Texto = SQL_Texto + "DS_CARACTERISTICAS_CARGA, "
            SQL_Texto = SQL_Texto + "DS_OBS, "
            SQL_Texto = SQL_Texto + "DS_NATUREZA_CARGA, "
            SQL_Texto = SQL_Texto + "DS_SEC_CAT, "
            SQL_Texto = SQL_Texto + "DS_MARCA, "
            SQL_Texto = SQL_Texto + "DS_LOCAL, "
            SQL_Texto = SQL_Texto + "DS_UF, "
            SQL_Texto = SQL_Texto + "DT_EMISSAO, "
            SQL_Texto = SQL_Texto + "DT_CADASTRO, "
            SQL_Texto = SQL_Texto + "DT_ATUALIZACAO, "
            SQL_Texto = SQL_Texto + "DT_PREVISAO_ENTREGA, "
            SQL_Texto = SQL_Texto + "DS_STATUS_RETORNO_CTE, "
            SQL_Texto = SQL_Texto + "DS_DIGEST_VALUE_CTE, "
            SQL_Texto = SQL_Texto + "DS_CFOP, "
            SQL_Texto = SQL_Texto + "HR_EMISSAO, "
            SQL_Texto = SQL_Texto + "NR_CONHECIMENTO, "
            SQL_Texto = SQL_Texto + "NR_PESO, "
            SQL_Texto = SQL_Texto + "NR_COMPOE_CHAVE_CTE, "
            SQL_Texto = SQL_Texto + "NR_LOTE_CTE, "
            SQL_Texto = SQL_Texto + "NR_RECIBO_CTE, "
            SQL_Texto = SQL_Texto + "NR_CHAVE_CTE, "
            SQL_Texto = SQL_Texto + "NR_PROTOCOLO_CTE, "
            SQL_Texto = SQL_Texto + "NR_PLACA, "
            SQL_Texto = SQL_Texto + "PR_REDUCAO, "
            SQL_Texto = SQL_Texto + "VL_CREDITO_OUTORGADO, "
            SQL_Texto = SQL_Texto + "VL_FRETE, "
            SQL_Texto = SQL_Texto + "AL_ICMS, "
            SQL_Texto = SQL_Texto + "VL_DESPACHO, "
            SQL_Texto = SQL_Texto + "VL_PEDAGIO, "
            SQL_Texto = SQL_Texto + "VL_OUTROS, "
            SQL_Texto = SQL_Texto + "VL_DESCONTO, "
            SQL_Texto = SQL_Texto + "VL_TOTAL, "
            SQL_Texto = SQL_Texto + "VL_BASE_ICMS, "
            SQL_Texto = SQL_Texto + "VL_ICMS, "
            SQL_Texto = SQL_Texto + "X_RETIRA, "
            SQL_Texto = SQL_Texto + "X_CONSIGNATARIO_PAGO, "
            SQL_Texto = SQL_Texto + "X_REDESPACHO_PAGO, "
            SQL_Texto = SQL_Texto + "DS_MOTIVO_CANCELAMENTO, "
            SQL_Texto = SQL_Texto + "NR_FINALIDADE_CTE, "
            SQL_Texto = SQL_Texto + "NR_TIPO_CTE, "
            SQL_Texto = SQL_Texto + "DT_PROTOCOLO_CTE, "
            SQL_Texto = SQL_Texto + "NR_AMBIENTE_CTE, "
            SQL_Texto = SQL_Texto + "DS_VERSAO_CTE, "
            SQL_Texto = SQL_Texto + "CD_MODALIDADE_CTE, "
            SQL_Texto = SQL_Texto + "DS_SEGURADORA, "
            SQL_Texto = SQL_Texto + "NR_APOLICE, "
            SQL_Texto = SQL_Texto + "NR_AVERBACAO, "
            SQL_Texto = SQL_Texto + "VL_MERCADORIA_SEGURO, "
            SQL_Texto = SQL_Texto + "NR_RESPONSAVEL_SEGURO, "
            SQL_Texto = SQL_Texto + "NR_SERIE, "
            SQL_Texto = SQL_Texto + "X_GRAVOU_XML_FTP, "
            SQL_Texto = SQL_Texto + "CD_CARTEIRA, "
            SQL_Texto = SQL_Texto + "CD_CHAVE_MIVORIO_TRIBUTARIO, "
            SQL_Texto = SQL_Texto + "CD_STATUS_INTEGRACAO_MIVORIO, "
            SQL_Texto = SQL_Texto + "PR_PIS, "
            SQL_Texto = SQL_Texto + "PR_COFINS, "
            SQL_Texto = SQL_Texto + "VL_PIS, "
            SQL_Texto = SQL_Texto + "VL_COFINS, "
            SQL_Texto = SQL_Texto + "VL_TOTAL_MERCADORIA, "
            SQL_Texto = SQL_Texto + "CD_SERIE_NF, "
            SQL_Texto = SQL_Texto + "CD_ENTIDADE_TITULOS_RECEBER, "
            SQL_Texto = SQL_Texto + "DS_OBS_INTERNA, "
            SQL_Texto = SQL_Texto + "VL_BASE_COMISSAO_MOTORISTA, "
            SQL_Texto = SQL_Texto + "DT_CARREGAMENTO_CTE, "
            SQL_Texto = SQL_Texto + "NR_TIPO_FORPAG, "
            SQL_Texto = SQL_Texto + "X_REGISTRO_EXCLUIDO, "
            SQL_Texto = SQL_Texto + "NR_TIPO_MODAL_RODOVIARIO, "
            SQL_Texto = SQL_Texto + "NR_CIOT, "
            SQL_Texto = SQL_Texto + "DS_CARACT_ADICIONAL_TRANSPORTE, "
            SQL_Texto = SQL_Texto + "DS_CARACT_ADICIONAL_SERVICO, "
            SQL_Texto = SQL_Texto + "DS_FUNCIONARIO_EMISSOR_CTE, "
            SQL_Texto = SQL_Texto + "NR_PREVISAO_DATA, "
            SQL_Texto = SQL_Texto + "DT_PREVISAO_INICIO, "
            SQL_Texto = SQL_Texto + "DT_PREVISAO_FIM, "
            SQL_Texto = SQL_Texto + "NR_PREVISAO_HORA, "
            SQL_Texto = SQL_Texto + "HR_PREVISAO_INICIO, "
            SQL_Texto = SQL_Texto + "HR_PREVISAO_FIM, "
            SQL_Texto = SQL_Texto + "X_ENTREGA_NF, "
            SQL_Texto = SQL_Texto + "NR_CPF_CNPJ_ENTREGA_NF, "
            SQL_Texto = SQL_Texto + "DS_NOME_ENTREGA_NF, "
            SQL_Texto = SQL_Texto + "DS_LOGRADOURO_ENTREGA_NF, "
            SQL_Texto = SQL_Texto + "NR_ENTREGA_NF, "
            SQL_Texto = SQL_Texto + "DS_COMPLEMENTO_ENTREGA_NF, "
            SQL_Texto = SQL_Texto + "DS_BAIRRO_ENTREGA_NF, "
            SQL_Texto = SQL_Texto + "CD_CIDADE_ENTREGA_NF, "
            SQL_Texto = SQL_Texto + "NR_CHAVE_CTE_ANULACAO, "
            SQL_Texto = SQL_Texto + "DT_CTE_ANULACAO, "
            SQL_Texto = SQL_Texto + "VL_TOTAL_TRIBUTOS, "
            SQL_Texto = SQL_Texto + "NR_TAMANHO_XML, "

            ' When a column is added, it must go before VL_RECEBER or the comma must be moved,
            ' because the last column carries no trailing comma before FROM.
            SQL_Texto = SQL_Texto + "CD_OUTROS_TOMADOR, "
            SQL_Texto = SQL_Texto + "VL_RECEBER "

            ' The trailing space on each piece keeps FROM and ORDER BY from running into the
            ' preceding word.
            SQL_Texto = SQL_Texto + "FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE "

            SQL_Texto = SQL_Texto + "ORDER BY "
            ' Sorting by CD_CONHECIMENTO fixes the list order: entries are appended in ascending
            ' document code.
            SQL_Texto = SQL_Texto + "CD_CONHECIMENTO"

            ' Only the SQL text is passed because the recordset already has its ActiveConnection.
            ' adLockReadOnly means the import never writes back to the source table through this
            ' recordset.
            TbPesquisa_Dados.Open(SQL_Texto, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            ' Once the recordset is open the query text is no longer needed, so the variable is
            ' cleared.
            SQL_Texto = String.Empty

            ' The RecordCount guard skips the loop for an empty result. Close below still runs in
            ' that case because it sits outside the If.
            If TbPesquisa_Dados.RecordCount > 0 Then
                Do While TbPesquisa_Dados.EOF = False

                    ' Field("name").Value is assigned straight to the property. Unguarded
                    ' assignments like this one assume the column is never NULL; any conversion
                    ' error ends the whole load in the Catch.
                    Conhecimento_Transporte.CD_CONHECIMENTO = TbPesquisa_Dados("CD_CONHECIMENTO").Value

                    ' Company and branch come from the global Variaveis, not from the row's
                    ' CD_EMPRESA column. Every imported document is therefore stamped with the
                    ' currently selected company and branch.
                    Conhecimento_Transporte.CD_EMPRESA = Variaveis.Codigo_Empresa
                    Conhecimento_Transporte.CD_FILIAL = Variaveis.Codigo_Filial

                    ' Remetente, destinatario, forma de pagamento and veiculo are read without an
                    ' IsDBNull check, so the import expects these columns to always hold a value.
                    Conhecimento_Transporte.CD_REMETENTE = TbPesquisa_Dados("CD_REMETENTE").Value
                    Conhecimento_Transporte.CD_DESTINATARIO = TbPesquisa_Dados("CD_DESTINATARIO").Value
                    Conhecimento_Transporte.CD_FORMA_PAGAMENTO = TbPesquisa_Dados("CD_FORMA_PAGAMENTO").Value
                    ' The guarded pattern is used for nullable columns: when the value is DBNull
                    ' the property is simply not set, so it keeps whatever default a fresh
                    ' Conhecimento_Transporte_QE has.
                    If IsDBNull(TbPesquisa_Dados("CD_TRANSPORTADOR_EXPEDIDOR").Value) = False Then Conhecimento_Transporte.CD_TRANSPORTADOR_EXPEDIDOR = TbPesquisa_Dados("CD_TRANSPORTADOR_EXPEDIDOR").Value
                    If IsDBNull(TbPesquisa_Dados("CD_TRANSPORTADOR_RECEBEDOR").Value) = False Then Conhecimento_Transporte.CD_TRANSPORTADOR_RECEBEDOR = TbPesquisa_Dados("CD_TRANSPORTADOR_RECEBEDOR").Value
                    If IsDBNull(TbPesquisa_Dados("CD_REDESPACHO").Value) = False Then Conhecimento_Transporte.CD_REDESPACHO = TbPesquisa_Dados("CD_REDESPACHO").Value
                    If IsDBNull(TbPesquisa_Dados("CD_MOTORISTA").Value) = False Then Conhecimento_Transporte.CD_MOTORISTA = TbPesquisa_Dados("CD_MOTORISTA").Value
                    Conhecimento_Transporte.CD_VEICULO = TbPesquisa_Dados("CD_VEICULO").Value

                    ' The source column CD_NATUREZA is stored in the entity's CD_CME property; the
                    ' names differ on the two sides.
                    Conhecimento_Transporte.CD_CME = TbPesquisa_Dados("CD_NATUREZA").Value
                    Conhecimento_Transporte.CD_CFOP = TbPesquisa_Dados("CD_CFOP").Value
                    If IsDBNull(TbPesquisa_Dados("CD_TOMADOR_SERVICO").Value) = False Then Conhecimento_Transporte.CD_TOMADOR_SERVICO = TbPesquisa_Dados("CD_TOMADOR_SERVICO").Value
                    Conhecimento_Transporte.CD_TIPO_SERVICO = TbPesquisa_Dados("CD_TIPO_SERVICO").Value
                    Conhecimento_Transporte.CD_TIPO_CTE = TbPesquisa_Dados("CD_TIPO_CTE").Value
                    Conhecimento_Transporte.CD_TIPO_CONHECIMENTO = TbPesquisa_Dados("CD_TIPO_CONHECIMENTO").Value

                    ' The single CD_STATUS column feeds two properties, CD_STATUS_CTE and
                    ' CD_STATUS, so both start with the same value for every imported row.
                    Conhecimento_Transporte.CD_STATUS_CTE = TbPesquisa_Dados("CD_STATUS").Value
                    Conhecimento_Transporte.CD_STATUS = TbPesquisa_Dados("CD_STATUS").Value


                    ' Only this retorno status is guarded; the CD_CIDADE_INICIAL, CD_CIDADE_FINAL
                    ' and CD_FRETE lines after it are read directly and so must not be NULL.
                    If IsDBNull(TbPesquisa_Dados("CD_STATUS_CTE_RETORNO").Value) = False Then Conhecimento_Transporte.CD_STATUS_CTE_RETORNO = TbPesquisa_Dados("CD_STATUS_CTE_RETORNO").Value
                    Conhecimento_Transporte.CD_CIDADE_INICIAL = TbPesquisa_Dados("CD_CIDADE_INICIAL").Value
                    Conhecimento_Transporte.CD_CIDADE_FINAL = TbPesquisa_Dados("CD_CIDADE_FINAL").Value
                    Conhecimento_Transporte.CD_FRETE = TbPesquisa_Dados("CD_FRETE").Value

                    If IsDBNull(TbPesquisa_Dados("DS_PRODUTO_PREDOMINANTE").Value) = False Then Conhecimento_Transporte.DS_PRODUTO_PREDOMINANTE = TbPesquisa_Dados("DS_PRODUTO_PREDOMINANTE").Value
                    If IsDBNull(TbPesquisa_Dados("DS_CARACTERISTICAS_CARGA").Value) = False Then Conhecimento_Transporte.DS_CARACTERISTICAS_CARGA = TbPesquisa_Dados("DS_CARACTERISTICAS_CARGA").Value

                    ' DS_OBS is the one field that gets a substitute instead of the default: a
                    ' NULL observation becomes the single character ".". For example, a row with
                    ' DS_OBS NULL produces an entity whose DS_OBS is ".".
                    If IsDBNull(TbPesquisa_Dados("DS_OBS").Value) = False Then Conhecimento_Transporte.DS_OBS = TbPesquisa_Dados("DS_OBS").Value Else Conhecimento_Transporte.DS_OBS = "."

                    If IsDBNull(TbPesquisa_Dados("DS_NATUREZA_CARGA").Value) = False Then Conhecimento_Transporte.DS_NATUREZA_CARGA = TbPesquisa_Dados("DS_NATUREZA_CARGA").Value
                    If IsDBNull(TbPesquisa_Dados("DS_SEC_CAT").Value) = False Then Conhecimento_Transporte.DS_SEC_CAT = TbPesquisa_Dados("DS_SEC_CAT").Value
                    If IsDBNull(TbPesquisa_Dados("DS_MARCA").Value) = False Then Conhecimento_Transporte.DS_MARCA = TbPesquisa_Dados("DS_MARCA").Value
                    If IsDBNull(TbPesquisa_Dados("DS_LOCAL").Value) = False Then Conhecimento_Transporte.DS_LOCAL = TbPesquisa_Dados("DS_LOCAL").Value
                    If IsDBNull(TbPesquisa_Dados("DS_UF").Value) = False Then Conhecimento_Transporte.DS_UF = TbPesquisa_Dados("DS_UF").Value
                    ' All four date columns are unguarded, so a NULL in DT_EMISSAO, DT_CADASTRO,
                    ' DT_ATUALIZACAO or DT_PREVISAO_ENTREGA sends the whole method to the Catch at
                    ' that row.
                    Conhecimento_Transporte.DT_EMISSAO = TbPesquisa_Dados("DT_EMISSAO").Value
                    Conhecimento_Transporte.DT_CADASTRO = TbPesquisa_Dados("DT_CADASTRO").Value
                    Conhecimento_Transporte.DT_ATUALIZACAO = TbPesquisa_Dados("DT_ATUALIZACAO").Value
                    Conhecimento_Transporte.DT_PREVISAO_ENTREGA = TbPesquisa_Dados("DT_PREVISAO_ENTREGA").Value
                    If IsDBNull(TbPesquisa_Dados("DS_STATUS_RETORNO_CTE").Value) = False Then Conhecimento_Transporte.DS_STATUS_RETORNO_CTE = TbPesquisa_Dados("DS_STATUS_RETORNO_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("DS_DIGEST_VALUE_CTE").Value) = False Then Conhecimento_Transporte.DS_DIGEST_VALUE_CTE = TbPesquisa_Dados("DS_DIGEST_VALUE_CTE").Value
                    ' DS_CFOP is read without a DBNull guard, unlike the retorno and digest fields
                    ' around it.
                    Conhecimento_Transporte.DS_CFOP = TbPesquisa_Dados("DS_CFOP").Value
                    If IsDBNull(TbPesquisa_Dados("HR_EMISSAO").Value) = False Then Conhecimento_Transporte.HR_EMISSAO = TbPesquisa_Dados("HR_EMISSAO").Value
                    If IsDBNull(TbPesquisa_Dados("NR_CONHECIMENTO").Value) = False Then Conhecimento_Transporte.NR_CONHECIMENTO = TbPesquisa_Dados("NR_CONHECIMENTO").Value
                    If IsDBNull(TbPesquisa_Dados("NR_PESO").Value) = False Then Conhecimento_Transporte.NR_PESO = TbPesquisa_Dados("NR_PESO").Value

                    If IsDBNull(TbPesquisa_Dados("NR_COMPOE_CHAVE_CTE").Value) = False Then Conhecimento_Transporte.NR_COMPOE_CHAVE_CTE = TbPesquisa_Dados("NR_COMPOE_CHAVE_CTE").Value

                    ' The CT-e processing fields (lote, recibo, chave, protocolo) are each
                    ' optional here. A row with only some of them filled keeps defaults for the
                    ' rest.
                    If IsDBNull(TbPesquisa_Dados("NR_LOTE_CTE").Value) = False Then Conhecimento_Transporte.NR_LOTE_CTE = TbPesquisa_Dados("NR_LOTE_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("NR_RECIBO_CTE").Value) = False Then Conhecimento_Transporte.NR_RECIBO_CTE = TbPesquisa_Dados("NR_RECIBO_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("NR_CHAVE_CTE").Value) = False Then Conhecimento_Transporte.NR_CHAVE_CTE = TbPesquisa_Dados("NR_CHAVE_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("NR_PROTOCOLO_CTE").Value) = False Then Conhecimento_Transporte.NR_PROTOCOLO_CTE = TbPesquisa_Dados("NR_PROTOCOLO_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("NR_PLACA").Value) = False Then Conhecimento_Transporte.NR_PLACA = TbPesquisa_Dados("NR_PLACA").Value
                    If IsDBNull(TbPesquisa_Dados("PR_REDUCAO").Value) = False Then Conhecimento_Transporte.PR_REDUCAO = TbPesquisa_Dados("PR_REDUCAO").Value
                    If IsDBNull(TbPesquisa_Dados("VL_CREDITO_OUTORGADO").Value) = False Then Conhecimento_Transporte.VL_CREDITO_OUTORGADO = TbPesquisa_Dados("VL_CREDITO_OUTORGADO").Value
                    ' The money and rate fields below are all guarded individually, so a NULL
                    ' VL_PEDAGIO, for example, leaves only that property at its default while the
                    ' others still copy.
                    If IsDBNull(TbPesquisa_Dados("AL_ICMS").Value) = False Then Conhecimento_Transporte.AL_ICMS = TbPesquisa_Dados("AL_ICMS").Value
                    If IsDBNull(TbPesquisa_Dados("VL_DESPACHO").Value) = False Then Conhecimento_Transporte.VL_DESPACHO = TbPesquisa_Dados("VL_DESPACHO").Value
                    If IsDBNull(TbPesquisa_Dados("VL_PEDAGIO").Value) = False Then Conhecimento_Transporte.VL_PEDAGIO = TbPesquisa_Dados("VL_PEDAGIO").Value
                    If IsDBNull(TbPesquisa_Dados("VL_OUTROS").Value) = False Then Conhecimento_Transporte.VL_OUTROS = TbPesquisa_Dados("VL_OUTROS").Value
                    If IsDBNull(TbPesquisa_Dados("VL_DESCONTO").Value) = False Then Conhecimento_Transporte.VL_DESCONTO = TbPesquisa_Dados("VL_DESCONTO").Value
                    If IsDBNull(TbPesquisa_Dados("VL_TOTAL").Value) = False Then Conhecimento_Transporte.VL_TOTAL = TbPesquisa_Dados("VL_TOTAL").Value
                    If IsDBNull(TbPesquisa_Dados("VL_BASE_ICMS").Value) = False Then Conhecimento_Transporte.VL_BASE_ICMS = TbPesquisa_Dados("VL_BASE_ICMS").Value
                    If IsDBNull(TbPesquisa_Dados("VL_ICMS").Value) = False Then Conhecimento_Transporte.VL_ICMS = TbPesquisa_Dados("VL_ICMS").Value
                    If IsDBNull(TbPesquisa_Dados("X_RETIRA").Value) = False Then Conhecimento_Transporte.X_RETIRA = TbPesquisa_Dados("X_RETIRA").Value

                    ' The two paid flags for consignatario and redespacho are copied without a
                    ' NULL check, unlike X_RETIRA just above.
                    Conhecimento_Transporte.X_CONSIGNATARIO_PAGO = TbPesquisa_Dados("X_CONSIGNATARIO_PAGO").Value
                    Conhecimento_Transporte.X_REDESPACHO_PAGO = TbPesquisa_Dados("X_REDESPACHO_PAGO").Value

                    If IsDBNull(TbPesquisa_Dados("DS_MOTIVO_CANCELAMENTO").Value) = False Then Conhecimento_Transporte.DS_MOTIVO_CANCELAMENTO = TbPesquisa_Dados("DS_MOTIVO_CANCELAMENTO").Value
                    ' The CT-e purpose, type, protocol date, environment, version and modality
                    ' fields are all optional, each copied only when the column holds a value.
                    If IsDBNull(TbPesquisa_Dados("NR_FINALIDADE_CTE").Value) = False Then Conhecimento_Transporte.NR_FINALIDADE_CTE = TbPesquisa_Dados("NR_FINALIDADE_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("NR_TIPO_CTE").Value) = False Then Conhecimento_Transporte.NR_TIPO_CTE = TbPesquisa_Dados("NR_TIPO_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("DT_PROTOCOLO_CTE").Value) = False Then Conhecimento_Transporte.DT_PROTOCOLO_CTE = TbPesquisa_Dados("DT_PROTOCOLO_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("NR_AMBIENTE_CTE").Value) = False Then Conhecimento_Transporte.NR_AMBIENTE_CTE = TbPesquisa_Dados("NR_AMBIENTE_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("DS_VERSAO_CTE").Value) = False Then Conhecimento_Transporte.DS_VERSAO_CTE = TbPesquisa_Dados("DS_VERSAO_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("CD_MODALIDADE_CTE").Value) = False Then Conhecimento_Transporte.CD_MODALIDADE_CTE = TbPesquisa_Dados("CD_MODALIDADE_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("DS_SEGURADORA").Value) = False Then Conhecimento_Transporte.DS_SEGURADORA = TbPesquisa_Dados("DS_SEGURADORA").Value

                    ' Insurance details (seguradora, apolice, averbacao, value and responsible
                    ' party) are independent optional fields; none is required for a row to
                    ' import.
                    If IsDBNull(TbPesquisa_Dados("NR_APOLICE").Value) = False Then Conhecimento_Transporte.NR_APOLICE = TbPesquisa_Dados("NR_APOLICE").Value
                    If IsDBNull(TbPesquisa_Dados("NR_AVERBACAO").Value) = False Then Conhecimento_Transporte.NR_AVERBACAO = TbPesquisa_Dados("NR_AVERBACAO").Value

                    If IsDBNull(TbPesquisa_Dados("VL_MERCADORIA_SEGURO").Value) = False Then Conhecimento_Transporte.VL_MERCADORIA_SEGURO = TbPesquisa_Dados("VL_MERCADORIA_SEGURO").Value

                    If IsDBNull(TbPesquisa_Dados("NR_RESPONSAVEL_SEGURO").Value) = False Then Conhecimento_Transporte.NR_RESPONSAVEL_SEGURO = TbPesquisa_Dados("NR_RESPONSAVEL_SEGURO").Value
                    If IsDBNull(TbPesquisa_Dados("NR_SERIE").Value) = False Then Conhecimento_Transporte.NR_SERIE = TbPesquisa_Dados("NR_SERIE").Value


                    If IsDBNull(TbPesquisa_Dados("CD_CARTEIRA").Value) = False Then Conhecimento_Transporte.CD_CARTEIRA = TbPesquisa_Dados("CD_CARTEIRA").Value

                    ' PIS and COFINS rates and amounts are copied as stored. Nothing here
                    ' recomputes an amount from its rate and base.
                    If IsDBNull(TbPesquisa_Dados("PR_PIS").Value) = False Then Conhecimento_Transporte.PR_PIS = TbPesquisa_Dados("PR_PIS").Value
                    If IsDBNull(TbPesquisa_Dados("PR_COFINS").Value) = False Then Conhecimento_Transporte.PR_COFINS = TbPesquisa_Dados("PR_COFINS").Value
                    If IsDBNull(TbPesquisa_Dados("VL_PIS").Value) = False Then Conhecimento_Transporte.VL_PIS = TbPesquisa_Dados("VL_PIS").Value
                    If IsDBNull(TbPesquisa_Dados("VL_COFINS").Value) = False Then Conhecimento_Transporte.VL_COFINS = TbPesquisa_Dados("VL_COFINS").Value

                    If IsDBNull(TbPesquisa_Dados("VL_TOTAL_MERCADORIA").Value) = False Then Conhecimento_Transporte.VL_TOTAL_MERCADORIA = TbPesquisa_Dados("VL_TOTAL_MERCADORIA").Value
                    ' CD_SERIE_NF is unguarded, so the series code must be present for every row.
                    Conhecimento_Transporte.CD_SERIE_NF = TbPesquisa_Dados("CD_SERIE_NF").Value

                    ' These fields cover receivables, internal notes, commission base, loading
                    ' date, payment type, road modal and CIOT; each is copied only when its column
                    ' is non-NULL.
                    If IsDBNull(TbPesquisa_Dados("CD_ENTIDADE_TITULOS_RECEBER").Value) = False Then Conhecimento_Transporte.CD_ENTIDADE_TITULOS_RECEBER = TbPesquisa_Dados("CD_ENTIDADE_TITULOS_RECEBER").Value
                    If IsDBNull(TbPesquisa_Dados("DS_OBS_INTERNA").Value) = False Then Conhecimento_Transporte.DS_OBS_INTERNA = TbPesquisa_Dados("DS_OBS_INTERNA").Value
                    If IsDBNull(TbPesquisa_Dados("VL_BASE_COMISSAO_MOTORISTA").Value) = False Then Conhecimento_Transporte.VL_BASE_COMISSAO_MOTORISTA = TbPesquisa_Dados("VL_BASE_COMISSAO_MOTORISTA").Value
                    If IsDBNull(TbPesquisa_Dados("DT_CARREGAMENTO_CTE").Value) = False Then Conhecimento_Transporte.DT_CARREGAMENTO_CTE = TbPesquisa_Dados("DT_CARREGAMENTO_CTE").Value
                    If IsDBNull(TbPesquisa_Dados("NR_TIPO_FORPAG").Value) = False Then Conhecimento_Transporte.NR_TIPO_FORPAG = TbPesquisa_Dados("NR_TIPO_FORPAG").Value
                    If IsDBNull(TbPesquisa_Dados("NR_TIPO_MODAL_RODOVIARIO").Value) = False Then Conhecimento_Transporte.NR_TIPO_MODAL_RODOVIARIO = TbPesquisa_Dados("NR_TIPO_MODAL_RODOVIARIO").Value
                    If IsDBNull(TbPesquisa_Dados("NR_CIOT").Value) = False Then Conhecimento_Transporte.NR_CIOT = TbPesquisa_Dados("NR_CIOT").Value

                    ' The kilometre fields are set to 0 on every row, since the query selects no
                    ' column for them.
                    Conhecimento_Transporte.VL_KMINICIAL = 0
                    Conhecimento_Transporte.VL_KMFINAL = 0

                    ' The anulacao key and date are normally both set or both left default, but
                    ' each is guarded separately, so a row may carry one without the other.
                    If IsDBNull(TbPesquisa_Dados("NR_CHAVE_CTE_ANULACAO").Value) = False Then Conhecimento_Transporte.NR_CHAVE_CTE_ANULACAO = TbPesquisa_Dados("NR_CHAVE_CTE_ANULACAO").Value
                    If IsDBNull(TbPesquisa_Dados("DT_CTE_ANULACAO").Value) = False Then Conhecimento_Transporte.DT_CTE_ANULACAO = TbPesquisa_Dados("DT_CTE_ANULACAO").Value
                    If IsDBNull(TbPesquisa_Dados("VL_TOTAL_TRIBUTOS").Value) = False Then Conhecimento_Transporte.VL_TOTAL_TRIBUTOS = TbPesquisa_Dados("VL_TOTAL_TRIBUTOS").Value
                    ' The last two fields read are the two columns appended at the end of the
                    ' SELECT; both are optional.
                    If IsDBNull(TbPesquisa_Dados("CD_OUTROS_TOMADOR").Value) = False Then Conhecimento_Transporte.CD_OUTROS_TOMADOR = TbPesquisa_Dados("CD_OUTROS_TOMADOR").Value
                    If IsDBNull(TbPesquisa_Dados("VL_RECEBER").Value) = False Then Conhecimento_Transporte.VL_RECEBER = TbPesquisa_Dados("VL_RECEBER").Value

                    ' Add stores the current buffer object, which is why a new instance is needed
                    ' before the next row is read.
                    Lista_Conhecimento_Transporte.Add(Conhecimento_Transporte)

                    ' A fresh object for the next row means guarded fields skipped because of NULL
                    ' start from defaults, instead of keeping the previous row's values.
                    Conhecimento_Transporte = New Conhecimento_Transporte_QE

                    ' MoveNext is what advances toward EOF; without it the loop would keep
                    ' re-reading the first row forever.
                    TbPesquisa_Dados.MoveNext()
                Loop
            End If
            ' Closing here covers both the empty and the non-empty case, because the call sits
            ' after End If.
            TbPesquisa_Dados.Close()

            ' Setting the field to Nothing releases the recordset. A later failure in another call
            ' then finds no stale open recordset in this field.
            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            ' State 1 is ADO's adStateOpen, so Close is attempted only on a recordset that is
            ' actually open, which avoids a second error inside the handler. The Nothing check
            ' covers a failure that happens before a recordset exists.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            ' The exception is handed to Trata_Erros with the current method's name and the form's
            ' name, then swallowed. Callers get no signal and should not assume the list is
            ' complete after an error.
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class
