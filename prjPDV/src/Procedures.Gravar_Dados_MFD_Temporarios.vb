' Loads a fixed-width MFD export into two per-user temporary audit tables, and opens the customer
' screen chosen in the user's settings. The file is read top to bottom: an E01 record sets the ECF
' serial and clears this user's earlier temporary rows, E14 records become coupon headers and E15
' records become coupon items. The serial, current coupon number and item counter carry over from
' line to line, so record order matters. After the loop, message boxes report barcodes with no
' material and coupons missing from TBL_PDV, while labels on frm_Principal show progress, success
' or failure.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports DirectShowLib
Imports DirectShowLib.BDA
Imports System.Management
Imports MRG.Controls.UI
Imports System.ComponentModel.DataAnnotations
Imports System.Reflection
Imports Mivorio.Empresarial.DBO

Partial Module Procedures

    ''' <summary>
    ''' Turns a numeric field into SQL literal text using invariant culture, so leading zeros and
    ''' spaces drop away. For example, " 000042" becomes "42" and "0001.500" becomes "1.500". An
    ''' empty or non-numeric value throws, which ends the load in the caller's Catch.
    ''' </summary>
    Private Function Numero_Sql(valor As String) As String
        Return Decimal.Parse(valor, NumberStyles.Number, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

    Public Sub Gravar_Dados_MFD_Temporarios(caminho As String)
        '-----------------------------------------------------------------------------------
        ' Essa Rotina Salva Dados Temporarios da MFD
        '-----------------------------------------------------------------------------------
        Try

            frm_Principal.st_Status.Text = "Aguarde... Gravando dados MFD."
            frm_Principal.lbl_Produto.Text = "Aguarde... Gravando dados MFD."

            ' The whole file is read at once, and a missing or unreadable path goes straight to
            ' the Catch.
            Dim dadosMFD As String() = System.IO.File.ReadAllLines(caminho)

            ' Leio ate o fim do Arquivo
            Dim linha As String = ""
            ' Only E01 records set this value, and it is reused for every later E14 and E15 row.
            ' Rows that appear before any E01 are written with an empty serial.
            Dim Serie_ECF As String = String.Empty
            Dim COO As String = String.Empty
            Dim Ult_Cupom As String = String.Empty
            ' Together with Ult_Cupom, numbers the items within one coupon, and resets when the
            ' coupon number changes.
            Dim Item_Cupom As Long = 0
            Dim Data_Emissao As String = String.Empty
            Dim Total_Cupom As String = String.Empty
            Dim Situacao As String = String.Empty
            Dim CDC As String = String.Empty
            Dim CNC As String = String.Empty

            Dim Cd_Produto As String = String.Empty
            Dim Desc_Produto As String = String.Empty
            Dim Unidade As String = String.Empty
            Dim Qdte As String = String.Empty
            Dim Decimal_Qtde As String = String.Empty
            Dim TPST As String = String.Empty
            Dim CST_x_ECF As String = String.Empty
            Dim Desconto_Item As String = String.Empty
            Dim ICMS As String = String.Empty
            Dim Cancelado As String = String.Empty
            ' Becomes "INSERIR" when the coupon has no match in TBL_PDV. It is reset to "Ok" on
            ' every E14 record.
            Dim X_Inserir As String = "Ok"
            Dim Possui_Produtos_nao_Localizados As Boolean = False
            Dim CD_Barra As String = String.Empty
            Dim DAC As String = String.Empty
            Dim ACR As String = String.Empty
            Dim QTD As String = String.Empty
            Dim VRU As String = String.Empty
            Dim VLT As String = String.Empty
            Dim Aliq As String = String.Empty
            Dim CST As String = String.Empty
            Dim BST As String = String.Empty
            ' Collects unresolved barcodes, one per line, for the closing warning.
            Dim Produtos_erros As String = String.Empty

            For Each linha In dadosMFD

                linha = linha.ToString

                ' Mid is 1-based, and the first three characters give the record type.
                If Mid(linha, 1, 3) = "E01" Then

                    'Informações de Fechamento da ECF
                    Serie_ECF = Mid(linha, 4, 20)   'Número de Série de ECF 20
                    ' The delete is scoped to the current user. If the file holds more than one
                    ' E01 record, each one also removes rows loaded from earlier records.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM dbo.TMP_PDV_AUDITORIA_CAT WHERE CD_USUARIO = " & Codigo_Usuario)
                    RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM dbo.TMP_PDV_AUDITORIA_CAT_ITENS WHERE CD_USUARIO = " & Codigo_Usuario)

                End If

                If Mid(linha, 1, 3) = "E14" Then

                    'Dados de fechamento do cupom - CAT52 e Item da Venda

                    CDC = Mid(linha, 47, 6)
                    COO = Mid(linha, 53, 6)
                    Data_Emissao = Mid(linha, 59, 8)
                    ' The decimal is rebuilt with a comma, so CDbl depends on the current culture
                    ' using a comma as its decimal separator. For example, "000000001234" and "56"
                    ' give 1234.56, which the INSERT later turns back into "1234.56".
                    Total_Cupom = CDbl(Mid(linha, 109, 12) + "," + Mid(linha, 121, 2))
                    Situacao = IIf(Mid(linha, 123, 1) = "S", "CANCELADO", "FATURADO")
                    ' Discount and surcharge each use 11 integer digits plus 2 decimals, read from
                    ' positions 81 and 95.
                    DAC = CDbl(Mid(linha, 81, 11) + "," + Mid(linha, 92, 2))
                    ACR = CDbl(Mid(linha, 95, 11) + "," + Mid(linha, 106, 2))
                    CNC = Mid(linha, 178, 14)
                    X_Inserir = "Ok"

                    ' The coupon number is normalised with leading zeros dropped, and quotes in
                    ' the serial are doubled before the lookup.
                    If Busca_Count("TBL_PDV", "NR_CUPOM_FISCAL = " & Numero_Sql(COO) & " AND NR_SERIE = '" & Replace(Serie_ECF, "'", "''") & "'") = 0 Then
                        X_Inserir = "INSERIR"
                    End If

                    ' A header row is written only when the counter and COO convert to positive
                    ' values and a date is present. The TBL_PDV check above still runs for coupons
                    ' that are skipped here.
                    If ToInteger(CDC, 0) > 0 AndAlso ToInteger(COO, 0) > 0 AndAlso Data_Emissao.Trim <> "" Then
                        ' The date field is YYYYMMDD. Its day, month and year are split out,
                        ' parsed by CDate as dd/MM/yyyy, and sent as yyyy/MM/dd with CONVERT style
                        ' 102.
                        RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO dbo.TMP_PDV_AUDITORIA_CAT (CD_USUARIO, " &
                              "             NR_SERIE_IMPRESSORA, " &
                              "             NR_CUPOM, " &
                              "             DT_CUPOM_FISCAL, " &
                              "                                                                                                                                                " &
                              "                VL_TOTAL_CUPOM, " &
                              "                                  DS_STATUS, " &
                              "         VL_DESCONTO, " &
                              "                                 VL_ACRESCIMO, " &
                              "                                 X_INSERIR, " &
                              "           NR_CNPJ_CPF, " &
                              "        NR_CONTADOR) " &
                              "VALUES " &
                              "                          ( " & Codigo_Usuario & ", '" &
                              Replace(Serie_ECF, "'", "''") & "', " &
                              Numero_Sql(COO) & ", " &
                              "CONVERT(DATETIME, " &
                              "'" & Format(CDate(Data_Emissao.Substring(6, 2) + "/" + Data_Emissao.Substring(4, 2) + "/" + Data_Emissao.Substring(0, 4)), "yyyy/MM/dd") & "', 102), " &
                              Replace(CDbl(Total_Cupom), ",", ".") & ", '" &
                              Situacao & "', " &
                              Replace(CDbl(DAC), ",", ".") & ", " &
                              Replace(CDbl(ACR), ",", ".") & ", '" &
                              X_Inserir & "', '" &
                              Replace(CNC, "'", "''") & "', " &
                              Numero_Sql(CDC) & ")")

                    End If

                    'Verifica se campo está diferente de Ok
                    If Trim(X_Inserir) <> "Ok" Then
                        ' Set for any coupon found missing from TBL_PDV, including headers that
                        ' were skipped by the validity check.
                        Possui_Produtos_nao_Localizados = True
                    End If

                End If


                If Mid(linha, 1, 3) = "E15" Then


                    COO = Mid(linha, 47, 6)

                    ' A new coupon number restarts the item counter. The numbers are compared
                    ' trimmed.
                    If Trim(COO) <> Trim(Ult_Cupom) Then
                        Ult_Cupom = COO
                        Item_Cupom = 0
                    End If

                    Item_Cupom = Item_Cupom + 1

                    ' The counter can only move forward to the item number printed in the file.
                    ' For example, a counter of 2 with a field of "005" becomes 5, while a field
                    ' of "001" leaves it at 2. A non-numeric field throws and ends the whole load.
                    If CDbl(Mid(linha, 59, 3)) > 0 Then
                        If Item_Cupom < CDbl(Mid(linha, 59, 3)) Then
                            Item_Cupom = CLng(CDbl(Mid(linha, 59, 3)))
                        End If
                    End If

                    CD_Barra = String.Empty

                    CD_Barra = Trim(Mid(linha, 62, 14))

                    ' Codes longer than 10 characters, such as a 13-digit barcode, are looked up
                    ' in TBL_MATERIAIS. Shorter codes are used directly as the material code.
                    If Len(CD_Barra) > 10 Then
                        Cd_Produto = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", "CD_MATERIAL", "TBL_MATERIAIS", "CD_CODBARRA = '" & Replace(Trim(Mid(linha, 62, 14)), "'", "''") & "'", "", "", False)
                    Else
                        Cd_Produto = Trim(Mid(linha, 62, 14))
                    End If

                    Desc_Produto = Trim(Mid(linha, 76, 100))
                    Unidade = Trim(Mid(linha, 183, 3))
                    ' The quantity field has 7 digits, and the digit at position 266 gives how
                    ' many of them are decimals. For example, "0001500" with 3 decimals gives
                    ' 7-3=4 integer digits, so "0001.500" becomes 1.5.
                    Qdte = CDbl(7) - CDbl(Mid(linha, 266, 1))
                    'Quantidades tem 7 e 8 digitos (inteiro e decimal)
                    QTD = Mid(linha, 176, Qdte) + "." + Right(Mid(linha, 176, 7), 7 - Qdte)
                    ' The unit price works the same way over 8 digits, using position 267. For
                    ' example, "00001250" with 2 decimals gives "000012.50".
                    Decimal_Qtde = CDbl(8) - CDbl(Mid(linha, 267, 1))
                    VRU = Mid(linha, 186, Decimal_Qtde) + "." + Right(Mid(linha, 186, 8), 8 - Decimal_Qtde)
                    ' The item total and item discount use 6 integer digits plus 2 decimals, with
                    ' a comma joined in for a culture-dependent CDbl.
                    VLT = CDbl(Mid(linha, 194, 6) + "," + Mid(linha, 200, 2))
                    Desconto_Item = CDbl(Mid(linha, 202, 6) + "," + Mid(linha, 208, 2))
                    Aliq = Mid(linha, 210, 12) + "." + Mid(linha, 222, 2)
                    CST = Mid(linha, 224, 7)
                    ' Base and rate stay at "0" unless the tax code marks a taxed item with "T".
                    BST = 0
                    ICMS = 0
                    CST_x_ECF = "000"

                    ' The third character of the 7-character tax code gives the tax type.
                    TPST = Mid(CST, 3, 1)

                    If TPST = "T" Then

                        ' For "T" codes, characters 4–7 form the rate as NN,NN, and the aliquot
                        ' field is copied into ICMS.
                        BST = Mid(CST, 4, 2) + "," + Mid(CST, 6, 2)
                        ICMS = Aliq
                        CST_x_ECF = "000"

                    End If

                    ' These checks run after the "T" branch and override it. CST_x_ECF is reset
                    ' per item, so a code matching no branch keeps "000".
                    If Mid(CST, 1, 1) = "F" Or Trim(Mid(CST, 1, 1)) = "" Then
                        CST_x_ECF = "060"
                    End If

                    If Mid(CST, 1, 1) = "I" Then
                        CST_x_ECF = "000"
                    End If
                    If Mid(CST, 1, 1) = "N" Then
                        CST_x_ECF = "000"
                    End If

                    ' The character at position 231 marks a cancelled item.
                    Cancelado = IIf(Mid(linha, 231, 1) = "S", "SIM", "NAO")

                    ' An unresolved barcode gets material "0" so Numero_Sql does not throw. It is
                    ' added to the warning list only if the accumulated text does not already
                    ' contain it.
                    If Trim(Cd_Produto) = "" Then
                        Cd_Produto = "0"

                        If Not Trim(Produtos_erros).Contains(CD_Barra) Then
                            Produtos_erros = Produtos_erros & ControlChars.NewLine & CD_Barra
                        End If
                    End If

                    ' Values pair with columns by position, so VL_TOTAL gets Aliq, VL_BASE_ICMS
                    ' gets ICMS, AL_ICMS gets BST, and the last two columns get VLT and
                    ' Desconto_Item. Any added column must keep both lists aligned.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO dbo.TMP_PDV_AUDITORIA_CAT_ITENS (CD_USUARIO, " &
                                    "             NR_SERIE_IMPRESSORA, " &
                                    "             NR_CUPOM_FISCAL, " &
                                    "       CD_ITEM, " &
                                    "              CD_MATERIAL, " &
                                    "         DS_PRODUTO, " &
                                    "          DS_UNIDADE, " &
                                    "         NR_QUANTIDADE, " &
                                    "        VL_UNITARIO, " &
                                    "        VL_TOTAL, " &
                                    "              CD_SITUACAO_TRIBUTARIA, " &
                                    "  NR_SITTRIBUTARIA_ECF, " &
                                    "  VL_BASE_ICMS, " &
                                    "             AL_ICMS, " &
                                    "          X_CANCELADO, " &
                                    "                      VL_DESCONTO_ITEM, " &
                                    "                           VL_ACRESCIMO_ITEM) " &
                                  "VALUES " &
                                    "                                ( " & Codigo_Usuario & ", '" &
                                    Replace(Serie_ECF, "'", "''") & "', " &
                                    Numero_Sql(COO) & ", " &
                                    Item_Cupom & ", " &
                                    Numero_Sql(Cd_Produto) & ", '" &
                                    Replace(Desc_Produto, "'", "''") & "', '" &
                                    Replace(Unidade, "'", "''") & "', " &
                                    Numero_Sql(QTD) & ", " &
                                    Numero_Sql(VRU) & ", " &
                                    Numero_Sql(Aliq) & ", '" &
                                    CST_x_ECF & "', " &
                                    "    '" & Replace(TPST, "'", "''") & "', " &
                                    Numero_Sql(ICMS) & ", " &
                                    Replace(CDbl(BST), ",", ".") & ", '" &
                                    Cancelado & "', " &
                                    Replace(CDbl(VLT), ",", ".") & ", " &
                                    Replace(CDbl(Desconto_Item), ",", ".") & ")")

                End If

            Next



            ' Shown once after the whole file is processed, listing each collected barcode on its
            ' own line.
            If Trim(Produtos_erros) <> "" Then
                MsgBox("Os seguintes códigos de barras não foram encontrados no Cadastro de Produtos do Sistema: " & Produtos_erros, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

            If Possui_Produtos_nao_Localizados = True Then
                MsgBox("Existe Cupom registrado na ECF que não constam no Sistema. Verifique!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If


            frm_Principal.st_Status.Text = "Dados MFD Gravados Com Sucesso."
            frm_Principal.lbl_Produto.Text = "Dados MFD Gravados Com Sucesso."

            Exit Sub

        Catch ex As System.Exception

            ' Any read, parse or SQL error stops the loop. Rows already inserted stay in the
            ' temporary tables.
            frm_Principal.st_Status.Text = "Erro ao Gravar Dados MFD."
            frm_Principal.lbl_Produto.Text = "Erro ao Gravar Dados MFD."

            Trata_Erros(ex.Message + ControlChars.NewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, "", Nothing)

        End Try
    End Sub

    'Chamada de Clientes - Escolher modelo de Cadastro de Clientes
    Public Sub Get_Tela_Clientes(ByVal Cod_Tela As Long)

        Dim Tela As String = ""

        Try

            ' Only code 0 is handled, and any other value does nothing.
            Select Case Cod_Tela

                Case 0
                    frm_Principal.st_Status.Text = "Aguarde... Verificando Tela de Clientes Padrão."
                    'Resgatando o TBL_USUARIOS
                    Tela = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", "NR_TELA_CLIENTES_ABRIR", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)

                    ' The user's setting chooses the form: 0 opens the full customer form and 1
                    ' the simplified one, while other numbers open nothing. A non-numeric value,
                    ' such as an empty field, opens the search on frm_Clientes instead.
                    If IsNumeric(Tela) Then
                        Select Case Tela
                            Case 0
                                CentraMDIFilho_Modal(frm_Clientes, 1)
                            Case 1
                                CentraMDIFilho_Modal(frm_Clientes_Simplificado, 1)
                        End Select
                    Else
                        Centra_Pesquisa(frm_Clientes, "")
                    End If


            End Select

        Catch ex As System.Exception

            Trata_Erros(ex.Message + ControlChars.NewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, "", Nothing)

        End Try
    End Sub

End Module
