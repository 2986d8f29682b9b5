''' <summary>
''' Talks to a non-fiscal printer through mp2032.dll. The constructor sets the model, serial rate
''' and port, taking them from OutrasConfig.xml or from defaults. AbrirGaveta then sends a
''' drawer-open command through ComandoTX. The port is opened only when an instance is created, so
''' AbrirGaveta depends on the constructor having run.
''' </summary>
Public Class PririroNaoFiscal

    Private Const COMANDO_EXECUTADO_SUCESSO As Integer = 1

    Private Declare Function ComandoTX Lib "mp2032.dll" (ByVal comando As String, ByVal tComando As Integer) As Integer
    Private Declare Function ConfiguraModeloImpressora Lib "mp2032.dll" (ByVal model As Integer) As Integer
    Private Declare Function ConfiguraTaxaSerial Lib "mp2032.dll" (ByVal taxa As Integer) As Integer
    Private Declare Function IniciaPorta Lib "mp2032.dll" (ByVal porta As String) As Integer

    Public Sub New()
        ConfigurarImpressora()
    End Sub

    ''' <summary>
    ''' If OutrasConfig.xml is missing, the defaults are COM1 at 115200. Only the "bits" and "porta"
    ''' children of the first pririro element are read, and the model is always 1.
    ''' </summary>
    Private Sub ConfigurarImpressora()
        Try
            Dim _modelo As Integer = 1
            Dim _porta As String = "COM1"
            Dim _taxa As Integer = 115200

            '-- Busca informacoes no arquivo OutrasConfig.xml
            If IO.File.Exists(My.Application.Info.DirectoryPath & "\OutrasConfig.xml") Then

                Dim xDoc As New Xml.XmlDocument
                Dim oNode As Xml.XmlNode

                xDoc.Load(My.Application.Info.DirectoryPath & "\OutrasConfig.xml")

                oNode = xDoc.SelectSingleNode("//pririro")

                If Not IsNothing(oNode) Then
                    For Each xNode As Xml.XmlNode In oNode.ChildNodes
                        Select Case xNode.Name
                            Case "bits"
                                ' ToInteger gets 115200 as its fallback. If several <bits> or
                                ' <porta> children appear, the last one read wins.
                                _taxa = ToInteger(xNode.InnerText.ToString(), 115200)
                            Case "porta"
                                _porta = xNode.InnerText.ToString()
                        End Select
                    Next
                End If
            End If

            ConfiguraModeloImpressora(_modelo)
            ConfiguraTaxaSerial(_taxa)
            IniciaPorta(_porta)
        Catch ex As Exception
            ' Any failure while reading the file or calling the library is swallowed. Construction
            ' still succeeds, possibly with the port not opened.
            Return
        End Try
    End Sub

    Public Function AbrirGaveta() As Object
        Dim AbreGaveta As String = Chr(27) & "v" & Chr(140)

        Try
            ' True only when ComandoTX returns 1. The declared return type is Object, so callers
            ' receive a boxed Boolean.
            Return ComandoTX(AbreGaveta, AbreGaveta.Length()) = COMANDO_EXECUTADO_SUCESSO
        Catch err As Exception
            Return False
        End Try
    End Function
End Class
