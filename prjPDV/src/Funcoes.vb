' Helpers for the point-of-sale screens. They validate state registrations and CPF numbers, find
' report layout files under the application's rpt folder, normalize typed dates into dd/MM/yyyy,
' read a printer's ledger account from the database, filter keystroke codes, translate database
' error numbers into messages, and convert HTML to plain text. Most routines catch their own
' exceptions and pass the message and method name to Trata_Erros instead of throwing, so callers
' get a default or unassigned result rather than an exception. Validation results reach the user
' through frm_Principal's ErrorProvider (Format_Data) or a returned message (CheckIE).
' Verifica_ErrorProvider later reads those error marks back.
Imports System.Text.RegularExpressions
Imports ADODB
Imports Mivorio.Empresarial.Utilitarios.Extensions
Imports nMivorio.Configuracoes
Imports nMivorio.Tools.Extensions
Imports Mivorio.Empresarial.Repositorio

Partial Module Funcoes

#Region "Check 'Inscrição Estadual'"

    ''' <summary>
    ''' Returns an empty string when the registration is valid for the given state and an error
    ''' message otherwise, so callers test the result against "" rather than a Boolean.
    ''' </summary>
    Public Function CheckIE(ByVal sIE As String, ByVal sUF As String) As String

        Try
            ' Strips the usual mask characters so a value typed as "12.345.678/9-0" reaches the
            ' validator as digits only; other separators such as spaces are kept.
            sIE = sIE.Replace("/", "").Replace("-", "").Replace(".", "")

            ' EhInscricaoEstadualValida is an extension method from the imported utility
            ' libraries; it receives the unmasked number together with the state code.
            If Not sIE.EhInscricaoEstadualValida(sUF) Then
                CheckIE = "Inscrição Estadual Inválida."
            Else
                CheckIE = ""
            End If

        Catch ex As Exception
            ' Any exception, including a null sIE failing on Replace, is logged and reported as an
            ' invalid registration, so a failure never passes as valid.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            CheckIE = "Inscrição Estadual Inválida."
        End Try

    End Function

#End Region

