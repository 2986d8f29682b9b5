Imports System.Reflection
Imports Xunit

''' <summary>
''' The NF-e XML of an other note (frm_Outras_Notas, Cadastros > NF-e Outras Notas) for a customer
''' with CNPJ and IE, with one item under ST and IPI, invoiced with the NF-e button behind the licence
''' check and sent to SEFAZ's stand-in on this machine; driven as NotasTests drives its windows.
''' </summary>
Public Class OutraNotaXmlTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Const Todos As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ' The header (document type 1, customer 21 with CNPJ and IE, wallet 1, cash, NF-e type and purpose 1,
    ' freight by the issuer with the seed's carrier, series 1) saved; then product 20 under the ST nature
    ' (30): 1 at 20,00, ICMS 12 %, IPI 10 %, ST 18 % at margin 40 %; then the NF-e button.
    Private Shared Sub Nota(Janela As Form)
        ClientesTests.Tecla(Janela, "Cd_Novo")
        For Each Par In {({"txt_TipoDoc", "1"}), ({"txt_Entidade", "21"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_Tipo_NFe", "1"}),
                         ({"txt_Finalidade_NFe", "1"}), ({"txt_Frete", "0"}), ({"txt_Transportador", "8452"}), ({"txt_SerieNF", "1"})}
            NotasTests.Digitar(Janela, Par(0), Par(1))
        Next
        ClientesTests.Tecla(Janela, "Cd_Salvar")
        NotasTests.AnotarErros(Janela)
        Dim Codigo = NotasTests.Campo(Janela, "lbl_Cod").Text
        NotasTests.Quando("frm_Outras_Notas_Itens", Sub(Itens)
                                                        ClientesTests.Tecla(Itens, "Cd_Novo")
                                                        For Each Par In {({"txt_Produto", "20"}), ({"txt_CME", "30"}), ({"txt_Vendedor", "3"}), ({"txt_NrQuantidade", "1"}), ({"txt_VlUnitario", "20,00"}),
                                                                         ({"txt_Aliquota_ICMS", "12"}), ({"txt_AliquotaIPI", "10"}), ({"txt_AliquotaICMS_ST", "18"}), ({"txt_PrMargem_ST", "40"})}
                                                            NotasTests.Digitar(Itens, Par(0), Par(1))
                                                        Next
                                                        ClientesTests.Tecla(Itens, "Cd_Salvar")
                                                        NotasTests.AnotarErros(Itens)
                                                        NotasTests.Fechar(Itens)
                                                    End Sub)
        NotasTests.Botao(Janela, "btn_Detalhamento_Itens").PerformClick()
        Programa.Sim.Add("Confirma FATURAR o Lançamento Cód.: " & Codigo & "?")
        NotasTests.Botao(Janela, "btn_NFE").PerformClick()
        VendaTests.AnotarLinhas("Complementar: ", "SELECT CD_OPERACAO, CD_MATERIAL, VL_COMPLEMENTAR FROM DBO.TBL_NOTAS_EMITIDAS_COMPLEMENTARES WHERE CD_NOTA = " & Val(Codigo))
        ' What the note holds, to compare by hand with its XML.
        VendaTests.AnotarLinhas("Nota: ", "SELECT CD_STATUS_NFE_RETORNO, CD_FRETE, NR_FINALIDADE_NFE, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_IPI, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
        Dim Chave = CStr(VendaTests.Banco().Execute("SELECT NR_CHAVE_NFE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo)).Fields(0).Value)
        Programa.Anotar("Série da chave: " & Chave.Substring(22, 3))
        Dim Documento As New Xml.XmlDocument
        Documento.Load(IO.Path.Combine(NotasTests.Pasta, "NFe", Chave & "-nfe.xml"))
        Dim Nomes As New Xml.XmlNamespaceManager(Documento.NameTable)
        Nomes.AddNamespace("n", "http://www.portalfiscal.inf.br/nfe")
        For Each Caminho In {"ide/n:serie", "ide/n:natOp", "ide/n:finNFe", "ide/n:idDest", "ide/n:indFinal", "transp/n:modFrete", "emit/n:CRT", "dest/n:IE", "dest/n:indIEDest",
                             "imposto/n:ICMS", "ICMSTot/n:vBCST", "ICMSTot/n:vST", "ICMSTot/n:vIPI", "ICMSTot/n:vNF", "detPag/n:tPag"}
            Programa.Anotar("Xml: " & Caminho & " " & String.Join(" ", Documento.SelectNodes("//n:" & Caminho, Nomes).Cast(Of Xml.XmlNode).Select(Function(x) If(x.HasChildNodes AndAlso x.FirstChild.NodeType = Xml.XmlNodeType.Element, x.InnerXml.Replace(" xmlns=""http://www.portalfiscal.inf.br/nfe""", ""), x.InnerText))))
        Next
        NotasTests.Fechar(Janela)
    End Sub

    Private Shared Sub Emitir(Logon As Form)
        NotasTests.Preparar_Sefaz()
        Dim Licenca = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Nfe_Licenca")
        Licenca.SetValue(Nothing, "True")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 20")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO) VALUES (1, 1, 20, 500, 6)")
        ' The user may change an item's nature and ICMS (the seed's ADMIN may not: the items take the document type's).
        VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERAR_CME = true, X_ALTERAR_ICMS = true WHERE CD_CODUSUARIO = 1")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_CME SET X_GERA_C197_AUTOMATICO = true, CD_OPERACAO_FISCAL = 53 WHERE CD_CME = 30")
        NotasTests.Quando("frm_Outras_Notas", AddressOf Nota)
        Try
            NotasTests.AbrirOutrasNotas()
        Finally
            Licenca.SetValue(Nothing, "")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERAR_CME = false, X_ALTERAR_ICMS = false WHERE CD_CODUSUARIO = 1")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CME SET X_GERA_C197_AUTOMATICO = false, CD_OPERACAO_FISCAL = NULL WHERE CD_CME = 30")
            NotasTests.Relogio.Dispose()
            Programa.Sim.Clear()
            NotasTests.Desfazer_Sefaz()
        End Try
    End Sub

    ' By hand, as the billing note's: IPI 2,00; ST base 30,80, ST 5,54 - 2,40 = 3,14; the note 25,14.
    ' The nature 30 "VENDA MERCADORIA SUBST. TRIBUTARIA" with CSOSN 202, the company in the Simples
    ' Nacional (CRT 1), the customer an SP contributor in the branch's state (idDest 1, indFinal 0),
    ' freight 0, purpose 1, cash (01). The nature making the ST adjustment (operation 53), the invoice's
    ' complement names the item's product (the E113 export names it).
    <Fact>
    Public Sub OutraNota_XmlComSTIPIDaNotaSuaNaturezaEFormaDePagamento()
        Dim Textos = Programa.Executar(AddressOf Emitir)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Falha: ") OrElse t.StartsWith("Campo: "))
        Assert.Contains("Nota: CD_STATUS_NFE_RETORNO 100,00, CD_FRETE 0,00, NR_FINALIDADE_NFE 1,00, VL_BASE_ICMS_SUBST 30,80, VL_ICMS_SUBST 3,14, VL_IPI 2,00, VL_TOTAL 25,14", Textos)
        Assert.Contains("Série da chave: 001", Textos)
        Assert.Contains("Complementar: CD_OPERACAO 53,00, CD_MATERIAL 20,00, VL_COMPLEMENTAR 3,14", Textos)
        Assert.Equal({"Xml: ide/n:serie 1", "Xml: ide/n:natOp VENDA MERCADORIA SUBST. TRIBUTARIA", "Xml: ide/n:finNFe 1", "Xml: ide/n:idDest 1", "Xml: ide/n:indFinal 0",
                      "Xml: transp/n:modFrete 0", "Xml: emit/n:CRT 1", "Xml: dest/n:IE 110042490114", "Xml: dest/n:indIEDest 1",
                      "Xml: imposto/n:ICMS <ICMSSN202><orig>0</orig><CSOSN>202</CSOSN><modBCST>4</modBCST><pMVAST>40.00</pMVAST><vBCST>30.80</vBCST><pICMSST>18.00</pICMSST><vICMSST>3.14</vICMSST></ICMSSN202>",
                      "Xml: ICMSTot/n:vBCST 30.80", "Xml: ICMSTot/n:vST 3.14", "Xml: ICMSTot/n:vIPI 2.00", "Xml: ICMSTot/n:vNF 25.14", "Xml: detPag/n:tPag 01"}, Textos.Where(Function(t) t.StartsWith("Xml: ")))
    End Sub

End Class
