Imports System.IO
Imports Xunit

''' <summary>
''' The PAF-ECF's Menu Fiscal on the fiscal-printer tills (EcfTests.NoCaixa: frm_Principal shown as
''' frm_Logon shows it once the licence is granted): a day of two receipts and its Z reduction, then
''' each file of the menu, read back from PafEcf; on model 1 the printer of stubs/ecf-printer, on
''' model 10 the vendor DLL's own device, started again in the middle of the day.
''' </summary>
Public Class MenuFiscalTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Shared ReadOnly Pasta As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PafEcf")

    ' A window of the Menu Fiscal, filled and confirmed as the user does, from its menu item, then
    ' closed. Each window then opens its file with the program the system gives .txt files
    ' (Process.Start): this machine has none, and Espelho MFD lets that error through.
    Private Shared Sub Gerar(Principal As Form, Menu As String, Janela As String, Preencher As Action(Of Form))
        EcfTests.Responder(Janela, Sub(f)
                                       Try
                                           Preencher(f)
                                           CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                       Finally
                                           If Not f.IsDisposed Then f.Close()
                                       End Try
                                   End Sub)
        CType(VendaTests.Membro(Principal, Menu), ToolStripMenuItem).PerformClick()
        ' The file the window wrote (the newest of PafEcf), each line after the window's name.
        Dim Arquivo = New DirectoryInfo(Pasta).GetFiles("*.txt").OrderBy(Function(a) a.LastWriteTimeUtc).Last()
        For Each Linha In File.ReadAllLines(Arquivo.FullName)
            Programa.Anotar(Janela & ": " & Linha)
        Next
    End Sub

    Private Shared Sub Datas(f As Form, Inicial As String, Final As String)
        f.Controls.Find(Inicial, True).Single().Text = Today.ToString("dd/MM/yyyy")
        f.Controls.Find(Final, True).Single().Text = Today.ToString("dd/MM/yyyy")
    End Sub

    Private Shared Sub Marcar(f As Form, ParamArray Nomes() As String)
        For Each Nome In Nomes
            CType(f.Controls.Find(Nome, True).Single(), CheckBox).Checked = True
        Next
    End Sub

    Private Shared Sub Clicar(Principal As Form, Menu As String)
        CType(VendaTests.Membro(Principal, Menu), ToolStripMenuItem).PerformClick()
    End Sub

    ' The files of the Menu Fiscal by date, after the day's reduction.
    Private Shared Sub MenuFiscal(Principal As Form)
        If Directory.Exists(Pasta) Then Directory.Delete(Pasta, True)
        Directory.CreateDirectory(Pasta)
        Gerar(Principal, "mnu_Fiscal_EspelhoMFD", "frm_Espelho_MFD", Sub(f)
                                                                        CType(f.Controls.Find("X_Data", True).Single(), RadioButton).Checked = True
                                                                        Datas(f, "txt_Inicial", "txt_Final")
                                                                    End Sub)
        Gerar(Principal, "mnu_Fiscal_ArqMFD", "frm_Arquivo_MFD", Sub(f)
                                                                End Sub)
        Gerar(Principal, "mnu_Fiscal_ARQUIVO_LMF", "frm_Arquivo_MF", Sub(f)
                                                                    End Sub)
        Gerar(Principal, "mnu_Fiscal_Arq_AC_1704", "frm_ArqAC_1704", Sub(f)
                                                                        CType(f.Controls.Find("X_Data", True).Single(), RadioButton).Checked = True
                                                                        Datas(f, "txt_DtInicial", "txt_DtFinal")
                                                                        Marcar(f, "X_GerarArquivo_CotepeMFD")
                                                                    End Sub)
        Gerar(Principal, "mnu_Outras_Funcoes_Leitura_Memoria_Total", "frm_MemoriaFical_Total", Sub(f)
                                                                                                  CType(f.Controls.Find("X_Data", True).Single(), RadioButton).Checked = True
                                                                                                  CType(f.Controls.Find("X_GerarArquivo", True).Single(), RadioButton).Checked = True
                                                                                                  Datas(f, "txt_DtInicial", "txt_DtFinal")
                                                                                              End Sub)
    End Sub

    ' Model 1: a receipt of 10,00 whose item surcharge (Ctrl+A) and discount (Ctrl+D) are given and
    ' cancelled (Shift+A, Shift+D), with the CPF and name typed (Shift+I), paid with 20,00; one of
    ' 5,00; a non-fiscal receipt cancelled; daylight time programmed, checked and taken off; Leitura X and Redução Z; then the Menu Fiscal, the
    ' printer's status, the last Z's date, brand and model, and a sale tried again.
    Private Shared Sub DiaModelo1(Principal As prj_PDV.frm_Principal)
        Dim Cupons = "SELECT CD_PDV FROM DBO.TBL_PDV WHERE TRIM(NR_SERIE) = 'BE030123456789012345'"
        Try
            VendaCompletaTests.Ler(Principal, "7891234567895")
            For Each Ajuste In {Keys.A, Keys.D}
                EcfTests.Responder("frm_Descontos_Acrescimo_Item", Sub(f)
                                                                      f.Controls.Find("txt_NrItem", True).Single().Text = "1"
                                                                      CType(f.Controls.Find("X_DescValor", True).Single(), RadioButton).Checked = True
                                                                      f.Controls.Find("txt_Desconto", True).Single().Text = "0,50"
                                                                      CType(f.Controls.Find("Cmd_Confirmar", True).Single(), Button).PerformClick()
                                                                  End Sub)
                VendaCompletaTests.Pressionar(Principal, Keys.Control Or Ajuste)
                EcfTests.Responder("frm_Cancela_Descontos_Acrescimo_Item", Sub(f)
                                                                              f.Controls.Find("txt_NrItem", True).Single().Text = "1"
                                                                              CType(f.Controls.Find("Cmd_Confirmar", True).Single(), Button).PerformClick()
                                                                          End Sub)
                VendaCompletaTests.Pressionar(Principal, Keys.Shift Or Ajuste)
            Next
            EcfTests.Responder("frm_Informar_CPF", Sub(f)
                                                      f.Controls.Find("txt_NrCNPJ", True).Single().Text = "52998224725"
                                                      f.Controls.Find("txt_Nome", True).Single().Text = "JOAO"
                                                      CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                                  End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Shift Or Keys.I)
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "20,00")
            VendaCompletaTests.Ler(Principal, "7891234567901")
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "5,00")
            VendaTests.AnotarLinhas("Cupom: ", "SELECT VL_TOTAL_CUPOM, VL_TROCO, NR_CPFCNPJ FROM DBO.TBL_PDV WHERE CD_PDV IN (" & Cupons & ") ORDER BY CD_PDV")
            ' A non-fiscal receipt cancelled (Shift+F10), on the authorisation of a user who may.
            EcfTests.Responder("frm_Autoriza_Credito", Sub(f)
                                                          f.Controls.Find("txt_Usuario", True).Single().Text = "ADMIN"
                                                          f.Controls.Find("txt_Senha", True).Single().Text = "admin"
                                                          CType(f.Controls.Find("cmd_Confirmar", True).Single(), Button).PerformClick()
                                                      End Sub)
            Programa.Sim.Add("DESEJA CANCELAR O COMPROVANTE NÃO FISCAL?")
            VendaCompletaTests.Pressionar(Principal, Keys.Shift Or Keys.F10)
            Programa.Anotar("NC: " & CType(VendaTests.Membro(Principal, "lbl_Produto"), Label).Text)
            VendaTests.AnotarLinhas("NC: ", "SELECT NR_COO FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE DS_ORIGEM = 'NC' AND TRIM(NR_SERIE) = 'BE030123456789012345'")
            Programa.Sim.Add("A PROGRAMAÇÃO DO HORÁRIO DE VERÃO SERÁ" & vbCrLf & " REALIZADA SOMENTE APÓS UMA REDUÇÃO Z. " & vbCrLf &
                             "PARA DESPROGRAMAR, SOMENTE 1 (UMA) HORA APÓS A " & vbCrLf & "REDUÇÃO Z E NÃO PODE TER HAVIDO MOVIMENTO " &
                             "NA IMPRESSORA NESSE PERÍODO." & vbCrLf & vbCrLf & "CONFIRMA A PROGRAMAÇÃO?")
            ' Daylight time programmed, checked, and taken off again.
            Clicar(Principal, "mnu_Programar_ECF_Horario_Verao")
            Clicar(Principal, "mnu_Programar_ECF_Verifica_Horario_Verao")
            Clicar(Principal, "mnu_Programar_ECF_Horario_Verao")
            EcfTests.LeituraXEReducaoZ(Principal, Sub()
                                                      ' The Z's PAF-ECF file, before the menu's files.
                                                      For Each Linha In File.ReadAllLines(New DirectoryInfo(Pasta).GetFiles("*.txt").OrderBy(Function(a) a.LastWriteTimeUtc).Last().FullName)
                                                          Programa.Anotar("PAF: " & Linha.TrimStart(ChrW(&HFEFF)))
                                                      Next
                                                      VendaTests.AnotarLinhas("Z: ", "SELECT VL_TOTAL_BRUTO, VL_ICMS_ACRESCIMO, VL_ICMS_DESCONTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE TRIM(NR_SERIE) = 'BE030123456789012345' AND DT_MOVIMENTO = CURRENT_DATE")
                                                      MenuFiscal(Principal)
                                                      ' The complete reading's Cotepe MFD file, by the day's reduction number.
                                                      Gerar(Principal, "mnu_Outras_Funcoes_Leitura_Memoria_Total", "frm_MemoriaFical_Total", Sub(f)
                                                                                                                                                CType(f.Controls.Find("X_Reducao", True).Single(), RadioButton).Checked = True
                                                                                                                                                CType(f.Controls.Find("X_Completa", True).Single(), RadioButton).Checked = True
                                                                                                                                                f.Controls.Find("txt_DtInicial", True).Single().Text = "1"
                                                                                                                                                f.Controls.Find("txt_DtFinal", True).Single().Text = "1"
                                                                                                                                                Marcar(f, "X_GerarArquivo_CotepeMFD")
                                                                                                                                            End Sub)
                                                      For Each Menu In {"mnu_Programar_ECF_StatusDaImpressora", "mnu_Programar_ECF_Data_Ultimo_Movimento_RZ", "mnu_Programar_ECF_VerificaReducaoZPendente", "mnu_Programar_ECF_RetornaModeloMarcaECF"}
                                                          Clicar(Principal, Menu)
                                                      Next
                                                      Programa.Anotar("Depois da Z")
                                                      VendaCompletaTests.Ler(Principal, "7891234567895")
                                                  End Sub)
        Finally
            Programa.Sim.Clear()
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (" & Cupons & ")")
            Next
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE")
        End Try
    End Sub

    <Fact>
    Public Sub Modelo1_ReducaoZEOsArquivosDoMenuFiscal()
        Dim Textos = EcfTests.NoCaixa(1, "BE030123456789012345", "MenuFiscalTests.DiaModelo1")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Exceção: ") AndAlso Not t.Contains("Process.Start"))
        Assert.Equal({"Cupom: VL_TOTAL_CUPOM 10,00, VL_TROCO 10,00, NR_CPFCNPJ 529.982.247-25", "Cupom: VL_TOTAL_CUPOM 5,00, VL_TROCO 0,00, NR_CPFCNPJ 000.000.000-00"}, Textos.Where(Function(t) t.StartsWith("Cupom: ")))
        Assert.Contains("RELÓGIO DA IMPRESSORA PROGRAMADO PARA HORÁRIO DE VERÃO!", Textos)
        ' The surcharge and discount given and cancelled leave the day as if never given.
        Assert.Contains("Z: VL_TOTAL_BRUTO 15,00, VL_ICMS_ACRESCIMO 0,00, VL_ICMS_DESCONTO 0,00", Textos)
        Dim Paf = Textos.Where(Function(t) t.StartsWith("PAF: ")).Select(Function(t) t.Substring(5)).ToList()
        ' R04: the typed buyer; A2: the cash less the change.
        Assert.Equal({"JOAO".PadRight(40) & "00052998224725"}, Paf.Where(Function(l) l.StartsWith("R04") AndAlso l.Contains("JOAO")).Select(Function(l) l.Substring(l.Length - 54)))
        Assert.Equal({"000000001000", "000000000500"}, Paf.Where(Function(l) l.StartsWith("A2")).Select(Function(l) l.Substring(l.Length - 12)))
        ' The cancellation reached the printer, a document of its own, which the till records.
        Assert.Contains("NC: Recebimento Não Fiscal Cancelado!", Textos)
        Assert.Contains("NC: NR_COO 3,00", Textos)
        ' Each file holds the day's documents: the two receipts (COO 1 and 2), the cancellation, the X reading and the Z (CRZ 1).
        For Each Janela In {"frm_Espelho_MFD", "frm_Arquivo_MFD"}
            Assert.Contains(Textos, Function(t) t.StartsWith(Janela & ": --") AndAlso t.Contains("COO:000000001 CUPOM FISCAL"))
            Assert.Contains(Textos, Function(t) t.StartsWith(Janela & ": ") AndAlso t.Contains("CPF/CNPJ CONSUMIDOR: 529.982.247-25"))
            Assert.Contains(Textos, Function(t) t.StartsWith(Janela & ": --") AndAlso t.Contains("COO:000000003 COMPROVANTE NAO FISCAL CANCELADO"))
            Assert.Contains(Textos, Function(t) t.StartsWith(Janela & ": --") AndAlso t.Contains("COO:000000005 REDUCAO Z"))
        Next
        Assert.Contains(Textos, Function(t) t.StartsWith("frm_ArqAC_1704: E14000000002") AndAlso t.EndsWith("CUPOM FISCAL CCF:000002 "))
        ' By reduction number, the Cotepe MFD file of the complete reading covers the reduction's day.
        Assert.Contains(Textos, Function(t) t.StartsWith("frm_MemoriaFical_Total: E14000000002") AndAlso t.EndsWith("CUPOM FISCAL CCF:000002 "))
        For Each Janela In {"frm_Arquivo_MF", "frm_MemoriaFical_Total"}
            Assert.Contains(Textos, Function(t) t.StartsWith(Janela & ": CRZ 0001 COO 000005 MOVIMENTO " & Today.ToString("dd/MM/yy") & " GT 15,00 F 15,00 DESCONTO 0,00 ACRESCIMO 0,00"))
        Next
        ' The printer's status, its last Z's date, no Z pending, its model; no sale after the Z.
        Assert.Contains("JÁ HOUVE REDUÇÃO Z.", Textos)
        Assert.Contains("DATA ÚLTIMA REDUÇÃO Z: " & Today.ToString("dd/MM/yy"), Textos)
        Assert.Contains("MARCA/MODELO DA IMPRESSORA: " & vbCrLf & "PRIRIRO MP-4000 TH", Textos)
        Assert.Contains("REDUÇÃO Z JÁ EMITIDA!", Textos)
        Dim Depois = Textos.SkipWhile(Function(t) t <> "Depois da Z").ToList()
        Assert.Contains(Depois, Function(t) t.Contains("ErroReducaoZBloqueada"))
    End Sub

    ' Model 10, first start: a receipt of 10,00 paid with 20,00.
    Private Shared Sub VendaModelo10(Principal As prj_PDV.frm_Principal)
        VendaCompletaTests.Ler(Principal, "7891234567895")
        VendaCompletaTests.Pressionar(Principal, Keys.F5)
        VendaCompletaTests.Pagar(Principal, "1 - ", "20,00")
    End Sub

    ' Model 10, started again after its Z: a product read, and the receipts the till opened.
    Private Shared Sub TentarVender(Principal As prj_PDV.frm_Principal)
        Dim Cupons = "SELECT CD_PDV FROM DBO.TBL_PDV WHERE TRIM(NR_SERIE) = 'PRIRIRO0000000000001'"
        Try
            VendaCompletaTests.Ler(Principal, "7891234567895")
            VendaTests.AnotarLinhas("Abertos: ", "SELECT COUNT(*) AS CUPONS FROM (" & Cupons & ") C")
        Finally
            For Each Tabela In {"TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (" & Cupons & ")")
            Next
        End Try
    End Sub

    ' Model 10, started again: a receipt of 5,00, Leitura X and Redução Z, the Menu Fiscal and CAT52.
    Private Shared Sub ReducaoModelo10(Principal As prj_PDV.frm_Principal)
        Dim Cupons = "SELECT CD_PDV FROM DBO.TBL_PDV WHERE TRIM(NR_SERIE) = 'PRIRIRO0000000000001'"
        Try
            VendaCompletaTests.Ler(Principal, "7891234567901")
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "5,00")
            EcfTests.LeituraXEReducaoZ(Principal, Sub()
                                                      MenuFiscal(Principal)
                                                      Gerar(Principal, "mnu_Outras_Funcoes_NotaFiscalPaulista", "frm_CAT52", Sub(f) Datas(f, "txt_Inicial", "txt_Final"))
                                                  End Sub)
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (" & Cupons & ")")
            Next
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE")
        End Try
    End Sub

    <Fact>
    Public Sub Modelo10_ReiniciadoNoDiaReduzODiaTodoEGeraOsArquivos()
        Try
            Dim Venda = EcfTests.NoCaixa(10, "PRIRIRO0000000000001", "MenuFiscalTests.VendaModelo10", True)
            Dim Textos = EcfTests.NoCaixa(10, "PRIRIRO0000000000001", "MenuFiscalTests.ReducaoModelo10", True)
            Dim Reinicio = EcfTests.NoCaixa(10, "PRIRIRO0000000000001", "MenuFiscalTests.TentarVender", True)
            Assert.DoesNotContain(Venda.Concat(Textos), Function(t) t.StartsWith("Exceção: ") AndAlso Not t.Contains("Process.Start"))
            ' The whole day's 15,00, the receipt of the first start with it.
            Assert.Contains("Totais: NR_CONTADOR_CUPOM_FISCAL 2,00, VL_TOTAL_BRUTO 15,00, VL_TOTAL_GERAL 15,00, VL_ICMS_SUBSTITUICAO_TRIBUTARIA 15,00, VL_VENDA_LIQUIDA 15,00", Textos)
            For Each Janela In {"frm_Espelho_MFD", "frm_Arquivo_MFD"}
                Assert.Contains(Textos, Function(t) t.StartsWith(Janela & ": --") AndAlso t.Contains("CUPOM FISCAL CCF:000001"))
                Assert.Contains(Textos, Function(t) t.StartsWith(Janela & ": --") AndAlso t.Contains("REDUCAO Z"))
            Next
            For Each Janela In {"frm_ArqAC_1704", "frm_CAT52"}
                Assert.Contains(Textos, Function(t) t.StartsWith(Janela & ": E14") AndAlso t.EndsWith("CUPOM FISCAL CCF:000002"))
            Next
            For Each Janela In {"frm_Arquivo_MF", "frm_MemoriaFical_Total"}
                Assert.Contains(Textos, Function(t) t.StartsWith(Janela & ": CRZ 0002 ") AndAlso t.Contains(" VENDA BRUTA 15,00 "))
            Next
            ' Started again on the day of its Z, the till is closed and sells nothing.
            Assert.Contains("Caixa bloqueado por Redução Z.", Reinicio)
            Assert.Contains("Abertos: CUPONS 0,00", Reinicio)
        Finally
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../db/ConfigECF.txt"), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ConfigECF.txt"), True)
        End Try
    End Sub

End Class
