' Loads third-party stock inventory launches for a user up to a cut-off date. It builds one
' InventarioEstoqueTerceiro header per row of SEL_MATERIAIS_APURACAO_ESTOQUE_TERCEIROS, and each
' header gets its Itens from InventarioEstoqueTerceiroItem.ObterItensDoLancamentos. Queries run on
' the shared CnBanco connection through client-side ADO recordsets. Errors are reported through
' Trata_Erros instead of being thrown.
Imports ADODB
Public Class InventarioEstoqueTerceiro

    ''' <summary>
    ''' -1 is the unset default. ObterApuracaoEstoqueTerceiros fills the four codes but leaves
    ''' Cd_Usuario_Gera_Sped at -1 and Ds_Obs empty.
    ''' </summary>
    Property Cd_Lancamento As Int32 = -1
    Property Cd_Empresa As Int32 = -1
    Property Cd_Filial As Int32 = -1
    Property Cd_Entidade As Int32 = -1
    Property Ds_Entidade As String = ""
    Property Dt_Lancamento As Date
    Property Ds_Obs As String = ""
    Property Itens As IList(Of InventarioEstoqueTerceiroItem) = New List(Of InventarioEstoqueTerceiroItem)
    Property Cd_Usuario_Gera_Sped As Int32 = -1


    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function

    ''' <summary>
    ''' Adds a copy of the item, not the passed instance, and the copy's launch, date and indicator
    ''' fields stay at their defaults. The setters run in initializer order. If both source
    ''' quantities are above zero, setting Entrada zeroes Saida. The copied Vl_Total then replaces
    ''' the total recomputed when Vl_Unitario was set.
    ''' </summary>
    Public Sub NovoItem(ByVal Item As InventarioEstoqueTerceiroItem)
        Me.Itens.Add(New InventarioEstoqueTerceiroItem() With {
                .Cd_Id = Item.Cd_Id,
                .Cd_Item = Item.Cd_Item,
                .Cd_Material = Item.Cd_Material,
                .Nr_Quantidade_Saida = Item.Nr_Quantidade_Saida,
                .Nr_Quantidade_Entrada = Item.Nr_Quantidade_Entrada,
                .Vl_Unitario = Item.Vl_Unitario,
                .Vl_Total = Item.Vl_Total
                })
    End Sub

    ''' <summary>
    ''' Returns the distinct launch codes matched by CD_USUARIO_GERA_SPED and the date bound. On
    ''' error it reports through Trata_Erros and returns the codes read so far instead of Nothing.
    ''' </summary>
    Private Function ObterLancamentosApuracaoEstoqueTerceiros(ByVal Cd_Usuario As Integer, ByVal DtPeriodoInventario As Date) As List(Of Int32)
        'Captura os lancamentos de apuração cujo CD_USUARIO seja o parametro pela função
        Dim LancamentosRetorno As IList(Of Int32) = New List(Of Int32)

        Dim rsSelect As New Recordset
        Dim SQL As String = ""

        Try
            With rsSelect
                If .State = 1 Then
                    .Close()
                End If

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The date literal has no time part, so DT_LANCAMENTO is compared, inclusively,
                ' against midnight of DtPeriodoInventario.
                SQL = "SELECT DISTINCT(CD_LANCAMENTO) FROM SEL_TMP_INVENTARIO_APURACAO_ESTOQUE_TERCEIROS WHERE " &
                    "(CD_USUARIO_GERA_SPED = " & Cd_Usuario & ") AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(DtPeriodoInventario, "yyyy-MM-dd") & "', 102))"

                ' 2 and 1 are the ADO dynamic-cursor and read-only lock values. The client-side
                ' cursor fetches all rows, so RecordCount is known before the loop.
                .Open(SQL, , 2, 1)

                If .RecordCount > 0 Then
                    Do While Not .EOF
                        LancamentosRetorno.Add(rsSelect.Fields("CD_LANCAMENTO").Value)
                        .MoveNext()
                    Loop
                End If
            End With
            Return LancamentosRetorno
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "Classe de Manutenção de Contratos")
            Return LancamentosRetorno
        Finally
            SQL = String.Empty
            If rsSelect.State = 1 Then
                rsSelect.Close()
            End If
            rsSelect = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the same date bound, but the launch subquery filters on CD_USUARIO. It returns Nothing
    ''' on any error, unlike the code and item readers, so callers must test for Nothing before
    ''' using the list.
    ''' </summary>
    Public Function ObterApuracaoEstoqueTerceiros(ByVal Cd_Usuario As Integer, ByVal DtPeriodoInventario As Date) As List(Of InventarioEstoqueTerceiro)
        Dim ListaRetorno As IList(Of InventarioEstoqueTerceiro) = New List(Of InventarioEstoqueTerceiro)
        Dim ApuracaoEstoqueServicos As New InventarioEstoqueTerceiro
        Dim ApuracaoEstoqueServicosItem As New InventarioEstoqueTerceiroItem
        Dim rsSelect As New Recordset
        Dim SQL As String = ""

        Try
            With rsSelect
                If .State = 1 Then
                    .Close()
                End If

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                SQL = "SELECT * FROM SEL_MATERIAIS_APURACAO_ESTOQUE_TERCEIROS " &
                    "WHERE (CD_LANCAMENTO IN " &
                    "(SELECT DISTINCT(CD_LANCAMENTO) FROM SEL_TMP_INVENTARIO_APURACAO_ESTOQUE_TERCEIROS WHERE (CD_USUARIO = " & Cd_Usuario & ") " &
                    "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(DtPeriodoInventario, "yyyy-MM-dd") & "', 102))))"

                .Open(SQL, , 2, 1)

                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' Each row runs its own items query, so N rows cost N+1 queries. A failure
                        ' inside the item query is handled there and yields a partial item list. A
                        ' NULL header column fails its conversion and sends this whole call to the
                        ' Catch.
                        ApuracaoEstoqueServicos = New InventarioEstoqueTerceiro With {
                            .Cd_Entidade = rsSelect.Fields("CD_ENTIDADE").Value,
                            .Ds_Entidade = rsSelect.Fields("DS_ENTIDADE").Value,
                            .Cd_Empresa = rsSelect.Fields("CD_EMPRESA").Value,
                            .Cd_Filial = rsSelect.Fields("CD_FILIAL").Value,
                            .Cd_Lancamento = rsSelect.Fields("CD_LANCAMENTO").Value,
                            .Dt_Lancamento = rsSelect.Fields("DT_LANCAMENTO").Value,
                            .Itens = New InventarioEstoqueTerceiroItem().ObterItensDoLancamentos(rsSelect.Fields("CD_LANCAMENTO").Value)
                        }
                        ListaRetorno.Add(ApuracaoEstoqueServicos)
                        .MoveNext()
                    Loop
                End If
            End With
            Return ListaRetorno
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "Classe de Manutenção de Contratos")
            Return Nothing
        Finally
            SQL = String.Empty
            If rsSelect.State = 1 Then
                rsSelect.Close()
            End If
            rsSelect = Nothing
        End Try
    End Function

End Class
