' Turns the current pre-sale's service lines into a service invoice, and handles the price-table
' code box on the same form. Gera_Nota_Venda_Servicos runs the invoice flow. It reads the
' temporary import rows of the logged-in user, writes one header row to TBL_NOTAS_FATURAMENTO, and
' uses that header's new key for every service item, tax recalculation and observation update that
' follows. It reads and writes shared state in CnBanco, Codigo_Usuario, Codigo_Empresa,
' Codigo_Filial, Ds_UF_Entidade and Codigo_Pesquisado, and the caller reads the result from
' Codigo_Pesquisado. The txt_Tabela_Preco handlers filter keystrokes, open the search on the
' lookup key and check the typed code against TBL_TABELA_PRECOS.
Imports Pririro.Fiscal
Imports ADODB
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class frm_Pre_Venda
    Inherits System.Windows.Forms.Form

#Region "Declara Variáveis"
#End Region

#Region "Funções"

    ''' <summary>
    ''' Normalizes a code typed in a text box into plain integer text for SQL. It trims the value,
    ''' parses it with integer style and invariant culture, then prints it back, so " 007 " gives
    ''' "7" and "+12" gives "12". Empty text, decimals such as "1.5" or values beyond Long throw an
    ''' exception. Because every call sits inside the header INSERT string, that exception stops the
    ''' insert and the caller's Catch handles it.
    ''' </summary>
    Private Function Codigo_Campo(ByVal Valor As String) As String
        Return Long.Parse(Trim(Valor), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Returns True both when there is nothing to bill (Codigo_Pesquisado = 0) and after an invoice
    ''' is built (Codigo_Pesquisado = new key). It returns False on a non-numeric pre-sale code, a
    ''' missing NF-e series, or a service with no resolvable CME code. It also returns False on any
    ''' exception, because the Catch logs through Trata_Erros and the function then falls through
    ''' with its default False. The header must be inserted before any item, because every item row
    ''' and tax call needs its key.
    ''' </summary>
    Private Function Gera_Nota_Venda_Servicos() As Boolean
        Try

            '****************************************************************************************************************************************************************
            'GERAR NOTA DE SERVIÇOS
            '****************************************************************************************************************************************************************
            If Not IsNumeric(lbl_Cod.Text) Then Return False 'Pedido de Venda
            'ESTOQUE DE SERVIÇOS NÃO É CONTROLADO!
            Dim sSql As String = ""

            ' Status text plus DoEvents lets the main window repaint while the long synchronous
            ' database work runs. The same pattern repeats before each later stage.
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existem Serviço a Importar."
            Application.DoEvents()

            'Existem Serviços a Importar?
            If Funcoes.Busca_Count("TMP_IMPORTAR_LANCAMENTOS", "X_SERVICO = 1 AND CD_USUARIO = " & Codigo_Usuario) <= 0 Then
                ' Zero tells the caller that no service invoice was created, while True still lets
                ' the overall sale flow continue.
                Codigo_Pesquisado = 0
                Return True
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Série NF-e."
            Application.DoEvents()

            ' The default series comes from the billing configuration of the current company and
            ' branch. Any non-numeric result stops the method before anything is inserted or
            ' deleted.
            Dim CdSerieNF As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SERIE_PADRAO_NF",
                                                                     "TBL_NOTAS_FATURAMENTO_CONFIGURACOES",
                                                                     "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            ' At this point nothing has been written yet, so returning False here leaves the
            ' temporary table untouched.
            If Not IsNumeric(CdSerieNF) Then
                MsgBox("Nota Fiscal de Serviço não pode ser Gerada!" & vbCrLf &
                       "Não Existe Nenhuma Série para NF-e Cadastrado. Verifique as Configurações de Faturamento." & vbCrLf &
                       "[Menu / Faturamento / Configurações]", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Return False
            End If

            ' These locals are declared as String but initialized with 0, which Visual Basic
            ' implicitly converts to "0". Only the three rates are changed later.
            Dim CD_EMPRESA As String = 0
            Dim CD_FILIAL As String = 0
            Dim AL_FRETE As String = 0
            Dim AL_IPI As String = 0
            Dim AL_ICMS As String = 0
            Dim CD_PRODUTO As String = 0
            Dim CD_MATERIAL As String = 0
            Dim NR_QUANTIDADE As String = 0

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            ' Non-service rows of this user are deleted first. That way the observation import,
            ' the renumbering and the item loop below work on the remaining rows, and other users'
            ' rows are left alone.
            CnBanco.Execute("DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE X_SERVICO = 0 AND CD_USUARIO = " & Codigo_Usuario)

            '****************************************************************************************************************************************************************
            'OBSERVAÇÕES DO PRODUTO
            '****************************************************************************************************************************************************************
            Procedures.Verifica_Importa_Obs_Item(Me, 1) 'Nota Fiscal de Serviço

            '****************************************************************************************************************************************************************
            'AJUSTA O LOTE E A SEQUENCIA DOS ITENS DA TABELA TEMPORÁRIA
            '****************************************************************************************************************************************************************
            Call Ajusta_NrItens()

            '****************************************************************************************************************************************************************
            'GERANDO DADOS ITENS DE SERVIÇOS
            '****************************************************************************************************************************************************************
            Dim DsUF_Empresa As String = frm_Principal.st_UF.Text
            ' These are shared across loop iterations and are reassigned for every service row.
            ' The value a row gets is the one passed to the item INSERT and to the tax procedure.
            Dim CdCfop As String = ""
            Dim DsCfop As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Nota Fiscal."
            Application.DoEvents()

            ' The configured value is assigned straight to an Integer. If it cannot be converted,
            ' the implicit conversion throws and the Catch ends the method with False before the
            ' header is written.
            Dim CDIndPres As Integer = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_IND_PRES",
                                                                  "TBL_NOTAS_FATURAMENTO_CONFIGURACOES",
                                                                  "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            ' Values follow the column list by position. CD_FRETE is the literal 0, and both user
            ' columns get the current user. DT_EMISSAO is GETDATE in style 112 (yyyymmdd, 8
            ' characters, so the 10-character substring keeps it whole). DS_OBS is the typed
            ' observation with quotes doubled plus the pre-sale number: "Entrega d'manhã" with
            ' code 154 becomes 'Entrega d''manhã - Pre Venda Nr. 154'.
            CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO " &
                            "(    CD_EMPRESA" &
                            ",             CD_FILIAL" &
                            ",             CD_CLIENTE" &
                            ",               CD_ORIGEM_DADOS" &
                            ", CD_STATUS" &
                            ",    CD_PRE_VENDA" &
                            ",            CD_CARTEIRA" &
                            ",                  CD_FORMA_PAGAMENTO" &
                            ",          CD_FRETE" &
                            ",  CD_VENDEDOR" &
                            ",                  CD_USUARIO" &
                            ",             CD_USUARIOAT" &
                            ",           CD_SERIE_NF" &
                            ",      DT_EMISSAO" &
                            ",                                         DT_CADASTRO" &
                            ", DT_ATUALIZACAO" &
                            ", DS_OBS" &
                            ", NR_IND_PRES)" &
                            "VALUES                                (" & Codigo_Empresa & ", " & Codigo_Filial & ", " & Codigo_Campo(txt_Cliente.Text) & ",  19" &
                            ",              1" &
                            ",        " & lbl_Cod.Text & ", " & Codigo_Campo(txt_Carteira.Text) & ", " & Codigo_Campo(txt_FrPagto.Text) & ", " & 0 & ", " & Codigo_Campo(txt_Vendedor.Text) & ", " & Codigo_Usuario & ", " &
                            Codigo_Usuario & ", " & CdSerieNF & ", " &
                            "SUBSTRING(CONVERT(VARCHAR, GETDATE(), 112), 1, 10)" &
                            ", GETDATE()" & "" &
                            ",   GETDATE()" & ", '" & Replace(txt_OBS.Text, "'", "''") & " - Pre Venda Nr. " & lbl_Cod.Text & "'" & ", " & CDIndPres & ")")

            ' The header's key, read right after the insert. It is used as CD_LANCAMENTO for every
            ' item, for the tax procedure, for the DS_OBS update and as the value returned through
            ' Codigo_Pesquisado.
            Dim CdLancFaturamento As String = Funcoes.Busca_Identity("TBL_NOTAS_FATURAMENTO")

            ' Called here for the freshly inserted header and again after DS_OBS is extended
            ' below, so the last call runs on the final header row.
            Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", CdLancFaturamento), "TBL_NOTAS_FATURAMENTO", "")

            Dim Agrupador As String = ""
            ' When the key is not numeric, the item block is skipped and execution goes straight
            ' to setting Codigo_Pesquisado and returning True.
            If IsNumeric(CdLancFaturamento) Then

                ' rsItens drives the loop over the temporary rows. rs is a helper that is reopened
                ' for each material lookup. Client-side cursors make RecordCount usable for the
                ' empty check below.
                Dim rsItens As New ADODB.Recordset
                Dim rs As New ADODB.Recordset
                rs.ActiveConnection = CnBanco
                rs.CursorLocation = CursorLocationEnum.adUseClient
                With rsItens
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The ordering by CD_IMPORTACAO keeps rows of the same import next to each
                    ' other. The Agrupador check further down depends on that, so the observation
                    ' text is appended once per import code rather than once per row.
                    sSql = "SELECT CD_LANCAMENTO, CD_ITEM, CD_IMPORTACAO, CD_TIPO_DOCUMENTO, DS_MATERIAL, CD_MATERIAL, X_SERVICO" &
                            " FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_IMPORTACAO, CD_ITEM"

                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsItens, sSql)
                    sSql = String.Empty

                    If .RecordCount > 0 Then

                        ' The invoice item number is counted separately from the temporary
                        ' CD_ITEM. It starts at 1 and grows only on service rows, so temporary
                        ' items 1, 2, 3 with item 2 not a service become invoice items 1 and 2.
                        Dim CD_ITEM As Integer = 1

                        .MoveFirst()

                        Do While Not .EOF

                            If rsItens.Fields("X_SERVICO").Value = True Then

                                ' The CME code and description already stored on the temporary row
                                ' are tried first. The row is matched by material, import, item
                                ' and user.
                                CdCfop = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_CME",
                                                                    "TMP_IMPORTAR_LANCAMENTOS",
                                                                    "CD_MATERIAL = " & rsItens.Fields("CD_MATERIAL").Value &
                                                                    " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value &
                                                                    " AND CD_ITEM = " & rsItens.Fields("CD_ITEM").Value &
                                                                    " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)

                                DsCfop = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_CME",
                                                                    "TMP_IMPORTAR_LANCAMENTOS",
                                                                    "CD_MATERIAL = " & rsItens.Fields("CD_MATERIAL").Value &
                                                                    " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value &
                                                                    " AND CD_ITEM = " & rsItens.Fields("CD_ITEM").Value &
                                                                    " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)

                                ' Fallback when the temporary row has no numeric code: the code
                                ' and description come from the material register instead. rs is
                                ' closed first if a previous iteration left it open.
                                If Not IsNumeric(CdCfop) Then

                                    With rs
                                        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                                        sSql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF" &
                                                ", DS_CME_FUF" &
                                                " FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & rsItens.Fields("CD_MATERIAL").Value & ")"
                                        Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, sSql)
                                        sSql = String.Empty

                                        ' The entity's UF is compared with the company UF taken
                                        ' from the main window status bar. If they are equal, the
                                        ' same-state pair (DUF columns) is used; otherwise the
                                        ' other-state pair (FUF columns) is used. For example,
                                        ' company SP and client SP read CD_CME_DUF, while client
                                        ' RJ reads CD_CME_FUF. A NULL column becomes an empty
                                        ' string.
                                        If Ds_UF_Entidade = DsUF_Empresa Then 'MESMA UF DA EMPRESA
                                            If Not IsDBNull(.Fields("CD_CME_DUF").Value) Then
                                                CdCfop = .Fields("CD_CME_DUF").Value
                                            Else
                                                CdCfop = ""
                                            End If
                                            If Not IsDBNull(.Fields("DS_CME_DUF").Value) Then
                                                DsCfop = .Fields("DS_CME_DUF").Value
                                            Else
                                                DsCfop = ""
                                            End If
                                        Else 'DIFERENTE UF DA EMPRESA
                                            If Not IsDBNull(.Fields("CD_CME_FUF").Value) Then
                                                CdCfop = .Fields("CD_CME_FUF").Value
                                            Else
                                                CdCfop = ""
                                            End If
                                            If Not IsDBNull(.Fields("DS_CME_FUF").Value) Then
                                                DsCfop = .Fields("DS_CME_FUF").Value
                                            Else
                                                DsCfop = ""
                                            End If
                                        End If
                                        ' Closed every time, so the next service row can reopen
                                        ' the same recordset object.
                                        .Close()
                                    End With

                                End If

                                'MOSTRAR MENSAGEM QUANDO CONFIGURAÇÃO DO SERVIÇO ESTIVER COM PROBLEMAS [Natureza do Estoque]!
                                If Not IsNumeric(CdCfop) Then
                                    ' The message names the service from DS_MATERIAL of the
                                    ' current row. Returning here leaves the header already
                                    ' inserted and any earlier items and tax updates in the
                                    ' database.
                                    MsgBox("Natureza do Estoque do Serviço: " & .Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Serviços!" & vbCrLf & "Favor Verificar Configurações.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                    .Close()
                                    rsItens = Nothing
                                    Return False
                                End If
                            End If

                            ' Whatever the import code, this block ends with freight, ICMS and IPI
                            ' set to "0,00". Those are the values the item insert writes below.
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then

                                Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_ICMS",
                                                   "TMP_IMPORTAR_LANCAMENTOS",
                                                   "CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value &
                                                   " AND CD_ITEM = " & rsItens.Fields("CD_ITEM").Value &
                                                   " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)

                                Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "Al_ICMS_SUBST",
                                                   "TMP_IMPORTAR_LANCAMENTOS",
                                                   "CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value &
                                                  " AND CD_ITEM = " & rsItens.Fields("CD_ITEM").Value &
                                                   " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)

                                Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "AL_MARGEM_SUBST",
                                                           "TMP_IMPORTAR_LANCAMENTOS",
                                                           "CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value &
                                                           " AND CD_ITEM = " & rsItens.Fields("CD_ITEM").Value &
                                                           " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)

                                'FRETE
                                AL_FRETE = "0,00"
                                'ICMS
                                AL_ICMS = "0,00"
                                'IPI
                                AL_IPI = "0,00"
                            Else
                                'FRETE
                                AL_FRETE = "0,00"
                                'ICMS
                                AL_ICMS = "0,00"
                                'IPI
                                AL_IPI = "0,00"
                            End If 'IMPORTACAO ['IF IsNumeric(.Fields("CD_IMPORTACAO").Value) Then']

                            '****************************************************************************************************************************************************************
                            'GRAVAR ITENS DE SERVIÇOS
                            '****************************************************************************************************************************************************************
                            If rsItens.Fields("X_SERVICO").Value = True Then

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                                Application.DoEvents()

                                ' Copies quantity, prices, ISS rate, description, unit and
                                ' observation from the temporary row matched by user and temporary
                                ' CD_ITEM. It stores the invoice item number from the counter.
                                ' VL_TOTAL fills both VL_TOTAL and VL_BASE_ISS. By position, the
                                ' ICMS, freight and IPI values land in AL_IRRF, AL_INSS and
                                ' AL_CSLL. CDbl plus Replace turns a decimal comma into a dot, so
                                ' 1,5 would be sent as 1.5.
                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " &
                                                "(CD_LANCAMENTO" &
                                                ",          CD_ITEM" &
                                                ",                 CD_VENDEDOR" &
                                                ",              CD_SERVICO" &
                                                ",      CD_USUARIO" &
                                                ",             CD_USUARIOAT" &
                                                ",           CD_CME" &
                                                ",           DS_CME" &
                                                ",      NR_QUANTIDADE" &
                                                ", VL_UNITARIO" &
                                                ", VL_TOTAL" &
                                                ", VL_BASE_ISS" &
                                                ", AL_ISS" &
                                                ",     AL_IRRF" &
                                                ",                                        AL_INSS" &
                                                ",                                        AL_CSLL" &
                                                ",                                    DS_SERVICO" &
                                                ",  DS_UNIDADE" &
                                                ", DS_INFO_ADICIONAL_NFE" &
                                                ", DT_ATUALIZACAO" &
                                                ")" &
                                                "SELECT" &
                                                "                                      " & CdLancFaturamento &
                                                ", " & CD_ITEM &
                                                ", " & Codigo_Campo(txt_Vendedor.Text) &
                                                ", CD_MATERIAL" &
                                                ", " & Codigo_Usuario &
                                                ", " & Codigo_Usuario &
                                                ", " & CdCfop &
                                                ", '" & Replace(DsCfop, "'", "''") & "'" &
                                                ", NR_QUANTIDADE" &
                                                ", VL_UNITARIO, VL_TOTAL, VL_TOTAL" &
                                                ",    AL_ISS" &
                                                ", " & Replace(CDbl(AL_ICMS), ",", ".") &
                                                ", " & Replace(CDbl(AL_FRETE), ",", ".") &
                                                ", " & Replace(CDbl(AL_IPI), ",", ".") &
                                                ", DS_MATERIAL, DS_UNIDADE, DS_OBS" &
                                                ",                GETDATE() FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario &
                                                " AND CD_ITEM = " & rsItens.Fields("CD_ITEM").Value & "")

                                '****************************************************************************************************************************************************************
                                'GRAVA LEI DA TRANSPARÊNCIA NOS SERVIÇOS
                                '****************************************************************************************************************************************************************
                                Call Lei_Transparencia_Servicos(Me, "", CdLancFaturamento, CD_ITEM)

                                ' The counter advances before the tax call, so (CD_ITEM - 1) is
                                ' the item just inserted. For the first service, the item is
                                ' inserted as 1, the counter becomes 2, and the procedure receives
                                ' 1.
                                CD_ITEM = CD_ITEM + 1
                                'ATUALIZANDO IMPOSTOS DA NOTA
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Impostos."
                                Application.DoEvents()
                                ' Recalculates taxes for this single item, using the invoice key,
                                ' the item number, the CME code chosen above and the material
                                ' code.
                                CnBanco.Execute("EXEC SP_CALCULA_IMPOSTOS_NOTAS_FATURAMENTO_SERVICOS " &
                                                CdLancFaturamento & ", " & (CD_ITEM - 1) & ", " & CdCfop & ", " &
                                                rsItens.Fields("CD_MATERIAL").Value)

                            End If
                            '****************************************************************************************************************************************************************
                            'FIM SERVIÇOS
                            '****************************************************************************************************************************************************************

                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then
                                ' Agrupador remembers the last import code handled. With sorted
                                ' import codes 5, 5, 7, the observation text is appended twice:
                                ' once for 5 and once for 7.
                                If Agrupador <> .Fields("CD_IMPORTACAO").Value.ToString() Then

                                    Agrupador = CStr(.Fields("CD_IMPORTACAO").Value)

                                    Dim MsgObs As String = ""

                                    ' The text is built from the captions shown for the wallet,
                                    ' payment method and seller, so it always contains the fixed
                                    ' labels.
                                    MsgObs &= "Carteira: " & lbl_Carteira.Text & " "
                                    MsgObs &= "Forma de Pagamento: " & lbl_FrPagto.Text & " "
                                    MsgObs &= "Vendedor: " & lbl_Vendedor.Text & " "

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                    Application.DoEvents()

                                    If Not Trim(MsgObs) = "" Then
                                        ' The text is appended to the existing DS_OBS with a
                                        ' surrounding space and doubled quotes, then the header's
                                        ' MD5 is written again.
                                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET " &
                                                        "DS_OBS = DS_OBS + ' " & Replace(MsgObs, "'", "''") & " ' " &
                                                        "WHERE CD_LANCAMENTO = " & CdLancFaturamento)

                                        Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", CdLancFaturamento),
                                                       "TBL_NOTAS_FATURAMENTO", "")
                                    End If
                                End If
                            End If

                            ' Yields to the UI once per temporary row, so the window keeps
                            ' responding during long imports.
                            Application.DoEvents()
                            .MoveNext()
                        Loop
                    End If

                    ' Reached only after the loop finishes normally. The early exit on a missing
                    ' CME code does its own close.
                    .Close()

                    rsItens = Nothing
                    rs = Nothing
                End With

            End If

            ' Hands the new invoice key to the caller.
            Codigo_Pesquisado = CdLancFaturamento
            Return True

        Catch ex As Exception
            ' Only logs the error. With no Return in the Catch, the function yields False.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Function

#End Region

#Region "txt_Tabela_Preco"


    ''' <summary>
    ''' Entering and leaving the box are handled as a pair, passing the same box and the same third
    ''' argument 1 to ComFocus and SemFocus.
    ''' </summary>
    Private Sub txt_Tabela_Preco_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Tabela_Preco.GotFocus
        Call ComFocus(txt_Tabela_Preco, "Código da Tabela de Preços.", 1)
    End Sub

    Private Sub txt_Tabela_Preco_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Tabela_Preco.LostFocus
        Call SemFocus(txt_Tabela_Preco, 1)
    End Sub

    ''' <summary>
    ''' The key configured in Cd_Campo_Pesq opens the same search as the button, by calling its
    ''' Click handler directly with the key event arguments.
    ''' </summary>
    Private Sub txt_Tabela_Preco_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Tabela_Preco.KeyDown
        Try

            If e.KeyCode = Cd_Campo_Pesq Then

                Call btn_Tabela_Preco_Click(sender, e)

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each typed character is swapped for the character code that Funcoes.Numeros returns for it.
    ''' </summary>
    Private Sub txt_Tabela_Preco_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tabela_Preco.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A numeric code must exist in TBL_TABELA_PRECOS; otherwise the error provider marks the box
    ''' and Cancel keeps the focus there. A found code shows its description and clears the error.
    ''' Non-numeric text, including empty, clears both the label and the error and lets the focus
    ''' move on.
    ''' </summary>
    Private Sub txt_Tabela_Preco_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Tabela_Preco.Validating

        Try

            ' Text equal to txt_DescCampo ends validation without a lookup or any change to the
            ' label or error.
            If txt_Tabela_Preco.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Tabela_Preco.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Dim sSql As String = ""

                    sSql = "SELECT DS_TABELA_PRECO" &
                           " FROM DBO.TBL_TABELA_PRECOS" &
                           " WHERE CD_TABELA_PRECO = " & txt_Tabela_Preco.Text
                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, sSql)
                    sSql = String.Empty

                    'SE O REGISTRO NÃO EXISTE...
                    If .RecordCount = 0 Then

                        ' Setting Cancel keeps the focus in the box until a valid code is typed or
                        ' the text is cleared.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "Nenhum Registro com este Código.")
                        e.Cancel = True

                    Else 'EXISTE O REGISTRO

                        ' The label shows the description of the matching price table.
                        lbl_Tabela_Preco.Text = .Fields("DS_TABELA_PRECO").Value

                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")

                    End If

                    'FECHAR CONEXÃO
                    .Close()
                    rs = Nothing
                End With

            Else

                ' Clearing the label keeps it from showing the description of a code that is no
                ' longer typed.
                lbl_Tabela_Preco.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub


#End Region

End Class
