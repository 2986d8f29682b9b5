' Writes accounting entries into the Firebird LCTOCTB table and hands out ledger account codes to
' persons from ranges configured per person group. An entry is inserted only when no row with its
' company and origin key exists. Its debit and credit accounts are first replaced by linked
' accounts found through the business repository. When asked, and when either account has a
' managerial code, the entry is split by cost centre, and the insert is undone if that step
' throws. Account codes come from ObterCodigoReservaContaContabil, which reads the group's range
' end and the highest code already stored and returns the next one. The CadastrarVinculo methods
' reuse a stored code or reserve and save new ones, in GRUPESSOACONTACTB when
' GrupoPessoaPadraoCodigo is non-empty and in PESSOACONTACTB per company otherwise.
Imports System.Data.Common
Imports System.Security.Cryptography
Imports nMivorio.IntegracaoContabil
Imports Mivorio.Empresarial.DIOPS
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Utilitarios.Mensagens
Imports Mivorio.SPED
Imports nMivorio.Tools
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Negocios.Classes
Imports Mivorio.Base
Imports Mivorio.Tributario.SPED
Imports Mivorio.Empresarial.DBO
Imports nMivorio.IntegradorAccera
Imports nMivorio.Tools.DBO
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Negocios.TratamentoErros


Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Posts one entry at most once per company and origin key: if a row with the same CHAVEORIGEM
    ''' already exists, nothing is written and True is returned. Returns False only when an
    ''' exception is caught and logged. If the insert succeeds but the cost centre split throws, the
    ''' row is removed again and False is returned, so that a retry inserts and splits it anew.
    ''' </summary>
    Public Function LctoCtb_Integracao(Lcto As IntegracaoCtb, DesdobrarCentroCusto As Boolean) As Boolean

        Dim DS As DataSet

        Dim Consulta As String = String.Empty
        ' Lct_Ok is only ever cleared in the Catch block, so every path that does not throw
        ' reports success.
        Dim Lct_Ok As Boolean = True

        Dim PossuiCentroCusto As Boolean = False
        ' Tells the Catch block whether this call put a row into LCTOCTB. It becomes True only
        ' after the insert has run without throwing, so a failed insert deletes nothing.
        Dim Lct_Inserido As Boolean = False

        Try

            Call Libera_Memoria()

            ' The start time is kept in a shared field that only the Catch block reads, to log the
            ' start, end and elapsed time of this call.
            t_inicioArquivo = Now

            ' The origin key is written inline with each single quote doubled, so AB'C becomes
            ' 'AB''C'. A Nothing key matches rows whose CHAVEORIGEM is NULL, so once one such row
            ' exists for the company, later entries of that company without a key are skipped.
            Consulta = "SELECT * " & _
                       "FROM LCTOCTB " & _
                       "WHERE CODIGOEMPRESA = " & Lcto.CodigoEmpresa & (If(Lcto.ChaveOrigem Is Nothing, " And CHAVEORIGEM Is NULL ", " And CHAVEORIGEM = '" & Replace(Lcto.ChaveOrigem, "'", "''") & "'"))

            Dim da As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Consulta)
            DS = New DataSet
            ' FillSchema gives DT_Lct the LCTOCTB column definitions even when Fill returns no
            ' rows, which is the case that goes on to insert. The same table is then passed to
            ' every AdicionarParametro call.
            da.FillSchema(DS, SchemaType.Source, "LCTOCTB")
            da.Fill(DS, "LCTOCTB")
            Dim DT_Lct As DataTable = DS.Tables("LCTOCTB")

            Dim x_Plano_Padrao_Integracao_Contabil As Boolean = Funcoes.retornarValorConsulta(Of Boolean)(String.Format("select X_PLANO_PADRAO_INTEGRACAO_CONTABIL from TBL_EMPRESAS_FILIAIS where cd_filial = {0}", Codigo_Filial), False, False)

            ' Any matching row, whatever its other values, counts as already posted; nothing is
            ' compared or updated.
            If DT_Lct.Rows.Count <= 0 Then


                ' All twenty-two columns are bound by named parameters. The debit and credit
                ' accounts are bound further down, after linked accounts have been resolved.
                Consulta = "INSERT INTO LCTOCTB " & _
                           "( CODIGOEMPRESA," & _
                           "  CODIGOLCTOPROG," & _
                           "  CHAVELCTOCTB," & _
                           "  CODIGOESTAB," & _
                           "  CODIGOLOTECTB," & _
                           "  DATALCTOCTB," & _
                           "  TIPOLANCAMENTO," & _
                           "  NUMERODCTO," & _
                           "  CODIGOORIGLCTOCTB," & _
                           "  CONTACTBDEB," & _
                           "  CONTACTBCRED," & _
                           "  CODIGOHISTCTB," & _
                           "  COMPLHIST," & _
                           "  VALORLCTOCTB," & _
                           "  LCTOCONCILDEB," & _
                           "  LCTOCONCILCRED," & _
                           "  CODIGOUSUARIO," & _
                           "  DATAHORALCTOCTB," & _
                           "  CHAVEORIGEM," & _
                           "  TRANSCTB," & _
                           "  ORIGEMDADO," & _
                           "  CODIGOESTABORI) VALUES" & _
                           "      " & vbTab & vbTab & "   (@CODIGOEMPRESA, " & _
                           "@CODIGOLCTOPROG, " & _
                           "@CHAVELCTOCTB, " & _
                           "@CODIGOESTAB, " & _
                           "@CODIGOLOTECTB, " & _
                           "@DATALCTOCTB, " & _
                           "@TIPOLANCAMENTO, " & _
                           "@NUMERODCTO, " & _
                           "@CODIGOORIGLCTOCTB, " & _
                           "@CONTACTBDEB, " & _
                           "@CONTACTBCRED, " & _
                           "@CODIGOHISTCTB, " & _
                           "@COMPLHIST, " & _
                           "@VALORLCTOCTB, " & _
                           "@LCTOCONCILDEB, " & _
                           "@LCTOCONCILCRED, " & _
                           "@CODIGOUSUARIO, " & _
                           "@DATAHORALCTOCTB, " & _
                           "@CHAVEORIGEM, " & _
                           "@TRANSCTB, " & _
                           "@ORIGEMDADO, " & _
                           "@CODIGOESTABORI) "

                Dim Comm As DbCommand = ConexaoBancoDadosFireBird.CriarComando(Consulta)


                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CODIGOEMPRESA", Lcto.CodigoEmpresa, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CODIGOLCTOPROG", Lcto.CodigoLctoProg, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CHAVELCTOCTB", Lcto.ChaveLctoCtb, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CODIGOESTAB", Lcto.CodigoEstab, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CODIGOLOTECTB", Lcto.CodigoLoteCtb, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@DATALCTOCTB", Lcto.DataLctoCtb, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@TIPOLANCAMENTO", Lcto.TipoLancamento, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@NUMERODCTO", Lcto.NumeroDcto, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CODIGOORIGLCTOCTB", Lcto.CodigoOrigLctoCtb, DT_Lct)


                ' A linked account already on Lcto is used as is. Otherwise BuscarContaVinculada
                ' is asked, and because Lcto.contaCreditoVinculada is passed ByRef, a found code
                ' is written back onto Lcto, so the cost centre step below sees it. With no link,
                ' the original ContaCtbCred is bound, even when it is Nothing or DBNull.
                If IsNothing(Lcto.contaCreditoVinculada) Then
                    If Not BuscarContaVinculada(Lcto.ContaCtbCred, Lcto.contaCreditoVinculada) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CONTACTBCRED", Lcto.ContaCtbCred, DT_Lct)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CONTACTBCRED", Lcto.contaCreditoVinculada, DT_Lct)
                    End If
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CONTACTBCRED", Lcto.contaCreditoVinculada, DT_Lct)
                End If

                ' Resolves the debit side the same way, writing a found link into
                ' Lcto.contaDebitoVinculada.
                If IsNothing(Lcto.contaDebitoVinculada) Then
                    If Not BuscarContaVinculada(Lcto.ContaCtbDeb, Lcto.contaDebitoVinculada) Then
                        ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CONTACTBDEB", Lcto.ContaCtbDeb, DT_Lct)
                    Else
                        ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CONTACTBDEB", Lcto.contaDebitoVinculada, DT_Lct)
                    End If
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CONTACTBDEB", Lcto.contaDebitoVinculada, DT_Lct)
                End If

                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CODIGOHISTCTB", Lcto.CodigoHistCtb, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@COMPLHIST", Lcto.ComplHist, DT_Lct)
                ' The amount is sent as text with two decimals and a dot separator whatever the
                ' current culture. For example, 1234.567 is formatted as 1234.57, or 1234,57 under
                ' a comma-decimal culture, and then becomes 1234.57. CDbl throws if ValorLctoCtb
                ' cannot be converted, before anything is written.
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@VALORLCTOCTB", Replace(Format(CDbl(Lcto.ValorLctoCtb), "0.00"), ",", "."), DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@LCTOCONCILDEB", Lcto.LctoConcilDeb, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@LCTOCONCILCRED", Lcto.LctoConcilCred, DT_Lct)
                ' CODIGOUSUARIO is always written as 0, whatever Lcto holds.
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CODIGOUSUARIO", 0, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@DATAHORALCTOCTB", Lcto.DataHoraLctoCtb, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CHAVEORIGEM", Lcto.ChaveOrigem, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@TRANSCTB", Lcto.TransCtb, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@ORIGEMDADO", Lcto.OrigemDado, DT_Lct)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CODIGOESTABORI", Lcto.CodigoEstabOri, DT_Lct)
                ConexaoBancoDadosFireBird.ExecutarComando(Comm)
                Lct_Inserido = True

                If DesdobrarCentroCusto Then
                    ' The account to test is the linked code resolved above, else the original
                    ' code unless it is Nothing or DBNull, else an empty string, which skips the
                    ' test for that side. A debit with no link and a DBNull ContaCtbDeb yields "",
                    ' so only the credit side can set PossuiCentroCusto.
                    Dim contaCreditoAuxiliar As String = If(Lcto.contaCreditoVinculada IsNot Nothing, Lcto.contaCreditoVinculada, If(Lcto.ContaCtbCred IsNot Nothing, If(Not IsDBNull(Lcto.ContaCtbCred), Lcto.ContaCtbCred, ""), ""))
                    Dim contaDebitoAuxiliar As String = If(Lcto.contaDebitoVinculada IsNot Nothing, Lcto.contaDebitoVinculada, If(Lcto.ContaCtbDeb IsNot Nothing, If(Not IsDBNull(Lcto.ContaCtbDeb), Lcto.ContaCtbDeb, ""), ""))

                    ' The account goes through Get_Codigo_Conta_CTB_Firebird and its result
                    ' through Get_Codigo_Conta_CTB_Lancamento_Gerencial_Firebird, both with
                    ' Codigo_Empresa_Mivorio_Tributario. A result above "0" on either side is
                    ' enough to split the whole entry, and the split still runs only once.
                    If Not String.IsNullOrEmpty(contaDebitoAuxiliar) AndAlso Get_Codigo_Conta_CTB_Lancamento_Gerencial_Firebird(Get_Codigo_Conta_CTB_Firebird(contaDebitoAuxiliar, Codigo_Empresa_Mivorio_Tributario), Codigo_Empresa_Mivorio_Tributario) > "0" Then
                        PossuiCentroCusto = True
                    End If

                    If Not String.IsNullOrEmpty(contaCreditoAuxiliar) AndAlso Get_Codigo_Conta_CTB_Lancamento_Gerencial_Firebird(Get_Codigo_Conta_CTB_Firebird(contaCreditoAuxiliar, Codigo_Empresa_Mivorio_Tributario), Codigo_Empresa_Mivorio_Tributario) > "0" Then
                        PossuiCentroCusto = True
                    End If

                    ' DesdobrarCentroDeCusto receives Lcto after the link lookups above, so it
                    ' sees any linked codes written back onto it.
                    If PossuiCentroCusto Then
                        DesdobrarCentroDeCusto(Lcto)
                    End If
                End If
            End If


        Catch ex As Exception
            ' Any exception from the lookups, the insert or the split ends up here. It is logged
            ' and turned into a False return rather than rethrown.
            Lct_Ok = False

            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)

            ' Both strings hold the whole elapsed time in different units, not a split into
            ' minutes and seconds: 90 seconds is logged as 1.500000 minutos e 90.000000 segundos.
            Dim T_segundos = t_diferencaArquivo.TotalSeconds.ToString("0.000000")
            Dim T_Minutos = t_diferencaArquivo.TotalMinutes.ToString("0.000000")

            Dim t_totalDecorrido As String = T_Minutos & " minutos e " & T_segundos & " segundos"
            ' The log entry holds the handled exception message, a carriage return,
            ' Lcto.CodigoLancamento, this method's name and the start and end times. It goes to
            ' Ds_Nome_Arquivo_Log and the form's TreeView.
            Gravar_Log_Exportacao(True, _
                                  Ds_Nome_Arquivo_Log, _
                                  frm_Integracao_Mivorio_Tributario.TreeView, _
                      (String.Format("{0} {1} Código do lançamento no Empresarial = {2}.", _tratamentoMensagensServico.TratarMensagens(ex), Chr(13), Lcto.CodigoLancamento)), System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & t_totalDecorrido, False)

            ' The entry inserted above whose split then failed goes too, so that a retry does not
            ' find it and skip the split.
            If Lct_Inserido Then
                ' The delete matches CHAVELCTOCTB rather than CHAVEORIGEM, so it removes the row
                ' carrying this entry's own key. It runs inside the Catch block, so an exception
                ' it throws leaves this method.
                Dim Comm As DbCommand = ConexaoBancoDadosFireBird.CriarComando("DELETE FROM LCTOCTB WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOCTB = @CHAVELCTOCTB")
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CODIGOEMPRESA", Lcto.CodigoEmpresa, Nothing)
                ConexaoBancoDadosFireBird.AdicionarParametro(Comm, "@CHAVELCTOCTB", Lcto.ChaveLctoCtb, Nothing)
                ConexaoBancoDadosFireBird.ExecutarComando(Comm)
            End If
        End Try

        Return Lct_Ok

    End Function

    ''' <summary>
    ''' Returns True and writes codigoContaVinculada only when the lookup returns a value. On False
    ''' the ByRef is left untouched. Nothing, DBNull and non-numeric codes return False before any
    ''' query. The lookup uses Codigo_Empresa, not Codigo_Empresa_Mivorio_Tributario.
    ''' </summary>
    Private Function BuscarContaVinculada(ByRef codigoConta As Object, ByRef codigoContaVinculada As String) As Boolean

        If Not IsNumeric(codigoConta) Then Return False

        ' The code has passed IsNumeric, so it is written straight into the SQL text. The query
        ' goes through RepositorioBaseEmpresarial rather than the Firebird connection used by the
        ' other queries here.
        Dim Str_Select_Conta_Vinculada_Empresarial As String = String.Format("SELECT CD_CONTA_VINCULADA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", codigoConta, Codigo_Empresa)
        Dim DT_Contas_Vinculadas_Empresarial As String = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(Str_Select_Conta_Vinculada_Empresarial)

        ' When the repository gives Nothing, the caller goes on to bind the account it already
        ' had.
        If IsNothing(DT_Contas_Vinculadas_Empresarial) Then
            Return False
        End If

        codigoContaVinculada = DT_Contas_Vinculadas_Empresarial
        Return True

    End Function

    ''' <summary>
    ''' Strips dots and hyphens, then regroups the text as NN.NNN-NNN: "12345-678" and "12.345678"
    ''' both become "12.345-678". At least eight characters must remain after stripping, or
    ''' Substring throws. Characters after the eighth are dropped, and other separators such as
    ''' spaces are not removed.
    ''' </summary>
    Private Function FormatCepTributario(ByVal Value As String) As String
        Value = Value.ToString.Replace(".", "").Replace("-", "")
        Value = Value.Substring(0, 2) + "." + Value.Substring(2, 3) + "-" + Value.Substring(5, 3)

        Return Value
    End Function


    ''' <summary>
    ''' Reads the person group configured for Codigo_Empresa_Mivorio_Tributario in CFGPLANOESPEC,
    ''' used when GrupoPessoaPadraoCodigo is not numeric. Only the first row counts. No row, or a
    ''' value that ToInteger turns into 0 or less, throws, which stops
    ''' ObterCodigoReservaContaContabil before any range is read.
    ''' </summary>
    Private Function ObterCodigoGrupoPessoaConfiguradoPlanoContas() As Integer
        Dim DT_GRUPESSOA As DataTable
        Dim codigoGrupoPessoaRetorno As Integer

        Dim Str_Select_CFGPLANOESPEC As String = String.Format("SELECT CODIGOGRUPESSOA FROM CFGPLANOESPEC WHERE CODIGOEMPRESA = {0}", Codigo_Empresa_Mivorio_Tributario)
        Dim da As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Str_Select_CFGPLANOESPEC)
        Dim DS As New DataSet
        da.FillSchema(DS, SchemaType.Source, "CFGPLANOESPEC")
        da.Fill(DS, "CFGPLANOESPEC")
        DT_GRUPESSOA = DS.Tables("CFGPLANOESPEC")

        If DT_GRUPESSOA.Rows.Count > 0 Then
            Dim codigoGrupoPessoa As Integer = ToInteger(DT_GRUPESSOA.Rows(0)("CODIGOGRUPESSOA").ToString, 0)

            If codigoGrupoPessoa > 0 Then
                codigoGrupoPessoaRetorno = codigoGrupoPessoa
            Else
                Throw New Exception("Não foi possível obter o código do grupo de clientes e fornecedores")
            End If

        Else
            Throw New Exception("Não foi possível obter o código do grupo de clientes e fornecedores")
        End If

        Return codigoGrupoPessoaRetorno
    End Function
    ''' <summary>
    ''' Returns the start of the group's reserve range, from INTCONTACLIINI for clients and
    ''' INTCONTAFORINI otherwise. ObterCodigoReservaContaContabil hands it out when no positive code
    ''' is stored yet. A missing group row or a start of 0 or less throws.
    ''' </summary>
    Private Function ObterCodigoPrimeiraReservaContaContabilConfiguradaIntervaloGrupo(CodigoGrupoPessoa As Integer,
                                                                                      PessoaTipoCliente As Boolean) As Integer
        Dim DT_GRUPESSOA As DataTable
        Dim codigoContaReservaPrimeira As Integer
        ' The column name comes from two fixed literals, so it can be formatted into the SQL text.
        ' The same name then picks the value out of the returned row.
        Dim aux As String = IIf(PessoaTipoCliente, "INTCONTACLIINI", "INTCONTAFORINI")
        Dim Str_Select_GRUPESSOA As String = String.Format("SELECT {0} FROM GRUPESSOA WHERE CODIGOGRUPESSOA = {1}", aux, CodigoGrupoPessoa)

        Dim da As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Str_Select_GRUPESSOA)
        Dim DS As New DataSet
        da.FillSchema(DS, SchemaType.Source, "GRUPESSOA")
        da.Fill(DS, "GRUPESSOA")
        DT_GRUPESSOA = DS.Tables("GRUPESSOA")


        If DT_GRUPESSOA.Rows.Count > 0 Then
            Dim codigoContaReserva As Integer = ToInteger(DT_GRUPESSOA.Rows(0)(aux).ToString, 0)

            If codigoContaReserva > 0 Then
                codigoContaReservaPrimeira = codigoContaReserva
            Else
                Throw New Exception("Intervalo de contas contábeis não configurado no módulo Contabilidade")
            End If
        Else
            Throw New Exception("Intervalo de contas contábeis não configurado no módulo Contabilidade")
        End If

        Return codigoContaReservaPrimeira
    End Function

    ''' <summary>
    ''' Computes the next free ledger code for clients or suppliers without writing anything, so two
    ''' calls in a row return the same code. The group is GrupoPessoaPadraoCodigo when it is
    ''' numeric, otherwise the one configured for the company.
    ''' </summary>
    Private Function ObterCodigoReservaContaContabil(PessoaTipoCliente As Boolean) As Long
        Dim DT_PESSOACONTACTB As DataTable
        Dim codigoContaContabilRetorno As Long
        Dim CodigoGrupoPessoa As Integer
        Dim codigoUltimaReservaContaContabil As Integer

        ' The same test also decides where the maximum is read below: GRUPESSOACONTACTB for that
        ' group, or PESSOACONTACTB across the whole company.
        If IsNumeric(GrupoPessoaPadraoCodigo) Then
            CodigoGrupoPessoa = ToInteger(GrupoPessoaPadraoCodigo, 0)
        Else
            CodigoGrupoPessoa = ObterCodigoGrupoPessoaConfiguradoPlanoContas()
        End If

        ' The range end is read before the stored maximum, so a group with no end configured
        ' throws even when no code has been handed out yet.
        codigoUltimaReservaContaContabil = ObterCodigoUltimaReservaContaContabilConfiguradaIntervaloGrupo(CodigoGrupoPessoa, PessoaTipoCliente)

        Dim aux As String = IIf(PessoaTipoCliente, "CONTACTBCLI", "CONTACTBFOR")
        ' NomeTabela only names the DataTable inside the DataSet; the table actually queried is
        ' chosen in the branch below.
        Dim NomeTabela As String = IIf(IsNumeric(GrupoPessoaPadraoCodigo), "GRUPESSOACONTACTB", "PESSOACONTACTB")

        Dim Str_Select_Ultima_CONTACTB As String
        If IsNumeric(GrupoPessoaPadraoCodigo) Then
            ' MAX picks the highest code already handed out in that scope, whichever person holds
            ' it.
            Str_Select_Ultima_CONTACTB = String.Format("SELECT MAX({0}) AS CONTA_CONTABIL FROM GRUPESSOACONTACTB WHERE CODIGOGRUPESSOA = {1}", aux, GrupoPessoaPadraoCodigo)
        Else
            Str_Select_Ultima_CONTACTB = String.Format("SELECT MAX({0}) AS CONTA_CONTABIL FROM PESSOACONTACTB WHERE CODIGOEMPRESA = {1}", aux, Codigo_Empresa_Mivorio_Tributario)
        End If

        Dim da As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Str_Select_Ultima_CONTACTB)
        Dim DS As New DataSet
        da.FillSchema(DS, SchemaType.Source, NomeTabela)
        da.Fill(DS, NomeTabela)
        DT_PESSOACONTACTB = DS.Tables(NomeTabela)

        ' An aggregate without GROUP BY returns one row even when no codes are stored, with NULL
        ' as its value. That case reaches the range start through the 0 check below, not through
        ' the Else.
        If DT_PESSOACONTACTB.Rows.Count > 0 Then
            Dim codigoUltimaContaContabil As Integer = ToInteger(DT_PESSOACONTACTB.Rows(0)("CONTA_CONTABIL").ToString, 0)

            If codigoUltimaContaContabil > 0 Then
                ' The range end is inclusive. Against an end of 1999, a stored maximum of 1005
                ' gives 1006, 1998 gives 1999, and 1999 throws.
                If codigoUltimaContaContabil < codigoUltimaReservaContaContabil Then
                    codigoContaContabilRetorno = codigoUltimaContaContabil + 1
                Else
                    Throw New Exception("O limite da reserva de contas do módulo Contabilidade foi atingido")
                End If
            Else
                ' A maximum that ToInteger turns into 0 or less, as a NULL does, starts again at
                ' the range start.
                codigoContaContabilRetorno = ObterCodigoPrimeiraReservaContaContabilConfiguradaIntervaloGrupo(CodigoGrupoPessoa, PessoaTipoCliente)
            End If
        Else
            codigoContaContabilRetorno = ObterCodigoPrimeiraReservaContaContabilConfiguradaIntervaloGrupo(CodigoGrupoPessoa, PessoaTipoCliente)
        End If


        Return codigoContaContabilRetorno
    End Function

    ''' <summary>
    ''' Returns the end of the group's reserve range from INTCONTACLIFIM or INTCONTAFORFIM, the
    ''' inclusive limit that ObterCodigoReservaContaContabil compares the stored maximum with. A
    ''' missing row or a value of 0 or less throws the same message as for the start.
    ''' </summary>
    Private Function ObterCodigoUltimaReservaContaContabilConfiguradaIntervaloGrupo(CodigoGrupoPessoa As Integer,
                                                                                      PessoaTipoCliente As Boolean) As Integer
        Dim DT_GRUPESSOA As DataTable
        Dim codigoContaReservaPrimeira As Integer
        Dim aux As String = IIf(PessoaTipoCliente, "INTCONTACLIFIM", "INTCONTAFORFIM")
        Dim Str_Select_GRUPESSOA As String = String.Format("SELECT {0} FROM GRUPESSOA WHERE CODIGOGRUPESSOA = {1}", aux, CodigoGrupoPessoa)

        Dim da As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Str_Select_GRUPESSOA)
        Dim DS As New DataSet
        da.FillSchema(DS, SchemaType.Source, "GRUPESSOA")
        da.Fill(DS, "GRUPESSOA")
        DT_GRUPESSOA = DS.Tables("GRUPESSOA")


        If DT_GRUPESSOA.Rows.Count > 0 Then
            Dim codigoContaReserva As Integer = ToInteger(DT_GRUPESSOA.Rows(0)(aux).ToString, 0)

            If codigoContaReserva > 0 Then
                codigoContaReservaPrimeira = codigoContaReserva
            Else
                Throw New Exception("Intervalo de contas contábeis não configurado no módulo Contabilidade")
            End If
        Else
            Throw New Exception("Intervalo de contas contábeis não configurado no módulo Contabilidade")
        End If

        Return codigoContaReservaPrimeira
    End Function

    ''' <summary>
    ''' Chooses where the person's code link is kept: per group when GrupoPessoaPadraoCodigo is
    ''' non-empty, per company otherwise.
    ''' </summary>
    Private Sub CadastrarVinculoContaContabilTributario(ByRef PlanoContas As PlanoContas, CodigoPessoa As Long, PessoaTipoCliente As Boolean)
        If GrupoPessoaPadraoCodigo <> "" Then
            CadastrarVinculoGrupoPessoaContaContabilTributario(PlanoContas, CodigoPessoa, PessoaTipoCliente)
        Else
            CadastrarVinculoPessoaContaContabilTributario(PlanoContas, CodigoPessoa, PessoaTipoCliente)
        End If
    End Sub


    ''' <summary>
    ''' Looks up the person's row under GrupoPessoaPadraoCodigo. A positive code in the requested
    ''' column is reused and nothing is written. Otherwise codes are reserved, and the row is
    ''' created or its requested column is filled.
    ''' </summary>
    Private Sub CadastrarVinculoGrupoPessoaContaContabilTributario(ByRef PlanoContas As PlanoContas, CodigoPessoa As Long, PessoaTipoCliente As Boolean)
        Dim Str_Select_CONTACTB As String = String.Format("Select CONTACTBCLI, CONTACTBFOR FROM GRUPESSOACONTACTB WHERE CODIGOGRUPESSOA = {0} AND CODIGOPESSOA = {1}", GrupoPessoaPadraoCodigo, CodigoPessoa)
        Dim NomeCampo As String = IIf(PessoaTipoCliente, "CONTACTBCLI", "CONTACTBFOR")

        Dim da As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Str_Select_CONTACTB)
        Dim DS As New DataSet
        da.FillSchema(DS, SchemaType.Source, "GRUPESSOACONTACTB")
        da.Fill(DS, "GRUPESSOACONTACTB")
        Dim DT_GRUPESSOACONTACTB As DataTable = DS.Tables("GRUPESSOACONTACTB")

        ' A row whose requested column is empty, zero or non-numeric goes on to reservation, as
        ' does a missing row.
        If DT_GRUPESSOACONTACTB.Rows.Count > 0 AndAlso ToInteger(DT_GRUPESSOACONTACTB.Rows(0)(NomeCampo).ToString, 0) > 0 Then
            PlanoContas.CodigoContaTributario = ToInteger(DT_GRUPESSOACONTACTB.Rows(0)(NomeCampo).ToString, 0)
            Exit Sub
        End If

        ' All three reservations run before any write, so with no other writer
        ' codigoNovaContaContabil equals the client code when PessoaTipoCliente is True and the
        ' supplier code otherwise.
        Dim codigoNovaContaContabil As Integer = ObterCodigoReservaContaContabil(PessoaTipoCliente)
        Dim codigoNovaContaContabilCliente As Integer = ObterCodigoReservaContaContabil(True)
        Dim codigoNovaContaContabilFuncionario As Integer = ObterCodigoReservaContaContabil(False)

        Dim comandoLocal As DbCommand

        ' A new row stores both a client and a supplier code, each the next free one in its own
        ' column.
        If DT_GRUPESSOACONTACTB.Rows.Count <= 0 Then
            Str_Select_CONTACTB = String.Format("INSERT INTO GRUPESSOACONTACTB (CODIGOGRUPESSOA, CodigoPessoa, CONTACTBCLI, CONTACTBFOR) VALUES ({0}, {1}, {2}, {3})",
                                                GrupoPessoaPadraoCodigo, CodigoPessoa, codigoNovaContaContabilCliente, codigoNovaContaContabilFuncionario)

            comandoLocal = ConexaoBancoDadosFireBird.CriarComando(Str_Select_CONTACTB)
            ConexaoBancoDadosFireBird.ExecutarComando(comandoLocal)
        Else
            ' An existing row gets only the requested column, and the other column keeps what it
            ' held. The column name comes from two fixed literals, while the values are bound as
            ' parameters.
            Str_Select_CONTACTB = String.Format("UPDATE GRUPESSOACONTACTB SET {0} = @CONTACTB WHERE CODIGOGRUPESSOA = @CODIGOGRUPESSOA AND CODIGOPESSOA = @CODIGOPESSOA", NomeCampo)
            comandoLocal = ConexaoBancoDadosFireBird.CriarComando(Str_Select_CONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CODIGOGRUPESSOA", GrupoPessoaPadraoCodigo, DT_GRUPESSOACONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CODIGOPESSOA", CodigoPessoa, DT_GRUPESSOACONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CONTACTB", codigoNovaContaContabil, DT_GRUPESSOACONTACTB)
            ConexaoBancoDadosFireBird.ExecutarComando(comandoLocal)
        End If

        ' The caller reads the result from PlanoContas.CodigoContaTributario.
        ' CodigoContaTributarioCliente and CodigoContaTributarioFuncionario are not set on this
        ' path.
        PlanoContas.CodigoContaTributario = codigoNovaContaContabil
    End Sub


    ''' <summary>
    ''' Follows the same flow, keyed by company and person in PESSOACONTACTB, but fills all three
    ''' PlanoContas codes, both when reusing and when reserving.
    ''' </summary>
    Private Sub CadastrarVinculoPessoaContaContabilTributario(ByRef PlanoContas As PlanoContas, CodigoPessoa As Long, PessoaTipoCliente As Boolean)
        Dim DT_PESSOACONTACTB As DataTable
        Dim aux As String = IIf(PessoaTipoCliente, "CONTACTBCLI", "CONTACTBFOR")

        Dim Str_Select_CONTACTB As String = String.Format("SELECT CONTACTBCLI, CONTACTBFOR FROM PESSOACONTACTB WHERE CODIGOEMPRESA = {0} And CODIGOPESSOA = {1}",
                                                          Codigo_Empresa_Mivorio_Tributario, CodigoPessoa)

        Dim da As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Str_Select_CONTACTB)
        Dim DS As New DataSet
        da.FillSchema(DS, SchemaType.Source, "PESSOACONTACTB")
        da.Fill(DS, "PESSOACONTACTB")
        DT_PESSOACONTACTB = DS.Tables("PESSOACONTACTB")

        ' When a code is reused, the other column is copied as stored, so it can be 0 if that side
        ' was never assigned.
        If DT_PESSOACONTACTB.Rows.Count > 0 AndAlso ToInteger(DT_PESSOACONTACTB.Rows(0)(aux).ToString, 0) > 0 Then
            PlanoContas.CodigoContaTributario = ToInteger(DT_PESSOACONTACTB.Rows(0)(aux).ToString, 0)
            PlanoContas.CodigoContaTributarioCliente = ToInteger(DT_PESSOACONTACTB.Rows(0)("CONTACTBCLI").ToString, 0)
            PlanoContas.CodigoContaTributarioFuncionario = ToInteger(DT_PESSOACONTACTB.Rows(0)("CONTACTBFOR").ToString, 0)
            Exit Sub
        End If

        ' Both columns get fresh reservations first. The requested code equals the matching one of
        ' them, since nothing is written in between.
        PlanoContas.CodigoContaTributario = ObterCodigoReservaContaContabil(PessoaTipoCliente)
        PlanoContas.CodigoContaTributarioCliente = ObterCodigoReservaContaContabil(True)
        PlanoContas.CodigoContaTributarioFuncionario = ObterCodigoReservaContaContabil(False)

        If DT_PESSOACONTACTB.Rows.Count <= 0 Then
            Str_Select_CONTACTB = "INSERT INTO PESSOACONTACTB (CODIGOEMPRESA, CODIGOPESSOA, CONTACTBCLI, CONTACTBFOR) VALUES (@CODIGOEMPRESA, @CODIGOPESSOA, @CONTACTBCLI, @CONTACTBFOR)"
            Dim comandoLocal As DbCommand = ConexaoBancoDadosFireBird.CriarComando(Str_Select_CONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, DT_PESSOACONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CODIGOPESSOA", CodigoPessoa, DT_PESSOACONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CONTACTBCLI", PlanoContas.CodigoContaTributarioCliente, DT_PESSOACONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CONTACTBFOR", PlanoContas.CodigoContaTributarioFuncionario, DT_PESSOACONTACTB)
            ConexaoBancoDadosFireBird.ExecutarComando(comandoLocal)
        Else
            ' Both columns are rewritten here, but a positive code already stored in the other
            ' column is kept.
            If PessoaTipoCliente Then
                If ToInteger(DT_PESSOACONTACTB.Rows(0)("CONTACTBFOR").ToString, 0) > 0 Then PlanoContas.CodigoContaTributarioFuncionario = ToInteger(DT_PESSOACONTACTB.Rows(0)("CONTACTBFOR").ToString, 0)
            Else
                If ToInteger(DT_PESSOACONTACTB.Rows(0)("CONTACTBCLI").ToString, 0) > 0 Then PlanoContas.CodigoContaTributarioCliente = ToInteger(DT_PESSOACONTACTB.Rows(0)("CONTACTBCLI").ToString, 0)
            End If
            ' With PessoaTipoCliente True and a stored CONTACTBFOR of 2005, the update writes the
            ' new client code and 2005 back unchanged, and PlanoContas ends up holding both.
            Str_Select_CONTACTB = "UPDATE PESSOACONTACTB SET CONTACTBCLI = @CONTACTBCLI, CONTACTBFOR = @CONTACTBFOR WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOPESSOA = @CODIGOPESSOA"
            Dim comandoLocal As DbCommand = ConexaoBancoDadosFireBird.CriarComando(Str_Select_CONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, DT_PESSOACONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CODIGOPESSOA", CodigoPessoa, DT_PESSOACONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CONTACTBCLI", PlanoContas.CodigoContaTributarioCliente, DT_PESSOACONTACTB)
            ConexaoBancoDadosFireBird.AdicionarParametro(comandoLocal, "@CONTACTBFOR", PlanoContas.CodigoContaTributarioFuncionario, DT_PESSOACONTACTB)
            ConexaoBancoDadosFireBird.ExecutarComando(comandoLocal)
        End If
    End Sub

    ''' <summary>
    ''' Follows the entity's CD_CIDADE to TBL_ENDERECO_CIDADES and returns that city's X_ESTRANGEIRA
    ''' flag, read through Funcoes.retornarValorConsulta.
    ''' </summary>
    Private Function retornaEstrangeira(cdEntidade As Integer) As Boolean

        If Funcoes.retornarValorConsulta(Of Boolean)(String.Format("SELECT TBL_ENDERECO_CIDADES.X_ESTRANGEIRA FROM TBL_ENTIDADES INNER JOIN TBL_ENDERECO_CIDADES ON TBL_ENTIDADES.CD_CIDADE = TBL_ENDERECO_CIDADES.CD_CIDADE WHERE TBL_ENTIDADES.CD_ENTIDADE = {0}", cdEntidade), False, False) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
