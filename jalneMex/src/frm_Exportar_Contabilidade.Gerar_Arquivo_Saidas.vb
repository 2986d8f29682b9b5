' Builds Saidas.txt, a semicolon-separated export of outgoing notes for the company, branch and
' period typed on the form. Gerar_Arquivo_Saidas first validates the fields and opens one
' StreamWriter. It then writes A lines for entities and B lines for materials. Next comes one C
' header per invoice from the billing view, each followed by its D, F, G, H, O and R lines, and
' then C blocks for the notes of a second view with their D, F, G, H and O lines. Optional
' sections are switched on by X_REGISTRO_ flags in the company's export configuration, read
' through Busca_Campo_Tabela. Ten ADODB recordsets on the shared CnBanco connection are prepared
' once, and most are reopened for each note; the writer, progress bar and status label are shared
' by every section.
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entidades
Imports Mivorio.Empresaria.DBO
Imports Mivorio.Empresaria.DBO.Objetos
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresaria.DBO.Factory
Imports Mivorio.Empresarial.IntegracaoTributario.Utilitarios
Imports Mivorio.Empresarial.IntegracaoTributario.Objetos
Imports ADODB
Imports System.IO
Imports System.Security.Cryptography


Imports QAssinador
Imports System.Web.Services
Imports Ninject
Imports Ninject.Syntax
Imports System.Text
Imports Mivorio.Empresarial.IntegracaoTributario

Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