#Region "Configura Relatório"

    ''' <summary>
    ''' Maps a print style to the full path of a layout file. Style 0 means no graphic report and
    ''' yields "", 1 searches the graphic folders, 2 searches the text folder, and anything above 2
    ''' is rejected. Because Estilo is a Byte, these four cases cover every possible value. On a
    ''' miss the user sees a message, Loading_Fim is called and "" is returned, so callers must
    ''' treat "" as "do not print".
    ''' </summary>
    Public Function Configura_Relatorio(ByVal Estilo As Byte, ByVal Relatorio As String) As String

        Try
            Select Case Estilo
                Case 0

                    '-------------------------------------------------
                    'Relatório não será Impresso em Gráfico.
                    '-------------------------------------------------
                    Configura_Relatorio = ""

                Case 1

                    ' These four layouts prefer a customized copy in rpt\Personalizado over the
                    ' stock one in rpt\Grafico; every other layout uses the reverse order below.
                    If Relatorio = "rel_DanfeNFCe.lay" Or Relatorio = "rel_Carne_PDV.lay" Or Relatorio = "rel_Operador_NFCESAT.lay" Or Relatorio = "rel_Sangria_Suprimento_NFCESAT.lay" Then

                        ' Dir$ returns the file name when the file exists and "" otherwise, so a
                        ' length above zero means the file was found.
                        If Len(Dir$(My.Application.Info.DirectoryPath & "\rpt\Personalizado\" & Relatorio)) > 0 Then
                            'Relatório Definido por PADRÃO DO SISTEMA > PERSONALIZADO
                            Configura_Relatorio = My.Application.Info.DirectoryPath & "\rpt\Personalizado\" & Relatorio
                        ElseIf Len(Dir$(My.Application.Info.DirectoryPath & "\rpt\Grafico\" & Relatorio)) > 0 Then
                            'Relatório Definido por PADRÃO DO SISTEMA > GRAPHOS
                            Configura_Relatorio = My.Application.Info.DirectoryPath & "\rpt\Grafico\" & Relatorio
                        Else
                            '-------------------------------------------------
                            'Relatório não Localizado no Caminho Definido
                            '-------------------------------------------------
                            Call MsgBox("Relatório não Localizado.", vbCritical + vbOKOnly, My.Application.Info.Title)
                            Configura_Relatorio = ""
                            Call Loading_Fim()
                        End If

                    Else

                        ' For ordinary graphic layouts the stock rpt\Grafico copy wins, and
                        ' rpt\Personalizado is only a fallback.
                        If Len(Dir$(My.Application.Info.DirectoryPath & "\rpt\Grafico\" & Relatorio)) > 0 Then
                            'Relatório Definido por PADRÃO DO SISTEMA > GRAPHOS
                            Configura_Relatorio = My.Application.Info.DirectoryPath & "\rpt\Grafico\" & Relatorio
                        ElseIf Len(Dir$(My.Application.Info.DirectoryPath & "\rpt\Personalizado\" & Relatorio)) > 0 Then
                            'Relatório Definido por PADRÃO DO SISTEMA > PERSONALIZADO
                            Configura_Relatorio = My.Application.Info.DirectoryPath & "\rpt\Personalizado\" & Relatorio
                        Else
                            '-------------------------------------------------
                            'Relatório não Localizado no Caminho Definido
                            '-------------------------------------------------
                            Call MsgBox("Relatório não Localizado.", vbCritical + vbOKOnly, My.Application.Info.Title)
                            Configura_Relatorio = ""
                            Call Loading_Fim()
                        End If

                    End If

                Case 2

                    ' Text-mode reports come from rpt\Texto first, with rpt\Personalizado as the
                    ' fallback.
                    If Len(Dir$(My.Application.Info.DirectoryPath & "\rpt\Texto\" & Relatorio)) > 0 Then
                        Configura_Relatorio = My.Application.Info.DirectoryPath & "\rpt\Texto\" & Relatorio
                    ElseIf Len(Dir$(My.Application.Info.DirectoryPath & "\rpt\Personalizado\" & Relatorio)) > 0 Then
                        'Relatório Definido por PADRÃO DO SISTEMA > PERSONALIZADO
                        Configura_Relatorio = My.Application.Info.DirectoryPath & "\rpt\Personalizado\" & Relatorio
                    Else
                        '-------------------------------------------------
                        'Relatório não Localizado no Caminho Definido
                        '-------------------------------------------------
                        Call MsgBox("Relatório não Localizado.", vbCritical + vbOKOnly, My.Application.Info.Title)
                        Configura_Relatorio = ""
                        Call Loading_Fim()
                    End If

                ' Reaching this case means the caller passed an unsupported style code, for
                ' example 3.
                Case Is > 2

                    '-------------------------------------------------
                    'Comando não Identificado.
                    '-------------------------------------------------
                    Call MsgBox("Comando não Identificado." & Chr(13) & "Entre em Contato com o Administrador do Sistema.", vbCritical + vbOKOnly, My.Application.Info.Title)
                    Configura_Relatorio = ""
                    Call Loading_Fim()

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

#End Region

#Region "Decriptação de Senha"

    ''' <summary>
    ''' Reverses Encryptar by lowering each character's code by one, so "bcd" becomes "abc". An
    ''' empty string gives "". A character whose code is 0 makes Chr fail, and the exception goes to
    ''' Trata_Erros.
    ''' </summary>
    Public Function Decryptar(ByVal Texto As String) As String

        Try
            Dim contador As Integer = 0
            Dim Decrypitar As String = ""
            Dim Codigo_Ascii As Integer = 0

            For contador = 1 To Len(Texto)
                ' Asc of Mid(Texto, contador) reads only the first character of the remaining
                ' substring, which is the character at position contador.
                Codigo_Ascii = Asc(Mid(Texto, contador))
                Decrypitar = Decrypitar + Chr(Codigo_Ascii - 1)
            Next contador

            Decryptar = Decrypitar

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

