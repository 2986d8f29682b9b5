' Runs two NFS-e queries for the invoice record on the form. The first asks for the status of its
' RPS batch, and the second asks for the batch itself. Each query goes through the same steps on
' one jalneMex.nfse object: a web-service lookup, a schema folder choice, a schema file check,
' building the request XML, optional XSD validation and the web-service call. The main window's
' state and the certificate name kept in Ds_Nome_Certificado are handed to that object before
' either query. Ds_Software_NFSE decides which folder, validation and stop messages apply at every
' step; for the municipality's own system, objNotas.Cod_Rais_Municipio decides instead.
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml
Imports ADODB
Imports nMivorio.SATCFe.Comum.Tipos.E_Invoice_Enum
Imports MRG.Controls.UI
Imports System.Windows.Forms
Imports Pririro
Imports NFe.Classes
Imports NFe.Classes.Informacoes
Imports NFe.Classes.Informacoes.Identificacao.Tipos
Imports NFe.Classes.Informacoes.Detalhe
Imports NFe.Classes.Informacoes.Total
Imports NFe.Classes.Informacoes.Transporte
Imports NFe.Classes.Informacoes.Cobranca
Imports NFe.Classes.Informacoes.InformacoesAdicionais
Imports NFe.Classes.Informacoes.Detalhe.Tributacao
Imports NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual
Imports NFe.Classes.Informacoes.Detalhe.Tributacao.Federal
Imports NFe.Classes.Informacoes.Total.Tipos
Imports NFe.Classes.Informacoes.Pagamento.Tipos
Imports NFe.Classes.Informacoes.Transporte.Tipos
Imports NFe.Classes.Informacoes.Identificacao
Imports NFe.Danfe
Imports NFe.Classes.Servicos.Tipos
Imports NFe.Classes.Declaracoes
Imports NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.Tipos
Imports NFe.Classes.Informacoes.Detalhe.Tributacao.Federal.Tipos
Imports NFe.Classes.Informacoes.Detalhe.InformacoesAdicionais
Imports NFe.Classes.Informacoes.Detalhe.Rastreabilidade
Imports NFe.Classes.Informacoes.Emitente
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result starts True and each early exit sets it to False first, so True comes back only
    ''' when the flow reaches the end, after both web-service calls and the optional reload.
    ''' </summary>
    Private Function Consulta_Situacao_Lote_NFSE_WS() As Boolean
        Consulta_Situacao_Lote_NFSE_WS = True

        Try

            ' Stops with False, with no message from this method, when Busca_Campo_Tabela returns
            ' True for column X_CANCELAMENTO_NFSE of this record. Val turns the label into a
            ' number, so "125" gives the filter "CD_LANCAMENTO = 125", while blank or non-numeric
            ' text gives "CD_LANCAMENTO = 0" instead of a broken filter.
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_CANCELAMENTO_NFSE", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & Val(Me.lbl_Cod.Text), "", "", False) Then
                Consulta_Situacao_Lote_NFSE_WS = False
                Exit Function
            End If

            ' The connection object carries the main window's user, period, UF, status bar, menus,
            ' error provider, database connections, company, branch and user codes and proxy into
            ' the jalneMex classes, so it is filled completely before jalneMex.nfse is built on
            ' it.
            Dim objConexao As New jalneMex.Conexao
            '----------------------------------------------------------------------------------------------

            objConexao.Ds_Usuario = frm_Principal.st_Usuario.Text
            objConexao.Ds_Periodo = frm_Principal.st_Periodo.Text
            objConexao.Ds_UF = frm_Principal.st_UF.Text
            objConexao.st_Status_Principal = frm_Principal.st_Status
            objConexao.Tag_Exportacao = ""
            objConexao.frm_Pai_Principal = frm_Principal
            objConexao.CnBanco_Principal = ConexaoBd.CnBanco
            objConexao.CnBanco_Log_Principal = ConexaoBd.CnBanco_Log
            objConexao.X_Database_Log_Principal = X_Database_Log
            objConexao.Codigo_Empresa_Principal = Codigo_Empresa
            objConexao.Codigo_Filial_Principal = Codigo_Filial
            objConexao.Codigo_Usuario_Principal = Codigo_Usuario
            objConexao.ErrorProvider_Principal = frm_Principal.ErrorProvider
            objConexao.img_Menus_Principal = frm_Principal.img_Menus
            objConexao.sta_Menu_Principal = frm_Principal.sta_Menu
            objConexao.Proxy_Principal = Get_Proxy()

            ' Document number and record code are copied from the form's text fields as they
            ' stand; the same two values are passed again to the XML builders and web-service
            ' calls below.
            Dim objNotas As New jalneMex.nfse(objConexao)

            objNotas.Nr_Documento = ed_Documento.Text
            objNotas.Cod_Lancamento = lbl_Cod.Text

            ' Ds_Nome_Certificado lives outside this method, so once found it is reused by later
            ' calls. Only when it is blank is Busca_Nome_X509 asked, and if that also yields blank
            ' text the query stops with False and no message from this method.
            If Trim(Ds_Nome_Certificado) = "" Then

                Ds_Nome_Certificado = objNotas.Busca_Nome_X509()

                If Trim(Ds_Nome_Certificado) = "" Then

                    Consulta_Situacao_Lote_NFSE_WS = False
                    Exit Function

                End If

            End If

            objNotas.Ds_Nome_Certificado = Ds_Nome_Certificado

            ' Called once, after the certificate name is set and before the first WebService
            ' lookup; both queries then run on this same objNotas.
            objNotas.Ambiente_NFSE()

            '------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Buscando Schema NFS-e."
            ' DoEvents lets the new status text paint before the lookups that follow run on the UI
            ' thread.
            Application.DoEvents()
            '------------------------------------------------------

            Dim Cod_Municipio As String = ""
            Dim NmSchema As String = ""
            Dim Pasta_Schema As String = ""

            ' Looks up the "ConsultarSituacaoLoteRps" service, and a False return stops the flow.
            ' NmSchema and Cod_Municipio are read after this call. Cod_Municipio is later passed
            ' to the web-service call, so both carry what the lookup produced.
            If objNotas.WebService("ConsultarSituacaoLoteRps", NmSchema, Cod_Municipio, True) = False Then
                Consulta_Situacao_Lote_NFSE_WS = False
                Exit Function
            End If

            ' A blank schema name stops here, before any folder choice, since the schema path
            ' below would have no file name.
            If Trim(NmSchema) = "" Then
                MsgBox("Arquivo de Schema XSD para Consulta NFS-e não Configurado.", vbExclamation, My.Application.Info.Title)
                Consulta_Situacao_Lote_NFSE_WS = False
                Exit Function
            End If

            'CAMINHO DAS PASTAS DE SCHEMAS
            Select Case Ds_Software_NFSE

                ' Each provider name maps to a folder under <app dir>\NFSe\Schemas, so for GINFES
                ' the file checked below is <app dir>\NFSe\Schemas\Ginfes\<NmSchema>.xsd. GOVERNA
                ' stops here. A value with no case, blank included, leaves Pasta_Schema empty, and
                ' the path becomes ...\Schemas\\<NmSchema>.xsd.
                Case "ABASE"

                    Pasta_Schema = "ABASE"

                Case "AGILI"

                    Pasta_Schema = "Agili"

                Case "AGILI BLUE"

                    Pasta_Schema = "AGILI BLUE"

                Case "BOA-NOTA"

                    Pasta_Schema = "BoaNota"

                Case "DSFNET"

                    Pasta_Schema = "DSFNET"

                Case "DUETO"

                    Pasta_Schema = "DUETO"

                Case "EQUIPLANO"

                    Pasta_Schema = "EQUIPLANO"

                Case "FINTELISS"

                    Pasta_Schema = "FIntelISS"

                Case "FLY-NOTA"

                    Pasta_Schema = "FlyNota"

                Case "ISISS"

                    Pasta_Schema = "ISISS"

                Case "ISSINTEL"

                    Pasta_Schema = "IssIntel"

                Case "ISSNET"

                    Pasta_Schema = "IssNet"

                Case "GINFES"

                    Pasta_Schema = "Ginfes"

                Case "GOVBR"

                    Pasta_Schema = "GOVBR"

                Case "GOVERNA"

                    MsgBox("Consulta Situação NFS-e não Disponível para GOVERNA!", vbExclamation, My.Application.Info.Title)
                    Consulta_Situacao_Lote_NFSE_WS = False
                    Exit Function

                Case "MODERNA"

                    Pasta_Schema = "MODERNA"

                Case "NOTACONTROL"

                    Pasta_Schema = "NotaControl"

                Case "NOTA LEGAL"

                    Pasta_Schema = "NotaLegal"

                Case "PUBLICA"

                    Pasta_Schema = "PUBLICA"

                Case "SIMPLISS"

                    Pasta_Schema = "SIMPLISS"

                Case "WEBISS"

                    Pasta_Schema = "WebIss"

                Case "PRÓPRIO DO MUNICÍPIO"

                    ' For the municipality's own system the folder follows
                    ' objNotas.Cod_Rais_Municipio, not the provider name; a code with no case here
                    ' stops the status query with a message.
                    Select Case objNotas.Cod_Rais_Municipio

                        Case "4307005"

                            Pasta_Schema = "Erechim_RS"

                        Case "4108304"

                            Pasta_Schema = "Foz_Iguacu_PR"

                        Case "5208707"

                            Pasta_Schema = "Goiania_GO"

                        Case "3136702"

                            Pasta_Schema = "Juiz_Fora_MG"

                        Case "1600303"

                            Pasta_Schema = "Macapa_AP"

                        Case "4115200"

                            Pasta_Schema = "Maringa_PR"

                        Case "2408102"

                            Pasta_Schema = "Natal_RN"

                        Case "2611606"

                            Pasta_Schema = "Recife_PE"

                        Case "2927408"

                            Pasta_Schema = "Salvador_BA"

                        Case "1600600"

                            Pasta_Schema = "Santana_AP"

                        Case "4318705"

                            Pasta_Schema = "Sao_Leopoldo_RS"

                        Case "3534708"

                            Pasta_Schema = "Ourinhos_SP"

                        Case Else

                            MsgBox("Consulta NFS-e não Disponível para o Município Atual.!", vbExclamation, My.Application.Info.Title)
                            Consulta_Situacao_Lote_NFSE_WS = False
                            Exit Function

                    End Select

            End Select

            ' The path is built from the application's own folder, so the schemas must sit beside
            ' the executable; a missing file stops the flow before any XML is built.
            If File.Exists(My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & Pasta_Schema & "\" & NmSchema & ".xsd") = False Then

                MsgBox("Arquivo de Schema XSD para Consulta NFS-e não Existe.", vbExclamation, My.Application.Info.Title)
                Consulta_Situacao_Lote_NFSE_WS = False
                Exit Function

            End If

            ' Only "NÃO CONFIGURADO" and blank act in this block, both stopping with the same
            ' message. Every listed provider, and any value with no case, passes on. A blank value
            ' reaches this point only if the check above found a file at
            ' ...\Schemas\\<NmSchema>.xsd.
            Select Case Ds_Software_NFSE

                Case "ABASE"

                    '  Não Valida
                Case "AGILI"

                    'NÃO VALIDA

                Case "AGILI BLUE"

                    'NÃO VALIDA

                Case "BOA-NOTA"

                    'NÃO VALIDA

                Case "DSFNET"

                    'NÃO VALIDA

                Case "DUETO"

                    'NÃO VALIDA

                Case "EQUIPLANO"

                    'NÃO VALIDA

                Case "FINTELISS"

                    'NÃO VALIDA

                Case "FLY-NOTA"

                    'NÃO VALIDA

                Case "GINFES"

                    'NÃO VALIDA

                Case "GOVBR"

                    'NÃO VALIDA

                Case "GOVERNA"

                    'NÃO VALIDA

                Case "ISISS"

                    'NÃO VALIDA

                Case "ISSINTEL"

                    'NÃO VALIDA

                Case "ISSNET"

                    'NÃO VALIDA

                Case "MODERNA"

                    'NÃO VALIDA

                Case "NOTACONTROL"

                    'NÃO VALIDA

                Case "NOTA LEGAL"

                    'NÃO VALIDA

                Case "PUBLICA"

                    'NÃO VALIDA

                Case "SIMPLISS"

                    'NÃO VALIDA

                Case "WEBISS"

                    'NÃO VALIDA

                Case "PRÓPRIO DO MUNICÍPIO"

                    'NÃO VALIDA

                Case "NÃO CONFIGURADO"

                    MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", vbExclamation, My.Application.Info.Title)
                    Consulta_Situacao_Lote_NFSE_WS = False
                    Exit Function

                Case ""

                    MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", vbExclamation, My.Application.Info.Title)
                    Consulta_Situacao_Lote_NFSE_WS = False
                    Exit Function

            End Select

            ' Builds the status request from the record code, document number and provider. The
            ' validation below reads <app dir>\NFSe\consSitNFSe.xml, so that is the file checked
            ' for this request.
            objNotas.XML_Consulta_NFSE_Situacao(Me.lbl_Cod.Text, ed_Documento.Text, Ds_Software_NFSE)

            Select Case Ds_Software_NFSE

                ' Listed providers are validated against the schema found above, and a False from
                ' ValidaXml stops the flow. Names outside the list, such as SIMPLISS and
                ' NOTACONTROL, go to the web service without validation. "NOTACONTROL-ABRASF"
                ' matches only when Ds_Software_NFSE holds that exact text.
                Case "ABASE", "AGILI", "AGILI BLUE", "BOA-NOTA", "DSFNET", "DUETO", "EQUIPLANO", "FINTELISS", "FLY-NOTA", "GINFES", "GOVBR", "ISISS", "ISSINTEL", "ISSNET", "MODERNA", "NOTACONTROL-ABRASF", "NOTA LEGAL", "PUBLICA", "WEBISS"

                    If objNotas.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\consSitNFSe.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & Pasta_Schema & "\" & NmSchema & ".xsd", Ds_Software_NFSE, 0) = False Then

                        Consulta_Situacao_Lote_NFSE_WS = False
                        Exit Function

                    End If

                Case "PRÓPRIO DO MUNICÍPIO"

                    ' Codes 3534708 and 3534401 skip validation. Every other code reaching this
                    ' point was given a folder in the mapping above and is validated.
                    Select Case objNotas.Cod_Rais_Municipio

                        Case "3534708", "3534401"

                            'NÃO VALIDA

                        Case Else

                            If objNotas.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\consSitNFSe.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & Pasta_Schema & "\" & NmSchema & ".xsd", Ds_Software_NFSE, 0) = False Then

                                Consulta_Situacao_Lote_NFSE_WS = False
                                Exit Function

                            End If

                    End Select

                Case "NOTACONTROL"

                    'NÃO VALIDA

            End Select

            ' Sends the status query with the certificate, provider, document number and the
            ' municipal code from the lookup. Its return value is not read, so the batch query
            ' below runs whatever this call reports.
            objNotas.WS_Consulta_Situacao(Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, Cod_Municipio, 0)

            ' The second phase repeats the lookup for "ConsultarLoteRps", overwriting the NmSchema
            ' and Cod_Municipio left by the status phase.
            If objNotas.WebService("ConsultarLoteRps", NmSchema, Cod_Municipio, True) = False Then

                Consulta_Situacao_Lote_NFSE_WS = False
                Exit Function

            End If

            ' ISS ONLINE and GOVERNA skip the blank-schema check; GOVERNA then stops in the folder
            ' mapping below.
            Select Case Ds_Software_NFSE

                Case "ISS ONLINE"

                    '  Não Valida
                Case "GOVERNA"

                    '  Não Valida
                Case Else

                    If Trim(NmSchema) = "" Then
                        MsgBox("Arquivo de Schema XSD para Consulta NFS-e não Configurado.", vbExclamation, My.Application.Info.Title)
                        Consulta_Situacao_Lote_NFSE_WS = False
                        Exit Function
                    End If

            End Select

            'CAMINHO DAS PASTAS DE SCHEMAS
            Select Case Ds_Software_NFSE

                ' Same mapping as in the status phase, except that AGILI BLUE and municipal code
                ' 5208707 stop here. Pasta_Schema is not reset, so a provider with no case here,
                ' such as ISS ONLINE, keeps whatever the status phase left in it.
                Case "ABASE"

                    Pasta_Schema = "ABASE"

                Case "AGILI"

                    Pasta_Schema = "Agili"

                Case "AGILI BLUE"

                    MsgBox("Consulta Lote NFS-e não Disponível para Agili Blue!", vbExclamation, My.Application.Info.Title)
                    Consulta_Situacao_Lote_NFSE_WS = False
                    Exit Function

                Case "BOA-NOTA"

                    Pasta_Schema = "BoaNota"

                Case "DSFNET"

                    Pasta_Schema = "DSFNET"

                Case "DUETO"

                    Pasta_Schema = "DUETO"

                Case "EQUIPLANO"

                    Pasta_Schema = "EQUIPLANO"

                Case "FINTELISS"

                    Pasta_Schema = "FIntelISS"

                Case "FLY-NOTA"

                    Pasta_Schema = "FlyNota"

                Case "GINFES"

                    Pasta_Schema = "Ginfes"

                Case "GOVBR"

                    Pasta_Schema = "GOVBR"

                Case "GOVERNA"

                    MsgBox("Consulta Lote NFS-e não Disponível para GOVERNA!", vbExclamation, My.Application.Info.Title)
                    Consulta_Situacao_Lote_NFSE_WS = False
                    Exit Function

                Case "ISISS"

                    Pasta_Schema = "ISISS"

                Case "ISSINTEL"

                    Pasta_Schema = "IssIntel"

                Case "ISSNET"

                    Pasta_Schema = "IssNet"

                Case "MODERNA"

                    Pasta_Schema = "MODERNA"

                Case "NOTACONTROL"

                    Pasta_Schema = "NotaControl"

                Case "NOTA LEGAL"

                    Pasta_Schema = "NotaLegal"

                Case "PUBLICA"

                    Pasta_Schema = "PUBLICA"

                Case "SIMPLISS"

                    Pasta_Schema = "SIMPLISS"

                Case "WEBISS"

                    Pasta_Schema = "WebIss"

                Case "PRÓPRIO DO MUNICÍPIO"

                    Select Case objNotas.Cod_Rais_Municipio

                        Case "4307005"

                            Pasta_Schema = "Erechim_RS"

                        Case "4108304"

                            Pasta_Schema = "Foz_Iguacu_PR"

                        Case "5208707"

                            MsgBox("Consulta Lote NFS-e não Disponível para GOIANIA!", vbExclamation, My.Application.Info.Title)
                            Consulta_Situacao_Lote_NFSE_WS = False
                            Exit Function

                        Case "3136702"

                            Pasta_Schema = "Juiz_Fora_MG"

                        Case "1600303"

                            Pasta_Schema = "Macapa_AP"

                        Case "4115200"

                            Pasta_Schema = "Maringa_PR"

                        Case "2408102"

                            Pasta_Schema = "Natal_RN"

                        Case "2611606"

                            Pasta_Schema = "Recife_PE"

                        Case "2927408"

                            Pasta_Schema = "Salvador_BA"

                        Case "1600600"

                            Pasta_Schema = "Santana_AP"

                        Case "4318705"

                            Pasta_Schema = "Sao_Leopoldo_RS"

                        Case "3534708"

                            Pasta_Schema = "Ourinhos_SP"

                        Case Else

                            MsgBox("Consulta Lote NFS-e não Disponível para o Município Atual.!", vbExclamation, My.Application.Info.Title)
                            Consulta_Situacao_Lote_NFSE_WS = False
                            Exit Function

                    End Select

            End Select

            ' Same file check as before, now for the schema name returned by the batch lookup.
            If File.Exists(My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & Pasta_Schema & "\" & NmSchema & ".xsd") = False Then
                MsgBox("Arquivo de Schema XSD para Consulta Lote NFS-e por RPS não Existe.", vbExclamation, My.Application.Info.Title)
                Consulta_Situacao_Lote_NFSE_WS = False
                Exit Function
            End If

            ' As in the status phase, only "NÃO CONFIGURADO" and blank stop here; Case Else lets
            ' any other value through.
            Select Case Ds_Software_NFSE

                Case "ABASE"

                    '  Não Valida
                Case "AGILI"

                    'NÃO VALIDA

                Case "AGILI BLUE"

                    '  Não Valida
                Case "BOA-NOTA"

                    'NÃO VALIDA

                Case "DSFNET"

                    'NÃO VALIDA

                Case "DUETO"

                    'NÃO VALIDA

                Case "EQUIPLANO"

                    'NÃO VALIDA

                Case "FINTELISS"

                    'NÃO VALIDA

                Case "FLY-NOTA"

                    'NÃO VALIDA

                Case "GINFES"

                    'NÃO VALIDA

                Case "GOVBR"

                    'NÃO VALIDA

                Case "GOVERNA"

                    'NÃO VALIDA

                Case "ISISS"

                    'NÃO VALIDA

                Case "ISSINTEL"

                    'NÃO VALIDA

                Case "ISSNET"

                    'NÃO VALIDA

                Case "ISS ONLINE"

                    '  Não Valida
                Case "MODERNA"

                    'NÃO VALIDA

                Case "NOTACONTROL"

                    'NÃO VALIDA

                Case "NOTA LEGAL"

                    'NÃO VALIDA

                Case "PRÓPRIO DO MUNICÍPIO"

                    'NÃO VALIDA

                Case "PUBLICA"

                    'NÃO VALIDA

                Case "SIMPLISS"

                    'NÃO VALIDA

                Case "WEBISS"

                    'NÃO VALIDA

                Case "NÃO CONFIGURADO"

                    MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", vbExclamation, My.Application.Info.Title)
                    Consulta_Situacao_Lote_NFSE_WS = False
                    Exit Function

                Case ""

                    MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", vbExclamation, My.Application.Info.Title)
                    Consulta_Situacao_Lote_NFSE_WS = False
                    Exit Function

                Case Else

                    'NÃO VALIDA

            End Select

            ' Builds the batch request from the same record code, document number and provider
            ' used for the status request.
            objNotas.XML_Consulta_NFSE_Lote(Me.lbl_Cod.Text, ed_Documento.Text, Ds_Software_NFSE)

            Select Case Ds_Software_NFSE

                ' The path validated is the same consSitNFSe.xml used in the status phase, now
                ' checked against the batch schema in Pasta_Schema. Unlike that phase, PRÓPRIO DO
                ' MUNICÍPIO is validated for every code, and MODERNA is not in the list.
                Case "ABASE", "AGILI", "AGILI BLUE", "BOA-NOTA", "DSFNET", "DUETO", "EQUIPLANO", "FINTELISS", "FLY-NOTA", "GINFES", "GOVBR", "ISISS", "ISSINTEL", "ISSNET", "NOTACONTROL-ABRASF", "NOTA LEGAL", "PUBLICA", "PRÓPRIO DO MUNICÍPIO", "WEBISS"

                    If objNotas.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\consSitNFSe.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & Pasta_Schema & "\" & NmSchema & ".xsd", Ds_Software_NFSE, 0) = False Then
                        Consulta_Situacao_Lote_NFSE_WS = False
                        Exit Function
                    End If

                Case "NOTACONTROL"

                    'NÃO VALIDA

            End Select

            ' Sends the batch query. Its return is not read, and the function goes on toward a
            ' True result.
            objNotas.WS_Consulta_Lote(Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, Cod_Municipio, 0)

            'DUETO RETORNA RECIBOS PARA NOTAS ENVIADAS POR RPS
            'EQUIPLANO RETORNA RECIBOS PARA NOTAS ENVIADAS POR RPS
            'ISS ONLINE RETORNA RECIBOS PARA NOTAS ENVIADAS POR RPS
            'GOVERNA RETORNA RECIBOS PARA NOTAS ENVIADAS POR RPS
            'PUBLICA RETORNA RECIBOS PARA NOTAS ENVIADAS POR RPS
            'SIMPLISS RETORNA RECIBOS PARA NOTAS ENVIADAS POR RPS

            'NOTA LEGAL E WEBISS JA TRATA O RETORNO
            'NOTA LEGAL RETORNO MUDA A TAG DE Numero_Nota_NFSE
            'WEBISS O TAG DE Numero_Nota_NFSE RETORNA CORRETAMENTE

            Select Case Ds_Software_NFSE

                ' For these two providers the form reloads the record by setting Codigo_Pesquisado
                ' and calling Localizar. IsNumeric guards CLng, which would throw on text such as
                ' "A12"; non-numeric text simply skips the reload.
                Case "NOTA LEGAL", "WEBISS"

                    If IsNumeric(lbl_Cod.Text) = True Then

                        Codigo_Pesquisado = CLng(lbl_Cod.Text)
                        Call Localizar()

                    End If

                Case "PRÓPRIO DO MUNICÍPIO"

                    Select Case objNotas.Cod_Rais_Municipio

                        ' Among municipal systems, only this code reloads the record the same way.
                        ' Other codes, and every provider not handled above, return without a
                        ' reload.
                        Case "4108304" 'Foz_Iguacu_PR

                            If IsNumeric(lbl_Cod.Text) = True Then

                                Codigo_Pesquisado = CLng(lbl_Cod.Text)
                                Call Localizar()

                            End If

                    End Select

            End Select

        Catch ex As Exception

            ' Any exception ends the function with False, after the error is reported.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            Consulta_Situacao_Lote_NFSE_WS = False

        End Try

    End Function

End Class
