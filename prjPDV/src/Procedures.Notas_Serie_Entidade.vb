' Supports fiscal-note handling in the point-of-sale module. It decides whether an NF-e needs the
' DIFAL group for an entity, writes the DIFAL/FCP observation text, limits how many days back a
' user may alter a record, and reads or saves series, document numbers and access keys. It also
' creates complementary ST rows. Get_Classificacao_Entidade returns nothing and reports only
' through the shared flag Variaveis.Gera_Grupo_Difal_NFe, so callers must read that flag right
' after calling it. Several methods pass key values through Valida_Numero_Sql, which throws on
' non-integer text; each caller's Catch then hands the error to Trata_Erros.
Imports prj_PDV.Conexao
Imports prj_PDV.Variaveis
Imports System.Linq
Imports prj_PDV.Funcoes
Imports BemaFI32
Imports ADODB
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Deployment.Application
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities

Partial Module Procedures


    ''' <summary>
    ''' Sets Variaveis.Gera_Grupo_Difal_NFe for one entity in two stages. The first stage reads the
    ''' entity, and the second reads its classification. The flag ends True only when the entity has
    ''' a classification, NR_INDICADOR_INSC_ESTADUAL is 3 and its UF differs from the UF shown on
    ''' the main form. The classification must also be of type 1 with X_GERAR_GRUPO_DIFAL_NFE set.
    ''' If the classification query returns no rows, the True from the first stage is kept.
    ''' </summary>
    Public Sub Get_Classificacao_Entidade(ByVal Cod_Entidade As String)

        Dim Classificacao As String = ""

        Dim rsPesquisa As New ADODB.Recordset

        Dim SQL As String = ""

        Try

            ' A non-numeric code would break the concatenated WHERE clause, so the method leaves
            ' early with the flag cleared.
            If Not IsNumeric(Cod_Entidade) Then
                Variaveis.Gera_Grupo_Difal_NFe = False
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Se a Entidade Possui Classificação..."

            ' The flag is cleared before querying so a value left over from an earlier entity
            ' never carries into this one.
            Variaveis.Gera_Grupo_Difal_NFe = False

            With rsPesquisa

                .ActiveConnection = conexaoBd.CnBanco

                ' A CursorLocation of 3 is a client-side cursor, which gives RecordCount a real
                ' row count instead of -1.
                .CursorLocation = 3

                If .State = 1 Then .Close()

                SQL = "SELECT CD_CLASSIFICACAO, DS_UF, NR_INDICADOR_INSC_ESTADUAL FROM DBO.SEL_ENTIDADES " &
                      "WHERE CD_ENTIDADE = " & Cod_Entidade

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedures", rsPesquisa, SQL)

                SQL = String.Empty

                If .RecordCount > 0 Then

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Classificação da Entidade."

                    If Not IsDBNull(.Fields("CD_CLASSIFICACAO").Value()) Then

                        If (.Fields("NR_INDICADOR_INSC_ESTADUAL").Value() = 3) Then

                            ' The UF on the main form is compared with the entity's UF. A
                            ' different state is what makes the sale interstate.
                            If frm_Principal.st_UF.Text <> .Fields("DS_UF").Value() Then
                                Variaveis.Gera_Grupo_Difal_NFe = True
                                ' The classification code is kept only in this branch, because the
                                ' second query runs only when the flag is True.
                                Classificacao = .Fields("CD_CLASSIFICACAO").Value
                            Else
                                Variaveis.Gera_Grupo_Difal_NFe = False
                            End If

                        Else
                            Variaveis.Gera_Grupo_Difal_NFe = False
                        End If

                    Else
                        Variaveis.Gera_Grupo_Difal_NFe = False
                    End If

                    If Variaveis.Gera_Grupo_Difal_NFe Then

                        ' The same Recordset object is reused, so it must be closed before it is
                        ' opened with the second query.
                        If .State = 1 Then .Close()

                        SQL = "SELECT NR_TIPO_CLASSFICACAO, X_CONTRIBUINTE, " &
                                            "X_GERAR_GRUPO_DIFAL_NFE FROM DBO.TBL_ENTIDADES_CLASSIFICACAO " &
                                            "WHERE CD_CLASSIFICACAO = " & Classificacao

                        .Open(SQL, System.Reflection.Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                        SQL = String.Empty

                        If .RecordCount > 0 Then

                            If (.Fields("NR_TIPO_CLASSFICACAO").Value() = 1) Then

                                If (.Fields("X_GERAR_GRUPO_DIFAL_NFE").Value() = True) Then
                                    Variaveis.Gera_Grupo_Difal_NFe = True
                                Else
                                    Variaveis.Gera_Grupo_Difal_NFe = False
                                End If

                            Else
                                Variaveis.Gera_Grupo_Difal_NFe = False
                            End If

                        End If

                    End If

                End If

                ' When RecordCount is zero, the first recordset is still open, so this Close
                ' covers both queries.
                .Close()

            End With

            rsPesquisa = Nothing

        Catch ex As Exception

            ' Any database or conversion error, such as a DBNull in NR_INDICADOR_INSC_ESTADUAL,
            ' leaves the flag False, so the DIFAL group is not generated.
            Variaveis.Gera_Grupo_Difal_NFe = False

        End Try

    End Sub

    ''' <summary>
    ''' Replaces DS_OBS of the invoicing note with the DIFAL and FCP totals, but only when
    ''' Get_Classificacao_Entidade has switched the DIFAL flag on. Otherwise the note is left
    ''' untouched.
    ''' </summary>
    Public Sub Atualiza_Observacoes_Fundo_Combate_Pobreza_Difal(ByVal Codigo_Lancamento As String, ByVal Codigo_Entidade As String, ByVal ValorTotalUFDest As Decimal,
                                                                ByVal Origem As Integer)

        Dim Vfcpufdest As Decimal = 0

        Dim Obs As String = String.Empty

        Dim ObsFCPUFDest As String = String.Empty

        Try

            ' This call must come first, because its only output is the shared flag tested on the
            ' next line.
            Get_Classificacao_Entidade(Codigo_Entidade)

            If Variaveis.Gera_Grupo_Difal_NFe Then

                ' Throws ArgumentException for non-integer text before any SQL is built; the Catch
                ' below reports it.
                Codigo_Lancamento = Valida_Numero_Sql(Codigo_Lancamento)

                Dim Valor_FCPUFDest As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "vFCPUFDest", "SEL_NFE_FATURAMENTO_TOTAIS_PRODUTOS", "CD_LANCAMENTO = " & Codigo_Lancamento, "", "")

                ' An empty lookup result counts as zero FCP, which means the FCP line is left out.
                Vfcpufdest = If(String.IsNullOrEmpty(Valor_FCPUFDest), 0, CDbl(Valor_FCPUFDest))

                If ValorTotalUFDest > 0 Then
                    ' The value is formatted with the current culture and then commas become dots.
                    ' For example, 1234.5 in a comma-decimal culture becomes "1234,50" and then
                    ' "1234.50".
                    Obs = "Valor total do ICMS Interestadual para a UF de destino: " & Replace(Format(CDbl(ValorTotalUFDest), "0.00"), ",", ".") &
                          vbNewLine &
                          "Valor total do ICMS Interestadual para a UF do remetente: " & Replace(Format(CDbl(ValorTotalUFDest), "0.00"), ",", ".")
                End If

                If Vfcpufdest > 0 Then

                    ' A line break is placed before the FCP line only when DIFAL text already
                    ' exists, so the note never starts with a blank line.
                    If Not String.IsNullOrEmpty(Obs) Then ObsFCPUFDest = vbNewLine
                    ObsFCPUFDest &= "Valor do ICMS relativo Fundo Combate Pobreza (FCP) da UF destino: " & Replace(Format(CDbl(Vfcpufdest), "0.00"), ",", ".")

                End If

                ' DS_OBS is overwritten, not appended to. If both values are zero, the note's
                ' observation becomes an empty string.
                Call RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = '" & Trim(Obs) & Trim(ObsFCPUFDest) & "' WHERE CD_LANCAMENTO = " & Codigo_Lancamento)

                ' The hash is recorded after the update so that it covers the new observation
                ' text.
                GravarMD5($"CD_LANCAMENTO = {Codigo_Lancamento}", "TBL_NOTAS_FATURAMENTO")

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

    ''' <summary>
    ''' Returns False, after a message box, when the launch date is further back from the server
    ''' login date than the user's allowed number of days. An invalid date, a missing limit or a
    ''' negative limit gives True. After an exception the function returns its default value, False.
    ''' </summary>
    Public Function Verifica_Dias_Alterar_Dados(ByVal Formulario As System.Windows.Forms.Form, ByVal Dt_Lancamento As String) As Boolean

        Dim Numero_Dias_Alterar_Dados As String = ""

        Dim Condicao_Pesquisa As String = ""

        Try

            ' A value that is not a date cannot be measured, so the check is skipped and editing
            ' is allowed.
            If Not IsDate(Dt_Lancamento) Then Return True

            Dt_Lancamento = Format(CDate(Dt_Lancamento), "dd/MM/yyyy")

            frm_Principal.st_Status.Text = "Aguarde... Verificando Número Dias Alterar Dados."

            ' A numeric group code means permissions are read per group. Otherwise they are read
            ' per individual user. Each branch then picks the per-branch table when
            ' X_Permissoes_Usuario_por_Filial is on.
            If IsNumeric(Variaveis.Cod_Grupo_Usuario) Then

                Condicao_Pesquisa = "DS_NOMEFORM = '" & Formulario.Name & "' AND CD_GRUPO = " & Variaveis.Cod_Grupo_Usuario

                If Variaveis.X_Permissoes_Usuario_por_Filial = False Then
                    Numero_Dias_Alterar_Dados = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_DIAS_ALTERAR_DADOS", "SEL_USUARIOS_GRUPO_PERMISSOES", Condicao_Pesquisa, "", "")
                Else
                    'A tabela a ser pesquisada para verificar os dados do usuario quando estiver ativo o controle por filial é SEL_USUARIOS_GRUPO_PERMISSOES_FILIAIS

                    Condicao_Pesquisa = Condicao_Pesquisa & " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")"

                    Numero_Dias_Alterar_Dados = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_DIAS_ALTERAR_DADOS", "SEL_USUARIOS_GRUPO_PERMISSOES_FILIAIS", Condicao_Pesquisa, "", "")

                End If

            Else

                Condicao_Pesquisa = "DS_NOMEFORM = '" & Formulario.Name & "' AND CD_CODUSUARIO = " & Variaveis.Codigo_Usuario

                If Variaveis.X_Permissoes_Usuario_por_Filial = False Then
                    Numero_Dias_Alterar_Dados = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_DIAS_ALTERAR_DADOS", "SEL_USUARIOS_PERMISSOES", Condicao_Pesquisa, "", "")
                Else
                    'A tabela a ser pesquisada para verificar os dados do usuario quando estiver ativo o controle por filial é SEL_USUARIOS_PERMISSOES_FILIAIS
                    Condicao_Pesquisa = Condicao_Pesquisa & " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")"
                    Numero_Dias_Alterar_Dados = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_DIAS_ALTERAR_DADOS", "SEL_USUARIOS_PERMISSOES_FILIAIS", Condicao_Pesquisa, "", "")

                End If
            End If

            ' Anything non-numeric, including an empty lookup, becomes -1, which the next test
            ' treats as no limit.
            If Not IsNumeric(Numero_Dias_Alterar_Dados) Then Numero_Dias_Alterar_Dados = "-1"


            If Numero_Dias_Alterar_Dados >= 0 Then

                ' Example: with a limit of 5 and a launch seven days before the login date,
                ' DateDiff returns 7 and 7 > 5, so the change is refused. A difference of exactly
                ' 5 is still allowed.
                If DateDiff(DateInterval.Day, CDate(Dt_Lancamento), CDate(Variaveis.Dt_Servidor_Login)) > Numero_Dias_Alterar_Dados Then
                    MsgBox("DIAS PARA ALTERAR/INSERIR DADOS ULTRAPASSOU O LIMITE!" & vbNewLine &
                              "Prazo Permitido: " & Numero_Dias_Alterar_Dados & " Dias." & vbNewLine &
                              "Prazo Calculado: " & DateDiff(DateInterval.Day, CDate(Dt_Lancamento), CDate(Variaveis.Dt_Servidor_Login)) & " Dias.", vbExclamation, My.Application.Info.Title)
                    Verifica_Dias_Alterar_Dados = False
                    Exit Function
                End If

            End If

            Verifica_Dias_Alterar_Dados = True

        Catch Err As Exception
            Call Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Blocks the calling thread for a random time between 1001 and 3000 milliseconds.
    ''' </summary>
    Public Sub Aguarda_Tempo()

        Try

            Dim Tempo As Integer = 0