#End Region

#Region "Criptação de Senha"

    ''' <summary>
    ''' Raises each character's code by one, so "abc" becomes "bcd". Decryptar undoes this exactly,
    ''' and values stored with one must be read back with the other.
    ''' </summary>
    Public Function Encryptar(ByVal Texto As String) As String

        Try
            Dim contador As Integer = 0
            Dim Decrypitar As String = ""
            Dim Codigo_Ascii As Integer = 0

            ' Processes the string one character at a time from position 1, in the same way as
            ' Decryptar, so the output length always equals the input length.
            For contador = 1 To Len(Texto)
                Codigo_Ascii = Asc(Mid(Texto, contador))
                Decrypitar = Decrypitar + Chr(Codigo_Ascii + 1)
            Next contador

            Encryptar = Decrypitar

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

#End Region

#Region "Format Data"

    ''' <summary>
    ''' Accepts a date typed in a short form, expands it to a full date, writes it back to the
    ''' control as dd/MM/yyyy and sets or clears the control's ErrorProvider message. Returns True
    ''' only when the final text is a valid date.
    ''' </summary>
    Public Function Format_Data(ByVal CP_Data As System.Windows.Forms.Control, ByVal Data As String) As Boolean

        Try
            Dim Conteudo As Integer = Len(Data)

            ' Fewer than four characters cannot hold both a two-digit day and a two-digit month.
            If Conteudo < 4 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, CP_Data, "Digite pelo menos o dia e mês desejado.")
                Format_Data = False
                Exit Function
            ElseIf Conteudo = 4 Then
                ' Four digits are read as ddMM, and the year is taken from the value returned by
                ' Busca_DataHora_Servidor(1). For example, "2512" becomes "25/12/" followed by
                ' that year.
                Data = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & CStr(Year(Busca_DataHora_Servidor(1)))
            ElseIf Conteudo = 5 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, CP_Data, "Digite pelo menos o dia e mês desejado.")
                Format_Data = False
                Exit Function
            ElseIf Conteudo = 6 Then
                ' Six digits are read as ddMMyy, so "251223" becomes "25/12/23" and IsDate/CDate
                ' then settle the century.
                Data = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Mid(Data, 5, 2)
            ElseIf Conteudo = 8 Then
                ' Eight characters are either already "dd/MM/yy", with slashes at positions 3 and
                ' 6, or a bare ddMMyyyy. For example, "25122023" becomes "25/12/2023".
                If Not (Mid(Data, 3, 1) = "/" And Mid(Data, 6, 1) = "/") Then
                    Data = Left(Data, 2) & "/" & Mid(Data, 3, 2) & "/" & Right(Data, 4)
                End If
            ElseIf Conteudo > 8 Then
                ' Longer input is accepted only when it is already slash-separated, such as
                ' "25/12/2023". Seven-character input skips every branch and goes straight to
                ' IsDate.
                If Not (Mid(Data, 3, 1) = "/" And Mid(Data, 6, 1) = "/") Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, CP_Data, "Digite pelo menos o dia e mês desejado.")
                    Format_Data = False
                    Exit Function
                End If
            End If

            ' IsDate and CDate parse using the current culture, so the dd/MM order assumed above
            ' depends on the machine's regional settings.
            If IsDate(Data) Then
                ' The control's text is replaced with the normalized form, and the ErrorProvider
                ' message is cleared so a later Verifica_ErrorProvider check no longer sees an
                ' error on it.
                CP_Data.Text = Format(CDate(Data), "dd/MM/yyyy")
                Call Provider_Erro(frm_Principal.ErrorProvider, CP_Data, "")
                Format_Data = True
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, CP_Data, "A Data Informada é Inválida.")
                Format_Data = False
            End If

        Catch ex As Exception
            Format_Data = False
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Returns, through the ByRef argument, the ledger account configured for the current printer
    ''' Cd_Impressora, or 1 when that column is not numeric (for example NULL).
    ''' </summary>
    Public Sub Get_Dados_Financeiro(ByRef Cd_Conta_CTB As Long)

        Try
            Dim Rst As New ADODB.Recordset
            Dim Sql As String

            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Cd_Impressora is concatenated directly into the SQL text, so it must hold a numeric
            ' code.
            Sql = "SELECT CD_CONTA_CONTABIL FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = " & Cd_Impressora

            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst, Sql)

            Sql = String.Empty

            ' If no row matches, reading a field at end of file raises an ADO error. It is caught
            ' below, and Cd_Conta_CTB keeps whatever value the caller passed in.
            If IsNumeric(Rst.Fields("CD_CONTA_CONTABIL").Value) Then
                Cd_Conta_CTB = Rst.Fields("CD_CONTA_CONTABIL").Value
            Else
                Cd_Conta_CTB = 1
            End If

            Rst.Close()

            Rst = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the upper-case form of a single character as a string, for example 'a' becomes "A".
    ''' </summary>
    Public Function Letras(ByVal Texto As Char) As String

        Try
            Letras = Char.ToUpper(Texto)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Keystroke filter that returns the character code to keep or 0 to discard it. Digits 48 to 57
    ''' ('0' to '9'), backspace and Esc pass through unchanged.
    ''' </summary>
    Public Function Numeros(ByVal Codigo As Integer) As Integer

        Try
            If Codigo = 8 Then
                '-------------------------------------------------
                'Para Dar suporte para "BACK_SPACE"
                '-------------------------------------------------
                Numeros = Codigo
            ElseIf Codigo = 27 Then
                '-------------------------------------------------
                'Para Dar suporte para "ESC"
                '------------------------------------------------- 
                Numeros = Codigo
            ElseIf Codigo < 48 Or Codigo > 57 Then
                ' Any other code, for example 65 ('A'), is replaced with 0.
                Numeros = 0
            Else
                Numeros = Codigo
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Like Numeros, but also allows one decimal comma (code 44). Ds_Numero is the text already in
    ''' the field and is used to refuse a second comma.
    ''' </summary>
    Public Function NumerosD(ByVal Codigo As Integer, ByVal Ds_Numero As String) As Integer

        Try
            If Codigo = 8 Then
                '-------------------------------------------------
                'Para Dar suporte para "BACK_SPACE"
                '-------------------------------------------------
                NumerosD = Codigo
            ElseIf Codigo = 27 Then
                '-------------------------------------------------
                'Para Dar suporte para "ESC"
                '-------------------------------------------------
                NumerosD = Codigo
            ElseIf Codigo = 44 Then
                ' If the field already holds "12,5", another ',' returns 0. If it holds "125", the
                ' comma is kept.
                If Ds_Numero.ToUpper.IndexOf(",") >= 0 Then
                    NumerosD = 0
                    Exit Function
                Else
                    NumerosD = Codigo
                End If
            ElseIf Codigo < 48 Or Codigo > 57 Then
                NumerosD = 0
            Else
                NumerosD = Codigo
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Like Numeros, but also lets the semicolon (code 59) through, so several numbers can be typed
    ''' separated by ';'.
    ''' </summary>
    Public Function NumerosP(ByVal Codigo As Integer) As Integer

        Try
            If Codigo = 8 Then
                '-------------------------------------------------
                'Para Dar suporte para "BACK_SPACE"
                '-------------------------------------------------
                NumerosP = Codigo
            ElseIf Codigo = 27 Then
                '-------------------------------------------------
                'Para Dar suporte para "ESC"
                '-------------------------------------------------
                NumerosP = Codigo
            ElseIf Codigo = 59 Then
                NumerosP = Codigo
            ElseIf Codigo < 48 Or Codigo > 57 Then
                NumerosP = 0
            Else
                NumerosP = Codigo
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

