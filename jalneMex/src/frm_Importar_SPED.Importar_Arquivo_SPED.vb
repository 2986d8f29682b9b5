' Imports a SPED text file chosen on the form into the company database. It first checks the
' form's code fields and that NF and NF-e series exist, then counts the lines to size the progress
' bar, then reads the file again line by line and dispatches each pipe-split record by its type.
' Partner, unit and product records (0150, 0190, 0200) fill master tables, and later note records
' (C100) look those rows up by import code or description. Each accepted C100 runs an inner loop
' that consumes its C140, C141 and C170 children; they share the header and title keys through
' local variables, and the first record outside the note goes back to the outer loop through a
' pending flag. Partner history procedures are collected during the run and executed once at the
' end, and every recordset uses one connection and is closed in the Finally block.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports ADODB
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Utilitarios
Imports Table = Mivorio.Empresarial.Repositorio.RepositorioBase

Partial Public Class frm_Importar_SPED
    Inherits System.Windows.Forms.Form

#Region "Codigo"
#Region "Funcoes"
    ''' <summary>
    ''' Reads the SPED file chosen on the form and writes partners (0150), units (0190), products
    ''' (0200) and notes (C100) with their titles (C140), instalments (C141) and items (C170).
    ''' Records are handled in file order, and later record types look up keys stored by earlier
    ''' ones.
    ''' </summary>
    Private Sub Importar_Arquivo_SPED()

        '' ==========================================================================================
        '' = Classes que Conectam com o Repositorio                                               =
        '' ==========================================================================================
        Dim rTable As New Table()

        '' ==========================================================================================
        ' ESTE BLOCO DE CODIGO EXECUTA VÁLIDAÇÕES NO FORMULÁRIO ANTES DE EXECUTAR OS PROCEDIMENTOS =
        '' ==========================================================================================
        If IsNumeric(txt_SubGrupo.Text) = False Then
            ' IsNumeric follows the current culture, so under pt-BR a value such as "1,5" passes
            ' as well as "12". The test rejects only blank or non-numeric text; it does not check
            ' that the subgroup exists. The code is later written unchanged into CD_SUBGRUPO of
            ' every new product.
            Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "O Código do SubGrupo é Obrigatório.")
        End If
        ' The entry nature code is copied into CD_CME of both purchase entry items and issued-note
        ' items, and lbl_Natureza's current text goes into DS_CME. The description stored is
        ' therefore whatever that label shows when the import starts.
        If IsNumeric(txt_Natureza.Text) = False Then
            Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Natureza, "O Código da Natureza de Entrada é Obrigatório.")
        End If
        ' The exit nature code and lbl_Natureza_Saida's text are used only by items of outbound
        ' notes, which are the C170 records read under a C100 whose field 2 is 1.
        If IsNumeric(txt_Natureza_Saida.Text) = False Then
            Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Natureza_Saida, "O Código da Natureza de Saída é Obrigatório.")
        End If
        ' The genre code is a fallback: a new product takes it when field 10 of its 0200 record is
        ' blank or does not exist in TBL_MATERIAIS_GENERO.
        If IsNumeric(txt_Genero.Text) = False Then
            Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Genero, "O Código do Gênero é Obrigatório.")
        End If
        ' The document type code is used in one place only, CD_TIPODOCUMENTO on headers written to
        ' TBL_NOTAS_EMITIDAS. Partner, product, purchase entry, outbound and title rows do not use
        ' it.
        If IsNumeric(txt_Tpo_Documento.Text) = False Then
            Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Tpo_Documento, "O Código do Tipo de Documento é Obrigatório")
        End If

        ' Every code field is checked before this test, so the user sees all missing codes at
        ' once.
        If Funcoes.Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) = True Then
            ' The message appears before focus moves. The Exit Sub below leaves before
            ' Loading_Inicia, the file readers and the recordsets, so nothing has to be closed or
            ' undone on this path.
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
            Procedures.Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
            Exit Sub
        End If

        ' Serie_NFE and Ocorrencia hold series descriptions and serve only to test that the series
        ' exist. Cod_Serie_NF and Cod_Serie_NFE hold the codes that are searched and written as
        ' CD_SERIE_NF on issued and outbound notes.
        Dim Serie_NFE As String = ""
        Dim Cod_Serie_NF As String = ""
        Dim Cod_Serie_NFE As String = ""
        Dim Ocorrencia As String = ""

        ' The import stops unless both an NF and an NFE series are registered for this company and
        ' branch. Their codes fill CD_SERIE_NF on issued and sales notes.
        Ocorrencia = Funcoes.Busca_Campo_Tabela(Me.Name, "DS_SERIE", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "DS_ESPECIE_NF = 'NF' AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & "AND CD_FILIAL = " & Variaveis.Codigo_Filial, "")
        ' Each of the four lookups reads one column through Busca_Campo_Tabela with the same
        ' company and branch filter. They differ only in the species, 'NF' or 'NFE', and in
        ' whether the description or the code is fetched.
        Serie_NFE = Funcoes.Busca_Campo_Tabela(Me.Name, "DS_SERIE", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "DS_ESPECIE_NF = 'NFE' AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & "AND CD_FILIAL = " & Variaveis.Codigo_Filial, "")
        ' The two codes are not tested for blank themselves. The import relies on the description
        ' checks below, which read rows matching the same company, branch and species filter.
        Cod_Serie_NF = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_SERIE", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "DS_ESPECIE_NF = 'NF' AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & "AND CD_FILIAL = " & Variaveis.Codigo_Filial, "")
        Cod_Serie_NFE = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_SERIE", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "DS_ESPECIE_NF = 'NFE' AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & "AND CD_FILIAL = " & Variaveis.Codigo_Filial, "")

        ' Trim makes a description made only of spaces count as missing. The 'modelo 1' message
        ' refers to the species 'NF' row read into Ocorrencia.
        If Trim(Ocorrencia) = "" Then
            MsgBox("Não existe SÉRIE cadastrada para o modelo 1. Favor Cadastrar!", vbExclamation, My.Application.Info.Title)
            Exit Sub
        End If
        If Trim(Serie_NFE) = "" Then
            MsgBox("Não existe SÉRIE cadastrada para Nota-Fiscal Eletrônica. Favor Cadastrar!", vbExclamation, My.Application.Info.Title)
            Exit Sub
        End If

        ' Loading_Inicia is matched by Loading_Fim at the end of the Try on success and in its
        ' Catch on failure.
        Procedures.Loading_Inicia()

        ' This first pass only counts lines to size the progress bar. nReg starts at 1, so a
        ' 3-line file gives a maximum of 4.
        Dim nReg As String = 1
        ' The counting pass opens txt_Caminho_Arquivo directly, outside the Try below. An empty or
        ' missing path therefore makes the StreamReader constructor throw straight out of this
        ' method instead of reaching the Catch.
        Dim sr_New As New System.IO.StreamReader(txt_Caminho_Arquivo.Text)
        Dim linha_Arquivo As String = ""

        ' The first ReadLine comes before the loop, so for an empty file the loop test sees
        ' Nothing at once.
        linha_Arquivo = sr_New.ReadLine

        ' ReadLine returns Nothing at the end of the stream, which ends the count. An empty file
        ' leaves nReg at 1, and the progress bar Maximum at 1.
        Do While linha_Arquivo IsNot Nothing
            nReg = nReg + 1
            linha_Arquivo = sr_New.ReadLine
        Loop
        ' The counting reader is closed here. The data pass below opens the file again from its
        ' first line with its own reader and encoding.
        sr_New.Close()

        ' Setting ProgressBar.Value above Maximum throws. With N lines the data pass raises Value
        ' at most once per read of its reader, and no more than N + 1 times in all, which a
        ' Maximum of nReg = N + 1 covers. A 3-line file allows values 0 to 4.
        ProgressBar.Value = 0
        ProgressBar.Maximum = nReg

        ' Server time is read once, so every row written by this run carries the same
        ' DT_ATUALIZACAO. DS_OBS uses the local clock at the moment each row is written.
        Dim Vl_Tel As String = Funcoes.Busca_DataHora_Servidor(4)
        ' The array is declared as informacao but used below as Informacao. Visual Basic names are
        ' not case-sensitive, so both spellings refer to the same array.
        Dim informacao() As String
        ' ciNfo is passed to no parser; it only selects the code page for the data reader. CDbl
        ' and the other conversions below still use the thread's current culture.
        Dim ciNfo As CultureInfo = New CultureInfo("pt-BR")
        ' The data pass decodes with the ANSI code page of pt-BR (Windows-1252), so accented names
        ' and descriptions are read as written. The counting pass above does not depend on the
        ' encoding.
        Dim srStreamNew As StreamReader = New StreamReader(txt_Caminho_Arquivo.Text, System.Text.Encoding.GetEncoding(ciNfo.TextInfo.ANSICodePage))

        ' The recordsets are reused across records: rsREG for partners, rsCIDADE for cities, rsIT
        ' for units, rsIM for products, rsLE for both purchase entry and issued-note headers, rsLP
        ' for outbound headers, rsLIT for items of every kind, rsLVencP for both payable and
        ' receivable titles and rsLVencR for both kinds of instalments. Any change to one record
        ' type's handling must keep that sharing in mind, because each Open discards what the
        ' recordset held before.
        Dim rsREG As New Recordset
        Dim rsIM As New Recordset
        Dim rsIT As New Recordset
        Dim rsLE As New Recordset
        Dim rsLP As New Recordset
        Dim rsLIT As New Recordset
        Dim rsLVencP As New Recordset
        Dim rsLVencR As New Recordset
        Dim rsCIDADE As New Recordset

        ' Strsql is shared by every query in the method. It is rebuilt from scratch before each
        ' Open and cleared right after.
        Dim Strsql As String = ""
        ' CPF_CNPJ carries over between 0150 records. Both branches at the start of each 0150 set
        ' it again before the search, so one partner's document never reaches the next partner.
        Dim CPF_CNPJ As String = ""

        ' The A positions accept letters or digits, so alphanumeric CNPJs also fit: the 14
        ' characters "12345678000195" become "12.345.678/0001-95". The CPF mask turns
        ' "12345678901" into "123.456.789-01".
        Dim FormatCPFCNPJ As New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
        ' Both mask providers are created once and reused for every 0150 record. Each Set replaces
        ' the whole previous content.
        Dim FormatCPF As New MaskedTextProvider("999\.999\.999\-99")

        ' Cd_Cidade_Ent and Cep_Entidade are set by the city lookup of each 0150 record and read
        ' only by the partner row written right after it.
        Dim Cd_Cidade_Ent As Integer = 0
        ' Cd_Fornecedor_2 is the partner key of the current C100. It is stored as supplier on
        ' purchase entries and payable titles, as CD_ENTIDADE on issued notes, and as client on
        ' outbound notes and receivables. The C100 tests treat any value not above 0 as no
        ' partner, and such a note is skipped with its children.
        Dim Cd_Fornecedor_2 As Integer = 0
        ' Nota_Fiscal is a String that receives either 2 or field 13 of the C100. In the
        ' issued-note branch it is placed, without quotes, in the CD_TIPO_PAGAMENTO filter of a
        ' payment-form lookup.
        Dim Nota_Fiscal As String = ""
        ' Cd_LancamentoNFiscal holds the key of the header inserted for the current C100, in
        ' whichever table its branch writes. The C170 case of the inner loop that follows uses it
        ' as the item's parent key.
        Dim Cd_LancamentoNFiscal As Long = 0
        ' NR_DOC keys payable titles and NR_DOC_SAIDA keys receivables. Both are Integer, so field
        ' 8 is converted on assignment: "000123" becomes 123. A number with non-digits, or one
        ' above the Integer range, throws and ends the import through the Catch.
        Dim NR_DOC As Integer = 0
        Dim NR_DOC_SAIDA As Integer = 0
        ' Each C140 that inserts a title overwrites its key here. In a note with two C140 records,
        ' the instalments that follow the second one attach to the second title.
        Dim CD_LANCAMENTO_PAGAR As Long = 0
        ' Val turns the product lookup result into a number. An empty or non-numeric result gives
        ' 0, and that 0 is written as the item's CD_MATERIAL.
        Dim Cd_Material As Long = 0
        Dim Cep_Entidade As String = ""
        Dim Descricao_Material As String = ""
        ' DT_ULT_VENDA is the note's issue date as DD/MM/YYYY text. It is reused as the issue and
        ' entry date of titles and as the due-date fallback of instalments, and it keeps its last
        ' value until a later C100 sets it again.
        Dim DT_ULT_VENDA As String = ""
        Dim Ind_Emitente As Integer = 99
        Dim CD_LANCAMENTO_ARECEBER As Integer = 0
        ' NotaFiscalItemEntrada is a String. The Double from the unit-price division is turned
        ' into text with the current culture, tested with IsNumeric, and parsed back with CDbl
        ' before it is stored.
        Dim NotaFiscalItemEntrada As String = ""
        ' Registro_Pendente is set by an inner note loop when it stops on a record that does not
        ' belong to the note, and it is cleared by the outer loop once that record has been taken
        ' up.
        Dim Registro_Pendente As Boolean = False

        '' ====================================================================================
        '' = DECLARAÇÃO DE VARIÁVEIS PARA ATUALIZAR OS DADOS DE VENDA E COMPRAS DA ENTIDADE =
        '' ====================================================================================
        Dim Strsql_Att_Entidade As String = ""

        ' SPED lines begin with a pipe, so element 0 is empty and element 1 is the record type:
        ' "|0150|X|..." gives Informacao(1) = "0150". Every field index below counts from that
        ' leading empty element.
        Informacao = Split(srStreamNew.ReadLine(), "|")

        ' This increment counts the first line. Every later read of srStreamNew is followed by the
        ' same increment, so the bar advances one step per line consumed.
        ProgressBar.Value = ProgressBar.Value + 1

        With rsREG
            ' A client-side cursor (3) gives an exact RecordCount, which every "RecordCount <= 0"
            ' test below uses to decide between inserting and skipping.
            .CursorLocation = 3 ' CONFIGURAÇÃO DO CLIENTE.
            ' All nine recordsets share Variaveis.CnBanco. The Execute calls below use the same
            ' connection for the partner updates and for the history batch.
            .ActiveConnection = Variaveis.CnBanco   ' CONECTA COM O BANCO DE DADOS
        End With

        ' rsCIDADE is used only for reading. It is opened for each numeric city code and closed
        ' before the next one.
        With rsCIDADE
            .CursorLocation = 3 ' CONFIGURAÇÃO DO CLIENTE.
            .ActiveConnection = Variaveis.CnBanco   ' CONECTA COM O BANCO DE DADOS
        End With

        With rsIM
            .CursorLocation = 3 ' CONFIGURAÇÃO DO CLIENTE.
            .ActiveConnection = Variaveis.CnBanco   ' CONECTA COM O BANCO DE DADOS
        End With

        With rsIT
            .CursorLocation = 3 ' CONFIGURAÇÃO DO CLIENTE.
            .ActiveConnection = Variaveis.CnBanco   ' CONECTA COM O BANCO DE DADOS
        End With

        With rsLE
            .CursorLocation = 3 ' CONFIGURAÇÃO DO CLIENTE.
            .ActiveConnection = Variaveis.CnBanco   ' CONECTA COM O BANCO DE DADOS
        End With

        With rsLP
            .CursorLocation = 3 ' CONFIGURAÇÃO DO CLIENTE.
            .ActiveConnection = Variaveis.CnBanco   ' CONECTA COM O BANCO DE DADOS
        End With

        With rsLIT
            .CursorLocation = 3 ' CONFIGURAÇÃO DO CLIENTE.
            .ActiveConnection = Variaveis.CnBanco   ' CONECTA COM O BANCO DE DADOS
        End With

        With rsLVencP
            .CursorLocation = 3 ' CONFIGURAÇÃO DO CLIENTE.
            .ActiveConnection = Variaveis.CnBanco   ' CONECTA COM O BANCO DE DADOS
        End With

        With rsLVencR
            .CursorLocation = 3 ' CONFIGURAÇÃO DO CLIENTE.
            .ActiveConnection = Variaveis.CnBanco   ' CONECTA COM O BANCO DE DADOS
        End With

        ' The Try begins after the data reader and every recordset exist, so the Finally can close
        ' each of them without a Nothing check.
        Try

            ' The reader is never set to Nothing here, so this loop ends only at a 9999 record or
            ' when an exception leaves the Try. Every branch reads the next line before looping,
            ' so Informacao always holds the record being dispatched.
            Do Until srStreamNew Is Nothing
                ' Record types without a case here, including child records met outside a note,
                ' are read and ignored.
                Select Case Informacao(1)
                    ' 0150 partner record. Fields read: 2 import code, 3 name, 5 document
                    ' formatted with the CNPJ mask, 6 document formatted with the CPF mask, 7
                    ' NR_IE, 8 city code matched on CD_RAIS, 9 NR_IE_SUFRAMA, 10 street, 11
                    ' number, 12 complement and 13 district.
                    Case "0150"

                        With rsREG
                            ' Each recordset is reused for every record of its type, so it is
                            ' closed before the next Open.
                            If .State = 1 Then .Close()

                            ' Field 5 wins when both fields hold text, so a record carrying both
                            ' is searched and stored under its field 5 value.
                            If Trim(Informacao(5)) <> "" Then
                                CPF_CNPJ = Trim(Informacao(5))
                            Else
                                CPF_CNPJ = Trim(Informacao(6))
                            End If

                            With rsCIDADE
                                ' DoEvents repaints the status text during the long loop. It also
                                ' lets other form events run while the import is in progress.
                                Variaveis.st_Status.Text = "Aguarde... Pesquisando Cidade - " & Informacao(8)
                                Application.DoEvents()
                                ' Field 8 is placed in the query without quotes, so only a numeric
                                ' value is allowed to reach it.
                                If IsNumeric(Informacao(8)) Then
                                    If .State = 1 Then .Close()
                                    ' The city is matched on CD_RAIS against field 8. When that
                                    ' field is not numeric or no city matches, city 1 and the
                                    ' placeholder CEP are stored.
                                    Strsql = "SELECT CD_CIDADE, NR_CEP FROM DBO.TBL_ENDERECO_CIDADES WHERE CD_RAIS = " & Informacao(8)
                                    ' If several cities share the same CD_RAIS, the first row
                                    ' returned supplies both the city key and the CEP.
                                    .Open(Strsql, , 2, 2)
                                    Strsql = String.Empty
                                    If .RecordCount > 0 Then
                                        ' The partner's CEP always comes from the city row or the
                                        ' placeholder, never from the file.
                                        Cd_Cidade_Ent = .Fields!CD_CIDADE.Value
                                        Cep_Entidade = .Fields!NR_CEP.Value
                                    Else
                                        Cd_Cidade_Ent = 1
                                        Cep_Entidade = "99.999-999"
                                    End If
                                Else
                                    Cd_Cidade_Ent = 1
                                    Cep_Entidade = "99.999-999"
                                End If
                            End With

                            If IsNumeric(Cd_Cidade_Ent) Then

                                Variaveis.st_Status.Text = "Aguarde... Pesquisando Entidade - " & CPF_CNPJ
                                Application.DoEvents()
                                ' The stored NR_CPFCNPJ is masked, so the column is passed through
                                ' LIMPAR_CNPJ_ALFANUMERICO and compared with the unmasked value
                                ' from the file. This search must run before CPF_CNPJ is
                                ' reformatted below.
                                ' A partner without document is matched by its import code.
                                If CPF_CNPJ <> "" Then
                                    ' LIMPAR_CNPJ_ALFANUMERICO is applied to the stored column, so
                                    ' each partner's cleaned document is compared with the raw
                                    ' value from the file. Apostrophes in that value are doubled
                                    ' so they stay inside the literal.
                                    Strsql = "SELECT * FROM DBO.TBL_ENTIDADES WHERE (DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & Replace(CPF_CNPJ, "'", "''") & "')"
                                Else
                                    ' The NR_CPFCNPJ condition limits this search to partners
                                    ' stored without a document. A partner that has a document is
                                    ' never matched by its import code alone.
                                    Strsql = "SELECT * FROM DBO.TBL_ENTIDADES WHERE (DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '' AND CD_IMPORTACAO = '" & Replace(Trim(Informacao(2)), "'", "''") & "')"
                                End If
                                ' rsREG stays open after the search and is the recordset that
                                ' receives AddNew or the field changes below.
                                .Open(Strsql, , 2, 2)
                                Strsql = String.Empty

                                ' From here CPF_CNPJ holds the masked form that is stored. Field 5
                                ' takes precedence over field 6, matching the choice made before
                                ' the search.
                                If Trim(Informacao(5)) <> "" Then
                                    ' Set loads the trimmed field 5 into the 14-position CNPJ
                                    ' mask, and CPF_CNPJ takes whatever ToString yields after the
                                    ' call.
                                    FormatCPFCNPJ.Set(Trim(Informacao(5)))
                                    CPF_CNPJ = FormatCPFCNPJ.ToString()
                                Else
                                    ' Unlike the CNPJ mask above, the CPF mask has digit positions
                                    ' only.
                                    FormatCPF.Set(Trim(Informacao(6)))
                                    CPF_CNPJ = FormatCPF.ToString()
                                End If

                                ' A partner that is found is updated in place. Both paths fall
                                ' through to the assignments below, so each import overwrites
                                ' name, address, city and branch of existing partners with the
                                ' file's data.
                                If .RecordCount <= 0 Then

                                    Variaveis.st_Status.Text = "Aguarde... Gravando Entidade - " & CPF_CNPJ
                                    Application.DoEvents()
                                    ' AddNew begins a new row. When the search found rows, nothing
                                    ' is added, and the assignments below change the current row,
                                    ' which is the first one the search returned.
                                    .AddNew()
                                End If

                                ' The single name field fills both the legal name and the trade
                                ' name.
                                .Fields!DS_ENTIDADE.Value = Trim(Informacao(3))
                                .Fields!DS_FANTASIA.Value = Trim(Informacao(3))
                                .Fields!NR_CPFCNPJ.Value = CPF_CNPJ
                                ' NR_IE and NR_IE_SUFRAMA are stored as trimmed text, so blank
                                ' fields are saved as empty strings rather than skipped.
                                .Fields!NR_IE.Value = Trim(Informacao(7))
                                .Fields!CD_CIDADE.Value = Cd_Cidade_Ent
                                .Fields!NR_IE_SUFRAMA.Value = Trim(Informacao(9))

                                ' Endereços gravados na TBL_ENTIDADES
                                .Fields!DS_ENDERECO.Value = Trim(Informacao(10))
                                ' A blank or non-numeric house number is stored as 0.
                                If IsNumeric(Informacao(11)) Then
                                    .Fields!NR_NUMERO.Value = Trim(Informacao(11))
                                Else
                                    .Fields!NR_NUMERO.Value = 0
                                End If
                                .Fields!DS_COMPLEMENTO.Value = Trim(Informacao(12))
                                .Fields!DS_BAIRRO.Value = Trim(Informacao(13))

                                ' Stores the partner code from the file. C100 records find their
                                ' partner through this value, so a 0150 must be read before any
                                ' note that refers to it.
                                .Fields!CD_IMPORTACAO.Value = Trim(Informacao(2))
                                .Fields!NR_CEP.Value = Cep_Entidade
                                ' Every imported partner is flagged as both client and supplier,
                                ' since the notes below may use the same partner in either role.
                                .Fields!X_CLIENTE.Value = 1
                                .Fields!X_FORNECEDOR.Value = 1
                                .Fields!CD_FILIAL.Value = Variaveis.Codigo_Filial
                                .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                ' Update writes the new or changed partner before the history
                                ' calls are collected below, so the partner those calls name
                                ' already exists in TBL_ENTIDADES when the batch runs.
                                .Update()

                                If .RecordCount <= 0 Then
                                    ' The history procedure calls are only collected here. They
                                    ' run once after the whole file is read, so they see the
                                    ' invoices imported further down.
                                    Strsql_Att_Entidade = Strsql_Att_Entidade & " EXEC SP_CALCULA_HISTORICO_VENDAS " & Funcoes.Busca_Identity("TBL_ENTIDADES") & ",0" & vbNewLine
                                    Strsql_Att_Entidade = Strsql_Att_Entidade & " EXEC SP_CALCULA_HISTORICO_COMPRAS " & Funcoes.Busca_Identity("TBL_ENTIDADES") & vbNewLine
                                Else
                                    ' Each EXEC is appended with a leading space and a line break,
                                    ' so the collected text runs as one multi-statement batch. The
                                    ' sales procedure gets a second argument of 0; the purchases
                                    ' procedure gets only the partner key.
                                    Strsql_Att_Entidade = Strsql_Att_Entidade & " EXEC SP_CALCULA_HISTORICO_VENDAS " & .Fields!CD_ENTIDADE.Value & ",0" & vbNewLine
                                    Strsql_Att_Entidade = Strsql_Att_Entidade & " EXEC SP_CALCULA_HISTORICO_COMPRAS " & .Fields!CD_ENTIDADE.Value & vbNewLine
                                End If
                            End If
                        End With

                    ' 0190 unit record: field 2 is the unit name, matched exactly against
                    ' DS_UNIDADE after trimming, and field 3 is its description. A unit already
                    ' present is left as it is.
                    Case "0190"

                        With rsIT
                            Variaveis.st_Status.Text = "Aguarde... Pesquisando Unidade de Medida - " & Trim(Informacao(2))
                            Application.DoEvents()
                            If .State = 1 Then .Close()
                            Strsql = "SELECT * FROM DBO.TBL_MATERIAIS_UNIDADE WHERE (DS_UNIDADE = '" & Replace(Trim(Informacao(2)), "'", "''") & "')"
                            .Open(Strsql, , 2, 2)
                            Strsql = String.Empty

                            If .RecordCount <= 0 Then
                                Variaveis.st_Status.Text = "Aguarde... Gravando Unidade de Medida - " & Trim(Informacao(2))
                                Application.DoEvents()
                                ' The unit name is stored trimmed. The product insert later looks
                                ' units up in this same form.
                                .AddNew()
                                .Fields!DS_UNIDADE.Value = Trim(Informacao(2))

                                ' The abbreviation is the first three characters of the
                                ' description, so "UNIDADE" becomes "UNI".
                                .Fields!DS_ABREVIATURA.Value = Mid(Trim(Informacao(3)), 1, 3)
                                ' CD_UNIDADE is taken from Busca_MaxItem over the same column and
                                ' table. It is computed here before Update rather than read back
                                ' afterwards.
                                .Fields!CD_UNIDADE.Value = Funcoes.Busca_MaxItem("CD_UNIDADE", "TBL_MATERIAIS_UNIDADE", "")
                                .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                .Update()
                            End If
                        End With

                    ' 0200 product record. Fields read: 2 item code, 3 description, 4 barcode, 6
                    ' unit name, 7 item type, 8 NCM, 10 genre and 12 ICMS rate. The subgroup, and
                    ' the genre when the file's one is unusable, come from the form.
                    Case "0200"

                        With rsIM
                            Variaveis.st_Status.Text = "Aguarde... Pesquisando Produto - " & Informacao(2) & " - " & Trim(Informacao(3))
                            Application.DoEvents()
                            If .State = 1 Then .Close()

                            ' With the first identification option, the product is matched by
                            ' import code and description when the code is numeric, or by
                            ' description alone when it is not. Any other option matches the code
                            ' against CD_IDENTIFICACAO.
                            If cmb_CodIdentificacao.SelectedIndex = 0 Then
                                ' The import code is concatenated into the query without quotes,
                                ' which is why this branch requires IsNumeric before using it.
                                If IsNumeric(Informacao(2)) = True Then
                                    ' Apostrophes are removed from the description rather than
                                    ' doubled. This matches the DS_MATERIAL the insert below
                                    ' stores for a new product.
                                    Strsql = "SELECT CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, CD_IMPORTACAO, CD_CODBARRA, CD_UNIDADE, CD_TIPO_ITEM, CD_NCM, CD_GENERO, AL_ICMS_DENTRO_UF, CD_SUBGRUPO, NR_SITTRIBUTARIA_ECF, DT_ATUALIZACAO, CD_USUARIO, CD_USUARIOAT FROM DBO.TBL_MATERIAIS WHERE (CD_IMPORTACAO = " & Informacao(2) & ") AND (DS_MATERIAL = '" & Trim(Replace(Informacao(3), "'", "")) & "')"
                                Else
                                    Strsql = "SELECT CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, CD_IMPORTACAO, CD_CODBARRA, CD_UNIDADE, CD_TIPO_ITEM, CD_NCM, CD_GENERO, AL_ICMS_DENTRO_UF, CD_SUBGRUPO, NR_SITTRIBUTARIA_ECF, DT_ATUALIZACAO, CD_USUARIO, CD_USUARIOAT FROM DBO.TBL_MATERIAIS WHERE (DS_MATERIAL = '" & Trim(Replace(Informacao(3), "'", "")) & "')"
                                End If
                            Else
                                ' Only this query selects CD_IDENTIFICACAO, so only this option's
                                ' recordset has the column that the insert fills when the first
                                ' option is not chosen.
                                Strsql = "SELECT CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, CD_IMPORTACAO, CD_CODBARRA, CD_UNIDADE, CD_TIPO_ITEM, CD_NCM, CD_GENERO, AL_ICMS_DENTRO_UF, CD_SUBGRUPO, NR_SITTRIBUTARIA_ECF, DT_ATUALIZACAO, CD_USUARIO, CD_USUARIOAT, CD_IDENTIFICACAO FROM DBO.TBL_MATERIAIS WHERE (CD_IDENTIFICACAO = '" & Replace(Informacao(2), "'", "''") & "')"
                            End If
                            ' The product recordset opened here is the one a new product is added
                            ' to.
                            .Open(Strsql, , 2, 2)
                            Strsql = String.Empty

                            ' Only missing products are written; an existing product is never
                            ' updated from the file, unlike partners.
                            If .RecordCount <= 0 Then
                                ' The cleaned description is kept in Descricao_Material for the
                                ' status text and for both DS_MATERIAL and DS_MATERIAL_NF.
                                Descricao_Material = Trim(Replace(Informacao(3), "'", ""))
                                Variaveis.st_Status.Text = "Aguarde... Gravando Produto - " & Informacao(2) & " - " & Trim(Descricao_Material)
                                Application.DoEvents()
                                .AddNew()
                                ' CD_MATERIAL comes from Busca_MaxItem, the same way as a unit's
                                ' CD_UNIDADE, before the row is updated.
                                .Fields!CD_MATERIAL.Value = Funcoes.Busca_MaxItem("CD_MATERIAL", "TBL_MATERIAIS", "")
                                ' CD_IDENTIFICACAO is written only when the form chose an option
                                ' other than the first, the same choice that decided the search
                                ' above.
                                If cmb_CodIdentificacao.SelectedIndex <> 0 Then
                                    .Fields!CD_IDENTIFICACAO.Value = Informacao(2)
                                End If
                                If IsNumeric(Informacao(2)) Then
                                    .Fields!CD_IMPORTACAO.Value = Informacao(2)
                                End If

                                If Descricao_Material <> "" Then
                                    .Fields!DS_MATERIAL.Value = Descricao_Material
                                Else
                                    .Fields!DS_MATERIAL.Value = ""
                                End If

                                ' DS_MATERIAL_NF receives the same cleaned description as
                                ' DS_MATERIAL.
                                If Descricao_Material <> "" Then
                                    .Fields!DS_MATERIAL_NF.Value = Descricao_Material
                                Else
                                    .Fields!DS_MATERIAL_NF.Value = ""
                                End If

                                ' This assignment overrides the numeric-only one above: a code
                                ' "A12" is stored as it is, "15" as 15, and a blank code as 0. The
                                ' earlier IsNumeric branch therefore never decides the stored
                                ' value.
                                If Trim(Informacao(2)) <> "" Then
                                    .Fields!CD_IMPORTACAO.Value = Informacao(2)
                                Else
                                    .Fields!CD_IMPORTACAO.Value = 0
                                End If

                                ' A blank barcode is stored as empty text; otherwise field 4 is
                                ' stored untrimmed.
                                If Trim(Informacao(4)) <> "" Then
                                    .Fields!CD_CODBARRA.Value = Informacao(4)
                                Else
                                    .Fields!CD_CODBARRA.Value = ""
                                End If

                                ' The unit is resolved by its description, so the 0190 records
                                ' that add units must come before the products that use them.
                                .Fields!CD_UNIDADE.Value = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_UNIDADE", "TBL_MATERIAIS_UNIDADE", "DS_UNIDADE = '" & Replace(Trim(Informacao(6)), "'", "''") & "'", "")
                                ' A blank item type is stored as "00", while a blank barcode or
                                ' NCM is stored as empty text.
                                If Trim(Informacao(7)) <> "" Then
                                    .Fields!CD_TIPO_ITEM.Value = Informacao(7)
                                Else
                                    .Fields!CD_TIPO_ITEM.Value = "00"
                                End If

                                If Trim(Informacao(8)) <> "" Then
                                    .Fields!CD_NCM.Value = Informacao(8)
                                Else
                                    .Fields!CD_NCM.Value = ""
                                End If

                                ' The file's genre code is used only when it exists in
                                ' TBL_MATERIAIS_GENERO; otherwise the genre chosen on the form
                                ' applies.
                                If Trim(Informacao(10)) <> "" And Funcoes.Busca_Count("TBL_MATERIAIS_GENERO", "CD_GENERO = '" & Replace(Informacao(10), "'", "''") & "'") > 0 Then
                                    .Fields!CD_GENERO.Value = Informacao(10)
                                Else
                                    ' txt_Genero is the box tested with IsNumeric at the start of
                                    ' the method.
                                    .Fields!CD_GENERO.Value = txt_Genero.Text
                                End If
                                ' A blank or non-numeric rate in field 12 is stored as 0; a
                                ' numeric one is parsed by CDbl.
                                If IsNumeric(Informacao(12)) Then
                                    .Fields!AL_ICMS_DENTRO_UF.Value = CDbl(Informacao(12))
                                Else
                                    .Fields!AL_ICMS_DENTRO_UF.Value = 0
                                End If
                                ' Every new product goes into the subgroup typed on the form, and
                                ' NR_SITTRIBUTARIA_ECF is left empty, whatever the file says.
                                .Fields!CD_SUBGRUPO.Value = txt_SubGrupo.Text
                                .Fields!NR_SITTRIBUTARIA_ECF.Value = ""
                                .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                ' Update writes the product at once, so a later 0200 with the same
                                ' key in the same file finds it and adds nothing.
                                .Update()

                            End If

                        End With

                    ' C100 note header. Fields read: 2 direction (0 inbound, 1 outbound), 3
                    ' emitter flag, 4 partner import code, 5 model, 6 situation, 7 series, 8
                    ' number, 9 access key, 10 issue date, 11 entry or exit date, and from 12
                    ' onward the amounts, with 13 the payment indicator and 17 the freight code. A
                    ' non-numeric field 3 fails the Integer conversion into Ind_Emitente and ends
                    ' the import.
                    Case "C100"

                        ' Kept after the header so the C170 case below can choose the target
                        ' table: 1 writes purchase entry items, 0 writes issued-note items. It
                        ' starts at 99, so neither branch runs before the first C100.
                        Ind_Emitente = Informacao(3)
                        ' Cleared for every note, so items are attached only to a header inserted
                        ' in this run. When the note already exists, the key stays 0 and the C170
                        ' records under it are not written.
                        Cd_LancamentoNFiscal = 0
                        ' Both title keys are cleared together with the header key. A C141 under a
                        ' note whose own C140 inserted nothing therefore writes no instalment,
                        ' rather than joining the previous note's title.
                        CD_LANCAMENTO_PAGAR = 0
                        CD_LANCAMENTO_ARECEBER = 0

                        Variaveis.st_Status.Text = "Aguarde... Pesquisando Entidade - " & Trim(Informacao(4))
                        Application.DoEvents()

                        If Trim(Informacao(4)) <> "" Then
                            ' The partner is found through the import code stored from its 0150
                            ' record. With a blank code the note has no partner and is skipped.
                            Cd_Fornecedor_2 = rTable.BuscarPorQuery(Of Integer)(String.Format("SELECT CD_ENTIDADE FROM TBL_ENTIDADES WHERE CD_IMPORTACAO = '{0}'", Replace(Trim(Informacao(4)), "'", "''")))
                        Else
                            Cd_Fornecedor_2 = 0
                        End If

                        ' Only inbound documents (field 2 = 0) are imported here, and only those
                        ' with emitter flag 0 or 1, situation 00 or 01 and a partner already
                        ' known. Any other C100 is skipped, and its child records then reach the
                        ' outer Select, which has no case for them.
                        If CDbl(Trim(Informacao(2))) = 0 And (CDbl(Trim(Informacao(3))) = 0 Or CDbl(Trim(Informacao(3))) = 1) And Cd_Fornecedor_2 > 0 And (Informacao(6) = "00" Or Informacao(6) = "01") Then
                            ' Emitter flag 1 writes the header to TBL_COMPRAS_NOTAFISCAL_ENTRADA
                            ' and flag 0 writes it to TBL_NOTAS_EMITIDAS. After either branch, the
                            ' same inner loop reads the note's children.
                            If CDbl(Trim(Informacao(3))) = 1 Then
                                ' In this branch NR_DOC and DT_ULT_VENDA are set before the header
                                ' search, so the C140 and C141 records use them even when the
                                ' header already exists.
                                NR_DOC = Informacao(8)

                                ' Field 10 is DDMMYYYY, and Mid cuts it into DD/MM/YYYY. The value
                                ' is also the due-date fallback for instalments.
                                DT_ULT_VENDA = Mid(Informacao(10), 1, 2) & "/" & Mid(Informacao(10), 3, 2) & "/" & Mid(Informacao(10), 5, 4)

                                With rsLE
                                    If .State = 1 Then .Close()
                                    ' A purchase entry note is identified by number, series and
                                    ' supplier. If one already exists, none of its header fields
                                    ' are changed.
                                    Strsql = "Select * FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE (NR_DOCUMENTO = '" & Replace(Trim(Informacao(8)), "'", "''") & "' AND DS_SERIE = '" & Replace(Trim(Informacao(7)), "'", "''") & "' AND CD_FORNECEDOR =" & Cd_Fornecedor_2 & ")"
                                    .Open(Strsql, , 2, 2)
                                    Strsql = String.Empty

                                    NR_DOC = Informacao(8)

                                    If .RecordCount <= 0 Then
                                        Variaveis.st_Status.Text = "Aguarde... Gravando Nota Fiscal de Entrada - " & Trim(Informacao(8)) & " do  Fornecedor - " & Trim(Informacao(4))
                                        Application.DoEvents()
                                        .AddNew()

                                        ' The model from field 5 is stored as CD_SINTEGRA.
                                        .Fields!CD_SINTEGRA.Value = Trim(Informacao(5))
                                        .Fields!DS_SERIE.Value = Trim(Informacao(7))
                                        .Fields!NR_DOCUMENTO.Value = Trim(Informacao(8))
                                        .Fields!CD_FORNECEDOR.Value = Cd_Fornecedor_2
                                        ' DS_ESPECIE is fixed to "NF" for every model, 55
                                        ' included, in all three header branches.
                                        .Fields!DS_ESPECIE.Value = "NF"
                                        .Fields!NR_CHAVE_NFE.Value = Trim(Informacao(9))
                                        DT_ULT_VENDA = Mid(Informacao(10), 1, 2) & "/" & Mid(Informacao(10), 3, 2) & "/" & Mid(Informacao(10), 5, 4)
                                        ' DT_ULT_VENDA is rebuilt from field 10 exactly as before
                                        ' the search, so the stored issue date equals the date
                                        ' later given to titles.
                                        .Fields!DT_EMISSAO.Value = DT_ULT_VENDA
                                        ' The entry date comes from field 11 in the same DDMMYYYY
                                        ' layout.
                                        .Fields!DT_ENTRADA.Value = Mid(Informacao(11), 1, 2) & "/" & Mid(Informacao(11), 3, 2) & "/" & Mid(Informacao(11), 5, 4)
                                        ' Amount fields: 12 total, 14 discount, 16 goods, 18
                                        ' freight, 19 insurance, 20 other, 21 and 22 ICMS base and
                                        ' value, 23 and 24 substitution base and value, 25 IPI, 26
                                        ' PIS and 27 COFINS. None is guarded, so a blank or
                                        ' non-numeric amount makes CDbl throw and ends the import
                                        ' with the header unsaved.
                                        .Fields!VL_TOTAL.Value = CDbl(Informacao(12))
                                        .Fields!VL_DESCONTO.Value = CDbl(Informacao(14))
                                        .Fields!VL_MATERIAIS.Value = CDbl(Informacao(16))
                                        .Fields!VL_FRETENF.Value = CDbl(Informacao(18))
                                        .Fields!VL_SEGURO.Value = CDbl(Informacao(19))
                                        .Fields!VL_OUTRAS.Value = CDbl(Informacao(20))
                                        .Fields!VL_BASE_ICMS.Value = CDbl(Informacao(21))
                                        .Fields!VL_BASE_ICMS_SUBST.Value = CDbl(Informacao(23))
                                        .Fields!Vl_ICMS.Value = CDbl(Informacao(22))
                                        .Fields!Vl_ICMS_SUBST.Value = CDbl(Informacao(24))
                                        .Fields!Vl_IPI.Value = CDbl(Informacao(25))
                                        .Fields!VL_PIS.Value = CDbl(Informacao(26))
                                        .Fields!VL_COFINS.Value = CDbl(Informacao(27))
                                        ' Field 17, the freight code, is stored as it stands,
                                        ' without a number conversion.
                                        .Fields!CD_FRETE.Value = Informacao(17)
                                        ' Payment form and wallet come from the inbound boxes on
                                        ' the form, not from the file. txt_FormaPagamento has a
                                        ' Validating handler that looks its code up in
                                        ' TBL_FINANCEIRO_FORMAS_PAGAMENTO when focus leaves the
                                        ' box.
                                        .Fields!CD_FORMA_PAGAMENTO.Value = txt_FormaPagamento.Text
                                        .Fields!CD_CARTEIRA.Value = txt_Carteira.Text
                                        .Fields!DS_OBS.Value = "Dados relativos à importação do SPED - " & Now
                                        ' Every header written by this method, whether purchase
                                        ' entry, issued or outbound, gets CD_STATUS 2.
                                        .Fields!CD_STATUS.Value = 2

                                        .Fields!CD_FILIAL.Value = Variaveis.Codigo_Filial
                                        .Fields!CD_EMPRESA.Value = Variaveis.Codigo_Empresa
                                        .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                        .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                        .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                        .Update()

                                        ' The key is read right after Update and stays in
                                        ' Cd_LancamentoNFiscal until the next C100, so every C170
                                        ' of this note uses it as parent.
                                        Cd_LancamentoNFiscal = Funcoes.Busca_Identity("TBL_COMPRAS_NOTAFISCAL_ENTRADA")

                                        ' An inbound note issued by the partner is recorded as the
                                        ' partner's last sale; the outbound branch below records
                                        ' last purchase instead. The date goes in as DD.MM.YYYY
                                        ' and the amount with a decimal point, so "1234,56"
                                        ' becomes '1234.56'.
                                        Variaveis.CnBanco.Execute("UPDATE TBL_ENTIDADES SET DT_ULTIMA_VENDA = '" & Replace(Replace(DT_ULT_VENDA, "/", "."), "'", "''") & "', VL_ULTIMA_VENDA ='" & Replace(Replace(Informacao(12), ",", "."), "'", "''") & "' WHERE CD_ENTIDADE = " & Cd_Fornecedor_2)

                                    End If
                                End With

                            Else

                                ' The issued-note branch also sets NR_DOC and DT_ULT_VENDA before
                                ' its search, so payable titles for these notes carry the same
                                ' number and date.
                                NR_DOC = Informacao(8)
                                DT_ULT_VENDA = Mid(Informacao(10), 1, 2) & "/" & Mid(Informacao(10), 3, 2) & "/" & Mid(Informacao(10), 5, 4)

                                With rsLE
                                    If .State = 1 Then .Close()
                                    ' Model 55 uses the NF-e series code and every other model
                                    ' uses the NF series code. The same choice sets the stored
                                    ' CD_SERIE_NF below, so the search and the insert stay
                                    ' consistent.
                                    If Trim(Informacao(5)) = "55" Then
                                        Strsql = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS WHERE (NR_DOCUMENTO = '" & Replace(Trim(Informacao(8)), "'", "''") & "' AND CD_SERIE_NF = '" & Replace(Cod_Serie_NFE, "'", "''") & "')"
                                    Else
                                        Strsql = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS WHERE (NR_DOCUMENTO = '" & Replace(Trim(Informacao(8)), "'", "''") & "' AND CD_SERIE_NF = '" & Replace(Cod_Serie_NF, "'", "''") & "')"
                                    End If
                                    .Open(Strsql, , 2, 2)
                                    Strsql = String.Empty

                                    If .RecordCount <= 0 Then
                                        Variaveis.st_Status.Text = "Aguarde... Gravando Nota Fiscal de Entrada - " & Trim(Informacao(8)) & " da Entidade - " & Trim(Informacao(4))
                                        Application.DoEvents()
                                        .AddNew()

                                        .Fields!CD_SINTEGRA.Value = Trim(Informacao(5))
                                        If Trim(Informacao(5)) = "55" Then
                                            .Fields!CD_SERIE_NF.Value = Cod_Serie_NFE
                                        Else
                                            .Fields!CD_SERIE_NF.Value = Cod_Serie_NF
                                        End If
                                        .Fields!NR_DOCUMENTO.Value = Trim(Informacao(8))
                                        .Fields!CD_ENTIDADE.Value = Cd_Fornecedor_2
                                        .Fields!DS_ESPECIE.Value = "NF"
                                        .Fields!NR_CHAVE_NFE.Value = Trim(Informacao(9))
                                        DT_ULT_VENDA = Mid(Informacao(10), 1, 2) & "/" & Mid(Informacao(10), 3, 2) & "/" & Mid(Informacao(10), 5, 4)
                                        .Fields!DT_EMISSAO.Value = DT_ULT_VENDA
                                        ' The issue date fills both DT_EMISSAO and DT_LANCAMENTO,
                                        ' and field 11 fills DT_SAIDA.
                                        .Fields!DT_LANCAMENTO.Value = DT_ULT_VENDA
                                        .Fields!DT_SAIDA.Value = Mid(Informacao(11), 1, 2) & "/" & Mid(Informacao(11), 3, 2) & "/" & Mid(Informacao(11), 5, 4)
                                        .Fields!VL_TOTAL.Value = CDbl(Informacao(12))
                                        .Fields!VL_DESCONTO.Value = CDbl(Informacao(14))
                                        .Fields!VL_PRODUTOS.Value = CDbl(Informacao(16))
                                        .Fields!VL_FRETE.Value = CDbl(Informacao(18))
                                        .Fields!VL_SEGURO.Value = CDbl(Informacao(19))
                                        .Fields!VL_OUTRAS.Value = CDbl(Informacao(20))
                                        .Fields!VL_BASE_ICMS.Value = CDbl(Informacao(21))
                                        .Fields!VL_BASE_ICMS_SUBST.Value = CDbl(Informacao(23))
                                        .Fields!Vl_ICMS.Value = CDbl(Informacao(22))
                                        .Fields!Vl_ICMS_SUBST.Value = CDbl(Informacao(24))
                                        .Fields!VL_IPI.Value = CDbl(Informacao(25))
                                        .Fields!VL_PIS.Value = CDbl(Informacao(26))
                                        .Fields!VL_COFINS.Value = CDbl(Informacao(27))
                                        .Fields!CD_FRETE.Value = Informacao(17)
                                        ' Payment indicator 9 in field 13 is mapped to 2 before
                                        ' the lookup. Any other value is used as it stands, so "0"
                                        ' filters CD_TIPO_PAGAMENTO = 0. A blank field 13 makes
                                        ' CDbl throw.
                                        If CDbl(Informacao(13)) = 9 Then
                                            Nota_Fiscal = 2
                                        Else
                                            Nota_Fiscal = Informacao(13)
                                        End If
                                        Funcoes.Busca_Campo_Tabela(Me.Name, "CD_FORMA_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_TIPO_PAGAMENTO = " & Nota_Fiscal, "")
                                        ' As in the purchase entry branch, the stored payment form
                                        ' is the form's txt_FormaPagamento and the wallet is
                                        ' txt_Carteira.
                                        .Fields!CD_FORMA_PAGAMENTO.Value = txt_FormaPagamento.Text
                                        .Fields!CD_CARTEIRA.Value = txt_Carteira.Text
                                        .Fields!CD_TIPODOCUMENTO.Value = txt_Tpo_Documento.Text
                                        .Fields!DS_OBS.Value = "Dados relativos à importação do SPED - " & Now

                                        .Fields!CD_STATUS.Value = 2

                                        .Fields!CD_FILIAL.Value = Variaveis.Codigo_Filial
                                        .Fields!CD_EMPRESA.Value = Variaveis.Codigo_Empresa
                                        .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                        .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                        .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                        .Update()

                                        ' The key read from TBL_NOTAS_EMITIDAS becomes the parent
                                        ' of this note's C170 items in TBL_NOTAS_EMITIDAS_ITENS.
                                        Cd_LancamentoNFiscal = Funcoes.Busca_Identity("TBL_NOTAS_EMITIDAS")

                                    End If
                                End With
                            End If

                            ' ====================================================================================================================================================================
                            ' OBSERVAÇÃO 1: "C140" -> DADOS RELATIVOS A FATURA                                                                                                                  =
                            ' OBSERVAÇÃO 2: "C170" -> ITENS DO DOCUMENTO                                                                                                                        =
                            ' ====================================================================================================================================================================
                            Informacao = Split(srStreamNew.ReadLine(), "|")
                            ProgressBar.Value = ProgressBar.Value + 1

                            ' Consumes the records that follow this note. C140, C141 and C170 are
                            ' stored, other C1 records are skipped, and the first record outside
                            ' them ends the note and is dispatched by the outer loop.
                            Do Until srStreamNew Is Nothing

                                ' Each pass handles the record already in Informacao and reads the
                                ' next one at the bottom. A note with no children therefore leaves
                                ' on its first pass, with the following record pending.
                                Select Case Informacao(1)
                                    Case "C140" '-> Informações de faturas

                                        ' The payable title is keyed by note number and partner.
                                        ' It is written for inbound notes of both emitter kinds.
                                        With rsLVencP
                                            Variaveis.st_Status.Text = "Aguarde... Pesquisando Contas à Pagar - " & NR_DOC
                                            Application.DoEvents()
                                            If .State = 1 Then .Close()
                                            ' NR_DOC is an Integer, so a number "000123" is
                                            ' searched and stored here as "123", while the note
                                            ' header keeps the trimmed text "000123". The title is
                                            ' looked up even when the note header already existed.
                                            Strsql = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE (NR_DOCUMENTO = '" & NR_DOC & "' AND CD_FORNECEDOR =" & Cd_Fornecedor_2 & ")"

                                            .Open(Strsql, , 2, 2)
                                            Strsql = String.Empty

                                            ' A title already present for this number and partner
                                            ' is left unchanged, and CD_LANCAMENTO_PAGAR stays 0,
                                            ' so the instalments that follow are not written.
                                            If .RecordCount <= 0 Then
                                                Variaveis.st_Status.Text = "Aguarde... Gravando Contas à Pagar - " & NR_DOC
                                                Application.DoEvents()
                                                .AddNew()
                                                .Fields!CD_FORNECEDOR.Value = Cd_Fornecedor_2
                                                .Fields!NR_DOCUMENTO.Value = NR_DOC
                                                .Fields!CD_FORMA_PAGAMENTO.Value = txt_FormaPagamento.Text
                                                .Fields!CD_CARTEIRA.Value = txt_Carteira.Text
                                                ' The file's title number goes only into
                                                ' DS_REFERENTE; the title's document number is the
                                                ' note number.
                                                .Fields!DS_REFERENTE.Value = "Nro Título : " & Trim(Informacao(5))
                                                ' NR_PARCELAS takes the instalment count from field
                                                ' 6 as text, and field 7 gives the title value.
                                                .Fields!NR_PARCELAS.Value = Informacao(6)
                                                .Fields!VL_TITULO.Value = CDbl(Informacao(7))
                                                ' X_GEROU_PARCELAS is set to 1 before any instalment
                                                ' exists; the C141 records that follow add the
                                                ' instalments under this title.
                                                .Fields!X_GEROU_PARCELAS.Value = 1
                                                .Fields!DT_EMISSAO.Value = DT_ULT_VENDA
                                                .Fields!DT_LANCAMENTO.Value = DT_ULT_VENDA
                                                .Fields!DS_OBS.Value = "Dados relativos à importação do SPED - " & Now
                                                .Fields!CD_FILIAL.Value = Variaveis.Codigo_Filial
                                                .Fields!CD_EMPRESA.Value = Variaveis.Codigo_Empresa
                                                .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                                .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                                .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                                .Update()

                                                ' The key read back from
                                                ' TBL_FINANCEIRO_TITULOS_APAGAR becomes the parent
                                                ' of the C141 instalments that follow in this note.
                                                CD_LANCAMENTO_PAGAR = Funcoes.Busca_Identity("TBL_FINANCEIRO_TITULOS_APAGAR")
                                            End If
                                        End With

                                    Case "C141" '-> Informações de parcelas da cobrança

                                        With rsLVencR

                                            Variaveis.st_Status.Text = "Aguarde... Pesquisando Parcelas do Contas à Pagar - " & Trim(Informacao(2))
                                            Application.DoEvents()
                                            If .State = 1 Then .Close()

                                            ' Nothing is written until this run has created a
                                            ' payable title for this note, and the instalment goes
                                            ' to that title.
                                            If CD_LANCAMENTO_PAGAR > 0 Then
                                                ' Both values are quoted in the filter, so
                                                ' instalment 1 of title 57 is searched as
                                                ' CD_LANCAMENTO = '57' AND NR_PARCELA = '1'.
                                                Strsql = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS WHERE (CD_LANCAMENTO = '" & CD_LANCAMENTO_PAGAR & "' AND NR_PARCELA ='" & Replace(Trim(Informacao(2)), "'", "''") & "')"
                                                .Open(Strsql, , 2, 2)
                                                Strsql = String.Empty

                                                ' An instalment already stored under this title and
                                                ' number is skipped.
                                                If .RecordCount <= 0 Then
                                                    Variaveis.st_Status.Text = "Aguarde... Gravando Parcela do Contas à Pagar - " & Trim(Informacao(2))
                                                    Application.DoEvents()
                                                    .AddNew()
                                                    .Fields!CD_LANCAMENTO.Value = CD_LANCAMENTO_PAGAR
                                                    .Fields!NR_PARCELA.Value = Informacao(2)
                                                    ' An all-zero due date falls back to the note's
                                                    ' issue date.
                                                    If Informacao(3) <> "00000000" Then
                                                        .Fields!DT_VENCIMENTO.Value = Mid(Informacao(3), 1, 2) & "/" & Mid(Informacao(3), 3, 2) & "/" & Mid(Informacao(3), 5, 4)
                                                    Else
                                                        .Fields!DT_VENCIMENTO.Value = DT_ULT_VENDA
                                                    End If
                                                    ' CDbl parses field 4 without a guard, so a blank
                                                    ' instalment value ends the import.
                                                    .Fields!VL_PARCELA.Value = CDbl(Informacao(4))
                                                    .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                                    .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                                    .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                                    .Update()
                                                End If
                                            End If
                                        End With
                                    Case "C170" '-> Itens do documento (NF, CF, NFE, NFCE)

                                        ' Ind_Emitente is 0 or 1 here, because this loop runs only
                                        ' after a C100 passed the emitter check. The item table
                                        ' therefore matches the header table chosen above.
                                        If Ind_Emitente = 1 Then

                                            With rsLIT
                                                Variaveis.st_Status.Text = "Aguarde... Pesquisando Itens da Nota-Fiscal - " & Trim(Informacao(2))
                                                Application.DoEvents()
                                                If .State = 1 Then .Close()

                                                ' Zero here means the note header already existed,
                                                ' so its items are left as they are.
                                                If Cd_LancamentoNFiscal > 0 Then
                                                    ' The header key and the trimmed item number
                                                    ' identify an entry item, so the same item number is
                                                    ' written once per note.
                                                    Strsql = "SELECT * FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE (CD_ENTRADA = '" & Cd_LancamentoNFiscal & "' AND CD_ITEM ='" & Replace(Trim(Informacao(2)), "'", "''") & "')"
                                                    .Open(Strsql, , 2, 2)
                                                    Strsql = String.Empty

                                                    If .RecordCount <= 0 Then
                                                        Variaveis.st_Status.Text = "Aguarde... Gravando Itens da Nota-Fiscal - " & Trim(Informacao(2))
                                                        Application.DoEvents()
                                                        .AddNew()

                                                        Descricao_Material = Replace(Trim(Informacao(4)), "'", "")
                                                        ' The product is found by its description with
                                                        ' apostrophes removed. This is the same cleaning the
                                                        ' 0200 record applied when it stored DS_MATERIAL, so
                                                        ' the two must stay in step.
                                                        Cd_Material = Val(Funcoes.Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "DS_MATERIAL = '" & Descricao_Material & "'", ""))

                                                        ' The unit price is the item value divided by the
                                                        ' quantity: 150,00 for 3 units gives 50. CDbl parses
                                                        ' with the current culture, so the file's comma
                                                        ' decimals depend on a comma-decimal locale such as
                                                        ' pt-BR.
                                                        If IsNumeric(Informacao(7)) And IsNumeric(Informacao(5)) Then
                                                            NotaFiscalItemEntrada = CDbl(Informacao(7)) / CDbl(Informacao(5))
                                                        End If

                                                        If IsNumeric(NotaFiscalItemEntrada) Then
                                                            .Fields!VL_UNITARIO.Value = CDbl(NotaFiscalItemEntrada)
                                                        Else
                                                            .Fields!VL_UNITARIO.Value = 0
                                                        End If

                                                        ' CD_ENTRADA links the item to the entry header
                                                        ' inserted for this note.
                                                        .Fields!CD_ENTRADA.Value = Cd_LancamentoNFiscal
                                                        ' CD_MATERIAL is the key found by description, or 0
                                                        ' when no product has that exact cleaned
                                                        ' description.
                                                        .Fields!CD_MATERIAL.Value = Cd_Material
                                                        ' Field 10 goes to CD_SITTRIBUTARIA here, but to
                                                        ' DS_SITTRIBUTARIA in the issued and outbound item
                                                        ' tables.
                                                        .Fields!CD_SITTRIBUTARIA.Value = Informacao(10)
                                                        .Fields!CD_ITEM.Value = Informacao(2)
                                                        .Fields!DS_MATERIAL.Value = Descricao_Material
                                                        ' Item fields: 2 item number, 4 description, 5
                                                        ' quantity, 6 unit, 7 total, 8 discount, 10 tax
                                                        ' situation, 11 CFOP, 13 to 18 ICMS and
                                                        ' substitution, 22 to 24 IPI, 27 and 30 PIS rate and
                                                        ' value, 33 and 36 COFINS rate and value. The
                                                        ' quantity and the amounts are parsed without a
                                                        ' guard, so a blank one ends the import.
                                                        .Fields!NR_QUANTIDADE.Value = CDbl(Informacao(5))
                                                        ' The unit is stored as the file's text; unlike
                                                        ' products, it is not resolved against
                                                        ' TBL_MATERIAIS_UNIDADE.
                                                        .Fields!DS_UNIDADE.Value = Informacao(6)
                                                        .Fields!VL_TOTAL.Value = CDbl(Informacao(7))
                                                        .Fields!VL_DESCONTO.Value = CDbl(Informacao(8))
                                                        .Fields!VL_BASE_ICMS.Value = CDbl(Informacao(13))
                                                        .Fields!AL_ICMS.Value = CDbl(Informacao(14))
                                                        .Fields!VL_ICMS.Value = CDbl(Informacao(15))
                                                        .Fields!VL_BASE_ICMS_SUBST.Value = CDbl(Informacao(16))
                                                        .Fields!AL_ICMS_SUBST.Value = CDbl(Informacao(17))
                                                        .Fields!VL_ICMS_SUBST.Value = CDbl(Informacao(18))
                                                        .Fields!VL_BASE_IPI.Value = CDbl(Informacao(22))
                                                        .Fields!AL_IPI.Value = CDbl(Informacao(23))
                                                        .Fields!VL_IPI.Value = CDbl(Informacao(24))
                                                        .Fields!VL_PIS.Value = CDbl(Informacao(30))
                                                        ' Only the PIS and COFINS rates are tested with
                                                        ' IsNumeric in this branch. A blank rate becomes 0,
                                                        ' while a blank amount field reaches CDbl and
                                                        ' throws.
                                                        If IsNumeric(Informacao(27)) Then
                                                            .Fields!AL_PIS.Value = CDbl(Informacao(27))
                                                        Else
                                                            .Fields!AL_PIS.Value = 0
                                                        End If
                                                        .Fields!VL_COFINS.Value = CDbl(Informacao(36))
                                                        If IsNumeric(Informacao(33)) Then
                                                            .Fields!AL_COFINS.Value = CDbl(Informacao(33))
                                                        Else
                                                            .Fields!AL_COFINS.Value = 0
                                                        End If
                                                        ' The CFOP gets a dot after its first digit, so
                                                        ' "5102" is stored as "5.102".
                                                        .Fields!DS_CFOP.Value = Mid(Informacao(11), 1, 1) & "." & Mid(Informacao(11), 2, 3)

                                                        .Fields!CD_CME.Value = txt_Natureza.Text
                                                        .Fields!DS_CME.Value = lbl_Natureza.Text

                                                        .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                                        .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                                        .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                                        .Update()
                                                    End If
                                                End If
                                            End With

                                        ElseIf Ind_Emitente = 0 Then

                                            ' =====================================================================================================================
                                            ' = BUSCA OS DADOS DO ITEM QUE ESTÁ SENDO VENDIDO E GRAVA SEU CÓDIGO NO LANÇAMENTO DE ITENS DA NOTA FISCAL DE VENDA =
                                            ' =====================================================================================================================
                                            With rsLIT
                                                Variaveis.st_Status.Text = "Aguarde... Pesquisando Itens da Nota-Fiscal - " & Trim(Informacao(2))
                                                Application.DoEvents()
                                                If .State = 1 Then .Close()

                                                ' Zero here means the issued-note header already
                                                ' existed, so its items are left as they are.
                                                If Cd_LancamentoNFiscal > 0 Then
                                                    ' Issued-note items are keyed by CD_NOTA and the
                                                    ' trimmed item number, so a repeated item number
                                                    ' under the same note is written once.
                                                    Strsql = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = '" & Cd_LancamentoNFiscal & "' AND CD_ITEM ='" & Replace(Trim(Informacao(2)), "'", "''") & "')"
                                                    .Open(Strsql, , 2, 2)
                                                    Strsql = String.Empty

                                                    If .RecordCount <= 0 Then
                                                        Variaveis.st_Status.Text = "Aguarde... Gravando Itens da Nota-Fiscal - " & Trim(Informacao(2))
                                                        Application.DoEvents()
                                                        .AddNew()

                                                        Descricao_Material = Replace(Trim(Informacao(4)), "'", "")
                                                        ' The product key is found by the apostrophe-free
                                                        ' description, exactly as for entry items.
                                                        Cd_Material = Val(Funcoes.Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "DS_MATERIAL = '" & Descricao_Material & "'", ""))

                                                        If IsNumeric(Informacao(7)) And IsNumeric(Informacao(5)) Then
                                                            NotaFiscalItemEntrada = CDbl(Informacao(7)) / CDbl(Informacao(5))
                                                        End If

                                                        If IsNumeric(NotaFiscalItemEntrada) Then
                                                            .Fields!VL_UNITARIO.Value = CDbl(NotaFiscalItemEntrada)
                                                        Else
                                                            .Fields!VL_UNITARIO.Value = 0
                                                        End If

                                                        .Fields!CD_NOTA.Value = Cd_LancamentoNFiscal
                                                        .Fields!CD_MATERIAL.Value = Cd_Material
                                                        .Fields!DS_SITTRIBUTARIA.Value = Informacao(10)
                                                        .Fields!CD_ITEM.Value = Informacao(2)
                                                        .Fields!DS_MATERIAL.Value = Descricao_Material
                                                        .Fields!NR_QUANTIDADE.Value = CDbl(Informacao(5))
                                                        .Fields!DS_UNIDADE.Value = Informacao(6)

                                                        .Fields!VL_TOTAL.Value = CDbl(Informacao(7))
                                                        ' The discount column is VL_DESCONTO_ITEM here and
                                                        ' in outbound items, but VL_DESCONTO in purchase
                                                        ' entry items.
                                                        .Fields!VL_DESCONTO_ITEM.Value = CDbl(Informacao(8))
                                                        .Fields!VL_BASE_ICMS.Value = CDbl(Informacao(13))
                                                        .Fields!AL_ICMS.Value = CDbl(Informacao(14))
                                                        .Fields!VL_ICMS.Value = CDbl(Informacao(15))
                                                        .Fields!VL_BASE_ICMS_SUBST.Value = CDbl(Informacao(16))
                                                        .Fields!AL_ICMS_SUBST.Value = CDbl(Informacao(17))
                                                        .Fields!VL_ICMS_SUBST.Value = CDbl(Informacao(18))
                                                        .Fields!VL_BASE_IPI.Value = CDbl(Informacao(22))
                                                        .Fields!AL_IPI.Value = CDbl(Informacao(23))
                                                        .Fields!VL_IPI.Value = CDbl(Informacao(24))
                                                        .Fields!VL_PIS.Value = CDbl(Informacao(30))
                                                        If IsNumeric(Informacao(27)) Then
                                                            .Fields!AL_PIS.Value = CDbl(Informacao(27))
                                                        Else
                                                            .Fields!AL_PIS.Value = 0
                                                        End If
                                                        .Fields!VL_COFINS.Value = CDbl(Informacao(36))
                                                        If IsNumeric(Informacao(33)) Then
                                                            .Fields!AL_COFINS.Value = CDbl(Informacao(33))
                                                        Else
                                                            .Fields!AL_COFINS.Value = 0
                                                        End If

                                                        .Fields!DS_CFOP.Value = Mid(Informacao(11), 1, 1) & "." & Mid(Informacao(11), 2, 3)

                                                        .Fields!CD_CME.Value = txt_Natureza.Text
                                                        .Fields!DS_CME.Value = lbl_Natureza.Text
                                                        ' Issued and outbound items are written with
                                                        ' CD_VENDEDOR 1; purchase entry items set no seller.
                                                        .Fields!CD_VENDEDOR.Value = 1

                                                        .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                                        .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                                        .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                                        .Update()

                                                    End If
                                                End If
                                            End With

                                        End If
                                    ' Listed only so it does not end the note; its content is not
                                    ' stored.
                                    Case "C176"
                                    Case Else
                                        ' Like "C1##" matches a C, a 1 and two digits. C110 or
                                        ' C190 stay inside the note and are skipped, while a new
                                        ' C100, a C400 or any record outside the C1 group ends it.
                                        ' The explicit C100 exclusion makes the next note header
                                        ' leave the loop instead of being swallowed.
                                        If Not (Informacao(1) Like "C1##" AndAlso Informacao(1) <> "C100") Then
                                            Registro_Pendente = True
                                            ' Exit Do leaves only this inner loop. The C100 case
                                            ' then ends, and the pending check after the outer
                                            ' Select skips the read, so this record is dispatched
                                            ' next.
                                            Exit Do
                                        End If
                                End Select

                                ' A line with no pipe, such as a blank line, splits into one
                                ' element, so the Informacao(1) read at the top of the next pass
                                ' raises and ends the import.
                                Informacao = Split(srStreamNew.ReadLine(), "|")
                                ProgressBar.Value = ProgressBar.Value + 1

                            Loop

                        ElseIf CDbl(Trim(Informacao(2))) = 1 And Cd_Fornecedor_2 > 0 And (Informacao(6) = "00" Or Informacao(6) = "01") Then

                            ' Outbound notes use rsLP and TBL_NOTAS_FATURAMENTO, and put their key
                            ' into the same Cd_LancamentoNFiscal that the item case of the loop
                            ' below reads.
                            With rsLP
                                If .State = 1 Then .Close()

                                Variaveis.st_Status.Text = "Aguarde... Pesquisando Nota Fiscal de Saída - " & Trim(Informacao(8)) & " do Cliente - " & Trim(Informacao(4))
                                Application.DoEvents()

                                ' Outbound notes (field 2 = 1) need only a known partner and
                                ' situation 00 or 01; the emitter flag is not checked. They are
                                ' identified by number, series code, company and branch, and the
                                ' series follows the same model-55 rule as the search.
                                If Trim(Informacao(5)) = "55" Then
                                    ' Unlike the issued-note search, this one also filters by
                                    ' company and branch, so the same number and series under
                                    ' another branch does not count as existing.
                                    Strsql = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (NR_DOCUMENTO = '" & Replace(Trim(Informacao(8)), "'", "''") & "' AND CD_SERIE_NF = '" & Cod_Serie_NFE & "' AND CD_EMPRESA = '" & Variaveis.Codigo_Empresa & "' AND CD_FILIAL =" & Variaveis.Codigo_Filial & ")"
                                Else
                                    Strsql = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (NR_DOCUMENTO = '" & Replace(Trim(Informacao(8)), "'", "''") & "' AND CD_SERIE_NF = '" & Cod_Serie_NF & "' AND CD_EMPRESA = '" & Variaveis.Codigo_Empresa & "' AND CD_FILIAL =" & Variaveis.Codigo_Filial & ")"
                                End If
                                .Open(Strsql, , 2, 2)
                                Strsql = String.Empty
                                ' NR_DOC_SAIDA is set before the existence test, so the receivable
                                ' lookup below uses this note's number even when the header
                                ' already exists.
                                NR_DOC_SAIDA = Informacao(8)

                                ' An outbound note already present is left unchanged and
                                ' Cd_LancamentoNFiscal stays 0. Its items are not written, while
                                ' its C140 title is still looked up.
                                If .RecordCount <= 0 Then
                                    Variaveis.st_Status.Text = "Aguarde... Gravando Nota Fiscal de Saída - " & Trim(Informacao(8)) & " do Cliente - " & Trim(Informacao(4))
                                    Application.DoEvents()
                                    .AddNew()

                                    .Fields!CD_SINTEGRA.Value = Trim(Informacao(5))
                                    If Trim(Informacao(5)) = "55" Then
                                        .Fields!CD_SERIE_NF.Value = Cod_Serie_NFE
                                    Else
                                        .Fields!CD_SERIE_NF.Value = Cod_Serie_NF
                                    End If
                                    .Fields!NR_DOCUMENTO.Value = Trim(Informacao(8))
                                    .Fields!CD_CLIENTE.Value = Cd_Fornecedor_2
                                    .Fields!DS_ESPECIE.Value = "NF"
                                    .Fields!NR_CHAVE_NFE.Value = Trim(Informacao(9))
                                    ' In this branch DT_ULT_VENDA is set only when the header is
                                    ' inserted; the C140 and C141 cases below read it for title
                                    ' dates and the due-date fallback.
                                    DT_ULT_VENDA = Mid(Informacao(10), 1, 2) & "/" & Mid(Informacao(10), 3, 2) & "/" & Mid(Informacao(10), 5, 4)
                                    .Fields!DT_EMISSAO.Value = DT_ULT_VENDA

                                    .Fields!DT_SAIDA.Value = Mid(Informacao(11), 1, 2) & "/" & Mid(Informacao(11), 3, 2) & "/" & Mid(Informacao(11), 5, 4)
                                    .Fields!VL_TOTAL.Value = CDbl(Informacao(12))
                                    .Fields!VL_DESCONTO.Value = CDbl(Informacao(14))
                                    .Fields!VL_PRODUTOS.Value = CDbl(Informacao(16))
                                    .Fields!VL_FRETE.Value = CDbl(Informacao(18))
                                    .Fields!VL_SEGURO.Value = CDbl(Informacao(19))
                                    .Fields!VL_OUTRAS.Value = CDbl(Informacao(20))
                                    .Fields!VL_BASE_ICMS.Value = CDbl(Informacao(21))
                                    .Fields!VL_BASE_ICMS_SUBST.Value = CDbl(Informacao(23))
                                    .Fields!Vl_ICMS.Value = CDbl(Informacao(22))
                                    .Fields!Vl_ICMS_SUBST.Value = CDbl(Informacao(24))
                                    .Fields!Vl_IPI.Value = CDbl(Informacao(25))
                                    .Fields!VL_PIS.Value = CDbl(Informacao(26))
                                    .Fields!VL_COFINS.Value = CDbl(Informacao(27))
                                    .Fields!CD_FRETE.Value = Informacao(17)
                                    If CDbl(Informacao(13)) = 9 Then
                                        Nota_Fiscal = 2
                                    Else
                                        Nota_Fiscal = Informacao(13)
                                    End If
                                    ' The outbound note's payment form comes from
                                    ' txt_Forma_Pagamento_Diversos, while inbound notes use
                                    ' txt_FormaPagamento.
                                    .Fields!CD_FORMA_PAGAMENTO.Value = txt_Forma_Pagamento_Diversos.Text
                                    ' The header's wallet comes from txt_Carteira, while the
                                    ' receivable title below takes txt_Carteira_Diversos.
                                    .Fields!CD_CARTEIRA.Value = txt_Carteira.Text
                                    .Fields!DS_OBS.Value = "Dados relativos à importação do SPED - " & Now
                                    .Fields!CD_STATUS.Value = 2

                                    .Fields!CD_FILIAL.Value = Variaveis.Codigo_Filial
                                    .Fields!CD_EMPRESA.Value = Variaveis.Codigo_Empresa
                                    .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                    .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                    .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                    .Update()

                                    ' The outbound key is read back from TBL_NOTAS_FATURAMENTO and
                                    ' becomes CD_LANCAMENTO of this note's items.
                                    Cd_LancamentoNFiscal = Funcoes.Busca_Identity("TBL_NOTAS_FATURAMENTO")

                                    ' An outbound note records the partner's last purchase, the
                                    ' mirror of the update made for third-party inbound notes.
                                    Variaveis.CnBanco.Execute("UPDATE TBL_ENTIDADES SET DT_ULTIMA_COMPRA = '" & Replace(Replace(DT_ULT_VENDA, "/", "."), "'", "''") & "', VL_ULTIMA_COMPRA = '" & Replace(Replace(Informacao(12), ",", "."), "'", "''") & "' WHERE CD_ENTIDADE = " & Cd_Fornecedor_2)

                                End If
                            End With

                            ' The outbound children are read by a second inner loop laid out like
                            ' the inbound one, with its own title and item tables.
                            Informacao = Split(srStreamNew.ReadLine(), "|")
                            ProgressBar.Value = ProgressBar.Value + 1

                            ' Nro_Dcto exists only in this branch and is refilled for every C140
                            ' of the note.
                            Dim Nro_Dcto As String = String.Empty

                            Do Until srStreamNew Is Nothing

                                Select Case Informacao(1)
                                    Case "C140" '-> Informações de faturas

                                        With rsLVencP
                                            Variaveis.st_Status.Text = "Aguarde... Pesquisando Contas à Receber - " & NR_DOC_SAIDA
                                            Application.DoEvents()
                                            If .State = 1 Then .Close()
                                            ' Receivable titles are keyed by note number and
                                            ' client, and NR_DOC_SAIDA is an Integer, so leading
                                            ' zeros drop out of this search just as in the payable
                                            ' search.
                                            Strsql = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (NR_DOCUMENTO = '" & NR_DOC_SAIDA & "' AND CD_CLIENTE =" & Cd_Fornecedor_2 & ")"
                                            .Open(Strsql, , 2, 2)
                                            Strsql = String.Empty

                                            If .RecordCount <= 0 Then
                                                Variaveis.st_Status.Text = "Aguarde... Gravando Contas à Receber - " & NR_DOC_SAIDA
                                                Application.DoEvents()
                                                .AddNew()
                                                .Fields!CD_CLIENTE.Value = Cd_Fornecedor_2
                                                .Fields!NR_DOCUMENTO.Value = NR_DOC_SAIDA
                                                ' Links the receivable to the sales note with the
                                                ' same number and client. When no numeric key comes
                                                ' back, the link is left empty.
                                                Nro_Dcto = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_LANCAMENTO", "TBL_NOTAS_FATURAMENTO", "(NR_DOCUMENTO = '" & NR_DOC_SAIDA & "' AND CD_CLIENTE =" & Cd_Fornecedor_2 & ")", "")
                                                If IsNumeric(Nro_Dcto) Then
                                                    .Fields!CD_NOTA_FATURAMENTO.Value = Nro_Dcto
                                                End If
                                                ' Receivables take payment form and wallet from the
                                                ' Diversos boxes. Those boxes have Validating
                                                ' handlers that look the codes up in
                                                ' TBL_FINANCEIRO_FORMAS_PAGAMENTO and
                                                ' TBL_FINANCEIRO_CARTEIRA when focus leaves them.
                                                .Fields!CD_FORMA_PAGAMENTO.Value = txt_Forma_Pagamento_Diversos.Text
                                                .Fields!CD_CARTEIRA.Value = txt_Carteira_Diversos.Text
                                                .Fields!DS_REFERENTE.Value = "Nro Título : " & Trim(Informacao(5))
                                                .Fields!NR_PARCELAS.Value = Informacao(6)
                                                .Fields!VL_TITULO.Value = CDbl(Informacao(7))
                                                .Fields!X_GEROU_PARCELAS.Value = 1
                                                .Fields!DT_EMISSAO.Value = DT_ULT_VENDA
                                                .Fields!DT_LANCAMENTO.Value = DT_ULT_VENDA
                                                ' X_MOVIMENTA_LIMITE_CREDITO is set to 0 only on
                                                ' receivables; payable titles leave it out.
                                                .Fields!X_MOVIMENTA_LIMITE_CREDITO.Value = 0
                                                .Fields!DS_OBS.Value = "Dados relativos à importação do SPED - " & Now
                                                .Fields!CD_FILIAL.Value = Variaveis.Codigo_Filial
                                                .Fields!CD_EMPRESA.Value = Variaveis.Codigo_Empresa
                                                .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                                .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                                .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                                .Update()

                                                ' The key read back from
                                                ' TBL_FINANCEIRO_TITULOS_ARECEBER is the parent for
                                                ' this note's C141 instalments.
                                                CD_LANCAMENTO_ARECEBER = Funcoes.Busca_Identity("TBL_FINANCEIRO_TITULOS_ARECEBER")
                                            End If
                                        End With

                                    Case "C141" '-> Informações de parcelas da cobrança

                                        With rsLVencR
                                            Variaveis.st_Status.Text = "Aguarde... Pesquisando Parcelas do Contas à Receber - " & Trim(Informacao(2))
                                            Application.DoEvents()
                                            If .State = 1 Then .Close()

                                            ' Nothing is written until this run has created a
                                            ' receivable title for this note, and the instalment
                                            ' goes to that title.
                                            If CD_LANCAMENTO_ARECEBER > 0 Then
                                                Strsql = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE (CD_LANCAMENTO = '" & CD_LANCAMENTO_ARECEBER & "' AND NR_PARCELA ='" & Replace(Trim(Informacao(2)), "'", "''") & "')"
                                                .Open(Strsql, , 2, 2)
                                                Strsql = String.Empty

                                                If .RecordCount <= 0 Then
                                                    Variaveis.st_Status.Text = "Aguarde... Gravando Parcela do Contas à Receber - " & Trim(Informacao(2))
                                                    Application.DoEvents()
                                                    .AddNew()
                                                    .Fields!CD_LANCAMENTO.Value = CD_LANCAMENTO_ARECEBER
                                                    .Fields!NR_PARCELA.Value = Informacao(2)
                                                    If Informacao(3) <> "00000000" Then
                                                        .Fields!DT_VENCIMENTO.Value = Mid(Informacao(3), 1, 2) & "/" & Mid(Informacao(3), 3, 2) & "/" & Mid(Informacao(3), 5, 4)
                                                    Else
                                                        .Fields!DT_VENCIMENTO.Value = DT_ULT_VENDA
                                                    End If
                                                    ' The instalment value is parsed without a guard, as
                                                    ' in payable instalments.
                                                    .Fields!VL_PARCELA.Value = CDbl(Informacao(4))
                                                    .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                                    .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                                    .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                                    .Update()
                                                End If
                                            End If
                                        End With

                                    ' Outbound items are not split by emitter flag; every C170
                                    ' under an outbound note goes to TBL_NOTAS_FATURAMENTO_ITENS.
                                    Case "C170" '-> Itens do documento (NF, CF, NFE, NFCE)
                                        With rsLIT
                                            Variaveis.st_Status.Text = "Aguarde... Pesquisando Itens da Nota-Fiscal - " & Trim(Informacao(2))
                                            Application.DoEvents()
                                            If .State = 1 Then .Close()

                                            ' Outbound items are written only when this run
                                            ' inserted the sales note header.
                                            If Cd_LancamentoNFiscal > 0 Then
                                                ' Outbound items are keyed by CD_LANCAMENTO and the
                                                ' trimmed item number, so each item number is
                                                ' written once per note.
                                                Strsql = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE (CD_LANCAMENTO = '" & Cd_LancamentoNFiscal & "' AND CD_ITEM ='" & Replace(Trim(Informacao(2)), "'", "''") & "')"
                                                .Open(Strsql, , 2, 2)
                                                Strsql = String.Empty

                                                If .RecordCount <= 0 Then
                                                    Variaveis.st_Status.Text = "Aguarde... Gravando Itens da Nota-Fiscal - " & Trim(Informacao(2))
                                                    Application.DoEvents()
                                                    .AddNew()
                                                    Descricao_Material = Replace(Trim(Informacao(4)), "'", "")
                                                    ' The product key is found by the cleaned
                                                    ' description, the same search used for entry and
                                                    ' issued items.
                                                    Cd_Material = Val(Funcoes.Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "DS_MATERIAL = '" & Descricao_Material & "'", ""))

                                                    .Fields!CD_LANCAMENTO.Value = Cd_LancamentoNFiscal
                                                    .Fields!CD_MATERIAL.Value = Cd_Material
                                                    .Fields!DS_SITTRIBUTARIA.Value = Informacao(10)
                                                    .Fields!CD_ITEM.Value = Informacao(2)
                                                    .Fields!DS_MATERIAL.Value = Descricao_Material
                                                    ' Quantity is still parsed without a guard, so a
                                                    ' blank or non-numeric field 5 raises here and ends
                                                    ' the import before the guarded fields below are
                                                    ' reached.
                                                    .Fields!NR_QUANTIDADE.Value = CDbl(Informacao(5))
                                                    .Fields!DS_UNIDADE.Value = Informacao(6)
                                                    ' Here every numeric item field is guarded, and
                                                    ' blank or non-numeric values are stored as 0.
                                                    If IsNumeric(Informacao(7)) And IsNumeric(Informacao(5)) Then
                                                        NotaFiscalItemEntrada = CDbl(Informacao(7)) / CDbl(Informacao(5))
                                                    Else
                                                        ' Empty text makes the IsNumeric test below fail, so
                                                        ' an item without a numeric total or quantity stores
                                                        ' 0 as its unit price.
                                                        NotaFiscalItemEntrada = ""
                                                    End If
                                                    If IsNumeric(NotaFiscalItemEntrada) Then
                                                        .Fields!VL_UNITARIO.Value = CDbl(NotaFiscalItemEntrada)
                                                    Else
                                                        .Fields!VL_UNITARIO.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(7)) Then
                                                        .Fields!VL_TOTAL.Value = CDbl(Informacao(7))
                                                    Else
                                                        .Fields!VL_TOTAL.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(8)) Then
                                                        .Fields!VL_DESCONTO_ITEM.Value = CDbl(Informacao(8))
                                                    Else
                                                        .Fields!VL_DESCONTO_ITEM.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(13)) Then
                                                        .Fields!VL_BASE_ICMS.Value = CDbl(Informacao(13))
                                                    Else
                                                        .Fields!VL_BASE_ICMS.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(14)) Then
                                                        .Fields!AL_ICMS.Value = CDbl(Informacao(14))
                                                    Else
                                                        .Fields!AL_ICMS.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(15)) Then
                                                        .Fields!VL_ICMS.Value = CDbl(Informacao(15))
                                                    Else
                                                        .Fields!VL_ICMS.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(16)) Then
                                                        .Fields!VL_BASE_ICMS_SUBST.Value = CDbl(Informacao(16))
                                                    Else
                                                        .Fields!VL_BASE_ICMS_SUBST.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(17)) Then
                                                        .Fields!AL_ICMS_SUBST.Value = CDbl(Informacao(17))
                                                    Else
                                                        .Fields!AL_ICMS_SUBST.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(18)) Then
                                                        .Fields!VL_ICMS_SUBST.Value = CDbl(Informacao(18))
                                                    Else
                                                        .Fields!VL_ICMS_SUBST.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(22)) Then
                                                        .Fields!VL_BASE_IPI.Value = CDbl(Informacao(22))
                                                    Else
                                                        .Fields!VL_BASE_IPI.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(23)) Then
                                                        .Fields!AL_IPI.Value = CDbl(Informacao(23))
                                                    Else
                                                        .Fields!AL_IPI.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(24)) Then
                                                        .Fields!VL_IPI.Value = CDbl(Informacao(24))
                                                    Else
                                                        .Fields!VL_IPI.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(30)) Then
                                                        .Fields!VL_PIS.Value = CDbl(Informacao(30))
                                                    Else
                                                        .Fields!VL_PIS.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(27)) Then
                                                        .Fields!AL_PIS.Value = CDbl(Informacao(27))
                                                    Else
                                                        .Fields!AL_PIS.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(36)) Then
                                                        .Fields!VL_COFINS.Value = CDbl(Informacao(36))
                                                    Else
                                                        .Fields!VL_COFINS.Value = 0
                                                    End If

                                                    If IsNumeric(Informacao(33)) Then
                                                        .Fields!AL_COFINS.Value = CDbl(Informacao(33))
                                                    Else
                                                        .Fields!AL_COFINS.Value = 0
                                                    End If

                                                    .Fields!DS_CFOP.Value = Mid(Informacao(11), 1, 1) & "." & Mid(Informacao(11), 2, 3)

                                                    ' Outbound items take the exit nature from the form;
                                                    ' inbound and issued-note items take the entry
                                                    ' nature.
                                                    .Fields!CD_CME.Value = txt_Natureza_Saida.Text
                                                    .Fields!DS_CME.Value = lbl_Natureza_Saida.Text
                                                    .Fields!CD_VENDEDOR.Value = 1
                                                    .Fields!DT_ATUALIZACAO.Value = Vl_Tel
                                                    .Fields!CD_USUARIO.Value = Variaveis.Codigo_Usuario
                                                    .Fields!CD_USUARIOAT.Value = Variaveis.Codigo_Usuario
                                                    .Update()
                                                End If
                                            End If
                                        End With
                                    Case "C176"
                                    Case Else
                                        ' The same Like test as in the inbound loop decides which
                                        ' records end the note.
                                        If Not (Informacao(1) Like "C1##" AndAlso Informacao(1) <> "C100") Then
                                            Registro_Pendente = True
                                            Exit Do
                                        End If
                                End Select

                                Informacao = Split(srStreamNew.ReadLine(), "|")
                                ProgressBar.Value = ProgressBar.Value + 1

                            Loop

                        End If

                    ' The 9999 closing record is the normal end of the file.
                    Case "9999"
                        ' This Exit Do leaves the outer loop, since this Select is not inside an
                        ' inner loop, and no line after 9999 is read.
                        Exit Do

                End Select

                ' A pending record was read by an inner loop but not yet handled, so the next pass
                ' dispatches it without reading. In every other case the next line is read here.
                If Registro_Pendente Then
                    Registro_Pendente = False
                Else
                    Informacao = Split(srStreamNew.ReadLine(), "|")
                    ProgressBar.Value = ProgressBar.Value + 1
                End If

            Loop

            ' All partner history calls run in one batch after the file is done. A partner listed
            ' by several 0150 records is recalculated once per listing.
            If Strsql_Att_Entidade <> "" Then
                Variaveis.st_Status.Text = "Atualizando Informações de Compra e Venda da Entidade."
                Application.DoEvents()
                ' The batch goes to the server in one Execute. If one procedure call fails, the
                ' exception reaches the Catch after every note has already been written.
                Variaveis.CnBanco.Execute(Strsql_Att_Entidade)
            End If

            ' Loading_Fim runs before the success message, so the loading indicator is gone while
            ' the message is shown.
            Call Procedures.Loading_Fim()
            MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", vbInformation, My.Application.Info.Title)

            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception

            ' Any exception ends the whole import. Rows already saved stay, because each Update is
            ' written at once and no transaction is opened here, and the history batch does not
            ' run.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

            Call Procedures.Loading_Fim()
        Finally
            ' The Finally closes the reader and each open recordset on success and on failure. The
            ' State = 1 tests skip a recordset that was never opened, such as rsLP in a file
            ' without outbound notes.
            srStreamNew.Close()
            If rsREG.State = 1 Then rsREG.Close()
            If rsIM.State = 1 Then rsIM.Close()
            If rsIT.State = 1 Then rsIT.Close()
            If rsLE.State = 1 Then rsLE.Close()
            If rsLP.State = 1 Then rsLP.Close()
            If rsLIT.State = 1 Then rsLIT.Close()
            If rsLVencP.State = 1 Then rsLVencP.Close()
            If rsLVencR.State = 1 Then rsLVencR.Close()
            If rsCIDADE.State = 1 Then rsCIDADE.Close()
        End Try

    End Sub

#End Region
#End Region

End Class