#Region "Arquivos"

    ''' <summary>
    ''' Reads the folder, date, company, branch, document-range and series boxes, writes one file
    ''' and appends a summary to the TreeView. The F, G, H, O and R flags are looked up again for
    ''' every note, so each note costs one configuration lookup per flag on top of its own detail
    ''' queries. Everything runs on the UI thread; only the DoEvents calls let the window repaint
    ''' during the run.
    ''' </summary>
    Private Sub Gerar_Arquivo_Saidas()
        '-------------------------------------------------
        'Dados para o arquivo e variáveis para Execução.
        '-------------------------------------------------
        Dim st_Nome_Arquivo_Entidades As String = "Saidas"
        ' The file name is fixed, so each run replaces the Saidas.txt left in that folder by the
        ' previous one.
        Dim st_Arquivo_Entidades As String = txt_Caminho_Arquivo.Text & "\" & st_Nome_Arquivo_Entidades & ".txt"

        '-----------------------------------------------------
        'Verifica se o Diretorio Informado Existe.
        '-----------------------------------------------------
        If Directory.Exists(txt_Caminho_Arquivo.Text) = False Then
            ' The folder is created before the fields are validated, so it exists even when the
            ' run is then refused.
            Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        '-----------------------------------------------------
        'Validação dos Campos.
        '-----------------------------------------------------
        If IsDate(txt_DtInicial.Text) = False Then
            ' Every check runs before the combined test below, so all invalid fields are marked in
            ' one pass instead of stopping at the first one.
            Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        ' IsDate and CDate both parse with the current culture, so the day and month order the
        ' user types must match the regional settings for the check and the later conversion to
        ' agree.
        If IsDate(txt_DtFinal.Text) = False Then
            Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If

        ' The company text that passes this check is used unchanged in every configuration lookup,
        ' in the note filter and in the B lines, so nothing else reshapes it before it reaches SQL
        ' or the file.
        If IsNumeric(txt_Empresa.Text) = False Then
            Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        ' The branch code is used only in the note filter further down; entities and materials are
        ' exported for every branch.
        If IsNumeric(txt_Filial.Text) = False Then
            Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        ' The date order is compared only when both dates parse, so CDate cannot fail here.
        If IsDate(txt_DtInicial.Text) = True And IsDate(txt_DtFinal.Text) = True Then
            ' Equal start and end dates pass this check and give a one-day range. The error is
            ' attached to the start-date box, not the end-date box.
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                Call Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
            End If
        End If

        '-----------------------------------------------------
        'Verifica Campos com Problemas
        '-----------------------------------------------------
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            ' MsgBox is modal, so the focus change below happens only after the user closes the
            ' warning.
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
            ' Seta_Foco_Erro receives the same ErrorProvider and the form, so it works from the
            ' marks set by the checks above.
            Call Seta_Foco_Erro(ErrorProvider, Me)
            ' The method leaves before the writer is opened, so a refused run touches no file.
            Exit Sub
        End If

        ' The writer is opened only after validation passes, so a refused run leaves any earlier
        ' file as it was. False overwrites an existing Saidas.txt. Encoding.Default is the system
        ' ANSI code page, not UTF-8.
        Dim sw_Arquivo As New StreamWriter(st_Arquivo_Entidades, False, System.Text.Encoding.Default)
        ' rs is reused for three queries in a row: entities, then materials, then invoice headers.
        ' After the run it still holds the invoice headers, and the summary reads its RecordCount.
        Dim rs As New Recordset
        ' Headers of the second set of notes, read after all invoice lines are written.
        Dim Rst_Notas As New Recordset
        ' CFOP rows for goods D lines, used in both passes; in the invoice pass it is keyed by
        ' CD_LANCAMENTO, in the second pass by CD_NOTA.
        Dim Rst_Notas_C As New Recordset
        ' Grouped service CFOP rows for the service D lines, used in the invoice pass only.
        Dim Rst_Notas_D As New Recordset
        ' Goods items for F lines in both passes.
        Dim Rst_Notas_Itens As New Recordset
        ' Service items for F lines, used in the invoice pass only.
        Dim Rst_Notas_Itens_Servicos As New Recordset
        ' PIS/COFINS rows for G lines in both passes.
        Dim Rst_Notas_F As New Recordset
        ' Tax-substitution rows for H lines in both passes.
        Dim Rst_Registro_H As New Recordset
        ' Cost-centre rows for O lines in both passes.
        Dim Rst_Registro_O As New Recordset
        ' Withheld-tax rows for R lines, used in the invoice pass only.
        Dim Rst_Registro_R As New Recordset

        ' Everything from here to the summary sits in one Try, so an error in any section ends the
        ' whole run and no later section or summary is written.
        Try

            ' st_SQL holds each query only until Open returns; most sections clear it right after.
            Dim st_SQL As String = ""
            ' st_Filtro first holds the entity filter and is later rebuilt as the note filter
            ' shared by both note passes.
            Dim st_Filtro As String = ""
            ' These variables are Strings. A numeric assignment stores the number's text, and that
            ' text is what gets written; 0 stores "0".
            Dim vl_Credito_D_I As String = 0
            ' D_I and D2_I hold the ICMS base difference of one D line. They are set per CFOP row
            ' and cleared after each D line is written.
            Dim vl_Credito_D2_I As String = 0
            ' B_I and B_U fill the two IPI credit columns of each C line and are cleared after
            ' every C line.
            Dim vl_Credito_B_I As String = 0
            Dim vl_Credito_B_U As String = 0
            ' The Debito pair fills the two difference columns of F lines.
            Dim vl_Debito_D_I As String = 0
            Dim vl_Debito_D2_I As String = 0
            ' The Itens pair fills the two IPI credit columns of F lines.
            Dim vl_Credito_Itens_U As String = 0
            Dim vl_Credito_Itens_I As String = 0
            ' Holds the digits-only number of the entity, customer or supplier, depending on the
            ' section that set it last.
            Dim st_NrCnpj_Baixa As String = ""
            ' Holds the digits-only branch number written on C and H lines; H rows overwrite it,
            ' and the next C line sets it again.
            Dim st_NrCnpj_Assinatura_Graficas As String = ""
            ' Digits-only phone written on A lines, cleared for every entity.
            Dim st_NrTelefone_Baixa As String = ""
            ' CFOP code with its accounting extension, rebuilt for every D, F, G and H row.
            Dim st_CFOP As String = ""
            ' Note observation cleaned for the C line, rebuilt for every note.
            Dim st_Complemento_Notas As String = ""

            ' The start time is taken at each call.
            Dim dt_Inicio As Date = Now
            ' Static keeps dt_Fim between calls, but it is always assigned before it is read, so
            ' only this run's end time is used.
            Static dt_Fim As Date
            ' Elapsed time of the run, shown in the summary.
            Dim ts As TimeSpan

            '-----------------------------------------------------
            'Verifica Registros para Gerar Arquivo Saídas.
            '-----------------------------------------------------
            With rs
                ' With a client-side cursor, ADO fetches the whole result and uses a static
                ' cursor, whatever cursor type Open asks for. That makes RecordCount the real row
                ' count. The method depends on it for the empty checks, the progress bar maximum
                ' and the final total. A server-side cursor can report -1.
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With Rst_Notas
                ' Same client-side setup as rs. Each of these recordsets is reused for every note
                ' and closed before it is opened again.
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With Rst_Notas_C
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With Rst_Notas_D
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With Rst_Notas_Itens
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With Rst_Notas_Itens_Servicos
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With Rst_Notas_F
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With Rst_Registro_H
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With Rst_Registro_O
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With Rst_Registro_R
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With rs
                ' Entities whose NR_CPFCNPJ is exactly this masked text are left out. No other
                ' filter applies to the entity list.
                st_Filtro = "(NR_CPFCNPJ <> '000.000.000-00')"

                ' No ORDER BY is given, so A lines follow whatever order the view returns.
                st_SQL = "SELECT CD_ENTIDADE, DS_ENTIDADE, DS_BAIRRO, NR_SEQUENCIAL, NR_CEP, NR_NUMERO, DS_HOME_PAGE, DS_EMAIL, NR_DDD, NR_TELEFONE, NR_FAX, NR_CELULAR, NR_CPFCNPJ, NR_IE, NR_IE_PRODUTOR_RURAL, DS_UF, DS_CIDADE, CD_CIDADE, CD_ATIVIDADE_FEDERAL, DS_ENDERECO, NR_CAIXAPOSTAL, DS_COMPLEMENTO, DS_OBS, X_PRODUTOR_RURAL FROM  DBO.SEL_ENTIDADES WHERE (" & st_Filtro & ")"
                ' Open runs synchronously, so with the client cursor RecordCount is ready as soon
                ' as it returns.
                .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                st_SQL = String.Empty
                ' The run stops here only when no entity at all matches, even if X_REGISTRO_A is
                ' off and no A lines would be written. The writer was already opened with
                ' overwrite, so an empty file is left in the folder.
                If .RecordCount = 0 Then
                    MsgBox("Nenhum Cliente Encontrado. Verifique seus Critérios de Pesquisa.", vbCritical, My.Application.Info.Title)
                    ' The writer is closed before leaving, so the empty file is released.
                    ' Loading_Inicia has not run yet, so there is no loading indicator to end.
                    Call sw_Arquivo.Close()
                    ' The run stops before any note query, so no C lines are written either.
                    Exit Sub
                End If

                ' Loading_Inicia is paired with Loading_Fim at the end of the Try and in the
                ' Catch, so both exits after this point end the indicator.
                Call Loading_Inicia()

                '-----------------------------------------------------
                'Inicia Gravação do Novo Arquivo das Entidades
                '-----------------------------------------------------
                If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_A", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then

                    ' The zero case already left the method above, so this is true whenever the
                    ' flag is on.
                    If .RecordCount > 0 Then
                        ' The status text is set once for the whole entity loop.
                        st_Status.Text = "Aguarde... Gerando Entidades."
                        ' DoEvents lets the status label and progress bar repaint. It also
                        ' processes any other queued input while the export is running.
                        Application.DoEvents()

                        ' The bar is shown here and hidden only at the end of the run or in the
                        ' Catch.
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ' Maximum is the row count and Value rises by one per row, so it reaches
                        ' Maximum exactly at the last row. Each section resets both before it
                        ' starts.
                        ProgressBar.Maximum = .RecordCount

                        ' Open leaves rs on its first row, so the loop starts with the first
                        ' entity and stops at EOF.
                        Do While Not .EOF

                            ' NR_CPFCNPJ must not be null here, because Replace on a DBNull raises
                            ' an exception that ends the run in the Catch. Removing dots, dashes
                            ' and slashes turns "12.345.678/0001-95" into 14 digits and
                            ' "123.456.789-09" into 11.
                            st_NrCnpj_Baixa = Replace(.Fields("NR_CPFCNPJ").Value, ".", "")
                            st_NrCnpj_Baixa = Replace(st_NrCnpj_Baixa, "-", "")
                            st_NrCnpj_Baixa = Replace(st_NrCnpj_Baixa, "/", "")

                            ' Cleared for each entity, so an entity with a null phone writes an
                            ' empty field and not the previous entity's number.
                            st_NrTelefone_Baixa = String.Empty
                            ' The phone is transformed only when present, because Replace and Mid
                            ' need a value.
                            If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then
                                ' Dashes are removed and the number is cut to its first 8
                                ' characters. "3333-4444" becomes "33334444", and "99999-8888"
                                ' becomes "99999888".
                                st_NrTelefone_Baixa = Mid(Replace(.Fields("NR_TELEFONE").Value, "-", ""), 1, 8)
                            End If

                            '------------------------------------------
                            'Grava o Arquivo das Entidades.
                            '------------------------------------------
                            Call sw_Arquivo.Write("A")
                            ' The A line opens with the record type, and every later field is
                            ' preceded by ';'.
                            Call sw_Arquivo.Write(";")
                            ' Strings.Left cuts text to fixed maximum widths (50, 40, 20, 15, 2,
                            ' 50 and 100 characters in this line). Shorter text is written
                            ' unchanged.
                            Call sw_Arquivo.Write(Strings.Left(.Fields("DS_ENTIDADE").Value, 50))
                            ' DS_ENTIDADE goes through Strings.Left with no null check, so a null
                            ' name ends the run in the Catch.
                            Call sw_Arquivo.Write(";")
                            ' Only a 14-digit number is typed 2. Every other length, including an
                            ' empty one, is typed 1.
                            Call sw_Arquivo.Write(IIf(Len(st_NrCnpj_Baixa) = 14, "2", "1"))
                            ' The type is decided by the stripped length: "12345678000195" has 14
                            ' characters and is typed 2; "12345678909" has 11 and is typed 1.
                            Call sw_Arquivo.Write(";")
                            ' The stripped number goes out without dots, dashes or slashes.
                            Call sw_Arquivo.Write(st_NrCnpj_Baixa)
                            Call sw_Arquivo.Write(";")
                            ' A single space, not an empty field, fills this column.
                            Call sw_Arquivo.Write(" ")
                            Call sw_Arquivo.Write(";")
                            ' DS_ENDERECO, DS_BAIRRO, DS_UF and DS_CIDADE also go through
                            ' Strings.Left without a null check, so a null in any of them ends the
                            ' run in the Catch.
                            Call sw_Arquivo.Write(Strings.Left(.Fields("DS_ENDERECO").Value, 40))
                            Call sw_Arquivo.Write(";")
                            ' Write of a DBNull field writes an empty string, so a nullable column
                            ' passed straight to Write gives an empty field, not an error.
                            ' Strings.Left and Replace, by contrast, need a non-null value. That
                            ' is why complement, e-mail and home page are checked first.
                            Call sw_Arquivo.Write(.Fields("NR_NUMERO").Value)
                            Call sw_Arquivo.Write(";")
                            ' The complement is the only address part checked for null before it
                            ' is cut to 20 characters.
                            If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then
                                Call sw_Arquivo.Write(Strings.Left(.Fields("DS_COMPLEMENTO").Value, 20))
                            End If
                            Call sw_Arquivo.Write(";")
                            ' The district is cut to 15 characters; longer names lose their end.
                            Call sw_Arquivo.Write(Strings.Left(.Fields("DS_BAIRRO").Value, 15))
                            Call sw_Arquivo.Write(";")
                            ' Only the first two characters of DS_UF are kept.
                            Call sw_Arquivo.Write(Strings.Left(.Fields("DS_UF").Value, 2))
                            Call sw_Arquivo.Write(";")
                            ' The city is cut to 50 characters.
                            Call sw_Arquivo.Write(Strings.Left(.Fields("DS_CIDADE").Value, 50))
                            Call sw_Arquivo.Write(";")
                            ' The postal code is written as stored, so any mask in the column
                            ' stays in the file.
                            Call sw_Arquivo.Write(.Fields("NR_CEP").Value)
                            Call sw_Arquivo.Write(";")
                            ' Area code and phone go in separate columns; the phone never includes
                            ' the area code here.
                            Call sw_Arquivo.Write(.Fields("NR_DDD").Value)
                            Call sw_Arquivo.Write(";")
                            ' Empty when the entity has no phone, because the variable was cleared
                            ' above.
                            Call sw_Arquivo.Write(st_NrTelefone_Baixa)
                            Call sw_Arquivo.Write(";")
                            ' True writes S. Any other value, including False, writes N.
                            Call sw_Arquivo.Write(IIf(.Fields("X_PRODUTOR_RURAL").Value = True, "S", "N"))
                            Call sw_Arquivo.Write(";")
                            ' The rural-producer registration is written whatever the S/N flag
                            ' says.
                            Call sw_Arquivo.Write(.Fields("NR_IE_PRODUTOR_RURAL").Value)
                            Call sw_Arquivo.Write(";")
                            ' The state registration is written as stored, including any text
                            ' value.
                            Call sw_Arquivo.Write(.Fields("NR_IE").Value)
                            Call sw_Arquivo.Write(";")
                            ' E-mail and home page are both cut to 100 characters after the null
                            ' check.
                            If Not IsDBNull(.Fields("DS_EMAIL").Value) Then
                                Call sw_Arquivo.Write(Strings.Left(.Fields("DS_EMAIL").Value, 100))
                            End If
                            Call sw_Arquivo.Write(";")
                            If Not IsDBNull(.Fields("DS_HOME_PAGE").Value) Then
                                Call sw_Arquivo.Write(Strings.Left(.Fields("DS_HOME_PAGE").Value, 100))
                            End If
                            Call sw_Arquivo.Write(";")
                            ' This line ends with a ';' before the line break, as do B, F and R
                            ' lines. C, D, G, H and O lines end on their last value.
                            Call sw_Arquivo.Write(.Fields("NR_SEQUENCIAL").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.WriteLine()

                            ' One step per entity; Maximum equals the entity count, so the bar
                            ' ends full.
                            ProgressBar.Value = ProgressBar.Value + 1
                            ' MoveNext advances rs; the loop ends when EOF is reached after the
                            ' last entity.
                            .MoveNext()
                        Loop
                    End If
                End If

                '-----------------------------------------------------
                'Inicia Gravação do Novo Arquivo dos Produtos
                '-----------------------------------------------------
                If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_B", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                    With rs
                        ' An ADODB recordset cannot be opened while it is still open, so rs is
                        ' closed before each new query. Inside this With, "." means rs again, and
                        ' the outer With rs stays in force until the end of the method.
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                        ' All materials are exported, not only those sold in the period. The
                        ' entity list above is likewise not limited by company, branch or period.
                        st_SQL = "SELECT CD_MATERIAL, DS_MATERIAL, CD_NCM, DS_ABREVIATURA, CD_GRUPO_MIVORIO_TRIBUTARIO  FROM DBO.SEL_MATERIAIS ORDER BY CD_MATERIAL"
                        ' Materials are ordered by CD_MATERIAL, so B lines appear in code order.
                        .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                        ' No materials means no B lines and no message; the run goes on to the
                        ' notes.
                        If .RecordCount > 0 Then
                            ProgressBar.Visible = True
                            ProgressBar.Value = 0
                            ProgressBar.Maximum = .RecordCount

                            ' The status is set once for the whole material loop.
                            st_Status.Text = "Aguarde... Gerando Registro B - Cadastro de Produtos."
                            Application.DoEvents()

                            Do While Not .EOF
                                '------------------------------------------
                                'Grava o Arquivo dos Produtos.
                                '------------------------------------------
                                Call sw_Arquivo.Write("B")
                                ' Each B line starts with the record type followed by the company
                                ' code.
                                Call sw_Arquivo.Write(";")
                                ' The company code is written exactly as typed in the text box.
                                ' Leading spaces or zeros that IsNumeric accepts go into the file
                                ' too.
                                Call sw_Arquivo.Write(txt_Empresa.Text)
                                Call sw_Arquivo.Write(";")
                                ' The material code is written as stored.
                                Call sw_Arquivo.Write(.Fields("CD_MATERIAL").Value)
                                Call sw_Arquivo.Write(";")
                                ' IsNumeric returns False for a null field, so a missing group
                                ' writes an empty column instead of raising an error.
                                If IsNumeric(.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value) = True Then
                                    Call sw_Arquivo.Write(.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value)
                                Else
                                    Call sw_Arquivo.Write("")
                                End If
                                Call sw_Arquivo.Write(";")
                                ' The description is written whole, with no width cap and no ';'
                                ' replacement, so it goes out exactly as stored; a null writes an
                                ' empty field.
                                Call sw_Arquivo.Write(.Fields("DS_MATERIAL").Value)
                                Call sw_Arquivo.Write(";")
                                If Not IsDBNull(.Fields("CD_NCM").Value) Then
                                    ' The 8-digit NCM is split 4.2.2, so "84713012" becomes
                                    ' "8471.30.12". A null NCM writes "9999.99.99". A shorter code
                                    ' yields shorter or empty parts instead of an error.
                                    Call sw_Arquivo.Write(Mid(.Fields("CD_NCM").Value, 1, 4) & "." & Mid(.Fields("CD_NCM").Value, 5, 2) & "." & Mid(.Fields("CD_NCM").Value, 7, 2))
                                Else
                                    ' This fixed NCM text stands in the column whenever CD_NCM is
                                    ' null.
                                    Call sw_Arquivo.Write("9999.99.99")
                                End If
                                Call sw_Arquivo.Write(";")
                                ' The abbreviation is written as stored; a null gives an empty
                                ' field.
                                Call sw_Arquivo.Write(.Fields("DS_ABREVIATURA").Value)
                                Call sw_Arquivo.Write(";")
                                ' The remaining B columns are fixed: 0, empty, 1, empty and empty.
                                Call sw_Arquivo.Write("0")
                                Call sw_Arquivo.Write(";")
                                Call sw_Arquivo.Write("")
                                Call sw_Arquivo.Write(";")
                                Call sw_Arquivo.Write("1")
                                Call sw_Arquivo.Write(";")
                                Call sw_Arquivo.Write("")
                                Call sw_Arquivo.Write(";")
                                Call sw_Arquivo.Write("")
                                Call sw_Arquivo.Write(";")
                                Call sw_Arquivo.WriteLine()

                                ' One step per material, so the bar ends full at the last B line.
                                ProgressBar.Value = ProgressBar.Value + 1
                                .MoveNext()
                            Loop
                        End If
                    End With
                End If

                ' This filter is built once and reused for
                ' SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS. Both views must therefore expose
                ' NR_DOCUMENTO, CD_EMPRESA, CD_FILIAL, DT_EMISSAO and CD_SERIE_NF. Company and
                ' branch are pasted in as typed, after the IsNumeric checks above.
                st_Filtro = "(NR_DOCUMENTO <> '')"
                ' The company filter uses the text box as typed, without quotes.
                st_Filtro = st_Filtro & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                ' The branch filter is added the same way.
                st_Filtro = st_Filtro & " AND (CD_FILIAL = " & txt_Filial.Text & ")"
                ' Dates are formatted as yyyy-MM-dd, so the SQL text does not depend on the user's
                ' regional settings. Both bounds are midnight. On the final day, only rows whose
                ' DT_EMISSAO has no time part fall inside BETWEEN.
                st_Filtro = st_Filtro & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)" & " AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                ' The document range is applied only when both bounds are numeric. A single filled
                ' bound is ignored, not used as an open range.
                If IsNumeric(txt_NrDocumento_Inicial.Text) = True And IsNumeric(txt_NrDocumento_Final.Text) = True Then
                    ' Both bounds go into BETWEEN as typed and unquoted. Example: 100 and 150 add
                    ' "NR_DOCUMENTO BETWEEN 100 AND 150". Leaving the start box runs
                    ' txt_NrDocumento_Inicial_Validating, which copies the start into the end box,
                    ' so typing only a start gives a single-document filter.
                    st_Filtro = st_Filtro & " AND (NR_DOCUMENTO BETWEEN " & txt_NrDocumento_Inicial.Text & " AND " & txt_NrDocumento_Final.Text & ")"
                End If

                ' A numeric series adds an equality filter; an empty or non-numeric box means
                ' every series.
                If IsNumeric(txt_SerieNF.Text) = True Then
                    st_Filtro = st_Filtro & " AND (CD_SERIE_NF = " & txt_SerieNF.Text & ")"
                End If

                With rs
                    ' rs still holds the materials or the entities here, so it is closed before
                    ' the invoice query.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                    ' Invoice headers come sorted by NR_DOCUMENTO, which sets the order of C
                    ' blocks in the file.
                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO WHERE (" & st_Filtro & ") ORDER BY NR_DOCUMENTO"
                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    st_SQL = String.Empty

                    '-----------------------------------------------------
                    'Grava o Arquivo Saídas.
                    '-----------------------------------------------------
                    If .RecordCount > 0 Then
                        ' The status label says C, but the same loop also writes every detail
                        ' section of each note.
                        st_Status.Text = "Aguarde... Gerando Registro C."
                        Application.DoEvents()

                        ' The bar restarts with the invoice count as Maximum; it restarts again
                        ' for the second pass.
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount

                        ' Each pass of this loop writes one C line and then all of that note's
                        ' detail lines.
                        Do While Not .EOF
                            '------------------------------------------
                            'Ajusta Número de Identificação da Entidade
                            '------------------------------------------
                            st_NrCnpj_Baixa = Replace(.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", "")
                            st_NrCnpj_Baixa = Replace(st_NrCnpj_Baixa, "-", "")
                            st_NrCnpj_Baixa = Replace(st_NrCnpj_Baixa, "/", "")

                            '------------------------------------------
                            'Ajusta Número de Identificação da Filial
                            '------------------------------------------
                            st_NrCnpj_Assinatura_Graficas = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                            st_NrCnpj_Assinatura_Graficas = Replace(st_NrCnpj_Assinatura_Graficas, "-", "")
                            st_NrCnpj_Assinatura_Graficas = Replace(st_NrCnpj_Assinatura_Graficas, "/", "")

                            ' Cleared for each note, so a note with no DS_OBS writes an empty
                            ' field, not the previous note's text.
                            st_Complemento_Notas = String.Empty
                            ' Replace needs a value, so the null check comes first; the ';'
                            ' replacement below then runs on the empty string too.
                            If Not IsDBNull(.Fields("DS_OBS").Value) Then
                                ' vbNewLine is CR+LF only, so a lone CR or LF inside DS_OBS is
                                ' written through unchanged. Semicolons become dashes so the free
                                ' text cannot add a field to the C line.
                                st_Complemento_Notas = Replace(.Fields("DS_OBS").Value, vbNewLine, " ")
                            End If
                            st_Complemento_Notas = Replace(st_Complemento_Notas, ";", "-")

                            '------------------------------------------
                            'Trata Campos Referente a IPI.
                            '------------------------------------------
                            If .Fields("VL_BASE_IPI").Value = 0 Then
                                ' A note with no IPI base copies its total into the U column.
                                ' Example: VL_TOTAL 1500 with VL_BASE_IPI 0 puts the text of 1500,
                                ' in the current culture's decimal form, into that column.
                                vl_Credito_B_U = .Fields("VL_TOTAL").Value
                            Else
                                vl_Credito_B_I = 0
                            End If

                            ' Status 4 clears both IPI columns after the step above, so this check
                            ' must stay after it.
                            If .Fields("CD_STATUS").Value = 4 Then
                                vl_Credito_B_U = 0
                                vl_Credito_B_I = 0
                            End If

                            '------------------------------------------
                            'Grava o Arquivo Nota Saída.
                            '------------------------------------------
                            Call sw_Arquivo.Write("C")
                            ' The C line opens with the record type; every later field is preceded
                            ' by ';'.
                            Call sw_Arquivo.Write(";")
                            ' The branch number comes first, the customer number second.
                            Call sw_Arquivo.Write(st_NrCnpj_Assinatura_Graficas)
                            Call sw_Arquivo.Write(";")
                            ' Stripped customer number, 14 digits for a company or 11 for a person
                            ' when the stored mask is complete.
                            Call sw_Arquivo.Write(st_NrCnpj_Baixa)
                            Call sw_Arquivo.Write(";")
                            ' The document number fills two consecutive columns.
                            Call sw_Arquivo.Write(.Fields("NR_DOCUMENTO").Value)
                            ' Second copy of the document number.
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("NR_DOCUMENTO").Value)
                            Call sw_Arquivo.Write(";")
                            ' "NF/NFE" is written as "NF". Any other species is copied as stored.
                            If .Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then
                                Call sw_Arquivo.Write("NF")
                            Else
                                ' Any species other than "NF/NFE" is written as stored, including
                                ' "NFS".
                                Call sw_Arquivo.Write(.Fields("DS_ESPECIE_NF").Value)
                            End If
                            ' The series follows the species.
                            Call sw_Arquivo.Write(";")
                            ' For species NFS the series gets an "S" prefix, so series 1 is
                            ' written as "S1".
                            If .Fields("DS_ESPECIE_NF").Value <> "NFS" Then
                                ' Goods species write the stored DANFE series, with no prefix.
                                Call sw_Arquivo.Write(.Fields("NR_SERIE_DANFE").Value)
                            Else
                                Call sw_Arquivo.Write("S" & .Fields("NR_SERIE_DANFE").Value)
                            End If
                            ' The series is followed by an empty column before the date.
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("")
                            Call sw_Arquivo.Write(";")
                            ' The date is written as dd-MM-yyyy. In a .NET custom format the dash
                            ' is a literal, so regional settings do not change it.
                            Call sw_Arquivo.Write(Format(.Fields("DT_EMISSAO").Value, "dd-MM-yyyy"))
                            ' The date is followed by the three value columns that depend on
                            ' status.
                            Call sw_Arquivo.Write(";")
                            ' Only CD_STATUS 2 exports the note's total, IPI base and IPI value;
                            ' any other status writes 0 in these columns. The D lines apply the
                            ' same rule using the header status.
                            If .Fields("CD_STATUS").Value = 2 Then
                                ' Write of a Decimal uses the writer's current culture, so 1234.5
                                ' is written as "1234,5" under pt-BR and "1234.5" under en-US,
                                ' with no group separator. Every numeric field written straight
                                ' from a recordset follows this rule.
                                Call sw_Arquivo.Write(.Fields("VL_TOTAL").Value)
                            Else
                                ' The literal "0" does not depend on culture, unlike the stored
                                ' values written for status 2.
                                Call sw_Arquivo.Write("0")
                            End If
                            Call sw_Arquivo.Write(";")
                            If .Fields("CD_STATUS").Value = 2 Then
                                ' IPI base under the same status rule as the total.
                                Call sw_Arquivo.Write(.Fields("VL_BASE_IPI").Value)
                            Else
                                Call sw_Arquivo.Write("0")
                            End If
                            Call sw_Arquivo.Write(";")
                            If .Fields("CD_STATUS").Value = 2 Then
                                ' Vl_IPI reads the VL_IPI column; ADO matches field names without
                                ' regard to case.
                                Call sw_Arquivo.Write(.Fields("Vl_IPI").Value)
                            Else
                                Call sw_Arquivo.Write("0")
                            End If
                            Call sw_Arquivo.Write(";")
                            ' B_I and B_U are Strings, so Write prints their stored text; "0" when
                            ' no rule above set them.
                            Call sw_Arquivo.Write(vl_Credito_B_I)
                            Call sw_Arquivo.Write(";")
                            ' Holds the total when the note has no IPI base and its status is not
                            ' 4; otherwise "0".
                            Call sw_Arquivo.Write(vl_Credito_B_U)
                            Call sw_Arquivo.Write(";")
                            ' "ISENTO" in NR_IE_CLIENTE writes 0. Any other text writes 1.
                            Call sw_Arquivo.Write(IIf(.Fields("NR_IE_CLIENTE").Value = "ISENTO", "0", "1"))
                            ' A null NR_IE_CLIENTE makes the comparison fail in IIf, which
                            ' evaluates its arguments before choosing.
                            Call sw_Arquivo.Write(";")
                            ' A fixed 0 column follows the IE indicator.
                            Call sw_Arquivo.Write("0")
                            Call sw_Arquivo.Write(";")
                            ' State and city of the customer, written as stored.
                            Call sw_Arquivo.Write(.Fields("DS_UF").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("DS_CIDADE").Value)
                            Call sw_Arquivo.Write(";")
                            ' Cleaned observation: CR+LF turned into spaces and ';' turned into
                            ' '-'.
                            Call sw_Arquivo.Write(st_Complemento_Notas)
                            Call sw_Arquivo.Write(";")
                            ' CD_SINTEGRA is written as stored.
                            Call sw_Arquivo.Write(.Fields("CD_SINTEGRA").Value)
                            Call sw_Arquivo.Write(";")
                            ' A fixed "P" column follows the SINTEGRA code.
                            Call sw_Arquivo.Write("P")
                            Call sw_Arquivo.Write(";")
                            ' Freight code written as stored.
                            Call sw_Arquivo.Write(.Fields("CD_FRETE").Value)
                            Call sw_Arquivo.Write(";")
                            ' A single space fills this column.
                            Call sw_Arquivo.Write(" ")
                            Call sw_Arquivo.Write(";")
                            ' Status 2 writes N and every other status writes S.
                            If .Fields("CD_STATUS").Value = 2 Then
                                Call sw_Arquivo.Write("N")
                            Else
                                Call sw_Arquivo.Write("S")
                            End If
                            Call sw_Arquivo.Write(";")
                            ' Fixed columns follow: "N", a space and "0".
                            Call sw_Arquivo.Write("N")
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(" ")
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("0")
                            Call sw_Arquivo.Write(";")
                            ' Discount, then a fixed 0, then freight, insurance and other charges,
                            ' all in the current culture's number format.
                            Call sw_Arquivo.Write(.Fields("VL_DESCONTO").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("0")
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("VL_FRETE").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("VL_SEGURO").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("VL_OUTRAS").Value)
                            Call sw_Arquivo.Write(";")
                            ' A fixed 1 sits before the NF-e access key.
                            Call sw_Arquivo.Write("1")
                            Call sw_Arquivo.Write(";")
                            ' The access key is written as stored; a null key gives an empty
                            ' column.
                            Call sw_Arquivo.Write(.Fields("NR_CHAVE_NFE").Value)
                            Call sw_Arquivo.Write(";")
                            ' An empty column and a fixed 0 come before the payment type.
                            Call sw_Arquivo.Write("")
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("0")
                            Call sw_Arquivo.Write(";")
                            ' The payment type is the last column, with no trailing ';'.
                            Call sw_Arquivo.Write(.Fields("CD_TIPO_PAGAMENTO").Value)
                            ' WriteLine adds the line break; the C line has no trailing ';'.
                            Call sw_Arquivo.WriteLine()

                            ' The U column is set only when the IPI base is zero. Without this
                            ' reset, a following note with a non-zero base would repeat the total
                            ' of the last note that had a zero base.
                            vl_Credito_B_U = 0
                            vl_Credito_B_I = 0

                            ' Rst_Notas_C is reopened for every invoice; the State check closes
                            ' the previous note's rows first.
                            With Rst_Notas_C
                                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                ' Every D, F, G, H, O and R line of a note is written right after
                                ' that note's C line and before the next C line. None of these
                                ' lines carries the document number, so their place in the file is
                                ' the only link to their header. Any new section must be written
                                ' inside this same loop iteration.
                                st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CFOP WHERE (CD_LANCAMENTO = " & rs.Fields("CD_LANCAMENTO").Value & ")"
                                ' Every detail query of this invoice pass is keyed by rs's
                                ' CD_LANCAMENTO, read here from the outer recordset while the
                                ' inner With points at Rst_Notas_C.
                                .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                '------------------------------------------
                                'Grava o Arquivo Nota Saída.
                                '------------------------------------------
                                If .RecordCount > 0 Then
                                    ' No CFOP rows means no goods D lines for this note.
                                    Do While Not .EOF
                                        ' The status is set for each CFOP row, so the label
                                        ' repaints once per D line.
                                        st_Status.Text = "Aguarde... Gerando Registro D - Produtos."
                                        Application.DoEvents()

                                        ' Ds_CFOP reads the DS_CFOP column; dots are removed
                                        ' before the extension is appended.
                                        st_CFOP = Replace(.Fields("Ds_CFOP").Value, ".", "")

                                        ' CD_TIPO_PAGAMENTO 0 appends DS_EXTENSAO_CONTABIL_AVISTA,
                                        ' and 1 or 2 append DS_EXTENSAO_CONTABIL. Any other value
                                        ' leaves the code with no extension. Example: "5.102" with
                                        ' extension "01" becomes "510201" once dots and spaces are
                                        ' removed.
                                        Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                            ' Payment type 0 takes the cash extension.
                                            Case 0
                                                st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                            ' Types 1 and 2 share the same extension.
                                            Case 1
                                                st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            Case 2
                                                st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                        End Select

                                        st_CFOP = Replace(st_CFOP, " ", "")

                                        ' When the ICMS base equals the accounting value, both
                                        ' difference columns are zero. Otherwise the difference
                                        ' goes into one of them. Example: VL_CONTABIL 1000 and
                                        ' VL_BASE_ICMS 600 leave 400, which goes into D_I when
                                        ' CD_INTF_BASE_ICMS is 1 and into D2_I for any other
                                        ' value.
                                        If .Fields("VL_BASE_ICMS").Value = .Fields("VL_CONTABIL").Value Then
                                            ' Equal base and accounting value clear both
                                            ' difference columns.
                                            vl_Credito_D_I = 0
                                            vl_Credito_D2_I = 0
                                        End If

                                        ' Only a real difference is split between the two columns.
                                        If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then
                                            '-----------------------------------
                                            'Trata Cliente com Isenções
                                            '-----------------------------------
                                            If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                                ' The subtraction is numeric and its result is
                                                ' stored as text in a String; a base larger than the
                                                ' accounting value gives a negative figure.
                                                vl_Credito_D_I = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                                vl_Credito_D2_I = 0
                                            Else
                                                ' Any CD_INTF_BASE_ICMS other than 1 sends the
                                                ' difference to D2_I.
                                                vl_Credito_D2_I = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                                vl_Credito_D_I = 0
                                            End If
                                        End If

                                        ' The status is read from the note header in rs, not from
                                        ' the CFOP row. This check must stay after the difference
                                        ' calculation, because status 4 overrides whatever was
                                        ' computed.
                                        If rs.Fields("CD_STATUS").Value = 4 Then
                                            ' Header status 4 zeroes both differences for every D
                                            ' line of the note.
                                            vl_Credito_D2_I = 0
                                            vl_Credito_D_I = 0
                                        End If

                                        '------------------------------------------
                                        'Grava o Arquivo Nota Saída.
                                        '------------------------------------------
                                        Call sw_Arquivo.Write("D")
                                        ' The D line opens with the record type and the CFOP built
                                        ' above.
                                        Call sw_Arquivo.Write(";")
                                        Call sw_Arquivo.Write(st_CFOP)
                                        Call sw_Arquivo.Write(";")
                                        ' Goods D lines carry the fixed type 1 in this column.
                                        Call sw_Arquivo.Write("1")
                                        Call sw_Arquivo.Write(";")

                                        ' vl_Contabil holds the row's VL_CONTABIL as Object, so a
                                        ' zero is written as plain "0" below instead of a
                                        ' formatted "0,0000".
                                        Dim vl_Contabil As Object = If(Rst_Notas_C.Fields("VL_CONTABIL").Value = 0, 0, Rst_Notas_C.Fields("VL_CONTABIL").Value)
                                        ' Header status 2 is the only one that writes the
                                        ' accounting value; every other status writes 0.
                                        If rs.Fields("CD_STATUS").Value = 2 Then
                                            If vl_Contabil = 0 Then
                                                Call sw_Arquivo.Write("0")
                                            Else
                                                ' N4 uses the current culture's group and decimal
                                                ' separators, and then every dot is removed. Under
                                                ' pt-BR, 1234.5 gives "1.234,5000" and then
                                                ' "1234,5000". Under en-US it gives "1,234.5000" and
                                                ' then "1,2345000".
                                                Call sw_Arquivo.Write(Convert.ToDecimal(vl_Contabil).ToString("N4").Replace(".", ""))
                                            End If
                                        Else
                                            Call sw_Arquivo.Write("0")
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        ' The ICMS base also depends on header status 2.
                                        If rs.Fields("CD_STATUS").Value = 2 Then
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_ICMS").Value)
                                        Else
                                            Call sw_Arquivo.Write("0")
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        ' Unlike the base and value beside it, the ICMS rate on
                                        ' these D lines is written for every status. The D lines
                                        ' of the second query write 0 for the rate unless the
                                        ' status is 2.
                                        Call sw_Arquivo.Write(.Fields("AL_ICMS").Value)
                                        Call sw_Arquivo.Write(";")
                                        If rs.Fields("CD_STATUS").Value = 2 Then
                                            ' The ICMS value follows the same status rule as the
                                            ' base.
                                            Call sw_Arquivo.Write(.Fields("VL_ICMS").Value)
                                        Else
                                            Call sw_Arquivo.Write("0")
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        ' D_I is written as the text stored by the subtraction,
                                        ' "0" when no difference applies.
                                        Call sw_Arquivo.Write(vl_Credito_D_I)
                                        Call sw_Arquivo.Write(";")
                                        ' The String is compared with 0 numerically, so "0" takes
                                        ' the plain branch and any difference takes the N2 branch.
                                        If vl_Credito_D2_I = 0 Then
                                            Call sw_Arquivo.Write("0")
                                        Else
                                            ' Same culture rule as above, with two decimals: under
                                            ' pt-BR, 400 is written as "400,00". The D_I column
                                            ' just before it is written as stored, without this
                                            ' formatting.
                                            Call sw_Arquivo.Write(Convert.ToDecimal(vl_Credito_D2_I).ToString("N2").Replace(".", ""))
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        ' A fixed 0 precedes the accounting table code.
                                        Call sw_Arquivo.Write("0")
                                        Call sw_Arquivo.Write(";")
                                        ' CD_TABELA_CONTABIL closes the D line.
                                        Call sw_Arquivo.Write(.Fields("CD_TABELA_CONTABIL").Value)
                                        Call sw_Arquivo.WriteLine()
                                        '---------------------------------------
                                        'Zera Variáveis para o Próximo Registro.
                                        '---------------------------------------
                                        vl_Credito_D_I = 0
                                        vl_Credito_D2_I = 0

                                        ' Advances to the next CFOP row of the same note.
                                        .MoveNext()
                                    Loop
                                End If
                            End With

                            ' Service D lines are written after all goods D lines of the same
                            ' note.
                            With Rst_Notas_D
                                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                ' Service rows are summed per CFOP, extension, payment type,
                                ' status, ISS rate and accounting table. One D line is written per
                                ' distinct combination, not per service item.
                                st_SQL = "SELECT CD_LANCAMENTO, DS_CFOP, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, CD_TIPO_PAGAMENTO, SUM(VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(VL_CONTABIL) AS VL_CONTABIL, CD_INTF_BASE_ICMS, CD_STATUS, AL_ISS, CD_TABELA_CONTABIL FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CFOP_SERVICOS WHERE (CD_LANCAMENTO = " & rs.Fields("CD_LANCAMENTO").Value & ")" & " GROUP BY CD_LANCAMENTO, DS_CFOP, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, CD_TIPO_PAGAMENTO, " & " CD_INTF_BASE_ICMS, CD_STATUS, AL_ISS, CD_TABELA_CONTABIL"
                                ' CD_LANCAMENTO is grouped too, so every returned row belongs to
                                ' the current invoice.
                                .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                '------------------------------------------
                                'Grava o Arquivo Nota Saída.
                                '------------------------------------------
                                If .RecordCount > 0 Then
                                    ' No service rows means no service D lines for this note.
                                    Do While Not .EOF
                                        st_Status.Text = "Aguarde... Gerando Registro D - Serviços."
                                        Application.DoEvents()

                                        ' Same CFOP and extension rule as the goods D lines.
                                        st_CFOP = Replace(.Fields("DS_CFOP").Value, ".", "")
                                        Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                            Case 0
                                                st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                            Case 1
                                                st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            Case 2
                                                st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                        End Select
                                        st_CFOP = Replace(st_CFOP, " ", "")

                                        If .Fields("VL_BASE_ICMS").Value = .Fields("VL_CONTABIL").Value Then
                                            vl_Credito_D_I = 0
                                            vl_Credito_D2_I = 0
                                        End If

                                        If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then
                                            '-----------------------------------
                                            'Trata Cliente com Isenções
                                            '-----------------------------------
                                            If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                                vl_Credito_D_I = 0
                                                vl_Credito_D2_I = 0
                                            Else
                                                vl_Credito_D2_I = 0
                                                vl_Credito_D_I = 0
                                            End If
                                        End If

                                        If rs.Fields("CD_STATUS").Value = 4 Then
                                            vl_Credito_D2_I = 0
                                            vl_Credito_D_I = 0
                                        End If

                                        '------------------------------------------
                                        'Grava o Arquivo Nota Saída.
                                        '------------------------------------------
                                        Call sw_Arquivo.Write("D")
                                        Call sw_Arquivo.Write(";")
                                        Call sw_Arquivo.Write(st_CFOP)
                                        Call sw_Arquivo.Write(";")

                                        ' Writes 3 when the count of TBL_NOTAS_FATURAMENTO_ITENS
                                        ' rows for this CD_LANCAMENTO is above zero, and 2
                                        ' otherwise. The goods D lines above always write 1. The
                                        ' count is repeated for every service D line of the same
                                        ' note.
                                        If Busca_Count("TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & rs.Fields("CD_LANCAMENTO").Value) > 0 Then
                                            ' 3 marks a note that also has goods items; 2 marks a
                                            ' note with services only.
                                            Call sw_Arquivo.Write("3")
                                        Else
                                            Call sw_Arquivo.Write("2")
                                        End If
                                        Call sw_Arquivo.Write(";")

                                        ' Same zero handling and N4 formatting as the goods D
                                        ' lines, using the grouped VL_CONTABIL sum.
                                        Dim vl_Contabil As Object = If(Rst_Notas_D.Fields("VL_CONTABIL").Value = 0, 0, Rst_Notas_D.Fields("VL_CONTABIL").Value)
                                        If rs.Fields("CD_STATUS").Value = 2 Then
                                            If vl_Contabil = 0 Then
                                                Call sw_Arquivo.Write("0")
                                            Else
                                                Call sw_Arquivo.Write(Convert.ToDecimal(vl_Contabil).ToString("N4").Replace(".", ""))
                                            End If
                                        Else
                                            Call sw_Arquivo.Write("0")
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        ' Only header status 2 writes the service base; other
                                        ' statuses write 0.
                                        If rs.Fields("CD_STATUS").Value = 2 Then
                                            ' For services the accounting value fills the base
                                            ' column, so base and accounting value are equal on
                                            ' every service D line.
                                            Call sw_Arquivo.Write(.Fields("VL_CONTABIL").Value)
                                        Else
                                            Call sw_Arquivo.Write("0")
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        ' AL_ISS fills the column that holds AL_ICMS on goods D
                                        ' lines, and it is written for every status.
                                        Call sw_Arquivo.Write(.Fields("AL_ISS").Value)
                                        Call sw_Arquivo.Write(";")
                                        If rs.Fields("CD_STATUS").Value = 2 Then
                                            ' The ISS value is derived here, not read from the
                                            ' database. Example: 1000 at AL_ISS 5 gives 50. The
                                            ' Standard format adds two decimals and group
                                            ' separators of the current culture, so it is "50,00"
                                            ' under pt-BR and "50.00" under en-US.
                                            Call sw_Arquivo.Write(Format(CDbl(.Fields("VL_CONTABIL").Value * (.Fields("AL_ISS").Value) / 100), "Standard"))
                                        Else
                                            ' A status other than 2 writes 0 for the derived ISS
                                            ' value.
                                            Call sw_Arquivo.Write("0")
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        Call sw_Arquivo.Write(vl_Credito_D_I)
                                        Call sw_Arquivo.Write(";")
                                        If vl_Credito_D2_I = 0 Then
                                            Call sw_Arquivo.Write("0")
                                        Else
                                            Call sw_Arquivo.Write(Convert.ToDecimal(vl_Credito_D2_I).ToString("N2").Replace(".", ""))
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        Call sw_Arquivo.Write("0")
                                        Call sw_Arquivo.Write(";")
                                        ' The accounting table code closes the service D line.
                                        Call sw_Arquivo.Write(.Fields("CD_TABELA_CONTABIL").Value)
                                        Call sw_Arquivo.WriteLine()
                                        '---------------------------------------
                                        'Zera Variáveis para o Próximo Registro.
                                        '---------------------------------------
                                        vl_Credito_D_I = 0
                                        vl_Credito_D2_I = 0

                                        .MoveNext()
                                    Loop
                                End If
                            End With

                            '------------------------------------------
                            'Inicia Gravação do Registro F
                            '------------------------------------------
                            If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_F", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                ' Items are read only when the company enables F; otherwise both F
                                ' sections and the reset after them are skipped for this note.
                                With Rst_Notas_Itens
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    ' Goods items of the note, ordered by CD_MATERIAL. Each one
                                    ' becomes an F line with the same CFOP rule as the D lines.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_ITENS WHERE (CD_LANCAMENTO = " & rs.Fields("CD_LANCAMENTO").Value & ") ORDER BY CD_MATERIAL"
                                    ' Goods items of the current invoice, keyed by rs's
                                    ' CD_LANCAMENTO.
                                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                    st_SQL = String.Empty
                                    ' The status is set once per note, before the rows are
                                    ' checked, so it shows even when the note has no items.
                                    st_Status.Text = "Aguarde... Gerando Registro F - Itens Notas Faturamento."
                                    Application.DoEvents()

                                    ' No items means no goods F lines; the recordset is still
                                    ' closed below.
                                    If .RecordCount > 0 Then
                                        Do While Not .EOF
                                            '-----------------------------------
                                            'Trata Cliente com Isenções
                                            '-----------------------------------
                                            If .Fields("VL_BASE_ICMS").Value = .Fields("VL_TOTAL").Value Then
                                                ' Example: VL_TOTAL 800 and VL_BASE_ICMS 800 clear
                                                ' both columns.
                                                vl_Debito_D_I = 0
                                                vl_Debito_D2_I = 0
                                            End If

                                            ' When they differ, the difference is taken from
                                            ' VL_CONTABIL. Example: VL_CONTABIL 800 and
                                            ' VL_BASE_ICMS 500 give 300, which goes into D_I when
                                            ' CD_INTF_BASE_ICMS is 1 and into D2_I otherwise.
                                            If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_TOTAL").Value Then
                                                '-----------------------------------
                                                'Trata Cliente com Isenções
                                                '-----------------------------------
                                                If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                                    vl_Debito_D_I = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                                    vl_Debito_D2_I = 0
                                                Else
                                                    vl_Debito_D2_I = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                                    vl_Debito_D_I = 0
                                                End If
                                            End If

                                            ' Header status 4 clears both differences after they
                                            ' were computed, so this must stay below the
                                            ' calculation.
                                            If rs.Fields("CD_STATUS").Value = 4 Then
                                                vl_Debito_D2_I = 0
                                                vl_Debito_D_I = 0
                                            End If

                                            '------------------------------------------
                                            'Trata Campos Referente a IPI.
                                            '------------------------------------------
                                            If .Fields("VL_BASE_IPI").Value = 0 Then
                                                ' An item with no IPI base copies its total into the
                                                ' U column of its F line.
                                                vl_Credito_Itens_U = .Fields("VL_TOTAL").Value
                                            Else
                                                vl_Credito_Itens_I = 0
                                            End If

                                            ' Header status 4 clears both IPI credit columns of
                                            ' every item, after the step above.
                                            If rs.Fields("CD_STATUS").Value = 4 Then
                                                vl_Credito_Itens_U = 0
                                                vl_Credito_Itens_I = 0
                                            End If

                                            ' Same CFOP and extension rule as the D lines.
                                            st_CFOP = Replace(.Fields("DS_CFOP").Value, ".", "")

                                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                                Case 0
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                                Case 1
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                                Case 2
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            End Select
                                            st_CFOP = Replace(st_CFOP, " ", "")

                                            ' The F line opens with the record type, the item code
                                            ' and the CFOP.
                                            Call sw_Arquivo.Write("F")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_ITEM").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(st_CFOP)
                                            Call sw_Arquivo.Write(";")
                                            ' Material code links the F line to a B line.
                                            Call sw_Arquivo.Write(.Fields("CD_MATERIAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Invoice items write DS_SITTRIBUTARIA here, while
                                            ' items of the second query write CD_SITTRIBUTARIA in
                                            ' the same column.
                                            Call sw_Arquivo.Write(.Fields("DS_SITTRIBUTARIA").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Trim removes leading and trailing spaces, so a
                                            ' padded unit is written without them.
                                            Call sw_Arquivo.Write(Trim(.Fields("DS_UNIDADE").Value))
                                            Call sw_Arquivo.Write(";")
                                            ' Quantity, unit price and total are written in the
                                            ' current culture's number format.
                                            Call sw_Arquivo.Write(.Fields("NR_QUANTIDADE").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_UNITARIO").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_TOTAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' ICMS base, rate and value, written as stored.
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_ICMS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_ICMS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_ICMS").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' The two difference columns computed above.
                                            Call sw_Arquivo.Write(vl_Debito_D_I)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(vl_Debito_D2_I)
                                            Call sw_Arquivo.Write(";")
                                            ' IPI base, rate and value, written as stored.
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_IPI").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_IPI").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_IPI").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' The two IPI credit columns computed above.
                                            Call sw_Arquivo.Write(vl_Credito_Itens_I)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(vl_Credito_Itens_U)
                                            Call sw_Arquivo.Write(";")
                                            ' Five empty columns separate the IPI credits from the
                                            ' substitution values.
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            ' Substitution base, margin and value, then discount
                                            ' and other charges.
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_ICMS_SUBST").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_MARGEM_SUBST").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_ICMS_SUBST").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_DESCONTO").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_OUTRAS").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' A fixed 1 follows the other charges.
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            ' Ten empty columns close the goods F line.
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.WriteLine()

                                            ' Advances to the next item of the same note.
                                            .MoveNext()
                                        Loop
                                    End If
                                    ' Closed explicitly here. The State check at the next note
                                    ' therefore finds it closed.
                                    .Close()
                                End With
                                ' The service F lines below write these same four variables but
                                ' never compute them, so this reset is what makes them write 0.
                                ' Within one note's goods items the values are not cleared between
                                ' rows; they are cleared here, once all item lines of the note are
                                ' out.
                                vl_Credito_Itens_I = 0
                                ' The reset runs once per note, after all goods item lines and
                                ' before the service items.
                                vl_Credito_Itens_U = 0
                                vl_Debito_D2_I = 0
                                vl_Debito_D_I = 0
                                '--------------------------------------
                                'Grava Dados Referente a Serviços
                                '--------------------------------------
                                With Rst_Notas_Itens_Servicos
                                    ' Service items are read only inside the F flag check, so a
                                    ' company without F gets neither kind of item line.
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    ' Service items share the F layout with goods items, ordered
                                    ' by CD_MATERIAL.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_SERVICOS WHERE (CD_LANCAMENTO = " & rs.Fields("CD_LANCAMENTO").Value & ") ORDER BY CD_MATERIAL"
                                    ' Service items of the current invoice, keyed by rs's
                                    ' CD_LANCAMENTO.
                                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                    st_SQL = String.Empty
                                    ' The status is set once per note, before the rows are
                                    ' checked.
                                    st_Status.Text = "Aguarde... Gerando Registro F - Servicos Notas Faturamento."
                                    Application.DoEvents()

                                    If .RecordCount > 0 Then
                                        Do While Not .EOF
                                            ' Same CFOP and extension rule as the goods F lines.
                                            st_CFOP = Replace(.Fields("DS_CFOP").Value, ".", "")

                                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                                Case 0
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                                Case 1
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                                Case 2
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            End Select

                                            st_CFOP = Replace(st_CFOP, " ", "")

                                            ' The service F line opens with the record type, item
                                            ' code, CFOP and material code.
                                            Call sw_Arquivo.Write("F")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_ITEM").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(st_CFOP)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_MATERIAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Service lines carry the ISS tax situation in the
                                            ' column where goods lines carry the ICMS one.
                                            Call sw_Arquivo.Write(.Fields("CD_SITTRIBUTARIA_ISS").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Trim needs a value, so a null unit ends the run in
                                            ' the Catch.
                                            Call sw_Arquivo.Write(Trim(.Fields("DS_UNIDADE").Value))
                                            Call sw_Arquivo.Write(";")
                                            ' Quantity, unit price and total, as on goods F lines.
                                            Call sw_Arquivo.Write(.Fields("NR_QUANTIDADE").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_UNITARIO").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_TOTAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' For services the ICMS base, rate and value are fixed
                                            ' at 0. So are the IPI and substitution columns
                                            ' further on.
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            ' The difference and credit columns print the values
                                            ' reset to "0" before this loop.
                                            Call sw_Arquivo.Write(vl_Debito_D_I)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(vl_Debito_D2_I)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(vl_Credito_Itens_I)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(vl_Credito_Itens_U)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            ' Five zero columns stand where goods lines carry
                                            ' substitution, discount and other charges.
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            ' A fixed 1 follows, as on goods F lines.
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            ' Ten empty columns close the service F line, matching
                                            ' the goods layout.
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                    ' Closed explicitly, like the goods items above.
                                    .Close()
                                End With
                            End If

                            '------------------------------------------
                            'Inicia Gravação do Registro G
                            '------------------------------------------
                            If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_G", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                ' G lines are written only when the company enables them.
                                With Rst_Notas_F
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    ' Goods and services are combined with UNION ALL, so matching
                                    ' rows from both views give two G lines. Each half groups on
                                    ' every selected column, which works like DISTINCT. Two items
                                    ' of one note with the same material, CFOP, rates and total
                                    ' collapse into a single G line.
                                    st_SQL = "SELECT CD_MATERIAL, CD_TIPO_PAGAMENTO, DS_CFOP, CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, VL_TOTAL, AL_PIS, VL_PIS, AL_COFINS, VL_COFINS FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_PISCOFINS          WHERE (CD_LANCAMENTO =  " & rs.Fields("CD_LANCAMENTO").Value & ")" & " GROUP BY CD_MATERIAL, CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, CD_TIPO_PAGAMENTO, DS_CFOP, CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, VL_TOTAL, AL_PIS, VL_PIS, AL_COFINS, VL_COFINS" & " UNION ALL " & "SELECT CD_MATERIAL, CD_TIPO_PAGAMENTO, DS_CFOP, CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, VL_TOTAL, AL_PIS, VL_PIS, AL_COFINS, VL_COFINS FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_PISCOFINS_SERVICOS WHERE (CD_LANCAMENTO =  " & rs.Fields("CD_LANCAMENTO").Value & ")" & " GROUP BY CD_MATERIAL, CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, CD_TIPO_PAGAMENTO, DS_CFOP, CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL, VL_TOTAL, AL_PIS, VL_PIS, AL_COFINS, VL_COFINS "
                                    ' Rows of both halves are keyed by rs's CD_LANCAMENTO. No
                                    ' ORDER BY is given, so G lines follow the order the server
                                    ' returns.
                                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                    '------------------------------------------
                                    'Grava o Arquivo Nota Saída.
                                    '------------------------------------------
                                    If .RecordCount > 0 Then
                                        ' The status is set once per note, only when G rows exist.
                                        st_Status.Text = "Aguarde... Gerando Registro G."
                                        Application.DoEvents()

                                        Do While Not .EOF
                                            '------------------------------------------
                                            'Grava o Arquivo Nota Saída.
                                            '------------------------------------------
                                            Call sw_Arquivo.Write("G")
                                            Call sw_Arquivo.Write(";")
                                            ' Each G line starts with the material code.
                                            Call sw_Arquivo.Write(.Fields("CD_MATERIAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Same CFOP and extension rule as the D and F lines.
                                            st_CFOP = Replace(.Fields("DS_CFOP").Value, ".", "")

                                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                                Case 0
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                                Case 1
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                                Case 2
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            End Select

                                            st_CFOP = Replace(st_CFOP, " ", "")

                                            Call sw_Arquivo.Write(st_CFOP)
                                            Call sw_Arquivo.Write(";")
                                            ' VL_TOTAL fills two consecutive columns.
                                            Call sw_Arquivo.Write(.Fields("VL_TOTAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_TOTAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' PIS rate and value, then COFINS rate and value, as
                                            ' stored.
                                            Call sw_Arquivo.Write(.Fields("AL_PIS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_PIS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_COFINS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_COFINS").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' A fixed 1 precedes the tax situation.
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            ' The PIS/COFINS tax situation fills two consecutive
                                            ' columns.
                                            Call sw_Arquivo.Write(.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Two fixed 0 columns precede the debit type.
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            ' A null debit type writes an empty last column.
                                            If Not IsDBNull(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value) Then
                                                Call sw_Arquivo.Write(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value)
                                            Else
                                                Call sw_Arquivo.Write("")
                                            End If
                                            Call sw_Arquivo.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                End With
                            End If

                            '------------------------------------------
                            'Inicia Gravação do Registro H
                            '------------------------------------------
                            If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_H", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                ' H lines are written only when the company enables them.
                                With Rst_Registro_H
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    ' Substitution lines of the note, ordered by CD_MATERIAL. The
                                    ' branch CNPJ is taken from each row and stripped as in the
                                    ' header.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_SUBSTITUICAO_TRIBUTARIA WHERE (CD_LANCAMENTO = " & rs.Fields("CD_LANCAMENTO").Value & ") ORDER BY CD_MATERIAL"
                                    ' Rows of the current invoice, keyed by rs's CD_LANCAMENTO.
                                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                    '------------------------------------------
                                    'Grava o Arquivo Nota Saída.
                                    '------------------------------------------
                                    If .RecordCount > 0 Then
                                        Do While Not .EOF
                                            st_Status.Text = "Aguarde... Gerando Registro H."
                                            Application.DoEvents()

                                            ' The branch variable is overwritten per H row; the
                                            ' next C line sets it again, so this does not leak
                                            ' into another header.
                                            st_NrCnpj_Assinatura_Graficas = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                                            st_NrCnpj_Assinatura_Graficas = Replace(st_NrCnpj_Assinatura_Graficas, "-", "")
                                            st_NrCnpj_Assinatura_Graficas = Replace(st_NrCnpj_Assinatura_Graficas, "/", "")

                                            '------------------------------------------
                                            'Grava o Arquivo Nota Saída.
                                            '------------------------------------------
                                            Call sw_Arquivo.Write("H")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(st_NrCnpj_Assinatura_Graficas)
                                            Call sw_Arquivo.Write(";")
                                            ' Accessory expenses, anticipation code and fiscal
                                            ' operation, written as stored.
                                            Call sw_Arquivo.Write(.Fields("VL_DESPESAS_ACESSORIAS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_ANTECIPACAO").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_OPERACAO_FISCAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Substitution base and value; Vl_ICMS_SUBST reads the
                                            ' VL_ICMS_SUBST column, since ADO matches field names
                                            ' without regard to case.
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_ICMS_SUBST").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("Vl_ICMS_SUBST").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' A fixed 1 precedes the CFOP.
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            ' The CFOP is written without extension, unlike D, F
                                            ' and G lines. AL_ICMS is turned into text using the
                                            ' current culture before dots are removed. So 12.5
                                            ' stays "12,5" under pt-BR but becomes "125" under
                                            ' en-US.
                                            Call sw_Arquivo.Write(Replace(.Fields("DS_CFOP").Value, ".", ""))
                                            Call sw_Arquivo.Write(";")
                                            ' AL_ICMS closes the H line, with no trailing ';'.
                                            Call sw_Arquivo.Write(Replace(.Fields("AL_ICMS").Value, ".", ""))
                                            Call sw_Arquivo.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                End With
                            End If

                            '------------------------------------------
                            'Inicia Gravação do Registro O
                            '------------------------------------------
                            If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_O", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                ' O lines are written only when the company enables them.
                                With Rst_Registro_O
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    ' Cost-centre shares of the note, one O line per row, with
                                    ' NR_PERCENTUAL written as stored.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS WHERE (CD_LANCAMENTO = " & rs.Fields("CD_LANCAMENTO").Value & ")"
                                    ' Rows of the current invoice, keyed by rs's CD_LANCAMENTO, in
                                    ' the order the server returns.
                                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                    '------------------------------------------
                                    'Grava o Arquivo Nota Saída.
                                    '------------------------------------------
                                    If .RecordCount > 0 Then
                                        Do While Not .EOF
                                            st_Status.Text = "Aguarde... Gerando Registro O."
                                            Application.DoEvents()

                                            ' Each O line has only the cost centre and its
                                            ' percentage.
                                            Call sw_Arquivo.Write("O")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_CENTRO_CUSTO").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' The percentage closes the O line and is written in
                                            ' the current culture's number format.
                                            Call sw_Arquivo.Write(.Fields("NR_PERCENTUAL").Value)
                                            Call sw_Arquivo.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                End With
                            End If

                            '------------------------------------------
                            'Inicia Gravação do Registro R
                            '------------------------------------------
                            If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_R", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                ' R lines are written only when the company enables them; the
                                ' second pass has no R section.
                                With Rst_Registro_R
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    ' Withheld taxes of the note. Each row gives one R line, with
                                    ' INSS, ISS, IRRF, PIS, COFINS and CSLL in fixed positions.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_SERVICOS_RETIDOS WHERE (CD_LANCAMENTO = " & rs.Fields("CD_LANCAMENTO").Value & ")"
                                    ' Rows of the current invoice, keyed by rs's CD_LANCAMENTO.
                                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                    '------------------------------------------
                                    'Grava o Arquivo Nota Saída.
                                    '------------------------------------------
                                    If .RecordCount > 0 Then
                                        Do While Not .EOF
                                            st_Status.Text = "Aguarde... Gerando Registro R."
                                            Application.DoEvents()

                                            ' Each R line lists, in order, INSS, ISS, IRRF, PIS,
                                            ' COFINS and CSLL, each as base, rate and value.
                                            Call sw_Arquivo.Write("R")
                                            Call sw_Arquivo.Write(";")
                                            ' The first field of every R line is the fixed value
                                            ' 3.
                                            Call sw_Arquivo.Write("3")
                                            Call sw_Arquivo.Write(";")
                                            ' INSS base, rate and value.
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_INSS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_INSS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_INSS").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Three fixed 0 columns follow the INSS group.
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            ' ISS base, rate and value, followed by two empty
                                            ' columns.
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_ISS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_ISS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_ISS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")

                                            ' IRRF base and rate.
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_IRRF").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_IRRF").Value)
                                            Call sw_Arquivo.Write(";")

                                            ' IRRF value, followed by four empty columns and a
                                            ' fixed 0.
                                            Call sw_Arquivo.Write(.Fields("VL_IRRF").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            ' PIS base, rate and value, followed by two empty
                                            ' columns.
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_PIS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_PIS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_PIS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            ' COFINS base, rate and value, followed by two empty
                                            ' columns.
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_COFINS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_COFINS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_COFINS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            ' CSLL base, rate and value.
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_CSLL").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_CSLL").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_CSLL").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Seven empty columns follow the CSLL group.
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            ' Six fixed 1 columns close the R line, each followed
                                            ' by ';'.
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                End With
                            End If

                            '------------------------------------------
                            'Incrementa Barra de Progresso.
                            '------------------------------------------
                            ProgressBar.Value = ProgressBar.Value + 1
                            ' Moves to the next invoice only after all of this note's detail
                            ' sections are written.
                            .MoveNext()
                        Loop
                    End If
                End With

                '-----------------------------------------------------
                'Verifica Registros para Gerar Arquivo Saídas Outras.
                '-----------------------------------------------------
                With Rst_Notas
                    ' Rst_Notas is only used from here on, so the check matters only on a repeated
                    ' open.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                    ' The second set of headers uses the same filter, and its lines are appended
                    ' after all invoice lines.
                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS WHERE (" & st_Filtro & ") ORDER BY NR_DOCUMENTO"
                    ' Same st_Filtro as the invoice query, sorted by NR_DOCUMENTO, so these C
                    ' blocks are ordered within their own pass only.
                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    ' Cleared once the query is open.
                    st_SQL = String.Empty

                    '-----------------------------------------------------
                    'Grava o Arquivo Saídas.
                    '-----------------------------------------------------
                    If .RecordCount > 0 Then
                        ' The bar restarts with this pass's note count as Maximum.
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount

                        ' Inside this With, "." refers to Rst_Notas, while the outer With rs is
                        ' still in force around it.
                        Do While Not .EOF
                            '------------------------------------------
                            'Ajusta Número de Identificação da Entidade
                            '------------------------------------------
                            st_Status.Text = "Aguarde... Gerando Registro C - Outras."
                            ' DoEvents lets the label repaint once per note.
                            Application.DoEvents()

                            ' In this query the supplier CNPJ fills the column that holds the
                            ' customer CNPJ for invoices.
                            st_NrCnpj_Baixa = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
                            ' A null supplier number ends the run in the Catch, because Replace
                            ' needs a value.
                            st_NrCnpj_Baixa = Replace(st_NrCnpj_Baixa, "-", "")
                            st_NrCnpj_Baixa = Replace(st_NrCnpj_Baixa, "/", "")

                            '------------------------------------------
                            'Ajusta Número de Identificação da Filial
                            '------------------------------------------
                            st_NrCnpj_Assinatura_Graficas = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                            st_NrCnpj_Assinatura_Graficas = Replace(st_NrCnpj_Assinatura_Graficas, "-", "")
                            st_NrCnpj_Assinatura_Graficas = Replace(st_NrCnpj_Assinatura_Graficas, "/", "")

                            ' Cleared for each note, so a missing DS_OBS does not repeat the
                            ' previous note's text.
                            st_Complemento_Notas = String.Empty
                            If Not IsDBNull(.Fields("DS_OBS").Value) Then
                                st_Complemento_Notas = Replace(.Fields("DS_OBS").Value, vbNewLine, " ")
                            End If
                            st_Complemento_Notas = Replace(st_Complemento_Notas, ";", "-")

                            '------------------------------------------
                            'Ajusta Campos Somente Para Notas Emitidas
                            '------------------------------------------
                            If .Fields("VL_BASE_IPI").Value = 0 Then
                                ' Same IPI rule as the invoice headers: a zero base copies the
                                ' total into the U column.
                                vl_Credito_B_U = .Fields("VL_TOTAL").Value
                            Else
                                vl_Credito_B_I = 0
                            End If

                            ' Status 4 clears both IPI columns after the step above.
                            If .Fields("CD_STATUS").Value = 4 Then
                                vl_Credito_B_I = 0
                                vl_Credito_B_U = 0
                            End If

                            '------------------------------------------
                            'Grava o Arquivo Nota Saída.
                            '------------------------------------------
                            Call sw_Arquivo.Write("C")
                            ' The C line has the same column order as in the invoice pass, with
                            ' the differences noted below.
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(st_NrCnpj_Assinatura_Graficas)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(st_NrCnpj_Baixa)
                            Call sw_Arquivo.Write(";")
                            ' The document number fills two consecutive columns here too.
                            Call sw_Arquivo.Write(.Fields("NR_DOCUMENTO").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("NR_DOCUMENTO").Value)
                            Call sw_Arquivo.Write(";")
                            ' "NF/NFE" is written as "NF"; any other species is copied.
                            If .Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then
                                Call sw_Arquivo.Write("NF")
                            Else
                                Call sw_Arquivo.Write(.Fields("DS_ESPECIE_NF").Value)
                            End If
                            Call sw_Arquivo.Write(";")
                            ' DS_SERIE is copied as stored, without the "S" prefix used for NFS
                            ' invoices.
                            Call sw_Arquivo.Write(.Fields("DS_SERIE").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("")
                            Call sw_Arquivo.Write(";")
                            ' Same dd-MM-yyyy date form as in the invoice pass.
                            Call sw_Arquivo.Write(Format(.Fields("DT_EMISSAO").Value, "dd-MM-yyyy"))
                            Call sw_Arquivo.Write(";")
                            ' Only status 2 writes the total; any other status writes 0.
                            If .Fields("CD_STATUS").Value = 2 Then
                                Call sw_Arquivo.Write(.Fields("VL_TOTAL").Value)
                            Else
                                Call sw_Arquivo.Write("0")
                            End If
                            Call sw_Arquivo.Write(";")
                            ' IPI base and value are written here for every status. Only the total
                            ' above depends on status 2.
                            Call sw_Arquivo.Write(.Fields("VL_BASE_IPI").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("Vl_IPI").Value)
                            Call sw_Arquivo.Write(";")
                            ' The IPI credit pair set above.
                            Call sw_Arquivo.Write(vl_Credito_B_I)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(vl_Credito_B_U)
                            Call sw_Arquivo.Write(";")
                            ' This query reads NR_IE instead of NR_IE_CLIENTE, with the same
                            ' "ISENTO" rule.
                            Call sw_Arquivo.Write(IIf(.Fields("NR_IE").Value = "ISENTO", "0", "1"))
                            Call sw_Arquivo.Write(";")
                            ' A fixed 0 follows the IE indicator, as in the invoice pass.
                            Call sw_Arquivo.Write("0")
                            Call sw_Arquivo.Write(";")
                            ' Origin state and city fill the columns that hold the customer's
                            ' state and city for invoices.
                            Call sw_Arquivo.Write(.Fields("DS_UF_ORIGEM").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("DS_CIDADE_ORIGEM").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(st_Complemento_Notas)
                            Call sw_Arquivo.Write(";")
                            ' From here to the payment type, the columns match the invoice pass
                            ' one for one.
                            Call sw_Arquivo.Write(.Fields("CD_SINTEGRA").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("P")
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("CD_FRETE").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(" ")
                            Call sw_Arquivo.Write(";")
                            ' Status 2 writes N; every other status writes S.
                            If .Fields("CD_STATUS").Value = 2 Then
                                Call sw_Arquivo.Write("N")
                            Else
                                Call sw_Arquivo.Write("S")
                            End If
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("N")
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(" ")
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("0")
                            Call sw_Arquivo.Write(";")
                            ' Discount, a fixed 0, freight, insurance and other charges.
                            Call sw_Arquivo.Write(.Fields("VL_DESCONTO").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("0")
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("VL_FRETE").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("VL_SEGURO").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write(.Fields("VL_OUTRAS").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("1")
                            Call sw_Arquivo.Write(";")
                            ' The access key is written as stored; a null gives an empty column.
                            Call sw_Arquivo.Write(.Fields("NR_CHAVE_NFE").Value)
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("")
                            Call sw_Arquivo.Write(";")
                            Call sw_Arquivo.Write("0")
                            Call sw_Arquivo.Write(";")
                            ' The payment type closes the C line with no trailing ';'.
                            Call sw_Arquivo.Write(.Fields("CD_TIPO_PAGAMENTO").Value)
                            Call sw_Arquivo.WriteLine()

                            ' Cleared so the next note does not repeat this note's IPI values.
                            vl_Credito_B_I = 0
                            vl_Credito_B_U = 0

                            ' Rst_Notas_C is reused from the invoice pass and reopened per note.
                            With Rst_Notas_C
                                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                ' CFOP rows are looked up by CD_NOTA, not by CD_LANCAMENTO as for
                                ' invoices.
                                st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_CFOP WHERE (CD_NOTA = " & Rst_Notas.Fields("CD_NOTA").Value & ")"
                                ' Rows are keyed by the current Rst_Notas row's CD_NOTA.
                                .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                '------------------------------------------
                                'Grava o Arquivo Nota Saída.
                                '------------------------------------------
                                If .RecordCount > 0 Then
                                    ' No CFOP rows means no D lines for this note.
                                    Do While Not .EOF
                                        st_Status.Text = "Aguarde... Gerando Registro D - Outras."
                                        Application.DoEvents()

                                        ' Ds_CFOP reads the DS_CFOP column; dots are removed
                                        ' before the extension is appended.
                                        st_CFOP = Replace(.Fields("Ds_CFOP").Value, ".", "")
                                        ' Here the extension is always DS_EXTENSAO_CONTABIL,
                                        ' whatever the payment type. Spaces are not removed,
                                        ' unlike every other CFOP code built in this method.
                                        st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value

                                        If .Fields("VL_BASE_ICMS").Value = .Fields("VL_CONTABIL").Value > 0 Then
                                            vl_Credito_D_I = 0
                                            vl_Credito_D2_I = 0
                                        End If

                                        ' Same split as the invoice goods D lines: 1 sends the
                                        ' difference to D_I, anything else to D2_I.
                                        If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then
                                            '-----------------------------------
                                            'Trata Cliente com Isenções
                                            '-----------------------------------
                                            If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                                vl_Credito_D_I = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                                vl_Credito_D2_I = 0
                                            Else
                                                vl_Credito_D2_I = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                                vl_Credito_D_I = 0
                                            End If
                                        End If

                                        ' The status is read from Rst_Notas, the current header of
                                        ' this pass.
                                        If Rst_Notas.Fields("CD_STATUS").Value = 4 Then
                                            vl_Credito_D_I = 0
                                            vl_Credito_D2_I = 0
                                        End If

                                        '------------------------------------------
                                        'Grava o Arquivo Nota Saída.
                                        '------------------------------------------
                                        Call sw_Arquivo.Write("D")
                                        ' The D line has the same layout as the invoice goods D
                                        ' line, including the fixed type 1.
                                        Call sw_Arquivo.Write(";")
                                        Call sw_Arquivo.Write(st_CFOP)
                                        Call sw_Arquivo.Write(";")
                                        Call sw_Arquivo.Write("1")
                                        Call sw_Arquivo.Write(";")

                                        ' Same zero handling and N4 formatting as the invoice D
                                        ' lines.
                                        Dim vl_Contabil As Object = If(Rst_Notas_C.Fields("VL_CONTABIL").Value = 0, 0, Rst_Notas_C.Fields("VL_CONTABIL").Value)
                                        If Rst_Notas.Fields("CD_STATUS").Value = 2 Then
                                            If vl_Contabil = 0 Then
                                                Call sw_Arquivo.Write("0")
                                            Else
                                                Call sw_Arquivo.Write(Convert.ToDecimal(vl_Contabil).ToString("N4").Replace(".", ""))
                                            End If
                                        Else
                                            Call sw_Arquivo.Write("0")
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        ' The ICMS base depends on header status 2.
                                        If Rst_Notas.Fields("CD_STATUS").Value = 2 Then
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_ICMS").Value)
                                        Else
                                            Call sw_Arquivo.Write("0")
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        ' Here the ICMS rate is also 0 unless the header status is
                                        ' 2.
                                        If Rst_Notas.Fields("CD_STATUS").Value = 2 Then
                                            Call sw_Arquivo.Write(.Fields("AL_ICMS").Value)
                                        Else
                                            Call sw_Arquivo.Write("0")
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        ' The ICMS value follows the same status rule.
                                        If Rst_Notas.Fields("CD_STATUS").Value = 2 Then
                                            Call sw_Arquivo.Write(.Fields("VL_ICMS").Value)
                                        Else
                                            Call sw_Arquivo.Write("0")
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        ' D_I as stored text; D2_I below uses N2 formatting when
                                        ' not zero.
                                        Call sw_Arquivo.Write(vl_Credito_D_I)
                                        Call sw_Arquivo.Write(";")
                                        If vl_Credito_D2_I = 0 Then
                                            Call sw_Arquivo.Write("0")
                                        Else
                                            Call sw_Arquivo.Write(Convert.ToDecimal(vl_Credito_D2_I).ToString("N2").Replace(".", ""))
                                        End If
                                        Call sw_Arquivo.Write(";")
                                        Call sw_Arquivo.Write("0")
                                        Call sw_Arquivo.Write(";")
                                        ' The accounting table code closes the D line.
                                        Call sw_Arquivo.Write(.Fields("CD_TABELA_CONTABIL").Value)
                                        Call sw_Arquivo.WriteLine()
                                        '---------------------------------------
                                        'Zera Variáveis para o Próximo Registro.
                                        '---------------------------------------
                                        vl_Credito_D_I = 0
                                        vl_Credito_D2_I = 0

                                        ' Advances to the next CFOP row of the same note.
                                        .MoveNext()
                                    Loop
                                End If
                            End With

                            '------------------------------------------
                            'Inicia Gravação do Registro F
                            '------------------------------------------
                            If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_F", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                ' F lines of this pass are written only when the company enables
                                ' them.
                                With Rst_Notas_Itens
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    ' Items of the note are looked up by CD_NOTA and ordered by
                                    ' CD_MATERIAL.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = " & Rst_Notas.Fields("CD_NOTA").Value & ") ORDER BY CD_MATERIAL"
                                    ' Ordering by CD_MATERIAL keeps item lines in material order
                                    ' within the note.
                                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                    ' Cleared once the query is open.
                                    st_SQL = String.Empty
                                    ' The status is set once per note, before the rows are
                                    ' checked.
                                    st_Status.Text = "Aguarde... Gerando Registro F - Itens Notas Emitidas de Saídas."
                                    Application.DoEvents()

                                    '------------------------------------------
                                    'Grava o Arquivo Nota Saída.
                                    '------------------------------------------
                                    If .RecordCount > 0 Then
                                        ' No items means no F lines; the recordset is still closed
                                        ' below.
                                        Do While Not .EOF
                                            '------------------------------------------
                                            'Trata Cliente com Isenções
                                            '------------------------------------------
                                            If .Fields("VL_BASE_ICMS").Value = .Fields("VL_TOTAL").Value Then
                                                vl_Debito_D_I = 0
                                                vl_Debito_D2_I = 0
                                            End If

                                            If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_TOTAL").Value Then
                                                '-----------------------------------
                                                'Trata Cliente com Isenções
                                                '-----------------------------------
                                                If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                                    vl_Debito_D_I = 0
                                                    vl_Debito_D2_I = 0
                                                Else
                                                    vl_Debito_D2_I = 0
                                                    vl_Debito_D_I = 0
                                                End If
                                            End If

                                            If Rst_Notas.Fields("CD_STATUS").Value = 4 Then
                                                vl_Debito_D2_I = 0
                                                vl_Debito_D2_I = 0
                                            End If

                                            '------------------------------------------
                                            'Trata Campos Referente a IPI.
                                            '------------------------------------------
                                            If .Fields("VL_BASE_IPI").Value = 0 Then
                                                ' An item with no IPI base copies its total into the
                                                ' U column.
                                                vl_Credito_Itens_U = .Fields("VL_TOTAL").Value
                                            Else
                                                vl_Credito_Itens_I = 0
                                            End If

                                            ' Header status 4 clears both IPI credit columns,
                                            ' after the step above.
                                            If Rst_Notas.Fields("CD_STATUS").Value = 4 Then
                                                vl_Credito_Itens_U = 0
                                                vl_Credito_Itens_I = 0
                                            End If

                                            ' Same CFOP and extension rule as the invoice F lines.
                                            st_CFOP = Replace(.Fields("DS_CFOP").Value, ".", "")

                                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                                Case 0
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                                Case 1
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                                Case 2
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            End Select
                                            st_CFOP = Replace(st_CFOP, " ", "")

                                            ' The F line has the same column order as the invoice
                                            ' goods F line.
                                            Call sw_Arquivo.Write("F")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_ITEM").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(st_CFOP)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_MATERIAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_SITTRIBUTARIA").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Trim needs a value, so a null unit ends the run in
                                            ' the Catch.
                                            Call sw_Arquivo.Write(Trim(.Fields("DS_UNIDADE").Value))
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("NR_QUANTIDADE").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_UNITARIO").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_TOTAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_ICMS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_ICMS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_ICMS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(vl_Debito_D_I)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(vl_Debito_D2_I)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_IPI").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_IPI").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_IPI").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' The IPI credit pair set above.
                                            Call sw_Arquivo.Write(vl_Credito_Itens_I)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(vl_Credito_Itens_U)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_ICMS_SUBST").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_MARGEM_SUBST").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_ICMS_SUBST").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_DESCONTO").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_OUTRAS").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' A fixed 1, then ten empty columns, as on the invoice
                                            ' goods F line.
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("")
                                            Call sw_Arquivo.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                    ' Closed explicitly, so the next note finds it closed.
                                    .Close()
                                End With
                            End If

                            '------------------------------------------
                            'Inicia Gravação do Registro G
                            '------------------------------------------
                            If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_G", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                ' G lines of this pass are written only when the company enables
                                ' them.
                                With Rst_Notas_F
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    ' G lines here are looked up by the note's CD_LANCAMENTO,
                                    ' while CFOP, item and substitution lines of this query use
                                    ' CD_NOTA. This query has no grouping, so every returned row
                                    ' becomes a G line.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PISCOFINS WHERE (CD_LANCAMENTO = " & Rst_Notas.Fields("CD_LANCAMENTO").Value & ") ORDER BY CD_MATERIAL"
                                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                    '------------------------------------------
                                    'Grava o Arquivo Nota Saída.
                                    '------------------------------------------
                                    If .RecordCount > 0 Then
                                        ' The status is set once per note, only when G rows exist.
                                        st_Status.Text = "Aguarde... Gerando Registro G."
                                        Application.DoEvents()

                                        Do While Not .EOF
                                            '------------------------------------------
                                            'Grava o Arquivo Nota Saída.
                                            '------------------------------------------
                                            Call sw_Arquivo.Write("G")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_MATERIAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            ' Same CFOP and extension rule as the other G lines.
                                            st_CFOP = Replace(.Fields("DS_CFOP").Value, ".", "")

                                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                                Case 0
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                                Case 1
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                                Case 2
                                                    st_CFOP = st_CFOP & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            End Select

                                            st_CFOP = Replace(st_CFOP, " ", "")

                                            Call sw_Arquivo.Write(st_CFOP)
                                            Call sw_Arquivo.Write(";")
                                            ' VL_TOTAL fills two consecutive columns, as in the
                                            ' invoice pass.
                                            Call sw_Arquivo.Write(.Fields("VL_TOTAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_TOTAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_PIS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_PIS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("AL_COFINS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_COFINS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            ' The tax situation fills two consecutive columns here
                                            ' too.
                                            Call sw_Arquivo.Write(.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("0")
                                            Call sw_Arquivo.Write(";")
                                            ' A null debit type writes an empty last column.
                                            If Not IsDBNull(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value) Then
                                                Call sw_Arquivo.Write(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value)
                                            Else
                                                Call sw_Arquivo.Write("")
                                            End If
                                            Call sw_Arquivo.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                End With
                            End If

                            '------------------------------------------
                            'Inicia Gravação do Registro H
                            '------------------------------------------
                            If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_H", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                ' H lines of this pass are written only when the company enables
                                ' them.
                                With Rst_Registro_H
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    ' Substitution lines are looked up by CD_NOTA and ordered by
                                    ' CD_MATERIAL.
                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_SUBSTITUICAO_TRIBUTARIA WHERE (CD_NOTA = " & Rst_Notas.Fields("CD_NOTA").Value & ") ORDER BY CD_MATERIAL"
                                    ' Rows are keyed by the current Rst_Notas row's CD_NOTA.
                                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                    '------------------------------------------
                                    'Grava o Arquivo Nota Saída.
                                    '------------------------------------------
                                    If .RecordCount > 0 Then
                                        Do While Not .EOF
                                            st_Status.Text = "Aguarde... Gerando Registro H - Notas Emitidas de Saídas."
                                            Application.DoEvents()

                                            ' The branch variable is overwritten per H row; the
                                            ' next C line sets it again.
                                            st_NrCnpj_Assinatura_Graficas = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                                            st_NrCnpj_Assinatura_Graficas = Replace(st_NrCnpj_Assinatura_Graficas, "-", "")
                                            st_NrCnpj_Assinatura_Graficas = Replace(st_NrCnpj_Assinatura_Graficas, "/", "")

                                            '------------------------------------------
                                            'Grava o Arquivo Nota Saída.
                                            '------------------------------------------
                                            Call sw_Arquivo.Write("H")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(st_NrCnpj_Assinatura_Graficas)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_DESPESAS_ACESSORIAS").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_ANTECIPACAO").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_OPERACAO_FISCAL").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("VL_BASE_ICMS_SUBST").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("Vl_ICMS_SUBST").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write("1")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(Replace(.Fields("DS_CFOP").Value, ".", ""))
                                            Call sw_Arquivo.Write(";")
                                            ' Same culture-dependent dot removal on AL_ICMS as in
                                            ' the invoice H lines.
                                            Call sw_Arquivo.Write(Replace(.Fields("AL_ICMS").Value, ".", ""))
                                            Call sw_Arquivo.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                End With
                            End If

                            '------------------------------------------
                            'Inicia Gravação do Registro O
                            '------------------------------------------
                            If CBool(Busca_Campo_Tabela(Me.Name, "X_REGISTRO_O", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")) = True Then
                                ' O lines of this pass are written only when the company enables
                                ' them.
                                With Rst_Registro_O
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_CENTRO_CUSTO WHERE (CD_LANCAMENTO = " & Rst_Notas.Fields("CD_NOTA").Value & ")"
                                    .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                    '------------------------------------------
                                    'Grava o Arquivo Nota Saída.
                                    '------------------------------------------
                                    If .RecordCount > 0 Then
                                        Do While Not .EOF
                                            st_Status.Text = "Aguarde... Gerando Registro O."
                                            Application.DoEvents()

                                            ' Same two-column O layout as in the invoice pass.
                                            Call sw_Arquivo.Write("O")
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("CD_CENTRO_CUSTO").Value)
                                            Call sw_Arquivo.Write(";")
                                            Call sw_Arquivo.Write(.Fields("NR_PERCENTUAL").Value)
                                            Call sw_Arquivo.WriteLine()

                                            .MoveNext()
                                        Loop
                                    End If
                                End With
                            End If

                            '------------------------------------------
                            'Incrementa Barra de Progresso.
                            '------------------------------------------
                            ProgressBar.Value = ProgressBar.Value + 1
                            ' Inside this With, "." is Rst_Notas, so this advances the second-pass
                            ' header.
                            .MoveNext()
                        Loop
                    End If
                End With
            End With

            ' dt_Inicio was taken after validation and the opening of the writer, so the time
            ' covers queries and writing only.
            dt_Fim = Now
            ts = dt_Fim.Subtract(dt_Inicio)

            ' The summary is appended to the TreeView only on a successful run. The blank node
            ' keeps it apart from the next run's summary.
            TreeView.Nodes.Add("Informações Arquivo Saída.")
            ' The path is rebuilt from the same parts as st_Arquivo_Entidades.
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & st_Nome_Arquivo_Entidades & ".txt")
            ' Both figures cover the whole run in different units. A 90-second run gives 1.5
            ' minutes and 90 seconds, with the current culture's decimal separator.
            TreeView.Nodes.Add("Tempo decorrido: " & ts.TotalMinutes.ToString("0.000000") & " minutos e " & ts.TotalSeconds.ToString("0.000000") & " segundos")
            ' rs now holds the invoice query, so this total counts invoices plus notes from the
            ' second query. Entities and products are not included.
            TreeView.Nodes.Add("Número de Notas Geradas: " & rs.RecordCount + Rst_Notas.RecordCount)
            ' Reached only when no section raised an error.
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")


            '------------------------------------------
            'Limpa as Variáveis.
            '------------------------------------------
            dt_Inicio = Now
            ts = dt_Inicio.Subtract(dt_Inicio)
            ts = Nothing

            st_Nome_Arquivo_Entidades = String.Empty
            st_NrCnpj_Baixa = String.Empty
            st_NrCnpj_Assinatura_Graficas = String.Empty
            st_CFOP = String.Empty
            st_Arquivo_Entidades = String.Empty
            st_NrTelefone_Baixa = String.Empty
            ' StreamWriter buffers its output, so the file is complete on disk only once it is
            ' closed.
            sw_Arquivo.Close()

            ' rs and Rst_Notas are closed only after the summary read their RecordCount; closing
            ' them earlier would make that line fail.
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            rs = Nothing

            ' Each remaining recordset is closed only if still open, since some sections already
            ' closed theirs.
            If Rst_Notas_C.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Notas_C.Close()
            Rst_Notas_C = Nothing

            If Rst_Notas_D.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Notas_D.Close()
            Rst_Notas_D = Nothing

            If Rst_Notas_Itens.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Notas_Itens.Close()
            Rst_Notas_Itens = Nothing

            If Rst_Notas_Itens_Servicos.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Notas_Itens_Servicos.Close()
            Rst_Notas_Itens_Servicos = Nothing

            If Rst_Notas_F.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Notas_F.Close()
            Rst_Notas_F = Nothing

            ' Rst_Notas is closed here, after its count was read for the summary.
            If Rst_Notas.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Notas.Close()
            Rst_Notas = Nothing

            If Rst_Registro_H.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Registro_H.Close()
            Rst_Registro_H = Nothing

            If Rst_Registro_O.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Registro_O.Close()
            Rst_Registro_O = Nothing

            If Rst_Registro_R.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Registro_R.Close()
            Rst_Registro_R = Nothing

            '-----------------------------------------------------
            'Seta Variáveis de Tempo de Execução.
            '-----------------------------------------------------
            ProgressBar.Visible = False
            ' The loading indicator started before the entity section is ended here.
            Call Loading_Fim()
            ' The status returns to "Pronto." on success, as it does in the Catch.
            st_Status.Text = "Pronto."
        Catch ex As Exception
            ' Closing here flushes the lines already written, so a failed run leaves a partial
            ' Saidas.txt behind.
            sw_Arquivo.Close()
            ' The array lists all ten recordsets, so each one gets the same close check.
            For Each rst As Recordset In New Recordset() {rs, Rst_Notas, Rst_Notas_C, Rst_Notas_D, Rst_Notas_Itens, Rst_Notas_Itens_Servicos, Rst_Notas_F, Rst_Registro_H, Rst_Registro_O, Rst_Registro_R}
                ' The Nothing check covers a failure during the cleanup above, after some
                ' variables were already set to Nothing.
                If rst IsNot Nothing AndAlso rst.State = ADODB.ObjectStateEnum.adStateOpen Then rst.Close()
            Next
            ' The bar is hidden and the loading indicator ended before the error handler runs, so
            ' the form is usable again while the message shows.
            ProgressBar.Visible = False
            Call Loading_Fim()
            ' The status label returns to "Pronto." even when the run failed.
            st_Status.Text = "Pronto."
            ' The method name is added to the message so the error can be traced to this export.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

End Class
