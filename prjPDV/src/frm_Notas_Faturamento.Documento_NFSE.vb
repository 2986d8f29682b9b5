' Drives issuing of a service invoice (NFS-e) for the billing entry shown on the form. It first
' checks the provider, the municipality, the license and the RPS status, then the customer's
' credit. It then builds, signs and validates the RPS XML against a provider schema, sends the
' lot, and queries its situation and lot. A jalneMex.nfse object, built from a Conexao that
' carries the main form's session and database handles, does the XML and web service work, and the
' method steers it by Ds_Software_NFSE and the municipality code. The form fields and
' TbNotaFaturamento are the shared state, and Localizar runs with Codigo_Pesquisado set to the
' entry before each check that reads stored NFS-e data. With X_Somente_Gerar_Dados set, the NF-e
' and credit prompts are skipped and a different numbering call is used, and the result reports
' whether the NFS-e reached status 4; otherwise the result is False and the RPS is printed when a
' protocol exists.
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Ports
Imports Pririro.Inicializacao
Imports BemaFiscal
Imports ADODB
Imports System.Threading
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Management
Imports Pririro
Imports Pririro._32.API.ECF
Imports Mivorio.SuporteOnline
Imports Mivorio.Mapper
Imports TalneTix.Entities.Classes
Imports TalneTix.Negocios
Imports TalneTix.Design.ViewModels.Base
Imports TalneTix.Repositorio.Repositorios
Imports Reports = TalneTix.Repositorio.Repositorios.Reports
Imports TalneTix.Utilitarios.ExtMetodos
Imports System.ComponentModel.DataAnnotations
Imports Mivorio.SATCFe
Imports Mivorio.SATCFe.Resources
Imports Mivorio.SATCFe.Extensions
Imports Mivorio.SATCFe.Tipos
Imports Procedures = TalneTix.Utilitarios.Procedures
Imports TalneTix.Entities.Classes.Tabelas
Imports System.Xml
Imports TalneTix.Utilitarios
Imports TalneTix.Design

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' X_Somente_Gerar_Dados selects the data-only mode. That mode skips the NF-e and credit
    ''' prompts, takes the lot series from Cod_Serie_Enviar_Dados_NFSE and numbers the entry through
    ''' Documento_NotaFiscal_Numero_Enviar_NFSE. True is returned only in that mode, either when the
    ''' service value is zero or when CD_STATUS_NFSE ends at 4; every other path leaves the False
    ''' set below.
    ''' </summary>
    Private Function Documento_NFSE(ByVal X_Somente_Gerar_Dados As Boolean) As Boolean
        Try

            ' Every Exit Function and the Catch path return this False; only the two Return True
            ' statements give another result.
            Documento_NFSE = False

            ' Conexao carries the main form's status bar, user, period, state, menus and error
            ' provider, plus the shared database connections and the company, branch and user
            ' codes, into the jalneMex.nfse object, so the XML builders and web service calls
            ' there work in the same session as this form.
            Dim Conexao As New jalneMex.Conexao
            Conexao.Ds_Usuario = frm_Principal.st_Usuario.Text
            Conexao.Ds_Periodo = frm_Principal.st_Periodo.Text
            Conexao.Ds_UF = frm_Principal.st_UF.Text
            Conexao.st_Status_Principal = frm_Principal.st_Status
            Conexao.Tag_Exportacao = ""
            Conexao.frm_Pai_Principal = frm_Principal
            Conexao.CnBanco_Principal = CnBanco
            Conexao.CnBanco_Log_Principal = CnBanco_Log
            Conexao.X_Database_Log_Principal = X_Database_Log
            Conexao.Codigo_Empresa_Principal = Codigo_Empresa
            Conexao.Codigo_Filial_Principal = Codigo_Filial
            Conexao.Codigo_Usuario_Principal = Codigo_Usuario
            Conexao.ErrorProvider_Principal = frm_Principal.ErrorProvider
            Conexao.img_Menus_Principal = frm_Principal.img_Menus
            Conexao.sta_Menu_Principal = frm_Principal.sta_Menu
            ' Outgoing web service calls made by the nfse object use the proxy returned by
            ' Procedures.Get_Proxy.
            Conexao.Proxy_Principal = Procedures.Get_Proxy()
            Conexao.X_Adiciona_Forma_Pagamento_Parcela_XML_NFSE_Principal = X_Adiciona_Forma_Pagamento_Parcela_XML_NFSE

            ' X_Layouts and X_Schemas are filled by NFSE.WebService for each operation,
            ' X_Schemas_XSD names the schema folder, and X_Cod_Municipio, despite its name, ends
            ' up holding the branch CNPJ digits.
            Dim X_Schemas As String = "", X_Layouts As String = "", X_Schemas_XSD As String = "", _
                X_Cod_Municipio As String = ""

            ' The nfse object gets the document number and entry code as they are on screen now;
            ' its Cod_Rais_Municipio is read right after, to decide which municipality rules
            ' apply.
            Dim NFSE As New jalneMex.nfse(Conexao)
            NFSE.Nr_Documento = ed_Documento.Text
            NFSE.Cod_Lancamento = lbl_Cod.Text

            ' Providers are screened before anything is changed in the database. Those in the
            ' first list are handled only through the RPS export menu, and for the municipality's
            ' own system the municipality code decides between export-only, supported and
            ' unsupported. Any other provider passes through unchanged.
            Select Case Ds_Software_NFSE

                Case "CONAM", "GEFISCO", "IPM", "MODERNA", "NOTABLU", "SIGISS", "SIMPLISS"

                    MsgBox("NFS-e deve ser Gerada Através do [ Menu Arquivos / Exportar RPS NFS-e ] de Acordo com o Módulo NFS-e Configurado no Cadastro da Filial.!", vbExclamation, My.Application.Info.Title)
                    Exit Function
                Case "PRÓPRIO DO MUNICÍPIO"
                    Select Case NFSE.Cod_Rais_Municipio

                        Case "4300406", "4304705", "4205407", "4209102", "3136702"
                            MsgBox("NFS-e deve ser Gerada Através do [ Menu Arquivos / Exportar RPS NFS-e ] de Acordo com o Módulo NFS-e Configurado no Cadastro da Filial.!", vbExclamation, My.Application.Info.Title)
                            Exit Function
                        ' These codes pass with no action, and each of them has its own schema
                        ' folder in the mapping further down.
                        Case "3506508", "4307005", "4108304", "5208707", "1600303", "4115200", "2408102", "3534401", "3534708", "2611606", "2927408", "1600600", "4318705", "3205002", "3550308"

                        Case Else
                            ' A municipality's own system with a code not listed above is not
                            ' supported at all.
                            MsgBox("NFS-e não Disponível para o Município Atual.!", vbExclamation, My.Application.Info.Title)
                            Exit Function

                    End Select

            End Select

            ' Label.ToString returns the type name followed by the label text, so IndexOf here
            ' searches the RPS status text. A cancelled NFS-e cannot be processed again.
            If lbl_RPS.ToString().IndexOf("NFS-e CANCELADA") >= 0 Then

                MsgBox("Não é Possível Faturar uma NFS-e Cancelada!", vbExclamation, My.Application.Info.Title)
                Exit Function

            End If

            ' The text is compared to zero through implicit conversion, so non-numeric text raises
            ' an error that the Catch reports. A zero or negative service value is an error in
            ' normal mode, but in data-only mode it counts as nothing to send and returns True.
            If ed_VlServicos.Text <= 0 Then

                If X_Somente_Gerar_Dados = False Then

                    MsgBox("O Valor de Serviços Igual a 0 (Zero). Processo NFS-e não pode ser Realizado.", vbExclamation, My.Application.Info.Title)

                Else

                    Return True

                End If

                Exit Function

            End If

            ' All of the work below needs a numeric entry code; with no entry loaded the function
            ' returns False without a message.
            If IsNumeric(lbl_Cod.Text) Then

                If X_Somente_Gerar_Dados = False Then

                    ' An entry that already carries an NF-e number cannot also become an NFS-e.
                    ' This check is skipped in data-only mode.
                    If Trim(ed_NFE.Text) <> "" Then

                        MsgBox("Lançamento Atual foi Gerado na Modalidade de NF-e!" & vbNewLine & "Não é Possível Gerar a NFS-e.", vbExclamation, My.Application.Info.Title)

                        Exit Function

                    End If

                End If

                'MENSAGEM PARA O USUARIO SE A PARAMETRIZACAO NAO PERMITE O USO DO SOFTWARRE!

                If X_Nfse_Licenca <> "True" Then

                    ' X_Nfse_Licenca is compared as the string "True", so any other value,
                    ' including an empty one, blocks the module.
                    MsgBox("Módulo [ NFS-e ] não Habilitado na Licença da Aplicação!", vbExclamation, My.Application.Info.Title)
                    Exit Function
                End If

                'POR DEFINICAO DO USUARIO A ROTINA SERA ENCERRADA.
                If lbl_RPS.ToString().IndexOf("LOTE NFS-e PROCESSADO COM SUCESSO") >= 0 Then

                    ' A lot already processed successfully is never resent. The user may only
                    ' print the RPS through Relatorio_RPS.
                    If MsgBox("NFS-e já encontra-se com Protocolo de Transmissão." & vbCr & "Deseja Imprimir a RPS?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                        Exit Function
                    Else
                        Call Relatorio_RPS()
                        Exit Function
                    End If
                ElseIf lbl_RPS.ToString().IndexOf("LOTE NFS-e NÃO PROCESSADO.") >= 0 Or lbl_RPS.ToString().IndexOf("LOTE NFS-e PROCESSADO COM ERRO.") >= 0 Then
                    ' When a lot was sent but is unprocessed or failed, the routine does not
                    ' retransmit. It offers a situation query and then ends whatever the answer,
                    ' offering to print only if the query succeeds and lbl_RPS afterwards shows
                    ' success.
                    If MsgBox("A nota já possui um protocolo associado." & vbCr & "Recomenda-se consultar a situação da nota" & vbCr & "antes de tentar transmiti-la novamente." & vbCr & "Deseja consultar a situação da nota?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                        Dim X_Retorno_Consulta_Lote = Consulta_Situacao_Lote_NFSE_WS()
                        If X_Retorno_Consulta_Lote Then
                            If lbl_RPS.ToString().IndexOf("LOTE NFS-e PROCESSADO COM SUCESSO") >= 0 Then
                                If MsgBox("NFS-e já encontra-se com Protocolo de Transmissão." & vbCr & "Deseja Imprimir a RPS?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                                    Exit Function
                                Else
                                    Call Relatorio_RPS()
                                    Exit Function
                                End If
                            End If
                        End If
                        Exit Function
                    End If
                End If

                '[FIM]**************************************************

                If X_Somente_Gerar_Dados = False Then
                    ' The pending-receivables check runs only when X_Exibir_Pendecia_Financeira is
                    ' set, and it searches the customer's titles with a balance above zero. If any
                    ' are found, the user must obtain authorization or the process ends.
                    If X_Exibir_Pendecia_Financeira Then
                        If Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True) = True Then

                            If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                                ' frm_Chamou is set to this form's name before
                                ' frm_Autoriza_Credito is opened, and X_Autorizou_Credito is read
                                ' only after that call returns. The authorization result reaches
                                ' this check only in that order.
                                frm_Chamou = Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                                If X_Autorizou_Credito = False Then
                                    Exit Function
                                End If

                            Else

                                Exit Function
                            End If
                        End If
                    End If

                    ' Credit limit validation defaults to on. An entry imported from an order or a
                    ' quote takes the matching setting instead, and when both codes are numeric
                    ' the quote setting wins because it is assigned last.
                    X_Validar_Limite_Credito = True

                    If IsNumeric(TbNotaFaturamento!CD_PEDIDO.Value) Then
                        X_Validar_Limite_Credito = X_Validar_Credito_Pedido_Importado
                    End If

                    If IsNumeric(TbNotaFaturamento!CD_ORCAMENTO.Value) Then
                        X_Validar_Limite_Credito = X_Validar_Credito_Orcamento_Importado
                    End If

                    If X_Validar_Limite_Credito Then

                        ' A False result from the credit-limit check on the note total leads to
                        ' the same authorization flow as the pendency check above.
                        If Verifica_Limite_Credito(True, txt_FrPagto.Text, txt_Cliente.Text, ed_VlTotalNF.Text, "TBL_NOTAS_FATURAMENTO") = False Then

                            If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                                frm_Chamou = Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                                If X_Autorizou_Credito = False Then
                                    Exit Function
                                End If

                            Else

                                Exit Function
                            End If
                        End If
                    End If
                End If

                ' Codigo_Pesquisado is set to the entry code and Localizar is called. The same
                ' pair is repeated after each step that changes the entry in the database, before
                ' TbNotaFaturamento fields such as NR_PROTOCOLO_NFSE are read.
                Codigo_Pesquisado = lbl_Cod.Text
                Localizar()

                'PEGANDO O NOME DO CERTIFICADO
                If Trim(Ds_Nome_Certificado) = "" Then
                    ' The certificate name is cached in Ds_Nome_Certificado for later calls. When
                    ' none is stored yet, it is taken from Busca_Nome_X509, and an empty answer
                    ' ends the process.
                    Ds_Nome_Certificado = NFSE.Busca_Nome_X509()
                    If Trim(Ds_Nome_Certificado) = "" Then
                        Exit Function
                    End If
                End If

                'FUNCAO PARA CARREGAR E SELECIONAR O AMBIENTE DE PRODUCAO.
                NFSE.Ds_Nome_Certificado = Ds_Nome_Certificado
                ' The certificate name is assigned to the nfse object before Ambiente_NFSE runs.
                NFSE.Ambiente_NFSE()

                frm_Principal.st_Status.Text = "Aguarde... Buscando Schema NFS-e."
                ' DoEvents lets the new status text repaint before the next blocking step; the
                ' same pattern follows every status message below.
                Call Application.DoEvents()

                ' The three values are cleared before WebService fills X_Layouts and X_Schemas for
                ' RecepcionarLoteRps. An empty X_Layouts afterwards means no send schema is
                ' configured.
                X_Schemas = ""
                X_Layouts = ""
                X_Schemas_XSD = ""

                If NFSE.WebService("RecepcionarLoteRps", X_Layouts, X_Schemas, True) = False Then
                    Exit Function
                End If

                If Trim(X_Layouts) = "" Then
                    MsgBox("Arquivo de Schema XSD não Configurado para Envio de NFS-e.", vbExclamation, My.Application.Info.Title)
                    Exit Function
                End If

                'VERIFICA SE O ARQUIVO DE ESQUEMA REALMENTE EXISTE.(XSD)

                Select Case Ds_Software_NFSE
                    ' X_Schemas_XSD is the folder under NFSe\Schemas that holds the provider's XSD
                    ' files. Most providers map to a fixed folder, and for the municipality's own
                    ' system the folder is chosen by municipality code. A provider not listed
                    ' leaves it empty.
                    Case "ABASE"
                        X_Schemas_XSD = "ABASE"
                    Case "AGILI"
                        X_Schemas_XSD = "AGILI"
                    Case "AGILI BLUE"
                        X_Schemas_XSD = "AGILI BLUE"
                    Case "BOA-NOTA"
                        X_Schemas_XSD = "BoaNota"
                    Case "DBSELLER"
                        X_Schemas_XSD = "DBSELLER"
                    Case "DSFNET"
                        X_Schemas_XSD = "DSFNET"
                    Case "DUETO"
                        X_Schemas_XSD = "DUETO"
                    Case "EQUIPLANO"
                        X_Schemas_XSD = "EQUIPLANO"
                    Case "E-TRANSPARENCIA"
                        X_Schemas_XSD = "E-TRANSPARENCIA"
                    Case "FINTELISS"
                        X_Schemas_XSD = "FIntelISS"
                    Case "FLY-NOTA"
                        X_Schemas_XSD = "FlyNota"
                    Case "GINFES"
                        X_Schemas_XSD = "Ginfes"
                    Case "GOVBR"
                        X_Schemas_XSD = "GOVBR"
                    Case "INFISC"
                        X_Schemas_XSD = "INFISC"
                    Case "ISISS"
                        X_Schemas_XSD = "ISISS"
                    Case "ISSINTEL"
                        X_Schemas_XSD = "IssIntel"
                    Case "ISSNET"
                        X_Schemas_XSD = "IssNet"
                    Case "MODERNA"
                        X_Schemas_XSD = "MODERNA"
                    Case "NOTACONTROL"
                        X_Schemas_XSD = "NotaControl"
                    Case "NOTA LEGAL"
                        X_Schemas_XSD = "NotaLegal"
                    Case "PUBLICA"
                        X_Schemas_XSD = "PUBLICA"
                    Case "SIMPLISS"
                        X_Schemas_XSD = "SIMPLISS"
                    Case "WEBISS"
                        X_Schemas_XSD = "WebIss"
                    Case "PRÓPRIO DO MUNICÍPIO"
                        Select Case NFSE.Cod_Rais_Municipio
                            Case "3506508"
                                X_Schemas_XSD = "Birigui_SP"
                            Case "4307005"
                                X_Schemas_XSD = "Erechim_RS"
                            Case "4108304"
                                X_Schemas_XSD = "Foz_Iguacu_PR"
                            Case "5208707"
                                X_Schemas_XSD = "Goiania_GO"
                            Case "3136702"
                                X_Schemas_XSD = "Juiz_Fora_MG"
                            Case "1600303"
                                X_Schemas_XSD = "Macapa_AP"
                            Case "4115200"
                                X_Schemas_XSD = "Maringa_PR"
                            Case "2408102"
                                X_Schemas_XSD = "Natal_RN"
                            Case "3534401"
                                X_Schemas_XSD = "Osasco_SP"
                            Case "3534708"
                                X_Schemas_XSD = "Ourinhos_SP"
                            Case "2611606"
                                X_Schemas_XSD = "Recife_PE"
                            Case "2927408"
                                X_Schemas_XSD = "Salvador_BA"
                            Case "1600600"
                                X_Schemas_XSD = "Santana_AP"
                            Case "4318705"
                                X_Schemas_XSD = "Sao_Leopoldo_RS"
                            Case "3205002"
                                X_Schemas_XSD = "Serra_ES"
                            Case "3550308"
                                X_Schemas_XSD = "Sao_Paulo_SP"
                        End Select
                End Select

                frm_Principal.st_Status.Text = "Aguarde... Buscando CNPJ Empresa."
                Call Application.DoEvents()

                ' This holds the branch's NR_CPFCNPJ from SEL_EMPRESAS_FILIAIS with dots, slashes
                ' and dashes removed, so "12.345.678/0001-90" becomes "12345678000190". That digit
                ' string is part of every RPS file name built below.
                X_Cod_Municipio = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, "NR_CPFCNPJ", "SEL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial, "", "", False)
                X_Cod_Municipio = Replace(X_Cod_Municipio, ".", "")
                X_Cod_Municipio = Replace(X_Cod_Municipio, "/", "")
                X_Cod_Municipio = Replace(X_Cod_Municipio, "-", "")

                Select Case Ds_Software_NFSE
                    ' These five providers work without a local send XSD, so the file check is
                    ' skipped. For every other provider, NFSe\Schemas\<folder>\<layout>.xsd under
                    ' the application directory must exist.
                    Case "CONSIST e.ISS", "E-TRANSPARENCIA", "IPM WS", "ISS ONLINE", "GOVERNA"

                    Case Else

                        If File.Exists(My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd") = False Then
                            MsgBox("Arquivo de Schema XSD não Existe para Envio de NFS-e.", vbExclamation, My.Application.Info.Title)
                            Exit Function
                        End If

                End Select

                Select Case Ds_Software_NFSE
                    ' An unconfigured provider, either the explicit marker text or an empty value,
                    ' stops the process here.
                    Case "NÃO CONFIGURADO"
                        MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", vbExclamation, My.Application.Info.Title)
                        Exit Function
                    Case ""
                        MsgBox("Módulo de Recepção da NFS-e não Configurado no Cadastro da Filial!", vbExclamation, My.Application.Info.Title)
                        Exit Function
                End Select

                'Ao inserir neste IF o nome da distribuidora, lembre-se de alterar tambem o createxmlPadrao no mdl_nfse do arquivos.
                Select Case Ds_Software_NFSE

                    ' CONSIST e.ISS has an extra step: an RPS numbered "1" is built and sent to
                    ' the validation web service, and a False result stops the process before the
                    ' entry is invoiced.
                    Case "CONSIST e.ISS"

                        Call NFSE.XML_VALIDA_RPS_NFE(lbl_Cod.Text, "1", Ds_Software_NFSE, X_Cod_Municipio)

                        If NFSE.WS_Enviar_Validacao_NFE(Ds_Nome_Certificado, Ds_Software_NFSE, "1", X_Schemas, X_Cod_Municipio, 0) = False Then
                            Exit Function
                        End If
                End Select

                ' When the entry is not yet invoiced (document not numeric or status other than
                ' 2), a trial RPS numbered "1" is built and checked, so schema errors stop the
                ' process before Documento_NotaFiscal runs. An already invoiced entry skips this
                ' trial.
                If IsNumeric(ed_Documento.Text) = False Or ed_Status.Text <> 2 Then

                    Call NFSE.XML_RPS(lbl_Cod.Text, "1", Ds_Software_NFSE, X_Cod_Municipio, Ds_Nome_Certificado, NFSE.Cod_Rais_Municipio)

                    Select Case Ds_Software_NFSE

                        Case "ABASE"

                            ' ABASE is validated without signing. The generated
                            ' rps_<digits>_1_.xml is checked, and on failure the XML is recorded
                            ' in the database and the process ends.
                            If NFSE.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\Validacao\rps_" & X_Cod_Municipio & "_1_.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd", Ds_Software_NFSE, 0) = False Then
                                Call NFSE.Grava_XML_DataBase(lbl_Cod.Text, ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Validacao\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml")
                                Exit Function
                            End If

                        ' For these five providers the trial XML is only recorded in the database,
                        ' with no signing or schema validation.
                        Case "CONSIST e.ISS", "E-TRANSPARENCIA", "IPM WS", "ISS ONLINE", "GOVERNA"

                            Call NFSE.Grava_XML_DataBase(lbl_Cod.Text, ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Geradas\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml")

                        Case Else

                            ' Assinar_XML returns a non-empty string when it signs the trial RPS
                            ' into the Validacao folder. With an empty result the validation block
                            ' is skipped and the flow goes on to invoicing.
                            If NFSE.Assinar_XML("1", My.Application.Info.DirectoryPath & "\NFSe\Geradas\rps_" & X_Cod_Municipio & "_1_.xml", Ds_Nome_Certificado, "Validacao", "Id", 0, X_Cod_Municipio) <> "" Then

                                'VALIDA A ASSINATURA

                                Select Case Ds_Software_NFSE

                                    Case "AGILI", "AGILI BLUE", "BOA-NOTA", "DBSELLER", "DSFNET", "DUETO", "EQUIPLANO", "FINTELISS", "FLY-NOTA", "GINFES", "GOVBR", "INFISC", "ISISS", "ISSINTEL", "ISSNET", "MODERNA", "NOTACONTROL-ABRASF", "NOTA LEGAL", "PUBLICA", "SIMPLISS", "WEBISS"

                                        If NFSE.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\Validacao\rps_" & X_Cod_Municipio & "_1_.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd", Ds_Software_NFSE, 0) = False Then
                                            Call NFSE.Grava_XML_DataBase(lbl_Cod.Text, ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Validacao\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml")
                                            Exit Function
                                        End If

                                    Case "PRÓPRIO DO MUNICÍPIO"

                                        Select Case NFSE.Cod_Rais_Municipio
                                            ' These three municipality codes are signed but not
                                            ' schema-validated.
                                            Case "3506508", "3534708", "3205002"

                                            Case Else

                                                If NFSE.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\Validacao\rps_" & X_Cod_Municipio & "_1_.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd", Ds_Software_NFSE, 0) = False Then
                                                    Call NFSE.Grava_XML_DataBase(lbl_Cod.Text, ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Validacao\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml")
                                                    Exit Function
                                                End If
                                        End Select

                                    ' Plain NOTACONTROL is recorded without validation, while
                                    ' NOTACONTROL-ABRASF goes through the XSD check above.
                                    Case "NOTACONTROL"
                                        Call NFSE.Grava_XML_DataBase(lbl_Cod.Text, ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Validacao\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml")

                                End Select

                            End If

                    End Select

                End If

                If X_Somente_Gerar_Dados = False Then

                    ' Normal mode invoices the entry through Documento_NotaFiscal, and data-only
                    ' mode assigns the number through Documento_NotaFiscal_Numero_Enviar_NFSE.
                    ' ed_Documento and ed_Status are tested again after the lot step.
                    Call Documento_NotaFiscal(False, True, False)

                Else

                    Call Documento_NotaFiscal_Numero_Enviar_NFSE()

                End If

                ' The next lot number comes from the series row for the company and branch. ISNULL
                ' turns a missing value into 0, and value + 1 is written both to the entry and
                ' back to the series: a stored 41 makes both 42, and NULL makes both 1.
                Dim RsNFSE_Lote As New Recordset
                Dim X_Sql As String = ""

                frm_Principal.st_Status.Text = "Aguarde... Buscando Número do Lote NFS-e."
                Call Application.DoEvents()

                With RsNFSE_Lote
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Normal mode takes the series from txt_SerieNF, and data-only mode uses
                    ' Cod_Serie_Enviar_Dados_NFSE. The same choice is repeated in the UPDATE
                    ' below, so the row that was read is the row that is advanced.
                    If X_Somente_Gerar_Dados = False Then
                        X_Sql = "SELECT ISNULL(NR_LOTE_NFSE,0) AS NR_LOTE_NFSE FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " & _
                                "WHERE (CD_SERIE = " & CLng(txt_SerieNF.Text) & ") AND " & _
                                "(CD_EMPRESA = " & Codigo_Empresa & ") AND " & _
                                "(CD_FILIAL = " & CLng(ed_Filial.Text) & ")"
                    Else
                        X_Sql = "SELECT ISNULL(NR_LOTE_NFSE,0) AS NR_LOTE_NFSE FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " & _
                                "WHERE (CD_SERIE = " & Cod_Serie_Enviar_Dados_NFSE & ") AND " & _
                                "(CD_EMPRESA = " & Codigo_Empresa & ") AND " & _
                                "(CD_FILIAL = " & CLng(ed_Filial.Text) & ")"
                    End If

                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, RsNFSE_Lote, X_Sql)
                    ' The Finally closes the recordset whether the updates succeed or raise, and
                    ' an exception still reaches the outer Catch.
                    Try

                    X_Sql = String.Empty

                    frm_Principal.st_Status.Text = "Aguarde... Gerando Número do Lote NFS-e."
                    Call Application.DoEvents()

                    ' !NR_LOTE_NFSE reads the open recordset, so both UPDATEs must run before the
                    ' Finally closes it.
                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET NR_LOTE_NFSE = " & !NR_LOTE_NFSE.Value + 1 & " WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

                    ' Each direct UPDATE of this entry's row in TBL_NOTAS_FATURAMENTO is followed
                    ' by GravarMD5 with the same CD_LANCAMENTO filter.
                    Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

                    With frm_Principal
                        .st_Status.Text = "Aguarde... Atualizando Última Lote NFS-e."
                        Call Application.DoEvents()
                    End With

                    If X_Somente_Gerar_Dados = False Then
                        CnBanco.Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_LOTE_NFSE = " & !NR_LOTE_NFSE.Value + 1 & " WHERE (CD_SERIE = " & CLng(txt_SerieNF.Text) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")")
                    Else
                        CnBanco.Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_LOTE_NFSE = " & !NR_LOTE_NFSE.Value + 1 & " WHERE (CD_SERIE = " & Cod_Serie_Enviar_Dados_NFSE & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")")
                    End If

                    Finally
                    .Close()
                    End Try
                End With

                'FIM DA BUSCA DO LOTE.


                If IsNumeric(ed_Documento.Text) = False Or ed_Status.Text <> 2 Then

                    ' The invoicing test is repeated after Documento_NotaFiscal: unless the entry
                    ' now has a numeric document and status 2, nothing is sent.
                    MsgBox("Lançamento Atual ainda não foi Faturado. Processo não pode ser Realizado.", vbExclamation, My.Application.Info.Title)
                    Exit Function

                Else

                    If Trim(Ds_Software_NFSE) = "" Then
                        MsgBox("Software Validador da NFS-e não Configurado!" & vbNewLine & "Verifique o Cadastro da Filial.", vbExclamation, My.Application.Info.Title)
                        Exit Function
                    End If

                    Call NFSE.XML_RPS(lbl_Cod.Text, ed_Documento.Text, Ds_Software_NFSE, X_Cod_Municipio, Ds_Nome_Certificado, NFSE.Cod_Rais_Municipio)

                    Select Case Ds_Software_NFSE
                        Case "CONSIST e.ISS", "E-TRANSPARENCIA", "IPM WS", "ISS ONLINE", "GOVERNA"
                            ' The five unsigned providers store the generated file from the
                            ' Geradas folder.
                            Call NFSE.Grava_XML_DataBase(lbl_Cod.Text, ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Geradas\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml")
                        Case Else

                            'VALIDA A ASSINATURA

                            If NFSE.Assinar_XML(ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Geradas\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml", Ds_Nome_Certificado, "Assinadas", "Id", 0, X_Cod_Municipio) <> "" Then
                                Select Case Ds_Software_NFSE

                                    Case "ABASE", "AGILI", "AGILI BLUE", "BOA-NOTA", "DBSELLER", "DSFNET", "DUETO", "EQUIPLANO", "FINTELISS", "FLY-NOTA", "GINFES", "GOVBR", "INFISC", "ISISS", "ISSINTEL", "ISSNET", "MODERNA", "NOTACONTROL-ABRASF", "NOTA LEGAL", "PUBLICA", "SIMPLISS", "WEBISS"
                                        If NFSE.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\Assinadas\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd", Ds_Software_NFSE, 0) = False Then
                                            Exit Function
                                        Else
                                            Call NFSE.Grava_XML_DataBase(lbl_Cod.Text, ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Assinadas\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml")
                                        End If

                                    Case "PRÓPRIO DO MUNICÍPIO"
                                        Select Case NFSE.Cod_Rais_Municipio
                                            Case "3506508", "3534708", "3205002"

                                            Case Else
                                                If NFSE.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\Assinadas\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd", Ds_Software_NFSE, 0) = False Then
                                                    Exit Function
                                                Else
                                                    Call NFSE.Grava_XML_DataBase(lbl_Cod.Text, ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Assinadas\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml")
                                                End If
                                        End Select

                                    Case "NOTACONTROL"
                                        Call NFSE.Grava_XML_DataBase(lbl_Cod.Text, ed_Documento.Text, My.Application.Info.DirectoryPath & "\NFSe\Assinadas\rps_" & X_Cod_Municipio & "_" & ed_Documento.Text & "_.xml")
                                End Select

                            End If

                    End Select

                End If

                ' Every Exit Function from here on is preceded by Loading_Fim, which closes the
                ' loading indicator opened here.
                Call Loading_Inicia()

                ' Success of the send is judged later from NR_PROTOCOLO_NFSE on the reloaded
                ' entry, not from this call.
                NFSE.WS_Enviar(Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, X_Schemas, X_Cod_Municipio, 0)

                'PESQUISA O REGISTRO ATUAL.
                Codigo_Pesquisado = lbl_Cod.Text

                Localizar()

                'GERAR O XML DA CONSULTA LOTE DA NFS-e

                Select Case Ds_Software_NFSE

                    ' Only the providers listed here have their lot queried after sending;
                    ' NOTACONTROL and any unlisted provider go straight to the final reload.
                    Case "ABASE", "AGILI", "AGILI BLUE", "BOA-NOTA", "CONSIST e.ISS", "DBSELLER", "DSFNET", "DUETO", "EQUIPLANO", "E-TRANSPARENCIA", "FINTELISS", "FLY-NOTA", "GINFES", "GOVBR", "GOVERNA", "INFISC", "ISISS", "ISSINTEL", "ISSNET", "ISS ONLINE", "MODERNA", "NOTA LEGAL", "PUBLICA", "PRÓPRIO DO MUNICÍPIO", "SIMPLISS", "WEBISS"

                        Select Case Ds_Software_NFSE
                            ' ISS ONLINE and GOVERNA skip the situation-query layout lookup and
                            ' the protocol check.
                            Case "ISS ONLINE", "GOVERNA"

                            Case Else

                                ' X_Layouts is replaced with the ConsultarSituacaoLoteRps layout,
                                ' which the situation query below is validated against.
                                If NFSE.WebService("ConsultarSituacaoLoteRps", X_Layouts, X_Schemas, True) = False Then
                                    Call Loading_Fim()
                                    Exit Function
                                End If

                                Select Case Ds_Software_NFSE
                                    ' CONSIST e.ISS and E-TRANSPARENCIA still need the layout
                                    ' lookup to succeed but skip the local XSD checks.
                                    Case "CONSIST e.ISS", "E-TRANSPARENCIA"

                                    Case Else

                                        If Trim(X_Layouts) = "" Then
                                            MsgBox("Arquivo de Schema XSD para Consulta NFS-e não Configurado.", vbExclamation, My.Application.Info.Title)
                                            Call Loading_Fim()
                                            Exit Function
                                        End If

                                        If File.Exists(My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd") = False Then
                                            MsgBox("Arquivo de Schema XSD para Consulta NFS-e não Existe.", vbExclamation, My.Application.Info.Title)
                                            Call Loading_Fim()
                                            Exit Function
                                        End If

                                End Select

                                Codigo_Pesquisado = lbl_Cod.Text

                                Localizar()

                                ' With no protocol stored on the entry there is nothing to query,
                                ' so the process ends with the result still False.
                                If IsDBNull(TbNotaFaturamento!NR_PROTOCOLO_NFSE.Value) Then
                                    Call Loading_Fim()
                                    Exit Function
                                End If

                        End Select

                        ' These seven municipality codes end after sending, with no wait and no
                        ' query.
                        Dim AvancarProximoPasso As Boolean = True

                        Select Case Ds_Software_NFSE
                            Case "PRÓPRIO DO MUNICÍPIO"
                                Select Case NFSE.Cod_Rais_Municipio
                                    Case "3506508", "3534708", "4307005", "3136702", "1600600", "3534401", "3205002"
                                        AvancarProximoPasso = False
                                End Select
                        End Select

                        If AvancarProximoPasso Then

                            Call Loading_Inicia()

                            ' These are blocking waits on the calling thread before querying: 30 s
                            ' by default, 40 s for GINFES and WEBISS, 50 s for ISSNET, and none
                            ' for NOTA LEGAL.
                            Select Case Ds_Software_NFSE
                                Case "CONSIST e.ISS", "DSFNET", "GOVBR", "MODERNA", "PRÓPRIO DO MUNICÍPIO", "SIMPLISS"
                                    Thread.Sleep(30000)
                                Case "NOTA LEGAL"

                                Case "GINFES", "WEBISS"
                                    Thread.Sleep(40000)
                                Case "ISSNET"
                                    Thread.Sleep(50000)
                                Case Else
                                    Thread.Sleep(30000)
                            End Select

                            Select Case Ds_Software_NFSE

                                ' GOVERNA and CONSIST e.ISS wait above but run no query here.
                                Case "GOVERNA", "CONSIST e.ISS"

                                Case "ISS ONLINE"

                                    ' ISS ONLINE builds and sends the lot query directly, without
                                    ' XSD validation.
                                    Call NFSE.XML_Consulta_NFSE_Lote(lbl_Cod.Text, ed_Documento.Text, Ds_Software_NFSE)
                                    Call NFSE.WS_Consulta_Lote(Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, X_Schemas, 0)

                                Case "INFISC"

                                    ' INFISC sends the situation query without XSD validation,
                                    ' then loads the lot-query layout and checks the protocol, but
                                    ' sends no lot query.
                                    Call NFSE.XML_Consulta_NFSE_Situacao(lbl_Cod.Text, ed_Documento.Text, Ds_Software_NFSE)
                                    Call NFSE.WS_Consulta_Situacao(Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, X_Schemas, 0)

                                    If NFSE.WebService("ConsultarLoteRps", X_Layouts, X_Schemas, True) = False Then
                                        Call Loading_Fim()
                                        Exit Function
                                    End If

                                    If Trim(X_Layouts) = "" Then
                                        MsgBox("Arquivo de Schema XSD para Consulta Lote NFS-e não Configurado.", vbExclamation, My.Application.Info.Title)
                                        Call Loading_Fim()
                                        Exit Function
                                    End If

                                    If File.Exists(My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd") = False Then
                                        MsgBox("Arquivo de Schema XSD para Consulta Lote NFS-e não Existe.", vbExclamation, My.Application.Info.Title)
                                        Call Loading_Fim()
                                        Exit Function
                                    End If

                                    Codigo_Pesquisado = lbl_Cod.Text

                                    Localizar()

                                    If IsDBNull(TbNotaFaturamento!NR_PROTOCOLO_NFSE.Value) Then
                                        Call Loading_Fim()
                                        Exit Function
                                    End If

                                Case Else

                                    ' On the default path, the situation query is validated at
                                    ' NFSe\consSitNFSe.xml against the situation layout still held
                                    ' in X_Layouts. X_Layouts is then replaced by the
                                    ' ConsultarLoteRps layout, and the lot query is validated
                                    ' against that at the same path. The order matters because
                                    ' both validations read X_Layouts.
                                    Call NFSE.XML_Consulta_NFSE_Situacao(lbl_Cod.Text, ed_Documento.Text, Ds_Software_NFSE)

                                    If NFSE.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\consSitNFSe.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd", Ds_Software_NFSE, 0) = False Then
                                        Call Loading_Fim()
                                        Exit Function
                                    End If

                                    Call NFSE.WS_Consulta_Situacao(Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, X_Schemas, 0)

                                    If NFSE.WebService("ConsultarLoteRps", X_Layouts, X_Schemas, True) = False Then
                                        Call Loading_Fim()
                                        Exit Function
                                    End If

                                    If Trim(X_Layouts) = "" Then
                                        MsgBox("Arquivo de Schema XSD para Consulta Lote NFS-e não Configurado.", vbExclamation, My.Application.Info.Title)
                                        Call Loading_Fim()
                                        Exit Function
                                    End If

                                    If File.Exists(My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd") = False Then
                                        MsgBox("Arquivo de Schema XSD para Consulta Lote NFS-e não Existe.", vbExclamation, My.Application.Info.Title)
                                        Call Loading_Fim()
                                        Exit Function
                                    End If

                                    Codigo_Pesquisado = lbl_Cod.Text

                                    Localizar()

                                    If IsDBNull(TbNotaFaturamento!NR_PROTOCOLO_NFSE.Value) Then
                                        Call Loading_Fim()
                                        Exit Function
                                    End If

                                    Select Case Ds_Software_NFSE
                                        Case "WEBISS"
                                            ' WEBISS waits another 40 s before the lot query, 80 s
                                            ' in all after sending.
                                            Thread.Sleep(40000)
                                    End Select

                                    Select Case Ds_Software_NFSE
                                        Case "PRÓPRIO DO MUNICÍPIO"
                                            Select Case NFSE.Cod_Rais_Municipio
                                                ' These two municipality codes stop after the
                                                ' situation query.
                                                Case "5208707", "4115200"

                                                Case Else
                                                    Call NFSE.XML_Consulta_NFSE_Lote(lbl_Cod.Text, ed_Documento.Text, Ds_Software_NFSE)

                                                    If NFSE.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\consSitNFSe.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd", Ds_Software_NFSE, 0) = False Then
                                                        Call Loading_Fim()
                                                        Exit Function
                                                    End If

                                                    Call NFSE.WS_Consulta_Lote(Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, X_Schemas, 0)
                                            End Select
                                        Case Else
                                            Call NFSE.XML_Consulta_NFSE_Lote(lbl_Cod.Text, ed_Documento.Text, Ds_Software_NFSE)

                                            If NFSE.ValidaXml(My.Application.Info.DirectoryPath & "\NFSe\consSitNFSe.xml", My.Application.Info.DirectoryPath & "\NFSe\Schemas\" & X_Schemas_XSD & "\" & X_Layouts & ".xsd", Ds_Software_NFSE, 0) = False Then
                                                Call Loading_Fim()
                                                Exit Function
                                            End If

                                            Call NFSE.WS_Consulta_Lote(Ds_Nome_Certificado, Ds_Software_NFSE, ed_Documento.Text, X_Schemas, 0)
                                    End Select

                            End Select

                        End If

                End Select

                ' The final reload lets TbNotaFaturamento and the protocol field show what the
                ' queries stored before printing or the status test.
                Codigo_Pesquisado = lbl_Cod.Text

                Localizar()

                Cursor.Current = Cursors.Default

                Call Loading_Fim()

                If X_Somente_Gerar_Dados = False Then
                    ' In normal mode the RPS is printed only when a protocol number is shown on
                    ' the form.
                    If Trim(ed_NrProtocoloNFE.Text) <> "" Then

                        Call Relatorio_RPS()

                    End If
                End If

                If X_Somente_Gerar_Dados Then

                    ' Data-only mode reports success only when CD_STATUS_NFSE is 4 after the
                    ' queries.
                    If TbNotaFaturamento!CD_STATUS_NFSE.Value = 4 Then

                        With frm_Principal
                            .st_Status.Text = "Aguarde... Atualizando Observação Dados NFS-e."
                            Call Application.DoEvents()
                        End With

                        ' Protocol and NFS-e number are appended to DS_OBS in SQL. A NULL
                        ' observation becomes "Protocolo NFSe: 123 Numero NFSe: 45", and an
                        ' existing "Obs" becomes "Obs Protocolo NFSe: 123 Numero NFSe: 45".
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO " & _
                                        "SET DS_OBS = CASE WHEN DS_OBS IS NULL THEN 'Protocolo NFSe: ' + CAST(NR_PROTOCOLO_NFSE AS VARCHAR) + " & _
                                                    "' Numero NFSe: ' + CAST(NR_NUMERO_NFSE AS VARCHAR) ELSE " & _
                                                    "DS_OBS + ' Protocolo NFSe: ' + CAST(NR_PROTOCOLO_NFSE AS VARCHAR) + " & _
                                                    "' Numero NFSe: ' + CAST(NR_NUMERO_NFSE AS VARCHAR) END " & _
                                        "WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                        Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

                        Return True
                    Else
                        Return False
                    End If
                End If

            End If

        Catch ex As Exception
            ' Any exception is reported here through Trata_Erros, with the method name added to
            ' the message, and the result stays False.
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Function

End Class
