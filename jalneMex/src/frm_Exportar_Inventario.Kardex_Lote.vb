' Builds a pipe-delimited text file of lot-level stock movements for one company over a date
' range, for either one branch or all branches of that company. Kardex_Lote first turns the form
' fields into SQL filter text and deletes this user's rows from TMP_KARDEX. It then copies
' movements into that table with fifteen INSERT ... SELECT statements that read fourteen
' SRE_KARDEX sources. After that it reads the table back in three nested levels (material, lot,
' movement) and writes one line per item plus a total line for each lot. All inserts must finish
' before the reading starts, because the reads see only the rows this run has just stored.
Imports ADODB

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

#Region "Rotinas"
    ''' <summary>
    ''' Produces no return value; its results are the file, the message boxes and the TreeView
    ''' lines. txt_DtInicial and txt_DtFinal must hold text that CDate accepts. The filters are
    ''' built before anything touches the database, so a bad date throws into the Catch before the
    ''' DELETE or any insert runs.
    ''' </summary>
    Public Sub Kardex_Lote()
        ' Declared outside the Try so the Catch can reach it. It stays Nothing until CreateText
        ' runs, so an error during the filter or insert phase finds no writer to close.
        Dim objStreamWriter As System.IO.StreamWriter

        Try
            ' Loading_Inicia is paired with a Loading_Fim call on each of the three ways out:
            ' normal end, the no-data exit and the Catch.
            Call Loading_Inicia()

            '============================================================================================= CONTAGEM TEMPO
            Static dt_Tempo_Inicio As Date
            ' Static keeps the variable alive between calls, but it is overwritten here on every
            ' run, so the elapsed time always counts from the start of this call.
            dt_Tempo_Inicio = Now
            ' The Static initializer runs only once. The value is set again before it is read, so
            ' a value left from an earlier run never reaches the elapsed time.
            Static dt_Tempo_Fim As Date = Nothing
            ' Holds end time minus start time; it is read only when the TreeView summary is
            ' written.
            Dim ts_Tempo_Atual As TimeSpan = Nothing
            ' Reused as the buffer for every line sent to the file, from the header block down to
            ' the per-lot totals.
            Dim ds_Linha As System.String = String.Empty
            '============================================================================================= CONTAGEM TEMPO

            Progress_Bar.Minimum = 0
            ' The bar is reset here, but its Maximum is set only once the number of distinct
            ' materials is known, and it then advances one step per material.
            Progress_Bar.Value = 0

            ' ds_Filtro is the WHERE text for the lot-bearing sources and ds_Filtro_Servicos is
            ' the one for the service invoice source; both get the same branch, company, material,
            ' date and active terms.
            Dim ds_Filtro As String = String.Empty
            Dim ds_Filtro_Servicos As String = String.Empty
            ' Reused as the SQL text for every recordset this method opens.
            Dim ds_Filtro_Sql_Conexao As String = String.Empty
            ' Holds branch codes joined by semicolons; the Replace calls below turn it into OR
            ' terms.
            Dim ds_Filiais As String = String.Empty

            ' Running sums for one lot of one material, reset before each lot's movements are
            ' read; nr_Saldo is entries minus exits.
            Dim nr_Entradas As Decimal = 0
            Dim nr_Saidas As Decimal = 0
            Dim nr_Saldo As Decimal = 0
            ' Receives the server date/time text that makes the file name unique per run.
            Dim ds_Datahora As System.String

            ' A blank branch box means all branches of the company. Trim makes a box that holds
            ' only spaces count as blank too.
            If Trim(txt_Filial.Text) = "" Then

                ' A short-lived recordset used only to list the company's branches; it is closed
                ' and released before any insert runs.
                Dim rsDados As New ADODB.Recordset
                With rsDados
                    .ActiveConnection = CnBanco
                    ' 3 is ADO's client-side cursor location. With it, RecordCount reports the
                    ' real row count, and the test below depends on that count.
                    .CursorLocation = 3

                    ' Val reads the leading number of the company box, so "12" gives 12 and text
                    ' without leading digits gives 0. The SQL therefore always receives a numeric
                    ' literal.
                    ds_Filtro_Sql_Conexao = "SELECT CD_FILIAL, DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_EMPRESA = " & Val(txt_Empresa.Text) & ""
                    Call Abrir_RecordSet(rsDados, ds_Filtro_Sql_Conexao)
                    ds_Filtro_Sql_Conexao = String.Empty

                    ' With several branches their codes are joined; with one branch, its code is
                    ' read straight from the current row.
                    If .RecordCount > 1 Then
                        ds_Filiais = ""
                        ' Each pass adds a code and a semicolon, so branches 4 and 9 build "4;9;".
                        While Not .EOF
                            ds_Filiais = ds_Filiais & .Fields("CD_FILIAL").Value & ";"
                            .MoveNext()
                        End While
                        ' Mid drops the trailing semicolon: "4;9;" has length 4, so
                        ' Mid(ds_Filiais, 1, 3) gives "4;9".
                        ds_Filiais = Mid(ds_Filiais, 1, Len(ds_Filiais) - 1)
                    Else
                        ' For example, a lone branch 7 leaves "7". The Replace below then finds no
                        ' semicolon, and the filter becomes (CD_FILIAL = 7) AND (CD_EMPRESA = n).
                        ds_Filiais = .Fields("CD_FILIAL").Value
                    End If

                    ' The recordset is closed once the codes are captured, so the connection has
                    ' no open cursor from it during the inserts.
                    .Close()
                End With

                ' Drops the reference; this recordset is not used again in this method.
                rsDados = Nothing

                'Monta Filtro da Filial.
                ds_Filtro = "(CD_FILIAL = " & Replace(ds_Filiais, ";", " OR CD_FILIAL = ") & ") AND (CD_EMPRESA =  " & Val(txt_Empresa.Text) & ")"
                ' The semicolons become OR terms. For example, "1;2;3" gives (CD_FILIAL = 1 OR
                ' CD_FILIAL = 2 OR CD_FILIAL = 3). The company is added as well, because other
                ' companies may use the same branch codes.
                ds_Filtro_Servicos = "(CD_FILIAL = " & Replace(ds_Filiais, ";", " OR CD_FILIAL = ") & ") AND (CD_EMPRESA =  " & Val(txt_Empresa.Text) & ")"
            Else
                'Monta Filtro da Filial.
                ds_Filtro = " (CD_FILIAL = " & Val(txt_Filial.Text) & ") AND (CD_EMPRESA =  " & Val(txt_Empresa.Text) & ")"
                ' With a branch typed in, Val takes its leading number, so "3" filters on
                ' CD_FILIAL = 3. The company term is added exactly as in the all-branches case.
                ds_Filtro_Servicos = " (CD_FILIAL = " & Val(txt_Filial.Text) & ") AND (CD_EMPRESA =  " & Val(txt_Empresa.Text) & ")"

                ds_Filiais = txt_Filial.Text
            End If

            'Monta Filtro para Selecionar somente Produtos
            ds_Filtro = ds_Filtro & " AND (CD_MATERIAL > 0)"
            ' CD_MATERIAL > 0 goes on both filters, so rows with a zero or negative material code
            ' are never copied into TMP_KARDEX.
            ds_Filtro_Servicos = ds_Filtro_Servicos & " AND (CD_MATERIAL > 0)"

            'Monta Filtro para Selecionar somente Produtos Com Lote
            ds_Filtro = ds_Filtro & " AND (CD_LOTE > 0)"

            'Monta Filtro da Data.
            ds_Filtro = ds_Filtro & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " & _
                                      "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ' Both bounds come from CDate on the text boxes, are written as yyyy-MM-dd, and are
            ' turned back into DATETIME by CONVERT on the server. Neither bound carries a time
            ' part, so BETWEEN compares against midnight of each of the two days.
            ds_Filtro_Servicos = ds_Filtro_Servicos & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " & _
                                                      "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            'Monta Filtro para Selecionar Somente Dados Ativos.
            ds_Filtro = ds_Filtro & " AND (X_ATIVO = 1)"
            ' After this step, a full ds_Filtro for company 1 and branch 3 reads (CD_FILIAL = 3)
            ' AND (CD_EMPRESA = 1) AND (CD_MATERIAL > 0) AND (CD_LOTE > 0) AND (DT_LANCAMENTO
            ' BETWEEN ...) AND (X_ATIVO = 1).
            ds_Filtro_Servicos = ds_Filtro_Servicos & " AND (X_ATIVO = 1)"

            '******************************************************************************************************
            'Notas de Compra - Entradas
            '******************************************************************************************************

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            ' DoEvents lets the status label repaint before the long DELETE that follows. That
            ' DELETE removes only rows carrying this user's CD_USUARIO, so a rerun never counts
            ' its own earlier rows twice and other users' rows stay in place.
            Application.DoEvents()

            'Exclui os Dados Temporários If Exists.
            CnBanco.Execute("DELETE FROM DBO.TMP_KARDEX WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            '= Documento de Compra Avulso
            'TM - Entrada
            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Notas de Compra"
            ' CnBanco.Execute runs each statement synchronously on the UI thread, so the window
            ' cannot repaint during it. Each step therefore sets its status text first and calls
            ' DoEvents to show it.
            Application.DoEvents()

            ' Every insert writes Codigo_Usuario as the literal CD_USUARIO, and that is how the
            ' later SELECTs find this run's rows. DT_KARDEX gets the initial date as yyMMdd text
            ' (two-digit year, month, day, no separators), the same on every row. The source's
            ' NR_ANTERIOR fills NR_SALDO_ANTERIOR. This purchase source copies both NR_ENTRADA and
            ' NR_SAIDA.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,          CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 			        " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR, 	  NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL FROM DBO.SRE_KARDEX_COMPRAS_NOTAFISCAL_ENTRADA WHERE (" & ds_Filtro & ")")


            '******************************************************************************************************
            'Notas Emitidas - Entradas
            '******************************************************************************************************

            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Notas Emitidas - Entradas"
            ' The next insert copies NR_ENTRADA but not NR_SAIDA, so NR_SAIDA takes the table
            ' default. It also copies NR_RECEITA, which the purchase insert does not.
            Application.DoEvents()

            'Notas Emitidas - NFe
            'Tipo Operação - ENTRADAS

            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,     CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_ENTRADA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, NR_RECEITA, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 		   " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR,       NR_ENTRADA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, NR_RECEITA, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL FROM DBO.SRE_KARDEX_NOTAS_EMITIDAS_ENTRADAS WHERE (" & ds_Filtro & ")")

            '******************************************************************************************************
            'Ordem de Produção - Produto Produzido
            '******************************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Ordem de Produção Produto Produzido"
            ' The column list matches the full layout, but the SELECT supplies 0 for CD_CME and
            ' empty strings for DS_DOSAGEM and the four book columns. It also fixes DS_CONVERSAO
            ' to 'N' instead of reading those columns from the source.
            Application.DoEvents()

            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,         CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE,  DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 			   " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, 0,      CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, '',         '',                          '',                   '',               '',                     DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR, 	     NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, 'N',           VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                          "FROM DBO.SRE_KARDEX_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO WHERE (" & ds_Filtro & ")")


            '******************************************************************************************************
            'Fracionamento - Entradas
            '******************************************************************************************************

            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Fracionamento - Entradas"
            Application.DoEvents()

            ' This source fills a reduced column list: no entity or branch address columns and no
            ' NR_SEAPA. Only NR_ENTRADA is copied, with CD_CME forced to 0 and DS_CONVERSAO to
            ' 'N'.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,         CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_CME, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SALDO_ANTERIOR, NR_ENTRADA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE,  DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 			   " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, 0,      CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_CME, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_ANTERIOR, 	  NR_ENTRADA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, 'N',           VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_FRACIONAMENTO_ENTRADA WHERE (" & ds_Filtro & ")")

            '******************************************************************************************************
            'Contagem - Entradas.
            '******************************************************************************************************

            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Contagem Entradas."
            Application.DoEvents()

            ' SRE_KARDEX_CONTAGEM is read twice, here with NR_ENTRADA > 0 and later with NR_SAIDA
            ' > 0. Each copy carries only its own quantity column, so a row positive on both sides
            ' becomes two TMP_KARDEX rows. DS_FILIAL is written into DS_ENTIDADE.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,          CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_CME, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SALDO_ANTERIOR, NR_ENTRADA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE,  DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 		        " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, 0,      CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_FILIAL,   DS_CME, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_ANTERIOR,       NR_ENTRADA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, 'N',           VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_CONTAGEM WHERE (" & ds_Filtro & ") AND (NR_ENTRADA > 0)")

            '******************************************************************************************************
            'Requisição - Entradas
            '******************************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Requisição - Entradas"
            Application.DoEvents()

            ' This insert uses the full column set with both quantity columns and copies CD_CME
            ' from the source. DS_CONVERSAO is fixed to 'N'.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,         CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE,  DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 			   " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR, 	     NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, 'N',           VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_REQUISICAO_ENTRADAS WHERE (" & ds_Filtro & ")")

            '******************************************************************************************************
            'Notas de Faturamento
            '******************************************************************************************************


            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Notas de Faturamento"
            Application.DoEvents()

            ' Unlike the production, requisition and fractioning inserts, this insert copies
            ' DS_CONVERSAO and NR_RECEITA from the source rather than writing constants.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,         CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, NR_RECEITA, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 			   " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR, 	     NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, NR_RECEITA, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_NOTAS_FATURAMENTO WHERE (" & ds_Filtro & ")")

            '******************************************************************************************************
            'Notas Emitidas - Saidas 
            '******************************************************************************************************

            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Notas Emitidas - Saidas"
            Application.DoEvents()

            ' This insert copies only NR_SAIDA, so NR_ENTRADA takes the table default.
            ' DS_CONVERSAO and NR_RECEITA come from the source.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,     CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, NR_RECEITA, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 		   " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR,       NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, NR_RECEITA, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_NOTAS_EMITIDAS_SAIDAS WHERE (" & ds_Filtro & ")")

            '******************************************************************************************************
            'Ordem De Produção - Consumo.
            '******************************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Ordem de Produção Consumo"
            Application.DoEvents()

            ' This insert has the same shape as the produced-product insert: CD_CME is 0, the five
            ' book and dosage descriptions are empty strings and DS_CONVERSAO is 'N'.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,         CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE,  DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 			   " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, 0,      CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, '',         '',                          '',                   '',               '',                     DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR, 	     NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, 'N',           VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_ORDEM_PRODUCAO_CONSUMO WHERE (" & ds_Filtro & ")")

            '******************************************************************************************************
            'Requisição - Saída.
            '******************************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Requisição - Saída"
            Application.DoEvents()

            ' This reads the plain requisition source with both quantity columns, as the
            ' requisition-entries insert does, but from a different source table.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,         CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE,  DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 			   " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR, 	     NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, 'N',           VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_REQUISICAO WHERE (" & ds_Filtro & ")")

            '******************************************************************************************************
            'PDV - VENDAS
            '******************************************************************************************************

            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Vendas PDV."
            Application.DoEvents()

            ' Point-of-sale rows copy only NR_SAIDA and no NR_RECEITA; DS_CONVERSAO is fixed to
            ' 'N'.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,        CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE,  DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 		     " & Codigo_Usuario & " ,  CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR,       NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, 'N',           VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_PDV WHERE (" & ds_Filtro & ")")


            '******************************************************************************************************
            'Fracionamento - Saídas.
            '******************************************************************************************************

            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Fracionamento - Saídas."
            Application.DoEvents()

            ' This insert mirrors the fractioning-entries insert, with the same reduced column
            ' list, but copies NR_SAIDA instead of NR_ENTRADA.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,        CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_CME, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SALDO_ANTERIOR, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE,  DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 		     " & Codigo_Usuario & " ,  CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, 0,      CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_CME, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_ANTERIOR,       NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, 'N',           VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_FRACIONAMENTO_SAIDA WHERE (" & ds_Filtro & ")")


            '******************************************************************************************************
            'Contagem - Saidas.
            '******************************************************************************************************

            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Contagem Saídas."
            Application.DoEvents()

            ' This is the second pass over the count source, limited to NR_SAIDA > 0. As in the
            ' entries pass, DS_FILIAL is written into DS_ENTIDADE.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,           CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_CME, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SALDO_ANTERIOR, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE,  DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 		        " & Codigo_Usuario & " ,  CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, 0,      CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_FILIAL,   DS_CME, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_ANTERIOR,       NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, 'N',           VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_CONTAGEM WHERE (" & ds_Filtro & ") AND (NR_SAIDA > 0)")

            '******************************************************************************************************
            'Ordem Serviço - Matéria Prima
            '******************************************************************************************************

            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Ordem Serviço Matéria Prima"
            Application.DoEvents()

            ' This insert uses the full column set with both quantity columns; CD_CME comes from
            ' the source and DS_CONVERSAO is 'N'.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,         CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE,  DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 			   " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR, 	     NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE, DS_LOTE, 'N',           VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_ORDEM_SERVICO_MATERIA_PRIMA WHERE (" & ds_Filtro & ")")

            '******************************************************************************************************
            'Notas de Faturamento Serviços
            '******************************************************************************************************


            frm_Principal.st_Status.Text = "Aguarde... Calculando Estoque - Notas de Faturamento Serviços"
            ' This is the last insert. Once it finishes, TMP_KARDEX holds every row this run will
            ' read.
            Application.DoEvents()

            ' This insert names no CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_LOTE or DS_LOTE, so those
            ' columns take the table defaults. The material and lot reads skip rows without a
            ' positive CD_LOTE, so these rows stay out of the file. It reads with ds_Filtro_Servicos, which never
            ' received the CD_LOTE condition.
            CnBanco.Execute("INSERT INTO dbo.TMP_KARDEX(CD_USUARIO,         CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO,      DT_KARDEX,                                           NR_DOCUMENTO, NR_SEAPA, NR_SALDO_ANTERIOR, NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, NR_RECEITA, DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL) " & _
                          "SELECT 			   " & Codigo_Usuario & " , CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CME, CD_GRUPO, CD_SUBGRUPO, DS_GRUPO, DS_SUBGRUPO, CD_MATERIAL, CD_IDENTIFICACAO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, CD_CONTADOR, DS_ORIGEM, DS_EMPRESA, DS_FILIAL, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CME, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, NR_CEP_FILIAL, NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_DOSAGEM, DS_INGREDIENTE_ATIVO_LIVROS, DS_FORMULACAO_LIVROS, DS_CLASSE_LIVROS, DS_CONCENTRACAO_LIVROS, DS_MATERIAL, DS_MATERIAL_NF, DS_MATERIAL_ITEM, DS_UNIDADE, DT_LANCAMENTO, DT_CADASTRO, '" & Format(CDate(txt_DtInicial.Text), "yyMMdd") & "', NR_DOCUMENTO, NR_SEAPA, NR_ANTERIOR, 	     NR_ENTRADA, NR_SAIDA, VL_UNITARIO, VL_CUSTO_OPERACAO, VL_CUSTO_MEDIO, NR_RECEITA, DS_CONVERSAO, VL_CUSTO_FINAL_MEDIO, VL_CUSTO_FINAL " & _
                                  "FROM DBO.SRE_KARDEX_NOTAS_FATURAMENTO_SERVICOS WHERE (" & ds_Filtro_Servicos & ")")

            ' The argument 1 is passed through unchanged; the returned text is used only as part
            ' of the file name.
            ds_Datahora = Busca_DataHora_Servidor(1)
            ' Slashes cannot appear in a Windows file name, so each "/" in the returned text
            ' becomes "_".
            ds_Datahora = Replace(ds_Datahora, "/", "_")
            ' The name is the default path, the fixed prefix, Dt_Inicial, "--", Dt_Final, "___",
            ' the server timestamp and ".txt". Ds_Nome_Arquivo is shared with the no-data exit and
            ' the TreeView summary.
            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Movimento_Kardex_Lotes_" & Dt_Inicial & "--" & Dt_Final & "___" & ds_Datahora & ".txt"

            ' Any file already holding this exact name is removed before a new one is created.
            If System.IO.File.Exists(Ds_Nome_Arquivo) = True Then
                System.IO.File.Delete(Ds_Nome_Arquivo)
            End If

            ' CreateText writes UTF-8 and is the only writer. It stays open through the whole loop
            ' and is closed at 416, at the no-data exit or in the Catch.
            objStreamWriter = System.IO.File.CreateText(Ds_Nome_Arquivo)

            ' Three recordsets are prepared once and reused: the material list, the lots of the
            ' current material, and the movements of the current lot. ADO raises an error if Open
            ' is called on a recordset that is already open, so each inner recordset is closed
            ' before the next iteration opens it again.
            Dim rsDadosMaterial As New ADODB.Recordset
            With rsDadosMaterial
                .ActiveConnection = CnBanco
                .CursorLocation = 3
            End With

            Dim rsDadosLote As New ADODB.Recordset
            With rsDadosLote
                .ActiveConnection = CnBanco
                .CursorLocation = 3
            End With

            Dim rsDadosKardex As New ADODB.Recordset
            With rsDadosKardex
                .ActiveConnection = CnBanco
                .CursorLocation = 3
            End With

            With rsDadosMaterial
                ' MAX(DS_MATERIAL) picks one description when rows for the same material disagree,
                ' and ORDER BY sets the material order in the file. CD_LOTE > 0 keeps out the
                ' service rows, whose lot columns were left to the table default.
                ds_Filtro_Sql_Conexao = " SELECT CD_MATERIAL, MAX(DS_MATERIAL) DESC_MATERIAL FROM TMP_KARDEX WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_LOTE > 0 GROUP BY CD_MATERIAL ORDER BY CD_MATERIAL"
                ' CursorType 2 with LockType 1 asks for a read-only cursor. With the client-side
                ' location set above, ADO serves the rows as a static snapshot, so RecordCount
                ' below is exact.
                .Open(ds_Filtro_Sql_Conexao, , 2, 1)

                ' The file keeps its header only when at least one lot-bearing material exists;
                ' otherwise the Else branch undoes the file.
                If .RecordCount > 0 Then
                    ' One progress step per material, matched by the increment at the end of the
                    ' material loop.
                    Progress_Bar.Maximum = .RecordCount

                    ' The header block documents the record types used below. Its four lines are
                    ' joined with NewLine and written with one WriteLine, so the block ends with a
                    ' single line break.
                    ds_Linha = "|0|1|CODIGO_MATERIAL|DESCRICAO_MATERIAL|"
                    ds_Linha = ds_Linha & ControlChars.NewLine & "|0|2|CODIGO_LOTE|DESCRICAO_LOTE|"
                    ds_Linha = ds_Linha & ControlChars.NewLine & "|0|3|CD_EMPRESA|CD_FILIAL|DS_ORIGEM|CD_CME|NR_DOCUMENTO|DATA_LANCAMENTO|DS_CONVERSAO|VL_UNITARIO|CD_ENTIDADE|DS_ENTIDADE|NR_ENTRADA|NR_SAIDA"
                    ds_Linha = ds_Linha & ControlChars.NewLine & "|0|4|CD_MATERIAL|CD_LOTE|NR_ENTRADAS_NR_SAIDAS|NR_FINAL ENTRADAS - SAIDAS|"

                    objStreamWriter.WriteLine(ds_Linha)
                Else
                    ' In the no-data exit, the recordset and the writer are closed and the file is
                    ' deleted, so no file containing only a header is left behind.
                    .Close()
                    objStreamWriter.Close()
                    System.IO.File.Delete(Ds_Nome_Arquivo)

                    ' Loading_Fim runs before the message box so the loading display is gone while
                    ' the user reads it. Exit Sub skips the timing and TreeView summary.
                    Call Loading_Fim()
                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")
                    Exit Sub
                End If

                ' Returns to the first row; the set is known to be non-empty here because the Else
                ' branch has already exited.
                .MoveFirst()

                While Not .EOF

                    ' Writes one type-1 line per material, for example "|1|150|<description>|".
                    ds_Linha = "|1|" & .Fields("CD_MATERIAL").Value & "|" & .Fields("DESC_MATERIAL").Value & "|"
                    objStreamWriter.WriteLine(ds_Linha)

                    With rsDadosLote
                        ' Reads the lots of the current material. The material code is read
                        ' through rsDadosMaterial by name because this block is inside With
                        ' rsDadosLote.
                        ds_Filtro_Sql_Conexao = " SELECT CD_LOTE, MAX(DS_LOTE) DESC_LOTE FROM TMP_KARDEX WHERE CD_MATERIAL = " & rsDadosMaterial.Fields("CD_MATERIAL").Value & " AND CD_USUARIO = " & Codigo_Usuario & " AND CD_LOTE > 0 GROUP BY CD_LOTE ORDER BY CD_LOTE "
                        .Open(ds_Filtro_Sql_Conexao, , 2, 1)
                        ' Every material in the outer list came from this user's rows with CD_LOTE
                        ' > 0, so this lot query returns at least one row for it.
                        .MoveFirst()

                        While Not .EOF
                            ' Writes one type-2 line per lot, for example "|2|12|<lot
                            ' description>|".
                            ds_Linha = "|2|" & .Fields("CD_LOTE").Value & "|" & .Fields("DESC_LOTE").Value & "|"
                            objStreamWriter.WriteLine(ds_Linha)

                            ' The sums restart for each lot, so each total line covers exactly one
                            ' lot of one material.
                            nr_Entradas = 0
                            nr_Saidas = 0
                            nr_Saldo = 0

                            With rsDadosKardex
                                ' Reads every movement of this user, material and lot. The lot
                                ' code comes from the positive-only list, so no CD_LOTE > 0 term
                                ' is needed. Rows with equal NR_DOCUMENTO come back in no fixed
                                ' order.
                                ds_Filtro_Sql_Conexao = " SELECT CD_EMPRESA, CD_FILIAL, DS_ORIGEM, CD_CME, NR_DOCUMENTO, DT_LANCAMENTO, DS_CONVERSAO, VL_UNITARIO, CD_ENTIDADE, DS_ENTIDADE, " & _
                                                        " NR_ENTRADA, NR_SAIDA FROM TMP_KARDEX WHERE CD_USUARIO = " & Codigo_Usuario & "AND CD_MATERIAL = " & rsDadosMaterial.Fields("CD_MATERIAL").Value & _
                                                        " AND CD_LOTE = " & rsDadosLote.Fields("CD_LOTE").Value & " ORDER BY NR_DOCUMENTO "
                                .Open(ds_Filtro_Sql_Conexao, , 2, 1)

                                ' This lot was found among this user's rows for this material, so
                                ' the movement query returns at least one row.
                                .MoveFirst()

                                While Not .EOF
                                    ' Each type-3 line lists the fields in the order of the
                                    ' header's third line, each followed by "|". Values are turned
                                    ' into text by string concatenation, so dates and decimals
                                    ' follow the machine's regional settings.
                                    ds_Linha = "|3|"
                                    ds_Linha = ds_Linha & .Fields("CD_EMPRESA").Value
                                    ds_Linha = ds_Linha & "|"
                                    ds_Linha = ds_Linha & .Fields("CD_FILIAL").Value
                                    ds_Linha = ds_Linha & "|"
                                    ds_Linha = ds_Linha & .Fields("DS_ORIGEM").Value
                                    ds_Linha = ds_Linha & "|"
                                    ds_Linha = ds_Linha & .Fields("CD_CME").Value
                                    ds_Linha = ds_Linha & "|"
                                    ds_Linha = ds_Linha & .Fields("NR_DOCUMENTO").Value
                                    ds_Linha = ds_Linha & "|"
                                    ds_Linha = ds_Linha & .Fields("DT_LANCAMENTO").Value
                                    ds_Linha = ds_Linha & "|"
                                    ds_Linha = ds_Linha & .Fields("DS_CONVERSAO").Value
                                    ds_Linha = ds_Linha & "|"
                                    ds_Linha = ds_Linha & .Fields("VL_UNITARIO").Value
                                    ds_Linha = ds_Linha & "|"
                                    ' The entity code and name go in one statement, with the
                                    ' separator written between them.
                                    ds_Linha = ds_Linha & .Fields("CD_ENTIDADE").Value & "|" & .Fields("DS_ENTIDADE").Value
                                    ds_Linha = ds_Linha & "|"
                                    ds_Linha = ds_Linha & .Fields("NR_ENTRADA").Value
                                    ds_Linha = ds_Linha & "|"
                                    ds_Linha = ds_Linha & .Fields("NR_SAIDA").Value
                                    ds_Linha = ds_Linha & "|"

                                    ' Writes one line per movement, before its quantities are
                                    ' added to the lot sums.
                                    objStreamWriter.WriteLine(ds_Linha)

                                    ' The sums add up the raw field values. For example, rows (10,
                                    ' 0), (0, 4) and (5, 0) give nr_Entradas 15 and nr_Saidas 4.
                                    nr_Entradas = nr_Entradas + .Fields("NR_ENTRADA").Value
                                    nr_Saidas = nr_Saidas + .Fields("NR_SAIDA").Value

                                    .MoveNext()
                                End While
                                ' With the example above, nr_Saldo is 15 − 4 = 11.
                                nr_Saldo = nr_Entradas - nr_Saidas

                                ' Writes the lot's type-9 total line, for example
                                ' "|9|150|12|15|4|11|" for material 150 and lot 12.
                                ds_Linha = "|9|" & rsDadosMaterial.Fields("CD_MATERIAL").Value & "|" & rsDadosLote.Fields("CD_LOTE").Value & "|" & nr_Entradas & "|" & nr_Saidas & "|" & nr_Saldo & "|"
                                objStreamWriter.WriteLine(ds_Linha)

                                ' Closes the movement recordset so the next lot can open it again.
                                .Close()
                            End With

                            ' Moves to the next lot of the same material.
                            .MoveNext()
                        End While

                        ' Closes the lot recordset so the next material can open it again.
                        .Close()
                    End With

                    ' Moves the outer material loop forward; the progress bar moves after the
                    ' material's lots are all written.
                    .MoveNext()

                    ' After the last material, Value equals the Maximum set from RecordCount.
                    Progress_Bar.Value += 1
                End While

                ' This is the last use of the material recordset.
                .Close()
            End With

            '============================================================================================= CONTAGEM TEMPO
            dt_Tempo_Fim = Now
            ' Subtract gives the span from this run's start to the moment the file finished.
            ts_Tempo_Atual = dt_Tempo_Fim.Subtract(dt_Tempo_Inicio)
            '============================================================================================= CONTAGEM TEMPO

            Call Loading_Fim()
            ' The writer is still open while this message is shown. StreamWriter buffers its
            ' output, so the file on disk may not be complete until the Close below.
            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            ' Five nodes are appended without clearing the TreeView, so repeated runs stack their
            ' summaries, each ending with an empty spacer node.
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_Nome_Arquivo & "")
            ' The format gives six decimals, so 12.5 seconds prints as "12.500000", using the
            ' current culture's decimal separator.
            TreeView.Nodes.Add("Tempo decorrido: " & ts_Tempo_Atual.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' Close flushes the buffered lines and releases the file.
            objStreamWriter.Close()

        Catch ex As Exception
            ' An error after CreateText leaves the partly written file on disk; the writer is
            ' closed here so the file handle is released.
            If objStreamWriter IsNot Nothing Then objStreamWriter.Close()
            Call Loading_Fim()
            ' Trata_Erros receives the message, this method's name read through reflection, and
            ' the form's name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub
#End Region

End Class
