' Builds a SAT CF-e from the database views for one point-of-sale sale and reports whether every
' section could be built. The object is passed in by reference and filled in place. Control runs
' through fixed stages: header (company and branch), emitter, recipient, product items, service
' items, totals and payments. Each stage opens an ADODB recordset on the shared connection CnBanco
' through Abrir_RecordSet, copies fields into cfe.infCFe and closes it. Missing registration data
' shows a message box and leaves with False, and so does any exception, which goes to Trata_Erros,
' so cfe may already be partly filled when False comes back.
Imports nMivorio.SATCFe
Imports nMivorio.SATCFe.CFe

Partial Module Funcoes

    ''' <summary>
    ''' cfe is filled in place (items and payments are appended to its lists), so callers should
    ''' pass a fresh CFe for each sale. Cod_Lancamento is the CD_PDV key in every view query below.
    ''' assinatura becomes ide.signAC. codEquipamento is compared with NR_IMPRESSORA_SWEDA only to
    ''' decide how an exempt state registration is written.
    ''' </summary>
    Function Monta_Dados_Venda(ByRef cfe As nMivorio.SATCFe.CFe.CFe, ByVal Cod_Lancamento As Integer, ByVal assinatura As String, codEquipamento As Integer, NR_IMPRESSORA_SWEDA As Integer) As Boolean
        ' The result starts as False, so every Exit Function taken before the final assignment
        ' returns False without further handling.
        Monta_Dados_Venda = False
        Try
            ' These holders are declared once but replaced with New for each item inside the
            ' loops. Each det entry therefore gets its own objects; reusing one instance across
            ' items would make all of them share the last values written.
            Dim Det As New CFeInfCFeDet
            Dim Prod As New CFeInfCFeDetProd
            Dim Imposto As New CFeInfCFeDetImposto
            Dim ICMS As New CFeInfCFeDetImpostoICMS

            Dim ICMS00 As New CFeInfCFeDetImpostoICMSICMS00
            Dim ICMS40 As New CFeInfCFeDetImpostoICMSICMS40
            Dim ICMSSN102 As New CFeInfCFeDetImpostoICMSICMSSN102
            Dim ICMSSN900 As New CFeInfCFeDetImpostoICMSICMSSN900

            Dim ISSQN As New CFeInfCFeDetImpostoISSQN

            Dim PISAliq As New CFeInfCFeDetImpostoPISPISAliq
            Dim PISNT As New CFeInfCFeDetImpostoPISPISNT
            Dim PISOutr As New CFeInfCFeDetImpostoPISPISOutr
            Dim PISQtde As New CFeInfCFeDetImpostoPISPISQtde
            Dim PISSN As New CFeInfCFeDetImpostoPISPISSN
            Dim PISST As New CFeInfCFeDetImpostoPISST

            Dim COFINSAliq As New CFeInfCFeDetImpostoCOFINSCOFINSAliq
            Dim COFINSNT As New CFeInfCFeDetImpostoCOFINSCOFINSNT
            Dim COFINSOutr As New CFeInfCFeDetImpostoCOFINSCOFINSOutr
            Dim COFINSQtde As New CFeInfCFeDetImpostoCOFINSCOFINSQtde
            Dim COFINSSN As New CFeInfCFeDetImpostoCOFINSCOFINSSN
            Dim COFINSST As New CFeInfCFeDetImpostoCOFINSST

            Dim Pgto As New CFeInfCFeMP

            Dim rss_Cabecalho As New ADODB.Recordset
            Dim rss_Configuracao_SAT As New ADODB.Recordset

            Dim SQL As String = String.Empty
            Dim Cod_Empresa As String = String.Empty
            Dim Cod_Filial As String = String.Empty
            Dim DS_CNPJ As String = String.Empty
            Dim DS_IE As String = String.Empty
            Dim NR_IM As String = String.Empty
            Dim Ctd_Itens As Integer = 0
            Dim Tipo_Integracao_NCFe As Long = 0
            Dim Gera_Grupo_Destinatario_NFCe As Boolean = False
            Dim Existe_Servico As Boolean = False
            Dim Cod_Cliente As Long = 0

            '----------------------------------------------------------------
            '   Dados do Cabeçalho do Documento para montagem do Arquivo
            '----------------------------------------------------------------
            Dim rst_Cabecalho As New ADODB.Recordset
            ' A client-side cursor is used for every recordset here because the later RecordCount
            ' > 0 checks need a real row count, which ADO gives with adUseClient.
            With rst_Cabecalho
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            SQL = "SELECT * FROM DBO.SEL_NFCE_CABECALHO WHERE CD_PDV = " & Cod_Lancamento
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rst_Cabecalho, SQL)
            SQL = String.Empty
            ' The header view must return a row for this sale; if it does not, reading the field
            ' raises and the Catch returns False. Cod_Empresa and Cod_Filial are kept for the
            ' per-item printer configuration lookup of indRegra.
            Cod_Empresa = rst_Cabecalho.Fields("CD_EMPRESA").Value
            Cod_Filial = rst_Cabecalho.Fields("CD_FILIAL").Value
            rst_Cabecalho.Close()
            rst_Cabecalho = Nothing
            '----------------------------------------------------------------


            frm_Principal.st_Status.Text = "Aguarde... Gerando dados do Emitente."
            '----------------------------------------------------------------
            '   Dados para montagem do Emitente
            '----------------------------------------------------------------
            Dim rst_Dados_Emitente As New ADODB.Recordset
            With rst_Dados_Emitente
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            SQL = "SELECT * FROM DBO.SEL_NFCE_EMITENTE WHERE CD_PDV = " & Cod_Lancamento
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rst_Dados_Emitente, SQL)
            SQL = String.Empty

            ' Strips the mask from the emitter's registration number, e.g. "11.222.333/0001-44"
            ' becomes "11222333000144", so its length can tell a CPF (11 digits) from a CNPJ (14
            ' digits).
            DS_CNPJ = Replace(Replace(Replace(rst_Dados_Emitente.Fields("CNPJ").Value, ".", ""), "-", ""), "/", "")

            Dim DS_Tam_CPF_CNPJ As Integer = Len(DS_CNPJ)
            ' An 11-digit CPF is left-padded with "000" to fill the 14-digit CNPJ field, e.g.
            ' "12345678901" becomes "00012345678901".
            Select Case DS_Tam_CPF_CNPJ
                Case 11 'CPF
                    cfe.infCFe.emit.CNPJ = "000" & DS_CNPJ
                Case 14 'CNPJ
                    cfe.infCFe.emit.CNPJ = DS_CNPJ
            End Select

            DS_IE = Replace(Replace(Replace(rst_Dados_Emitente.Fields("IE").Value, ".", ""), "-", ""), "/", "")

            ' The municipal registration (IM) is required only when the sale has at least one
            ' service row. A null IM aborts with False. An empty one is accepted and simply leaves
            ' emit.IM unset.
            If Busca_Count("SEL_NFCE_SERVICOS", "CD_PDV = " & Cod_Lancamento) > 0 Then
                If IsDBNull(rst_Dados_Emitente.Fields("IM").Value) Then
                    MsgBox("Número da Inscrição Municipal não informada no Cadastro do Emitente!" & vbNewLine & "Verifique o Cadastro do Emitente.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Function
                Else
                    If Len(rst_Dados_Emitente.Fields("IM").Value) > 0 Then
                        NR_IM = rst_Dados_Emitente.Fields("IM").Value
                    End If
                End If
            End If

            ' CRT 1 sets the flag that later makes every product's ICMS come from CSOSN (the
            ' Simples Nacional codes in the message further down) instead of CST.
            If rst_Dados_Emitente.Fields("CRT").Value = 1 Then
                Gera_Grupo_Destinatario_NFCe = True
            End If

            ' The layout version is read for the company and branch held in Variaveis, not for
            ' Cod_Empresa and Cod_Filial read from this sale's header.
            cfe.infCFe.versaoDadosEnt = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_LAYOUT", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)

            ' The issuer CNPJ in ide comes from the global Variaveis.DS_CNPJ_Emissor, while
            ' emit.CNPJ comes from the emitter view, so the two may differ.
            cfe.infCFe.ide.CNPJ = Variaveis.DS_CNPJ_Emissor
            cfe.infCFe.ide.signAC = assinatura
            ' The register number is zero-padded to three digits, e.g. 7 becomes "007".
            cfe.infCFe.ide.numeroCaixa = Format(rst_Dados_Emitente.Fields("numeroCaixa").Value, "000")
            ' This repeats the 14-digit case and also covers any length other than 11 or 14. Only
            ' an 11-digit CPF keeps the "000"-padded form set above.
            If DS_Tam_CPF_CNPJ <> 11 Then cfe.infCFe.emit.CNPJ = DS_CNPJ
            ' Only for the equipment matching NR_IMPRESSORA_SWEDA is the word "ISENTO" replaced by
            ' twelve zeros before padding.
            If codEquipamento = NR_IMPRESSORA_SWEDA Then
                If Trim(DS_IE) = "ISENTO" Then
                    DS_IE = "000000000000"
                End If
            End If

            ' The state registration is left-padded with zeros to 12 characters, e.g. "123456789"
            ' becomes "000123456789". Longer text is kept as it is.
            cfe.infCFe.emit.IE = DS_IE.PadLeft(12, "0"c)

            If Trim(NR_IM) <> "" Then
                cfe.infCFe.emit.IM = NR_IM
            End If
            ' The ISSQN apportionment indicator is always "N" here, whatever the emitter data
            ' says.
            cfe.infCFe.emit.indRatISSQN = "N"

            rst_Dados_Emitente.Close()
            rst_Dados_Emitente = Nothing
            '----------------------------------------------------------------

            '----------------------------------------------------------------
            '   Dados para montagem do Destinatário
            '----------------------------------------------------------------
            Dim Cod_Cliente_tbl_PDV As Long = 0
            Dim CD_CLASSIFICACAO_PDV As String = "0"
            ' The customer of the sale is read from TBL_PDV. Its classification is then read from
            ' TBL_ENTIDADES with the customer code concatenated unquoted into the condition.
            Cod_Cliente_tbl_PDV = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_CLIENTE", "TBL_PDV", "CD_PDV = " & Cod_Lancamento, "", "", False)
            CD_CLASSIFICACAO_PDV = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_CLASSIFICACAO", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cod_Cliente_tbl_PDV, "", "", False)

            ' The classification is concatenated unquoted into the next condition, so the lookup
            ' runs only when it is numeric.
            If IsNumeric(CD_CLASSIFICACAO_PDV) Then
                Dim Gera_Grupo_Destinatario_NFe As Boolean = CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_GERA_GRUPO_DESTINATARIO_NFCE", "TBL_ENTIDADES_CLASSIFICACAO", "CD_CLASSIFICACAO = " & CD_CLASSIFICACAO_PDV, "", "", False))
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando dados Destinatário."
            ' Two ways to fill the recipient. When a CPF/CNPJ was typed on the receipt, the data
            ' typed at the sale (CNPJ_PDV, xNome_PDV) is used together with a delivery address.
            ' Otherwise, the registered customer or the sale data is used, and no delivery group
            ' is created.
            If InformouCpfCnpjNoCupom(Cod_Lancamento) Then
                Dim Rst_Destinatario As New ADODB.Recordset
                With Rst_Destinatario
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                SQL = "SELECT * FROM DBO.SEL_NFCE_DESTINATARIO WHERE CD_PDV = " & Cod_Lancamento
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Destinatario, SQL)
                SQL = String.Empty
                ' With no recipient row, dest is left untouched and Cod_Cliente stays 0.
                If Rst_Destinatario.RecordCount > 0 Then

                    Cod_Cliente = Rst_Destinatario.Fields("CD_DESTINATARIO").Value

                    Dim xEndereco_PDV As String = ""
                    If Not IsDBNull(Rst_Destinatario.Fields("xEndereco_PDV").Value) Then
                        xEndereco_PDV = Mid(Rst_Destinatario.Fields("xEndereco_PDV").Value, 1, 60)
                    End If

                    ' Removes dots, slashes and dashes so the length can classify the document,
                    ' e.g. "123.456.789-01" becomes 11 digits and is sent as a CPF.
                    Dim CNPJ_PDV As String = Replace(Rst_Destinatario.Fields("CNPJ_PDV").Value, ".", "")
                    CNPJ_PDV = Replace(CNPJ_PDV, "/", "")
                    CNPJ_PDV = Replace(CNPJ_PDV, "-", "")

                    ' A foreign recipient (UF "EX") is always sent as CNPJ whatever its length.
                    ' Otherwise a length other than 11 or 14 leaves tipoDoc and numDoc unset.
                    If Rst_Destinatario.Fields("UF").Value <> "EX" Then

                        Dim DS_Tamanho As Integer = Len(CNPJ_PDV)
                        'verificar se é cpf ou cnpj

                        Select Case DS_Tamanho
                            Case 11 'CPF
                                cfe.infCFe.dest.tipoDoc = TipoDocumento.CPF
                                cfe.infCFe.dest.numDoc = CNPJ_PDV

                            Case 14 'CNPJ
                                cfe.infCFe.dest.tipoDoc = TipoDocumento.CNPJ
                                cfe.infCFe.dest.numDoc = CNPJ_PDV

                        End Select
                    Else
                        cfe.infCFe.dest.tipoDoc = TipoDocumento.CNPJ
                        cfe.infCFe.dest.numDoc = CNPJ_PDV


                    End If

                    ' Names and address parts are cut to their first 60 characters with Mid.
                    cfe.infCFe.dest.xNome = Mid(Rst_Destinatario.Fields("xNome_PDV").Value, 1, 60)

                    frm_Principal.st_Status.Text = "Aguarde... Gerando dados do Endereço do Destinatário."

                    ' The delivery group exists only in this branch, so a sale without a CPF/CNPJ
                    ' on the receipt never carries entrega.
                    cfe.infCFe.entrega = New nMivorio.SATCFe.CFe.CFeInfCFeEntrega

                    cfe.infCFe.entrega.xLgr = xEndereco_PDV

                    If Not IsDBNull(Rst_Destinatario.Fields("nro").Value) Then
                        cfe.infCFe.entrega.nro = (Mid(Rst_Destinatario.Fields("nro").Value, 1, 60))
                    End If

                    If Not IsDBNull(Rst_Destinatario.Fields("xCpl").Value) Then
                        If Trim(Rst_Destinatario.Fields("xCpl").Value) <> "" Then
                            cfe.infCFe.entrega.xCpl = (Mid(Rst_Destinatario.Fields("xCpl").Value, 1, 60))
                        End If
                    End If

                    cfe.infCFe.entrega.xBairro = Rst_Destinatario.Fields("xBairro").Value

                    ' For a foreign recipient the city is written as "EXTERIOR" instead of the
                    ' registered xMun, while UF keeps "EX".
                    If Rst_Destinatario.Fields("UF").Value <> "EX" Then
                        cfe.infCFe.entrega.xMun = Rst_Destinatario.Fields("xMun").Value
                    Else
                        cfe.infCFe.entrega.xMun = "EXTERIOR"
                    End If

                    cfe.infCFe.entrega.UF = Rst_Destinatario.Fields("UF").Value

                End If
                Rst_Destinatario.Close()
                Rst_Destinatario = Nothing
            Else
                Dim Rst_Destinatario As New ADODB.Recordset
                With Rst_Destinatario
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                SQL = "SELECT * FROM DBO.SEL_NFCE_DESTINATARIO WHERE CD_PDV = " & Cod_Lancamento
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Destinatario, SQL)
                SQL = String.Empty
                If Rst_Destinatario.RecordCount > 0 Then

                    Dim CNPJ_DEST As String

                    Cod_Cliente = Rst_Destinatario.Fields("CD_DESTINATARIO").Value

                    ' The registered CNPJ and the one typed at the sale are compared as stored,
                    ' masks included. Any difference, even in formatting only, sends the code to
                    ' the else branch, which uses the sale's document and name.
                    If Rst_Destinatario.Fields("CNPJ").Value = Rst_Destinatario.Fields("CNPJ_PDV").Value Then
                        CNPJ_DEST = Replace(Rst_Destinatario.Fields("CNPJ").Value, ".", "")
                        CNPJ_DEST = Replace(CNPJ_DEST, "/", "")
                        CNPJ_DEST = Replace(CNPJ_DEST, "-", "")
                        If Rst_Destinatario.Fields("UF").Value <> "EX" Then

                            Dim DS_Tamanho As Integer = Len(CNPJ_DEST)
                            'verificar se é cpf ou cnpj

                            Select Case DS_Tamanho
                                Case 11 'CPF
                                    cfe.infCFe.dest.tipoDoc = TipoDocumento.CPF
                                    cfe.infCFe.dest.numDoc = CNPJ_DEST

                                Case 14 'CNPJ
                                    cfe.infCFe.dest.tipoDoc = TipoDocumento.CNPJ
                                    cfe.infCFe.dest.numDoc = CNPJ_DEST

                            End Select
                        Else
                            cfe.infCFe.dest.tipoDoc = TipoDocumento.CNPJ
                            cfe.infCFe.dest.numDoc = CNPJ_DEST

                        End If

                        cfe.infCFe.dest.xNome = Mid(Rst_Destinatario.Fields("xNome").Value, 1, 60)

                        frm_Principal.st_Status.Text = "Aguarde... Gerando dados do Endereço do Destinatário."
                    Else
                        ' When the typed document differs from the registered one, the typed
                        ' document and xNome_PDV win. Here there is no foreign-recipient case, so
                        ' only 11 or 14 digits fill dest.
                        CNPJ_DEST = Replace(Rst_Destinatario.Fields("CNPJ_PDV").Value, ".", "")
                        CNPJ_DEST = Replace(CNPJ_DEST, "/", "")
                        CNPJ_DEST = Replace(CNPJ_DEST, "-", "")
                        Dim DS_Tamanho As Integer = Len(CNPJ_DEST)
                        'verificar se é cpf ou cnpj

                        Select Case DS_Tamanho
                            Case 11 'CPF
                                cfe.infCFe.dest.tipoDoc = TipoDocumento.CPF
                                cfe.infCFe.dest.numDoc = CNPJ_DEST

                            Case 14 'CNPJ
                                cfe.infCFe.dest.tipoDoc = TipoDocumento.CNPJ
                                cfe.infCFe.dest.numDoc = CNPJ_DEST

                        End Select
                        cfe.infCFe.dest.xNome = Mid(Rst_Destinatario.Fields("xNome_PDV").Value, 1, 60)
                    End If

                End If
                Rst_Destinatario.Close()
                Rst_Destinatario = Nothing
            End If

            '----------------------------------------------------------------

            '----------------------------------------------------------------
            '   Dados dos Produtos que compõe o Documento
            '----------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Produtos - NFe."
            Dim rst_Produto As New ADODB.Recordset
            With rst_Produto
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            ' Cancelled items (X_CANCELADO not 0) are left out, so they neither get an item number
            ' nor enter the CF-e.
            SQL = "SELECT * FROM DBO.SEL_NFCE_PRODUTOS WHERE CD_PDV = " & Cod_Lancamento & " AND  X_CANCELADO = 0  "
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rst_Produto, SQL)
            SQL = String.Empty
            If rst_Produto.RecordCount > 0 Then
                rst_Produto.MoveFirst()
                While Not rst_Produto.EOF

                    ' One counter numbers products and then services, so nItem is a single
                    ' sequence: with three products, the first service is item 4.
                    Ctd_Itens = Ctd_Itens + 1

                    Det = New CFeInfCFeDet

                    Det.nItem = Ctd_Itens

                    Prod = New CFeInfCFeDetProd

                    Select Case Tipo_Integracao_NCFe
                        Case 0 'CProd
                            Prod.cProd = rst_Produto.Fields("cProd").Value
                        Case 1 'Codigo_Identificacao
                            If IsDBNull(rst_Produto.Fields("CD_IDENTIFICACAO").Value) Then
                                MsgBox("Código de Identificação do Produto não Configurado." & vbNewLine & "Verifique o Cadastro de Materiais." & vbNewLine & "Código Produto: " & rst_Produto.Fields("cProd").Value & ": " & rst_Produto.Fields("xProd").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Function
                            Else
                                If Trim(rst_Produto.Fields("CD_IDENTIFICACAO").Value) = "" Then
                                    MsgBox("Código de Identificação do Produto não Configurado." & vbNewLine & "Verifique o Cadastro de Materiais." & vbNewLine & "Código Produto: " & rst_Produto.Fields("cProd").Value & ": " & rst_Produto.Fields("xProd").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Exit Function
                                Else
                                    Prod.cProd = rst_Produto.Fields("CD_IDENTIFICACAO").Value
                                End If
                            End If
                        Case 2 'Codigo_Fornecedor
                            Dim CD_MATERIAL_FORNECEDOR As String
                            CD_MATERIAL_FORNECEDOR = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_MATERIAL_FORNECEDOR", "TBL_MATERIAIS_FORNECEDOR", "CD_MATERIAL = " & rst_Produto.Fields("cProd").Value & " AND CD_FORNECEDOR = " & Cod_Cliente, "", "", False)
                            If Trim(CD_MATERIAL_FORNECEDOR) = "" Then
                                MsgBox("Código do Produto não Configurado para o Cliente." & vbNewLine & "Verifique o Cadastro de Materiais [Código do Produto no Fornecedor/Cliente]." & vbNewLine & "Código Produto: " & rst_Produto.Fields("cProd").Value & ": " & rst_Produto.Fields("xProd").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Function
                            Else
                                Prod.cProd = CD_MATERIAL_FORNECEDOR
                            End If
                    End Select
                    ' The barcode is cut to 14 characters; a null barcode becomes an empty string
                    ' rather than leaving cEAN unset.
                    If Not IsDBNull(rst_Produto.Fields("cEAN").Value) Then
                        Prod.cEAN = Mid(rst_Produto.Fields("cEAN").Value, 1, 14)
                    Else
                        Prod.cEAN = ""
                    End If
                    Prod.xProd = Mid(rst_Produto.Fields("xProd").Value, 1, 120)


                    ' NCM falls back to the genero field. With neither, the sale is aborted with
                    ' False and no later item is processed.
                    If Not IsDBNull(rst_Produto.Fields("NCM").Value) Then
                        Prod.NCM = rst_Produto.Fields("NCM").Value
                    ElseIf Not IsDBNull(rst_Produto.Fields("genero").Value) Then
                        Prod.NCM = rst_Produto.Fields("genero").Value
                    Else
                        MsgBox("Gênero do Produto não Configurado. Entre no Cadastro de Materiais para Corrigir.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Exit Function
                    End If

                    ' The CFOP mask is removed, e.g. "5.102" becomes "5102".
                    Prod.CFOP = Replace(rst_Produto.Fields("CFOP").Value, ".", "")
                    Prod.uCom = Trim(rst_Produto.Fields("uCom").Value)
                    ' Format follows the current culture, so a decimal comma is swapped for a dot:
                    ' a quantity of 2.5 formats as "2,5000" under pt-BR and is sent as "2.5000".
                    Prod.qCom = Replace(Format(CDbl(rst_Produto.Fields("qCom").Value), "0.0000"), ",", ".")
                    Prod.vUnCom = Replace(Format(CDbl(rst_Produto.Fields("vUnCom").Value), "0.00"), ",", ".")
                    ' A configured value of False gives indRegra "T". Any other value gives "A".
                    Prod.indRegra = IIf(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_PADRAO_CALCULO_ICMS", "TBL_PDV_IMPRESSORAS", "CD_EMPRESA = " & Cod_Empresa & " AND CD_FILIAL = " & Cod_Filial & " AND CD_IMPRESSORA = " & Nr_Codigo_Impressora_PDV, "", "", False) = "False", "T", "A")

                    ' Discount and other charges are written only when positive, so a zero value
                    ' leaves the element out of the item.
                    If CDbl(rst_Produto.Fields("vDesc").Value) > 0 Then
                        Prod.vDesc = Replace(Format(CDbl(rst_Produto.Fields("vDesc").Value), "0.00"), ",", ".")
                    End If
                    If CDbl(rst_Produto.Fields("vOutro").Value) > 0 Then
                        Prod.vOutro = Replace(Format(CDbl(rst_Produto.Fields("vOutro").Value), "0.00"), ",", ".")
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Gerando Impostos - ICMS."

                    Imposto = New CFeInfCFeDetImposto

                    ' The approximate tax total of the item (vTotTrib) is sent with two decimals
                    ' in vItem12741.
                    Imposto.vItem12741 = Replace(Format(CDbl(rst_Produto.Fields("vTotTrib").Value), "0.00"), ",", ".")

                    ICMS = New CFeInfCFeDetImpostoICMS

                    ' When the CRT flag is not set, ICMS is chosen by CST: 00, 20 and 90 use
                    ' ICMS00 with its rate; 40, 41, 50 and 60 use ICMS40. Another CST leaves
                    ' IcmsNormaleST empty.
                    If Not Gera_Grupo_Destinatario_NFCe = True Then
                        If rst_Produto.Fields("CST").Value = "00" Or _
                           rst_Produto.Fields("CST").Value = "20" Or _
                           rst_Produto.Fields("CST").Value = "90" Then

                            ICMS00 = New CFeInfCFeDetImpostoICMSICMS00
                            ICMS00.Orig = rst_Produto.Fields("orig").Value
                            ICMS00.CST = rst_Produto.Fields("CST").Value
                            ICMS00.pICMS = Replace(Format(CDbl(rst_Produto.Fields("pICMS").Value), "0.00"), ",", ".")

                            ICMS.IcmsNormaleST = ICMS00

                        ElseIf rst_Produto.Fields("CST").Value = "40" Or _
                               rst_Produto.Fields("CST").Value = "41" Or _
                               rst_Produto.Fields("CST").Value = "50" Or _
                               rst_Produto.Fields("CST").Value = "60" Then
                            ' ICMS40 carries only origin and CST, no rate or base.
                            ICMS40 = New CFeInfCFeDetImpostoICMSICMS40
                            ICMS40.Orig = rst_Produto.Fields("orig").Value
                            ICMS40.CST = rst_Produto.Fields("CST").Value

                            ICMS.IcmsNormaleST = ICMS40
                        End If
                    Else

                        ' Under CRT 1, CSOSN 102, 300, 400 and 500 share the ICMSSN102 group
                        ' without a rate, and 900 uses ICMSSN900 with pICMS. Any other CSOSN lists
                        ' the accepted codes and aborts with False.
                        Select Case rst_Produto.Fields("CSOSN").Value
                            Case "102", "300", "400", "500"

                                ICMSSN102 = New CFeInfCFeDetImpostoICMSICMSSN102
                                ICMSSN102.Orig = rst_Produto.Fields("orig").Value
                                ICMSSN102.CSOSN = rst_Produto.Fields("CSOSN").Value

                                ICMS.IcmsNormaleST = ICMSSN102

                            Case "900"

                                ICMSSN900 = New CFeInfCFeDetImpostoICMSICMSSN900
                                ICMSSN900.Orig = rst_Produto.Fields("orig").Value
                                ICMSSN900.CSOSN = rst_Produto.Fields("CSOSN").Value
                                ICMSSN900.pICMS = Replace(Format(CDbl(rst_Produto.Fields("pICMS").Value), "0.00"), ",", ".")

                                ICMS.IcmsNormaleST = ICMSSN900

                            Case Else

                                MsgBox("Situação Tributária da Natureza do Estoque não Configurada [EMPRESA SIMPLES NACIONAL]." & vbNewLine & vbNewLine & _
                                       "102 – Tributada pelo Simples Nacional sem permissão de crédito." & vbNewLine & _
                                       "300 – Imune." & vbNewLine & _
                                       "500 – ICMS cobrado anteriormente por substituição tributária (substituído) ou por antecipação." & vbNewLine & _
                                       "400 – Não tributada pelo Simples Nacional." & vbNewLine & _
                                       "900 – Outros", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Function

                        End Select

                    End If

                    ' The chosen ICMS group is attached even when no branch filled IcmsNormaleST.
                    Imposto.Item = ICMS

                    frm_Principal.st_Status.Text = "Aguarde... Gerando Impostos - PIS."

                    ' A non-numeric PIS CST aborts before the Select, since the CST is later
                    ' passed to CDbl.
                    If Not IsNumeric(rst_Produto.Fields("CST_PIS").Value) Then
                        MsgBox("CST do PIS de Saída não Configurado. Entre no Cadastro da Natureza para Corrigir.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Exit Function
                    End If

                    ' PIS group by CST: 01, 02 and 05 use a rate over a base; 03 uses a value per
                    ' quantity; 04 and 06 to 09 are not taxed; 49 and 99 have their own groups. A
                    ' numeric CST outside these lists leaves PIS.Item unset.
                    Select Case rst_Produto.Fields("CST_PIS").Value
                        Case "01", "02", "05"

                            PISAliq = New CFeInfCFeDetImpostoPISPISAliq
                            ' Format "00" writes the CST with two digits, e.g. 1 becomes "01".
                            PISAliq.CST = Format(CDbl(rst_Produto.Fields("CST_PIS").Value), "00")
                            PISAliq.vBC = Replace(Format(CDbl(rst_Produto.Fields("vBCPis").Value), "0.00"), ",", ".")

                            ' The stored rate is a percentage and is sent as a fraction with four
                            ' decimals, e.g. 1.65 becomes 0.0165, written as "0.0165".
                            PISAliq.pPIS = Replace(Format(CDbl(rst_Produto.Fields("pPIS").Value / 100), "0.0000"), ",", ".")

                            Imposto.PIS.Item = PISAliq


                        Case "03"
                            PISQtde = New CFeInfCFeDetImpostoPISPISQtde
                            PISQtde.CST = Format(CDbl(rst_Produto.Fields("CST_PIS").Value), "00")
                            ' For the per-quantity group, the base is the sold quantity qCom, and
                            ' the stored pPIS is divided by 100 like the percentage rates.
                            PISQtde.qBCProd = Replace(Format(CDbl(rst_Produto.Fields("qCom").Value), "0.0000"), ",", ".")

                            PISQtde.vAliqProd = Replace(Format(CDbl(rst_Produto.Fields("pPIS").Value / 100), "0.0000"), ",", ".")

                            Imposto.PIS.Item = PISQtde

                        Case "04", "06", "07", "08", "09"

                            PISNT = New CFeInfCFeDetImpostoPISPISNT
                            PISNT.CST = Format(CDbl(rst_Produto.Fields("CST_PIS").Value), "00")

                            Imposto.PIS.Item = PISNT

                        Case "49"
                            PISSN = New CFeInfCFeDetImpostoPISPISSN
                            PISSN.CST = Format(CDbl(rst_Produto.Fields("CST_PIS").Value), "00")

                            Imposto.PIS.Item = PISSN

                        Case "99"

                            PISOutr = New CFeInfCFeDetImpostoPISPISOutr
                            PISOutr.CST = Format(CDbl(rst_Produto.Fields("CST_PIS").Value), "00")
                            ' New X(1) creates two slots. ItemsElementName and Items are parallel
                            ' arrays: the entry at each index names which element the value at the
                            ' same index fills, here vBC at 0 and pPIS at 1.
                            PISOutr.ItemsElementName = New TipoPisOutr(1) {}
                            PISOutr.Items = New String(1) {}
                            PISOutr.ItemsElementName(0) = TipoPisOutr.vBC
                            PISOutr.Items(0) = Replace(Format(CDbl(rst_Produto.Fields("vBCPis").Value), "0.00"), ",", ".")
                            PISOutr.ItemsElementName(1) = TipoPisOutr.pPIS
                            PISOutr.Items(1) = Replace(Format(CDbl(rst_Produto.Fields("pPIS").Value / 100), "0.0000"), ",", ".")

                            Imposto.PIS.Item = PISOutr

                    End Select

                    frm_Principal.st_Status.Text = "Aguarde... Gerando Impostos - COFINS."

                    If Not IsNumeric(rst_Produto.Fields("CST_COFINS").Value) Then
                        MsgBox("CST do COFINS de Saída não Configurado. Entre no Cadastro da Natureza para Corrigir.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Exit Function
                    End If

                    ' COFINS follows the same CST cases, field formats and /100 rule as PIS, using
                    ' vBCCofins and pCOFINS.
                    Select Case rst_Produto.Fields("CST_COFINS").Value
                        Case "01", "02", "05"

                            COFINSAliq = New CFeInfCFeDetImpostoCOFINSCOFINSAliq
                            COFINSAliq.CST = Format(CDbl(rst_Produto.Fields("CST_COFINS").Value), "00")
                            COFINSAliq.vBC = Replace(Format(CDbl(rst_Produto.Fields("vBCCofins").Value), "0.00"), ",", ".")
                            COFINSAliq.pCOFINS = Replace(Format(CDbl(rst_Produto.Fields("pCOFINS").Value / 100), "0.0000"), ",", ".")

                            Imposto.COFINS.Item = COFINSAliq


                        Case "03"
                            COFINSQtde = New CFeInfCFeDetImpostoCOFINSCOFINSQtde
                            COFINSQtde.CST = Format(CDbl(rst_Produto.Fields("CST_COFINS").Value), "00")
                            COFINSQtde.qBCProd = Replace(Format(CDbl(rst_Produto.Fields("qCom").Value), "0.0000"), ",", ".")
                            COFINSQtde.vAliqProd = Replace(Format(CDbl(rst_Produto.Fields("pCOFINS").Value / 100), "0.0000"), ",", ".")

                            Imposto.COFINS.Item = COFINSQtde

                        Case "04", "06", "07", "08", "09"

                            COFINSNT = New CFeInfCFeDetImpostoCOFINSCOFINSNT
                            COFINSNT.CST = Format(CDbl(rst_Produto.Fields("CST_COFINS").Value), "00")
                            Imposto.COFINS.Item = COFINSNT

                        Case "49"
                            COFINSSN = New CFeInfCFeDetImpostoCOFINSCOFINSSN
                            COFINSSN.CST = Format(CDbl(rst_Produto.Fields("CST_COFINS").Value), "00")
                            Imposto.COFINS.Item = COFINSSN

                        Case "99"

                            COFINSOutr = New CFeInfCFeDetImpostoCOFINSCOFINSOutr
                            COFINSOutr.CST = Format(CDbl(rst_Produto.Fields("CST_COFINS").Value), "00")
                            COFINSOutr.ItemsElementName = New TipoCofinsOutr(1) {}
                            COFINSOutr.Items = New String(1) {}
                            COFINSOutr.ItemsElementName(0) = TipoCofinsOutr.vBC
                            COFINSOutr.Items(0) = Replace(Format(CDbl(rst_Produto.Fields("vBCCofins").Value), "0.00"), ",", ".")
                            COFINSOutr.ItemsElementName(1) = TipoCofinsOutr.pCOFINS
                            COFINSOutr.Items(1) = Replace(Format(CDbl(rst_Produto.Fields("pCOFINS").Value / 100), "0.0000"), ",", ".")
                            Imposto.COFINS.Item = COFINSOutr

                    End Select

                    Det.imposto = Imposto

                    If Not IsDBNull(rst_Produto.Fields("infAdProd").Value) Then
                        ' Runs of spaces are collapsed to one, the ends trimmed and the text cut
                        ' to 500 characters, e.g. "  a   b " becomes "a b".
                        Det.infAdProd = Mid(Trim(System.Text.RegularExpressions.Regex.Replace(rst_Produto.Fields("infAdProd").Value, " +", " ")), 1, 500)
                    End If

                    Det.prod = Prod
                    Det.imposto = Imposto

                    ' The item is appended only after all its groups are built. An abort inside
                    ' the loop leaves the earlier items already in cfe.
                    cfe.infCFe.det.Add(Det)

                    rst_Produto.MoveNext()
                End While
            End If
            rst_Produto.Close()
            rst_Produto = Nothing
            '----------------------------------------------------------------


            '----------------------------------------------------------------
            '   Dados dos Servicos que compõe o Documento
            '----------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Serviços - NFe."
            Dim rst_Servicos As New ADODB.Recordset
            With rst_Servicos
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            SQL = "SELECT * FROM DBO.SEL_NFCE_SERVICOS WHERE CD_PDV = " & Cod_Lancamento & " AND  X_CANCELADO = 0  "
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rst_Servicos, SQL)
            SQL = String.Empty
            If rst_Servicos.RecordCount > 0 Then
                rst_Servicos.MoveFirst()
                ' This flag makes the totals stage add the services' discounts and additions to
                ' the product totals.
                Existe_Servico = True

                While Not rst_Servicos.EOF

                    ' A service without cListServ aborts before it gets an item number.
                    If IsDBNull(rst_Servicos.Fields("cListServ").Value) Then
                        MsgBox("Código do Tipo de Serviço não Configurado. Entre no Cadastro do Serviço para Corrigir.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Exit Function
                    End If

                    Ctd_Itens = Ctd_Itens + 1

                    Det = New CFeInfCFeDet

                    Det.nItem = Ctd_Itens

                    Prod = New CFeInfCFeDetProd
                    Prod.cProd = rst_Servicos.Fields("cProd").Value

                    If Not IsDBNull(rst_Servicos.Fields("cEAN").Value) Then
                        Prod.cEAN = Mid(rst_Servicos.Fields("cEAN").Value, 1, 14)
                    Else
                        Prod.cEAN = ""
                    End If
                    Prod.xProd = Mid(rst_Servicos.Fields("xProd").Value, 1, 120)


                    If Not IsDBNull(rst_Servicos.Fields("NCM").Value) Then
                        Prod.NCM = rst_Servicos.Fields("NCM").Value
                    ElseIf Not IsDBNull(rst_Servicos.Fields("genero").Value) Then
                        Prod.NCM = rst_Servicos.Fields("genero").Value
                    Else
                        MsgBox("Gênero do Produto não Configurado. Entre no Cadastro de Materiais para Corrigir.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Exit Function
                    End If

                    Prod.CFOP = Replace(rst_Servicos.Fields("CFOP").Value, ".", "")
                    Prod.uCom = Trim(rst_Servicos.Fields("uCom").Value)
                    Prod.qCom = Replace(Format(CDbl(rst_Servicos.Fields("qCom").Value), "0.0000"), ",", ".")
                    ' Services send the unit price with three decimals, while products use two.
                    Prod.vUnCom = Replace(Format(CDbl(rst_Servicos.Fields("vUnCom").Value), "0.000"), ",", ".")

                    Prod.indRegra = IIf(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_PADRAO_CALCULO_ICMS", "TBL_PDV_IMPRESSORAS", "CD_EMPRESA = " & Cod_Empresa & " AND CD_FILIAL = " & Cod_Filial & " AND CD_IMPRESSORA = " & Nr_Codigo_Impressora_PDV, "", "", False) = "False", "T", "A")

                    If CDbl(rst_Servicos.Fields("vDesc").Value) > 0 Then
                        Prod.vDesc = Replace(Format(CDbl(rst_Servicos.Fields("vDesc").Value), "0.00"), ",", ".")
                    End If
                    If CDbl(rst_Servicos.Fields("vOutro").Value) > 0 Then
                        Prod.vOutro = Replace(Format(CDbl(rst_Servicos.Fields("vOutro").Value), "0.00"), ",", ".")
                    End If
                    frm_Principal.st_Status.Text = "Aguarde... Gerando Impostos - ICMS."

                    Imposto = New CFeInfCFeDetImposto
                    Imposto.vItem12741 = Replace(Format(CDbl(rst_Servicos.Fields("vTotTrib").Value), "0.00"), ",", ".")
                    ' The ISSQN group uses fixed values for the deduction ("0.00"), cNatOp ("01")
                    ' and indIncFisc ("2"). Only the rate, municipality and service list code come
                    ' from the row.
                    ISSQN = New CFeInfCFeDetImpostoISSQN
                    ISSQN.vDeducISSQN = "0.00"
                    ' Unlike the PIS and COFINS rates, vAliq is sent as stored, not divided by
                    ' 100.
                    ISSQN.vAliq = Replace(Format(CDbl(rst_Servicos.Fields("vAliq").Value), "0.00"), ",", ".")
                    ISSQN.cMunFG = rst_Servicos.Fields("cMunFG").Value
                    ISSQN.cListServ = rst_Servicos.Fields("cListServ").Value
                    ISSQN.cNatOp = "01"
                    ISSQN.indIncFisc = "2"

                    Imposto.Item = ISSQN


                    frm_Principal.st_Status.Text = "Aguarde... Gerando Impostos - PIS."

                    If Not IsNumeric(rst_Servicos.Fields("CST_PIS").Value) Then
                        MsgBox("CST do PIS de Saída não Configurado. Entre no Cadastro da Natureza para Corrigir.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Exit Function
                    End If
                    ' Services always get the rate-based PIS group, whatever the CST value, with
                    ' the base taken from the vBC field.
                    PISAliq = New CFeInfCFeDetImpostoPISPISAliq
                    PISAliq.CST = Format(CDbl(rst_Servicos.Fields("CST_PIS").Value), "00")
                    PISAliq.vBC = Replace(Format(CDbl(rst_Servicos.Fields("vBC").Value), "0.00"), ",", ".")
                    PISAliq.pPIS = Replace(Format(CDbl(rst_Servicos.Fields("pPIS").Value / 100), "0.0000"), ",", ".")
                    Imposto.PIS.Item = PISAliq

                    frm_Principal.st_Status.Text = "Aguarde... Gerando Impostos - COFINS."

                    If Not IsNumeric(rst_Servicos.Fields("CST_COFINS").Value) Then
                        MsgBox("CST do COFINS de Saída não Configurado. Entre no Cadastro da Natureza para Corrigir.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Exit Function
                    End If


                    ' COFINS for services also always uses the rate-based group, with the same vBC
                    ' base as PIS.
                    COFINSAliq = New CFeInfCFeDetImpostoCOFINSCOFINSAliq
                    COFINSAliq.CST = Format(CDbl(rst_Servicos.Fields("CST_COFINS").Value), "00")
                    COFINSAliq.vBC = Replace(Format(CDbl(rst_Servicos.Fields("vBC").Value), "0.00"), ",", ".")
                    COFINSAliq.pCOFINS = Replace(Format(CDbl(rst_Servicos.Fields("pCOFINS").Value / 100), "0.0000"), ",", ".")

                    Imposto.COFINS.Item = COFINSAliq

                    Det.imposto = Imposto

                    Det.prod = Prod

                    cfe.infCFe.det.Add(Det)

                    rst_Servicos.MoveNext()
                End While
            End If
            rst_Servicos.Close()
            rst_Servicos = Nothing
            '----------------------------------------------------------------

            '----------------------------------------------------------------
            '   Dados dos Totais que compõe o Documento
            '----------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Gerando Totais Produtos - NFe."
            Dim rst_Total_Produto As New ADODB.Recordset
            With rst_Total_Produto
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            SQL = "SELECT * FROM DBO.SEL_NFCE_TOTAIS_PRODUTOS WHERE CD_PDV = " & Cod_Lancamento & " AND  X_CANCELADO = 0  "
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rst_Total_Produto, SQL)
            SQL = String.Empty
            ' The totals group is written only when the product totals view returns a row. Without
            ' one, total.DescAcrEntr and vCFeLei12741 stay as they were.
            If rst_Total_Produto.RecordCount > 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando Totais Produto."

                ' Both service sums default to "0", so a sale without services adds nothing to the
                ' product totals.
                Dim Tot_Desconto_Servico As String = "0"
                Dim Tot_Acresc_Servico As String = "0"
                If Existe_Servico Then
                    frm_Principal.st_Status.Text = "Aguarde... Buscando Total Desconto Serviços."
                    Tot_Desconto_Servico = Sum_Campo_Tabela("vDesc", "SEL_NFCE_TOTAIS_SERVICOS", "CD_PDV = " & Cod_Lancamento & " AND  X_CANCELADO = 0  ")
                    Tot_Acresc_Servico = Sum_Campo_Tabela("vAcresc", "SEL_NFCE_TOTAIS_SERVICOS", "CD_PDV = " & Cod_Lancamento & " AND  X_CANCELADO = 0  ")
                End If

                ' Only the discount sum is checked to be numeric before the addition below.
                If Not IsNumeric(Tot_Desconto_Servico) Then
                    Tot_Desconto_Servico = 0
                End If

                ' Parallel arrays again: the entry at each index of ItemElementName names which
                ' total the string at the same index holds, vAcresc at 0 and vDesc at 1.
                Dim TotalDescAcrEntr As New CFeInfCFeTotalDescAcrEntr
                TotalDescAcrEntr.ItemElementName = New TipoDescAcreEntr(2) {}
                TotalDescAcrEntr.TotalDescAcrEntr = New String(2) {}
                TotalDescAcrEntr.ItemElementName(0) = TipoDescAcreEntr.vAcresc
                ' A Double plus a String converts the string to a number in the current culture
                ' before adding, e.g. 10 plus "2,50" under pt-BR gives 12.5, formatted "12,50" and
                ' sent as "12.50".
                TotalDescAcrEntr.TotalDescAcrEntr(0) = Replace(Format(CDbl(rst_Total_Produto.Fields("vAcresc").Value) + Tot_Acresc_Servico, "0.00"), ",", ".")
                TotalDescAcrEntr.ItemElementName(1) = TipoDescAcreEntr.vDesc
                TotalDescAcrEntr.TotalDescAcrEntr(1) = Replace(Format(CDbl(rst_Total_Produto.Fields("vDesc").Value) + Tot_Desconto_Servico, "0.00"), ",", ".")
                cfe.infCFe.total.DescAcrEntr = TotalDescAcrEntr

                ' The tax total for the whole CF-e is sent only when positive.
                If CDbl(rst_Total_Produto.Fields("vTotTrib").Value) > 0 Then
                    cfe.infCFe.total.vCFeLei12741 = Replace(Format(CDbl(rst_Total_Produto.Fields("vTotTrib").Value), "0.00"), ",", ".")
                End If

            End If
            rst_Total_Produto.Close()
            rst_Total_Produto = Nothing
            '----------------------------------------------------------------

            '----------------------------------------------------------------
            '   Dados das forma de Pagamentos que compõe o Documento
            '----------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Gerando Pagamentos."

            Dim rst_Pagamentos As New ADODB.Recordset
            With rst_Pagamentos
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            SQL = "SELECT * FROM DBO.SEL_NFCE_PAGAMENTOS WHERE CD_PDV = " & Cod_Lancamento
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rst_Pagamentos, SQL)
            SQL = String.Empty
            ' Each payment row becomes one CFeInfCFeMP appended in the order the view returns.
            ' With no rows, pgto stays as it was.
            If rst_Pagamentos.RecordCount > 0 Then
                While Not rst_Pagamentos.EOF

                    Pgto = New CFeInfCFeMP
                    Pgto.cMP = rst_Pagamentos.Fields("tPag").Value
                    ' The amount is vPag plus vTroco, e.g. 50 paid with 10 change gives 60. The
                    ' comma of the current culture's text is swapped for a dot, with no fixed
                    ' number of decimals.
                    Pgto.vMP = Replace(rst_Pagamentos.Fields("vPag").Value + rst_Pagamentos.Fields("vTroco").Value, ",", ".")

                    cfe.infCFe.pgto.Add(Pgto)

                    rst_Pagamentos.MoveNext()
                End While
            End If
            rst_Pagamentos.Close()
            rst_Pagamentos = Nothing
            '----------------------------------------------------------------


            Monta_Dados_Venda = True

        Catch ex As Exception
            ' Any exception in any stage is reported through Trata_Erros with the method name and
            ' turns the result into False. The recordset open at that moment is not closed here.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Monta_Dados_Venda = False
        End Try
    End Function


End Module
