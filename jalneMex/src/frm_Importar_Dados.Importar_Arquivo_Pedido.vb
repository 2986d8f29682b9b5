' Imports a semicolon-separated order file by reading every line, switching on its first field and
' writing clients (A), products (B), order headers (C), order items (D), order services (F) and
' per-order closing lines (E) through five ADO recordsets on the shared CnBanco connection. Lines
' depend on their order in the file: D and F lines attach to the order the last C line found or
' inserted, item numbers restart when the origin order code changes, and the freight read on a C
' line is applied when the E line arrives. Each record is looked up first and written only when
' absent, so running the same file again leaves existing rows untouched, apart from the freight
' update of E lines. Item weights are recalculated through ImportacaoPedidoArquivoServico each
' time a new C line starts and once more after the loop. Small helpers turn file text into numeric
' SQL literals and keep product identification codes in their own table.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports ADODB
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.Materiais
Imports Mivorio.Empresarial.Negocios.Importacoes
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Faturamentos
Imports Mivorio.Empresarial.Repositorio.Materiais

Partial Public Class frm_Importar_Dados
    Inherits Form

#Region "Rotina de Importação Arquivo de Pedidos"

    ''' <summary>
    ''' Runs the whole import on the UI thread: validates the screen defaults, reads the carteira
    ''' and the starting status once, then walks the file line by line. Each row is written by its
    ''' own Update with no transaction, so a failure midway leaves the rows of earlier lines saved
    ''' and reports the error through Trata_Erros.
    ''' </summary>
    Private Sub Importar_Arquivo_Pedido()
        ' *********************************************************************************
        '
        ' Objetivo...: Rotina de Importação Arquivos Texto
        '
        ' *********************************************************************************

        ' *** Validações
        If Not IsNumeric(txt_SubGrupo.Text) Then
            ' The three screen codes are fallbacks used later: subgroup and item type for new
            ' products, exit natureza for items whose file natureza is blank or 999999999. All
            ' three must be numeric even when the file brings its own values.
            Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "O Código do SubGrupo é Obrigatório.")
        End If

        If Not IsNumeric(txt_Natureza_Saida.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_Natureza_Saida, "O Código da Natureza de Saída é Obrigatório.")
        End If

        If Not IsNumeric(txt_Tipo_Item.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_Tipo_Item, "O Código do Tipo de Item é Obrigatório.")
        End If

        ' Provider_Erro only marks controls. This check stops the routine before any file reading
        ' or database work when a mark is present, and hands focus to Seta_Foco_Erro.
        If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
            Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
            Exit Sub
        End If

        ' *** Declaração de Objetos
        Dim obj_CamposSplit() As String
        Dim sSQL As String = ""
        Dim rs As New Recordset
        Dim rs1 As New Recordset
        Dim rs2 As New Recordset
        Dim rs3 As New Recordset
        Dim rs4 As New Recordset
        ' Masks that format documents before they are stored or searched: in the CNPJ mask each
        ' 'A' takes a letter or digit, while the CPF and CEP masks use '9', a digit or space.
        Dim mskTexto As New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
        Dim mskCPF As New MaskedTextProvider("999\.999\.999\-99")
        Dim mskCEP As New MaskedTextProvider("99999\-999")
        ' Shared between cases: A lines leave the formatted document in it, C lines the client
        ' code found.
        Dim codEntidade As String = ""
        Dim codUnidade As String = ""
        Dim status As String = ""
        ' Origin order code of the last D or F line. It drives item numbering and is the key E
        ' lines use to write freight.
        Dim PedWeb As String = ""
        ' Carries the freight read on a C line until the following E line writes it and sets it
        ' back to zero.
        Dim FreteTotal As Decimal
        Dim Cur_CodigoProduto As String = ""
        Dim Cur_NomeProduto As String = ""
        Dim cur_Unidade As String = ""
        ' Item number within the current origin order, shared by D and F lines.
        Dim Seq_Item As Integer = 0
        ' Start time, used for the elapsed-time node once the loop ends.
        Dim Data_Inicial As DateTime = Now
        Dim Cur_CodigoCarteira As String = String.Empty

        'Pego a Carteira que esta Configurada para Pedido

        st_Status.Text = "Aguarde... Verificando Carteira das Configurações do Pedido."
        Application.DoEvents()
        ' Carteira configured for this company and branch, used for new orders whose column 10 is
        ' not numeric. The empresa and filial text go straight into the filter.
        Cur_CodigoCarteira = Busca_Campo_Tabela(Me.Name, "CD_CARTEIRA", "TBL_CONFIGURACOES_PEDIDOS", "(CD_EMPRESA = " & txt_Empresa.Text & ") AND (CD_FILIAL=" & txt_Filial.Text & ")")

        st_Status.Text = "Aguarde... Verificando Fluxograma para Faturamento do Pedido."
        Application.DoEvents()

        ' When the company has a billing flowchart, new orders start at the status of its item 1;
        ' otherwise the status is the CD_STATUS above zero that Busca_Campo_Tabela returns from
        ' TBL_STATUS_GLOBAL. It is read once and every order in the file gets it.
        If Busca_Count("TBL_EMPRESAS_FLUXOGRAMA_FATURAMENTO", "CD_EMPRESA = " & txt_Empresa.Text) > 0 Then
            ' *** Verifica Status do Fluxo
            st_Status.Text = "Buscando Status Padrão Fluxograma do Pedido."
            Application.DoEvents()
            status = Busca_Campo_Tabela(Me.Name, "CD_STATUS", "TBL_EMPRESAS_FLUXOGRAMA_FATURAMENTO", "CD_EMPRESA = " & txt_Empresa.Text & " AND CD_ITEM  = 1")
            txt_DescCampo = "0"
        Else
            ' *** Verifica Status Padrão
            st_Status.Text = "Aguarde... Verificando Status."
            Application.DoEvents()
            status = Busca_Campo_Tabela(Me.Name, "CD_STATUS", "TBL_STATUS_GLOBAL", "CD_STATUS > 0")
            txt_DescCampo = "0"
        End If

        ' Client-side cursors let RecordCount report the real number of rows, which each existence
        ' test below depends on (RecordCount <= 0 means absent). Each record type has its own
        ' recordset, so the order in rs2 stays open while D and F lines are processed.
        rs.ActiveConnection = CnBanco
        rs.CursorLocation = CursorLocationEnum.adUseClient

        rs1.ActiveConnection = CnBanco
        rs1.CursorLocation = CursorLocationEnum.adUseClient

        rs2.ActiveConnection = CnBanco
        rs2.CursorLocation = CursorLocationEnum.adUseClient

        rs3.ActiveConnection = CnBanco
        rs3.CursorLocation = CursorLocationEnum.adUseClient

        rs4.ActiveConnection = CnBanco
        rs4.CursorLocation = CursorLocationEnum.adUseClient

        Try
            ' *** Rotina de Loading Start
            Loading_Inicia()

            ' *** TreeView
            Dim treeNoRoot As New TreeNode
            ' The root node shows the file path; E lines and the end of the run add their result
            ' nodes after it.
            treeNoRoot = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)
            TreeView.SelectedNode = treeNoRoot

            ' The whole file is read into memory with Encoding.Default, so accented text survives
            ' only when the file was written in that encoding.
            Dim arquivo() As String = File.ReadAllLines(txt_Caminho_Arquivo.Text, System.Text.Encoding.Default)
            Dim linha_atual As String
            Dim CodCidade As String = "0"
            Dim Cod_Pedido As String = ""
            Dim VendedorEntidade As String = String.Empty
            Dim documentoLimpo As String = String.Empty

            ' Jogar Linha a Linha em Coleções Novamente
            ProgressBar.Value = 0
            ' The maximum equals the number of lines and every line advances the bar once,
            ' including lines whose type no case handles, so the bar ends full.
            ProgressBar.Maximum = arquivo.Length

            For Each linha_atual In arquivo
                ' Fields are split on every semicolon with no quoting, so a text value containing
                ' ';' shifts every later column. Index 0 is the record type; a blank line yields
                ' one empty field and matches no case.
                obj_CamposSplit = Split(linha_atual.ToString, ";")

                ' Fazer a Função das Linhas

                Select Case obj_CamposSplit(0)


                    ' A line layout: 1 DS_ENTIDADE, 2 DS_FANTASIA, 3 CPF or CNPJ, 4 CEP, 5 city
                    ' code matched to CD_RAIS, 6 DS_ENDERECO, 7 NR_NUMERO, 8 DS_COMPLEMENTO, 9
                    ' DS_BAIRRO, 10 NR_IE, 11 NR_INSCMUNICIPAL, 12 NR_DDD, 13 NR_TELEFONE, 14
                    ' DS_EMAIL, then optional 15 transporter flag and 16 to 22 retention flags. At
                    ' least 15 fields are required, and an entity already registered is not
                    ' changed.
                    Case "A" ' Jogando Informações do Cliente /Fornecedor
                        ' *** Tratamentos
                        If rs.State = 1 Then rs.Close()

                        ' *** Atualiza Barra de Status
                        st_Status.Text = "Aguarde... Pesquisando Cliente - " & Trim(obj_CamposSplit(1))
                        Application.DoEvents()

                        'Limpo o documento deixando-o somente com caracteres alfanumericos
                        documentoLimpo = Replace(Replace(Replace(obj_CamposSplit(3), ".", ""), "-", ""), "/", "")

                        sSQL = "SELECT * FROM DBO.TBL_ENTIDADES WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(documentoLimpo, "'", "''") & "'"
                        ' The same open recordset serves both as the existence test and, through
                        ' AddNew, as the insert target.
                        rs.Open(sSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                        sSQL = String.Empty

                        ' Only a missing document leads to an insert; a match writes nothing for
                        ' this line.
                        If rs.RecordCount <= 0 Then
                            ' *** Atualiza Barra de Status
                            st_Status.Text = "Aguarde... Gravando Cliente - " & Trim(obj_CamposSplit(1))
                            Application.DoEvents()

                            rs.AddNew()
                            rs.Fields("DS_ENTIDADE").Value = Trim(obj_CamposSplit(1))
                            rs.Fields("DS_FANTASIA").Value = Trim(obj_CamposSplit(2))

                            ' *** Verifica o que Vem
                            If Len(Trim(documentoLimpo)) > 11 Then
                                'CNPJ
                                mskTexto.Set(Trim(obj_CamposSplit(3)))
                                ' A cleaned document longer than 11 characters is treated as a
                                ' CNPJ and goes through the alphanumeric mask, anything else
                                ' through the CPF mask. The mask receives the trimmed original
                                ' text, not documentoLimpo, and NR_CPFCNPJ stores whatever the
                                ' provider holds after Set.
                                codEntidade = mskTexto.ToString
                            Else
                                'CPF
                                mskCPF.Set(Trim(obj_CamposSplit(3)))
                                codEntidade = mskCPF.ToString
                            End If

                            rs.Fields("NR_CPFCNPJ").Value = codEntidade
                            rs.Fields("DS_ENDERECO").Value = Trim(obj_CamposSplit(6))

                            ' The CEP is stored in the 99999-999 mask form.
                            mskCEP.Set(Trim(obj_CamposSplit(4)))
                            rs.Fields("NR_CEP").Value = mskCEP.ToString

                            ' *** Atualiza Barra de Status
                            st_Status.Text = "Aguarde... Verificando Cidade do Cliente - " & Trim(obj_CamposSplit(1))
                            Application.DoEvents()

                            ' LiteralNumerico turns column 5 into a plain invariant number before
                            ' it enters the filter, so '1234567' passes as is and non-numeric text
                            ' raises FormatException, ending the import in the Catch.
                            CodCidade = Busca_Campo_Tabela(Me.Name, "CD_CIDADE", "DBO.TBL_ENDERECO_CIDADES", "CD_RAIS = " & LiteralNumerico(obj_CamposSplit(5)))
                            ' Only a positive city code is written; otherwise CD_CIDADE keeps what
                            ' AddNew gave it.
                            If CodCidade > 0 Then
                                rs.Fields("CD_CIDADE").Value = CodCidade
                            End If

                            ' Blank optional columns are stored as NULL rather than as an empty
                            ' string; columns 7, 8, 9 and 11 to 14 follow this rule.
                            If Trim(obj_CamposSplit(7)) = "" Then
                                rs.Fields("NR_NUMERO").Value = DBNull.Value
                            Else
                                rs.Fields("NR_NUMERO").Value = Trim(obj_CamposSplit(7))
                            End If

                            If Trim(obj_CamposSplit(8)) = "" Then
                                rs.Fields("DS_COMPLEMENTO").Value = DBNull.Value
                            Else
                                rs.Fields("DS_COMPLEMENTO").Value = Trim(obj_CamposSplit(8))
                            End If

                            If Trim(obj_CamposSplit(9)) = "" Then
                                rs.Fields("DS_BAIRRO").Value = DBNull.Value
                            Else
                                rs.Fields("DS_BAIRRO").Value = Trim(obj_CamposSplit(9))
                            End If

                            ' NR_IE is stored as trimmed text even when blank, unlike the optional
                            ' columns around it.
                            rs.Fields("NR_IE").Value = Trim(obj_CamposSplit(10))

                            If Trim(obj_CamposSplit(11)) = "" Then
                                rs.Fields("NR_INSCMUNICIPAL").Value = DBNull.Value
                            Else
                                rs.Fields("NR_INSCMUNICIPAL").Value = Trim(obj_CamposSplit(11))
                            End If

                            If Trim(obj_CamposSplit(12)) = "" Then
                                rs.Fields("NR_DDD").Value = DBNull.Value
                            Else
                                rs.Fields("NR_DDD").Value = Trim(obj_CamposSplit(12))
                            End If

                            If Trim(obj_CamposSplit(13)) = "" Then
                                rs.Fields("NR_TELEFONE").Value = DBNull.Value
                            Else
                                rs.Fields("NR_TELEFONE").Value = Trim(obj_CamposSplit(13))
                            End If

                            If Trim(obj_CamposSplit(14)) = "" Then
                                rs.Fields("DS_EMAIL").Value = DBNull.Value
                            Else
                                rs.Fields("DS_EMAIL").Value = Trim(obj_CamposSplit(14))
                            End If
                            ' Column 15 equal to 1 marks a transporter; any other value, a blank
                            ' one, or a line without column 15 marks a client, so only one of the
                            ' two flags is set to 1.
                            If obj_CamposSplit.Length > 15 Then
                                If Not String.IsNullOrWhiteSpace(Trim(obj_CamposSplit(15))) AndAlso Trim(obj_CamposSplit(15)) = 1 Then
                                    rs.Fields("X_TRANSPORTADOR").Value = 1
                                Else
                                    rs.Fields("X_CLIENTE").Value = 1
                                End If
                            Else
                                rs.Fields("X_CLIENTE").Value = 1
                            End If

                            ' Each retention flag is True only when its column exists and reads
                            ' exactly 'SIM' after trimming. E.g. a line with 18 fields sets PIS
                            ' from column 16 and COFINS from column 17 and leaves the other five
                            ' False.
                            rs.Fields("X_RETEM_PIS").Value = obj_CamposSplit.Length > 16 AndAlso obj_CamposSplit(16).Trim = "SIM"
                            rs.Fields("X_RETEM_COFINS").Value = obj_CamposSplit.Length > 17 AndAlso obj_CamposSplit(17).Trim = "SIM"
                            rs.Fields("X_RETEM_CSLL").Value = obj_CamposSplit.Length > 18 AndAlso obj_CamposSplit(18).Trim = "SIM"
                            rs.Fields("X_RETEM_INSS").Value = obj_CamposSplit.Length > 19 AndAlso obj_CamposSplit(19).Trim = "SIM"
                            rs.Fields("X_RETEM_IRRF").Value = obj_CamposSplit.Length > 20 AndAlso obj_CamposSplit(20).Trim = "SIM"
                            rs.Fields("X_RETEM_ISS").Value = obj_CamposSplit.Length > 21 AndAlso obj_CamposSplit(21).Trim = "SIM"
                            rs.Fields("X_DESCONTA_RETENCAO_TOTAL_NF").Value = obj_CamposSplit.Length > 22 AndAlso obj_CamposSplit(22).Trim = "SIM"
                            ' New entities are active and stamped with the session user, Dt_Atual
                            ' and the screen branch.
                            rs.Fields("X_ATIVO").Value = 1
                            rs.Fields("CD_USUARIO").Value = Codigo_Usuario
                            rs.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                            rs.Fields("DT_ATUALIZACAO").Value = Dt_Atual
                            rs.Fields("CD_FILIAL").Value = txt_Filial.Text

                            ' The row is written now; later lines, including C lines looking up
                            ' this client, already see it.
                            rs.Update()
                        End If

                    ' B line layout: 2 identification code, 3 subgroup, 5 description, 6 unit
                    ' abbreviation, 7 sale price, 8 item type, 9 NCM, 10 barcode, 11 type where 2
                    ' means service, 12 gross weight, 13 net weight. At least 14 fields are
                    ' required, and products already known are not changed.
                    Case "B" ' Jogando Informações do Produto
                        ' *** Tratamentos
                        If rs1.State = 1 Then rs1.Close()

                        ' *** Atualiza Barra de Status
                        st_Status.Text = "Aguarde... Pesquisando Produto - " & Trim(obj_CamposSplit(5))
                        Application.DoEvents()

                        ' First lookup: the product table itself, by CD_IDENTIFICACAO.
                        sSQL = "SELECT * FROM DBO.TBL_MATERIAIS WHERE CD_IDENTIFICACAO = '" & Replace(Trim(obj_CamposSplit(2)), "'", "''") & "'"
                        rs1.Open(sSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                        sSQL = String.Empty

                        ' Second lookup: the identification-code table, so a product linked to
                        ' this code under another identification is not registered twice.
                        Dim CodigoProduto1 = BuscarCodigoMaterial(Trim(obj_CamposSplit(2)))

                        ' Both lookups must come back empty before inserting; And evaluates both
                        ' sides, and CodigoProduto1 is 0 when the identification table has no
                        ' match.
                        If rs1.RecordCount <= 0 And CodigoProduto1 <= 0 Then
                            ' *** Atualiza Barra de Status
                            st_Status.Text = "Aguarde... Gravando Produto - " & Trim(obj_CamposSplit(5))
                            Application.DoEvents()

                            rs1.AddNew()

                            ' CD_MATERIAL is filled explicitly with what Busca_MaxItem returns for
                            ' TBL_MATERIAIS.
                            rs1.Fields("CD_MATERIAL").Value = Busca_MaxItem("CD_MATERIAL", "TBL_MATERIAIS")
                            rs1.Fields("CD_IMPORTACAO").Value = Trim(obj_CamposSplit(2))
                            rs1.Fields("CD_IDENTIFICACAO").Value = Trim(obj_CamposSplit(2))
                            rs1.Fields("DS_MATERIAL").Value = Trim(obj_CamposSplit(5))
                            rs1.Fields("DS_MATERIAL_NF").Value = Trim(obj_CamposSplit(5))
                            ' Decimal commas become points, so '12,50' is stored from '12.50'.
                            rs1.Fields("VL_VENDA").Value = Replace(obj_CamposSplit(7), ",", ".")
                            ' A blank or zero item type falls back to txt_Tipo_Item; otherwise the
                            ' column is stored untrimmed.
                            If Trim(obj_CamposSplit(8)) = "" OrElse Trim(obj_CamposSplit(8)) = 0 Then
                                rs1.Fields("CD_TIPO_ITEM").Value = txt_Tipo_Item.Text
                            Else
                                rs1.Fields("CD_TIPO_ITEM").Value = obj_CamposSplit(8)
                            End If

                            rs1.Fields("CD_NCM").Value = obj_CamposSplit(9)
                            ' CD_GENERO takes the first two characters of the NCM, e.g. NCM
                            ' '84713012' gives '84'.
                            rs1.Fields("CD_GENERO").Value = Mid(obj_CamposSplit(9), 1, 2)

                            ' A non-numeric subgroup in column 3 falls back to the screen
                            ' subgroup.
                            If IsNumeric(obj_CamposSplit(3)) Then
                                rs1.Fields("CD_SUBGRUPO").Value = obj_CamposSplit(3)
                            Else
                                rs1.Fields("CD_SUBGRUPO").Value = txt_SubGrupo.Text
                            End If


                            ' *** Atualiza Barra de Status
                            st_Status.Text = "Aguarde... Pesquisando Unidade de Medida - " & Trim(obj_CamposSplit(6))
                            Application.DoEvents()

                            ' The unit is matched by abbreviation; a numeric result means it was
                            ' found, otherwise Cadastrar_Unidade registers the abbreviation and
                            ' its returned code is used.
                            codUnidade = Busca_Campo_Tabela(Me.Name, "CD_UNIDADE", "TBL_MATERIAIS_UNIDADE", "DS_ABREVIATURA='" & Replace(Trim(obj_CamposSplit(6)), "'", "''") & "'")
                            If IsNumeric(codUnidade) Then
                                rs1.Fields("CD_UNIDADE").Value = codUnidade
                            Else
                                'Não achou a medida, então cadastra uma nova
                                codUnidade = Cadastrar_Unidade(Trim(obj_CamposSplit(6)))
                                rs1.Fields("CD_UNIDADE").Value = codUnidade
                            End If

                            ' The barcode is stored only when IsNumeric accepts it; otherwise
                            ' CD_CODBARRA keeps what AddNew gave it.
                            If IsNumeric(obj_CamposSplit(10)) Then
                                rs1.Fields("CD_CODBARRA").Value = Trim(obj_CamposSplit(10))
                            End If
                            ' Column 11 equal to '2' flags a service (X_SERVICO = 1); any other
                            ' number or non-numeric text gives 0.
                            If IsNumeric(obj_CamposSplit(11)) Then
                                If obj_CamposSplit(11) = CStr(2) Then
                                    rs1.Fields("X_SERVICO").Value = 1
                                Else
                                    rs1.Fields("X_SERVICO").Value = 0
                                End If
                            Else
                                rs1.Fields("X_SERVICO").Value = 0
                            End If


                            ' CDbl reads the weight with the current culture and the replace then
                            ' rewrites the resulting text, so under a comma-decimal culture '1,5'
                            ' becomes 1.5 and is stored from '1.5'. A blank weight stores 0.
                            If Trim(obj_CamposSplit(12)) <> "" Then
                                rs1.Fields("NR_PESO_BRUTO").Value = Replace(CDbl(obj_CamposSplit(12)), ",", ".")
                            Else
                                rs1.Fields("NR_PESO_BRUTO").Value = 0
                            End If

                            If Trim(obj_CamposSplit(13)) <> "" Then
                                rs1.Fields("NR_PESO_LIQUIDO").Value = Replace(CDbl(obj_CamposSplit(13)), ",", ".")
                            Else
                                rs1.Fields("NR_PESO_LIQUIDO").Value = 0
                            End If

                            ' Every imported product gets the fixed ECF tax situation 'I'.
                            rs1.Fields("NR_SITTRIBUTARIA_ECF").Value = "I"
                            rs1.Fields("CD_USUARIO").Value = Codigo_Usuario
                            rs1.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                            rs1.Fields("DT_ATUALIZACAO").Value = Dt_Atual

                            rs1.Update()
                            ' After the insert the code is linked in the identification table.
                            ' Convert.ToInt16 needs column 2 to be an integer from -32768 to
                            ' 32767; any other text raises an exception after the product row is
                            ' already saved.
                            CadastrarIdentificacaoFilial(Convert.ToInt16(obj_CamposSplit(2)))
                        End If

                    ' C line layout: 2 origin order code, 3 client document, 4 seller document, 5
                    ' payment form, 6 emission date, 7 delivery date, 8 freight code, 9 note text,
                    ' 10 carteira, 11 purchase-order number, 12 freight value, then optional 13
                    ' transporter document, 14 branch, 15 quantity, 16 gross weight, 17 net
                    ' weight, 18 order type.
                    Case "C" ' Jogando Informações Pedido
                        ' *** Tratamentos
                        If rs2.State = 1 Then rs2.Close()
                        ' A new C line means the previous order's D and F lines are done, so its
                        ' item weights are recalculated now. Cod_Pedido is still empty before the
                        ' first D or F line, which skips the call for the first order.
                        If Cod_Pedido <> "" Then Call New ImportacaoPedidoArquivoServico(RepositorioBaseEmpresarial.ObterInstancia, Cod_Pedido).CalcularPesosItens(Codigo_Empresa)

                        ' *** Atualiza Barra de Status
                        st_Status.Text = "Aguarde... Pesquisando Pedido Integração - " & Trim(obj_CamposSplit(2))
                        Application.DoEvents()

                        Dim Datazinha As New Date

                        Dim ss As String

                        ' Dates arrive as year, month and day, with or without '/' or '.'; once
                        ' these are removed, the first four characters are the year, the next two
                        ' the month and the last two the day. Any other order or an invalid day
                        ' makes New Date throw.
                        ss = Replace(Replace(obj_CamposSplit(6), "/", ""), ".", "")

                        Datazinha = New Date(Mid(Trim(ss), 1, 4), Mid(Trim(ss), 5, 2), Mid(Trim(ss), 7, 2))

                        ' An order counts as already imported when the same 'PEDIDO ORIGEM: code'
                        ' text, company, branch and emission day exist. The date is sent in the
                        ' sortable 's' form (yyyy-MM-ddTHH:mm:ss), which SQL Server reads the same
                        ' way under any language setting.
                        sSQL = String.Format("SELECT * FROM DBO.TBL_PEDIDOS WHERE (DS_OBS_INTERNA ='PEDIDO ORIGEM: {0}') AND (CD_EMPRESA=", Replace(Trim(obj_CamposSplit(2)), "'", "''")) & txt_Empresa.Text & ") AND (CD_FILIAL=" & txt_Filial.Text & String.Format(") AND (CONVERT(DATE,DT_EMISSAO) = CONVERT(DATE,'{0}'))", Datazinha.ToString("s"))
                        rs2.Open(sSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                        sSQL = String.Empty

                        ' When the order exists nothing is written, but rs2 stays on that row, so
                        ' the following D and F lines still attach to it and skip items already
                        ' present.
                        If rs2.RecordCount <= 0 Then
                            ' *** Atualiza Barra de Status
                            st_Status.Text = "Aguarde... Gravando Pedido Integração - " & Trim(obj_CamposSplit(2))
                            Application.DoEvents()

                            rs2.AddNew()

                            ' VERIFICA SE EXISTE O CÓDIGO DO TIPO DE PREENCHIDO NO ARQUIVO A SER IMPORTADO ISSO IRÁ PERMITIR A INCLUSÃO DO CAMPO COM MENOR INTERVENÇÃO DO USUÁRIO POSSIVELMENTE
                            If obj_CamposSplit.Length > 18 Then
                                ' An order type from column 18 is stored only when
                                ' FaturamentoRepositorio counts at least one matching type;
                                ' otherwise CD_TIPO_PEDIDO keeps what AddNew gave it.
                                If Trim(obj_CamposSplit(18) <> "" AndAlso New FaturamentoRepositorio(RepositorioBaseEmpresarial.ObterInstancia).BuscarQuantidadeTipoPedido(obj_CamposSplit(18)) > 0) Then
                                    rs2.Fields("CD_TIPO_PEDIDO").Value = Trim(obj_CamposSplit(18))
                                End If
                            End If

                            rs2.Fields("CD_FRETE").Value = Trim(obj_CamposSplit(8))

                            ' A numeric freight is stored with a decimal point and also kept in
                            ' FreteTotal for the E line; otherwise FreteTotal becomes 0 and the E
                            ' line writes no freight.
                            If IsNumeric(obj_CamposSplit(12)) Then
                                rs2.Fields("VL_FRETE").Value = Replace(Trim(obj_CamposSplit(12)), ",", ".")
                                FreteTotal = CDbl(Trim(obj_CamposSplit(12)))
                            Else
                                FreteTotal = 0.0
                            End If

                            ' A numeric carteira in column 10 wins over the configured one read at
                            ' the start.
                            If IsNumeric(obj_CamposSplit(10)) Then
                                rs2.Fields("CD_CARTEIRA").Value = obj_CamposSplit(10)
                            Else
                                rs2.Fields("CD_CARTEIRA").Value = Cur_CodigoCarteira
                            End If

                            rs2.Fields("CD_FORMA_PAGAMENTO").Value = Trim(obj_CamposSplit(5))

                            Dim dtaux As String
                            Dim Nova_Data As String

                            dtaux = Replace(Replace(obj_CamposSplit(6), "/", ""), ".", "")

                            ' The same yyyyMMdd text is rebuilt as dd/MM/yyyy for DT_EMISSAO.
                            Nova_Data = Mid(Trim(dtaux), 7, 2) & "/" & Mid(Trim(dtaux), 5, 2) & "/" & Mid(Trim(dtaux), 1, 4)

                            rs2.Fields("DT_EMISSAO").Value = Nova_Data

                            dtaux = Replace(Replace(obj_CamposSplit(7), "/", ""), ".", "")

                            ' The delivery date from column 7 goes through the same yyyyMMdd to
                            ' dd/MM/yyyy rebuild.
                            rs2.Fields("DT_ENTREGA").Value = Mid(Trim(dtaux), 7, 2) & "/" & Mid(Trim(dtaux), 5, 2) & "/" & Mid(Trim(dtaux), 1, 4)

                            ' *** Atualiza Barra de Status
                            st_Status.Text = "Aguarde... Pesquisando Cliente (" & Trim(obj_CamposSplit(3)) & ") Pedido Integração - " & Trim(obj_CamposSplit(2))
                            Application.DoEvents()

                            ' A client document shorter than 11 characters, measured before
                            ' trimming, is matched against NR_REGISTRO_INTERNACIONAL through
                            ' NUMEROS_STRING; longer ones against the cleaned NR_CPFCNPJ.
                            If obj_CamposSplit(3).Length < 11 Then
                                codEntidade = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "DBO.NUMEROS_STRING(NR_REGISTRO_INTERNACIONAL)='" & Replace(Trim(obj_CamposSplit(3)), "'", "''") & "'")
                            Else
                                codEntidade = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(Trim(obj_CamposSplit(3)), "'", "''") & "'")
                            End If
                            ' A client not found only raises a message box, which holds the import
                            ' until dismissed; the order is still saved without CD_CLIENTE.
                            If IsNumeric(codEntidade) Then
                                rs2.Fields("CD_CLIENTE").Value = codEntidade
                            Else
                                MsgBox("CLIENTE NÃO CADASTRADO NO SISTEMA!", vbInformation, My.Application.Info.Title)
                            End If

                            ' *** Atualiza Barra de Status
                            st_Status.Text = "Aguarde... Pesquisando Vendedor (" & Trim(obj_CamposSplit(4)) & ") Pedido Integração - " & Trim(obj_CamposSplit(2))
                            Application.DoEvents()

                            ' The seller is matched by cleaned document; when not found the screen
                            ' seller is used.
                            VendedorEntidade = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(Trim(obj_CamposSplit(4)), "'", "''") & "'")
                            If IsNumeric(VendedorEntidade) Then
                                rs2.Fields("CD_VENDEDOR").Value = VendedorEntidade
                            Else
                                rs2.Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                            End If

                            ' NR_ORDEM_COMPRA is written only when column 11 has text.
                            If Trim(obj_CamposSplit(11)) <> "" Then
                                rs2.Fields("NR_ORDEM_COMPRA").Value = Trim(obj_CamposSplit(11))
                            End If

                            rs2.Fields("DS_OBS").Value = "Pedido Importado Código Origem - " & Trim(obj_CamposSplit(2)) & " " & Trim(obj_CamposSplit(9))
                            ' DS_OBS_INTERNA holds the key that both the duplicate check above and
                            ' the E line's freight update search for, so the text 'PEDIDO ORIGEM:
                            ' ' must stay identical in all three places.
                            rs2.Fields("DS_OBS_INTERNA").Value = String.Format("PEDIDO ORIGEM: {0}", Trim(obj_CamposSplit(2)))
                            ' Every new order gets the status read once before the loop.
                            rs2.Fields("CD_STATUS").Value = status
                            rs2.Fields("CD_EMPRESA").Value = txt_Empresa.Text
                            rs2.Fields("CD_FILIAL").Value = txt_Filial.Text
                            rs2.Fields("CD_USUARIO").Value = Codigo_Usuario
                            rs2.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                            rs2.Fields("DT_ATUALIZACAO").Value = Dt_Atual
                            ' Optional columns 13 to 17 are read only when the line has more than
                            ' 13 fields; columns 14 to 17 are each checked again because a line
                            ' may end anywhere in that range.
                            If obj_CamposSplit.Length > 13 Then
                                If Not String.IsNullOrWhiteSpace(Trim(obj_CamposSplit(13))) Then
                                    Dim docClearTransportador As String = String.Empty


                                    ' *** Verifica o que Vem
                                    If Len(Replace(Replace(Replace(Trim(obj_CamposSplit(13)), ".", ""), "-", ""), "/", "")) > 11 Then
                                        'CNPJ
                                        mskTexto.Set(Trim(obj_CamposSplit(13)))
                                        docClearTransportador = mskTexto.ToString
                                    Else
                                        'CPF
                                        mskCPF.Set(Trim(obj_CamposSplit(13)))
                                        docClearTransportador = mskCPF.ToString
                                    End If

                                    ' The transporter document is formatted with the same CNPJ or
                                    ' CPF mask used for A lines, chosen by cleaned length, and
                                    ' compared directly with NR_CPFCNPJ; only entities with
                                    ' X_TRANSPORTADOR = 1 qualify, and a missing one leaves
                                    ' CD_TRANSPORTADOR unset.
                                    If Not String.IsNullOrWhiteSpace(docClearTransportador) Then
                                        Dim transportadoraId = retornarValorConsulta(Of Long)($"SELECT CD_ENTIDADE FROM TBL_ENTIDADES WHERE NR_CPFCNPJ = '{docClearTransportador}' AND X_TRANSPORTADOR = 1")

                                        If transportadoraId > 0 Then
                                            rs2.Fields("CD_TRANSPORTADOR").Value = transportadoraId
                                        End If
                                    End If
                                End If

                                ' Column 14, when present and not empty, replaces the screen
                                ' branch written above.
                                rs2.Fields("CD_FILIAL").Value = If(obj_CamposSplit.Length > 14 AndAlso obj_CamposSplit(14) <> "", Trim(obj_CamposSplit(14)), txt_Filial.Text)
                                ' Quantity and weights are read by CDbl with the current culture;
                                ' missing or empty columns store 0.
                                rs2.Fields("NR_QUANTIDADE").Value = If(obj_CamposSplit.Length > 15 AndAlso obj_CamposSplit(15) <> "", CDbl(Trim(obj_CamposSplit(15))), 0)
                                rs2.Fields("NR_PESO_BRUTO").Value = If(obj_CamposSplit.Length > 16 AndAlso obj_CamposSplit(16) <> "", CDbl(Trim(obj_CamposSplit(16))), 0)
                                rs2.Fields("NR_PESO_LIQUIDO").Value = If(obj_CamposSplit.Length > 17 AndAlso obj_CamposSplit(17) <> "", CDbl(Trim(obj_CamposSplit(17))), 0)
                            End If

                            rs2.Update()
                        End If

                    ' D line layout: 1 origin order code, 2 product code, 3 natureza code, 4
                    ' seller document, 5 quantity, 6 unit price, 7 discount, 8 total, 9 AL_ICMS,
                    ' 10 Al_ICMS_SUBST, 11 AL_IPI, 12 AL_MARGEM_SUBST, 13 PR_REDUCAO, 14 note, 15
                    ' almoxarifado code and unit freight, 16 lote. Column 15 is read without a
                    ' length check further down, so D lines need at least 16 fields.
                    Case "D" ' Jogando Informações Pedido -> Itens
                        ' *** Tratamentos
                        If rs3.State = 1 Then rs3.Close()

                        ' *** Recebo o Código do Pedido
                        Cod_Pedido = If(IsNothing(rs2.Fields("CD_PEDIDO").Value), 0, rs2.Fields("CD_PEDIDO").Value)

                        ' Item numbers restart at 1 whenever column 1 differs from the previous D
                        ' or F line's order code and otherwise grow by one; e.g. three D lines for
                        ' one order get items 1, 2 and 3. F lines share PedWeb and Seq_Item, so
                        ' services of the same order continue that count.
                        If PedWeb <> Trim(obj_CamposSplit(1)) Then
                            PedWeb = Trim(obj_CamposSplit(1))
                            Seq_Item = 1
                        Else
                            Seq_Item += 1
                        End If

                        ' *** Atualiza Barra de Status
                        st_Status.Text = "Aguarde... Pesquisando Itens do Pedido " & Trim(obj_CamposSplit(1))
                        Application.DoEvents()

                        ' An item is skipped when its order already has that item number, so
                        ' importing the same order again writes no item twice.
                        sSQL = "SELECT * FROM DBO.TBL_PEDIDOS_ITENS WHERE (CD_PEDIDO =" & Cod_Pedido & ") AND (CD_ITEM = " & Seq_Item & ")"
                        rs3.Open(sSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                        sSQL = String.Empty

                        If rs3.RecordCount <= 0 Then
                            ' *** Atualiza Barra de Status
                            st_Status.Text = "Aguarde... Gravando Itens do Pedido " & Trim(obj_CamposSplit(1)) & " - " & Seq_Item
                            Application.DoEvents()

                            rs3.AddNew()

                            Dim repositorioMaterial As New MaterialRepositorio(RepositorioBaseEmpresarial.ObterInstancia)

                            If obj_CamposSplit.Length > 15 Then

                                ' Column 15 is used only when BuscarAlmoxarifado finds it; an
                                ' empty or unknown code falls back to the default almoxarifado of
                                ' the session's Codigo_Filial and Codigo_Empresa, not the screen
                                ' fields, and a default of 0 stores NULL.
                                rs3.Fields("CD_ALMOXARIFADO").Value = If(obj_CamposSplit(15) = "" OrElse IsNothing(repositorioMaterial.BuscarAlmoxarifado(obj_CamposSplit(15))), If(New FilialRepositorio.FilialRepositorio(RepositorioBaseEmpresarial.ObterInstancia).ObterFilial(Codigo_Filial, Codigo_Empresa).CodigoAlmoxarifadoPadrao = 0, DBNull.Value, New FilialRepositorio.FilialRepositorio(RepositorioBaseEmpresarial.ObterInstancia).ObterFilial(Codigo_Filial, Codigo_Empresa).CodigoAlmoxarifadoPadrao), obj_CamposSplit(15))
                            End If

                            If obj_CamposSplit.Length > 16 Then
                                If obj_CamposSplit(16) <> "" Then
                                    ' A lote is stored only when BuscarLote finds it; otherwise
                                    ' CD_LOTE stays unset.
                                    If Not IsNothing(repositorioMaterial.BuscarLote(obj_CamposSplit(16))) Then
                                        rs3.Fields("CD_LOTE").Value = obj_CamposSplit(16)
                                    End If
                                End If
                            End If


                            rs3.Fields("CD_PEDIDO").Value = Cod_Pedido
                            rs3.Fields("CD_ITEM").Value = Seq_Item

                            ' Code, name and unit come from the values Retorna_Dados_Produto
                            ' leaves in these variables for column 2; the same variables are used
                            ' again by F lines.
                            Retorna_Dados_Produto(Trim(obj_CamposSplit(2)), Cur_CodigoProduto, Cur_NomeProduto, cur_Unidade)
                            rs3.Fields("CD_MATERIAL").Value = Cur_CodigoProduto
                            rs3.Fields("DS_UNIDADE").Value = cur_Unidade
                            rs3.Fields("DS_MATERIAL").Value = Cur_NomeProduto

                            'Com a primeira opção da combo, grava a natureza informada no arquivo ou a da tela
                            'nas demais opções a natureza fica em branco, para que seja tratada depois
                            If cmb_DesconsiderarNaturezas.SelectedIndex = 0 Then
                                ' '999999999' in column 3 asks for the screen natureza, the same
                                ' as a blank column; any other code is stored with its description
                                ' from TBL_CME, read through LiteralNumerico.
                                If Trim(obj_CamposSplit(3)) = "999999999" Then
                                    rs3.Fields("CD_CME").Value = txt_Natureza_Saida.Text
                                    rs3.Fields("DS_CME").Value = lbl_Natureza_Saida.Text
                                ElseIf Trim(obj_CamposSplit(3)) <> "" Then
                                    rs3.Fields("CD_CME").Value = Trim(obj_CamposSplit(3))
                                    rs3.Fields("DS_CME").Value = Busca_Campo_Tabela(Me.Name, "DS_CME", "TBL_CME", "CD_CME=" & LiteralNumerico(obj_CamposSplit(3)))
                                Else
                                    rs3.Fields("CD_CME").Value = txt_Natureza_Saida.Text
                                    rs3.Fields("DS_CME").Value = lbl_Natureza_Saida.Text
                                End If
                            Else
                                rs3.Fields("CD_CME").Value = DBNull.Value
                                rs3.Fields("DS_CME").Value = DBNull.Value
                            End If

                            ' Monetary and quantity text only has commas turned into points, e.g.
                            ' '10,5' becomes '10.5'.
                            rs3.Fields("VL_UNITARIO").Value = Replace(Trim(obj_CamposSplit(6)), ",", ".")
                            rs3.Fields("VL_DESCONTO").Value = Replace(Trim(obj_CamposSplit(7)), ",", ".")
                            rs3.Fields("VL_TOTAL").Value = Replace(Trim(obj_CamposSplit(8)), ",", ".")
                            rs3.Fields("NR_QUANTIDADE").Value = Replace(Trim(obj_CamposSplit(5)), ",", ".")
                            ' Each rate column stores 0 when IsNumeric rejects it, so blanks and
                            ' text do not stop the line.
                            If IsNumeric(obj_CamposSplit(9)) Then
                                rs3.Fields("AL_ICMS").Value = Replace(Trim(obj_CamposSplit(9)), ",", ".")
                            Else
                                rs3.Fields("AL_ICMS").Value = 0
                            End If

                            If IsNumeric(obj_CamposSplit(10)) Then
                                rs3.Fields("Al_ICMS_SUBST").Value = Replace(Trim(obj_CamposSplit(10)), ",", ".")
                            Else
                                rs3.Fields("Al_ICMS_SUBST").Value = 0
                            End If

                            If IsNumeric(obj_CamposSplit(11)) Then
                                rs3.Fields("AL_IPI").Value = Replace(Trim(obj_CamposSplit(11)), ",", ".")
                            Else
                                rs3.Fields("AL_IPI").Value = 0
                            End If
                            If IsNumeric(obj_CamposSplit(12)) Then
                                rs3.Fields("AL_MARGEM_SUBST").Value = Replace(Trim(obj_CamposSplit(12)), ",", ".")
                            Else
                                rs3.Fields("AL_MARGEM_SUBST").Value = 0
                            End If
                            If IsNumeric(obj_CamposSplit(13)) Then
                                rs3.Fields("PR_REDUCAO").Value = Replace(Trim(obj_CamposSplit(13)), ",", ".")
                            Else
                                rs3.Fields("PR_REDUCAO").Value = 0
                            End If


                            ' *** Atualiza Barra de Status
                            st_Status.Text = "Aguarde... Pesquisando Vendedor (" & Trim(obj_CamposSplit(4)) & ") Pedido Integração - " & Trim(obj_CamposSplit(1))
                            Application.DoEvents()

                            ' The item seller is matched by cleaned document, on its own for each
                            ' line, and can differ from the order's seller.
                            VendedorEntidade = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(Trim(obj_CamposSplit(4)), "'", "''") & "'")
                            If IsNumeric(VendedorEntidade) Then
                                rs3.Fields("CD_VENDEDOR").Value = VendedorEntidade
                            Else
                                rs3.Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                                ' The fallback seller is also kept in VendedorEntidade, so the
                                ' commission lookup below uses the same seller the item was saved
                                ' with.
                                VendedorEntidade = txt_Vendedor.Text
                            End If

                            'Optei por não utilizar as classes pois o importador é extenso e ficaria imenso, então optei por utilizar os repositorios
                            'diretamente, logo este será um repositorio rápido para se trabalhar
                            Dim objMaterial As Material = repositorioMaterial.BuscarMaterial(CLng(Cur_CodigoProduto))

                            ' A blank column 14 builds the note from the product's ObservacaoNf,
                            ' Certificado and UfCertificado joined by two spaces; otherwise the
                            ' file text is used.
                            If Trim(obj_CamposSplit(14)) = "" Then
                                rs3.Fields("DS_OBS").Value = objMaterial.ObservacaoNf & "  " & objMaterial.Certificado & "  " & objMaterial.UfCertificado
                            Else
                                rs3.Fields("DS_OBS").Value = Trim(obj_CamposSplit(14))
                            End If
                            ' The commission rate depends on both the product and the seller
                            ' resolved above.
                            rs3.Fields("PR_COMISSAO").Value = _servicoImportacao.BuscarComissaoMaterial(Cur_CodigoProduto, VendedorEntidade)
                            ' Unit freight comes from column 15 with its decimal comma turned into
                            ' a point.
                            rs3.Fields("VL_UNITARIO_FRETE").Value = Replace(Trim(obj_CamposSplit(15)), ",", ".")
                            rs3.Fields("CD_USUARIO").Value = Codigo_Usuario
                            rs3.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                            rs3.Fields("DT_ATUALIZACAO").Value = Dt_Atual
                            rs3.Update()
                        End If

                    ' F line layout: 1 origin order code, 2 service code, 3 natureza code, 4
                    ' seller document, 5 quantity, 6 unit price, 7 total, 8 additional NF-e text,
                    ' 9 ISS rate, 10 IRRF rate, 11 INSS rate, 12 CSLL rate; at least 13 fields are
                    ' required.
                    Case "F"
                        ' *** Jogando Informações Pedido -> Serviços
                        ' *** Tratamentos
                        If rs4.State = 1 Then rs4.Close()

                        ' Unlike D, the order code is taken from rs2 only when the origin code
                        ' changes; an F line after D lines of the same order keeps the code D
                        ' already set.
                        If PedWeb <> Trim(obj_CamposSplit(1)) Then
                            Cod_Pedido = rs2.Fields("CD_PEDIDO").Value
                            PedWeb = Trim(obj_CamposSplit(1))
                            Seq_Item = 1
                        Else
                            Seq_Item += 1
                        End If

                        ' *** Atualiza Barra de Status
                        st_Status.Text = "Aguarde... Pesquisando Serviços do Pedido" & Trim(obj_CamposSplit(1))
                        Application.DoEvents()
                        ' Services are written only when the order code is numeric; otherwise the
                        ' line is counted but nothing is saved.
                        If IsNumeric(Cod_Pedido) Then

                            sSQL = "SELECT * FROM DBO.TBL_PEDIDOS_SERVICOS WHERE (CD_PEDIDO =" & Cod_Pedido & ") AND (CD_ITEM = " & Seq_Item & ")"
                            rs4.Open(sSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                            sSQL = String.Empty


                            If rs4.RecordCount <= 0 Then
                                ' *** Atualiza Barra de Status
                                st_Status.Text = "Aguarde... Gravando Serviços do Pedido " & Trim(obj_CamposSplit(1)) & " - " & Seq_Item
                                Application.DoEvents()

                                rs4.AddNew()

                                Dim Cod_CA As Integer
                                ' Cod_CA, the product linked to column 2 in the identification
                                ' table, wins over the code Retorna_Dados_Produto found, and the
                                ' name is then read again for whichever code was chosen so
                                ' DS_SERVICO matches CD_SERVICO; the unit still comes from
                                ' Retorna_Dados_Produto.
                                Cod_CA = BuscarCodigoMaterial(Trim(obj_CamposSplit(2)))

                                rs4.Fields("CD_PEDIDO").Value = Cod_Pedido
                                rs4.Fields("CD_ITEM").Value = Seq_Item

                                Retorna_Dados_Produto(Trim(obj_CamposSplit(2)), Cur_CodigoProduto, Cur_NomeProduto, cur_Unidade)
                                Cur_CodigoProduto = If(Cod_CA <> 0, Cod_CA, Cur_CodigoProduto)
                                Cur_NomeProduto = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(String.Format("SELECT DS_MATERIAL FROM TBL_MATERIAIS WHERE CD_MATERIAL = {0}", Cur_CodigoProduto))

                                rs4.Fields("CD_SERVICO").Value = Cur_CodigoProduto
                                rs4.Fields("DS_UNIDADE").Value = cur_Unidade
                                rs4.Fields("DS_SERVICO").Value = Cur_NomeProduto

                                ' The natureza rule matches D lines but uses the service natureza
                                ' fields, and the combo choice does not apply here.
                                If Trim(obj_CamposSplit(3)) = "999999999" Then
                                    rs4.Fields("CD_CME").Value = txt_Natureza_Servicos.Text
                                    rs4.Fields("DS_CME").Value = lbl_Natureza_Servicos.Text
                                ElseIf Trim(obj_CamposSplit(3)) <> "" Then
                                    rs4.Fields("CD_CME").Value = Trim(obj_CamposSplit(3))
                                    rs4.Fields("DS_CME").Value = Busca_Campo_Tabela(Me.Name, "DS_CME", "TBL_CME", "CD_CME=" & LiteralNumerico(obj_CamposSplit(3)))
                                Else
                                    rs4.Fields("CD_CME").Value = txt_Natureza_Servicos.Text
                                    rs4.Fields("DS_CME").Value = lbl_Natureza_Servicos.Text
                                End If
                                rs4.Fields("NR_QUANTIDADE").Value = Replace(Trim(obj_CamposSplit(5)), ",", ".")
                                rs4.Fields("VL_UNITARIO").Value = Replace(Trim(obj_CamposSplit(6)), ",", ".")
                                rs4.Fields("VL_TOTAL").Value = Replace(Trim(obj_CamposSplit(7)), ",", ".")

                                ' *** Atualiza Barra de Status
                                st_Status.Text = "Aguarde... Pesquisando Vendedor (" & Trim(obj_CamposSplit(4)) & ") Pedido Integração - " & Trim(obj_CamposSplit(1))
                                Application.DoEvents()

                                ' Unlike D lines, a seller not found leaves CD_VENDEDOR unset
                                ' rather than using the screen seller.
                                VendedorEntidade = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(Trim(obj_CamposSplit(4)), "'", "''") & "'")
                                If IsNumeric(VendedorEntidade) Then
                                    rs4.Fields("CD_VENDEDOR").Value = VendedorEntidade
                                End If

                                If Trim(obj_CamposSplit(8)) = "" Then
                                    rs4.Fields("DS_INFO_ADICIONAL_NFE").Value = DBNull.Value
                                Else
                                    rs4.Fields("DS_INFO_ADICIONAL_NFE").Value = Trim(obj_CamposSplit(8))
                                End If

                                ' Without a rate in column 9, the branch's ISS rate for the
                                ' service is used, and when that is empty the product's AL_ISS
                                ' from ReturnValueTax. A file rate also sets VL_BASE_ISS to the
                                ' line total from column 7; the fallback paths leave the base
                                ' unset.
                                Dim Aliquota As String = BuscarAliquotaIssServicoFilial(Cur_CodigoProduto)

                                If Trim(obj_CamposSplit(9)) = "" Then
                                    rs4.Fields("AL_ISS").Value = If(Aliquota <> "", Aliquota, ReturnValueTax("AL_ISS", Cur_CodigoProduto))
                                Else
                                    rs4.Fields("AL_ISS").Value = Replace(Trim(obj_CamposSplit(9)), ",", ".")
                                    rs4.Fields("VL_BASE_ISS").Value = Replace(Trim(obj_CamposSplit(7)), ",", ".")
                                End If

                                ' Blank IRRF and INSS rates come from ReturnValueTax for the
                                ' chosen service code, each by its own column name.
                                If Trim(obj_CamposSplit(10)) = "" Then
                                    rs4.Fields("AL_IRRF").Value = ReturnValueTax("PR_IRRF", Cur_CodigoProduto)
                                Else
                                    rs4.Fields("AL_IRRF").Value = Replace(Trim(obj_CamposSplit(10)), ",", ".")
                                End If

                                If Trim(obj_CamposSplit(11)) = "" Then
                                    rs4.Fields("AL_INSS").Value = ReturnValueTax("PR_INSS", Cur_CodigoProduto)
                                Else
                                    rs4.Fields("AL_INSS").Value = Replace(Trim(obj_CamposSplit(11)), ",", ".")
                                End If

                                ' A blank CSLL rate comes from PR_CSSL_SERVICO in TBL_IMPOSTOS for
                                ' the session company.
                                If Trim(obj_CamposSplit(12)) = "" Then
                                    rs4.Fields("AL_CSLL").Value = CDbl(Busca_Campo_Tabela(Me.Name, "PR_CSSL_SERVICO", "TBL_IMPOSTOS", String.Format("CD_EMPRESA = {0}", Codigo_Empresa)))
                                Else
                                    rs4.Fields("AL_CSLL").Value = Replace(Trim(obj_CamposSplit(12)), ",", ".")
                                End If

                                rs4.Fields("CD_USUARIO").Value = Codigo_Usuario
                                rs4.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                rs4.Fields("DT_ATUALIZACAO").Value = Dt_Atual
                                rs4.Update()
                            End If
                        End If
                    ' E line: column 1 is the order's item count. Pending freight from the C line
                    ' is written to each order of this company and screen branch whose
                    ' DS_OBS_INTERNA carries PedWeb, the code of the last D or F line, with no
                    ' date filter, and then cleared so it is written once.
                    Case "E"
                        ' *** Jogando Informações Pedido -> Despesas
                        If FreteTotal > 0 Then
                            ' FreteTotal becomes text and its comma a point, so 15,75 under a
                            ' comma-decimal culture reaches the SQL as 15.75.
                            CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS SET VL_FRETE =" & Replace(FreteTotal, ",", ".") & " WHERE (DS_OBS_INTERNA ='PEDIDO ORIGEM: " & Replace(PedWeb, "'", "''") & "') AND (CD_EMPRESA=" & txt_Empresa.Text & ") AND (CD_FILIAL=" & txt_Filial.Text & ")")
                            FreteTotal = 0.0
                        End If

                        ' The success node appears only when the last item number equals the count
                        ' in column 1; e.g. items numbered 1 to 3 with a count of 3 add the node,
                        ' while a mismatch adds nothing.
                        If Seq_Item = obj_CamposSplit(1) Then
                            treeNoRoot = TreeView.Nodes.Add("Pedido Web - " & Trim(PedWeb) & " Importado com sucesso! Número de Itens: " & obj_CamposSplit(1))
                            TreeView.SelectedNode = treeNoRoot
                        End If
                End Select

                ' Advanced for every line, whatever its type.
                ProgressBar.Value += 1
            Next

            ' The last order is never followed by a C line, so its item weights are recalculated
            ' here, using the last order code set by a D or F line.
            Call New ImportacaoPedidoArquivoServico(RepositorioBaseEmpresarial.ObterInstancia, Cod_Pedido).CalcularPesosItens(Codigo_Empresa)

            ' Elapsed time since Data_Inicial, in the form ObterTempoDecorridoDescritivo gives.
            TreeView.Nodes.Add(String.Format("Tempo decorrido: {0}", ObterTempoDecorridoDescritivo(Data_Inicial)))
            treeNoRoot = TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            ' *** Rotina de Loading End
            Loading_Fim()

            MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", vbInformation, My.Application.Info.Title)
            st_Status.Text = "Pronto."
            Application.DoEvents()
        Catch ex As Exception
            ' Any exception stops the remaining lines; rows already updated stay in the database,
            ' the error goes to Trata_Erros with the method name, and the loading indicator is
            ' closed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            Loading_Fim()
        Finally
            ' Each recordset is checked for the open state (1), since any of them may still be
            ' open on its last row whether the loop finished or failed.
            If rs.State = 1 Then rs.Close()
            If rs1.State = 1 Then rs1.Close()
            If rs2.State = 1 Then rs2.Close()
            If rs3.State = 1 Then rs3.Close()
            If rs4.State = 1 Then rs4.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Parses text as a decimal with the invariant culture, allowing surrounding spaces, a sign and
    ''' a point, and returns it in invariant form for concatenation into SQL filters: ' 5102 ' gives
    ''' '5102' and '12.5' gives '12.5', while '12,5' or letters throw FormatException.
    ''' </summary>
    Private Shared Function LiteralNumerico(valor As String) As String
        Return Decimal.Parse(Trim(valor), NumberStyles.Integer Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The product that holds the file's code among its identification codes
    ''' (TBL_MATERIAIS_CODIGOS_IDENTIFICACAO); 0 when none does.
    ''' </summary>
    Private Function BuscarCodigoMaterial(identificacao As String) As Integer
        ' The code goes as a parameter bound to '?' rather than being concatenated into the query.
        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)("SELECT CD_MATERIAL FROM DBO.TBL_MATERIAIS_CODIGOS_IDENTIFICACAO WHERE CD_IDENTIFICACAO = ?", identificacao)
    End Function

    ''' <summary>
    ''' ORDEM DE COMPRA (index 10). The layout of a purchase-order file is not known, so the import
    ''' says so and reads nothing.
    ''' </summary>
    Private Sub ImportarArquivoOrdemCompra()
        MsgBox("O Layout de Importação de Ordem de Compra não está disponível.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
    End Sub

    ''' <summary>
    ''' Records the code of a product just registered from the file among its identification codes,
    ''' so BuscarCodigoMaterial finds it on the next import.
    ''' </summary>
    Private Sub CadastrarIdentificacaoFilial(identificacao As Short)
        ' The Short is turned back into invariant text, so a column value such as '0042' is
        ' recorded and searched as '42'.
        Dim codigo As String = identificacao.ToString(CultureInfo.InvariantCulture)
        Dim repositorio = RepositorioBaseEmpresarial.ObterInstancia
        ' A link already present is left alone, so a second call for the same code adds no
        ' duplicate.
        If BuscarCodigoMaterial(codigo) > 0 Then Exit Sub
        ' INSERT ... SELECT copies the link from TBL_MATERIAIS: one row for each product whose
        ' CD_IDENTIFICACAO equals the text, and none when no product matches.
        repositorio.ExecutarComando("INSERT INTO DBO.TBL_MATERIAIS_CODIGOS_IDENTIFICACAO (CD_IDENTIFICACAO, CD_MATERIAL) SELECT CD_IDENTIFICACAO, CD_MATERIAL FROM DBO.TBL_MATERIAIS WHERE CD_IDENTIFICACAO = ?", codigo)
    End Sub
#End Region

End Class
