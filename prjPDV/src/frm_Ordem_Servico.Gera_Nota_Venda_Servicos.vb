' Turns the current user's pending service lines in TMP_IMPORTAR_LANCAMENTOS into a service
' invoice, then marks the source service orders and any linked budgets with status 2. It first
' checks three things: the order code on the form is numeric, at least one service row is pending,
' and an NFS series is configured. It then deletes the user's non-service temp rows, inserts the
' invoice header, reads back its identity and walks the temp rows, inserting one invoice item per
' service row and running the tax procedure for each. The method relies on shared module state:
' the CnBanco connection, the Codigo_Usuario, Codigo_Empresa and Codigo_Filial values, the
' Aliquota_* fields, and Codigo_Pesquisado, which carries the resulting invoice code back to the
' caller. Every table write is followed by a GravarMD5 call on the same key.
Imports ADODB
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Management
Imports System.Deployment.Application

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis"
    ''-----------------------------------------------------------------------------------------------------------------------------------------
    ''-----------------------------------------------------------------------------------------------------------------------------------------
    ''Declaração de Váriaveis
#End Region

#Region "Gera Pedido, Requisição e NF de Serviços"
    ''' <summary>
    ''' Returns True both when there is nothing to invoice and when the invoice was written, so
    ''' callers must read Codigo_Pesquisado to tell the two apart. Returns False on a failed
    ''' precondition, on a service with no usable nature code, or after an exception.
    ''' </summary>
    Private Function Gera_Nota_Venda_Servicos() As Boolean
        ' Exceptions from the database calls, from Long.Parse of the form fields or from CInt of
        ' configuration values are all caught at the end and reported there; none is rethrown.
        Try
            ' Nothing converts to False for a Boolean, so when the Catch block runs the function
            ' falls through to End Function and returns False.
            Gera_Nota_Venda_Servicos = Nothing
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            ''Declaração de Váriaveis
            Dim SQL As String = ""
            ''Verfica se o Código da Ordem é Válido
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            ''Verificando Se Código Pesquisado é Texto
            If Not IsNumeric(lbl_Cod.Text) Then Return False
            ''Verifica se Existe Serviço a Importar
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existem Serviço a Importar."
            ' DoEvents lets the status bar repaint before the next blocking database call. It also
            ' lets other queued UI events run in the middle of this process.
            Application.DoEvents()
            ''Busca Número de Serviços a Importar
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            If Busca_Count("TMP_IMPORTAR_LANCAMENTOS", "X_SERVICO = 1 AND CD_USUARIO = " & Codigo_Usuario) <= 0 Then
                ' Zero tells the caller that no invoice was created, while the True below signals
                ' that nothing failed. For example, a user whose temp rows all have X_SERVICO = 0
                ' gets Codigo_Pesquisado = 0 and a True result.
                Codigo_Pesquisado = 0
                Return True
            End If
            ''Separando a Série Fiscal das Notas de Serviço NFS / NFS-e
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Buscando Série NFS/NFS-e."
            ' The series is read from the order-service configuration for the current company and
            ' branch. Any non-numeric result aborts the run with a message before anything is
            ' written.
            Application.DoEvents()
            ''Declaração de Variáveis
            Dim Cd_Serie_Nfs As String = Busca_Campo_Tabela _
                                      (System.Reflection.MethodInfo.GetCurrentMethod.Name,
                                      "",
                                      "CD_SERIE_PADRAO_NFS",
                                      "TBL_CONFIGURACOES_ORDEM_SERVICO",
                                      "CD_EMPRESA = " & Codigo_Empresa &
                                      " AND CD_FILIAL = " & Codigo_Filial,
                                      "", "", False)
            ''Verifica se Existe Série Cadastrada
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            If Not IsNumeric(Cd_Serie_Nfs) Then
                ''Mensagem
                MsgBox("Nota Fiscal de Serviço não pode ser Gerada!" & vbNewLine &
                           "Não Existe Nenhuma Série para NFS/NFS-e Cadastrado. Verifique as Configurações de Ordem de Serviço." & vbNewLine &
                           "[Menu / Faturamento / Ordem de Serviço / Configurações]",
                           MsgBoxStyle.Exclamation, My.Application.Info.Title)
                ''Retorna
                Return False
            End If
            ''Números Sequênciais dos Documentos
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            Dim Nr_Ultima_Nota_Servico As String = 0
            Dim Nr_Ultima_Requisicao As String = 0
            Dim Nr_Ultimo_Pedido As String = 0
            ''Limpando Tabela Temporária
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            ' Only this user's rows flagged X_SERVICO = 0 are deleted. Other users' rows are
            ' untouched, and the service rows stay behind for the recordset loop below.
            Application.DoEvents()
            ''Limpando Tabela: [TMP_IMPORTAR_LANCAMENTOS]
            CnBanco.Execute("DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS " &
                            "WHERE X_SERVICO = 0 AND CD_USUARIO = " & Codigo_Usuario)
            ''Ajusta Número do Item
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            Ajusta_NrItens()
            ''Apresentando Mensagem de Execução
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Nota Fiscal de Serviço."
            ' The header insert that follows needs these fields. Long.Parse throws on empty or
            ' non-numeric client, wallet, payment-form or vendor text, which sends control to the
            ' Catch block. CInt of NR_IND_PRES throws the same way if the configuration value is
            ' not a number. Status and freight are fixed at 1. Style 112 gives the date as
            ' yyyymmdd. DS_OBS is written ending in "Ordem de Serviço Nr. " so order numbers can
            ' be appended later. Currency, quotation and indicator vendor become NULL when not
            ' numeric, and the quotation's comma becomes a dot, e.g. "5,25" is written as 5.25.
            Application.DoEvents()
            ''Gerando Dados da Nota Fiscal
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            ''Declaração de Variáveis
            Dim Tipo_Presenca As Integer
            ''Buscando [NR_IND_PRES]
            Tipo_Presenca = CInt(Busca_Campo_Tabela _
                                      (System.Reflection.MethodInfo.GetCurrentMethod.Name,
                                      "", "NR_IND_PRES", "TBL_NOTAS_FATURAMENTO_CONFIGURACOES",
                                      "CD_EMPRESA = " & Codigo_Empresa &
                                      " AND CD_FILIAL = " & Codigo_Filial, "", "", False))
            ''Inserindo Informações da Nota
            CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO " &
                                "(    CD_EMPRESA, " &
                                "    CD_FILIAL, " &
                                "    CD_CLIENTE, " &
                                "    CD_SERIE_NF, " &
                                "    CD_STATUS, " &
                                "    CD_ORDEM_SERVICO, " &
                                "    CD_CARTEIRA, " &
                                "    CD_FORMA_PAGAMENTO, " &
                                "    CD_FRETE, " &
                                "    CD_VENDEDOR, " &
                                "    CD_USUARIO, " &
                                "    CD_USUARIOAT, " &
                                "    DT_EMISSAO, " &
                                "    DT_CADASTRO, " &
                                "    DT_ATUALIZACAO, " &
                                "    DS_OBS, " &
                                "    CD_MOEDA, " &
                                "    VL_COTACAO, " &
                                "    CD_VENDEDOR_INDICADOR," &
                                "    NR_IND_PRES)" &
                                "VALUES " &
                                "(   " & Codigo_Empresa & ", " &
                                "   " & Codigo_Filial & ", " &
                                "   " & Long.Parse(txt_Cliente.Text) & ", " &
                                "    " & Cd_Serie_Nfs & ", " &
                                "    1, " &
                                "       " & lbl_Cod.Text & ", " &
                                "    " & Long.Parse(txt_Carteira.Text) & ", " &
                                "    " & Long.Parse(txt_FrPagto.Text) & ", " &
                                "    1, " &
                                "       " & Long.Parse(txt_Vendedor.Text) & ", " &
                                "    " & Codigo_Usuario & ", " &
                                "    " & Codigo_Usuario & ", " &
                                "    SUBSTRING(CONVERT(VARCHAR, GETDATE(), 112), 1, 10), " &
                                "    GETDATE(), " &
                                "    GETDATE(), " &
                                "     '" & Replace(txt_OBS.Text, "'", "''") & " - Ordem de Serviço Nr. '," &
                                "    " & If(IsNumeric(txt_Moeda.Text), txt_Moeda.Text, "NULL") & ", " &
                                "    " & If(IsNumeric(MoedaCliente.Vl_Ultima_Cotacao),
                                            Replace(MoedaCliente.Vl_Ultima_Cotacao, ",", "."), "NULL") & "," &
                                "    " & If(IsNumeric(txt_Vendedor_Indicador_Venda.Text),
                                            txt_Vendedor_Indicador_Venda.Text, "NULL") & "," &
                                Tipo_Presenca & ")")
            ''Montando Código da Nota
            Dim CD_Faturamento_NFS As String = Busca_Identity("TBL_NOTAS_FATURAMENTO")
            ''Método de Segurança
            ''------------------------------------------------------------------------------------------------------------
            GravarMD5(String.Format("CD_LANCAMENTO = {0}",
                                    CD_Faturamento_NFS),
                                    "TBL_NOTAS_FATURAMENTO", "")
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            ''Declaração de Variáveis
            Dim Ordem_Servico As String = ""
            ''Atualizando Valores do Documento
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            ''Verificação de Validação
            If IsNumeric(CD_Faturamento_NFS) Then
                ''Recordset
                Dim Rst_Servicos_A_Importar As New ADODB.Recordset
                ' Reused for every service row to read the material's in-state and out-of-state
                ' nature fields. It is opened and closed once per row inside the loop.
                Dim Rst_Servicos_Natureza_Estoque As New ADODB.Recordset
                ''Declaração de Propriedades
                With Rst_Servicos_Natureza_Estoque
                    .ActiveConnection = CnBanco
                    ' A client-side cursor fetches the result locally, which makes field reads and
                    ' RecordCount reliable on this recordset.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                ''-----------------------------------------------------------------------------------------------------------------------------------------
                ''Declaração de Recordset
                With Rst_Servicos_A_Importar
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount return the real row count, which the
                    ' check after the query depends on.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ''-----------------------------------------------------------------------------------------------------------------------------------------
                    '''SQL
                    SQL = "SELECT CD_LANCAMENTO, " &
                                     "CD_ITEM, " &
                                     "CD_IMPORTACAO, " &
                                     "CD_TIPO_DOCUMENTO, " &
                                     "DS_MATERIAL, " &
                                     "CD_MATERIAL, " &
                                     "X_SERVICO " &
                               "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " &
                               "WHERE (CD_USUARIO = " & Codigo_Usuario & ") " &
                               "ORDER BY CD_IMPORTACAO"
                    ' Ordering by CD_IMPORTACAO keeps the rows of one source order next to each
                    ' other. The order-status block below updates only when the value changes from
                    ' the previous row, so with rows 7, 7, 9 it runs once for 7 and once for 9.
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name,
                                         Me.Name,
                                         Rst_Servicos_A_Importar, SQL)
                    ' SQL is cleared after each open so a later branch cannot run a stale query by
                    ' accident.
                    SQL = String.Empty
                    ''Importando Itens
                    ''-----------------------------------------------------------------------------------------------------------------------------------------
                    If .RecordCount > 0 Then
                        ''Itens
                        Dim CD_ITEM As Integer = 1
                        ''Move First
                        .MoveFirst()
                        ''Declaração de Variáveis
                        Dim Cd_Natureza_Estoque As String = ""
                        ' The nature code and description are declared outside the loop, so they
                        ' keep the last service row's values until the next lookup overwrites
                        ' them. CD_ITEM above numbers invoice items from 1 and rises only when a
                        ' service item is inserted. For example, temp rows with CD_ITEM 2 and 5
                        ' become invoice items 1 and 2.
                        Dim Ds_Natureza_Estoque As String = ""
                        ' Both UF values are read once, from the new invoice code, before the
                        ' loop, so every item of this invoice uses the same in-state or
                        ' out-of-state choice.
                        Dim UF_Cliente As String = ""
                        ' The comparison below is an exact string match, so any difference in the
                        ' two returned values selects the out-of-state columns.
                        Dim UF_Filial As String = ""
                        ''Capturando UF do Cliente
                        UF_Cliente = Busca_UF_Cliente(CD_Faturamento_NFS)
                        ''Capturando UF da Filial
                        UF_Filial = Busca_UF_Filial(CD_Faturamento_NFS)
                        ''Loop de Recordset
                        While Not .EOF
                            ''Filtrando se Serviço é Lançado para Ignorar Demais Serviços
                            ''------------------------------------------------------------------------------------------------------------------------------------
                            If Rst_Servicos_A_Importar.Fields("X_SERVICO").Value = True Then
                                ''Fechando Recordset
                                With Rst_Servicos_Natureza_Estoque
                                    ' The previous row's lookup must be closed first, because ADO
                                    ' raises an error when Open is called on a recordset that is
                                    ' already open.
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                                    ''------------------------------------------------------------------------------------------------------------------------------------
                                    '''SQL
                                    SQL = "SELECT CD_CME_DUF, " &
                                                     "CD_CME_FUF, " &
                                                     "DS_CME_DUF, " &
                                                     "DS_CME_FUF " &
                                              "FROM DBO.SEL_MATERIAIS " &
                                              "WHERE (CD_MATERIAL = " & Rst_Servicos_A_Importar.Fields("CD_MATERIAL").Value & ")"
                                    ' The first row returned for CD_MATERIAL is read. If the
                                    ' material is missing, reading Fields on the empty recordset
                                    ' raises an ADO error, and the Catch block then makes the
                                    ' function return False.
                                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name,
                                                    Me.Name,
                                                    Rst_Servicos_Natureza_Estoque, SQL)
                                    SQL = String.Empty
                                    ''Pesquisando Natureza Dentro do Estoque
                                    ''Filtrando se Operação Será Dentro ou Fora do Estado
                                    ''------------------------------------------------------------------------------------------------------------------------------------
                                    If UF_Cliente = UF_Filial Then
                                        ''Pegando Natureza de Estoque
                                        If Not IsDBNull(.Fields("CD_CME_DUF").Value) Then
                                            ' Client and branch share a UF, e.g. both "SP", so the
                                            ' in-state columns CD_CME_DUF and DS_CME_DUF are used.
                                            Cd_Natureza_Estoque = .Fields("CD_CME_DUF").Value
                                        Else
                                            ' A NULL code becomes an empty string so the IsNumeric
                                            ' check below rejects it and stops the run.
                                            Cd_Natureza_Estoque = ""
                                        End If
                                        If Not IsDBNull(.Fields("DS_CME_DUF").Value) Then
                                            ' The description is copied into the item's DS_CME
                                            ' with its apostrophes doubled.
                                            Ds_Natureza_Estoque = .Fields("DS_CME_DUF").Value
                                        Else
                                            Ds_Natureza_Estoque = ""
                                        End If
                                    Else
                                        ''Pegando Natureza de Estoque
                                        If Not IsDBNull(.Fields("CD_CME_FUF").Value) Then
                                            ' The UF values differ, so the out-of-state columns
                                            ' CD_CME_FUF and DS_CME_FUF are used.
                                            Cd_Natureza_Estoque = .Fields("CD_CME_FUF").Value
                                        Else
                                            ' A NULL out-of-state code also becomes empty and is
                                            ' rejected by the IsNumeric check that follows.
                                            Cd_Natureza_Estoque = ""
                                        End If
                                        If Not IsDBNull(.Fields("DS_CME_FUF").Value) Then
                                            Ds_Natureza_Estoque = .Fields("DS_CME_FUF").Value
                                        Else
                                            Ds_Natureza_Estoque = ""
                                        End If
                                    End If
                                    ' Closing here is what lets the next row reopen the same
                                    ' recordset object.
                                    .Close()
                                End With
                                ''Valida Natureza de Estoque de Serviços que são Importantes
                                ''------------------------------------------------------------------------------------------------------------------------------------
                                If Not IsNumeric(Cd_Natureza_Estoque) Then
                                    ' Names the service that lacks a numeric nature code, closes
                                    ' the main recordset and returns False. This method does not
                                    ' remove the header or any items it has already inserted.
                                    MsgBox("Natureza do Estoque do Serviço: " &
                                           .Fields("DS_MATERIAL").Value &
                                           " não está Configurado no Cadastro de Serviços!" & vbNewLine &
                                           "Favor Verificar Configurações.", MsgBoxStyle.Exclamation,
                                           My.Application.Info.Title)
                                    ''Limpa Recordset
                                    .Close()
                                    ''Destruindo Objeto
                                    Rst_Servicos_A_Importar = Nothing
                                    ''Sai da Rotina
                                    Return False
                                End If
                            End If
                            '' INICIO - BUSCA DE ALIQUOTAS
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then
                                Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name,
                                      "",
                                      "AL_ICMS",
                                      "TMP_IMPORTAR_LANCAMENTOS",
                                      "CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value &
                                      " AND CD_ITEM = " & Rst_Servicos_A_Importar.Fields("CD_ITEM").Value &
                                      " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)
                                ' In both branches the three withholding rates are reset to the
                                ' text "0,00" for each row. The item insert then reads them
                                ' through CDbl, which parses them with the current culture, and
                                ' replaces commas with dots for SQL. For example, "0,00" becomes
                                ' 0, and a value of 1,5 under a comma-decimal culture is written
                                ' as 1.5. The insert reads them only after Get_Aliquota_Impostos
                                ' has run for the row.
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            Else
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            End If
                            '' FIM - BUSCA DE ALIQUOTAS
                            ''Filtrando se Serviço para Lançar uma Nota Fiscal de Serviço
                            ''-----------------------------------------------------------------------------------------------------------------------------------------
                            If Rst_Servicos_A_Importar.Fields("X_SERVICO").Value = True Then
                                ''Pengando Aliquotas do Serviço
                                ''------------------------------------------------------------------------------------------------------------------------------------
                                Get_Aliquota_Impostos(Cd_Natureza_Estoque, Rst_Servicos_A_Importar.Fields("CD_MATERIAL").Value)
                                ''Apresentando Mensagem de Execução
                                ''------------------------------------------------------------------------------------------------------------------------------------
                                frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                                ' The item insert copies its data from the temp row matched by
                                ' user and CD_ITEM. It writes VL_TOTAL into both VL_TOTAL and
                                ' VL_BASE_ISS and takes AL_ISS from the temp row. The nature code
                                ' and description come from the lookup above, and the invoice item
                                ' number comes from the CD_ITEM counter. If several temp rows of
                                ' this user share one CD_ITEM, each of them is inserted under the
                                ' same invoice item number.
                                Application.DoEvents()
                                ''Inserindo Item do serviço no Faturamento
                                ''------------------------------------------------------------------------------------------------------------------------------------
                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS" &
                                                "(CD_LANCAMENTO, " &
                                                "CD_ITEM, " &
                                                "CD_VENDEDOR, " &
                                                "CD_SERVICO, " &
                                                "CD_USUARIO, " &
                                                "CD_USUARIOAT, " &
                                                "CD_CME, " &
                                                "DS_CME, " &
                                                "NR_QUANTIDADE, " &
                                                "VL_UNITARIO, " &
                                                "VL_TOTAL, " &
                                                "VL_BASE_ISS, " &
                                                "AL_ISS, " &
                                                "AL_IRRF, " &
                                                "AL_INSS, " &
                                                "AL_CSLL, " &
                                                "DS_SERVICO, " &
                                                "DS_UNIDADE, " &
                                                "PR_COMISSAO, " &
                                                "PR_DESCONTO_ITEM, " &
                                                "VL_DESCONTO_ITEM, " &
                                                "DS_INFO_ADICIONAL_NFE, " &
                                                "DT_ATUALIZACAO, " &
                                                "VL_UNITARIO_MOEDA, " &
                                                "VL_TOTAL_MOEDA)" &
                                                "SELECT " &
                                                "   " & CD_Faturamento_NFS & ", " &
                                                "   " & CD_ITEM & ", " &
                                                "   CD_VENDEDOR, " &
                                                "   CD_MATERIAL, " &
                                                "   " & Codigo_Usuario & ", " &
                                                "   " & Codigo_Usuario & ", " &
                                               "   " & Cd_Natureza_Estoque & ", " &
                                               "   '" & Replace(Ds_Natureza_Estoque, "'", "''") & "', " &
                                                "   NR_QUANTIDADE, " &
                                                "   VL_UNITARIO, " &
                                                "   VL_TOTAL, " &
                                                "   VL_TOTAL, " &
                                                "   AL_ISS, " &
                                                Replace(CDbl(Aliquota_IRRF), ",", ".") & ", " &
                                                Replace(CDbl(Aliquota_INSS), ",", ".") & ", " &
                                                Replace(CDbl(Aliquota_CSLL), ",", ".") & ", " &
                                                "   DS_MATERIAL, " &
                                                "   DS_UNIDADE, " &
                                                "   PR_COMISSAO, " &
                                                "   PR_DESCONTO, " &
                                                "   VL_DESCONTO, " &
                                                "   DS_OBS, " &
                                                "   GETDATE()     , VL_UNITARIO_MOEDA, " &
                                                "   VL_TOTAL_MOEDA " &
                                                "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " &
                                                "WHERE CD_USUARIO = " & Codigo_Usuario & " " &
                                                "AND CD_ITEM = " & Rst_Servicos_A_Importar.Fields("CD_ITEM").Value & "")

                                ''Inserindo Informações Adicionais da Lei Transparência
                                ''------------------------------------------------------------------------------------------------------------------------------------
                                Lei_Transparencia_Servicos(Me, "", CD_Faturamento_NFS, CD_ITEM)
                                ''Incrementando CD_ITEM
                                ''------------------------------------------------------------------------------------------------------------------------------------
                                CD_ITEM += 1
                                ''Atualizando Impostos
                                ''------------------------------------------------------------------------------------------------------------------------------------
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Impostos."
                                ' By this point the counter has already been incremented, while
                                ' Lei_Transparencia_Servicos received the value from before the
                                ' increment.
                                Application.DoEvents()
                                ' The procedure receives CD_ITEM - 1, which is the number of the
                                ' item just inserted. For example, after the first service the
                                ' counter is 2 and the procedure is called for item 1. The
                                ' optional IRRF reprocessing that follows runs once per service
                                ' item whenever X_Reprocessar_IRRF_NF is True.
                                CnBanco.Execute("EXEC SP_CALCULA_IMPOSTOS_NOTAS_FATURAMENTO_SERVICOS " &
                                                          CD_Faturamento_NFS & ", " &
                                                          (CD_ITEM - 1) & ", " &
                                                          Cd_Natureza_Estoque & ", " &
                                                          Rst_Servicos_A_Importar.Fields("CD_MATERIAL").Value)
                                ''Reprocessar IRRF
                                If X_Reprocessar_IRRF_NF = True Then Call Procedures.Reprocessar_IRRF_Retido(CD_Faturamento_NFS)
                            End If
                            ''Captando o Cd da Ordem de Serviço
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) AndAlso
                                    Not Ordem_Servico = .Fields("CD_IMPORTACAO").Value.ToString Then
                                ''ID da Ordem de Serviço
                                Ordem_Servico = .Fields("CD_IMPORTACAO").Value
                                ''Muda Status da Ordem
                                ''------------------------------------------------------------------------------------------------------------------------------------
                                frm_Principal.st_Status.Text = "Atualizando Status da Ordem de Serviço."
                                ' Runs when CD_IMPORTACAO is numeric and, compared as text,
                                ' differs from the previous order handled. Ordem_Servico starts
                                ' empty, so the first numeric value always triggers it.
                                Application.DoEvents()
                                ' The source order moves to status 2 and its hash is recorded
                                ' right after, following the same pattern as every other write
                                ' here.
                                CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET " &
                                                "CD_STATUS = 2 " &
                                                "WHERE CD_ORDEM = " & Ordem_Servico)
                                ''--------------------------------------------------------------------------------------------
                                ''Versionando Informação
                                ''--------------------------------------------------------------------------------------------
                                GravarMD5(String.Format("CD_ORDEM = {0}",
                                                        Ordem_Servico),
                                          "TBL_ORDEM_SERVICO", "")
                                ''Atualizando Observações
                                ''------------------------------------------------------------------------------------------------------------------------------------
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                ' Appends the order number with a space on each side to DS_OBS.
                                ' With orders 7 and 9, "... Ordem de Serviço Nr. " becomes "...
                                ' Ordem de Serviço Nr.  7  9 ", and the invoice hash is then
                                ' recorded again.
                                Application.DoEvents()
                                ''Inserindo Código da Ordem de Serviço na Tabela de Faturamento
                                ''-------------------------------------------------------------------------------------------------------------------------------------------------------
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET " &
                                                "DS_OBS = DS_OBS + ' " & Ordem_Servico & " ' " &
                                                "WHERE CD_LANCAMENTO = " & CD_Faturamento_NFS)
                                ''--------------------------------------------------------------------------------------------
                                ''Versionando Informação
                                ''----------------------------------------------------------------------------------------
                                GravarMD5(String.Format("CD_LANCAMENTO = {0}",
                                                        CD_Faturamento_NFS),
                                          "TBL_NOTAS_FATURAMENTO", "")
                            End If
                            ''Reposicionando Recordset
                            System.Windows.Forms.Application.DoEvents()
                            ' DoEvents before each MoveNext keeps the form responsive during long
                            ' imports.
                            .MoveNext()
                        End While
                    End If
                    ''Fecha Recordset
                    .Close()
                    ''Destruindo Objeto
                    Rst_Servicos_A_Importar = Nothing
                    ' The nature recordset was already closed inside the loop, so only the
                    ' references are released here.
                    Rst_Servicos_Natureza_Estoque = Nothing
                End With
                ''Verificando Se Existe Orcamento Relacionado a Ordem de Serviço
                ''-----------------------------------------------------------------------------------------------------------------------------------------
                ''Declaração de Variáveis
                Dim Rst_Tabela_Orcamento As New ADODB.Recordset
                ' Linked budgets are found in two ways: through TBL_ORCAMENTOS.CD_ORDEM_SERVICO
                ' and through the CD_ORCAMENTO stored on the order itself. A budget found both
                ' ways is set to status 2 twice. Both queries use lbl_Cod.Text, the order on the
                ' form, not the CD_IMPORTACAO values seen in the loop.
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
                Application.DoEvents()
                With Rst_Tabela_Orcamento
                    .ActiveConnection = CnBanco
                    ' A client-side cursor again makes RecordCount a true count for the check
                    ' after the query.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' lbl_Cod.Text was checked with IsNumeric at the start, so it is placed
                    ' directly in the WHERE clause.
                    SQL = "SELECT CD_ORDEM_SERVICO, " &
                          "       CD_ORCAMENTO " &
                          "FROM DBO.TBL_ORCAMENTOS " &
                          "WHERE (CD_ORDEM_SERVICO = " & lbl_Cod.Text & ")"
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name,
                                         Me.Name,
                                         Rst_Tabela_Orcamento, SQL)
                    SQL = String.Empty
                    ''Verificando se a Query Trouxe Dados
                    ''-----------------------------------------------------------------------------------------------------------------------------------------
                    If .RecordCount > 0 Then
                        ''Loop de Recordset
                        ''-----------------------------------------------------------------------------------------------------------------------------------------
                        Do While Not .EOF
                            ''Validando Ordem de Serviço Vinculada
                            ''-----------------------------------------------------------------------------------------------------------------------------------------
                            If IsNumeric(.Fields("CD_ORDEM_SERVICO").Value) Then
                                ''Apresentando Mensagem de Execução
                                ''-----------------------------------------------------------------------------------------------------------------------------------------
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento [" & .Fields("CD_ORCAMENTO").Value & "] Vinculado."
                                ' Each budget row whose CD_ORDEM_SERVICO is numeric gets status 2,
                                ' followed by a hash on CD_ORCAMENTO.
                                Application.DoEvents()
                                ''Atualizando Status do Orçamento
                                ''-----------------------------------------------------------------------------------------------------------------------------------------
                                CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS " &
                                                "SET CD_STATUS = 2 " &
                                                "WHERE CD_ORCAMENTO = " &
                                                .Fields("CD_ORCAMENTO").Value)
                                ''--------------------------------------------------------------------------------------------
                                ''Versionando Informação
                                ''-------------------------------------------------------------------------------------------
                                GravarMD5(String.Format("CD_ORCAMENTO = {0}",
                                                        Rst_Tabela_Orcamento.Fields("CD_ORCAMENTO").Value),
                                              "TBL_ORCAMENTOS", "")
                            End If
                            ''Reposicionando Ponteiro do Recordset
                            ''-----------------------------------------------------------------------------------------------------------------------------------------
                            .MoveNext()
                        Loop
                    End If
                    ''Verificando Se Existe Orcamento Relacionado a Ordem de Serviço
                    ''-----------------------------------------------------------------------------------------------------------------------------------------
                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
                    Application.DoEvents()
                    ' The same recordset object is reused for the second query, so it is closed
                    ' first to avoid ADO's already-open error.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                    ' Reads the budget reference stored on the order row itself.
                    SQL = "SELECT CD_ORDEM, " &
                          "       CD_ORCAMENTO " &
                          "FROM DBO.TBL_ORDEM_SERVICO " &
                          "WHERE (CD_ORDEM = " & lbl_Cod.Text & ")"
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name,
                                         Me.Name,
                                         Rst_Tabela_Orcamento, SQL)
                    SQL = String.Empty
                    ''Verificando se a Query Trouxe Dados
                    ''-----------------------------------------------------------------------------------------------------------------------------------------
                    If .RecordCount > 0 AndAlso
                                IsNumeric(.Fields("CD_ORCAMENTO").Value) Then
                        ''Apresentando Mensagem de Execução
                        ''-----------------------------------------------------------------------------------------------------------------------------------------
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento [" & .Fields("CD_ORCAMENTO").Value & "] Vinculado."
                        ' Only the first returned row is examined. IsNumeric in the condition
                        ' skips a NULL or empty CD_ORCAMENTO, so an order without a budget updates
                        ' nothing.
                        Application.DoEvents()
                        ''Atualizando Status do Orçamento
                        ''-----------------------------------------------------------------------------------------------------------------------------------------
                        CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS " &
                                        "SET CD_STATUS = 2 " &
                                        "WHERE CD_ORCAMENTO = " &
                                        .Fields("CD_ORCAMENTO").Value)
                        ''Versionando Informação
                        ''-------------------------------------------------------------------------------------------------------------------------------------------------------
                        GravarMD5(String.Format("CD_ORCAMENTO = {0}",
                                                Rst_Tabela_Orcamento.Fields("CD_ORCAMENTO").Value),
                                      "TBL_ORCAMENTOS", "")
                    End If
                    ''Destruindo Recordset
                    ''-----------------------------------------------------------------------------------------------------------------------------------------
                    .Close()
                    ' The recordset was closed just above, and the reference is released here.
                    Rst_Tabela_Orcamento = Nothing
                End With
            End If
            ' On success the caller receives the new invoice code. This assignment also runs when
            ' Busca_Identity yielded a non-numeric value, in which case the item, order and budget
            ' steps above were skipped.
            Codigo_Pesquisado = CD_Faturamento_NFS
            ''Concluído...
            ''-----------------------------------------------------------------------------------------------------------------------------------------
            Return True
        Catch ex As Exception
            Dim st As New StackTrace(True)
            ' Building the trace from the exception with file info makes frame 0 the point where
            ' it was thrown. GetFileLineNumber returns 0 when no debug symbols are available.
            st = New StackTrace(ex, True)
            ' Trata_Erros receives the message, the method name, the line and the form's type
            ' name. Afterwards the function returns False because of the default value set at the
            ' start.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " &
                             System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                             "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString, Me.GetType.Name, Nothing)
        End Try
    End Function

    Private Sub Gerar_Requisicao()
    End Sub

    Private Sub Gera_Pedido()
    End Sub
#End Region

End Class
