' Recalculates the unit price and total of each item of an open quote, taking the price from a
' price table keyed by payment method and wallet, and falling back to the product's sale price.
' Atualizar_Valores_Tabela_Preco reads the items of whichever of the two quote forms called it. It
' asks Get_Valores_Tabela_Preco for a table price per item and writes the result back with one
' UPDATE per row. Both functions share the connection ConexaoBd.CnBanco, show progress in the
' status bar of frm_Principal, and pass errors to Trata_Erros instead of raising them. After the
' items are rewritten, GravarMD5 is run over the quote's item rows.
Imports System.Data.SqlClient
Imports DirectShowLib
Imports Mivorio.Empresarial.Repositorio
Imports Pririro.Fiscal
Imports nMivorio.SATCFe
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Mapper

Partial Module Funcoes

    ''' <summary>
    ''' Works in two modes. When X_Verificar_Existe_Tabela_Preco is False, Cod_Tabela is the table
    ''' chosen by the user: it must be numeric and the user must confirm, or False is returned with
    ''' nothing changed. When True, the argument is replaced by each item's own CD_TABELA_PRECO.
    ''' frm_Chamou_Tela picks which form supplies the quote code, payment method and wallet, and any
    ''' other value reads no items. Returns True once any item row has been written.
    ''' </summary>
    Function Atualizar_Valores_Tabela_Preco(frm_Chamou_Tela As String, ByVal X_Verificar_Existe_Tabela_Preco As Boolean, Cod_Tabela As String) As Boolean

        ' Set True for every item written, whether from a table price or from the fallback sale
        ' price, so it reports that rows changed, not that a table was found.
        Dim V_Atualizou_Tabela As Boolean

        Try

            V_Atualizou_Tabela = False

            If X_Verificar_Existe_Tabela_Preco = False Then

                If Not IsNumeric(Cod_Tabela) Then Return V_Atualizou_Tabela

                ' vbDefaultButton2 makes No the default button, so pressing Enter cancels the
                ' update.
                If MsgBox("Confirma Atualizar Valores?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Return V_Atualizou_Tabela

            End If

            Dim Rst_Sql As New ADODB.Recordset
            Dim _Sql As String = ""
            ' Kept as text because both price sources return strings; it is checked with IsNumeric
            ' before any numeric use.
            Dim V_Novo_Valor As String = "0"

            Select Case frm_Chamou_Tela

                Case "frm_Orcamentos"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens do Orçamento."

            With Rst_Sql
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    End With

            ' The quote code is concatenated from the form label straight into the SQL, so the
            ' label must hold a numeric code.
            _Sql = "SELECT CD_ID, CD_MATERIAL, CD_TABELA_PRECO " &
                  "FROM DBO.TBL_ORCAMENTOS_ITENS " &
                  "WHERE CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Sql, _Sql)

            _Sql = ""

            ' The client-side cursor makes RecordCount accurate here; for a quote with no items
            ' the loop is skipped and no row is touched.
            If Rst_Sql.RecordCount > 0 Then

                        Do While Rst_Sql.EOF() = False

                    If X_Verificar_Existe_Tabela_Preco = True Then

                        If IsNumeric(Rst_Sql.Fields("CD_TABELA_PRECO").Value) Then
                            ' In verify mode Cod_Tabela is overwritten for each item, so an item
                            ' with no linked table gets "" and goes to the sale-price branch
                            ' instead of keeping the previous item's table.
                            Cod_Tabela = Rst_Sql.Fields("CD_TABELA_PRECO").Value
                        Else
                            Cod_Tabela = ""
                        End If

                    End If

                    If IsNumeric(Cod_Tabela) Then

                        ' Get_Valores_Tabela_Preco takes Long arguments, so the payment and wallet
                        ' text is converted here. Empty text is passed as 0. Other text that is not
                        ' numeric throws. The Catch then ends the loop, and items already written stay changed.
                        V_Novo_Valor = Get_Valores_Tabela_Preco(Cod_Tabela, Rst_Sql.Fields("CD_MATERIAL").Value, If(frm_Orcamentos.txt_FrPagto.Text = "", "0", frm_Orcamentos.txt_FrPagto.Text), If(frm_Orcamentos.txt_Carteira.Text = "", "0", frm_Orcamentos.txt_Carteira.Text))

                        ' A non-numeric result is forced to "0" so the comparison below takes the
                        ' fallback branch.
                        If Not IsNumeric(V_Novo_Valor) Then V_Novo_Valor = "0"

                        ' Only a positive table price is used; "0" from Get_Valores_Tabela_Preco
                        ' means no usable table row.
                        If V_Novo_Valor > 0 Then

                            V_Atualizou_Tabela = True

                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor Unitário Produto [" & Rst_Sql.Fields("CD_MATERIAL").Value & "]."

                            ' Only this branch stores the table code along with the price. CDbl
                            ' and then Replace turn a culture-formatted number into SQL form, e.g.
                            ' "12,5" becomes 12.5 and then "12.5". The server computes VL_TOTAL
                            ' from the stored quantity, e.g. 3 × 12.5 = 37.5.
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_ITENS SET CD_TABELA_PRECO = " & Cod_Tabela & ", VL_UNITARIO = " & Replace(CDbl(V_Novo_Valor), ",", ".") & ", VL_TOTAL = NR_QUANTIDADE * " & Replace(CDbl(V_Novo_Valor), ",", ".") & " WHERE CD_ID = " & Rst_Sql.Fields("CD_ID").Value)

                        Else

                            frm_Principal.st_Status.Text = "Aguarde... Buscando Valor de Venda Produto [" & Rst_Sql.Fields("CD_MATERIAL").Value & "]."

                            ' Fallback to the product's VL_VENDA from TBL_MATERIAIS; if that is
                            ' not numeric, the item is written with price 0.
                            V_Novo_Valor = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_VENDA", "TBL_MATERIAIS", "CD_MATERIAL = " & Rst_Sql.Fields("CD_MATERIAL").Value, "", "", False)

                            If Not IsNumeric(V_Novo_Valor) Then V_Novo_Valor = "0"

                            V_Atualizou_Tabela = True

                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor Unitário Produto [" & Rst_Sql.Fields("CD_MATERIAL").Value & "]."

                            ' CD_TABELA_PRECO is not changed in this fallback, so any existing
                            ' link stays on the item.
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_ITENS SET VL_UNITARIO = " & Replace(CDbl(V_Novo_Valor), ",", ".") & ", VL_TOTAL = NR_QUANTIDADE * " & Replace(CDbl(V_Novo_Valor), ",", ".") & " WHERE CD_ID = " & Rst_Sql.Fields("CD_ID").Value)

                        End If

                    Else

                        frm_Principal.st_Status.Text = "Aguarde... Buscando Valor de Venda Produto [" & Rst_Sql.Fields("CD_MATERIAL").Value & "]."

                        ' Reached when Cod_Tabela is not numeric, which can only happen in verify
                        ' mode for an item with no linked table.
                        V_Novo_Valor = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_VENDA", "TBL_MATERIAIS", "CD_MATERIAL = " & Rst_Sql.Fields("CD_MATERIAL").Value, "", "", False)

                        If Not IsNumeric(V_Novo_Valor) Then V_Novo_Valor = "0"

                        V_Atualizou_Tabela = True

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor Unitário Produto [" & Rst_Sql.Fields("CD_MATERIAL").Value & "]."

                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_ITENS SET VL_UNITARIO = " & Replace(CDbl(V_Novo_Valor), ",", ".") & ", VL_TOTAL = NR_QUANTIDADE * " & Replace(CDbl(V_Novo_Valor), ",", ".") & " WHERE CD_ID = " & Rst_Sql.Fields("CD_ID").Value)

                    End If

                            ' Runs for each item after its UPDATE, whatever branch priced it, and
                            ' before MoveNext so the current CD_ID is still readable.
                            Atualiza_Registro_D4(frm_Orcamentos.lbl_Cod.Text, Rst_Sql.Fields("CD_ID").Value, "ORCAMENTO_ITEM", True, 1)

                            Rst_Sql.MoveNext()

                        Loop

            End If

                    Rst_Sql.Close()
                    Rst_Sql = Nothing

                ' Same steps as the frm_Orcamentos case, with the quote code, payment method and
                ' wallet read from frm_Orcamentos_Balcao.
                Case "frm_Orcamentos_Balcao"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens do Orçamento."

            With Rst_Sql
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    End With

            _Sql = "SELECT CD_ID, CD_MATERIAL, CD_TABELA_PRECO " &
                  "FROM DBO.TBL_ORCAMENTOS_ITENS " &
                  "WHERE CD_ORCAMENTO = " & frm_Orcamentos_Balcao.lbl_Cod.Text

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Sql, _Sql)

            _Sql = ""

            If Rst_Sql.RecordCount > 0 Then

                        Do While Rst_Sql.EOF() = False

                    If X_Verificar_Existe_Tabela_Preco = True Then

                        If IsNumeric(Rst_Sql.Fields("CD_TABELA_PRECO").Value) Then
                            Cod_Tabela = Rst_Sql.Fields("CD_TABELA_PRECO").Value
                        Else
                            Cod_Tabela = ""
                        End If

                    End If

                    If IsNumeric(Cod_Tabela) Then

                        V_Novo_Valor = Get_Valores_Tabela_Preco(Cod_Tabela, Rst_Sql.Fields("CD_MATERIAL").Value, If(frm_Orcamentos_Balcao.txt_FrPagto.Text = "", "0", frm_Orcamentos_Balcao.txt_FrPagto.Text), If(frm_Orcamentos_Balcao.txt_Carteira.Text = "", "0", frm_Orcamentos_Balcao.txt_Carteira.Text))

                        If Not IsNumeric(V_Novo_Valor) Then V_Novo_Valor = "0"

                        If V_Novo_Valor > 0 Then

                            V_Atualizou_Tabela = True

                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor Unitário Produto [" & Rst_Sql.Fields("CD_MATERIAL").Value & "]."

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_ITENS SET CD_TABELA_PRECO = " & Cod_Tabela & ", VL_UNITARIO = " & Replace(CDbl(V_Novo_Valor), ",", ".") & ", VL_TOTAL = NR_QUANTIDADE * " & Replace(CDbl(V_Novo_Valor), ",", ".") & " WHERE CD_ID = " & Rst_Sql.Fields("CD_ID").Value)

                        Else

                            frm_Principal.st_Status.Text = "Aguarde... Buscando Valor de Venda Produto [" & Rst_Sql.Fields("CD_MATERIAL").Value & "]."

                            V_Novo_Valor = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_VENDA", "TBL_MATERIAIS", "CD_MATERIAL = " & Rst_Sql.Fields("CD_MATERIAL").Value, "", "", False)

                            If Not IsNumeric(V_Novo_Valor) Then V_Novo_Valor = "0"

                            V_Atualizou_Tabela = True

                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor Unitário Produto [" & Rst_Sql.Fields("CD_MATERIAL").Value & "]."

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_ITENS SET VL_UNITARIO = " & Replace(CDbl(V_Novo_Valor), ",", ".") & ", VL_TOTAL = NR_QUANTIDADE * " & Replace(CDbl(V_Novo_Valor), ",", ".") & " WHERE CD_ID = " & Rst_Sql.Fields("CD_ID").Value)

                        End If

                    Else

                        frm_Principal.st_Status.Text = "Aguarde... Buscado Valor de Venda Produto [" & Rst_Sql.Fields("CD_MATERIAL").Value & "]."

                        V_Novo_Valor = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_VENDA", "TBL_MATERIAIS", "CD_MATERIAL = " & Rst_Sql.Fields("CD_MATERIAL").Value, "", "", False)

                        If Not IsNumeric(V_Novo_Valor) Then V_Novo_Valor = "0"

                        V_Atualizou_Tabela = True

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor Unitário Produto [" & Rst_Sql.Fields("CD_MATERIAL").Value & "]."

                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_ITENS SET VL_UNITARIO = " & Replace(CDbl(V_Novo_Valor), ",", ".") & ", VL_TOTAL = NR_QUANTIDADE * " & Replace(CDbl(V_Novo_Valor), ",", ".") & " WHERE CD_ID = " & Rst_Sql.Fields("CD_ID").Value)

                    End If

                            Atualiza_Registro_D4(frm_Orcamentos_Balcao.lbl_Cod.Text, Rst_Sql.Fields("CD_ID").Value, "ORCAMENTO_ITEM", True, 1)

                            Rst_Sql.MoveNext()

                        Loop

            End If

                    Rst_Sql.Close()
                    Rst_Sql = Nothing

            End Select

            ' The success message depends on the mode; in manual mode with nothing written, no
            ' message is shown.
            If V_Atualizou_Tabela Then
                If X_Verificar_Existe_Tabela_Preco = False Then
                    MsgBox("VALORES ATUALIZADOS COM SUCESSO!", vbInformation, My.Application.Info.Title)
                Else
                    MsgBox("OS VALORES DOS PRODUTOS FORÃO ATUALIZADOS COM SUCESSO!", vbInformation, My.Application.Info.Title)
                End If
            ElseIf X_Verificar_Existe_Tabela_Preco = True Then
                ' In verify mode every item read sets the flag, so this message shows only when no
                ' item row was read.
                MsgBox("OS VALORES DOS PRODUTOS NÃO FORÃO ATUALIZADOS - NÃO EXISTE TABELA DE PREÇO VINCULADA PARA OS PRODUTOS!", vbInformation, My.Application.Info.Title)
            End If

            ' GravarMD5 runs even when nothing changed; any caller other than
            ' frm_Orcamentos_Balcao uses the frm_Orcamentos quote code.
            If frm_Chamou_Tela = "frm_Orcamentos_Balcao" Then
                GravarMD5(String.Format("CD_ORCAMENTO = {0}", frm_Orcamentos_Balcao.lbl_Cod.Text), "TBL_ORCAMENTOS_ITENS", "")
            Else
                GravarMD5(String.Format("CD_ORCAMENTO = {0}", frm_Orcamentos.lbl_Cod.Text), "TBL_ORCAMENTOS_ITENS", "")
            End If

            Return V_Atualizou_Tabela

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            ' Items written before the failure stay changed, so GravarMD5 still runs over them.
            ' Its own failure is caught separately so that the function still returns.
            If V_Atualizou_Tabela Then
                Try
                    If frm_Chamou_Tela = "frm_Orcamentos_Balcao" Then
                        GravarMD5(String.Format("CD_ORCAMENTO = {0}", frm_Orcamentos_Balcao.lbl_Cod.Text), "TBL_ORCAMENTOS_ITENS", "")
                    Else
                        GravarMD5(String.Format("CD_ORCAMENTO = {0}", frm_Orcamentos.lbl_Cod.Text), "TBL_ORCAMENTOS_ITENS", "")
                    End If
                Catch ex2 As Exception
                    Trata_Erros(ex2.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
                End Try
            End If
            Return V_Atualizou_Tabela
        End Try

    End Function

    ''' <summary>
    ''' Looks up a product's unit price in price table Cd_Tabela. It first tries rows tied to the
    ''' payment method or the wallet, then the table's generic row where both are NULL. Returns the
    ''' price as text, or "0" when no positive price is found or an error occurs. Only the first row
    ''' of each match is read.
    ''' </summary>
    Function Get_Valores_Tabela_Preco(Cd_Tabela As Long, Cod_Produto As Long, Cod_FrPagto As Long, Cod_Carteira As Long) As String

        Dim V_Novo_Valor As String

        V_Novo_Valor = "0"

        Try

            Dim Rst_Sql As New ADODB.Recordset
            Dim _Sql As String = ""

            With Rst_Sql
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

            End With

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Forma Pagamento [Produto - " & Cod_Produto & "]."

            ' Because of the OR, a row that matches only the wallet or only the payment method
            ' also counts; when several rows match, the query does not fix which comes first.
            _Sql = "SELECT VL_UNITARIO, PR_COMISSAO, PR_DESCONTO " &
                            "FROM DBO.SEL_TABELA_PRECOS_ITENS " &
                            "WHERE CD_TABELA_PRECO = " & Cd_Tabela & " AND CD_MATERIAL = " & Cod_Produto & " AND (CD_FORMA_PAGAMENTO = " & Cod_FrPagto & " OR CD_CARTEIRA = " & Cod_Carteira & ")"

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Sql, _Sql)

            _Sql = ""

            If Rst_Sql.RecordCount > 0 Then

                ' If specific rows exist but the first has a price of 0 or less, the result stays
                ' "0" and the generic row below is not tried.
                If CDbl(Rst_Sql.Fields("VL_UNITARIO").Value) > 0 Then

                    V_Novo_Valor = Rst_Sql.Fields("VL_UNITARIO").Value

                End If

            Else

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Produto [Produto - " & Cod_Produto & "]."

                ' State 1 means open; the recordset is closed before Abrir_RecordSet reuses it for
                ' the second query.
                If Rst_Sql.State = 1 Then
                    Rst_Sql.Close()
                End If

                _Sql = "SELECT VL_UNITARIO, PR_COMISSAO, PR_DESCONTO " &
                        "FROM DBO.SEL_TABELA_PRECOS_ITENS " &
                        "WHERE CD_TABELA_PRECO = " & Cd_Tabela & " AND CD_MATERIAL = " & Cod_Produto & " AND CD_FORMA_PAGAMENTO IS NULL AND CD_CARTEIRA IS NULL"

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Sql, _Sql)

                _Sql = ""

                If Rst_Sql.RecordCount > 0 Then

                    If CDbl(Rst_Sql.Fields("VL_UNITARIO").Value) > 0 Then

                        V_Novo_Valor = Rst_Sql.Fields("VL_UNITARIO").Value

                    End If

                End If

            End If

            Rst_Sql.Close()
            Rst_Sql = Nothing

            ' The status text is reset only on this path; after an error the last progress text
            ' stays on screen.
            frm_Principal.st_Status.Text = "Pronto."

            Return V_Novo_Valor

        Catch ex As Exception
            ' Errors are reported, not raised. The value returned is whatever was set before the
            ' failure, normally "0", which the caller treats as no table price.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return V_Novo_Valor
        End Try

    End Function

End Module
