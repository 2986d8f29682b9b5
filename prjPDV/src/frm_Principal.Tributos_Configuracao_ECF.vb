' Partial form code that loads tax-transparency figures for a sale, applies a seller's commission
' rates to that sale's items, and checks the connected fiscal printer against ConfigECF.txt in the
' application folder. The tax and commission methods read through ADODB recordsets on
' ConexaoBd.CnBanco and retry an open for as long as Get_DeadLock returns True. Their results go
' either to the shared Variaveis fields or back into TBL_PDV_ITENS. Verifica_Configuracao_ECF
' parses the config file and compares its entries with clsCrypto-encoded serial and GT values. It
' then either rewrites the file's first two lines through RecuperarNumeroDeSerie, directly or
' through AjustarCROArquivo, or locks the screen with desabilitarFuncoesPdv.
Imports System.IO
Imports System.Management

Imports ADODB

Imports Mivorio.Empresaria.DBO
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.DBO.Background
Imports Mivorio.Empresarial.DBO.Contracts
Imports Mivorio.Empresarial.DBO.Repositorio.Caixa
Imports Mivorio.Empresarial.DBO.Repositorio.PDV
Imports Mivorio.Empresarial.Repositorio.PDV
Imports Mivorio.Empresarial.Shared
Imports Mivorio.Empresarial.Utilitarios
Imports Ninject
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Design.Views
Imports Mivorio.Empresarial.Shared.Controller
Imports Mivorio.Empresarial.Shared.Extensions

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Funções"

    ''' <summary>
    ''' Fills the Variaveis tax rate, amount and receipt message fields for one sale, read from its
    ''' TBL_PDV row. Nr_Padrao_Lei_Transparencia picks the message layout: 0 gives no message, 1
    ''' gives federal/state/municipal amounts, and 2 gives a single overall amount with its rate.
    ''' </summary>
    Private Sub Get_Valor_Tributos_Cupom(ByRef Cd_PDV As String)

        Try

            Dim Ds_Sql As String = String.Empty

            ' All eight values start at "0". When no row is found, mode 0 is active, or a column
            ' holds zero, the caller therefore still reads zero and not a previous sale's figures.
            Variaveis.Aliquota_Tributos_Cupom_Proprio = "0"
            Variaveis.Aliquota_Tributos_Cupom_Federal = "0"
            Variaveis.Aliquota_Tributos_Cupom_Estadual = "0"
            Variaveis.Aliquota_Tributos_Cupom_Municipio = "0"

            Variaveis.Valor_Tributos_Cupom_Proprio = "0"
            Variaveis.Valor_Tributos_Cupom_Federal = "0"
            Variaveis.Valor_Tributos_Cupom_Estadual = "0"
            Variaveis.Valor_Tributos_Cupom_Municipio = "0"

            st_Status.Text = "AGUARDE... PESQUISANDO VALOR DOS TRIBUTOS."

            Dim Rs_Valor_Tributos As New Recordset
            With Rs_Valor_Tributos
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Val turns the code into a number before it goes into the SQL, so non-numeric text
            ' becomes 0 and trailing characters are dropped, for example "12ab" gives 12.
            Ds_Sql = "SELECT " &
                "DBO.TBL_PDV.VL_TRIBUTOS_NF, " &
                "DBO.TBL_PDV.NR_ALIQUOTA_TRIBUTOS_NF, " &
                "DBO.TBL_PDV.NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL, " &
                "DBO.TBL_PDV.VL_TRIBUTOS_NF_FEDERAL, " &
                "DBO.TBL_PDV.NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL, " &
                "DBO.TBL_PDV.VL_TRIBUTOS_NF_ESTADUAL, " &
                "DBO.TBL_PDV.NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL, " &
                "DBO.TBL_PDV.VL_TRIBUTOS_NF_MUNICIPAL, " &
                "DBO.TBL_PDV.NR_ALIQUOTA_TRIBUTOS_NF_IMPORTADO_FEDERAL, " &
                "DBO.TBL_PDV.VL_TRIBUTOS_NF_IMPORTADO_FEDERAL " &
                "FROM " &
                "DBO.TBL_PDV " &
                "WHERE " &
                "DBO.TBL_PDV.CD_PDV = " & Val(Cd_PDV)

            ' Retries the open until it succeeds; when Get_DeadLock returns False, the loop gives
            ' up and the code below runs against the unopened recordset.
            Do
                Try
                    Rs_Valor_Tributos.Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Exit Do
                Catch ex As Exception
                    If (Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, ex.Message)) Then
                        Exit Do
                    End If
                End Try
            Loop
            Ds_Sql = String.Empty

            If Rs_Valor_Tributos.RecordCount > 0 Then

                Select Case Variaveis.Nr_Padrao_Lei_Transparencia

                    Case 0

                        Variaveis.Mensagem_Padrao_Lei_Transparencia_Um = ""
                        Variaveis.Mensagem_Padrao_Lei_Transparencia_Dois = ""

                    Case 1

                        Variaveis.Mensagem_Padrao_Lei_Transparencia_Um = ""
                        Variaveis.Mensagem_Padrao_Lei_Transparencia_Dois = ""

                        ' Each level is copied only when its amount is positive, so a zero amount
                        ' leaves both the amount and its rate at the "0" set above.
                        If Rs_Valor_Tributos.Fields("VL_TRIBUTOS_NF_FEDERAL").Value > 0 Then
                            Variaveis.Valor_Tributos_Cupom_Federal = Rs_Valor_Tributos.Fields("VL_TRIBUTOS_NF_FEDERAL").Value
                            Variaveis.Aliquota_Tributos_Cupom_Federal = Rs_Valor_Tributos.Fields("NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL").Value
                        End If

                        If Rs_Valor_Tributos.Fields("VL_TRIBUTOS_NF_ESTADUAL").Value > 0 Then
                            Variaveis.Valor_Tributos_Cupom_Estadual = Rs_Valor_Tributos.Fields("VL_TRIBUTOS_NF_ESTADUAL").Value
                            Variaveis.Aliquota_Tributos_Cupom_Estadual = Rs_Valor_Tributos.Fields("NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL").Value
                        End If

                        If Rs_Valor_Tributos.Fields("VL_TRIBUTOS_NF_MUNICIPAL").Value > 0 Then
                            Variaveis.Valor_Tributos_Cupom_Municipio = Rs_Valor_Tributos.Fields("VL_TRIBUTOS_NF_MUNICIPAL").Value
                            Variaveis.Aliquota_Tributos_Cupom_Municipio = Rs_Valor_Tributos.Fields("NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL").Value
                        End If

                        ' Every amount is formatted with "0.00" and the comma is swapped for a
                        ' dot, so a comma-decimal culture still prints 1.50 and not 1,50.
                        If Variaveis.Valor_Tributos_Cupom_Federal > 0 Then
                            Variaveis.Mensagem_Padrao_Lei_Transparencia_Um = "Trib Aprox R$" & Replace(Format(CDbl(Variaveis.Valor_Tributos_Cupom_Federal), "0.00"), ",", ".") & " Fed "
                        End If

                        ' Builds the first line from whichever levels are non-zero. The prefix
                        ' "Trib Aprox R$" goes only on the first amount present, and later amounts
                        ' are appended after " e ".
                        If Variaveis.Valor_Tributos_Cupom_Estadual > 0 Then
                            If Trim(Variaveis.Mensagem_Padrao_Lei_Transparencia_Um) <> "" Then
                                Variaveis.Mensagem_Padrao_Lei_Transparencia_Um = Variaveis.Mensagem_Padrao_Lei_Transparencia_Um & " e " & Replace(Format(CDbl(Variaveis.Valor_Tributos_Cupom_Estadual), "0.00"), ",", ".") & " Est "
                            Else
                                Variaveis.Mensagem_Padrao_Lei_Transparencia_Um = "Trib Aprox R$" & Replace(Format(CDbl(Variaveis.Valor_Tributos_Cupom_Estadual), "0.00"), ",", ".") & " Est "
                            End If
                        End If

                        ' When federal or state text already exists, a municipal amount goes to a
                        ' second line only if a state amount exists. Example: Fed 1.5, Est 2.3,
                        ' Mun 0.4 gives Um "Trib Aprox R$1.50 Fed  e 2.30 Est " and Dois " e 0.40
                        ' Mun ". With Fed 1.5, Est 0 and Mun 0.4, the municipal part is appended
                        ' to Um instead.
                        If Variaveis.Valor_Tributos_Cupom_Municipio > 0 Then
                            If Trim(Variaveis.Mensagem_Padrao_Lei_Transparencia_Um) = "" Then
                                Variaveis.Mensagem_Padrao_Lei_Transparencia_Um = "Trib Aprox R$" & Replace(Format(CDbl(Variaveis.Valor_Tributos_Cupom_Municipio), "0.00"), ",", ".") & " Mun "
                            Else
                                If Variaveis.Valor_Tributos_Cupom_Estadual > 0 Then
                                    Variaveis.Mensagem_Padrao_Lei_Transparencia_Dois = " e " & Replace(Format(CDbl(Variaveis.Valor_Tributos_Cupom_Municipio), "0.00"), ",", ".") & " Mun "
                                Else
                                    Variaveis.Mensagem_Padrao_Lei_Transparencia_Um = Variaveis.Mensagem_Padrao_Lei_Transparencia_Um & " e " & Replace(Format(CDbl(Variaveis.Valor_Tributos_Cupom_Municipio), "0.00"), ",", ".") & " Mun "
                                End If
                            End If
                        End If

                        ' The source suffix goes on whichever line ends the message, so it appears
                        ' exactly once. When every amount is zero, both lines stay empty and no
                        ' suffix is added.
                        If Trim(Variaveis.Mensagem_Padrao_Lei_Transparencia_Dois) <> "" Then

                            Variaveis.Mensagem_Padrao_Lei_Transparencia_Dois = Variaveis.Mensagem_Padrao_Lei_Transparencia_Dois & "Fonte:IBPT"

                        Else

                            If Trim(Variaveis.Mensagem_Padrao_Lei_Transparencia_Um) <> "" Then

                                Variaveis.Mensagem_Padrao_Lei_Transparencia_Um = Variaveis.Mensagem_Padrao_Lei_Transparencia_Um & "Fonte:IBPT"

                            End If

                        End If

                    ' Mode 2 always builds a message, even with a zero amount. Example: VL 12.34
                    ' and rate 5.67 give "Val Aprox Tributos R$12.34(5.67%)Fonte:Propria"; a zero
                    ' amount gives R$0.00(0.00%).
                    Case 2

                        Variaveis.Mensagem_Padrao_Lei_Transparencia_Um = ""
                        Variaveis.Mensagem_Padrao_Lei_Transparencia_Dois = ""

                        If Rs_Valor_Tributos.Fields("VL_TRIBUTOS_NF").Value > 0 Then
                            Variaveis.Valor_Tributos_Cupom_Proprio = Rs_Valor_Tributos.Fields("VL_TRIBUTOS_NF").Value
                            Variaveis.Aliquota_Tributos_Cupom_Proprio = Rs_Valor_Tributos.Fields("NR_ALIQUOTA_TRIBUTOS_NF").Value
                        End If

                        Variaveis.Mensagem_Padrao_Lei_Transparencia_Um = "Val Aprox Tributos R$" _
                                                                         & Replace(Format(CDbl(Variaveis.Valor_Tributos_Cupom_Proprio), "0.00"), ",", ".") & "(" _
                                                                         & Replace(Format(CDbl(Variaveis.Aliquota_Tributos_Cupom_Proprio), "0.00"), ",", ".") & "%)Fonte:Propria"

                End Select

            End If

            Rs_Valor_Tributos.Close()
            Ds_Sql = Nothing
            Rs_Valor_Tributos = Nothing

        Catch ex As Exception
            ' Any failure, including one from the recordset, is reported through Trata_Erros, and
            ' the values reset at the top stay in effect.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                        Me.Name,
                        Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the seller's product or service commission percentage from TBL_ENTIDADES onto every
    ''' item of the current sale in TBL_PDV_ITENS. Each item is updated by its own statement.
    ''' </summary>
    Private Sub Get_Comissoes_Vendedor()

        Try

            ' Both codes are concatenated straight into SQL below, so the method returns silently
            ' unless both text boxes hold numeric text.
            If Not IsNumeric(txt_Vendedor.Text) Then

                Exit Sub

            End If

            If Not IsNumeric(st_PDV.Text) Then

                Exit Sub

            End If

            Loading_Inicia()

            st_Status.Text = "Aguarde... Pesquisando Comissão Vendedor."

            Dim Rs_Entidades As New Recordset
            Dim Rs_Itens As New Recordset

            Dim Ds_Sql As String = String.Empty

            With Rs_Entidades
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Ds_Sql = "SELECT PR_COMISSAO, PR_COMISSAO_SERV FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor.Text

                ' Abrir_RecordSet opens Rs_Entidades with this query; the method name and form
                ' name are passed along with it.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name,
                        Me.Name, Rs_Entidades,
                        Ds_Sql)

                Ds_Sql = String.Empty

                If .RecordCount > 0 Then

                    ' When the seller has both rates at zero, the items are not read at all and
                    ' keep their current PR_COMISSAO.
                    If CDbl(Rs_Entidades.Fields("PR_COMISSAO").Value) > 0 Or CDbl(Rs_Entidades.Fields("PR_COMISSAO_SERV").Value) > 0 Then

                        st_Status.Text = "Aguarde... Pesquisando Itens do Cupom para Comissão."

                        With Rs_Itens
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient

                            ' Items are read with NOLOCK and only CD_ID and X_SERVICO are needed,
                            ' since each update below targets one item by CD_PDV plus CD_ID.
                            Ds_Sql = "SELECT CD_ID, X_SERVICO FROM DBO.TBL_PDV_ITENS WITH (NOLOCK) WHERE CD_PDV = " & st_PDV.Text

                            Do
                                Try
                                    .Open(Ds_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                    Exit Do
                                Catch ex As Exception
                                    If (Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, ex.Message)) Then
                                        Exit Do
                                    End If
                                End Try
                            Loop
                            Ds_Sql = String.Empty

                            If .RecordCount > 0 Then

                                Do While Not .EOF

                                    st_Status.Text = "Aguarde... Atualizando Comissões do Cupom."

                                    ' Items with X_SERVICO False get PR_COMISSAO and service items
                                    ' get PR_COMISSAO_SERV. An item whose matching rate is zero is
                                    ' skipped, so it keeps any earlier value.
                                    If Rs_Itens.Fields("X_SERVICO").Value = False Then
                                        If CDbl(Rs_Entidades.Fields("PR_COMISSAO").Value) > 0 Then

                                            ' Replace turns a culture-formatted number such as 2,5
                                            ' into 2.5, so SQL reads it as a decimal and not as
                                            ' two list values.
                                            Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_ITENS SET PR_COMISSAO = " &
                                                                 Replace(CDbl(Rs_Entidades.Fields("PR_COMISSAO").Value), ",", ".") & " WHERE CD_PDV = " & st_PDV.Text & " AND CD_ID = " & Rs_Itens.Fields("CD_ID").Value)

                                        End If
                                    Else
                                        If CDbl(Rs_Entidades.Fields("PR_COMISSAO_SERV").Value) > 0 Then

                                            Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_ITENS SET PR_COMISSAO = " &
                                                                 Replace(CDbl(Rs_Entidades.Fields("PR_COMISSAO_SERV").Value), ",", ".") & " WHERE CD_PDV = " & st_PDV.Text & " AND CD_ID = " & Rs_Itens.Fields("CD_ID").Value)

                                        End If
                                    End If

                                    .MoveNext()

                                Loop

                            End If

                            Rs_Itens.Close()
                            Rs_Itens = Nothing

                        End With

                    End If

                End If

                Rs_Entidades.Close()
                Rs_Entidades = Nothing
                Ds_Sql = Nothing

            End With

            ' Loading_Fim and the "Pronto." status are reached only on the normal path; the Catch
            ' below calls only Trata_Erros.
            Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                        Me.Name,
                        Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Puts the sale screen into consultation-only mode by disabling the product and function
    ''' panels and the fiscal, financial and printer-programming menus. It also unchecks and
    ''' disables X_IMPRESSO on frm_MF. Verifica_Configuracao_ECF calls it when the file's GT or
    ''' serial does not match the printer.
    ''' </summary>
    Private Sub desabilitarFuncoesPdv()
        lbl_Produto.Text = "PAF-ECF SOMENTE PARA CONSULTA"
        st_Status.Text = "PAF-ECF SOMENTE PARA CONSULTA"

        pnl_Dados_Produto.Enabled = False
        pnl_Funcoes.Enabled = False

        mnu_Fiscal_IdentificacaoPAF.Enabled = False
        mnu_Fiscal_ImprimirCarne.Enabled = False
        mnu_Fiscal_ImprimirComprovanteEntrega.Enabled = False
        mnu_Fiscal_Parametro_Configuracao.Enabled = False
        mnu_Fiscal_ReducaoZ.Enabled = False
        mnu_Fiscal_TabIndiceTecnicoProducao.Enabled = False
        mnu_Fiscal_LeituraX.Enabled = False
        mnu_Fiscal_MovRedZ.Enabled = False
        mnu_Fiscal_LMF.Enabled = False
        mnu_Financeiro.Enabled = False
        mnu_Fiscal_TEF.Enabled = False
        mnu_Outras_Funcoes.Enabled = False
        mnu_Programar_ECF.Enabled = False

        frm_MF.X_IMPRESSO.Checked = False
        frm_MF.X_IMPRESSO.Enabled = False
    End Sub

    ''' <summary>
    ''' Sets numeroSerieImpressora from the "Serie ECF Conectada" entry of ConfigECF.txt, passed
    ''' through clsCrypto with False. If several lines carry that key, the last one wins; with none,
    ''' clsCrypto receives an empty string. There is no Try here, so a missing file raises to the
    ''' caller.
    ''' </summary>
    Private Sub LerSerieImpressora()
        Dim crypto As Cryptografia = New Cryptografia
        Dim vlSerieImpressora = String.Empty
        Dim config() As String
        Dim serieArquivo As String
        For Each line As String In File.ReadAllLines(My.Application.Info.DirectoryPath & "\ConfigECF.txt")
            ' Splitting on ":" keeps only the text between the first and second colon in
            ' config(1).
            config = Split(line.ToString, ":")
            If Trim(config(0)) = "Serie ECF Conectada" Then
                vlSerieImpressora = Trim(config(1))
            End If
        Next
        serieArquivo = crypto.clsCrypto(vlSerieImpressora, False)
        numeroSerieImpressora = serieArquivo
    End Sub

    ''' <summary>
    ''' Returns True when the printer may be used for sales. NFC-e, SAT and MFE models skip the file
    ''' check entirely. For other models, the clsCrypto (True) encodings of Nr_Fabricacao and Vl_GT
    ''' must equal the file's serial and GT entries. The Catch only shows a message, so the function
    ''' then returns the Boolean default, False.
    ''' </summary>
    Private Function Verifica_Configuracao_ECF() As Boolean
        Try
            If Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe) Then
                Return True
            End If
            If Not (File.Exists(My.Application.Info.DirectoryPath & "\ConfigECF.txt")) Then

                MsgBox("FALHA AO ATUALIZAR CONFIGURAÇÃO DO ECF!" & vbNewLine &
                       "ARQUIVO DE CONFIGURAÇÃO DO ECF NÃO EXISTE.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Return False
            End If

            lbl_Produto.Text = "Verificando Configuração do ECF."
            Dim crypto As Cryptografia = New Cryptografia
            Dim serieImpressora = String.Empty
            Dim gtEcfImpressora As String = String.Empty

            Dim arrayArquivoAuxiliar = File.ReadAllLines(My.Application.Info.DirectoryPath & "\ConfigECF.txt")
            Dim config() As String

            Dim listaCrosEcfInibido As List(Of String) = New List(Of String)()

            Dim serieImpressoraCrypto = String.Empty
            Dim vlGtImpressoraCrypto = String.Empty

            ' Serial and GT keep the last matching line, while every "ECF Autorizada" line is
            ' collected so that several printers can be listed.
            For Each line As String In arrayArquivoAuxiliar
                config = Split(line.ToString, ":")
                If Trim(config(0)) = "Serie ECF Conectada" Then
                    serieImpressora = Trim(config(1))
                End If
                If Trim(config(0)) = "GT ECF Conectada" Then
                    gtEcfImpressora = Trim(config(1))
                End If
                If Trim(config(0)) = "ECF Autorizada" Then
                    listaCrosEcfInibido.Add(Trim(config(1)))
                End If
            Next

            serieImpressoraCrypto = crypto.clsCrypto(Variaveis.Nr_Fabricacao, True)
            vlGtImpressoraCrypto = crypto.clsCrypto(Vl_GT, True)

            numeroSerieImpressora = Variaveis.Nr_Fabricacao

            ' An authorized printer whose file lacks a serial or a GT entry has both written into
            ' the file and is accepted without the comparisons below.
            If listaCrosEcfInibido.Contains(serieImpressoraCrypto) AndAlso (String.IsNullOrEmpty(serieImpressora) OrElse String.IsNullOrEmpty(gtEcfImpressora)) Then

                RecuperarNumeroDeSerie(arrayArquivoAuxiliar, serieImpressoraCrypto, vlGtImpressoraCrypto)

                pnl_Dados_Produto.Enabled = True
                pnl_Funcoes.Enabled = True
                Return True

            End If

            ' VerificarCroImpressora is set before the check, so this CRO-based file adjustment is
            ' tried at most once while the flag stays True. It applies only to the PririroUsb
            ' model. When the adjustment does not apply, the normal comparisons still run.
            If Not VerificarCroImpressora AndAlso Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, ModeloImpressora.PririroUsb) Then
                VerificarCroImpressora = True

                If AjustarCROArquivo(arrayArquivoAuxiliar, serieImpressoraCrypto, vlGtImpressoraCrypto) Then Return True
            End If

            ' GT is compared before the serial, so when both differ only the GT message is shown.
            ' Either mismatch disables the sale functions and returns False.
            If vlGtImpressoraCrypto <> gtEcfImpressora Then
                MsgBox("VALOR DO GRANDE TOTAL - GT NÃO CONFERE COM OS DADOS CONTIDOS NO ARQUIVO DE CONFIGURAÇÃO.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                desabilitarFuncoesPdv()
                Return False
            End If

            If serieImpressoraCrypto <> serieImpressora Then
                MsgBox("O NÚMERO DE FABRICAÇÃO DO ECF NÃO CONFERE COM OS DADOS CONTIDOS NO ARQUIVO DE CONFIGURAÇÃO.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                desabilitarFuncoesPdv()
                Return False
            End If
            pnl_Dados_Produto.Enabled = True
            pnl_Funcoes.Enabled = True
            Return True

        Catch ex As Exception
            MsgBox("Falha Verificar Configuração do ECF!" & vbNewLine & "Motivo: " & ex.Message &
                   vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, vbCritical, My.Application.Info.Title)

        End Try
    End Function

    ''' <summary>
    ''' Rewrites the file's serial and GT lines when the printer's counter, read from its last
    ''' reduction data, is higher than the last restart counter stored in the repository. Returns
    ''' True only in that case.
    ''' </summary>
    Private Function AjustarCROArquivo(ByVal arrayArquivoAuxiliar() As String, ByVal nr_Fabricacao_Crypto As String, ByVal vl_GT_Crypto As String) As Boolean

        Dim pdvBll As New PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia)

        ' The ?. yields Nothing when the repository returns no record; the comparison with cro
        ' then does not take the True branch, so no rewrite happens.
        Dim contadorReinicio = pdvBll.ObterUltimoContadorReinicio(CInt(Variaveis.Cd_Impressora),
                                             CInt(Variaveis.Codigo_Empresa),
                                             CInt(Variaveis.Codigo_Filial),
                                             CInt(Variaveis.Codigo_Usuario))?.NumeroContadorReinicio

        ' The 1279-space string is the buffer handed to the printer call. A result of 1 is treated
        ' as success, and the buffer is then read as comma-separated fields.
        Dim Nr_Cupons = Space(1279)
        Dim cro As Integer = 0
        Dim retorno = Pririro_ECF.Pririro_FI_DadosUltimaReducaoCV0909(Nr_Cupons)
        If retorno = 1 Then
            Dim Nr_Separado() As String = Split(Nr_Cupons, ",")

            ' The fourth comma field is read as the counter, and 0 is used when it is not an
            ' integer. A reply with fewer than four fields raises here and is handled by the
            ' caller's Catch.
            cro = If(Int32.TryParse(Nr_Separado(3), cro), Int32.Parse(Nr_Separado(3)), 0)

            If cro > contadorReinicio Then
                RecuperarNumeroDeSerie(arrayArquivoAuxiliar, nr_Fabricacao_Crypto, vl_GT_Crypto)

                pnl_Dados_Produto.Enabled = True
                pnl_Funcoes.Enabled = True
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Overwrites the first two entries of the array with the serial and GT lines and saves the
    ''' whole array as ConfigECF.txt. This relies on those keys being on the file's first two lines
    ''' and on the file having at least two lines. Because an array is a reference, the caller's
    ''' array also changes.
    ''' </summary>
    Private Sub RecuperarNumeroDeSerie(ByVal arrayArquivoAuxiliar() As String, ByVal numeroFabricacao As String, ByVal gtEcf As String)
        arrayArquivoAuxiliar(0) = $"Serie ECF Conectada: {numeroFabricacao}"
        arrayArquivoAuxiliar(1) = $"GT ECF Conectada: {gtEcf}"

        ' Lines are joined with Environment.NewLine, and no trailing newline is written after the
        ' last line.
        System.IO.File.WriteAllText(My.Application.Info.DirectoryPath & "\ConfigECF.txt", String.Join(Environment.NewLine, arrayArquivoAuxiliar))
    End Sub

#End Region

End Class
