''' <summary>
''' Carries the link between a note item and the record it was imported from, together with key,
''' document number, CNPJ, model, series, state and issue date, each in a private field behind a
''' plain get/set property. Ds_Origem is not stored: it is computed from Cod_Origem on each read, so
''' 1 gives "NOTAS FATURAMENTO", 4 gives "ORDEM DE COMPRA", and values outside 1–6 give "". The
''' three constructors fill progressively more fields, and the pDs_Origem argument they take is not
''' kept. Is_Devolucao and Is_Servico can be set only through their properties.
''' </summary>
Public Class Documentos_Importados
    Private _Cod_Nota As Integer
    Private _NrChave_NFe As String
    Private _NrDocumento As String
    Private _Cod_Item As Integer
    Private _Cod_Lancamento_Origem As Integer
    Private _Cod_Item_Origem As Integer
    Private _Cod_Origem As Integer
    Private _Ds_Uf As String
    Private _Dt_Emissao As String
    Private _NR_CNPJ As String
    Private _mod As String
    Private _nr_Serie As String
    Private _Is_Devolucao As Integer
    Private _Is_Servico As Integer

    Public Property Cod_Nota() As Integer
        Get
            Return Me._Cod_Nota
        End Get
        Set(value As Integer)
            Me._Cod_Nota = value
        End Set
    End Property

    Public Property nrChave_NFe() As String
        Get
            Return Me._NrChave_NFe
        End Get
        Set(value As String)
            Me._NrChave_NFe = value
        End Set
    End Property

    Public Property nrDocumento() As String
        Get
            Return Me._NrDocumento
        End Get
        Set(value As String)
            Me._NrDocumento = value
        End Set
    End Property

    Public Property Cod_Item() As Integer
        Get
            Return Me._Cod_Item
        End Get
        Set(value As Integer)
            Me._Cod_Item = value
        End Set
    End Property

    Public Property Cod_Lancamento_Origem() As Integer
        Get
            Return Me._Cod_Lancamento_Origem
        End Get
        Set(value As Integer)
            Me._Cod_Lancamento_Origem = value
        End Set
    End Property

    Public Property Cod_Item_Origem() As Integer
        Get
            Return Me._Cod_Item_Origem
        End Get
        Set(value As Integer)
            Me._Cod_Item_Origem = value
        End Set
    End Property

    Public Property Cod_Origem() As Integer
        Get
            Return Me._Cod_Origem
        End Get
        Set(value As Integer)
            Me._Cod_Origem = value
        End Set
    End Property

    Public Property Ds_UF() As String
        Get
            Return Me._Ds_Uf
        End Get
        Set(value As String)
            Me._Ds_Uf = value
        End Set
    End Property

    Public Property Dt_Emissao() As String
        Get
            Return Me._Dt_Emissao
        End Get
        Set(value As String)
            Me._Dt_Emissao = value
        End Set
    End Property

    Public Property NR_CNPJ() As String
        Get
            Return Me._NR_CNPJ
        End Get
        Set(value As String)
            Me._NR_CNPJ = value
        End Set
    End Property

    Public Property modalidade() As String
        Get
            Return Me._mod
        End Get
        Set(value As String)
            Me._mod = value
        End Set
    End Property

    Public Property Nr_Serie() As String
        Get
            Return Me._nr_Serie
        End Get
        Set(value As String)
            Me._nr_Serie = value
        End Set
    End Property

    Public ReadOnly Property Ds_Origem() As String
        Get
            Select Case Cod_Origem
                Case 1
                    Return "NOTAS FATURAMENTO"
                Case 2
                    Return "PEDIDOS"
                Case 3
                    Return "OUTRAS NOTAS"
                Case 4
                    Return "ORDEM DE COMPRA"
                Case 5
                    Return "NOTAS DE COMPRA"
                Case 6
                    Return "ORCAMENTOS"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public Property Is_Devolucao() As Integer
        Get
            Return Me._Is_Devolucao
        End Get
        Set(value As Integer)
            Me._Is_Devolucao = value
        End Set
    End Property

    Public Property Is_Servico() As Integer
        Get
            Return Me._Is_Servico
        End Get
        Set(value As Integer)
            Me._Is_Servico = value
        End Set
    End Property

    Public Sub New()


    End Sub

    Public Sub New(ByVal pCod_Nota As Integer, ByVal pCod_Item As Integer, ByVal pCod_Lancamento_Origem As Integer, ByVal pCod_Item_Origem As Integer, ByVal pCod_Origem As Integer, ByVal pDs_Origem As String)
        _Cod_Nota = pCod_Nota
        _Cod_Item = pCod_Item
        _Cod_Lancamento_Origem = pCod_Lancamento_Origem
        _Cod_Item_Origem = pCod_Item_Origem
        _Cod_Origem = pCod_Origem
    End Sub

    Public Sub New(ByVal pCod_Nota As Integer, ByVal pCod_Item As Integer, ByVal pCod_Lancamento_Origem As Integer, ByVal pCod_Item_Origem As Integer, ByVal pCod_Origem As Integer, ByVal pDs_Origem As String, ByVal pNr_ChaveNFe As String, ByVal pNrDocumento As String)
        _Cod_Nota = pCod_Nota
        _Cod_Item = pCod_Item
        _Cod_Lancamento_Origem = pCod_Lancamento_Origem
        _Cod_Item_Origem = pCod_Item_Origem
        _Cod_Origem = pCod_Origem
        _NrChave_NFe = pNr_ChaveNFe
        _NrDocumento = pNrDocumento
    End Sub

    Public Sub New(ByVal pCod_Nota As Integer, ByVal pCod_Item As Integer, ByVal pCod_Lancamento_Origem As Integer, ByVal pCod_Item_Origem As Integer, ByVal pCod_Origem As Integer, ByVal pDs_Origem As String, ByVal pNr_ChaveNFe As String, ByVal pNrDocumento As String, ByVal pNR_CNPJ As String, ByVal pMod As String, ByVal pnr_Serie As String, ByVal pDs_Uf As String, ByVal pDt_Emissao As String)
        _Cod_Nota = pCod_Nota
        _Cod_Item = pCod_Item
        _Cod_Lancamento_Origem = pCod_Lancamento_Origem
        _Cod_Item_Origem = pCod_Item_Origem
        _Cod_Origem = pCod_Origem
        _NrChave_NFe = pNr_ChaveNFe
        _NrDocumento = pNrDocumento
        _NR_CNPJ = pNR_CNPJ
        _mod = pMod
        _nr_Serie = pnr_Serie
        _Ds_Uf = pDs_Uf
        _Dt_Emissao = pDt_Emissao
    End Sub
End Class
