' Part of the main PDV form. It formats the product grid's numeric columns using the configured
' decimal places. When the company's cost regime flag is 1, it writes automatic cost-breakdown
' rows for a sale into TBL_CUSTOS_DESDOBRADOS. It also handles menu clicks: most check for an open
' coupon before showing a modal child form, and one prints a configuration managerial report
' through the fiscal printer selected by Variaveis.Codigo_Modelo_Impressora. Finally it loads the
' branch logo from the database. Progress is shown in st_Status, and the Catch blocks send errors
' to Trata_Erros along with the method name.
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Declarações"
#End Region

#Region "Métodos"
    ''' <summary>
    ''' Builds "N" format strings from the configured decimal counts. For example, with
    ''' NumeroCasasDecimaisQuantidade = 3 the format is "N3", so 1234.5 shows as 1,234.500 under the
    ''' current culture's separators.
    ''' </summary>
    Private Sub FormatarColunasGridProdutos()
        Dim Op_Quantidade As DataGridViewCellStyle
        Op_Quantidade = dgv_Produtos.Columns("NR_QUANTIDADE").DefaultCellStyle
        Dim Op_Valor_Unitario As DataGridViewCellStyle
        Op_Valor_Unitario = dgv_Produtos.Columns("VL_UNITARIO").DefaultCellStyle

        Op_Quantidade.Format = $"N{Variaveis.NumeroCasasDecimaisQuantidade}"
        Op_Valor_Unitario.Format = $"N{Variaveis.NumeroCasasDecimaisValorUnitario}"

        dgv_Produtos.Columns("NR_QUANTIDADE").DefaultCellStyle = Op_Quantidade
        dgv_Produtos.Columns("VL_UNITARIO").DefaultCellStyle = Op_Valor_Unitario

    End Sub

    ''' <summary>
    ''' Reads the sale's items grouped by management account and cost center, then inserts one
    ''' TBL_CUSTOS_DESDOBRADOS row per group with CD_ORIGEM 12 and consecutive CD_ITEM values. It
    ''' does this only when NR_REGIME_APURACAO_CUSTOS is 1 for the current branch and company.
    ''' </summary>
    Public Sub Gera_Desdobramento_Custos_Automatico(Cod_Lancamento As String)

        Dim Rst_Listar As ADODB.Recordset = Nothing
        Dim Rst_Gravacao As ADODB.Recordset = Nothing

        Dim Sql_Cmd As String = String.Empty
        Dim Cod_Custo As Long
        Dim DT_Atualizacao As String

        Try

            ' Cod_Lancamento is concatenated into the SQL text below, so a non-numeric value
            ' returns at once, before any query runs or status text changes.
            If Not IsNumeric(Cod_Lancamento) Then Exit Sub

            st_Status.Text = "Aguarde... Verificando se Empresa utiliza Desdobramento de Custos."
            ' If the value returned here cannot be converted, CDbl throws and the Catch reports
            ' the error. Any value other than 1 skips the whole breakdown and goes straight to
            ' "Pronto.".
            If CDbl(Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_REGIME_APURACAO_CUSTOS", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)) = 1 Then

                Rst_Listar = New ADODB.Recordset

                'Verifica o Maximo Item para Gravar.
                Cod_Custo = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ORIGEM = 12")

                st_Status.Text = "Aguarde... Buscando Dados para Desdobramento Automático."
                With Rst_Listar
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor makes RecordCount reliable, which the check after the
                    ' query depends on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    If .State = 1 Then .Close()

                    ' Items with no sales cost center are excluded, and VL_TOTAL is summed per
                    ' account and cost center pair. For example, items of 30 and 20 in center A
                    ' and 50 in center B give two rows: A with 50 and B with 50. Each row carries
                    ' the same coupon total and date.
                    Sql_Cmd = "SELECT CD_CONTA_GERENCIAL_SAIDA, CD_CENTRO_CUSTO_VENDA, DT_LANCAMENTO AS DT_EMISSAO, " & _
                              "VL_TOTAL_CUPOM AS VL_TOTAL_NF, SUM(VL_TOTAL) AS VL_TOTAL FROM DBO.SEL_PDV_ITENS WITH (NOLOCK) " & _
                              "WHERE CD_PDV = " & Cod_Lancamento & " AND CD_CENTRO_CUSTO_VENDA IS NOT NULL " & _
                              "GROUP BY CD_CONTA_GERENCIAL_SAIDA, CD_CENTRO_CUSTO_VENDA, DT_LANCAMENTO, VL_TOTAL_CUPOM"
                    .Open(Sql_Cmd, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                    Sql_Cmd = String.Empty

                    ' With no grouped rows, nothing is written and the method ends with "Pronto.".
                    If .RecordCount > 0 Then

                        Dim Rst_Verifica As New ADODB.Recordset
                        With Rst_Verifica
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                            ' The server time is read once, so every row inserted by this call
                            ' gets the same DT_ATUALIZACAO.
                            DT_Atualizacao = CStr(Busca_DataHora_Servidor(4))

                            Do While Not Rst_Listar.EOF
                                st_Status.Text = "Aguarde... Gravando Desdobramento de Custo Automático - Produtos."

                                ' Rst_Gravacao and Rst_Verifica point to the same recordset. The
                                ' Catch uses Rst_Gravacao to cancel an insert that is partly done.
                                Rst_Gravacao = Rst_Verifica

                                ' On later passes the recordset is still open from the previous
                                ' insert, so it is closed here before being reopened.
                                If Rst_Gravacao.State = 1 Then Rst_Gravacao.Close()

                                ' The CD_LANCAMENTO = 0 filter only serves to open an updatable
                                ' recordset with the table's columns. AddNew below appends a new
                                ' row whatever this query returns.
                                Sql_Cmd = "SELECT CD_USUARIO, CD_EMPRESA, CD_LANCAMENTO, DT_LANCAMENTO, DT_COMPETENCIA, CD_ITEM, CD_ORIGEM, " & _
                                          "CD_USUARIOAT, DS_NOME_FORMULARIO, VL_CUSTO, NR_PERCENTUAL, CD_CENTRO_CUSTO, CD_CONTA_GERENCIAL, DT_ATUALIZACAO " & _
                                          "FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = 0)"
                                Rst_Gravacao.Open(Sql_Cmd, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                                Sql_Cmd = String.Empty

                                Rst_Gravacao.AddNew()

                                Rst_Gravacao.Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                                Rst_Gravacao.Fields("CD_EMPRESA").Value = Variaveis.Codigo_Empresa
                                Rst_Gravacao.Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                Rst_Gravacao.Fields("DT_LANCAMENTO").Value = Rst_Listar.Fields("DT_EMISSAO").Value
                                ' The competence is stored as a month/year string. A DT_EMISSAO in
                                ' the fifth month of a year becomes "05/" followed by the
                                ' four-digit year.
                                Rst_Gravacao.Fields("DT_COMPETENCIA").Value = Format(CDate(Rst_Listar.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                Rst_Gravacao.Fields("CD_ITEM").Value = Cod_Custo
                                Rst_Gravacao.Fields("CD_ORIGEM").Value = 12
                                Rst_Gravacao.Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario
                                Rst_Gravacao.Fields("DS_NOME_FORMULARIO").Value = "frm_PDV"
                                Rst_Gravacao.Fields("VL_CUSTO").Value = CDbl(Rst_Listar.Fields("VL_TOTAL").Value)
                                ' Gives the group's share of the coupon total as a percentage,
                                ' rounded to two places through the "Standard" format before being
                                ' turned back into a Double. For example, 50 / 200 * 100 = 25
                                ' gives "25.00", stored as 25.
                                Rst_Gravacao.Fields("NR_PERCENTUAL").Value = CDbl(Format(CDbl(Rst_Listar.Fields("VL_TOTAL").Value / Rst_Listar.Fields("VL_TOTAL_NF").Value) * 100, "Standard"))
                                Rst_Gravacao.Fields("CD_CENTRO_CUSTO").Value = Rst_Listar.Fields("CD_CENTRO_CUSTO_VENDA").Value

                                ' The management account is copied only when it is numeric;
                                ' otherwise the column is set to NULL.
                                If IsNumeric(Rst_Listar.Fields("CD_CONTA_GERENCIAL_SAIDA").Value) Then
                                    Rst_Gravacao.Fields("CD_CONTA_GERENCIAL").Value = Rst_Listar.Fields("CD_CONTA_GERENCIAL_SAIDA").Value
                                Else
                                    Rst_Gravacao.Fields("CD_CONTA_GERENCIAL").Value = DBNull.Value
                                End If

                                Rst_Gravacao.Fields("DT_ATUALIZACAO").Value = DT_Atualizacao
                                ' Each Update commits its row on its own. If a later row fails,
                                ' the Catch does not undo rows already written.
                                Rst_Gravacao.Update()

                                ' Clearing Rst_Gravacao after a completed insert means the Catch
                                ' only acts on a recordset that is partway through an AddNew.
                                Rst_Gravacao = Nothing

                                ' The next group gets the next CD_ITEM. Three groups starting at n
                                ' are stored as n, n+1 and n+2.
                                Cod_Custo += 1

                                Rst_Listar.MoveNext()
                            Loop

                            If .State = 1 Then .Close()
                        End With

                        Rst_Verifica = Nothing
                        DT_Atualizacao = Nothing

                    End If

                    If .State = 1 Then .Close()
                End With

                Rst_Listar = Nothing
                Rst_Gravacao = Nothing

                Sql_Cmd = Nothing
                Cod_Custo = Nothing

            End If

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            ' Cancels a pending AddNew before closing, then closes the listing recordset and
            ' reports the error with this method's name.
            If Rst_Gravacao IsNot Nothing AndAlso Rst_Gravacao.State = 1 Then
                If Rst_Gravacao.EditMode <> ADODB.EditModeEnum.adEditNone Then Rst_Gravacao.CancelUpdate()
                Rst_Gravacao.Close()
            End If
            If Rst_Listar IsNot Nothing AndAlso Rst_Listar.State = 1 Then Rst_Listar.Close()
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub
#End Region

#Region "Eventos - Controles"
#Region "Menus"

    ''' <summary>
    ''' Prints a managerial report titled "P. Configuracao" on the configured fiscal printer, then
    ''' records an "RG" document. It does nothing when VerificarReducaoZPendente returns True.
    ''' </summary>
    Private Sub mnu_Fiscal_Parametro_Configuracao_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Fiscal_Parametro_Configuracao.Click
#Region "Declarações"
        Dim iRetorno As String

        Dim Verifica_Rel_Gerenciais As String
#End Region

#Region "Tratamento de Erros"
        Try

#End Region

            If VerificarReducaoZPendente() = True Then Exit Sub

            ' iRetorno is a String, so this stores "0". It is overwritten by Get_Relatorio in the
            ' branches that use it.
            iRetorno = 0

            Verifica_Rel_Gerenciais = String.Empty

            ' Picks the profile sentence for the state shown in st_UF. For any other state it
            ' stays empty, so the report prints a blank line in its place.
            Select Case st_UF.Text
                Case "PI", _
                     "MS"
                    Verifica_Rel_Gerenciais = "Este PAF-ECF está configurado para o Perfil W"
                Case "SC"
                    Verifica_Rel_Gerenciais = "Este PAF-ECF está configurado para o Perfil V"
                Case "TO"
                    Verifica_Rel_Gerenciais = "Este PAF-ECF está configurado para o Perfil T"
            End Select

            'Declarações
            Dim Texto As String

            'Atribuições
            Texto = String.Empty

            Dim AbreGerencial As String


            ' The report text is a header line, a blank line, and then the profile line.
            Texto += "Parâmetros de Configuração" & vbCrLf
            Texto += vbCrLf
            Texto += Verifica_Rel_Gerenciais & vbCrLf

            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    ' Get_Relatorio supplies the managerial report index. A value of 0 opens the
                    ' default report; any other number opens that index. Because Or evaluates both
                    ' sides, a non-numeric value makes CDbl throw, and the Catch opens the default
                    ' report instead.
                    iRetorno = Funcoes.Get_Relatorio("P. Configuracao")
                    Try
                        If Not IsNumeric(iRetorno) Or CDbl(iRetorno) = 0 Then
                            Variaveis.ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()
                        Else
                            Variaveis.ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial(CInt(iRetorno))
                        End If
                    Catch
                        Variaveis.ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()
                    End Try
                    Variaveis.ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Texto)
                    Variaveis.ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()
                Case ModeloImpressora.Daruma
                    AbreGerencial = "P. Configuracao"
                    ' This branch opens the report by name, and only the close call's return is
                    ' checked. Any value other than 1 shows the printer's return and leaves the
                    ' handler, so the "RG" document is not recorded.
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGAbrir_ECF_Daruma(AbreGerencial)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(Texto)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.iRGFechar_ECF_Daruma()
                    If Variaveis.iRetorno <> 1 Then
                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        Exit Sub
                    End If
                ' This case also covers the model value 8, and uses the same command sequence as
                ' the named model.
                Case ModeloImpressora.Urano,
                     8
                    iRetorno = Funcoes.Get_Relatorio("P. Configuracao")
                    ' Sets a 120 timeout on the session handle before the open command. When a
                    ' nonzero index exists, AbreGerencial runs without the NomeGerencial
                    ' parameter.
                    Urano_ECF.DLLG2_DefineTimeout(Variaveis.iRetorno_FiscNet, 120)
                    Try
                        If Not IsNumeric(iRetorno) OrElse CDbl(iRetorno) = 0 Then
                            Call Urano_ECF.FiscNet_Limpa_Parametros()
                            Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NomeGerencial", "P. Configuracao", 7)
                            Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AbreGerencial")
                            Call Urano_ECF.FiscNet_Limpa_Parametros()
                        Else
                            Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AbreGerencial")
                        End If
                    Catch
                        Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AbreGerencial")
                    End Try
                    ' The parameter list is cleared before and after each parameterized command,
                    ' so one command's parameters cannot reach the next. There is a two-second
                    ' pause between printing and ending the document.
                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                    Urano_ECF.DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", Texto, 7)
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                    System.Threading.Thread.Sleep(2000)
                    Urano_ECF.DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "EncerraDocumento")
                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                Case ModeloImpressora.Epson
                    iRetorno = Funcoes.Get_Relatorio("P. Configuracao")
                    Try
                        If Not IsNumeric(iRetorno) Or CDbl(iRetorno) = 0 Then
                            Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(iRetorno)
                        Else
                            ' The numeric index goes through CInt and is passed as a String.
                            AbreGerencial = CInt(iRetorno)
                            Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(AbreGerencial)
                        End If
                    Catch
                        Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(iRetorno)
                    End Try
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)
                    If Variaveis.iRetorno <> 1 Then
                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Parâmetros de Configuração - Elgin_RelatorioGerencial")
                    End If
                    Variaveis.iRetorno = Epson_ECF.EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                    If Variaveis.iRetorno <> 1 Then
                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Parâmetros de Configuração - Elgin_FechaRelatorioGerencial")
                    End If
                Case ModeloImpressora.ElginX5
                    ' In this branch the open call runs only for a zero or non-numeric index, or
                    ' when the check throws. With a nonzero index the text is printed without an
                    ' open call here.
                    iRetorno = Funcoes.Get_Relatorio("P. Configuracao")
                    Try
                        If Not IsNumeric(iRetorno) Or CDbl(iRetorno) = 0 Then
                            Variaveis.iRetorno = Elgin_ECF.Elgin_AbreRelatorioGerencial()
                        End If
                    Catch
                        Variaveis.iRetorno = Elgin_ECF.Elgin_AbreRelatorioGerencial()
                    End Try
                    Variaveis.iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(Texto)
                    If Variaveis.iRetorno <> 1 Then
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Parâmetros de Configuração - Elgin_RelatorioGerencial")
                    End If
                    Variaveis.iRetorno = Elgin_ECF.Elgin_FechaRelatorioGerencial()
                    If Variaveis.iRetorno <> 1 Then
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Parâmetros de Configuração - Elgin_FechaRelatorioGerencial")
                    End If
                Case ModeloImpressora.Sweda
                    Dim Rel_Mfd As String = String.Empty
                    iRetorno = Funcoes.Get_Relatorio("P. Configuracao")
                    Variaveis.iRetorno = ECF_ECF.ECF_AbreRelatorioGerencial()
                    Variaveis.iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(Texto)
                    Variaveis.iRetorno = ECF_ECF.ECF_FechaRelatorioGerencial()
                    If Variaveis.iRetorno <> 1 Then
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Parâmetros de Configuração - ECF_FechaRelatorioGerencial")
                    End If
                Case ModeloImpressora.PririroUsb
                    iRetorno = Get_Relatorio("P. Configuracao")
                    ' A non-numeric report index falls back to 1 before the report is opened.
                    If Not IsNumeric(iRetorno) Then iRetorno = 1
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_AbreRelatorioGerencialMFD(iRetorno)

                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(Texto)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_FechaRelatorioGerencial
                    If Variaveis.iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Parâmetros de Configuração - Pririro_FI_FechaRelatorioGerencial", False)
                    End If

            End Select

            ' Reached after every printer branch except the early exit in the name-based branch,
            ' and also when no model matches.
            Grava_Demais_Documentos("RG", "", "", False, "", "", "", "")

#Region "Tratamento de Erros"
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
#End Region

    End Sub

    ''' <summary>
    ''' The NF-e issuing form opens only when Get_Cupom_Aberto(True) reports no open coupon.
    ''' </summary>
    Private Sub EmissãoDeNFeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Cadastros_NFe.Click
        If Get_Cupom_Aberto(True) = False Then
            Call CentraMDIFilho_Modal(frm_Notas_Faturamento, 0)
        End If
    End Sub

    Private Sub EmissãoDeOutrasNFeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Cadastros_NFe_Outras.Click
        If Get_Cupom_Aberto(True) = False Then
            Call CentraMDIFilho_Modal(frm_Outras_Notas, 0)
        End If
    End Sub


    ''' <summary>
    ''' Pre-sale opens only when Get_ECF_Conectada is False and no coupon is open.
    ''' </summary>
    Private Sub mnu_Cadastros_Pre_Venda_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Cadastros_Pre_Venda.Click
        If Get_ECF_Conectada() = False Then
            If Get_Cupom_Aberto(True) = False Then
                Call CentraMDIFilho_Modal(frm_Pre_Venda, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the quote screen from NR_TELA_ORCAMENTO_ABRIR for the current company and branch.
    ''' </summary>
    Private Sub mnu_Cadastros_Orcamentos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Cadastros_Orcamentos.Click
#Region "Tratamento de Erros"
        Try

#End Region

            If Get_Cupom_Aberto(True) Then Exit Sub

            Dim Resultado As String

            st_Status.Text = "Aguarde... Verificando Tela de Orçamento Padrão."
            Resultado = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name,
                                                   Me.Name,
                                                   "NR_TELA_ORCAMENTO_ABRIR",
                                                   "TBL_CONFIGURACOES_ORCAMENTOS",
                                                   "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial,
                                                   "",
                                                   "",
                                                   False)

            ' A value of 0 opens frm_Orcamentos and 1 opens frm_Orcamentos_Balcao. Any other
            ' number opens nothing, and a non-numeric result opens frm_Orcamentos.
            If IsNumeric(Resultado) Then
                Select Case Resultado
                    Case 0
                        Call CentraMDIFilho_Modal(frm_Orcamentos, 1)
                    Case 1
                        Call CentraMDIFilho_Modal(frm_Orcamentos_Balcao, 1)
                End Select
            Else
                Call CentraMDIFilho_Modal(frm_Orcamentos, 1)
            End If

#Region "Tratamento de Erros"
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
#End Region

    End Sub

    Private Sub mnu_Cadastros_DAV_OS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Cadastros_DAV_OS.Click
        If Get_Cupom_Aberto(True) = False Then
            Call CentraMDIFilho_Modal(frm_Ordem_Servico, 0)
        End If
    End Sub

    Private Sub mnu_Outras_Funcoes_ComunicacaoECF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Outras_Funcoes_ComunicacaoECF.Click
#Region "Tratamento de Erros"
        Try

#End Region

            ' Unlike the other handlers, this one passes Me.Name to Trata_Erros when an error
            ' occurs.
            Get_Comunicacao_Impressora(True)

#Region "Tratamento de Erros"
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
#End Region

    End Sub

    Private Sub mnu_Programar_ECF_Programar_Totalizador_Nao_Fiscal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Programar_ECF_Programar_Totalizador_Nao_Fiscal.Click
        If Get_Cupom_Aberto(True) = False Then
            ' frm_Chamou is set to this form's name before the totalizer form is shown without
            ' maximizing.
            frm_Chamou = Me.Name
            Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Totalizador_Nao_Fiscal)
        End If
    End Sub
#End Region

    Private Sub dgv_Produtos_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgv_Produtos.CellFormatting
    End Sub

#End Region

    ''' <summary>
    ''' Loads DS_LOGOMARCA for the current branch and, when it is not Nothing, decodes the bytes
    ''' into pb_Empresa.
    ''' </summary>
    Private Sub Get_Imagem_Filial()

        Try
            Dim Imagem = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery($"SELECT DS_LOGOMARCA FROM DBO.TBL_EMPRESAS_FILIAIS WITH (NOLOCK) WHERE (CD_FILIAL = {Variaveis.Codigo_Filial})")
            st_Status.Text = "Aguarde... Verificando Logamarca Filial."

            If Imagem.DS_LOGOMARCA IsNot Nothing Then
                Dim Bytes() As Byte = CType(Imagem.DS_LOGOMARCA, Byte())
                ' The stream is left open because Image.FromStream needs its source stream to stay
                ' available for as long as the image is used.
                Dim Ms As New System.IO.MemoryStream(Bytes)
                pb_Empresa.Image = Image.FromStream(Ms)
            End If


            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub
End Class
