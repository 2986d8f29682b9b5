' Address-type enumeration mapped by XmlSerializer into the urn:PessoaJuridicaNFe namespace.
Imports System.Xml.Serialization

Namespace Serasa_CDC
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
    System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:PessoaJuridicaNFe")> _
   Public Enum TiposEnderecos
      ''' <summary>
      ''' No explicit values, so members take 0 to 3 in order and NaoInformado is the default.
      ''' </summary>
      NaoInformado
      Residencial
      Comercial
      Fiscal
   End Enum
End Namespace
