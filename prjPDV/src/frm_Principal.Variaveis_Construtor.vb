' Holds the main point-of-sale form's state fields, its construction sequence and two menu
' handlers. Construction merges the shared WPF style dictionary into a new WPF Application, starts
' the interop bootstrapper in the shared boot field, then shows the login view through it; a
' failed login ends the process before the form appears. Set_Grid_Produtos keeps per-user column
' visibility for dgv_Produtos in TBL_CONFIGURACOES_GRID: it seeds rows on first use, rebuilds them
' when the column count changes, then applies them to the grid. The pending-reduction-Z handler
' dispatches on the configured printer model and turns each driver's reply into one of two
' messages.
Imports System.ComponentModel
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Management
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Pririro
Imports Pririro.Fiscal
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports nMivorio.SATCFe
Imports nMivorio.Tools
Imports Mivorio.Empresaria.DBO
Imports Mivorio.Empresarial.Bibliotecas.Utilitarios
Imports Mivorio.Empresarial.Design.Developers
Imports Mivorio.Empresarial.Design.Utilities.Base
Imports System.Windows
Imports Mivorio.Empresarial.Design

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-sale flags, each starting False.
    ''' </summary>
    Private _executouTef As Boolean = False
    Private _solicitaCpfCnpjPinPad As Boolean = False
    Private _realizarAdiantamento As Boolean = False
    Private _cancelouPOS As Boolean = False
    ''' <summary>
    ''' Starts as 300 spaces, so its Length is 300 from the beginning rather than 0.
    ''' </summary>
    Private szAliquotas As String = Space(300)
    Private Controle As System.Windows.Forms.Control = New System.Windows.Forms.Control()
    Private Pagamentos_Cupom As New List(Of Pagamentos_Terminar_Venda)
    Public Dados_Lancamento_Importar As New Dados_Importar_Cupom
    Private Nr_Item As Integer = 0
    ''' <summary>
    ''' Starts at -1, which no zero-based list index can equal.
    ''' </summary>
    Private Indice_Forma_Pgto As Integer = -1
    Private _idPdvDemaisDocumentos As Integer = 0
    Public contaGerencialTarifaTEF As Integer = 0
    Private _numeroCupomAtual As Integer = 0
    Private Vl_Total_Pago_Fechamento As Decimal = 0
    Private listaPagamentosMultiplos As New List(Of Decimal)
    Private totalPagamentoProdutos As Decimal = 0
    Private totalPagamentoServicos As Decimal = 0
    ''' <summary>
    ''' Each array is declared with upper bound 0, so it begins holding one Nothing element rather
    ''' than being empty.
    ''' </summary>
    Private Vetor_Dados_Atual(0) As String
    Private Vetor_Dados_Anterior(0) As String
    Private Vetor_Forma_Pagamento(0) As String
    Private Vetor_Forma_Pagamento_ECF(0) As String
    Private Ds_Tecla_Atalho_Produto As String = "CTRL + F5"
    ''' <summary>
    ''' Amounts in this group are kept as text starting at "0", so any arithmetic on them needs a
    ''' conversion first.
    ''' </summary>
    Public Vl_Desconto_Importado As String = "0"
    Private Vl_Acrescimo_Importado As String = "0"
    Private Vl_Frete As String = "0"
    Private Vl_Saldo As String = "0"
    Private Vl_Pago_Financeiro As String = "0"
    ''' <summary>
    ''' Installment count and modality are also text, both starting at "1".
    ''' </summary>
    Private Nr_Parcelas_SITEF As String = "1"
    Private Nr_Modalidade_SITEF As String = "1"
    Private Vl_GT As String = String.Empty
    Private Ds_Mensagem_Promocao As String = String.Empty
    Public Dt_Atual As String = String.Empty
    Private Dt_Atual_Hora_PC As String = String.Empty
    Private Dt_Atual_Hora_ECF As String = String.Empty
    Public Cliche_Nome As String = String.Empty
    Public Cliche_CNPJ As String = String.Empty
    Public Cliche_IE As String = String.Empty
    Public mensagemPadraoPafNFCe As String = String.Empty
    Private X_Cliente_Direct As Boolean = False
    Private listaProdutosDescontoQuantidade As New StringBuilder
    Private observacaoDescontoQuantidade As New StringBuilder
    Private saldoAdiantamento As Double = 0
    Private X_CancelaDesconto_Item As Boolean = False
    Private X_Solicita_CPF_Fechamento_Cupom As Boolean = False
    Private X_Valida_Pendencia_Financeira_Orcamento_Importado As Boolean = False
    Private X_Solicita_CPF_Abertura_Cupom As Boolean = False
    Private X_Somente_Consulta As Boolean = False
    Private X_Limite_Credito_PDV As Boolean = False
    Private X_Adiantamento_TEF As Boolean = False
    Private X_Reducao_Z As Boolean = False
    Private X_Validar_Melhor_Forma_Pagamento As Boolean = False
    Private X_Imprime_Relatorio_Operador As Boolean = False
    ''' <summary>
    ''' The only X_ flag in this group that defaults to True; every other one starts False.
    ''' </summary>
    Private X_Permissao_Abrir_Gaveta As Boolean = True
    Private permiteFechamento As Boolean = False
    Private isContingencia As Boolean = False
    Private PermitirDesdobrarCustosParcelasContasPagarReceber As Boolean = False
    Private continuarProcessoMfe As Boolean = False
    ''' <summary>
    ''' Public and True by default, unlike continuarProcessoMfe just above, which starts False.
    ''' </summary>
    Public prosseguirVendaMfe As Boolean = True
    Private _pagoComAdiantamento As Boolean = False
    Private utilizaPlacaKmObsOS As Boolean = False
    Private _cupomAberto As Boolean = False
    Private VerificarCroImpressora As Boolean = False
    Private _verificaPagamentoCartaoBandeiraNsu As Boolean = False

    ''' <summary>
    ''' Loads the saved column layout for dgv_Produtos, creating or rebuilding the stored rows when
    ''' needed, then applies each row's X_VISIVEL to the matching grid column.
    ''' </summary>
    Private Sub Set_Grid_Produtos()

        Try

            ' The status bar is updated before each database step, so it shows which step is
            ' running.
            st_Status.Text = "Aguarde... Verifcando Configurações Colunas Produtos."

            ' Pulls every saved row for this form and user across all of the form's grids, not
            ' only dgv_Produtos; the rebuild branch below relies on that to restore the other
            ' grids' visibility.
            Dim listagemConfiguracoesGrid As List(Of Object) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)("SELECT * FROM DBO.TBL_CONFIGURACOES_GRID WHERE (DS_FORM_PESQUISA = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")")

            ' Nothing is treated as first use for this form and user.
            If listagemConfiguracoesGrid Is Nothing Then

                ' Only columns visible right now get a row, but NR_COLUNAS stores the full
                ' ColumnCount, hidden columns included. Example: 15 columns with 3 hidden gives 12
                ' rows, each holding 15.
                For i As Integer = 0 To dgv_Produtos.ColumnCount - 1

                    If dgv_Produtos.Columns(i).Visible = True Then

                        st_Status.Text = "Aguarde... Gravando Configurações da Colunas Produtos."

                        Call RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_CONFIGURACOES_GRID(    CD_CODUSUARIO,          CD_INDICE_COLUNA,  DS_FORM_PESQUISA,  DS_COLUNA,                                        DS_COLUNA_DATA_PROPERTY,                                 X_VISIVEL, NR_COLUNAS,                           DS_COLUNA_HEADER,                                       DS_NOME_GRID)" & _
                                                                "VALUES                                (" & Codigo_Usuario & ", " & i & ", '" & Me.Name & "', '" & dgv_Produtos.Columns(i).Name & "', '" & dgv_Produtos.Columns(i).DataPropertyName & "', 1,     " & dgv_Produtos.ColumnCount & ", '" & dgv_Produtos.Columns(i).HeaderText & "', '" & dgv_Produtos.Name & "')")

                    End If

                Next

                st_Status.Text = "Aguarde... Configurando Primeira Visualização Produtos."

                ' Default layout: five detail columns are hidden after seeding. These updates must
                ' follow the inserts, or they match no rows.
                Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 0 WHERE (DS_FORM_PESQUISA = '" & Me.Name & "') AND (DS_NOME_GRID = '" & dgv_Produtos.Name & "') AND (DS_COLUNA = 'CD_COCBARRA')          AND (CD_CODUSUARIO = " & Codigo_Usuario & ")")
                Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 0 WHERE (DS_FORM_PESQUISA = '" & Me.Name & "') AND (DS_NOME_GRID = '" & dgv_Produtos.Name & "') AND (DS_COLUNA = 'VL_DESCONTO_ITEM')     AND (CD_CODUSUARIO = " & Codigo_Usuario & ")")
                Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 0 WHERE (DS_FORM_PESQUISA = '" & Me.Name & "') AND (DS_NOME_GRID = '" & dgv_Produtos.Name & "') AND (DS_COLUNA = 'VL_DESCONTO_RATEADO')  AND (CD_CODUSUARIO = " & Codigo_Usuario & ")")
                Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 0 WHERE (DS_FORM_PESQUISA = '" & Me.Name & "') AND (DS_NOME_GRID = '" & dgv_Produtos.Name & "') AND (DS_COLUNA = 'VL_ACRESCIMO_ITEM')    AND (CD_CODUSUARIO = " & Codigo_Usuario & ")")
                Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 0 WHERE (DS_FORM_PESQUISA = '" & Me.Name & "') AND (DS_NOME_GRID = '" & dgv_Produtos.Name & "') AND (DS_COLUNA = 'VL_ACRESCIMO_RATEADO') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")")

            Else

                ' Takes NR_COLUNAS from the first row that belongs to dgv_Produtos. If there is
                ' none, ?. yields Nothing, which the late-bound <> compares as 0, so any grid with
                ' columns takes the rebuild path.
                Dim nrColunas As Object = listagemConfiguracoesGrid.FirstOrDefault(Function(c) CStr(c.DS_NOME_GRID) = dgv_Produtos.Name)?.NR_COLUNAS

                ' An equal count means the saved layout still fits, and nothing is written.
                ' Example: 15 saved and the grid now has 16, so the rows are rebuilt.
                If nrColunas <> dgv_Produtos.ColumnCount Then

                    Dim strExcluirConfiguracaoAtual As String = String.Empty
                    Dim strInserirConfiguracaoAtual As String = String.Empty
                    Dim strNomeGrid As String = String.Empty

                    ' Builds two scripts from the old rows before they are deleted.
                    ' strExcluirConfiguracaoAtual restores each old row's X_VISIVEL by grid and
                    ' column name. strInserirConfiguracaoAtual hides every column of a grid,
                    ' adding that statement whenever the grid name differs from the previous
                    ' row's.
                    For Each configuracaoGrid In listagemConfiguracoesGrid

                        strExcluirConfiguracaoAtual &= "UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = " & Convert.ToInt32(configuracaoGrid.X_VISIVEL) & " WHERE (DS_FORM_PESQUISA = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ") AND (DS_COLUNA = '" & configuracaoGrid.DS_COLUNA & "') AND (DS_NOME_GRID = '" & configuracaoGrid.DS_NOME_GRID & "')" & vbNewLine

                        ' strNomeGrid holds the previous row's grid name, so a grid whose rows
                        ' appear in two separate runs gets its hide statement twice, setting the
                        ' same value again.
                        If strNomeGrid = "" Then
                            strInserirConfiguracaoAtual &= "UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 0 WHERE (DS_FORM_PESQUISA = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ") AND (DS_NOME_GRID = '" & configuracaoGrid.DS_NOME_GRID & "') " & vbNewLine
                            strNomeGrid = configuracaoGrid.DS_NOME_GRID
                        Else
                            If strNomeGrid <> configuracaoGrid.DS_NOME_GRID Then
                                strInserirConfiguracaoAtual &= "UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 0 WHERE (DS_FORM_PESQUISA = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ") AND (DS_NOME_GRID = '" & configuracaoGrid.DS_NOME_GRID & "') " & vbNewLine
                            End If
                            strNomeGrid = configuracaoGrid.DS_NOME_GRID
                        End If

                    Next

                    st_Status.Text = "Aguarde... Excluindo Configuração da Atuais da Colunas Produtos."
                    ' Only dgv_Produtos rows are deleted; rows for the form's other grids remain
                    ' and are touched only by the UPDATE scripts.
                    Call RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE DBO.TBL_CONFIGURACOES_GRID WHERE CD_CODUSUARIO = " & Codigo_Usuario & " AND DS_FORM_PESQUISA = '" & Me.Name & "' AND (DS_NOME_GRID = '" & dgv_Produtos.Name & "')")

                    ' Reinserts the currently visible columns with the new count, as on first use,
                    ' but without the five default hides.
                    For i As Integer = 0 To dgv_Produtos.ColumnCount - 1

                        If dgv_Produtos.Columns(i).Visible = True Then

                            st_Status.Text = "Aguarde... Gravando Configurações da Colunas Produtos."

                            Call RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_CONFIGURACOES_GRID(    CD_CODUSUARIO,          CD_INDICE_COLUNA,  DS_FORM_PESQUISA,  DS_COLUNA,                                        DS_COLUNA_DATA_PROPERTY,                                 X_VISIVEL, NR_COLUNAS,                           DS_COLUNA_HEADER,                                       DS_NOME_GRID)" & _
                                                                    "VALUES                                (" & Codigo_Usuario & ", " & i & ", '" & Me.Name & "', '" & dgv_Produtos.Columns(i).Name & "', '" & dgv_Produtos.Columns(i).DataPropertyName & "', 1,     " & dgv_Produtos.ColumnCount & ", '" & dgv_Produtos.Columns(i).HeaderText & "', '" & dgv_Produtos.Name & "')")

                        End If

                    Next

                    st_Status.Text = "Aguarde... Restaurando Configurações Visualização Produtos."
                    ' Order matters: all rows are made visible, then each grid's rows are hidden,
                    ' then the old values are restored. A column saved before keeps its old
                    ' setting, while a column with no old row, such as a newly added one, stays
                    ' hidden. Running the restore before the hide script would let the hide
                    ' overwrite it.
                    Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 1 WHERE (DS_FORM_PESQUISA = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")")

                    Call RepositorioBaseEmpresarial.ObterInstancia.Query(strInserirConfiguracaoAtual)
                    Call RepositorioBaseEmpresarial.ObterInstancia.Query(strExcluirConfiguracaoAtual)

                End If
            End If

            ' The user's layout shown: each saved column of the grid visible or hidden as stored.
            For Each configuracaoGrid In If(RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)("SELECT DS_COLUNA, X_VISIVEL FROM DBO.TBL_CONFIGURACOES_GRID WHERE DS_FORM_PESQUISA = ? AND CD_CODUSUARIO = ? AND DS_NOME_GRID = ?", Me.Name, Codigo_Usuario, dgv_Produtos.Name), New List(Of Object))
                ' Contains skips saved names no longer in the grid, so a stale row cannot throw
                ' here.
                If dgv_Produtos.Columns.Contains(CStr(configuracaoGrid.DS_COLUNA)) Then dgv_Produtos.Columns(CStr(configuracaoGrid.DS_COLUNA)).Visible = CBool(configuracaoGrid.X_VISIVEL)
            Next

            ' Reached only without an exception; on failure the status bar keeps the text of the
            ' step that failed.
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' The error is reported with the method name appended and not rethrown, so the grid
            ' keeps whatever visibility it had.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Records this form's name in frm_Nome before opening the column-configuration dialog, then
    ''' reapplies the saved layout once that call returns, so changes saved there reach
    ''' dgv_Produtos.
    ''' </summary>
    Private Sub mnu_Outras_Funcoes_Configurar_Grid_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_Configurar_Grid.Click

        Try

            frm_Nome = Me.Name

            Call Centra_Pesquisa_Sem_Maximizar(frm_Usuarios_Configuracao_Grid)

            Call Set_Grid_Produtos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Sistema de design do PDV.NET
    ''' </summary>
    Private Sub CarregarRecursosDesign()

        ' Only one System.Windows.Application can exist per AppDomain and constructing a second
        ' one throws, so this must run only once.
        Dim app = New System.Windows.Application()
        ' The relative pack URI loads Estilos.xaml from the Mivorio.Empresarial.Design assembly.
        ' Merging it into the application resources makes the styles visible to every WPF view.
        Dim dictionaryGlobalStyles = CType(System.Windows.Application.LoadComponent(New Uri("Mivorio.Empresarial.Design;component/Estilos.xaml", UriKind.Relative)), ResourceDictionary)
        app.Resources.MergedDictionaries.Add(dictionaryGlobalStyles)

    End Sub

    ''' <summary>
    ''' Stores the bootstrapper in the shared boot field, which ChamarTelaLogin passes to
    ''' ChamarTela, so it must be initialized before the login view is shown.
    ''' </summary>
    Private Sub InciarBootWPF()

        boot = New InteropBootstrapper()
        boot.Initialize()

    End Sub
    ''' <summary>
    ''' The JIT neither inlines nor optimizes this method, so it always runs as its own stack frame.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Private Sub ChamarTelaLogin()

        ' The version text joins the four parts of the assembly version. Example: Major 3, Minor
        ' 1, Build 0 and Revision 12 give 3.1.0.12.
        Dim tela As New Mivorio.Empresarial.Design.ViewModels.Login.LoginViewModel(Mivorio.Empresarial.Entities.Padroes.Enum.Sistema.PDV, $"{My.Application.Info.Version.Major}.{My.Application.Info.Version.Minor}.{My.Application.Info.Version.Build}.{My.Application.Info.Version.Revision}")
        IntegracaoWindowsForms.ChamarTela(Of Mivorio.Empresarial.Design.ViewModels.Login.LoginViewModel)(boot, tela, "Integração ecommerce")

        ' No login data means the login view closed without a successful login. End terminates the
        ' process at once, so Exit Sub is never reached and the form is never shown.
        If tela.DadosLoginRealizado Is Nothing Then
            Me.Close()
            End
            Exit Sub
        End If

        ' The login data is integrated before the user's login is written to the status bar.
        Dim integracaoLogin As New IntegracaoLogin
        integracaoLogin.IntegrarDados(tela.DadosLoginRealizado)

        Me.st_Usuario.Text = tela.DadosLoginRealizado.Usuario.Login

    End Sub
    ''' <summary>
    ''' Order: designer controls come first, because ChamarTelaLogin writes st_Usuario. Styles are
    ''' merged before the bootstrapper starts and before the first WPF view, the login, is shown.
    ''' </summary>
    Public Sub New()


        ' Chamada necessária ao designer.
        InitializeComponent()

        ' Adicione quaisquer inicializações após a chamada InitializeComponent().
        Me.CarregarRecursosDesign()
        InciarBootWPF()
        Me.ChamarTelaLogin()

    End Sub

    ''' <summary>
    ''' Asks the configured fiscal printer whether a reduction Z is pending and shows one of two
    ''' messages. Each branch checks the driver return code, reports a failure through its own
    ''' helper and still reads the reply; a model without a case shows nothing.
    ''' </summary>
    Private Sub mnu_Programar_ECF_VerificaReducaoZPendente_Click(sender As Object, e As EventArgs) Handles mnu_Programar_ECF_VerificaReducaoZPendente.Click

        Try

            ' Dispatches on Codigo_Modelo_Impressora; two enum values share the case that compares
            ' date fields.
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    ' One-character buffer filled by the driver. The reply is compared as text, so
                    ' only exactly "1" counts as pending, and any other reply shows the
                    ' already-issued message.
                    Dim Resposta_1 As String = Space(1)

                    If Pririro_ECF.Pririro_FI_VerificaZPendente(Resposta_1) <> 1 Then Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - Pririro_FI_VerificaZPendente", False)

                    If Resposta_1.Equals("1") Then
                        MsgBox("REDUÇÃO Z PENDENTE! É NECESSÁRIO EMITIR A REDUÇÃO Z PARA EMITIR CUPOM FISCAL!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Else
                        MsgBox("REDUÇÃO Z JÁ EMITIDA!", vbInformation + vbOKOnly, My.Application.Info.Title)
                    End If

                Case ModeloImpressora.Daruma
                    Dim Resposta_2 As String = String.Empty

                    ' The reply is parsed with CDbl, so a non-numeric reply throws into the Catch
                    ' instead of showing either message.
                    Resposta_2 = Space(1)

                    iRetorno = Daruma_ECF_FrameWork.rVerificarReducaoZ_ECF_Daruma(Resposta_2)
                    If iRetorno <> 1 Then Call Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                    If CDbl(Resposta_2) = 1 Then
                        MsgBox("REDUÇÃO Z PENDENTE! É NECESSÁRIO EMITIR A REDUÇÃO Z PARA EMITIR CUPOM FISCAL!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Else
                        MsgBox("REDUÇÃO Z JÁ EMITIDA!", vbInformation + vbOKOnly, My.Application.Info.Title)
                    End If

                Case ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.Urano
                    Dim Retorno_1 As String = String.Empty
                    Dim Retorno_2 As String = String.Empty
                    Dim Data_Abertura As String = String.Empty

                    ' Three reads, each returned as text: the day-open indicator, the current date
                    ' and the opening date.
                    Call Urano_ECF.FiscNet_Obtem_Retornos(Retorno_1, "Load Sistema", "LeIndicador", "NomeIndicador", "DiaAberto", 7, True)
                    Call Urano_ECF.FiscNet_Obtem_Retornos(Retorno_2, "Load Sistema", "LeData", "NomeData", "Data", 7, True)
                    Call Urano_ECF.FiscNet_Obtem_Retornos(Data_Abertura, "Load Sistema", "LeData", "NomeData", "DataAbertura", 7, True)

                    ' Comparisons chain left to right before And, so this reads (Retorno_2 =
                    ' Data_Abertura) = False And Retorno_1 = "1". Z is pending only when the day flag is
                    ' "1" and the current date text differs from the opening date text. Example:
                    ' opened yesterday, flag "1", pending.
                    If Retorno_2 = Data_Abertura = False And Retorno_1 = "1" Then
                        MsgBox("REDUÇÃO Z PENDENTE! É NECESSÁRIO EMITIR A REDUÇÃO Z PARA EMITIR CUPOM FISCAL!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Else
                        MsgBox("REDUÇÃO Z JÁ EMITIDA!", vbInformation + vbOKOnly, My.Application.Info.Title)
                    End If

                Case ModeloImpressora.Epson

                    Dim Resposta_5 As String = String.Empty

                    ' 70-character buffer; the pending flag is the single character at position 66
                    ' of the reply.
                    Resposta_5 = Space(70)

                    iRetorno = Epson_ECF.EPSON_Obter_Dados_Jornada(Resposta_5)

                    If CDbl(Mid(Resposta_5, 66, 1)) = 1 Then
                        MsgBox("REDUÇÃO Z PENDENTE! É NECESSÁRIO EMITIR A REDUÇÃO Z PARA EMITIR CUPOM FISCAL!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Else
                        MsgBox("REDUÇÃO Z JÁ EMITIDA!", vbInformation + vbOKOnly, My.Application.Info.Title)
                    End If

                    ' This driver signals success with 0, unlike the branches that test for 1, and
                    ' its return code is checked only after the message has been shown.
                    If iRetorno <> 0 Then
                        Call Epson_ECF.Epson_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - EPSON_RelatorioFiscal_Abrir_Dia")
                    End If

                Case ModeloImpressora.ElginX5

                    ' A numeric out parameter, so no text parsing is needed; 1 means pending.
                    Dim Resposta_6 As Long

                    iRetorno = Elgin_ECF.Elgin_VerificaZPendente(Resposta_6)

                    If iRetorno <> 1 Then
                        Call Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - Elgin_VerificaZPendente")
                    End If

                    If Resposta_6 = 1 Then
                        MsgBox("REDUÇÃO Z PENDENTE! É NECESSÁRIO EMITIR A REDUÇÃO Z PARA EMITIR CUPOM FISCAL!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Else
                        MsgBox("REDUÇÃO Z JÁ EMITIDA!", vbInformation + vbOKOnly, My.Application.Info.Title)
                    End If

                Case ModeloImpressora.Sweda

                    Dim Resposta_7 As String = String.Empty

                    ' Two-character buffer; CDbl parses the reply, so non-numeric text throws into
                    ' the Catch.
                    Resposta_7 = Space(2)

                    iRetorno = ECF_ECF.ECF_VerificaZPendente(Resposta_7)

                    If iRetorno <> 1 Then
                        Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - ECF_VerificaZPendente")
                    End If

                    If CDbl(Resposta_7) = 1 Then
                        MsgBox("REDUÇÃO Z PENDENTE! É NECESSÁRIO EMITIR A REDUÇÃO Z PARA EMITIR CUPOM FISCAL!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Else
                        MsgBox("REDUÇÃO Z JÁ EMITIDA!", vbInformation + vbOKOnly, My.Application.Info.Title)
                    End If

                Case ModeloImpressora.PririroUsb
                    '*** 10 - TANCA 750

                    Dim Tc750_Verifica_Zdia As String = String.Empty

                    Tc750_Verifica_Zdia = Space(1)

                    ' Model 10 goes through the same Pririro call as model 1, but parses the
                    ' reply with CDbl instead of a text comparison.
                    iRetorno = Pririro_ECF.Pririro_FI_VerificaZPendente(Tc750_Verifica_Zdia)
                    If iRetorno <> 1 Then Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - Pririro_FI_VerificaZPendente", False)

                    If CDbl(Tc750_Verifica_Zdia) = 1 Then
                        MsgBox("REDUÇÃO Z PENDENTE! É NECESSÁRIO EMITIR A REDUÇÃO Z PARA EMITIR CUPOM FISCAL!", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Else
                        MsgBox("REDUÇÃO Z JÁ EMITIDA!", vbInformation + vbOKOnly, My.Application.Info.Title)
                    End If


            End Select

        Catch ex As Exception
            ' Unlike the other handlers in this file, this one passes Me.Name as the second
            ' argument to Trata_Erros.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
