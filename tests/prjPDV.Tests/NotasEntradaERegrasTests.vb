Imports Xunit

''' <summary>
''' Follow-ups of the notes behind the licence check: an other note of an entry document type invoiced
''' in frm_Outras_Notas as OutrasNotasTests invoices a sale's, and the note window's "Regra OBS".
''' </summary>
Public Class NotasEntradaERegrasTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' An other note of the service orders' entry type (5, operation 1) for the CPF customer, with the
    ' purchases' wallet (2) and payment form (5), its two items under the purchase nature (10, CFOP
    ' 1102), invoiced with the NF-e button; its signed XML's tpNF (0, entry) and CFOP are read back.
    Private Shared Sub Emitir_Entrada(Logon As Form)
        NotasTests.Preparar_Sefaz()
        Dim Licenca = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Nfe_Licenca")
        Licenca.SetValue(Nothing, "True")
        OutrasNotasTests.Quando("frm_Outras_Notas", Sub(Nota)
                                                        Dim Codigo = OutrasNotasTests.Emitida(Nota, "20", "5", "5", "10", "2")
                                                        Dim Chave = CStr(VendaTests.Banco().Execute("SELECT NR_CHAVE_NFE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo)).Fields(0).Value)
                                                        Dim Assinado As New Xml.XmlDocument
                                                        Assinado.Load(IO.Path.Combine(NotasTests.Pasta, "NFe", "Assinadas", Chave & "-nfe_sign.xml"))
                                                        For Each Tag In {"tpNF", "CFOP"}
                                                            Programa.Anotar("Assinado: " & Tag & " " & String.Join(" ", Assinado.GetElementsByTagName(Tag).Cast(Of Xml.XmlNode).Select(Function(x) x.InnerText)))
                                                        Next
                                                        ' Its type then set to future stock, the note (with no exit date) reloaded and its arrival reversed.
                                                        VendaTests.Banco().Execute("UPDATE DBO.TBL_TIPO_DOCUMENTOS SET X_ESTOQUE_FUTURO = true WHERE CD_TIPODOCUMENTO = 5")
                                                        OutrasNotasTests.Quando("frm_PesqOutras_Notas", Sub(Notas)
                                                                                                           CType(Notas.Controls.Find("cmb_Campos", True).Single(), ComboBox).SelectedIndex = 0
                                                                                                           Notas.Controls.Find("txt_Texto", True).Single().Text = CStr(Val(Codigo))
                                                                                                           ClientesTests.Menu(Notas, "btn_Pesquisar")
                                                                                                           ClientesTests.Menu(Notas, "btn_MultiSelecao")
                                                                                                       End Sub)
                                                        ClientesTests.Tecla(Nota, "Cd_Pesquisar")
                                                        Programa.Sim.Add("Confirma Estornar Chegada da Mercadoria?")
                                                        ClientesTests.Menu(Nota, "btn_Estornar_Chegada_Mercadoria")
                                                        VendaTests.AnotarLinhas("Estornada: ", "SELECT X_ESTOQUE_FUTURO, DT_SAIDA FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
                                                        VendaTests.AnotarLinhas("Estornada: ", "SELECT CD_MATERIAL, NR_ESTOQUE_DISPONIVEL FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 20) ORDER BY CD_MATERIAL")
                                                        OutrasNotasTests.Fechar(Nota)
                                                    End Sub)
        Try
            OutrasNotasTests.Abrir()
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_TIPO_DOCUMENTOS SET X_ESTOQUE_FUTURO = false WHERE CD_TIPODOCUMENTO = 5")
            Licenca.SetValue(Nothing, "")
            OutrasNotasTests.Relogio.Dispose()
            Programa.Sim.Clear()
            NotasTests.Desfazer_Sefaz()
        End Try
    End Sub

    <Fact>
    Public Sub OutraNota_Entrada_NfeDeEntrada()
        Dim Textos = Programa.Executar(AddressOf Emitir_Entrada)
        ' (Its invoice's cost update, Atualiza_Valores, still shows error windows: not this test's job.)
        Assert.False(Textos.Any(Function(t) t.StartsWith("Aberta: ") OrElse t.StartsWith("Falha: ")), String.Join(vbLf, Textos))
        Assert.Contains("Nfe: CD_STATUS 2,00, LENGTH 44,00, CD_STATUS_NFE_RETORNO 100,00, DS_STATUS_NFE_RETORNO Autorizado o uso da NF-e, LENGTH 15,00", Textos)
        Assert.Contains("Assinada: True", Textos)
        Assert.Equal({"Assinado: tpNF 0", "Assinado: CFOP 1102 1102"}, Textos.Where(Function(t) t.StartsWith("Assinado: ")))
        ' Its arrival reversed with no exit date: its stock taken back out (100 of product 1 and 500 of 20 before it), its arrival pending.
        Assert.Contains("ESTORNO DOS PRODUTOS REALIZADO COM SUCESSO!", Textos)
        Assert.Equal({"Estornada: X_ESTOQUE_FUTURO True, DT_SAIDA ", "Estornada: CD_MATERIAL 1,00, NR_ESTOQUE_DISPONIVEL 100,00", "Estornada: CD_MATERIAL 20,00, NR_ESTOQUE_DISPONIVEL 500,00"},
                     Textos.Where(Function(t) t.StartsWith("Estornada: ")))
    End Sub

    ' "Regra OBS" on an other note of two items of the sale nature (20), whose note rule is kept on the
    ' nature: its text, once for each ICMS rate of the items with their sums, added to the note's
    ' observations in the window and saved.
    Private Shared Sub Regra(Logon As Form)
        ' The rule also names the ICMS-ST rate, whose name starts with the ICMS rate's.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_CME SET DS_REGRA_OBS_NF = DS_REGRA_OBS_NF || ' ST @AL_ICMS_SUBST%' WHERE CD_CME = 20")
        OutrasNotasTests.Quando("frm_Outras_Notas", Sub(Nota)
                                                        Dim Codigo = OutrasNotasTests.NotaComDoisItens(Nota, "20", "1")
                                                        CType(Nota.Controls.Find("btn_Regra_OBS", True).Single(), Button).PerformClick()
                                                        Programa.Anotar("Observações: " & Nota.Controls.Find("txt_OBS", True).Single().Text)
                                                        VendaTests.AnotarLinhas("Gravadas: ", "SELECT DS_OBS FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
                                                        OutrasNotasTests.Fechar(Nota)
                                                    End Sub)
        Try
            OutrasNotasTests.Abrir()
        Finally
            OutrasNotasTests.Relogio.Dispose()
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CME SET DS_REGRA_OBS_NF = 'ICMS @AL_ICMS% SOBRE @VL_BASE_ICMS: @VL_ICMS.' WHERE CD_CME = 20")
        End Try
    End Sub

    <Fact>
    Public Sub OutraNota_RegraObs_AdicionaARegraDaNatureza()
        Dim Textos = Programa.Executar(AddressOf Regra)
        Assert.False(Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Aberta: ") OrElse t.StartsWith("Falha: ")), String.Join(vbLf, Textos))
        Dim Observacoes = Textos.Single(Function(t) t.StartsWith("Observações: ")).Substring(13)
        Assert.Contains("ICMS 18,00% SOBRE 50,00: 9,00. ST 0,0000%", Observacoes)
        Assert.Contains("ICMS 0,00% SOBRE 8,00: 0,00. ST 0,0000%", Observacoes)
        Assert.Contains("Gravadas: DS_OBS " & Observacoes, Textos)
    End Sub

End Class
