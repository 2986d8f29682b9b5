Imports System.Runtime.InteropServices

''' <summary>
''' Wraps the P05.dll scale functions. Every failed read comes back as the text "0,000" rather than
''' an exception.
''' </summary>
Public Class BalancaToledo
    Implements IDisposable

    'Foi declarada somente uma Dll, a da porta de COM 1, como a porta usada é serial
    ' a definição da Porta No. 1 no computador equivale a COM 1 e de No. 2 para COM2 e assim por diante
    <DllImport("P05.dll", EntryPoint:="AbrePorta")>
    Private Shared Function AbrePorta(ByVal Porta As Integer, ByVal BaudRate As Integer, ByVal DataBits As Integer, ByVal Paridade As Integer) As Integer
    End Function

    <DllImport("P05.dll", EntryPoint:="FechaPorta")>
    Private Shared Function FechaPorta() As Integer
    End Function

    'Variaveis Passadas por Referencia
    '@Dados  array de 6 bytes, Recebe os bytes lidos.
    '@Local  localizacao do diretorio onde se encontra a Dll
    <DllImport("P05.dll", EntryPoint:="PegaPeso")>
    Private Shared Function PegaPeso(ByVal OpcaoEscrita As Integer, ByVal DadosPeso As Byte(), Local As String) As Integer
    End Function

    Public PortaAberta As Boolean = False

    ' NumeroPorta =Numero da porta (usar somente a COM1, pois somente esta porta é implementada atualmente!
    ' BaudRate = velocidade de transmissão a varia com o modelo da balança e com a configuração proposta ao cabo,
    ' já que ela se comunica serialmente com o PC, ex: 1200, 2400, 4800, 9600 e 19200
    ' Data bits = numero de bits para a interface seria 7 ou 8 e 
    ' Paridade = 0 é par, 1 é impar;
    ' Desta forma a função poderá retornar:
    ' TRUE = se porta foi aberta com sucesso
    ' FALSE = se ouve falha
    Public Sub New(numeroPorta As Integer, baudRate As Integer, dataBits As Integer)
        ' The port counts as open only when AbrePorta returns nonzero. Data bits 7 is sent as code
        ' 0 and any other value as 1, and parity is always passed as 0 (even).
        Me.PortaAberta = (AbrePorta(numeroPorta, Me.BuscarCodigoBaudRate(baudRate), If(dataBits = 7, 0, 1), 0) <> 0)
    End Sub

    ' Fecha a porta serial, se aberta por esta instancia.
    Public Sub Dispose() Implements IDisposable.Dispose
        If Me.PortaAberta Then
            FechaPorta()
            Me.PortaAberta = False
        End If
    End Sub

    ' BAUD RATE IDENTIFICADO PELO CÓDIGO DE BAUD RATE (CODIGOS FIXOS)
    Private Function BuscarCodigoBaudRate(baudRate As Integer) As Integer
        ' Rates outside this list leave codigo at 0, the same code as 2400.
        Dim codigo As Integer
        Select Case baudRate
            Case 2400
                codigo = 0
            Case 4800
                codigo = 1
            Case 9600
                codigo = 2
            Case 1200
                codigo = 3
            Case 19200
                codigo = 4
        End Select
        Return codigo
    End Function

    ' CONVERTE DADOS DE BYTE PARA STRING DE PESO COM PONTO
    Private Function ConverterDadosBytePeso(dadosPeso As Byte()) As String
        Dim pesoString As New List(Of Char)
        For i As Integer = 0 To dadosPeso.Length - 1
            ' A leading ASCII '0' is dropped, and only index 0 is checked for it.
            If Not (i = 0 AndAlso dadosPeso(0) = Asc("0")) Then
                pesoString.Add(ChrW(dadosPeso(i)))
            End If
        Next


        ' An 'I' or 'N' in the first byte yields zero weight, and the characters gathered above
        ' are discarded.
        If ChrW(dadosPeso(0)) = "I" OrElse ChrW(dadosPeso(0)) = "N" Then
            Return "0,000"
        Else
            ' The comma goes in at Count - 4 of the gathered characters, so "012345" becomes
            ' "1,2345". Fewer than four gathered characters make the index negative and throw.
            Return String.Join("", pesoString).Insert(pesoString.Count - 4, ",")
        End If
    End Function

    ' somente um método foi desenvolvido para a leitura direta na balança atuamente
    Public Function LerPesoBalanca() As String
        If Me.PortaAberta Then
            ' Six bytes (indexes 0 to 5), as the DLL fills them.
            Dim DadosPeso = New Byte(5) {}

            ' The DLL receives the directory of this assembly as its location.
            Dim localExecutavel As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)

            ' Chamada a Dll, com o envio da opção de Escrita e o endereço do diretorio onde a Dll se encontra.
            If PegaPeso(0, DadosPeso, localExecutavel) = 1 Then
                Return Me.ConverterDadosBytePeso(DadosPeso)
            End If
        End If
        ' This is also returned when the port is closed or PegaPeso does not return 1.
        Return "0,000"
    End Function
End Class
