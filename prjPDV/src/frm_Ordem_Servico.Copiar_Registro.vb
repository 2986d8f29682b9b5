' Duplicates the service order shown on the form into a new order, with its item, service,
' raw-material and equipment rows, inside one database transaction. The header is copied first
' with an INSERT ... SELECT. The key returned by Busca_Identity then becomes the CD_ORDEM of every
' child row copied afterwards, so the header must be inserted before any child. One ADODB
' recordset is reopened for each child table in turn, and each of its rows is copied by a separate
' INSERT ... SELECT on CnBanco. SP_TOTAL_ORDEM_SERVICO and GravarMD5 then run for the new order
' before the transaction is finalized, and any exception cancels the transaction and is passed to
' Trata_Erros.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports MRG.Controls.UI
Imports prj_PDV.BLL
Imports Mivorio.Empresaria.DBO
Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the source order's key from lbl_Cod.Text and uses the shared values Codigo_Usuario,
    ''' Codigo_Filial, Codigo_Empresa and Cod_Status_Padrao. On success Codigo_Pesquisado is left
    ''' holding the new order's key when Localizar is called.
    ''' </summary>
    Private Sub Copiar_Registro()

        Try

            ' lbl_Cod.Text is concatenated straight into every SELECT and WHERE clause below. A
            ' non-numeric value, such as an empty label when nothing is loaded, stops the copy
            ' here, before any transaction is opened.
            If Not IsNumeric(lbl_Cod.Text) Then
                MsgBox("Nenhum Registro Carregado.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The check only runs when a client is filled in. When Funcoes.Get_Entidade_Inativa
            ' returns False the routine leaves before the confirmation prompt, so nothing is
            ' written.
            If Not txt_Cliente.Text = "" Then
                If Not Funcoes.Get_Entidade_Inativa(txt_Cliente.Text, Me.Name) Then
                    Exit Sub
                End If
            End If

            ' Answering No exits before Transacao_Iniciar, so there is no transaction to cancel.
            If MsgBox("Confirma Copiar Registro Atual?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then Exit Sub

            ' *************************************
            ' INICIO DA TRANSAÇÃO COM O BANCO
            ' ************************************
            If Not Transacao_Iniciar(Me) Then
                ' If the transaction cannot be started, nothing has been written yet and the
                ' routine simply returns.
                Exit Sub
            End If

            ' Status for the copy is Cod_Status_Padrao when it is numeric, otherwise the literal
            ' status 1. For example, an empty Cod_Status_Padrao gives "1" and "4" gives "4". The
            ' value is spliced into the SELECT list as a bare number, so it must be numeric text.
            Dim Status_Padrao As String = ""
            Dim strSql As String
            If IsNumeric(Cod_Status_Padrao) Then
                Status_Padrao = Cod_Status_Padrao
            Else
                Status_Padrao = "1"
            End If

            ' DoEvents lets the status bar repaint before the blocking database calls that follow.
            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Cabeçalho."
            Application.DoEvents()

            ' Copies the header row as it is, except for the columns replaced in the SELECT list.
            ' Both user columns take Codigo_Usuario, CD_STATUS takes Status_Padrao and the
            ' registration and update stamps take GETDATE(). DT_EMISSAO, DT_GARANTIA and
            ' DT_ENTREGA take today's date, HR_ENTREGA takes the current time and CD_ORIGEM_DADOS
            ' is set to 1. CD_ORDEM is not in the column list, so the new row gets its key from
            ' the database. The two lists are matched by position and must stay aligned when a
            ' column is added.
            CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO (CD_EMPRESA, CD_FILIAL,     CD_USUARIO,             CD_USUARIOAT,           CD_STATUS,      DT_CADASTRO, DT_ATUALIZACAO, CD_TIPO_ATENDIMENTO, CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO              , CD_EQUIPAMENTO, CD_MARCA, CD_MODELO, DS_CLIENTE, DS_CONTATO, DS_EQUIPAMENTO, DS_OBS, DT_GARANTIA             , DT_ENTREGA              , HR_ENTREGA              , NR_TELEFONE, NR_SERIE, X_ENVIAR, VL_TOTAL, NR_ITENS, NR_ANO_FABRICACAO, NR_ANO_MODELO, NR_PLACA, NR_RENAVAM, NR_QUILOMETRAGEM, HR_INICIO, CD_VENDEDOR, CD_NOTA_ENTRADA, NR_DOCUMENTO_ENTRADA, CD_ORCAMENTO, VL_DESCONTO, VL_DESCONTO_ITEM, CD_STATUS_SITUACAO, PR_DESCONTO, DS_OBS_INTERNA, VL_PRODUTOS, VL_SERVICOS, CD_ORIGEM_DADOS, NR_ATRACACAO, NR_BERCO, CD_PAIS_ORIGEM, DS_PORTO_ORIGEM, CD_PAIS_DESTINO, DS_PORTO_DESTINO, VL_LOA, NR_IMO, DS_NACIONALIDADE, DS_NAVEGACAO, DS_TIPO_CARGA, DS_MATERIAL_CARGA, VL_CARREGADO, VL_DESCARREGADO, CD_VEICULO, DS_OBS_TRANSPORTE, NR_BLOCO_OS, HR_SAIDA, HR_CHEGADA, CD_OBRA, CD_TERCEIRO, CD_TABELA_PRECO, VL_FRETE, CD_MOEDA, VL_COTACAO, CD_VENDEDOR_INDICADOR)" & _
                      "SELECT                             CD_EMPRESA, CD_FILIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Status_Padrao & ", GETDATE(),   GETDATE(),      CD_TIPO_ATENDIMENTO, CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CONVERT(DATE, GETDATE()), CD_EQUIPAMENTO, CD_MARCA, CD_MODELO, DS_CLIENTE, DS_CONTATO, DS_EQUIPAMENTO, DS_OBS, CONVERT(DATE, GETDATE()), CONVERT(DATE, GETDATE()), CONVERT(TIME, GETDATE()), NR_TELEFONE, NR_SERIE, X_ENVIAR, VL_TOTAL, NR_ITENS, NR_ANO_FABRICACAO, NR_ANO_MODELO, NR_PLACA, NR_RENAVAM, NR_QUILOMETRAGEM, HR_INICIO, CD_VENDEDOR, CD_NOTA_ENTRADA, NR_DOCUMENTO_ENTRADA, CD_ORCAMENTO, VL_DESCONTO, VL_DESCONTO_ITEM, CD_STATUS_SITUACAO, PR_DESCONTO, DS_OBS_INTERNA, VL_PRODUTOS, VL_SERVICOS, 1,               NR_ATRACACAO, NR_BERCO, CD_PAIS_ORIGEM, DS_PORTO_ORIGEM, CD_PAIS_DESTINO, DS_PORTO_DESTINO, VL_LOA, NR_IMO, DS_NACIONALIDADE, DS_NAVEGACAO, DS_TIPO_CARGA, DS_MATERIAL_CARGA, VL_CARREGADO, VL_DESCARREGADO, CD_VEICULO, DS_OBS_TRANSPORTE, NR_BLOCO_OS, HR_SAIDA, HR_CHEGADA, CD_OBRA, CD_TERCEIRO, CD_TABELA_PRECO, VL_FRETE, CD_MOEDA, VL_COTACAO, CD_VENDEDOR_INDICADOR " & _
                      "FROM DBO.TBL_ORDEM_SERVICO " & _
                      "WHERE (CD_ORDEM = " & lbl_Cod.Text & ")")

            ' The new key has to be read right after the header insert and before any child
            ' insert, because every child row below is written with it as CD_ORDEM.
            Codigo_Pesquisado = Busca_Identity("TBL_ORDEM_SERVICO")
            ' Hash for the header as first inserted; it is written again after the totals
            ' procedure runs.
            GravarMD5($"CD_ORDEM = {Codigo_Pesquisado}", "TBL_ORDEM_SERVICO", "")

            ' A client-side cursor makes RecordCount return the real row count, which the If tests
            ' below depend on; with a server-side cursor ADO can report -1. This one object is
            ' reused for all four child tables.
            Dim Db_Itens As New ADODB.Recordset With {
            .ActiveConnection = CnBanco,
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
        }

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Produtos."
            Application.DoEvents()

            With Db_Itens
                ' State 1 is adStateOpen, so an open recordset is closed before it is reopened on
                ' a new query.
                If .State = 1 Then .Close()
                ' Only keys are read: CD_ID picks the source row to copy, CD_MATERIAL feeds the
                ' cost lookup and CD_ITEM is passed to Atualiza_Registro_D4.
                strSql = "SELECT CD_ID, CD_MATERIAL, CD_ITEM FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & lbl_Cod.Text
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Db_Itens, strSql)
                strSql = String.Empty

                ' With no item rows the loop is skipped and the new order simply has no products.
                If .RecordCount > 0 Then
                    While Not .EOF
                        ' Copies one item by its CD_ID, keeping its CD_ITEM and all production
                        ' data, but with CD_ORDEM set to the new key, both users set to
                        ' Codigo_Usuario and fresh stamps. VL_CUSTO_MEDIO is not taken from the
                        ' source row; it is read from TBL_MATERIAIS_ESTOQUE for this material at
                        ' the current Codigo_Filial and Codigo_Empresa. If no stock row matches,
                        ' the subquery yields NULL. If several match, SQL Server raises an error,
                        ' which lands in the Catch and cancels the whole copy.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_ITENS (CD_ORDEM            , CD_ITEM,     CD_USUARIO,             CD_USUARIOAT,       CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, DT_CADASTRO, DT_ATUALIZACAO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, CD_TECNICO, DT_ENTREGA, DS_OBS, CD_MARCA, CD_MODELO, X_PROMOCAO, PR_DESCONTO, VL_DESCONTO, PR_COMISSAO, VL_DESCONTO_RATEADO, CD_TABELA_PRECO, CD_REQUISICAO, DS_MOTIVO_VL_UNITARIO, X_CANCELADO, X_ALTEROU_DADO_BANCO, DS_IDENTIFICACAO_DOT, DS_IDENTIFICACAO_FOGO, DS_MATRICULA, X_CONSERTO_TIPO_SERVICO, X_REFORMA_TIPO_SERVICO, CD_OPERADOR_LIMPEZA, DT_LIMPEZA, HR_LIMPEZA, DS_OBS_LIMPEZA, CD_OPERADOR_INSPECAO_INICIAL, X_APROVADO_INSPECAO_INICIAL, X_REPROVADO_INSPECAO_INICIAL, X_REPROCESSO_INSPECAO_INICIAL, DS_LONAS_INSPECAO_INICIAL, DS_SULCO_INSPECAO_INICIAL, DS_LAUDO_INSPECAO_INICIAL, CD_OPERADOR_RASPAGEM, DT_RASPAGEM, HR_RASPAGEM, NR_RAIO_RASPAGEM, NR_LARGURA_RASPAGEM, NR_COMPRIMENTO_RASPAGEM, X_ANGULO_C_RASPAGEM, X_ANGULO_R_RASPAGEM, CD_OPERADOR_NDI, DT_NDI, HR_NDI, X_APROVADO_NDI, X_REPROVADO_NDI, DS_OBS_NDI, CD_OPERADOR_ESCAREACAO, DT_ESCAREACAO, HR_ESCAREACAO, X_BGW_ESCAREACAO, X_BSW_ESCAREACAO, X_BTW_ESCAREACAO, X_EXCESSO_ESCAREACAO, X_RET_CINTA_ESCAREACAO, CD_OPERADOR_CIMENTACAO, DT_CIMENTACAO, HR_CIMENTACAO, DS_OBS_CIMENTACAO, CD_OPERADOR_CONSERTO, DT_CONSERTO, HR_CONSERTO, NR_QUADRANTE_HUM_CONSERTO, NR_QUADRANTE_DOIS_CONSERTO, NR_QUADRANTE_TRES_CONSERTO, NR_QUADRANTE_QUATRO_CONSERTO, NR_MANCHAO_HUM_CONSERTO, NR_MANCHAO_DOIS_CONSERTO, NR_MANCHAO_TRES_CONSERTO, NR_MANCHAO_QUATRO_CONSERTO, DS_OBS_CONSERTO, X_VAZADO_CONSERTO, X_REFORCO_CONSERTO, CD_OPERADOR_ENCHIMENTO, DT_ENCHIMENTO, HR_ENCHIMENTO, DS_OBS_ENCHIMENTO, CD_OPERADOR_APLICACAO_BANDA, DT_APLICACAO_BANDA, HR_APLICACAO_BANDA, DS_OBS_APLICACAO_BANDA, CD_OPERADOR_ENVELOPAMENTO, DT_ENVELOPAMENTO, HR_ENVELOPAMENTO, DS_OBS_ENVELOPAMENTO, NR_PROT_ENVELOPAMENTO, NR_ENV_ENVELOPAMENTO, NR_AR_ENVELOPAMENTO, CD_OPERADOR_MONTAGEM, DT_MONTAGEM, HR_MONTAGEM, DS_OBS_MONTAGEM, CD_OPERADOR_VULCANIZACAO, DT_VULCANIZACAO, HR_VULCANIZACAO, DS_OBS_VULCANIZACAO, NR_BICO_VULCANIZACAO, NR_CICLO_VULCANIZACAO, CD_OPERADOR_INSPECAO_FINAL, DT_INSPECAO_FINAL, HR_INSPECAO_FINAL, X_OK_INSPECAO_FINAL, X_REPROCESSAR_INSPECAO_FINAL, X_RECUSADO_INSPECAO_FINAL, X_DPC_INSPECAO_FINAL, X_PRESSAO_INSPECAO_FINAL, X_TEMPERATURA_INSPECAO_FINAL, NR_TEMPO_VULCANIZACAO, DS_LAUDO_INSPECAO_FINAL, DS_OBS_INSPECAO_FINAL, HR_INICIAL_LIMPEZA, HR_INICIAL_RASPAGEM, HR_INICIAL_NDI, HR_INICIAL_ESCAREACAO, HR_INICIAL_CIMENTACAO, HR_INICIAL_CONSERTO, HR_INICIAL_ENCHIMENTO, HR_INICIAL_APLICACAO_BANDA, HR_INICIAL_ENVELOPAMENTO, HR_INICIAL_MONTAGEM, HR_INICIAL_VULCANIZACAO, HR_INICIAL_INSPECAO_FINAL, X_TENTATIVA_HUM_TIPO_SERVICO, X_TENTATIVA_DOIS_TIPO_SERVICO, X_TENTATIVA_TRES_TIPO_SERVICO, X_TENTATIVA_QUATRO_TIPO_SERVICO, X_TENTATIVA_CINCO_TIPO_SERVICO, CD_DESENHO_PREPARACAO_BANDA, CD_COXIM_PREPARACAO_BANDA, NR_LARGURA_COXIM_PREPARACAO_BANDA, NR_COMPRIMENTO_PREPARACAO_BANDA, NR_CIRCUNFERENCIA_DESENHO_PREPARACAO_BANDA, NR_COMPRIMENTO_COXIM_PREPARACAO_BANDA, HR_INICIAL_PREPARACAO_BANDA, HR_PREPARACAO_BANDA, DT_PREPARACAO_BANDA, CD_OPERADOR_PREPARACAO_BANDA, DS_OBS_PREPARACAO_BANDA, NR_FICHA_OS, NR_SITTRIBUTARIA_ECF, CD_DEPARTAMENTO,VL_ACRESCIMO,CD_SUBDEPARTAMENTO, VL_CUSTO_MEDIO,                                                                                                                                                                            VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA)" &
                                 "SELECT                               " & Codigo_Pesquisado & ",CD_ITEM, " & Codigo_Usuario & ", " & Codigo_Usuario & ", CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, GETDATE()  , GETDATE()     , NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, CD_TECNICO, DT_ENTREGA, DS_OBS, CD_MARCA, CD_MODELO, X_PROMOCAO, PR_DESCONTO, VL_DESCONTO, PR_COMISSAO, VL_DESCONTO_RATEADO, CD_TABELA_PRECO, CD_REQUISICAO, DS_MOTIVO_VL_UNITARIO, X_CANCELADO, X_ALTEROU_DADO_BANCO, DS_IDENTIFICACAO_DOT, DS_IDENTIFICACAO_FOGO, DS_MATRICULA, X_CONSERTO_TIPO_SERVICO, X_REFORMA_TIPO_SERVICO, CD_OPERADOR_LIMPEZA, DT_LIMPEZA, HR_LIMPEZA, DS_OBS_LIMPEZA, CD_OPERADOR_INSPECAO_INICIAL, X_APROVADO_INSPECAO_INICIAL, X_REPROVADO_INSPECAO_INICIAL, X_REPROCESSO_INSPECAO_INICIAL, DS_LONAS_INSPECAO_INICIAL, DS_SULCO_INSPECAO_INICIAL, DS_LAUDO_INSPECAO_INICIAL, CD_OPERADOR_RASPAGEM, DT_RASPAGEM, HR_RASPAGEM, NR_RAIO_RASPAGEM, NR_LARGURA_RASPAGEM, NR_COMPRIMENTO_RASPAGEM, X_ANGULO_C_RASPAGEM, X_ANGULO_R_RASPAGEM, CD_OPERADOR_NDI, DT_NDI, HR_NDI, X_APROVADO_NDI, X_REPROVADO_NDI, DS_OBS_NDI, CD_OPERADOR_ESCAREACAO, DT_ESCAREACAO, HR_ESCAREACAO, X_BGW_ESCAREACAO, X_BSW_ESCAREACAO, X_BTW_ESCAREACAO, X_EXCESSO_ESCAREACAO, X_RET_CINTA_ESCAREACAO, CD_OPERADOR_CIMENTACAO, DT_CIMENTACAO, HR_CIMENTACAO, DS_OBS_CIMENTACAO, CD_OPERADOR_CONSERTO, DT_CONSERTO, HR_CONSERTO, NR_QUADRANTE_HUM_CONSERTO, NR_QUADRANTE_DOIS_CONSERTO, NR_QUADRANTE_TRES_CONSERTO, NR_QUADRANTE_QUATRO_CONSERTO, NR_MANCHAO_HUM_CONSERTO, NR_MANCHAO_DOIS_CONSERTO, NR_MANCHAO_TRES_CONSERTO, NR_MANCHAO_QUATRO_CONSERTO, DS_OBS_CONSERTO, X_VAZADO_CONSERTO, X_REFORCO_CONSERTO, CD_OPERADOR_ENCHIMENTO, DT_ENCHIMENTO, HR_ENCHIMENTO, DS_OBS_ENCHIMENTO, CD_OPERADOR_APLICACAO_BANDA, DT_APLICACAO_BANDA, HR_APLICACAO_BANDA, DS_OBS_APLICACAO_BANDA, CD_OPERADOR_ENVELOPAMENTO, DT_ENVELOPAMENTO, HR_ENVELOPAMENTO, DS_OBS_ENVELOPAMENTO, NR_PROT_ENVELOPAMENTO, NR_ENV_ENVELOPAMENTO, NR_AR_ENVELOPAMENTO, CD_OPERADOR_MONTAGEM, DT_MONTAGEM, HR_MONTAGEM, DS_OBS_MONTAGEM, CD_OPERADOR_VULCANIZACAO, DT_VULCANIZACAO, HR_VULCANIZACAO, DS_OBS_VULCANIZACAO, NR_BICO_VULCANIZACAO, NR_CICLO_VULCANIZACAO, CD_OPERADOR_INSPECAO_FINAL, DT_INSPECAO_FINAL, HR_INSPECAO_FINAL, X_OK_INSPECAO_FINAL, X_REPROCESSAR_INSPECAO_FINAL, X_RECUSADO_INSPECAO_FINAL, X_DPC_INSPECAO_FINAL, X_PRESSAO_INSPECAO_FINAL, X_TEMPERATURA_INSPECAO_FINAL, NR_TEMPO_VULCANIZACAO, DS_LAUDO_INSPECAO_FINAL, DS_OBS_INSPECAO_FINAL, HR_INICIAL_LIMPEZA, HR_INICIAL_RASPAGEM, HR_INICIAL_NDI, HR_INICIAL_ESCAREACAO, HR_INICIAL_CIMENTACAO, HR_INICIAL_CONSERTO, HR_INICIAL_ENCHIMENTO, HR_INICIAL_APLICACAO_BANDA, HR_INICIAL_ENVELOPAMENTO, HR_INICIAL_MONTAGEM, HR_INICIAL_VULCANIZACAO, HR_INICIAL_INSPECAO_FINAL, X_TENTATIVA_HUM_TIPO_SERVICO, X_TENTATIVA_DOIS_TIPO_SERVICO, X_TENTATIVA_TRES_TIPO_SERVICO, X_TENTATIVA_QUATRO_TIPO_SERVICO, X_TENTATIVA_CINCO_TIPO_SERVICO, CD_DESENHO_PREPARACAO_BANDA, CD_COXIM_PREPARACAO_BANDA, NR_LARGURA_COXIM_PREPARACAO_BANDA, NR_COMPRIMENTO_PREPARACAO_BANDA, NR_CIRCUNFERENCIA_DESENHO_PREPARACAO_BANDA, NR_COMPRIMENTO_COXIM_PREPARACAO_BANDA, HR_INICIAL_PREPARACAO_BANDA, HR_PREPARACAO_BANDA, DT_PREPARACAO_BANDA, CD_OPERADOR_PREPARACAO_BANDA, DS_OBS_PREPARACAO_BANDA, NR_FICHA_OS, NR_SITTRIBUTARIA_ECF, CD_DEPARTAMENTO,VL_ACRESCIMO,CD_SUBDEPARTAMENTO, " &
                                 "(SELECT VL_CUSTO_MEDIO FROM TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & "), VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA " &
                                 "FROM DBO.TBL_ORDEM_SERVICO_ITENS WITH (NOLOCK) " &
                                 "WHERE (CD_ID = " & .Fields("CD_ID").Value & ")")

                        ' Called once per copied item, with the source order's code from lbl_Cod
                        ' and the item's CD_ITEM.
                        Atualiza_Registro_D4(lbl_Cod.Text, .Fields("CD_ITEM").Value, "ORDEM_SERVICO_ITEM", False, 0)
                        .MoveNext()
                    End While
                End If
            End With

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Serviços."
            Application.DoEvents()

            ' Db_Servicos is the same recordset object as Db_Itens, not a new one. Closing it here
            ' closes Db_Itens, and the Abrir_RecordSet call that passes Db_Itens refills the
            ' object this With block reads.
            Dim Db_Servicos As ADODB.Recordset = Db_Itens
            With Db_Servicos
                If .State = 1 Then .Close()
                strSql = "SELECT * FROM DBO.TBL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = " & lbl_Cod.Text
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Db_Itens, strSql)
                strSql = String.Empty

                If .RecordCount > 0 Then
                    While Not .EOF
                        ' Service rows are matched by source order and CD_ITEM rather than by
                        ' CD_ID, so each pass copies every source service row that shares the
                        ' current item number. The copy keeps CD_ITEM, the time fields, hour
                        ' meters and X_CANCELADO, and replaces only the order key, users and
                        ' stamps.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_SERVICOS (CD_ORDEM,              CD_ITEM,     CD_USUARIO,             CD_USUARIOAT,       CD_TECNICO, CD_SERVICO, DS_SERVICO, DT_CADASTRO, DT_ATUALIZACAO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_OBS, PR_DESCONTO, VL_DESCONTO, PR_COMISSAO, HR_FIM, HR_INICIO,  HR_FIM_MANHA, HR_FIM_TARDE, HR_INICIO_MANHA, HR_INICIO_TARDE, CD_DEPARTAMENTO, CD_SUBDEPARTAMENTO, NR_HORIMETRO_INICIAL, NR_HORIMETRO_FINAL, DT_SERVICO, VL_UNITARIO_MOEDA ,VL_TOTAL_MOEDA,X_CANCELADO)" &
                                "SELECT                                  " & Codigo_Pesquisado & ", CD_ITEM, " & Codigo_Usuario & ", " & Codigo_Usuario & ", CD_TECNICO, CD_SERVICO, DS_SERVICO, GETDATE(),   GETDATE(),      NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_OBS, PR_DESCONTO, VL_DESCONTO, PR_COMISSAO, HR_FIM, HR_INICIO,  HR_FIM_MANHA, HR_FIM_TARDE, HR_INICIO_MANHA, HR_INICIO_TARDE, CD_DEPARTAMENTO, CD_SUBDEPARTAMENTO, NR_HORIMETRO_INICIAL, NR_HORIMETRO_FINAL, DT_SERVICO, VL_UNITARIO_MOEDA ,VL_TOTAL_MOEDA,X_CANCELADO " &
                                "FROM DBO.TBL_ORDEM_SERVICO_SERVICOS " &
                                "WHERE (CD_ORDEM = " & lbl_Cod.Text & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ")")

                        ' Called with the source order's code, the same way as for items, but with
                        ' the services tag.
                        Atualiza_Registro_D4(lbl_Cod.Text, .Fields("CD_ITEM").Value, "ORDEM_SERVICO_SERVICOS", False, 0)
                        .MoveNext()
                    End While
                End If
            End With

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Matéria Prima."
            Application.DoEvents()

            ' Another alias of Db_Itens: the services cursor is closed and the same object is
            ' reopened on the raw-material rows.
            Dim Db_Materia_Prima As ADODB.Recordset = Db_Itens
            With Db_Materia_Prima
                If .State = 1 Then .Close()
                strSql = "SELECT CD_ID FROM DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA WHERE CD_ORDEM = " & lbl_Cod.Text
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Db_Itens, strSql)
                strSql = String.Empty

                If .RecordCount > 0 Then
                    While Not .EOF
                        ' Copies each raw-material row by CD_ID, including lot, warehouse and
                        ' unit-conversion data, under the new order. Unlike items and services, no
                        ' Atualiza_Registro_D4 call follows, and this table is not passed to
                        ' GravarMD5 at the end.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA (CD_ORDEM,              CD_ITEM, CD_MATERIAL,     CD_USUARIO,             CD_USUARIOAT,       DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DT_CADASTRO, DT_ATUALIZACAO, CD_LOTE, DS_OBS, CD_UNIDADE_CONVERSAO, NR_QUANTIDADE_CONVERTIDA, VL_UNITARIO_CONVERTIDO, DS_OBS_INTERNA, CD_ALMOXARIFADO, X_PROMOCAO)" &
                                "SELECT                                       " & Codigo_Pesquisado & ", CD_ITEM, CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, GETDATE(),   GETDATE(),      CD_LOTE, DS_OBS, CD_UNIDADE_CONVERSAO, NR_QUANTIDADE_CONVERTIDA, VL_UNITARIO_CONVERTIDO, DS_OBS_INTERNA, CD_ALMOXARIFADO, X_PROMOCAO " &
                                "FROM DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA WITH (NOLOCK) " &
                                "WHERE (CD_ID = " & .Fields("CD_ID").Value & ")")
                        .MoveNext()
                    End While
                End If
            End With

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registros - Equipamentos."
            Application.DoEvents()

            ' The same single recordset is reused again, now for the equipment rows.
            Dim Db_Equipamentos As ADODB.Recordset = Db_Itens
            With Db_Equipamentos
                If .State = 1 Then .Close()
                strSql = "SELECT CD_ID FROM DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS WHERE CD_ORDEM = " & lbl_Cod.Text
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Db_Itens, strSql)
                strSql = String.Empty

                If .RecordCount > 0 Then
                    While Not .EOF
                        ' Equipment rows are copied by CD_ID with their own DT_ENTREGA,
                        ' DT_GARANTIA and berthing dates kept from the source. Only the order key,
                        ' users and stamps are replaced, whereas the header resets its delivery
                        ' and warranty dates to today.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS (CD_ORDEM,               CD_ITEM, CD_EQUIPAMENTO,     CD_USUARIO,         DT_CADASTRO,        CD_USUARIOAT, DT_ATUALIZACAO, DS_OBS, NR_ANO_FABRICACAO, NR_ANO_MODELO, NR_PLACA, NR_RENAVAM, NR_QUILOMETRAGEM, DT_GARANTIA, DT_ENTREGA, HR_ENTREGA, HR_INICIO, NR_SERIE, CD_MARCA, CD_MODELO, DS_EQUIPAMENTO, DS_CALADO_CHEGADA, DS_CALADO_SAIDA, HR_CHEGADA, DT_ATRACACAO, HR_ATRACACAO, DT_DESATRACACAO, HR_DESATRACACAO, NR_QTD_PESAGEM, VL_PESO, DS_ARMAZEM_ORIGEM, DS_ARMAZEM_DESTINO, DS_ARMADOR, NR_REMOCOES, NR_TRANSBORDO_CARGA, DS_ELETRONICO_MARCA, DS_ELETRONICO_MODELO, DS_ELETRONICO_POTENCIA, DS_ELETRONICO_RPM, DS_ELETRONICO_TENSAO, DS_ELETRONICO_SETOR, DS_ELETRONICO_NRO_SERIE, DS_ELETRONICO_CORRENTE, DS_ELETRONICO_DEFEITO, DS_ELETRONICO_SOLUCAO, DS_ELETRONICO_TESTE_VAZIO, DS_ELETRONICO_ISOLACAO_BOB_MASSA, DS_ELETRONICO_ISOLACAO_BOB_BOB)" &
                                "SELECT                                       " & Codigo_Pesquisado & ", CD_ITEM, CD_EQUIPAMENTO, " & Codigo_Usuario & ", GETDATE()," & Codigo_Usuario & ", GETDATE(),      DS_OBS, NR_ANO_FABRICACAO, NR_ANO_MODELO, NR_PLACA, NR_RENAVAM, NR_QUILOMETRAGEM, DT_GARANTIA, DT_ENTREGA, HR_ENTREGA, HR_INICIO, NR_SERIE, CD_MARCA, CD_MODELO, DS_EQUIPAMENTO, DS_CALADO_CHEGADA, DS_CALADO_SAIDA, HR_CHEGADA, DT_ATRACACAO, HR_ATRACACAO, DT_DESATRACACAO, HR_DESATRACACAO, NR_QTD_PESAGEM, VL_PESO, DS_ARMAZEM_ORIGEM, DS_ARMAZEM_DESTINO, DS_ARMADOR, NR_REMOCOES, NR_TRANSBORDO_CARGA, DS_ELETRONICO_MARCA, DS_ELETRONICO_MODELO, DS_ELETRONICO_POTENCIA, DS_ELETRONICO_RPM, DS_ELETRONICO_TENSAO, DS_ELETRONICO_SETOR, DS_ELETRONICO_NRO_SERIE, DS_ELETRONICO_CORRENTE, DS_ELETRONICO_DEFEITO, DS_ELETRONICO_SOLUCAO, DS_ELETRONICO_TESTE_VAZIO, DS_ELETRONICO_ISOLACAO_BOB_MASSA, DS_ELETRONICO_ISOLACAO_BOB_BOB " &
                                "FROM DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS WITH (NOLOCK) " &
                                "WHERE (CD_ID = " & .Fields("CD_ID").Value & ")")

                        .MoveNext()
                    End While
                End If
            End With

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais."
            Application.DoEvents()

            ' Runs only after every child row has been inserted, so the procedure is given the
            ' complete new order.
            CnBanco.Execute("SP_TOTAL_ORDEM_SERVICO " & Codigo_Pesquisado)

            ' Hashes are recorded after the totals procedure, so they reflect the rows as it
            ' leaves them. Only the header, item and service tables are hashed here.
            GravarMD5($"CD_ORDEM = {Codigo_Pesquisado}", "TBL_ORDEM_SERVICO", "")
            GravarMD5($"CD_ORDEM = {Codigo_Pesquisado}", "TBL_ORDEM_SERVICO_ITENS", "")
            GravarMD5($"CD_ORDEM = {Codigo_Pesquisado}", "TBL_ORDEM_SERVICO_SERVICOS", "")

            ' Released before the commit. Db_Servicos, Db_Materia_Prima and Db_Equipamentos all
            ' refer to this same object.
            Db_Itens.Close()
            Db_Itens = Nothing

            ' *************************************
            ' FIM DA TRANSAÇÃO COM O BANCO
            ' ************************************
            If Not Transacao_Finalizar(Me) Then
                ' When finalizing fails, the routine returns without the success message, and the
                ' status bar keeps its last progress text.
                Exit Sub
            End If

            MsgBox("Cópia Efetuada com Sucesso!", vbInformation + vbOKOnly, My.Application.Info.Title)
            ' Runs only after a successful commit, while Codigo_Pesquisado still holds the new
            ' order's key.
            Localizar()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Cancelling has its own Try with an empty Catch, so a failure while cancelling cannot
            ' replace the original exception passed to Trata_Erros. An exception raised before the
            ' transaction started also reaches this cancel.
            Try
                Transacao_Cancelar(Me)
            Catch
            End Try
            ' The reported text is the exception message followed by the name of this method.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
