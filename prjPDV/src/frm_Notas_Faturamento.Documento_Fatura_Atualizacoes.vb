' Post-billing updates for the invoice whose key is in lbl_Cod.Text. Depending on which methods
' run, they copy the document number to a linked grain ticket, regenerate the customer's credit
' limit, record the last sale, pick the print layout, generate a bank slip, update imported
' pre-sales, append cumulative tax withholdings to the invoice notes, and look up the customer's
' accounting account. Every method works through the shared CnBanco connection and reports
' progress in the main status bar. Numeric text from the form is passed through Codigo_Numerico
' before being concatenated into SQL.
Imports System.Reflection
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the invoice document number to the grain movement record linked to this invoice, if
    ''' there is one.
    ''' </summary>
    Private Sub Atualizar_Dados_Ticket_Cereais()
        Dim Cd_Cereais As String
        Atualizar_Menu_Status("Aguarde... Atualizando dados ticket cereais.")
        Cd_Cereais = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CEREAIS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)
        ' A null, empty or non-numeric CD_CEREAIS means no ticket is linked, so nothing is
        ' updated. A malformed ed_Documento raises from Codigo_Numerico instead.
        If IsNumeric(Cd_Cereais) Then CnBanco.Execute("UPDATE DBO.TBL_CEREAIS_MOVIMENTO_ENTRADA_SAIDA SET NR_NFE = " & Codigo_Numerico(ed_Documento.Text) & " WHERE (CD_LANCAMENTO = " & Codigo_Numerico(Cd_Cereais) & ")")
    End Sub

    ''' <summary>
    ''' CLng parses the text using the current culture and throws on empty, non-numeric or
    ''' out-of-range Long input. The invariant format then writes plain digits with no grouping, so
    ''' " 0042 " becomes "42".
    ''' </summary>
    Private Function Codigo_Numerico(ByVal Valor As String) As String
        Return CLng(Valor).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Regenerates the customer's credit limit only when the invoice has generated at least one
    ''' financial installment.
    ''' </summary>
    Private Sub Verificar_Existencia_Parcelas()
        Atualizar_Menu_Status("Aguarde... Verificando se Existem Parcelas Financeiras.")
        If Numero_Parcelas_Geradas() > 0 Then
            Atualizar_Menu_Status("Aguarde... Gerando Limite de Crédito.")
            ' The procedure receives the invoice key, the literals 1, 0 and 0, the logged user and
            ' the customer code, in that order.
            CnBanco.Execute("SP_GERA_LIMITE_CREDITO " & lbl_Cod.Text & ", 1, 0, 0, " & Codigo_Usuario & ", " & Codigo_Numerico(txt_Cliente.Text))
        End If
    End Sub

    Private Sub Gerar_Venda_Ordem()

    End Sub

    ''' <summary>
    ''' Stores the invoice total and issue date as the customer's last sale.
    ''' </summary>
    Private Sub Atualizar_Valor_Ultima_Venda()
        Atualizar_Menu_Status("Aguarde... Atualizando Dados Última Venda Cliente.")
        ' CDbl and CStr both use the current culture, so a decimal comma is swapped for a point
        ' before the value reaches SQL. Under pt-BR, "1.234,56" becomes 1234.56, then "1234,56",
        ' then "1234.56". The date is written as a six-character yyMMdd string.
        CnBanco.Execute("UPDATE DBO.TBL_ENTIDADES SET VL_ULTIMA_VENDA = " & Replace(CStr(CDbl(ed_VlTotalNF.Text)), ",", ".") & ", DT_ULTIMA_VENDA = '" & Format(CType(txt_DtEmissao.Text, Date), "yyMMdd") & "' WHERE CD_ENTIDADE = " & Codigo_Numerico(txt_Cliente.Text))
    End Sub

    ''' <summary>
    ''' Printing happens only for a conventional invoice that is neither NF-e nor NFS-e. The ByRef
    ''' flags are only read here.
    ''' </summary>
    Private Sub Verificar_Serie_Imprime_Fatura(ByRef X_NotaFiscal As Boolean, ByRef X_NFe As Boolean, ByRef X_NFSe As Boolean)
        If X_NotaFiscal = True And X_NFe = False And X_NFSe = False Then
            ' When the series' X_FATURA flag is true, the invoice-with-bill layout is printed;
            ' otherwise Relatorio(0) runs.
            If CType(Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "X_FATURA", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "(CD_SERIE = " & Codigo_Numerico(txt_SerieNF.Text) & ")", "", "", False), Boolean) = True Then
                Relatorio_Fatura()
            Else
                Relatorio(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only for invoices already in STATUS_FATURADO. When the wallet on the invoice has a
    ''' numeric convênio code, it builds a jalneMex.Conexao context from the main form's session,
    ''' hands it to jalneMex.Boleto to generate the slip for this invoice, and then runs the
    ''' avalista/cedente procedure for that convênio.
    ''' </summary>
    Private Sub Gera_Dados_Boleto_Automatico()
        If ed_Status.Text = STATUS_FATURADO Then
            Dim Cd_Convenio As String
            Atualizar_Menu_Status("Aguarde... Verificando se Convênio Boleto/Carteira.")
            Cd_Convenio = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CONVENIO", "TBL_FINANCEIRO_CARTEIRA", "CD_CARTEIRA = " & Codigo_Numerico(txt_Carteira.Text), "", "", False)
            ' frm_Chamou is set before the convênio check, so it changes even when no slip is
            ' generated. It is later passed to the context at the frm_Chamou_Principal assignment.
            frm_Chamou = Me.Name & "_Boleto_Automatico"
            If IsNumeric(Cd_Convenio) Then
                Aguarda_Tempo()
                Atualizar_Menu_Status("Aguarde... Buscando Nosso Número.")
                ' The starting nosso número of the convênio is passed unchanged to
                ' Gerar_Boleto_Bancario.
                Dim NrNossoNumero As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_NOSSO_NUMERO_INI", "TBL_FINANCEIRO_BOLETOS_CONVENIOS", "CD_CONVENIO = " & Cd_Convenio, "", "", False)
                Dim Arquivos As New jalneMex.Conexao
                Arquivos.Ds_Usuario = frm_Principal.st_Usuario.Text
                Arquivos.Ds_Periodo = frm_Principal.st_Periodo.Text
                Arquivos.Ds_UF = frm_Principal.st_UF.Text
                Arquivos.st_Status_Principal = frm_Principal.st_Status
                Arquivos.Tag_Exportacao = ""
                Arquivos.frm_Pai_Principal = frm_Principal
                Arquivos.Ds_Usuario = frm_Principal.st_Usuario.Text
                Arquivos.Ds_Periodo = frm_Principal.st_Periodo.Text
                Arquivos.Ds_UF = frm_Principal.st_UF.Text
                Arquivos.st_Status_Principal = frm_Principal.st_Status
                Arquivos.Tag_Exportacao = ""
                Arquivos.frm_Pai_Principal = frm_Principal
                Arquivos.CnBanco_Principal = CnBanco
                Arquivos.CnBanco_Log_Principal = CnBanco_Log
                Arquivos.X_Database_Log_Principal = X_Database_Log
                Arquivos.Codigo_Empresa_Principal = Codigo_Empresa
                Arquivos.Codigo_Filial_Principal = Codigo_Filial
                Arquivos.Codigo_Usuario_Principal = Codigo_Usuario
                Arquivos.ErrorProvider_Principal = frm_Principal.ErrorProvider
                Arquivos.img_Menus_Principal = frm_Principal.img_Menus
                Arquivos.sta_Menu_Principal = frm_Principal.sta_Menu
                Arquivos.Loading_Principal = Loading
                Arquivos.User_DB_Principal = User_DB
                Arquivos.Senha_DB_Principal = Senha_DB
                Arquivos.Ds_Database_Name_Principal = Ds_DatabaseName_Relatorio
                Arquivos.Ds_Server_Name_Principal = Ds_ServerName_Relatorio
                Arquivos.frm_Chamou_Principal = frm_Chamou
                Arquivos.Proxy_Principal = Get_Proxy()
                ' The automatic-invoicing flag, quick-print flag and default printer are copied
                ' only when automatic invoicing is on. Otherwise these properties keep whatever
                ' values Conexao starts with.
                If X_Faturar_Automaticamente = True Then
                    Arquivos.X_Faturar_Automaticamente_Principal = X_Faturar_Automaticamente
                    Arquivos.X_Imprimir_Boleto_Faturamento_Rapido_Principal = X_Imprimir_Boleto_Faturamento_Rapido
                    Arquivos.Ds_Impressora_Padrao_Principal = Ds_Impressora_Padrao
                End If
                Dim Boleto As New jalneMex.Boleto(Arquivos)
                Boleto.Gerar_Boleto_Bancario(Cd_Convenio, NrNossoNumero, 1, True, False, Me.Name, lbl_Cod.Text, 0, False, False, "")
                CnBanco.Execute("SP_BOLETOS_AVALISTA_CEDENTE " & Cd_Convenio & "," & Codigo_Usuario)
            End If
        End If
    End Sub

    ''' <summary>
    ''' CD_PRE_VENDAS_IMPORTADAS holds pre-sale codes separated by semicolons. Each entry gets
    ''' Cd_Status, which is only read here. Null or blank content updates nothing.
    ''' </summary>
    Private Sub Atualizar_Status_Pre_Venda(ByRef Cd_Status As Integer)
        If Not IsDBNull(TbNotaFaturamento("CD_PRE_VENDAS_IMPORTADAS").Value) Then
            If Trim(TbNotaFaturamento("CD_PRE_VENDAS_IMPORTADAS").Value) <> "" Then
                Dim pedidos_importados_pre_venda() As String

                Atualizar_Menu_Status("Aguarde... Atualizando Status da Pré-Venda.")

                pedidos_importados_pre_venda = Split(TbNotaFaturamento("CD_PRE_VENDAS_IMPORTADAS").Value, ";")

                ' Entries that are not numeric are skipped. For example, "12;15;;abc" updates
                ' pre-sales 12 and 15 and ignores the empty entry and "abc".
                For X As Long = 0 To pedidos_importados_pre_venda.Length - 1
                    If IsNumeric(pedidos_importados_pre_venda(X)) Then CnBanco.Execute("UPDATE DBO.TBL_PDV_PRE_VENDA SET CD_STATUS = " & Cd_Status & " WHERE CD_PRE_VENDA = " & pedidos_importados_pre_venda(X))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the cumulative withholding procedure, then reloads the invoice so txt_OBS reflects the
    ''' database. If the notes lack the withholding text, the computed amounts are appended to
    ''' DS_OBS. Any exception goes to Trata_Erros and is not rethrown.
    ''' </summary>
    Private Sub Gerar_Informacoes_Imposto_Cumulativo()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Valores Retenção Pis/Cofins/Csll."
            Application.DoEvents()
            CnBanco.Execute("PROCEDURE_NOTAS_FATURAMENTO_RETENCAO_IMPOSTOS_CUMULATIVO " & lbl_Cod.Text)
            ' Localizar reloads the record named by Codigo_Pesquisado. The check that follows
            ' therefore sees the stored notes, not unsaved edits.
            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()
            ' This marker is the same prefix the message below starts with. Repeated runs
            ' therefore stop here instead of appending the withholding text a second time.
            If txt_OBS.Text.IndexOf("Retenções de Impostos:") >= 0 Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Verificando Retenção Pis/Cofins/CSLL."
            Application.DoEvents()
            Dim TbNotaFaturamentoRetencaoCumulativo As New ADODB.Recordset
            Dim SQL = ""
            With TbNotaFaturamentoRetencaoCumulativo
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' PIS, COFINS and CSLL are applied to VL_ACUMULADO, while IRRF is applied to
                ' VL_TOTAL_SERVICOS_NF. With VL_ACUMULADO 10000 and AL_PIS 0.65, VL_PIS is 10000 *
                ' 0.0065 = 65. Only rows with a positive accumulated value are returned.
                SQL = "SELECT VL_ACUMULADO, VL_ACUMULADO * (AL_PIS / 100) AS VL_PIS, VL_ACUMULADO * (AL_COFINS / 100) AS VL_COFINS, VL_ACUMULADO * (AL_CSLL / 100) AS VL_CSLL, VL_TOTAL_SERVICOS_NF * (AL_IRRF / 100) AS VL_IRRF, AL_PIS, AL_COFINS, AL_CSLL, AL_IRRF FROM DBO.TBL_NOTAS_FATURAMENTO_RETENCAO_IMPOSTOS_CUMULATIVO WHERE VL_ACUMULADO > 0 AND CD_LANCAMENTO = " & lbl_Cod.Text
                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaFaturamentoRetencaoCumulativo, SQL)
                SQL = String.Empty
                ' Only the first returned row is read.
                If .RecordCount > 0 Then
                    Dim Mensagem_Retencao As String = ""
                    ' The message is built only if at least one computed amount is positive. Each
                    ' tax is then listed only when its rate is positive, using the culture's
                    ' "Standard" format with two decimals.
                    If CDbl(.Fields("VL_PIS").Value) > 0 Or CDbl(.Fields("VL_COFINS").Value) > 0 Or CDbl(.Fields("VL_CSLL").Value) > 0 Or CDbl(.Fields("VL_IRRF").Value) > 0 Then
                        Mensagem_Retencao = "Retenções de Impostos: Valor Total: " & Format(CDbl(.Fields("VL_ACUMULADO").Value), "Standard")
                        If CDbl(.Fields("AL_PIS").Value) > 0 Then Mensagem_Retencao += " PIS..: % " & Format(CDbl(.Fields("AL_PIS").Value), "Standard") & " R$ " & Format(CDbl(.Fields("VL_PIS").Value), "Standard")
                        If CDbl(.Fields("AL_COFINS").Value) > 0 Then Mensagem_Retencao += " COFINS..: % " & Format(CDbl(.Fields("AL_COFINS").Value), "Standard") & " R$ " & Format(CDbl(.Fields("VL_COFINS").Value), "Standard")
                        If CDbl(.Fields("AL_CSLL").Value) > 0 Then Mensagem_Retencao += " CSLL..: % " & Format(CDbl(.Fields("AL_CSLL").Value), "Standard") & " R$ " & Format(CDbl(.Fields("VL_CSLL").Value), "Standard")
                        If CDbl(.Fields("AL_IRRF").Value) > 0 Then Mensagem_Retencao += " IRRF..: % " & Format(CDbl(.Fields("AL_IRRF").Value), "Standard") & " R$ " & Format(CDbl(.Fields("VL_IRRF").Value), "Standard")
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações Retenção Pis/Cofins/CSLL."
                        Application.DoEvents()
                        ' LEN(NULL) is NULL, so null notes are treated like empty ones and
                        ' replaced by the message. Non-empty notes get the message appended after
                        ' a space.
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = CASE WHEN LEN(DS_OBS) IS NULL OR LEN(DS_OBS) <= 0 THEN '" & Mensagem_Retencao & "' ELSE DS_OBS + ' " & Mensagem_Retencao & "' END WHERE CD_LANCAMENTO = " & lbl_Cod.Text)
                        ' GravarMD5 is called with the same row filter right after DS_OBS changes
                        ' on that row.
                        GravarMD5("CD_LANCAMENTO = " & lbl_Cod.Text, "TBL_NOTAS_FATURAMENTO", "")
                    End If
                End If
                .Close()
            End With
            TbNotaFaturamentoRetencaoCumulativo = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the customer's accounting account code, or an empty string when none is found or an
    ''' error occurs. The lookup strategy depends on Verifica_Empresa_Gera_Conta_Ctb_Automatica: the
    ''' chart of accounts matched by CPF/CNPJ, or the entity-to-account view.
    ''' </summary>
    Private Function Busca_Conta_Contabil() As String
        Dim Conta As String = ""
        Dim Cnpj_Cpf As String = ""
        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando CNPJ/CPF do Cliente."
            Application.DoEvents()
            Cnpj_Cpf = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CPFCNPJ", "TBL_ENTIDADES", "CD_ENTIDADE = " & Codigo_Numerico(txt_Cliente.Text), "", "", False)
            Dim TbNotaFaturamentoCliente As New ADODB.Recordset
            Dim SQL = ""
            With TbNotaFaturamentoCliente
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                If Verifica_Empresa_Gera_Conta_Ctb_Automatica() Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configuração Empresa."
                    Application.DoEvents()
                    ' The company flag decides between matching the document loosely across matrix
                    ' and branches, or matching it exactly.
                    Dim X_USA_CONTA_CTB_MATRIZ_FILIAL As Boolean = CBool(Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "X_USA_CONTA_CTB_MATRIZ_FILIAL", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False))
                    frm_Principal.st_Status.Text = "Aguarde... Buscando Conta Contábil do Cliente."
                    Application.DoEvents()
                    With TbNotaFaturamentoCliente
                        If .State = 1 Then .Close()
                        If X_USA_CONTA_CTB_MATRIZ_FILIAL = True Then
                            ' Matches any account whose NR_CPFCNPJ contains the first ten
                            ' characters of the customer's document, so "12345678000199" searches
                            ' for "1234567800". Mid returns the whole string when it is shorter
                            ' than ten characters.
                            SQL = "SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ Like '%" & Replace(Mid(Cnpj_Cpf, 1, 10), "'", "''") & "%') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ")"
                        Else
                            SQL = "SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ = '" & Replace(Cnpj_Cpf, "'", "''") & "') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ")"
                        End If
                        Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaFaturamentoCliente, SQL)
                        SQL = String.Empty
                        ' With several matching accounts, the first row in recordset order wins.
                        If .RecordCount > 0 Then Conta = .Fields("CD_CONTA").Value
                        .Close()
                    End With
                    TbNotaFaturamentoCliente = Nothing
                    TbNotaFaturamentoCliente = Nothing
                Else
                    frm_Principal.st_Status.Text = "Aguarde... Buscando Conta Contábil Vinculado do Cliente."
                    Application.DoEvents()
                    With TbNotaFaturamentoCliente
                        If .State = 1 Then .Close()
                        SQL = "SELECT * FROM DBO.SEL_ENTIDADES_CONTA_CONTABEIS WHERE (CD_ENTIDADE = " & Codigo_Numerico(txt_Cliente.Text) & ")"
                        Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaFaturamentoCliente, SQL)
                        SQL = String.Empty
                        If .RecordCount > 0 Then
                            ' A null or non-numeric CD_CONTA_CTB_CLI leaves the result as an empty
                            ' string.
                            If IsNumeric(.Fields("CD_CONTA_CTB_CLI").Value) Then Conta = .Fields("CD_CONTA_CTB_CLI").Value
                        End If
                        .Close()
                    End With
                    TbNotaFaturamentoCliente = Nothing
                    TbNotaFaturamentoCliente = Nothing
                End If
                Busca_Conta_Contabil = Conta
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            ' The error path still returns whatever Conta held when the exception occurred, which
            ' is an empty string unless the account had already been read.
            Busca_Conta_Contabil = Conta
        End Try
    End Function

End Class