#Region "Trata Erros"

    ''' <summary>
    ''' Converts a database error number into a user message. It returns 0 when the error was known
    ''' and already shown (or there was none) and 1 when the caller must handle the error itself; a
    ''' failure inside this routine also returns 1.
    ''' </summary>
    Public Function TrataErro_Grids(ByVal Cod_Erro As Integer) As Byte

        Try
            Select Case Cod_Erro
                Case 0
                    '---------------------------------------------
                    'Sem Erros.
                    '---------------------------------------------
                    TrataErro_Grids = 0
                ' 547 is the SQL Server number for a foreign-key or reference constraint conflict,
                ' here reported as the row still having related records.
                Case 547
                    '---------------------------------------------
                    'Erro de Exclusão Referência de Integridade
                    '---------------------------------------------
                    '"A instrução DELETE conflitou com a restrição REFERENCE <nome_restrição>."
                    '--O conflito ocorreu no banco de dados FQdbPrincipal, tabela <nome_tabela>, column <'nome_coluna'>. 
                    '-------------------------------------------------
                    Call MsgBox("Este Registro contem Relacionamentos.", vbCritical + vbOKOnly, My.Application.Info.Title)
                    TrataErro_Grids = 0
                ' 2627 is the SQL Server number for a primary or unique key violation, that is, a
                ' duplicate code.
                Case 2627
                    '---------------------------------------------
                    'Erro de Chave de Registro Duplicado.
                    '---------------------------------------------
                    'Início Mensagem de Erro
                    '---------------------------------------------
                    Call MsgBox("Registro existente com este Código.", vbCritical + vbOKOnly, My.Application.Info.Title)
                    TrataErro_Grids = 0
                Case 6159
                    '---------------------------------------------
                    'Erro na Exclusão, Múltiplos Registros.
                    '---------------------------------------------
                    'Início Mensagem de Erro
                    '---------------------------------------------
                    Call MsgBox("Para Excluir você deve selecionar apenas um Registro.", vbCritical + vbOKOnly, My.Application.Info.Title)
                    TrataErro_Grids = 0
                ' Unlisted codes return 1 without any message.
                Case Else
                    TrataErro_Grids = 1
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            TrataErro_Grids = 1
        End Try

    End Function

#End Region

#Region "Verifica ErrorProvider"

    ''' <summary>
    ''' Returns True when a TextBox on the form carries an ErrorProvider message, so callers can
    ''' refuse to save while a field is still marked invalid. The status bar shows a wait text while
    ''' the check runs.
    ''' </summary>
    Public Function Verifica_ErrorProvider(ByVal Formulario As Form, ByVal Provider As ErrorProvider) As Boolean

        ' The controls are sorted by TabIndex so they are visited in the same order the user tabs
        ' through the form.
        Dim Lista As List(Of Control) = Configuracao.Obter_Controles(Of TextBox)(Formulario)

        '---------------------------------
        'Ordena por Tab Index
        '---------------------------------
        Dim Lista_Ordenada As New List(Of Control)(From ctrl As Control In Lista
                                                   Order By ctrl.TabIndex)

        Try
            ' The status bar returns to "Pronto." only when no exception occurs, because an
            ' exception skips the next two lines.
            frm_Principal.st_Status.Text = "Aguarde... Verificando Alterações."

            Verifica_ErrorProvider = Verifica_ErrorProvider_Interno(Lista_Ordenada, Provider)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Walks the given controls in order. Containers are expanded into their own children, sorted
    ''' by TabIndex, and leaf controls are tested for an error message.
    ''' </summary>
    Private Function Verifica_ErrorProvider_Interno(ByVal ControleInterno As List(Of Control), ByVal Provider As ErrorProvider) As Boolean

        Dim Controles As Control
        Dim Existe_Erro As Boolean = False

        Try
            For Each Controles In ControleInterno

                ' Controls with children, such as panels or group boxes, are not tested
                ' themselves; the call goes one level deeper into their children.
                If Controles.HasChildren Then

                    Dim Lista As List(Of Control) = Configuracao.Obter_Controles(Of Control)(Controles)

                    '---------------------------------
                    'Ordena por Tab Index
                    '---------------------------------
                    Dim Lista_Ordenada As New List(Of Control)(From ctrl As Control In Lista
                                                               Order By ctrl.TabIndex)
                    ' The recursive call applies the same tab-order walk to the container's
                    ' children.
                    Verifica_ErrorProvider_Interno(Lista_Ordenada, Provider)

                Else
                    ' TypeName must be exactly "TextBox", so subclasses of TextBox are not
                    ' matched. Whitespace-only error text counts as no error.
                    If TypeName(Controles) = "TextBox" And Trim(Provider.GetError(Controles)) <> "" Then
                        Existe_Erro = True
                    End If
                End If

            Next

            Return Existe_Erro

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

