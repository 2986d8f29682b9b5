' Holds one item line of a third-party stock launch and keeps its total in step with its
' quantities. The setters allow at most one of Nr_Quantidade_Saida and Nr_Quantidade_Entrada to be
' above zero. Changing either quantity or the unit price recomputes Vl_Total through the
' On...Changed handlers and CalcularValorTotal. ObterItensDoLancamentos loads the lines of one
' launch through CnBanco.
Imports System.ComponentModel
Imports ADODB

Public Class InventarioEstoqueTerceiroItem
    Implements INotifyPropertyChanged

    Private _Nr_Quantidade_Saida As Decimal
    Private _Vl_Total_Saida As Decimal
    Private _Nr_Quantidade_Entrada As Decimal
    Private _Vl_Total_Entrada As Decimal
    Private _Vl_Unitario As Decimal
    Private _Vl_Total As Decimal

    Property Cd_Lancamento As Int32 = -1
    Property Cd_Id As Int32 = -1
    Property Cd_Item As Int32 = -1
    Property Cd_Material As Int32 = -1

    Property Nr_Quantidade_Saida As Decimal
        Get
            Return _Nr_Quantidade_Saida
        End Get
        Set(value As Decimal)
            ' Only a real change recomputes, which also stops the two quantity setters from
            ' calling each other forever. Example with Entrada 4 and unit 3, then Saida set to 2:
            ' Entrada goes to 0 and the total to 0, then the total becomes 6. A negative value
            ' leaves the other quantity untouched.
            If _Nr_Quantidade_Saida <> value Then
                _Nr_Quantidade_Saida = value
                If value > 0 Then
                    Nr_Quantidade_Entrada = 0
                End If
                OnQtdSaidaChanged()
            End If
        End Set
    End Property

    Property Nr_Quantidade_Entrada As Decimal
        Get
            Return _Nr_Quantidade_Entrada
        End Get
        Set(value As Decimal)
            ' Mirrors Nr_Quantidade_Saida. A positive value zeroes Saida first, and the final
            ' total is then taken from Entrada.
            If _Nr_Quantidade_Entrada <> value Then
                _Nr_Quantidade_Entrada = value
                If value > 0 Then
                    Nr_Quantidade_Saida = 0
                End If
                OnQtdEntradaChanged()
            End If
        End Set
    End Property

    Property Vl_Unitario As Decimal
        Get
            Return _Vl_Unitario
        End Get
        Set(value As Decimal)
            If _Vl_Unitario <> value Then
                _Vl_Unitario = value
                OnValorUnitarioChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set directly, with no event and no check, so a loaded or copied total replaces whatever the
    ''' quantity and price setters computed.
    ''' </summary>
    Property Vl_Total As Decimal
        Get
            Return _Vl_Total
        End Get
        Set(value As Decimal)
            _Vl_Total = value
        End Set
    End Property

    Property Dt_Lancamento As Date
    Property Nr_Indicador_Propriedade As Int32 = -1
    Property Ds_Indicador_Propriedade As String = ""

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' A null property name in PropertyChangedEventArgs tells listeners that every property may
    ''' have changed. The total is recomputed from Saida if it is above zero, otherwise from
    ''' Entrada. When both are zero or below, Vl_Total keeps its previous value.
    ''' </summary>
    Private Sub OnValorUnitarioChanged(Optional ByVal propertyName As String = Nothing, Optional ByVal Objeto As Object = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        If Nr_Quantidade_Saida > 0 Then
            OnQtdSaidaChanged()
        ElseIf Nr_Quantidade_Entrada > 0 Then
            OnQtdEntradaChanged()
        End If
    End Sub

    Private Sub OnQtdSaidaChanged(Optional ByVal propertyName As String = Nothing, Optional ByVal Objeto As Object = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        Call CalcularValorTotal(Nr_Quantidade_Saida, Vl_Unitario)
    End Sub
    Private Sub OnQtdEntradaChanged(Optional ByVal propertyName As String = Nothing, Optional ByVal Objeto As Object = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        Call CalcularValorTotal(Nr_Quantidade_Entrada, Vl_Unitario)
    End Sub
    ''' <summary>
    ''' Vl_Total becomes quantity times unit price, for example 2.5 times 4 gives 10. A Decimal
    ''' overflow is reported through Trata_Erros and leaves Vl_Total unchanged.
    ''' </summary>
    Private Sub CalcularValorTotal(ByVal Qtd_Item As Decimal, ByVal Vl_Unit As Decimal)
        Try
            Me.Vl_Total = Qtd_Item * Vl_Unit
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Reads every item row of one launch. On error it reports through Trata_Erros and returns the
    ''' items read so far instead of Nothing.
    ''' </summary>
    Public Function ObterItensDoLancamentos(ByVal Codigo_Lancamento As Int32) As List(Of InventarioEstoqueTerceiroItem)
        Dim ListaRetorno As IList(Of InventarioEstoqueTerceiroItem) = New List(Of InventarioEstoqueTerceiroItem)
        Dim rsSelect As New Recordset
        Dim SQL As String = ""

        Try
            With rsSelect
                If .State = 1 Then
                    .Close()
                End If

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                SQL = "SELECT * FROM SEL_MATERIAIS_APURACAO_ESTOQUE_TERCEIROS_ITENS WHERE (CD_LANCAMENTO = " & Codigo_Lancamento & ")"

                .Open(SQL, , 2, 1)

                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' The initializer runs the setters in this order, so a row with both
                        ' quantities above zero ends with Saida at 0. The VL_TOTAL column then
                        ' overwrites the total computed when VL_UNITARIO was set. A NULL column
                        ' fails its conversion and ends the loop in the Catch.
                        ListaRetorno.Add(New InventarioEstoqueTerceiroItem With {
                                         .Cd_Lancamento = rsSelect.Fields("CD_LANCAMENTO").Value,
                                         .Cd_Id = rsSelect.Fields("CD_ID").Value,
                                         .Cd_Item = rsSelect.Fields("CD_ITEM").Value,
                                         .Cd_Material = rsSelect.Fields("CD_MATERIAL").Value,
                                         .Nr_Quantidade_Saida = rsSelect.Fields("NR_QUANTIDADE_SAIDA").Value,
                                         .Nr_Quantidade_Entrada = rsSelect.Fields("NR_QUANTIDADE_ENTRADA").Value,
                                         .Vl_Unitario = rsSelect.Fields("VL_UNITARIO").Value,
                                         .Vl_Total = rsSelect.Fields("VL_TOTAL").Value,
                                         .Dt_Lancamento = rsSelect.Fields("DT_LANCAMENTO").Value,
                                         .Nr_Indicador_Propriedade = rsSelect.Fields("NR_INDICADOR_PROPRIEDADE").Value,
                                         .Ds_Indicador_Propriedade = rsSelect.Fields("DS_INDICADOR_PROPRIEDADE").Value
                    })
                        .MoveNext()
                    Loop
                End If
            End With
            Return ListaRetorno
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "Classe de Manutenção de Contratos")
            Return ListaRetorno
        Finally
            SQL = String.Empty
            If rsSelect.State = 1 Then
                rsSelect.Close()
            End If
            rsSelect = Nothing
        End Try
    End Function


End Class
