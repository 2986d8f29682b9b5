' Runs the Nota Fiscal Paulista export screen end to end against the database. It seeds one
' customer, two issued notes and one billing note under fixed codes. It searches March 2019 and
' runs Executar twice, first with nothing ticked and then with every row but the first ticked. It
' then searches an empty month. A timer answers each modal window with Yes and records its text.
' Limpar removes the seeded rows both before seeding and in Finally. All assertions run after
' cleanup, on the captured grid, the single exported file and the message snapshots.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' The Nota Fiscal Paulista export of sale and other notes (frm_Exportar_Nota_Paulista), opened as the host
' opens it (Conexao.Conectar), searched and exported as a user does, its question answered Yes.
Public Class NotaPaulistaTests

    Public Sub New()
        ' The expected file uses comma decimals ("25,00") and dd/MM dates, and the dates typed
        ' into the boxes are dd/MM/yyyy, so the test depends on this culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ''' <summary>
    ''' Deletes dependent rows before their header rows: instalments and items before issued notes,
    ''' and messages, instalments, services and items before the billing header. Only constants from
    ''' the array are concatenated into the SQL.
    ''' </summary>
    Private Shared Sub Limpar()
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS WHERE CD_NOTA IN (?, ?)", 9801, 9802)
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA IN (?, ?)", 9801, 9802)
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA IN (?, ?)", 9801, 9802)
        For Each tabela In {"TBL_NOTAS_FATURAMENTO_MENSAGENS", "TBL_NOTAS_FATURAMENTO_PARCELAS", "TBL_NOTAS_FATURAMENTO_SERVICOS", "TBL_NOTAS_FATURAMENTO_ITENS", "TBL_NOTAS_FATURAMENTO"}
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_LANCAMENTO = ?", 9803)
        Next
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9801)
    End Sub

    ' A sale note with a service and two other notes of March 2019 to one customer: the grid lists
    ' the three, newest first; with none ticked Executar refuses, with all but the newest ticked the
    ' file holds the header, each ticked note's 20 to 60 records with its values (the sale note's
    ' with the issuer's municipal registration, an exit though issued in contingency), and the counts; a month with no notes lists none,
    ' and Executar then says so.
    <Fact>
    Public Sub Exportacao_NotaDeVendaEDuasOutrasNotas_GravaRegistrosComValores()
        Dim sessao = ConexaoTests.Sessao("frm_Exportar_Nota_Paulista", "01/03/2019 a 31/03/2019")
        ' Assigned before Limpar and the first Executar call, so the cleanup and the seeding go
        ' through the session's main connection.
        Variaveis.CnBanco = sessao.CnBanco_Principal
        Limpar()
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, NR_IE, DS_ENDERECO, NR_NUMERO, DS_BAIRRO, NR_CEP, CD_CIDADE, NR_TELEFONE) " &
                 "VALUES (?, 'CLIENTE PAULISTA LTDA', '33.444.555/0001-66', '123.456.789.110', 'RUA AUGUSTA', 500, 'CONSOLACAO', '01305-000', 3550308, '11-3222-1111')", 9801)
        ' Note 801 has an exit time, freight 9 and weights 10/11, which show up in its 50 record.
        ' Note 802 has a NULL exit; it is listed but unticked at export, so it never reaches the
        ' file.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CLIENTE, CD_TIPODOCUMENTO, CD_SERIE_NF, CD_STATUS, NR_DOCUMENTO, DT_EMISSAO, DT_SAIDA, " &
                 "CD_FRETE, VL_BASE_ICMS, VL_ICMS, VL_PRODUTOS, VL_TOTAL, NR_PESO_LIQUIDO, NR_PESO_BRUTO, DS_OBS, CD_CARTEIRA, CD_FORMA_PAGAMENTO) " &
                 "VALUES (9801, 1, 1, 9801, 9801, 1, 1, 2, 801, '2019-03-11 10:00', '2019-03-11 11:00', 9, 200, 36, 200, 200, 10, 11, 'ENTREGA NA PORTARIA', 1, 1), " &
                 "(9802, 1, 1, 9801, 9801, 1, 1, 2, 802, '2019-03-20 15:30', NULL, 9, 90.5, 16.29, 90.5, 90.5, 0, 0, NULL, 1, 1)")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_CFOP, DS_NATUREZA, DS_SITTRIBUTARIA, AL_ICMS) " &
                 "VALUES (9801, 1, 1, 'PARAFUSO', 'UN', 4, 50, 200, '5.102', 'VENDA DE MERCADORIA', '00', 18), (9802, 1, 1, 'PARAFUSO', 'UN', 1, 90.5, 90.5, '5.102', 'VENDA DE MERCADORIA', '00', 18)")
        ' Entity 1's municipal registration is the "1234567" that follows "5102||" in the billing
        ' note's 20 record.
        Executar("UPDATE DBO.TBL_ENTIDADES SET NR_INSCMUNICIPAL = ? WHERE CD_ENTIDADE = ?", "1234567", 1)
        ' DT_SAIDA's date and HR_SAIDA's time combine into "15/03/2019 16:45:00". The total of 55
        ' is 25 of products plus 30 of services.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_SERIE_NF, CD_STATUS, NR_DOCUMENTO, DT_EMISSAO, DT_SAIDA, HR_SAIDA, " &
                 "CD_FRETE, VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_PRODUTOS, VL_FRETE, VL_SEGURO, VL_DESCONTO, VL_IPI, VL_OUTRAS, VL_SERVICOS, VL_TOTAL, DS_OBS, NR_TIPO_NFE) " &
                 "VALUES (9803, 1, 1, 9801, 1, 2, 803, '2019-03-15 14:00', '2019-03-15', '2019-03-15 16:45', 0, 25, 4.5, 0, 0, 25, 0, 0, 0, 0, 0, 30, 55, 'MONTAGEM NO LOCAL', 5)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_CFOP, DS_NATUREZA, DS_SITTRIBUTARIA, AL_ICMS, AL_IPI, VL_IPI) " &
                 "VALUES (9803, 1, 20, 'PARAFUSO SEXTAVADO', 'UN', 10, 2.5, 25, '5.102', 'VENDA DE MERCADORIA', '00', 18, 0, 0)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS (CD_LANCAMENTO, CD_ITEM, CD_SERVICO, DS_SERVICO, NR_QUANTIDADE, VL_TOTAL, DS_CFOP, DS_NATUREZA) VALUES (9803, 1, 1, 'MONTAGEM', 1, 30, '5.933', 'PRESTACAO DE SERVICO')")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_PARCELAS (CD_LANCAMENTO, CD_ITEM, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA) VALUES (9803, 1, 1, '2019-04-15', 55)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_MENSAGENS (CD_LANCAMENTO, CD_MENSAGEM, DS_MENSAGEM) VALUES (9803, 1, 'PEDIDO 77')")
        ' Both instalments are concatenated into one 60 record: "Nro: 1 ... 100,0000Nro: 2 ...
        ' 100,0000 ".
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_PARCELAS (CD_NOTA, CD_ITEM, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA) VALUES (9801, 1, 1, '2019-04-10', 100), (9801, 2, 2, '2019-05-10', 100)")

        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_nota_paulista")
        ' The folder is emptied so that GetFiles(pasta).Single() sees only this run's file. The
        ' empty-month Executar must therefore write nothing, or Single fails.
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)
        Dim mensagens As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread inside a modal dialog's message loop, which
        ' lets it answer dialogs that PerformClick is blocked on.
        Dim respostas As New Timer With {.Interval = 50}
        AddHandler respostas.Tick, Sub()
                                       ' OpenForms is copied first because setting DialogResult
                                       ' closes the modal form, and that changes the collection.
                                       For Each janela As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If janela.Modal Then
                                               ' If a modal form has no msgbox_text field, ?.
                                               ' yields Nothing, and that is what gets recorded.
                                               mensagens.Add(CStr(janela.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(janela)))
                                               janela.DialogResult = DialogResult.Yes
                                           End If
                                       Next
                                   End Sub
        respostas.Start()
        Dim listadas, nenhuma, vazia As List(Of String)
        Try
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            Assert.Equal("frm_Exportar_Nota_Paulista", tela.Name)
            Dim menu = Campo(Of ToolStrip)(tela, "bar_Menu")
            Dim grade = Campo(Of DataGridView)(tela, "dgv_Nota")
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/03/2019"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/03/2019"
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            menu.Items("btn_Pesquisar").PerformClick()
            ' Rows are read right after the search, newest first: 802 (20/03), 803 (15/03), 801
            ' (11/03).
            listadas = grade.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("DS_ORIGEM").Value & " " & r.Cells("NR_DOCUMENTO").Value & " " & r.Cells("DS_CLIENTE").Value)).ToList()
            menu.Items("btn_Executar").PerformClick()
            ' PerformClick returns only after the timer has answered the dialog, so the warning is
            ' already in mensagens when this snapshot is taken.
            nenhuma = mensagens.ToList()
            menu.Items("btn_Todos").PerformClick()
            ' Unticking row 0 removes note 802, leaving 803 and 801 in grid order. This is why the
            ' file holds exactly two 20 records, 803's first.
            grade.Rows(0).Cells("X_TRANSMITIR").Value = False
            menu.Items("btn_Executar").PerformClick()

            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/01/2018"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/01/2018"
            menu.Items("btn_Pesquisar").PerformClick()
            ' This snapshot is taken before Executar, so mensagens.Skip(vazia.Count) afterwards
            ' holds only what that last click showed.
            vazia = mensagens.ToList()
            menu.Items("btn_Executar").PerformClick()
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        Finally
            ' The timer stops before Limpar. Cleanup runs even when a step above throws.
            respostas.Stop()
            Limpar()
            sessao.CnBanco_Principal.Close()
        End Try

        Assert.Equal({"NFO 802 CLIENTE PAULISTA LTDA", "NFV 803 CLIENTE PAULISTA LTDA", "NFO 801 CLIENTE PAULISTA LTDA"}, listadas)
        ' The recipient appears with digits only: the CNPJ, CEP, phone and IE lose their
        ' separators. The 803 record takes Mid(destinatario, 3), which drops the two leading pipes
        ' because the municipal registration already fills that position.
        Dim destinatario = "|||33444555000166|CLIENTE PAULISTA LTDA|RUA AUGUSTA|500||CONSOLACAO|SAO PAULO|SP|01305000|BRASIL|1132221111|123456789110"
        ' The 90 trailer counts five record types at "00002" each, one record of each type per
        ' exported note.
        Assert.Equal({"10|1,00|11222333000181|01/03/2019|31/03/2019",
                      "20|I||VENDA DE MERCADORIA|1|803|15/03/2019 14:00:00|15/03/2019 16:45:00|1|5102||1234567" & Mid(destinatario, 3),
                      "30|20|PARAFUSO SEXTAVADO|73181500|UN|10,0000|2,5000|25,00|000|18,00|0,0000|0,0000",
                      "40|25,00|4,50|0,0000|0,0000|25,0000|0,0000|0,0000|0,0000|0,0000|0,0000|55,00||||",
                      "50|0||||||||||||||",
                      "60|Nro: 1 Venc.: 15/04/2019 Valor: 55,0000 |PEDIDO 77|MONTAGEM NO LOCAL",
                      "20|I||VENDA DE MERCADORIA|1|801|11/03/2019 10:00:00|11/03/2019 11:00:00|1|5102" & destinatario,
                      "30|1|PARAFUSO|21069090|UN|4,0000|50,0000|200,00|000|18,00|0|0",
                      "40|200,00|36,00|0|0|200,0000|0|0|0,0000|0|0|200,00||||",
                      "50|9|||||||||||||10,0000|11,0000",
                      "60|Nro: 1 Venc.: 10/04/2019 Valor: 100,0000Nro: 2 Venc.: 10/05/2019 Valor: 100,0000 ||ENTREGA NA PORTARIA",
                      "90|00002|00002|00002|00002|00002"}, File.ReadAllLines(Directory.GetFiles(pasta).Single()))
        ' With nothing ticked, Executar shows exactly one message and writes no file.
        Assert.Equal({"Atenção! Nenhuma Nota-Fiscal foi Pesquisada/Selecionada!"}, nenhuma)
        Assert.Equal("Atenção! Nenhuma Nota-Fiscal foi Pesquisada/Selecionada!", mensagens.Skip(vazia.Count).Single())
    End Sub

End Class
