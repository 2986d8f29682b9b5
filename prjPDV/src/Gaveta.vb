''' <summary>
''' Drives a cash drawer through the Ghdl32 native library, using a port number kept in Gaveta.xml
''' in the application folder. Configura_Gaveta writes that file from scratch with name, port, p1
''' and m1. It then initialises the driver on the port and passes p1 and m1 to GavetaConfigura.
''' Abre_Gaveta and Status read the port back from the file and call DriverGaveta with command 2 or
''' 3. Until Configura_Gaveta has written the file, those two only show a warning and return without
''' touching the driver.
''' </summary>
Module Gaveta

    Private Declare Function GavetaConfigura Lib "Ghdl32" (ByVal pulso As Integer, ByVal min As Integer) As Long
    Private Declare Function DriverGaveta Lib "Ghdl32" (ByVal p As Integer, ByVal f As Integer) As Long

    Const GAVETA_INICIALIZA As Integer = 1
    Const GAVETA_ABRE As Integer = 2
    Const GAVETA_ESTADO As Integer = 3

    Public Sub Abre_Gaveta()
        Dim gaveta_dados As String = ""

        If Not IO.File.Exists(My.Application.Info.DirectoryPath & "\Gaveta.xml") Then
            MsgBox("ARQUIVO DE CONFIGURAÇÃO DA GAVETA NÃO CONFIGURADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
        Else
            'ler o arquivo de configuração

            ' Abrir um arquivo xml usando XPath
            Dim xDoc As New Xml.XmlDocument
            ' Carregar o arquivo xml
            xDoc.Load(My.Application.Info.DirectoryPath & "\Gaveta.xml")
            Dim oNode As Xml.XmlNode = xDoc.SelectSingleNode("//gaveta")
            If oNode IsNot Nothing Then

                ' Each pass reads child index 1, the second child of <gaveta>, so the loop count
                ' does not matter. In the layout Configura_Gaveta writes, that child is <porta>,
                ' so gaveta_dados ends up holding the port text, such as "1".
                For iCount As Integer = 0 To oNode.ChildNodes.Count - 1 Step 1
                    gaveta_dados = oNode.ChildNodes.Item(1).InnerText.ToString()
                Next

            End If
        End If

        ' Empty port text means the file is missing or has no <gaveta> node, and the driver is not
        ' called. Otherwise the text must convert with CInt, so "1" opens the drawer on port 1.
        If gaveta_dados = "" Then Exit Sub
        DriverGaveta(CInt(gaveta_dados), 2)

    End Sub

    Public Function Status() As String
        Dim gaveta_dados As String = ""
        Dim Retorno As Integer
        If Not IO.File.Exists(My.Application.Info.DirectoryPath & "\Gaveta.xml") Then
            MsgBox("ARQUIVO DE CONFIGURAÇÃO DA GAVETA NÃO CONFIGURADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
        Else
            'ler o arquivo de configuração

            ' Abrir um arquivo xml usando XPath
            Dim xDoc As New Xml.XmlDocument
            ' Carregar o arquivo xml
            xDoc.Load(My.Application.Info.DirectoryPath & "\Gaveta.xml")
            Dim oNode As Xml.XmlNode = xDoc.SelectSingleNode("//gaveta")
            If oNode IsNot Nothing Then

                For iCount As Integer = 0 To oNode.ChildNodes.Count - 1 Step 1
                    gaveta_dados = oNode.ChildNodes.Item(1).InnerText.ToString()
                Next

            End If
        End If
        If gaveta_dados = "" Then Exit Function
        ' The driver's Long result for command 3 is narrowed with CInt before it is compared.
        Retorno = CInt(DriverGaveta(CInt(gaveta_dados), 3))

        ' A result of 2 maps to "ABERTA" and 1 to "FECHADA". Any other value, or the early exit
        ' above, leaves the function returning Nothing.
        If Retorno = 2 Then
            Status = "ABERTA"
        ElseIf Retorno = 1 Then
            Status = "FECHADA"
        End If

    End Function
    Public Sub Configura_Gaveta(ByVal Ds_Gaveta As String, ByVal Nr_Porta As String, ByVal p1 As Long, ByVal m1 As Long)

        If Not IO.File.Exists(My.Application.Info.DirectoryPath & "\Gaveta.xml") Then
            ' Both branches write the same layout. Ds_Gaveta and Nr_Porta are escaped for XML,
            ' while p1 and m1 are written as plain numbers.
            Dim objWriter As IO.StreamWriter = IO.File.CreateText(My.Application.Info.DirectoryPath & "\Gaveta.xml")
            objWriter.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            objWriter.WriteLine("<pdv>")
            objWriter.WriteLine("<gaveta>")
            objWriter.WriteLine("<nome_gaveta>" & System.Security.SecurityElement.Escape(Ds_Gaveta) & "</nome_gaveta>")
            objWriter.WriteLine("<porta>" & System.Security.SecurityElement.Escape(Nr_Porta) & "</porta>")
            objWriter.WriteLine("<p1>" & p1 & "</p1>")
            objWriter.WriteLine("<m1>" & m1 & "</m1>")
            objWriter.WriteLine("</gaveta>")
            objWriter.WriteLine("</pdv>")
            objWriter.Close()
        Else
            If IO.File.Exists(My.Application.Info.DirectoryPath & "\Gaveta.xml") Then
                IO.File.Delete(My.Application.Info.DirectoryPath & "\Gaveta.xml")
            End If
            Dim objWriter As IO.StreamWriter = IO.File.CreateText(My.Application.Info.DirectoryPath & "\Gaveta.xml")
            objWriter.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            objWriter.WriteLine("<pdv>")
            objWriter.WriteLine("<gaveta>")
            objWriter.WriteLine("<nome_gaveta>" & System.Security.SecurityElement.Escape(Ds_Gaveta) & "</nome_gaveta>")
            objWriter.WriteLine("<porta>" & System.Security.SecurityElement.Escape(Nr_Porta) & "</porta>")
            objWriter.WriteLine("<p1>" & p1 & "</p1>")
            objWriter.WriteLine("<m1>" & m1 & "</m1>")
            objWriter.WriteLine("</gaveta>")
            objWriter.WriteLine("</pdv>")
            objWriter.Close()
        End If
        ' The file is saved before the driver is touched, so non-numeric Nr_Porta makes CInt throw
        ' here with the new file already on disk. After the port is initialised with command 1, p1
        ' and m1 are narrowed to Integer for GavetaConfigura.
        DriverGaveta(CInt(Nr_Porta), 1)
        GavetaConfigura(CInt(p1), CInt(m1))
        MsgBox("GAVETA CONFIGURADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)
    End Sub
End Module
