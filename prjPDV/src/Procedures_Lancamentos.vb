Imports System.IO
Imports System.Xml

''' <summary>
''' Routines the document forms (invoices, other notes, quotes, service orders, pre-sales,
''' customers, receipts) call and no other file declared: the series register of issued
''' documents (TBL_LANCAMENTOS_SERIE), the customer checks before a sale, the customer's delivery
''' address, accounts and the retained income tax of an invoice.
''' </summary>
Partial Module Procedures

    ''' <summary>
    ''' Runs Sql with its "?" marks taken, in order, from Valores, and returns the rows.
    ''' </summary>
    Private Function Consulta_Lancamentos(ByVal Sql As String, ByVal ParamArray Valores() As Object) As ADODB.Recordset
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = CnBanco
        Cmd.CommandText = Sql
        For Each Valor As Object In Valores
            Dim Tipo As ADODB.DataTypeEnum = ADODB.DataTypeEnum.adVarChar
            If TypeOf Valor Is Long OrElse TypeOf Valor Is Integer Then Tipo = ADODB.DataTypeEnum.adInteger
            If TypeOf Valor Is Double OrElse TypeOf Valor Is Decimal Then Tipo = ADODB.DataTypeEnum.adDouble
            Cmd.Parameters.Append(Cmd.CreateParameter("", Tipo, ADODB.ParameterDirectionEnum.adParamInput, 4000, Valor))
        Next
        Return Cmd.Execute()
    End Function

    ''' <summary>
    ''' Number of rows of the series register that belong to the entry: CD_LANCAMENTO for an
    ''' invoice ("NFV"), CD_NOTA for every other origin, as Gravar_Lancamento_Serie writes them.
    ''' </summary>
    Public Function Conta_Lancamento_Serie(ByVal Origem As String, ByVal Lancamento As String, ByVal CodEmpresa As String, ByVal CodFilial As String) As Long
        Try
            If Not IsNumeric(Lancamento) Then Return 0
            Dim Rs As ADODB.Recordset = Consulta_Lancamentos("SELECT COUNT(*) AS QTD FROM DBO.TBL_LANCAMENTOS_SERIE WHERE CD_EMPRESA = ? AND CD_FILIAL = ? AND " &
                                                             If(Origem = "NFV", "CD_LANCAMENTO", "CD_NOTA") & " = ?",
                                                             CLng(CodEmpresa), CLng(CodFilial), CLng(Lancamento))
            Conta_Lancamento_Serie = If(Rs.RecordCount > 0, CLng(Rs.Fields("QTD").Value), 0)
            Rs.Close()
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Writes the tax authority's status (the first three characters of the return) on the
    ''' register rows of that company, branch, series and number. A status that is not a number changes nothing.
    ''' </summary>
    Public Sub Atualiza_Status_Lancamento_Serie(ByVal Serie As String, ByVal Documento As String, ByVal StatusNFe As String, ByVal CodEmpresa As String, ByVal CodFilial As String)
        Try
            If Not IsNumeric(Serie) OrElse Not IsNumeric(Documento) OrElse Not IsNumeric(StatusNFe) Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Documento."
            Consulta_Lancamentos("UPDATE DBO.TBL_LANCAMENTOS_SERIE SET CD_STATUS_NFE = ? WHERE CD_EMPRESA = ? AND CD_FILIAL = ? AND CD_SERIE = ? AND NR_DOCUMENTO = ?",
                                 CLng(StatusNFe), CLng(CodEmpresa), CLng(CodFilial), CLng(Serie), CLng(Documento))
            frm_Principal.st_Status.Text = "Pronto."
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' For a document being invoiced again: the access key already given to the entry and the
    ''' series it was given under, from the register row that holds a key. With no such row both
    ''' keep the caller's values.
    ''' </summary>
    Public Sub Retorna_Chave_Lancamento_Serie_Reprocessar(ByVal Origem As String, ByVal Lancamento As String, ByRef NrChave As String, ByRef Serie As String,
                                                          ByVal CodEmpresa As String, ByVal CodFilial As String)
        Try
            If Not IsNumeric(Lancamento) Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Verificando Existencia de Chave de Acesso para o Lançamento atual."
            Dim Rs As ADODB.Recordset = Consulta_Lancamentos("SELECT NR_CHAVE_NFE, CD_SERIE FROM DBO.TBL_LANCAMENTOS_SERIE WHERE CD_EMPRESA = ? AND CD_FILIAL = ? AND " &
                                                             If(Origem = "NFV", "CD_LANCAMENTO", "CD_NOTA") & " = ? AND NR_CHAVE_NFE IS NOT NULL AND NR_CHAVE_NFE <> '' ORDER BY NR_DOCUMENTO DESC",
                                                             CLng(CodEmpresa), CLng(CodFilial), CLng(Lancamento))
            If Rs.RecordCount > 0 Then
                NrChave = CStr(Rs.Fields("NR_CHAVE_NFE").Value)
                Serie = If(IsDBNull(Rs.Fields("CD_SERIE").Value), "", CStr(Rs.Fields("CD_SERIE").Value))
            End If
            Rs.Close()
            frm_Principal.st_Status.Text = "Pronto."
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' True when the access key stands on more than one issued document (sales invoices and
    ''' other notes): the entry's own row carries it too. The documents are listed to the user.
    ''' </summary>
    Public Function Exibe_Lancamentos_Chave_Duplicada(ByVal ChaveNFe As String, ByVal Lancamento As String) As Boolean
        Try
            If Trim(ChaveNFe) = "" Then Return False
            Dim Rs As ADODB.Recordset = Consulta_Lancamentos("SELECT 'NF VENDA' AS DS_ORIGEM, CD_LANCAMENTO AS CD_CODIGO, NR_DOCUMENTO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE NR_CHAVE_NFE = ? " &
                                                             "UNION ALL SELECT 'OUTRAS NOTAS', CD_NOTA, NR_DOCUMENTO FROM DBO.TBL_NOTAS_EMITIDAS WHERE NR_CHAVE_NFE = ?",
                                                             Trim(ChaveNFe), Trim(ChaveNFe))
            If Rs.RecordCount > 1 Then
                Dim Lista As String = ""
                Do While Not Rs.EOF
                    Lista &= Rs.Fields("DS_ORIGEM").Value & " - Lançamento: " & Rs.Fields("CD_CODIGO").Value & " - Documento: " & Rs.Fields("NR_DOCUMENTO").Value & vbCrLf
                    Rs.MoveNext()
                Loop
                MsgBox("A T E N Ç Ã O ! " & vbCrLf & "A Chave de Acesso do Lançamento " & Lancamento & " está em mais de um documento:" & vbCrLf & Lista &
                       "INFORME O ADMINISTRADOR DO SISTEMA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exibe_Lancamentos_Chave_Duplicada = True
            End If
            Rs.Close()
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' When the customer has delivery addresses (SEL_ENTIDADES_ENDERECO_ENTREGA), the search of
    ''' them opens for the calling form, so the one chosen goes into the document's notes. The
    ''' search fills the invoices' notes only; for other forms nothing opens.
    ''' </summary>
    Public Sub Get_Endereco_Entrega(ByVal Cod_Entidade As String, ByVal Formulario As Form)
        Try
            If Not IsNumeric(Cod_Entidade) Then Exit Sub
            If Formulario.Name <> "frm_Notas_Faturamento" AndAlso Formulario.Name <> "frm_Outras_Notas" Then Exit Sub
            Dim Rs As ADODB.Recordset = Consulta_Lancamentos("SELECT COUNT(*) AS QTD FROM DBO.SEL_ENTIDADES_ENDERECO_ENTREGA WHERE CD_CIDADE_ENTREGA > 0 AND CD_ENTIDADE = ?", CLng(Cod_Entidade))
            Dim Qtd As Long = If(Rs.RecordCount > 0, CLng(Rs.Fields("QTD").Value), 0)
            Rs.Close()
            If Qtd > 0 Then
                frm_Chamou = Formulario.Name
                Centra_Pesquisa_Sem_Maximizar(frm_PesqEntidades_Endereco_Entrega)
            End If
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' True when the customer's last sale (TBL_ENTIDADES.DT_ULTIMA_VENDA) is more than Nr_Dias
    ''' days old, so the sale needs a supervisor's authorisation. When it returns False,
    ''' X_Liberado tells whether the sale may go on: True for a recent sale, and for a customer
    ''' with no sale yet (not registered or a prospect); False when the customer is not found.
    ''' </summary>
    Public Function Bloqueia_Ultima_Venda_Entidade(ByVal Formulario As Form, ByVal Cod_Entidade As String, ByVal Nr_Dias As Long, ByRef X_Liberado As Boolean) As Boolean
        X_Liberado = False
        Try
            If Not IsNumeric(Cod_Entidade) Then Return False
            Dim Rs As ADODB.Recordset = Consulta_Lancamentos("SELECT DT_ULTIMA_VENDA FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", CLng(Cod_Entidade))
            If Rs.RecordCount = 0 Then
                Rs.Close()
                Return False
            End If
            Dim Dt_Ultima_Venda As Object = Rs.Fields("DT_ULTIMA_VENDA").Value
            Rs.Close()

            If Nr_Dias <= 0 OrElse IsDBNull(Dt_Ultima_Venda) OrElse Not IsDate(Dt_Ultima_Venda) Then
                X_Liberado = True
                Return False
            End If

            Dim Nr_Dias_Sem_Venda As Long = DateDiff(DateInterval.Day, CDate(Dt_Ultima_Venda), CDate(Busca_DataHora_Servidor(1)))
            If Nr_Dias_Sem_Venda > Nr_Dias Then
                MsgBox("ÚLTIMA VENDA PARA O CLIENTE HÁ " & Nr_Dias_Sem_Venda & " DIAS (Limite: " & Nr_Dias & " Dias)." & vbCrLf &
                       "A Venda precisa de Autorização.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Return True
            End If
            X_Liberado = True
            Return False
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' For a record already saved: checks that the entity typed exists, and when it differs from
    ''' the one stored in Campo of the record, asks before it is changed; No puts the stored one
    ''' back. A failed check marks the field for the save's error check.
    ''' </summary>
    Public Sub Verifica_Entidade_Lancamento(ByVal Tabela As ADODB.Recordset, ByVal Campo As String, ByVal Txt_Entidade As TextBox, ByVal Formulario As Form)
        Try
            If Not IsNumeric(Txt_Entidade.Text) Then Exit Sub
            Dim Rs As ADODB.Recordset = Consulta_Lancamentos("SELECT COUNT(*) AS QTD FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", CLng(Txt_Entidade.Text))
            Dim Qtd As Long = If(Rs.RecordCount > 0, CLng(Rs.Fields("QTD").Value), 0)
            Rs.Close()
            If Qtd = 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, Txt_Entidade, "Nenhuma Entidade com este Código.")
                Exit Sub
            End If

            If Tabela Is Nothing OrElse Tabela.State <> 1 OrElse Tabela.RecordCount = 0 OrElse Tabela.EOF Then Exit Sub
            Dim Gravada As Object = Tabela.Fields(Campo).Value
            If IsDBNull(Gravada) OrElse CStr(Gravada) = Trim(Txt_Entidade.Text) Then Exit Sub

            If MsgBox("A Entidade do Lançamento será alterada de " & Gravada & " para " & Txt_Entidade.Text & ". Confirma?",
                      MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                Txt_Entidade.Text = CStr(Gravada)
            End If
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' When the logged company makes no ledger accounts itself, the customer's account is made in
    ''' each of the other companies that do (X_GERA_CONTA_CTB_AUTOMATICA), by the library routine.
    ''' </summary>
    Public Sub Gerar_Conta_CTB_Clientes_Diversos(ByVal Formulario As Form, ByVal Cod_Entidade As String, ByVal X_Conta_Estrangeira As Boolean)
        Try
            If Not IsNumeric(Cod_Entidade) Then Exit Sub
            Dim Rs As ADODB.Recordset = Consulta_Lancamentos("SELECT NR_CPFCNPJ, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", CLng(Cod_Entidade))
            If Rs.RecordCount = 0 Then
                Rs.Close()
                Exit Sub
            End If
            Dim Cnpj As String = If(IsDBNull(Rs.Fields("NR_CPFCNPJ").Value), "", CStr(Rs.Fields("NR_CPFCNPJ").Value))
            Dim Nome As String = If(IsDBNull(Rs.Fields("DS_ENTIDADE").Value), "", CStr(Rs.Fields("DS_ENTIDADE").Value))
            Rs.Close()

            Dim Empresas As ADODB.Recordset = Consulta_Lancamentos("SELECT CD_EMPRESA FROM DBO.TBL_EMPRESAS WHERE X_GERA_CONTA_CTB_AUTOMATICA = ? AND CD_EMPRESA <> ?", True, CLng(Codigo_Empresa))
            Do While Not Empresas.EOF
                frm_Principal.st_Status.Text = "Aguarde... Gerando Conta Contábil."
                Application.DoEvents()
                jalneMex.Funcoes.Gera_Conta_CTB_Clientes(Cnpj, Nome, X_Conta_Estrangeira, Cod_Entidade, CInt(Empresas.Fields("CD_EMPRESA").Value))
                Empresas.MoveNext()
            Loop
            Empresas.Close()
            frm_Principal.st_Status.Text = "Pronto."
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The till's current account (TBL_PDV_IMPRESSORAS.CD_CONTA_CORRENTE) into Cd_Conta_Corrente;
    ''' a till with none leaves the caller's value.
    ''' </summary>
    Public Sub ObterContaCorrentePDV(ByRef Cd_Conta_Corrente As String, ByVal Cd_Impressora As String)
        Try
            If Not IsNumeric(Cd_Impressora) Then Exit Sub
            Dim Rs As ADODB.Recordset = Consulta_Lancamentos("SELECT CD_CONTA_CORRENTE FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = ?", CLng(Cd_Impressora))
            If Rs.RecordCount > 0 AndAlso IsNumeric(Rs.Fields("CD_CONTA_CORRENTE").Value) Then Cd_Conta_Corrente = CStr(Rs.Fields("CD_CONTA_CORRENTE").Value)
            Rs.Close()
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The customer's advance account: a current account of the entity marked
    ''' X_CONTA_ADIANTAMENTO_CLIENTE, tied to the ledger account configured for advances
    ''' (Cod_Conta_CTB). Made once; a customer who has one keeps it.
    ''' </summary>
    Public Sub Gerar_Conta_Corrente_Aditantamento(ByVal Cod_Conta_CTB As String, ByVal Cod_Entidade As String, ByVal Ds_Entidade As String)
        Try
            If Not IsNumeric(Cod_Entidade) OrElse ObterContaCorrenteAdiantamentoCliente(CLng(Cod_Entidade)) > 0 Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Gerando Conta Corrente de Adiantamento."
            Application.DoEvents()
            Consulta_Lancamentos("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE (CD_ENTIDADE, DS_CONTA_CORRENTE, CD_CONTA_CONTABIL, X_CONTA_ADIANTAMENTO_CLIENTE) VALUES (?, ?, ?, ?)",
                                 CLng(Cod_Entidade), Mid("ADTO " & Ds_Entidade, 1, 100), If(IsNumeric(Cod_Conta_CTB), CObj(CLng(Cod_Conta_CTB)), DBNull.Value), True)
            frm_Principal.st_Status.Text = "Pronto."
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>The customer's advance account (see Gerar_Conta_Corrente_Aditantamento); 0 without one.</summary>
    Public Function ObterContaCorrenteAdiantamentoCliente(ByVal Cod_Entidade As Long) As Long
        Try
            Dim Rs As ADODB.Recordset = Consulta_Lancamentos("SELECT CD_CONTA_CORRENTE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE WHERE CD_ENTIDADE = ? AND X_CONTA_ADIANTAMENTO_CLIENTE = ? ORDER BY CD_CONTA_CORRENTE",
                                                             Cod_Entidade, True)
            If Rs.RecordCount > 0 Then ObterContaCorrenteAdiantamentoCliente = CLng(Rs.Fields("CD_CONTA_CORRENTE").Value)
            Rs.Close()
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Income tax (IRRF) is retained on the invoice's services only when the invoice's whole
    ''' IRRF reaches the service's minimum for retention (TBL_MATERIAIS.VL_MINIMO_RETENCAO_IRRF);
    ''' below it VL_IRRF_RETIDO is 0. Runs again as lines are added.
    ''' </summary>
    Public Sub Reprocessar_IRRF_Retido(ByVal Cod_Lancamento As Long)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Reprocessando IRRF Retido."
            Application.DoEvents()
            Consulta_Lancamentos("UPDATE DBO.TBL_NOTAS_FATURAMENTO_SERVICOS SET VL_IRRF_RETIDO = " &
                                 "CASE WHEN (SELECT SUM(S.VL_IRRF) FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS S WHERE S.CD_LANCAMENTO = ?) >= " &
                                 "COALESCE((SELECT M.VL_MINIMO_RETENCAO_IRRF FROM DBO.TBL_MATERIAIS M WHERE M.CD_MATERIAL = TBL_NOTAS_FATURAMENTO_SERVICOS.CD_SERVICO), 0) " &
                                 "THEN VL_IRRF ELSE 0 END WHERE CD_LANCAMENTO = ?", Cod_Lancamento, Cod_Lancamento)
            frm_Principal.st_Status.Text = "Pronto."
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' After an entry note is cancelled, the material's final cost and last purchase date
    ''' (TBL_MATERIAIS) go back to those of its latest entry note still in force (not status 4)
    ''' in that company and branch. With none left, they stay.
    ''' </summary>
    Public Sub Verifica_Ultima_Compra_Material_Atualiza_Custo_Final(ByVal Cod_Material As Long, ByVal Cod_Filial As Long, ByVal Cod_Empresa As Long)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Última Compra do Material."
            Application.DoEvents()
            Dim Rs As ADODB.Recordset = Consulta_Lancamentos("SELECT I.VL_CUSTO_FINAL, N.DT_EMISSAO FROM DBO.TBL_NOTAS_EMITIDAS N " &
                                                             "INNER JOIN DBO.TBL_NOTAS_EMITIDAS_ITENS I ON N.CD_NOTA = I.CD_NOTA " &
                                                             "INNER JOIN DBO.TBL_TIPO_DOCUMENTOS T ON N.CD_TIPODOCUMENTO = T.CD_TIPODOCUMENTO " &
                                                             "WHERE I.CD_MATERIAL = ? AND N.CD_FILIAL = ? AND N.CD_EMPRESA = ? AND N.CD_STATUS <> 4 AND T.CD_OPERACAO = 1 " &
                                                             "ORDER BY N.DT_EMISSAO DESC, N.CD_NOTA DESC",
                                                             Cod_Material, Cod_Filial, Cod_Empresa)
            If Rs.RecordCount > 0 AndAlso Not IsDBNull(Rs.Fields("VL_CUSTO_FINAL").Value) Then
                Consulta_Lancamentos("UPDATE DBO.TBL_MATERIAIS SET VL_CUSTO_FINAL = ?, DT_ULTIMA_COMPRA = ? WHERE CD_MATERIAL = ?",
                                     CDbl(Rs.Fields("VL_CUSTO_FINAL").Value), Rs.Fields("DT_EMISSAO").Value, Cod_Material)
                GravarMD5(String.Format("CD_MATERIAL = {0}", Cod_Material), "TBL_MATERIAIS", "")
            End If
            Rs.Close()
            frm_Principal.st_Status.Text = "Pronto."
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Records where each item of the note came from (TBL_NOTAS_EMITIDAS_DOCUMENTOS_IMPORTADOS,
    ''' which the note's deletion clears by CD_NOTA): the imported entry, its item, origin, key,
    ''' number, date and the issuer's data.
    ''' </summary>
    Public Sub Gerar_Documentos_Importados(ByVal Formulario As Form, ByVal Documentos As List(Of Documentos_Importados))
        Try
            If Documentos Is Nothing Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Gravando Documentos Importados."
            Application.DoEvents()
            For Each Doc As Documentos_Importados In Documentos
                Consulta_Lancamentos("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_DOCUMENTOS_IMPORTADOS (CD_NOTA, CD_ITEM, CD_LANCAMENTO_ORIGEM, CD_ITEM_ORIGEM, CD_ORIGEM, " &
                                     "NR_CHAVE_NFE, NR_DOCUMENTO, DT_EMISSAO, DS_UF, NR_CNPJ, DS_MODELO, NR_SERIE, X_DEVOLUCAO, X_SERVICO, CD_USUARIO) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                     Doc.Cod_Nota, Doc.Cod_Item, Doc.Cod_Lancamento_Origem, Doc.Cod_Item_Origem, Doc.Cod_Origem,
                                     If(Doc.nrChave_NFe, ""), If(Doc.nrDocumento, ""), If(IsDate(Doc.Dt_Emissao), CObj(CDate(Doc.Dt_Emissao)), DBNull.Value),
                                     If(Doc.Ds_UF, ""), If(Doc.NR_CNPJ, ""), If(Doc.modalidade, ""), If(Doc.Nr_Serie, ""), Doc.Is_Devolucao = 1, Doc.Is_Servico = 1, CLng(Codigo_Usuario))
            Next
            frm_Principal.st_Status.Text = "Pronto."
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>The search filter, joined to the previous one while "Filtro Múltiplo" is on (the library's).</summary>
    Public Function Filtro_Binding_Source_Pesquisa(ByVal Filtro As String) As String
        Return jalneMex.Procedures.Filtro_Binding_Source_Pesquisa(Filtro)
    End Function

End Module

Partial Module Funcoes

    ''' <summary>Whether the user may sell below an item's minimum price without authorisation (TBL_USUARIOS.X_AUTORIZA_VENDA_VALOR_ABAIXO_MINIMO).</summary>
    Public Function buscarPermisssaoVendaUsuario(ByVal Cod_Usuario As Long) As Boolean
        Try
            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = CnBanco
            Cmd.CommandText = "SELECT X_AUTORIZA_VENDA_VALOR_ABAIXO_MINIMO FROM DBO.TBL_USUARIOS WHERE CD_CODUSUARIO = ?"
            Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Cod_Usuario))
            Dim Rs As ADODB.Recordset = Cmd.Execute()
            If Rs.RecordCount > 0 AndAlso Not IsDBNull(Rs.Fields(0).Value) Then buscarPermisssaoVendaUsuario = CBool(Rs.Fields(0).Value)
            Rs.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>Writes the field's value as a number with two decimals; text that is no number becomes 0,00.</summary>
    Public Sub ValidarCampoNumericoFlutuante(ByVal Campo As TextBox)
        Campo.Text = Format(If(IsNumeric(Campo.Text), CDbl(Campo.Text), 0), "0.00")
    End Sub

    ''' <summary>
    ''' Puts the products' FCI numbers (TBL_MATERIAIS_FCI of the branch) on the items of the invoice
    ''' the quote on Formulario (its lbl_Cod) was just invoiced into.
    ''' </summary>
    Public Sub Atualizar_Numero_FCI(ByVal Formulario As Object)
        Try
            If Not IsNumeric(Formulario.lbl_Cod.Text) Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Número FCI."
            Application.DoEvents()
            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = CnBanco
            Cmd.CommandText = "UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET NR_FCI = (SELECT F.NR_FCI FROM DBO.TBL_MATERIAIS_FCI F " &
                              "WHERE F.CD_MATERIAL = TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL AND F.CD_EMPRESA = ? AND F.CD_FILIAL = ?) " &
                              "WHERE CD_LANCAMENTO IN (SELECT N.CD_LANCAMENTO FROM DBO.TBL_NOTAS_FATURAMENTO N WHERE N.CD_ORCAMENTO = ?)"
            For Each Valor As Long In {CLng(Codigo_Empresa), CLng(Codigo_Filial), CLng(Formulario.lbl_Cod.Text)}
                Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Valor))
            Next
            Cmd.Execute()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>The grid's order as the user saved it (the library's).</summary>
    Public Sub Ordenar_Dados_Configuracao_Usuario(ByVal Bs_Dados As BindingSource)
        jalneMex.Funcoes.Ordenar_Dados_Configuracao_Usuario(Bs_Dados)
    End Sub

    ''' <summary>
    ''' Sends the coupon to the MF-e through the integrator (its Input and Output folders), as
    ''' gerarXmlCancelamentoMFe does for a cancellation: the sale as a CF-e, the session kept on
    ''' the coupon (NR_SESSAO_MFE), and on "06000" the returned document, key, QR code and total
    ''' are stored and the DANFE printed in the model chosen (tipoImpressao's first letter).
    ''' </summary>
    Public Sub gerarXmlEnvioMFe(cdCupom As Integer, tipoImpressao As String)
        Dim numLote As Integer = Variaveis.EquipamentoSAT.GeraNumeroSessao()

        Try
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Venda."
            Application.DoEvents()

            Dim codEquipamento As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "CD_EQUIPAMENTO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)
            If Not IsNumeric(codEquipamento) Then
                MsgBox("Código do equipamento não localizado." & vbNewLine & "Verifique equipamento ativado.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Dim cfe As New nMivorio.SATCFe.CFe.CFe
            ' 3 is the printer number the SAT screen passes (its NR_IMPRESSORA_SWEDA).
            If Not Monta_Dados_Venda(cfe, cdCupom, CarregaAssinatura(), CInt(codEquipamento), 3) Then
                MsgBox("Ocorreu erro ao montar dados de venda." & vbNewLine & "CF-e não transmitida!", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Dim dadosVenda As String
            Using arquivoVenda As New StreamReader(cfe.Serializar(cfe, "MFe" & cdCupom))
                dadosVenda = arquivoVenda.ReadToEnd()
            End Using

            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = CnBanco
            Cmd.CommandText = "UPDATE DBO.TBL_PDV SET NR_SESSAO_MFE = ? WHERE CD_PDV = ?"
            Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , numLote))
            Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , cdCupom))
            Cmd.Execute()

            frm_Principal.st_Status.Text = "Aguarde... Transmitindo MF-e."
            Application.DoEvents()
            montarXmlMfe(dadosVenda, numLote, cdCupom)

            ' The integrator writes its reply into the Output folder; the newest file with a
            ' retorno decides, as for a cancellation.
            Threading.Thread.Sleep(1500)

            Dim dir As New IO.DirectoryInfo("C:\Integrador\Output\")
            For Each arquivo As IO.FileSystemInfo In dir.GetFileSystemInfos("*.xml").OrderByDescending(Function(x) x.CreationTime)
                Dim xmlRetorno As String = ""
                Using reader As New XmlTextReader(arquivo.FullName)
                    Do While reader.Read()
                        If reader.Name = "retorno" Then xmlRetorno = reader.ReadElementString("retorno")
                    Loop
                End Using
                If xmlRetorno = "" Then Continue For

                ' Fields as the SAT's EnviarDadosVenda: 1 status, 3 message, 6 the CF-e in Base64,
                ' 8 the access key, 9 the total, 11 the QR code.
                Dim retorno As String() = xmlRetorno.Split("|"c)
                If retorno.Length < 12 OrElse Trim(retorno(1)) <> "06000" Then
                    MsgBox(String.Format("Retorno: {0}", If(retorno.Length > 3, retorno(3), xmlRetorno)), vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                Dim pastaRetorno As String = My.Application.Info.DirectoryPath & "\MFe\"
                If Not Directory.Exists(pastaRetorno) Then Directory.CreateDirectory(pastaRetorno)
                Dim arquivoRetorno As String = pastaRetorno & retorno(8) & "-ret.xml"
                File.WriteAllText(arquivoRetorno, System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(retorno(6))))

                Dim CmdRetorno As New ADODB.Command
                CmdRetorno.ActiveConnection = CnBanco
                CmdRetorno.CommandText = "UPDATE DBO.TBL_PDV SET DS_QRCODE_SAT = ?, VL_TOTAL_RET_SAT = ?, CD_STATUS_NFE_RETORNO = ?, DS_STATUS_RETORNO_NFE = ?, NR_CHAVE_NFE = ? WHERE CD_PDV = ?"
                For Each Valor As Object In New Object() {retorno(11), retorno(9).Replace(",", "."), retorno(1).Substring(1, 4), retorno(3), retorno(8), cdCupom}
                    CmdRetorno.Parameters.Append(CmdRetorno.CreateParameter("", If(TypeOf Valor Is Integer, ADODB.DataTypeEnum.adInteger, ADODB.DataTypeEnum.adVarChar), ADODB.ParameterDirectionEnum.adParamInput, 4000, Valor))
                Next
                CmdRetorno.Execute()
                GravarMD5(String.Format("CD_PDV = {0}", cdCupom), "TBL_PDV", "")

                Dim form As New Form
                form.Name = "frmSATAutomatica"
                Relatorio_DANFE_SATCFe(form, cdCupom, New Opcoes_Danfe("06000", Mid(tipoImpressao, 1, 1), retorno(8), 0))
                Exit For
            Next
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A discount on a quote (Origem 0, TBL_ORCAMENTOS_ITENS) that holds items on promotion needs
    ''' the user's permission (X_PERMITE_DESCONTO_ITEM_EM_PROMOCAO_PDV) or a supervisor's
    ''' authorisation; False when it is refused. A new quote or no discount passes.
    ''' </summary>
    Public Function Verifica_Desconto_Promocao(ByVal Cod_Lancamento As String, ByVal Origem As Long, ByVal Campo As Control) As Boolean
        Verifica_Desconto_Promocao = True
        Try
            If Origem <> 0 OrElse Not IsNumeric(Cod_Lancamento) Then Exit Function
            If Not IsNumeric(Campo.Text) OrElse CDbl(Campo.Text) <= 0 Then Exit Function

            frm_Principal.st_Status.Text = "Aguarde... Verificando Desconto Promoção."
            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = CnBanco
            Cmd.CommandText = "SELECT (SELECT COUNT(*) FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = ? AND X_PROMOCAO = ?) AS QTD, " &
                              "(SELECT X_PERMITE_DESCONTO_ITEM_EM_PROMOCAO_PDV FROM DBO.TBL_USUARIOS WHERE CD_CODUSUARIO = ?) AS X_PERMITE"
            Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CLng(Cod_Lancamento)))
            Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , 1))
            Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CLng(Variaveis.Codigo_Usuario)))
            Dim Rs As ADODB.Recordset = Cmd.Execute()
            Dim Qtd As Long = CLng(Rs.Fields("QTD").Value)
            Dim X_Permite As Boolean = Not IsDBNull(Rs.Fields("X_PERMITE").Value) AndAlso CBool(Rs.Fields("X_PERMITE").Value)
            Rs.Close()
            frm_Principal.st_Status.Text = "Pronto."
            If Qtd = 0 OrElse X_Permite Then Exit Function

            If MsgBox("DESCONTO EM LANÇAMENTO COM PRODUTOS EM PROMOÇÃO!" & vbNewLine & "DESEJA AUTORIZAR O DESCONTO?",
                      MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                frm_Chamou = Campo.FindForm.Name & "_Desconto_Promocao"
                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                Verifica_Desconto_Promocao = X_Autorizou_Credito
            Else
                Verifica_Desconto_Promocao = False
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' As frm_Principal's check for the till: an entity with authorised buyers
    ''' (TBL_ENTIDADES_PESSOAS_AUTORIZADAS) needs one chosen on the document (Pessoa_Compradora);
    ''' without it the user is told and the result is False. The buyers' search writes to the
    ''' till's sale, so it is not opened from here.
    ''' </summary>
    Public Function Get_Entidade_Autorizada(ByVal Formulario As Object, ByVal Cd_Entidade As String, ByVal Pessoa_Compradora As String) As Boolean
        Get_Entidade_Autorizada = True
        Try
            If Not IsNumeric(Cd_Entidade) OrElse IsNumeric(Pessoa_Compradora) Then Exit Function
            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = CnBanco
            Cmd.CommandText = "SELECT COUNT(CD_ENTIDADE) AS QTD FROM DBO.TBL_ENTIDADES_PESSOAS_AUTORIZADAS WHERE CD_ENTIDADE = ?"
            Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CLng(Cd_Entidade)))
            Dim Rs As ADODB.Recordset = Cmd.Execute()
            Dim Qtd As Long = CLng(Rs.Fields("QTD").Value)
            Rs.Close()
            If Qtd = 0 Then Exit Function

            MsgBox("Entidade com Pessoas Autorizadas: informe a Pessoa Compradora.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Get_Entidade_Autorizada = False
        Catch ex As Exception
            Get_Entidade_Autorizada = False
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

End Module

Partial Class frm_Financeiro_Baixa_Titulos

    ''' <summary>
    ''' The entity found is taken only when the logged branch may serve it
    ''' (FilialLogadaEstaPermitida); otherwise the field is cleared and marked.
    ''' </summary>
    Private Sub ValidarClienteFilialPermitida(ByVal dadosEntidade As ADODB.Recordset, ByVal codigoFilial As Integer)
        If Funcoes.FilialLogadaEstaPermitida(dadosEntidade.Fields("CD_ENTIDADE").Value, codigoFilial) Then
            txt_Entidade.Text = dadosEntidade.Fields("CD_ENTIDADE").Value
            lbl_Entidade.Text = dadosEntidade.Fields("DS_ENTIDADE").Value & Get_Limite_Credito_Extenso(txt_Entidade.Text)
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
        Else
            txt_Entidade.Text = ""
            lbl_Entidade.Text = ""
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Cliente não permitido para essa filial!")
        End If
    End Sub

End Class