#End Region

#Region "Verifica CPF Válido"

    ''' <summary>
    ''' Checks a Brazilian CPF by recomputing its two check digits from the first nine digits and
    ''' comparing them with the last two.
    ''' </summary>
    Public Function CPF_VALIDO(ByVal parVALCPF As String) As Boolean

        Dim strnnumcpf As String, strnverific As String, strndigito As String
        Dim intnvalcpf As Long, intndigi2 As Long, intndigi1 As Long, intncont As Long

        parVALCPF = Trim(parVALCPF)

        ' Only the exact 11-character digit form is accepted, so a masked value such as
        ' "111.444.777-35" (14 characters) is rejected.
        If Len(parVALCPF) <> 11 Then
            CPF_VALIDO = False   'Não tem 11 números
        Else
            strnnumcpf = Left(parVALCPF, 9)
            strnverific = Right(parVALCPF, 2)

            ' The first pass computes the first check digit and appends it; the second pass
            ' computes the second check digit over the resulting ten digits.
            For intncont = 1 To 2
                Dim intnsomacpf As Long
                ' Weights start at 2 on the rightmost digit and grow by one to the left: 2 to 10
                ' on the first pass and 2 to 11 on the second.
                intndigi2 = 2
                intnsomacpf = 0
                For intndigi1 = Len(strnnumcpf) To 1 Step -1
                    intnsomacpf =
                    intnsomacpf + Val(Mid(strnnumcpf, intndigi1, 1)) * intndigi2
                    intndigi2 = intndigi2 + 1
                Next
                ' Example with 111444777: the weighted sum is 162, and 162 Mod 11 is 8, so the
                ' digit is 11 - 8 = 3. The second pass over 1114447773 sums to 204, and 204 Mod 11
                ' is 6, which gives 5.
                intnvalcpf = 11 - (intnsomacpf Mod 11)
                ' Results of 10 or 11 become 0. Str puts a leading space before positive numbers,
                ' so Trim and Left keep exactly one digit character.
                strndigito = Left(Trim(Str(IIf((intnvalcpf >= 10), 0, intnvalcpf))), 1)
                strnnumcpf = strnnumcpf & strndigito
            Next intncont

            ' For 11144477735 the computed "35" matches the typed last two digits, so the CPF is
            ' accepted.
            If Right(strnnumcpf, 2) = strnverific Then
                CPF_VALIDO = True    'Valido
            Else
                CPF_VALIDO = False   'invalido
            End If
        End If

    End Function

