' Holds one material line of a quote and saves it as a new row. Callers fill the properties, call
' Gravar, then check FALHA_VALIDACAO and FALHA, because Gravar reports problems through these
' properties instead of throwing. Gravar first checks the required fields. Only when they pass
' does it open an ADODB recordset on the shared ConexaoBd.CnBanco connection, add a row with the
' property values, update it and copy the row's CD_ID back into the object. Option Strict Off lets
' that Object field value go into an Integer property without an explicit conversion.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports ADODB
Imports Microsoft.VisualBasic.Strings

Public Class Orcamentos_Itens

    ' #################################
    ' ##### CARACTERISTICAS DO ORÇAMENTO
    ' #################################
    Private _CD_ORCAMENTO_COPIA As Integer = 0
    Private _CD_ORCAMENTO As Integer
    Private _CD_MATERIAL As Integer
    Private _CD_ITEM As Integer
    Private _CD_CME As Integer
    Private _DS_CME As String
    Private _CD_ID As Integer
    Private _CD_USUARIO As Integer
    Private _CD_USUARIOAT As Integer
    Private _CD_VENDEDOR As Integer
    Private _CD_LOTE As Integer
    Private _CD_ALMOXARIFADO As Integer
    Private _AL_ICMS As Decimal
    Private _PR_REDUCAO As Decimal
    Private _AL_IPI As Decimal
    Private _Al_ICMS_SUBST As Decimal
    Private _AL_MARGEM_SUBST As Decimal
    Private _PR_REDUCAO_ST As Decimal
    Private _DS_MATERIAL As String
    Private _DS_UNIDADE As String
    Private _DT_CADASTRO As Date
    Private _DT_ATUALIZACAO As Date

    Private _VL_UNITARIO As Decimal
    Private _NR_QUANTIDADE As Decimal
    Private _VL_TOTAL As Decimal

    ' ############
    ' ##### FALHA
    ' ############
    Private _FALHA_VALIDACAO As Exception
    Private _FALHA As Exception

    Public Formulario As Form

    ''' <summary>
    ''' Leaves every field at its type default: 0 for numbers, Nothing for strings and Date.MinValue
    ''' for dates. Gravar's checks therefore fail until CD_ITEM, CD_MATERIAL, VL_UNITARIO and
    ''' NR_QUANTIDADE are set.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only stores the three codes; unlike Orcamentos_Servicos, nothing is read from the copied
    ''' quote here.
    ''' </summary>
    Public Sub New(cdOrcamentoCopia As Integer, cdOrcamentoAtual As Integer, cdItem As Integer)

        CD_ORCAMENTO_COPIA = cdOrcamentoCopia
        CD_ORCAMENTO = cdOrcamentoAtual
        CD_ITEM = cdItem

    End Sub

