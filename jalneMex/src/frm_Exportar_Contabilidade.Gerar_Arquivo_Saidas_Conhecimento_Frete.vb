' Writes a semicolon-delimited text file, SaidasFretes.txt, in the folder typed on the form, with
' one record letter at the start of each line. After checking the form fields, the routine writes
' A lines for entities. It then reads the freight documents for the chosen company, branch and
' dates, and for each one writes a C header followed by its D lines. F, G, M and O lines come
' next, each from its own query and each enabled by a Busca_Campo_Tabela check on a configuration
' column. One StreamWriter and the current row of rs_Cte are shared by every step, and the
' CD_CONHECIMENTO of that row keys each child query, so the order of the steps fixes the order of
' the lines. A summary goes to the TreeView at the end, and the writer and the recordsets are
' released.
Imports System.IO
Imports QAssinador
Imports nMivorio.ServicosBancarios
Imports nMivorio.Tools
Imports nMivorio.Tools.Comb
Imports nMivorio.Tools.Email
Imports nMivorio.Utils
Imports nMivorio.Utils.File
Imports nMivorio.Utils.Image
Imports nMivorio.Utils.Strings
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Negocios
Imports ADODB
Imports System.Data.SqlClient
Imports Mivorio.Empresarial.BD.BD
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports nMivorio.IntegracaoContabil

Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Takes no arguments. All input comes from the form's text boxes (folder, dates, company,
    ''' branch and an optional document range), and output goes to the file, the status bar, the
    ''' progress bar and the TreeView. An exception raised after the file is opened is caught and
    ''' passed to Trata_Erros with the method name, so it does not reach the caller.
    ''' </summary>
    Private Sub Gerar_Arquivo_Saidas_Conhecimento_Frete()

        ' The file name is fixed, so each run replaces SaidasFretes.txt in the chosen folder. The
        ' same name is rebuilt later for the summary line in the TreeView.
        Dim c_Nome_Txt As String = "SaidasFretes"
        Dim c_Caminho As String = txt_Caminho_Arquivo.Text & "\" & c_Nome_Txt & ".txt"

        ' The folder is created before the field checks run, because StreamWriter needs the
        ' directory to exist. As a result, an invalid form can still leave a new empty folder
        ' behind.
        If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then
            Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        ' Each check only marks its control through Provider_Erro and does not exit. Every invalid
        ' field is flagged in one pass, and the decision to stop is taken once, further down.
        If Not IsDate(txt_DtInicial.Text) Then
            Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        If Not IsDate(txt_DtFinal.Text) Then
            Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If

        If Not IsNumeric(txt_Empresa.Text) Then
            Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If Not IsNumeric(txt_Filial.Text) Then
            Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        ' The order check sits inside the IsDate test because CDate would throw on text that is
        ' not a date. The error is attached to the initial-date box. Equal dates pass and give a
        ' one-day range.
        If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
            End If
        End If

        ' This exit happens before the writer is opened, so a failed validation never truncates an
        ' existing output file.
        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        ' Append is False, so an existing file is truncated, and Encoding.Default writes in the
        ' system's ANSI code page rather than UTF-8. The writer is opened before the Try, so only
        ' work after this point reaches the Catch. Every later exit path closes the writer
        ' explicitly.
        Dim txt_Arquivo As New StreamWriter(c_Caminho, False, System.Text.Encoding.Default)

        Try

            Dim rs_Cte As New Recordset
            Dim rs_Cfop_Cte As New Recordset
            Dim rs_Itens_Cte As New Recordset
            Dim rs_Pis_Cofins_Cte As New Recordset
            Dim rs_Centro_Custo_Cte As New Recordset
            Dim rs_Notas_Cte As New Recordset

            Dim c_Sql As String = ""
            Dim c_Regra As String = ""

            ' These amounts are held in String variables and filled from numbers and field values
            ' through Visual Basic's implicit conversions. Later tests, such as comparing them
            ' with 0, convert them back to numbers.
            Dim c_VlIcms As String = 0
            Dim c_VlIcmsSubstituicao As String = 0
            Dim c_VlTotalIcms As String = 0
            Dim c_VlTotalIpi As String = 0
            Dim c_VlRetido As String = 0
            Dim c_BcIpi As String = 0
            Dim c_VlIpi As String = 0
            Dim c_AlIpi As String = 0

            Dim c_Cpf_Cnpj As String = ""
            Dim c_Inscricao_Estadual As String = ""
            Dim c_Telefone As String = ""
            Dim c_Cfop As String = ""
            Dim c_Observacao As String = ""

            ' Start time for the elapsed-time line written to the TreeView at the end. d_Fim is
            ' Static and keeps its value between calls, but each successful run overwrites it
            ' before use.
            Dim st_Inicio As Date = Now
            Static d_Fim As Date
            Dim d_Tempo As TimeSpan

            ' All six recordsets share the form-level CnBanco connection and use client-side
            ' cursors. With a client cursor ADO loads the rows locally, which makes RecordCount a
            ' real count for the empty checks and the progress-bar limits used throughout.
            rs_Cte.ActiveConnection = CnBanco
            rs_Cte.CursorLocation = CursorLocationEnum.adUseClient

            rs_Cfop_Cte.ActiveConnection = CnBanco
            rs_Cfop_Cte.CursorLocation = CursorLocationEnum.adUseClient

            rs_Itens_Cte.ActiveConnection = CnBanco
            rs_Itens_Cte.CursorLocation = CursorLocationEnum.adUseClient

            rs_Pis_Cofins_Cte.ActiveConnection = CnBanco
            rs_Pis_Cofins_Cte.CursorLocation = CursorLocationEnum.adUseClient

            rs_Centro_Custo_Cte.ActiveConnection = CnBanco
            rs_Centro_Custo_Cte.CursorLocation = CursorLocationEnum.adUseClient

            rs_Notas_Cte.ActiveConnection = CnBanco
            rs_Notas_Cte.CursorLocation = CursorLocationEnum.adUseClient

            'Montagem do Sql Principal do Registro A - Entidades (Clientes e Fornecedores).
            With rs_Cte
                ' Register A is not filtered by company, branch, dates or document range. Every
                ' entity row in the view is exported except rows with this exact CPF/CNPJ text,
                ' whatever CTe rows follow.
                c_Regra = "(NR_CPFCNPJ <> '000.000.000-00')"

                'Montagem do Sql Principal.
                c_Sql = "SELECT CD_ENTIDADE, " & _
                                "DS_ENTIDADE, " & _
                                "DS_BAIRRO, " & _
                                "NR_SEQUENCIAL, " & _
                                "NR_CEP, " & _
                                "NR_NUMERO, " & _
                                "DS_HOME_PAGE, " & _
                                "DS_EMAIL, " & _
                                "NR_DDD, " & _
                                "NR_TELEFONE, " & _
                                "NR_FAX, " & _
                                "NR_CELULAR, " & _
                                "NR_CPFCNPJ, " & _
                                "NR_IE, " & _
                                "NR_IE_PRODUTOR_RURAL, " & _
                                "DS_UF, " & _
                                "DS_CIDADE, " & _
                                "CD_CIDADE, " & _
                                "CD_ATIVIDADE_FEDERAL, " & _
                                "DS_ENDERECO, " & _
                                "NR_CAIXAPOSTAL, " & _
                                "DS_COMPLEMENTO, " & _
                                "DS_OBS, " & _
                                "X_PRODUTOR_RURAL " & _
                        "FROM  DBO.SEL_ENTIDADES " & _
                        "WHERE (" & c_Regra & ")"

                ' Opened read-only. With a client cursor ADO gives a static snapshot even though a
                ' dynamic cursor type is requested, so rows added during the run are not seen.
                .Open(c_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                c_Sql = String.Empty

                'Se nao Tem nada Sai da Rotina.
                If .RecordCount = 0 Then
                    MsgBox("Nenhum Cliente Encontrado. Verifique seus Critérios de Pesquisa.", vbCritical, My.Application.Info.Title)
                    txt_Arquivo.Close()
                    Exit Sub
                End If

                ' Loading_Inicia is matched by Loading_Fim both on the success path and in the
                ' Catch.
                Loading_Inicia()
                ' Busca_Campo_Tabela is queried for the X_REGISTRO_A column of the company's
                ' configuration row. When it returns False no A lines are written, but the routine
                ' still goes on to the CTe records.
                If Busca_Campo_Tabela(Me.Name, "X_REGISTRO_A", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "") Then
                    If .RecordCount > 0 Then
                        '#Enregistro A - Entidades (Clientes e Fornecedores)#
                        st_Status.Text = "Aguarde... Gerando Entidades."
                        ' DoEvents lets the status text and progress bar repaint during the long
                        ' loop, since all the work runs on the UI thread.
                        Application.DoEvents()
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount

                        ' Each entity becomes one line: the letter A, then each field followed by
                        ' a semicolon (including the last field), then a line break.
                        While Not .EOF
                            ' Dots, hyphens and slashes are stripped so only digits remain. A
                            ' formatted CNPJ keeps its 14 digits and a formatted CPF its 11.
                            c_Cpf_Cnpj = Replace(.Fields("NR_CPFCNPJ").Value, ".", "")
                            c_Cpf_Cnpj = Replace(c_Cpf_Cnpj, "-", "")
                            c_Cpf_Cnpj = Replace(c_Cpf_Cnpj, "/", "")
                            c_Telefone = String.Empty
                            If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then
                                ' Hyphens are removed and only the first 8 characters are kept, so
                                ' 3333-4444 becomes 33334444 and a 9-digit number loses its last
                                ' digit. A null telephone leaves the column empty.
                                c_Telefone = Mid(Replace(.Fields("NR_TELEFONE").Value, "-", ""), 1, 8)
                            End If
                            '#Enregistro A - Entidades (Clientes e Fornecedores)#
                            txt_Arquivo.Write("A")
                            txt_Arquivo.Write(";")
                            ' Text fields are cut with Left to fixed maximum lengths: 50 for the
                            ' name, 40 for the street, then 20, 15, 2 and 50 further down. Shorter
                            ' values are written as they are, with no padding.
                            txt_Arquivo.Write(Microsoft.VisualBasic.Left(.Fields("DS_ENTIDADE").Value, 50))
                            txt_Arquivo.Write(";")
                            ' The person type comes from the digit count after stripping. 14
                            ' digits writes 2; anything else, such as an 11-digit CPF or a
                            ' malformed value, writes 1.
                            txt_Arquivo.Write(IIf(Len(c_Cpf_Cnpj) = 14, "2", "1"))
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(c_Cpf_Cnpj)
                            txt_Arquivo.Write(";")
                            ' A single space fills this column. The constant and blank columns
                            ' keep every field at the same position on each line.
                            txt_Arquivo.Write(" ")
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(Microsoft.VisualBasic.Left(.Fields("DS_ENDERECO").Value, 40))
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(.Fields("NR_NUMERO").Value)
                            txt_Arquivo.Write(";")
                            ' Complement, e-mail and home page are tested for DBNull and left
                            ' empty when null. The delimiter after them is always written, so the
                            ' column count does not change.
                            If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then
                                txt_Arquivo.Write(Microsoft.VisualBasic.Left(.Fields("DS_COMPLEMENTO").Value, 20))
                            End If
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(Microsoft.VisualBasic.Left(.Fields("DS_BAIRRO").Value, 15))
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(Microsoft.VisualBasic.Left(.Fields("DS_UF").Value, 2))
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(Microsoft.VisualBasic.Left(.Fields("DS_CIDADE").Value, 50))
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(.Fields("NR_CEP").Value)
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(.Fields("NR_DDD").Value)
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(c_Telefone)
                            txt_Arquivo.Write(";")
                            ' A True rural-producer flag writes S, and False writes N.
                            txt_Arquivo.Write(IIf(.Fields("X_PRODUTOR_RURAL").Value = True, "S", "N"))
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(.Fields("NR_IE_PRODUTOR_RURAL").Value)
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(.Fields("NR_IE").Value)
                            txt_Arquivo.Write(";")
                            If Not IsDBNull(.Fields("DS_EMAIL").Value) Then
                                txt_Arquivo.Write(Microsoft.VisualBasic.Left(.Fields("DS_EMAIL").Value, 100))
                            End If
                            txt_Arquivo.Write(";")
                            If Not IsDBNull(.Fields("DS_HOME_PAGE").Value) Then
                                txt_Arquivo.Write(Microsoft.VisualBasic.Left(.Fields("DS_HOME_PAGE").Value, 100))
                            End If
                            txt_Arquivo.Write(";")
                            ' The A line ends with the entity's sequence number and a trailing
                            ' delimiter.
                            txt_Arquivo.Write(.Fields("NR_SEQUENCIAL").Value)
                            txt_Arquivo.Write(";")
                            txt_Arquivo.WriteLine()

                            ' Progress advances once per entity. Its maximum was set from the same
                            ' RecordCount, so the value stays within range.
                            ProgressBar.Value += 1
                            .MoveNext()
                        End While
                    End If
                End If
            End With

            'Montagem do Sql Principal do Registro C - NF
            c_Regra = "(NR_DOCUMENTO <> '')"
            ' The CTe filter combines the typed company and branch codes, the issue-date range
            ' and, optionally, the document range. IsNumeric was checked above for company and
            ' branch.
            c_Regra = c_Regra & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
            c_Regra = c_Regra & " AND (CD_FILIAL = " & txt_Filial.Text & ")"
            ' Both dates are reformatted as yyyy-MM-dd before being placed in the SQL text, so the
            ' query does not depend on how the user typed the date. BETWEEN includes both ends.
            c_Regra = c_Regra & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ' The document range applies only when both boxes hold numbers. If either is blank or
            ' not numeric, every document in the date range is exported.
            If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
                c_Regra = c_Regra & " AND (NR_DOCUMENTO BETWEEN " & txt_NrDocumento_Inicial.Text & " AND " & txt_NrDocumento_Final.Text & ")"
            End If

            With rs_Cte
                ' State 1 means the recordset is open, and it must be closed before Open is called
                ' again on the same object. The same test comes before each reopen below.
                If .State = 1 Then .Close()

                'Montagem do Sql Principal.
                c_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE WHERE (" & c_Regra & ") ORDER BY NR_DOCUMENTO"

                ' Ordering by NR_DOCUMENTO makes the C lines, each with its child lines, appear in
                ' document-number order.
                .Open(c_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                c_Sql = String.Empty

                ' When no CTe matches, the file keeps only the A lines and the summary still
                ' reports the count, zero.
                If .RecordCount > 0 Then
                    '#Registro C - NF - Capa#
                    st_Status.Text = "Aguarde... Gerando Registro C."
                    Application.DoEvents()
                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    ' For each CTe the output is one C line, then its D lines, then any enabled F,
                    ' G, M and O lines, all keyed by this row's CD_CONHECIMENTO. rs_Cte stays on
                    ' this row while the inner recordsets are read.
                    While Not .EOF

                        ' CD_TOMADOR_SERVICO 0 takes the counterpart's CPF/CNPJ from the client
                        ' columns, and any other value takes it from the recipient columns. The
                        ' same choice is repeated for the IE flag, state and city further down.
                        If .Fields("CD_TOMADOR_SERVICO").Value = 0 Then      'Emitido
                            c_Cpf_Cnpj = Replace(.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", "")
                            c_Cpf_Cnpj = Replace(c_Cpf_Cnpj, "-", "")
                            c_Cpf_Cnpj = Replace(c_Cpf_Cnpj, "/", "")
                        Else                                            'Recebido
                            c_Cpf_Cnpj = Replace(.Fields("NR_CPFCNPJ_DESTINATARIO").Value, ".", "")
                            c_Cpf_Cnpj = Replace(c_Cpf_Cnpj, "-", "")
                            c_Cpf_Cnpj = Replace(c_Cpf_Cnpj, "/", "")
                        End If
                        ' This variable receives the branch's CPF/CNPJ digits, with dots, hyphens
                        ' and slashes removed, and it is written as the first data field of the C
                        ' line.
                        c_Inscricao_Estadual = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                        c_Inscricao_Estadual = Replace(c_Inscricao_Estadual, "-", "")
                        c_Inscricao_Estadual = Replace(c_Inscricao_Estadual, "/", "")

                        ' Line breaks become spaces and semicolons become hyphens, so the
                        ' observation cannot split the record across lines or add extra columns. A
                        ' null observation is written as an empty column.
                        c_Observacao = String.Empty
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then
                            c_Observacao = Replace(.Fields("DS_OBS").Value, vbNewLine, " ")
                        End If
                        c_Observacao = Replace(c_Observacao, ";", "-")
                        ' With a zero IPI base, the document total goes into the c_VlTotalIpi
                        ' column. Otherwise both totals stay at zero, because they start at zero
                        ' and are reset after every C line.
                        If .Fields("VL_BASE_IPI").Value = 0 Then
                            c_VlTotalIpi = .Fields("VL_TOTAL").Value
                        Else
                            c_VlTotalIcms = 0
                        End If

                        ' Status 4 forces both totals to zero, overriding the assignment above, so
                        ' that column pair is always 0 for those documents.
                        If .Fields("CD_STATUS").Value = 4 Then
                            c_VlTotalIpi = 0
                            c_VlTotalIcms = 0
                        End If

                        txt_Arquivo.Write("C")
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(c_Inscricao_Estadual)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(c_Cpf_Cnpj)
                        txt_Arquivo.Write(";")
                        ' The document number is written twice, filling two consecutive columns
                        ' with the same value.
                        txt_Arquivo.Write(.Fields("NR_DOCUMENTO").Value)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(.Fields("NR_DOCUMENTO").Value)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(.Fields("DS_ESPECIE_NF").Value)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(.Fields("NR_SERIE_DANFE").Value)
                        txt_Arquivo.Write(";")
                        ' An empty value still gets its delimiter, which leaves a blank column in
                        ' that position.
                        txt_Arquivo.Write("")
                        txt_Arquivo.Write(";")
                        ' Dates in the file use day-month-year separated by hyphens; the M lines
                        ' below use the same pattern.
                        txt_Arquivo.Write(Format(.Fields("DT_EMISSAO").Value, "dd-MM-yyyy"))
                        txt_Arquivo.Write(";")
                        ' Total, IPI base and IPI value are written only for status 2, and any
                        ' other status writes 0 in these three columns. The same status test later
                        ' writes N instead of S in a flag column.
                        If .Fields("CD_STATUS").Value = 2 Then
                            txt_Arquivo.Write(.Fields("VL_TOTAL").Value)
                        Else
                            txt_Arquivo.Write("0")
                        End If
                        txt_Arquivo.Write(";")
                        If .Fields("CD_STATUS").Value = 2 Then
                            txt_Arquivo.Write(.Fields("VL_BASE_IPI").Value)
                        Else
                            txt_Arquivo.Write("0")
                        End If
                        txt_Arquivo.Write(";")
                        If .Fields("CD_STATUS").Value = 2 Then
                            txt_Arquivo.Write(.Fields("Vl_IPI").Value)
                        Else
                            txt_Arquivo.Write("0")
                        End If
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(c_VlTotalIcms)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(c_VlTotalIpi)
                        txt_Arquivo.Write(";")
                        ' An IE equal to the exact text ISENTO writes 0, and any other value
                        ' writes 1. The next column is always 0, followed by state and city from
                        ' the side chosen by the tomador code.
                        If .Fields("CD_TOMADOR_SERVICO").Value = 0 Then      'Emitido
                            txt_Arquivo.Write(IIf(.Fields("NR_IE_CLIENTE").Value = "ISENTO", "0", "1"))
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write("0")
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(.Fields("DS_UF").Value)
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(.Fields("DS_CIDADE").Value)
                        Else                                            'Recebido
                            txt_Arquivo.Write(IIf(.Fields("NR_IE_DESTINATARIO").Value = "ISENTO", "0", "1"))
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write("0")
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(.Fields("DS_UF_DESTINATARIO").Value)
                            txt_Arquivo.Write(";")
                            txt_Arquivo.Write(.Fields("DS_CIDADE_DESTINATARIO").Value)
                        End If
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(c_Observacao)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(.Fields("CD_SINTEGRA").Value)
                        txt_Arquivo.Write(";")
                        ' Fixed values such as P, N, 0 and 1 are written for every CTe whatever
                        ' the data, with single spaces filling two blank columns.
                        txt_Arquivo.Write("P")
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(.Fields("CD_FRETE").Value)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(" ")
                        txt_Arquivo.Write(";")
                        If .Fields("CD_STATUS").Value = 2 Then
                            txt_Arquivo.Write("N")
                        Else
                            txt_Arquivo.Write("S")
                        End If
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write("N")
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(" ")
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write("0")
                        txt_Arquivo.Write(";")
                        ' Discount, freight, insurance and other charges are written as stored,
                        ' with no status test, unlike the total and IPI columns above.
                        txt_Arquivo.Write(.Fields("VL_DESCONTO").Value)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write("0")
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(.Fields("VL_FRETE").Value)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(.Fields("VL_SEGURO").Value)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(.Fields("VL_OUTRAS").Value)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write("1")
                        txt_Arquivo.Write(";")
                        ' The C line ends with the access key, a blank column, a zero and the
                        ' payment type, and this last field has no trailing delimiter.
                        txt_Arquivo.Write(.Fields("NR_CHAVE_NFE").Value)
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write("")
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write("0")
                        txt_Arquivo.Write(";")
                        txt_Arquivo.Write(.Fields("CD_TIPO_PAGAMENTO").Value)
                        txt_Arquivo.WriteLine()

                        ' Resetting here matters because the IPI-total assignment above runs in
                        ' only one branch. Without the reset, a value could carry over into the
                        ' next CTe's C line.
                        c_VlTotalIpi = 0
                        c_VlTotalIcms = 0

                        '#Registro C - NF - Itens#
                        With rs_Cfop_Cte
                            ' The CFOP recordset is reused for every CTe and reopened with the
                            ' current CD_CONHECIMENTO.
                            If .State = 1 Then .Close()

                            'Montagem do Sql Principal.
                            c_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_CFOP WHERE (CD_CONHECIMENTO = " & rs_Cte.Fields("CD_CONHECIMENTO").Value & ")"

                            .Open(c_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                            ' A CTe with no CFOP rows produces no D lines, but its C line has
                            ' already been written.
                            If .RecordCount > 0 Then
                                '#Registro D - Produtos CTe#
                                '#Registro D - CTe#
                                While Not .EOF

                                    st_Status.Text = "Aguarde... Gerando Registro D - Produtos CTe."
                                    Application.DoEvents()
                                    ' The CFOP code is built in three steps: dots removed, an
                                    ' extension chosen by payment type appended, then spaces
                                    ' removed. Type 0 uses DS_EXTENSAO_CONTABIL_AVISTA, types 1
                                    ' and 2 use DS_EXTENSAO_CONTABIL, and any other value leaves
                                    ' the bare code. For example, 1.234 with extension " 01"
                                    ' becomes 123401. The same rule is repeated for the F and G
                                    ' lines.
                                    c_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")
                                    Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                        Case 0  'Débito
                                            c_Cfop = c_Cfop & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                        Case 1  'Credito
                                            c_Cfop = c_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                                        Case 2  'Avista
                                            c_Cfop = c_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                                    End Select
                                    c_Cfop = Replace(c_Cfop, " ", "")

                                    ' The gap between accounting value and ICMS base decides the
                                    ' two amounts. Equal values give zero for both. Otherwise
                                    ' CD_INTF_BASE_ICMS 1 puts the difference in c_VlIcms, and any
                                    ' other value puts it in c_VlIcmsSubstituicao. With accounting
                                    ' 1000 and base 800, flag 1 gives 200 and 0; any other flag
                                    ' gives 0 and 200.
                                    If .Fields("VL_BASE_ICMS").Value = .Fields("VL_CONTABIL").Value Then
                                        c_VlIcms = 0
                                        c_VlIcmsSubstituicao = 0
                                    End If

                                    If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then
                                        If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                            c_VlIcms = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                            c_VlIcmsSubstituicao = 0
                                        Else
                                            c_VlIcmsSubstituicao = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                            c_VlIcms = 0
                                        End If
                                    End If

                                    ' Status 4 on the parent CTe zeroes both derived amounts,
                                    ' whatever the tests above chose.
                                    If rs_Cte.Fields("CD_STATUS").Value = 4 Then
                                        c_VlIcmsSubstituicao = 0
                                        c_VlIcms = 0
                                    End If

                                    'Enregistro D - DFe.
                                    txt_Arquivo.Write("D")
                                    txt_Arquivo.Write(";")
                                    txt_Arquivo.Write(c_Cfop)
                                    txt_Arquivo.Write(";")
                                    txt_Arquivo.Write("1")
                                    txt_Arquivo.Write(";")

                                    ' vl_valor holds the accounting value in both branches of If,
                                    ' so a zero value writes the literal 0.
                                    Dim vl_valor = If(.Fields("VL_CONTABIL").Value = 0, 0, .Fields("VL_CONTABIL").Value)
                                    If rs_Cte.Fields("CD_STATUS").Value = 2 Then
                                        If vl_valor = 0 Then
                                            txt_Arquivo.Write("0")
                                        Else
                                            ' The value is formatted with four decimals and its
                                            ' dots are removed. Under a culture with dot thousands
                                            ' and comma decimals, 1234.5 becomes 1.234,5000 and
                                            ' then 1234,5000. Documents whose status is not 2
                                            ' always write 0 here.
                                            txt_Arquivo.Write(Convert.ToDecimal(vl_valor).ToString("N4").Replace(".", ""))
                                        End If
                                    Else
                                        txt_Arquivo.Write("0")
                                    End If

                                    txt_Arquivo.Write(";")
                                    txt_Arquivo.Write(.Fields("AL_ICMS").Value)
                                    txt_Arquivo.Write(";")
                                    If rs_Cte.Fields("CD_STATUS").Value = 2 Then
                                        ' The ICMS value follows the same status-2 rule as the
                                        ' accounting value, while the rate is written for every
                                        ' status.
                                        txt_Arquivo.Write(.Fields("VL_ICMS").Value)
                                    Else
                                        txt_Arquivo.Write("0")
                                    End If
                                    txt_Arquivo.Write(";")
                                    txt_Arquivo.Write(c_VlIcms)
                                    txt_Arquivo.Write(";")
                                    ' The substitution amount is formatted with two decimals in
                                    ' the same way, so 200 becomes 200,00 under a comma-decimal
                                    ' culture, and zero is written as 0. c_VlIcms, written just
                                    ' before, is printed unformatted.
                                    If c_VlIcmsSubstituicao = 0 Then
                                        txt_Arquivo.Write("0")
                                    Else
                                        txt_Arquivo.Write(Convert.ToDecimal(c_VlIcmsSubstituicao).ToString("N2").Replace(".", ""))
                                    End If
                                    txt_Arquivo.Write(";")
                                    txt_Arquivo.Write("0")
                                    txt_Arquivo.Write(";")
                                    ' The D line ends with the accounting-table code and no
                                    ' trailing delimiter.
                                    txt_Arquivo.Write(.Fields("CD_TABELA_CONTABIL").Value)
                                    txt_Arquivo.WriteLine()

                                    c_VlIcms = 0
                                    c_VlIcmsSubstituicao = 0

                                    .MoveNext()
                                End While

                            End If

                        End With

                        ' This configuration check runs once for every CTe. When it returns False,
                        ' no F lines are written for that document.
                        If Busca_Campo_Tabela(Me.Name, "X_REGISTRO_F", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "") Then
                            '#Enregistro F - Itens CTe#
                            With rs_Itens_Cte
                                If .State = 1 Then .Close()
                                ' Only item rows with CD_STATUS 2 are read, so items with any
                                ' other status produce no F lines.
                                c_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_ITENS WHERE (CD_CONHECIMENTO = " & rs_Cte.Fields("CD_CONHECIMENTO").Value & ") AND (CD_STATUS = 2)"
                                .Open(c_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                c_Sql = String.Empty

                                '#Enregistro F - Itens CTe#
                                st_Status.Text = "Aguarde... Gerando Registro F - Itens CTe."
                                ' The status text is updated even when the CTe has no items.
                                Application.DoEvents()
                                If .RecordCount > 0 Then
                                    While Not .EOF

                                        ' The IPI and withheld amounts are reset for every item
                                        ' and never get other values, so their columns always
                                        ' carry 0.
                                        c_BcIpi = 0
                                        c_VlRetido = 0
                                        c_AlIpi = 0
                                        c_VlIpi = 0
                                        c_AlIpi = 0

                                        c_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")
                                        Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                            Case 0  'Débito
                                                c_Cfop = c_Cfop & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                            Case 1  'Credito
                                                c_Cfop = c_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            Case 2  'Avista
                                                c_Cfop = c_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                                        End Select
                                        c_Cfop = Replace(c_Cfop, " ", "")

                                        ' Each F line carries item, CFOP, material, tax situation,
                                        ' unit, quantity, unit price, total and the ICMS fields,
                                        ' followed by fixed zeros and blank columns. Only the unit
                                        ' is trimmed of spaces.
                                        txt_Arquivo.Write("F")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("CD_ITEM").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(c_Cfop)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("CD_MATERIAL").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("DS_SITTRIBUTARIA").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(Trim(.Fields("DS_UNIDADE").Value))
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("NR_QUANTIDADE").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("VL_UNITARIO").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("VL_TOTAL").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("VL_BASE_ICMS").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("AL_ICMS").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("VL_ICMS").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(c_VlRetido)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(c_BcIpi)
                                        txt_Arquivo.Write(";")
                                        ' Fixed zero amounts are written as 0,00 literals with a
                                        ' comma decimal separator. Database values on the same
                                        ' line are converted with the current culture instead.
                                        txt_Arquivo.Write("0,00")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("0,00")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("0,00")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(c_AlIpi)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(c_VlIpi)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("0,00")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("0,00")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("0,00")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("VL_DESCONTO").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("VL_OUTRAS").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("1")
                                        txt_Arquivo.Write(";")
                                        ' The output IPI situation code comes from the item row.
                                        ' The nine empty columns after it keep the line's field
                                        ' count fixed.
                                        txt_Arquivo.Write(.Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.WriteLine()

                                        .MoveNext()
                                    End While
                                End If
                                ' The items recordset is closed after each CTe. The other child
                                ' recordsets stay open until their next reopen or the final
                                ' cleanup.
                                .Close()
                            End With
                        End If

                        '#Registro G - PIS C#
                        If Busca_Campo_Tabela(Me.Name, "X_REGISTRO_G", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "") Then
                            ' G lines give PIS and COFINS per material for the CTe, using the same
                            ' CFOP rule as the D lines.
                            With rs_Pis_Cofins_Cte
                                If .State = 1 Then .Close()

                                'Montagem do Sql Principal.
                                c_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_PIS_COFINS WHERE (CD_CONHECIMENTO = " & rs_Cte.Fields("CD_CONHECIMENTO").Value & ")"

                                .Open(c_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                If .RecordCount > 0 Then
                                    st_Status.Text = "Aguarde... Gerando Registro G - CTe."
                                    Application.DoEvents()
                                    While Not .EOF
                                        'Enregistro G - PIS e Cofins
                                        txt_Arquivo.Write("G")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("CD_MATERIAL").Value)
                                        txt_Arquivo.Write(";")
                                        c_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")
                                        Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                            Case 0  'Débito
                                                c_Cfop = c_Cfop & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                            Case 1  'Credito
                                                c_Cfop = c_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                                            Case 2  'Avista
                                                c_Cfop = c_Cfop & .Fields("DS_EXTENSAO_CONTABIL").Value
                                        End Select
                                        c_Cfop = Replace(c_Cfop, " ", "")
                                        txt_Arquivo.Write(c_Cfop)
                                        txt_Arquivo.Write(";")
                                        ' The total is written twice in consecutive columns, and
                                        ' the PIS/COFINS situation code is also repeated further
                                        ' on.
                                        txt_Arquivo.Write(.Fields("VL_TOTAL").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("VL_TOTAL").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("AL_PIS").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("VL_PIS").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("AL_COFINS").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("VL_COFINS").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("1")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("0")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write("0")
                                        txt_Arquivo.Write(";")
                                        ' A null debit-type code leaves the last column empty.
                                        ' Every other G field is written as returned by the query.
                                        If Not IsDBNull(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value) Then
                                            txt_Arquivo.Write(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value)
                                        Else
                                            txt_Arquivo.Write("")
                                        End If
                                        txt_Arquivo.WriteLine()

                                        .MoveNext()
                                    End While
                                End If
                            End With
                        End If

                        '#Registro M - Informações sobre as origens das mercadorias (CT-e)
                        If Busca_Campo_Tabela(Me.Name, "X_REGISTRO_M", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "") Then
                            ' M lines list each note linked to the CTe: state, person type,
                            ' CPF/CNPJ, IE, date, codes, number, type, series and total.
                            With rs_Notas_Cte
                                If .State = 1 Then .Close()

                                'Montagem do Sql Principal.
                                c_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_NOTAS WHERE (CD_CONHECIMENTO = " & rs_Cte.Fields("CD_CONHECIMENTO").Value & ")"

                                .Open(c_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                If .RecordCount > 0 Then
                                    While Not .EOF
                                        st_Status.Text = "Aguarde... Gerando Registro M - CTe."
                                        Application.DoEvents()

                                        ' Declared inside the loop, so each note starts from its
                                        ' own field values. Dots, slashes and hyphens are stripped
                                        ' from both the document number and the IE.
                                        Dim c_Cpf_Cnpj_Nota As String = .Fields("NR_CPFCNPJ_NOTA").Value
                                        c_Cpf_Cnpj_Nota = Replace(c_Cpf_Cnpj_Nota, ".", "")
                                        c_Cpf_Cnpj_Nota = Replace(c_Cpf_Cnpj_Nota, "/", "")
                                        c_Cpf_Cnpj_Nota = Replace(c_Cpf_Cnpj_Nota, "-", "")

                                        Dim c_Ie_Nota As String = .Fields("NR_IE_NOTA").Value
                                        c_Ie_Nota = Replace(c_Ie_Nota, ".", "")
                                        c_Ie_Nota = Replace(c_Ie_Nota, "/", "")
                                        c_Ie_Nota = Replace(c_Ie_Nota, "-", "")

                                        'Enregistro M - Informações sobre as origens das mercadorias (CT-e).
                                        txt_Arquivo.Write("M")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("DS_UF_NOTA").Value)
                                        txt_Arquivo.Write(";")
                                        ' Same person-type rule as register A: 14 digits after
                                        ' stripping writes 2, anything else writes 1.
                                        If Len(c_Cpf_Cnpj_Nota) = 14 Then
                                            txt_Arquivo.Write("2")
                                        Else
                                            txt_Arquivo.Write("1")
                                        End If
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(c_Cpf_Cnpj_Nota)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(c_Ie_Nota)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(Format(.Fields("DT_EMISSAO_NOTA").Value, "dd-MM-yyyy"))
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("CD_SINTEGRA_NOTA").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("NR_DOCUMENTO_NOTA").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("DS_ESPECIE_NOTA").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("CD_SERIE_NOTA").Value)
                                        txt_Arquivo.Write(";")
                                        ' A blank column sits between the note series and the note
                                        ' total, which closes the line with no trailing delimiter.
                                        txt_Arquivo.Write("")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("Vl_TOTAL_NOTA").Value)
                                        txt_Arquivo.WriteLine()

                                        .MoveNext()
                                    End While
                                End If
                            End With
                        End If

                        '#Registro O - Centro de Custo CTe#
                        If Busca_Campo_Tabela(Me.Name, "X_REGISTRO_O", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "") Then
                            ' O lines give each cost center and its percentage for the CTe, one
                            ' line per row returned.
                            With rs_Centro_Custo_Cte
                                If .State = 1 Then .Close()

                                'Montagem do Sql Principal.
                                c_Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_CENTRO_CUSTO WHERE (CD_CONHECIMENTO = " & rs_Cte.Fields("CD_CONHECIMENTO").Value & ")"

                                .Open(c_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                If .RecordCount > 0 Then
                                    While Not .EOF
                                        st_Status.Text = "Aguarde... Gerando Registro O - CTe."
                                        Application.DoEvents()

                                        txt_Arquivo.Write("O")
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("CD_CENTRO_CUSTO").Value)
                                        txt_Arquivo.Write(";")
                                        txt_Arquivo.Write(.Fields("NR_PERCENTUAL").Value)
                                        txt_Arquivo.WriteLine()

                                        .MoveNext()
                                    End While
                                End If
                            End With
                        End If

                        ' Progress counts CTe headers only; child lines do not advance it.
                        ProgressBar.Value += 1
                        ' rs_Cte moves only after all child queries are done, because each of them
                        ' reads CD_CONHECIMENTO from its current row.
                        .MoveNext()
                    End While
                End If
            End With

            d_Fim = Now
            ' The elapsed time covers both the entity pass and the CTe pass, measured from the
            ' start time taken before the queries.
            d_Tempo = d_Fim.Subtract(st_Inicio)

            TreeView.Nodes.Add("Informações Arquivo Saída Conhecimento Frete.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & c_Nome_Txt & ".txt")
            ' Both figures express the whole span, not minutes plus leftover seconds, so 90
            ' seconds shows as 1.5 minutes and 90 seconds.
            TreeView.Nodes.Add("Tempo decorrido: " & d_Tempo.TotalMinutes.ToString("0.000000") & " minutos e " & d_Tempo.TotalSeconds.ToString("0.000000") & " segundos")
            ' RecordCount here is the number of CTe rows read, which equals the number of C lines
            ' written.
            TreeView.Nodes.Add("Número de Notas Geradas: " & rs_Cte.RecordCount)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            st_Inicio = Now
            d_Tempo = st_Inicio.Subtract(st_Inicio)
            d_Tempo = Nothing

            c_Nome_Txt = String.Empty
            c_Cpf_Cnpj = String.Empty
            c_Inscricao_Estadual = String.Empty
            c_Cfop = String.Empty

            c_Caminho = String.Empty
            c_Telefone = String.Empty

            ' Closing flushes the buffered text to disk; before this point the file on disk may
            ' hold only part of the output.
            txt_Arquivo.Close()

            ' Each recordset is closed only if it is open (State 1), then released, including the
            ' ones already closed inside the loop.
            If rs_Cte.State = 1 Then rs_Cte.Close()
            rs_Cte = Nothing
            If rs_Cfop_Cte.State = 1 Then rs_Cfop_Cte.Close()
            rs_Cfop_Cte = Nothing
            If rs_Itens_Cte.State = 1 Then rs_Itens_Cte.Close()
            rs_Itens_Cte = Nothing
            If rs_Pis_Cofins_Cte.State = 1 Then rs_Pis_Cofins_Cte.Close()
            rs_Pis_Cofins_Cte = Nothing
            If rs_Centro_Custo_Cte.State = 1 Then rs_Centro_Custo_Cte.Close()
            rs_Centro_Custo_Cte = Nothing
            If rs_Notas_Cte.State = 1 Then rs_Notas_Cte.Close()
            rs_Notas_Cte = Nothing

            ' Same UI reset as in the Catch: progress bar hidden, loading indicator ended and
            ' status set back to Pronto.
            ProgressBar.Visible = False
            Loading_Fim()
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Closing the writer here keeps whatever lines were written before the exception, so a
            ' failed run leaves a partial file.
            txt_Arquivo.Close()
            ProgressBar.Visible = False
            Loading_Fim()
            st_Status.Text = "Pronto."
            ' The message is joined with the running method's name, taken through reflection, and
            ' passed to Trata_Erros together with the form name.
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

End Class
