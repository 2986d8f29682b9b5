' Runs the FCI file for company 1, branch 1 over October 2025 without showing the form, invoking
' its non-public btn_Executar_Click through reflection. Beforehand the test adds product 9101 and
' gives it and seed product 1 FCI rows, with update dates inside the period. After the call it
' removes those rows and checks FCI.txt's branch record, its two 5020 records and the 5990 line.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' frm_Exportar_FCI's file for branch 1 of the seed company, run as its Executar button runs it.
Public Class FciTests

    Public Sub New()
        ' pt-BR also makes the values print with a comma, as in 10,00 and 45,00.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ' Two products with an FCI, changed in October 2025, give two 5020 records with their sale
    ' value, imported parcel and coefficient; the branch's record 0010 carries its address.
    <Fact>
    Public Sub Exportacao_GravaRegistro5020DeCadaProdutoComFCI()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_fci")
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        ' Clears FCI rows and the product a previous run may have left before inserting them
        ' again.
        Executar("DELETE FROM DBO.TBL_MATERIAIS_FCI WHERE CD_MATERIAL IN (?, ?)", 1, 9101)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = ?", 9101)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_CODBARRA, CD_UNIDADE, CD_NCM, VL_VENDA, DT_ATUALIZACAO) VALUES (?, 'PECA IMPORTADA', '7890000000017', 1, '84099190', 200, '2025-10-20')", 9101)
        Executar("UPDATE DBO.TBL_MATERIAIS SET DT_ATUALIZACAO = '2025-10-05' WHERE CD_MATERIAL = ?", 1)
        ' Expected coefficients are the imported parcel over the sale value as a percentage: 4 /
        ' 10 = 40,00 and 90 / 200 = 45,00.
        Executar("INSERT INTO DBO.TBL_MATERIAIS_FCI (CD_MATERIAL, CD_EMPRESA, CD_FILIAL, NR_FCI, VL_PARCELA_IMPORTADA) VALUES (?, 1, 1, 'A1', 4), (?, 1, 1, 'B2', 90)", 1, 9101)

        Using New FechaMensagens
            Dim tela As New frm_Exportar_FCI
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/10/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/10/2025"
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            ' NonPublic and Instance are needed to find the handler; it is invoked with a null
            ' sender and empty arguments, as a click would pass them.
            tela.GetType().GetMethod("btn_Executar_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, {Nothing, EventArgs.Empty})
        End Using
        ' Cleanup runs right after the click, before any assertion, so a failing check leaves no
        ' FCI rows behind.
        Executar("DELETE FROM DBO.TBL_MATERIAIS_FCI WHERE CD_MATERIAL IN (?, ?)", 1, 9101)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = ?", 9101)

        ' Index 2 holds the branch's 0010 record; the 5020 lines are picked by prefix, in the
        ' order they are written.
        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "FCI.txt"))
        Assert.Equal("0010|11222333000181|EMPRESA PADRAO|ISENTO|PRACA DA SE - 1|01001000|SAO PAULO|SP", linhas(2))
        Assert.Equal({"5020|PRODUTO PADRAO|21069090|1|7891234567895|UN|10,00|4,00|40,00",
                      "5020|PECA IMPORTADA|84099190|9101|7890000000017|UN|200,00|90,00|45,00"}, linhas.Where(Function(l) l.StartsWith("5020")).ToArray())
        Assert.Contains("5990|4", linhas)
    End Sub

End Class
