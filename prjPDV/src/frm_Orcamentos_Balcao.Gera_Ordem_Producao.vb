' Turns the orçamento whose code is in lbl_Cod into a production order, and wires two buttons on
' the same form. Gera_Ordem_Producao first checks TBL_ORDEM_PRODUCAO for an existing order. If
' there is none, it inserts a header row between Transacao_Iniciar and Transacao_Finalizar and
' reads back its identity as CD_ENTRADA. It then copies each orçamento item into
' TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO. When the company flag X_GERA_MSG_CONSUMO_OP is set, it
' expands every produced item through its technical sheet into TBL_ORDEM_PRODUCAO_CONSUMO rows.
' Transacao_Cancelar is called on the no-items path and on any exception, and the status bar is
' refreshed with DoEvents between steps.
Imports ADODB
Imports Mivorio.Empresarial.Bibliotecas
Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inputs come straight from the form: lbl_Cod.Text is placed unquoted into every query,
    ''' txt_Cliente goes through CLng and txt_DtEntrega through CDate. A value those conversions
    ''' reject raises an exception that ends in the Catch block below.
    ''' </summary>
    Private Sub Gera_Ordem_Producao()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando se o Orçamento já gerou Ordem de Produção."
            ' DoEvents lets the status bar repaint before the blocking query runs; without it the
            ' new text would not show until the method returns.
            Application.DoEvents()

            Dim Rst As New ADODB.Recordset
            Dim ComandoSQL As String
            Dim Id_Identity As String

            Rst.ActiveConnection = ConexaoBd.CnBanco
            ' A client-side cursor is what makes RecordCount return the real row count used by the
            ' checks below; server-side ADO cursors can report -1.
            Rst.CursorLocation = CursorLocationEnum.adUseClient
            ComandoSQL = "SELECT CD_ENTRADA, CD_ORCAMENTO FROM DBO.TBL_ORDEM_PRODUCAO WHERE CD_ORCAMENTO = " & lbl_Cod.Text
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, ComandoSQL)
            ComandoSQL = String.Empty

            ' A duplicate is caught before any transaction starts, so this early exit needs no
            ' rollback. Only the first matching CD_ENTRADA is shown.
            If Rst.RecordCount > 0 Then
                MsgBox("Atenção! Ordem de Produção Já Gerada." & vbCrLf & "Código da Ordem de Produção: " & Rst.Fields("CD_ENTRADA").Value, vbExclamation + vbOKOnly, My.Application.Info.Title)
                Rst.Close()
                Rst = Nothing
                Exit Sub
            End If

            Rst.Close()
            Rst = Nothing

            ' When Transacao_Iniciar reports False, the method leaves before anything has been
            ' inserted.
            If Transacao_Iniciar(Me) = False Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Ordem de Produção."
            Application.DoEvents()

            ' DS_OBS is the observation text with single quotes doubled, then a space, then the
            ' import marker. For example, OBS "Urgente" on orçamento 55 stores "Urgente IMPORTADO
            ' ORCAMENTO NR. 55", and a blank OBS stores just "IMPORTADO ORCAMENTO NR. 55".
            ' DT_ENTREGA and DT_ENTRADA both take the delivery date, formatted year first so
            ' CONVERT style 102 reads it regardless of client locale. CD_ORIGEM_DADOS and
            ' CD_STATUS are fixed literals.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_PRODUCAO " & _
                            "(    CD_USUARIO, " & _
                            "            CD_USUARIOAT, " & _
                            "            CD_EMPRESA, " & _
                            "            CD_FILIAL, " & _
                            "        CD_ORIGEM_DADOS, " & _
                            "CD_STATUS, " & _
                            "CD_CLIENTE, " & _
                            "                 CD_ORCAMENTO, " & _
                            "            DS_OBS, " & _
                            "                                                                                                        " & _
                            "DT_ENTREGA, " & _
                            "                                                                         " & _
                            "DT_ENTRADA, " & _
                            "                                                                          " & _
                            "DT_CADASTRO, DT_ATUALIZACAO)" & _
                            "VALUES                             (" & Codigo_Usuario & ", " & _
                                                                  Codigo_Usuario & ", " & _
                                                                  Codigo_Empresa & ", " & _
                                                                  Codigo_Filial & ", " & _
                                                                  "18, " & _
                                                                  "             1, " & _
                                                                  "    " & CLng(txt_Cliente.Text) & ", " & _
                                                                  lbl_Cod.Text & ", '" & _
                                                                  IIf(Trim(txt_OBS.Text) = "", "", Replace(txt_OBS.Text, "'", "''") & " ") & "IMPORTADO ORCAMENTO NR. " & _
                                                                  lbl_Cod.Text & "', CONVERT(DATETIME, '" & _
                                                                  Format(CDate(txt_DtEntrega.Text), "yyyy/MM/dd") & "',102), CONVERT(DATETIME, '" & _
                                                                  Format(CDate(txt_DtEntrega.Text), "yyyy/MM/dd") & "',102),  GETDATE(),   GETDATE())")

            ' The identity becomes CD_ENTRADA for every child row. If it is not numeric, both the
            ' item copy and the consumption step are skipped, yet the code still reaches
            ' Transacao_Finalizar and the success message.
            Id_Identity = Busca_Identity("TBL_ORDEM_PRODUCAO")

            If IsNumeric(Id_Identity) = True Then

                Dim Rst_Itens As New ADODB.Recordset
                ' Item numbers are assigned 1, 2, 3… in the order SEL_ORCAMENTOS_ITENS returns
                ' rows; the orçamento's own item numbering is not carried over.
                Dim ContNrItem As Long = 1

                Rst_Itens.ActiveConnection = ConexaoBd.CnBanco
                Rst_Itens.CursorLocation = CursorLocationEnum.adUseClient
                ComandoSQL = "SELECT * FROM DBO.SEL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & lbl_Cod.Text
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Itens, ComandoSQL)
                ComandoSQL = String.Empty

                If Rst_Itens.RecordCount > 0 Then

                    Do While Rst_Itens.EOF = False

                        ' Both produced and requested quantity start as the orçamento quantity.
                        ' CDbl followed by Replace of "," with "." makes a decimal-comma locale
                        ' emit SQL-style decimals, so 2,5 becomes 2.5. CD_LOTE becomes a literal
                        ' NULL when the field is DBNull. Appending "" turns a Null description or
                        ' unit into an empty string before quotes are doubled.
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO " & _
                                        "(    CD_ENTRADA, " & _
                                        "                 CD_MATERIAL, " & _
                                        "                        CD_ITEM, " & _
                                        "        CD_LOTE, " & _
                                        "                                                                          " & _
                                        "CD_USUARIO, " & _
                                        "            CD_USUARIOAT, " & _
                                        "            DS_MATERIAL, " & _
                                        "                           DS_UNIDADE, " & _
                                        "                         NR_QUANTIDADE_PRODUZIDA, " & _
                                        "                                        NR_QUANTIDADE_SOLICITADA, " & _
                                        "                                   DT_CADASTRO, DT_ATUALIZACAO)" & _
                                        "VALUES                                              (" & Id_Identity & ", " & _
                                                                                                 Rst_Itens.Fields("CD_MATERIAL").Value & ", " & _
                                                                                                 ContNrItem & ", " & _
                                                                                                 IIf(IsDBNull(Rst_Itens.Fields("CD_LOTE").Value), "NULL", Rst_Itens.Fields("CD_LOTE").Value) & ", " & _
                                                                                                 Codigo_Usuario & ", " & _
                                                                                                 Codigo_Usuario & ", '" & _
                                                                                                 Replace(Rst_Itens.Fields("DS_MATERIAL").Value & "", "'", "''") & "', '" & _
                                                                                                 Replace(Rst_Itens.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " & _
                                                                                                 Replace(CDbl(Rst_Itens.Fields("NR_QUANTIDADE").Value), ",", ".") & ", " & _
                                                                                                 Replace(CDbl(Rst_Itens.Fields("NR_QUANTIDADE").Value), ",", ".") & ", GETDATE(),   GETDATE())")

                        ContNrItem += 1

                        Rst_Itens.MoveNext()

                    Loop

                Else

                    ' Cancelling here discards the header row inserted above, so an orçamento
                    ' without items leaves no production order behind.
                    Transacao_Cancelar(Me)
                    Rst_Itens.Close()
                    Rst_Itens = Nothing
                    MsgBox("Atenção! Orçamento sem Itens. Ordem de Produção não Gerada.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Exit Sub

                End If

                Rst_Itens.Close()
                Rst_Itens = Nothing

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando se Empresa Gera Consumo Automático."
                Application.DoEvents()

                ' The flag comes from TBL_EMPRESAS for the current company. A value CBool cannot
                ' convert throws and lands in the rollback path.
                If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_GERA_MSG_CONSUMO_OP", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)) Then

                    Dim Material_Insert As String = ""
                    Dim QTDE_Insert As String = ""
                    Dim Cd_Item_Insert As String = ""

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produto a Produzir."
                    Application.DoEvents()

                    Dim Rst_Produto_Produzindo As New ADODB.Recordset

                    Rst_Produto_Produzindo.ActiveConnection = ConexaoBd.CnBanco
                    Rst_Produto_Produzindo.CursorLocation = CursorLocationEnum.adUseClient
                    ' Reads back the rows just inserted in this same flow, since Rst_Itens is
                    ' already closed. CD_ITEM and NR_QUANTIDADE_PRODUZIDA are needed to link and
                    ' scale the consumption rows.
                    ComandoSQL = "SELECT CD_MATERIAL, CD_ITEM, NR_QUANTIDADE_PRODUZIDA FROM DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO WHERE CD_ENTRADA = " & Id_Identity
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Produto_Produzindo, ComandoSQL)
                    ComandoSQL = String.Empty

                    If Rst_Produto_Produzindo.RecordCount > 0 Then

                        Do While Rst_Produto_Produzindo.EOF = False

                            Material_Insert = Rst_Produto_Produzindo.Fields("CD_MATERIAL").Value
                            ' QTDE_Insert stays a String; the multiplications below rely on Visual
                            ' Basic converting it implicitly.
                            QTDE_Insert = Rst_Produto_Produzindo.Fields("NR_QUANTIDADE_PRODUZIDA").Value
                            Cd_Item_Insert = Rst_Produto_Produzindo.Fields("CD_ITEM").Value

                            ' Produced rows whose CD_MATERIAL is not numeric get no consumption
                            ' rows and are silently passed over.
                            If IsNumeric(Material_Insert) = True Then

                                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Ficha Técnica."
                                Application.DoEvents()

                                Dim Rst_Ficha_Tecnica As New ADODB.Recordset

                                Rst_Ficha_Tecnica.ActiveConnection = ConexaoBd.CnBanco
                                Rst_Ficha_Tecnica.CursorLocation = CursorLocationEnum.adUseClient
                                ComandoSQL = "SELECT * FROM DBO.SEL_MATERIAIS_FICHA_TECNICA WHERE CD_MATERIAL = " & Material_Insert
                                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Ficha_Tecnica, ComandoSQL)
                                ComandoSQL = String.Empty

                                If Rst_Ficha_Tecnica.RecordCount > 0 Then

                                    Rst_Ficha_Tecnica.MoveFirst()

                                    ' Numbering continues from whatever consumption rows this
                                    ' order already has. If the first product's sheet has 3 lines
                                    ' they get 1 to 3, and the next product's lines start at 4, so
                                    ' CD_ITEM stays unique within the order.
                                    Dim cont_detalhe As Integer = Busca_Count("TBL_ORDEM_PRODUCAO_CONSUMO", "CD_ENTRADA  = " & Id_Identity) + 1

                                    Do While Rst_Ficha_Tecnica.EOF = False

                                        frm_Principal.st_Status.Text = "Aguarde... Buscando Custo Médio do Produto - " & Rst_Ficha_Tecnica.Fields("CD_MATERIAL_FICHA_TECNICA").Value
                                        Application.DoEvents()

                                        ' Average cost is looked up per component material and
                                        ' filial, and its decimal comma is swapped for a dot so it
                                        ' can be spliced into the SQL.
                                        Dim Custo_Medio As String = Replace(Busca_CustoMedio(Rst_Ficha_Tecnica.Fields("CD_MATERIAL_FICHA_TECNICA").Value, Codigo_Filial), ",", ".")

                                        frm_Principal.st_Status.Text = "Aguarde... Importando Produto - " & Rst_Ficha_Tecnica.Fields("CD_MATERIAL_FICHA_TECNICA").Value
                                        Application.DoEvents()

                                        ' The _FT columns hold the per-unit sheet quantity and
                                        ' cost, and the _APONTADA columns hold those values times
                                        ' the produced quantity. For example, sheet quantity 0,5
                                        ' and cost 2 with 10 produced store 0.5, 2, 5 and 20.
                                        ' CD_ITEM_PRODUZIDO ties each row to the produced item
                                        ' numbered in the earlier loop.
                                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_CONSUMO " & _
                                                        "(    CD_ENTRADA, " & _
                                                        "                 CD_MATERIAL, " & _
                                                        "                                      CD_ITEM, " & _
                                                        "        CD_ITEM_PRODUZIDO, " & _
                                                        "        CD_USUARIO, " & _
                                                        "            CD_USUARIOAT, " & _
                                                        "            DS_MATERIAL, " & _
                                                        "                                         DS_UNIDADE, " & _
                                                        "                         VL_CUSTO_MEDIO, " & _
                                                        "        NR_QUANTIDADE_FT, " & _
                                                        "                                               VL_CUSTO_TOTAL_QUANTIDADE_FT, " & _
                                                        "                              NR_QUANTIDADE_APONTADA, " & _
                                                        "                                                                  VL_CUSTO_TOTAL_QUANTIDADE_APONTADA)" & _
                                                        "VALUES                                     (" & Id_Identity & ", " & _
                                                                                                         Rst_Ficha_Tecnica.Fields("CD_MATERIAL_FICHA_TECNICA").Value & ", " & _
                                                                                                         cont_detalhe & ", " & _
                                                                                                         Cd_Item_Insert & ", " & _
                                                                                                         Codigo_Usuario & ", " & _
                                                                                                         Codigo_Usuario & ", '" & _
                                                                                                         Replace(Rst_Ficha_Tecnica.Fields("DS_MATERIAL_FICHA_TECNICA").Value & "", "'", "''") & "', '" & _
                                                                                                         Replace(Rst_Ficha_Tecnica.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " & _
                                                                                                         Custo_Medio & ", " & _
                                                                                                         Replace(CDbl(Rst_Ficha_Tecnica.Fields("NR_QUANTIDADE").Value), ",", ".") & ", " & _
                                                                                                         Replace(CDbl(Rst_Ficha_Tecnica.Fields("VL_CUSTO").Value), ",", ".") & ", " & _
                                                                                                         Replace(CDbl(Rst_Ficha_Tecnica.Fields("NR_QUANTIDADE").Value * QTDE_Insert), ",", ".") & ", " & _
                                                                                                         Replace(CDbl(Rst_Ficha_Tecnica.Fields("VL_CUSTO").Value * QTDE_Insert), ",", ".") & ")")

                                        cont_detalhe += 1

                                        Rst_Ficha_Tecnica.MoveNext()

                                    Loop

                                End If

                                ' A fresh technical-sheet recordset is opened and closed for each
                                ' produced item, whether or not it returned rows.
                                Rst_Ficha_Tecnica.Close()
                                Rst_Ficha_Tecnica = Nothing

                            End If

                            Rst_Produto_Produzindo.MoveNext()

                        Loop

                    Else

                        Material_Insert = ""
                        QTDE_Insert = ""
                        Cd_Item_Insert = ""

                    End If

                    Rst_Produto_Produzindo.Close()
                    Rst_Produto_Produzindo = Nothing

                    ' An order with no consumption rows only triggers a warning. It is still
                    ' committed below, and the success message still follows.
                    If Busca_Count("TBL_ORDEM_PRODUCAO_CONSUMO", "CD_ENTRADA  = " & Id_Identity) <= 0 Then

                        MsgBox("Nenhum Produto de Consumo foi Lançado para Ordem de Produção.", vbExclamation + vbOKOnly, My.Application.Info.Title)

                    End If

                End If

            End If

            ' When Transacao_Finalizar reports False, the method leaves without writing the log
            ' entry or showing the success message.
            If Transacao_Finalizar(Me) = False Then
                Exit Sub
            End If

            ' The log entry is keyed on the orçamento code in TBL_ORCAMENTOS, not on the new
            ' order.
            Gravar_Log_Manual(lbl_Cod.Text, "TBL_ORCAMENTOS", "", "GEROU ORDEM DE PRODUCAO - FUNCAO: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Me)

            MsgBox("Ordem de Produção Gerado com Sucesso." & vbCrLf & "Código da Ordem de Produção: " & Id_Identity, vbOKOnly + vbInformation, My.Application.Info.Title)

        Catch ex As Exception

            ' The cancel is wrapped in its own Try because the exception may come before
            ' Transacao_Iniciar ran or after the transaction ended. Any failure while cancelling
            ' is swallowed, so Trata_Erros always reports the original message.
            Try
                Transacao_Cancelar(Me)
            Catch
            End Try
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Gera_Nota_Venda runs between Loading_Inicia and Loading_Fim. Since there is no Try/Finally,
    ''' an exception escaping it would skip Loading_Fim.
    ''' </summary>
    Private Sub btn_Nota_Click(sender As Object, e As EventArgs) Handles btn_Nota.Click

        Loading_Inicia()

        Gera_Nota_Venda()

        Loading_Fim()

    End Sub

    ''' <summary>
    ''' Gerar_Ordem_Servico runs only when both Verifica_Documento_ImpressoECF checks return False
    ''' for this orçamento. A True from either, non-fiscal checked first, stops the handler.
    ''' </summary>
    Private Sub btn_Gerar_Ordem_Servico_Click(sender As Object, e As EventArgs) Handles btn_Gerar_Ordem_Servico.Click

        If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
            Exit Sub
        End If

        If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
            Exit Sub
        End If

        Gerar_Ordem_Servico()

    End Sub

End Class
