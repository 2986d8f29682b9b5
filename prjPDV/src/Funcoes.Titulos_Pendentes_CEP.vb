' Checks whether an entity has pending receivable or payable titles, filters grid keystrokes,
' formats registration numbers, extracts digits, reads embedded resources and looks up postal
' codes to fill address controls. Database reads use ADODB recordsets on the shared
' ConexaoBd.CnBanco connection, opened through Abrir_RecordSet. Failures are reported through
' Trata_Erros instead of being thrown, so callers get a function's initial or default value after
' an error. Get_CEP tries three web sources in turn and then resolves the city against the local
' city view. It writes results into the caller's controls and ByRef arguments and shows messages
' through frm_Principal's ErrorProvider.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Text
Imports ADODB
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.BD.Enumeradores
Imports Mivorio.Mapper.Classes
Imports Mivorio.Mapper.Entidades

Partial Module Funcoes

    ''' <summary>
    ''' Returns True when at least one pending title exists. X_Receber True searches the receivable
    ''' view by CD_CLIENTE and False searches the payable view by CD_FORNECEDOR, both limited to the
    ''' module's Codigo_Filial and Codigo_Empresa. A non-numeric code returns False before any
    ''' query, which keeps other text out of the concatenated SQL. A found title also shows a
    ''' warning box. An exception is reported and the function falls through to its default False.
    ''' </summary>
    Public Function Get_Titulos_Receber_Pagar_Pendente(Cod_Entidade As String, Formulario As Form, X_Receber As Boolean) As Boolean

        Dim Achou As Boolean = False

        If IsNumeric(Cod_Entidade) = False Then Return Achou

        Try

            If X_Receber Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Títulos à Receber Pendente."
            Else
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Títulos à Pagar Pendente."
            End If

            Dim RecordsetAux As New Recordset
            Dim Comando As String = ""

            With RecordsetAux
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If X_Receber Then
                    ' Only existence matters, so TOP 1 is enough and RecordCount on the
                    ' client-side cursor is either 0 or 1.
                    Comando = "SELECT TOP 1 CD_LANCAMENTO FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA " &
                              "WHERE (CD_CLIENTE    = " & Cod_Entidade & ") AND " &
                                    "(CD_FILIAL = " & Codigo_Filial & ") AND " &
                                    "(CD_EMPRESA = " & Codigo_Empresa & ")"
                Else
                    Comando = "SELECT TOP 1 CD_LANCAMENTO FROM DBO.SEL_FINANCEIRO_TITULOS_APAGAR_PESQUISA   " &
                              "WHERE (CD_FORNECEDOR = " & Cod_Entidade & ") AND " &
                                    "(CD_FILIAL = " & Codigo_Filial & ") AND " &
                                    "(CD_EMPRESA = " & Codigo_Empresa & ")"
                End If

                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", RecordsetAux, Comando)
                Comando = String.Empty

                If .RecordCount > 0 Then
                    Achou = True
                Else
                    Achou = False
                End If

                .Close()

            End With

            RecordsetAux = Nothing

            If Achou = True Then
                If X_Receber Then
                    MsgBox("A ENTIDADE ATUAL TAMBÉM POSSUI TÍTULOS A RECEBER PENDENTES!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Else
                    MsgBox("A ENTIDADE ATUAL TAMBÉM POSSUI TÍTULOS A PAGAR PENDENTES!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            End If

            Return Achou

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' The name must be the full manifest resource name, not just the file name.
    ''' GetManifestResourceStream returns Nothing when no resource matches, so callers must check
    ''' the result before reading.
    ''' </summary>
    Public Function GetEmbeddedResourceStream(ResourceName As String) As IO.Stream
        Return Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceName)
    End Function

    ''' <summary>
    ''' Backspace, Escape, code 44 and codes 48 through 57 are returned unchanged, and every other
    ''' code becomes 0. Order matters: Backspace, Escape and 44 all lie below 48, so they must be
    ''' matched before the range test would turn them into 0. For example 50 returns 50, 44 returns
    ''' 44 and 65 returns 0.
    ''' </summary>
    Public Function NumerosD_Grid(Codigo As Integer) As Integer

        Try

            If Codigo = Keys.Back Then

                Return Codigo

            ElseIf Codigo = Keys.Escape Then

                Return Codigo

            ElseIf Codigo = 44 Then

                Return Codigo

            ElseIf Codigo < 48 Or Codigo > 57 Then
                Return 0

            Else

                Return Codigo

            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try


    End Function
    ''' <summary>
    ''' Reads X_ESTRANGEIRA of the city linked to the entity through TBL_ENTIDADES.CD_CIDADE.
    ''' Because the parameter is an Integer, only a number is interpolated into the SQL.
    ''' </summary>
    Public Function verificaEntidadeEstrangeira(cdEntidade As Integer) As Boolean
        Dim sql As New StringBuilder
        sql.Append("SELECT TBL_ENDERECO_CIDADES.X_ESTRANGEIRA FROM TBL_ENDERECO_CIDADES ")
        sql.Append("INNER JOIN TBL_ENTIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE ")
        sql.Append($"WHERE TBL_ENTIDADES.CD_ENTIDADE = {cdEntidade}")
        Return retornarValorConsulta(Of Boolean)(sql.ToString(), False, False)

    End Function
    ''' <summary>
    ''' Only all-numeric input is punctuated. Exactly 11 characters gives the 3.3.3-2 layout and any
    ''' other length gives 2.3.3/4-2, so 12345678901 becomes 123.456.789-01 and 12345678000190
    ''' becomes 12.345.678/0001-90. Non-numeric input comes back unchanged.
    ''' </summary>
    Public Function Formata_RegistroInternacional(NumeroRegistroInternacional As String) As String

        Try

            If IsNumeric(Trim(NumeroRegistroInternacional)) = True Then

                If Len(NumeroRegistroInternacional) = 11 Then
                    NumeroRegistroInternacional = Mid(NumeroRegistroInternacional, 1, 3) & "." & Mid(NumeroRegistroInternacional, 4, 3) & "." & Mid(NumeroRegistroInternacional, 7, 3) & "-" & Mid(NumeroRegistroInternacional, 10, 2)
                Else
                    ' Mid returns only the characters that exist, so shorter input yields a partly
                    ' filled layout: 1234567 becomes 12.345.67/-.
                    NumeroRegistroInternacional = Mid(NumeroRegistroInternacional, 1, 2) & "." & Mid(NumeroRegistroInternacional, 3, 3) & "." & Mid(NumeroRegistroInternacional, 6, 3) & "/" & Mid(NumeroRegistroInternacional, 9, 4) & "-" & Mid(NumeroRegistroInternacional, 13, 2)
                End If

                Return NumeroRegistroInternacional

            Else
                Return NumeroRegistroInternacional
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function
    ''' <summary>
    ''' Input of 14 or more characters uses the AA.AAA.AAA/AAAA-AA mask, whose A positions accept
    ''' letters or digits. Shorter input uses the digit-only 999.999.999-99 mask, so 12345678901
    ''' becomes 123.456.789-01. The result starts as the raw input, so if masking throws, the caller
    ''' gets the input back.
    ''' </summary>
    Public Function Formata_CNPJ_CPF(Formulario As Form, Nr_CPFCNPJ As String) As String
        Formata_CNPJ_CPF = Nr_CPFCNPJ

        Try
            If Len(Nr_CPFCNPJ) >= 14 Then
                Dim MaskFormatar As New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
                MaskFormatar.Set(Formata_CNPJ_CPF)
                Formata_CNPJ_CPF = MaskFormatar.ToString
            Else
                Dim MaskFormatar As New MaskedTextProvider("999\.999\.999\-99")
                MaskFormatar.Set(Formata_CNPJ_CPF)
                Formata_CNPJ_CPF = MaskFormatar.ToString
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Keeps the characters Char.IsDigit accepts, so "(11) 9876-5432" yields "1198765432". When
    ''' nothing remains, the empty result fails IsNumeric and "0" is returned instead. An exception
    ''' leaves the initial empty string.
    ''' </summary>
    Public Function Get_Numeros_String(Formulario As Form, Valor As String) As String

        Get_Numeros_String = ""

        Try
            Dim Numeros As New StringBuilder

            For Each caracter In Valor.ToCharArray
                If Char.IsDigit(caracter) Then
                    Numeros.Append(caracter)
                End If
            Next

            Get_Numeros_String = Numeros.ToString

            If IsNumeric(Get_Numeros_String) = False Then Get_Numeros_String = "0"

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Fills street, neighborhood and the CITY/UF label and returns the state through Ds_UF. It
    ''' also writes the local city code into txt_Cidade and the foreign flag into X_Estrangeira.
    ''' X_Obrigatorio only decides whether an empty CEP is flagged as required.
    ''' </summary>
    Public Sub Get_CEP(txt_CEP As Windows.Forms.TextBox, txt_Cidade As Windows.Forms.TextBox, lbl_Cidade As Windows.Forms.Label, txt_Bairro As Windows.Forms.TextBox, txt_Endereco As Windows.Forms.TextBox, ByRef Ds_UF As String, ByRef X_Estrangeira As Boolean, X_Obrigatorio As Boolean)

        Try

            ' An empty CEP stops here. In required mode errors are set on both CEP and city,
            ' otherwise both are cleared, and nothing is filled or reformatted.
            If Trim(txt_CEP.Text) = "" Then

                If X_Obrigatorio Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "CEP é Obrigatório.")
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Código da Cidade é Obrigatório.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "")
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "")
                End If

                Exit Sub
            End If

            Dim i As Long = 0
            Dim Origem_Busca As String = ""

            Dim TabelaOnDemand As Mivorio.ViaCep.Endereco = Nothing
            Dim Retorno = ""
            Dim Cidade = ""
            Dim Matriz As String() = {}
            Dim Achou = False

            ' Each round tries three sources in order and leaves at the first usable answer, and
            ' Origem_Busca records which layout to parse afterwards. Empty Catch blocks let the
            ' next source run after a failure. Because i starts at 0 and is tested at the end,
            ' there are at most six rounds with five 100 ms pauses between them.
            Do
                '1 tentativa
                Try

                    TabelaOnDemand = Mivorio.ViaCep.ApiViaCep.ConsultarEndereco(txt_CEP.Text)

                    If String.IsNullOrWhiteSpace(TabelaOnDemand?.Localidade) = False Then
                        If String.IsNullOrWhiteSpace(TabelaOnDemand?.UF) = False Then
                            Origem_Busca = "ViaCep"
                            Achou = True
                            Exit Do
                        End If
                    End If

                Catch Ex As Exception

                End Try

                '2 tentativa
                Try

                    Dim ds As New DataSet
                    ds.ReadXml("http://cep.republicavirtual.com.br/web_cep.php?cep=" & txt_CEP.Text.Trim & "&formato=xml")

                    If IsNothing(ds) = False Then

                        ' resultado 1 packs the row as
                        ' uf|cidade|bairro|tipo_logradouro|logradouro. resultado 2 has only state
                        ' and city behind a leading separator, for example "|SP|CAMPINAS", so the
                        ' split gives 5 parts in the first case and 3 in the second. Any other
                        ' code leaves Retorno empty and the source is skipped.
                        If ds.Tables(0).Rows.Count > 0 Then

                            Dim resultado As String = ds.Tables(0).Rows(0).Item("resultado").ToString
                            Select Case resultado
                                Case "1"
                                    Retorno = ds.Tables(0).Rows(0).Item("uf").ToString.Trim
                                    Retorno &= "|" & ds.Tables(0).Rows(0).Item("cidade").ToString.Trim
                                    Retorno &= "|" & ds.Tables(0).Rows(0).Item("bairro").ToString.Trim
                                    Retorno &= "|" & ds.Tables(0).Rows(0).Item("tipo_logradouro").ToString.Trim
                                    Retorno &= "|" & ds.Tables(0).Rows(0).Item("logradouro").ToString.Trim

                                Case "2"
                                    Retorno &= "|" & ds.Tables(0).Rows(0).Item("uf").ToString.Trim
                                    Retorno &= "|" & ds.Tables(0).Rows(0).Item("cidade").ToString.Trim
                            End Select

                            If Trim(Retorno) <> "" Then
                                Origem_Busca = "RepublicaVirtual"
                                Cidade = Retorno
                                Achou = True
                                Exit Do
                            End If

                        End If

                        ds = Nothing
                    End If

                Catch Ex As Exception

                End Try

                '3 tentativa
                Try

                    ' The reply is plain text read whole into Cidade. It is accepted only if
                    ' splitting on commas gives more than three parts, which the code below uses
                    ' as street, neighborhood, city, state and an optional fifth code.
                    Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.byjg.com.br/site/webservice.php/ws/cep?httpmethod=obterlogradouroauth&cep=" & txt_CEP.Text & "&usuario=SEU_USUARIO&senha=SUA_SENHA")
                    Dim response As System.Net.HttpWebResponse = request.GetResponse()
                    Dim dataStream As IO.StreamReader = New IO.StreamReader(response.GetResponseStream())
                    Cidade = dataStream.ReadToEnd()
                    dataStream.Close()
                    response = Nothing

                    ' A rate-limit reply ends the whole routine after the message. No field is
                    ' filled, no CEP error is set and the CEP text is not reformatted.
                    If Cidade.ToUpper.Contains("MAX REQUISICOES") Then
                        MsgBox("Limite máximo de requisições atingido!" & Chr(13) &
                               "Desta forma, será necessário informar os dados de endereçamento manualmente.",
                               MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

                    If Trim(Cidade) <> "" Then
                        If Cidade.Split(",").Length > 3 Then
                            Origem_Busca = "BYJG"
                            Achou = True
                            Exit Do
                        End If
                    End If

                Catch ex As Exception

                End Try

                If i >= 5 Then
                    Exit Do
                Else
                    Threading.Thread.Sleep(100)
                    i += 1
                End If
            Loop

            If Achou = True Then

                If Origem_Busca = "ViaCep" Then

                    txt_Endereco.Text = Trim(TirarAcento(TabelaOnDemand.Logradouro.ToUpper))
                    txt_Bairro.Text = Trim(TirarAcento(TabelaOnDemand.Bairro.ToUpper))
                    lbl_Cidade.Text = Trim(TirarAcento(TabelaOnDemand.Localidade.ToUpper)) & "/" & Trim(TirarAcento(TabelaOnDemand.UF.ToUpper))
                    Ds_UF = Trim(TirarAcento(TabelaOnDemand.UF.ToUpper))

                ElseIf Origem_Busca = "BYJG" Then

                    Matriz = Cidade.Split(",")

                    If Mid(Trim(TirarAcento(Matriz(0).ToUpper)), 1, 2) = "OK" Then
                        txt_Endereco.Text = Mid(Trim(TirarAcento(Matriz(0).ToUpper)), 4, Len(Trim(TirarAcento(Matriz(0).ToUpper))))
                    Else
                        txt_Endereco.Text = Trim(TirarAcento(Matriz(0).ToUpper))
                    End If

                    txt_Bairro.Text = Trim(TirarAcento(Matriz(1).ToUpper))
                    lbl_Cidade.Text = Trim(TirarAcento(Matriz(2).ToUpper)) & "/" & Trim(TirarAcento(Matriz(3).ToUpper))
                    Ds_UF = Trim(TirarAcento(Matriz(3).ToUpper))

                ElseIf Origem_Busca = "RepublicaVirtual" Then

                    Matriz = Cidade.Split("|")

                    ' Length 5 means resultado 1, with index 0 state, 1 city, 2 neighborhood and 4
                    ' street. Length 3 means resultado 2, where index 0 is the empty leading part,
                    ' 1 is the state and 2 is the city, and the street and neighborhood boxes keep
                    ' their previous text.
                    If Matriz.Length > 3 Then
                        txt_Endereco.Text = Trim(TirarAcento(Matriz(4).ToUpper))
                        txt_Bairro.Text = Trim(TirarAcento(Matriz(2).ToUpper))
                        lbl_Cidade.Text = Trim(TirarAcento(Matriz(1).ToUpper)) & "/" & Trim(TirarAcento(Matriz(0).ToUpper))
                        Ds_UF = Trim(TirarAcento(Matriz(0).ToUpper))
                    Else
                        lbl_Cidade.Text = Trim(TirarAcento(Matriz(2).ToUpper)) & "/" & Trim(TirarAcento(Matriz(1).ToUpper))
                        Ds_UF = Trim(TirarAcento(Matriz(1).ToUpper))
                    End If

                End If

                Dim RecordsetAux As New Recordset
                Dim Comando As String = ""

                With RecordsetAux
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Dim CD_RAIS_ As String = ""
                    Dim DS_Cidade_ As String = ""
                    Dim DS_UF_ As String = ""

                    ' The city is matched by CD_RAIS when a code is available: the first source
                    ' supplies its IBGE field and the third source its fifth part when that is
                    ' non-blank. Otherwise the match uses city name plus state, which is always
                    ' the case for the second source. Names and codes have their single quotes
                    ' doubled before they are embedded.
                    If Origem_Busca = "ViaCep" Then

                        CD_RAIS_ = TabelaOnDemand.IBGE
                        DS_Cidade_ = TabelaOnDemand.Localidade
                        DS_UF_ = TabelaOnDemand.UF

                    ElseIf Origem_Busca = "BYJG" Then

                        If Matriz.Length > 4 AndAlso Trim(Matriz(4)) <> "" Then
                            CD_RAIS_ = Matriz(4)
                        Else
                            DS_Cidade_ = Matriz(2)
                            DS_UF_ = Matriz(3)
                        End If

                    ElseIf Origem_Busca = "RepublicaVirtual" Then

                        If Matriz.Length > 3 Then
                            DS_Cidade_ = Matriz(1)
                            DS_UF_ = Matriz(0)
                        Else
                            DS_Cidade_ = Matriz(2)
                            DS_UF_ = Matriz(1)
                        End If

                    End If

                    CD_RAIS_ = Trim(CD_RAIS_)
                    DS_Cidade_ = Trim(TirarAcento(DS_Cidade_.ToUpper))
                    DS_UF_ = Trim(TirarAcento(DS_UF_.ToUpper))

                    If Not CD_RAIS_ = "" Then
                        Comando = "SELECT CD_CIDADE, DS_CIDADE, X_ESTRANGEIRA FROM DBO.SEL_ENDERECO_CIDADES WHERE CD_RAIS = '" & Replace(CD_RAIS_, "'", "''") & "'"
                    Else
                        Comando = "SELECT CD_CIDADE, DS_CIDADE, X_ESTRANGEIRA FROM DBO.SEL_ENDERECO_CIDADES WHERE DS_CIDADE LIKE '" & Replace(DS_Cidade_, "'", "''") & "' AND Ds_UF = '" & Replace(DS_UF_, "'", "''") & "'"
                    End If

                    Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", RecordsetAux, Comando)
                    Comando = String.Empty

                    ' When no city matches, txt_Cidade and X_Estrangeira are left unchanged and an
                    ' error is set on txt_Cidade. When a city matches, the first row fills both
                    ' and clears that error. The CEP error is cleared either way, because the
                    ' address itself was found.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Nenhuma Cidade Localizado no Banco de Dados com o CEP Informado.")
                    Else
                        txt_Cidade.Text = .Fields("CD_CIDADE").Value
                        X_Estrangeira = .Fields("X_ESTRANGEIRA").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "")
                    End If

                    .Close()

                End With

                RecordsetAux = Nothing

                Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "")

            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "CEP Nr. " & txt_CEP.Text & " não Localizado.")
            End If

            ' This runs whether or not the lookup succeeded. Hyphens are removed and one is put
            ' after the fifth character, so both 13015904 and 13015-904 become 13015-904.
            txt_CEP.Text = Replace(txt_CEP.Text, "-", "")
            txt_CEP.Text = Mid(txt_CEP.Text, 1, 5) & "-" & Mid(txt_CEP.Text, 6, 8)

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

End Module
