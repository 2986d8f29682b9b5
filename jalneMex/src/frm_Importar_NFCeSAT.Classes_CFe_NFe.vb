' Nested data holders for importing CF-e SAT receipts and NF-e notes, most of them inheriting
' library types from nMivorio.SATCFe.CFe or nMivorio_NFe and adding public fields. Monetary and
' date values are all kept as String, so nothing here parses or validates them. Object-typed
' fields and lists default to Nothing until the caller assigns them.
Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the receipt's identification values, such as number, series, emission date and time,
    ''' and check digit, as raw text.
    ''' </summary>
    Public Class CFeInfCFeIde_
        Inherits nMivorio.SATCFe.CFe.CFeInfCFeIde
        Public cUF As String
        Public cNF As String
        Public Modelo As String
        Public nserieSAT As String
        Public nCFe As String
        Public dEmi As String
        Public hEmi As String
        Public cDV As String
        Public tpAmb As String
        Public assinaturaQRCODE As String
    End Class

    ''' <summary>
    ''' enderEmit is never created here, so callers must check it for Nothing before reading the
    ''' address.
    ''' </summary>
    Public Class CFeInfCFeEmit_
        Inherits nMivorio.SATCFe.CFe.CFeInfCFeEmit
        Public xNome As String
        Public xFant As String
        Public enderEmit As CFeInfCFeEmitEnderEmit_
    End Class

    Public Class CFeInfCFeEmitEnderEmit_
        Public xLgr As String
        Public nro As String
        Public xCpl As String
        Public xBairro As String
        Public xMun As String
        Public CEP As String
    End Class

    ''' <summary>
    ''' produto_ carries the item's vProd and vItem text and is Nothing until assigned.
    ''' </summary>
    Public Class CFeInfCFeDet_
        Inherits nMivorio.SATCFe.CFe.CFeInfCFeDet
        Public produto_ As CFeInfCFeDetProd_
    End Class

    Public Class CFeInfCFeDetProd_
        Inherits nMivorio.SATCFe.CFe.CFeInfCFeDetProd
        Public vProd As String
        Public vItem As String
    End Class

    ''' <summary>
    ''' ICMS and ISSQN totals sit in separate objects, and either may be Nothing; vCFe holds the
    ''' receipt total as text.
    ''' </summary>
    Public Class CFeInfCFeTotal_
        Inherits nMivorio.SATCFe.CFe.CFeInfCFeTotal
        Public icmsTot As CFeInfCFeTotalICMSTot_
        Public issqnTot As CFeInfCFeTotalISSQNTot_
        Public vCFe As String
    End Class

    Public Class CFeInfCFeTotalICMSTot_
        Public vICMS As String
        Public vProd As String
        Public vDesc As String
        Public vPis As String
        Public vCofins As String
        Public vPisSt As String
        Public vCofinsSt As String
        Public vOutro As String
    End Class

    ''' <summary>
    ''' Both total groups have their own PIS/COFINS fields with the same names, so code must read
    ''' each group separately.
    ''' </summary>
    Public Class CFeInfCFeTotalISSQNTot_
        Public vBC As String
        Public vISS As String
        Public vPis As String
        Public vCofins As String
        Public vPisSt As String
        Public vCofinsSt As String
    End Class

    Public Class CFeInfCFe_
        Inherits nMivorio.SATCFe.CFe.CFeInfCFe
        Public status As String
        ''' <summary>
        ''' Both lists start as Nothing and need a New List before anything is added.
        ''' </summary>
        Public MPComTroco As List(Of CFeInfCFeMP_)
        Public det_ As List(Of CFeInfCFeDet_)
        Public infAdic As CFeInfCFeInfAdic_
    End Class

    ''' <summary>
    ''' The receipt's additional information (infAdic/infCpl).
    ''' </summary>
    Public Class CFeInfCFeInfAdic_
        Public infCpl As String
    End Class

    Public Class CFeInfCFeMP_
        Inherits nMivorio.SATCFe.CFe.CFeInfCFeMP
        Public vTroco As String
    End Class

    ''' <summary>
    ''' Keeps the raw XML bytes and the file path next to the parsed note.
    ''' </summary>
    Public Class NFe
        Inherits nMivorio_NFe.NFe
        Public protNFe As TProtNFe
        Public xml As Byte()
        Public caminho As String
    End Class

    Public Class TProtNFe
        Inherits nMivorio_NFe.TProtNFe
        Public _infProt As TProtNFeInfProt
    End Class

    Public Class TProtNFeInfProt
        Inherits nMivorio_NFe.TProtNFeInfProt
        Public digValStr As String
    End Class

    ''' <summary>
    ''' Codigo is a String here but an Integer in Produto.
    ''' </summary>
    Private Class Cliente
        Public Codigo As String
        Public Nome As String
        Public CnpjCpf As String
        Public Endereco As String
    End Class

    Private Class Produto
        Public Codigo As Integer
        Public Descricao As String
        Public NaturezaCodigo As String
        Public NaturezaDescricao As String
        Public UnidadeCodigo As Integer
        Public UnidadeDescricao As String
        Public Servico As Boolean
    End Class

End Class
