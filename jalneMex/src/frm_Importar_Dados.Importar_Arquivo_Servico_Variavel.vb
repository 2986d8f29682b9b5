' Imports a three-line, semicolon-delimited file of variable service charges. Line A registers the
' client in TBL_ENTIDADES when no client with that CNPJ/CPF exists. Line C adds one row to
' TBL_CONTRATOS_GESTAO_VALORES_VARIAVEIS for a client, date, company and branch when no such row
' exists. Line E carries the expected service count. Each record type is checked by its own
' validator, which shows its own message and returns False so the import stops. Two ADODB
' recordsets on CnBanco are reused across the lines, and the Finally block cancels any pending
' AddNew and closes them whether the run ends normally, by Exit Sub or by an exception.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports ADODB
Imports nMivorio.IntegradorAccera.Arquivos
Imports Mivorio.Empresarial.Negocios
Imports nMivorio.Orm.Implementation
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities
Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

#Region "Importar Arquivo"

    Private Sub Importar_Arquivo_Servico_Variavel()
        Dim Result As String
        Dim Vetor() As String
        Dim Sql_DS As String = ""
        ' rs_Rec serves record A (client lookup and insert) and rs_Item serves record C (service
        ' entry lookup and insert). Each is closed before it is reopened for a new query.
        Dim rs_Rec = New ADODB.Recordset
        Dim rs_Item = New ADODB.Recordset
        ' In MaskedTextProvider masks "A" takes an alphanumeric character, "9" takes an optional
        ' digit, and the escaped characters are literals copied into the output.
        Dim MskCPFCNPJA As New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
        Dim MskCPFCNPJN As New MaskedTextProvider("999\.999\.999\-99")
        Dim MskCEP As New MaskedTextProvider("99999\-999")
        Dim Vl_NR_CPFCNPJ As String = ""
        Dim Vl_Cd_Entidade As String = ""
        Dim Vl_CD_Servico As String
        ' Counts every C record processed, whether or not a row was inserted, and record E
        ' compares its field 1 with this count.
        Dim Contador As Integer = 0
        Dim DT_Lancamento As String = ""
        Dim Tempo_Inicio As DateTime = Now

        'Aguarde... Verificando Carteira das Configurações do Pedido

        st_Status.Text = "Aguarde... Verificando Carteira das Configurações do Pedido."
        Application.DoEvents()

        rs_Rec.ActiveConnection = CnBanco
        ' A client-side cursor makes RecordCount available, and the lookups below use it to decide
        ' between insert and skip.
        rs_Rec.CursorLocation = CursorLocationEnum.adUseClient

        rs_Item.ActiveConnection = CnBanco
        rs_Item.CursorLocation = CursorLocationEnum.adUseClient

        ' Exit Sub inside this Try still runs Finally, so Loading_Fim and the recordset cleanup
        ' happen on every early exit.
        Try

            Loading_Inicia()

            Dim Info_Arquivo As TreeNode = New TreeNode
            Info_Arquivo = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)
            TreeView.SelectedNode = Info_Arquivo

            ' Encoding.Default reads the file in the system's default code page.
            Dim Linhas_Arquivo As String() = File.ReadAllLines(txt_Caminho_Arquivo.Text, Encoding.Default)

            Dim Cd_CidadeIBGE As String = "0"
            Dim NR_CNPJ_TMP As String = String.Empty
            ProgressBar.Value = 0
            ' The bar advances once per line, including lines whose record type matches no Case.
            ProgressBar.Maximum = Linhas_Arquivo.Length

            ' The layout is fixed at exactly three lines. Any other count aborts before anything
            ' is written.
            If Not Linhas_Arquivo.Length = 3 Then
                MsgBox("Falha na importação! O arquivo importado não corresponde ao layout informado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If


            For Each Linha As String In Linhas_Arquivo
                ' Fields are split on ";" with no quoting, so no field value can contain a
                ' semicolon. Field 0 is the record type.
                Vetor = Split(Linha.ToString, ";")
                Result = Vetor(0)


                Select Case Result


                    '#################################################################################################################################
                    Case "A"
                        ' The validator has already shown its message. This method opens no
                        ' transaction, so rows written by earlier records stay in the database.
                        If Not ArquivoServicoVariavelBlocoAValido(Vetor) Then Exit Sub

                        If rs_Rec.State = 1 Then rs_Rec.Close()
                        st_Status.Text = "Aguarde... Pesquisando Cliente - " & Trim(Vetor(1))
                        Application.DoEvents()

                        ' Strips ".", "-" and "/", so "12.345.678/0001-90" becomes
                        ' "12345678000190". This cleaned number is compared with the database
                        ' value passed through DBO.LIMPAR_CNPJ_ALFANUMERICO.
                        NR_CNPJ_TMP = Replace(Replace(Replace(Vetor(3), ".", ""), "-", ""), "/", "")

                        ' Single quotes are doubled so the value stays inside the SQL string
                        ' literal.
                        Sql_DS = "SELECT * FROM DBO.TBL_ENTIDADES WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(NR_CNPJ_TMP, "'", "''") & "'"

                        rs_Rec.Open(Sql_DS, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                        Sql_DS = String.Empty


                        ' A client found by number is left untouched. Only a missing client is
                        ' inserted, so a later A line cannot change an existing record.
                        If rs_Rec.RecordCount <= 0 Then

                            st_Status.Text = "Aguarde... Gravando Cliente - " & Trim(Vetor(1))
                            Application.DoEvents()

                            rs_Rec.AddNew()

                            rs_Rec.Fields("DS_ENTIDADE").Value = Trim(Vetor(1))
                            rs_Rec.Fields("DS_FANTASIA").Value = Trim(Vetor(2))
                            ' A number longer than 11 characters once its punctuation is
                            ' removed gets the 14-position
                            ' AA.AAA.AAA/AAAA-AA mask. Anything else gets the 11-digit
                            ' 999.999.999-99 mask.
                            If Len(Trim(NR_CNPJ_TMP)) > 11 Then
                                MskCPFCNPJA.Set(Trim(NR_CNPJ_TMP))
                                Vl_NR_CPFCNPJ = MskCPFCNPJA.ToString
                            Else
                                MskCPFCNPJN.Set(Trim(NR_CNPJ_TMP))
                                Vl_NR_CPFCNPJ = MskCPFCNPJN.ToString
                            End If
                            rs_Rec.Fields("NR_CPFCNPJ").Value = Vl_NR_CPFCNPJ
                            rs_Rec.Fields("DS_ENDERECO").Value = Trim(Vetor(6))
                            ' Field 4 is the postal code. It is masked as five digits, a hyphen
                            ' and three digits before being stored.
                            MskCEP.Set(Trim(Vetor(4)))
                            rs_Rec.Fields("NR_CEP").Value = MskCEP.ToString
                            st_Status.Text = "Aguarde... Verificando Cidade do Cliente - " & Trim(Vetor(1))
                            Application.DoEvents()

                            ' Field 5 is matched against CD_RAIS. Val turns non-numeric text into
                            ' 0, which then matches only a city whose CD_RAIS is 0.
                            Cd_CidadeIBGE = Busca_Campo_Tabela(Me.Name, "CD_CIDADE", "DBO.TBL_ENDERECO_CIDADES", "CD_RAIS = " & Val(Trim(Vetor(5))), "")

                            If Cd_CidadeIBGE = "" Then
                                MsgBox(String.Format("Não Foi Localizada Nenhuma Cidade Com o Código de IBGE {0} Referido A no Registro Linha 5.", Trim(Vetor(5))), MsgBoxStyle.Critical, My.Application.Info.Title)

                                ' The row started by AddNew is still pending here. The Finally
                                ' block sees EditMode other than adEditNone and cancels it, so no
                                ' partial client is saved.
                                Exit Sub
                            End If


                            ' A city code of 0 leaves CD_CIDADE unassigned. CDbl raises an
                            ' exception, caught below, if the returned value is not numeric.
                            If CDbl(Cd_CidadeIBGE) > 0 Then
                                rs_Rec.Fields("CD_CIDADE").Value = Cd_CidadeIBGE
                            End If

                            ' The validator rejects only empty strings, so a field of spaces
                            ' passes validation, trims to "" here and is stored as NULL.
                            If Trim(Vetor(7)) = "" Then
                                rs_Rec.Fields("NR_NUMERO").Value = DBNull.Value
                            Else
                                rs_Rec.Fields("NR_NUMERO").Value = Trim(Vetor(7))
                            End If
                            If Trim(Vetor(8)) = "" Then
                                rs_Rec.Fields("DS_COMPLEMENTO").Value = DBNull.Value
                            Else
                                rs_Rec.Fields("DS_COMPLEMENTO").Value = Trim(Vetor(8))
                            End If
                            If Trim(Vetor(9)) = "" Then
                                rs_Rec.Fields("DS_BAIRRO").Value = DBNull.Value
                            Else
                                rs_Rec.Fields("DS_BAIRRO").Value = Trim(Vetor(9))
                            End If
                            Dim IE As String = Vetor(10).Trim()
                            ' Field 10 is mandatory in the validator, so "ISENTO" is stored only
                            ' when that field holds nothing but spaces.
                            rs_Rec.Fields("NR_IE").Value = If(String.IsNullOrEmpty(IE), "ISENTO", IE)
                            If Trim(Vetor(11)) = "" Then
                                rs_Rec.Fields("NR_INSCMUNICIPAL").Value = DBNull.Value
                            Else
                                rs_Rec.Fields("NR_INSCMUNICIPAL").Value = Trim(Vetor(11))
                            End If
                            If Trim(Vetor(12)) = "" Then
                                rs_Rec.Fields("NR_DDD").Value = DBNull.Value
                            Else
                                rs_Rec.Fields("NR_DDD").Value = Trim(Vetor(12))
                            End If
                            If Trim(Vetor(13)) = "" Then
                                rs_Rec.Fields("NR_TELEFONE").Value = DBNull.Value
                            Else
                                rs_Rec.Fields("NR_TELEFONE").Value = Trim(Vetor(13))
                            End If
                            If Trim(Vetor(14)) = "" Then
                                rs_Rec.Fields("DS_EMAIL").Value = DBNull.Value
                            Else
                                rs_Rec.Fields("DS_EMAIL").Value = Trim(Vetor(14))
                            End If

                            ' The new entity is flagged as an active client. The assignments that
                            ' follow give fixed zero or False defaults to every numeric and flag
                            ' column set here.
                            rs_Rec.Fields("X_CLIENTE").Value = 1
                            rs_Rec.Fields("X_ATIVO").Value = 1
                            rs_Rec.Fields("CD_USUARIO").Value = Codigo_Usuario
                            rs_Rec.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                            rs_Rec.Fields("DT_ATUALIZACAO").Value = Dt_Atual
                            rs_Rec.Fields("CD_FILIAL").Value = txt_Filial.Text
                            rs_Rec.Fields("DT_CADASTRO").Value = Dt_Atual

                            ' New clients start with the ADefinir tax contribution category of
                            ' ContribuicaoCliente.
                            rs_Rec.Fields("CD_TRIBUTACAO").Value = ContribuicaoCliente.ADefinir
                            rs_Rec.Fields("NR_DIAS_PROTESTO").Value = 0
                            rs_Rec.Fields("NR_INDICADOR_INSC_ESTADUAL").Value = 0
                            rs_Rec.Fields("NR_MELHOR_DIA").Value = 0
                            rs_Rec.Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value = 0
                            rs_Rec.Fields("NR_SEQUENCIAL").Value = 0
                            rs_Rec.Fields("NR_LOCAL_TOMADOR").Value = 0
                            rs_Rec.Fields("NR_TIPO_CLIENTE_SERVICO_COMUNICACAO").Value = 0
                            rs_Rec.Fields("NR_MELHOR_DIA_DA_VIRADA").Value = 0
                            rs_Rec.Fields("PR_COMISSAO").Value = 0
                            rs_Rec.Fields("PR_COMISSAO_SERV").Value = 0
                            rs_Rec.Fields("PR_COMISSAO_SUPERVISOR").Value = 0
                            rs_Rec.Fields("PR_COMISSAO_VENDEDOR").Value = 0
                            rs_Rec.Fields("PR_COMISSAO_VENDEDOR_INDICADOR").Value = 0
                            rs_Rec.Fields("PR_COTA_CAPITAL_FUNRURAL").Value = 0
                            rs_Rec.Fields("PR_DESC_BOLETO").Value = 0
                            rs_Rec.Fields("PR_DESCONTO_FINANCEIRO").Value = 0
                            rs_Rec.Fields("PR_JUROS_BOLETO").Value = 0
                            rs_Rec.Fields("PR_MAXIMO_DESCONTO_APRAZO").Value = 0
                            rs_Rec.Fields("PR_MAXIMO_DESCONTO_AVISTA").Value = 0
                            rs_Rec.Fields("PR_MULTA_BOLETO").Value = 0
                            rs_Rec.Fields("VL_ACREC_BOLETO").Value = 0
                            rs_Rec.Fields("VL_COMISSAO_ENTREGA_NF_MONTAGEM_CARGA").Value = 0
                            rs_Rec.Fields("VL_INSS").Value = 0
                            rs_Rec.Fields("VL_LIMITE_CREDITO_CONVENIO").Value = 0
                            rs_Rec.Fields("VL_PIS").Value = 0
                            rs_Rec.Fields("VL_RENDA_FAMILIAR").Value = 0
                            rs_Rec.Fields("VL_SALARIO").Value = 0
                            rs_Rec.Fields("VL_ULTIMA_COMPRA").Value = 0
                            rs_Rec.Fields("VL_ULTIMA_VENDA").Value = 0
                            rs_Rec.Fields("X_ALTEROU_DADO_BANCO").Value = False
                            rs_Rec.Fields("X_BLOQUEAR_NF_VENDA").Value = False
                            rs_Rec.Fields("X_CONTRIBUINTE_REGIME_ESPECIAL").Value = False
                            rs_Rec.Fields("X_DESCONTA_RETENCAO_TOTAL_NF").Value = False
                            rs_Rec.Fields("X_ENTIDADE_PUBLICA").Value = False
                            rs_Rec.Fields("X_ENVIAR_BOLETO_PDF").Value = False
                            rs_Rec.Fields("X_ENVIAR_DANFE_PDF").Value = False
                            rs_Rec.Fields("X_ENVIAR_DOCUMENTO_XML_DUPLICATA_NFE").Value = False
                            rs_Rec.Fields("X_ENVIAR_SPC").Value = False
                            rs_Rec.Fields("NR_DIAS_DESCONTO_BOLETO").Value = 0
                            rs_Rec.Fields("X_EXIBIR_HISTORICO_MOVIMENTACAO").Value = False
                            rs_Rec.Fields("X_EXIBIR_MOVIMENTACAO_ORDEM_COMPRA").Value = False
                            rs_Rec.Fields("X_EXIGE_OC").Value = False
                            rs_Rec.Fields("X_EXIGE_ORDEM_COMPRA").Value = False
                            rs_Rec.Fields("X_FATURAMENTO_AGRUPADO").Value = False
                            rs_Rec.Fields("X_FATURAMENTO_BLOQUEADO").Value = False
                            rs_Rec.Fields("X_FORNECEDOR").Value = False
                            rs_Rec.Fields("X_FORNECEDOR_DESPESA").Value = False
                            rs_Rec.Fields("X_FUNCIONARIO").Value = False
                            rs_Rec.Fields("X_ISENTO_ICMS").Value = False
                            rs_Rec.Fields("X_ISENTO_PIS_COFINS").Value = False
                            rs_Rec.Fields("X_LEMBRAOBS").Value = False
                            rs_Rec.Fields("X_PERMITE_GERAR_REMESSA").Value = False
                            rs_Rec.Fields("X_PRECO_VENDA_CUSTO_MEDIO").Value = False
                            rs_Rec.Fields("X_PRODUTOR_RURAL").Value = False
                            rs_Rec.Fields("X_RETEM_COFINS").Value = False
                            rs_Rec.Fields("X_RETEM_CSLL").Value = False
                            rs_Rec.Fields("X_RETEM_INSS").Value = False
                            rs_Rec.Fields("X_RETEM_IRRF").Value = False
                            rs_Rec.Fields("X_RETEM_ISS").Value = False
                            rs_Rec.Fields("X_RETEM_PIS").Value = False
                            rs_Rec.Fields("X_TIPO_PROPRIETARIO").Value = False
                            rs_Rec.Fields("X_TRANSPORTADOR").Value = False
                            rs_Rec.Fields("CD_USUARIO").Value = Codigo_Usuario
                            rs_Rec.Fields("X_UTILIZA_GRADE_TRIBUTARIA").Value = False
                            rs_Rec.Fields("X_VENDEDOR").Value = False
                            rs_Rec.Fields("AL_FUNRURAL").Value = 0

                            ' Writes the new client row. From here rs_Rec has no pending edit, so
                            ' the Finally cleanup only closes it.
                            rs_Rec.Update()

                        End If

                        '#################################################################################################################################
                    Case "C"

                        If Not ArquivoServicoVariavelBlocoCValido(Vetor) Then Exit Sub

                        If rs_Item.State = 1 Then rs_Item.Close()
                        ' Field 5 is the posting date, laid out year, month, day, with optional
                        ' "/" or "." separators removed. Characters 1–4 are the year, 5–6 the
                        ' month and 7–8 the day.
                        DT_Lancamento = Replace(Replace(Vetor(5), "/", ""), ".", "")
                        ' Field 7 is optional. A missing or empty field gives "", and then no
                        ' contract link is attempted. Comparing a string with Nothing in VB treats
                        ' "" as equal.
                        Dim IM As String = If(Vetor.Length > 7 AndAlso Not Vetor(7) = Nothing, Vetor(7), "")
                        ' Only field 2 is trimmed here, with no punctuation removed. It must
                        ' already match the cleaned database value, or the lookup finds no client.
                        Vl_Cd_Entidade = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(Trim(Vetor(2)), "'", "''") & "'", "")

                        If Vl_Cd_Entidade = "" Then
                            MsgBox(String.Format("Não Foi Localizada Nenhum Cliente Com o Código {0} Referido no Registro C Linha 2.", Trim(Vetor(2))), MsgBoxStyle.Critical, My.Application.Info.Title)

                            ' An unknown client aborts the whole import at this line, even though
                            ' record A may already have inserted a different client.
                            Exit Sub
                        End If

                        ' The date is rebuilt as dd/MM/yyyy, parsed by CDate under the current
                        ' culture and formatted back to yyyyMMdd for the query. Together with the
                        ' client, company and branch, it decides whether the entry already exists.
                        Sql_DS = "SELECT * FROM DBO.TBL_CONTRATOS_GESTAO_VALORES_VARIAVEIS WHERE (CD_ENTIDADE =" & Vl_Cd_Entidade & ") AND (DT_LANCAMENTO = CONVERT(DATETIME,'" & Format(CDate(Mid$(DT_Lancamento, 7, 2) & "/" & Mid$(DT_Lancamento, 5, 2) & "/" & Mid$(DT_Lancamento, 1, 4)), "yyyyMMdd") & "', 103)) AND (CD_EMPRESA=" & Val(txt_Empresa.Text) & ") AND (CD_FILIAL=" & Val(txt_Filial.Text) & ")"

                        rs_Item.Open(Sql_DS, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                        Sql_DS = String.Empty

                        ' Incremented before the existence check, so an entry already in the table
                        ' still counts toward the total compared in record E.
                        Contador = Contador + 1

                        ' An existing entry for the same client, date, company and branch is not
                        ' updated. The C line is then skipped without a message.
                        If rs_Item.RecordCount <= 0 Then

                            st_Status.Text = "Aguarde... Serviço Variável Integração"
                            Application.DoEvents()

                            rs_Item.AddNew()

                            rs_Item.Fields("CD_SERVICO").Value = Vetor(1)
                            rs_Item.Fields("CD_ENTIDADE").Value = Vl_Cd_Entidade
                            ' Stored as the text dd/MM/yyyy built from the same cleaned date used
                            ' in the lookup.
                            rs_Item.Fields("DT_LANCAMENTO").Value = Mid(Trim(DT_Lancamento), 7, 2) & "/" & Mid(Trim(DT_Lancamento), 5, 2) & "/" & Mid(Trim(DT_Lancamento), 1, 4)
                            ' A decimal comma becomes a point before assignment, so "1,5" is
                            ' written as "1.5". The same is done for the unit value.
                            rs_Item.Fields("NR_QUANTIDADE").Value = Replace(Trim(Vetor(3)), ",", ".")
                            rs_Item.Fields("VL_UNITARIO").Value = Replace(Trim(Vetor(4)), ",", ".")
                            ' Only the first 500 characters of field 6 are kept. An empty field 6
                            ' is allowed by the validator.
                            rs_Item.Fields("DS_OBS").Value = Mid$(Vetor(6), 1, 500)
                            rs_Item.Fields("CD_EMPRESA").Value = txt_Empresa.Text
                            rs_Item.Fields("CD_FILIAL").Value = txt_Filial.Text
                            rs_Item.Fields("CD_USUARIO").Value = Codigo_Usuario
                            rs_Item.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                            rs_Item.Fields("DT_ATUALIZACAO").Value = Dt_Atual
                            rs_Item.Fields("DT_CADASTRO").Value = Dt_Atual

                            If Not IM = "" Then
                                ' A nonzero result links the entry. The contract text goes to
                                ' NR_CONTRATO and the returned value to CD_CONTRATO_VINCULADO,
                                ' while a result of 0 leaves both columns unassigned.
                                If VerificarExistenciaContrato(IM) <> 0 Then
                                    Dim RES As Integer = VerificarExistenciaContrato(IM)

                                    rs_Item.Fields("NR_CONTRATO").Value = IM
                                    rs_Item.Fields("CD_CONTRATO_VINCULADO").Value = RES
                                End If

                            End If
                            rs_Item.Update()
                        End If

                        '#################################################################################################################################
                    Case "E"
                        If Not ArquivoServicoVariavelBlocoEValido(Vetor) Then Exit Sub

                        ' The success node is added only when the counts match. A mismatch adds no
                        ' node and the import still ends with the completion message. CDbl raises
                        ' an exception, caught below, if field 1 is not numeric.
                        If CDbl(Contador) = CDbl(Vetor(1)) Then
                            Info_Arquivo = TreeView.Nodes.Add("Arquivo Importado com sucesso! Número de Serviços Variáveis Cadastrados : " & Contador & " Número de Serviços Variáveis do Arquivo: " & CDbl(Vetor(1)))
                            TreeView.SelectedNode = Info_Arquivo
                        End If

                        '#################################################################################################################################

                End Select
                ProgressBar.Value = ProgressBar.Value + 1
            Next


            ' The elapsed time covers the whole run, measured from Tempo_Inicio captured at method
            ' entry.
            TreeView.Nodes.Add(String.Format("Tempo decorrido: {0}", ObterTempoDecorridoDescritivo(Tempo_Inicio)))

            Info_Arquivo = TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)

            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' Errors such as an index out of range on a short line or a failed CDate land here,
            ' reported with this method's name. Finally still runs afterwards.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        Finally
            Loading_Fim()
            ' State 1 is an open recordset. A pending AddNew left by an Exit Sub or an exception
            ' is cancelled before Close, so half-filled rows are never saved.
            If rs_Rec.State = 1 Then
                If rs_Rec.EditMode <> EditModeEnum.adEditNone Then rs_Rec.CancelUpdate()
                rs_Rec.Close()
            End If
            If rs_Item.State = 1 Then
                If rs_Item.EditMode <> EditModeEnum.adEditNone Then rs_Item.CancelUpdate()
                rs_Item.Close()
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Validates record A: it needs exactly 15 fields. Positions 0 to 10 must be non-empty except
    ''' 8, the complement, while 8 and 11 to 14 may be empty. The first empty mandatory field is
    ''' reported by its zero-based position and stops validation.
    ''' </summary>
    Private Function ArquivoServicoVariavelBlocoAValido(ByVal Bloco As Array) As Boolean
        Dim posicao As Integer = 0
        Dim nomeRegistro As String = "A"
        If Not Bloco.Length = 15 Then
            MsgBox("Falha na importação! O arquivo importado não corresponde ao layout informado.", MsgBoxStyle.Critical, My.Application.Info.Title)

            Return False
        End If

        For Each informacao In Bloco
            ' The comparison uses the raw, untrimmed value, so a field of spaces counts as filled.
            If posicao < 11 AndAlso posicao <> 8 AndAlso informacao = "" Then
                MsgBox(String.Format("Falha na importação! A posição {0} do Registro {1} Não Foi Informada.", posicao, nomeRegistro), MsgBoxStyle.Critical, My.Application.Info.Title)
                Return False
            End If

            posicao = posicao + 1
        Next

        Return True
    End Function

    ''' <summary>
    ''' Validates record C: it needs at least 7 fields, and positions 0 to 5 must be non-empty.
    ''' Position 6 (the note) and any extra fields, such as the optional contract in position 7, may
    ''' be empty.
    ''' </summary>
    Private Function ArquivoServicoVariavelBlocoCValido(ByVal Bloco As Array) As Boolean
        Dim posicao As Integer = 0
        Dim nomeRegistro As String = "C"
        If Bloco.Length < 7 Then
            MsgBox("Falha na importação! O arquivo importado não corresponde ao layout informado.", MsgBoxStyle.Critical, My.Application.Info.Title)

            Return False
        End If

        For Each informacao In Bloco
            ' Positions are zero-based in the message, so an empty client number is reported as
            ' position 2.
            If posicao < 6 AndAlso informacao = "" Then
                MsgBox(String.Format("Falha na importação! A posição {0} do Registro {1} Não Foi Informada.", posicao, nomeRegistro), MsgBoxStyle.Critical, My.Application.Info.Title)

                Return False
            End If
            posicao = posicao + 1
        Next

        Return True
    End Function

    ''' <summary>
    ''' Record E closes the file: field 1 holds the number of services the file carries, which the
    ''' import compares with the count it wrote. Both fields are mandatory.
    ''' </summary>
    Private Function ArquivoServicoVariavelBlocoEValido(ByVal Bloco As Array) As Boolean
        ' Extra fields after position 1 are accepted and ignored.
        Dim nomeRegistro As String = "E"
        If Bloco.Length < 2 Then
            MsgBox("Falha na importação! O arquivo importado não corresponde ao layout informado.", MsgBoxStyle.Critical, My.Application.Info.Title)

            Return False
        End If

        ' Only positions 0 and 1 are checked. Whether field 1 is numeric is not tested here, so a
        ' non-numeric count fails later in CDbl.
        For posicao As Integer = 0 To 1
            If Bloco(posicao) = "" Then
                MsgBox(String.Format("Falha na importação! A posição {0} do Registro {1} Não Foi Informada.", posicao, nomeRegistro), MsgBoxStyle.Critical, My.Application.Info.Title)
                Return False
            End If
        Next

        Return True
    End Function

#End Region


End Class
