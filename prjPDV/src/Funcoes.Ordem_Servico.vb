' Turns a service-order item's observation rule into finished text, spreads a payment's rounding
' difference over its parcels, and runs database lookups for the order statuses the current user
' may see, the quote linked to an order, a product's sale price and a seller's discount limits.
' Every query goes through Abrir_RecordSet on the shared CnBanco connection with a client-side
' cursor. Several methods write progress text to frm_Principal.st_Status. Errors are passed to
' Trata_Erros and the method returns a default instead of throwing.
' Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico builds its SQL filter from the list that
' Get_Lista_Situacoes_Permitidas_Usuario_Ordem_Servico returns.
Imports ADODB
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports System.Text.RegularExpressions
Imports System.Drawing.Imaging
Imports System.Management
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Reflection
Imports nMivorio.Tools
Imports System.Drawing.Printing
Imports Mivorio.Empresarial.DBO
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel.DataAnnotations
Imports Mivorio.Empresarial.Utilitarios
Imports System.Collections.Generic
Imports Mivorio.Empresarial.Entities

Partial Module Funcoes

    Public Function Get_Regra_OBS_Ordem_Itens(ByVal Cod_Lancamento As String, ByVal Cod_Item As String, ByVal Ds_Observacao As String, ByVal Ds_Regra_OS As String) As String
        Dim Rst_Consulta As ADODB.Recordset
        Dim Sql As String = ""
        Dim Ds_Regras() As String
        Dim Ds_String_Regra As String = ""
        Dim Ds_String_Obs As String = ""
        Dim Ds_String_Obs_Itens As String = ""
        Dim Vetor_Fields(0) As String
        Dim Nr_Qt_Fields As Long = 0
        Dim Ds_Key_Obs As String
        Dim Ds_Value As String
        Dim Ds_Regra_XML As String = ""
        Try
            Rst_Consulta = New ADODB.Recordset
            Sql = ""
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Observações Serviços."

            With Rst_Consulta
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Val turns a non-numeric code into 0, which normally matches no row, so the
                ' method then returns an empty string.
                Sql = "SELECT" & _
                      " CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL," & _
                      " ISNULL(DS_IDENTIFICACAO_DOT,'') AS DS_IDENTIFICACAO_DOT, ISNULL(DS_IDENTIFICACAO_FOGO,'') AS DS_IDENTIFICACAO_FOGO," & _
                      " ISNULL(DS_MATRICULA,'') AS DS_MATRICULA, ISNULL(DS_MODELO,'') AS DS_MODELO," & _
                      " ISNULL(DS_MARCA,'') AS DS_MARCA, YEAR(DT_EMISSAO) AS ANO, MONTH(DT_EMISSAO) AS MES, DAY(DT_EMISSAO) AS DIA" & _
                      " FROM DBO.SEL_ORDEM_SERVICO_ITENS" & _
                      " WHERE CD_ORDEM = " & Val(Cod_Lancamento) & _
                      " AND CD_ITEM = " & Val(Cod_Item)
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, "", Rst_Consulta, Sql)
                Sql = String.Empty

                ' With no row, or with a blank rule, Ds_String_Obs stays empty and the method
                ' returns "", not the incoming Ds_Observacao.
                If .RecordCount > 0 Then

                    '1) CARREGAR AS REGRAS

                    '==============================================================
                    'GERAR REGRAS PARA MONTAGEM DA OBSERVACAO DO PDV
                    '==============================================================
                    If Trim(Ds_Regra_OS) <> "" Then
                        Ds_String_Regra = Ds_Regra_OS
                        ' Only a multi-line rule takes the per-line path. With CRLF line endings,
                        ' every piece after the first still begins with vbLf, and that character
                        ' is removed near the end.
                        Ds_Regras = Split(Ds_String_Regra, vbCr)
                        If Ds_Regras.Length > 1 Then
                            Ds_String_Regra = ""
                            For i = 0 To Ds_Regras.Length - 1
                                ' A "#" line is substituted, converted and evaluated by itself, so
                                ' a single formula line's result joins the text in place of that
                                ' line.
                                If Ds_Regras(i).IndexOf("#") >= 0 Then
                                    Ds_Regra_XML = Replace(Ds_Regras(i).ToString, "#", "")
                                    ReDim Vetor_Fields(.Fields.Count - 1)
                                    Nr_Qt_Fields = 0
                                    For ZZ = 0 To .Fields.Count - 1
                                        Vetor_Fields(ZZ) = .Fields(ZZ).Name
                                    Next
                                    ' Vetor_Fields is rewritten in the order returned by
                                    ' Ordena_Vetor_String_Por_Tamanho. That order decides which
                                    ' placeholder is replaced first, which matters when one field
                                    ' name begins another.
                                    For Each Ds_Key_Obs In Ordena_Vetor_String_Por_Tamanho(Vetor_Fields)
                                        Vetor_Fields(Nr_Qt_Fields) = Ds_Key_Obs
                                        Nr_Qt_Fields += 1
                                    Next
                                    For Y = 0 To Vetor_Fields.Length - 1
                                        For Z = 0 To Vetor_Fields.Length - 1
                                            If Vetor_Fields(Z) = .Fields(Y).Name Then
                                                Ds_Value = CType(.Fields(Y).Value, String)
                                                Ds_Value = CType(.Fields(Y).Type, String)
                                                Select Case .Fields(Y).Type.ToString
                                                    Case "adDecimal", "adNumeric"
                                                        ' Decimal fields are formatted as "Standard", which
                                                        ' uses two decimals and group separators from the
                                                        ' current culture. Under a culture grouping with "."
                                                        ' and using "," for decimals, 1234.5 becomes
                                                        ' "1.234,50".
                                                        Ds_Regra_XML = Replace(Ds_Regra_XML, "@" & Vetor_Fields(Z), Format(CDbl(.Fields(Y).Value), "Standard"))
                                                    Case Else
                                                        Ds_Regra_XML = Replace(Ds_Regra_XML, "@" & Vetor_Fields(Z), CType(.Fields(Y).Value, String))
                                                End Select
                                            End If
                                        Next
                                    Next
                                    ' These two replaces turn "1.234,50" into "1234.50" for the
                                    ' formula. They also remove every other dot in the line,
                                    ' including dots in text values.
                                    Ds_Regra_XML = Replace(Ds_Regra_XML, ".", "")
                                    Ds_Regra_XML = Replace(Ds_Regra_XML, ",", ".")
                                    Ds_Regra_XML = Get_Calculo_SQL(Ds_Regra_XML)
                                    Ds_String_Regra = Ds_String_Regra & " " & Ds_Regra_XML
                                Else
                                    ReDim Vetor_Fields(.Fields.Count - 1)
                                    Nr_Qt_Fields = 0
                                    For ZZ = 0 To .Fields.Count - 1
                                        Vetor_Fields(ZZ) = .Fields(ZZ).Name
                                    Next
                                    For Each Ds_Key_Obs In Ordena_Vetor_String_Por_Tamanho(Vetor_Fields)
                                        Vetor_Fields(Nr_Qt_Fields) = Ds_Key_Obs
                                        Nr_Qt_Fields += 1
                                    Next
                                    ' A plain line is joined to the accumulated string before
                                    ' substitution. Placeholders are then replaced across the
                                    ' whole string, including results from earlier lines. Each
                                    ' replacement prepends a space, and the regex at the end
                                    ' collapses the extra spaces.
                                    If Trim(Ds_String_Regra) = "" Then
                                        Ds_String_Regra = Ds_Regras(i)
                                    Else
                                        Ds_String_Regra = Ds_String_Regra & " " & Ds_Regras(i)
                                    End If
                                    For Z = 0 To Vetor_Fields.Length - 1
                                        For X = 0 To .Fields.Count - 1
                                            If Vetor_Fields(Z) = .Fields(X).Name Then
                                                Select Case .Fields(X).Type.ToString
                                                    Case "adDecimal", "adNumeric"
                                                        Ds_String_Regra = " " & Replace(Ds_String_Regra, "@" & Vetor_Fields(Z), Format(CDbl(.Fields(X).Value), "Standard"))
                                                    Case Else
                                                        Ds_String_Regra = " " & Replace(Ds_String_Regra, "@" & Vetor_Fields(Z), CType(.Fields(X).Value, String))
                                                End Select
                                            End If
                                        Next
                                    Next
                                End If
                            Next

                        Else
                            ' A single-line rule is substituted whole here. Its "#" formula, if
                            ' present, is evaluated later in the calculation step.
                            ReDim Vetor_Fields(.Fields.Count - 1)
                            Nr_Qt_Fields = 0
                            For ZZ = 0 To .Fields.Count - 1
                                Vetor_Fields(ZZ) = .Fields(ZZ).Name
                            Next
                            For Each Ds_Key_Obs In Ordena_Vetor_String_Por_Tamanho(Vetor_Fields)
                                Vetor_Fields(Nr_Qt_Fields) = Ds_Key_Obs
                                Nr_Qt_Fields += 1
                            Next
                            'FORMATAR REGRA DA OBSERVACAO DO PDV
                            For Y = 0 To .Fields.Count - 1
                                For Z = 0 To Vetor_Fields.Length - 1
                                    If Vetor_Fields(Z) = .Fields(Y).Name Then
                                        Select Case .Fields(Y).Type.ToString
                                            Case "adDecimal", "adNumeric"
                                                Ds_String_Regra = Replace(Ds_String_Regra, "@" & Vetor_Fields(Z), Format(CDbl(.Fields(Y).Value), "Standard"))
                                            Case Else
                                                Ds_String_Regra = Replace(Ds_String_Regra, "@" & Vetor_Fields(Z), CType(.Fields(Y).Value, String))
                                        End Select
                                    End If
                                Next
                            Next
                        End If
                    End If
                    If Trim(Ds_String_Regra) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Observações Impostos."
                        '2) CALCULAR AS FORMULAS
                        If Ds_String_Regra.IndexOf("#") >= 0 Then
                            Ds_String_Regra = Replace(Ds_String_Regra, "#", "")
                            Ds_String_Regra = Replace(Ds_String_Regra, ".", "")
                            Ds_String_Regra = Replace(Ds_String_Regra, ",", ".")
                            Ds_String_Regra = Get_Calculo_SQL(Ds_String_Regra)
                        End If
                        Ds_String_Obs = Ds_Observacao
                        ' Removing the rule text before appending it keeps it from repeating. If
                        ' Ds_Observacao is "Pneu 10" and the rule yields "10", the result is "Pneu
                        ' 10", not "Pneu 10 10".
                        Ds_String_Obs = Replace(Ds_String_Obs, " " & Ds_String_Regra, "")
                        Ds_String_Obs = Ds_String_Obs & " " & Ds_String_Regra
                        If Trim(Ds_String_Obs_Itens) = "" Then
                            Ds_String_Obs_Itens = Ds_String_Obs
                        Else
                            Ds_String_Obs_Itens = Ds_String_Obs_Itens & " " & Ds_String_Obs
                        End If
                    End If

                End If

                ' A State of 1 means open. The recordset is closed only when it is actually open.
                If .State = 1 Then .Close()
                Rst_Consulta = Nothing
            End With
            If Trim(Ds_String_Obs_Itens) <> "" Then
                ' Leftover vbLf characters are removed, runs of spaces become one space, and the
                ' ends are trimmed.
                Ds_String_Obs = Replace(Ds_String_Obs_Itens, vbLf, "")
                Ds_String_Obs = Trim(System.Text.RegularExpressions.Regex.Replace(Ds_String_Obs, " +", " "))
            End If
            ' The status bar is reset only on success; after an error it keeps the last progress
            ' message.
            frm_Principal.st_Status.Text = "Pronto."
            Get_Regra_OBS_Ordem_Itens = Ds_String_Obs
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
            ' After an error the method returns whatever Ds_String_Obs held at that point, which
            ' is often an empty string.
            Get_Regra_OBS_Ordem_Itens = Ds_String_Obs

        End Try
    End Function


    ''' <summary>
    ''' Returns the amount to add to parcel NumeroParcela when a total does not split evenly. Zero
    ''' or negative differences add nothing. In first-parcel mode the whole difference goes to
    ''' parcel 1. Otherwise one cent goes to each parcel while its number does not exceed the
    ''' difference in cents: a difference of 0.03 gives 0.01 to parcels 1 to 3 and 0 to parcel 4.
    ''' The difference in cents is rounded to a whole number before the comparison.
    ''' </summary>
    Public Function CalcularValorAjusteParcela(ByVal ValorDiferenca As Double, ByVal NumeroParcela As Long, ByVal GerarDiferencaPrimeiraParcela As Boolean) As Double
        CalcularValorAjusteParcela = 0
        If ValorDiferenca > 0 Then
            If GerarDiferencaPrimeiraParcela = True Then
                If NumeroParcela = 1 Then
                    CalcularValorAjusteParcela = ValorDiferenca
                End If
            Else
                ' The parcels only add up to the whole difference when there are at least as many
                ' parcels as cents. With 0.05 and 3 parcels, the adjustments total 0.03.
                If Math.Round(ValorDiferenca * 100) >= NumeroParcela Then
                    CalcularValorAjusteParcela = 0.01
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns a filter such as "(CD_STATUS_SITUACAO IN (1, 4, 7))" for the statuses the current
    ''' user may see. When the user has none, or the lookup fails, it returns an empty string, which
    ''' gives the caller no filter at all.
    ''' </summary>
    Public Function Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico() As String

        Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico = String.Empty

        Try

            Dim ListaSituacoesPermitidas As List(Of Integer) = Get_Lista_Situacoes_Permitidas_Usuario_Ordem_Servico()

            If ListaSituacoesPermitidas.Count > 0 Then
                For i = 0 To ListaSituacoesPermitidas.Count - 1
                    ' A separator goes before every value except the first, so the list has no
                    ' leading or trailing comma.
                    If Not Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico = "" Then Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico &= ", "
                    Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico &= ListaSituacoesPermitidas(i).ToString
                Next
            End If

            If Not Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico = "" Then
                Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico = "(CD_STATUS_SITUACAO IN (" & Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico & "))"
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Reads the status codes linked to Codigo_Usuario. The list is returned in recordset order,
    ''' and duplicates are kept. The result is never Nothing; after an error it holds the codes read
    ''' up to that point.
    ''' </summary>
    Public Function Get_Lista_Situacoes_Permitidas_Usuario_Ordem_Servico() As List(Of Integer)

        Dim ListaSituacoesPermitidas As New List(Of Integer)

        Try

            Dim Sql As String = String.Empty
            Dim Rst_Consulta As New ADODB.Recordset

            With Rst_Consulta
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' The recordset is new here, so it is not open yet and this close does not run.
                If (.State = 1) Then .Close()

                Sql = "SELECT * FROM dbo.SEL_USUARIOS_SITUACOES WHERE CD_CODUSUARIO = " & Codigo_Usuario
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, "", Rst_Consulta, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    Do Until (.EOF)
                        Call ListaSituacoesPermitidas.Add(.Fields("CD_STATUS").Value)
                        .MoveNext()
                    Loop
                End If

                .Close()
                Rst_Consulta = Nothing
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

        Return ListaSituacoesPermitidas

    End Function

    ''' <summary>
    ''' Returns the CD_ORCAMENTO of the quote linked to the order as a string, or "" when no quote
    ''' is linked or the lookup fails.
    ''' </summary>
    Public Function Verifica_Orcamento_Viculado_Ordem_Servico(ByVal codigoOrdemServico As Integer) As String

        Verifica_Orcamento_Viculado_Ordem_Servico = ""

        Try

            Dim Sql As String = String.Empty
            Dim Rst_Consulta As New ADODB.Recordset

            With Rst_Consulta
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If (.State = 1) Then .Close()

                Sql = "SELECT CD_ORCAMENTO FROM dbo.TBL_ORCAMENTOS WHERE CD_ORDEM_SERVICO = " & codigoOrdemServico
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, "", Rst_Consulta, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    ' When several quotes point to the same order, only the first row returned is
                    ' used.
                    Verifica_Orcamento_Viculado_Ordem_Servico = .Fields("CD_ORCAMENTO").Value
                End If

                .Close()
                Rst_Consulta = Nothing
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Returns the product's VL_VENDA as a string. It returns "0" when the product is missing, the
    ''' price is not positive, or the lookup fails.
    ''' </summary>
    Public Function Busca_Valor_Venda_Cad_Produto(ByVal Cod_Produto As Long) As String
        Try
            If Not IsNumeric(Cod_Produto) Then
                Busca_Valor_Venda_Cad_Produto = 0
                Exit Function
            End If
            Dim Rst_Consulta As New ADODB.Recordset
            Dim Sql As String = ""
            Dim Ds_Retorno As String = 0
            With Rst_Consulta
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                frm_Principal.st_Status.Text = "Aguarde... Buscando Custo Médio."
                Sql = "SELECT VL_VENDA FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = " & Cod_Produto
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, "", Rst_Consulta, Sql)
                Sql = String.Empty
                If .RecordCount > 0 Then
                    ' A null VL_VENDA makes CDbl throw, so the catch returns 0.
                    If CDbl(.Fields("VL_VENDA").Value) > 0 Then
                        Ds_Retorno = .Fields("VL_VENDA").Value
                    Else
                        Ds_Retorno = 0
                    End If

                End If
                .Close()
                Rst_Consulta = Nothing
            End With
            Busca_Valor_Venda_Cad_Produto = Ds_Retorno
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
            Busca_Valor_Venda_Cad_Produto = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns True unless the typed discount exceeds the seller's limit and the user either
    ''' declines or authorisation is not granted, or the lookup fails. A non-numeric seller or payment code returns True
    ''' without any check.
    ''' </summary>
    Public Function Verifica_Desconto_Vendedor(ByVal Cod_FrPagto As String, ByVal Cod_Vendedor As String, ByVal Campo As Control, ByVal Origem As Long) As Boolean
        Verifica_Desconto_Vendedor = True
        Dim Rst_Consulta As ADODB.Recordset = Nothing
        Dim Rst_Consulta1 As ADODB.Recordset = Nothing
        Try
            If Not IsNumeric(Cod_Vendedor) Then
                Exit Function
            End If
            If Not IsNumeric(Cod_FrPagto) Then
                Exit Function
            End If
            ' A blank or non-numeric discount is written back into the control as 0 before the
            ' checks run.
            If Not IsNumeric(Campo.Text) Then
                Campo.Text = 0
            End If

            Rst_Consulta = New ADODB.Recordset
            Dim Sql As String = ""
            frm_Principal.st_Status.Text = "Aguarde... Verificando Desconto Promoção."
            With Rst_Consulta
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                Sql = "SELECT PR_MAXIMO_DESCONTO_AVISTA" &
                        ", PR_MAXIMO_DESCONTO_APRAZO" &
                        " FROM DBO.TBL_ENTIDADES" &
                        " WHERE CD_ENTIDADE = " & Cod_Vendedor
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Campo.FindForm.Name, Rst_Consulta, Sql)
                Sql = String.Empty
                If .RecordCount > 0 Then
                    ' The check only runs when at least one limit is non-zero. If the cash limit
                    ' is 0 and the instalment limit is 5, a cash discount of 2 still exceeds 0 and
                    ' triggers the prompt.
                    If CDbl(.Fields("PR_MAXIMO_DESCONTO_AVISTA").Value) <> 0 OrElse CDbl(.Fields("PR_MAXIMO_DESCONTO_APRAZO").Value) <> 0 Then
                        Rst_Consulta1 = New ADODB.Recordset
                        With Rst_Consulta1
                            .ActiveConnection = CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                            Sql = "SELECT CD_TIPO_PAGAMENTO" &
                                    " FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO" &
                                    " WHERE CD_FORMA_PAGAMENTO = " & Cod_FrPagto
                            Call Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Campo.FindForm.Name, Rst_Consulta1, Sql)
                            Sql = String.Empty
                            If .RecordCount > 0 Then
                                ' Payment type 0 is checked against the cash (à vista) limit.
                                ' Every other type is checked against the instalment (a prazo)
                                ' limit. An unknown payment code skips both checks and the method
                                ' returns True.
                                If .Fields("CD_TIPO_PAGAMENTO").Value = 0 Then
                                    If CDbl(Campo.Text) > 0 Then
                                        If CDbl(Campo.Text) > CDbl(Rst_Consulta.Fields("PR_MAXIMO_DESCONTO_AVISTA").Value) Then
                                            If MsgBox("% DE DESCONTO À VISTA SUPERIOR AO CONFIGURADO NO CADASTRO DO VENDEDOR!" & vbNewLine & _
                                            "% INFORMADO: " & Campo.Text & vbNewLine & "% PERMITIDO: " & Rst_Consulta.Fields("PR_MAXIMO_DESCONTO_AVISTA").Value & vbNewLine & _
                                            "DESEJA AUTORIZAR CRÉDITO/VENDA?" _
                                            , MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                                ' frm_Chamou is set before the authorisation form
                                                ' opens. The outcome is read from the shared
                                                ' X_Autorizou_Credito after
                                                ' Centra_Pesquisa_Sem_Maximizar returns.
                                                frm_Chamou = Campo.FindForm.Name & "_Desconto_Vendedor"
                                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                If Not X_Autorizou_Credito Then
                                                    Verifica_Desconto_Vendedor = False
                                                End If
                                            Else
                                                Verifica_Desconto_Vendedor = False
                                            End If
                                        End If
                                    End If
                                Else
                                    If CDbl(Campo.Text) > 0 Then
                                        ' This branch mirrors the cash branch, using the
                                        ' instalment limit and its own message.
                                        If CDbl(Campo.Text) > CDbl(Rst_Consulta.Fields("PR_MAXIMO_DESCONTO_APRAZO").Value) Then
                                            If MsgBox("% DE DESCONTO À PRAZO SUPERIOR AO CONFIGURADO NO CADASTRO DO VENDEDOR!" & vbNewLine & _
                                            "% INFORMADO: " & Campo.Text & vbNewLine & "% PERMITIDO: " & Rst_Consulta.Fields("PR_MAXIMO_DESCONTO_APRAZO").Value _
                                            , MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                                frm_Chamou = Campo.FindForm.Name & "_Desconto_Vendedor"
                                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                                If Not X_Autorizou_Credito Then
                                                    Verifica_Desconto_Vendedor = False
                                                End If
                                            Else
                                                Verifica_Desconto_Vendedor = False
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' The inner recordset is closed inside the outer With, before the
                            ' outer recordset closes.
                            .Close()
                            Rst_Consulta1 = Nothing
                        End With
                    End If

                End If
                .Close()
                Rst_Consulta = Nothing
            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Campo.FindForm.Name, Nothing)
            ' After an error the function returns False, so a failed
            ' lookup does not let the discount through.
            If Rst_Consulta1 IsNot Nothing AndAlso Rst_Consulta1.State = 1 Then Rst_Consulta1.Close()
            If Rst_Consulta IsNot Nothing AndAlso Rst_Consulta.State = 1 Then Rst_Consulta.Close()
            Verifica_Desconto_Vendedor = False
            Exit Function
        End Try
    End Function

End Module
