Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.BD

Namespace Mivorio.Empresarial.Entities.Financeiro

    ''' <summary>
    ''' A bank slip's PDF and the receivable installments it belongs to: those of the entry
    ''' (CodigoLancamento) or, looked up by installment, those whose ids are in listaIdsParcelas.
    ''' </summary>
    Public Class DadosBoleto
        Public Property CaminhoPdf As String
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilial As Integer
        Public Property CodigoLancamento As Integer
        Public Property listaIdsParcelas As List(Of Integer)
        Public Property TipoCodigoBuscaParcela As TipoCodigoBuscaParcela
    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Financeiro

    ''' <summary>The finance jobs on bank slips.</summary>
    Public Class FinanceiroServico

        Private ReadOnly _repositorio As RepositorioBaseAdodb

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb, ByVal contexto As BancoContexto)
            _repositorio = repositorio
        End Sub

        ''' <summary>
        ''' Stores the slip's PDF in IM_PDF_BOLETO of the receivable installments it belongs to, those
        ''' of the company and branch given; returns how many were written. Without the file, none.
        ''' </summary>
        Public Function SalvarPdfBoletoBancoDados(ByVal dadosBoleto As Entities.Financeiro.DadosBoleto) As Integer
            If String.IsNullOrWhiteSpace(dadosBoleto.CaminhoPdf) OrElse Not IO.File.Exists(dadosBoleto.CaminhoPdf) Then Return 0
            Dim pdf = IO.File.ReadAllBytes(dadosBoleto.CaminhoPdf)
            Dim sql = "SELECT P.CD_ID FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS P " &
                      "INNER JOIN DBO.TBL_FINANCEIRO_TITULOS_ARECEBER T ON T.CD_LANCAMENTO = P.CD_LANCAMENTO " &
                      "WHERE T.CD_EMPRESA = ? AND T.CD_FILIAL = ? AND "
            Dim parametros As New List(Of Object) From {dadosBoleto.CodigoEmpresa, dadosBoleto.CodigoFilial}
            If dadosBoleto.TipoCodigoBuscaParcela = Entities.Financeiro.TipoCodigoBuscaParcela.Parcela Then
                Dim parcelas = If(dadosBoleto.listaIdsParcelas, New List(Of Integer))
                If parcelas.Count = 0 Then Return 0
                sql &= "P.CD_ID IN (" & String.Join(", ", parcelas.Select(Function(p) "?")) & ")"
                parametros.AddRange(parcelas.Cast(Of Object)())
            Else
                sql &= "P.CD_LANCAMENTO = ?"
                parametros.Add(dadosBoleto.CodigoLancamento)
            End If
            Dim ids = _repositorio.BuscarTodosPorQuery(Of Integer)(sql, parametros.ToArray())
            ' The binary goes through an updatable recordset, as the program stores its other images,
            ' holding the connection as the repository's own commands do.
            SyncLock _repositorio.Conexao
                If _repositorio.Conexao.State = ADODB.ObjectStateEnum.adStateClosed Then _repositorio.Conexao.Open()
                For Each id In ids
                    Dim parcela As New ADODB.Recordset
                    parcela.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    parcela.Open("SELECT CD_ID, IM_PDF_BOLETO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_ID = " & CInt(id),
                                 _repositorio.Conexao, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    If parcela.RecordCount > 0 Then
                        parcela.Fields("IM_PDF_BOLETO").Value = pdf
                        parcela.Update()
                    End If
                    parcela.Close()
                Next
            End SyncLock
            Return ids.Count
        End Function

    End Class

End Namespace
