' Builds a semicolon-delimited text export of incoming fiscal notes for the company, branch and
' date range typed on the form. It reads ADO recordsets from database views over the shared
' connection CnBanco and writes one text line per row, each starting with a record-type letter.
' After the inputs pass validation, it can write supplier lines (A) and product lines (B), then a
' C header per entry note followed by that note's D lines and its optional F, G and O lines. A
' second pass does the same for issued entry notes and adds E lines. Per-company flags in the
' export configuration table decide which optional record types are written, while the progress
' bar, status label and TreeView summary are updated on the UI thread.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO

Partial Public Class frm_Exportar_Contabilidade
    Private Sub Gerar_Arquivo_Entradas()
        ' Used both to name the output file and, at the end, in the TreeView summary line that
        ' shows the generated path.
        Dim st_CD_TIPO_ARQUIVO As String = "Entradas"

        ' Full output path: the folder from txt_Caminho_Arquivo plus "Entradas.txt". For example,
        ' a folder "C:\Export" gives "C:\Export\Entradas.txt". A trailing backslash typed in the
        ' folder box would give a doubled separator.
        Dim st_DiretorioImportacao As String = txt_Caminho_Arquivo.Text + "\" + st_CD_TIPO_ARQUIVO + ".txt"

        ' The folder is created before any field is validated, so it is created even when
        ' validation later stops the export. CreateDirectory also builds any missing parent
        ' folders.
        If System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) = False Then : System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        'Testa se campo Data Inicial é uma Data
        If IsDate(txt_DtInicial.Text) = False Then
            ' Each failed check only flags its control through Procedures.Provider_Erro and
            ' carries on, so all invalid fields are marked in one pass. The decision to stop is
            ' made once, by the ErrorProvider check after all the tests.
            Call Procedures.Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        'Testa se campo Data Final é uma Data
        If IsDate(txt_DtFinal.Text) = False Then
            Call Procedures.Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If

        'Testas se o campo Empresa está preenchido
        If IsNumeric(txt_Empresa.Text) = False Then
            Call Procedures.Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        'Testas se o campo Filial está preenchido
        If IsNumeric(txt_Filial.Text) = False Then
            Call Procedures.Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        'Testa se Data Final é maior ou igual a Data Inicial
        If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then
            ' This comparison runs only when both texts parse as dates, so CDate cannot fail here.
            ' An inverted range is flagged on the initial-date box, not the final one. Equal dates
            ' pass, which allows a one-day export.
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                Call Procedures.Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
            End If
        End If

        ' If any control still carries an error, the user is warned, focus moves to a flagged
        ' control and the method returns before the file is opened. An earlier Entradas.txt is
        ' therefore left untouched when validation fails.
        If Funcoes.Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Call Procedures.Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        Else

            ' Opening with append set to False truncates any existing file of the same name, so
            ' every run rewrites the whole export. Encoding.Default writes text in the system's
            ' default code page. The constructor runs before the Try, so a failure to open the
            ' file is not handled by the Catch below.
            Dim strWriter As StreamWriter = New StreamWriter(st_DiretorioImportacao, False, System.Text.Encoding.Default)

            Try
                ' With "As New" on a multi-variable Dim, each name gets its own Recordset
                ' instance. rsMestre is reused in turn for suppliers, products and entry notes.
                ' rsRegD_NF, rsRegF_NF, rsRegO and the others are reopened once per note for that
                ' note's detail lines.
                Dim rsMestre, rsRegD_NF, rsRegF_NF, rsRegG, rsRegE_NF, rsMestre_ENTRADA_FISCAL, rsRegO As New ADODB.Recordset

                Dim st_SQL As String = ""
                Dim st_Where As String = ""
                Dim st_Where_Outras As String = ""
                Dim CPFCNPJ_FORNECEDOR As String = ""
                Dim CPFCNPJ_FILIAL As String = ""
                Dim st_VL_TELEFONE As String = ""
                Dim st_ExtensaoContabil As String = ""
                ' These holders are declared as String but are given and compared with numbers.
                ' Under VB's implicit conversions a numeric assignment stores its text form, and a
                ' comparison with 0 converts the text back to a number. Their starting value is
                ' therefore the text "0".
                Dim st_VL_IPI_DESPESAS_NF As String = 0
                Dim st_VL_DESP_IPI_ENTRADA_NF As String = 0
                Dim st_Vl_BaseICMS_OutrosIsentos As String = 0
                Dim st_Vl_Excedente_BaseICMS As String = 0
                Dim st_Vl_BaseICMS_OutrosIsentos_F As String = 0
                Dim st_Vl_Excedente_BaseICMS_F_Outras As String = 0
                Dim st_Vl_BaseICMS_OutrosIsentos_F_IMPOSTO_RETIDO As String = 0
                Dim st_Vl_Despesas_RegC As String = 0
                Dim st_DS_Observacao_RegC As String = ""

                Dim ts As TimeSpan
                ' Static keeps this value between calls on the same form. It is set to Now at the
                ' start of every call, so the elapsed time shown counts from the start of this
                ' run.
                Static dt_Inicio As DateTime = Now
                Static dt_Fim As DateTime
                dt_Inicio = Now

                ' A client-side cursor is used for every recordset because the code relies on
                ' RecordCount for its empty checks and for the progress-bar maximum. ADO gives an
                ' exact RecordCount with client cursors. Client cursors are static, whatever
                ' cursor type is later requested in Open.
                rsMestre.ActiveConnection = CnBanco : rsMestre.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rsRegD_NF.ActiveConnection = CnBanco : rsRegD_NF.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rsRegE_NF.ActiveConnection = CnBanco : rsRegE_NF.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rsRegF_NF.ActiveConnection = CnBanco : rsRegF_NF.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rsRegG.ActiveConnection = CnBanco : rsRegG.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rsRegO.ActiveConnection = CnBanco : rsRegO.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rsMestre_ENTRADA_FISCAL.ActiveConnection = CnBanco : rsMestre_ENTRADA_FISCAL.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                With rsMestre
                    ' Supplier rows whose NR_CPFCNPJ equals this exact literal text are left out
                    ' of the A records. Rows with NULL in that column also fail this comparison in
                    ' SQL, so they are excluded too.
                    st_Where = "(NR_CPFCNPJ <> '000.000.000-00')"
                    st_SQL = "SELECT CD_ENTIDADE, DS_ENTIDADE, DS_BAIRRO, NR_SEQUENCIAL, NR_CEP, NR_NUMERO, DS_HOME_PAGE, DS_EMAIL, NR_DDD, NR_TELEFONE, NR_FAX, NR_CELULAR, NR_CPFCNPJ, NR_IE, NR_IE_PRODUTOR_RURAL, DS_UF, DS_CIDADE, CD_CIDADE, CD_ATIVIDADE_FEDERAL, DS_ENDERECO, NR_CAIXAPOSTAL, DS_COMPLEMENTO, DS_OBS, X_PRODUTOR_RURAL FROM " & _
                             " DBO.SEL_ENTIDADES WHERE (" + st_Where + ")" & _
                             "ORDER BY CD_ENTIDADE ASC"

                    ' No connection argument is passed, so Open uses the ActiveConnection set
                    ' above. The read-only lock fits here because rows are only read and written
                    ' out to the file.
                    .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    st_SQL = String.Empty

                    ' An empty supplier query ends the whole export, not just the A records: the
                    ' writer is closed (leaving an empty, truncated file) and nothing else runs.
                    ' This exit happens before Procedures.Loading_Inicia, so no Loading_Fim call
                    ' is needed to balance it.
                    If .RecordCount = 0 Then
                        MsgBox("Nenhum Fornecedor Encontrado. Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        strWriter.Close() : Exit Sub
                    Else
                        ' Starts the loading indicator that is ended by Procedures.Loading_Fim,
                        ' both on normal completion and in the Catch.
                        Call Procedures.Loading_Inicia()

                        ' The A flag is read from the export configuration row for the typed
                        ' company code. When the flag is off, the supplier query above still had
                        ' to return rows for the export to continue, but no A lines are written.
                        If CBool(Funcoes.Busca_Campo_Tabela(Me.Name, "X_REGISTRO_A", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                            If .RecordCount > 0 Then
                                ProgressBar.Value = 0
                                ProgressBar.Visible = True
                                ProgressBar.Maximum = .RecordCount

                                ' One A line per supplier, in CD_ENTIDADE order. DoEvents lets the
                                ' form repaint the status label and progress bar, because this
                                ' loop runs on the UI thread.
                                Do Until .EOF
                                    st_Status.Text = "Aguarde... Gerando Fornecedores."
                                    Application.DoEvents()

                                    ' Removes ".", "-" and "/" so only the digits of the CPF/CNPJ
                                    ' remain. For example, "11.222.333/0001-44" becomes
                                    ' "11222333000144", 14 characters long, and "123.456.789-01"
                                    ' becomes "12345678901", 11 characters long.
                                    CPFCNPJ_FORNECEDOR = Replace(.Fields("NR_CPFCNPJ").Value, ".", "")
                                    CPFCNPJ_FORNECEDOR = Replace(CPFCNPJ_FORNECEDOR, "-", "")
                                    CPFCNPJ_FORNECEDOR = Replace(CPFCNPJ_FORNECEDOR, "/", "")

                                    ' Cleared for every supplier so a NULL phone writes an empty
                                    ' field instead of the previous supplier's number. A phone
                                    ' such as "3333-4444" loses its dash and is cut to its first 8
                                    ' characters, giving "33334444".
                                    st_VL_TELEFONE = String.Empty
                                    If IsDBNull(.Fields("NR_TELEFONE").Value) = False Then
                                        st_VL_TELEFONE = Mid(Replace(.Fields("NR_TELEFONE").Value, "-", ""), 1, 8)
                                    End If

                                    ' The A line layout is: letter, name (cut to 50), type,
                                    ' document digits, a blank field, address (40), number,
                                    ' complement (20), district (15), state (2), city (50), postal
                                    ' code, area code, phone, rural flag, two state registrations,
                                    ' e-mail (100), home page (100) and sequence number. Every
                                    ' field, including the last, is followed by ";".
                                    strWriter.Write("A") 'Intervalo entre 1 a 1
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(Strings.Left(.Fields("DS_ENTIDADE").Value, 50)) 'RegA_DS_ENTIDADE
                                    strWriter.Write(";") 'Delimitador
                                    ' Entity type comes from the digit count left after stripping:
                                    ' exactly 14 digits gives "2", and any other length (for
                                    ' example, 11 for a CPF) gives "1".
                                    strWriter.Write(IIf(Len(CPFCNPJ_FORNECEDOR) = 14, "2", "1")) 'RegA_DS_TP_ENTIDADE
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(CPFCNPJ_FORNECEDOR) 'RegA_DS_CPFCNPJ
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(" ") 'RegA_DS_RG
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(Strings.Left(.Fields("DS_ENDERECO").Value, 40)) 'RegA_DS_ENDERECO
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(.Fields("NR_NUMERO").Value) 'RegA_NR_NUMERO
                                    strWriter.Write(";") 'Delimitador
                                    ' Optional text fields are tested for DBNull, so a missing
                                    ' value leaves an empty field between the delimiters and the
                                    ' column positions stay the same.
                                    If IsDBNull(.Fields("DS_COMPLEMENTO").Value) = False Then
                                        strWriter.Write(Strings.Left(.Fields("DS_COMPLEMENTO").Value, 20)) 'RegA_DS_COMPLEMENTO
                                    End If
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(Strings.Left(.Fields("DS_BAIRRO").Value, 15)) 'RegA_DS_BAIRRO
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(Strings.Left(.Fields("DS_UF").Value, 2)) 'RegA_DS_UF
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(Strings.Left(.Fields("DS_CIDADE").Value, 50)) 'RegA_DS_CIDADE
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(.Fields("NR_CEP").Value) 'RegA_NR_CEP
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(.Fields("NR_DDD").Value) 'RegA_NR_DDD
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(st_VL_TELEFONE) 'RegA_NR_TELEFONE
                                    strWriter.Write(";") 'Delimitador
                                    ' "S" only when the rural-producer flag is True; False gives
                                    ' "N".
                                    strWriter.Write(IIf(.Fields("X_PRODUTOR_RURAL").Value = True, "S", "N")) 'RegA_CONTRIBUINTE_IPI
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(.Fields("NR_IE_PRODUTOR_RURAL").Value) 'RegA_IE_PRODUTOR_RURAL
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.Write(.Fields("NR_IE").Value) 'RegA_IE_ENTIDADE
                                    strWriter.Write(";") 'Delimitador
                                    If IsDBNull(.Fields("DS_EMAIL").Value) = False Then
                                        strWriter.Write(Strings.Left(.Fields("DS_EMAIL").Value, 100)) 'RegA_DS_EMAIL
                                    End If
                                    strWriter.Write(";") 'Delimitador
                                    If IsDBNull(.Fields("DS_HOME_PAGE").Value) = False Then
                                        strWriter.Write(Strings.Left(.Fields("DS_HOME_PAGE").Value, 100)) 'RegA_DS_HOMEPAGE
                                    End If
                                    strWriter.Write(";") 'Delimitador
                                    ' The line is closed with a final ";" after the sequence
                                    ' number, then a line break.
                                    strWriter.Write(.Fields("NR_SEQUENCIAL").Value) 'Nr_Seq_Atualização
                                    strWriter.Write(";") 'Delimitador
                                    strWriter.WriteLine()

                                    ' One progress step per supplier. The maximum was set to
                                    ' RecordCount, so the bar reaches full at the last row.
                                    ProgressBar.Value = ProgressBar.Value + 1

                                    .MoveNext()
                                Loop
                            End If
                        End If
                    End If
                End With

                ' Product lines (B) are written only when the company's X_REGISTRO_B flag is set.
                ' They are not tied to the notes and cover every material the view returns.
                If CBool(Funcoes.Busca_Campo_Tabela(Me.Name, "X_REGISTRO_B", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                    With rsMestre
                        If .State = 1 Then : .Close()
                        End If

                        ' rsMestre is closed and reopened on the materials view, so the supplier
                        ' rows are no longer available after this point.
                        st_SQL = "SELECT CD_MATERIAL, DS_MATERIAL, CD_NCM, DS_ABREVIATURA, CD_GRUPO_MIVORIO_TRIBUTARIO FROM DBO.SEL_MATERIAIS ORDER BY CD_MATERIAL"
                        .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                        If .RecordCount > 0 Then
                            ProgressBar.Visible = True
                            ProgressBar.Value = 0
                            ProgressBar.Maximum = .RecordCount

                            st_Status.Text = "Aguarde... Gerando Registro B - Cadastro de Produtos."
                            Application.DoEvents()

                            Do Until .EOF
                                strWriter.Write("B") 'Intervalo entre 1 a 1
                                strWriter.Write(";") 'Delimitador
                                strWriter.Write(txt_Empresa.Text) 'RegB_CD_EMPRESA
                                strWriter.Write(";") 'Delimitador
                                strWriter.Write(.Fields("CD_MATERIAL").Value) 'RegB_CD_PRODUTO
                                strWriter.Write(";") 'Delimitador

                                ' The tax group code is written only when it is numeric. A NULL or
                                ' non-numeric value leaves the field empty.
                                If IsNumeric(.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value) Then
                                    strWriter.Write(.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value)
                                Else
                                    strWriter.Write("")
                                End If

                                strWriter.Write(";") 'Delimitador
                                strWriter.Write(.Fields("DS_MATERIAL").Value) 'RegB_DS_MATERIAL
                                strWriter.Write(";") 'Delimitador

                                ' An 8-digit NCM code is split as 4.2.2, for example "12345678"
                                ' becomes "1234.56.78". A NULL NCM writes the fixed value
                                ' "9999.99.99". Shorter codes give shorter pieces, because Mid
                                ' returns only the characters that exist.
                                If IsDBNull(.Fields("CD_NCM").Value) = False Then
                                    strWriter.Write(Mid(.Fields("CD_NCM").Value, 1, 4) + "." + Mid(.Fields("CD_NCM").Value, 5, 2) + "." + Mid(.Fields("CD_NCM").Value, 7, 2)) 'RegB_CD_NCM
                                Else
                                    strWriter.Write("9999.99.99") 'RegB_CD_NCM
                                End If

                                strWriter.Write(";") 'Delimitador
                                strWriter.Write(.Fields("DS_ABREVIATURA").Value) 'RegB_DS_Abreviatura
                                strWriter.Write(";") 'Delimitador
                                ' The remaining B fields are constants: "0" for the IPI base,
                                ' empty for the rate, "1" for the item type, and two empty
                                ' trailing fields. Each is followed by ";".
                                strWriter.Write("0") 'RegB_Vl_Base_Calculo_IPI
                                strWriter.Write(";") 'Delimitador
                                strWriter.Write("") 'RegB_Vl_ALIQ_IPI
                                strWriter.Write(";") 'Delimitador
                                strWriter.Write("1") 'RegB_CD_Tipo_Item_Servico
                                strWriter.Write(";") 'Delimitador
                                strWriter.Write("") 'RegB_CD_Agrupamento_Item
                                strWriter.Write(";") 'Delimitador
                                strWriter.Write("") 'RegB_NR_Codificacao_Item
                                strWriter.Write(";") 'Delimitador

                                strWriter.WriteLine()

                                ProgressBar.Value = ProgressBar.Value + 1

                                .MoveNext()
                            Loop
                        End If
                    End With
                End If

                ' Filter for entry notes: non-empty document number, the typed company and branch,
                ' and an entry date between the two typed dates.
                st_Where = "(NR_DOCUMENTO <> '')"

                st_Where = st_Where + " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                st_Where = st_Where + " AND (CD_FILIAL = " & txt_Filial.Text & ")"
                ' Both dates are formatted as yyyy-MM-dd before being placed in the SQL text, so
                ' the server reads them the same way whatever the client's regional date format.
                ' BETWEEN includes both ends.
                st_Where = st_Where & " AND (DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))" 'Where que faz consultar o período paremetrizado

                ' The document-number range is applied only when both boxes hold numbers. If
                ' either is empty or non-numeric, no document filter is added. The numbers are
                ' placed in the SQL as written, without quotes.
                If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
                    st_Where = st_Where + " AND (NR_DOCUMENTO BETWEEN " & txt_NrDocumento_Inicial.Text & " AND " & txt_NrDocumento_Final.Text & ")"
                End If

                With rsMestre
                    If .State = 1 Then : .Close()
                    End If

                    ' Reuses rsMestre for the entry-note query, ordered by NR_DOCUMENTO. This
                    ' recordset stays open until the end, and its RecordCount is used in the
                    ' summary.
                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA " & _
                                     "WHERE (" + st_Where + ") " & _
                                     "ORDER BY NR_DOCUMENTO"
                    .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                    st_SQL = String.Empty

                    ' No entry notes means no C, D, F, G or O lines from this pass, and the method
                    ' moves on to the issued-notes pass.
                    If .RecordCount > 0 Then
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount

                        ' For each entry note, the C header is written first. It is followed by
                        ' that note's D lines and, when enabled for the company, its F, G and O
                        ' lines, so a reader of the file can attach every detail line to the C
                        ' line above it.
                        Do Until .EOF
                            st_Status.Text = "Aguarde... Gerando Registro C."
                            Application.DoEvents()

                            ' Both the supplier and the branch document numbers are reduced to
                            ' digits only, the same way as in the A records.
                            CPFCNPJ_FORNECEDOR = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
                            CPFCNPJ_FORNECEDOR = Replace(CPFCNPJ_FORNECEDOR, "-", "")
                            CPFCNPJ_FORNECEDOR = Replace(CPFCNPJ_FORNECEDOR, "/", "")

                            CPFCNPJ_FILIAL = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                            CPFCNPJ_FILIAL = Replace(CPFCNPJ_FILIAL, "-", "")
                            CPFCNPJ_FILIAL = Replace(CPFCNPJ_FILIAL, "/", "")

                            ' Line breaks become spaces and ";" becomes "-", so the free-text
                            ' observation cannot split the line or add extra fields.
                            st_DS_Observacao_RegC = String.Empty
                            st_DS_Observacao_RegC = Replace(.Fields("DS_OBS").Value, vbCrLf, " ")
                            st_DS_Observacao_RegC = Replace(st_DS_Observacao_RegC, ";", "-")

                            ' When the note has no IPI base, the whole note total (or 0 if
                            ' VL_TOTAL is NULL) goes into the accessory-expenses column. Otherwise
                            ' both expense holders stay at 0: they start at 0 and are reset to 0
                            ' after every C line. For example, base 0 and total 500 writes "0"
                            ' then "500".
                            If .Fields("VL_BASE_IPI").Value = 0 Then
                                st_VL_DESP_IPI_ENTRADA_NF = If(IsDBNull(.Fields("VL_TOTAL").Value) = False, .Fields("VL_TOTAL").Value, 0)
                            Else
                                st_VL_IPI_DESPESAS_NF = 0
                            End If

                            ' The C line layout is: letter, branch digits, supplier digits,
                            ' document, kind, series, sub-series, entry date, issue date, total,
                            ' IPI base, IPI, the two expense values, FUNRURAL base, a fixed "0",
                            ' FUNRURAL, origin state, observation, Sintegra code, fixed "T",
                            ' freight code, fixed placeholders, discount, "0", freight, insurance,
                            ' other, "1", the NFe key twice, "0" and "1". No ";" follows the last
                            ' field.
                            strWriter.Write("C") 'Intervalo entre 1 a 1
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(CPFCNPJ_FILIAL) 'RegC_NR_CNPJ_Filial
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(CPFCNPJ_FORNECEDOR) 'RegC_NR_CNPJ_Entidade
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("NR_DOCUMENTO").Value) 'RegC_NR_Documento
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("DS_ESPECIE").Value) 'RegC_DS_Especie
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("DS_SERIE").Value) 'RegC_DS_Serie
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("DS_SUBSERIE").Value) 'RegC_DS_SubSerie
                            strWriter.Write(";") 'Delimitador
                            ' Dates in these C lines use day-month-year with dashes (dd-MM-yyyy).
                            ' The issued-notes pass further down uses the same order with no
                            ' separators.
                            strWriter.Write(Format(.Fields("DT_ENTRADA").Value, "dd-MM-yyyy"))
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(Format(.Fields("DT_EMISSAO").Value, "dd-MM-yyyy"))
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_TOTAL").Value) 'RegC_VL_Total
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_BASE_IPI").Value) 'RegC_VL_Base_Calculo_IPI
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("Vl_IPI").Value) 'RegC_Vl_IPI
                            strWriter.Write(";") 'Delimitador
                            ' These two columns come from the IPI test above: both are zero when
                            ' the note has an IPI base; when it has none, only the second column
                            ' carries the total.
                            strWriter.Write(st_VL_IPI_DESPESAS_NF) 'RegC_Vl_IPI_Despesas
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(st_VL_DESP_IPI_ENTRADA_NF) 'RegC_Vl_Despesas_Acessorias
                            strWriter.Write(";") 'Delimitador
                            ' The field after the FUNRURAL base is always "0". The FUNRURAL value
                            ' from the note is written in the field that follows.
                            strWriter.Write(.Fields("VL_BASE_FUNRURAL").Value) 'RegC_Vl_Base_Calculo_FunRural
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("0") 'RegC_VL_RET_FUNRURAL_NAO_INCLUI_SOMA_TOTAL
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_FUNRURAL").Value) 'RegC_VL_FUNRURAL
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("DS_UF_ORIGEM").Value) 'RegC_SG_UF_Origem
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(st_DS_Observacao_RegC) 'RegC_DS_Observacao
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("CD_SINTEGRA").Value) 'RegC_Cd_Sintegra
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("T") 'RegC_Tipo_Frete
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("CD_FRETE").Value) 'RegC_Tipo_Frete_Sintegra
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(" ") 'RegC_NR_CNPJ_EMPRESA_TRANSPORTE
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("N") 'RegC_CONHECIMENTO_TRANSPORTE_TERCEIRO
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("N") 'RegC_TP_EMITENTE_CONHECIMENTO_TRANSPORTE_TERCEIRO
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(" ") 'RegC_NR_DOCUMENTO_TRANSPORTE_TERCEIO
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_DESCONTO").Value) 'RegC_VL_DESCONTO
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("0") 'RegC_VL_ENCARGOS_FINANCEIROS
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_FRETENF").Value) 'RegC_VL_FRETENF
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_SEGURO").Value) 'RegC_VL_SEGURO
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_OUTRAS").Value) 'RegC_VL_OUTRAS
                            strWriter.Write(";") 'Delimitador
                            ' The document-type field is fixed at "1" for every note from this
                            ' view.
                            strWriter.Write("1") 'Reg2_CD_TP_DOCUMENTO
                            strWriter.Write(";") 'Delimitador
                            ' The same NFe key is written in two consecutive fields.
                            strWriter.Write(.Fields("NR_CHAVE_NFE").Value) 'RegC_NR_CHAVE_NFE
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("NR_CHAVE_NFE").Value) 'RegC_NR_CHAVE_CONSULTA_NFE
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("0") 'RegC_Tipo_Servico
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("1") 'RegC_CD_Tp_Emitente

                            ' Resets both expense holders after each C line, so the next note's
                            ' IPI test starts from zero. The else branch above relies on this
                            ' reset.
                            st_VL_IPI_DESPESAS_NF = 0
                            st_VL_DESP_IPI_ENTRADA_NF = 0

                            strWriter.WriteLine()

                            'Registro D

                            With rsRegD_NF
                                If .State = 1 Then : .Close()
                                End If

                                ' D lines come from the CFOP breakdown of the current note,
                                ' matched on the note's CD_ENTRADA. The outer rsMestre must still
                                ' be on that note here, which holds because MoveNext is called
                                ' only after all its detail lines are written.
                                st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CFOP WHERE (CD_ENTRADA = " & rsMestre.Fields("CD_ENTRADA").Value & ")"
                                .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                                If .RecordCount > 0 Then
                                    Do Until .EOF
                                        st_Status.Text = "Aguarde... Gerando Registro D - CFOP."
                                        Application.DoEvents()

                                        ' The accounting code is the CFOP with its dots removed,
                                        ' followed by a suffix. For example, CFOP "1.102" with
                                        ' suffix "01" gives "110201". Spaces are stripped
                                        ' afterwards.
                                        st_ExtensaoContabil = Replace(.Fields("DS_CFOP").Value, ".", "")

                                        ' Payment type 0 takes the cash-sale suffix, and types 1
                                        ' and 2 take the regular suffix. Any other value adds no
                                        ' suffix, leaving just the CFOP digits.
                                        Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                            Case 0
                                                st_ExtensaoContabil = st_ExtensaoContabil & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                            Case 1
                                                st_ExtensaoContabil = st_ExtensaoContabil & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            Case 2
                                                st_ExtensaoContabil = st_ExtensaoContabil & .Fields("DS_EXTENSAO_CONTABIL").Value
                                        End Select

                                        ' Removes every space, both inside the CFOP text and
                                        ' inside the suffix.
                                        st_ExtensaoContabil = Replace(st_ExtensaoContabil, " ", "")

                                        ' Splits the difference between the accounting value and
                                        ' the ICMS base. When they are equal, both the
                                        ' exempt/other value and the excess value are 0.
                                        If .Fields("VL_BASE_ICMS").Value = .Fields("VL_CONTABIL").Value Then
                                            st_Vl_BaseICMS_OutrosIsentos = 0
                                            st_Vl_Excedente_BaseICMS = 0
                                        End If

                                        ' When the values differ, the whole difference goes to one
                                        ' column only: exempt/other when CD_INTF_BASE_ICMS is 1,
                                        ' excess otherwise. For example, accounting 100 and base
                                        ' 60 gives 40 in the chosen column and 0 in the other.
                                        If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then
                                            If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                                st_Vl_BaseICMS_OutrosIsentos = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                                st_Vl_Excedente_BaseICMS = 0
                                            Else
                                                st_Vl_Excedente_BaseICMS = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                                st_Vl_BaseICMS_OutrosIsentos = 0
                                            End If
                                        End If

                                        strWriter.Write("D") 'Intervalo entre 1 a 1
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(st_ExtensaoContabil) 'RegD_CD_Natureza_Contabil
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write("1") 'RegD_CD_Tp_Item_Servico
                                        strWriter.Write(";") 'Delimitador
                                        ' The accounting value is boxed as Object so the Select
                                        ' Case below compares it by its runtime numeric type.
                                        Dim no_Vl_Contabil As Object = If(rsRegD_NF.Fields("VL_CONTABIL").Value = 0, 0, rsRegD_NF.Fields("VL_CONTABIL").Value)

                                        ' Zero is written as a plain "0". The two format patterns
                                        ' differ only in their first digit placeholder: "0" for
                                        ' values below 1, so the whole-number part is not empty,
                                        ' and "#" for the rest. Every "." in the formatted text is
                                        ' then removed.
                                        Select Case no_Vl_Contabil
                                            Case 0
                                                strWriter.Write("0")
                                            Case Is < 1.0
                                                strWriter.Write(Format(CDbl(no_Vl_Contabil), "0.##0,0").Replace(".", ""))
                                            Case Else
                                                strWriter.Write(Format(CDbl(no_Vl_Contabil), "#.##0,0").Replace(".", ""))
                                        End Select
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(.Fields("VL_BASE_ICMS").Value) 'RegD_Vl_Base_Calculo_ICMS
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(.Fields("AL_ICMS").Value) 'RegD_ALIQ_ICMS
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(.Fields("VL_ICMS").Value) 'RegD_Vl_ICMS
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(st_Vl_BaseICMS_OutrosIsentos) 'RegD_Vl_Base_Calc_ICMS_Isentos_Outras
                                        strWriter.Write(";") 'Delimitador
                                        ' A zero excess writes "0". Otherwise the value is
                                        ' formatted with four decimals and grouping, and all "."
                                        ' characters are removed. Under a culture that groups with
                                        ' "." and uses "," as the decimal mark, 1234.5 gives
                                        ' "1.234,5000" and then "1234,5000".
                                        If st_Vl_Excedente_BaseICMS = 0 Then
                                            strWriter.Write("0")
                                        Else
                                            strWriter.Write(Convert.ToDecimal(st_Vl_Excedente_BaseICMS).ToString("N4").Replace(".", ""))
                                        End If
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write("0") 'RegD_ALIQUOTA_FUNRURAL
                                        strWriter.Write(";") 'Delimitador
                                        ' The accounting table code is the last D field, with no
                                        ' trailing ";".
                                        strWriter.Write(.Fields("CD_TABELA_CONTABIL").Value)
                                        strWriter.WriteLine()

                                        .MoveNext()
                                    Loop
                                End If
                            End With

                            ' F item lines are written only when the company's X_REGISTRO_F flag
                            ' is set. The flag is looked up again for every note, not once per
                            ' run.
                            If CBool(Funcoes.Busca_Campo_Tabela(Me.Name, "X_REGISTRO_F", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                'Registro F

                                With rsRegF_NF
                                    If .State = 1 Then : .Close()
                                    End If

                                    ' Items of the current note, matched on CD_ENTRADA and ordered
                                    ' by CD_ITEM, so F lines follow the note's item order.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE (CD_ENTRADA = " & rsMestre.Fields("CD_ENTRADA").Value & ") ORDER BY CD_ITEM"
                                    .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                                    st_SQL = String.Empty

                                    ' The status text is set once per note here, before the item
                                    ' loop, and not on every item.
                                    st_Status.Text = "Aguarde... Gerando Registro F - Itens Nota de Entrada."
                                    Application.DoEvents()

                                    If .RecordCount > 0 Then
                                        Do Until .EOF
                                            ' Same split as for D lines, but at item level: the
                                            ' difference between the item total and its ICMS base
                                            ' goes to exempt/other when CD_INTF_BASE_ICMS is 1,
                                            ' and to excess otherwise.
                                            If .Fields("VL_BASE_ICMS").Value = .Fields("VL_TOTAL").Value Then
                                                st_Vl_BaseICMS_OutrosIsentos_F = 0
                                                st_Vl_Excedente_BaseICMS_F_Outras = 0
                                            End If

                                            If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_TOTAL").Value Then
                                                If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                                    st_Vl_BaseICMS_OutrosIsentos_F = .Fields("VL_TOTAL").Value - .Fields("VL_BASE_ICMS").Value
                                                    st_Vl_Excedente_BaseICMS_F_Outras = 0
                                                Else
                                                    st_Vl_Excedente_BaseICMS_F_Outras = .Fields("VL_TOTAL").Value - .Fields("VL_BASE_ICMS").Value
                                                    st_Vl_BaseICMS_OutrosIsentos_F = 0
                                                End If
                                            End If

                                            ' For a note with status 4, both ICMS split values are
                                            ' forced to 0, whatever the item values are.
                                            If rsMestre.Fields("CD_STATUS").Value = 4 Then
                                                st_Vl_Excedente_BaseICMS_F_Outras = 0
                                                st_Vl_BaseICMS_OutrosIsentos_F = 0
                                            End If

                                            ' An item with no IPI base carries its whole total in
                                            ' the accessory-expenses column. Otherwise that column
                                            ' is 0. Status 4 on the note then zeroes it again.
                                            If .Fields("VL_BASE_IPI").Value = 0 Then
                                                st_Vl_BaseICMS_OutrosIsentos_F_IMPOSTO_RETIDO = .Fields("VL_TOTAL").Value
                                            Else
                                                st_Vl_Despesas_RegC = 0
                                                st_Vl_BaseICMS_OutrosIsentos_F_IMPOSTO_RETIDO = 0
                                            End If

                                            If rsMestre.Fields("CD_STATUS").Value = 4 Then
                                                st_Vl_BaseICMS_OutrosIsentos_F_IMPOSTO_RETIDO = 0
                                                st_Vl_Despesas_RegC = 0
                                            End If

                                            ' The item's accounting code is built the same way as
                                            ' the D code: CFOP digits plus the suffix chosen by
                                            ' payment type, with all spaces removed.
                                            st_ExtensaoContabil = Replace(.Fields("DS_CFOP").Value, ".", "")

                                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                                Case 0
                                                    st_ExtensaoContabil = st_ExtensaoContabil & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                                Case 1
                                                    st_ExtensaoContabil = st_ExtensaoContabil & .Fields("DS_EXTENSAO_CONTABIL").Value
                                                Case 2
                                                    st_ExtensaoContabil = st_ExtensaoContabil & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            End Select

                                            st_ExtensaoContabil = Replace(st_ExtensaoContabil, " ", "")

                                            ' The F line layout is: letter, item number,
                                            ' accounting code, product, tax situation, unit,
                                            ' quantity, unit price, total, ICMS base, rate and
                                            ' value, the two split values, IPI base, rate and
                                            ' value, the two expense values, five empty fields, ST
                                            ' base, margin and value, discount, other, "1", IPI
                                            ' situation, and eight empty trailing fields.
                                            strWriter.Write("F") 'Intervalo entre 1 a 1
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("CD_ITEM").Value) 'RegG_CD_Item_Nota
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(st_ExtensaoContabil) 'RegF_CD_Natureza_Item
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("CD_MATERIAL").Value) 'RegF_CD_Produto
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("CD_SITTRIBUTARIA").Value) 'RegF_CD_Natureza_Nota_Item
                                            strWriter.Write(";") 'Delimitador
                                            ' Trim removes the padding spaces around the unit
                                            ' text.
                                            strWriter.Write(Trim(.Fields("DS_UNIDADE").Value)) 'RegF_SG_Unidade_Medida
                                            strWriter.Write(";") 'Delimitador
                                            ' The quantity is formatted with grouping and four
                                            ' decimals, then every "." is removed. Under a culture
                                            ' that groups with "." and uses "," as the decimal
                                            ' mark, 1234.5 gives "1.234,5000" and then
                                            ' "1234,5000". The price and total below follow the
                                            ' same rule with two decimals.
                                            strWriter.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,####0.0000"), ".", "")) 'RegG_NR_Quantidade
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(Replace(Format(CDbl(.Fields("VL_UNITARIO").Value), "#,##0.00"), ".", "")) 'RegG_Vl_Unitario
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "#,##0.00"), ".", "")) 'RegG_Vl_Total
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_BASE_ICMS").Value) 'RegG_Vl_BaseCalculo_ICMS
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("AL_ICMS").Value) 'RegG_Aliq_ICMS
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_ICMS").Value) 'RegG_Vl_ICMS
                                            strWriter.Write(";") 'Delimitador
                                            ' These two columns are the item-level split values
                                            ' computed above.
                                            strWriter.Write(st_Vl_BaseICMS_OutrosIsentos_F)
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(st_Vl_Excedente_BaseICMS_F_Outras)
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_BASE_IPI").Value) 'RegG_Vl_Base_Calculo_IPI
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("AL_IPI").Value) 'RegG_NR_Aliq_IPI
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_IPI").Value) 'RegG_Vl_IPI
                                            strWriter.Write(";") 'Delimitador
                                            ' st_Vl_Despesas_RegC starts at "0" and is only ever
                                            ' set to 0 in this method, so this column always
                                            ' prints "0".
                                            strWriter.Write(st_Vl_Despesas_RegC) 'RegG_Vl_IPI_Despesas
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(st_Vl_BaseICMS_OutrosIsentos_F_IMPOSTO_RETIDO) 'RegG_Vl_Despesas_Acessorias
                                            strWriter.Write(";") 'Delimitador
                                            ' Five consecutive empty fields that keep the later
                                            ' columns in their fixed positions.
                                            strWriter.Write("")
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("")
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("")
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("")
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("")
                                            strWriter.Write(";") 'Delimitador
                                            ' ICMS substitution values, discount and other costs
                                            ' are written exactly as the item view returns them,
                                            ' with no formatting.
                                            strWriter.Write(.Fields("VL_BASE_ICMS_SUBST").Value) 'RegG_Vl_Base_Calculo_ICMS_Subst
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("AL_MARGEM_SUBST").Value) 'RegG_NR_Aliq_Margem_Subst_Trib
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_ICMS_SUBST").Value) 'RegG_Vl_ICMS_Subst_Trib
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_DESCONTO").Value) 'RegG_Vl_Desconto
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_OUTROS").Value) 'RegG_Vl_Outras
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("1") 'RegG_CD_Tipo_item_servico
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("CD_SITTRIBUTARIA_IPI_ENTRADA").Value) 'RegG_CD_Sit_Tributaria_IPI
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegG_CD_SERVICO_LC116
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'Reg9_CD_Codigo_CEST
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_CD_Codigo_CBENEF
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_VL_Base_Calculo_Diferencial
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_Aliq_Diferencial
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_VL_Diferencial
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_VL_Base_CalcuLomunitario
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_VL_ICMS_Unitario
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_VL_ICMS_Desonerado_Unitario
                                            strWriter.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                    ' Closed after each note's items, so the next note reopens it
                                    ' with a fresh query.
                                    .Close()
                                End With
                            End If

                            ' G lines are written only when the company's X_REGISTRO_G flag is
                            ' set. The flag is checked once per note.
                            If CBool(Funcoes.Busca_Campo_Tabela(Me.Name, "X_REGISTRO_G", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                'Registro G NF
                                With rsRegG
                                    If .State = 1 Then : .Close()
                                    End If

                                    ' This view is matched on CD_LANCAMENTO, compared with the
                                    ' current note's CD_ENTRADA value.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_PISCOFINS WHERE (CD_LANCAMENTO = " & rsMestre.Fields("CD_ENTRADA").Value & ")"
                                    .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                                    If .RecordCount > 0 Then
                                        st_Status.Text = "Aguarde... Gerando Registro G."
                                        Application.DoEvents()

                                        Do Until .EOF

                                            strWriter.Write("G")  'Intervalo entre 1 a 1
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("CD_MATERIAL").Value) 'RegG_CD_PRODUTO()
                                            strWriter.Write(";") 'Delimitador

                                            ' Same accounting-code rule as in the D and F lines:
                                            ' CFOP digits plus the payment-type suffix, with
                                            ' spaces removed.
                                            st_ExtensaoContabil = Replace(.Fields("DS_CFOP").Value, ".", "")

                                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                                Case 0
                                                    st_ExtensaoContabil = st_ExtensaoContabil & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                                Case 1
                                                    st_ExtensaoContabil = st_ExtensaoContabil & .Fields("DS_EXTENSAO_CONTABIL").Value
                                                Case 2
                                                    st_ExtensaoContabil = st_ExtensaoContabil & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            End Select

                                            st_ExtensaoContabil = Replace(st_ExtensaoContabil, " ", "")


                                            strWriter.Write(st_ExtensaoContabil) 'RegG_CD_Natureza_Item
                                            strWriter.Write(";") 'Delimitador
                                            ' VL_TOTAL is written twice, once as the item total
                                            ' and once in the PIS base field.
                                            strWriter.Write(.Fields("VL_TOTAL").Value) 'Reg7_Vl_Total_Item
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_TOTAL").Value) 'RegG_Vl_Base_Calculo_PIS
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("AL_PIS").Value) 'RegG_NR_Aliq_PIS
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_PIS").Value) 'RegG_Vl_PIS
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("AL_COFINS").Value) 'RegG_NR_Aliq_Cofins
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_COFINS").Value) 'RegG_Vl_Cofins
                                            strWriter.Write(";") 'Delimitador
                                            ' Quantity is filled only when the PIS/COFINS
                                            ' situation code is 3. It uses four fixed decimals,
                                            ' with any "," changed to ".", so a comma-decimal
                                            ' culture turns 2.5 into "2,5000" and then "2.5000".
                                            ' Any other code writes "0".
                                            If .Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value = 3 Then
                                                strWriter.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.0000"), ",", "."))
                                            Else
                                                strWriter.Write("0")
                                            End If
                                            strWriter.Write(";") 'Delimitador
                                            ' The same situation code is written for both PIS and
                                            ' COFINS.
                                            strWriter.Write(.Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value) 'RegG_CD_TP_ALIQUOTA_PIS
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value) 'RegG_CD_TP_ALIQUOTA_COFINS
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("0") 'RegG_NR_Item_ProduNF
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("0") 'RegG2_VL_BCPIS_ESTOQUE_RESSARCIMENTO
                                            strWriter.Write(";") 'Delimitador
                                            ' A NULL credit type leaves the last field empty, and
                                            ' the G line ends without a trailing ";".
                                            If IsDBNull(.Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value) = False Then
                                                strWriter.Write(.Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value)
                                            Else
                                                strWriter.Write("")
                                            End If
                                            strWriter.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                End With
                            End If

                            'Registro O Centro de Custos
                            If CBool(Funcoes.Busca_Campo_Tabela(Me.Name, "X_REGISTRO_O", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                'Registro O
                                With rsRegO
                                    ' Cost-center lines (O) for the current note: each line gives
                                    ' a cost center code and its percentage.
                                    If .State = 1 Then : .Close()
                                    End If

                                    ' Matched on the current note's CD_ENTRADA.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CENTRO_CUSTO WHERE (CD_ENTRADA = " & rsMestre.Fields("CD_ENTRADA").Value & ") "
                                    .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                                    st_SQL = String.Empty

                                    If .RecordCount > 0 Then
                                        Do Until .EOF
                                            st_Status.Text = "Aguarde... Gerando Registro O."
                                            Application.DoEvents()

                                            strWriter.Write("O") 'Intervalo entre 1 a 1
                                            strWriter.Write(";") 'Delimitador
                                            ' Each O line here ends with a ";" after the
                                            ' percentage.
                                            strWriter.Write(.Fields("CD_CENTRO_CUSTO").Value) 'RegO_CD_CENTRO_CUSTO
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("NR_PERCENTUAL").Value) 'RegO_NR_PERCENTUAL
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                    .Close()
                                End With
                            End If

                            ' One progress step per entry note, taken after all of that note's
                            ' detail lines are written.
                            ProgressBar.Value = ProgressBar.Value + 1

                            ' Moves to the next entry note only after all of its detail recordsets
                            ' are done, because they read the note keys from rsMestre's current
                            ' row.
                            .MoveNext()
                        Loop
                    End If
                End With

                ' Second pass, over issued entry notes. It uses the same company, branch and date
                ' filter as before. The document-number range is not applied here, while the
                ' series filter below is.
                st_Where_Outras = "(NR_DOCUMENTO <> '')"

                st_Where_Outras = st_Where_Outras + " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                st_Where_Outras = st_Where_Outras + " AND (CD_FILIAL = " & txt_Filial.Text & ")"
                st_Where_Outras = st_Where_Outras & " AND (DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))" 'Where que faz consultar o período paremetrizado

                ' The series filter is added only when the series box is numeric. Otherwise issued
                ' notes of every series in the period are exported.
                If IsNumeric(txt_SerieNF.Text) Then
                    st_Where_Outras = st_Where_Outras + " AND (CD_SERIE_NF = " & txt_SerieNF.Text & ")"
                End If

                ' This pass uses its own master recordset, so rsMestre keeps the entry-note
                ' results for the final count.
                With rsMestre_ENTRADA_FISCAL
                    If .State = 1 Then : .Close()
                    End If

                    ' Issued notes are read from their own view, ordered by NR_DOCUMENTO. Their C
                    ' lines follow all the entry-note lines in the file.
                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA " & _
                                     "WHERE (" + st_Where_Outras + ") " & _
                                     "ORDER BY NR_DOCUMENTO"
                    .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                    st_SQL = String.Empty

                    If .RecordCount > 0 Then
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount

                        ' For each issued note, the C header is written first, then its D lines, E
                        ' lines and, when enabled, F and O lines.
                        Do Until .EOF
                            st_Status.Text = "Aguarde... Gerando Registro C - Outras."
                            Application.DoEvents()

                            ' Document numbers are reduced to digits, as in the first pass.
                            CPFCNPJ_FORNECEDOR = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
                            CPFCNPJ_FORNECEDOR = Replace(CPFCNPJ_FORNECEDOR, "-", "")
                            CPFCNPJ_FORNECEDOR = Replace(CPFCNPJ_FORNECEDOR, "/", "")

                            CPFCNPJ_FILIAL = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                            CPFCNPJ_FILIAL = Replace(CPFCNPJ_FILIAL, "-", "")
                            CPFCNPJ_FILIAL = Replace(CPFCNPJ_FILIAL, "/", "")

                            st_DS_Observacao_RegC = String.Empty
                            st_DS_Observacao_RegC = Replace(.Fields("DS_OBS").Value, vbCrLf, " ")
                            st_DS_Observacao_RegC = Replace(st_DS_Observacao_RegC, ";", "-")

                            ' When the note has no IPI base, the whole total goes into the
                            ' accessory-expenses column. Here VL_TOTAL is used without a NULL
                            ' guard.
                            If .Fields("VL_BASE_IPI").Value = 0 Then
                                st_VL_DESP_IPI_ENTRADA_NF = .Fields("VL_TOTAL").Value
                            Else
                                st_VL_IPI_DESPESAS_NF = 0
                            End If

                            ' A note with status 4 gets both expense columns zeroed, overriding
                            ' the IPI test above.
                            If .Fields("CD_STATUS").Value = 4 Then            'Verifica se Nota Avulsa está Cancelada
                                st_VL_IPI_DESPESAS_NF = 0
                                st_VL_DESP_IPI_ENTRADA_NF = 0
                            End If

                            strWriter.Write("C") 'Intervalo entre 1 a 1
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(CPFCNPJ_FILIAL) 'RegC_NR_CNPJ_Filial
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(CPFCNPJ_FORNECEDOR) 'RegC_NR_CNPJ_Entidade
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("NR_DOCUMENTO").Value) 'RegC_NR_Documento
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("DS_ESPECIE").Value) 'RegC_DS_Especie
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("DS_SERIE").Value) 'RegC_DS_Serie
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("DS_SUBSERIE").Value) 'RegC_DS_SubSerie
                            strWriter.Write(";") 'Delimitador
                            ' Dates in these C lines use day-month-year with no separators
                            ' (ddMMyyyy), unlike the dashed format of the first pass.
                            strWriter.Write(Format(CDate(.Fields("DT_ENTRADA").Value), "ddMMyyyy"))
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "ddMMyyyy"))
                            strWriter.Write(";") 'Delimitador
                            ' Only notes with status 2 export their total, IPI base and IPI value.
                            ' Any other status writes "0" in all three fields.
                            If .Fields("CD_STATUS").Value = 2 Then
                                strWriter.Write(.Fields("VL_TOTAL").Value) 'RegC_VL_Total
                            Else
                                strWriter.Write("0")
                            End If
                            strWriter.Write(";") 'Delimitador
                            If .Fields("CD_STATUS").Value = 2 Then
                                strWriter.Write(.Fields("VL_BASE_IPI").Value) 'RegC_VL_BaseCalculo_IPI
                            Else
                                strWriter.Write("0")
                            End If
                            strWriter.Write(";") 'Delimitador
                            If .Fields("CD_STATUS").Value = 2 Then
                                strWriter.Write(.Fields("Vl_IPI").Value) 'RegC_Vl_IPI
                            Else
                                strWriter.Write("0")
                            End If
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(st_VL_IPI_DESPESAS_NF) 'RegC_VL_IPI_Sobre_Despesas_Acessorias
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(st_VL_DESP_IPI_ENTRADA_NF) 'RegC_VL_Despesas_Acessorias
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_BASE_FUNRURAL").Value) 'RegC_VL_Base_Calculo_Funrural
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("0") 'RegC_VL_Ret_Funrural_Nao_Inclui_Soma_Total
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_FUNRURAL").Value) 'RegC_VL_Funrural_Recolhido
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("DS_UF_ORIGEM").Value) 'RegC_SG_UF_Origem
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(st_DS_Observacao_RegC) 'RegC_DS_Observacao
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("CD_SINTEGRA").Value) 'RegC_Cd_Sintegra
                            strWriter.Write(";") 'Delimitador
                            ' The freight-type field is "T" for normal notes and "P" when the note
                            ' is a counter-note for a producer.
                            If .Fields("X_CONTRA_NOTA_PRODUTOR").Value = False Then
                                strWriter.Write("T") 'RegC_Tipo_Frete
                            Else
                                strWriter.Write("P") 'RegC_Tipo_Frete
                            End If
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("CD_FRETE").Value) 'RegC_Tipo_Frete_Sintegra
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(" ") 'RegC_NR_CNPJ_EMPRESA_TRANSPORTE
                            strWriter.Write(";") 'Delimitador
                            ' This flag field is "N" for status 2 and "S" for any other status.
                            If .Fields("CD_STATUS").Value = 2 Then
                                strWriter.Write("N") 'RegC_CONHECIMENTO_TRANSPORTE_TERCEIRO
                            Else
                                strWriter.Write("S") 'RegC_CONHECIMENTO_TRANSPORTE_TERCEIRO
                            End If
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("N") 'RegC_TP_EMITENTE_CONHECIMENTO_TRANSPORTE_TERCEIRO
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(" ") 'RegC_NR_DOCUMENTO_TRANSPORTE_TERCEIO
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_DESCONTO").Value) 'RegC_VL_DESCONTO
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("0") 'RegC_VL_ENCARGOS_FINANCEIROS
                            strWriter.Write(";") 'Delimitador
                            ' Freight comes from VL_FRETE in this view, not VL_FRETENF as in the
                            ' first pass. The field's position in the line is the same.
                            strWriter.Write(.Fields("VL_FRETE").Value) 'RegC_VL_FRETENF
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_SEGURO").Value) 'RegC_VL_SEGURO
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("VL_OUTRAS").Value) 'RegC_VL_OUTRAS
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("1") 'Reg2_CD_TP_DOCUMENTO
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("NR_CHAVE_NFE").Value) 'RegC_NR_CHAVE_NFE
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write(.Fields("NR_CHAVE_NFE").Value) 'RegC_NR_CHAVE_CONSULTA_NFE
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("0") 'RegC_Tipo_Servico
                            strWriter.Write(";") 'Delimitador
                            strWriter.Write("1") 'RegC_CD_Tp_Emitente

                            ' Resets the two expense holders after each issued C line, as in the
                            ' first pass.
                            st_VL_IPI_DESPESAS_NF = 0
                            st_VL_DESP_IPI_ENTRADA_NF = 0

                            strWriter.WriteLine()

                            'Registro D para Notas Avulsas

                            With rsRegD_NF
                                If .State = 1 Then : .Close()
                                End If

                                ' D lines for the current issued note, matched on CD_NOTA from
                                ' rsMestre_ENTRADA_FISCAL.
                                st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA_CFOP WHERE (CD_NOTA = " & rsMestre_ENTRADA_FISCAL.Fields("CD_NOTA").Value & ")"
                                .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                                If .RecordCount > 0 Then
                                    Do Until .EOF
                                        st_Status.Text = "Aguarde... Gerando Registro D - Outras."
                                        Application.DoEvents()

                                        ' Here the suffix is always DS_EXTENSAO_CONTABIL, with no
                                        ' choice by payment type. Dots and spaces are removed the
                                        ' same way as before.
                                        st_ExtensaoContabil = Replace(.Fields("Ds_CFOP").Value, ".", "")
                                        st_ExtensaoContabil = st_ExtensaoContabil & .Fields("DS_EXTENSAO_CONTABIL").Value

                                        st_ExtensaoContabil = Replace(st_ExtensaoContabil, " ", "")

                                        ' When the values differ, a producer counter-note puts its
                                        ' whole product value in the chosen column, not the
                                        ' difference. For example, accounting 100, base 60 and
                                        ' products 80 gives 80 for a counter-note and 40
                                        ' otherwise. The CD_INTF_BASE_ICMS value still picks which
                                        ' column.
                                        If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then
                                            If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                                If .Fields("X_CONTRA_NOTA_PRODUTOR").Value = False Then
                                                    st_Vl_BaseICMS_OutrosIsentos = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                                Else
                                                    st_Vl_BaseICMS_OutrosIsentos = .Fields("VL_PRODUTOS").Value
                                                End If

                                                st_Vl_Excedente_BaseICMS = 0
                                            Else
                                                If .Fields("X_CONTRA_NOTA_PRODUTOR").Value = False Then
                                                    st_Vl_Excedente_BaseICMS = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                                Else
                                                    st_Vl_Excedente_BaseICMS = .Fields("VL_PRODUTOS").Value
                                                End If

                                                st_Vl_BaseICMS_OutrosIsentos = 0
                                            End If
                                        Else
                                            st_Vl_BaseICMS_OutrosIsentos = 0
                                            st_Vl_Excedente_BaseICMS = 0
                                        End If

                                        ' A status of 4 on the issued note zeroes both split
                                        ' values for every one of its D lines.
                                        If rsMestre_ENTRADA_FISCAL.Fields("CD_STATUS").Value = 4 Then            'Verifica se Nota Avulsa está Cancelada
                                            st_Vl_Excedente_BaseICMS = 0
                                            st_Vl_BaseICMS_OutrosIsentos = 0
                                        End If

                                        strWriter.Write("D") 'Intervalo entre 1 a 1
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(st_ExtensaoContabil) 'RegD_CD_Natureza_Contabil
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write("1") 'RegD_CD_Tp_Item_Servico
                                        strWriter.Write(";") 'Delimitador
                                        ' The accounting value field: status 2 without
                                        ' counter-note writes it with two decimals and dots
                                        ' removed; status 2 with counter-note writes the raw
                                        ' product value; any other status writes "0".
                                        If rsMestre_ENTRADA_FISCAL.Fields("CD_STATUS").Value = 2 Then
                                            If .Fields("X_CONTRA_NOTA_PRODUTOR").Value = False Then
                                                Dim no_Vl_Contabil As Object = If(rsRegD_NF.Fields("VL_CONTABIL").Value = 0, 0, rsRegD_NF.Fields("VL_CONTABIL").Value)

                                                Select Case no_Vl_Contabil
                                                    Case 0
                                                        strWriter.Write("0")
                                                    Case Else
                                                        ' Under a culture that groups with "." and uses ","
                                                        ' as the decimal mark, 1234.5 formatted with N2
                                                        ' gives "1.234,50", and removing "." gives
                                                        ' "1234,50".
                                                        strWriter.Write(Convert.ToDecimal(no_Vl_Contabil).ToString("N2").Replace(".", ""))
                                                End Select
                                            Else
                                                strWriter.Write(.Fields("VL_PRODUTOS").Value) 'RegD_Vl_Produtos
                                            End If
                                        Else
                                            strWriter.Write("0")
                                        End If
                                        strWriter.Write(";") 'Delimitador
                                        If rsMestre_ENTRADA_FISCAL.Fields("CD_STATUS").Value = 2 Then
                                            strWriter.Write(.Fields("VL_BASE_ICMS").Value) 'RegD_Vl_Base_Calculo_ICMS
                                        Else
                                            strWriter.Write("0")
                                        End If
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(.Fields("AL_ICMS").Value) 'RegD_ALIQ_ICMS
                                        strWriter.Write(";") 'Delimitador
                                        If rsMestre_ENTRADA_FISCAL.Fields("CD_STATUS").Value = 2 Then
                                            strWriter.Write(.Fields("VL_ICMS").Value) 'RegD_Vl_ICMS
                                        Else
                                            strWriter.Write("0")
                                        End If
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(st_Vl_BaseICMS_OutrosIsentos) 'RegD_Vl_Base_Calc_ICMS_Isentos_Outras
                                        strWriter.Write(";") 'Delimitador
                                        ' In this pass the excess uses two decimals (N2), not the
                                        ' four decimals of the first pass.
                                        If st_Vl_Excedente_BaseICMS = 0 Then
                                            strWriter.Write("0")
                                        Else
                                            strWriter.Write(Convert.ToDecimal(st_Vl_Excedente_BaseICMS).ToString("N2").Replace(".", ""))
                                        End If
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write("0") 'RegD_ALIQUOTA_FUNRURAL
                                        strWriter.Write(";") 'Delimitador
                                        ' The D line ends with the accounting table code and no
                                        ' trailing ";".
                                        strWriter.Write(.Fields("CD_TABELA_CONTABIL").Value)

                                        strWriter.WriteLine()

                                        .MoveNext()
                                    Loop
                                End If
                            End With

                            'Arquivo Registro E - Complemento da Nota Fiscal
                            With rsRegE_NF
                                If .State = 1 Then : .Close()
                                End If

                                ' E complement lines exist only in the issued-notes pass and are
                                ' matched on CD_NOTA.
                                st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA_COMPLEMENTOS WHERE (CD_NOTA = " & rsMestre_ENTRADA_FISCAL.Fields("CD_NOTA").Value & ")"
                                .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                                st_SQL = String.Empty

                                If .RecordCount > 0 Then
                                    Do Until .EOF
                                        st_Status.Text = "Aguarde... Gerando Registro E."
                                        Application.DoEvents()

                                        strWriter.Write("E") 'Intervalo entre 1 a 1
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(.Fields("CD_OPERACAO_COM_FISCAL").Value) 'Reg2_CD_OPERACAO_COM_FISCAL
                                        strWriter.Write(";") 'Delimitador
                                        ' Counter-notes take the product value. Other notes take
                                        ' the total.
                                        If .Fields("X_CONTRA_NOTA_PRODUTOR").Value = False Then
                                            strWriter.Write(.Fields("VL_TOTAL").Value) 'Reg2EC14_Vl_Produtos
                                        Else
                                            strWriter.Write(.Fields("VL_PRODUTOS").Value) 'Reg2EC14_Vl_Produtos
                                        End If
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(.Fields("AL_ROYALTIE").Value) 'Reg2EC14_AL_ROYALTIE
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.Write(.Fields("VL_ROYALTIE").Value) 'Reg2EC14_VL_ROYALTIE
                                        strWriter.Write(";") 'Delimitador
                                        strWriter.WriteLine()

                                        .MoveNext()
                                    Loop
                                End If

                                ' Closed after each note so the next note reopens it with its own
                                ' query.
                                .Close()
                            End With

                            'Registro F Entrada Avulsa
                            If CBool(Funcoes.Busca_Campo_Tabela(Me.Name, "X_REGISTRO_F", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                ' F lines for issued notes reuse rsRegF_NF. The State check on the
                                ' next line closes whatever the previous note left open.
                                With rsRegF_NF
                                    If .State = 1 Then : .Close()
                                    End If

                                    ' Items of the current issued note, ordered by CD_ITEM.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = " & rsMestre_ENTRADA_FISCAL.Fields("CD_NOTA").Value & ") ORDER BY CD_ITEM"
                                    .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                                    st_SQL = String.Empty

                                    st_Status.Text = "Aguarde... Gerando Registro F - Itens Notas Emitidas de Entrada."
                                    Application.DoEvents()

                                    If .RecordCount > 0 Then
                                        Do Until .EOF
                                            ' Every path through these two tests sets both split
                                            ' values to 0, so the two split columns always print
                                            ' "0" for issued-note items.
                                            If .Fields("VL_BASE_ICMS").Value = .Fields("VL_TOTAL").Value Then
                                                st_Vl_BaseICMS_OutrosIsentos_F = 0
                                                st_Vl_Excedente_BaseICMS_F_Outras = 0
                                            End If

                                            If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_TOTAL").Value Then
                                                If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                                    st_Vl_BaseICMS_OutrosIsentos_F = 0
                                                    st_Vl_Excedente_BaseICMS_F_Outras = 0
                                                Else
                                                    st_Vl_Excedente_BaseICMS_F_Outras = 0
                                                    st_Vl_BaseICMS_OutrosIsentos_F = 0
                                                End If
                                            End If

                                            ' An item with no IPI base carries its whole total in
                                            ' the accessory-expenses column. In this pass a status
                                            ' of 4 does not zero it.
                                            If .Fields("VL_BASE_IPI").Value = 0 Then
                                                st_Vl_BaseICMS_OutrosIsentos_F_IMPOSTO_RETIDO = .Fields("VL_TOTAL").Value
                                            Else
                                                st_Vl_Despesas_RegC = 0
                                                st_Vl_BaseICMS_OutrosIsentos_F_IMPOSTO_RETIDO = 0
                                            End If

                                            strWriter.Write("F") 'Intervalo entre 1 a 1
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("CD_ITEM").Value) 'RegG_CD_Item_Nota
                                            strWriter.Write(";") 'Delimitador
                                            ' The accounting code here is only the CFOP with dots
                                            ' removed, with no suffix and spaces kept.
                                            strWriter.Write(Replace(.Fields("DS_CFOP").Value, ".", "")) 'RegF_CD_Natureza_Item
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("CD_MATERIAL").Value) 'RegF_CD_Produto
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("CD_SITTRIBUTARIA").Value) 'RegF_CD_Natureza_Nota_Item
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(Trim(.Fields("DS_UNIDADE").Value)) 'RegF_SG_Unidade_Medida
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,####0.0000"), ".", "")) 'RegG_NR_Quantidade
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(Replace(Format(CDbl(.Fields("VL_UNITARIO").Value), "#,##0.00"), ".", "")) 'RegG_Vl_Unitario
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "#,##0.00"), ".", "")) 'RegG_Vl_Total
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_BASE_ICMS").Value) 'RegG_Vl_BaseCalculo_ICMS
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("AL_ICMS").Value) 'RegG_Aliq_ICMS
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_ICMS").Value) 'RegG_Vl_ICMS
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(st_Vl_BaseICMS_OutrosIsentos_F)
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(st_Vl_Excedente_BaseICMS_F_Outras)
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_BASE_IPI").Value) 'RegG_Vl_Base_Calculo_IPI
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("AL_IPI").Value) 'RegG_NR_Aliq_IPI
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_IPI").Value) 'RegG_Vl_IPI
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(st_Vl_Despesas_RegC) 'RegG_Vl_IPI_Despesas
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(st_Vl_BaseICMS_OutrosIsentos_F_IMPOSTO_RETIDO) 'RegG_Vl_Despesas_Acessorias
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("")
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("")
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("")
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("")
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("")
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_BASE_ICMS_SUBST").Value) 'RegG_Vl_Base_Calculo_ICMS_Subst
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("AL_MARGEM_SUBST").Value) 'RegG_NR_Aliq_Margem_Subst_Trib
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_ICMS_SUBST").Value) 'RegG_Vl_ICMS_Subst_Trib
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_DESCONTO").Value) 'RegG_Vl_Desconto
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("VL_OUTRAS").Value) 'RegG_Vl_Outras
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("1") 'RegG_CD_Tipo_item_servico
                                            strWriter.Write(";") 'Delimitador
                                            ' The IPI situation field is always empty in this
                                            ' pass, and "other" comes from VL_OUTRAS, not
                                            ' VL_OUTROS.
                                            strWriter.Write("") 'RegG_CD_Sit_Tributaria_IPI
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegG_CD_SERVICO_LC116
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'Reg9_CD_Codigo_CEST
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_CD_Codigo_CBENEF
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_VL_Base_Calculo_Diferencial
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_Aliq_Diferencial
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_VL_Diferencial
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_VL_Base_CalcuLomunitario
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_VL_ICMS_Unitario
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write("") 'RegF_VL_ICMS_Desonerado_Unitario
                                            strWriter.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                End With
                            End If

                            'Registro O Centro de Custos
                            If CBool(Funcoes.Busca_Campo_Tabela(Me.Name, "X_REGISTRO_O", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                'Registro O
                                With rsRegO
                                    If .State = 1 Then : .Close()
                                    End If

                                    ' Cost centers for issued notes are matched on CD_LANCAMENTO,
                                    ' compared with the note's CD_NOTA.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_CENTRO_CUSTO WHERE (CD_LANCAMENTO = " & rsMestre_ENTRADA_FISCAL.Fields("CD_NOTA").Value & ")"
                                    .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                                    If .RecordCount > 0 Then
                                        Do Until .EOF
                                            st_Status.Text = "Aguarde... Gerando Registro O."
                                            Application.DoEvents()

                                            strWriter.Write("O") 'Intervalo entre 1 a 1
                                            strWriter.Write(";") 'Delimitador
                                            strWriter.Write(.Fields("CD_CENTRO_CUSTO").Value) 'RegO_CD_CENTRO_CUSTO
                                            strWriter.Write(";") 'Delimitador
                                            ' Here the O line ends right after the percentage,
                                            ' with no trailing ";".
                                            strWriter.Write(.Fields("NR_PERCENTUAL").Value) 'RegO_NR_PERCENTUAL
                                            strWriter.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                End With
                            End If

                            ' One progress step per issued note. The bar was reset to this pass's
                            ' RecordCount before the loop.
                            ProgressBar.Value = ProgressBar.Value + 1

                            .MoveNext()
                        Loop
                    End If
                End With

                'Fim das Notas de Entrada que servem para Outras Notas

                dt_Fim = Now

                ' Elapsed time from the start of this run, taken after both passes have finished
                ' writing.
                ts = dt_Fim.Subtract(dt_Inicio)

                ' The summary nodes are added at the root of the TreeView, so each run adds its
                ' own block below those of earlier runs, separated by an empty node.
                TreeView.Nodes.Add("Informações Arquivo Entrada.")
                TreeView.Nodes.Add("Arquivo Gerado: " + txt_Caminho_Arquivo.Text + "\" + st_CD_TIPO_ARQUIVO + ".txt")
                ' TotalMinutes and TotalSeconds each give the whole duration, not minutes plus the
                ' remaining seconds. For example, 90 seconds shows "1.500000 minutos e 90.000000
                ' segundos".
                TreeView.Nodes.Add("Tempo decorrido: " & ts.TotalMinutes.ToString("0.000000") & " minutos e " & ts.TotalSeconds.ToString("0.000000") & " segundos")
                ' "+" binds tighter than "&", so the two counts are added before being joined to
                ' the text: 10 entry notes and 3 issued notes show "13". rsMestre still holds the
                ' entry-note query at this point.
                TreeView.Nodes.Add("Número de Notas Geradas: " & rsMestre.RecordCount + rsMestre_ENTRADA_FISCAL.RecordCount)
                TreeView.Nodes.Add("Operação Concluída com Sucesso.")
                TreeView.Nodes.Add("")

                ' Since dt_Inicio is Static, this value is kept until the next call on this form
                ' sets it again at its start.
                dt_Inicio = Now

                ' Clears the elapsed span after it has been shown.
                ts = dt_Inicio.Subtract(dt_Inicio)
                ts = New TimeSpan()

                ' Resets the local working strings before the method ends.
                st_CD_TIPO_ARQUIVO = String.Empty
                CPFCNPJ_FORNECEDOR = String.Empty
                CPFCNPJ_FILIAL = String.Empty
                st_ExtensaoContabil = String.Empty
                st_DiretorioImportacao = String.Empty
                st_VL_TELEFONE = String.Empty

                ' Closing the writer flushes the buffered lines to Entradas.txt and releases the
                ' file.
                strWriter.Close()

                ' Each recordset is closed only if its State is 1 (open), then released. rsRegE_NF
                ' has no release step here, but it was already closed after each note's E lines.
                If rsMestre.State = 1 Then : rsMestre.Close()
                End If

                rsMestre = Nothing

                If rsRegD_NF.State = 1 Then : rsRegD_NF.Close()
                End If

                rsRegD_NF = Nothing

                If rsRegF_NF.State = 1 Then : rsRegF_NF.Close()
                End If

                rsRegF_NF = Nothing

                If rsRegG.State = 1 Then : rsRegG.Close()
                End If

                rsRegG = Nothing

                If rsRegO.State = 1 Then : rsRegO.Close()
                End If

                rsRegO = Nothing

                If rsMestre_ENTRADA_FISCAL.State = 1 Then : rsMestre_ENTRADA_FISCAL.Close()
                End If

                rsMestre_ENTRADA_FISCAL = Nothing

                ' Restores the idle UI: hides the progress bar, ends the loading indicator and
                ' sets the status back to "Pronto.".
                ProgressBar.Visible = False

                Call Procedures.Loading_Fim()

                st_Status.Text = "Pronto."

            Catch ex As Exception
                ' On any error, the writer is closed, so the lines written before the failure stay
                ' in the file. The loading indicator is ended to match the earlier Loading_Inicia.
                strWriter.Close()
                ProgressBar.Visible = False
                Call Procedures.Loading_Fim()
                ' The error text passed to Procedures.Trata_Erros adds the current method's name
                ' and the form name, so the report shows where the export failed.
                Call Procedures.Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            End Try
        End If
    End Sub

End Class