Retorno:

            Randomize()

            ' Rnd() is in [0, 1), so the expression gives a whole number from 1 to 3000.
            Tempo = Int((3000 * Rnd()) + 1)

            ' Draws of 1000 or less are discarded and drawn again, so the sleep never drops below
            ' 1001 ms. Each draw has about a one-in-three chance of looping.
            If Tempo <= 1000 Then
                GoTo Retorno
            Else
                System.Threading.Thread.Sleep(Tempo)
            End If

        Catch Err As Exception
            Call Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Returns NR_DOCUMENTO from TBL_LANCAMENTOS_SERIE for a launch or a note, or 0 when no row
    ''' matches or an error occurs.
    ''' </summary>
    Public Function Retorna_Nro_Documento_Serie(ByVal Origem As String, _
                                                ByVal Lancamento As String, _
                                                ByVal CodEmpresa As String, _
                                                ByVal CodFilial As String) As Integer

        Dim Retorno As Integer = 0

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Número do Documento para o Lançamento atual."

            ' Each key is normalised, so text such as " 0042 " goes into the SQL as 42; any
            ' non-integer text goes to the Catch.
            Lancamento = Valida_Numero_Sql(Lancamento)
            CodEmpresa = Valida_Numero_Sql(CodEmpresa)
            CodFilial = Valida_Numero_Sql(CodFilial)

            Dim rsPesquisa As New ADODB.Recordset

            Dim SQL As String = ""

            With rsPesquisa

                .ActiveConnection = conexaoBd.CnBanco

                .CursorLocation = 3

                If .State = 1 Then .Close()

                ' "NFV" records are keyed by CD_LANCAMENTO; any other origin is treated as an
                ' issued note keyed by CD_NOTA.
                If Origem = "NFV" Then

                    SQL = " SELECT *  FROM  DBO.TBL_LANCAMENTOS_SERIE " & _
                          "WHERE CD_EMPRESA = " & CodEmpresa & " " & _
                               " AND CD_FILIAL = " & CodFilial & " AND CD_LANCAMENTO =  " & Lancamento & "  "

                Else

                    SQL = " SELECT *  FROM  DBO.TBL_LANCAMENTOS_SERIE " & _
                          "WHERE CD_EMPRESA = " & CodEmpresa & " " & _
                               " AND CD_FILIAL = " & CodFilial & " AND CD_NOTA =  " & Lancamento & "  "

                End If

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rsPesquisa, SQL)

                SQL = String.Empty

                If .RecordCount > 0 Then
                    ' Only the first row is read. If several rows match, the rest are ignored.
                    Retorno = .Fields("NR_DOCUMENTO").Value
                End If

                rsPesquisa.Close()

            End With

            rsPesquisa = Nothing

            ' The status text is reset only on success. After an error the last "Aguarde..."
            ' message stays on the form.
            frm_Principal.st_Status.Text = "Pronto."

            Return Retorno

        Catch Err As Exception

            Retorna_Nro_Documento_Serie = 0

            Call Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Function

    ''' <summary>
    ''' Stores the NF-e access key on the note row: TBL_NOTAS_FATURAMENTO by CD_LANCAMENTO for
    ''' "NFV", otherwise TBL_NOTAS_EMITIDAS by CD_NOTA. It then refreshes that row's hash.
    ''' </summary>
    Public Sub Grava_Chave_Acesso_NF(ByVal Origem As String, ByVal ChaveNFe As String, ByVal CodLancamento As String)
        Try

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Chave de Acesso."

            CodLancamento = Valida_Numero_Sql(CodLancamento)

            With New Mivorio.Empresaria.DBO.Repositorios.RepositorioBaseAdodb(ConexaoBd.CnBanco)
                If Origem = "NFV" Then
                    ' Single quotes in the key are doubled so that the text stays inside its SQL
                    ' string literal.
                    .ExecutarComando("UPDATE TBL_NOTAS_FATURAMENTO SET NR_CHAVE_NFE = '" & Replace(ChaveNFe, "'", "''") & "'" & " WHERE CD_LANCAMENTO = " & CodLancamento)
                Else
                    .ExecutarComando("UPDATE TBL_NOTAS_EMITIDAS SET NR_CHAVE_NFE = '" & Replace(ChaveNFe, "'", "''") & "'" & " WHERE CD_NOTA = " & CodLancamento)
                End If
            End With

            ' The hash must be written after the update and on the same table and key as that
            ' update, so that it matches the stored row.
            If Origem = "NFV" Then
                Call GravarMD5($"CD_LANCAMENTO = {CodLancamento}", "TBL_NOTAS_FATURAMENTO")
            Else
                Call GravarMD5($"CD_NOTA = {CodLancamento}", "TBL_NOTAS_EMITIDAS")
            End If

        Catch Err As Exception
            Call Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one complementary row per grouped product, ST rate and fiscal operation of a note.
    ''' Only "NFV" and "NFO" are handled; any other origin does nothing.
    ''' </summary>
    Public Sub Gera_Complementar_Notas_Saidas_Automatico(ByVal Formulario As Form, ByVal Cod_Saida As Integer, ByVal Origem As String)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Geração das Complementares."

            Select Case Origem

                Case "NFV"

                    Dim rsPesquisa As New ADODB.Recordset
                    Dim SQL As String = ""
                    ' Cont becomes CD_ITEM and numbers the inserted rows 1, 2, 3 within this note,
                    ' in the order the query returns them.
                    Dim Cont As Integer = 1

                    With rsPesquisa

                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = 3

                        ' One row comes back for each distinct product, ST rate and fiscal operation,
                        ' with base and value summed (C197 names the product). Only items whose CME
                        ' has X_GERA_C197_AUTOMATICO = 1 count.
                        SQL = "SELECT SUM(A.VL_ICMS_SUBST) AS VL_ICMS_SUBST,  SUM(A.VL_BASE_ICMS_SUBST) AS VL_BASE_ICMS_SUBST, A.AL_ICMS_SUBST AS AL_ICMS_SUBST, B.X_GERA_C197_AUTOMATICO AS X_GERA_C197_AUTOMATICO, B.CD_OPERACAO_FISCAL AS CD_OPERACAO_FISCAL, A.CD_MATERIAL " & _
                              "FROM [dbo].[TBL_NOTAS_FATURAMENTO_ITENS] A INNER JOIN [dbo].[TBL_CME] B ON A.CD_CME = B.CD_CME " & _
                              "WHERE CD_LANCAMENTO = " & Cod_Saida & " AND  B.X_GERA_C197_AUTOMATICO = 1 GROUP BY A.CD_MATERIAL, A.AL_ICMS_SUBST, B.X_GERA_C197_AUTOMATICO, B.CD_OPERACAO_FISCAL "

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, rsPesquisa, SQL)
                        SQL = String.Empty

                        If .RecordCount > 0 Then

                            While Not .EOF

                                ' Each numeric field is turned into text with a dot as the decimal
                                ' separator, so that SQL reads it as a decimal. For example, a
                                ' rate of 17,5 becomes 17.5.
                                RepositorioBaseEmpresarial.ObterInstancia.Query(" INSERT INTO dbo.TBL_NOTAS_FATURAMENTO_COMPLEMENTARES " & _
                                        "(CD_LANCAMENTO,         CD_ITEM,         CD_OPERACAO,                              CD_USUARIO,             CD_USUARIOAT,       DT_CADASTRO, DT_ATUALIZACAO, CD_MATERIAL, " & _
                                        " AL_COMPLEMENTAR,                                                  VL_BASE_COMPLEMENTAR,                                                 VL_COMPLEMENTAR) " & _
                                        "                                                        VALUES " & _
                                        "(" & Cod_Saida & "," & Cont & "," & .Fields("CD_OPERACAO_FISCAL").Value & "," & Codigo_Usuario & "," & _
                                         Codigo_Usuario & ", GETDATE(),   GETDATE(),  " & .Fields("CD_MATERIAL").Value & ", " & _
                                         Replace(CStr(CDbl(.Fields("AL_ICMS_SUBST").Value)), ",", ".") & "," & _
                                         Replace(CStr(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value)), ",", ".") & "," & _
                                         Replace(CStr(CDbl(.Fields("VL_ICMS_SUBST").Value)), ",", ".") & ") ")

                                Cont = Cont + 1

                                .MoveNext()

                            End While

                        End If

                        ' Closing here also covers the case where no rows came back, since the
                        ' recordset was opened in either case.
                        .Close()

                    End With

                    rsPesquisa = Nothing


                Case "NFO"

                    ' Same process as the "NFV" branch, but it reads TBL_NOTAS_EMITIDAS_ITENS by
                    ' CD_NOTA and writes to TBL_NOTAS_EMITIDAS_COMPLEMENTARES.
                    Dim rsPesquisa As New ADODB.Recordset
                    Dim SQL As String = ""
                    Dim Cont As Integer = 1

                    With rsPesquisa

                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = 3

                        SQL = "SELECT SUM(A.VL_ICMS_SUBST) AS VL_ICMS_SUBST,  SUM(A.VL_BASE_ICMS_SUBST) AS VL_BASE_ICMS_SUBST, A.AL_ICMS_SUBST AS AL_ICMS_SUBST, B.X_GERA_C197_AUTOMATICO AS X_GERA_C197_AUTOMATICO, B.CD_OPERACAO_FISCAL AS CD_OPERACAO_FISCAL, A.CD_MATERIAL " & _
                              "FROM [dbo].[TBL_NOTAS_EMITIDAS_ITENS] A INNER JOIN [dbo].[TBL_CME] B ON A.CD_CME = B.CD_CME " & _
                              "WHERE CD_NOTA = " & Cod_Saida & " AND  B.X_GERA_C197_AUTOMATICO = 1 GROUP BY A.CD_MATERIAL, A.AL_ICMS_SUBST, B.X_GERA_C197_AUTOMATICO, B.CD_OPERACAO_FISCAL "

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, rsPesquisa, SQL)
                        SQL = String.Empty

                        If .RecordCount > 0 Then

                            While Not .EOF

                                RepositorioBaseEmpresarial.ObterInstancia.Query(" INSERT INTO dbo.TBL_NOTAS_EMITIDAS_COMPLEMENTARES " & _
                                        "(CD_NOTA,         CD_ITEM,         CD_OPERACAO,                              CD_USUARIO,             CD_USUARIOAT,       DT_CADASTRO, DT_ATUALIZACAO, CD_MATERIAL, " & _
                                        " AL_COMPLEMENTAR,                                                  VL_BASE_COMPLEMENTAR,                                                 VL_COMPLEMENTAR) " & _
                                        "                                                        VALUES " & _
                                        "(" & Cod_Saida & "," & Cont & "," & .Fields("CD_OPERACAO_FISCAL").Value & "," & Codigo_Usuario & "," & _
                                         Codigo_Usuario & ", GETDATE(),   GETDATE(),  " & .Fields("CD_MATERIAL").Value & ", " & _
                                         Replace(CStr(CDbl(.Fields("AL_ICMS_SUBST").Value)), ",", ".") & "," & _
                                         Replace(CStr(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value)), ",", ".") & "," & _
                                         Replace(CStr(CDbl(.Fields("VL_ICMS_SUBST").Value)), ",", ".") & ") ")

                                ' Moves CD_ITEM to the next number for the next grouped row.
                                Cont = Cont + 1

                                .MoveNext()

                            End While

                        End If

                        .Close()

                    End With

                    rsPesquisa = Nothing

            End Select

        Catch Err As Exception
            Call Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub


    ''' <summary>
    ''' Records Documento as the last used number of a series for one company and branch. The update
    ''' runs in its own transaction on a separate connection.
    ''' </summary>
    Public Sub Gravar_Serie_Atualizada(ByVal Serie As String, ByVal Documento As String, ByVal Lancamento As String, _
                                       ByVal CodEmpresa As String, ByVal CodFilial As String)

        Dim ConexaoLocal As New ADODB.Connection

        Try

            Serie = Valida_Numero_Sql(Serie)
            Documento = Valida_Numero_Sql(Documento)
            CodEmpresa = Valida_Numero_Sql(CodEmpresa)
            CodFilial = Valida_Numero_Sql(CodFilial)

            ' A new connection is opened from the shared connection string, so this transaction
            ' commits or rolls back on its own, apart from work on conexaoBd.CnBanco.
            ConexaoLocal.ConnectionString = conexaoBd.CnBanco.ConnectionString

            ConexaoLocal.Open()

            ConexaoLocal.BeginTrans()

            'ISSO É PARA ATUALIZAR O NRO DA SERIE PARA EVITAR DE ESTAR COM SERIE E NUMEROS DUPLICADOS

            ConexaoLocal.Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NOTA = " & Documento & _
                                " WHERE (CD_SERIE = " & Serie & ") AND (CD_EMPRESA = " & CodEmpresa & ") " & _
                                    "AND (CD_FILIAL = " & CodFilial & ")", , -1)

            ConexaoLocal.CommitTrans()

            ConexaoLocal.Close()


            ConexaoLocal = Nothing

        Catch Err As Exception

            ' The rollback is wrapped in its own Try because the failure may have happened before
            ' Open or BeginTrans, for example when Valida_Numero_Sql throws. Rolling back then
            ' would raise a second error.
            Try
                ConexaoLocal.RollbackTrans()
            Catch ex As Exception

            End Try

            ' Close and release are also guarded, because the connection may never have been
            ' opened.
            Try
                ConexaoLocal.Close()
                ConexaoLocal = Nothing
            Catch ex As Exception

            End Try

            Call Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

    ''' <summary>
    ''' Accepts only text that parses as a 64-bit integer with invariant culture. Leading and
    ''' trailing spaces and a leading sign are allowed. It returns the canonical form, so "+007"
    ''' gives "7". Text such as "12,5" or "" throws ArgumentException.
    ''' </summary>
    Private Function Valida_Numero_Sql(ByVal Valor As String) As String

        Dim Numero As Long

        If Not Long.TryParse(Valor, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, Numero) Then
            Throw New ArgumentException("Valor numérico inválido: " & Valor)
        End If

        Return Numero.ToString(System.Globalization.CultureInfo.InvariantCulture)

    End Function


End Module
