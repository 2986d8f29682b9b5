' Sets up the main point-of-sale form when it loads: it creates the repository and service fields,
' then runs a fixed sequence of setup routines that read company, branch and printer settings,
' prepare the product grid and interface, and check pending work. CarregarConfiguracoesNfce and
' ValidarNfceEmContingencia are steps of that sequence. The first fills NFC-e emission, printing,
' freight and contingency fields. The second counts NFC-e receipts issued in contingency that are
' still unaccepted and offers the management screen. Ultimo_Cupom keeps the last receipt number in
' a text file beside the executable, and CarregarConfiguracoesTokenNFCE loads NFC-e tokens for the
' NFC-e printer model.
Imports System.Data.Odbc
Imports System.IO
Imports System.Data.SqlClient
Imports System.Text
Imports Ninject
Imports nMivorio.TabOrder
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Faturamento
Imports Mivorio.Empresarial.Entities.PDV
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.ReformaTributaria
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Cadastros
Imports Mivorio.Empresarial.Repositorio.Empresas
Imports Mivorio.Empresarial.Repositorio.Faturamentos
Imports Mivorio.Empresarial.Repositorio.Financeiro
Imports Mivorio.Empresarial.Repositorio.Materiais
Imports Mivorio.Empresarial.Repositorio.Padroes
Imports Mivorio.Empresarial.Repositorio.PDV
Imports Mivorio.Empresarial.Repositorio.Usuarios
Imports Mivorio.Empresarial.TEF
Imports Mivorio.Empresarial.Utilitarios
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All steps share one Try, so an exception in any call reports through Procedures.Trata_Erros
    ''' and skips every later step, including Montar_Volta_Caixa_Venda.
    ''' </summary>
    Private Sub frm_Principal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' This uses its own PdvRepositorio because _pdvRepositorio is only assigned further
            ' down.
            _permanecerPesquisa = New PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia).BuscarConfiguracaoPermanecerPesquisa(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, Variaveis.Nr_Fabricacao)
            _materialRepositorio = New MaterialRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
            ' Two repositories sit on the ADODB connection ConexaoBd.CnBanco, while the rest share
            ' RepositorioBaseEmpresarial.ObterInstancia. So _repositorioFinanceiro and
            ' _financeiroRepositorio are both FinanceiroRepositorio objects, but over different
            ' bases.
            _repositorioFinanceiro = New FinanceiroRepositorio(New RepositorioBaseAdodb(ConexaoBd.CnBanco))
            _repositorioUsuario = New UsuarioRepositorio(New RepositorioBaseAdodb(ConexaoBd.CnBanco))
            _faturamentoRepositorio = New FaturamentoRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
            _entidadeRepositorio = New EntidadeRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
            _financeiroRepositorio = New FinanceiroRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
            _configuracoesPadraoRepositorio = New PadroesRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
            _pdvRepositorio = New PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
            ' The BancoContexto comes from the Ninject kernel, so the kernel must already be
            ' configured when the form loads.
            _reformaTributariaServico = New ReformaTributariaServico(RepositorioBaseEmpresarial.ObterInstancia, IoC.Kernel.Get(Of BancoContexto))

            Alinha_Header()
            Set_Grid_Produtos()
            BuscarConfiguracoesUsuario()
            Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Empresa_Selecao)
            VerificarTagForm()
            ConfigurarMenusPaineisPAF()
            BuscarConfiguracoesIniciaisPDV()
            Get_Imagem_Filial()
            Get_Comunicacao_Impressora(False)
            Carrega_Formas_Pagamento_ECF()
            FormatarColunasGridProdutos()
            BuscarConfiguracoesBalanca()
            ConfigurarInterface()
            VerificarIntegradorMFE()
            ValidarPerfilPAF()
            BuscarMelhorDiaVencimento()
            BuscarConfiguracoesFinanceiras()
            Procedures.Get_Dados_Padrao()

            ' The flag is compared as text, so only the exact string "True" creates the CliSiTef
            ' file.
            If X_TEF_Dedicado = "True" Then
                'Carregando Configurações do CliSiTef
                Cria_Arquivo_Clisitef()
            End If

            ConfigurarLabelsPrincipais()

            ValidarPendenciaOrcamento()

            ' The current method name and form name are passed together with the column and table
            ' to read.
            X_Controla_Apenas_Licenca = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_CONTROLA_APENAS_LICENCA", "TBL_CONFIGURACOES_SERVER_APP", "", "", "", False)

            ConfigurarMenus()
            CarregarConfiguracoesNfce()
            VerificaListaDirect()
            ValidarNfceEmContingencia()
            ' The printer code is interpolated straight into the SQL text, so it must be a plain
            ' number here.
            UsarTruncamentoImpressora = Funcoes.retornarValorConsulta(Of Boolean)($"select NR_ARREDONDAR_TRUNCAR from TBL_PDV_IMPRESSORAS where CD_IMPRESSORA = {Cd_Impressora}", False, False)
            ' This depends on _faturamentoRepositorio and _pdvRepositorio, which are created at
            ' the top of this method.
            _configuracaoFaturamento = _faturamentoRepositorio.ObterConfiguracao(CInt(Codigo_Empresa), CInt(Codigo_Filial))
            ' If ObterImpressora returns Nothing, the property access throws, and the catch below
            ' skips the final step.
            _solicitaCpfCnpjPinPad = _pdvRepositorio.ObterImpressora(Cd_Impressora).SolicitaCpfCnpjPinPad

            Montar_Volta_Caixa_Venda()
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reads one row for the current company and branch. If no row comes back, the four fields keep
    ''' whatever values they had before.
    ''' </summary>
    Private Sub CarregarConfiguracoesNfce()

        Dim sql As StringBuilder = New StringBuilder()

        ' ISNULL gives 0 defaults to three columns, but NR_MODO_CONTINGENCIA is read without a
        ' default.
        sql.Append("SELECT ISNULL(NR_TIPO_EMISSAO_NFCE, 0) AS NR_TIPO_EMISSAO_NFCE, ISNULL(NR_IMPRESSAO_NFCESAT, 0) As NR_IMPRESSAO_NFCESAT, ")
        sql.Append("       ISNULL(CD_FRETE, 0) AS CD_FRETE, NR_MODO_CONTINGENCIA ")
        sql.Append("  FROM TBL_PDV_CONFIGURACOES ")
        sql.Append($"WHERE CD_EMPRESA = {Codigo_Empresa} AND CD_FILIAL = {Codigo_Filial}")

        Try
            ' The result is used through late binding, so the column aliases in the query must
            ' match the member names read below.
            Dim objeto As Object = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(sql.ToString())

            If objeto IsNot Nothing Then
                tipoEmissao = objeto.NR_TIPO_EMISSAO_NFCE
                modeloImpressao = objeto.NR_IMPRESSAO_NFCESAT
                cdFrete = objeto.CD_FRETE
                modoContingencia = CType(objeto.NR_MODO_CONTINGENCIA, TipoContingencia)
            End If
        Catch ex As Exception
            Procedures.Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento: {System.Reflection.MethodBase.GetCurrentMethod().Name}", Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when there are pending receipts and the user chooses to open the
    ''' management screen. It returns False otherwise, and also after an exception, since the
    ''' function then ends without a Return.
    ''' </summary>
    Private Function ValidarNfceEmContingencia() As Boolean
        Dim rs_consulta As New ADODB.Recordset
        Try
            st_Status.Text = "AGUARDE... VALIDANDO NFCE(S) EM CONTINGÊNCIA."

            ' rs and rs_consulta refer to the same recordset.
            Dim rs As ADODB.Recordset = rs_consulta
            rs.ActiveConnection = ConexaoBd.CnBanco
            ' A client-side cursor is what lets RecordCount give the real row count used below.
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Dim sql As New StringBuilder(478)
            sql.AppendLine("SELECT CD_STATUS_NFE_RETORNO,")
            sql.AppendLine("       DS_STATUS_NFE_RETORNO,")
            sql.AppendLine("       NR_TIPO_NFE,")
            sql.AppendLine("       X_CUPOM_CONTINGENCIA,")
            sql.AppendLine("       CD_STATUS")
            sql.AppendLine("FROM DBO.SEL_PDV_PESQUISA_NFCE")
            sql.AppendLine("WHERE (DS_ESPECIE_NF = 'NFCE'")
            sql.AppendLine("       AND CD_PDV > 0")
            sql.AppendLine($"       AND CD_IMPRESSORA = {Cd_Impressora}")
            sql.AppendLine("       AND NR_CUPOM_FISCAL > 0")
            sql.AppendLine($"       AND CD_FILIAL = {Codigo_Filial}")
            sql.AppendLine("       AND (X_CUPOM_CONTINGENCIA = 1)")
            ' AND binds tighter than OR, so this keeps a NULL status or any status other than both
            ' 100 and 101. For example, 204 is kept, while 100 and 101 are excluded.
            sql.AppendLine("       AND (CD_STATUS_NFE_RETORNO IS NULL")
            sql.AppendLine("            OR CD_STATUS_NFE_RETORNO <> 100")
            sql.AppendLine("            AND CD_STATUS_NFE_RETORNO <> 101))")
            Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs_consulta, sql.ToString())

            If rs.RecordCount > 0 Then
                ' Answering No falls through to close the recordset and return False.
                If (MsgBox($"Existem {rs.RecordCount} Cupons Fiscais Emitidos em Contingência, Pendentes de Transmissão.{vbNewLine}{vbNewLine}Verifique na tela de Gerenciamento de NFCe!", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes) Then
                    Procedures.Centra_Detalhamento_Sem_Maximizar(frm_NFCe_Gerenciamento, 1L)
                    rs_consulta.Close()
                    Return True
                End If
            End If

            rs_consulta.Close()
            rs_consulta = Nothing
            rs = Nothing

            Return False
        Catch ex As Exception
            ' The recordset is closed only if it is still open, so an exception before opening
            ' does not cause a second one here.
            If rs_consulta IsNot Nothing AndAlso rs_consulta.State <> ADODB.ObjectStateEnum.adStateClosed Then rs_consulta.Close()
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

#Region " Arquivos Temporários para Banco Access em Rede "
    ''' <summary>
    ''' When X_Gravar is True, cupom.txt is deleted and recreated, and Nr_Cupom is written only for
    ''' the listed printer models; for any other model the file is left empty. The file is then read
    ''' back. For example, Nr_Cupom "1234" with an Epson printer returns 1234, while an empty file
    ''' makes CLng throw, which is caught and gives 0. Errors while writing are swallowed, and the
    ''' outer catch also gives 0.
    ''' </summary>
    Private Function Ultimo_Cupom(ByVal X_Gravar As Boolean, ByVal Nr_Cupom As String) As Long
        Try
            Dim streamWriterObj As StreamWriter
            Dim myFile As StreamReader
            Dim n_ultimo_cupom As Long = 0
            If X_Gravar Then
                Try
                    If File.Exists(My.Application.Info.DirectoryPath & "\cupom.txt") Then
                        File.Delete(My.Application.Info.DirectoryPath & "\cupom.txt")
                    End If
                    streamWriterObj = New StreamWriter((My.Application.Info.DirectoryPath & "\cupom.txt"))
                    Select Case Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.Nfce, ModeloImpressora.PririroUsb, ModeloImpressora.SatCfe
                            streamWriterObj.Write(Nr_Cupom)
                    End Select
                    streamWriterObj.Close()
                    streamWriterObj = Nothing
                Catch
                    If streamWriterObj IsNot Nothing Then streamWriterObj.Close()
                    streamWriterObj = Nothing
                End Try
            End If
            If File.Exists(My.Application.Info.DirectoryPath & "\cupom.txt") Then
                Try
                    myFile = New StreamReader(My.Application.Info.DirectoryPath & "\cupom.txt")
                    ' The whole file content is converted, so any extra text such as a trailing
                    ' line break or letters makes the conversion fail and leaves the result at 0.
                    n_ultimo_cupom = CLng(myFile.ReadToEnd())
                    myFile.Close()
                    myFile = Nothing
                Catch
                    myFile.Close()
                    myFile = Nothing
                End Try
            End If
            Return n_ultimo_cupom
        Catch ex As Exception
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Does nothing unless the printer model is NFC-e. Because there is no Try here, a failing
    ''' query or conversion propagates to the caller.
    ''' </summary>
    Private Sub CarregarConfiguracoesTokenNFCE()
        If Codigo_Modelo_Impressora = ModeloImpressora.Nfce Then

            st_Status.Text = "Aguarde... Carregando Configurações da NFCe."
            lbl_Produto.Text = "Aguarde... Carregando Configurações da NFCe."

            ' The token row is looked up by branch only, not by company.
            Dim objeto As Object = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT NR_TOKEN_CSC, NR_TOKEN FROM DBO.TBL_NFCE_CONFIGURACOES WHERE CD_FILIAL = " & Codigo_Filial)

            If objeto IsNot Nothing Then
                NR_TOKEN = objeto.NR_TOKEN
                NR_TOKEN_CSC = objeto.NR_TOKEN_CSC
                ' The token is padded to six digits, so a stored 12 becomes "000012". Text that is
                ' not numeric makes CDbl throw.
                NR_TOKEN = Format(CDbl(NR_TOKEN), "000000")
            End If
        End If
    End Sub

End Class
