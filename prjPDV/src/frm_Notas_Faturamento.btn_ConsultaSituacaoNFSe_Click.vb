' Checks that a service-invoice launch may have its NFS-e situation queried, then runs that query
' through the external jalneMex library. The checks, in order, are: the series flag, a numeric
' launch code, status 2 or 4, a configured validator software, and no cancellation flag on the
' record. After the checks, a jalneMex.Conexao is filled from the main form and global variables
' and handed to a jalneMex.nfse object. The value of Ds_Software_NFSE then picks the schema
' folder, decides whether an XSD is required, and decides whether the generated XML is validated
' before the web service call.
Imports System.IO

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

#Region "Procedimentos"

    Private Sub btn_ConsultaSituacaoNFSe_Click(sender As Object, e As EventArgs) Handles btn_ConsultaSituacaoNFSe.Click

        Try

            ' X_Serie_NFSE is a form-level flag that is not set here. When it is False, the series
            ' cannot emit NFS-e and nothing else runs.
            If Not X_Serie_NFSE Then
                MsgBox("Série da Nota Fiscal não é Configurada para Emissão de NFS-e", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' An empty or non-numeric code means no launch is loaded, so the handler stops without
            ' a message. Later steps need this check to have passed: the SQL filter, CInt and CLng
            ' all use this text.
            If Not IsNumeric(lbl_Cod.Text) Then
                Exit Sub
            End If

            ' Comparing Text with integers relies on implicit conversion. Non-numeric status text
            ' throws and ends in the Catch below. Only statuses 2 and 4 go on.
            If ed_Status.Text <> 2 And ed_Status.Text <> 4 Then
                MsgBox("Status do Lançamento não Permite Consulta da NFS-e. Processo não pode ser Realizado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Trim makes a name made only of spaces count as not configured.
            If Trim(Ds_Software_NFSE) = "" Then
                MsgBox("Software Validador da NFS-e não Configurado!" & vbNewLine &
                       "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            'CANCELAMENTO DA NFS-E
            If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_CANCELAMENTO_NFSE", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False) Then
                ' The cancellation column is read for this launch code and used as a Boolean. A
                ' true value stops the handler silently, with no message.
                Exit Sub
            End If


            ' The connection object gets the main form's status bar, menus, error provider, both
            ' database connections, the company, branch and user codes, and the proxy. This lets
            ' the library run in the same session context as the form.
            Dim Conn_NFSE As New jalneMex.Conexao
            Conn_NFSE.Ds_Usuario = frm_Principal.st_Usuario.Text
            Conn_NFSE.Ds_Periodo = frm_Principal.st_Periodo.Text
            Conn_NFSE.Ds_UF = frm_Principal.st_UF.Text
            Conn_NFSE.st_Status_Principal = frm_Principal.st_Status
            Conn_NFSE.Tag_Exportacao = ""
            Conn_NFSE.frm_Pai_Principal = frm_Principal
            Conn_NFSE.CnBanco_Principal = ConexaoBd.CnBanco
            Conn_NFSE.CnBanco_Log_Principal = ConexaoBd.CnBanco_Log
            Conn_NFSE.X_Database_Log_Principal = Variaveis.X_Database_Log
            Conn_NFSE.Codigo_Empresa_Principal = Variaveis.Codigo_Empresa
            Conn_NFSE.Codigo_Filial_Principal = Variaveis.Codigo_Filial
            Conn_NFSE.Codigo_Usuario_Principal = Variaveis.Codigo_Usuario
            Conn_NFSE.ErrorProvider_Principal = frm_Principal.ErrorProvider
            Conn_NFSE.img_Menus_Principal = frm_Principal.img_Menus
            Conn_NFSE.sta_Menu_Principal = frm_Principal.sta_Menu
            Conn_NFSE.Proxy_Principal = Procedures.Get_Proxy

            ' Document number and launch code are set before any nfse call, so the later methods
            ' see this launch.
            Dim NFSE As New jalneMex.nfse(Conn_NFSE)
            NFSE.Nr_Documento = ed_Documento.Text
            NFSE.Cod_Lancamento = lbl_Cod.Text

            ' The certificate name is cached in Variaveis. Only the first query asks
            ' Busca_Nome_X509 for it, and an empty answer, such as nothing chosen, aborts. Later
            ' queries reuse the cached name.
            If Trim(Variaveis.Ds_Nome_Certificado) = "" Then
                Variaveis.Ds_Nome_Certificado = NFSE.Busca_Nome_X509()
                If Trim(Variaveis.Ds_Nome_Certificado) = "" Then
                    Exit Sub
                End If
            End If
            NFSE.Ds_Nome_Certificado = Variaveis.Ds_Nome_Certificado

            NFSE.Ambiente_NFSE()

            frm_Principal.st_Status.Text = "Aguarde... Buscando Schema NFS-e."
            ' DoEvents lets the status text repaint before the blocking schema lookup.
            Application.DoEvents()

            Dim ErroNaRotina As String = ""
            Dim X_XSD As String = ""
            Dim X_Municipio_Schema As String = ""

            ' X_XSD is read right after this call, so this call supplies the schema file name for
            ' the ConsultarSituacaoLoteRps operation. A False result stops the handler.
            If Not NFSE.WebService("ConsultarSituacaoLoteRps", X_XSD, ErroNaRotina, True) Then
                Exit Sub
            End If

            ' CONSIST e.ISS and IPM WS work without an XSD. Every other software must have
            ' received a schema name.
            Select Case Ds_Software_NFSE
                Case "CONSIST e.ISS", "IPM WS"
                Case Else
                    If Trim(X_XSD) = "" Then
                        MsgBox("Arquivo de Schema XSD para Consulta NFS-e não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
            End Select

            ' Maps the software to its folder name under NFSe\Schemas. ISS ONLINE and GOVERNA stop
            ' here with a message. CONSIST e.ISS, IPM WS and unlisted names leave the folder
            ' empty.
            Select Case Ds_Software_NFSE
                Case "ABASE"
                    X_Municipio_Schema = "ABASE"
                Case "AGILI"
                    X_Municipio_Schema = "Agili"
                Case "AGILI BLUE"
                    X_Municipio_Schema = "AGILI BLUE"
                Case "BOA-NOTA"
                    X_Municipio_Schema = "BoaNota"
                Case "DBSELLER"
                    X_Municipio_Schema = "DBSELLER"
                Case "DSFNET"
                    X_Municipio_Schema = "DSFNET"
                Case "DUETO"
                    X_Municipio_Schema = "DUETO"
                Case "EQUIPLANO"
                    X_Municipio_Schema = "EQUIPLANO"
                Case "E-TRANSPARENCIA"
                    X_Municipio_Schema = "E-TRANSPARENCIA"
                Case "FINTELISS"
                    X_Municipio_Schema = "FIntelISS"
                Case "FLY-NOTA"
                    X_Municipio_Schema = "FlyNota"
                Case "INFISC"
                    X_Municipio_Schema = "INFISC"
                Case "ISISS"
                    X_Municipio_Schema = "ISISS"
                Case "ISSINTEL"
                    X_Municipio_Schema = "IssIntel"
                Case "ISSNET"
                    X_Municipio_Schema = "IssNet"
                Case "ISS ONLINE"
                    MsgBox("Consulta Situação NFS-e não Disponível para ISS ONLINE!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                Case "GINFES"
                    X_Municipio_Schema = "Ginfes"
                Case "GOVBR"
                    X_Municipio_Schema = "GOVBR"
                Case "GOVERNA"
                    MsgBox("Consulta Situação NFS-e não Disponível para GOVERNA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                Case "MODERNA"
                    X_Municipio_Schema = "MODERNA"
                Case "NOTACONTROL"
                    X_Municipio_Schema = "NotaControl"
                Case "NOTA LEGAL"
                    X_Municipio_Schema = "NotaLegal"
                Case "PUBLICA"
                    X_Municipio_Schema = "PUBLICA"
                Case "SIMPLISS"
                    X_Municipio_Schema = "SIMPLISS"
                Case "WEBISS"
                    X_Municipio_Schema = "WebIss"
                Case "PRÓPRIO DO MUNICÍPIO"
                    ' For municipal systems, the municipality's 7-digit code picks the folder. For
                    ' example, 4115200 gives Maringa_PR. Any code not listed aborts.
                    Select Case NFSE.Cod_Rais_Municipio
                        'RS
                        Case "4307005" : X_Municipio_Schema = "Erechim_RS"
                            'PR
                        Case "4108304" : X_Municipio_Schema = "Foz_Iguacu_PR"
                            'GO
                        Case "5208707" : X_Municipio_Schema = "Goiania_GO"
                            'MG
                        Case "3136702" : X_Municipio_Schema = "Juiz_Fora_MG"
                            'AP
                        Case "1600303" : X_Municipio_Schema = "Macapa_AP"
                            'PR
                        Case "4115200" : X_Municipio_Schema = "Maringa_PR"
                            'RN
                        Case "2408102" : X_Municipio_Schema = "Natal_RN"
                            'PE
                        Case "2611606" : X_Municipio_Schema = "Recife_PE"
                            'BA
                        Case "2927408" : X_Municipio_Schema = "Salvador_BA"
                            'AP
                        Case "1600600" : X_Municipio_Schema = "Santana_AP"
                            'RS
                        Case "4318705" : X_Municipio_Schema = "Sao_Leopoldo_RS"
                            'SP
                        Case "3534708" : X_Municipio_Schema = "Ourinhos_SP"
                        Case Else
                            MsgBox("Consulta NFS-e não Disponível para o Município Atual.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                    End Select
            End Select

            Select Case Ds_Software_NFSE
                Case "CONSIST e.ISS", "IPM WS"
                Case Else
                    ' For example, GINFES with X_XSD "consulta" must find <app
                    ' folder>\NFSe\Schemas\Ginfes\consulta.xsd.
                    If Not File.Exists(My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Municipio_Schema & "\" & X_XSD & ".xsd") Then
                        MsgBox("Arquivo de Schema XSD para Consulta NFS-e não Existe.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
            End Select

            Select Case Ds_Software_NFSE
                ' Every listed name passes with no action, and so does any name matched by no
                ' case. Only "NÃO CONFIGURADO" and an exact empty string stop here.
                Case "CONSIST e.ISS", "ABASE", "AGILI", "AGILI BLUE", "BOA-NOTA", "DBSELLER", "DSFNET", "DUETO", "EQUIPLANO", "E-TRANSPARENCIA", "FINTELISS", "FLY-NOTA", "GINFES", "GOVBR", "GOVERNA", "INFISC", "IPM WS", "ISISS", "ISSINTEL", "ISSNET", "MODERNA", "NOTACONTROL", "NOTA LEGAL", "PUBLICA", "SIMPLISS", "WEBISS", "PRÓPRIO DO MUNICÍPIO"

                Case "NÃO CONFIGURADO"
                    MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub

                Case ""
                    MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
            End Select

            NFSE.XML_Consulta_NFSE_Situacao(CInt(lbl_Cod.Text), ed_Documento.Text, Ds_Software_NFSE)

            Select Case Ds_Software_NFSE
                ' Only the names listed here are checked against the XSD. E-TRANSPARENCIA, IPM WS,
                ' NOTACONTROL and every unlisted name skip validation, for example CONSIST e.ISS,
                ' INFISC and SIMPLISS. "NOTACONTROL-ABRASF" is matched as written, so plain
                ' "NOTACONTROL" falls to the skip branch.
                Case "ABASE", "AGILI", "AGILI BLUE", "BOA-NOTA", "DBSELLER", "DSFNET", "DUETO", "EQUIPLANO", "FINTELISS", "FLY-NOTA", "GINFES", "GOVBR", "ISISS", "ISSINTEL", "ISSNET", "MODERNA", "NOTACONTROL-ABRASF", "NOTA LEGAL", "PUBLICA", "WEBISS"
                    If Not NFSE.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\consSitNFSe.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Municipio_Schema & "\" & X_XSD & ".xsd", Ds_Software_NFSE, 0) Then
                        Exit Sub
                    End If

                Case "PRÓPRIO DO MUNICÍPIO"
                    Select Case NFSE.Cod_Rais_Municipio
                        ' The municipal system for code 3534708 is not validated. All other
                        ' municipal codes that reach here are.
                        Case "3534708"
                        Case Else
                            If Not NFSE.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\consSitNFSe.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Municipio_Schema & "\" & X_XSD & ".xsd", Ds_Software_NFSE, 0) Then
                                Exit Sub
                            End If
                    End Select

                Case "E-TRANSPARENCIA", "IPM WS", "NOTACONTROL"

            End Select

            ' The question comes only after every check and validation has passed, so answering No
            ' leaves nothing sent.
            If MsgBox("Confirma Consulta Nota Fiscal Eletrôncia de Serviços?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            ' Takes the cached certificate name, the software and the document number. Its return
            ' value is not read, and the handler goes straight to the reload step.
            NFSE.WS_Consulta_Situacao(Variaveis.Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, ErroNaRotina, 0)

            ' For NOTA LEGAL, WEBISS and the municipal system with code 4108304, the launch is
            ' reloaded. Codigo_Pesquisado is set to the code and Localizar is called. The numeric
            ' check repeats the earlier guard before CLng.
            Select Case Ds_Software_NFSE
                Case "NOTA LEGAL", "WEBISS"
                    If IsNumeric(lbl_Cod.Text) Then
                        Variaveis.Codigo_Pesquisado = CLng(lbl_Cod.Text)
                        Call Localizar()
                    End If

                Case "PRÓPRIO DO MUNICÍPIO"
                    Select Case NFSE.Cod_Rais_Municipio
                        Case "4108304"
                            If IsNumeric(lbl_Cod.Text) Then
                                Variaveis.Codigo_Pesquisado = CLng(lbl_Cod.Text)
                                Call Localizar()
                            End If
                    End Select

            End Select

        Catch ex As Exception
            ' Every exception raised above, including conversion errors from the status
            ' comparison, ends here. The message goes out together with the method name and the
            ' form name.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class
