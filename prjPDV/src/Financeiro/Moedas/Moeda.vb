' Represents a currency record read from SEL_FINANCEIRO_MOEDAS, together with its list of rates,
' and converts document values by multiplying them by the latest rate. CarregarMoeda builds an
' instance and fills Cotacoes. The UltimaCotacao property reloads the currency on every read and
' picks the rate with the newest date. ObterValorUltimaCotacao and AtualizarItensComUltimaCotacao
' copy that rate into Vl_Ultima_Cotacao, which the two calculation methods then use as the
' multiplier. Errors are reported through Trata_Erros or message boxes rather than thrown to
' callers.
Imports ADODB
Imports Pririro.Conversor
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Bibliotecas.Procedures
Imports System.Text
Imports Mivorio.Empresarial.Design.ViewModels
Imports prj_PDV.Conexao
Imports prj_PDV.DadosEmpresa
Imports prj_PDV.GerarMovimentoContas
Imports prj_PDV.Informacao
Imports prj_PDV.Principal

Namespace Financeiro.Moedas
Public Class Moeda

    ''' <summary>
    ''' Shared by the catch blocks, which replace it with the exception's trace so frame 0 gives the
    ''' line number reported to Trata_Erros.
    ''' </summary>
    Private st As New StackTrace(True)

#Region " Propriedades "
    Public Property Cd_Moeda As Integer = 0
    Public Property Cd_Usuario As Integer = 0
    Public Property Cd_UsuarioAt As Integer = 0

    Public Property Ds_Moeda As String = Nothing

    Public Property Ds_Moeda_Singular As String = Nothing
    Public Property Ds_Obs As String = Nothing

    ''' <summary>
    ''' These defaults query the server clock each time a Moeda is constructed, including the
    ''' throwaway instances made in ObterUltimaCotacao and CarregarMoeda.
    ''' </summary>
    Public Property Dt_Cadastro As Date = Funcoes.Busca_DataHora_Servidor(4)
    Public Property Dt_Atualizacao As Date = Funcoes.Busca_DataHora_Servidor(4)

    Public Property Ds_Login As String = Nothing
    Public Property Ds_Loginat As String = Nothing

    Public Property X_Cheque As Boolean
    Public Property X_Gera_Comissao_Rec As Boolean
    Public Property X_Movimenta_Limite_Credito As Boolean
    Public Property X_Abrir_Cheque_Contas_Apagar As Boolean

    ''' <summary>
    ''' Multiplier used by CalcularValorUnitarioItem and by the item update; it stays at 1 until a
    ''' rate is copied into it.
    ''' </summary>
    Public Property Vl_Ultima_Cotacao As Decimal = 1
    ''' <summary>
    ''' Every read goes back to the database through ObterUltimaCotacao and replaces Cotacoes as a
    ''' side effect, so reading it twice in a row costs two loads.
    ''' </summary>
    Public ReadOnly Property UltimaCotacao As MoedaCotacao
        Get
            Return ObterUltimaCotacao()
        End Get
    End Property

    Public Property Cotacoes As List(Of MoedaCotacao)

#End Region

