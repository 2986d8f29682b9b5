' Prints a PAF-ECF identification report on the fiscal printer model selected by
' Codigo_Modelo_Impressora, and offers a menu action that regenerates the current Redução Z
' movement. The identification handler reads the authorized ECF list from ConfigECF.txt and builds
' the report as six strings. It sends them to the printer through the vendor library for that
' model, records an "RG" document, and passes the same text to ExibeDadosTelaNfce. For the SC
' state, ExibeDadosTelaNfce adds PAF-NFCe lines before showing a message box. To do so it may call
' ValidarInformacoesPafNfceArquivoConexao, which reads conexao.xml and turns codes into labels
' with ObterDadosConexaoDadosPafNfce. Both menu handlers refuse to run while
' Get_Cupom_Aberto(True) reports an open receipt, and they send any exception to Trata_Erros.
Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography
Imports Pririro.ECF
Imports Daruma.ECF
Imports Mivorio.ECF
Imports Epson.ECF
Imports OpenFiscal.ECF
Imports Elgin.ECF
Imports Procedures
Imports Funcoes
Imports nMivorio.SATCFe
Imports System.IO
Imports MRG.Controls.UI
Imports SATCFe
Imports Ninject
Imports System.Windows.Threading
Imports Mivorio.Empresaria.DBO
Imports Mivorio.SuporteOnline
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Runtime.InteropServices
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities.Vendas.NotaFiscal
Imports System.Net.WebRequestMethods
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Entities.Configuracoes
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Configuracoes
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio
Imports System.Text.RegularExpressions.Regex
Imports System.Globalization.UnicodeCategory
Imports System.Reflection
Imports Mivorio.Empresarial.Design.ViewModels.NFCe


Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds and prints the identification report. It returns without printing when
    ''' Get_Cupom_Aberto(True) or VerificarReducaoZPendente returns True. Any exception, including a
    ''' missing ConfigECF.txt, skips everything after it: no printing, no "RG" record and no dialog.
    ''' The outer Catch then reports the error.
    ''' </summary>
    Private Sub mnu_Fiscal_IdentificacaoPAF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_IdentificacaoPAF.Click
        Try
            If Get_Cupom_Aberto(True) Then
                Exit Sub
            End If

            If VerificarReducaoZPendente() Then
                Exit Sub
            End If

            Dim _Dados_ECF_Autorizada As String = String.Empty
            Dim _Dados_Laudo_Numero As String = String.Empty
            Dim _Endereco_Desenvolvedora As String = String.Empty
            ' Every printer branch prints these six blocks in the order dadosIdentificacaoPaf,
            ' identificacaoSoftware, then the four mdBemaBiblioteca strings. The on-screen message
            ' joins them in the same order.
            Dim dadosIdentificacaoPaf As String = String.Empty
            Dim identificacaoSoftware As String = String.Empty
            Dim mdBemaBiblioteca001 As String = String.Empty
            Dim mdBemaBiblioteca002 As String = String.Empty
            Dim mdBemaBiblioteca003 As String = String.Empty
            Dim mdBemaBiblioteca004 As String = String.Empty

            st_Status.Text = "Aguarde... Buscando ECFs Autorizadas."
            Dim crypto As New Cryptografia
            Dim achei As Boolean

            ' Only lines whose text before the first colon trims to "ECF Autorizada" are used. The
            ' second colon-separated part is trimmed, decrypted with clsCrypto(..., False) and
            ' appended after a line break, so the list starts with a blank line. For example, "ECF
            ' Autorizada: AAA:BBB" splits into three parts and only "AAA" is decrypted. A matching
            ' line with no colon fails on _Secoes(1) and ends the handler through the Catch.
            For Each _Registro In System.IO.File.ReadAllLines(My.Application.Info.DirectoryPath & "\ConfigECF.txt")
                Dim _Secoes() As String
                _Secoes = Split(_Registro.ToString, ":")
                Select Case Trim(_Secoes(0))
                    Case "ECF Autorizada"
                        _Dados_ECF_Autorizada += vbCrLf & crypto.clsCrypto(Trim(_Secoes(1)), False)
                End Select
            Next

            ' achei is True only when the UF text contains "SC" and the repository returns
            ' configuration code 2 for it. In that case the heading, report number, executable and
            ' file hashes, issue date and authorized ECF list are all left out, and only the
            ' developer block and the version line remain.
            If st_UF.Text.Contains("SC") AndAlso _entidadeRepositorio.ObterCodigoConfiguracaoPafEcPorEstado(st_UF.Text) = 2 Then
                achei = True
            Else
                achei = False
            End If

            st_Status.Text = "Aguarde... Buscando Endereço Desenvolvedora."
            _Endereco_Desenvolvedora = "RUA DAS FLORES 100, BAIRRO MODELO CIDADE-XX"

            dadosIdentificacaoPaf += If(achei, "", "IDENTIFICACAO DO PAF-ECF" & vbCrLf)
            dadosIdentificacaoPaf += If(achei, "", "NUMERO DO LAUDO: " & Ds_Laudo & vbCrLf)
            dadosIdentificacaoPaf += "EMPRESA DESENVOLVEDORA:" & vbCrLf
            dadosIdentificacaoPaf += "CNPJ: 00.000.000/0000-00" & vbCrLf
            dadosIdentificacaoPaf += "RAZAO SOCIAL: MIVORIO SISTEMAS LTDA" & vbCrLf
            dadosIdentificacaoPaf += "ENDEREÇO: " & _Endereco_Desenvolvedora & vbCrLf
            dadosIdentificacaoPaf += "TELEFONE:(00) 0000-0000" & vbCrLf
            dadosIdentificacaoPaf += "CONTATO: FULANO DE TAL" & vbCrLf
            dadosIdentificacaoPaf += "NOME COMERCIAL: MIVORIO EMPRESARIAL PDV" & vbCrLf
            identificacaoSoftware += "VERSAO: " & VersaoPaf & vbCrLf
            identificacaoSoftware += If(achei, "", "PRINCIPAL ARQUIVO EXECUTAVEL: DALROLOR_PDV.EXE" & vbCrLf)
            identificacaoSoftware += If(achei, "", "MD-5: " & Ds_MD5_EXE.ToUpper & vbCrLf)
            ' This line prints the full PAF.TXT path under the application directory. It is the
            ' only report text that contains backslashes, which is why the Urano/Fiscnet branch
            ' doubles them.
            identificacaoSoftware += If(achei, "", My.Application.Info.DirectoryPath & "\PAFECF\PAF.TXT" & vbCrLf)
            identificacaoSoftware += If(achei, "", "MD5 ARQUIVO:" & Ds_MD5_PAF.ToUpper & vbCrLf)
            ' If() evaluates only the branch it selects, so Get_MD5_Arquivo is never called while
            ' achei is True. Otherwise each listed file in the application directory is hashed,
            ' and the result is upper-cased and labeled with the file name.
            mdBemaBiblioteca001 += If(achei, "", "ATO17.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\ATO17.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca001 += If(achei, "", "BEMAFI32.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\BEMAFI32.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca001 += If(achei, "", "BEMAFISCAL.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\BEMAFISCAL.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca001 += If(achei, "", "BEMAMFD.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\BEMAMFD.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca001 += If(achei, "", "BEMAMFD2.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\BEMAMFD2.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca001 += If(achei, "", "BEMAMFD3.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\BEMAMFD3.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca001 += If(achei, "", "PRIRIRO.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\PRIRIRO.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca002 += If(achei, "", "PRIRIRO.FISCAL.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\PRIRIRO.FISCAL.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca002 += If(achei, "", "CONVECF.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\CONVECF.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca002 += If(achei, "", "DAO350.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\DAO350.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca002 += If(achei, "", "DARUMAFRAMEWORK.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\DARUMAFRAMEWORK.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca002 += If(achei, "", "DLLG2.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\DLLG2.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca002 += If(achei, "", "ELGIN.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\ELGIN.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca002 += If(achei, "", "GHDL32.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\GHDL32.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca003 += If(achei, "", "INTERFACEEPSON.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\INTERFACEEPSON.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca003 += If(achei, "", "ITEXTSHARP.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\ITEXTSHARP.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca003 += If(achei, "", "LEBIN.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\LEBIN.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca003 += If(achei, "", "LEITURA.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\LEITURA.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca003 += If(achei, "", "LEITURAMFDBIN.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\LEITURAMFDBIN.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca003 += If(achei, "", "LIBEAY32.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\LIBEAY32.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca004 += If(achei, "", "MRG.CONTROLS.UI.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\MRG.CONTROLS.UI.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca004 += If(achei, "", "PCSCALE.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\PCSCALE.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca004 += If(achei, "", "SIGN_BEMA.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\SIGN_BEMA.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca004 += If(achei, "", "SWMFD.DLL MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\SWMFD.DLL").ToUpper & vbCrLf)
            mdBemaBiblioteca004 += If(achei, "", "NMIVORIOPDVPAFVALIDACOES.EXE MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\NMIVORIOPDVPAFVALIDACOES.EXE").ToUpper & vbCrLf)
            mdBemaBiblioteca004 += If(achei, "", "NSERVERAPP_PDV.EXE MD-5: " & Funcoes.Get_MD5_Arquivo(My.Application.Info.DirectoryPath & "\NSERVERAPP_PDV.EXE").ToUpper & vbCrLf)

            ' The repository is queried a second time. This line depends only on the configuration
            ' code, not on achei: it is added whenever the code is not 2, including outside SC.
            If _entidadeRepositorio.ObterCodigoConfiguracaoPafEcPorEstado(st_UF.Text) <> 2 Then
                mdBemaBiblioteca004 += "ER PAF-ECF 02.06" & vbCrLf
            End If

            mdBemaBiblioteca004 += If(achei, "", "Data Emissão do Laudo: 05/11/2020" & vbCrLf)
            mdBemaBiblioteca004 += If(achei, "", "ECFS AUTORIZADOS PARA ESTE PAF-ECF" & vbCrLf)
            ' If no ConfigECF.txt line matched, this adds only an empty line, because the
            ' accumulated list is then empty.
            mdBemaBiblioteca004 += If(achei, "", _Dados_ECF_Autorizada.ToUpper & vbCrLf)

            ' Assigning the integer 0 to a String stores "0". The three branches that read this
            ' variable first overwrite it with Get_Relatorio.
            Dim _NomeCertificadora As String = 0

            ' Each case opens a management report, prints the six blocks and closes the report
            ' through its own library. When the model matches no case, nothing is printed, but the
            ' "RG" record and the on-screen message still follow.
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    ' A non-numeric identifier is replaced with 1, so the value reaching the Try
                    ' is numeric. A value of 0 opens the report without an index, and any other
                    ' value is passed as an Integer. If opening with the index throws, the Catch
                    ' opens the report without one.
                    _NomeCertificadora = Get_Relatorio("IDENT PAF-ECF")
                    If Not IsNumeric(_NomeCertificadora) Then
                        _NomeCertificadora = 1
                    End If
                    'Abrir Gerencial
                    Try
                        If Not IsNumeric(_NomeCertificadora) Then
                            ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()
                        Else
                            If CDbl(_NomeCertificadora) = 0 Then
                                ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()
                            Else
                                ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial(CInt(_NomeCertificadora))
                            End If
                        End If
                    Catch
                        ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()
                    End Try
                    'Imprimir dados
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(dadosIdentificacaoPaf)
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(identificacaoSoftware)
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(mdBemaBiblioteca001)
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(mdBemaBiblioteca002)
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(mdBemaBiblioteca003)
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(mdBemaBiblioteca004)

                    'Fechar Gerencial
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()

                Case ModeloImpressora.Daruma
                    Dim _Nome_Relatorio As String = "IDENT PAF-ECF"
                    ' iRetorno is reassigned by every print call, so the check after the six calls
                    ' sees only the last call's return. A value other than 1 is shown through
                    ' DarumaFramework_Mostrar_Retorno_ECF. The report is still closed, and the
                    ' close result is checked the same way.
                    iRetorno = Daruma_ECF_FrameWork.iRGAbrir_ECF_Daruma(_Nome_Relatorio)
                    iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(dadosIdentificacaoPaf)
                    iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(identificacaoSoftware)
                    iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(mdBemaBiblioteca001)
                    iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(mdBemaBiblioteca002)
                    iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(mdBemaBiblioteca003)
                    iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(mdBemaBiblioteca004)
                    If iRetorno <> 1 Then
                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If
                    iRetorno = Daruma_ECF_FrameWork.iRGFechar_ECF_Daruma()
                    If iRetorno <> 1 Then
                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    Dim _RetornoMetodo As String = String.Empty

                    ' Before each command the parameters are cleared and the needed named
                    ' parameters added, then the command is executed by name. EncerraDocumento
                    ' takes no parameters but is still preceded by a clear. The values 120 and 7
                    ' are passed unchanged on every call.
                    Urano_ECF.DLLG2_DefineTimeout(iRetorno_FiscNet, 120)
                    Urano_ECF.FiscNet_Limpa_Parametros()
                    Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "IDENT PAF-ECF", 7)
                    Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")

                    Urano_ECF.FiscNet_Limpa_Parametros()
                    Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", dadosIdentificacaoPaf, 7)
                    Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                    Urano_ECF.FiscNet_Limpa_Parametros()
                    ' Only this block has its backslashes doubled before being passed, because it
                    ' is the block that holds the PAF.TXT path.
                    Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", identificacaoSoftware.Replace("\", "\\"), 7)
                    Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                    Urano_ECF.FiscNet_Limpa_Parametros()
                    Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", mdBemaBiblioteca001, 7)
                    Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                    Urano_ECF.FiscNet_Limpa_Parametros()
                    Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", mdBemaBiblioteca002, 7)
                    Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                    Urano_ECF.FiscNet_Limpa_Parametros()
                    Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", mdBemaBiblioteca003, 7)
                    Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                    Urano_ECF.FiscNet_Limpa_Parametros()
                    Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", mdBemaBiblioteca004, 7)
                    Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                    Urano_ECF.FiscNet_Limpa_Parametros()
                    Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")

                Case ModeloImpressora.Epson
                    _NomeCertificadora = Get_Relatorio("IDENT PAF-ECF")
                    ' Unlike the two Pririro branches, this branch passes the Get_Relatorio result
                    ' on without a numeric check. None of the return values in this branch are
                    ' inspected.
                    iRetorno = Epson_ECF.EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(_NomeCertificadora)
                    iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(dadosIdentificacaoPaf)
                    iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(identificacaoSoftware)
                    iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(mdBemaBiblioteca001)
                    iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(mdBemaBiblioteca002)
                    iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(mdBemaBiblioteca003)
                    iRetorno = Epson_ECF.EPSON_NaoFiscal_Imprimir_LinhaEX(mdBemaBiblioteca004)
                    iRetorno = Epson_ECF.EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)

                Case ModeloImpressora.ElginX5
                    ' The open and close results are each checked separately. For the six print
                    ' calls, only the last return value reaches the check after them.
                    iRetorno = Elgin_ECF.Elgin_AbreRelatorioGerencial()
                    If iRetorno <> 1 Then
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Identificação PAF-ECF - Elgin_AbreRelatorioGerencial")
                    End If

                    iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(dadosIdentificacaoPaf)
                    iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(identificacaoSoftware)
                    iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(mdBemaBiblioteca001)
                    iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(mdBemaBiblioteca002)
                    iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(mdBemaBiblioteca003)
                    iRetorno = Elgin_ECF.Elgin_RelatorioGerencial(mdBemaBiblioteca004)
                    If iRetorno <> 1 Then
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Identificação PAF-ECF - Elgin_RelatorioGerencial")
                    End If

                    iRetorno = Elgin_ECF.Elgin_FechaRelatorioGerencial()
                    If iRetorno <> 1 Then
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Identificação PAF-ECF - Elgin_FechaRelatorioGerencial")
                    End If

                Case ModeloImpressora.Sweda
                    ' Follows the same pattern as the ElginX5 branch, then prints Nr_Fabricacao as
                    ' one extra line after the six blocks. That extra line's return value is
                    ' checked on its own before the report is closed.
                    iRetorno = ECF_ECF.ECF_AbreRelatorioGerencial()
                    If iRetorno <> 1 Then
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Identificação PAF-ECF - ECF_AbreRelatorioGerencial")
                    End If

                    iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(dadosIdentificacaoPaf)
                    iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(identificacaoSoftware)
                    iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(mdBemaBiblioteca001)
                    iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(mdBemaBiblioteca002)
                    iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(mdBemaBiblioteca003)
                    iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(mdBemaBiblioteca004)
                    If iRetorno <> 1 Then
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Identificação PAF-ECF - ECF_UsaRelatorioGerencialMFDTEF")
                    End If

                    iRetorno = ECF_ECF.ECF_UsaRelatorioGerencialMFDTEF(Nr_Fabricacao)
                    If iRetorno <> 1 Then
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Identificação PAF-ECF - ECF_UsaRelatorioGerencialMFDTEF")
                    End If

                    iRetorno = ECF_ECF.ECF_FechaRelatorioGerencial()
                    If iRetorno <> 1 Then
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Identificação PAF-ECF - ECF_FechaRelatorioGerencial")
                    End If

                Case ModeloImpressora.PririroUsb
                    ' As in the ModeloImpressora.Pririro branch, a non-numeric identifier becomes
                    ' 1 before it is passed to AbreRelatorioGerencialMFD. The same False argument
                    ' accompanies every call to Pririro_Verifica_iRetorno_Impressora.
                    _NomeCertificadora = Get_Relatorio("IDENT PAF-ECF")
                    If Not IsNumeric(_NomeCertificadora) Then
                        _NomeCertificadora = 1
                    End If

                    iRetorno = Pririro_ECF.Pririro_FI_AbreRelatorioGerencialMFD(_NomeCertificadora)
                    If iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Identificação PAF-ECF - Pririro_FI_AbreRelatorioGerencialMFD", False)
                    End If
                    iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(dadosIdentificacaoPaf)
                    iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(identificacaoSoftware)
                    iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(mdBemaBiblioteca001)
                    iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(mdBemaBiblioteca002)
                    iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(mdBemaBiblioteca003)
                    iRetorno = Pririro_ECF.Pririro_FI_RelatorioGerencial(mdBemaBiblioteca004)
                    If iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Identificação PAF-ECF - Pririro_FI_RelatorioGerencial", False)
                    End If
                    iRetorno = Pririro_ECF.Pririro_FI_FechaRelatorioGerencial()
                    If iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Identificação PAF-ECF - PRIRIRO_FI_FechaRelatorioGerencial", False)
                    End If

            End Select

            ' Runs after whichever branch executed, or when none did. It records a document of
            ' type "RG", with False and empty strings for the other arguments.
            Grava_Demais_Documentos("RG", "", "", False, "", "", "", "")

            ' The blocks are joined without separators. Each non-empty block already ends with
            ' vbCrLf, so the lines stay apart.
            ExibeDadosTelaNfce(st_UF.Text, $"{dadosIdentificacaoPaf}{identificacaoSoftware}{mdBemaBiblioteca001}{mdBemaBiblioteca002}{mdBemaBiblioteca003}{mdBemaBiblioteca004}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the report text only when uf equals "SC" exactly (the caller uses a Contains test) and
    ''' the configuration code is above 0. With code 2 and a non-empty mensagemPadraoPafNFCe,
    ''' connection-based lines are appended. Any other positive code appends "ER PAF-NFCe 01.00"
    ''' directly after the last line break. Exceptions go to Trata_Erros rather than back to the
    ''' caller.
    ''' </summary>
    Private Sub ExibeDadosTelaNfce(uf As String, mensagem As String)
        Try
            Select Case uf
                Case "SC"
                    ' The code is looked up from st_UF.Text, which the identification handler also
                    ' passes in as uf.
                    Dim codigoConfiguracao As Integer = _entidadeRepositorio.ObterCodigoConfiguracaoPafEcPorEstado(st_UF.Text)

                    If codigoConfiguracao > 0 Then
                        If Not String.IsNullOrEmpty(mensagemPadraoPafNFCe) AndAlso codigoConfiguracao = 2 Then
                            ValidarInformacoesPafNfceArquivoConexao(mensagem)
                        Else
                            mensagem += "ER PAF-NFCe 01.00"
                        End If

                        ' Exibe mensagem referente ao persistida na tabela para PAF-ECF
                        MsgBox(mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
                    End If
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns its additions to the caller through ByRef mensagem, so the message box in
    ''' ExibeDadosTelaNfce shows them. The file read is conexao.xml in the application base
    ''' directory. An empty list returns at once and leaves the message unchanged.
    ''' </summary>
    Private Sub ValidarInformacoesPafNfceArquivoConexao(ByRef mensagem As String)
        Dim configuracaoServico As New ConexaoConfiguracaoServico($"{System.AppDomain.CurrentDomain.BaseDirectory.ToString()}\conexao.xml")

        ' Lê arquivo de conexão para identificar informações de nome do sistema de gestão e PAF-NFC-e principal
        Dim configuracoesServico As List(Of ConexaoConfiguracao) = configuracaoServico.LerArquivoConfiguracoes()

        If configuracoesServico.Count <= 0 Then
            Exit Sub
        End If

        ' Adiciona ao prompt as informações referentes a identificação do sistema de gestão

        For Each conexaoConfiguracao As ConexaoConfiguracao In configuracoesServico

            ' Only entries whose NomeBanco equals ConexaoBd.DataBase contribute. Each matching
            ' entry appends its own four-line block, so two matching entries add two blocks and no
            ' match adds nothing.
            If conexaoConfiguracao.NomeBanco <> ConexaoBd.DataBase Then
                Continue For
            End If

            Dim mensagemFormatada As New StringBuilder()
            mensagemFormatada.AppendLine($"ER PAF-NFCe 02.00")
            ' The system-of-management line maps CodigoLocalBancoDadosPafNfce using the database
            ' wording, and the next line maps CodigoExecucaoBancoDadosPafNfce using the PAF-NFC-e
            ' wording. The last line wraps mensagemPadraoPafNFCe in parentheses.
            mensagemFormatada.AppendLine($"IMPLANTAÇÃO DO SISTEMA DE GESTÃO: {ObterDadosConexaoDadosPafNfce(conexaoConfiguracao.CodigoLocalBancoDadosPafNfce, True)} ")
            mensagemFormatada.AppendLine($"IMPLANTAÇÃO DO PAF-NFC-E: {ObterDadosConexaoDadosPafNfce(conexaoConfiguracao.CodigoExecucaoBancoDadosPafNfce, False)}")
            mensagemFormatada.AppendLine($"({mensagemPadraoPafNFCe})")

            mensagem = $"{mensagem}{mensagemFormatada.ToString()}"
        Next

    End Sub

    ''' <summary>
    ''' Maps codes 0 to 3 to a label, using database wording when validarNomeBanco is True and
    ''' PAF-NFC-e wording otherwise. For example, code 2 with False gives "PAF-NFC-e Corporativo".
    ''' The function has no As clause, so it returns Object. Any other code returns Nothing, which
    ''' the interpolated strings in the caller render as empty text.
    ''' </summary>
    Private Function ObterDadosConexaoDadosPafNfce(codigoValidar As Integer, ByVal validarNomeBanco As Boolean)
        Select Case codigoValidar
            Case 0
                Return IIf(validarNomeBanco, "Banco de Dados Local", "PAF-NFC-e Local")
            Case 1
                Return IIf(validarNomeBanco, "Banco de Dados Interno", "PAF-NFC-e Interno")
            Case 2
                Return IIf(validarNomeBanco, "Banco de Dados Corporativo", "PAF-NFC-e Corporativo")
            Case 3
                Return IIf(validarNomeBanco, "Banco de Dados na Nuvem", "PAF-NFC-e Nuvem")
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Asks for confirmation and, on Yes, calls GerarReducaoZ(True, False, True) for the listed
    ''' printer models. Both case lines make the identical call, and a model outside both lists does
    ''' nothing. Errors go to Trata_Erros.
    ''' </summary>
    Private Sub mnu_Fiscal_MovRedZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_MovRedZ.Click
        Try
            If Get_Cupom_Aberto(True) Then
                Exit Sub
            End If

            If MsgBox("ESSA FUNÇÃO IRÁ GERAR E GRAVAR A CÓPIA Do " + vbCrLf + "MOVIMENTO Do DIA DA REDUÇÃO Z ATUAL! " + vbCrLf + "DESEJA MESMO ASSIM GERAR O MOVIMENTO?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then

                Select Case Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet
                        GerarReducaoZ(True, False, True)
                    Case ModeloImpressora.PririroUsb
                        GerarReducaoZ(True, False, True)
                End Select

            End If

            ' Reached after either answer, so the status returns to "Pronto." even when the user
            ' declines.
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf & "Natureza Do Evento:     " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
