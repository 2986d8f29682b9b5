' Holds one service line of a quote and saves it as a new row in TBL_ORCAMENTOS_SERVICOS. The
' three-code constructor can pull the discount value and percentage from the same item of another
' quote. Gravar then checks the required fields, and only if they pass does it add a row through
' an ADODB recordset on ConexaoBd.CnBanco and copy the saved row's CD_ID back. Errors are reported
' through FALHA_VALIDACAO and FALHA instead of being thrown, so callers check both after Gravar.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports ADODB
Imports Microsoft.VisualBasic.Strings

Public Class Orcamentos_Servicos

    ' #################################
    ' ##### CARACTERISTICAS DO ORÇAMENTO
    ' #################################
    Private _CD_ORCAMENTO_COPIA As Integer = 0
    Private _CD_ORCAMENTO As Integer
    Private _CD_SERVICO As Integer
    Private _CD_ITEM As Integer
    Private _CD_ID As Integer
    Private _CD_USUARIO As Integer
    Private _CD_USUARIOAT As Integer
    Private _CD_VENDEDOR As Integer
    Private _CD_CME As Integer
    Private _DS_CME As String

    Private _DS_SERVICO As String
    Private _DS_UNIDADE As String
    Private _DT_CADASTRO As Date
    Private _DT_ATUALIZACAO As Date

    ' *****************
    ' ***** VALORES ITENS 
    ' *****************
    Private _VL_UNITARIO As Decimal
    Private _NR_QUANTIDADE As Decimal
    Private _VL_TOTAL As Decimal
    Private _AL_ISS As Decimal
    Private _AL_INSS As Decimal
    Private _AL_IRRF As Decimal
    Private _AL_CSLL As Decimal
    ''' <summary>
    ''' Both discounts start at 0, so a line built without a source quote, or never given a
    ''' discount, is saved with zero discount value and percentage.
    ''' </summary>
    Private _VL_DESCONTO As Decimal = 0
    Private _PR_DESCONTO As Decimal = 0
    ' ############
    ' ##### FALHA
    ' ############
    Private _FALHA_VALIDACAO As Exception
    Private _FALHA As Exception

    Public Formulario As Form

    ''' <summary>
    ''' Leaves every field at its type default, including zero discounts; no lookup runs.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Passing 0 as cdOrcamentoCopia skips the discount lookup; any other value runs it.
    ''' </summary>
    Public Sub New(cdOrcamentoCopia As Integer, cdOrcamentoAtual As Integer, cdItem As Integer)

        ' These assignments must come first, since the lookup below builds its filter from the
        ' CD_ORCAMENTO_COPIA and CD_ITEM properties.
        CD_ORCAMENTO_COPIA = cdOrcamentoCopia
        CD_ORCAMENTO = cdOrcamentoAtual
        CD_ITEM = cdItem

        ' When a source quote is given, its discount value and percentage are copied onto this
        ' line. The filter uses the copied quote's code and CD_ITEM. CDbl passes each value
        ' through Double before it is stored as Decimal.
        If CD_ORCAMENTO_COPIA <> 0 Then
            ' For copy 15 and item 3 the filter reads CD_ORCAMENTO = 15 AND CD_ITEM = 3. The first
            ' argument is the running method's name, .ctor for a constructor, and the second is
            ' the class name.
            VL_DESCONTO = CDbl(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, GetType(Orcamentos_Servicos).Name, "VL_DESCONTO", "SEL_ORCAMENTOS_SERVICOS", "CD_ORCAMENTO = " & CD_ORCAMENTO_COPIA & " AND CD_ITEM = " & CD_ITEM, "", "", False))
            ' This is a second, separate lookup with the same filter, so the two values come from
            ' two queries.
            PR_DESCONTO = CDbl(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, GetType(Orcamentos_Servicos).Name, "PR_DESCONTO", "SEL_ORCAMENTOS_SERVICOS", "CD_ORCAMENTO = " & CD_ORCAMENTO_COPIA & " AND CD_ITEM = " & CD_ITEM, "", "", False))
        End If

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

    Public Property CD_ORCAMENTO As Integer
        Get
            Return _CD_ORCAMENTO
        End Get
        Set(value As Integer)
            _CD_ORCAMENTO = value
        End Set
    End Property

    Public Property CD_SERVICO As Integer
        Get
            Return _CD_SERVICO
        End Get
        Set(value As Integer)
            _CD_SERVICO = value
        End Set
    End Property

    ''' <summary>
    ''' Must be above 0 for Gravar; together with CD_ORCAMENTO_COPIA it selects the source line
    ''' whose discounts the constructor copies.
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
    ''' Output only: Gravar fills it from the saved row's CD_ID after Update.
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
    ''' A value of 0 or less is saved as NULL.
    ''' </summary>
    Public Property CD_CME As Integer
        Get
            Return _CD_CME
        End Get
        Set(value As Integer)
            _CD_CME = value
        End Set
    End Property

    Public Property DS_CME As String
        Get
            Return _DS_CME
        End Get
        Set(value As String)
            _DS_CME = value
        End Set
    End Property

    Public Property DS_SERVICO As String
        Get
            Return _DS_SERVICO
        End Get
        Set(value As String)
            _DS_SERVICO = value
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
    ''' Saved as set; Gravar neither computes it from VL_UNITARIO and NR_QUANTIDADE nor applies
    ''' VL_DESCONTO or PR_DESCONTO to it.
    ''' </summary>
    Public Property VL_TOTAL As Decimal
        Get
            Return _VL_TOTAL
        End Get
        Set(value As Decimal)
            _VL_TOTAL = value
        End Set
    End Property

    Public Property AL_ISS As Decimal
        Get
            Return _AL_ISS
        End Get
        Set(value As Decimal)
            _AL_ISS = value
        End Set
    End Property

    Public Property AL_INSS As Decimal
        Get
            Return _AL_INSS
        End Get
        Set(value As Decimal)
            _AL_INSS = value
        End Set
    End Property

    Public Property AL_IRRF As Decimal
        Get
            Return _AL_IRRF
        End Get
        Set(value As Decimal)
            _AL_IRRF = value
        End Set
    End Property

    Public Property AL_CSLL As Decimal
        Get
            Return _AL_CSLL
        End Get
        Set(value As Decimal)
            _AL_CSLL = value
        End Set
    End Property
    ''' <summary>
    ''' Saved as given; Gravar does not check it against PR_DESCONTO or VL_TOTAL.
    ''' </summary>
    Public Property VL_DESCONTO As Decimal
        Get
            Return _VL_DESCONTO
        End Get
        Set(value As Decimal)
            _VL_DESCONTO = value
        End Set
    End Property
    Public Property PR_DESCONTO As Decimal
        Get
            Return _PR_DESCONTO
        End Get
        Set(value As Decimal)
            _PR_DESCONTO = value
        End Set
    End Property
#End Region

#Region "SALDO E FALHA"

    ''' <summary>
    ''' Holds the exception from Gravar's field checks, or Nothing when they passed; when set, that
    ''' call wrote no row.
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
    ''' Holds any exception from opening, filling or updating the recordset; it is assigned only on
    ''' failure.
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

        ' Cleared first so an earlier validation failure does not block this call's save.
        FALHA_VALIDACAO = Nothing

        ' The checks run in order and stop at the first failure, so a line with CD_ITEM = 5 but
        ' CD_SERVICO = 0 stores only the second message.
        Try
            ' ########################################
            ' ##### INFORMAÇÕES BÁSICAS DO ORÇAMENTO
            ' ########################################
            If CD_ITEM <= 0 Then
                Throw New Excessao("Código Item deve ser Informado!")
            End If

            If CD_SERVICO <= 0 Then
                Throw New Excessao("Produto deve ser Informado!")
            End If

            ' Zero or negative price and quantity are both rejected, while 0.5 of a unit passes.
            If VL_UNITARIO <= 0 Then
                Throw New Excessao("Valor Unitário deve ser Informado!")
            End If

            If NR_QUANTIDADE <= 0 Then
                Throw New Excessao("Quantidade deve ser Informado!")
            End If

        Catch ex As Exception
            ' Kept instead of thrown; the check below then skips the whole save step.
            FALHA_VALIDACAO = ex
        End Try

        ' ###############################################################
        ' ##### INICIA A PROCESSA GRAVAÇÃO, CASO NÃO TENHA ERRO NO TOTAL
        ' ###############################################################
        If FALHA_VALIDACAO Is Nothing Then

            ' Declared outside the Try so Finally can close it even when Open fails.
            Dim Protocolo As New ADODB.Recordset
            Try
                Dim ComandoSQL As String = ""

                With Protocolo
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' The filter CD_ORCAMENTO = 0 only serves to open the table's columns for
                    ' AddNew without loading real service lines.
                    ComandoSQL = "SELECT * FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE (CD_ORCAMENTO = 0)"

                    ' ############################################
                    ' ##### ABERTURA DE CONEXÃO COM CHAVES PRIMÁRIAS
                    ' ############################################
                    .Open(Source:=ComandoSQL,
                          CursorType:=CursorTypeEnum.adOpenDynamic,
                          LockType:=LockTypeEnum.adLockPessimistic)
                    ComandoSQL = String.Empty

                    ' Begins a blank row; nothing reaches the table until Update below.
                    .AddNew()

                    .Fields("CD_ITEM").Value = CD_ITEM

                    .Fields("CD_ORCAMENTO").Value = CD_ORCAMENTO
                    .Fields("CD_USUARIO").Value = CD_USUARIO
                    .Fields("CD_USUARIOAT").Value = CD_USUARIOAT
                    .Fields("CD_VENDEDOR").Value = CD_VENDEDOR
                    .Fields("CD_SERVICO").Value = CD_SERVICO
                    .Fields("DS_SERVICO").Value = DS_SERVICO
                    .Fields("DS_UNIDADE").Value = DS_UNIDADE
                    .Fields("VL_UNITARIO").Value = VL_UNITARIO
                    .Fields("NR_QUANTIDADE").Value = NR_QUANTIDADE
                    .Fields("VL_TOTAL").Value = VL_TOTAL
                    ' These are the values copied by the constructor, the ones a caller set, or 0.
                    .Fields("VL_DESCONTO").Value = VL_DESCONTO
                    .Fields("PR_DESCONTO").Value = PR_DESCONTO
                    ' This table's save has no CD_LOTE or CD_ALMOXARIFADO; only the CME fields are
                    ' optional here, and a code of 0 or less is stored as NULL.
                    If CD_CME > 0 Then
                        .Fields("CD_CME").Value = CD_CME
                    Else
                        .Fields("CD_CME").Value = System.DBNull.Value
                    End If
                    ' Strings.Trim gives an empty string for Nothing, so Nothing, empty and
                    ' all-space values all end up as NULL.
                    If Trim(DS_CME) <> "" Then
                        .Fields("DS_CME").Value = DS_CME
                    Else
                        .Fields("DS_CME").Value = System.DBNull.Value
                    End If
                    ' Written as the caller set it; left unset it holds Date.MinValue.
                    .Fields("DT_ATUALIZACAO").Value = DT_ATUALIZACAO

                    ' Sends the row; a rejection, such as a constraint error, is caught below as
                    ' FALHA.
                    .Update()

                    ' Option Strict Off lets the Object field value go into the Integer property;
                    ' a DBNull there fails the conversion and lands in FALHA.
                    CD_ID = .Fields("CD_ID").Value
                End With

            Catch ex As Exception
                ' Database errors reach the caller only through this property.
                FALHA = ex
            Finally
                ' Close raises an error on a closed recordset, so it runs only when State is
                ' exactly adStateOpen. An error raised here would leave Gravar uncaught.
                If Protocolo.State = ObjectStateEnum.adStateOpen Then
                    Protocolo.Close()
                End If
            End Try
        End If

    End Sub

#End Region

End Class
