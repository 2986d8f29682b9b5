' Keeps string settings in an XML file named after the running assembly plus ".config". The
' constructor creates that file with two empty settings if it does not exist yet. Ler_Configuracao
' and Atualiza_Configuracao then load the file and find a setting by name, reading or writing its
' "value" attribute.
Imports System.Configuration
Imports System.Xml

Public Class Configuracoes

    Public Sub New()
        Try
            ' An existing file is left as it is, so settings already stored there keep their
            ' values.
            If Not System.IO.File.Exists(System.Reflection.Assembly.GetExecutingAssembly.Location + ".config") Then
                Dim xmlDoc As New XmlTextWriter(System.Reflection.Assembly.GetExecutingAssembly.Location + ".config", System.Text.Encoding.UTF8)

                xmlDoc.WriteStartDocument()
                xmlDoc.WriteStartElement("configuration")
                xmlDoc.WriteStartElement("applicationSettings")
                xmlDoc.WriteStartElement("dalroLor.My.MySettings")

                xmlDoc.WriteStartElement("setting")
                xmlDoc.WriteAttributeString("name", "importar_nfe_entrada")
                xmlDoc.WriteAttributeString("serializeAs", "String")
                xmlDoc.WriteElementString("value", "")
                xmlDoc.WriteEndElement()

                xmlDoc.WriteStartElement("setting")
                xmlDoc.WriteAttributeString("name", "importar_nfe_outras")
                xmlDoc.WriteAttributeString("serializeAs", "String")
                xmlDoc.WriteElementString("value", "")
                xmlDoc.WriteEndElement()

                ' These three calls close the settings section, applicationSettings and
                ' configuration, in the reverse of the order they were opened.
                xmlDoc.WriteEndElement()
                xmlDoc.WriteEndElement()
                xmlDoc.WriteEndElement()
                xmlDoc.Close()
            End If
        Catch ex As Exception
            ' The error is passed to Trata_Erros instead of being thrown, so constructing the
            ' object does not fail.
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "Configuracoes", Nothing)
        End Try
    End Sub


    Public Function Ler_Configuracao(ByVal key As String) As String
        Dim settingValue As String
        Try
            Dim myDocument1 As New XmlDocument()
            myDocument1.Load(System.Reflection.Assembly.GetExecutingAssembly.Location + ".config")
            Dim el As XmlElement
            Dim settingNode As XmlNode = myDocument1.SelectSingleNode("configuration/applicationSettings/dalroLor.My.MySettings")
            ' A path that starts with "//" searches from the document root, so the first setting
            ' with this name anywhere in the file matches. A key containing an apostrophe makes
            ' the expression invalid and ends in the Catch.
            el = settingNode.SelectSingleNode(String.Format("//setting[@name='{0}']", key))
            settingValue = el.GetAttribute("value")
        Catch ex As Exception
            ' A missing file or unknown key also lands here, so the caller gets "" and cannot tell
            ' it apart from an empty value.
            settingValue = ""
        End Try
        Return settingValue
    End Function

    Public Sub Atualiza_Configuracao(ByVal key As String, ByVal value As String)
        Try
            Dim myDocument As New XmlDocument()
            Dim el As XmlElement
            myDocument.Load(System.Reflection.Assembly.GetExecutingAssembly.Location + ".config")
            Dim settingNode As XmlNode = myDocument.SelectSingleNode("configuration/applicationSettings/dalroLor.My.MySettings")
            el = settingNode.SelectSingleNode(String.Format("//setting[@name='{0}']", key))
            ' For an unknown key, el is Nothing and this line throws, so nothing is saved.
            el.SetAttribute("value", value)
            myDocument.Save(System.Reflection.Assembly.GetExecutingAssembly.Location + ".config")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "Configuracoes", Nothing)
        End Try
    End Sub

End Class
