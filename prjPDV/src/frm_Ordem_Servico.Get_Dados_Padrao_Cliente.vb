' Fills an order-of-service form with a customer's default commercial settings once a numeric
' customer code has been typed. The main query reads the customer's row from SEL_CLIENTES and
' copies codes into text boxes and descriptions into labels. The salesperson and referring
' salesperson names come from extra TBL_ENTIDADES lookups. Busca_Forma_Carteira_Padrao then runs,
' and entity-specific configuration from Get_Configuracoes_Padrao_Entidade overrides carteira,
' payment, salesperson and currency. Finally, payment form and carteira are passed through the
' authorization helpers, so their result is what the labels end up showing.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.IO.Ports
Imports ADODB
Imports nMivorio.Tools

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    Private Sub Get_Dados_Padrao_Cliente()
        Try
            ' A blank or non-numeric customer code ends the method silently, so only numeric text
            ' is concatenated into the SQL below.
            If Not IsNumeric(txt_Cliente.Text) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Buscando Dados Padrão."
            ' DoEvents lets the status bar repaint before the blocking queries start.
            Application.DoEvents()

            Dim Rec_Cliente As New ADODB.Recordset
            With Rec_Cliente
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes ADO report a real RecordCount, which the checks below
                ' rely on instead of -1.
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Dim Sql As String = "SELECT CD_VENDEDOR_INDICADOR, CD_FRETE, CD_MOEDA, CD_TABELA_PRECO, DS_MOEDA, " &
                                "CD_CARTEIRA, DS_CARTEIRA, NR_DDD, NR_TELEFONE, " &
                                "DS_OBS_NF, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DS_OBS, CD_TRANSPORTADOR, " &
                                "CD_TRANSPORTADOR_REDESPACHO, X_DESCONTA_RETENCAO_TOTAL_NF, CD_VENDEDOR " &
                                "FROM DBO.SEL_CLIENTES WHERE CD_ENTIDADE  = " & txt_Cliente.Text

            ' Receives the current method and form names along with the recordset and SQL to open.
            Abrir_Recordset(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rec_Cliente, Sql)
            Sql = String.Empty

            If Rec_Cliente.RecordCount > 0 Then

                ' The price table is only overwritten when the column has a value, so a null keeps
                ' whatever the form already held.
                If Not IsDBNull(Rec_Cliente.Fields("CD_TABELA_PRECO").Value) Then txt_Tabela_Preco.Text = Rec_Cliente.Fields("CD_TABELA_PRECO").Value
                ' A non-numeric currency clears both the currency code and its quote, which later
                ' keeps Get_Cotacao_Moeda from running.
                If IsNumeric(Rec_Cliente.Fields("CD_MOEDA").Value) Then
                    txt_Moeda.Text = Rec_Cliente.Fields("CD_MOEDA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")
                Else
                    txt_Moeda.Text = ""
                    txt_VlCotacao.Text = ""
                End If

                ' NF observation text replaces txt_OBS only when the form's flag is on and the
                ' column is not null.
                If Me.X_Grava_Obs_Cadastro_Cliente_na_Obs_da_OS Then If Not IsDBNull(Rec_Cliente.Fields("DS_OBS_NF").Value) Then txt_OBS.Text = Rec_Cliente.Fields("DS_OBS_NF").Value

                If Not IsDBNull(Rec_Cliente.Fields("NR_TELEFONE").Value) Then txt_NrTelefone.Text = Rec_Cliente.Fields("NR_TELEFONE").Value

                If IsNumeric(Rec_Cliente.Fields("CD_CARTEIRA").Value) Then
                    txt_Carteira.Text = Rec_Cliente.Fields("CD_CARTEIRA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                Else
                    txt_Carteira.Text = ""
                End If

                If IsNumeric(Rec_Cliente.Fields("CD_TRANSPORTADOR_REDESPACHO").Value) Then
                    ' The redespacho carrier has no control here and is kept in a form member, set
                    ' to an empty string when the column is not numeric.
                    Cd_Transportador_Redespacho = Rec_Cliente.Fields("CD_TRANSPORTADOR_REDESPACHO").Value
                Else
                    Cd_Transportador_Redespacho = String.Empty
                End If

                If IsNumeric(Rec_Cliente.Fields("CD_FORMA_PAGAMENTO").Value) Then
                    txt_FrPagto.Text = Rec_Cliente.Fields("CD_FORMA_PAGAMENTO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                Else
                    txt_FrPagto.Text = ""
                End If

                If IsNumeric(Rec_Cliente.Fields("CD_VENDEDOR").Value) Then
                    txt_Vendedor.Text = Rec_Cliente.Fields("CD_VENDEDOR").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
                    ' Looks up the salesperson's name; if no entity row is found, lbl_Vendedor
                    ' keeps its previous text.
                    Dim RsEnt As New ADODB.Recordset
                    With RsEnt
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                    End With

                    Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor.Text
                    Abrir_Recordset(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsEnt, Sql)
                    Sql = String.Empty

                    If RsEnt.RecordCount > 0 Then lbl_Vendedor.Text = RsEnt.Fields("DS_ENTIDADE").Value
                    RsEnt.Close()
                    RsEnt = Nothing
                Else
                    txt_Vendedor.Text = ""
                End If

                ' A customer note is shown in a modal message box, so loading pauses until the
                ' user closes it.
                If Not IsDBNull(Rec_Cliente.Fields("DS_OBS").Value) Then MsgBox(Rec_Cliente.Fields("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)

                If Not IsDBNull(Rec_Cliente.Fields("DS_CARTEIRA").Value) Then
                    lbl_Carteira.Text = Rec_Cliente.Fields("DS_CARTEIRA").Value
                Else
                    lbl_Carteira.Text = ""
                End If

                If Not IsDBNull(Rec_Cliente.Fields("DS_FORMA_PAGAMENTO").Value) Then
                    lbl_FrPagto.Text = Rec_Cliente.Fields("DS_FORMA_PAGAMENTO").Value
                Else
                    lbl_FrPagto.Text = ""
                End If

                If Not IsDBNull(Rec_Cliente.Fields("DS_MOEDA").Value) Then
                    lbl_Moeda.Text = Rec_Cliente.Fields("DS_MOEDA").Value
                Else
                    lbl_Moeda.Text = ""
                End If

                ' The quote is fetched only when a currency code survived the step above.
                If Not Trim(txt_Moeda.Text) = "" Then Get_Cotacao_Moeda()

                'Vendedor Indicador de Venda
                If IsNumeric(Rec_Cliente.Fields("CD_VENDEDOR_INDICADOR").Value) Then
                    txt_Vendedor_Indicador_Venda.Text = Rec_Cliente.Fields("CD_VENDEDOR_INDICADOR").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "")

                    frm_Principal.st_Status.Text = "Aguarde... Buscando Vendedor Indicador."
                    Application.DoEvents()
                    Dim RsVndInd As New ADODB.Recordset
                    With RsVndInd
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                    End With

                    Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Vendedor_Indicador_Venda.Text & ")"
                    Abrir_Recordset(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsVndInd, Sql)
                    Sql = String.Empty

                    ' Unlike the salesperson lookup, a missing row clears the referring
                    ' salesperson's label here.
                    If RsVndInd.RecordCount > 0 Then lbl_Vendedor_Indicador_Venda.Text = RsVndInd.Fields("DS_ENTIDADE").Value Else lbl_Vendedor_Indicador_Venda.Text = ""
                    RsVndInd.Close()
                    RsVndInd = Nothing
                Else
                    lbl_Vendedor_Indicador_Venda.Text = ""
                End If

                txt_DescCampo = ""
            End If

            ' Runs whether or not the customer row was found.
            Busca_Forma_Carteira_Padrao()

            Rec_Cliente.Close()
            Rec_Cliente = Nothing

            ' Entity configuration takes precedence over the customer row: if SEL_CLIENTES gave
            ' CD_CARTEIRA 3 and this row gives 7, txt_Carteira ends as 7 with this row's
            ' DS_CARTEIRA. Columns with non-numeric codes leave the earlier values untouched.
            Dim ds As New DataSet
            ds = Get_Configuracoes_Padrao_Entidade(txt_Cliente.Text)
            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                If IsNumeric(ds.Tables(0).Rows(0).Item("CD_CARTEIRA").ToString) Then
                    txt_Carteira.Text = ds.Tables(0).Rows(0).Item("CD_CARTEIRA").ToString
                    lbl_Carteira.Text = ds.Tables(0).Rows(0).Item("DS_CARTEIRA").ToString
                End If
                If IsNumeric(ds.Tables(0).Rows(0).Item("CD_FORMA_PAGAMENTO").ToString) Then
                    txt_FrPagto.Text = ds.Tables(0).Rows(0).Item("CD_FORMA_PAGAMENTO").ToString
                    lbl_FrPagto.Text = ds.Tables(0).Rows(0).Item("DS_FORMA_PAGAMENTO").ToString
                End If
                If IsNumeric(ds.Tables(0).Rows(0).Item("CD_VENDEDOR").ToString) Then
                    txt_Vendedor.Text = ds.Tables(0).Rows(0).Item("CD_VENDEDOR").ToString
                    lbl_Vendedor.Text = ds.Tables(0).Rows(0).Item("DS_VENDEDOR").ToString
                End If
                If IsNumeric(ds.Tables(0).Rows(0).Item("CD_MOEDA").ToString) Then
                    txt_Moeda.Text = ds.Tables(0).Rows(0).Item("CD_MOEDA").ToString
                    lbl_Moeda.Text = ds.Tables(0).Rows(0).Item("DS_MOEDA").ToString
                    ' The quote is fetched again so it matches the overriding currency.
                    Get_Cotacao_Moeda()
                End If
            End If
            ds = Nothing
            ' Runs last so the authorization helpers see the final payment and carteira codes from
            ' both passes; each label becomes whatever text the helper returns.
            lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)
            lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)
        Catch ex As Exception
            ' Any exception is passed to Trata_Erros with its message and this method's name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


End Class
