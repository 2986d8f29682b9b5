' Part of the main point-of-sale form: it holds printer-related state and the routines that work
' with the fiscal printer or electronic document model selected in the shared
' Variaveis.Codigo_Modelo_Impressora. Most methods branch on that value and send one native or
' library call per model. Failures go through Trata_Erros, and progress is shown in st_Status or
' lbl_Produto. The same form also loads the items of the current sale into dgv_Produtos and marks
' budgets or service orders as billed once their billable part has been invoiced. The Shared
' fields keep discount and RZ date values that every instance of the form sees.
#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports ADODB
Imports jalneMex
Imports TalneTix

#End Region

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region

#Region "Controles"

#End Region

#Region "Propriedades"

    ''' <summary>
    ''' Shared rather than per form, so every frm_Principal instance reads and writes the same
    ''' Integer-to-Double map.
    ''' </summary>
    Public Shared listaProdutosDescontoDicionario As New Dictionary(Of Integer, Double)

    ''' <summary>
    ''' Número de série da impressora
    ''' </summary>
    Public Property numeroSerieImpressora As String
        Get
            Return _numeroSerieImpressora
        End Get
        Set(value As String)
            _numeroSerieImpressora = value
        End Set
    End Property

    ''' <summary>
    ''' Código da Impressora Selecionada
    ''' </summary>
    Public Property codigoImpressoraRecuperado As Integer
        Get
            Return Me._codigoImpressoraRecuperado
        End Get
        Set(value As Integer)
            Me._codigoImpressoraRecuperado = value
        End Set
    End Property

    ''' <summary>
    ''' Se PDV Standalone será emitido Relatório Gerencial de Descontos de Itens, 
    ''' apenas os valores correspondentes ao valor de Desconto de Quantidade deverão ser considerados.
    ''' </summary>
    Public Shared valorDescontoItemQuantidade As Double = 0

    ''' <summary>
    ''' Data inicial para gerar o RZ.
    ''' </summary>
    Public Shared dataInicialRZ As String = ""

    ''' <summary>
    ''' Data final para gerar o RZ
    ''' </summary>
    Public Shared dataFinalRZ As String = ""

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Only the ElginX5 model needs setup here: when its INI file sits in the application folder,
    ''' the method writes that folder into the Path key of the Sistema section. For any other model,
    ''' or when the file is missing, it does nothing.
    ''' </summary>
    Private Sub Set_Path_ECF()

        Try

            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.ElginX5 'Elgin

                    If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\ELGIN.INI") Then

                        ' The INI path and the value written are both built from
                        ' My.Application.Info.DirectoryPath, so the INI always points at the
                        ' folder the executable runs from.
                        API_Windows.WritePrivateProfileString("Sistema", _
                            "Path", _
                            My.Application.Info.DirectoryPath, _
                            My.Application.Info.DirectoryPath + "\ELGIN.INI")

                    End If

            End Select

        Catch ex As Exception

            Trata_Erros(ex.Message & _
                        vbNewLine & _
                        "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' X_TEF selects which window should own focus: the TEF client process chosen from
    ''' Variaveis.Rede_TEF, or this form itself. Errors are reported through Trata_Erros and are not
    ''' rethrown.
    ''' </summary>
    Public Sub Setar_Foco_Aplicacao(ByVal X_TEF As Boolean)

        Try

            Dim AppHandle As Long

            'Verifica nome da Aplicação TEF, e define de quem irá ser o foco
            If X_TEF Then

                ' Two of the named networks share the TEF_DISC process name, and any value not
                ' listed falls back to tef_dial. If no process with that name is running,
                ' AppHandle stays 0.
                Select Case Variaveis.Rede_TEF

                    Case "HCARD", "HIPERCARD"

                        If Process.GetProcessesByName("HiperTEF").Length > 0 Then

                            ' When several processes share the name, each pass overwrites
                            ' AppHandle, so the handle of the last process enumerated is the one
                            ' kept.
                            For Each App As Process In Process.GetProcessesByName("HiperTEF")

                                AppHandle = App.MainWindowHandle.ToInt64()

                            Next

                        End If

                    Case "TECBAN"

                        If Process.GetProcessesByName("TEF_DISC").Length > 0 Then

                            For Each App As Process In Process.GetProcessesByName("TEF_DISC")

                                AppHandle = App.MainWindowHandle.ToInt64()

                            Next

                        End If

                    Case "BANRISUL"

                        If Process.GetProcessesByName("TEF_DISC").Length > 0 Then

                            For Each App As Process In Process.GetProcessesByName("TEF_DISC")

                                AppHandle = App.MainWindowHandle.ToInt64()

                            Next

                        End If

                    Case Else

                        If Process.GetProcessesByName("tef_dial").Length > 0 Then

                            For Each App As Process In Process.GetProcessesByName("tef_dial")

                                AppHandle = App.MainWindowHandle.ToInt64()

                            Next

                        End If

                End Select

            Else

                ' FindWindow looks the window up by this form's caption, and Activate then brings
                ' the form to the front.
                AppHandle = FindWindow(vbNullString, Me.Text)
                Activate()

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & _
                        vbNewLine & _
                        "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Runs the item query for the sale code in st_PDV and binds the result to dgv_Produtos through
    ''' a BindingList and a BindingSource. It then colors each row by its state and refreshes the
    ''' subtotal. Any exception leaves st_Status on its last "Aguarde..." text.
    ''' </summary>
    Private Sub Carrega_Grid()

        Try

            Dim X_Comando_SQL As String

            ' True for every model except Nfce, SatCfe and MfeCfe. For those ECF models the SQL
            ' rounds the unit price to 2 decimals, so 1.23456 is shown as 1.23, while the three
            ' electronic models keep the stored precision. Quantity is rounded to 3 decimals in
            ' all cases.
            Dim X_Arredonda_Preco_Unitario As Boolean = Not (Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Nfce Or Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.SatCfe Or Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe)

            ' st_PDV.Text is placed into the WHERE clause exactly as typed, so it must hold a
            ' numeric sale code. An empty or non-numeric value makes the query fail, and the
            ' failure lands in the Catch.
            Dim X_Condicao As String = String.Format("DBO.TBL_PDV_ITENS.CD_PDV = {0}", st_PDV.Text)

            ' For items whose material is flagged X_SERVICO = 1, the AL_ICMS column carries the
            ' ISS rate instead, so a single column shows the tax rate that applies. X_CANCELADO is
            ' converted to the text 'SIM' or 'NÃO', which the coloring loop compares against.
            X_Comando_SQL = New StringBuilder().
                AppendLine("SELECT TBL_PDV_ITENS.CD_ID, TBL_PDV_ITENS.CD_ITEM, TBL_MATERIAIS.CD_CODBARRA, TBL_PDV_ITENS.CD_MATERIAL,").
                AppendLine("	   TBL_PDV_ITENS.DS_MATERIAL, TBL_PDV_ITENS.DS_UNIDADE, TBL_PDV_ITENS.NR_SITTRIBUTARIA_ECF,").
                AppendLine("       (CASE WHEN TBL_MATERIAIS.X_SERVICO = 1 THEN TBL_PDV_ITENS.AL_ISS ELSE TBL_PDV_ITENS.AL_ICMS END) AS AL_ICMS,").
                AppendLine(String.Format("	   ROUND(TBL_PDV_ITENS.NR_QUANTIDADE,3) as NR_QUANTIDADE , {0} as VL_UNITARIO, TBL_PDV_ITENS.VL_TOTAL, TBL_PDV_ITENS.VL_DESCONTO_ITEM,", If(X_Arredonda_Preco_Unitario, "rounD(TBL_PDV_ITENS.VL_UNITARIO,2)", "TBL_PDV_ITENS.VL_UNITARIO"))).
                AppendLine("	   TBL_PDV_ITENS.VL_DESCONTO_RATEADO, TBL_PDV_ITENS.VL_ACRESCIMO_ITEM, TBL_PDV_ITENS.VL_ACRESCIMO_RATEADO,").
                AppendLine("	   CASE WHEN X_CANCELADO = 1 THEN 'SIM' ELSE 'NÃO' END AS X_CANCELADO, ").
                AppendLine("	   X_PROMOCAO ").
                AppendLine("FROM TBL_PDV_ITENS ").
                AppendLine("INNER JOIN TBL_MATERIAIS ").
                AppendLine("	ON TBL_PDV_ITENS.CD_MATERIAL = TBL_MATERIAIS.CD_MATERIAL ").
                AppendLine(String.Format("WHERE {0}", X_Condicao)).
                AppendLine("ORDER BY TBL_PDV_ITENS.CD_ITEM").
                ToString()

            st_Status.Text = "Aguarde... Pesquisando Dados Itens do Cupom."

            Dim listLista = TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of ProdutoGrid)(X_Comando_SQL).ToList()

            Dim listLista2 As New BindingList(Of ProdutoGrid)(listLista)

            Dim myBindingSource As New BindingSource

            myBindingSource.DataSource = listLista2

            ' Refres or bind your DataGridView with the new BindingSource that points to our data
            myBindingSource.MoveLast()
            dgv_Produtos.DataSource = myBindingSource

            st_Status.Text = "Aguarde... Pesquisando Dados Itens do Cupom. 13"

            If dgv_Produtos.RowCount > 0 Then

                For i = 0 To dgv_Produtos.RowCount - 1

                    ' Coloring order matters. A cancelled row gets MistyRose and skips every other
                    ' test. Otherwise a discount gives LightCyan, or else a surcharge gives
                    ' LightYellow. A promotion is checked last and overrides either color, so a
                    ' row with a 0.50 discount and X_PROMOCAO set ends up LightGreen.
                    If dgv_Produtos.Rows(i).Cells("X_CANCELADO").Value = "SIM" Then

                        dgv_Produtos.Rows(i).DefaultCellStyle.BackColor = Color.MistyRose

                    Else

                        If CType(dgv_Produtos.Rows(i).Cells("VL_DESCONTO_ITEM").Value, Double) > 0 Then

                            dgv_Produtos.Rows(i).DefaultCellStyle.BackColor = Color.LightCyan

                        ElseIf CType(dgv_Produtos.Rows(i).Cells("VL_ACRESCIMO_ITEM").Value, Double) > 0 Then

                            dgv_Produtos.Rows(i).DefaultCellStyle.BackColor = Color.LightYellow

                        End If

                        If CType(dgv_Produtos.Rows(i).Cells("X_PROMOCAO").Value, Boolean) Then

                            dgv_Produtos.Rows(i).DefaultCellStyle.BackColor = Color.LightGreen

                        End If

                    End If

                Next

            End If

            ' Reached only when the query, the binding and the coloring loop all succeeded, and
            ' only after them.
            Atualiza_SubTotal()

            ' DoEvents processes pending window messages, so the grid and status bar repaint
            ' before the method continues.
            Application.DoEvents()

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & _
                        vbNewLine & _
                        "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the form is not in query-only mode, Variaveis.Nr_Fabricacao is filled
    ''' in and st_UF reads "SC". In that case the legal warning is shown before returning.
    ''' </summary>
    Private Function Get_ECF_Conectada() As Boolean

        ' Assigning the function name first makes an exception caught below still return False.
        Get_ECF_Conectada = False

        Try

            If Me.X_Somente_Consulta Then

                Return False

            End If

            ' Both conditions are needed: a blank manufacturing number, or any other state in
            ' st_UF, returns False without a warning.
            If Not String.IsNullOrWhiteSpace(Variaveis.Nr_Fabricacao) AndAlso _
             st_UF.Text = "SC" Then

                RetornarAvisoLegislacaoPAF()

                Return True

            End If

            Return False

        Catch ex As Exception

            Trata_Erros(ex.Message & _
                        vbNewLine & _
                        "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Function

    Private Sub RetornarAvisoLegislacaoPAF()

        Dim sb As New StringBuilder(25)

        sb.AppendLine(String.Format("CONFORME LEGISLAÇÃO DO PAF-ECF, REQUISITO V:{0}", Environment.NewLine))
        sb.AppendLine("O registro de PV só poderá ocorrer se na máquina que")
        sb.AppendLine("se pretende registrar a PV não esteja conectado um ECF,")
        sb.AppendLine("caso contrário deve ser feito CF ao invés da PV!")

        MsgBox(sb.ToString(), MsgBoxStyle.Exclamation, My.Application.Info.Title)

    End Sub

    ''' <summary>
    ''' Returns False when an exception is caught, and also on the FiscNet and Pririro early exits.
    ''' On those paths no message is shown and lbl_Produto keeps its "Aguarde..." text.
    ''' </summary>
    Private Function Get_Cupom_Aberto(Optional ByVal X_Exibir_Mensagem As Boolean = True) As Boolean

        ' Each model branch below can only set this flag to True. It starts False, so a model with
        ' no matching Case reports no open coupon.
        Dim X_Cupom_Aberto As Boolean = False

        Try

            ' The three electronic document models keep the open-coupon state in the application
            ' rather than on a device, so they get a different waiting text.
            lbl_Produto.Text = If(Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe),
                                  "Aguarde... Verificando Cupom Aberto.",
                                  "Aguarde... Verificando Estado Da Impressora.")

            Select Case Variaveis.Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro

                    Try

                        ' Errors from this check are handled inside this branch, and execution
                        ' continues with X_Cupom_Aberto still False.
                        If Variaveis.ImpressoraECF.VerificarEstado().CupomFiscalAberto Then

                            X_Cupom_Aberto = True

                        End If

                    Catch ex As Exception

                        Trata_Erros(ex.Message & _
                                    vbNewLine & _
                                    "Natureza do Evento: " & _
                                    System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

                    End Try

                Case ModeloImpressora.Daruma 'Daruma

                    Dim X_St1 As Integer

                    Dim Status As String = String.Empty

                    ' Two spaces reserve a buffer for the native call to fill with the status
                    ' code.
                    Status = Space(2)

                    Variaveis.iRetorno = rCFVerificarStatus_ECF_Daruma(Status, X_St1)

                    If Not Variaveis.iRetorno = 1 Then

                        DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    End If

                    ' Val turns the returned text into a number, and the assignment turns it back
                    ' into a string. "01" becomes "1" and counts as open. A buffer left as two
                    ' spaces gives Val 0, becomes "0" and counts as not open.
                    Status = Val(Status)

                    If Not Status = "0" Then 'Finalizando

                        X_Cupom_Aberto = True

                    End If

                    Status = Nothing

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'URANO

                    Dim Erro_cupom_aberto As String = String.Empty

                    ' When the indicator read fails, Exit Function returns False immediately and
                    ' skips the message block below.
                    If FiscNet_Obtem_Retornos(Erro_cupom_aberto, "Fechando Sistema", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) Then

                        If Erro_cupom_aberto = "1" Then

                            X_Cupom_Aberto = True

                        End If

                    Else

                        Exit Function

                    End If

                    Erro_cupom_aberto = Nothing

                Case ModeloImpressora.Epson 'EPSON

                    Dim Status_Cupom As String = String.Empty

                    ' A 56-character buffer is reserved for the coupon state. Only its first two
                    ' characters are tested below.
                    Status_Cupom = Space(56)

                    Variaveis.iRetorno = EPSON_Obter_Estado_Cupom(Status_Cupom)

                    If Not Variaveis.iRetorno = 0 Then

                        Epson_Verifica_iRetorno_Impressora("Fechando Sistema - EPSON_Obter_Estado_Cupom")

                    End If

                    ' The coupon counts as open only when the state starts with "01". Any other
                    ' prefix, including an untouched blank buffer, leaves it closed.
                    If Mid(Status_Cupom, 1, 2) = "01" Then

                        X_Cupom_Aberto = True

                    End If

                    Status_Cupom = Nothing

                Case ModeloImpressora.ElginX5 'ELGIN

                    Variaveis.iRetorno = Elgin_VerificaEstadoImpressoraMFD(Variaveis.iAck, Variaveis.iSt1, Variaveis.iSt2, Variaveis.iSt3)

                    ' A failed status call whose check helper returns False is counted as an open
                    ' coupon. The iSt1 test below can also set it, independently of this result.
                    If Not Variaveis.iRetorno = 1 Then

                        If Not Elgin_Verifica_iRetorno_Impressora("Fechando Sistema - Elgin_VerificaEstadoImpressoraMFD") Then

                            X_Cupom_Aberto = True

                        End If

                    End If

                    ' An iSt1 value of 2 marks the coupon as open whatever the return code was.
                    ' The same rule is used in the Sweda branch.
                    If Variaveis.iSt1 = 2 Then

                        X_Cupom_Aberto = True

                    End If

                Case ModeloImpressora.Sweda 'SWEDA

                    Variaveis.iRetorno = ECF_VerificaEstadoImpressoraMFD(Variaveis.iAck, Variaveis.iSt1, Variaveis.iSt2, Variaveis.iSt3)

                    If Not Variaveis.iRetorno = 1 Then

                        If Not Sweda_Verifica_iRetorno_Impressora("Fechando Sistema - ECF_VerificaEstadoImpressoraMFD") Then

                            X_Cupom_Aberto = True

                        End If

                    End If

                    If Variaveis.iSt1 = 2 Then

                        X_Cupom_Aberto = True

                    End If

                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe

                    ' These models depend only on the flag kept in Variaveis; no device is
                    ' queried.
                    If Variaveis.X_Cupom_Aberto_NFCE_SAT Then

                        X_Cupom_Aberto = True

                    End If

                Case ModeloImpressora.PririroUsb 'BEMA

                    Dim Status As Integer

                    Variaveis.iRetorno = Pririro_FI_FlagsFiscais(Status)

                    If Not Pririro_Verifica_iRetorno_Impressora("Desconto Item - Pririro_FI_FlagsFiscais", True) Then

                        Exit Function

                    Else

                        ' Any of the four listed flag values counts as open. All other values,
                        ' including 0, count as closed.
                        If Status = 1 _
                            Or Status = 33 _
                            Or Status = 37 _
                            Or Status = 39 _
                            Then

                            X_Cupom_Aberto = True

                        End If

                    End If

            End Select

            ' When the caller is frm_Informar_NF_Emitida_Manualmente, no message is shown and
            ' lbl_Produto keeps its "Aguarde..." text.
            If Variaveis.frm_Chamou <> "frm_Informar_NF_Emitida_Manualmente" Then

                ' When a message is shown for an open coupon, lbl_Produto is not reset, so the
                ' "Aguarde..." text stays. In every other case here the label is set to "Pronto.".
                If X_Exibir_Mensagem Then

                    If X_Cupom_Aberto Then

                        MsgBox("CUPOM FISCAL ABERTO! FINALIZE OU CANCELE O CUPOM FISCAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    Else

                        lbl_Produto.Text = "Pronto."

                    End If

                Else

                    lbl_Produto.Text = "Pronto."

                End If

            End If

            Return X_Cupom_Aberto

        Catch ex As Exception

            Trata_Erros(ex.Message & _
                        vbNewLine & _
                        "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Function

    ''' <summary>
    ''' A numeric payment code decides through the X_ABRE_GAVETA_PDV column of that payment method,
    ''' and the user permission is not checked. With no code or a non-numeric one, including the
    ''' default "", only X_Permissao_Abrir_Gaveta decides. For example, Abrir_Gaveta("3") reads the
    ''' flag for CD_FORMA_PAGAMENTO = 3.
    ''' </summary>
    Private Sub Abrir_Gaveta(Optional ByVal Cod_Forma_Pagto As String = "")

        Try

            st_Status.Text = "Aguarde... Verificando Estado Da Gaveta."

            Dim X_Abre_Gaveta As Boolean = True

            ' The code is placed into the filter as it stands, so only numeric text reaches the
            ' lookup, and CBool then converts the column value.
            If IsNumeric(Cod_Forma_Pagto) Then

                X_Abre_Gaveta = CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, _
                            "X_ABRE_GAVETA_PDV", _
                            "TBL_FINANCEIRO_FORMAS_PAGAMENTO", _
                            "CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagto, "", "", False))

            ElseIf Not X_Permissao_Abrir_Gaveta Then
                ' Setting the flag to False here skips the device call and makes the final status
                ' read "Não é possível abrir a Gaveta.".
                X_Abre_Gaveta = False

                MsgBox("USUÁRIO SEM PERMISSÃO PARA ABRIR A GAVETA!", _
                       MsgBoxStyle.Exclamation, _
                       My.Application.Info.Title)
            End If

            If X_Abre_Gaveta Then

                st_Status.Text = "Aguarde... Abrindo Gaveta."

                Select Case Variaveis.Codigo_Modelo_Impressora

                    Case ModeloImpressora.Pririro 'Mivorio

                        Variaveis.ImpressoraECF.AbrirGavetaDinheiro()

                    Case ModeloImpressora.Daruma

                        Variaveis.iRetorno = eAbrirGaveta_ECF_Daruma()

                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                        FiscNet_Limpa_Parametros()

                        DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AbreGaveta")

                        ' When the check fails, Exit Sub leaves st_Status on "Aguarde... Abrindo
                        ' Gaveta." and skips the final status update.
                        If Not FiscNet_Verifica_iRetorno_Impressora("Abre Gaveta - DLLG2_ExecutaComando: AbreGaveta", False) Then

                            Exit Sub

                        End If

                    Case ModeloImpressora.Epson

                        Variaveis.iRetorno = EPSON_Impressora_Abrir_Gaveta()

                        If Not Variaveis.iRetorno = 0 Then

                            Epson_Verifica_iRetorno_Impressora("Abre Gaveta - EPSON_Impressora_Abrir_Gaveta")

                        End If

                    Case ModeloImpressora.ElginX5

                        Variaveis.iRetorno = Elgin_AcionaGaveta()

                        If Not Variaveis.iRetorno = 1 Then

                            Elgin_Verifica_iRetorno_Impressora("Abre Gaveta - Elgin_AcionaGaveta")

                        End If

                    Case ModeloImpressora.Sweda

                        Variaveis.iRetorno = ECF_AcionaGaveta()

                        If Not Variaveis.iRetorno = 1 Then

                            Sweda_Verifica_iRetorno_Impressora("Abre Gaveta - Daruma_FI_AcionaGaveta")

                        End If

                    Case ModeloImpressora.Nfce

                        ' For model 9 a drawer command is sent only when the brand is PRIRIRO.
                        If Variaveis.Ds_Marca_ECF <> "PRIRIRO" Then
                            Exit Select
                        End If

                        Dim bemaNaoFiscal As New PririroNaoFiscal()

                        ' Only in this branch is the flag replaced by the device result, so the
                        ' final status reflects whether the drawer actually opened. In the other
                        ' branches the status depends only on the permission decision made above.
                        X_Abre_Gaveta = bemaNaoFiscal.AbrirGaveta()

                    Case ModeloImpressora.PririroUsb

                        Variaveis.iRetorno = Pririro_FI_AcionaGaveta()

                        If Variaveis.iRetorno <> 1 Then

                            Pririro_Verifica_iRetorno_Impressora("Pririro_FI_AcionaGaveta", False)

                        End If

                End Select

            End If

            ' IIf evaluates both texts and returns an Object, which is then assigned to the Text
            ' property as a string.
            st_Status.Text = IIf(X_Abre_Gaveta, _
                                 "Gaveta Aberta.", _
                                 "Não é possível abrir a Gaveta.")

        Catch ex As Exception

            Trata_Erros(ex.Message & _
                        vbNewLine & _
                        "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub Controla_Fechamento(ByVal X_Fechar_Venda As Boolean)

        Try

        Catch ex As Exception

            Trata_Erros(ex.Message & _
                        vbNewLine & _
                        "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Reads the serial settings for the models that need them from OutrasConfig.xml in the
    ''' application folder into Variaveis.Nr_Bits and Variaveis.Nr_Porta. The method has no Try, so
    ''' a malformed file or a missing child node raises to the caller.
    ''' </summary>
    Private Sub Get_Configuracoes_Impressora()

        'Verifica Arquivo de Configurações Gerais
        If Not File.Exists(My.Application.Info.DirectoryPath + "\OutrasConfig.xml") Then

            MsgBox("O Arquivo [OutrasConfig.xml] Não Existe! Verifique Suas Configurações." & _
                   "A APLICAÇÃO SERÁ ENCERRADA.",
                   MsgBoxStyle.Critical, _
                   My.Application.Info.Title)
            ' The existence check applies to every model. When the file is missing, the method
            ' shows the message and returns without reading any setting.
            Exit Sub

        End If

        ' Models other than the three listed skip loading the XML entirely, so Nr_Bits and
        ' Nr_Porta keep their previous values.
        Select Case Variaveis.Codigo_Modelo_Impressora

            Case ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginFitPadraoFiscnet 'URANO, EPSON e BEMA

                'Carrega o Arquivo
                Dim docOutrasConfig As New System.Xml.XmlDocument

                docOutrasConfig.Load(My.Application.Info.DirectoryPath + "\OutrasConfig.xml")

                Dim xndList As System.Xml.XmlNode

                Select Case Variaveis.Codigo_Modelo_Impressora

                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                        ' SelectSingleNode returns Nothing when the node is absent, and the If
                        ' below then skips the assignment.
                        xndList = docOutrasConfig.SelectSingleNode("//fiscnet")

                    Case ModeloImpressora.Epson

                        xndList = docOutrasConfig.SelectSingleNode("//epson")

                End Select

                Dim i As Integer

                If Not xndList Is Nothing Then

                    For i = 0 To xndList.ChildNodes.Count - 1

                        ' The first child must hold an integer and the second the port, so the
                        ' node needs at least two children. For example, children with 8 and COM1
                        ' set Nr_Bits to 8 and Nr_Porta to "COM1".
                        Variaveis.Nr_Bits = CInt(xndList.ChildNodes.Item(0).InnerText.ToString)
                        Variaveis.Nr_Porta = xndList.ChildNodes.Item(1).InnerText.ToString

                    Next

                End If

                xndList = Nothing

        End Select

    End Sub


    ''' <summary>
    ''' Atualiza o status do faturamento do orçamento.
    ''' </summary>
    Private Sub AtualizarStatusOrcamento(ByVal CodigoOrcamento As Long, ByVal FormaFaturamento As FormaFaturamentoNfce)

        st_Status.Text = "Aguarde... Atualizando Status do Orcamento."

        ' Marks the budget as billed only when nothing of the other kind is left to invoice. A
        ' FormaFaturamento value that no Case matches leaves this False, and nothing is written.
        Dim totalizarStatus As Boolean = False

        Select Case FormaFaturamento

            Case FormaFaturamentoNfce.Produtos

                ' Billing products closes the budget only when it has no service rows. For
                ' example, budget 120 with 2 rows in TBL_ORCAMENTOS_SERVICOS returns a count of 2
                ' and stays open.
                totalizarStatus = retornarValorConsulta(Of Integer)(
                    String.Format("SELECT COUNT(CD_ORCAMENTO) FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = {0}", CodigoOrcamento), 0, False) = 0

            Case FormaFaturamentoNfce.ProdutosServicos

                ' Products and services billed together always close the budget.
                totalizarStatus = True

            Case FormaFaturamentoNfce.Servicos

                totalizarStatus = retornarValorConsulta(Of Integer)(
                    String.Format("SELECT COUNT(CD_ORCAMENTO) FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = {0}", CodigoOrcamento), 0, False) = 0

        End Select

        If totalizarStatus Then

            ' The situation code is written as well only when it is numeric and the configuration
            ' flag is on. Otherwise only CD_STATUS and CD_STATUS_PDV_STANDALONE change.
            If IsNumeric(Variaveis.Cod_Status_Situacao_Faturamento_Orcamento) AndAlso
                Variaveis.Atualiza_Situacao_Orcamento_Fluxograma Then

                TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query(
                    String.Format("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2, CD_STATUS_PDV_STANDALONE = -1, CD_STATUS_SITUACAO = {0} WHERE CD_ORCAMENTO = {1}", Variaveis.Cod_Status_Situacao_Faturamento_Orcamento, CodigoOrcamento))

            Else

                TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query(
                    String.Format("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_ORCAMENTO = {0}", CodigoOrcamento))

            End If

            ' GravarMD5 is called only when the row was updated, with the same CD_ORCAMENTO
            ' filter, on TBL_ORCAMENTOS.
            GravarMD5(String.Format("CD_ORCAMENTO = {0}", CodigoOrcamento), "TBL_ORCAMENTOS", "")

        End If

    End Sub

    ''' <summary>
    ''' Atualiza o status do faturamento da table de ordem de serviço
    ''' </summary>
    Private Sub AtualizarStatusOrdemServico(ByVal CodigoOrdemServico As Long, ByVal FormaFaturamento As FormaFaturamentoNfce)

        ' Applies the same rule as AtualizarStatusOrcamento to service orders. It counts
        ' TBL_ORDEM_SERVICO_SERVICOS or TBL_ORDEM_SERVICO_ITENS by CD_ORDEM, and it never writes a
        ' situation code.
        st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço."

        Dim totalizarStatus As Boolean = False

        ' For example, billing Servicos for an order that still has 1 row in
        ' TBL_ORDEM_SERVICO_ITENS gives a count of 1, so the order is not marked.
        Select Case FormaFaturamento

            Case FormaFaturamentoNfce.Produtos

                totalizarStatus = retornarValorConsulta(Of Integer)(
                    String.Format("SELECT COUNT(CD_ORDEM) FROM DBO.TBL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = {0}", CodigoOrdemServico), 0, False) = 0

            Case FormaFaturamentoNfce.ProdutosServicos

                totalizarStatus = True

            Case FormaFaturamentoNfce.Servicos

                totalizarStatus = retornarValorConsulta(Of Integer)(
                    String.Format("SELECT COUNT(CD_ORDEM) FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = {0}", CodigoOrdemServico), 0, False) = 0

        End Select

        If totalizarStatus Then

            ' CD_STATUS becomes 2 and CD_STATUS_PDV_STANDALONE becomes -1, the same values
            ' AtualizarStatusOrcamento writes, and GravarMD5 then runs with the matching CD_ORDEM
            ' filter.
            TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query(
                String.Format("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_ORDEM = {0}", CodigoOrdemServico))

            GravarMD5(String.Format("CD_ORDEM = {0}", CodigoOrdemServico), "TBL_ORDEM_SERVICO", "")

        End If

    End Sub

#End Region

End Class
