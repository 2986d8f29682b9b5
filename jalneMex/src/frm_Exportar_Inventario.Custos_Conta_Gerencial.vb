' Builds a per-user cost snapshot in DBO.TMP_CUSTOS and exports it as a pipe-delimited text file
' grouped by management account (CD_CONTA_GERENCIAL). Custos_Conta_Gerencial first builds one
' WHERE fragment from the branch, company and date fields. It then deletes the caller's previous
' snapshot rows and copies rows from each SRE_CUSTOS_* source, tagging each source in DS_ORIGEM
' and routing its VL_CUSTO into either VL_ENTRADA or VL_SAIDA. Next it writes per-classification
' totals back into the snapshot, and finally walks the snapshot account by account, writing
' header, detail, account-total and grand-total lines to the file. Every read, update and delete
' on TMP_CUSTOS filters by CD_USUARIO and every insert stamps it, so each step reads only what the
' earlier steps of the same call wrote for this user. Progress is reported through frm_Principal's
' status text, the loading indicator and, at the end, entries in the form's TreeView.
Imports System.Drawing.Printing
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO

Imports nMivorio.Utils
Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Start time of the current run. It is set at the top of Custos_Conta_Gerencial and subtracted
    ''' from the end time to report elapsed seconds in the log.
    ''' </summary>
    Private Dt_Hora_Inicial As DateTime