#Region "Funções"

    Private Function ObterUltimaCotacao() As MoedaCotacao

        ' Overwritten by CarregarMoeda straight away; only its result is used.
        Dim ComParam As Moeda = New Moeda

        Dim UltimaCotacao As MoedaCotacao = New MoedaCotacao

        Try

            'Carrega todos dados vinculados a entidade
            ComParam = CarregarMoeda(Cd_Moeda, Vl_Ultima_Cotacao)
            ' The rates just loaded replace the list when there are any. Otherwise an empty
            ' MoedaCotacao is returned.
            If Not IsNothing(ComParam.Cotacoes) Then
                If ComParam.Cotacoes.Count > 0 Then
                    Me.Cotacoes = ComParam.Cotacoes

                    ' Newest Dt_Cotacao wins; the Count check above means FirstOrDefault always
                    ' finds an element here.
                    UltimaCotacao = (From Cotacao In Cotacoes Order By Cotacao.Dt_Cotacao Descending).ToList.FirstOrDefault

                End If
            End If

        Catch ex As Exception
            st = New StackTrace(ex, True)
            Trata_Erros(ex.Message & vbNewLine &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                       "Linha: " & st.GetFrame(0).GetFileLineNumber.ToString, Me.GetType.Name, Nothing)
        End Try
        Return UltimaCotacao
    End Function

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Recomputes the item values of one document from the latest rate, then writes both the header
    ''' and its items in one batch. It returns True once the batch has run, and False when an
    ''' exception was caught and reported. NomeCampoCodigo and Codigo select the header row and its
    ''' items.
    ''' </summary>
    Public Function AtualizarItensComUltimaCotacao(NomeTela As String, TabelaCabecalho As String, TabelaDeItens As String, NomeCampoCodigo As String, Codigo As Long) As Boolean

        Dim Rst_Atualiza_Itens As New ADODB.Recordset

        Dim Sql_Update As String = String.Empty
        Dim Mensagem As String = String.Empty

        Dim sql As New StringBuilder
        Dim Ret As Boolean = False

        Try

            Mensagem = "Aguarde... Atualizando Cotação " & NomeTela & "."
            ' Shows progress in the main form's status bar; DoEvents lets the label repaint before
            ' the database work blocks the UI thread.
            frm_Principal.st_Status.Text = Mensagem
            Application.DoEvents()

            ' Must run before the loop, because CalcularValorUnitarioItem and the total below read
            ' Vl_Ultima_Cotacao rather than taking the rate as an argument.
            Me.Vl_Ultima_Cotacao = UltimaCotacao.Vl_Cotacao

            ' CStr follows the current culture and may write a comma as the decimal separator,
            ' which is why commas are turned into dots for SQL. The header UPDATE goes first in
            ' the same batch as the item updates, each statement ended by its semicolon.
            sql.AppendLine("UPDATE DBO." & TabelaCabecalho & " SET VL_COTACAO = " & Replace(CStr(CDbl(UltimaCotacao.Vl_Cotacao)), ",", ".") & " WHERE " & NomeCampoCodigo & " = " & Codigo & ";")

            With Rst_Atualiza_Itens
                ' Client-side cursor so RecordCount below reports the real row count instead of
                ' -1.
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' State 1 is adStateOpen, so a reused recordset is closed before the new query
                ' opens it.
                If .State = 1 Then .Close()

                Sql_Update = "SELECT CD_ITEM, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA, VL_TOTAL , NR_QUANTIDADE, VL_UNITARIO FROM DBO." & TabelaDeItens & "  WHERE (" & NomeCampoCodigo & " = " & Codigo & ")"

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Atualiza_Itens, Sql_Update)

                ' Cleared because the text is no longer needed; the updates build up in the
                ' StringBuilder instead.
                Sql_Update = String.Empty

                If .RecordCount > 0 Then

                    frm_Principal.st_Status.Text = Mensagem
                    Application.DoEvents()

                    Do While Not .EOF

                        ' A zero foreign-currency unit price falls back to VL_UNITARIO. For
                        ' example, VL_UNITARIO_MOEDA 0, VL_UNITARIO 3 and a rate of 2 give 6.
                        Dim Vl_Unitario As Decimal = CalcularValorUnitarioItem(CDec(IIf(CDbl(.Fields("VL_UNITARIO_MOEDA").Value) = 0, CDbl(.Fields("VL_UNITARIO").Value), CDbl(.Fields("VL_UNITARIO_MOEDA").Value))))

                        CalcularValorTotalItem(CDec(CDbl(.Fields("NR_QUANTIDADE").Value)), CDec(IIf(CDbl(.Fields("VL_UNITARIO_MOEDA").Value) = 0, CDbl(.Fields("VL_UNITARIO").Value), CDbl(.Fields("VL_UNITARIO_MOEDA").Value))))

                        ' Same fallback for totals, multiplied by the rate: VL_TOTAL_MOEDA 10 at a
                        ' rate of 5.2 gives 52.
                        Dim Vl_Total_Moeda As Decimal = CalcularValorTotalItem(CDec(IIf(CDbl(.Fields("VL_TOTAL_MOEDA").Value) = 0, .Fields("VL_TOTAL").Value, .Fields("VL_TOTAL_MOEDA").Value)), Me.Vl_Ultima_Cotacao)

                        ' Each item adds its own statement to the batch, with its decimals
                        ' switched to dots as in the header UPDATE.
                        sql.AppendLine("UPDATE DBO." & TabelaDeItens & " SET VL_UNITARIO = " & Replace(CStr(Vl_Unitario), ",", ".") & ", VL_TOTAL = " & Replace(CStr(Vl_Total_Moeda), ",", ".") & " WHERE (CD_ORDEM = " & Codigo & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ");")

                        .MoveNext()
                    Loop
                End If
            End With

            If Not String.IsNullOrEmpty(sql.ToString) Then

                ' All statements run in one Execute call on the shared connection, so the header
                ' and items are sent together. GravarMD5 is then called with the same key filter
                ' used for the header.
                ConexaoBd.CnBanco.Execute(sql.ToString)
                GravarMD5($"{NomeCampoCodigo} = {Codigo}", TabelaCabecalho, "")

                Ret = True
            Else
                Ret = False
            End If

        Catch ex As Exception
            st = New StackTrace(ex, True)
            Trata_Erros(ex.Message & vbNewLine &
                           "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                           "Linha: " & st.GetFrame(0).GetFileLineNumber.ToString, Me.GetType.Name, Nothing)
            Ret = False
        End Try
        Return Ret
    End Function

#End Region

#Region "Comandos de Carregamento Direto na Camada de Dados"

    ''' <summary>
    ''' Accepts any value for the code; a non-numeric one raises an ArgumentException that is
    ''' handled here by a message box, and an empty Moeda with Cd_Moeda 0 is returned. The same
    ''' empty instance comes back when no row matches. The recordset is always closed in Finally.
    ''' </summary>
    Public Shared Function CarregarMoeda(CodigoMoeda As Object, Optional Vl_Cotacao As Decimal = 1) As Moeda
        Dim Moeda As New Moeda

        Dim Rst As New ADODB.Recordset

        Dim sSQL As String = String.Empty

        Try
            If IsNumeric(CodigoMoeda) Then
                sSQL = "SELECT * FROM SEL_FINANCEIRO_MOEDAS WHERE CD_MOEDA = " & CodigoMoeda.ToString
            Else
                Throw New ArgumentException(" informado não é valido.", "Código da Moeda")
            End If

            With Rst
                If .State = 1 Then .Close()
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                .Open(sSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                ' When several rows match, each pass overwrites the same instance, so the last
                ' row's values remain.
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        'Seta Classe 
                        Moeda.Cd_Moeda = If(IsDBNull(.Fields("CD_MOEDA").Value), 0, .Fields("CD_MOEDA").Value)
                        Moeda.Cd_Usuario = If(IsDBNull(.Fields("CD_USUARIO").Value), 0, .Fields("CD_USUARIO").Value)
                        Moeda.Cd_UsuarioAt = If(IsDBNull(.Fields("CD_USUARIOAT").Value), 0, .Fields("CD_USUARIOAT").Value)
                        Moeda.Ds_Moeda = If(IsDBNull(.Fields("DS_MOEDA").Value), 0, .Fields("DS_MOEDA").Value)
                        Moeda.Ds_Moeda_Singular = If(IsDBNull(.Fields("DS_MOEDA_SINGULAR").Value), 0, .Fields("DS_MOEDA_SINGULAR").Value)

                        Moeda.Ds_Obs = If(IsDBNull(.Fields("DS_OBS").Value), 0, .Fields("DS_OBS").Value)

                        Moeda.Dt_Cadastro = If(IsDBNull(.Fields("DT_CADASTRO").Value), Nothing, .Fields("DT_CADASTRO").Value)
                        Moeda.Dt_Atualizacao = If(IsDBNull(.Fields("DT_ATUALIZACAO").Value), Nothing, .Fields("DT_ATUALIZACAO").Value)

                        Moeda.Ds_Login = If(IsDBNull(.Fields("DS_LOGIN").Value), 0, .Fields("DS_LOGIN").Value)
                        Moeda.Ds_Loginat = If(IsDBNull(.Fields("DS_LOGINAT").Value), 0, .Fields("DS_LOGINAT").Value)

                        Moeda.X_Cheque = If(IsDBNull(.Fields("X_CHEQUE").Value), False, .Fields("X_CHEQUE").Value)
                        ' Missing flags default differently: the commission and credit-limit flags
                        ' become True, the cheque flags False.
                        Moeda.X_Gera_Comissao_Rec = If(IsDBNull(.Fields("X_GERA_COMISSAO_REC").Value), True, .Fields("X_GERA_COMISSAO_REC").Value)
                        Moeda.X_Movimenta_Limite_Credito = If(IsDBNull(.Fields("X_MOVIMENTA_LIMITE_CREDITO").Value), True, .Fields("X_MOVIMENTA_LIMITE_CREDITO").Value)
                        Moeda.X_Abrir_Cheque_Contas_Apagar = If(IsDBNull(.Fields("X_ABRIR_CHEQUE_CONTAS_APAGAR").Value), False, .Fields("X_ABRIR_CHEQUE_CONTAS_APAGAR").Value)

                        .MoveNext()
                    Loop
                    'Carrega todos dados de cotações vinculados a entidade
                    Moeda.Cotacoes = MoedaCotacao.ObterCotacoes(CInt(CodigoMoeda))
                    ' A caller-supplied rate overrides the default of 1, but only when the
                    ' currency has rates. For example, CarregarMoeda(3, 5.1) on a currency with
                    ' rates leaves Vl_Ultima_Cotacao at 5.1.
                    If Vl_Cotacao <> 1 Then
                        If Moeda.Cotacoes.Count > 0 Then Moeda.Vl_Ultima_Cotacao = Vl_Cotacao
                    End If
                End If
            End With
        Catch ex As ArgumentException
            ' ParamName is put before the message, so the box reads "Código da Moeda informado não
            ' é valido.".
            MsgBox(String.Concat(ex.ParamName.ToString(), ex.Message), MsgBoxStyle.Information, My.Application.Info.Title)
        Catch ex As Exception
            Dim st As New StackTrace(True)
            st = New StackTrace(ex, True)
            Trata_Erros(ex.Message & vbNewLine &
                           "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                           "Linha: " & st.GetFrame(0).GetFileLineNumber.ToString, GetType(Moeda).Name, Nothing)
        Finally
            If Rst.State = 1 Then Rst.Close()
        End Try
        Return Moeda
    End Function

    ''' <summary>
    ''' Copies the newest rate into Vl_Ultima_Cotacao and returns it. Cotacoes must already hold
    ''' rates, for example from CarregarMoeda. When validation fails, a message box is shown and the
    ''' current value, 1 by default, is returned unchanged.
    ''' </summary>
    Public Function ObterValorUltimaCotacao() As Decimal
        Try
            If Cd_Moeda = 0 Then
                Throw New ArgumentException("A Moeda não está cadastrada. Realize o cadastro antes de utilizá-la.")
            End If
            If IsNothing(Cotacoes) Then
                Throw New NullReferenceException("Não existe nenhuma Cotação gerada para esta Moeda.")
            End If
            If Cotacoes.Count = 0 Then
                Throw New NullReferenceException("Não existe nenhuma Cotação gerada para a Moeda: " & Cd_Moeda & " - " & Ds_Moeda_Singular & ".")
            End If

            Vl_Ultima_Cotacao = UltimaCotacao.Vl_Cotacao
        Catch ex As ArgumentException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)
        Catch ex As NullReferenceException
            MsgBox(ex.Message, MsgBoxStyle.Information, My.Application.Info.Title)
        Catch ex As Exception
            st = New StackTrace(ex, True)
            Trata_Erros(ex.Message & vbNewLine &
                           "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                           "Linha: " & st.GetFrame(0).GetFileLineNumber.ToString, Me.GetType.Name, Nothing)
        End Try
        Return Vl_Ultima_Cotacao
    End Function

    ''' <summary>
    ''' Converts a foreign-currency unit price with the stored rate. For example, 2.50 at a rate of
    ''' 5 gives 12.50. If the multiplication fails, the error is reported and 0 is returned.
    ''' </summary>
    Public Function CalcularValorUnitarioItem(ValorUnitarioMoeda As Decimal) As Decimal
        Dim ValorFinalCalculado As Decimal
        Try
            ValorFinalCalculado = ValorUnitarioMoeda * Vl_Ultima_Cotacao
        Catch ex As Exception
            st = New StackTrace(ex, True)
            Trata_Erros(ex.Message & vbNewLine &
                           "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                           "Linha: " & st.GetFrame(0).GetFileLineNumber.ToString, Me.GetType.Name, Nothing)
        End Try
        Return ValorFinalCalculado
    End Function

    ''' <summary>
    ''' A plain product of the two arguments, so it serves both quantity times unit price and total
    ''' times rate. It returns 0 after reporting an overflow.
    ''' </summary>
    Public Function CalcularValorTotalItem(QtdItemOuValorTotalItem As Decimal, ValorUnitarioMoeda As Decimal) As Decimal
        Dim ValorFinalCalculado As Decimal
        Try
            ValorFinalCalculado = QtdItemOuValorTotalItem * ValorUnitarioMoeda
        Catch ex As Exception
            st = New StackTrace(ex, True)
            Trata_Erros(ex.Message & vbNewLine &
                           "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                           "Linha: " & st.GetFrame(0).GetFileLineNumber.ToString, Me.GetType.Name, Nothing)
        End Try
        Return ValorFinalCalculado
    End Function
#End Region
End Class
End Namespace