#End Region

    ''' <summary>
    ''' Produces readable plain text from HTML through a fixed chain of replacements. Whitespace is
    ''' normalized, head, script and style blocks are dropped, layout tags become tabs and line
    ''' breaks, the remaining tags and entities are removed, and runs of breaks and tabs are then
    ''' capped. On any exception a message box appears and the original text is returned unchanged.
    ''' </summary>
    Public Function Converte_HTML_TXT(ByVal source As String) As String

        Try
            Dim html As String

            'Replace line breaks with space
            'because browsers inserts space
            html = source.Replace(Chr(13), " ")
            ' Line feeds and carriage returns both become spaces. This leaves the text on one
            ' line, so the later ".*" patterns, which do not match newlines, can span the whole
            ' document.
            html = html.Replace(Chr(10), " ")

            'Remove step-formatting
            html = html.Replace(Chr(9), "")

            'Remove repeating spaces because browsers 
            'ignore them
            html = Regex.Replace(html,
                                   "( )+", " ")

            'Remove the header (prepare first by clearing attributes)
            html = Regex.Replace(html,
                   "<( )*head([^>])*>", "<head>",
                   RegexOptions.IgnoreCase)

            ' Normalizes closing head tags written with inner spaces, such as "< / head >", so the
            ' removal below finds a plain "</head>".
            html = Regex.Replace(html,
                   "(<( )*(/)( )*head( )*>)", "</head>",
                   RegexOptions.IgnoreCase)

            ' The match is greedy, so everything from the first <head> to the last </head> is
            ' removed, including any text between separate head pairs.
            html = Regex.Replace(html,
                   "(<head>).*(</head>)", String.Empty,
                   RegexOptions.IgnoreCase)

            'remove all scripts (prepare first by clearing attributes)
            html = Regex.Replace(html,
               "<( )*script([^>])*>", "<script>",
               RegexOptions.IgnoreCase)

            html = Regex.Replace(html,
                   "(<( )*(/)( )*script( )*>)", "</script>",
                   RegexOptions.IgnoreCase)

            ' Also greedy: if the page has several scripts, everything from the first <script> to
            ' the last </script> is removed, including content between them.
            html = Regex.Replace(html,
                   "(<script>).*(</script>)", String.Empty,
                   RegexOptions.IgnoreCase)

            'remove all styles (prepare first by clearing attributes)
            html = Regex.Replace(html,
               "<( )*style([^>])*>", "<style>",
               RegexOptions.IgnoreCase)

            html = Regex.Replace(html,
                   "(<( )*(/)( )*style( )*>)", "</style>",
                   RegexOptions.IgnoreCase)

            ' Removes style blocks greedily, in the same way as the scripts above.
            html = Regex.Replace(html,
                   "(<style>).*(</style>)", String.Empty,
                   RegexOptions.IgnoreCase)

            'insert tabs in spaces of <td> tags
            html = Regex.Replace(html,
                   "<( )*td([^>])*>", Chr(9),
                   RegexOptions.IgnoreCase)

            'insert line breaks in places of <BR> and <LI> tags
            html = Regex.Replace(html,
                   "<( )*br( )*>", Chr(13),
                   RegexOptions.IgnoreCase)
            html = Regex.Replace(html,
                   "<( )*li( )*>", Chr(13),
                   RegexOptions.IgnoreCase)

            'insert line paragraphs (double line breaks) in place
            'if <P>, <DIV> and <TR> tags
            html = Regex.Replace(html,
                   "<( )*div([^>])*>", Chr(13) & Chr(13),
                   RegexOptions.IgnoreCase)
            ' Each table row and paragraph becomes a blank line (two carriage returns), and each
            ' <td> earlier became a tab, so tables come out as tab-separated rows.
            html = Regex.Replace(html,
                   "<( )*tr([^>])*>", Chr(13) & Chr(13),
                   RegexOptions.IgnoreCase)
            ' The pattern "<( )*p([^>])*>" also matches other tags that start with p, such as
            ' <pre>, because [^>]* allows any characters after the p.
            html = Regex.Replace(html,
                   "<( )*p([^>])*>", Chr(13) & Chr(13),
                   RegexOptions.IgnoreCase)

            'Remove remaining tags like <a>, links, images, 
            'comments etc - anything thats enclosed inside < >
            html = Regex.Replace(html,
                   "<[^>]*>", String.Empty,
                   RegexOptions.IgnoreCase)

            'replace special characters:
            html = Regex.Replace(html,
                   " ", " ",
                   RegexOptions.IgnoreCase)

            ' Bullet entities are turned into " * " so list markers stay visible in the text.
            html = Regex.Replace(html,
                   "&bull;", " * ",
                   RegexOptions.IgnoreCase)
            ' Single angle-quote entities become plain "<" and ">". Real tags are already gone by
            ' this step, so these characters are not stripped again.
            html = Regex.Replace(html,
                   "&lsaquo;", "<",
                   RegexOptions.IgnoreCase)
            html = Regex.Replace(html,
                   "&rsaquo;", ">",
                   RegexOptions.IgnoreCase)
            html = Regex.Replace(html,
                   "&trade;", "(tm)",
                   RegexOptions.IgnoreCase)
            html = Regex.Replace(html,
                   "&frasl;", "/",
                   RegexOptions.IgnoreCase)
            ' Escaped angle brackets are decoded only after tag removal, so text such as
            ' "&lt;b&gt;" survives as literal "<b>" and is not treated as a tag.
            html = Regex.Replace(html,
                   "&lt;", "<",
                   RegexOptions.IgnoreCase)
            html = Regex.Replace(html,
                   "&gt;", ">",
                   RegexOptions.IgnoreCase)
            html = Regex.Replace(html,
                   "&copy;", "(c)",
                   RegexOptions.IgnoreCase)
            html = Regex.Replace(html,
                   "&reg;", "(r)",
                   RegexOptions.IgnoreCase)
            ' Remove all others. More can be added, see
            ' http://hotwired.lycos.com/webmonkey/reference/special_characters/
            html = Regex.Replace(html,
                   "&(.{2,6});", String.Empty,
                   RegexOptions.IgnoreCase)

            ' make line breaking consistent
            html = html.Replace(Chr(10), Chr(13))

            ' Remove extra line breaks and tabs:
            ' replace over 2 breaks with 2 and over 4 tabs with 4. 
            ' Prepare first to remove any whitespaces in between
            ' the escaped characters and remove redundant tabs in between line breaks
            html = Regex.Replace(html,
                   "(" & Chr(13) & ")( )+(" & Chr(13) & ")",
                   Chr(13) & Chr(13), RegexOptions.IgnoreCase)
            ' Like the line above it, this and the next few patterns squeeze out spaces between
            ' tab and break characters, so that the run-capping loop below sees adjacent runs.
            html = Regex.Replace(html,
                   "(" & Chr(9) & ")( )+(" & Chr(9) & ")",
                   Chr(9) & Chr(9), RegexOptions.IgnoreCase)
            html = Regex.Replace(html,
                   "(" & Chr(9) & ")( )+(" & Chr(13) & ")",
                   Chr(9) & Chr(13), RegexOptions.IgnoreCase)
            html = Regex.Replace(html,
                   "(" & Chr(13) & ")( )+(" & Chr(9) & ")",
                   Chr(13) & Chr(9), RegexOptions.IgnoreCase)
            ' A line that holds only tabs, such as CR TAB TAB CR, becomes a plain blank line (two
            ' carriage returns).
            html = Regex.Replace(html,
                   "(" & Chr(13) & ")(" & Chr(9) & ")+(" & Chr(13) & ")",
                   Chr(13) & Chr(13), RegexOptions.IgnoreCase)
            ' Several tabs at the start of a line shrink to a single tab.
            html = Regex.Replace(html,
                   "(" & Chr(13) & ")(" & Chr(9) & ")+",
                   Chr(13) & Chr(9), RegexOptions.IgnoreCase)

            'Remove redundant breaks and tabs
            Dim breaks As String = Chr(13) & Chr(13) & Chr(13)
            ' The loop replaces runs of 3 or more breaks with 2 and runs of 5 or more tabs with 4,
            ' lengthening the search string by one each pass. For example, "CR CR CR CR" becomes
            ' "CR CR CR" and then "CR CR" by the next replacement in the same pass.
            Dim tabs As String = Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9)
            ' The loop runs once per character of the text as it was on entry. Later replacements
            ' only shorten the text, so this is enough passes to reach any remaining run.
            For index As Integer = 0 To html.Length - 1
                html = html.Replace(breaks, Chr(13) & Chr(13))
                html = html.Replace(tabs, Chr(9) & Chr(9) & Chr(9) & Chr(9))
                breaks = breaks & Chr(13)
                tabs = tabs & Chr(9)
            Next

            ' That's it.
            Return html

        Catch
            ' Any failure in the chain shows a generic message and returns the input exactly as
            ' received, with no partial conversion.
            MessageBox.Show("Error")
            Return source
        End Try

    End Function

End Module
