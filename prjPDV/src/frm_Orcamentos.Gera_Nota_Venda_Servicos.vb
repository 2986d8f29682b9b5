' Builds a service invoice from the current user's pending service lines in
' TMP_IMPORTAR_LANCAMENTOS for the record whose code is shown in lbl_Cod. It first confirms there
' is work to do and that an NFS series is configured. It then writes one header row to
' TBL_NOTAS_FATURAMENTO through an ADO recordset to get its generated CD_LANCAMENTO, and walks the
' temp lines. Each service line gets a nature code from SEL_MATERIAIS, is inserted as a numbered
' invoice item and has its taxes recalculated by a stored procedure. Each distinct CD_IMPORTACAO
' then marks its service order as status 2 and is appended to the invoice notes, linked budgets
' are marked status 2, and every updated row is re-stamped with GravarMD5.
Imports ADODB

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when there are no service lines or the invoice was generated. Returns False for
    ''' a non-numeric lbl_Cod, a missing series, a service with no nature code, or any exception; in
    ''' that last case Catch reports it and the function keeps its default False.
    ''' </summary>
    Private Function Gera_Nota_Venda_Servicos() As Boolean
        Try
            Dim Sql As String
            Sql = ""

            ' The code is concatenated straight into the budget and service-order queries near the
            ' end, so a non-numeric value is rejected before anything is written.
            If IsNumeric(lbl_Cod.Text) = False Then
                Gera_Nota_Venda_Servicos = False
                Exit Function
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existem Serviço a Importar."
            Application.DoEvents()

            ' With no service lines for this user there is nothing to bill. Codigo_Pesquisado is
            ' reset to 0 so the caller sees no invoice, yet True is returned because this is not
            ' an error.
            If Busca_Count("TMP_IMPORTAR_LANCAMENTOS", "X_SERVICO = 1 AND CD_USUARIO = " & Codigo_Usuario) <= 0 Then
                Codigo_Pesquisado = 0
                Gera_Nota_Venda_Servicos = True
                Exit Function
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Série NFS/NFS-e."
            Application.DoEvents()
            ' The series is looked up per company and branch. Any non-numeric result, including an
            ' empty one, stops generation before any row is written.
            Dim Serie_NFS As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_SERIE_PADRAO_NFS", "TBL_CONFIGURACOES_ORCAMENTOS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            If IsNumeric(Serie_NFS) = False Then
                MsgBox("Nota Fiscal de Serviço não pode ser Gerada!" &
                       vbNewLine & "Não Existe Nenhuma Série para NFS/NFS-e Cadastrado. Verifique as Configurações de Orçamentos." &
                       vbNewLine & "[Menu / Faturamento / Orçamentos / Configurações]",
                       MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Gera_Nota_Venda_Servicos = False
                Exit Function
            End If

            ' These three are strings holding "0". Ordem_compra is not changed later, so Trim
            ' gives "0" and NR_ORDEM_COMPRA is stored as "0" rather than NULL.
            Dim Cod_Conta_Receber As String = 0
            Dim Cod_Conta_Pagar As String = 0
            Dim Ordem_compra As String = 0

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' Deletes this user's non-service lines. The item query below filters only by user, so
            ' after this delete it reads service lines only.
            CnBanco.Execute("DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE X_SERVICO = 0 AND CD_USUARIO = " & Codigo_Usuario)

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Atualiza Data Saída NF."
            Application.DoEvents()
            ' The looked-up field is converted to Boolean. When it is True, exit date and time
            ' come from the server using modes 1 and 3; otherwise both stay empty and are written
            ' as NULL below.
            Dim Usa_Data_Saida_Automatica As Boolean = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_DATA_HORA_SAIDA_NF", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

            Dim Data_Saida As String = ""
            Dim Hora_Saida As String = ""
            If Usa_Data_Saida_Automatica = True Then
                Data_Saida = Busca_DataHora_Servidor(1)
                Hora_Saida = Busca_DataHora_Servidor(3)
            End If

            ' Runs before the temp lines are read, so anything these two calls change is seen by
            ' the item loop.
            Call Verifica_Importa_Obs_Item(Me, 0)
            Call Ajusta_NrItens()

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Nota Fiscal de Serviço."
            Application.DoEvents()

            Dim Data_Hora_Emissao As String
            Data_Hora_Emissao = Busca_DataHora_Servidor(4)
            Dim Codigo_NotaFiscal As String = ""
            Dim Cod_Num_Pedido As String = ""
            ' CInt throws if the lookup is not numeric; Catch then returns False. The branch here
            ' comes from ed_Filial, while the other lookups use Codigo_Filial.
            Dim Cod_Ind_Pres As Integer = CInt(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_IND_PRES", "TBL_NOTAS_FATURAMENTO_CONFIGURACOES", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Val(ed_Filial.Text), "", "", False))
            Dim Rst_Dados As New Recordset
            Dim Qry_Temp As String

            With Rst_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' The WHERE clause only serves to open an updatable recordset on the table's
                ' columns for AddNew. With a client cursor and pessimistic lock, Update inserts
                ' the row and the generated key can be read back afterwards.
                Qry_Temp = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = 0)"

                .Open(Qry_Temp, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                Qry_Temp = String.Empty

                .AddNew()

                .Fields("CD_USUARIO").Value = Codigo_Usuario
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("CD_FILIAL").Value = Codigo_Filial
                .Fields("CD_CLIENTE").Value = txt_Cliente.Text
                .Fields("CD_STATUS").Value = 1
                .Fields("CD_ORCAMENTO").Value = lbl_Cod.Text
                .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                .Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
                .Fields("CD_FRETE").Value = txt_Frete.Text
                .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                .Fields("CD_SERIE_NF").Value = Serie_NFS
                .Fields("CD_ORIGEM_DADOS").Value = 18

                If Trim(Data_Saida) <> "" Then
                    .Fields("DT_SAIDA").Value = Data_Saida
                Else
                    .Fields("DT_SAIDA").Value = DBNull.Value
                End If

                If Trim(Hora_Saida) <> "" Then
                    .Fields("HR_SAIDA").Value = Hora_Saida
                Else
                    .Fields("HR_SAIDA").Value = DBNull.Value
                End If

                If IsNumeric(txt_Transportador.Text) = True Then
                    .Fields("CD_TRANSPORTADOR").Value = txt_Transportador.Text
                Else
                    .Fields("CD_TRANSPORTADOR").Value = DBNull.Value
                End If

                If IsNumeric(txt_Vendedor_Indicador_Venda.Text) = True Then
                    .Fields("CD_VENDEDOR_INDICADOR").Value = txt_Vendedor_Indicador_Venda.Text
                Else
                    .Fields("CD_VENDEDOR_INDICADOR").Value = DBNull.Value
                End If

                If IsNumeric(lbl_Pessoa_Compradora.Text) = True Then
                    .Fields("CD_ENTIDADE_AUTORIZADA").Value = lbl_Pessoa_Compradora.Text
                Else
                    .Fields("CD_ENTIDADE_AUTORIZADA").Value = DBNull.Value
                End If

                ' The emission date is the server date captured at login, while the registration
                ' and update stamps use the current server date and time read above.
                .Fields("DT_EMISSAO").Value = Dt_Servidor_Login
                .Fields("DT_CADASTRO").Value = Data_Hora_Emissao
                .Fields("DT_ATUALIZACAO").Value = Data_Hora_Emissao

                If Trim(Ordem_compra) <> "" Then
                    .Fields("NR_ORDEM_COMPRA").Value = Ordem_compra
                Else
                    .Fields("NR_ORDEM_COMPRA").Value = DBNull.Value
                End If

                ' Apostrophes are removed from the notes; the notes are later extended by
                ' string-built UPDATE statements.
                .Fields("DS_OBS").Value = Replace(txt_OBS.Text, "'", "")
                .Fields("NR_IND_PRES").Value = Cod_Ind_Pres

                .Update()

                ' The new invoice key is read after Update. If it is not numeric, the whole item
                ' section is skipped and that value still ends up in Codigo_Pesquisado.
                Codigo_NotaFiscal = .Fields("CD_LANCAMENTO").Value
                .Close()

            End With

            Cod_Num_Pedido = ""

            If IsNumeric(Codigo_NotaFiscal) = True Then

                Dim Rst_Buscar_Itens_Orcamentos As New Recordset
                Dim Rst_Buscar_Itens_Nota_Fiscal As New Recordset

                With Rst_Buscar_Itens_Nota_Fiscal
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                With Rst_Buscar_Itens_Orcamentos
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Reads all of the user's temp lines, ordered by CD_IMPORTACAO and then
                    ' CD_ITEM. The ordering keeps lines of the same import together, so the change
                    ' check further down fires once per distinct import value.
                    Qry_Temp = "SELECT CD_LANCAMENTO, CD_ITEM, CD_IMPORTACAO, CD_TIPO_DOCUMENTO, DS_MATERIAL, CD_MATERIAL, X_SERVICO FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_IMPORTACAO, CD_ITEM"
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Buscar_Itens_Orcamentos, Qry_Temp)
                    Qry_Temp = String.Empty

                    If .RecordCount > 0 Then

                        Dim I As Integer = 1
                        Dim Codigo_Natureza_Estoque As String

                        .MoveFirst()

                        Codigo_Natureza_Estoque = ""

                        Dim Natureza_Estoque As String = ""
                        ' The client's state is taken as the last two characters of lbl_Cliente
                        ' and compared with the state on the main form. For example, a label
                        ' ending in "SP" with st_UF "SP" selects the CD_CME_DUF/DS_CME_DUF pair;
                        ' otherwise the FUF pair is used.
                        Dim UF_Filial As String = Strings.Right(lbl_Cliente.Text, 2)
                        Dim UF_Empresa As String = frm_Principal.st_UF.Text
                        Dim Codigo_Importacao As String = ""

                        While (Not .EOF)

                            If .Fields("X_SERVICO").Value = True Then

                                With Rst_Buscar_Itens_Nota_Fiscal
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                                    ' The previous lookup is closed above so this recordset object
                                    ' can be reopened for each material.
                                    Qry_Temp = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & Rst_Buscar_Itens_Orcamentos.Fields("CD_MATERIAL").Value & ")"
                                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Buscar_Itens_Nota_Fiscal, Qry_Temp)
                                    Qry_Temp = String.Empty

                                    ' If the material has no row in SEL_MATERIAIS, reading Fields
                                    ' on the empty recordset raises an ADO error, which goes to
                                    ' Catch and returns False.
                                    If UF_Filial = UF_Empresa Then
                                        If Not IsDBNull(.Fields("CD_CME_DUF").Value) Then
                                            Codigo_Natureza_Estoque = .Fields("CD_CME_DUF").Value
                                        Else
                                            Codigo_Natureza_Estoque = ""
                                        End If
                                        If Not IsDBNull(.Fields("DS_CME_DUF").Value) Then
                                            Natureza_Estoque = .Fields("DS_CME_DUF").Value
                                        Else
                                            Natureza_Estoque = ""
                                        End If
                                    Else
                                        If Not IsDBNull(.Fields("CD_CME_FUF").Value) Then
                                            Codigo_Natureza_Estoque = .Fields("CD_CME_FUF").Value
                                        Else
                                            Codigo_Natureza_Estoque = ""
                                        End If
                                        If Not IsDBNull(.Fields("DS_CME_FUF").Value) Then
                                            Natureza_Estoque = .Fields("DS_CME_FUF").Value
                                        Else
                                            Natureza_Estoque = ""
                                        End If
                                    End If

                                    .Close()

                                    ' A service with no numeric nature code aborts the function
                                    ' with False. The header row and any items already inserted
                                    ' remain in the database.
                                    If IsNumeric(Codigo_Natureza_Estoque) = False Then
                                        MsgBox("Natureza do Estoque do Serviço: " & Rst_Buscar_Itens_Orcamentos.Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Serviços!" & vbNewLine & "Favor Verificar Configurações.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                        Rst_Buscar_Itens_Orcamentos.Close()
                                        Rst_Buscar_Itens_Orcamentos = Nothing
                                        Gera_Nota_Venda_Servicos = False
                                        Exit Function
                                    End If
                                End With
                            End If

                            If IsNumeric(Rst_Buscar_Itens_Orcamentos.Fields("CD_IMPORTACAO").Value) = True Then
                                Call Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS", "TMP_IMPORTAR_LANCAMENTOS", "CD_IMPORTACAO = " & Rst_Buscar_Itens_Orcamentos.Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & Rst_Buscar_Itens_Orcamentos.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)
                                ' The INSS, IRRF and CSLL rates are declared outside this method
                                ' and reset to "0,00" for every line, whatever the import code,
                                ' before Get_Aliquota_Impostos may set them for service lines.
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            Else
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            End If

                            If .Fields("X_SERVICO").Value = True Then

                                ' Fills the shared withholding rates from the chosen nature code
                                ' and the material, and the INSERT below reads them.
                                Call Get_Aliquota_Impostos(Codigo_Natureza_Estoque, .Fields("CD_MATERIAL").Value)

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                                Application.DoEvents()

                                ' Copies quantity, prices, ISS rate, description, unit and notes
                                ' from the temp row matching the user and CD_ITEM; VL_TOTAL
                                ' doubles as the ISS base. The line's vendor is used when it is
                                ' greater than 0, otherwise the header vendor, and CLng throws on
                                ' a non-numeric vendor box. Rates go through CDbl and then
                                ' comma-to-dot, so "1,5" becomes 1.5 in the SQL.
                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS (CD_LANCAMENTO,          CD_ITEM,             CD_VENDEDOR,                                                                      CD_SERVICO,      CD_USUARIO,             CD_USUARIOAT,           CD_CME,           DS_CME,      NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ISS, AL_ISS,     AL_IRRF,                                        AL_INSS,                                        AL_CSLL,                                    DS_SERVICO,  DS_UNIDADE, DS_INFO_ADICIONAL_NFE, DT_ATUALIZACAO, VL_DESCONTO_ITEM)" &
                                                "SELECT                                      " & Codigo_NotaFiscal & ", " & I & ", CASE WHEN CD_VENDEDOR > 0 THEN CD_VENDEDOR ELSE " & CLng(txt_Vendedor.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & " END, CD_MATERIAL, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Codigo_Natureza_Estoque & ", '" & Replace(Natureza_Estoque, "'", "''") & "', NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_TOTAL,    AL_ISS, " & Replace(CDbl(Aliquota_IRRF), ",", ".") & ", " & Replace(CDbl(Aliquota_INSS), ",", ".") & ", " & Replace(CDbl(Aliquota_CSLL), ",", ".") & ", DS_MATERIAL, DS_UNIDADE, DS_OBS,                GETDATE()     , VL_DESCONTO     FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & .Fields("CD_ITEM").Value & "")

                                Call Lei_Transparencia_Servicos(Me, "", Codigo_NotaFiscal, I)

                                I += 1

                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Impostos."
                                Application.DoEvents()

                                CnBanco.Execute("EXEC SP_CALCULA_IMPOSTOS_NOTAS_FATURAMENTO_SERVICOS " & Codigo_NotaFiscal & ", " & (I - 1) & ", " & Codigo_Natureza_Estoque & ", " & .Fields("CD_MATERIAL").Value)

                            End If

                            If IsNumeric(Rst_Buscar_Itens_Orcamentos.Fields("CD_IMPORTACAO").Value) = True Then
                                ' Codigo_Importacao starts empty, so the first numeric import
                                ' always matches. For imports 10, 10 and 12 in order, the
                                ' service-order update runs twice and the notes get " 10 " and
                                ' then " 12 " appended.
                                If Codigo_Importacao <> Rst_Buscar_Itens_Orcamentos.Fields("CD_IMPORTACAO").Value.ToString Then
                                    Codigo_Importacao = Rst_Buscar_Itens_Orcamentos.Fields("CD_IMPORTACAO").Value
                                    frm_Principal.st_Status.Text = "Atualizando Status da Ordem de Serviço."
                                    Application.DoEvents()
                                    CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & Codigo_Importacao)
                                    ' Each UPDATE is followed by GravarMD5 using the same row
                                    ' filter, so the changed row is stamped again right after it
                                    ' is modified.
                                    GravarMD5(String.Format("CD_ORDEM = {0}", Codigo_Importacao), "TBL_ORDEM_SERVICO", "")
                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                    Application.DoEvents()
                                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = DS_OBS + ' " & Codigo_Importacao & " ' WHERE CD_LANCAMENTO = " & Codigo_NotaFiscal)
                                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", Codigo_NotaFiscal), "TBL_NOTAS_FATURAMENTO", "")
                                End If
                            End If

                            Application.DoEvents()

                            .MoveNext()

                        End While

                    End If

                    .Close()
                End With

                ' Both item recordsets are already closed here: the inner one after each lookup
                ' and the outer one just above.
                Rst_Buscar_Itens_Orcamentos = Nothing
                Rst_Buscar_Itens_Nota_Fiscal = Nothing

                Dim Rst_BuscarOrcamento_Vinculado As New Recordset

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
                Application.DoEvents()

                With Rst_BuscarOrcamento_Vinculado
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' First pass: every budget whose CD_ORDEM_SERVICO equals the displayed code is
                    ' set to status 2.
                    Qry_Temp = "SELECT CD_ORDEM_SERVICO, CD_ORCAMENTO FROM DBO.TBL_ORCAMENTOS WHERE (CD_ORDEM_SERVICO = " & lbl_Cod.Text & ")"
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_BuscarOrcamento_Vinculado, Qry_Temp)
                    Qry_Temp = String.Empty

                    If .RecordCount > 0 Then
                        Do While (Not .EOF)
                            If IsNumeric(.Fields("CD_ORDEM_SERVICO").Value) = True Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento [" & .Fields("CD_ORCAMENTO").Value & "] Vinculado."
                                Application.DoEvents()
                                CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value)
                                GravarMD5(String.Format("CD_ORCAMENTO = {0}", Rst_BuscarOrcamento_Vinculado.Fields("CD_ORCAMENTO").Value), "TBL_ORCAMENTOS", "")
                            End If
                            .MoveNext()
                        Loop
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
                    Application.DoEvents()

                    ' State 1 is adStateOpen; the recordset must be closed before the same object
                    ' is reopened with the next query.
                    If .State = 1 Then .Close()

                    ' Second pass: the service order with this code may itself point to a budget
                    ' through CD_ORCAMENTO, and that budget is also set to status 2. Only the
                    ' first returned row is used.
                    Qry_Temp = "SELECT CD_ORDEM, CD_ORCAMENTO FROM DBO.TBL_ORDEM_SERVICO WHERE (CD_ORDEM = " & lbl_Cod.Text & ")"
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_BuscarOrcamento_Vinculado, Qry_Temp)
                    Qry_Temp = String.Empty

                    If .RecordCount > 0 Then
                        If IsNumeric(.Fields("CD_ORCAMENTO").Value) = True Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento [" & .Fields("CD_ORCAMENTO").Value & "] Vinculado."
                            Application.DoEvents()
                            CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value)
                            GravarMD5(String.Format("CD_ORCAMENTO = {0}", Rst_BuscarOrcamento_Vinculado.Fields("CD_ORCAMENTO").Value), "TBL_ORCAMENTOS", "")
                        End If
                    End If

                    .Close()
                End With

                Rst_BuscarOrcamento_Vinculado = Nothing

            End If

            ' The caller reads the new invoice key from this shared variable. When the item
            ' section ran, this is the numeric header key.
            Codigo_Pesquisado = Codigo_NotaFiscal

            Gera_Nota_Venda_Servicos = True
        Catch ex As Exception
            ' The message adds the method name. The return value is not assigned here, so the
            ' function returns False.
            Call Trata_Erros(ex.Message &
                             vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function
End Class
