' Imports every XML file in a chosen folder as NFC-e or CF-e SAT documents, depending on the
' selected file type. The button handler checks the form fields and records a log entry. It then
' loads the printer's settings through CarregarImpressora and rejects printers whose series or
' document flags do not match the chosen type. Only after that does it build the document list
' with GetListNFCe or GetListCFe and pass each document to Gravar_NFCe or Gravar_CFe. Form-level
' state links these steps: SqlPesq is reused as query text, impressoraStr holds the loaded
' printer, and Nr_Arquivos, Nr_Arquivos_Corrente and Cod_Log carry counts and the log key. The
' TreeView collects a running report of what was read, skipped or copied aside.
Imports System.Xml
Imports System.Text
Imports System.Xml.XPath
Imports System.Reflection
Imports System.IO

Imports ADODB
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports nMivorio_NFe
Imports nMivorio.SATCFe
Imports nMivorio.IntegracaoContabil

Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

#Region "Variaveis Locais"

#End Region

    ''' <summary>
    ''' Checks are gathered through the ErrorProvider, so every missing field is flagged before the
    ''' user is told. The one exception is the default-payment-type check, which exits on its own
    ''' with a message.
    ''' </summary>
    Private Sub btn_Executar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Executar.Click
        Try

            ' Nr_Arquivos_Corrente is a form-level counter; resetting it here makes each run start
            ' from zero.
            Nr_Arquivos_Corrente = 0

            TreeView.Nodes.Clear()

            ' SubGroup and item type are required only when products are to be registered, because
            ' only then are they needed.
            If cmb_CadastraProduto.SelectedItem = "Sim" Then
                If Not IsNumeric(txt_SubGrupo.Text) Then
                    Call Provider_Erro(ErrorProvider, txt_SubGrupo, "O Código do SubGrupo é Obrigatório.")
                End If

                If Not IsNumeric(txt_Tipo_Item.Text) Then
                    Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "O Código do Tipo de Item é Obrigatório.")
                End If
            End If

            ' A payment method code is required only when financial records are generated and
            ' payment type index 1 is chosen. Index 0 instead relies on a default type configured
            ' in the payment methods.
            If cmb_GeraFinanceiro.SelectedItem = "Sim" Then
                If cmbTipoPagamento.SelectedIndex = 1 Then
                    If Not IsNumeric(txt_FormaPagamento.Text) Then
                        Call Provider_Erro(ErrorProvider, txt_FormaPagamento, "O Código da Forma de Pagamento é Obrigatório.")
                    End If
                End If
            End If

            If cmbTipoPagamento.SelectedIndex = 0 Then
                ' A result of 0 means no default payment type exists. The import stops at once,
                ' before any other validation errors are shown.
                If VerificarExistenciaTipoPadrao() = 0 Then
                    MsgBox("Não existe nenhum tipo padrão de pagamento configurado nas formas de pagamento.", vbInformation + vbOKOnly, "Atenção")
                    Exit Sub
                End If
            End If


            If Not IsNumeric(txt_Impressora.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Impressora, "A Impressora é Obrigatória.")
            End If

            ' A default customer is required only for payment type index 1, matching the rule for
            ' the payment method above.
            If Not IsNumeric(txt_Entidade.Text) AndAlso cmbTipoPagamento.SelectedIndex = 1 Then
                Call Provider_Erro(ErrorProvider, txt_Entidade, "O Cliente Padrão é Obrigatório.")
            End If

            If Not IsNumeric(txt_Natureza.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Natureza, "O Código da Natureza é Obrigatório.")
            End If

            If Not IsNumeric(txt_Natureza_ST.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Natureza_ST, "O Código da Natureza ST é Obrigatório.")
            End If

            If txt_Caminho_Arquivo.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "O Caminho do diretório é obrigatório.")
            End If

            ' Nothing is logged, counted or read until every flagged field is fixed.
            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            Call Loading_Inicia()

            ' TreeView.Nodes.Add always adds root nodes, so setting SelectedNode here and later
            ' only moves the highlight and does not nest the entries.
            Dim TR_Principal As New TreeNode()
            TR_Principal = TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.SelectedNode = TR_Principal
            TreeView.Nodes.Add("")

            t_inicioTotal = Now

            ' Every file in the folder is counted, not just XML files. The number in the
            ' confirmation prompt can therefore be higher than the number of documents actually
            ' imported.
            Nr_Arquivos = Directory.GetFiles(txt_Caminho_Arquivo.Text).Count

            If MsgBox("Atenção, Todos os Arquivos do Diretório Serão Importados." + vbNewLine +
                      "Número de Arquivos: " & Nr_Arquivos & vbNewLine &
                      " Confirma a Importação dos Dados? ", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then

                Call Loading_Fim()
                Exit Sub
            End If


            st_Status.Text = "Aguarde... Buscando Código do Formulário."
            Application.DoEvents()

            Dim Cod_Formulario As String = Busca_Campo_Tabela(Me.Name, "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Importar_NFCeSAT'", "")

            ' This inner Try catches and ignores any failure in logging or in the identity lookup,
            ' so the import goes on without a log entry.
            Try

                If X_Database_Log = True Then
                    If IsNumeric(Cod_Formulario) = True Then

                        st_Status.Text = "Aguarde... Gravando Log de Alterações."
                        Application.DoEvents()

                        CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG " &
                                            "(    CD_USUARIO,         " &
                                             "CD_CHAVE_TABELA, " &
                                             "CD_FORMULARIO,           " &
                                             "DS_FORMULARIO,      " &
                                             "DS_NOMEFORM,       " &
                                             "DS_DATABASE_LOG,              " &
                                             "DT_LOG,     " &
                                             "DS_CAMPO,             " &
                                             "DS_DADOS_ANTERIORES,                                  DS_DADOS_ATUAIS,     " &
                                             "DS_TABELA,                " &
                                             "DS_LOGIN)" &
                                            "VALUES                  (" & Codigo_Usuario & ", " &
                                             "1,           " &
                                            "" & Cod_Formulario & ", " &
                                            "'" & Me.Name & "',  " &
                                            "'" & Me.Text & "', " &
                                            "'" & CnBanco.DefaultDatabase & "', " &
                                            "GETDATE(), " &
                                            "'IMPORTACAO NFCe CFe', " &
                                            "'Número de Arquivos a Importar: " & Nr_Arquivos & "', " &
                                            "'',                  'IMPORTAR NFCe CFe', " &
                                            "'" & Replace(frm_Principal.st_Usuario.Text, "'", "''") & "')")

                    End If
                End If

                ' Cod_Log is read from the TBL_LOG identity even when database logging is off or
                ' the form code is not numeric.
                Cod_Log = Busca_Identity("TBL_LOG")

            Catch ex As Exception
            End Try

            TreeView.Nodes.Add("Iniciando leitura dos arquivos.")

            For Each StrArquivos In Directory.GetFiles(txt_Caminho_Arquivo.Text)

                If Trim(StrArquivos) = "" OrElse StrArquivos.Length > 0 Then
                    Exit For
                Else
                    MsgBox("Nenhum Arquivo encontrado no diretório!")
                    TreeView.Nodes.Add("Nenhum Arquivo encontrado no diretório!")
                    Call Loading_Fim()
                    Exit Sub
                End If

            Next

            ' An empty folder is caught here, after the confirmation prompt and the log entry have
            ' already happened.
            If Nr_Arquivos = 0 Then
                MsgBox("Nenhum Arquivo encontrado no diretório!")
                TreeView.Nodes.Add("Nenhum Arquivo encontrado no diretório!")
                Call Loading_Fim()
                Exit Sub
            End If

            ' The printer must be loaded before any document is read. A printer that is missing or
            ' failed to load comes back with SerieCodigo = 0 and is rejected just below.
            impressoraStr = CarregarImpressora()

            If impressoraStr.SerieCodigo = 0 Then
                MsgBox("Impressora não possui série cadastrada! Favor verificar.")
                TreeView.Nodes.Add("Impressora não possui série cadastrada! Favor verificar.")
                Call Loading_Fim()
                Exit Sub
            ElseIf ((impressoraStr.NFCe = True And cmb_TipoArquivoImportar.SelectedIndex <> 0) Or (impressoraStr.SAT = True And cmb_TipoArquivoImportar.SelectedIndex <> 1)) Then
                MsgBox("Impressora não configurada para tipos de documentos a Importar.")
                TreeView.Nodes.Add("Impressora não configurada para tipos de documentos a Importar.")
                Call Loading_Fim()
                Exit Sub
            End If

            Dim naoImportouTipoPagamento As Boolean = False

            Dim naoImportados As New List(Of String)

            ' Index 0 reads NFC-e documents and any other index reads CF-e SAT documents, matching
            ' the printer check above.
            If cmb_TipoArquivoImportar.SelectedIndex = 0 Then
                ' Nota fiscal de Consumidor Eletrônica (NFC-e)
                Dim listaNFCe As List(Of NFe) = GetListNFCe()

                For Each nota_Nfce As NFe In listaNFCe
                    Gravar_NFCe(nota_Nfce, naoImportouTipoPagamento)


                Next
            Else
                ' Cupom Fiscal Eletrônico - SAT (CF-e SAT)
                Dim listaCFe As List(Of CFe_) = GetListCFe()

                For Each nota_CFe As CFe_ In listaCFe
                    ' Only the first coupon in each group is read to get the number and key used
                    ' for the duplicate check. The XML is searched first under the SAT namespace.
                    Dim nrcupom = XElement.Parse(System.Text.Encoding.UTF8.GetString(nota_CFe.cupomFiscalEletronico(0).xml)).
                        Descendants(XNamespace.Get("http://www.fazenda.sp.gov.br/sat") + "nCFe").FirstOrDefault()?.Value

                    Dim chave = XElement.Parse(System.Text.Encoding.UTF8.GetString(nota_CFe.cupomFiscalEletronico(0).xml)).
                        Descendants(XNamespace.Get("http://www.fazenda.sp.gov.br/sat") + "infCFe").FirstOrDefault()?.Attribute("Id")?.Value

                    ' If no namespaced element is found, the same search runs again with no
                    ' namespace, for files that do not declare one.
                    If nrcupom Is Nothing Then
                        nrcupom = XElement.Parse(System.Text.Encoding.UTF8.GetString(nota_CFe.cupomFiscalEletronico(0).xml)).
                            Descendants("nCFe").FirstOrDefault()?.Value
                    End If
                    If chave Is Nothing Then
                        chave = XElement.Parse(System.Text.Encoding.UTF8.GetString(nota_CFe.cupomFiscalEletronico(0).xml)).
                            Descendants("infCFe").FirstOrDefault()?.Attribute("Id")?.Value
                    End If

                    ' A coupon number that is missing or not numeric marks the whole file as
                    ' invalid. The file is copied to the invalid-files folder and skipped.
                    Dim nrcupomValor As Long
                    If Not Long.TryParse(nrcupom, nrcupomValor) Then
                        TreeView.Nodes.Add("O arquivo " & nota_CFe.caminho & " não pertence a CFe (SAT) ou está com dados incorretos.")
                        Copia_Arquivo_Invalido(nota_CFe.caminho)
                        Continue For
                    End If

                    ' The query returns true when TBL_PDV already has a row with the same coupon
                    ' number and key, whatever the variable's name suggests. Quotes in the key are
                    ' doubled so they stay inside the SQL literal.
                    Dim documento_Nao_Importado As Boolean = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)("SELECT CASE WHEN EXISTS (SELECT 1 FROM TBL_PDV WHERE NR_CUPOM_FISCAL = " & nrcupomValor & " AND NR_CHAVE_NFE = '" & Replace(chave, "'", "''") & "') THEN 1 ELSE 0 END AS JaCadastrado")

                    ' A document already in the database is not written again. Its number is kept
                    ' for the summary and the file is copied aside.
                    If documento_Nao_Importado = True Then
                        naoImportados.Add(nrcupom)
                        Copia_Arquivo_Invalido(nota_CFe.caminho)
                        Continue For
                    End If

                    ' Each coupon in the group is saved with the group's file path and its own raw
                    ' XML and key. The shared flag is checked after the loop.
                    For Each cfe As CupomFiscalEletronico In nota_CFe.cupomFiscalEletronico
                        Gravar_CFe(cfe.infCFe_, nota_CFe.caminho, cfe.xml, cfe.chCFe, naoImportouTipoPagamento)

                    Next
                Next
            End If

            If naoImportouTipoPagamento = True Then
                MsgBox("Alguns XML's não foram importados pois não foi localizado o seu tipo padrão de forma de pagamento.", vbInformation, "Atenção")
            End If

            TreeView.Nodes.Add("")

            t_fimTotal = Now
            ' The elapsed time is shown in two units of the same duration, not as minutes plus
            ' leftover seconds. For example, 90 seconds reads "1.500000 minutos e 90.000000
            ' segundos".
            t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)

            TreeView.Nodes.Add("Tempo decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos")

            TreeView.SelectedNode = TR_Principal
            TreeView.Nodes.Add("Os arquivos inválidos foram copiados para a pasta: " & txt_Caminho_Arquivo.Text & "\ArquivosInvalidos\")

            TreeView.SelectedNode = TR_Principal
            ' Duplicates found above are listed by coupon number in one comma-separated line.
            If naoImportados.Count > 0 Then
                TreeView.Nodes.Add("")
                TreeView.Nodes.Add("Não foi possível realizar a importação de alguns documentos, pois os mesmos já encontram-se importados no sistema. ")
                TreeView.Nodes.Add("")
                TreeView.Nodes.Add("Documentos não importados: " & String.Join(", ", naoImportados))
                TreeView.Nodes.Add("")
            End If

            TR_Principal = TreeView.Nodes.Add("Operação concluída.")
            TreeView.SelectedNode = TR_Principal
            TR_Principal = TreeView.Nodes.Add("")
            TreeView.SelectedNode = TR_Principal

            Call Loading_Fim()

            MsgBox("Importação dos arquivos concluído!", vbInformation, My.Application.Info.Title)
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an Impressora from the TBL_PDV_IMPRESSORAS row for the code in txt_Impressora. If no
    ''' row exists, the object keeps its defaults, including SerieCodigo = 0. On an exception the
    ''' error is reported and the partly filled object is still returned.
    ''' </summary>
    Private Function CarregarImpressora() As Impressora
        Dim impressoraRetorno As New Impressora

        Try

            Dim rsImpressora As New ADODB.Recordset
            With rsImpressora
                .CursorLocation = CursorLocationEnum.adUseClient
                .ActiveConnection = CnBanco
                If .State = 1 Then .Close()
            End With

            SqlPesq = "SELECT * FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = " & txt_Impressora.Text
            rsImpressora.Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            If rsImpressora.RecordCount > 0 Then

                impressoraRetorno.Codigo = rsImpressora.Fields("CD_IMPRESSORA").Value
                impressoraRetorno.Empresa = rsImpressora.Fields("CD_EMPRESA").Value
                impressoraRetorno.Filial = rsImpressora.Fields("CD_FILIAL").Value
                impressoraRetorno.NFCe = rsImpressora.Fields("X_NFCE").Value
                impressoraRetorno.SAT = rsImpressora.Fields("X_SAT_CFE").Value

                ' The branch's entity is looked up from TBL_EMPRESAS_FILIAIS by company and
                ' branch. It is needed to find the transporter further down.
                impressoraRetorno.FilialEntidade = Busca_Campo_Tabela(Me.Name,
                                                           "CD_ENTIDADE",
                                                           "TBL_EMPRESAS_FILIAIS",
                                                           "CD_FILIAL = " & impressoraRetorno.Filial &
                                                           " AND CD_EMPRESA = " & impressoraRetorno.Empresa,
                                                           "")


                impressoraRetorno.Caixa = rsImpressora.Fields("NR_CAIXA").Value
                impressoraRetorno.ContaCorrente = rsImpressora.Fields("CD_CONTA_CORRENTE").Value
                impressoraRetorno.Historico = rsImpressora.Fields("CD_HISTORICO").Value
                impressoraRetorno.ContaContabil = rsImpressora.Fields("CD_CONTA_CONTABIL").Value


                ' The series column depends on the printer type: CD_SERIE_NFCE when NFCe is set,
                ' otherwise CD_SERIE_SAT_CFE. A NULL series leaves SerieCodigo at 0, which the
                ' caller treats as "no series".
                If impressoraRetorno.NFCe = True Then
                    If Not IsDBNull(rsImpressora.Fields("CD_SERIE_NFCE").Value) Then
                        impressoraRetorno.SerieCodigo = rsImpressora.Fields("CD_SERIE_NFCE").Value
                    End If
                Else
                    If Not IsDBNull(rsImpressora.Fields("CD_SERIE_SAT_CFE").Value) Then
                        impressoraRetorno.SerieCodigo = rsImpressora.Fields("CD_SERIE_SAT_CFE").Value
                    End If

                End If

                impressoraRetorno.SerieNumero = rsImpressora.Fields("NR_SERIE").Value
                impressoraRetorno.Vendedor = Busca_Campo_Tabela(Me.Name,
                                                     "CD_ENTIDADE",
                                                     "TBL_EMPRESAS_FILIAIS",
                                                     "CD_FILIAL = " & impressoraRetorno.Filial &
                                                     " AND CD_EMPRESA = " & impressoraRetorno.Empresa,
                                                     "")

                Dim rsEntidades As New ADODB.Recordset
                With rsEntidades
                    .CursorLocation = CursorLocationEnum.adUseClient
                    .ActiveConnection = CnBanco
                    If .State = 1 Then .Close()
                End With

                ' The transporter is copied only when the branch's entity row exists and its
                ' CD_TRANSPORTADOR is not NULL. Otherwise it stays Nothing.
                SqlPesq = "SELECT * FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & impressoraRetorno.FilialEntidade
                rsEntidades.Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                If rsEntidades.RecordCount > 0 Then
                    If Not IsDBNull(rsEntidades.Fields("CD_TRANSPORTADOR").Value) Then
                        impressoraRetorno.Transportador = rsEntidades.Fields("CD_TRANSPORTADOR").Value
                    End If
                End If

                rsEntidades.Close()
                rsEntidades = Nothing

            End If

            rsImpressora.Close()
            rsImpressora = Nothing


        Catch Ex As Exception
            Call Trata_Erros(Ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

        Return impressoraRetorno

    End Function

    ''' <summary>
    ''' Groups XML files into CF-e entries. Files are detected by a case-sensitive ".xml" anywhere
    ''' in the path after its first character. Any error, such as a file that is not well-formed
    ''' XML, ends the scan and returns what was gathered up to that point.
    ''' </summary>
    Private Function GetListCFe() As List(Of CFe_)
        Dim ListCFe As New List(Of CFe_)
        Try
            Dim xml As XDocument
            For Each CFeXMLs As String In Directory.GetFiles(txt_Caminho_Arquivo.Text)
                If CFeXMLs.IndexOf(".xml") > 0 Then
                    xml = XDocument.Load(CFeXMLs)

                    ' The test looks for "<CFe>" in the serialized document, so the root start tag
                    ' must have no attributes or namespace declaration. Files that have one fall
                    ' through to the invalid branch.
                    If xml.ToString.Contains("<CFe>") = True Then
                        TreeView.Nodes.Add("Lendo arquivo " & CFeXMLs & ".")
                        ' A sale coupon is added only if ArquivoCFeValido accepts it. Cancellation
                        ' files skip that check.
                        If ArquivoCFeValido(CFeXMLs) = True Then
                            ListCFe.Add(Ler_XML_CFe(CFeXMLs))
                        End If
                    ElseIf xml.ToString.Contains("<CFeCanc>") = True Then
                        ListCFe.Add(Ler_XML_CFeCancelamento(CFeXMLs))
                    Else
                        TreeView.Nodes.Add("O arquivo " & CFeXMLs & " não pertence a CFe (SAT) ou está com dados incorretos.")
                        Copia_Arquivo_Invalido(CFeXMLs)
                    End If
                End If
            Next

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

        Return ListCFe

    End Function

    ''' <summary>
    ''' Groups XML files into NFC-e entries. A file is a sale note if it has an NFe element in the
    ''' portalfiscal namespace. Otherwise it counts as a cancellation only when its file name
    ''' contains "_Canc".
    ''' </summary>
    Private Function GetListNFCe() As List(Of NFe)
        Dim listNFCe As New List(Of NFe)

        Try

            For Each NFCeXMLs As String In Directory.GetFiles(txt_Caminho_Arquivo.Text)
                If NFCeXMLs.IndexOf(".xml") > 0 Then

                    Dim xml As XDocument = XDocument.Load(NFCeXMLs)

                    'Determinar o tipo de xml nota de produto ou cancelamento

                    Dim xml_produto = xml.Descendants("{http://www.portalfiscal.inf.br/nfe}NFe").
                                              Select(Function(xml_linq) xml_linq).
                                              FirstOrDefault()

                    If xml_produto IsNot Nothing Then
                        TreeView.Nodes.Add("Lendo arquivo " & NFCeXMLs & ".")
                        ' A rejected sale note gets a "reading" line in the tree but is not added
                        ' to the list.
                        If ArquivoNFCeValido(NFCeXMLs) = True Then
                            listNFCe.Add(Ler_XML_NFCe(NFCeXMLs))
                        End If
                    Else
                        If NFCeXMLs.Contains("_Canc") = True Then
                            listNFCe.Add(Ler_XML_NFCeCancelamento(NFCeXMLs))
                        Else
                            TreeView.Nodes.Add("O arquivo " & NFCeXMLs & " não pertence a NFCe ou está com dados incorretos.")
                            Copia_Arquivo_Invalido(NFCeXMLs)
                        End If
                    End If
                End If
            Next

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

        Return listNFCe

    End Function

    ''' <summary>
    ''' Turns a cancellation event file into an NFe shell. Its document sections (ide, emit, dest,
    ''' items, totals, payments, duplicates) are created empty. Only the protocol block is filled
    ''' from the event, and the raw file bytes are attached.
    ''' </summary>
    Private Function Ler_XML_NFCeCancelamento(arquivo As String) As NFe

        Dim retorno As New NFe, protEvento As New TProtNFe, infProt As New TProtNFeInfProt, infEvento As New nMivorio_NFe.infNFe,
            ide As New nMivorio_NFe.ide, emit As New nMivorio_NFe.emit, dest As New nMivorio_NFe.dest, det As New List(Of nMivorio_NFe.det),
            total As New nMivorio_NFe.total, transp As New nMivorio_NFe.transp, lstpag As New List(Of nMivorio_NFe.pag), lstduplicatas As New List(Of nMivorio_NFe.dup),
            cobr As New nMivorio_NFe.cobr

        Try

            Dim xmlRetCancNFe As XDocument = XDocument.Load(arquivo)


            Dim xml_canceloNFCe = xmlRetCancNFe.Descendants("{http://www.portalfiscal.inf.br/nfe}infEvento").
                                    Select(Function(xml_linq) xml_linq).
                                    FirstOrDefault()
            ' If the file has no infEvento element, the protocol fields stay empty, but the shell
            ' and the file bytes are still returned.
            If xml_canceloNFCe IsNot Nothing Then

                infProt.chNFe = xml_canceloNFCe.Descendants("{http://www.portalfiscal.inf.br/nfe}chNFe").FirstOrDefault()
                ' cStat is always set to "101" here rather than read from the file. The event
                ' timestamp fills dhRecbto and the justification text fills xMotivo.
                infProt.cStat = "101"
                infProt.dhRecbto = xml_canceloNFCe.Descendants("{http://www.portalfiscal.inf.br/nfe}dhEvento").FirstOrDefault()
                infProt.xMotivo = xml_canceloNFCe.Descendants("{http://www.portalfiscal.inf.br/nfe}xJust").FirstOrDefault()
                ' The protocol number comes from the retEvento section, not from infEvento itself.
                infProt.nProt = xmlRetCancNFe.Descendants("{http://www.portalfiscal.inf.br/nfe}retEvento").Descendants("{http://www.portalfiscal.inf.br/nfe}nProt").FirstOrDefault()

            End If

            protEvento.infProt = infProt
            retorno.protNFe = protEvento

            infEvento.ide = ide
            infEvento.emit = emit
            infEvento.dest = dest
            infEvento.det = det
            infEvento.total = total
            infEvento.transp = transp
            infEvento.pag = lstpag
            cobr.dup = lstduplicatas
            infEvento.cobr = cobr

            retorno.infNFe = infEvento

            ' The whole file is read into a buffer sized from the stream length. The bytes are
            ' stored with the path so the original XML is kept with the record.
            Dim FS As New FileStream(arquivo, FileMode.Open, FileAccess.Read)
            Dim DADO_XML(FS.Length - 1) As Byte
            FS.Read(DADO_XML, 0, DADO_XML.Length)
            FS.Close()

            retorno.xml = DADO_XML
            retorno.caminho = arquivo

        Catch ex As Exception
            ' Unlike the other readers, this one rethrows the error as Excessao. GetListNFCe then
            ' catches it and stops scanning the remaining files.
            Throw New Excessao(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, ex)
        End Try

        Return retorno

    End Function

    ''' <summary>
    ''' Holds the printer settings loaded by CarregarImpressora. The import uses SerieCodigo, NFCe
    ''' and SAT to decide whether it may go ahead; the other fields keep branch, cash register,
    ''' account and transporter codes for later steps.
    ''' </summary>
    Public Class Impressora
        Public Codigo As Int32
        Public Empresa As Int32
        Public Filial As Int32
        Public FilialEntidade As Int32

        Public NFCe As Boolean
        Public SAT As Boolean

        Public SerieCodigo As Integer
        Public SerieNumero As String
        Public Caixa As String
        Public ContaCorrente As String
        Public Historico As String
        Public ContaContabil As String
        Public Vendedor As String
        Public Transportador As String


    End Class

End Class
