' Cancels a sales invoice record from start to finish. After permission and period checks, it
' cancels an authorized NF-e or a processed NFS-e through the tax web services. Then, inside one
' database transaction, it removes the receivables, GNRE, stock movements, cash and accounting
' entries tied to the launch, and marks the invoice and its order items as cancelled.
' Documento_Cancela_Nota_Faturamento lets another screen drive this by loading the launch into the
' form with Localizar and storing the reason before it calls Documento_Cancela. Documento_Cancela
' reads everything from form controls and shared fields such as Variaveis.Ds_Nome_Certificado and
' Variaveis.frm_Chamou, so the form must hold the launch before it runs, and it ends by reloading
' the launch.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports TalneTix.Bibliotecas
Imports TalneTix.Negocios
Imports TalneTix.Repositorio
Imports TalneTix.Utilitarios
Imports nMivorio_NFe
Imports jalneMex

Partial Public Class frm_Notas_Faturamento

    ''' <summary>Cancels the sales invoice Cod_Lancamento for another screen (the quote's linked invoice) with its reason.</summary>
    Friend Sub Documento_Cancela_Nota_Faturamento(ByVal Cod_Lancamento As String, ByVal Motivo As String)
        ' Localizar loads the launch chosen by Codigo_Pesquisado into the form controls that
        ' Documento_Cancela reads, so it must run before the cancellation. CLng throws on a
        ' non-numeric code, and that exception is not caught here.
        Codigo_Pesquisado = CLng(Cod_Lancamento)
        Call Localizar()
        ' The reason is stored after the record is loaded and before the cancel, so it is in place
        ' when Documento_Cancela runs.
        Ds_Motivo_Cancelamento = Motivo
        Call Documento_Cancela()
    End Sub

    ''' <summary>
    ''' Runs in stages and returns early at any failed check or declined prompt. The stages are:
    ''' validations, electronic cancellation of the NF-e or NFS-e, the document status check, the
    ''' reason for untransmitted notes, the local cancellation between Transacao_Iniciar and
    ''' Transacao_Finalizar, and the steps after commit. Electronic cancellations are sent before
    ''' the transaction opens, so a later rollback in the Catch block does not undo them.
    ''' </summary>
    Private Sub Documento_Cancela()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Dados."
            ' DoEvents processes pending window messages so each status text appears while the
            ' long steps run; it also lets other events of the form run in the meantime.
            Application.DoEvents()

            ' lbl_Cod holds the loaded launch code; when nothing is loaded it is not numeric and
            ' the method returns without any message.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            ' Status 99 marks an imported document, which is never cancelled here.
            If ed_Status.Text = 99 Then 'DOCUMENTO IMPORTADO

                MsgBox("ATENÇÃO! DOCUMENTO IMPORTADO - IMPOSSÍVEL CONTINUAR.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub

            End If

            ' A True result from the period check stops the cancellation; the check uses the
            ' document's own branch and issue date, not the session's branch.
            If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtEmissao.Text) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissão do Usuário Cancelar NF."
            Application.DoEvents()

            ' Reads the X_CANCELA_NF flag of the logged user; a false or zero value blocks the
            ' cancellation before anything is changed.
            If CBool(Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "X_CANCELA_NF", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)) = False Then

                MsgBox("Usuário sem Permissão de Cancelamento de Nota Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub

            End If

            ' Only informs the user that the launch already has an integration key; the
            ' cancellation continues.
            If Not IsDBNull(TbNotaFaturamento.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value) Then

                MsgBox("Atenção! Lançamento já Integrado." & vbCrLf &
                           "Chave Mivorio Tributário: " & TbNotaFaturamento.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value, MsgBoxStyle.Information, My.Application.Info.Title)
            End If

            ' The first three characters of the NF-e status text hold the status code, and only a
            ' status starting with "100" is cancelled at the tax authority. For example, a status
            ' starting with "101", or an empty status, skips this whole block.
            If Mid(ed_Status_NFE.Text, 1, 3) = "100" Then

                ' DefaultButton2 makes No the default answer, so pressing Enter does not cancel
                ' the NF-e.
                If MsgBox("A NF-e também será Cancelada sendo Impossível Desfazer o Processo! Confirma? " & ed_Documento.Text & "?", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Question,
                              My.Application.Info.Title) = MsgBoxResult.No Then

                    Exit Sub

                End If

                ' One NF-e component object serves the certificate choice, XML build, signing,
                ' validation, sending and storage below.
                Dim Nota_Fiscal_Eletronica As New nfe

                ' When the certificate central service is in use, no certificate name is asked for
                ' here. Otherwise an empty shared name is filled once from the user's choice and
                ' kept for later calls in the session, and an empty choice stops the cancellation.
                If CentralCertificadosServico.ObterUsoCentralCertificados() = False Then

                    If Trim(Variaveis.Ds_Nome_Certificado) = "" Then

                        Variaveis.Ds_Nome_Certificado = Nota_Fiscal_Eletronica.Busca_Nome_X509()
                        If Trim(Variaveis.Ds_Nome_Certificado) = "" Then Exit Sub

                    End If

                End If

                Cursor.Current = Cursors.WaitCursor

                ' frm_Chamou tells the NF-e routines which form called them; it is set again after
                ' the XML call so the steps that follow still see this form as the caller.
                Variaveis.frm_Chamou = Me.Name

                ' Builds the cancellation event XML for this launch and access key; the signed
                ' file is later read from NFe\Canceladas\<key>-ped-can.xml.
                Nota_Fiscal_Eletronica.XML_Cancelamento_Evento(lbl_Cod.Text, ed_NFE.Text, 1)

                Variaveis.frm_Chamou = Me.Name

                ' Pauses 200 ms between writing the event XML and signing it.
                System.Threading.Thread.Sleep(200)

                ' Assinar returns a non-empty string on success; an empty result restores the
                ' cursor and stops before anything is sent.
                If Nota_Fiscal_Eletronica.Assinar(ed_NFE.Text, "5", Variaveis.Ds_Nome_Certificado, "Canceladas") <> "" Then

                    ' The schema file name takes its version from the envEvento row of
                    ' SEL_NFE_LAYOUT, so a DS_VERSAO of "1.00" gives
                    ' NFe\Schemas\eventoCancNFe_v1.00.xsd. An invalid XML stops here, before
                    ' sending, with the wait cursor still set.
                    If Nota_Fiscal_Eletronica.ValidaXml _
                    (My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & ed_NFE.Text & "-ped-can.xml",
                     My.Application.Info.DirectoryPath & "\NFe\Schemas\eventoCancNFe_v" & Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "DS_VERSAO", "SEL_NFE_LAYOUT", "DS_LAYOUT = 'envEvento'", "", "", False) & ".xsd") = False Then

                        Exit Sub

                    End If

                    ' Types "1" and "5" use the regular event reception address; any other type
                    ' value is passed to WS_Endereco_SCAN to pick the contingency address.
                    If txt_Tipo_NFe.Text = "1" Or txt_Tipo_NFe.Text = "5" Then

                        Nota_Fiscal_Eletronica.WS_Cancelamento_NFE_Evento _
                            (Variaveis.Ds_Nome_Certificado, Nota_Fiscal_Eletronica.WS_Endereco("RecepcaoEvento"), ed_NFE.Text, 1)

                    Else

                        Nota_Fiscal_Eletronica.WS_Cancelamento_NFE_Evento _
                            (Variaveis.Ds_Nome_Certificado, Nota_Fiscal_Eletronica.WS_Endereco_SCAN(txt_Tipo_NFe.Text, "RecepcaoEvento"), ed_NFE.Text, 1)

                    End If

                Else

                    Cursor.Current = Cursors.Default
                    Exit Sub

                End If
                ' Only for types "1" and "5", and only when the version label on the main form
                ' ends in "3.10" or "4.00", the protocol is queried again with
                ' X_Recepcao_NFE_Eventos.
                If txt_Tipo_NFe.Text = "1" Or txt_Tipo_NFe.Text = "5" Then
                    ' Takes the last four characters of the status bar label, so a label ending in
                    ' "4.00" yields "4.00".
                    Dim lstVersao As String = Strings.Right(frm_Principal.st_Versao_NFE.Text, 4)

                    If lstVersao = "3.10" _
                       OrElse lstVersao = "4.00" Then

                        Nota_Fiscal_Eletronica.WsConsultaRetornoEnvioNfe _
                            (Variaveis.Ds_Nome_Certificado, Nota_Fiscal_Eletronica.WS_Endereco("NfeConsultaProtocolo"), ed_NFE.Text, 1, X_Recepcao_NFE_Eventos)

                    End If
                End If
                Cursor.Current = Cursors.Default

                ' Reloads the launch so ed_Status_NFE shows the status stored after the service
                ' calls.
                Codigo_Pesquisado = lbl_Cod.Text
                Localizar()

                ' Unless the reloaded status starts with 101, the method stops and leaves the
                ' local record, receivables and stock untouched; the local cancellation only
                ' follows an NF-e whose status became 101.
                If Mid(ed_Status_NFE.Text, 1, 3) <> 101 Then Exit Sub

                If MsgBox("Enviar Email com o Protocolo de Cancelamento para o Destinatário? " & ed_Documento.Text & "?", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Question,
                              My.Application.Info.Title) = MsgBoxResult.Yes Then

                    'APAGAR AS NFES GERADAS
                    If File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Danfe_" & Variaveis.Sessao_ID & ".pdf") Then

                        ' The PDF files are named only by Sessao_ID, not by document, so this
                        ' session's earlier DANFE, DACTE and boleto files are removed before the
                        ' email form opens; a missing file is skipped by the File.Exists checks.
                        File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Danfe_" & Variaveis.Sessao_ID & ".pdf")

                    End If

                    If File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\Boleto_" & Variaveis.Sessao_ID & ".pdf") Then

                        File.Delete(My.Application.Info.DirectoryPath & "\Arquivos\Boleto_" & Variaveis.Sessao_ID & ".pdf")

                    End If

                    If File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Dacte_" & Variaveis.Sessao_ID & ".pdf") Then

                        File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Dacte_" & Variaveis.Sessao_ID & ".pdf")

                    End If

                    If File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Boleto_" & Variaveis.Sessao_ID & ".pdf") Then

                        File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Boleto_" & Variaveis.Sessao_ID & ".pdf")

                    End If

                    ' The "_Cancelamento" suffix on frm_Chamou marks the call as coming from the
                    ' cancellation, both for frm_Email and for Armazena_XML_WCF below.
                    Variaveis.frm_Chamou = Me.Name & "_Cancelamento"

                    Centra_Pesquisa_Sem_Maximizar(frm_Email)

                End If

                'Armazena XML NFE

                If X_Armazena_XML = "True" Then

                    ' X_Armazena_XML is compared as the text "True"; when it matches, the
                    ' cancellation XML is passed to Armazena_XML_WCF with option 3, the access
                    ' key, the customer code and the launch.
                    Dim opcao_nota As Int64 = 3

                    Variaveis.frm_Chamou = Me.Name & "_Cancelamento"

                    Armazena_XML_WCF(opcao_nota, ed_NFE.Text, txt_Cliente.Text, lbl_Cod.Text, Nothing)

                End If

                ' Saves the signed cancellation XML file into the database for this launch,
                ' whether or not the email was sent.
                Nota_Fiscal_Eletronica.Grava_XML_Cancelamento_Database(lbl_Cod.Text, ed_NFE.Text, My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & ed_NFE.Text & "-ped-can.xml", 1)

                ' Reads the justification back from the signed file so the stored reason matches
                ' the one sent. Single quotes are doubled for the SQL literal, so O'Neil is
                ' written as O''Neil.
                If File.Exists(My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & ed_NFE.Text & "-ped-can.xml") Then

                    Dim xMotivo As String

                    Dim reader As New XmlTextReader(My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & ed_NFE.Text & "-ped-can.xml")
                    ' With XmlResolver set to Nothing, the reader does not resolve external
                    ' references while reading the file.
                    reader.XmlResolver = Nothing

                    ' ReadElementString moves the reader past the xJust element, so the loop runs
                    ' on to the end of the file, and each xJust found rewrites the reason.
                    Do While reader.Read()

                        If reader.Name = "xJust" Then

                            xMotivo = reader.ReadElementString("xJust")

                            frm_Principal.st_Status.Text = "Aguarde... Gravando Motivo do Cancelamento ."
                            Application.DoEvents()

                            cnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_MOTIVO_CANCELAMENTO = '" & Replace(xMotivo, "'", "''") & "' WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                            ' GravarMD5 is called after each update of TBL_NOTAS_FATURAMENTO in
                            ' this method, with the same launch filter.
                            GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

                        End If

                    Loop
                End If

            End If

            ' An empty NF-e key together with a protocol number marks a service invoice (NFS-e),
            ' which is handled in this block.
            If Trim(ed_NFE.Text) = "" And Trim(ed_NrProtocoloNFE.Text) <> "" Then

                ' lbl_RPS is tested through its ToString form, which for a Label includes its
                ' text; only a lot reported as processed successfully is cancelled through the
                ' city service.
                If lbl_RPS.ToString.IndexOf("LOTE NFS-e PROCESSADO COM SUCESSO") >= 0 Then

                    frm_Principal.st_Status.Text = "Aguarde... Verificando Situação da NFS-e."
                    Application.DoEvents()

                    ' Skips the whole NFS-e block when X_CANCELAMENTO_NFSE is already set for the
                    ' launch.
                    If CBool(Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "X_CANCELAMENTO_NFSE", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)) = False Then

                        ' Systems in the first list are cancelled through their web service.
                        ' Systems in the second list only show a message asking the user to cancel
                        ' on the NFS-e site, after which the method goes on with the local
                        ' cancellation. Any other value skips the NFS-e step.
                        Select Case Ds_Software_NFSE

                            Case "ABASE",
                                 "BOA-NOTA",
                                 "CONSIST e.ISS",
                                 "DBSELLER",
                                 "DSFNET",
                                 "DUETO",
                                 "E-TRANSPARENCIA",
                                 "FLY-NOTA",
                                 "GINFES",
                                 "INFISC",
                                 "ISSINTEL",
                                 "NOTA LEGAL",
                                 "IPM WS"

                                ' mbAutorizado stays True unless the system is one that can be
                                ' configured for cancellation on the site only.
                                Dim mbAutorizado As Boolean = True

                                Select Case Ds_Software_NFSE

                                    Case "CONSIST e.ISS",
                                         "DBSELLER",
                                         "DUETO",
                                         "E-TRANSPARENCIA",
                                         "FLY-NOTA",
                                         "INFISC",
                                         "NOTA LEGAL"

                                        ' With X_Cancela_NFSE_Somente_Site set, these systems are
                                        ' not called and the user is told to cancel on the site.
                                        ' If the cancellation goes on, the launch is later marked,
                                        ' inside the transaction, with NFS-e status 5 and
                                        ' X_CANCELAMENTO_NFSE = 1.
                                        If X_Cancela_NFSE_Somente_Site = True Then

                                            mbAutorizado = False

                                            MsgBox("A Nota Fiscal de Serviços Eletrônica também deve ser Cancelada via Internet Explorer!" & vbCrLf &
                                                       "Abra seu Navegador Web e Acesse o Ambiente de Visualização da NFS-e para efetuar o seu Cancelamento.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                        End If

                                End Select

                                If mbAutorizado = True Then

                                    If MsgBox("A NFS-e também será Cancelada sendo Impossível Desfazer o Processo! Confirma? " & ed_Documento.Text & "?", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Question,
                                              My.Application.Info.Title) = MsgBoxResult.No Then

                                        Exit Sub

                                    End If

                                    If Trim(Ds_Software_NFSE) = "" Then

                                        MsgBox("Software Validador da NFS-e não Configurado!" & vbCrLf &
                                                   "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                        Exit Sub

                                    End If

                                    ' Builds the connection context for the NFS-e component from
                                    ' the main form's session data, database connections, status
                                    ' bar, menus and proxy.
                                    Dim Conexao_Local As New jalneMex.Conexao

                                    Conexao_Local.Ds_Usuario = frm_Principal.st_Usuario.Text
                                    Conexao_Local.Ds_Periodo = frm_Principal.st_Periodo.Text
                                    Conexao_Local.Ds_UF = frm_Principal.st_UF.Text
                                    Conexao_Local.st_Status_Principal = frm_Principal.st_Status
                                    Conexao_Local.Tag_Exportacao = ""
                                    Conexao_Local.frm_Pai_Principal = frm_Principal
                                    Conexao_Local.CnBanco_Principal = cnBanco
                                    Conexao_Local.CnBanco_Log_Principal = cnBanco_Log
                                    Conexao_Local.X_Database_Log_Principal = X_Database_Log
                                    Conexao_Local.Codigo_Empresa_Principal = Codigo_Empresa
                                    Conexao_Local.Codigo_Filial_Principal = Codigo_Filial
                                    Conexao_Local.Codigo_Usuario_Principal = Codigo_Usuario
                                    Conexao_Local.ErrorProvider_Principal = frm_Principal.ErrorProvider
                                    Conexao_Local.img_Menus_Principal = frm_Principal.img_Menus
                                    Conexao_Local.sta_Menu_Principal = frm_Principal.sta_Menu
                                    Conexao_Local.Proxy_Principal = Get_Proxy()

                                    ' The component receives the document number and launch code
                                    ' before any of its calls.
                                    Dim Nota_Fiscal_Servico As New jalneMex.nfse(Conexao_Local)

                                    Nota_Fiscal_Servico.Nr_Documento = ed_Documento.Text
                                    Nota_Fiscal_Servico.Cod_Lancamento = lbl_Cod.Text

                                    ' Same rule as for the NF-e: an empty shared certificate name
                                    ' is filled from the user's choice, and an empty choice stops
                                    ' the cancellation.
                                    If Trim(Variaveis.Ds_Nome_Certificado) = "" Then

                                        Variaveis.Ds_Nome_Certificado = Nota_Fiscal_Servico.Busca_Nome_X509()

                                        If Trim(Variaveis.Ds_Nome_Certificado) = "" Then Exit Sub

                                    End If

                                    Nota_Fiscal_Servico.Ds_Nome_Certificado = Variaveis.Ds_Nome_Certificado

                                    'SELECIONAR AMBIENTE PRODUÇÃO OU HOMOLOGAÇÃO
                                    Nota_Fiscal_Servico.Ambiente_NFSE()

                                    frm_Principal.st_Status.Text = "Aguarde... Buscando Schema NFS-e."
                                    Application.DoEvents()

                                    Dim Endereco_WEB As String = ""
                                    Dim st_Grupo As String = ""
                                    Dim st_Diretorio_Schema As String = ""

                                    ' After this call, st_Grupo is used as the XSD file name and
                                    ' Endereco_WEB as the service address; a False result stops
                                    ' the cancellation.
                                    If Nota_Fiscal_Servico.WebService("CancelarNfse", _
                                                                      st_Grupo, _
                                                                      Endereco_WEB, _
                                                                      True) = False Then Exit Sub

                                    ' CONSIST e.ISS and IPM WS use no schema, so only the other
                                    ' systems require st_Grupo.
                                    If Ds_Software_NFSE <> "CONSIST e.ISS" _
                                    And Ds_Software_NFSE <> "IPM WS" Then

                                        If Trim(st_Grupo) = "" Then

                                            MsgBox("Arquivo de Schema XSD não Configurado para Envio de NFS-e.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                            Exit Sub

                                        End If

                                    End If

                                    ' Maps the system name to its folder under NFSe\Schemas; a
                                    ' system without a case keeps an empty folder.
                                    Select Case Ds_Software_NFSE
                                        Case "ABASE"
                                            st_Diretorio_Schema = "ABASE"
                                        Case "AGILI"
                                            st_Diretorio_Schema = "Agili"
                                        Case "BOA-NOTA"
                                            st_Diretorio_Schema = "BoaNota"
                                        Case "DBSELLER"
                                            st_Diretorio_Schema = "DBSELLER"
                                        Case "DUETO"
                                            st_Diretorio_Schema = "DUETO"
                                        Case "DSFNET"
                                            st_Diretorio_Schema = "DSFNET"
                                        Case "E-TRANSPARENCIA"
                                            st_Diretorio_Schema = "E-TRANSPARENCIA"
                                        Case "FINTELISS"
                                            st_Diretorio_Schema = "FIntelISS"
                                        Case "FLY-NOTA"
                                            st_Diretorio_Schema = "FlyNota"
                                        Case "GINFES"
                                            st_Diretorio_Schema = "Ginfes"
                                        Case "INFISC"
                                            st_Diretorio_Schema = "INFISC"
                                        Case "ISSINTEL"
                                            st_Diretorio_Schema = "IssIntel"
                                        Case "ISSNET"
                                            st_Diretorio_Schema = "IssNet"
                                        Case "NOTACONTROL"
                                            st_Diretorio_Schema = "NotaControl"
                                        Case "NOTA LEGAL"
                                            st_Diretorio_Schema = "NotaLegal"
                                        Case "SIMPLISS"
                                            st_Diretorio_Schema = "SIMPLISS"
                                        Case "WEBISS"
                                            st_Diretorio_Schema = "WebIss"
                                        Case Else
                                    End Select

                                    Select Case Ds_Software_NFSE

                                        Case "CONSIST e.ISS",
                                             "IPM WS"

                                        Case Else

                                            ' For example, GINFES with an st_Grupo of "X" is
                                            ' checked at NFSe\Schemas\Ginfes\X.xsd.
                                            If File.Exists(My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & st_Diretorio_Schema & "\" & st_Grupo & ".xsd") = False Then

                                                MsgBox("Arquivo de Schema XSD não Existe para Envio de NFS-e.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                                Exit Sub

                                            End If

                                    End Select


                                    ' The "NÃO CONFIGURADO" and empty cases stop with a
                                    ' configuration message; any other system builds, validates,
                                    ' stores and sends the cancellation.
                                    Select Case Ds_Software_NFSE
                                        Case "NÃO CONFIGURADO",
                                             ""

                                            If Ds_Software_NFSE = "NÃO CONFIGURADO" Then

                                                MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                            Else

                                                MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                            End If

                                            Exit Sub

                                        Case Else

                                            frm_Principal.st_Status.Text = "Aguarde... Buscando CNPJ Empresa."
                                            Application.DoEvents()

                                            ' The CNPJ is looked up for the session's branch
                                            ' (Codigo_Filial) and stripped of punctuation, so
                                            ' AA.BBB.CCC/DDDD-EE becomes AABBBCCCDDDDEE. This
                                            ' value names the XML file and is passed to the
                                            ' service.
                                            Dim st_CNPJ As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "NR_CPFCNPJ", "SEL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial, "", "", False)

                                            st_CNPJ = Replace(st_CNPJ, ".", "")
                                            st_CNPJ = Replace(st_CNPJ, "/", "")
                                            st_CNPJ = Replace(st_CNPJ, "-", "")

                                            Nota_Fiscal_Servico.XML_Cancelar_RPS(lbl_Cod.Text, ed_Documento.Text, Ds_Software_NFSE, st_CNPJ)

                                            ' Schema validation is skipped for CONSIST e.ISS,
                                            ' DUETO, E-TRANSPARENCIA, INFISC and IPM WS; for the
                                            ' other systems an invalid file stops before the
                                            ' service is called.
                                            Select Case Ds_Software_NFSE

                                                Case "CONSIST e.ISS",
                                                     "DUETO",
                                                     "E-TRANSPARENCIA",
                                                     "INFISC",
                                                     "IPM WS"

                                                Case Else

                                                    If Not Nota_Fiscal_Servico.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\Canceladas\rps_" & st_CNPJ & "_" & ed_Documento.Text & "_.xml",
                                                                                         My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & st_Diretorio_Schema & "\" & st_Grupo & ".xsd",
                                                                                         Ds_Software_NFSE, 0) Then

                                                        Exit Sub
                                                    End If
                                            End Select

                                            'GRAVAR XML DO CANCELAMENTO
                                            Nota_Fiscal_Servico.Grava_XML_DataBase(lbl_Cod.Text, ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Canceladas\rps_" & st_CNPJ & "_" & ed_Documento.Text & "_.xml")

                                            ' The XML is stored in the database before the service
                                            ' call, so it is kept even when the call fails.
                                            Nota_Fiscal_Servico.WS_Cancela(Variaveis.Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, Endereco_WEB, st_CNPJ, 0)

                                    End Select

                                    ' The flag is read again after the call; if the launch is
                                    ' still not marked as NFS-e cancelled, the method stops and
                                    ' the local record stays active.
                                    If Not CBool(Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "X_CANCELAMENTO_NFSE", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)) Then

                                        Exit Sub

                                    End If

                                End If

                            ' These systems have no automatic cancellation here; after the
                            ' message, the local cancellation proceeds without setting any NFS-e
                            ' flags.
                            Case "AGILI",
                                 "EQUIPLANO",
                                 "FINTELISS",
                                 "GEFISCO",
                                 "GOVBR",
                                 "IPM",
                                 "ISSNET",
                                 "MODERNA",
                                 "NOTACONTROL",
                                 "NOTACONTROL-ABRASF",
                                 "PRÓPRIO DO MUNICÍPIO",
                                 "PUBLICA",
                                 "SIGISS",
                                 "SIMPLISS",
                                 "WEBISS"

                                MsgBox("A Nota Fiscal de Serviços Eletrônica também deve ser Cancelada via Internet Explorer!" & vbCrLf &
                                           "Abra seu Navegador Web e Acesse o Ambiente de Visualização da NFS-e para efetuar o seu Cancelamento.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        End Select

                    End If

                End If

            End If

            ' Documento_Status must return 2 for the local cancellation to run. This check comes
            ' after the electronic cancellations above, which have already been sent when it runs.
            If Documento_Status() <> 2 Then

                MsgBox("O STATUS DO DOCUMENTO NÃO PERMITE O CANCELAMENTO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub

            End If

            ' Neither an NF-e status nor a protocol means the note was never transmitted, so only
            ' a local confirmation and, when required, a typed reason are needed.
            If Trim(ed_Status_NFE.Text) = "" And Trim(ed_NrProtocoloNFE.Text) = "" Then

                If MsgBox("Confirma CANCELAR a Nota Fiscal Nr.: " & ed_Documento.Text & "?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then

                    Exit Sub

                End If

                If X_Solicita_MSG_Cancelamento = True Then

                    ' frm_Nome tells the reasons form which form opened it; after that form
                    ' closes, Ds_Motivo_Cancelamento is checked.
                    frm_Nome = Me.Name

                    Centra_Pesquisa_Sem_Maximizar(frm_PesqNFe_Motivos_Cancelamento)

                    ' A reason shorter than 15 characters stops the cancellation. "Erro no valor"
                    ' has 13 characters and is refused, and an unset reason has length 0.
                    If Len(Ds_Motivo_Cancelamento) < 15 Then

                        MsgBox("O Motivo Deve Conter no Mínimo 15 Caracteres!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub

                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Gravando Motivo do Cancelamento ."
                    Application.DoEvents()

                    cnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_MOTIVO_CANCELAMENTO = '" & Replace(Ds_Motivo_Cancelamento, "'", "''") & "' WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

                End If


            End If

            ' Updates the series numbering status with the first three characters of the NF-e
            ' status. This runs before the transaction opens, so a later rollback does not undo
            ' it.
            Atualiza_Status_Lancamento_Serie(txt_SerieNF.Text, ed_Documento.Text, Mid(ed_Status_NFE.Text, 1, 3), Codigo_Empresa, ed_Filial.Text)

            ' From here to Transacao_Finalizar, all database changes share one transaction, and
            ' each early exit in between calls Transacao_Cancelar first.
            If Transacao_Iniciar(Me) = False Then Exit Sub

            If Trim(ed_NFE.Text) = "" And Trim(ed_NrProtocoloNFE.Text) <> "" Then

                Select Case Ds_Software_NFSE

                    Case "CONSIST e.ISS",
                         "DBSELLER",
                         "DUETO",
                         "E-TRANSPARENCIA",
                         "FLY-NOTA",
                         "INFISC",
                         "NOTA LEGAL"

                        ' Same system list and flag as above: for site-only cancellation, the
                        ' launch is recorded here as NFS-e status 5 with the current date, because
                        ' no service call set it.
                        If X_Cancela_NFSE_Somente_Site = True Then

                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Dados Cancelamento NFS-e."
                            Application.DoEvents()

                            cnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET CD_STATUS_NFSE = 5, X_CANCELAMENTO_NFSE = 1, DT_CANCELAMENTO_NFSE = GETDATE() WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                            GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

                        End If

                End Select

            End If

            ' CursorLocation 3 is ADO's client-side cursor, which supplies the RecordCount values
            ' tested below.
            Dim TbLancamentosCRtorECR As New ADODB.Recordset
            Dim st_SQL As String = ""

            With TbLancamentosCRtorECR

                .ActiveConnection = cnBanco
                .CursorLocation = 3

            End With

            frm_Principal.st_Status.Text = "Aguarde... Verificando Títulos a Receber."
            Application.DoEvents()

            ' Finds the receivable titles generated by this note.
            st_SQL = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_NOTA_FATURAMENTO = " & lbl_Cod.Text & ")"

            Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbLancamentosCRtorECR, st_SQL)
            st_SQL = String.Empty

            ' Title checks and deletions happen only when the note has receivables.
            If TbLancamentosCRtorECR.RecordCount > 0 Then

                frm_Principal.st_Status.Text = "Aguarde... Verificando Baixa Títulos a Receber."
                Application.DoEvents()

                Dim TbLancamentosCRtorECRBaixas As New ADODB.Recordset

                With TbLancamentosCRtorECRBaixas

                    .ActiveConnection = cnBanco
                    .CursorLocation = 3

                End With

                ' Fields reads the current row, which right after opening is the first title. The
                ' settlement lookup and the child deletions below use that title's code, while the
                ' DELETE of titles removes every title of the note.
                st_SQL = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE (CD_LANCAMENTO = " & TbLancamentosCRtorECR.Fields("CD_LANCAMENTO").Value & ")"

                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbLancamentosCRtorECRBaixas, st_SQL)
                st_SQL = String.Empty

                ' With no settlement, the title's agenda entries, receipts, installments and
                ' installment history are deleted before the title rows themselves.
                If TbLancamentosCRtorECRBaixas.RecordCount = 0 Then

                    Deleta_RegTabela("TBL_AGENDA_COMPROMISSOS", "CD_LANCAMENTO_CR", TbLancamentosCRtorECR.Fields("CD_LANCAMENTO").Value)
                    Deleta_RegTabela("TBL_FINANCEIRO_RECIBO", "CD_LANCAMENTO_CR", TbLancamentosCRtorECR.Fields("CD_LANCAMENTO").Value)
                    Deleta_RegTabela("TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO", TbLancamentosCRtorECR.Fields("CD_LANCAMENTO").Value)
                    Deleta_RegTabela("TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS_HISTORICO", "CD_LANCAMENTO", TbLancamentosCRtorECR.Fields("CD_LANCAMENTO").Value)

                    cnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_NOTA_FATURAMENTO = " & lbl_Cod.Text & ")")

                End If

                ' A settled title rolls back the transaction and stops, and the user must undo the
                ' settlement first; in that case the deletions above were skipped.
                If TbLancamentosCRtorECRBaixas.RecordCount > 0 Then

                    Transacao_Cancelar(Me)
                    MsgBox("Atenção! Titulo já baixado pelo Financeiro! Para Cancelar Cancele a Baixa do Titulo.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    frm_Principal.st_Status.Text = "Titulo Já Baixado pelo Financeiro."
                    Application.DoEvents()

                    Exit Sub

                End If

                TbLancamentosCRtorECRBaixas.Close()

                TbLancamentosCRtorECRBaixas = Nothing

            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Código GNRE."
            Application.DoEvents()

            Dim st_CD_GNRE As String

            'BUSCAR CÓDIGO DA GNRE
            st_CD_GNRE = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "CD_GNRE", "TBL_NOTAS_FATURAMENTO_GNRE", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)

            ' A numeric CD_GNRE means the note has a GNRE. Its receivables are checked and removed
            ' with the same first-row rule as the note's own titles, and the GNRE row is then
            ' deleted.
            If IsNumeric(st_CD_GNRE) Then

                frm_Principal.st_Status.Text = "Aguarde... Verificando Financeiro GNRE."
                Application.DoEvents()

                ' The receivables recordset is reused for the GNRE query, so it is closed first if
                ' it is still open.
                If TbLancamentosCRtorECR.State = ADODB.ObjectStateEnum.adStateOpen Then

                    TbLancamentosCRtorECR.Close()

                End If

                st_SQL = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_GNRE = " & st_CD_GNRE & ")"

                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbLancamentosCRtorECR, st_SQL)
                st_SQL = String.Empty

                If TbLancamentosCRtorECR.RecordCount > 0 Then

                    Dim TbLancamentosCRtorECRBaixas As New ADODB.Recordset

                    With TbLancamentosCRtorECRBaixas

                        .ActiveConnection = cnBanco
                        .CursorLocation = 3

                    End With

                    st_SQL = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE (CD_LANCAMENTO = " & TbLancamentosCRtorECR.Fields("CD_LANCAMENTO").Value & ")"

                    Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbLancamentosCRtorECRBaixas, st_SQL)
                    st_SQL = String.Empty

                    If TbLancamentosCRtorECRBaixas.RecordCount = 0 Then

                        frm_Principal.st_Status.Text = "Aguarde... Excluindo Financeiro GNRE."
                        Application.DoEvents()

                        Deleta_RegTabela("TBL_AGENDA_COMPROMISSOS", "CD_LANCAMENTO_CR", TbLancamentosCRtorECR.Fields("CD_LANCAMENTO").Value)
                        Deleta_RegTabela("TBL_FINANCEIRO_RECIBO", "CD_LANCAMENTO_CR", TbLancamentosCRtorECR.Fields("CD_LANCAMENTO").Value)
                        Deleta_RegTabela("TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO", TbLancamentosCRtorECR.Fields("CD_LANCAMENTO").Value)

                        ' Deletes every title with this CD_GNRE; settlements were checked only for
                        ' the first one.
                        cnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_GNRE = " & st_CD_GNRE & ")")

                    End If

                    If TbLancamentosCRtorECRBaixas.RecordCount > 0 Then

                        Transacao_Cancelar(Me)
                        MsgBox("Atenção! Titulo já baixado pelo Financeiro da GNRE! Para Cancelar Cancele a Baixa do Titulo da GNRE.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        frm_Principal.st_Status.Text = "Titulo Já Baixado pelo Financeiro."
                        Application.DoEvents()

                        Exit Sub

                    End If

                    TbLancamentosCRtorECRBaixas.Close()

                    TbLancamentosCRtorECRBaixas = Nothing

                End If

                frm_Principal.st_Status.Text = "Aguarde... Excluindo GNRE."
                Application.DoEvents()

                cnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_GNRE WHERE (CD_GNRE = " & st_CD_GNRE & ")")

            End If

            ' Closes the recordset, whether it holds the note's titles or the GNRE titles.
            TbLancamentosCRtorECR.Close()

            TbLancamentosCRtorECR = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Verificando Documento."
            Application.DoEvents()

            ' NR_DOCUMENTO is read from the database rather than from the form.
            Dim TbDocumento As New ADODB.Recordset

            With TbDocumento

                .ActiveConnection = cnBanco
                .CursorLocation = 3

            End With

            st_SQL = "SELECT NR_DOCUMENTO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")"

            Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbDocumento, st_SQL)
            st_SQL = String.Empty

            ' A note with a document number above zero gets a row in TBL_NOTAS_CANCELADAS with
            ' origin 1, the customer as entity and the current user; a note numbered zero gets
            ' none.
            If TbDocumento.Fields("NR_DOCUMENTO").Value > 0 Then

                cnBanco.Execute _
                    ("INSERT INTO DBO.TBL_NOTAS_CANCELADAS " &
                               "(CD_ORIGEM, CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_USUARIO, " &
                               "            NR_DOCUMENTO, DT_EMISSAO) " &
                        "SELECT                                1,         CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE,  " & Codigo_Usuario & ", " &
                               "NR_DOCUMENTO, DT_EMISSAO " &
                        "FROM DBO.TBL_NOTAS_FATURAMENTO " &
                        "WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

            End If

            TbDocumento.Close()

            TbDocumento = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Cancelando Documento."
            Application.DoEvents()

            ' Sets CD_STATUS to 4, updates the linked pre-sale to STATUS_CANCELADO, and records
            ' the row through GravarMD5.
            cnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET CD_STATUS = 4 WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

            Atualizar_Status_Pre_Venda(STATUS_CANCELADO)

            GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

            frm_Principal.st_Status.Text = "Aguarde... Cancelando Estoque."
            Application.DoEvents()

            Dim TbItensFaturamento As New ADODB.Recordset

            With TbItensFaturamento

                .ActiveConnection = cnBanco
                .CursorLocation = 3

            End With

            ' Lists every item of the note with its warehouse, lot, material, branch, company and
            ' issue date for the stock reversal.
            st_SQL = "SELECT DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO, " &
                            "DBO.TBL_NOTAS_FATURAMENTO_ITENS.CD_ID, " &
                            "DBO.TBL_NOTAS_FATURAMENTO_ITENS.CD_ALMOXARIFADO, " &
                            "DBO.TBL_NOTAS_FATURAMENTO_ITENS.CD_LOTE, " &
                            "DBO.TBL_NOTAS_FATURAMENTO.DT_EMISSAO, " &
                            "DBO.TBL_NOTAS_FATURAMENTO.CD_FILIAL, " &
                            "DBO.TBL_NOTAS_FATURAMENTO.CD_EMPRESA, " &
                            "DBO.TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL " &
                     "FROM DBO.TBL_NOTAS_FATURAMENTO INNER JOIN " &
                          "DBO.TBL_NOTAS_FATURAMENTO_ITENS ON " &
                          "DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = DBO.TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO " &
                     "WHERE(DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = " & lbl_Cod.Text & ")"

            Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbItensFaturamento, st_SQL)
            st_SQL = String.Empty


            If TbItensFaturamento.RecordCount > 0 Then

                Do While Not TbItensFaturamento.EOF

                    ' For each item, PROCEDURE_CALCULA_ESTOQUE receives the company, origin 41,
                    ' the launch, the item id, the issue date as yyMMdd text, the branch and the
                    ' material. It runs before the kardex rows of this launch are deleted.
                    cnBanco.Execute _
                            ("PROCEDURE_CALCULA_ESTOQUE " &
                              TbItensFaturamento.Fields("CD_EMPRESA").Value & ", 41," &
                              TbItensFaturamento.Fields("CD_LANCAMENTO").Value & ", " &
                              TbItensFaturamento.Fields("CD_ID").Value & ", '" &
                              Format(TbItensFaturamento.Fields("DT_EMISSAO").Value, "yyMMdd") & "', " &
                              TbItensFaturamento.Fields("CD_FILIAL").Value & ", " &
                              TbItensFaturamento.Fields("CD_MATERIAL").Value)

                    ' These deletes filter by launch, not by item, so the first pass removes all
                    ' origin 41 rows of the launch and later passes find none.
                    cnBanco.Execute _
                                (
                                    "DELETE FROM  " & vbTab &
                                    "DBO.TBL_MATERIAIS_KARDEX_CUSTO  " &
                                    vbTab & vbTab & vbTab & "  " &
                                    "WHERE (CD_ORIGEM = 41) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")"
                                )

                    cnBanco.Execute _
                                (
                                    "DELETE FROM  " & vbTab &
                                    "DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  " &
                                    vbTab & vbTab & vbTab & "  " &
                                    "WHERE (CD_ORIGEM = 41) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")"
                                )

                    cnBanco.Execute _
                                (
                                    "DELETE FROM  " & vbTab &
                                    "DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES  " &
                                    vbTab & "  " &
                                    "WHERE (CD_ORIGEM = 41) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")"
                                )

                    cnBanco.Execute _
                                (
                                   "DELETE FROM  " & vbTab &
                                   "DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO " &
                                   "WHERE (CD_ORIGEM = 41) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")"
                                )

                    ' Lot and warehouse balances are recalculated after the kardex rows are
                    ' deleted; IsNumeric is False for a null lot or warehouse, which skips the
                    ' call.
                    If IsNumeric(TbItensFaturamento.Fields("CD_LOTE").Value) Then

                        cnBanco.Execute("SP_CALCULA_ESTOQUE_LOTES " & TbItensFaturamento.Fields("CD_LOTE").Value & ", " & TbItensFaturamento.Fields("CD_MATERIAL").Value)

                    End If

                    If IsNumeric(TbItensFaturamento.Fields("CD_ALMOXARIFADO").Value) Then

                        cnBanco.Execute("SP_CALCULA_ESTOQUE_ALMOXARIFADO " & TbItensFaturamento.Fields("CD_ALMOXARIFADO").Value & ", " & TbItensFaturamento.Fields("CD_MATERIAL").Value)

                    End If

                    TbItensFaturamento.MoveNext()

                Loop

            End If

            TbItensFaturamento.Close()

            TbItensFaturamento = Nothing

            ' Runs only when service stock control is on: the same reversal with origin 49,
            ' passing the service code where items pass the material code, and with no lot or
            ' warehouse steps.
            If X_Controlar_Estoque_Servicos Then


                frm_Principal.st_Status.Text = "Aguarde... Cancelando Estoque Serviços."
                Application.DoEvents()

                Dim TbItensFaturamentoServicos As New ADODB.Recordset

                With TbItensFaturamentoServicos

                    .ActiveConnection = cnBanco
                    .CursorLocation = 3

                End With

                st_SQL = "SELECT DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO, " &
                                "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.CD_ID, " &
                                "DBO.TBL_NOTAS_FATURAMENTO.DT_EMISSAO, " &
                                "DBO.TBL_NOTAS_FATURAMENTO.CD_FILIAL, " &
                                "DBO.TBL_NOTAS_FATURAMENTO.CD_EMPRESA, " &
                                "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.CD_SERVICO " &
                         "FROM DBO.TBL_NOTAS_FATURAMENTO INNER JOIN " &
                              "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS ON " &
                              "DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.CD_LANCAMENTO " &
                         "WHERE(DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = " & lbl_Cod.Text & ")"

                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbItensFaturamentoServicos, st_SQL)
                st_SQL = String.Empty

                If TbItensFaturamentoServicos.RecordCount > 0 Then

                    Do While Not TbItensFaturamentoServicos.EOF

                        cnBanco.Execute _
                                ("PROCEDURE_CALCULA_ESTOQUE " &
                                  TbItensFaturamentoServicos.Fields("CD_EMPRESA").Value & ", 49," &
                                  TbItensFaturamentoServicos.Fields("CD_LANCAMENTO").Value & ", " &
                                  TbItensFaturamentoServicos.Fields("CD_ID").Value & ", '" &
                                  Format(TbItensFaturamentoServicos.Fields("DT_EMISSAO").Value, "yyMMdd") & "', " &
                                  TbItensFaturamentoServicos.Fields("CD_FILIAL").Value & ", " &
                                  TbItensFaturamentoServicos.Fields("CD_SERVICO").Value)

                        cnBanco.Execute _
                                    (
                                        "DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO  " &
                                        " " &
                                        "WHERE (CD_ORIGEM = 49) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")"
                                    )

                        cnBanco.Execute _
                                    (
                                        "DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE" &
                                        " WHERE (CD_ORIGEM = 49) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")"
                                    )

                        TbItensFaturamentoServicos.MoveNext()

                    Loop

                End If

                TbItensFaturamentoServicos.Close()

                TbItensFaturamentoServicos = Nothing

            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lançamento Caixa."
            Application.DoEvents()

            Dim TbTemRelacionamentoCaixa As New ADODB.Recordset

            With TbTemRelacionamentoCaixa

                .ActiveConnection = cnBanco
                .CursorLocation = 3

            End With

            ' For each cash entry tied to the note, its accounting entries of origin 3 are deleted
            ' first and then the entry itself.
            st_SQL = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE (CD_NOTA_FATURAMENTO = " & lbl_Cod.Text & ")"

            Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbTemRelacionamentoCaixa, st_SQL)
            st_SQL = String.Empty

            If TbTemRelacionamentoCaixa.RecordCount > 0 Then

                Do While TbTemRelacionamentoCaixa.EOF = False

                    frm_Principal.st_Status.Text = "Aguarde... Cancelando Lançamento Contábil - Caixa."
                    Application.DoEvents()

                    cnBanco.Execute _
                            ("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = " _
                            & TbTemRelacionamentoCaixa.Fields("CD_LANCAMENTO").Value & " AND CD_ORIGEM = 3")

                    frm_Principal.st_Status.Text = "Aguarde... Cancelando Caixa."
                    Application.DoEvents()

                    cnBanco.Execute _
                            ("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_LANCAMENTO = " _
                                            & TbTemRelacionamentoCaixa.Fields("CD_LANCAMENTO").Value)

                    TbTemRelacionamentoCaixa.MoveNext()

                Loop

            End If

            TbTemRelacionamentoCaixa.Close()

            TbTemRelacionamentoCaixa = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Cancelando Contabilização do Lançamento."
            Application.DoEvents()

            ' Removes the note's own accounting entries (origin 1), then the deliveries, split
            ' costs of origin 2, note messages and credit limit entries tied to the launch.
            cnBanco.Execute _
                ("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = " _
                & lbl_Cod.Text & " AND CD_ORIGEM = 1")

            frm_Principal.st_Status.Text = "Aguarde... Cancelando Dados Relacionados."
            Application.DoEvents()

            'CONTROLE DE ENTREGAS
            cnBanco.Execute _
                    ("DELETE FROM DBO.TBL_CONTROLE_ENTREGAS WHERE CD_NOTA_FATURAMENTO = " _
                                     & lbl_Cod.Text)

            cnBanco.Execute _
                ("DELETE FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE CD_LANCAMENTO = " _
                & lbl_Cod.Text & " AND CD_ORIGEM = 2")

            cnBanco.Execute _
                ("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_MENSAGENS WHERE CD_LANCAMENTO = " _
                & lbl_Cod.Text)

            cnBanco.Execute _
                ("DELETE FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_LANCAMENTO_FATURAMENTO = " _
                & lbl_Cod.Text)

            'CEREAIS

            Dim st_CD_CEREAIS As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "CD_CEREAIS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)

            ' A numeric CD_CEREAIS points to a grain movement, which gets its NF-e number cleared
            ' and CD_STATUS 4.
            If IsNumeric(st_CD_CEREAIS) Then

                cnBanco.Execute _
                    ("UPDATE DBO.TBL_CEREAIS_MOVIMENTO_ENTRADA_SAIDA SET NR_NFE = NULL, CD_STATUS = 4 WHERE (CD_LANCAMENTO = " & st_CD_CEREAIS & ")")

            End If



            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status Itens Pedido Parcial."
            Application.DoEvents()

            ' Order item and service rows billed by this launch are flagged as cancelled, not
            ' deleted.
            cnBanco.Execute _
                    ("UPDATE DBO.TBL_PEDIDOS_ITENS_FATURAMENTO SET X_CANCELADO = 1 WHERE CD_LANCAMENTO_FATURAMENTO = " & lbl_Cod.Text)

            cnBanco.Execute _
                ("UPDATE DBO.TBL_PEDIDOS_SERVICOS_FATURAMENTO SET X_CANCELADO = 1 WHERE CD_LANCAMENTO_FATURAMENTO = " & lbl_Cod.Text)

            ' Commits all the changes above; a False result stops before the post-commit steps.
            If Transacao_Finalizar(Me) = False Then Exit Sub

            ' Runs after commit, outside the transaction: retention rows are removed only when the
            ' PIS/Cofins/CSLL rule is on.
            If X_Regra_Pis_Cofins_CSLL = True Then

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status Retenção Pis/Cofins/Csll."
                Application.DoEvents()

                cnBanco.Execute _
                    ("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_RETENCAO_IMPOSTOS_CUMULATIVO WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

            End If

            ' Cancela_Relacionamentos is called with the launch code and 0, after commit.
            Cancela_Relacionamentos(lbl_Cod.Text, 0)

            ' GravarMD5 receives a query over the stock rows of the note's materials in the
            ' session's branch and company (Codigo_Filial, Codigo_Empresa), not the note's own
            ' branch.
            GravarMD5("", "TBL_MATERIAIS_ESTOQUE", String.Format("SELECT * FROM TBL_MATERIAIS_ESTOQUE E INNER JOIN TBL_NOTAS_FATURAMENTO_ITENS T ON E.CD_MATERIAL = T.CD_MATERIAL WHERE T.CD_LANCAMENTO = {0} AND E.CD_FILIAL = {1} AND E.CD_EMPRESA = {2}", lbl_Cod.Text, Codigo_Filial, Codigo_Empresa))

            ' Reloads the launch so the form shows its new state.
            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()


        Catch ex As Exception

            ' Transacao_Cancelar has its own Try because the exception may come before a
            ' transaction was opened or after it ended; any failure there is ignored so that
            ' Trata_Erros still runs.
            Try

                Transacao_Cancelar(Me)

            Catch

            End Try

            ' Reports the error message together with this method's name and the form name.
            Trata_Erros(ex.Message & vbCrLf &
                         "Natureza do Evento" & ": " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub


End Class
