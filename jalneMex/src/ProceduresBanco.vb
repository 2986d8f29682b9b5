' Routines on CnBanco that jalneMex's imports call and no file of this part holds.
' Transacao_Iniciar/_Cancelar/_Finalizar are copied from prjPDV's Procedures.Transacoes_Serie_ECF.vb:
' jalneMex cannot reference prjPDV, and no routine of this part opens a transaction on CnBanco.
Partial Public Module Procedures

    Public Function Transacao_Iniciar(ByVal Formulario As Form) As Boolean
        Try
            ' True means a transaction is open on CnBanco. The caller must end it with
            ' Transacao_Finalizar or Transacao_Cancelar on the same connection.
            CnBanco.BeginTrans()
            Return True
        Catch Erro As Exception
            Try
                CnBanco.RollbackTrans()
            Catch
            End Try
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
        Return False
    End Function

    Public Function Transacao_Cancelar(ByVal Formulario As Form) As Boolean
        Try
            CnBanco.RollbackTrans()
            Return True
        Catch Erro As Exception
            Try
                CnBanco.RollbackTrans()
            Catch
            End Try
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
        Return False
    End Function

    Public Function Transacao_Finalizar(ByVal Formulario As Form) As Boolean
        Try
            CnBanco.CommitTrans()
            Return True
        Catch Erro As Exception
            Try
                ' A failed commit is followed by a rollback so the pending work is discarded.
                CnBanco.RollbackTrans()
            Catch
            End Try
            Trata_Erros(Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Called before each MFD file import: asks the server to drop its cached query plans, so the
    ''' long run of inserts that follows does not keep stale plans in memory. A server that does not
    ''' know the command (the PostgreSQL stand-in) keeps its cache, and the import goes on.
    ''' </summary>
    Public Sub Libera_Memoria_SqlServer()
        Try
            CnBanco.Execute("DBCC FREEPROCCACHE")
        Catch
        End Try
    End Sub

End Module
