' Reads the connection settings XML file, given to the constructor, into a list of
' ConexaoConfiguracao objects. LerArquivoConfiguracoes finds every element whose name starts with
' "conection_" and reads its first four child elements by position. It deciphers the password
' through CriptografiaServico, then looks up the optional PAF settings by child name. A missing
' file gives an empty list.
Imports System.Xml
Imports Mivorio.Empresarial.Bibliotecas.Criptografias
Imports Mivorio.Empresarial.Entities.Configuracoes

Namespace Mivorio.Empresarial.Negocios.Configuracoes

    ''' <summary>
    ''' Reads the connections of conexao.xml: each "conection_NOME" node holds, in order, the
    ''' server, the database, the user and the ciphered password; optional child elements named
    ''' after the ConexaoConfiguracao properties carry the PAF settings of the terminal.
    ''' </summary>
    Public Class ConexaoConfiguracaoServico

        Private ReadOnly _caminhoArquivo As String

        Public Sub New(ByVal caminhoArquivo As String)
            _caminhoArquivo = caminhoArquivo
        End Sub

        Public Function LerArquivoConfiguracoes() As List(Of ConexaoConfiguracao)
            Dim configuracoes As New List(Of ConexaoConfiguracao)
            ' A missing file is not an error; the caller simply gets no connections.
            If Not IO.File.Exists(_caminhoArquivo) Then Return configuracoes

            ' With no resolver, Load does not fetch external DTDs or entities that the file refers
            ' to.
            Dim documento As New XmlDocument With {.XmlResolver = Nothing}
            documento.Load(_caminhoArquivo)
            ' "//" matches at any depth; the text after the prefix becomes the name, so
            ' "conection_LOJA" gives "LOJA".
            For Each nodo As XmlNode In documento.SelectNodes("//*[starts-with(name(), 'conection_')]")
                ' Only elements count, so whitespace and comment nodes do not shift positions 0 to
                ' 3.
                Dim filhos = nodo.ChildNodes.OfType(Of XmlElement)().ToList()
                ' A node with fewer than four elements is skipped without notice.
                If filhos.Count < 4 Then Continue For
                Dim configuracao As New ConexaoConfiguracao With {
                    .Nome = nodo.Name.Substring("conection_".Length),
                    .Servidor = filhos(0).InnerText,
                    .NomeBanco = filhos(1).InnerText,
                    .NomeUsuario = filhos(2).InnerText,
                    .SenhaBanco = New CriptografiaServico().Decifra(filhos(3).InnerText)}
                ' Returns the text of the first child with exactly that name, or Nothing when
                ' there is none.
                Dim valor = Function(nome As String) filhos.FirstOrDefault(Function(f) f.Name = nome)?.InnerText
                ' Absent or non-numeric values leave the default; the integer is cast to the enum
                ' as it stands.
                If IsNumeric(valor("AmbientePAF")) Then configuracao.AmbientePAF = CType(CInt(valor("AmbientePAF")), [Enum].AmbientePAF)
                If IsNumeric(valor("CodigoCaixa")) Then configuracao.CodigoCaixa = CInt(valor("CodigoCaixa"))
                ' An absent printer name becomes empty text rather than Nothing.
                configuracao.NomeImpressoraNaoFiscal = If(valor("NomeImpressoraNaoFiscal"), String.Empty)
                If IsNumeric(valor("CodigoLocalBancoDadosPafNfce")) Then configuracao.CodigoLocalBancoDadosPafNfce = CInt(valor("CodigoLocalBancoDadosPafNfce"))
                If IsNumeric(valor("CodigoExecucaoBancoDadosPafNfce")) Then configuracao.CodigoExecucaoBancoDadosPafNfce = CInt(valor("CodigoExecucaoBancoDadosPafNfce"))
                configuracoes.Add(configuracao)
            Next
            Return configuracoes
        End Function

    End Class

End Namespace
