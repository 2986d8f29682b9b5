' Prepares and prints the DANFE for one NFC-e consumer sale, and exports a Crystal Reports
' document to PDF. Relatorio_DANFE_NFCe clears the current user's rows from the temporary DANFE
' tables. It then copies the sale's header, item and installment rows into them from the
' SRE_NFCE_DANFE views, each tagged with the user code, and draws the barcode and QR image.
' Finally it sets the shared frm_Chamou and Ds_Formula_Relatorio and calls Centra_Relatorio.
' GerarPdfNFCe reads Ds_Formula_Relatorio to filter the report, applies logon to every report
' table, writes the PDF and then clears the shared report state.
Imports ADODB
Imports DirectShowLib
Imports Pririro.Fiscal
Imports System.Data.SqlClient
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio
Imports nMivorio.Tools.MiscUtils
Imports Mivorio.Empresarial.DBO.ExceptionsDBO
Imports nMivorio_NFe.Classes
Imports nMivorio.SATCFe.Utils
Imports Mivorio.Empresarial.DBO

Partial Module Procedures

    ''' <summary>
    ''' Runs step by step, showing progress in the main status bar; any failure falls to the single
    ''' Catch, so later steps are skipped.
    ''' </summary>
    Public Sub Relatorio_DANFE_NFCe(Formulario As Form, Cod_Lancamento As Long, Opcoes As Opcoes_Danfe)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."

            Formulario.Cursor = Cursors.WaitCursor

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."

            ' The temporary tables are shared and keyed by CD_USUARIO, so only this user's earlier
            ' rows are removed; without this a reprint would leave duplicate rows.
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_NFE_DANFE WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_NFE_DANFE_PARCELAS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_NFE_DANFE_DEPENDENTES WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_NFE_DANFE_MENSAGENS_PADRAO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            frm_Principal.st_Status.Text = "Aguarde... Verificando Agrotóxicos."

            Dim Ds_Endereco_Entrega_Agrotoxico As String = ""

            ' The branch's packaging return address is looked up only when at least one item of
            ' this sale has X_AGROTOXICO = 1; otherwise the empty string is written into every
            ' item row.
            If Busca_Count("SRE_NFCE_DANFE_PRODUTOS", "CD_PDV = " & Cod_Lancamento & " AND X_AGROTOXICO = 1") > 0 Then

                frm_Principal.st_Status.Text = "Aguarde... Buscando Endereço de Entrega Embalagens."

                Ds_Endereco_Entrega_Agrotoxico = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "DS_ENDERECO_ENTREGA_EMBALAGEM", "TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS", "CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)

            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Danfe."

            ' When the query gives Nothing, the hash step below is skipped.
            Dim ds_obs As String = retornarValorConsulta(Of String)(String.Format("SELECT DS_OBS FROM TBL_PDV WHERE CD_PDV = {0}", Cod_Lancamento), Nothing, False)

            If (ds_obs IsNot Nothing) Then
                ' The Contains check stops the PAF.TXT hash from being appended again each time
                ' the same sale is reprinted.
                If (Not ds_obs.Contains("MD-5")) Then
                    RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV SET DS_OBS = DS_OBS + ' ' + 'MD-5:{0}' WHERE CD_PDV = {1}", Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath + "\PafEcf\PAF.TXT").ToUpper(), Cod_Lancamento))
                End If
            End If

            ' Uses the document entered at the start of the sale when that value is non-empty and
            ' Nr_CNPJ_Inicia_Venda_Cupom is not the zero mask; otherwise it uses the one entered
            ' at the end. IIf evaluates both branches and returns Object.
            Dim cpfCnpjCliente = IIf(Not String.IsNullOrEmpty(Informou_Nr_CNPJ_Inicio_Venda_Cupom) And Nr_CNPJ_Inicia_Venda_Cupom <> "000.000.000-00", Informou_Nr_CNPJ_Inicio_Venda_Cupom, Informou_Nr_CNPJ_Termina_Venda_Cupom)

            ' Copies the header: {0} is the user code, CD_OPERACAO is fixed at 1 and a null
            ' NR_DOCUMENTO becomes 0. A client document that is the zero mask or empty is replaced
            ' by cpfCnpjCliente, with quotes doubled, or by the zero mask when that is empty.
            ' DS_OBS becomes message plus observation plus 'MD-5:' and the hash. The sale code is
            ' appended after String.Format, e.g. sale 1234 closes the text with WHERE (CD_PDV =
            ' 1234).
            RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TMP_NFE_DANFE(       CD_USUARIO, CD_LANCAMENTO, NR_TIPO_NFE, NR_SERIE_DANFE, DS_NUMERACAO_VOLUMES, CD_OPERACAO, NR_ORDEM_COMPRA, IM_LOGOMARCA, CD_CLIENTE, DS_CLIENTE, DS_EMAIL_EMITENTE, NR_DDD_EMITENTE,            NR_DOCUMENTO, DS_EMITENTE, DS_ENDERECO_EMITENTE, DS_BAIRRO_EMITENTE, NR_NUMERO_EMITENTE, NR_TELEFONE_EMITENTE, DS_CIDADE_EMITENTE, DS_UF_EMITENTE, NR_IE_EMITENTE, NR_IE_SUBSTITUTO_EMITENTE, NR_INSCMUNICIPAL_EMITENTE, NR_CPFCNPJ_EMITENTE, DS_ENDERECO_CLIENTE, DS_COMPLEMENTO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_FILIAL, NR_CEP_CLIENTE, NR_NUMERO_CLIENTE, NR_DDD_CLIENTE, NR_TELEFONE_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE,                                                                                                                                                                            NR_CPFCNPJ_CLIENTE, NR_IE_CLIENTE, CD_FRETE, NR_ANTT, NR_PLACA, DS_UF_PLACA, DS_TRANSPORTADOR, DS_ENDERECO_TRANSPORTADOR, DS_BAIRRO_TRANSPORTADOR, NR_NUMERO_TRANSPORTADOR, DS_CIDADE_TRANSPORTADOR, DS_UF_TRANSPORTADOR, NR_CPFCNPJ_TRANSPORTADOR, NR_IE_TRANSPORTADOR,                                                                                                                                 DS_OBS, NR_PROTOCOLO_NFE, DT_PROTOCOLO_NFE, DS_ESPECIE, DS_MARCA, NR_QUANTIDADE, NR_PESO_BRUTO, NR_PESO_LIQUIDO, NR_CHAVE_NFE, DT_EMISSAO, DT_SAIDA, HR_SAIDA, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_PRODUTOS, VL_SERVICOS, VL_TOTAL, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS, Vl_ICMS_SUBST, Vl_IPI, VL_BASE_ISS, Vl_ISS, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, DS_HOME_PAGE_EMITENTE, VL_BASE_IMPOSTO_SELETIVO, VL_IMPOSTO_SELETIVO, VL_BASE_IBS_MUNICIPAL, VL_DIFERIMENTO_IBS_MUNICIPAL, VL_IBS_MUNICIPAL, VL_BASE_IBS_ESTADUAL, VL_DIFERIMENTO_IBS_ESTADUAL, VL_IBS_ESTADUAL, VL_BASE_CBS, VL_DIFERIMENTO_CBS, VL_CBS) " & _
                   String.Format("SELECT " & vbTab & vbTab & vbTab & "          {0}," & _
                          "        CD_PDV, NR_TIPO_NFE, NR_SERIE_DANFE, DS_NUMERACAO_VOLUMES, " & _
                          "          1, NR_ORDEM_COMPRA, IM_LOGOMARCA, CD_CLIENTE, DS_CLIENTE, DS_EMAIL_EMITENTE, NR_DDD_EMITENTE, ISNULL(NR_DOCUMENTO, 0), DS_EMITENTE, DS_ENDERECO_EMITENTE, DS_BAIRRO_EMITENTE, NR_NUMERO_EMITENTE, NR_TELEFONE_EMITENTE, DS_CIDADE_EMITENTE, DS_UF_EMITENTE, NR_IE_EMITENTE, NR_IE_SUBSTITUTO_EMITENTE, NR_INSCMUNICIPAL_EMITENTE, NR_CPFCNPJ_EMITENTE, DS_ENDERECO_CLIENTE, DS_COMPLEMENTO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_FILIAL, NR_CEP_CLIENTE, NR_NUMERO_CLIENTE, NR_DDD_CLIENTE, NR_TELEFONE_CLIENTE, " & _
                          "DS_CIDADE_CLIENTE, DS_UF_CLIENTE, " & _
                          " iif(NR_CPFCNPJ_CLIENTE = '000.000.000-00' OR NR_CPFCNPJ_CLIENTE = '', '{1}' , NR_CPFCNPJ_CLIENTE) As NR_CPFCNPJ_CLIENTE," & _
                          " NR_IE_CLIENTE, CD_FRETE, NR_ANTT, NR_PLACA, DS_UF_PLACA, DS_TRANSPORTADOR, DS_ENDERECO_TRANSPORTADOR, DS_BAIRRO_TRANSPORTADOR, NR_NUMERO_TRANSPORTADOR, DS_CIDADE_TRANSPORTADOR, DS_UF_TRANSPORTADOR, NR_CPFCNPJ_TRANSPORTADOR, NR_IE_TRANSPORTADOR, " & _
                          "ISNULL(DS_MENSAGEM,'') + ISNULL(DS_OBS,'') + 'MD-5:{2}'," & _
                          " NR_PROTOCOLO_NFE, DT_PROTOCOLO_NFE, DS_ESPECIE, DS_MARCA, NR_QUANTIDADE, NR_PESO_BRUTO, NR_PESO_LIQUIDO, NR_CHAVE_NFE, DT_EMISSAO, DT_SAIDA, HR_SAIDA, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_PRODUTOS, VL_SERVICOS, VL_TOTAL, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS, Vl_ICMS_SUBST, Vl_IPI, VL_BASE_ISS, Vl_ISS, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, DS_HOME_PAGE_EMITENTE, VL_BASE_IMPOSTO_SELETIVO, VL_IMPOSTO_SELETIVO, VL_BASE_IBS_MUNICIPAL, VL_DIFERIMENTO_IBS_MUNICIPAL, VL_IBS_MUNICIPAL, VL_BASE_IBS_ESTADUAL, VL_DIFERIMENTO_IBS_ESTADUAL, VL_IBS_ESTADUAL, VL_BASE_CBS, VL_DIFERIMENTO_CBS, VL_CBS FROM DBO.SRE_NFCE_DANFE WHERE (CD_PDV = ", Variaveis.Codigo_Usuario, If(String.IsNullOrEmpty(cpfCnpjCliente), "000.000.000-00", Replace(CStr(cpfCnpjCliente), "'", "''")), Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath + "\PafEcf\PAF.TXT").ToUpper) & Cod_Lancamento & ")")

            Dim Cd_Codigo_Produto_Nfe As Long = 0

            frm_Principal.st_Status.Text = "Aguarde... Buscando Tipo de Código NF-e."

            ' A company-wide setting, written as the same constant into every item row below.
            Cd_Codigo_Produto_Nfe = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "NR_CODIGO_PRODUTO_NFE", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Produtos - NFe."

            ' Item rows: the description is cut to 120 characters, and the discount column adds
            ' item and prorated discount, e.g. 2.00 + 0.50 gives 2.50.
            RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS(CD_USUARIO,          CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, CD_MATERIAL_FORNECEDOR,     NR_CODIGO_PRODUTO_NFE, CD_CME, CD_NCM,      DS_ENDERECO_ENTREGA_EMBALAGEM,      DS_SITTRIBUTARIA, DS_CFOP, DS_NATUREZA, DS_MATERIAL,                    DS_UNIDADE, DS_INFO_ADICIONAL_NFE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS_SUBST, VL_IPI, AL_ICMS, AL_IPI, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, NR_TIPO_OPERACAO, DS_CHASSI, NR_COR, DS_COR, NR_POTENCIA, NR_CILINDRADAS, NR_PESO_LIQUIDO, NR_PESO_BRUTO, NR_SERIE, NR_TIPO_COMBUSTIVEL, NR_MOTOR, NR_CAPACIDADE_TRACAO, NR_DISTANCIA_EIXOS, NR_ANO_MODELO, NR_ANO_FABRICACAO, NR_TIPO_PINTURA, NR_TIPO_VEICULO, NR_ESPECIE_VEICULO, NR_CONDICAO_CHASSI, NR_CONDICAO_VEICULO, NR_CODIGO_MARCA, NR_CODIGO_COR, NR_CAPACIDADE_LOTACAO, DS_RESTRICAO, X_VEICULOS_NOVOS_NFE, VL_DESCONTO_ITEM) " & _
                   "SELECT " & vbTab & vbTab & vbTab & vbTab & _
                                                                  "                     " & Codigo_Usuario & " ," & _
                               " CD_PDV, " & _
                             "       CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, CD_MATERIAL_FORNECEDOR, " & Cd_Codigo_Produto_Nfe & ", CD_CME, CD_NCM, '" & Replace(Ds_Endereco_Entrega_Agrotoxico, "'", "''") & "', DS_SITTRIBUTARIA, DS_CFOP, DS_NATUREZA, SUBSTRING(DS_MATERIAL, 1, 120), DS_UNIDADE, DS_INFO_ADICIONAL_NFE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS_SUBST, VL_IPI, AL_ICMS, AL_IPI, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, NR_TIPO_OPERACAO, DS_CHASSI, NR_COR, DS_COR, NR_POTENCIA, NR_CILINDRADAS, NR_PESO_LIQUIDO, NR_PESO_BRUTO, NR_SERIE, NR_TIPO_COMBUSTIVEL, NR_MOTOR, NR_CAPACIDADE_TRACAO, NR_DISTANCIA_EIXOS, NR_ANO_MODELO, NR_ANO_FABRICACAO, NR_TIPO_PINTURA, NR_TIPO_VEICULO, NR_ESPECIE_VEICULO, NR_CONDICAO_CHASSI, NR_CONDICAO_VEICULO, NR_CODIGO_MARCA, NR_CODIGO_COR, NR_CAPACIDADE_LOTACAO, DS_RESTRICAO, X_VEICULOS_NOVOS_NFE, VL_DESCONTO_ITEM + VL_DESCONTO_RATEADO " & _
                   "FROM DBO.SRE_NFCE_DANFE_PRODUTOS WHERE (CD_PDV =" & Cod_Lancamento & ")")

            ' Installments are copied with the sale code in the first column and the user code
            ' second, matching the column list order.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Parcelas - NFe."

            'Parcelas
            RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TMP_NFE_DANFE_PARCELAS(CD_LANCAMENTO, CD_USUARIO,         VL_PARCELA, NR_PARCELA, DT_VENCIMENTO, NR_PARCELAS, NR_DOCUMENTO) " & _
                   "SELECT " & vbTab & vbTab & vbTab & vbTab & _
                                                                   "                CD_PDV,    " & Codigo_Usuario & ", VL_PARCELA, NR_PARCELA, DT_VENCIMENTO, NR_PARCELAS, NR_DOCUMENTO " & _
                   "FROM DBO.SRE_NFCE_DANFE_PARCELAS WHERE (CD_PDV =" & Cod_Lancamento & ")")

            Dim nfe_class As New nfe

            ' Images are produced only when the status starts with "100" or the type is not 1.
            ' Without a key, a contingency QR is built from the sale code. With a key, the barcode
            ' and then the QR from the trimmed key are both written to the same Barras.jpeg path.
            If Mid(Opcoes.Nr_Status_NFe, 1, 3).Equals("100") OrElse Opcoes.Nr_Tipo_NFE <> 1 Then '1 - Saída
                If String.IsNullOrEmpty(Opcoes.Nr_Chave_NFE) Then
                    nfe_class.GerarQrCodeContingencia(Cod_Lancamento, $"{My.Application.Info.DirectoryPath}\NFe\Imagens\Barras.jpeg")
                Else
                    nfe_class.Gera_Codigo_BarraNFE(Opcoes.Nr_Chave_NFE, My.Application.Info.DirectoryPath & "\NFe\Imagens\Barras.jpeg")
                    nfe_class.GerarQrCodeNormal(Opcoes.Nr_Chave_NFE.Trim(), $"{My.Application.Info.DirectoryPath}\NFe\Imagens\Barras.jpeg")
                End If
            End If

            ' These three callers keep their frm_Chamou value and set Imp_Estilo to 2. Any other
            ' caller gets its form name with _Danfe_NFCe for status 100 or type 9, or with
            ' _Pre_Danfe_NFCe otherwise.
            If frm_Chamou = "frmNFCEAutomatica" Or frm_Chamou = "frmNFCEAutomaticaContingencia" Or frm_Chamou = "frm_NFCe_Gerenciamento_Danfe_NFCe" Then
                Imp_Estilo = 2
            ElseIf Mid(Opcoes.Nr_Status_NFe, 1, 3) = "100" Then
                frm_Chamou = Formulario.Name & "_Danfe_NFCe"
            ElseIf Opcoes.Nr_Tipo_NFE = 9 Then
                frm_Chamou = Formulario.Name & "_Danfe_NFCe"
            Else
                frm_Chamou = Formulario.Name & "_Pre_Danfe_NFCe"
            End If

            ' The print settings dialog is not opened when frm_Chamou ends up as this exact value.
            If Not frm_Chamou = "frm_NFCe_Gerenciamento_Arquivo_XML_Danfe_NFCe" Then
                Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            End If

            ' Shared selection formula that limits the report to this sale and user, e.g.
            ' "{TMP_NFE_DANFE.CD_LANCAMENTO} = 1234 AND {TMP_NFE_DANFE.CD_USUARIO} = 7";
            ' GerarPdfNFCe reads it back.
            Ds_Formula_Relatorio = "{TMP_NFE_DANFE.CD_LANCAMENTO} = " & Cod_Lancamento & " AND {TMP_NFE_DANFE.CD_USUARIO} = " & Variaveis.Codigo_Usuario

            ' Every setting except PadraoLaser uses the POS layout file; PadraoLaser uses the
            ' full-page layout.
            Centra_Relatorio(If(Opcoes.ConfiguracaoImpressaoPOS <> TipoImpressaoPOS.PadraoLaser, "rel_DanfeNFCePOS.lay", "rel_DanfeNFCe.lay"), "DANFE NFC-e - Documento Auxiliar da Nota Fiscal Eletrônica para Consumidor Final.", "DANFE NFC-e - Documento Auxiliar da Nota Fiscal Eletrônica para Consumidor Final", True, Opcoes.ConfiguracaoImpressaoPOS)

            Formulario.Cursor = Cursors.Default

            ' Runs only after the report call returns without an exception.
            GravarMD5(String.Format("CD_PDV = {0}", Cod_Lancamento), "TBL_PDV", "")

        Catch ex As Exception

            ' The cursor is reset here as well; rows already copied stay in the temporary tables
            ' until this user's next call clears them.
            Formulario.Cursor = Cursors.Default

            Trata_Erros(TratamentoErros.TratarMensagens(ex) & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Formulario.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the report from the layout chosen by Configura_Relatorio, filtered by the shared
    ''' Ds_Formula_Relatorio, and exports it to PDF without showing the viewer.
    ''' </summary>
    Public Sub GerarPdfNFCe(Ds_Relatorio As String, Ds_Titulo As String, Ds_Titulo_Relatorio As String, Optional caminhoExportacao As String = "", Optional ByVal chaveNFE As String = "")

        Dim rptDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument

        Dim Instancia_Reporte As frm_Relatorio_Padrao

        Try

            frm_Principal.st_Status.Text = "Aguarde... Gerando PDV dos Relatórios."

            Application.DoEvents()

            ' Falls back to a zoom of 120 when the shared value is not numeric.
            If Not IsNumeric(Nr_Zoom) Then
                Nr_Zoom = "120"
            End If

            ' Forces style 1 before the layout lookup. An empty result from Configura_Relatorio is
            ' treated as a cancel, and the method exits with no file written.
            Imp_Estilo = 1

            If Configura_Relatorio(Imp_Estilo, Ds_Relatorio) <> "" Then
                rptDocument.FileName = Configura_Relatorio(Imp_Estilo, Ds_Relatorio)
            Else
                frm_Principal.st_Status.Text = "Pronto. Impressão Cancelada."
                Exit Sub
            End If

            Loading_Inicia()

            Instancia_Reporte = New frm_Relatorio_Padrao

            Ds_Titulo = StrConv(Ds_Titulo, VbStrConv.ProperCase)

            Instancia_Reporte.KeyPreview = True
            Instancia_Reporte.btn_Grupo.Checked = True
            Instancia_Reporte.Text = "Impressão - " & Ds_Titulo

            ' SQL authentication using the shared server, database and credential variables.
            Dim ConnexaoCrystal As New CrystalDecisions.Shared.ConnectionInfo

            ConnexaoCrystal.IntegratedSecurity = False
            ConnexaoCrystal.ServerName = Ds_ServerName_Relatorio
            ConnexaoCrystal.DatabaseName = Ds_DatabaseName_Relatorio

            ConnexaoCrystal.UserID = User_DB
            ConnexaoCrystal.Password = Senha_DB

            ' A blank formula leaves the report unfiltered. Otherwise the same text goes to the
            ' data definition, the document and the viewer.
            If Trim(Ds_Formula_Relatorio) <> "" Then
                rptDocument.DataDefinition.RecordSelectionFormula = Ds_Formula_Relatorio
                rptDocument.RecordSelectionFormula = Ds_Formula_Relatorio
                Instancia_Reporte.Viewer.SelectionFormula = Ds_Formula_Relatorio
            End If

            ' Crystal formula text must be a string literal, so the values are wrapped in single
            ' quotes.
            rptDocument.DataDefinition.FormulaFields.Item("Nome_Empresa").Text() = "'" & frm_Principal.st_Empresa.Text & "'"
            rptDocument.DataDefinition.FormulaFields.Item("Titulo_Relatorio").Text() = "'" & Ds_Titulo_Relatorio & "'"

            Dim Database As CrystalDecisions.CrystalReports.Engine.Database = rptDocument.Database

            Dim LogonTabla As New CrystalDecisions.Shared.TableLogOnInfo

            ' Each table gets the connection separately, so every table reads from the configured
            ' server and database rather than the one stored in the layout.
            For Each Local_Tabela As CrystalDecisions.CrystalReports.Engine.Table In Database.Tables
                LogonTabla = Local_Tabela.LogOnInfo
                LogonTabla.ConnectionInfo = ConnexaoCrystal
                Local_Tabela.ApplyLogOnInfo(LogonTabla)
            Next

            rptDocument.SetDatabaseLogon(ConnexaoCrystal.UserID, ConnexaoCrystal.Password, ConnexaoCrystal.ServerName, ConnexaoCrystal.DatabaseName)

            frm_Principal.st_Status.Text = "Aguarde... Gerando PDV dos Relatórios."

            Application.DoEvents()

            Loading_Fim()

            ' With a folder given, the file is named after the key, e.g. folder C:\Saida and key K
            ' give C:\Saida\K.pdf. Otherwise it goes to Arquivos\Danfe_ONLINE_ plus Sessao_ID. In
            ' both cases an existing file is deleted first.
            If caminhoExportacao <> "" Then

                If System.IO.File.Exists(caminhoExportacao & "\" & chaveNFE & ".pdf") Then System.IO.File.Delete(caminhoExportacao & "\" & chaveNFE & ".pdf")

                rptDocument.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, caminhoExportacao & "\" & chaveNFE & ".pdf")

            Else

                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\Danfe_ONLINE_" & Sessao_ID & ".pdf") Then

                    System.IO.File.Delete(My.Application.Info.DirectoryPath & "\Arquivos\Danfe_ONLINE_" & Sessao_ID & ".pdf")

                End If

                rptDocument.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, My.Application.Info.DirectoryPath & "\Arquivos\Danfe_ONLINE_" & Sessao_ID & ".pdf")

            End If

            ' Clears the shared caller names and filter so the next report does not inherit this
            ' sale's selection.
            frm_Chamou_Relatorio = String.Empty
            frm_Chamou = String.Empty
            Ds_Formula_Relatorio = String.Empty

            ConnexaoCrystal = Nothing
            Database = Nothing
            LogonTabla = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)

        Finally

            ' Finally also runs after the Exit Sub on cancel, so the report document is always
            ' closed and released.
            rptDocument.Close()
            rptDocument.Dispose()
            rptDocument = Nothing

        End Try

    End Sub

End Module
