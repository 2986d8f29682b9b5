' Imports e-commerce orders held in the form's Cabecalho (order headers) and Produtos (order
' lines) collections into SQL Server tables, using ADODB recordsets on the shared CnBanco
' connection. After checking the form's required codes, it loads the whole TBL_CME natureza list.
' It then walks Produtos once, inserting unknown materials and recording the CFOP of each known
' material for the buyer's state. Next it walks Cabecalho, inserting missing customers, new orders
' and their items. The material-to-natureza list built in the product pass is what the item step
' reads, so the product pass must run before the header pass. For each order that reaches the
' order step, the XML file is deleted over FTP or locally, and IDENTITY_INSERT on TBL_PEDIDOS is
' switched off at the end or on error.
Imports System.IO
Imports System.IO.Directory
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports FirebirdSql.Data.FirebirdClient
Imports Ninject
Imports nMivorio_NFe
Imports TalneTix.BD
Imports TalneTix.Entities
Imports TalneTix.Negocios
Imports TalneTix.Repositorio
Imports TalneTix.Utilitarios
Imports Mivorio.GeradorArquivoTexto
Imports System.Xml
Imports nMivorio.Tools
Imports System.Security.Principal
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml.XPath
Imports System.Net
Imports ADODB
Imports TalneTix.Entities.tArquivoNFe
Imports TalneTix.Entities.tArquivoNFeDetalhe
Imports TalneTix.Entities.tArquivoNFeCobrancaDuplicata
Imports nMivorio.Utils
Imports nMivorio.SATCFe

Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs synchronously on the UI thread and calls Application.DoEvents after each status message
    ''' so the label and progress bar repaint. It reads the form's text boxes directly for every
    ''' default code, so edits made while it runs would affect the orders processed afterwards.
    ''' </summary>
    Private Sub Importar_Arquivo_Pedidos_SIS_E_Commerce()

        ' Each numeric code below is only flagged on the shared ErrorProvider rather than aborting
        ' at once. That way every invalid field is marked before the single check further down
        ' decides whether to stop. IsNumeric rejects empty text, so a blank code counts as
        ' missing.
        If IsNumeric(txt_Empresa.Text) = False Then
            Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If IsNumeric(txt_Filial.Text) = False Then
            Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        If IsNumeric(txt_SubGrupo.Text) = False Then
            Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "O Código do SubGrupo é Obrigatório.")
        End If

        If IsNumeric(txt_Tipo_Item.Text) = False Then
            Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Tipo_Item, "O Código do Tipo Item é Obrigatório.")
        End If

        If IsNumeric(txt_Genero.Text) = False Then
            Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Genero, "O Código do Gênero é Obrigatório.")
        End If

        If IsNumeric(txt_Natureza_Saida.Text) = False Then
            Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Natureza_Saida, "O Código da Natureza de Saída é Obrigatório.")
        End If

        If IsNumeric(txt_Vendedor.Text) = False Then
            Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Vendedor, "O Código do Vendedor é Obrigatório.")
        End If

        If IsNumeric(txt_Carteira.Text) = False Then
            Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Carteira, "O Código da Carteira é Obrigatório.")
        End If

        If IsNumeric(txt_FormaPagamento.Text) = False Then
            Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_FormaPagamento, "O Código da Forma de Pagamento é Obrigatório.")
        End If

        ' The FTP URL, user and password are required only when no local file path is set, because
        ' an empty path means the order files are deleted on the FTP server after import.
        If txt_Caminho_Arquivo.Text = "" Then
            If txt_URL_FTP.Text = "" Then
                Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_URL_FTP, "O Endereço URL do FTP é Obrigatório.")
            End If

            If txt_Usuario_FTP.Text = "" Then
                Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Usuario_FTP, "O Usuário do FTP é Obrigatório.")
            End If

            If txt_Senha_FTP.Text = "" Then
                Call Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Senha_FTP, "A Senha do FTP é Obrigatório.")
            End If
        End If

        ' Stops before any database work while any control still carries an error, and asks
        ' Seta_Foco_Erro to move focus to a flagged control, so nothing is written from a
        ' half-filled form.
        If Funcoes.Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Call Procedures.Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
            Exit Sub
        End If

        Dim Str_Sql As String = ""
        Dim rs_Pesquisa_Cliente As New ADODB.Recordset
        Dim rs_Pesquisa_Produto As New ADODB.Recordset
        Dim rs_Pedido_Integracao As New ADODB.Recordset
        Dim rs_Pedido_Itens_Integracao As New ADODB.Recordset
        Dim rs_Pesquisa_Cidade As New ADODB.Recordset
        Dim rs_Pesquisa_CME As New ADODB.Recordset
        ' The masks turn the plain document and postal codes from the file into the punctuated
        ' form stored in TBL_ENTIDADES. For example, a 14-character document 12345678000199 set
        ' into the CNPJ mask reads back as 12.345.678/0001-99, and its A positions also accept
        ' letters.
        Dim MaskedTextProvider_CNPJ As New System.ComponentModel.MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
        Dim MaskedTextProvider_CPF As New System.ComponentModel.MaskedTextProvider("999\.999\.999\-99")
        Dim MaskedTextProvider_CEP As New System.ComponentModel.MaskedTextProvider("99999\-999")
        Dim String_CNPJ_Alfanumerico As String = ""
        Dim Codigo_Entidade As String = ""
        Dim Codigo_Status As String = ""
        Dim Busca_Codigo_Pedido As String = ""
        Dim IntegraTabela_Arquivo_ItemTexto As String = ""
        Dim IntegraTabela_Arquivo_Item_Descricao As String = ""
        Dim IntegraTabela_Arquivo_Item_UnidadeSaida As String = ""
        Dim Busca_Codigo_Pedido_Item As String = ""
        Dim contador_itens As Integer = 0
        Dim StringConverter As String = ""
        ' arraylist_natureza caches every TBL_CME code and description once. arraylist_materiais
        ' maps each already-registered material to the CME chosen for the buyer's state, and the
        ' item step later looks materials up in this second list.
        Dim arraylist_materiais As List(Of Materiais) = New List(Of Materiais)()
        Dim arraylist_natureza As List(Of Natureza) = New List(Of Natureza)()

        st_Status.Text = "Aguarde... Verificando Carteira das Configurações do Pedido."
        Application.DoEvents()
        Call Funcoes.Busca_Campo_Tabela(Me.Name, "CD_CARTEIRA", "TBL_CONFIGURACOES_PEDIDOS", "(CD_EMPRESA = " & txt_Empresa.Text & ") AND (CD_FILIAL=" & txt_Filial.Text & ")", "")

        st_Status.Text = "Aguarde... Verificando Fluxograma para Faturamento do Pedido."
        Application.DoEvents()
        ' When the company has a billing flowchart, new orders start in the status of its step 1.
        ' Otherwise the status comes from TBL_STATUS_GLOBAL with any CD_STATUS above zero,
        ' whichever row Busca_Campo_Tabela returns.
        If Funcoes.Busca_Count("TBL_EMPRESAS_FLUXOGRAMA_FATURAMENTO", "CD_EMPRESA = " & txt_Empresa.Text) > 0 Then
            st_Status.Text = "Buscando Status Padrão Fluxograma do Pedido."
            Application.DoEvents()
            Codigo_Status = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_STATUS", "TBL_EMPRESAS_FLUXOGRAMA_FATURAMENTO", "CD_EMPRESA = " & txt_Empresa.Text & " AND CD_ITEM  = 1", "")
            txt_DescCampo = "0"
        Else
            st_Status.Text = "Aguarde... Verificando Status."
            Application.DoEvents()
            Codigo_Status = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_STATUS", "TBL_STATUS_GLOBAL", "CD_STATUS > 0", "")
            txt_DescCampo = "0"
        End If


        ' Client-side cursors make RecordCount report the real number of rows after Open, and
        ' every existence check below relies on that. With a server-side dynamic cursor ADO can
        ' report -1, which would make each lookup look empty and lead to an insert.
        rs_Pesquisa_Cliente.ActiveConnection = CnBanco
        rs_Pesquisa_Cliente.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs_Pesquisa_Produto.ActiveConnection = CnBanco
        rs_Pesquisa_Produto.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs_Pedido_Integracao.ActiveConnection = CnBanco
        rs_Pedido_Integracao.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs_Pedido_Itens_Integracao.ActiveConnection = CnBanco
        rs_Pedido_Itens_Integracao.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs_Pesquisa_Cidade.ActiveConnection = CnBanco
        rs_Pesquisa_Cidade.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs_Pesquisa_CME.ActiveConnection = CnBanco
        rs_Pesquisa_CME.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        ' contador_pedidos_importacao counts only orders actually inserted. existe_cidade is set
        ' for any rejected order, whether the reason is a bad city or an order number already in
        ' the database.
        Dim contador_pedidos_importacao As Long = 0
        Dim existe_cidade As Boolean = False
        Try

            ' Loading_Inicia here is paired with Loading_Fim both after the normal run and in the
            ' error handler.
            Call Procedures.Loading_Inicia()
            ProgressBar.Value = 0

            st_Status.Text = "Aguarde... Verificando Natureza (CME) do Pedido."
            Application.DoEvents()
            ' Loads the full natureza table into memory once, so each product's CFOP description
            ' can be found without another query. The recordset is released afterwards because it
            ' is not reopened.
            With rs_Pesquisa_CME
                Str_Sql = "SELECT CD_CME, DS_CME FROM DBO.TBL_CME ORDER BY CD_CME"

                .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                Str_Sql = String.Empty

                If .RecordCount > 0 Then

                    Do Until .EOF
                        arraylist_natureza.Add(New Natureza(.Fields("CD_CME").Value, .Fields("DS_CME").Value))
                        .MoveNext()
                    Loop

                End If

                .Close()

            End With

            rs_Pesquisa_CME = Nothing

            Dim Codigo_Cidade As String = "0"

            st_Status.Text = "Aguarde... Verificando Produto(s) do Pedido."
            Application.DoEvents()
            ' First pass over every order line. A material missing from TBL_MATERIAIS is created
            ' from the line's data, while an existing one only contributes its CFOP to
            ' arraylist_materiais. A material inserted here gets no entry, so its items later fall
            ' back to the form's natureza.
            If Produtos.Count > 0 Then
                For i As Long = 0 To Produtos.Count - 1
                    With rs_Pesquisa_Produto
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            .Close()
                        End If

                        st_Status.Text = "Aguarde... Pesquisando Produto - " & Produtos(i).produto_nome
                        Application.DoEvents()
                        ' Single quotes in the code are doubled before it is placed in the SQL
                        ' literal, so a code such as AB'1 is sent as 'AB''1'.
                        Str_Sql = "SELECT * FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = '" & Replace(Trim(Produtos(i).produto_codigo), "'", "''") & "'"

                        .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                        Str_Sql = String.Empty

                        ' New materials take the subgroup and item type from the form, unit code
                        ' 1, no service flag and ECF tax situation I. The same trimmed product
                        ' code is written to both CD_MATERIAL and CD_IMPORTACAO.
                        If .RecordCount <= 0 Then
                            st_Status.Text = "Aguarde... Gravando Produto - " & Trim(Produtos(i).produto_codigo)
                            Application.DoEvents()
                            .AddNew()
                            .Fields("CD_MATERIAL").Value = Trim(Produtos(i).produto_codigo)
                            .Fields("CD_IMPORTACAO").Value = Trim(Produtos(i).produto_codigo)
                            .Fields("CD_IDENTIFICACAO").Value = Trim(Produtos(i).produto_referencia)
                            ' Commas are removed before Remove_Caracteres_Especiais runs, and the
                            ' same cleaned name fills both the internal description and the
                            ' invoice description.
                            .Fields("DS_MATERIAL").Value = Funcoes.Remove_Caracteres_Especiais(Trim(Replace(Produtos(i).produto_nome, ",", "")))
                            .Fields("DS_MATERIAL_NF").Value = Funcoes.Remove_Caracteres_Especiais(Trim(Replace(Produtos(i).produto_nome, ",", "")))
                            ' Prices arrive with a decimal comma and are stored as text with a
                            ' dot, so 12,50 is written as 12.50.
                            .Fields("VL_VENDA").Value = Replace(Produtos(i).produto_preco, ",", ".")
                            .Fields("CD_TIPO_ITEM").Value = txt_Tipo_Item.Text
                            .Fields("CD_SUBGRUPO").Value = txt_SubGrupo.Text
                            .Fields("CD_UNIDADE").Value = "1" 'Unidade
                            .Fields("X_SERVICO").Value = 0 'Não é prestação de serviço
                            .Fields("NR_SITTRIBUTARIA_ECF").Value = "I"
                            .Fields("CD_USUARIO").Value = Codigo_Usuario
                            .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                            .Fields("DT_ATUALIZACAO").Value = Dt_Atual
                            .Update()
                        Else
                            'PESQUISA OS CFOPs
                            If Produtos(i).cliente_estado = frm_Principal.st_UF.Text Then
                                ' The CFOP column depends on whether the line's buyer state equals
                                ' the state shown on the main form: CD_CME_DUF for the same state,
                                ' CD_CME_FUF otherwise. A non-numeric value in that column leaves
                                ' the material without an entry.
                                If IsNumeric(.Fields("CD_CME_DUF").Value) = True Then
                                    ' The description is taken from the first natureza with that
                                    ' code in the cached list. One entry is added per order line,
                                    ' so a material sold to buyers in different states can appear
                                    ' more than once, and the item step uses whichever entry comes
                                    ' first.
                                    Dim query As System.Collections.Generic.IEnumerable(Of Natureza) = From item_natureza As Natureza In arraylist_natureza Where item_natureza.CD_NATUREZA = .Fields("CD_CME_DUF").Value
                                    arraylist_materiais.Add(New Materiais(.Fields("CD_MATERIAL").Value, .Fields("CD_CME_DUF").Value, query(0).DS_NATUREZA))
                                End If
                            Else
                                If IsNumeric(.Fields("CD_CME_FUF").Value) = True Then
                                    Dim query As System.Collections.Generic.IEnumerable(Of Natureza) = From item_natureza As Natureza In arraylist_natureza Where item_natureza.CD_NATUREZA = .Fields("CD_CME_FUF").Value
                                    arraylist_materiais.Add(New Materiais(.Fields("CD_MATERIAL").Value, .Fields("CD_CME_FUF").Value, query(0).DS_NATUREZA))
                                End If
                            End If
                        End If

                    End With
                Next
            End If

            st_Status.Text = "Aguarde... Verificando Cliente do Pedido."
            Application.DoEvents()
            ' Second pass, one order header at a time. The progress bar maximum is the header
            ' count, and it advances once per header, rejected ones included.
            If Cabecalho.Count > 0 Then

                ProgressBar.Maximum = Cabecalho.Count

                For i As Long = 0 To Cabecalho.Count - 1

                    st_Status.Text = "Aguarde... Verificando Cidade do Cliente - " & Trim(Cabecalho(i).cliente_codigo)
                    Application.DoEvents()
                    ' The city is matched by exact description after Remove_Caracteres_Especiais
                    ' is applied to the file value, with quotes doubled. An empty result means no
                    ' match, and the order is then rejected below.
                    Codigo_Cidade = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_CIDADE", "DBO.TBL_ENDERECO_CIDADES", "DS_CIDADE = '" & Replace(Funcoes.Remove_Caracteres_Especiais(Cabecalho(i).cliente_cidade), "'", "''") & "'", "")

                    ' The customer is looked up or created only when three things hold: the city
                    ' was found, the header carries no earlier validation error, and the city is
                    ' not the literal sentinel value tested here.
                    If (Trim(Codigo_Cidade) <> "") And (Cabecalho(i).pedido_erro_validacao = "") And (Cabecalho(i).cliente_cidade <> "?mercadolivre") Then
                        With rs_Pesquisa_Cliente
                            If .State = ADODB.ObjectStateEnum.adStateOpen Then
                                .Close()
                            End If

                            st_Status.Text = "Aguarde... Pesquisando Cliente - " & Trim(Cabecalho(i).cliente_documento)
                            Application.DoEvents()
                            ' LIMPAR_CNPJ_ALFANUMERICO is applied to the stored NR_CPFCNPJ so the
                            ' masked database value can be compared with the plain document from
                            ' the file. The same comparison is repeated when the order later looks
                            ' up CD_ENTIDADE.
                            Str_Sql = "SELECT * FROM DBO.TBL_ENTIDADES WHERE DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(Cabecalho(i).cliente_documento, "'", "''") & "'"

                            .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            Str_Sql = String.Empty

                            ' An existing customer is left untouched, and only unknown documents
                            ' create a new entity. Text fields are cut to the lengths used below,
                            ' such as 90 characters for the name and trade name.
                            If .RecordCount <= 0 Then
                                st_Status.Text = "Aguarde... Gravando Cliente - " & Trim(Cabecalho(i).cliente_documento)
                                Application.DoEvents()
                                .AddNew()
                                .Fields("DS_ENTIDADE").Value = Mid(Trim(Cabecalho(i).cliente_nome), 1, 90)
                                .Fields("DS_FANTASIA").Value = Mid(Trim(Cabecalho(i).cliente_apelido), 1, 90)

                                ' Documents longer than 11 characters are treated as CNPJ and the
                                ' rest as CPF, so an 11-digit 12345678901 becomes 123.456.789-01.
                                If Len(Trim(Cabecalho(i).cliente_documento)) > 11 Then
                                    MaskedTextProvider_CNPJ.Set(Trim(Cabecalho(i).cliente_documento))
                                    String_CNPJ_Alfanumerico = MaskedTextProvider_CNPJ.ToString
                                Else
                                    MaskedTextProvider_CPF.Set(Trim(Cabecalho(i).cliente_documento))
                                    String_CNPJ_Alfanumerico = MaskedTextProvider_CPF.ToString
                                End If

                                .Fields("NR_CPFCNPJ").Value = String_CNPJ_Alfanumerico

                                ' An empty street is stored as a fixed notice text instead of a
                                ' blank, and any other value is cut to 50 characters.
                                If Trim(Cabecalho(i).cliente_endereco) <> "" Then
                                    .Fields("DS_ENDERECO").Value = Mid(Trim(Cabecalho(i).cliente_endereco), 1, 50)
                                Else
                                    .Fields("DS_ENDERECO").Value = "CLIENTE NAO INFORMOU ENDERECO"
                                End If

                                ' The CEP mask formats 12345678 as 12345-678.
                                MaskedTextProvider_CEP.Set(Trim(Cabecalho(i).cliente_cep))
                                .Fields("NR_CEP").Value = MaskedTextProvider_CEP.ToString

                                If Codigo_Cidade <> "" Then
                                    .Fields("CD_CIDADE").Value = Codigo_Cidade
                                End If

                                ' A house number that is not numeric, such as S/N, is kept as text
                                ' in DS_OBS with the NRO: prefix, and NR_NUMERO is left unset.
                                If IsNumeric(Cabecalho(i).cliente_numero) = False Then
                                    .Fields("DS_OBS").Value = "NRO: " & Trim(Cabecalho(i).cliente_numero)
                                Else
                                    If Trim(Cabecalho(i).cliente_numero) = "" Then
                                        .Fields("NR_NUMERO").Value = 0
                                    Else
                                        .Fields("NR_NUMERO").Value = Trim(Cabecalho(i).cliente_numero)
                                    End If
                                End If

                                If Trim(Cabecalho(i).cliente_complemento) = "" Then
                                    .Fields("DS_COMPLEMENTO").Value = ""
                                Else
                                    .Fields("DS_COMPLEMENTO").Value = Mid(Trim(Cabecalho(i).cliente_complemento), 1, 45)
                                End If

                                If Trim(Cabecalho(i).cliente_bairro) = "" Then
                                    .Fields("DS_BAIRRO").Value = ""
                                Else
                                    .Fields("DS_BAIRRO").Value = Mid(Trim(Cabecalho(i).cliente_bairro), 1, 38)
                                End If


                                ' When the file marks the document as RG, the document goes to
                                ' NR_RG (up to 20 characters) and NR_IE becomes ISENTO. Otherwise
                                ' the value is treated as a state registration of up to 25
                                ' characters, with ISENTO when it is empty.
                                If Trim(Cabecalho(i).cliente_ie_rg) = "RG" Then
                                    If Trim(Cabecalho(i).cliente_ie_rg_documento) <> "" Then
                                        .Fields("NR_RG").Value = Mid(Trim(Cabecalho(i).cliente_ie_rg_documento), 1, 20)
                                        .Fields("NR_IE").Value = "ISENTO"
                                    Else
                                        .Fields("NR_IE").Value = "ISENTO"
                                    End If
                                Else
                                    If Trim(Cabecalho(i).cliente_ie_rg_documento) <> "" Then
                                        .Fields("NR_IE").Value = Mid(Trim(Cabecalho(i).cliente_ie_rg_documento), 1, 25)
                                    Else
                                        .Fields("NR_IE").Value = "ISENTO"
                                    End If
                                End If

                                ' Phones are split by position: the first two characters become
                                ' NR_DDD and the rest, up to 15, NR_TELEFONE, so a value shaped
                                ' XXNNNNNNNN gives XX and NNNNNNNN. Phone 2 is used as the main
                                ' phone only when phone 1 is empty. Otherwise phone 2 is appended
                                ' to DS_OBS after any NRO text.
                                If Trim(Cabecalho(i).cliente_telefone_1) = "" Then
                                    If Trim(Cabecalho(i).cliente_telefone_2) <> "" Then
                                        .Fields("NR_DDD").Value = Mid(Trim(Cabecalho(i).cliente_telefone_2), 1, 2)
                                        .Fields("NR_TELEFONE").Value = Mid(Trim(Cabecalho(i).cliente_telefone_2), 3, 15)
                                    Else
                                        .Fields("NR_TELEFONE").Value = ""
                                    End If
                                Else
                                    .Fields("NR_DDD").Value = Mid(Trim(Cabecalho(i).cliente_telefone_1), 1, 2)
                                    .Fields("NR_TELEFONE").Value = Mid(Trim(Cabecalho(i).cliente_telefone_1), 3, 15)

                                    If Trim(Cabecalho(i).cliente_telefone_2) <> "" Then
                                        .Fields("DS_OBS").Value = Trim(.Fields("DS_OBS").Value & " DDD(" & Mid(Trim(Cabecalho(i).cliente_telefone_2), 1, 2) & ") FONE: " & Mid(Trim(Cabecalho(i).cliente_telefone_2), 3, 10))
                                    End If
                                End If


                                If Trim(Cabecalho(i).cliente_email) = "" Then
                                    .Fields("DS_EMAIL").Value = ""
                                Else
                                    .Fields("DS_EMAIL").Value = Trim(Cabecalho(i).cliente_email)
                                End If

                                ' New customers are created active and marked as clients, set to
                                ' receive boleto and DANFE PDFs. They are tied to Codigo_Filial
                                ' rather than to the form's txt_Filial.
                                .Fields("X_CLIENTE").Value = 1
                                .Fields("X_ENVIAR_BOLETO_PDF").Value = 1
                                .Fields("X_ENVIAR_DANFE_PDF").Value = 1
                                .Fields("X_ATIVO").Value = 1
                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                .Fields("DT_ATUALIZACAO").Value = Dt_Atual
                                .Fields("CD_FILIAL").Value = Codigo_Filial
                                .Update()
                            End If
                        End With
                    Else
                        ' Appends the city error to any existing message and sets existe_cidade. A
                        ' header that already had a validation error only sets the flag, so it
                        ' shows up in the final warning either way.
                        If (Trim(Codigo_Cidade) = "") Or (Cabecalho(i).cliente_cidade = "?mercadolivre") Then
                            Cabecalho(i).pedido_erro_validacao = Cabecalho(i).pedido_erro_validacao & vbNewLine & "CIDADE INFORMADA NO ARQUIVO INVÁLIDA"
                        End If
                        existe_cidade = True
                    End If

                    st_Status.Text = "Aguarde... Verificando o Pedido."
                    Application.DoEvents()
                    ' Only headers still free of errors reach the order step, so headers rejected
                    ' above get neither an order nor file cleanup.
                    If Cabecalho(i).pedido_erro_validacao = "" Then
                        With rs_Pedido_Integracao
                            If .State = ADODB.ObjectStateEnum.adStateOpen Then
                                .Close()
                            End If
                            st_Status.Text = "Aguarde... Pesquisando Pedido Integração - " & Trim(Cabecalho(i).pedido_codigo)
                            Application.DoEvents()
                            ' IDENTITY_INSERT is switched on in the same batch as the lookup so
                            ' the file's order code can be written into CD_PEDIDO. The setting
                            ' stays on for the connection's session until the OFF statement after
                            ' the loop or in the error handler. SQL Server allows it on only one
                            ' table per session at a time.
                            Str_Sql = "SET IDENTITY_INSERT DBO.TBL_PEDIDOS ON " & vbNewLine & "SELECT * FROM DBO.TBL_PEDIDOS WHERE CD_PEDIDO = '" & Replace(Cabecalho(i).pedido_codigo, "'", "''") & "' AND (CD_EMPRESA=" & txt_Empresa.Text & ") AND (CD_FILIAL=" & txt_Filial.Text & ")"

                            .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            Str_Sql = String.Empty

                            ' An order code not yet present for this company and filial is
                            ' inserted, always with CIF freight by the issuer and the file's
                            ' freight value.
                            If .RecordCount <= 0 Then
                                st_Status.Text = "Aguarde... Gravando Pedido Integração - " & Trim(Cabecalho(i).pedido_codigo)
                                Application.DoEvents()
                                .AddNew()
                                .Fields("CD_FRETE").Value = 1 'CIF Emitente
                                .Fields("VL_FRETE").Value = Replace(Cabecalho(i).pedido_total_frete, ",", ".")
                                .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                                .Fields("CD_PEDIDO").Value = Cabecalho(i).pedido_codigo
                                ' The payment method from the file is used only if it exists in
                                ' TBL_FINANCEIRO_FORMAS_PAGAMENTO; otherwise the form's default is
                                ' used.
                                If Funcoes.Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO ", "CD_FORMA_PAGAMENTO = '" & Replace(Cabecalho(i).pedido_pagamento_codigo, "'", "''") & "'") > 0 Then
                                    .Fields("CD_FORMA_PAGAMENTO").Value = Cabecalho(i).pedido_pagamento_codigo
                                Else
                                    .Fields("CD_FORMA_PAGAMENTO").Value = txt_FormaPagamento.Text
                                End If
                                ' Issue and delivery dates both come from the same order
                                ' timestamp. Slashes are removed and characters 1-2, 3-4 and 5-8
                                ' are rebuilt, so dd/mm/yyyy hh:mm becomes dd/mm/yyyy with the
                                ' time dropped.
                                StringConverter = Replace(Cabecalho(i).pedido_data_hora, "/", "")
                                .Fields("DT_EMISSAO").Value = Mid(Trim(StringConverter), 1, 2) & "/" & Mid(Trim(StringConverter), 3, 2) & "/" & Mid(Trim(StringConverter), 5, 4)
                                StringConverter = Replace(Cabecalho(i).pedido_data_hora, "/", "")
                                .Fields("DT_ENTREGA").Value = Mid(Trim(StringConverter), 1, 2) & "/" & Mid(Trim(StringConverter), 3, 2) & "/" & Mid(Trim(StringConverter), 5, 4)

                                st_Status.Text = "Aguarde... Pesquisando Cliente (" & Trim(Cabecalho(i).cliente_documento) & ") Pedido Integração - " & Trim(Cabecalho(i).pedido_codigo)
                                Application.DoEvents()
                                ' A customer created earlier in this loop is found here too,
                                ' because it was already saved with Update. CD_CLIENTE stays unset
                                ' when no numeric code comes back.
                                Codigo_Entidade = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ)='" & Replace(Trim(Cabecalho(i).cliente_documento), "'", "''") & "'", "")

                                If IsNumeric(Codigo_Entidade) = True Then
                                    .Fields("CD_CLIENTE").Value = Codigo_Entidade
                                End If

                                st_Status.Text = "Aguarde... Pesquisando Vendedor (" & txt_Vendedor.Text & ") Pedido Integração - " & Trim(Cabecalho(i).pedido_codigo)
                                Application.DoEvents()
                                .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text

                                st_Status.Text = "Aguarde... Montando Observação do Pedido."
                                Application.DoEvents()
                                ' The customer-facing note names the source order and the buyer's
                                ' remarks, adding card instalments only when present. The internal
                                ' note keeps the origin code and the store's remarks.
                                If Trim(Cabecalho(i).pedido_parcelas_cartao) <> "" Then
                                    .Fields("DS_OBS").Value = "Pedido Importado SIS E-Commerce Código: " & Trim(Cabecalho(i).pedido_codigo) & " " & Trim(Cabecalho(i).pedido_info_obs_cliente) & " Parcelas No Cartao: " & Trim(Cabecalho(i).pedido_parcelas_cartao)
                                Else
                                    .Fields("DS_OBS").Value = "Pedido Importado SIS E-Commerce Código: " & Trim(Cabecalho(i).pedido_codigo) & " " & Trim(Cabecalho(i).pedido_info_obs_cliente)
                                End If

                                .Fields("DS_OBS_INTERNA").Value = "PEDIDO ORIGEM: " & Cabecalho(i).pedido_codigo & " " & Trim(Cabecalho(i).pedido_info_obs_loja)

                                .Fields("CD_STATUS").Value = Codigo_Status

                                ' The adjustment type decides the column: Acrescimo writes the
                                ' value to VL_OUTRAS, Desconto to VL_DESCONTO, and any other text
                                ' leaves both unset.
                                If Trim(Cabecalho(i).pedido_total_desconto_acrescimo) = "Acrescimo" Then
                                    .Fields("VL_OUTRAS").Value = Replace(Trim(Cabecalho(i).pedido_total_desconto_acrescimo_valor), ",", ".")
                                End If

                                If Trim(Cabecalho(i).pedido_total_desconto_acrescimo) = "Desconto" Then
                                    .Fields("VL_DESCONTO").Value = Replace(Cabecalho(i).pedido_total_desconto_acrescimo_valor, ",", ".")
                                End If

                                .Fields("CD_EMPRESA").Value = txt_Empresa.Text
                                .Fields("CD_FILIAL").Value = txt_Filial.Text
                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                .Fields("DT_ATUALIZACAO").Value = Dt_Atual
                                contador_pedidos_importacao = contador_pedidos_importacao + 1

                                .Update()

                                st_Status.Text = "Aguarde... Verificando Itens do Pedido."
                                Application.DoEvents()
                                ' Every order line whose pedido_codigo matches this header becomes
                                ' an item, so all of Produtos is scanned once per inserted order.
                                For x As Long = 0 To Produtos.Count - 1
                                    If Produtos(x).pedido_codigo = Cabecalho(i).pedido_codigo Then
                                        With rs_Pedido_Itens_Integracao
                                            If .State = ADODB.ObjectStateEnum.adStateOpen Then
                                                .Close()
                                            End If

                                            ' Item numbers restart at 1 when the order code
                                            ' changes and grow by one for each further matching
                                            ' line, so an order with three lines gets items 1, 2
                                            ' and 3. On the first line, Busca_Codigo_Pedido is
                                            ' read back from TBL_PEDIDOS using the code just
                                            ' saved.
                                            If Busca_Codigo_Pedido_Item <> Trim(Cabecalho(i).pedido_codigo) Then
                                                Busca_Codigo_Pedido = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_PEDIDO", "TBL_PEDIDOS", "CD_PEDIDO = " & rs_Pedido_Integracao.Fields("CD_PEDIDO").Value, "")
                                                Busca_Codigo_Pedido_Item = Trim(Cabecalho(i).pedido_codigo)
                                                contador_itens = 1
                                            Else
                                                contador_itens = contador_itens + 1
                                            End If

                                            st_Status.Text = "Aguarde... Pesquisando Itens do Pedido" & Trim(Cabecalho(i).pedido_codigo)
                                            Application.DoEvents()

                                            ' An item is written only when that order and item
                                            ' number pair does not exist yet.
                                            Str_Sql = "SELECT * FROM DBO.TBL_PEDIDOS_ITENS WHERE (CD_PEDIDO =" & Busca_Codigo_Pedido & ") AND (CD_ITEM = " & contador_itens & ")"
                                            .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                                            Str_Sql = String.Empty

                                            If .RecordCount <= 0 Then
                                                st_Status.Text = "Aguarde... Gravando Itens do Pedido " & Trim(Cabecalho(i).pedido_codigo) & " - " & contador_itens
                                                Application.DoEvents()
                                                .AddNew()
                                                .Fields("CD_PEDIDO").Value = Busca_Codigo_Pedido
                                                .Fields("CD_ITEM").Value = contador_itens
                                                ' The item's material code, description and output
                                                ' unit are taken from the three IntegraTabela
                                                ' variables passed to Retorna_Dados_Produto here.
                                                Call Retorna_Dados_Produto(Trim(Produtos(x).produto_codigo), IntegraTabela_Arquivo_ItemTexto, IntegraTabela_Arquivo_Item_Descricao, IntegraTabela_Arquivo_Item_UnidadeSaida)
                                                .Fields("CD_MATERIAL").Value = IntegraTabela_Arquivo_ItemTexto
                                                .Fields("DS_UNIDADE").Value = IntegraTabela_Arquivo_Item_UnidadeSaida
                                                .Fields("DS_MATERIAL").Value = IntegraTabela_Arquivo_Item_Descricao

                                                ' Uses the CFOP recorded for this material in the
                                                ' product pass. When the material had none, for
                                                ' example because it was created during this import,
                                                ' the form's natureza code and label are used
                                                ' instead.
                                                Dim query As System.Collections.Generic.IEnumerable(Of Materiais) = From natureza As Materiais In arraylist_materiais Where natureza.CD_MATERIAL = IntegraTabela_Arquivo_ItemTexto
                                                If query.Count > 0 Then
                                                    .Fields("CD_CME").Value = query(0).CD_NATUREZA
                                                    .Fields("DS_CME").Value = query(0).DS_NATUREZA
                                                Else
                                                    .Fields("CD_CME").Value = txt_Natureza_Saida.Text
                                                    .Fields("DS_CME").Value = lbl_Natureza_Saida.Text
                                                End If


                                                ' Unit price, total and quantity are copied from the
                                                ' line as text, with decimal commas turned into
                                                ' dots. The total is taken as given and not
                                                ' recomputed from price and quantity.
                                                .Fields("VL_UNITARIO").Value = Replace(Trim(Produtos(x).produto_preco), ",", ".")
                                                .Fields("VL_TOTAL").Value = Replace(Trim(Produtos(x).produto_preco_total), ",", ".")
                                                .Fields("NR_QUANTIDADE").Value = Replace(Trim(Produtos(x).produto_quantidade), ",", ".")
                                                .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                .Fields("DT_ATUALIZACAO").Value = Dt_Atual
                                                .Update()

                                                ' After each new item is saved, the stored procedure
                                                ' is run with the order, item number and quoted
                                                ' material code.
                                                CnBanco.Execute(" EXEC SP_PEDIDOS_ITENS_CALCULO_IMPOSTO_GRADE " & Busca_Codigo_Pedido & "," & contador_itens & ", '" & Replace(IntegraTabela_Arquivo_ItemTexto, "'", "''") & "' ")
                                            End If
                                        End With
                                    End If
                                Next x
                            Else
                                ' This replaces any earlier message rather than appending to it.
                                ' The order still falls through to file cleanup below, so its
                                ' source file is removed as well.
                                Cabecalho(i).pedido_erro_validacao = vbNewLine & "NÚMERO DO PEDIDO JÁ EXISTE NO BANCO DE DADOS!"
                                existe_cidade = True
                            End If
                        End With

                        ' An empty local path means the files came from FTP. The remote XML named
                        ' after the order code is deleted, and Deleta_Arquivos_XML is called only
                        ' if that delete succeeds. Any FTP error is swallowed so the loop
                        ' continues with the next header. With a local path, only
                        ' Deleta_Arquivos_XML is called.
                        If txt_Caminho_Arquivo.Text = "" Then
                            Try
                                ' The request URL is the configured folder, a slash, the order
                                ' code and .xml. It is sent with the form's FTP user and password
                                ' in passive binary mode.
                                Dim request As System.Net.FtpWebRequest = System.Net.WebRequest.Create(txt_URL_FTP.Text & "/" & Cabecalho(i).pedido_codigo & ".xml")
                                request.Credentials = New NetworkCredential(txt_Usuario_FTP.Text, txt_Senha_FTP.Text)
                                request.KeepAlive = True
                                request.UsePassive = True
                                request.UseBinary = True
                                request.Method = WebRequestMethods.Ftp.DeleteFile
                                Dim response As System.Net.FtpWebResponse = request.GetResponse()
                                response.Close()

                                Deleta_Arquivos_XML(Cabecalho(i).pedido_codigo)
                            Catch
                            End Try
                        Else
                            Deleta_Arquivos_XML(Cabecalho(i).pedido_codigo)
                        End If
                    End If
                    ProgressBar.Value = ProgressBar.Value + 1
                Next
            End If

            Try
                ' Switches the identity override off once all headers are done. Any error from
                ' this statement is ignored so the summary still runs.
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_PEDIDOS OFF")
            Catch ex As Exception

            End Try


            Call Procedures.Loading_Fim()

            ' When at least one order was inserted, a success count is shown. In both branches
            ' existe_cidade adds a warning about rejected orders.
            If contador_pedidos_importacao > 0 Then
                MsgBox("A IMPORTAÇÃO DE: " & contador_pedidos_importacao & " PEDIDO(S) FOI REALIZADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)
                If existe_cidade Then
                    MsgBox("EXISTEM PEDIDOS COM ERROS. VERIFIQUE!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            Else
                MsgBox("A IMPORTAÇÃO NÃO FOI REALIZADA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                If existe_cidade Then
                    MsgBox("EXISTEM PEDIDOS COM ERROS." & vbNewLine & "VERIFIQUE NO DIRETÓRIO OS PEDIDOS COM ERRO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            End If

            ' Clears the grid binding and re-enables the confirm button for another run.
            dgv_Pesquisa.DataSource = Nothing
            btn_Confirmar.Enabled = True

            ' The in-memory lists and the path are cleared only after a local-path import. After
            ' an FTP import, Cabecalho, Produtos and the two lists keep their contents.
            If txt_Caminho_Arquivo.Text <> "" Then
                arraylist_materiais.Clear()
                arraylist_natureza.Clear()
                Cabecalho.Clear()
                Produtos.Clear()
                txt_Caminho_Arquivo.Text = ""
            End If

            ProgressBar.Value = 0

            st_Status.Text = "Pronto."
            Application.DoEvents()
        Catch ex As Exception
            ' On any failure the identity override is switched off, ignoring a second error. The
            ' message is then reported together with this method's name, and the loading indicator
            ' is closed.
            Try
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_PEDIDOS OFF")
            Catch ex2 As Exception

            End Try
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            Call Procedures.Loading_Fim()
            Return
        End Try

    End Sub

End Class