#Region "CARACTERISTICAS DO ORÇAMENTO"

    Public Property CD_ORCAMENTO_COPIA As Integer
        Get
            Return _CD_ORCAMENTO_COPIA
        End Get
        Set(value As Integer)
            _CD_ORCAMENTO_COPIA = value
        End Set
    End Property

    ''' <summary>
    ''' Written to the row as given; Gravar does not check it, so 0 is accepted.
    ''' </summary>
    Public Property CD_ORCAMENTO As Integer
        Get
            Return _CD_ORCAMENTO
        End Get
        Set(value As Integer)
            _CD_ORCAMENTO = value
        End Set
    End Property

    Public Property CD_MATERIAL As Integer
        Get
            Return _CD_MATERIAL
        End Get
        Set(value As Integer)
            _CD_MATERIAL = value
        End Set
    End Property

    ''' <summary>
    ''' Gravar requires a value above 0 and writes it as given; it does not check whether the item
    ''' number already exists for the quote.
    ''' </summary>
    Public Property CD_ITEM As Integer
        Get
            Return _CD_ITEM
        End Get
        Set(value As Integer)
            _CD_ITEM = value
        End Set
    End Property

    ''' <summary>
    ''' Output only: Gravar sets it from the saved row's CD_ID field after Update, and it is never
    ''' written to the row.
    ''' </summary>
    Public Property CD_ID As Integer
        Get
            Return _CD_ID
        End Get
        Set(value As Integer)
            _CD_ID = value
        End Set
    End Property

    Public Property CD_USUARIO As Integer
        Get
            Return _CD_USUARIO
        End Get
        Set(value As Integer)
            _CD_USUARIO = value
        End Set
    End Property

    Public Property CD_USUARIOAT As Integer
        Get
            Return _CD_USUARIOAT
        End Get
        Set(value As Integer)
            _CD_USUARIOAT = value
        End Set
    End Property

    Public Property CD_VENDEDOR As Integer
        Get
            Return _CD_VENDEDOR
        End Get
        Set(value As Integer)
            _CD_VENDEDOR = value
        End Set
    End Property

    ''' <summary>
    ''' A value of 0 or less is saved as NULL instead of a number; CD_ALMOXARIFADO and CD_CME follow
    ''' the same rule.
    ''' </summary>
    Public Property CD_LOTE As Integer
        Get
            Return _CD_LOTE
        End Get
        Set(value As Integer)
            _CD_LOTE = value
        End Set
    End Property

    Public Property CD_ALMOXARIFADO As Integer
        Get
            Return _CD_ALMOXARIFADO
        End Get
        Set(value As Integer)
            _CD_ALMOXARIFADO = value
        End Set
    End Property

    Public Property CD_CME As Integer
        Get
            Return _CD_CME
        End Get
        Set(value As Integer)
            _CD_CME = value
        End Set
    End Property

    ''' <summary>
    ''' Saved as NULL when Nothing, empty or only spaces; Strings.Trim returns an empty string for
    ''' Nothing, so no separate null check is needed.
    ''' </summary>
    Public Property DS_CME As String
        Get
            Return _DS_CME
        End Get
        Set(value As String)
            _DS_CME = value
        End Set
    End Property


    Public Property DS_MATERIAL As String
        Get
            Return _DS_MATERIAL
        End Get
        Set(value As String)
            _DS_MATERIAL = value
        End Set
    End Property

    Public Property DS_UNIDADE As String
        Get
            Return _DS_UNIDADE
        End Get
        Set(value As String)
            _DS_UNIDADE = value
        End Set
    End Property

    Public Property DT_CADASTRO As Date
        Get
            Return _DT_CADASTRO
        End Get
        Set(value As Date)
            _DT_CADASTRO = value
        End Set
    End Property

    Public Property DT_ATUALIZACAO As Date
        Get
            Return _DT_ATUALIZACAO
        End Get
        Set(value As Date)
            _DT_ATUALIZACAO = value
        End Set
    End Property

    Public Property VL_UNITARIO As Decimal
        Get
            Return _VL_UNITARIO
        End Get
        Set(value As Decimal)
            _VL_UNITARIO = value
        End Set
    End Property

    Public Property NR_QUANTIDADE As Decimal
        Get
            Return _NR_QUANTIDADE
        End Get
        Set(value As Decimal)
            _NR_QUANTIDADE = value
        End Set
    End Property

    ''' <summary>
    ''' Saved exactly as set; Gravar neither computes it nor compares it with VL_UNITARIO ×
    ''' NR_QUANTIDADE, so for 2.50 × 4 the caller must set 10.00 itself.
    ''' </summary>
    Public Property VL_TOTAL As Decimal
        Get
            Return _VL_TOTAL
        End Get
        Set(value As Decimal)
            _VL_TOTAL = value
        End Set

    End Property
    Public Property AL_ICMS As Decimal
        Get
            Return _AL_ICMS
        End Get
        Set(value As Decimal)
            _AL_ICMS = value
        End Set

    End Property
    Public Property PR_REDUCAO As Decimal
        Get
            Return _PR_REDUCAO
        End Get
        Set(value As Decimal)
            _PR_REDUCAO = value
        End Set

    End Property
    Public Property AL_IPI As Decimal
        Get
            Return _AL_IPI
        End Get
        Set(value As Decimal)
            _AL_IPI = value
        End Set

    End Property
    Public Property Al_ICMS_SUBST As Decimal
        Get
            Return _Al_ICMS_SUBST
        End Get
        Set(value As Decimal)
            _Al_ICMS_SUBST = value
        End Set

    End Property
    Public Property AL_MARGEM_SUBST As Decimal
        Get
            Return _AL_MARGEM_SUBST
        End Get
        Set(value As Decimal)
            _AL_MARGEM_SUBST = value
        End Set

    End Property
    Public Property PR_REDUCAO_ST As Decimal
        Get
            Return _PR_REDUCAO_ST
        End Get
        Set(value As Decimal)
            _PR_REDUCAO_ST = value
        End Set

    End Property

#End Region

#Region "SALDO E FALHA"

    ''' <summary>
    ''' Holds the exception from Gravar's field checks, or Nothing when they passed; a value here
    ''' means that call wrote no row.
    ''' </summary>
    Public Property FALHA_VALIDACAO As Exception
        Get
            Return _FALHA_VALIDACAO
        End Get
        Set(value As Exception)
            _FALHA_VALIDACAO = value
        End Set
    End Property

    ''' <summary>
    ''' Holds any exception raised while opening, filling or updating the recordset, such as an
    ''' unknown field name or a rejected Update.
    ''' </summary>
    Public Property FALHA As Exception
        Get
            Return _FALHA
        End Get
        Set(value As Exception)
            _FALHA = value
        End Set
    End Property

#End Region

#Region "GRAVAÇÃO DE DADOS"

    ''' <summary>
    ''' FALHA_VALIDACAO is cleared at the start of each call. FALHA is not cleared here, so a
    ''' value left from an earlier call stays.
    ''' </summary>
    Public Sub Gravar()

        ' Cleared before the checks so a failure from an earlier call does not block this one; the
        ' save step below runs only while this stays Nothing.
        FALHA_VALIDACAO = Nothing

        ' The checks run in order and the first failure ends them, so with CD_ITEM = 0 and
        ' CD_MATERIAL = 0 only the item message is stored.
        Try
            ' ########################################
            ' ##### INFORMAÇÕES BÁSICAS DO ORÇAMENTO
            ' ########################################
            If CD_ITEM <= 0 Then
                ' Thrown only to reach the Catch below, which keeps the exception instead of
                ' letting it leave Gravar.
                Throw New Excessao("Código Item deve ser Informado!")
            End If

            If CD_MATERIAL <= 0 Then
                Throw New Excessao("Produto deve ser Informado!")
            End If

            ' Zero counts as missing, so a line priced 0.00 is rejected, as is a negative price.
            If VL_UNITARIO <= 0 Then
                Throw New Excessao("Valor Unitário deve ser Informado!")
            End If

            ' Fractional quantities such as 0.5 pass, since the check only asks for a value above
            ' zero.
            If NR_QUANTIDADE <= 0 Then
                Throw New Excessao("Quantidade deve ser Informado!")
            End If

        Catch ex As Exception
            FALHA_VALIDACAO = ex
        End Try

        ' ###############################################################
        ' ##### INICIA A PROCESSA GRAVAÇÃO, CASO NÃO TENHA ERRO NO TOTAL
        ' ###############################################################
        If FALHA_VALIDACAO Is Nothing Then

            ' Created outside the Try so the Finally block can still reach it to close it.
            Dim Protocolo As New ADODB.Recordset
            Try
                Dim ComandoSQL As String = ""

                With Protocolo
                    ' Uses the shared connection in ConexaoBd.CnBanco; Finally closes only the
                    ' recordset and leaves the connection as it is.
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' The filter CD_ORCAMENTO = 0 opens the table's columns for AddNew without
                    ' loading real quote lines. Any rows that do have that code are loaded but not
                    ' changed.
                    ComandoSQL = "SELECT * FROM DBO.TBL_ORCAMENTOS_ITENS WHERE (CD_ORCAMENTO = 0)"

                    ' ############################################
                    ' ##### ABERTURA DE CONEXÃO COM CHAVES PRIMÁRIAS
                    ' ############################################
                    .Open(Source:=ComandoSQL,
                          CursorType:=CursorTypeEnum.adOpenDynamic,
                          LockType:=LockTypeEnum.adLockPessimistic)
                    ComandoSQL = String.Empty

                    ' Starts a blank row in the recordset; the assignments below fill it, and
                    ' nothing is sent to the table until Update.
                    .AddNew()

                    ' Field names must match the table's columns; a missing name raises an error
                    ' that ends in FALHA, and the row is never sent.
                    .Fields("CD_ITEM").Value = CD_ITEM

                    .Fields("CD_ORCAMENTO").Value = CD_ORCAMENTO
                    .Fields("CD_USUARIO").Value = CD_USUARIO
                    .Fields("CD_USUARIOAT").Value = CD_USUARIOAT
                    .Fields("CD_VENDEDOR").Value = CD_VENDEDOR
                    .Fields("CD_MATERIAL").Value = CD_MATERIAL
                    .Fields("DS_MATERIAL").Value = DS_MATERIAL
                    .Fields("DS_UNIDADE").Value = DS_UNIDADE
                    .Fields("VL_UNITARIO").Value = VL_UNITARIO
                    .Fields("NR_QUANTIDADE").Value = NR_QUANTIDADE
                    .Fields("VL_TOTAL").Value = VL_TOTAL
                    .Fields("AL_ICMS").Value = AL_ICMS
                    .Fields("PR_REDUCAO").Value = PR_REDUCAO
                    .Fields("AL_IPI").Value = AL_IPI
                    .Fields("Al_ICMS_SUBST").Value = Al_ICMS_SUBST
                    .Fields("AL_MARGEM_SUBST").Value = AL_MARGEM_SUBST
                    .Fields("PR_REDUCAO_ST").Value = PR_REDUCAO_ST

                    ' Here 0 or a negative code means none, so the column gets NULL rather than 0.
                    If CD_LOTE > 0 Then
                        .Fields("CD_LOTE").Value = CD_LOTE
                    Else
                        .Fields("CD_LOTE").Value = System.DBNull.Value
                    End If
                    If CD_ALMOXARIFADO > 0 Then
                        .Fields("CD_ALMOXARIFADO").Value = CD_ALMOXARIFADO
                    Else
                        .Fields("CD_ALMOXARIFADO").Value = System.DBNull.Value
                    End If
                    If CD_CME > 0 Then
                        .Fields("CD_CME").Value = CD_CME
                    Else
                        .Fields("CD_CME").Value = System.DBNull.Value
                    End If
                    If Trim(DS_CME) <> "" Then
                        .Fields("DS_CME").Value = DS_CME
                    Else
                        .Fields("DS_CME").Value = System.DBNull.Value
                    End If
                    ' Taken from the caller as is; with no value set it holds Date.MinValue.
                    .Fields("DT_ATUALIZACAO").Value = DT_ATUALIZACAO

                    ' Sends the new row to the database; a rejection here, such as a constraint
                    ' error, is caught below as FALHA.
                    .Update()

                    ' Read after Update so the value is the one the saved row holds; a DBNull
                    ' there cannot convert to Integer and lands in FALHA.
                    CD_ID = .Fields("CD_ID").Value
                End With

            Catch ex As Exception
                ' Stored rather than thrown, so the caller sees database errors only by checking
                ' FALHA after Gravar.
                FALHA = ex
            Finally
                ' ADO's Close raises an error on a recordset that is already closed, as it is when
                ' Open failed. An error raised in Finally would leave Gravar uncaught.
                If Protocolo.State <> ObjectStateEnum.adStateClosed Then
                    Protocolo.Close()
                End If
            End Try
        End If

    End Sub

#End Region

End Class
