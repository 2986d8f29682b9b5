' Handles the button that queries a batch of service invoices (NFS-e) for the billing record on
' screen, using the web service of the provider set for the branch. It runs a chain of guard
' checks, then fills a jalneMex.Conexao with the main form's session context and builds the
' jalneMex.nfse object from it. Next it resolves the XSD schema through WebService and a
' provider-to-folder mapping, builds and validates the query XML, asks for confirmation and sends
' it with WS_Consulta_Lote. Each failed check leaves with a message or silently before anything is
' sent. Any exception is routed to Trata_Erros.
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Xml
Imports MRG.Controls.UI
Imports TalneTix.BD
Imports TalneTix.Entities
Imports TalneTix.Negocios
Imports TalneTix.Repositorio
Imports System
Imports System.IO
Imports TalneTix.Utilitarios
Imports System.Math
Imports nMivorio.SATCFe
Imports System.Windows.Forms
Imports TalneTix.Bibliotecas


Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Private Sub btn_ConsultaLoteNFSe_Click(sender As Object, e As EventArgs) Handles btn_ConsultaLoteNFSe.Click

        Try

            ' The series flag is form state set elsewhere; without it no NFS-e work is attempted.
            If Not X_Serie_NFSE Then
                MsgBox("Série da Nota Fiscal não é Configurada para Emissão de NFS-e", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' With no numeric record code loaded there is nothing to query, so the click is
            ' ignored without a message.
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            ' The Text is converted to Double for each comparison, so only statuses 2 and 4 pass.
            ' A value such as "3" shows the message, and non-numeric text raises a cast error that
            ' the Catch below reports.
            If ed_Status.Text <> 2.0# And ed_Status.Text <> 4.0# Then

                MsgBox("Status do Lançamento não Permite Consulta da NFS-e. Processo não pode ser Realizado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub

            End If

            ' An empty or blank provider name stops here, before any object is built.
            If Trim(Ds_Software_NFSE) = "" Then
                MsgBox("Software Validador da NFS-e não Configurado!" & vbCrLf &
                       "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            '//Testa Cancelamento da NFS-e
            Dim X_Situacao_NFSE As Boolean = False
            ' Reads X_CANCELAMENTO_NFSE for this CD_LANCAMENTO and uses it as a flag. A record
            ' already marked as cancelled is left without a message.
            X_Situacao_NFSE = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name,
                                                 "X_CANCELAMENTO_NFSE", "TBL_NOTAS_FATURAMENTO",
                                                 "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)

            If X_Situacao_NFSE Then
                Exit Sub
            End If

            ' The nfse object takes this context in its constructor, so every property must be set
            ' before the New call below.
            Dim Conexao = New jalneMex.Conexao

            With Conexao

                .Ds_Usuario = frm_Principal.st_Usuario.Text
                .Ds_Periodo = frm_Principal.st_Periodo.Text
                .Ds_UF = frm_Principal.st_UF.Text

                .st_Status_Principal = frm_Principal.st_Status 'Barra de Status
                .Tag_Exportacao = ""

                .frm_Pai_Principal = frm_Principal
                .CnBanco_Principal = ConexaoBd.CnBanco
                .CnBanco_Log_Principal = ConexaoBd.CnBanco_Log
                .X_Database_Log_Principal = Variaveis.X_Database_Log
                .Codigo_Empresa_Principal = Variaveis.Codigo_Empresa
                .Codigo_Filial_Principal = Variaveis.Codigo_Filial
                .Codigo_Usuario_Principal = Variaveis.Codigo_Usuario
                .ErrorProvider_Principal = frm_Principal.ErrorProvider
                .img_Menus_Principal = frm_Principal.img_Menus
                .sta_Menu_Principal = frm_Principal.sta_Menu

                ' The proxy settings are passed so the web service calls can go through them.
                .Proxy_Principal = Procedures.Get_Proxy() 'Proxy

            End With

            Dim Obj_nfse = New jalneMex.nfse(Conexao)

            With Obj_nfse
                .Nr_Documento = ed_Documento.Text
                .Cod_Lancamento = lbl_Cod.Text

                ' The certificate name is cached in a form-level field. The lookup through
                ' Busca_Nome_X509 runs only while the field is blank, and later clicks reuse the
                ' name. An empty result ends the click silently.
                If Trim(Ds_Nome_Certificado) = "" Then

                    Ds_Nome_Certificado = .Busca_Nome_X509
                    If Trim(Ds_Nome_Certificado) = "" Then Exit Sub

                End If

                .Ds_Nome_Certificado = Ds_Nome_Certificado
                ' The environment is set only after the certificate name is assigned, which keeps
                ' that order for the object.
                .Ambiente_NFSE()
            End With

            '========================= SCHEMA XSD DA NFS-e ======================================
            frm_Principal.st_Status.Text = "Aguarde... Buscando Schema NFS-e."
            ' Lets the status bar repaint before the following work blocks the UI thread.
            Application.DoEvents()

            Dim X_Caminho_Schema, Cod_Municipio_Schema, X_Pasta_Raiz As String

            X_Caminho_Schema = ""
            Cod_Municipio_Schema = ""
            X_Pasta_Raiz = ""

            ' CONSIST e.ISS is turned away before the WebService call, so no schema is requested
            ' for it.
            Select Case Ds_Software_NFSE

                Case "CONSIST e.ISS"
                    MsgBox("Consulta Lote NFS-e não Disponível para CONSIST e.ISS!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub

            End Select

            '//Solicita Schema XSD se Necessário.
            If Not Obj_nfse.WebService("ConsultarLoteRps", X_Caminho_Schema, X_Pasta_Raiz, True) Then Exit Sub

            ' X_Caminho_Schema starts empty and is expected to be filled by the WebService call
            ' above. If it is still blank, there is no schema file to validate against.
            If Trim(X_Caminho_Schema) = "" Then
                MsgBox("Arquivo de Schema XSD para Consulta NFS-e não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Maps the provider to its folder under NFSe\Schemas. For example, GINFES gives
            ' "Ginfes", so the schema is looked up as NFSe\Schemas\Ginfes\<X_Caminho_Schema>.xsd.
            ' Providers not listed keep an empty folder name.
            Select Case Ds_Software_NFSE
                Case "ABASE" : Cod_Municipio_Schema = "ABASE"
                Case "AGILI" : Cod_Municipio_Schema = "Agili"
                Case "AGILI BLUE"
                    MsgBox("Consulta Lote NFS-e não Disponível para Agili Blue!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                Case "BOA-NOTA" : Cod_Municipio_Schema = "BoaNota"
                Case "DBSELLER" : Cod_Municipio_Schema = "DBSELLER"
                Case "DSFNET" : Cod_Municipio_Schema = "DSFNET"
                Case "DUETO" : Cod_Municipio_Schema = "DUETO"
                Case "EQUIPLANO" : Cod_Municipio_Schema = "EQUIPLANO"
                Case "E-TRANSPARENCIA" : Cod_Municipio_Schema = "E-TRANSPARENCIA"
                Case "FINTELISS" : Cod_Municipio_Schema = "FIntelISS"
                Case "FLY-NOTA" : Cod_Municipio_Schema = "FlyNota"
                Case "GINFES" : Cod_Municipio_Schema = "Ginfes"
                Case "GOVBR" : Cod_Municipio_Schema = "GOVBR"
                Case "GOVERNA"
                    MsgBox("Consulta Lote NFS-e não Disponível para GOVERNA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                Case "ISISS" : Cod_Municipio_Schema = "ISISS"
                Case "ISSINTEL" : Cod_Municipio_Schema = "IssIntel"
                Case "ISSNET" : Cod_Municipio_Schema = "IssNet"
                Case "INFISC" : Cod_Municipio_Schema = "INFISC"
                Case "MODERNA" : Cod_Municipio_Schema = "MODERNA"
                Case "NOTACONTROL" : Cod_Municipio_Schema = "NotaControl"
                Case "NOTA LEGAL" : Cod_Municipio_Schema = "NotaLegal"
                Case "PUBLICA" : Cod_Municipio_Schema = "PUBLICA"
                Case "SIMPLISS" : Cod_Municipio_Schema = "SIMPLISS"
                Case "WEBISS" : Cod_Municipio_Schema = "WebIss"

                Case "PRÓPRIO DO MUNICÍPIO"

                    ' Municipal systems are told apart by Cod_Rais_Municipio. The two codes with
                    ' only a name comment set no folder, so their schema path has no municipal
                    ' subfolder.
                    Select Case Obj_nfse.Cod_Rais_Municipio
                        Case "3506508" 'BARRETOS
                        Case "4307005" : Cod_Municipio_Schema = "Erechim_RS"
                        Case "4108304" : Cod_Municipio_Schema = "Foz_Iguacu_PR"
                        Case "5208707"
                            MsgBox("Consulta Lote NFS-e não Disponível para GOIANIA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        Case "3136702" : Cod_Municipio_Schema = "Juiz_Fora_MG"
                        Case "1600303" : Cod_Municipio_Schema = "Macapa_AP"
                        Case "4115200" : Cod_Municipio_Schema = "Maringa_PR"
                        Case "2408102" : Cod_Municipio_Schema = "Natal_RN"
                        Case "2611606" : Cod_Municipio_Schema = "Recife_PE"
                        Case "2927408" : Cod_Municipio_Schema = "Salvador_BA"
                        Case "1600600" : Cod_Municipio_Schema = "Santana_AP"
                        Case "4318705" : Cod_Municipio_Schema = "Sao_Leopoldo_RS"
                        Case "3205002" 'VITORIA
                        Case "3534708" : Cod_Municipio_Schema = "Ourinhos_SP"

                        ' Any code not listed ends the click, so only the municipalities above can
                        ' go on.
                        Case Else
                            MsgBox("Consulta Lote NFS-e não Disponível para o Município Atual.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                    End Select

            End Select

            '//Verifica se Existe o Arquivo de Schema da NFSe.
            If Ds_Software_NFSE <> "ISS ONLINE" AndAlso
                Ds_Software_NFSE <> "GOVERNA" AndAlso
               Not File.Exists(My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & Cod_Municipio_Schema & "\" & X_Caminho_Schema & ".xsd") Then
                ' The query is not built unless the schema file is on disk.
                MsgBox("Arquivo de Schema XSD para Consulta Lote NFS-e por RPS não Existe.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            '//Monta arquivo XML da Nota
            '//==========================================================
            Select Case Ds_Software_NFSE
                ' Both the placeholder text and an empty provider name stop before any XML is
                ' built.
                Case "NÃO CONFIGURADO" : MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Exit Sub
                Case ""
                    MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub

            End Select

            ' This builds the query XML for the record code and document number. The validation
            ' below checks the file NFSe\consSitNFSe.xml, so this step must come first.
            Obj_nfse.XML_Consulta_NFSE_Lote(CInt(lbl_Cod.Text), ed_Documento.Text, Ds_Software_NFSE)

            '//Teste de Integridade Antes de Enviar
            '//==========================================================
            Select Case Ds_Software_NFSE
                ' For these providers the XML must pass validation against the resolved XSD. A
                ' failure ends the click before the confirmation prompt, so nothing is sent.
                Case "ABASE", "AGILI", "AGILI BLUE", "BOA-NOTA", "DBSELLER", "DSFNET", "DUETO", "EQUIPLANO", "FINTELISS", "FLY-NOTA", "GINFES", "GOVBR", "ISISS", "ISSINTEL", "ISSNET", "NOTACONTROL-ABRASF", "NOTA LEGAL", "PUBLICA", "WEBISS"
                    If Not Obj_nfse.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\consSitNFSe.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & Cod_Municipio_Schema & "\" & X_Caminho_Schema & ".xsd",
                                            Ds_Software_NFSE, 0) Then Exit Sub

                Case "PRÓPRIO DO MUNICÍPIO"
                    Select Case Obj_nfse.Cod_Rais_Municipio
                        ' These two municipal codes skip validation and go straight to
                        ' confirmation.
                        Case "5208707", "3534708" 'sem XSD para validar XML
                            'não validado
                        Case Else
                            If Not Obj_nfse.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\consSitNFSe.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & Cod_Municipio_Schema & "\" & X_Caminho_Schema & ".xsd",
                                                      Ds_Software_NFSE, 0) Then Exit Sub
                    End Select

                ' These providers also skip schema validation.
                Case "E-TRANSPARENCIA" 'não tem XSD para validar XML
                    'não validado

                Case "NOTACONTROL"
                    'não validado
            End Select
            '==========================================================

            If MsgBox("Confirma Consulta Nota Fiscal Eletrôncia de Serviços?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = 7 Then
                ' 7 is MsgBoxResult.No, so answering No cancels before the request is sent.
                Exit Sub
            End If

            ' Sends the query with the cached certificate name and the root folder returned
            ' earlier by WebService. The trailing 0 is passed as given.
            Obj_nfse.WS_Consulta_Lote(Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, X_Pasta_Raiz, 0)

            Select Case Ds_Software_NFSE
                ' For these providers, and for one municipal code below, the record is reloaded
                ' after the query. Codigo_Pesquisado is set to the current code before Localizar
                ' runs, so the form shows what the query changed.
                Case "NOTA LEGAL", "WEBISS"

                    If IsNumeric(lbl_Cod.Text) Then
                        Codigo_Pesquisado = Me.lbl_Cod.Text
                        Call Localizar()
                    End If

                Case "PRÓPRIO DO MUNICÍPIO"

                    Select Case Obj_nfse.Cod_Rais_Municipio
                        Case "4108304"

                            If IsNumeric(lbl_Cod.Text) Then
                                Codigo_Pesquisado = Me.lbl_Cod.Text
                                Call Localizar()
                            End If

                    End Select

            End Select

        Catch ex As Exception
            ' Every exception in the flow ends here with the method name attached, so the user
            ' gets one error report and nothing after the failing step runs.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
