Imports ADODB
Imports System.Reflection

Partial Public Class frm_Pre_Venda
    Inherits System.Windows.Forms.Form

#Region " Namespaces "

#End Region

#Region " Declarações "

#End Region

#Region " Rotinas "

    ''' <summary>
    ''' Turns the saved pre-sale shown in lbl_Cod into a sales note. All checks and confirmations
    ''' come before the transaction starts, so any exit up to there leaves only the temporary rows
    ''' behind. lbl_Cod.Text is placed unquoted in every statement, so it must be numeric.
    ''' </summary>
    Private Sub Gera_Nota_Venda()

        '/// VARIÁVEIS
        Dim Lnb_Ultimo_Codigo_Lancamento As String = ""
        ' Shared buffer, cleared after each recordset is opened so an old statement is not reused
        ' by mistake.
        Dim Lnb_SQL As String = ""

        Try

            '/// CASO O LANÇAMENTO AINDA NÃO ESTEJA SALVO, REGRESSA
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            ' Inside the nested With CnBanco blocks, a leading dot refers to the connection, not
            ' this form.
            With frm_Principal

                '/// VALIDA CAMPOS DA TELA CADASTRO/EDIÇÃO - ABA INTERNO
                If Funcoes.Verifica_ErrorProvider(Me, .ErrorProvider) = True Then

                    '/// MSG AO USUÁRIO
                    MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    '/// COLOCA FOCO NO CAMPO COM PROBLEMA
                    Seta_Foco_Erro(.ErrorProvider, Me)

                    '/// SAI DA ROTINA
                    Exit Sub

                End If

                '/// FAZ TRATAMENTO PARA A GERAÇÃO DA PRÉ-VENDA PARA NF
                Dim Numero_Serie_NF As String

                '/// VARIAVEIS ICMS ST - LEI DA TRANSPARENCIA
                Dim Vl_Total_Servico As String = 0
                ' These three are only ever set to zero here. In the service insert they fill
                ' AL_IRRF, AL_INSS and AL_CSLL, in that order.
                Dim Al_ISS_Servico As String = 0
                Dim Vl_CSLL_Servico As String = 0
                Dim Vl_Base_ISS_Servico As String = 0

                '/// PEGA UF DA FILIAL
                Dim Ds_UF_Empresa As String = .st_UF.Text

                '/// GERA NOTA COM ITENS E SERVIÇOS
                Dim X_Gerou_Servico As Boolean = False

                '/// ATUALIZA STATUS
                .st_Status.Text = "Aguarde... Verificando se Atualiza Data Saída NF."
                ' Lets the status text repaint before the blocking database calls that follow.
                Application.DoEvents()

                '/// DATA / HORA DE SAÍDA
                Dim X_Atualiza_Data_Saida_NF As Boolean = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "",
                                                                              "X_DATA_HORA_SAIDA_NF",
                                                                              "TBL_EMPRESAS_FILIAIS",
                                                                              "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

                '/// CONFIGURADO PARA ATUALIZAR A DATA / HORA DE SAÍDA DO DOCUMENTO
                Dim X_Data_Saida As String = "", X_Hora_Saida As String = ""
                ' When the branch flag is off, both stay empty and the insert writes NULL for
                ' DT_SAIDA and HR_SAIDA.
                If X_Atualiza_Data_Saida_NF Then
                    ' Six digits: two-digit year, month, day.
                    X_Data_Saida = Format(Busca_DataHora_Servidor(1), "yyMMdd")
                    X_Hora_Saida = Busca_DataHora_Servidor(3)
                End If

                '/// ATUALIZA STATUS
                .st_Status.Text = "Aguarde... Buscando Código Lançamento da Pré-Venda NF."
                Application.DoEvents()

                '/// VERIFICA SE JÁ FOI FATURADO ESTE ORÇAMENTO
                Dim Resposta As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "CD_LANCAMENTO", "TBL_NOTAS_FATURAMENTO", "CD_PRE_VENDA = " & lbl_Cod.Text, "", "", False)

                '/// VERIFICA SE PRÉ VENDA JÁ FOI FATURADA
                If IsNumeric(Resposta) Then

                    ' Any numeric CD_LANCAMENTO means a note already points to this pre-sale.
                    ' Stopping here keeps a pre-sale from being billed twice. A value that is not
                    ' numeric lets the run go on.
                    MsgBox("Pré-Venda já Faturada no Lançamento de Venda Nr: " & Resposta, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    Exit Sub

                End If

                '/// BUSCA A CONFIGURAÇÃO DE LIMITE DE CRÉDITO
                If Not Verifica_Limite_Credito(True, Me.txt_FrPagto.Text, Me.txt_Cliente.Text, Me.ed_VlTotalNF.Text, "TBL_PDV_PRE_VENDA") Then

                    '/// PERGUNTA AO USUÁRIO SE DESEJA AUTORIZAR O CRÉDITO
                    If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then

                        '/// GUARDA NOME DO FORMULÁRIO CHAMADOR
                        Variaveis.frm_Chamou = Me.Name

                        '/// CHAMA O FORMULÁRIO QUE VALIDA AUTORIZAÇÃO DO CRÉDITO
                        Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                        '/// VERIFICA SE USUÁRIO AUTORIZOU
                        If Not X_Autorizou_Credito Then Exit Sub

                    Else

                        ' Refusing to authorise leaves before anything is written to the note
                        ' tables.
                        Exit Sub

                    End If

                End If

                '/// PERGUNTA USUÁRIO SE DESEJA REALMENTE GERAR A NOTA DE VENDA PELO ORÇAMENTO
                If MsgBox("Confirma Gerar Nota Fiscal da Pré-Venda Nr: " & Me.lbl_Cod.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                '/// ATUALIZA STATUS
                .st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
                Application.DoEvents()

                '/// LIMPA TABELAS TEMPORÁRIAS
                With CnBanco
                    ' Temporary rows are keyed only by CD_USUARIO, and the loop later reads every
                    ' row of this user. This delete is what stops leftovers from an earlier run
                    ' being billed on this note. It and the two inserts below run before
                    ' Transacao_Iniciar, so a rollback does not undo them; the next run clears
                    ' them here.
                    .Execute("DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario)
                End With

                '/// ATUALIZA STATUS
                .st_Status.Text = "Aguarde... Verificando se Existem Itens."
                Application.DoEvents()

                ' The product insert leaves X_SERVICO unset, while the service insert writes 1.
                ' The loop tells products from services only by that column. CD_PRE_VENDA is
                ' stored in CD_IMPORTACAO, which later drives the ordering and marks the pre-sale
                ' as billed.
                If Busca_Count("SEL_PDV_PRE_VENDA_ITENS", "CD_PRE_VENDA = " & lbl_Cod.Text & " AND X_SERVICO = 0") > 0 Then

                    '/// ATUALIZA STATUS
                    .st_Status.Text = "Aguarde... Gravando Itens."
                    Application.DoEvents()

                    '/// BUSCA OS ITENS DO ORÇAMENTO
                    With CnBanco

                        '/// GERA SQL
                        Lnb_SQL = ("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " &
                                   "(CD_LANCAMENTO,       CD_ITEM, CD_MATERIAL,    CD_USUARIO,         CD_VENDEDOR, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, AL_IPI, VL_DESCONTO, PR_DESCONTO, CD_IMPORTACAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO)" &
                                   "SELECT                                " & lbl_Cod.Text & ", CD_ITEM, CD_PRODUTO, " & Codigo_Usuario & ", CD_VENDEDOR, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_PRODUTO,  DS_UNIDADE, AL_IPI, VL_DESCONTO, PR_DESCONTO, CD_PRE_VENDA,  X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO " &
                                   "FROM DBO.SEL_PDV_PRE_VENDA_ITENS " &
                                   "WHERE CD_PRE_VENDA = " & lbl_Cod.Text & " AND X_SERVICO = 0")

                        '/// EXECUTA SQL
                        .Execute(Lnb_SQL)

                    End With

                End If

                '/// ATUALIZA STATUS
                .st_Status.Text = "Aguarde... Verificando se Existem Serviços."
                Application.DoEvents()

                If Busca_Count("SEL_PDV_PRE_VENDA_ITENS", "CD_PRE_VENDA = " & lbl_Cod.Text & " AND X_SERVICO = 1") > 0 Then

                    '/// ATUALIZA STATUS
                    .st_Status.Text = "Aguarde... Gravando Serviços."
                    Application.DoEvents()

                    '/// BUSCA OS SERVIÇOS DO ORÇAMENTO
                    With CnBanco

                        '/// GERA SQL
                        Lnb_SQL = ("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " &
                                   "(CD_LANCAMENTO,       CD_ITEM, CD_MATERIAL,    CD_USUARIO,         CD_VENDEDOR, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_MATERIAL, DS_UNIDADE, VL_DESCONTO, PR_DESCONTO, CD_IMPORTACAO, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, X_SERVICO)" &
                                   "SELECT                                " & lbl_Cod.Text & ", CD_ITEM, CD_PRODUTO, " & Codigo_Usuario & ", CD_VENDEDOR, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_PRODUTO,  DS_UNIDADE, VL_DESCONTO, PR_DESCONTO, CD_PRE_VENDA,  X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO,1  " &
                                   "FROM DBO.SEL_PDV_PRE_VENDA_ITENS " &
                                   "WHERE CD_PRE_VENDA = " & lbl_Cod.Text & " AND X_SERVICO = 1")

                        '/// EXECUTA SQL
                        .Execute(Lnb_SQL)

                    End With

                End If

                '/// ATUALIZA STATUS
                .st_Status.Text = "Aguarde... Buscando Série NF/NF-e."
                Application.DoEvents()

                '/// PEGA A PRIMEIRA SÉRIE DE NF / NF-e AUTORIZADO
                Numero_Serie_NF = ""
                Numero_Serie_NF = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "",
                                                     "CD_SERIE_PADRAO_NF",
                                                     "TBL_NOTAS_FATURAMENTO_CONFIGURACOES",
                                                     "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

                '/// VERIFICA SE ENCONTROU SÉRIE NF/ NF-E, CASO NÃO, EXIBE MENSAGEM E SAI DA ROTINA 
                If Not IsNumeric(Numero_Serie_NF) Then

                    ' Leaves before the transaction, so there is nothing to roll back.
                    MsgBox("Nota Fiscal não pode ser Gerada!" & vbNewLine &
                           "Não Existe Nenhuma Série para NF/NF-e Cadastrado. Verifique as Configurações de Faturamento." & vbNewLine &
                           "[Menu / Faturamento / Configurações]", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    '/// ESCONDE STATUS BARRA
                    Loading_Fim()

                    '/// SAI DA ROTINA
                    Exit Sub

                End If

                '/// VERIFICA CONFIGURAÇÃO DE IMPORTAÇÃO DAS OBSERVAÇÕES DE ITENS.
                Verifica_Importa_Obs_Item(Me, 2)

                '/// AJUSTA NÚMERO DOS ITENS DE ACORDO COM A DATA E HORA DA AUTORIZAÇÃO
                Ajusta_NrItens()

                '/// ATUALIZA STATUS
                .st_Status.Text = "Aguarde... Buscando Data Atual do Servidor."
                Application.DoEvents()

                '/// BUSCA DATA ATUAL DO SERVIDOR
                Dim Dt_Atual_Servidor As String = Busca_DataHora_Servidor(1)

                '/// ATUALIZA STATUS
                .st_Status.Text = "Aguarde... Gerando Dados da Nota Fiscal."
                Application.DoEvents()

                '/// VERIFICA O IE_ST DO CLIENTE
                Dim Ie_St As Object = Get_IE_ST_Entidade(CInt(txt_Cliente.Text), CInt(Codigo_Empresa), CInt(Codigo_Filial), Me)

                '/// BUSCA A ORIGEM DA OPERAÇÃO
                Dim NR_IND_PRES As Integer = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "NR_IND_PRES", "TBL_NOTAS_FATURAMENTO_CONFIGURACOES", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

                ' Every write to the note tables from here on sits between Transacao_Iniciar and
                ' Transacao_Finalizar or Transacao_Cancelar. Each exit below cancels first so no
                ' partial note is kept.
                If Not Transacao_Iniciar(Me) Then Exit Sub

                '/// GRAVA O LANÇAMENTO DE VENDA
                With CnBanco
                    ' DT_EMISSAO uses CONVERT style 112, which gives the eight characters
                    ' yyyymmdd, so SUBSTRING up to 10 keeps all of them. It is taken from the
                    ' database server clock, not the workstation. Empty exit date and time, an
                    ' IE_ST of DBNull and a non-numeric price table are written as NULL. Quotes in
                    ' the observation are doubled, and " - Pre Venda Nr. " plus the code is
                    ' appended. A non-numeric customer, portfolio, payment or seller box makes
                    ' CLng throw, and the Catch then cancels the transaction.
                    .Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO " &
                             "(    CD_EMPRESA,             CD_FILIAL,             CD_CLIENTE,               CD_ORIGEM_DADOS, CD_STATUS,    CD_PRE_VENDA,            CD_CARTEIRA,                  CD_FORMA_PAGAMENTO,      CD_FRETE,  CD_VENDEDOR,                  DT_SAIDA,                                                        HR_SAIDA,                                                        CD_USUARIO,             CD_USUARIOAT,           CD_SERIE_NF,      DT_EMISSAO,                                         DT_CADASTRO, DT_ATUALIZACAO, CD_TABELA_PRECO, NR_IE_ST,                                                          DS_OBS, CD_TRANSPORTADOR_REDESPACHO, NR_IND_PRES)" &
                             "VALUES                                (" & Codigo_Empresa & ", " & Codigo_Filial & ", " & CLng(txt_Cliente.Text) & ",  45,              1,        " & Me.lbl_Cod.Text & ", " & CLng(Me.txt_Carteira.Text) & ", " & CLng(Me.txt_FrPagto.Text) & ", 0,     " & CLng(Me.txt_Vendedor.Text) & ", " &
                             IIf(Trim(X_Data_Saida) <> "", "'" & X_Data_Saida & "'", "NULL") & ", " &
                             IIf(Trim(X_Hora_Saida) <> "", "'" & X_Hora_Saida & "'", "NULL") & ", " &
                             Codigo_Usuario & ", " & Codigo_Usuario & ", " & Numero_Serie_NF & ", SUBSTRING(CONVERT(VARCHAR, GETDATE(), 112), 1, 10), GETDATE(),   GETDATE(),  " & IIf(IsNumeric(txt_Tabela_Preco.Text), txt_Tabela_Preco.Text, "NULL") &
                             ", " & IIf(IsDBNull(Ie_St), "NULL", "'" & Ie_St & "'") & " , '" & Replace(txt_OBS.Text, "'", "''") & " - Pre Venda Nr. " & lbl_Cod.Text & "', " & IIf(IsNumeric(Cd_Transportador_Redespacho), Cd_Transportador_Redespacho, "NULL") & ", " & NR_IND_PRES & ")")
                End With

                '/// BUSCA CÓDIGO LANÇAMENTO
                Lnb_Ultimo_Codigo_Lancamento = Busca_Identity("TBL_NOTAS_FATURAMENTO")

                '/// MD5
                GravarMD5(String.Format("CD_LANCAMENTO = {0}", Lnb_Ultimo_Codigo_Lancamento), "TBL_NOTAS_FATURAMENTO", "")

                '/// GUARDA A ÚLTIMA PRÉ-VENDA ATUALIZADA
                Dim Cd_Pre_Venda_Atualizada As String = ""

                '/// VERIFICA SE CONSEGUIU GRAVAR O ORÇAMENTO
                If IsNumeric(Lnb_Ultimo_Codigo_Lancamento) Then

                    Dim Rst_Pre_Venda_Item As New Recordset, Rst_Pre_Venda_Item_Servico As New Recordset

                    '/// ATRIBUI CONEXAO AO RECORDSET
                    Rst_Pre_Venda_Item_Servico.ActiveConnection = CnBanco
                    ' With a client-side cursor, RecordCount returns the real row count. A
                    ' forward-only server cursor would report -1, and the RecordCount > 0 test
                    ' would skip the whole loop.
                    Rst_Pre_Venda_Item_Servico.CursorLocation = CursorLocationEnum.adUseClient

                    '/// ATRIBUI CONEXAO AO RECORDSET
                    Rst_Pre_Venda_Item.ActiveConnection = CnBanco
                    ' Same client-side cursor reason as above, needed for RecordCount and
                    ' MoveFirst on the item list.
                    Rst_Pre_Venda_Item.CursorLocation = CursorLocationEnum.adUseClient

                    '/// BUSCA OS ITENS IMPORTADOS DA PRÉ-VENDA
                    Lnb_SQL = "SELECT " & "CD_LANCAMENTO" & ", " & "CD_ITEM" & ", " & "CD_ITEM_CADASTRO" & ", " & "CD_IMPORTACAO" & ", " & "CD_TIPO_DOCUMENTO" & ", " & "DS_MATERIAL" & ", " & "CD_MATERIAL" & ", " & "X_SERVICO" & ", " & "ISNULL(DS_OBS,0) AS DS_OBS" & " FROM DBO.TMP_IMPORTAR_LANCAMENTOS" &
                            " WHERE (CD_USUARIO = " & Codigo_Usuario & ")" &
                            " ORDER BY CD_IMPORTACAO"

                    '/// CHAMADA DA ROTINA
                    Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Pre_Venda_Item, Lnb_SQL)

                    '/// LIMPA BUFFER DO SQL
                    Lnb_SQL = String.Empty

                    '/// PERCORRE OS ITENS IMPORTADOS
                    If Rst_Pre_Venda_Item.RecordCount > 0 Then

                        '/// NUMERO DO ITEM
                        Dim Nr_Item As Integer = 1, Nr_Item_Servico As Integer = 1

                        '/// GRAVA TODOS OS DADOS ENCONTRADOS NO RECORDSET
                        Rst_Pre_Venda_Item.MoveFirst()

                        ' One row per item copied into the temporary table, ordered by
                        ' CD_IMPORTACAO so rows of the same pre-sale are next to each other, which
                        ' the status update further down depends on. Products and services are
                        ' numbered separately from 1 (Nr_Item, Nr_Item_Servico), so the note's
                        ' CD_ITEM is renumbered rather than copied. The temporary CD_ITEM is used
                        ' only to pick out the source row.
                        Do Until Rst_Pre_Venda_Item.EOF

                            '/// VERIFICA SE É PRODUTO OU SERVIÇO 
                            If Rst_Pre_Venda_Item.Fields("X_SERVICO").Value = False Then

                                '/// GUARDA A ALIQUOTA ICMS DOS ITENS
                                Aliquota_ICMS = "0,00"

                                '/// GUARDA A ALIQUOTA ICMS ST DOS ITENS
                                Aliquota_ICMS_ST = "0,00"

                                '/// GUARDA A MARGEM DO ICMS DOS ITENS
                                Aliquota_Margem_ST = "0,00"

                                '/// GUARDA A ALIQUOTA ISS DOS SERVIÇOS
                                Al_ISS_Servico = "0,00"

                                '/// GUARDA VALOR  RETENÇAO  IR  DOS SERVIÇOS
                                Vl_Base_ISS_Servico = "0,00"

                                '/// GUARDA VALOR  DA RETENÇAO DA CONTRIBUIÇÃO SOCIAL SOBRE O LUCRO LIQUIDO DOS SERVIÇOS
                                Vl_CSLL_Servico = "0,00"

                                '/// GUARDA PERCENTUAL DE REDUÇÃO DO ICMS NOS ITENS
                                Pr_Reducao_ICMS = "0,00"

                                '/// VERIFICA OS IMPOSTOS DO ITEM
                                Get_Impostos(False, Rst_Pre_Venda_Item.Fields("CD_MATERIAL").Value)

                                '/// VERIFICA SE POSSUI CME CADASTRADO
                                If Not IsNumeric(Cod_CME) Then

                                    '/// CANCELA TRANSAÇÃO
                                    Transacao_Cancelar(Me)

                                    '/// MSG AO USUÁRIO 
                                    MsgBox("Natureza do Estoque do Produto: " & Rst_Pre_Venda_Item.Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Produtos!" & vbNewLine &
                                           "Favor Verificar Configurações [Menu / Estoque / Cadastros / Produtos].", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                                    ' Exit Sub skips the closing at the end, so the recordset is
                                    ' closed here after the rollback.
                                    Rst_Pre_Venda_Item.Close()
                                    Rst_Pre_Venda_Item = Nothing

                                    Exit Sub

                                End If

                            End If

                            '/// VERIFICA SE JÁ GEROU NOTA DE VENDA DE SERVIÇO CASO EXISTA ITENS
                            If Not X_Gerou_Servico Then

                                '/// VERIFICA SE TEM SERVIÇO NO ORÇAMENTO
                                If Rst_Pre_Venda_Item.Fields("X_SERVICO").Value = True Then

                                    '/// FECHA RECORDSET
                                    If Rst_Pre_Venda_Item_Servico.State = 1 Then Rst_Pre_Venda_Item_Servico.Close()

                                    '/// PREPARA SQL
                                    Lnb_SQL = "SELECT " & "CD_CME_DUF" & ", " & "CD_CME_FUF" & ", " & "DS_CME_DUF" & ", " & "DS_CME_FUF" & " FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & Rst_Pre_Venda_Item.Fields("CD_MATERIAL").Value & ")"

                                    '/// ABRE RECORDSET COM INFORMAÇÕES DO SERVIÇO
                                    Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Pre_Venda_Item_Servico, Lnb_SQL)

                                    '/// LIMPA BUFFER DO SQL
                                    Lnb_SQL = String.Empty

                                    '/// VERIFICA SE OS ESTADOS SÃO IGUAIS - INTRA / INTER ESTADUAL
                                    If Ds_UF_Entidade = Ds_UF_Empresa Then

                                        '/// VERIFICA CONFIGURAÇÃO ICM - PRODUTOS ADQUIRIDAS/PRESTAÇÃO DE SERVIÇOS DE TRANS. TEL. DE NÃO CONTRIBUINTES
                                        If Not IsDBNull(Rst_Pre_Venda_Item_Servico.Fields("CD_CME_DUF").Value) Then

                                            ' Same state for customer and branch uses the DUF
                                            ' columns; otherwise the FUF columns are used.
                                            Cod_CME = Rst_Pre_Venda_Item_Servico.Fields("CD_CME_DUF").Value

                                        Else

                                            ' An empty code makes the IsNumeric check below fail,
                                            ' which cancels the note for this service.
                                            Cod_CME = ""

                                        End If

                                        '/// VERIFICA DESCRIÇÃO CME - PRODUTOS ADQUIRIDAS/PRESTAÇÃO DE SERVIÇOS DE TRANS. TEL. DE NÃO CONTRIBUINTES
                                        If Not IsDBNull(Rst_Pre_Venda_Item_Servico.Fields("DS_CME_DUF").Value) Then

                                            Ds_CME = Rst_Pre_Venda_Item_Servico.Fields("DS_CME_DUF").Value

                                        Else

                                            ' An empty description is allowed; only the code is
                                            ' checked.
                                            Ds_CME = ""

                                        End If

                                    Else

                                        '/// VERIFICA CONFIGURAÇÃO ICM - PRODUTOS ADQUIRIDAS/PRESTAÇÃO DE SERVIÇOS DE TRANS. TEL. DE NÃO CONTRIBUINTES
                                        If Not IsDBNull(Rst_Pre_Venda_Item_Servico.Fields("CD_CME_FUF").Value) Then

                                            Cod_CME = Rst_Pre_Venda_Item_Servico.Fields("CD_CME_FUF").Value

                                        Else

                                            Cod_CME = ""

                                        End If

                                        '/// VERIFICA DESCRIÇÃO CME - PRODUTOS ADQUIRIDAS/PRESTAÇÃO DE SERVIÇOS DE TRANS. TEL. DE NÃO CONTRIBUINTES
                                        If Not IsDBNull(Rst_Pre_Venda_Item_Servico.Fields("DS_CME_FUF").Value) Then

                                            Ds_CME = Rst_Pre_Venda_Item_Servico.Fields("DS_CME_FUF").Value

                                        Else

                                            Ds_CME = ""

                                        End If

                                    End If

                                    '/// FECHA RECORDSET
                                    Rst_Pre_Venda_Item_Servico.Close()

                                    '/// VERIFICA SE POSSUI CME CADASTRADO
                                    If Not IsNumeric(Cod_CME) Then

                                        '/// CANCELA TRANSAÇÃO
                                        Transacao_Cancelar(Me)

                                        '/// MSG AO USUÁRIO 
                                        MsgBox("Natureza do Estoque do Serviço: " & Rst_Pre_Venda_Item.Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Serviços!" & vbNewLine &
                                               "Favor Verificar Configurações.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                                        ' Same reason as the product path: the service recordset
                                        ' is already closed, so only the item recordset is left
                                        ' open.
                                        Rst_Pre_Venda_Item.Close()
                                        Rst_Pre_Venda_Item = Nothing

                                        '/// ESCONDE STATUS BARRA
                                        Loading_Fim()

                                        '/// SAI DA ROTINA
                                        Exit Sub

                                    End If

                                End If

                            End If

                            '/// IMPORTA SOMENTE ITENS
                            If Rst_Pre_Venda_Item.Fields("X_SERVICO").Value = False Then

                                '/// ATUALIZA STATUS
                                .st_Status.Text = "Aguarde... Gravando Itens."
                                Application.DoEvents()

                                '/// VERIFICA SE TEM ALMOXARIFADO DE ENTRADA NO PRODUTO
                                If IsNumeric(Cd_Almoxarifado) Then

                                    '/// GERA SQL
                                    Lnb_SQL = ("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS " &
                                               "(CD_LANCAMENTO,          CD_ITEM,         CD_VENDEDOR,              CD_MATERIAL,     CD_USUARIO,             CD_USUARIOAT,           CD_CME,           DS_CME,      CD_ENTIDADE_VENDA_ORDEM, CD_TIPO_EMBALAGEM, CD_TABELA_PRECO, PR_COMISSAO, CD_LOTE, CD_ALMOXARIFADO, NR_QUANTIDADE, NR_QUANTIDADE_ENTREGUE,     AL_ICMS,                                      AL_PIS,                                     AL_COFINS,                            Al_ICMS_SUBST,                                     AL_MARGEM_SUBST,                                 AL_ICMS_ANTIGA,     PR_REDUCAO,                                       PR_REDUCAO_ST,                                  AL_IPI, VL_UNITARIO, VL_TOTAL, VL_DESCONTO_ITEM, PR_DESCONTO, DS_MATERIAL, DS_UNIDADE, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_INFO_ADICIONAL_NFE," &
                                                "                                                                                                                                                          DT_ATUALIZACAO, NR_FICHA_IMPORTACAO)" &
                                                "SELECT                                   " & Lnb_Ultimo_Codigo_Lancamento & ", " & Nr_Item & ", " & CLng(Me.txt_Vendedor.Text) & ", CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Cod_CME & ", '" & Replace(Ds_CME, "'", "''") & "', CD_ENTIDADE_VENDA_ORDEM, CD_TIPO_EMBALAGEM, CD_TABELA_PRECO, PR_COMISSAO, CD_LOTE,'" & Cd_Almoxarifado & "', NR_QUANTIDADE,          NR_QUANTIDADE, " & Replace(CDbl(Aliquota_ICMS), ",", ".") & ", " & Replace(CDbl(Al_PIS), ",", ".") & " , " & Replace(CDbl(Al_COFINS), ",", ".") & " , " & Replace(CDbl(Aliquota_ICMS_ST), ",", ".") & ", " & Replace(CDbl(Aliquota_Margem_ST), ",", ".") & ", AL_ICMS_ANTIGA, " & Replace(CDbl(Pr_Reducao_ICMS), ",", ".") & ", " & Replace(CDbl(Pr_Reducao_ICMSST), ",", ".") & ", AL_IPI, VL_UNITARIO, VL_TOTAL, VL_DESCONTO,      PR_DESCONTO, DS_MATERIAL, DS_UNIDADE, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS + CASE WHEN DS_MODELO IS NULL THEN '' ELSE ' MODELO: ' + ISNULL(DS_MODELO,'')  END + CASE WHEN DS_COMANDO IS NULL THEN '' ELSE ' COMANDO: ' + ISNULL(DS_COMANDO,'') END, GETDATE(),      NR_FCI " &
                                                "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " &
                                                "WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & Rst_Pre_Venda_Item.Fields("CD_ITEM").Value)

                                Else

                                    '/// GERA SQL
                                    Lnb_SQL = ("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS " &
                                               "(CD_LANCAMENTO,          CD_ITEM,         CD_VENDEDOR,              CD_MATERIAL,     CD_USUARIO,             CD_USUARIOAT,           CD_CME,           DS_CME,      CD_ENTIDADE_VENDA_ORDEM, CD_TIPO_EMBALAGEM, CD_TABELA_PRECO, PR_COMISSAO, CD_LOTE, CD_ALMOXARIFADO, NR_QUANTIDADE, NR_QUANTIDADE_ENTREGUE,     AL_ICMS,                               AL_PIS,                                     AL_COFINS,          Al_ICMS_SUBST,                                     AL_MARGEM_SUBST,                                 AL_ICMS_ANTIGA,     PR_REDUCAO,                                       PR_REDUCAO_ST,                                  AL_IPI, VL_UNITARIO, VL_TOTAL, VL_DESCONTO_ITEM, PR_DESCONTO, DS_MATERIAL, DS_UNIDADE, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_INFO_ADICIONAL_NFE," &
                                                "                                                                                                                                                          DT_ATUALIZACAO, NR_FICHA_IMPORTACAO)" &
                                                "SELECT                                   " & Lnb_Ultimo_Codigo_Lancamento & ", " & Nr_Item & ", " & CLng(Me.txt_Vendedor.Text) & ", CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Cod_CME & ", '" & Replace(Ds_CME, "'", "''") & "', CD_ENTIDADE_VENDA_ORDEM, CD_TIPO_EMBALAGEM, CD_TABELA_PRECO, PR_COMISSAO, CD_LOTE, CD_ALMOXARIFADO, NR_QUANTIDADE,          NR_QUANTIDADE, " & Replace(CDbl(Aliquota_ICMS), ",", ".") & ", " & Replace(CDbl(Al_PIS), ",", ".") & " , " & Replace(CDbl(Al_COFINS), ",", ".") & " , " & Replace(CDbl(Aliquota_ICMS_ST), ",", ".") & ", " & Replace(CDbl(Aliquota_Margem_ST), ",", ".") & ", AL_ICMS_ANTIGA, " & Replace(CDbl(Pr_Reducao_ICMS), ",", ".") & ", " & Replace(CDbl(Pr_Reducao_ICMSST), ",", ".") & ", AL_IPI, VL_UNITARIO, VL_TOTAL, VL_DESCONTO,      PR_DESCONTO, DS_MATERIAL, DS_UNIDADE, X_PROMOCAO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, DS_OBS + CASE WHEN DS_MODELO IS NULL THEN '' ELSE ' MODELO: ' + ISNULL(DS_MODELO,'')  END + CASE WHEN DS_COMANDO IS NULL THEN '' ELSE ' COMANDO: ' + ISNULL(DS_COMANDO,'') END, GETDATE(),      NR_FCI " &
                                                "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " &
                                                "WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & Rst_Pre_Venda_Item.Fields("CD_ITEM").Value)

                                End If

                                '/// GRAVA O ITEM
                                With CnBanco
                                    ' The two statements above differ only in CD_ALMOXARIFADO: a
                                    ' numeric Cd_Almoxarifado is written quoted, otherwise the
                                    ' temporary table's own column is copied. Rates go through
                                    ' Replace(CDbl(x), ",", ".") so the SQL gets a dot decimal,
                                    ' e.g. "12,5" becomes 12.5 and is written as "12.5". MD5, tax
                                    ' rules and transparency below all take the same Nr_Item, so
                                    ' it may only be incremented after them.
                                    .Execute(Lnb_SQL)
                                End With

                                '/// MD5
                                GravarMD5(String.Format("CD_LANCAMENTO = {0} AND CD_ITEM = {1}", Lnb_Ultimo_Codigo_Lancamento, Nr_Item), "TBL_NOTAS_FATURAMENTO_ITENS", "")

                                '/// REGRAS ESTADUAIS PARA ALIQUOTAS DE IMPOSTOS DOS ITENS
                                Regra_Calculo_Impostos(Me, Lnb_Ultimo_Codigo_Lancamento, Nr_Item, 1)

                                '/// LEI DA TRANSPARENCIA
                                Lei_Transparencia_Itens(Me, "", Lnb_Ultimo_Codigo_Lancamento, Nr_Item)

                                '/// INCREMENTA CONTADOR DOS ITENS
                                Nr_Item += 1

                            Else

                                '/// VERIFICA SE NÃO GEROU NOTA DE SERVIÇO
                                If Not X_Gerou_Servico Then

                                    '/// ATUALIZA STATUS
                                    .st_Status.Text = "Aguarde... Gravando Serviços."
                                    ' Service rows take CD_MATERIAL as CD_SERVICO, VL_TOTAL as
                                    ' VL_BASE_ISS, and the CME just read for this service.
                                    Application.DoEvents()

                                    '/// GERA SQL
                                    Lnb_SQL = ("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " &
                                               "(CD_LANCAMENTO,          CD_ITEM,                 CD_VENDEDOR,              CD_SERVICO,      CD_USUARIO,             CD_USUARIOAT,           CD_CME,           DS_CME,      NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ISS, AL_ISS,     AL_IRRF,                                        AL_INSS,                                        AL_CSLL,                                    DS_SERVICO,  DS_UNIDADE, DS_INFO_ADICIONAL_NFE, DT_ATUALIZACAO)" &
                                               "SELECT                                      " & Lnb_Ultimo_Codigo_Lancamento & ", " & Nr_Item_Servico & ", " & CLng(Me.txt_Vendedor.Text) & ", CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Cod_CME & ", '" & Replace(Ds_CME, "'", "''") & "', NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_TOTAL,    AL_ISS, " & Replace(CDbl(Vl_Base_ISS_Servico), ",", ".") & ", " & Replace(CDbl(Al_ISS_Servico), ",", ".") & ", " & Replace(CDbl(Vl_CSLL_Servico), ",", ".") & ", DS_MATERIAL, DS_UNIDADE, DS_OBS,                GETDATE() " &
                                               "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " &
                                               "WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & Rst_Pre_Venda_Item.Fields("CD_ITEM").Value & "")

                                    '/// GRAVA O SERVIÇO
                                    With CnBanco
                                        .Execute(Lnb_SQL)
                                    End With

                                    '/// LEI DA TRANSPARENCIA
                                    Lei_Transparencia_Servicos(Me, "", Lnb_Ultimo_Codigo_Lancamento, Nr_Item_Servico)

                                    Nr_Item_Servico += 1

                                End If

                            End If

                            '/// ATUALIZA A PRÉ-VENDA IMPORTADA
                            If IsNumeric(Rst_Pre_Venda_Item.Fields("CD_IMPORTACAO").Value) AndAlso Cd_Pre_Venda_Atualizada <> Rst_Pre_Venda_Item.Fields("CD_IMPORTACAO").Value.ToString() Then

                                '/// GUARDA A PRÉ-VENDA ATUALIZADA
                                Cd_Pre_Venda_Atualizada = Rst_Pre_Venda_Item.Fields("CD_IMPORTACAO").Value

                                '/// ATUALIZA STATUS
                                .st_Status.Text = "Atualizando Status da Pré-Venda."
                                ' The status, discount and observation updates run once per
                                ' distinct CD_IMPORTACAO, not once per item. Comparing against the
                                ' last code handled only works because the query is ordered by
                                ' CD_IMPORTACAO.
                                Application.DoEvents()

                                '/// MARCA A PRÉ-VENDA COMO FATURADA
                                With CnBanco
                                    ' Status 2 is set inside the transaction, so it is undone
                                    ' along with the note if anything later fails.
                                    .Execute("UPDATE DBO.TBL_PDV_PRE_VENDA SET CD_STATUS = 2 WHERE CD_PRE_VENDA = " & Cd_Pre_Venda_Atualizada)
                                End With

                                '/// VERIFICA SE TEM DESCONTO
                                If CDbl(txt_VlDesconto.Text) > 0 Then

                                    '/// ATUALIZA STATUS
                                    .st_Status.Text = "Atualizando Valor do Desconto."
                                    Application.DoEvents()

                                    '/// SOMA O DESCONTO NO LANÇAMENTO
                                    With CnBanco
                                        ' The discount is added onto the value already stored
                                        ' rather than replacing it. It only runs when above zero,
                                        ' and a blank box makes CDbl throw into the Catch.
                                        ' Example: "10,5" is written as 10.5.
                                        .Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_DESCONTO = VL_DESCONTO + " & Replace(CDbl(txt_VlDesconto.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & Lnb_Ultimo_Codigo_Lancamento)
                                    End With

                                    '/// MD5
                                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", Lnb_Ultimo_Codigo_Lancamento), "TBL_NOTAS_FATURAMENTO", "")

                                End If

                                '/// MONTA AS OBSERVAÇÕES
                                Dim Ds_Observacao As String = ""
                                Ds_Observacao = Ds_Observacao & "Carteira: " & lbl_Carteira.Text & " "
                                Ds_Observacao = Ds_Observacao & "Forma de Pagamento: " & lbl_FrPagto.Text & " "
                                Ds_Observacao = Ds_Observacao & "Vendedor: " & lbl_Vendedor.Text & " "

                                '/// ATUALIZA STATUS
                                .st_Status.Text = "Aguarde... Atualizando Observações."
                                Application.DoEvents()

                                If Trim(Ds_Observacao) <> "" Then

                                    '/// ATUALIZA AS OBSERVAÇÕES DO LANÇAMENTO
                                    With CnBanco
                                        ' Appended with a space on each side, after the " - Pre
                                        ' Venda Nr." text from the insert. The hash is written
                                        ' again after each update so it matches the latest row.
                                        .Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = DS_OBS + ' " & Replace(Ds_Observacao, "'", "''") & " ' WHERE CD_LANCAMENTO = " & Lnb_Ultimo_Codigo_Lancamento)
                                    End With

                                    '/// MD5
                                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", Lnb_Ultimo_Codigo_Lancamento), "TBL_NOTAS_FATURAMENTO", "")

                                End If

                            End If

                            Application.DoEvents()

                            '/// PRÓXIMO REGISTRO
                            Rst_Pre_Venda_Item.MoveNext()

                        Loop

                    End If

                    '/// FECHA RECORDSETS
                    Rst_Pre_Venda_Item.Close()
                    Rst_Pre_Venda_Item = Nothing
                    ' The service recordset is already closed inside the loop, so it is only
                    ' released.
                    Rst_Pre_Venda_Item_Servico = Nothing

                End If

                '/// MSG AO USUÁRIO
                Dim Ds_Mensagem As String = "LANÇAMENTO DE VENDA GERADO COM SUCESSO!"

                '/// GERA AS LINHAS DE SERVIÇO
                If X_Gerou_Servico Then

                    '/// GERA NOTA DE VENDA COM SERVIÇOS
                    If Not Gera_Nota_Venda_Servicos() Then

                        '/// CANCELA TRANSAÇÃO
                        Transacao_Cancelar(Me)

                        '/// ESCONDE BARRA
                        Loading_Fim()

                        ' A failed service note rolls back the whole note, products included.
                        Exit Sub

                    Else

                        '/// FINALIZA TRANSAÇÃO
                        If Not Transacao_Finalizar(Me) Then Exit Sub

                        '/// MOSTRA STATUS
                        frm_Principal.st_Status.Text = "Aguarde... Verificando Itens Lançamento NF Nr.: " & Lnb_Ultimo_Codigo_Lancamento & "."
                        Application.DoEvents()

                        '/// VERIFICA SE TEM ITENS
                        If Busca_Count("TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & Lnb_Ultimo_Codigo_Lancamento) <= 0 Then

                            '/// MOSTRA STATUS
                            frm_Principal.st_Status.Text = "Aguarde... Excluindo Pré-Venda Nr.: " & Lnb_Ultimo_Codigo_Lancamento & "."
                            Application.DoEvents()

                            '/// EXCLUI LANÇAMENTO DE VENDA QUE NÃO TEM ITENS 
                            With CnBanco
                                ' Runs after the commit, outside any transaction.
                                .Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Lnb_Ultimo_Codigo_Lancamento)
                            End With

                            '/// ATRIBUI CONTEÚDO A VARIÁVEL - MSG AO USUÁRIO
                            If Codigo_Pesquisado > 0 Then
                                Ds_Mensagem = Ds_Mensagem & vbNewLine & "Código de Lançamento Número: " & Codigo_Pesquisado
                                ' From here on, totals and the invoice screen use this code
                                ' instead.
                                Lnb_Ultimo_Codigo_Lancamento = Codigo_Pesquisado
                            End If

                        ElseIf Codigo_Pesquisado > 0 Then

                            '/// ATRIBUI CONTEÚDO A VARIÁVEL - MSG AO USUÁRIO
                            Ds_Mensagem = Ds_Mensagem & vbNewLine & "Códigos de Lançamento Números: " & Lnb_Ultimo_Codigo_Lancamento & " e " & Codigo_Pesquisado

                        Else

                            '/// ATRIBUI CONTEÚDO A VARIÁVEL - MSG AO USUÁRIO
                            Ds_Mensagem = Ds_Mensagem & vbNewLine & "Código de Lançamento Número: " & Lnb_Ultimo_Codigo_Lancamento

                        End If

                    End If

                Else

                    '/// FINALIZA TRANSAÇÃO
                    If Not Transacao_Finalizar(Me) Then Exit Sub

                    '/// ATRIBUI CONTEÚDO A VARIÁVEL - MSG AO USUÁRIO
                    Ds_Mensagem = Ds_Mensagem & vbNewLine & "Código de Lançamento Número: " & Lnb_Ultimo_Codigo_Lancamento

                End If

                '/// ATUALIZA STATUS
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Rateios."
                Application.DoEvents()

                '/// RODA ROTINA PARA ATUALIZAR O RATEIO DE FRETE, OUTRAS DESPESAS E CRÉDITO DE ICMS DAS NOTAS COM VENDAS
                With CnBanco
                    ' Runs after the commit. Apportionment first, then totals.
                    .Execute("EXEC SP_RATEIO_CUSTO_NOTAS_FATURAMENTO " & Lnb_Ultimo_Codigo_Lancamento)
                End With

                '/// ATUALIZA TOTAL DA NOTA
                With CnBanco
                    .Execute("EXEC SP_TOTAL_NOTAS_FATURAMENTO " & Lnb_Ultimo_Codigo_Lancamento)
                End With

                If X_Gerou_Servico AndAlso Codigo_Pesquisado > 0 Then

                    '/// RODA ROTINA PARA ATUALIZAR O RATEIO DE FRETE, OUTRAS DESPESAS E CRÉDITO DE ICMS DAS NOTAS COM VENDAS
                    With CnBanco
                        .Execute("EXEC SP_RATEIO_CUSTO_NOTAS_FATURAMENTO " & Codigo_Pesquisado)
                    End With

                    '/// ATUALIZA TOTAL DA NOTA
                    With CnBanco
                        .Execute("EXEC SP_TOTAL_NOTAS_FATURAMENTO " & Codigo_Pesquisado)
                    End With

                End If

                '/// VERIFICA REGRA DE IMPOSTOS DO LANÇAMENTO
                Verifica_Regra_Impostos(Me, Lnb_Ultimo_Codigo_Lancamento, 1)

                '/// EXIBE MSG AO USUÁRIO COM OS CÓDIGOS DE LANÇAMENTO
                MsgBox(Ds_Mensagem, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                '/// CANCELA ALTERAÇÃO E POSICIONA NO CADASTRO DO ORÇAMENTO
                Codigo_Pesquisado = CLng(Me.lbl_Cod.Text)
                ' Codigo_Pesquisado is shared. It holds the pre-sale code for this reload and must
                ' be set to the note code only afterwards, before the invoice screen opens.
                Localizar()

                '/// CHAMA FORMULÁRIO DE VENDAS
                Codigo_Pesquisado = CLng(Lnb_Ultimo_Codigo_Lancamento)
                Lnb_Ultimo_Codigo_Lancamento = String.Empty
                Cd_Pre_Venda_Atualizada = String.Empty

                '/// VERIFICA SE POSSUI CÓDIGO LANÇAMENTO
                If Codigo_Pesquisado > 0 Then

                    '/// NOME DO FORMULÁRIO 
                    Variaveis.frm_Nome = "CHAMOU_CADASTRO"

                    '/// VERIFICA SE NOTAS DE FATURAMENTO ESTA ABERTO, SE SIM FECHA ANTES DE ABRIR... POIS O SISTEMA NÃO ATUALIZA AS INFORMAÇÕES NO FORMULÁRIO AO ABRIR
                    If Not frm_Notas_Faturamento.IsDisposed Then frm_Notas_Faturamento.Dispose()

                    '/// CHAMA FORMULÁRIO E CONSULTA DADOS
                    CentraMDIFilho(frm_Principal, frm_Notas_Faturamento, 0)

                End If

            End With

        Catch ex As Exception

            '/// CANCELA TRANSAÇÃO
            Try
                ' The error may come before any transaction started. Failures here are swallowed
                ' so Trata_Erros still runs.
                Transacao_Cancelar(Me)
            Catch
            End Try

            '/// TRATA ERROS
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub
#End Region

End Class