#Region "Rotina Exportar"

    ''' <summary>
    ''' Runs the whole export in one pass and returns nothing; its results are the text file named
    ''' in Ds_Nome_Arquivo and the log lines. Any exception from the SQL, the number or date
    ''' parsing, or the file I/O lands in the single Catch. A failure part-way through can therefore
    ''' leave this user's snapshot partly filled, and it stays that way until the next run deletes
    ''' it.
    ''' </summary>
    Public Sub Custos_Conta_Gerencial()
        ' Left as Nothing until the file is created, which lets the Catch tell whether there is a
        ' writer to close.
        Dim sw As StreamWriter
        Try
            ' Shows the loading indicator. Each exit path (no data, success, error) calls
            ' Loading_Fim to hide it again.
            Call Loading_Inicia()
            Dt_Hora_Inicial = Now

            ' Because this local is Static, it keeps its value across calls. It is overwritten
            ' with Now before it is read, so a value left from an earlier run never reaches the
            ' log.
            Static Dt_Hora_Final As DateTime = DateTime.MinValue
            Dim Dt_Diferenca As TimeSpan

            'Declaracao de Variaveis
            Dim Ds_Query As String = String.Empty

            'Zerar Valores Referentes Ultimo Processamento
            Progress_Bar.Minimum = 0
            ' Progress_Bar.Maximum is set further down, once the number of management accounts is
            ' known.
            Progress_Bar.Value = 0

            ' Ds_Query is reused. Here it holds the branch/company fragment that is appended to
            ' both date filters; later it holds the text of each SELECT run against the snapshot.
            Ds_Query = ""

            ' An empty branch field adds no branch condition. When a branch is given, the fragment
            ' ends in AND so the company part can follow it.
            If Trim(txt_Filial.Text).Length > 0 Then
                ' CLng turns the text into a whole number before it is spliced into SQL. Text that
                ' is not numeric raises an exception, and the run ends in the Catch before any
                ' table is touched.
                Ds_Query = " (CD_FILIAL = " & CLng(Trim(txt_Filial.Text)) & ") AND "
            End If

            If Trim(txt_Empresa.Text).Length > 0 Then
                Ds_Query = Ds_Query & " (CD_EMPRESA = " & CLng(Trim(txt_Empresa.Text)) & ")"
            Else
                ' Whether or not a branch was given, the fragment needs a condition after the
                ' branch's trailing AND, so (1 = 1) stands in when no company is given. Example:
                ' branch 3 and no company gives " (CD_FILIAL = 3) AND  (1 = 1)"; with neither
                ' field filled the fragment is just " (1 = 1)".
                Ds_Query = Ds_Query & " (1 = 1)"
            End If

            'Rotina de Lancamento Diarios - FINANCEIRO
            Dim Rs_Filtro As String = String.Empty
            ' The two filters differ only in the date column they test. Rs_Filtro tests
            ' DT_LANCAMENTO and is used by most sources, while Rs_Filtro_Financeiro tests
            ' DT_PAGAMENTO and is used only by the two BAIXAS sources at the end.
            Dim Rs_Filtro_Financeiro As String = String.Empty

            ' Both date fields are parsed with CDate under the current culture and rewritten as
            ' yyyy-MM-dd, a fixed year-month-day order that does not depend on how the user typed
            ' the date. Text that is not a date makes CDate throw, which ends the run in the
            ' Catch. BETWEEN includes both limits. The converted limits are at midnight, so a
            ' DT_LANCAMENTO carrying a time later than midnight on the final day does not fall
            ' between them.
            Rs_Filtro = "(CD_LANCAMENTO > 0) AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND " & Ds_Query & ""
            ' Same shape as Rs_Filtro, including the branch/company fragment, but the period is
            ' tested against DT_PAGAMENTO.
            Rs_Filtro_Financeiro = "(CD_LANCAMENTO > 0) AND (DT_PAGAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND " & Ds_Query & ""

            '----------------------------------------------------------------------------------------
            'Alimento a Tabela Temporária com informações do Relatório
            '----------------------------------------------------------------------------------------
            'Limpo a Tabela Temporaria
            CnBanco.Execute("DELETE FROM DBO.TMP_CUSTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            ' The DELETE just above removes only this user's snapshot rows, so a rerun starts from
            ' an empty set while other users' rows stay. Each block that follows sets a status
            ' line, yields to the UI and runs one INSERT ... SELECT from one source.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Notas de Entrada."
            ' DoEvents lets the status label repaint before the next INSERT blocks the UI thread.
            ' It also processes any input the user makes on the form meanwhile.
            System.Windows.Forms.Application.DoEvents()
            ' Purchase invoice rows are tagged 'NFE' and their VL_CUSTO goes to VL_SAIDA. The
            ' column lists are matched by position, so the SELECT list must keep the same order
            ' and count as the INSERT list, with the user code first.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'NFE',     CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_COMPRAS_NOTAFISCAL_ENTRADA WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Notas de Venda."
            System.Windows.Forms.Application.DoEvents()
            ' Rows from this billing source are split by the sign of VL_CUSTO. Positive values are
            ' stored in VL_ENTRADA, tagged 'NFV'.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'NFV',     CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO  , DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_NOTAS_FATURAMENTO WHERE (" & Rs_Filtro & ") AND (VL_CUSTO > 0)")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Notas de Venda [Retenções]."
            System.Windows.Forms.Application.DoEvents()

            ' Negative costs from the same billing source become positive exits: VL_CUSTO * -1 is
            ' stored in VL_SAIDA, so -150 is stored as 150. Rows with VL_CUSTO = 0 match neither
            ' this INSERT nor the previous one, so they are not copied.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA,      DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'NFV',     CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO * -1, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_NOTAS_FATURAMENTO WHERE (" & Rs_Filtro & ") AND (VL_CUSTO < 0)")

            ' The instalment INSERTs below are the only ones whose column lists leave out
            ' CD_ITEM_PARCELA.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Titulos a Pagar - Parcelas."
            System.Windows.Forms.Application.DoEvents()
            ' Payable instalments are tagged 'CPP' and go to VL_SAIDA. CD_ITEM_PARCELA is not
            ' listed, so that column takes whatever the table supplies for an omitted column.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'CPP',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_COMPRAS_TITULOS_APAGAR_PARCELAS WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Títulos a Receber - Parcelas."
            System.Windows.Forms.Application.DoEvents()
            ' Receivable instalments are tagged 'CRP' and go to VL_ENTRADA. As with 'CPP',
            ' CD_ITEM_PARCELA is not listed.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'CRP',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO  , DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_TITULOS_ARECEBER_PARCELAS WHERE (" & Rs_Filtro & ")")

            '-----
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Lançamentos Diários Saídas."
            System.Windows.Forms.Application.DoEvents()
            ' Daily postings from the exit view are tagged 'CDS' and go to VL_SAIDA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'CDS',     CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_LANCAMENTOS_DIARIOS_SAIDA WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Lançamentos Diários Entradas."
            System.Windows.Forms.Application.DoEvents()
            ' Daily postings from the entry view are tagged 'CDE' and go to VL_ENTRADA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'CDE',     CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO  , DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_LANCAMENTOS_DIARIOS_ENTRADA WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Transferências entre Contas Correntes."
            System.Windows.Forms.Application.DoEvents()
            ' Transfers between current accounts are tagged 'TF', and all of them are written to
            ' VL_ENTRADA. No matching exit rows are inserted here, so whatever sign VL_CUSTO has
            ' in the source view is carried into VL_ENTRADA unchanged.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'TF',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO  , DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_TRANSFERENCIAS WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Notas Emitidas."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'NFO' go to VL_ENTRADA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'NFO',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO  , DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_NOTAS_EMITIDAS WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Ordem de Serviço."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'OS' go to VL_ENTRADA. The item-level rows from the
            ' 'ORDEM_SERVICO_ITENS' source further down are tagged 'OSP' and go to VL_SAIDA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'OS',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO  , DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_ORDEM_SERVICO WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - CTe."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'CTE' go to VL_ENTRADA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'CTE',     CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO  , DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_CTE WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - PDV."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'PDV' go to VL_ENTRADA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'PDV',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO  , DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_PDV WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - NF Entrada Produtos."
            System.Windows.Forms.Application.DoEvents()
            ' Item-level purchase rows also go to VL_SAIDA, with the same 'NFE' tag as the invoice
            ' rows above. DS_ORIGEM alone therefore does not tell these two sources apart.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'NFE',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Requisição Entrada."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'RQE' go to VL_SAIDA, the opposite column from 'RQS' below.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'RQE',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_REQUISICAO_ENTRADAS WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Requisição Saída."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'RQS' go to VL_ENTRADA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'RQS',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO,   DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_REQUISICAO WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Ordem Produção Consumo."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'OPS' go to VL_SAIDA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'OPS',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_ORDEM_PRODUCAO_CONSUMO WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Ordem Serviço Produots."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'OSP' go to VL_SAIDA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'OSP',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_ORDEM_SERVICO_ITENS WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Veículos Horas."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'VEI' go to VL_ENTRADA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'VEI',     CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO  , DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_VEICULOS_HORAS_TRABALHADAS WHERE (" & Rs_Filtro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Titulos a Pagar Baixas."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'CPB' are filtered with Rs_Filtro_Financeiro, so they are chosen by
            ' DT_PAGAMENTO within the period rather than by posting date. Their amount goes to
            ' VL_SAIDA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'CPB',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_COMPRAS_TITULOS_APAGAR_BAIXAS WHERE (" & Rs_Filtro_Financeiro & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Títulos a Receber Baixas."
            System.Windows.Forms.Application.DoEvents()
            ' Rows tagged 'CRB' are likewise chosen by payment date, and their amount goes to
            ' VL_ENTRADA. This is the last INSERT; from here on the snapshot holds every row the
            ' totals and the file will use.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS (CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " & _
                            "SELECT 				 " & Codigo_Usuario & " , CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, 'CRB',      CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO  , DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE " & _
                            "FROM DBO.SRE_CUSTOS_TITULOS_ARECEBER_BAIXAS WHERE (" & Rs_Filtro_Financeiro & ")")

            'Variáveis de Trablaho
            Dim Rs_Criterio_Totai As New ADODB.Recordset
            ' Totals are grouped by this column name. Changing it changes both the distinct-value
            ' query and every part of the UPDATE below.
            Dim Campo_Criterio_Total As String = "DS_CLASSIFICACAO_CENTRO_CUSTO"

            '----------------------------------------------------------------------------------------
            'Atualiza Saldos
            '----------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Gerados - Totais."
            ' This totals step only reads and updates rows already in the snapshot; nothing else
            ' is inserted.
            System.Windows.Forms.Application.DoEvents()

            'Atualiza total por Critério
            With Rs_Criterio_Totai
                .ActiveConnection = CnBanco
                ' A client-side cursor fetches the whole result, so RecordCount gives the real
                ' number of rows instead of -1. The check below relies on that.
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Returns one row per distinct classification in this user's snapshot; NULL
                ' classifications form a group of their own.
                Ds_Query = "SELECT " & Campo_Criterio_Total & " FROM DBO.TMP_CUSTOS WHERE CD_USUARIO = " & Codigo_Usuario & " GROUP BY " & Campo_Criterio_Total
                ' Funcoes.Abrir_RecordSet receives the recordset and this query text. Ds_Query is
                ' cleared right after because it is rebuilt for the file step.
                Call Funcoes.Abrir_RecordSet(Rs_Criterio_Totai, Ds_Query)
                Ds_Query = String.Empty

                ' With no snapshot rows the loop is skipped, and the file step below then reports
                ' that no data was found.
                If .RecordCount > 0 Then
                    Do Until .EOF
                        ' Shows which classification is being totalled, so a slow run shows where
                        ' it is.
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Saldo Total - Centro de Custo " & .Fields(Campo_Criterio_Total).Value & "."
                        System.Windows.Forms.Application.DoEvents()
                        ' Single quotes are doubled so the value can sit inside a SQL string
                        ' literal; A'B becomes A''B.
                        Dim Ds_Valor_Criterio As String = Replace(.Fields(Campo_Criterio_Total).Value.ToString(), "'", "''")
                        ' Rows whose classification equals V get three totals summed over all rows
                        ' whose classification starts with V (LIKE 'V%'), so a parent code also
                        ' counts its children. Example: rows 1.01 (entry 100, exit 0), 1.01.02
                        ' (entry 0, exit 30) and 1.02 (entry 0, exit 10) give the 1.01 rows 100,
                        ' 30 and a balance of 70, and the 1.01.02 rows 0, 30 and -30. SUM skips
                        ' NULLs, but a column that is NULL on every matched row sums to NULL, and
                        ' then the balance is NULL as well.
                        CnBanco.Execute("UPDATE DBO.TMP_CUSTOS " & _
                                        "SET VL_SALDO_MOVIMENTO = (SELECT SUM(VL_ENTRADA) - SUM(VL_SAIDA) FROM DBO.TMP_CUSTOS WHERE " & Campo_Criterio_Total & " LIKE '" & Ds_Valor_Criterio & "%' AND CD_USUARIO = " & Variaveis.Codigo_Usuario & "), " & _
                                        "VL_TOTAL_ENTRADA   = (SELECT SUM(VL_ENTRADA)                 FROM DBO.TMP_CUSTOS WHERE " & Campo_Criterio_Total & " LIKE '" & Ds_Valor_Criterio & "%' AND CD_USUARIO = " & Variaveis.Codigo_Usuario & "), " & _
                                        "VL_TOTAL_SAIDA     = (SELECT SUM(VL_SAIDA)                   FROM DBO.TMP_CUSTOS WHERE " & Campo_Criterio_Total & " LIKE '" & Ds_Valor_Criterio & "%' AND CD_USUARIO = " & Variaveis.Codigo_Usuario & ")" & _
                                        "WHERE " & Campo_Criterio_Total & " = '" & Ds_Valor_Criterio & "' AND CD_USUARIO = " & Variaveis.Codigo_Usuario)
                        ' Moves to the next distinct classification. Each UPDATE only touches rows
                        ' equal to that value, so the order of the groups does not change the
                        ' results.
                        .MoveNext()
                    Loop
                End If

                ' Closing ends the totals step; the file step uses two new recordsets.
                .Close()
                Rs_Criterio_Totai = Nothing
            End With

            '----------------------------------------------------------------------------------------
            'Gerando Arquivo Pivot
            '----------------------------------------------------------------------------------------
            Dim Ds_Data As String
            ' Reused for each line before it is written to the file.
            Dim Ds_Conteudo As String = String.Empty
            Dim Ds_Conta_Gerencial As String = String.Empty
            ' The per-account totals are reset for each account and written as that account's |3|
            ' line.
            Dim Qt_Total_Entrada As Decimal = 0
            Dim Qt_Total_Saida As Decimal = 0
            ' The grand totals add up the per-account totals across all accounts and are written
            ' once as the final |9| line.
            Dim Qt_Total_Entrada_Geral As Decimal = 0
            Dim Qt_Total_Saida_Geral As Decimal = 0
            ' Rs_Estoque_Pivot lists the accounts, and Rs_Estoque_Pivot2 is reopened for each
            ' account to read its detail rows.
            Dim Rs_Estoque_Pivot As New ADODB.Recordset
            Dim Rs_Estoque_Pivot2 As New ADODB.Recordset

            'Gerar Arquivo
            Ds_Data = Funcoes.Busca_DataHora_Servidor(1)
            ' The server date/time from Busca_DataHora_Servidor(1) goes into the file name. Each /
            ' is replaced with _ because / cannot appear in a Windows file name.
            Ds_Data = Replace(Ds_Data, "/", "_")
            ' The name joins Ds_Caminho_Padrao, Dt_Inicial, Dt_Final and the server stamp. Two
            ' runs for the same period produce the same name only when the stamp repeats, and in
            ' that case the older file is deleted first.
            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Contas_Gerenciais_Custos__" & Dt_Inicial & "--" & Dt_Final & "___" & Ds_Data & ".txt"
            ' Delete the file if it exists.
            If File.Exists(Ds_Nome_Arquivo) Then
                File.Delete(Ds_Nome_Arquivo)
            End If

            ' Create the file.
            sw = File.CreateText(Ds_Nome_Arquivo)

            'Conteudo do Movimento
            With Rs_Estoque_Pivot
                ' Both recordsets use client-side cursors. ADO serves a client cursor as static
                ' even when adOpenDynamic is requested, so RecordCount and MoveFirst work on the
                ' fetched rows.
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            With Rs_Estoque_Pivot2
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With


            '---------------------------------------------------------------------------------
            'Criterio Inicial - Conta Gerencial
            '---------------------------------------------------------------------------------
            Ds_Query = " SELECT CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL FROM DBO.TMP_CUSTOS WHERE CD_USUARIO = " & Codigo_Usuario & " GROUP BY CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL ORDER BY CD_CONTA_GERENCIAL "
            ' Returns the distinct (code, description) pairs, sorted by code. An account code
            ' stored with two different descriptions yields two groups, and because the detail
            ' query filters on the code only, its detail lines are written under each group.
            Rs_Estoque_Pivot.Open(Ds_Query, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            ' An empty result means the INSERTs found nothing for the period, branch and company
            ' chosen.
            If Rs_Estoque_Pivot.RecordCount > 0 Then
                ' The bar's range is the number of account groups.
                Progress_Bar.Maximum = Rs_Estoque_Pivot.RecordCount
                ' The four header lines describe the record types named by the second field of
                ' every later line: 1 is an account, 2 a detail, 3 an account total and 9 the
                ' grand total.
                Ds_Conteudo = "|0|1|CODIGO_CONTA_GERENCIAL|DESCRICAO_CONTA_GERENCIAL|"
                ' The lines are joined with vbNewLine and written by a single WriteLine, which
                ' adds the final line break.
                Ds_Conteudo = Ds_Conteudo & vbNewLine & "|0|2|FILIAL|NR_DOCUMENTO|DATA_LANCAMENTO|COMPETENCIA|ENTIDADE|% CUSTO|VL_ENTRADA|VL_SAIDA|"
                Ds_Conteudo = Ds_Conteudo & vbNewLine & "|0|3|TOTAL_ENTRADA_CONTA|TOTAL_SAIDA|CONTA|"
                Ds_Conteudo = Ds_Conteudo & vbNewLine & "|0|9|TOTAL_GERAL_ENTRADA|TOTAL_GERAL_SAIDA|"
                'Entrada Arquivo Pivot
                sw.WriteLine(Ds_Conteudo)
            Else
                ' When there are no accounts the file has already been created, so it stays on
                ' disk empty. The recordset and the writer are closed here because the code below
                ' is skipped.
                Rs_Estoque_Pivot.Close()
                sw.Close()

                ' The indicator is hidden before the message box so the message is not shown
                ' behind it.
                Call Loading_Fim()

                MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")
                ' Leaves before the TreeView log, so a run with no data adds no log entries.
                Exit Sub
            End If

            'Posicionar no inicio do Arquivo
            Rs_Estoque_Pivot.MoveFirst()

            ' Makes one pass per account, writing the account line, its detail lines and then its
            ' |3| total line.
            Do While Not Rs_Estoque_Pivot.EOF

                ' The account totals restart at zero so each |3| line covers only the current
                ' account.
                Qt_Total_Entrada = 0
                Qt_Total_Saida = 0

                'Critério Custo
                Ds_Conteudo = "|1|" & Rs_Estoque_Pivot.Fields("CD_CONTA_GERENCIAL").Value() & "|" & Rs_Estoque_Pivot.Fields("DS_CONTA_GERENCIAL").Value()
                ' The account line is |1|code|description with no trailing separator, unlike the
                ' |2|, |3| and |9| lines, which each end in a pipe.
                sw.WriteLine(Ds_Conteudo)

                'Total de Entrada Pivot
                With Rs_Estoque_Pivot2
                    ' A NULL code reads as an empty string through ToString, and "= NULL" never
                    ' matches in SQL, so an empty code is matched with IS NULL instead.
                    If Trim(Rs_Estoque_Pivot.Fields("CD_CONTA_GERENCIAL").Value().ToString).Length < 1 Then
                        Ds_Conta_Gerencial = " AND CD_CONTA_GERENCIAL IS NULL "
                    Else
                        ' The code is appended without quotes, so it goes into the SQL as a
                        ' numeric literal.
                        Ds_Conta_Gerencial = " AND CD_CONTA_GERENCIAL = " & Rs_Estoque_Pivot.Fields("CD_CONTA_GERENCIAL").Value & ""
                    End If

                    'Query Movimento
                    Ds_Query = " SELECT * FROM DBO.TMP_CUSTOS WHERE CD_USUARIO = " & Codigo_Usuario & " " & Ds_Conta_Gerencial & ""

                    ' Reads this account's detail rows from this user's snapshot. There is no
                    ' ORDER BY, so the detail lines come out in whatever order the server returns
                    ' them.
                    .Open(Ds_Query, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    ' The account came from a GROUP BY over the same snapshot rows, so at least
                    ' one detail row exists and MoveFirst does not hit an empty set.
                    .MoveFirst()

                    ' Writes each detail row as one |2| line and adds its amounts to the account
                    ' totals.
                    Do Until .EOF
                        'Conteudo Arquivo Pivot
                        Ds_Conteudo = "|2|"
                        ' Each value is turned into text by VB's default conversion, so dates and
                        ' decimals follow the current culture's format. Every value is followed by
                        ' a pipe, so each detail line ends in "|".
                        Ds_Conteudo = Ds_Conteudo & .Fields("CD_FILIAL").Value
                        Ds_Conteudo = Ds_Conteudo & "|"
                        Ds_Conteudo = Ds_Conteudo & .Fields("NR_DOCUMENTO").Value
                        Ds_Conteudo = Ds_Conteudo & "|"
                        ' The posting date is written as stored, time part included if there is
                        ' one.
                        Ds_Conteudo = Ds_Conteudo & .Fields("DT_LANCAMENTO").Value
                        Ds_Conteudo = Ds_Conteudo & "|"
                        Ds_Conteudo = Ds_Conteudo & .Fields("DT_COMPETENCIA").Value
                        Ds_Conteudo = Ds_Conteudo & "|"
                        Ds_Conteudo = Ds_Conteudo & .Fields("DS_ENTIDADE").Value
                        Ds_Conteudo = Ds_Conteudo & "|"
                        Ds_Conteudo = Ds_Conteudo & .Fields("NR_PERCENTUAL").Value
                        Ds_Conteudo = Ds_Conteudo & "|"
                        ' VL_ENTRADA and VL_SAIDA are written as they sit in the snapshot; the
                        ' sign flip for negative billing costs was already applied when the row
                        ' was inserted.
                        Ds_Conteudo = Ds_Conteudo & .Fields("VL_ENTRADA").Value
                        Ds_Conteudo = Ds_Conteudo & "|"
                        Ds_Conteudo = Ds_Conteudo & .Fields("VL_SAIDA").Value
                        Ds_Conteudo = Ds_Conteudo & "|"

                        'Gravar Conteúdo no Arquivo Pivot
                        Qt_Total_Entrada = Qt_Total_Entrada + .Fields("VL_ENTRADA").Value
                        ' The raw field values are added to Decimal running totals, so the |3|
                        ' line equals the sum of the detail amounts above it.
                        Qt_Total_Saida = Qt_Total_Saida + .Fields("VL_SAIDA").Value
                        'Entrada Arquivo Pivot
                        sw.WriteLine(Ds_Conteudo)

                        'Próximo Registro
                        .MoveNext()
                    Loop

                    'Incremento Total Geral
                    Qt_Total_Entrada_Geral = Decimal.Add(Qt_Total_Entrada_Geral, Qt_Total_Entrada)
                    ' Decimal.Add folds this account's totals into the grand totals. Example:
                    ' accounts with (100, 40) and (0, 25) write |3|100|40| and |3|0|25|, and later
                    ' |9|100|65|.
                    Qt_Total_Saida_Geral = Decimal.Add(Qt_Total_Saida_Geral, Qt_Total_Saida)


                    'Conteudo Arquivo Pivot
                    Ds_Conteudo = "|3|" & Qt_Total_Entrada & "|" & Qt_Total_Saida & "|"
                    'Entrada Arquivo Pivot
                    sw.WriteLine(Ds_Conteudo)
                End With
                ' The detail recordset is closed so it can be reopened with the next account's
                ' query; opening an already open recordset would fail.
                Rs_Estoque_Pivot2.Close()

                ' Moves to the next account group in code order.
                Rs_Estoque_Pivot.MoveNext()
            Loop
            Rs_Estoque_Pivot.Close()

            ' Written once after all accounts, so it sums every |3| line in the file.
            Ds_Conteudo = "|9|" & Qt_Total_Entrada_Geral & "|" & Qt_Total_Saida_Geral & "|"
            'Entrada Arquivo Pivot
            sw.WriteLine(Ds_Conteudo)

            '---------------------------------------------------------------------------------
            'FINALIZAR
            '---------------------------------------------------------------------------------
            'Tempo Final
            Dt_Hora_Final = Now
            ' The elapsed time covers the whole run, from the start indicator through the last
            ' line written.
            Dt_Diferenca = Dt_Hora_Final.Subtract(Dt_Hora_Inicial)

            ' Hides the indicator before the success message, matching the other exit paths.
            Call Loading_Fim()

            ' The message appears before the writer is closed at the end, so any lines still
            ' buffered reach the file only after the user dismisses it.
            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            'Atualizar Log
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            ' The log records the full path of the file just written.
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_Nome_Arquivo & "")
            ' Elapsed seconds are shown with six decimals, using the current culture's decimal
            ' separator.
            TreeView.Nodes.Add("Tempo decorrido: " & Dt_Diferenca.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            ' The empty node separates this run's entries from those of the next run.
            TreeView.Nodes.Add("")

            ' Closing the writer flushes its buffer and releases the file.
            sw.Close()

        Catch ex As Exception
            ' Closing here flushes the lines already written, so a failure during the file step
            ' leaves a partial file on disk.
            If sw IsNot Nothing Then sw.Close()
            ' Hides the indicator so an error does not leave the form looking busy.
            Call Loading_Fim()
            ' Trata_Erros receives the exception message with the current method's name appended,
            ' together with the form's name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

End Class
