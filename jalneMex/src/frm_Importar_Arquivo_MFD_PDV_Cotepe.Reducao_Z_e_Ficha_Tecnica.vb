' Looks up Z-report entries and coupons for the company, branch and date range typed on the form,
' and expands a product into requisition items from its technical sheet. Busca_Reducao_Z yields
' the first and last Z-report launch codes in the range, and Busca_Cupom_Periodo_ReducaoZ takes
' such a pair of codes as bounds when testing whether PDV coupons exist. The first two methods
' share the form's CnBanco connection and the SqlPesq text, which is cleared right after each
' query opens. Gerar_Produtos_Ficha_Tecnica_Faturar writes rows straight into TBL_REQUISICAO_ITENS
' and hands back, through Cod_Item, the item code following the last one written.
Imports System.Math
Imports Importar = nMivorio.Importar.Importar

Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills both ByRef codes with the lowest and highest CD_LANCAMENTO of the Z reports whose
    ''' DT_MOVIMENTO lies in the inclusive date range, using two TOP(1) queries that differ only in
    ''' sort order. An empty printer box includes every printer of the branch. If no row matches, a
    ''' code keeps the value it came in with, and a non-numeric result is then set to 0; an empty
    ''' range with empty inputs gives "0" and "0". Errors go to Trata_Erros and leave the codes as
    ''' far as they were set.
    ''' </summary>
    Private Sub Busca_Reducao_Z(ByRef Cd_ReducaoInicial As String, ByRef Cd_ReducaoFinal As String)
        Try
            Dim Rec As New ADODB.Recordset
            With Rec
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount report the real row count, which the
                ' checks below rely on.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With Rec
                If .State = 1 Then .Close()
                If txt_Impressora.Text = "" Then
                    ' Typed dates are parsed under the current culture and rewritten as
                    ' yyyy-MM-dd, so the server reads them the same way whatever the client
                    ' locale; text that is not a date makes CType throw and ends in the Catch.
                    SqlPesq = "SELECT TOP(1) CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z " &
                                                " WHERE (CD_EMPRESA =" & CLng(txt_Empresa.Text) & ")" &
                                                " AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ")" &
                                                " AND  (DT_MOVIMENTO >= CONVERT(DATETIME , '" & Format(CType(txt_DtInicial.Text, Date), "yyyy-MM-dd") & "', 102)) " &
                                                " AND (DT_MOVIMENTO <= CONVERT(DATETIME , '" & Format(CType(txt_DtFinal.Text, Date), "yyyy-MM-dd") & "', 102))" &
                                                " ORDER BY CD_LANCAMENTO ASC"
                Else
                    SqlPesq = "SELECT TOP(1) CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z " &
                                                " WHERE (CD_EMPRESA =" & CLng(txt_Empresa.Text) & ")" &
                                                " AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ")" &
                                                " AND (CD_IMPRESSORA =" & CLng(txt_Impressora.Text) & " ) " &
                                                "AND (DT_MOVIMENTO >= CONVERT(DATETIME , '" & Format(CType(txt_DtInicial.Text, Date), "yyyy-MM-dd") & "', 102)) " &
                                                " AND (DT_MOVIMENTO <= CONVERT(DATETIME , '" & Format(CType(txt_DtFinal.Text, Date), "yyyy-MM-dd") & "', 102))" &
                                                " ORDER BY CD_LANCAMENTO ASC"
                End If
                .Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                SqlPesq = String.Empty
                ' Ascending order makes the single returned row the smallest launch code in the
                ' range.
                If .RecordCount > 0 Then Cd_ReducaoInicial = CType(.Fields("CD_LANCAMENTO").Value, String)
            End With

            With Rec
                If .State = 1 Then .Close()
                If txt_Impressora.Text = "" Then
                    SqlPesq = "SELECT TOP(1) CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z " &
                                                " WHERE (CD_EMPRESA =" & CLng(txt_Empresa.Text) & ")" &
                                                " AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ")" &
                                                " AND  (DT_MOVIMENTO >= CONVERT(DATETIME , '" & Format(CType(txt_DtInicial.Text, Date), "yyyy-MM-dd") & "', 102)) " &
                                                " AND (DT_MOVIMENTO <= CONVERT(DATETIME , '" & Format(CType(txt_DtFinal.Text, Date), "yyyy-MM-dd") & "', 102))" &
                                                " ORDER BY CD_LANCAMENTO DESC"
                Else
                    SqlPesq = "SELECT TOP(1) CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z " &
                                                " WHERE (CD_EMPRESA =" & CLng(txt_Empresa.Text) & ")" &
                                                " AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ")" &
                                                " AND (CD_IMPRESSORA =" & CLng(txt_Impressora.Text) & " ) " &
                                                "AND   (DT_MOVIMENTO >= CONVERT(DATETIME , '" & Format(CType(txt_DtInicial.Text, Date), "yyyy-MM-dd") & "', 102)) " &
                                                " AND (DT_MOVIMENTO <= CONVERT(DATETIME , '" & Format(CType(txt_DtFinal.Text, Date), "yyyy-MM-dd") & "', 102))" &
                                                " ORDER BY CD_LANCAMENTO DESC"
                End If
                .Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                SqlPesq = String.Empty
                ' Descending order makes this row the largest launch code in the range.
                If .RecordCount > 0 Then Cd_ReducaoFinal = CType(.Fields("CD_LANCAMENTO").Value, String)
            End With

            Rec.Close()
            Rec = Nothing

            ' The parameters are strings, so 0 is stored as "0", which CLng in
            ' Busca_Cupom_Periodo_ReducaoZ accepts.
            If Not IsNumeric(Cd_ReducaoInicial) Then Cd_ReducaoInicial = 0

            If Not IsNumeric(Cd_ReducaoFinal) Then Cd_ReducaoFinal = 0

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when no TBL_PDV row points to a Z report of this company, branch and date
    ''' range whose CD_REDUCAO_Z lies between the two given codes. Any matching coupon, or any
    ''' exception such as CLng failing on non-numeric bounds, gives False. Unlike Busca_Reducao_Z,
    ''' it does not filter by printer.
    ''' </summary>
    Private Function Busca_Cupom_Periodo_ReducaoZ(Cd_ReducaoInicial As String, Cd_ReducaoFinal As String) As Boolean
        Try

            Dim Rec As New ADODB.RecordsetClass
            With Rec
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With Rec
                If .State = 1 Then .Close()

                SqlPesq = " SELECT CD_PDV FROM DBO.TBL_PDV " &
                       " WHERE CD_REDUCAO_Z IN (SELECT CD_LANCAMENTO" &
                                                         " FROM DBO.TBL_PDV_REDUCAO_Z" &
                                                         " WHERE (CD_EMPRESA =" & CLng(txt_Empresa.Text) & ")" &
                                                          " AND (CD_FILIAL =" & CLng(txt_Filial.Text) & ")" &
                                                          " AND (DT_MOVIMENTO >= CONVERT(DATETIME , '" & Format(CType(txt_DtInicial.Text, Date), "yyyy-MM-dd") & "', 102))" &
                                                          " AND (DT_MOVIMENTO <= CONVERT(DATETIME , '" & Format(CType(txt_DtFinal.Text, Date), "yyyy-MM-dd") & "', 102))" &
                                                          " AND (CD_REDUCAO_Z >= " & CLng(Cd_ReducaoInicial) & ")" &
                                                          " AND (CD_REDUCAO_Z <=" & CLng(Cd_ReducaoFinal) & " ))"

                .Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                SqlPesq = String.Empty

                ' The count is read before Close, because RecordCount cannot be read on a closed
                ' recordset.
                Dim Tem_Cupom As Boolean = .RecordCount > 0
                .Close()
                If Tem_Cupom Then
                    Return False
                End If
            End With

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Expands Cod_Produto into its technical-sheet components flagged X_GERAR_ITEM_NFE = 1 and
    ''' inserts one requisition item per component, scaled by Nr_Quantidade. The return depends on
    ''' Nr_Metodo_Gerar_Item_Requisicao: 2 returns True as soon as the search starts, 3 returns True
    ''' once an item is inserted, and 1 returns False even after inserting. Non-numeric codes, a
    ''' quantity of zero or less, or any method other than 1, 2 or 3 return False with nothing
    ''' written.
    ''' </summary>
    Private Function Gerar_Produtos_Ficha_Tecnica_Faturar(Cod_Requisicao As String, Cod_Produto As String, Nr_Quantidade As String, ByRef Cod_Item As Long) As Boolean
        Gerar_Produtos_Ficha_Tecnica_Faturar = False
        Try
            If Not IsNumeric(Cod_Requisicao) Then Exit Function
            If Not IsNumeric(Cod_Produto) Then Exit Function

            ' Nr_Quantidade is a string compared with a number, so VB converts it; text that is
            ' not numeric throws and lands in the Catch.
            If Nr_Quantidade <= 0 Then Exit Function

            If Nr_Metodo_Gerar_Item_Requisicao = 0 Then Exit Function

            If Nr_Metodo_Gerar_Item_Requisicao = 1 Or Nr_Metodo_Gerar_Item_Requisicao = 2 Or Nr_Metodo_Gerar_Item_Requisicao = 3 Then
                ' Status bar text plus DoEvents let the main form repaint while the queries run.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produto a Produzir."
                Application.DoEvents()

                ' Method 2 counts as success before any component is looked up, even if none is
                ' found.
                If Nr_Metodo_Gerar_Item_Requisicao = 2 Then Gerar_Produtos_Ficha_Tecnica_Faturar = True

                Dim SqlPesq_Produtos_Estrutura_Item As String = ""

                Dim Rsº_Estrutura_Item As New ADODB.Recordset
                With Rsº_Estrutura_Item
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                SqlPesq_Produtos_Estrutura_Item = "SELECT * FROM DBO.SEL_MATERIAIS_FICHA_TECNICA WHERE X_GERAR_ITEM_NFE = 1 AND CD_MATERIAL = " & Cod_Produto

                Rsº_Estrutura_Item.Open(SqlPesq_Produtos_Estrutura_Item, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SqlPesq_Produtos_Estrutura_Item = String.Empty
                If Rsº_Estrutura_Item.RecordCount > 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Gerando Código Item."
                    Application.DoEvents()
                    ' The first item code is the value Busca_MaxItem returns for this requisition.
                    ' Each insert uses Cod_Item and then increments it, so the caller gets back
                    ' the code after the last one written.
                    Cod_Item = Busca_MaxItem("CD_ITEM", "TBL_REQUISICAO_ITENS", "CD_REQUISICAO = " & Cod_Requisicao)
                    Dim Ds_Produtos As New DataSet()

                    ' Each component row becomes one item whose quantity is the component's
                    ' NR_QUANTIDADE times Nr_Quantidade; 0.5 per unit with Nr_Quantidade "4" gives
                    ' 2.
                    While Rsº_Estrutura_Item.EOF = False
                        'Nova Quantidade
                        Dim NrQuantidade As String = CType(Rsº_Estrutura_Item.Fields("NR_QUANTIDADE").Value * CDbl(Nr_Quantidade), Double)

                        frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                        Application.DoEvents()

                        ' Numbers are turned into text under the current culture, so any decimal
                        ' comma is replaced with a dot for SQL; with quantity 2 and
                        ' VL_VENDA_FICHA_TECNICA 3.25, the row gets unit price 3.25 and total 6.5.
                        ' Single quotes in the description and unit are doubled so the string
                        ' literals stay valid. Both user columns get Codigo_Usuario, and both
                        ' dates get the server's GETDATE().
                        CnBanco.Execute("INSERT INTO DBO.TBL_REQUISICAO_ITENS " &
                                                      "(    CD_REQUISICAO,           CD_USUARIO,             CD_USUARIOAT,           CD_ITEM,           CD_MATERIAL,                                         DS_MATERIAL,                                          DS_UNIDADE,                                        DT_CADASTRO, DT_ATUALIZACAO,     NR_QUANTIDADE,                                           VL_UNITARIO,                                                              VL_TOTAL)" &
                                                      "VALUES " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "      " &
                                                      "(" & Cod_Requisicao & ",  " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Cod_Item & ", " & (Rsº_Estrutura_Item.Fields("CD_MATERIAL_FICHA_TECNICA").Value) & ", '" & Replace(Rsº_Estrutura_Item.Fields("DS_MATERIAL_FICHA_TECNICA").Value & "", "'", "''") & "', '" & Replace(Rsº_Estrutura_Item.Fields("DS_ABREVIATURA_FICHA_TECNICA").Value & "", "'", "''") & "', GETDATE(),   GETDATE(),      " & Replace(CType(NrQuantidade, Double), ",", ".") & ", " & Replace(CType(Rsº_Estrutura_Item.Fields("VL_VENDA_FICHA_TECNICA").Value, Double), ",", ".") & ", " & Replace(CType(NrQuantidade * CType(Rsº_Estrutura_Item.Fields("VL_VENDA_FICHA_TECNICA").Value, Double), Double), ",", ".") & ")")

                        ' Method 3 reports success only after a row has actually been inserted.
                        If Nr_Metodo_Gerar_Item_Requisicao = 3 Then Gerar_Produtos_Ficha_Tecnica_Faturar = True

                        Cod_Item += 1

                        Rsº_Estrutura_Item.MoveNext()

                    End While

                End If

                ' Reached whether or not any component matched, so the recordset is closed on both
                ' paths.
                Rsº_Estrutura_Item.Close()
                Rsº_Estrutura_Item = Nothing
            End If


        Catch ex As Exception
            ' The return keeps whatever was set before the failure, so method 2, or method 3 after
            ' one insert, can still return True with only part of the items written.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Function


End Class
