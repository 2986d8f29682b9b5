' Fills the quote form's header fields with a customer's default data and handles the freight code
' and header discount fields. Get_Dados_Padrao_Cliente reads the customer row from SEL_CLIENTES
' and looks up the names of the seller, referring seller and carrier. It then runs the freight
' validation and overlays any numeric codes returned by Get_Configuracoes_Padrao_Entidade. Finally
' it passes payment form and portfolio through the authorization helpers and sets
' X_Usa_Desconto_Valor. The freight and discount Validating handlers exit early while the field
' text equals txt_DescCampo. The discount handler derives txt_VlDesconto from ed_VlProdutos,
' optionally leaving out promotional items, and opens frm_Autoriza_Credito when the percentage
' exceeds the payment form's maximum.
Imports System.ComponentModel
Imports Mivorio.Extensions
Imports System.Resources
Imports Mivorio.Empresarial.Utilitarios
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does nothing unless txt_Cliente holds a numeric code. Later sources win: numeric codes from
    ''' the configuration dataset overwrite values taken from the customer row, and the
    ''' authorization helpers' return values finally replace the payment form and portfolio labels.
    ''' An exception goes to Trata_Erros and leaves the fields filled up to the point of failure.
    ''' </summary>
    Private Sub Get_Dados_Padrao_Cliente()
        Try
            If Not IsNumeric(txt_Cliente.Text) Then
                Exit Sub
            End If

            ' DoEvents lets the status bar repaint before the blocking database call.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Dados Padrão."
            Application.DoEvents()

            'Pesquisa se Cliente existe
            Dim Rst As New ADODB.Recordset
            ' A client-side cursor makes RecordCount return the real row count, which the
            ' RecordCount > 0 checks below depend on.
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Sql As String = ""
            Dim Ds_Configuracoes_Padrao As System.Data.DataSet

            ' The customer code is concatenated straight into the WHERE clause, so the IsNumeric
            ' guard at the top is what keeps it a numeric literal.
            Sql = "SELECT " & _
                  "CD_VENDEDOR_INDICADOR, CD_FRETE, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, " & _
                  "CD_TIPO_ORCAMENTO, DS_TIPO_ORCAMENTO, DS_OBS_NF, DS_OBS, CD_TABELA_PRECO, CD_TRANSPORTADOR, CD_TRANSPORTADOR_REDESPACHO, CD_VENDEDOR, DS_OBS, DS_EMAIL " & _
                  "FROM DBO.SEL_CLIENTES WHERE CD_ENTIDADE  = " & txt_Cliente.Text

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Sql)
            Sql = String.Empty

            With Rst
                ' With no customer row no field is touched here, but the configuration dataset,
                ' authorization helpers, delivery address and discount flag below still run.
                If .RecordCount > 0 Then
                    ' Price table and invoice observation only overwrite on non-null values;
                    ' otherwise the previous text stays.
                    If Not IsDBNull(.Fields("CD_TABELA_PRECO").Value) Then txt_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
                    If Not IsDBNull(.Fields("DS_OBS_NF").Value) Then txt_OBS.Text = .Fields("DS_OBS_NF").Value
                    ' A numeric portfolio code also clears any error marker; otherwise the code is
                    ' blanked, while lbl_Carteira is set separately from DS_CARTEIRA further down.
                    If IsNumeric(.Fields("CD_CARTEIRA").Value) Then
                        txt_Carteira.Text = .Fields("CD_CARTEIRA").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                    Else
                        txt_Carteira.Text = ""
                    End If

                    If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) Then
                        txt_FrPagto.Text = .Fields("CD_FORMA_PAGAMENTO").Value

                        ' Calls the payment form's Validating handler directly so its lookup runs
                        ' as if the user had left the field; the new CancelEventArgs means any
                        ' cancellation it requests is ignored.
                        txt_FrPagto_Validating(New Object, New System.ComponentModel.CancelEventArgs())
                        Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                    Else
                        txt_FrPagto.Text = ""
                    End If
                    ' Quote type falls back to Cod_Tipo_Orcamento_Padrao with its description, and
                    ' is blanked when neither is numeric.
                    If IsNumeric(.Fields("CD_TIPO_ORCAMENTO").Value) Then
                        txt_Tipo_Orcamento.Text = .Fields("CD_TIPO_ORCAMENTO").Value
                        lbl_Tipo_Orcamento.Text = .Fields("DS_TIPO_ORCAMENTO").Value
                    Else
                        If IsNumeric(Cod_Tipo_Orcamento_Padrao) Then
                            txt_Tipo_Orcamento.Text = Cod_Tipo_Orcamento_Padrao
                            lbl_Tipo_Orcamento.Text = Ds_Tipo_Orcamento_Padrao
                        Else
                            txt_Tipo_Orcamento.Text = ""
                            lbl_Tipo_Orcamento.Text = ""
                        End If
                    End If
                    ' Seller comes from the customer row when numeric, otherwise whatever is
                    ' already typed stays; if that is still not numeric, Codigo_Usuario_Vendedor
                    ' is used when positive. Example: CD_VENDEDOR null, field empty,
                    ' Codigo_Usuario_Vendedor = 12 gives txt_Vendedor "12" and its name is looked
                    ' up.
                    If IsNumeric(.Fields("CD_VENDEDOR").Value) Then
                        txt_Vendedor.Text = .Fields("CD_VENDEDOR").Value
                    End If
                    If Not IsNumeric(txt_Vendedor.Text) Then
                        If Codigo_Usuario_Vendedor > 0 Then
                            txt_Vendedor.Text = Codigo_Usuario_Vendedor
                        End If
                    End If

                    ' When no TBL_ENTIDADES row matches, lbl_Vendedor keeps its old text, and the
                    ' non-numeric branch blanks only the code, not the label.
                    If IsNumeric(txt_Vendedor.Text) Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")

                        'Pesquisa se Vendedor existe
                        Dim Rst_Vendedor As New ADODB.Recordset
                        With Rst_Vendedor
                            .ActiveConnection = CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                        End With

                        'Busca os dados da tabela principal conforme o código 
                        Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor.Text

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Vendedor, Sql)
                        Sql = String.Empty

                        'Grava descrição da Tabela Principal no Label 
                        With Rst_Vendedor
                            If .RecordCount > 0 Then lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
                            .Close()
                        End With
                        Rst_Vendedor = Nothing
                    Else
                        txt_Vendedor.Text = ""
                    End If
                    ' Referring seller: its label is cleared when the code is not numeric or not
                    ' found, but in the non-numeric case the code box keeps its previous text.
                    If IsNumeric(.Fields("CD_VENDEDOR_INDICADOR").Value) Then
                        txt_Vendedor_Indicador_Venda.Text = .Fields("CD_VENDEDOR_INDICADOR").Value

                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "")

                        frm_Principal.st_Status.Text = "Aguarde... Buscando Vendedor Indicador."
                        Application.DoEvents()

                        'Pesquisa se Vendedor existe
                        Dim Rst_Vendedor As New ADODB.Recordset
                        With Rst_Vendedor
                            .ActiveConnection = CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                        End With

                        'Busca os dados da tabela principal conforme o código 
                        Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Vendedor_Indicador_Venda.Text & ")"

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Vendedor, Sql)
                        Sql = String.Empty

                        'Grava descrição da Tabela Principal no Label 
                        With Rst_Vendedor
                            If .RecordCount > 0 Then lbl_Vendedor_Indicador_Venda.Text = .Fields("DS_ENTIDADE").Value Else lbl_Vendedor_Indicador_Venda.Text = ""
                            .Close()
                        End With
                        Rst_Vendedor = Nothing
                    Else
                        lbl_Vendedor_Indicador_Venda.Text = ""
                    End If
                    If IsNumeric(.Fields("CD_TRANSPORTADOR").Value) Then
                        txt_Transportador.Text = .Fields("CD_TRANSPORTADOR").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
                    Else
                        txt_Transportador.Text = ""
                    End If
                    ' The redispatch carrier is kept only in the form-level
                    ' Cd_Transportador_Redespacho variable, as an empty string when absent.
                    If IsNumeric(.Fields("CD_TRANSPORTADOR_REDESPACHO").Value) Then
                        Cd_Transportador_Redespacho = .Fields("CD_TRANSPORTADOR_REDESPACHO").Value
                    Else
                        Cd_Transportador_Redespacho = String.Empty
                    End If
                    If Not IsDBNull(.Fields("DS_CARTEIRA").Value) Then
                        lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                    Else
                        lbl_Carteira.Text = ""
                    End If
                    If Not IsDBNull(.Fields("DS_FORMA_PAGAMENTO").Value) Then
                        lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                    Else
                        lbl_FrPagto.Text = ""
                    End If
                    If Not IsDBNull(.Fields("DS_EMAIL").Value) Then txt_Email.Text = .Fields("DS_EMAIL").Value
                    ' Freight falls back in order: customer CD_FRETE, then Cod_Frete_Padrao, then
                    ' the literal 1, so txt_Frete is never empty at this point.
                    If IsNumeric(.Fields("CD_FRETE").Value) Then
                        txt_Frete.Text = .Fields("CD_FRETE").Value
                    Else
                        If IsNumeric(Cod_Frete_Padrao) Then
                            txt_Frete.Text = Cod_Frete_Padrao
                        Else
                            txt_Frete.Text = 1
                        End If
                    End If
                    ' The customer observation appears as a modal message, so the remaining
                    ' lookups wait until the user closes it.
                    If Not IsDBNull(.Fields("DS_OBS").Value) Then
                        MsgBox(.Fields("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)
                    End If
                    ' Clearing txt_DescCampo keeps the early exit in txt_Frete_Validating from
                    ' firing, so the freight lookup always runs here and fills lbl_Frete.
                    txt_DescCampo = ""
                    frm_Principal.st_Status.Text = "Definindo Tipo de Frete."
                    Dim e As New CancelEventArgs
                    txt_Frete_Validating(Me, e)
                    ' The query reads CD_TRANSPORTADOR from the recordset, which matches
                    ' txt_Transportador because the box was just filled from it. The
                    ' X_TRANSPORTADOR = 1 filter leaves the label empty for an entity not flagged
                    ' as carrier.
                    If IsNumeric(txt_Transportador.Text) Then
                        'Pesquisa se transportadora existe
                        Dim Rst_Transportadora As New ADODB.Recordset
                        With Rst_Transportadora
                            .ActiveConnection = CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                        End With

                        Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & Rst.Fields("CD_TRANSPORTADOR").Value & ") AND (X_TRANSPORTADOR = 1)"

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Transportadora, Sql)
                        Sql = String.Empty

                        With Rst_Transportadora
                            If .RecordCount > 0 AndAlso Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then
                                lbl_Transportador.Text = .Fields("DS_ENTIDADE").Value
                            Else
                                lbl_Transportador.Text = ""
                            End If
                            .Close()
                        End With

                        Rst_Transportadora = Nothing
                    Else
                        lbl_Transportador.Text = ""
                    End If

                End If
                ' The customer recordset is closed whether or not a row was found.
                .Close()
            End With

            Rst = Nothing

            'Pega Os campos Padrão da Entidade a Partir do MCL
            Ds_Configuracoes_Padrao = New DataSet

            ' Each configuration value replaces code and label together, and only when its code is
            ' numeric.
            Ds_Configuracoes_Padrao = Get_Configuracoes_Padrao_Entidade(txt_Cliente.Text)

            If Ds_Configuracoes_Padrao.Tables.Count > 0 Then
                If Ds_Configuracoes_Padrao.Tables(0).Rows.Count > 0 Then
                    ' ToString turns DBNull into an empty string, which IsNumeric rejects, so null
                    ' configuration values keep what the customer row gave.
                    If IsNumeric(Ds_Configuracoes_Padrao.Tables(0).Rows(0)("CD_CARTEIRA").ToString) Then
                        txt_Carteira.Text = Ds_Configuracoes_Padrao.Tables(0).Rows(0)("CD_CARTEIRA").ToString
                        lbl_Carteira.Text = Ds_Configuracoes_Padrao.Tables(0).Rows(0)("DS_CARTEIRA").ToString
                    End If
                    If IsNumeric(Ds_Configuracoes_Padrao.Tables(0).Rows(0)("CD_FORMA_PAGAMENTO").ToString) Then
                        txt_FrPagto.Text = Ds_Configuracoes_Padrao.Tables(0).Rows(0)("CD_FORMA_PAGAMENTO").ToString
                        lbl_FrPagto.Text = Ds_Configuracoes_Padrao.Tables(0).Rows(0)("DS_FORMA_PAGAMENTO").ToString
                    End If
                    ' Unlike the customer-row path, a freight code set here does not go through
                    ' txt_Frete_Validating; its label is taken directly from DS_FRETE.
                    If IsNumeric(Ds_Configuracoes_Padrao.Tables(0).Rows(0)("CD_FRETE").ToString) Then
                        txt_Frete.Text = Ds_Configuracoes_Padrao.Tables(0).Rows(0)("CD_FRETE").ToString
                        lbl_Frete.Text = Ds_Configuracoes_Padrao.Tables(0).Rows(0)("DS_FRETE").ToString
                    End If
                    If IsNumeric(Ds_Configuracoes_Padrao.Tables(0).Rows(0)("CD_TRANSPORTADOR").ToString) Then
                        txt_Transportador.Text = Ds_Configuracoes_Padrao.Tables(0).Rows(0)("CD_TRANSPORTADOR").ToString
                        lbl_Transportador.Text = Ds_Configuracoes_Padrao.Tables(0).Rows(0)("DS_TRANSPORTADOR").ToString
                    End If
                    If IsNumeric(Ds_Configuracoes_Padrao.Tables(0).Rows(0)("CD_VENDEDOR").ToString) Then
                        txt_Vendedor.Text = Ds_Configuracoes_Padrao.Tables(0).Rows(0)("CD_VENDEDOR").ToString
                        lbl_Vendedor.Text = Ds_Configuracoes_Padrao.Tables(0).Rows(0)("DS_VENDEDOR").ToString
                    End If
                End If
            End If

            Ds_Configuracoes_Padrao = Nothing

            ' Both helpers receive the code box and the current label and return the label text to
            ' display; they run even when no customer row was found.
            lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)
            lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)

            Get_Endereco_Entrega(txt_Cliente.Text, Me)

            ' X_Usa_Desconto_Valor becomes True when at least one discount row exists for the
            ' payment form, and is left unchanged when txt_FrPagto is not numeric.
            If IsNumeric(txt_FrPagto.Text) Then
                If Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text) > 0 Then
                    X_Usa_Desconto_Valor = True
                Else
                    X_Usa_Desconto_Valor = False
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_ImprimirOrcamento_Click(sender As Object, e As EventArgs) Handles btn_ImprimirOrcamento.Click
        Relatorio(0)
    End Sub
    Private Sub btn_Imprimir_DAV_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_DAV.Click
        Relatorio_DAV()
    End Sub
    Private Sub txt_Frete_GotFocus(sender As Object, e As EventArgs) Handles txt_Frete.GotFocus
        ComFocus(txt_Frete, "Código do Frete.", 1)
    End Sub
    Private Sub txt_Frete_LostFocus(sender As Object, e As EventArgs) Handles txt_Frete.LostFocus
        SemFocus(txt_Frete, 1)
    End Sub
    ''' <summary>
    ''' The typed character is replaced by whatever character code Numeros returns for it.
    ''' </summary>
    Private Sub txt_Frete_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Frete.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Frete_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Frete.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the same search as the freight button.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Frete_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Outcomes: empty text shows a required-field error and clears the label without cancelling.
    ''' Text equal to txt_DescCampo does nothing. A numeric code that is not found sets e.Cancel,
    ''' which keeps focus. Non-numeric text shows the error but does not cancel.
    ''' </summary>
    Private Sub txt_Frete_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Frete.Validating
        Try
            If txt_Frete.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
                lbl_Frete.Text = ""
                Exit Sub
            End If
            If txt_Frete.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Frete.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Frete."
                Application.DoEvents()

                'Pesquisa se Frete existe
                Dim Rst As New ADODB.Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                Dim Sql As String

                Sql = "SELECT DS_FRETE FROM DBO.TBL_FRETES WHERE CD_FRETE = " & txt_Frete.Text

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                Sql = String.Empty

                ' Only an unknown numeric code cancels validation; a found code fills lbl_Frete
                ' and clears the error marker.
                If Rst.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    lbl_Frete.Text = Rst.Fields("DS_FRETE").Value
                    'Limpa a Tela caso Exista Erros de Preenchimento
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "")
                End If
                Rst.Close()
                Rst = Nothing
            Else
                lbl_Frete.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Frete, "Código do Frete é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Frete_Click(sender As Object, e As EventArgs) Handles btn_Frete.Click
        Try
            ' frm_Nome is assigned first, so it already holds the "_Frete" suffix when
            ' Centra_Pesquisa opens the shared search form.
            frm_Nome = Me.Name & "_Frete"
            Centra_Pesquisa(frm_PesqPadrao, "")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_PrDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto.GotFocus
        ComFocus(txt_PrDesconto, "Percentual de Desconto.", 0)
    End Sub
    ''' <summary>
    ''' Typing is blocked when Verifica_Itens returns True or when a credit-authorizing user is
    ''' shown in lbl_UsuarioAutorizou_Credito. Otherwise the cascade label is cleared and
    ''' Validar_Desconto_Cabecalho_Item decides. NumerosD still rewrites the key even when the key
    ''' is already marked handled, using the active control's current text.
    ''' </summary>
    Private Sub txt_PrDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrDesconto.KeyPress
        e.Handled = Verifica_Itens()
        If Trim(lbl_UsuarioAutorizou_Credito.Text) <> "" Then
            e.Handled = True
        End If

        If e.Handled = False Then
            lbl_PrDesconto_Cascata.Text = ""

            e.Handled = Validar_Desconto_Cabecalho_Item(Vl_Desconto_Itens)
        End If
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_PrDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto.LostFocus
        SemFocus(txt_PrDesconto, 1)
    End Sub
    Private Sub txt_PrDesconto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PrDesconto.Validating
        Try
            ' Nothing is recalculated while the percentage still equals txt_DescCampo.
            If txt_PrDesconto.Text = txt_DescCampo Then Exit Sub
            Formata_Campos()
            ' The item-level discount helper runs before the payment form check, so it is called
            ' even when that check exits below.
            Zerar_Desconto_Cabecalho_Item(txt_PrDesconto.Text, Vl_Desconto_Itens, lbl_Cod.Text, 2)
            ' A payment form is required because the maximum discount is read per payment form.
            If txt_FrPagto.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
                lbl_FrPagto.Text = ""
                Exit Sub
            End If

            ' The text is converted implicitly for the comparison; for example "150" shows the
            ' message and resets both percentage and value to 0.
            If txt_PrDesconto.Text > 100 Then
                MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Focus()
                Formata_Campos()
                Exit Sub
            End If

            Dim X_Desconto_Autorizado As Boolean = False

            Dim Percentual_Maximo_Desconto As String = ""

            Percentual_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text, "", "", False)

            ' An empty or non-numeric maximum becomes 0, and a 0 maximum skips the limit check
            ' entirely.
            If Not IsNumeric(Percentual_Maximo_Desconto) Then
                Percentual_Maximo_Desconto = 0
            End If

            ' Example: maximum 10, typed 12. The message is shown and frm_Autoriza_Credito opens
            ' modally; if X_Autorizou_Credito is still False afterwards, both fields reset to 0.
            ' If authorized, the calculation continues, and X_Desconto_Autorizado stops the final
            ' payment form check from running.
            If Percentual_Maximo_Desconto > 0 Then
                If CDbl(txt_PrDesconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbCrLf & _
                            "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    X_Desconto_Autorizado = True
                    'Verifica Se Usuário tem permissão para Autorizar Crédito
                    frm_Chamou = Me.Name & "_Desconto"
                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                    If X_Autorizou_Credito = False Then
                        txt_PrDesconto.Text = 0
                        txt_VlDesconto.Text = 0
                        txt_PrDesconto.Focus()
                        Formata_Campos()
                        Exit Sub
                    End If
                End If
            End If

            Dim Vl_Produtos As String = ed_VlProdutos.Text

            Dim Vl_Produtos_Promocao As String = "0"

            ' When promotional items are not to share the discount, their VL_TOTAL for this quote
            ' (lbl_Cod) is summed and subtracted from the base; otherwise the subtraction uses 0.
            If X_Ratear_Desconto_Produto_Promocao = False Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando Valor Produtos Promoção."
                Application.DoEvents()

                Vl_Produtos_Promocao = Sum_Campo_Tabela("VL_TOTAL", "TBL_ORCAMENTOS_ITENS", "CD_ORCAMENTO = " & lbl_Cod.Text & " AND X_PROMOCAO = 1")
                If Not IsNumeric(Vl_Produtos_Promocao) Then
                    Vl_Produtos_Promocao = 0
                End If

                If Vl_Produtos_Promocao > 0 Then
                    MsgBox("ATENÇÃO..." & vbNewLine & "O DESCONTO SERÁ CALCULADO SOMENTE AOS PRODUTOS SEM PROMOÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            End If

            ' String values are converted implicitly for the arithmetic, and the result is stored
            ' back as text.
            Vl_Produtos = Vl_Produtos - Vl_Produtos_Promocao

            ' Example: ed_VlProdutos 1000, promotional items 200, 5% gives (1000 - 200) * 5 / 100
            ' = 40 in txt_VlDesconto before Formata_Campos formats it.
            txt_VlDesconto.Text = (Vl_Produtos * (txt_PrDesconto.Text / 100))

            'Formata ValorCampos
            Formata_Campos()
            ' Get_Verifica_Percentual_Desconto_FrPagto runs only when the discount did not pass
            ' through the authorization form above.
            If X_Desconto_Autorizado = False Then
                Get_Verifica_Percentual_Desconto_FrPagto(True, False)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.GotFocus
        ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub
End Class
