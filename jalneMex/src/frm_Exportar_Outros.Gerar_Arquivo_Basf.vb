' Writes a fixed-width ASCII text export for one company and branch over a date range, reading SQL
' Server views through ADO recordsets on the shared connection CnBanco. After checking four form
' fields, Gerar_Arquivo_Basf writes its records in a fixed order. First comes a 00 header per
' branch row. Then, for each billing note and then each issued note, comes a 10/11/12…/13 block,
' followed by 20 lines of summed items with a 21 count. Each participant then gets a 30/31/32
' block with optional 33 cultures and a 34 count, and a 40 line of totals closes the file. The
' filter st_Where is built once for company and branch, then widened with the date range for every
' later query. Counters carried across sections feed the 13, 21, 34 and 40 totals, while the
' status label, progress bar and TreeView report progress.
Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form
#Region "Gerar Arquivos."

    Private Sub Gerar_Arquivo_Basf()

        Dim st_Arquivo As String = "Basf" & lbl_Empresa.Text & "_Filial_" & txt_Filial.Text

        Dim st_Caminho_Arquivo As String = txt_Caminho_Arquivo.Text & "\" & st_Arquivo & ".txt"

        Dim Obj_Cria_Arquivo As System.IO.StreamWriter

        ' The folder is created before the fields are validated, so it exists even when the method
        ' later stops on a validation error.
        If Not System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then
            System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        ' Each check only flags its control through Provider_Erro and does not stop the method.
        ' All four fields are marked at once, and the single decision to stop is taken afterwards
        ' by Verifica_ErrorProvider.
        If Not IsDate(txt_DtInicial.Text) Then
            Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        If Not IsDate(txt_DtFinal.Text) Then
            Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If

        If Not IsNumeric(txt_Empresa.Text) Then
            Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If Not IsNumeric(txt_Filial.Text) Then
            Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        ' When any control is flagged, the method exits before the StreamWriter is created. No
        ' file is opened or overwritten in that case.
        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        ' The second argument False makes the writer overwrite any earlier file of the same name
        ' rather than append to it. Encoding.ASCII turns any non-ASCII character, such as an
        ' accented letter from a name or address, into "?".
        Obj_Cria_Arquivo = New System.IO.StreamWriter(st_Caminho_Arquivo, False, System.Text.Encoding.ASCII)

        ' VB gives each variable in this declaration its own new Recordset instance. rs and
        ' rs_Itens are reused for several queries below, and each query closes them before
        ' reopening.
        Dim rs, rs_Itens, rs_Exportar_Participantes, rs_Exportar_Basf_Culturas As New ADODB.Recordset

        Try

            Dim st_SQL, st_Where, st_Cidade As String

            Dim nr_Reg_10_Vendas, nr_Reg_11, nr_Reg_12_Vendas, nr_Tot_Produtos As Long

            Dim Inicio As Date = Now()

            Dim Final As TimeSpan

            ' A client-side cursor is used so that RecordCount holds the real row count. The code
            ' relies on that count for its empty checks and for ProgressBar.Maximum; ADO also runs
            ' client cursors as static regardless of the adOpenDynamic requested.
            rs.ActiveConnection = CnBanco
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            rs_Itens.ActiveConnection = CnBanco
            rs_Itens.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            rs_Exportar_Participantes.ActiveConnection = CnBanco
            rs_Exportar_Participantes.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            rs_Exportar_Basf_Culturas.ActiveConnection = CnBanco
            rs_Exportar_Basf_Culturas.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' The where clause starts with company and branch only. For example, branch 3 and
            ' company 1 give "(CD_FILIAL = 3) AND (CD_EMPRESA = 1)". The 00 query uses this form,
            ' and everything after it uses the date-range version built further down.
            st_Where = "(" & "CD_FILIAL = " & txt_Filial.Text & ") AND " & "(CD_EMPRESA = " & txt_Empresa.Text & ")"

            st_Status.Text = "Aguarde... Pesquisando Registro 00 - Distribuidor."
            Application.DoEvents()

            st_SQL = "SELECT * FROM DBO.SEL_EMPRESAS_FILIAIS WHERE (" & st_Where & ")"

            rs.Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            st_SQL = String.Empty

            ' With no branch row the file has been created but holds nothing, so it is closed
            ' empty and the method ends. Loading_Inicia has not run yet, so there is no loading
            ' state to end.
            If rs.RecordCount = 0 Then
                MsgBox("Atenção! Nenhum Registro Encontrado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Obj_Cria_Arquivo.Close()
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Gerando Registro 00 - Distribuidor."
            Application.DoEvents()

            Loading_Inicia()

            ' This branch is always taken here, because the zero case has already returned.
            If rs.RecordCount > 0 Then
                rs.MoveFirst()
                ProgressBar.Value = 0
                ProgressBar.Visible = True
                ProgressBar.Maximum = rs.RecordCount
                Do While Not rs.EOF

                    ' Dots, dashes and slashes are stripped from the document number. For example,
                    ' "11.222.333/0001-44" becomes "11222333000144".
                    Dim CNPJ_Empresa As String = Replace(rs.Fields("NR_CPFCNPJ").Value, ".", "")

                    CNPJ_Empresa = Replace(CNPJ_Empresa, "-", "")

                    CNPJ_Empresa = Replace(CNPJ_Empresa, "/", "")


                    st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    'Grava Registro 00 - Distribuidor.
                    Obj_Cria_Arquivo.Write("00") 'Código da Operação.
                    ' The date and the time come from two separate Busca_DataHora_Servidor calls,
                    ' with arguments 1 and 2. Each result is formatted to 8 and 4 digits
                    ' respectively.
                    Obj_Cria_Arquivo.Write(Format(Busca_DataHora_Servidor(1), "yyyyMMdd")) 'Data do Movimento.
                    Obj_Cria_Arquivo.Write(Format(Busca_DataHora_Servidor(2), "HHmm")) 'Hora da geração do arquivo.
                    Obj_Cria_Arquivo.Write("UNIFIC") 'Nome do aplicativo gerador do arquivo.
                    Obj_Cria_Arquivo.Write("01") 'Versão do Arquivo.
                    Obj_Cria_Arquivo.Write(Format(CNPJ_Empresa, "00000000000000")) 'CNPJ da Distribuidora.
                    ' Mid cuts the name to 40 characters and the {0,-40} alignment pads it on the
                    ' right with spaces. A name "ABC" becomes "ABC" followed by 37 spaces, so the
                    ' field always takes 40 columns.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs.Fields("DS_FILIAL").Value, 1, 40))) 'Razão Social Distribuidora.
                    Obj_Cria_Arquivo.WriteLine()

                    ProgressBar.Value = ProgressBar.Value + 1

                    rs.MoveNext()

                Loop

            End If

            ' The date range is appended to the same st_Where, so every later query, including the
            ' item, participant and culture queries, is limited to both branch and period. Dates
            ' are sent as yyyy-MM-dd text, and BETWEEN includes both ends.
            st_Where = st_Where & " AND " &
                       "(DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " &
                                           "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            With rs
                st_Status.Text = "Aguarde... Pesquisando Registro 10 - NF Venda."
                Application.DoEvents()
                ' ADO raises an error when Open is called on a recordset that is already open. For
                ' that reason each reuse first closes it.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO WHERE (" & st_Where & ")"
                .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            End With

            st_SQL = String.Empty

            Loading_Inicia()

            ' Each billing note produces, in order, one record 10 (note header), one record 11
            ' (client), zero or more records 12 (items) and one record 13 holding the item count.
            If rs.RecordCount > 0 Then
                rs.MoveFirst()

                Dim CNPJ_Cliente, CNPJ_Vendedor As String

                CNPJ_Cliente = ""
                CNPJ_Vendedor = ""

                ProgressBar.Value = 0
                ProgressBar.Visible = True
                ProgressBar.Maximum = rs.RecordCount

                Do While Not rs.EOF

                    st_Status.Text = "Aguarde... Gerando Registro 10 - NF Venda."
                    Application.DoEvents()

                    CNPJ_Vendedor = Replace(rs.Fields("NR_CPFCNPJ_VENDEDOR").Value, ".", "") 'Retira o Ponto "."
                    CNPJ_Vendedor = Replace(CNPJ_Vendedor, "-", "") 'Retira o Traço "-".
                    CNPJ_Vendedor = Replace(CNPJ_Vendedor, "/", "") 'Retira a Barra "/".

                    ' Split on single spaces: only words 0 and 1 are written. For example, "ALFA
                    ' BETA GAMA" yields "ALFA" and "BETA". When DS_VENDEDOR has no space, element
                    ' 1 does not exist and the second field is written blank.
                    Dim Nome_Vendedor() As String = Split(rs.Fields("DS_VENDEDOR").Value, " ")

                    'Grava Registro 10 - Notas de Entrada ou Saída de Produtos.
                    Obj_Cria_Arquivo.Write("10") 'Código da Operação.
                    ' The note number goes through CDbl and a nine-zero mask. For example, 1234
                    ' becomes "000001234" and a series of 1 becomes "001".
                    Obj_Cria_Arquivo.Write(Format(CDbl(rs.Fields("NR_DOCUMENTO").Value), "000000000")) 'Número da Nota Fiscal.
                    Obj_Cria_Arquivo.Write(Format(CDbl(rs.Fields("NR_SERIE_DANFE").Value), "000")) 'Série da Nota Fiscal.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-25}", "0")) 'Natureza da Nota Fiscal.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", "VENDA DE MERCADORIAS")) 'Natureza da Nota Fiscal.
                    ' Payment fields are padded to 25 and 40 columns. Only the description goes
                    ' through Mid, so a code longer than 25 characters is written at its full
                    ' length and widens the line.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-25}", rs.Fields("CD_FORMA_PAGAMENTO").Value)) 'Condição de Pagamento.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs.Fields("DS_FORMA_PAGAMENTO").Value, 1, 40))) 'Condição de Pagamento.
                    Obj_Cria_Arquivo.Write(Format(CDate(rs.Fields("DT_VENCIMENTO").Value), "yyyyMMdd")) 'Data do Faturamento/Vencimento.
                    Obj_Cria_Arquivo.Write(Format(CDate(rs.Fields("DT_EMISSAO").Value), "yyyyMMdd")) 'Data da Emissão.
                    ' The {0,-14} alignment makes the field at least 14 columns wide,
                    ' left-aligned.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-14}", Format(CNPJ_Vendedor, "00000000000000"))) 'CNPJ da Revenda.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-30}", Nome_Vendedor(0))) 'Razão Social da Revenda.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-20}", If(Nome_Vendedor.Length > 1, Nome_Vendedor(1), ""))) 'Razão Social da Revenda.
                    Obj_Cria_Arquivo.WriteLine()

                    st_Status.Text = "Aguarde... Gerando Registro 11 - NF Venda."
                    Application.DoEvents()

                    ' The client document is stripped of punctuation the same way as the seller's
                    ' before it goes into the 14-column field.
                    CNPJ_Cliente = Replace(rs.Fields("NR_CPFCNPJ_ENTIDADE").Value, ".", "") 'Retira o Ponto "."
                    CNPJ_Cliente = Replace(CNPJ_Cliente, "-", "") 'Retira o Traço "-".
                    CNPJ_Cliente = Replace(CNPJ_Cliente, "/", "") 'Retira a Barra "/".

                    'Grava Registro 11 - Cliente.
                    Obj_Cria_Arquivo.Write("11") 'Código da Operação.

                    If Len(CNPJ_Cliente) = 14 Then
                        Obj_Cria_Arquivo.Write(String.Format("{0,-14}", Format(CNPJ_Cliente, "00000000000000"))) 'CNPJ do Cliente.
                    Else
                        Obj_Cria_Arquivo.Write(String.Format("{0,-14}", Format(CNPJ_Cliente, "00000000000000"))) 'CNPJ do Cliente.
                    End If

                    ' The entity code is left-aligned in 8 columns. The same entity code is
                    ' written again in 15 columns on every record 12 of this note.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-8}", rs.Fields("CD_ENTIDADE").Value)) 'Cód Destinatário no Sistema.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs.Fields("DS_ENTIDADE").Value, 1, 40))) 'Razão Social do Cliente.
                    ' The dash is removed from the postal code before it is padded to 9. For
                    ' example, "12345-678" becomes "12345678" plus one space.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-9}", Replace(rs.Fields("NR_CEP_ENTIDADE").Value, "-", ""))) 'CEP do Cliente.

                    Obj_Cria_Arquivo.WriteLine()

                    'Itens.
                    With rs_Itens
                        st_Status.Text = "Aguarde... Pesquisando Registro 12 - NF Venda."
                        Application.DoEvents()
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                        ' The items of the current note are fetched by its CD_LANCAMENTO value.
                        ' rs_Itens is reused for every note and is replaced by the record 20 query
                        ' later.
                        st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO_ITENS WHERE (CD_LANCAMENTO = " & rs.Fields("CD_LANCAMENTO").Value & ")"
                        .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    End With

                    st_SQL = String.Empty

                    Loading_Inicia()

                    If rs_Itens.RecordCount > 0 Then
                        rs_Itens.MoveFirst()

                        ' The counter is zeroed here, inside the branch that has items, and its
                        ' value is then written by record 13 after the loop.
                        nr_Reg_12_Vendas = 0

                        Do While Not rs_Itens.EOF

                            st_Status.Text = "Aguarde... Gerando Registro 12 - NF Venda."
                            Application.DoEvents()

                            'Grava Registro Itens da Nota Fiscal.
                            Obj_Cria_Arquivo.Write("12") 'Código da Operação.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-40}", rs_Itens.Fields("CD_MATERIAL").Value)) 'Código da Classe.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs_Itens.Fields("DS_MATERIAL").Value, 1, 40))) 'Descrição da Classe.
                            ' The quantity is formatted with 15 integer and 3 decimal digits, and
                            ' the comma is removed. Where the culture uses a comma as decimal
                            ' separator, 12.5 becomes "000000000000012,500" and then
                            ' "000000000000012500", 18 digits with three implied decimals. Prices
                            ' below use two implied decimals the same way.
                            Obj_Cria_Arquivo.Write(Replace(Format(CDbl(rs_Itens.Fields("NR_QUANTIDADE").Value), "000000000000000.000"), ",", "")) 'Qtde Entregue.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-15}", rs_Itens.Fields("DS_UNIDADE").Value)) 'Unidade.
                            Obj_Cria_Arquivo.Write(Replace(Format(CDbl(rs_Itens.Fields("VL_UNITARIO").Value), "000000000000000.00"), ",", "")) 'Preço Unitário do Produto.
                            Obj_Cria_Arquivo.Write(Replace(Format(CDbl(rs_Itens.Fields("VL_DESCONTO").Value), "000000000000000.00"), ",", "")) 'Desconto.
                            Obj_Cria_Arquivo.Write(Space(10)) 'Nosso Número.
                            Obj_Cria_Arquivo.Write("S") 'Nota com Entrega do Produto.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-15}", rs_Itens.Fields("CD_ENTIDADE").Value)) 'Código da Entidade.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-40}", "BASF")) 'Nome da Cooperativa.
                            ' A null culture code is written as fifteen zeros; otherwise the code
                            ' is left-aligned in 15 columns.
                            If Not IsDBNull(rs_Itens.Fields("NR_CODIGO_CULTURA").Value) Then
                                Obj_Cria_Arquivo.Write(String.Format("{0,-15}", rs_Itens.Fields("NR_CODIGO_CULTURA").Value)) 'Código da Cultura.
                            Else
                                Obj_Cria_Arquivo.Write("000000000000000") 'Código da Cultura.
                            End If
                            If Not IsDBNull(rs_Itens.Fields("DS_CULTURA").Value) Then
                                Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs_Itens.Fields("DS_CULTURA").Value, 1, 40))) 'Descrição da Cultura.
                            Else
                                ' A null culture description is written as fifteen zeros padded
                                ' with spaces to 40 columns.
                                Obj_Cria_Arquivo.Write(String.Format("{0,-40}", "000000000000000")) 'Descrição da Cultura.
                            End If
                            Obj_Cria_Arquivo.Write(Space(15)) 'Classificação Fiscal.
                            Obj_Cria_Arquivo.Write(Space(50)) 'Complemento do Cadastro Fiscal.
                            ' The complementary note number is always eighteen zeros.
                            Obj_Cria_Arquivo.Write("000000000000000000") 'Número Nota Fiscal Complementar.
                            Obj_Cria_Arquivo.WriteLine()

                            nr_Reg_12_Vendas = nr_Reg_12_Vendas + 1

                            rs_Itens.MoveNext()

                        Loop

                    End If

                    st_Status.Text = "Aguarde... Gerando Registro 13 - NF Venda."
                    Application.DoEvents()

                    'Grava Registro 13 - Notas de Entrada ou Saída de Produtos.
                    Obj_Cria_Arquivo.Write("13") 'Código da Operação.
                    ' For example, three items give "00003". Five digits hold at most 99999 items
                    ' per note.
                    Obj_Cria_Arquivo.Write(Format(nr_Reg_12_Vendas, "00000")) 'Total de Registro 12.
                    Obj_Cria_Arquivo.WriteLine()

                    ProgressBar.Value = ProgressBar.Value + 1

                    ' nr_Reg_10_Vendas starts at zero, the VB default for Long. The issued-note
                    ' section below keeps adding to it, so record 40 reports the notes of both
                    ' sections together.
                    nr_Reg_10_Vendas = nr_Reg_10_Vendas + 1

                    rs.MoveNext()

                Loop

            End If

            ' This second pass covers issued notes with the same 10/11/12/13 layout. It differs
            ' only in taking the nature text from DS_NATUREZA and fetching items by CD_NOTA.
            With rs
                st_Status.Text = "Aguarde... Pesquisando Registro 10 - NF Outras."
                Application.DoEvents()
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_BASF_NOTAS_EMITIDAS WHERE (" & st_Where & ")"
                .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            End With

            st_SQL = String.Empty

            Loading_Inicia()

            If rs.RecordCount > 0 Then
                rs.MoveFirst()

                Dim CNPJ_Cliente, CNPJ_Vendedor As String

                CNPJ_Cliente = ""
                CNPJ_Vendedor = ""

                ProgressBar.Value = 0
                ProgressBar.Visible = True
                ProgressBar.Maximum = rs.RecordCount

                Do While Not rs.EOF

                    st_Status.Text = "Aguarde... Gerando Registro 10 - NF Outras."
                    Application.DoEvents()

                    CNPJ_Vendedor = Replace(rs.Fields("NR_CPFCNPJ_VENDEDOR").Value, ".", "") 'Retira o Ponto "."
                    CNPJ_Vendedor = Replace(CNPJ_Vendedor, "-", "") 'Retira o Traço "-".
                    CNPJ_Vendedor = Replace(CNPJ_Vendedor, "/", "") 'Retira a Barra "/".

                    Dim Nome_Vendedor() As String = Split(rs.Fields("DS_VENDEDOR").Value, " ")

                    'Grava Registro 10 - Notas de Entrada ou Saída de Produtos.
                    Obj_Cria_Arquivo.Write("10") 'Código da Operação.
                    Obj_Cria_Arquivo.Write(Format(CDbl(rs.Fields("NR_DOCUMENTO").Value), "000000000")) 'Número da Nota Fiscal.
                    Obj_Cria_Arquivo.Write(Format(CDbl(rs.Fields("NR_SERIE_DANFE").Value), "000")) 'Série da Nota Fiscal.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-25}", "0")) 'Natureza da Nota Fiscal.
                    ' Here the 40-column nature description comes from the row instead of the
                    ' fixed text used for billing notes.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs.Fields("DS_NATUREZA").Value, 1, 40))) 'Natureza da Nota Fiscal.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-25}", rs.Fields("CD_FORMA_PAGAMENTO").Value)) 'Condição de Pagamento.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs.Fields("DS_FORMA_PAGAMENTO").Value, 1, 40))) 'Condição de Pagamento.
                    Obj_Cria_Arquivo.Write(Format(CDate(rs.Fields("DT_VENCIMENTO").Value), "yyyyMMdd")) 'Data do Faturamento/Vencimento.
                    Obj_Cria_Arquivo.Write(Format(CDate(rs.Fields("DT_EMISSAO").Value), "yyyyMMdd")) 'Data da Emissão.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-14}", Format(CNPJ_Vendedor, "00000000000000"))) 'CNPJ da Revenda.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-30}", Nome_Vendedor(0))) 'Razão Social da Revenda.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-20}", If(Nome_Vendedor.Length > 1, Nome_Vendedor(1), ""))) 'Razão Social da Revenda.
                    Obj_Cria_Arquivo.WriteLine()

                    st_Status.Text = "Aguarde... Gerando Registro 11 - NF Outras."
                    Application.DoEvents()

                    CNPJ_Cliente = Replace(rs.Fields("NR_CPFCNPJ_ENTIDADE").Value, ".", "") 'Retira o Ponto "."
                    CNPJ_Cliente = Replace(CNPJ_Cliente, "-", "") 'Retira o Traço "-".
                    CNPJ_Cliente = Replace(CNPJ_Cliente, "/", "") 'Retira a Barra "/".

                    'Grava Registro 11 - Cliente.
                    Obj_Cria_Arquivo.Write("11") 'Código da Operação.

                    If Len(CNPJ_Cliente) = 14 Then
                        Obj_Cria_Arquivo.Write(String.Format("{0,-14}", Format(CNPJ_Cliente, "00000000000000"))) 'CNPJ do Cliente.
                    Else
                        Obj_Cria_Arquivo.Write(String.Format("{0,-14}", Format(CNPJ_Cliente, "00000000000000"))) 'CNPJ do Cliente.
                    End If

                    Obj_Cria_Arquivo.Write(String.Format("{0,-8}", rs.Fields("CD_ENTIDADE").Value)) 'Cód Destinatário no Sistema.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs.Fields("DS_ENTIDADE").Value, 1, 40))) 'Razão Social do Cliente.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-9}", Replace(rs.Fields("NR_CEP_ENTIDADE").Value, "-", ""))) 'CEP do Cliente.

                    Obj_Cria_Arquivo.WriteLine()

                    'Itens.
                    With rs_Itens
                        st_Status.Text = "Aguarde... Pesquisando Registro 12 - NF Outras."
                        Application.DoEvents()
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                        ' The items of an issued note are looked up by CD_NOTA in the issued-items
                        ' view.
                        st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_BASF_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = " & rs.Fields("CD_NOTA").Value & ")"
                        .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    End With

                    st_SQL = String.Empty

                    Loading_Inicia()

                    If rs_Itens.RecordCount > 0 Then
                        rs_Itens.MoveFirst()

                        ' This is the same counter variable as in the billing section. It is
                        ' zeroed here only when the note has items.
                        nr_Reg_12_Vendas = 0

                        Do While Not rs_Itens.EOF

                            st_Status.Text = "Aguarde... Gerando Registro 12 - NF Outras."
                            Application.DoEvents()

                            'Grava Registro Itens da Nota Fiscal.
                            Obj_Cria_Arquivo.Write("12") 'Código da Operação.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-40}", rs_Itens.Fields("CD_MATERIAL").Value)) 'Código da Classe.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs_Itens.Fields("DS_MATERIAL").Value, 1, 40))) 'Descrição da Classe.
                            Obj_Cria_Arquivo.Write(Replace(Format(CDbl(rs_Itens.Fields("NR_QUANTIDADE").Value), "000000000000000.000"), ",", "")) 'Qtde Entregue.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-15}", rs_Itens.Fields("DS_UNIDADE").Value)) 'Unidade.
                            Obj_Cria_Arquivo.Write(Replace(Format(CDbl(rs_Itens.Fields("VL_UNITARIO").Value), "000000000000000.00"), ",", "")) 'Preço Unitário do Produto.
                            Obj_Cria_Arquivo.Write(Replace(Format(CDbl(rs_Itens.Fields("VL_DESCONTO").Value), "000000000000000.00"), ",", "")) 'Desconto.
                            Obj_Cria_Arquivo.Write(Space(10)) 'Nosso Número.
                            Obj_Cria_Arquivo.Write("S") 'Nota com Entrega do Produto.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-15}", rs_Itens.Fields("CD_ENTIDADE").Value)) 'Código da Entidade.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-40}", "BASF")) 'Nome da Cooperativa.
                            If Not IsDBNull(rs_Itens.Fields("NR_CODIGO_CULTURA").Value) Then
                                Obj_Cria_Arquivo.Write(String.Format("{0,-15}", rs_Itens.Fields("NR_CODIGO_CULTURA").Value)) 'Código da Cultura.
                            Else
                                Obj_Cria_Arquivo.Write("000000000000000") 'Código da Cultura.
                            End If
                            If Not IsDBNull(rs_Itens.Fields("DS_CULTURA").Value) Then
                                Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs_Itens.Fields("DS_CULTURA").Value, 1, 40))) 'Descrição da Cultura.
                            Else
                                Obj_Cria_Arquivo.Write(String.Format("{0,-40}", "000000000000000")) 'Descrição da Cultura.
                            End If
                            Obj_Cria_Arquivo.Write(Space(15)) 'Classificação Fiscal.
                            Obj_Cria_Arquivo.Write(Space(50)) 'Complemento do Cadastro Fiscal.
                            Obj_Cria_Arquivo.Write("000000000000000000") 'Número Nota Fiscal Complementar.
                            Obj_Cria_Arquivo.WriteLine()

                            nr_Reg_12_Vendas = nr_Reg_12_Vendas + 1

                            rs_Itens.MoveNext()

                        Loop

                    End If

                    st_Status.Text = "Aguarde... Gerando Registro 13 - NF Outras."
                    Application.DoEvents()

                    'Grava Registro 13 - Notas de Entrada ou Saída de Produtos.
                    Obj_Cria_Arquivo.Write("13") 'Código da Operação.
                    Obj_Cria_Arquivo.Write(Format(nr_Reg_12_Vendas, "00000")) 'Total de Registro 12.
                    Obj_Cria_Arquivo.WriteLine()

                    ProgressBar.Value = ProgressBar.Value + 1

                    ' The same counter as in the billing pass is used, so billing and issued notes
                    ' add up to one total.
                    nr_Reg_10_Vendas = nr_Reg_10_Vendas + 1

                    rs.MoveNext()

                Loop

            End If

            With rs_Itens
                st_Status.Text = "Aguarde... Pesquisando Registro 20."
                Application.DoEvents()
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                ' Quantities are summed per material, description, unit and entity in each item
                ' view, and the two result sets are combined. The where clause filters both item
                ' views on branch, company and emission date. Because UNION drops rows identical
                ' in all five columns, a material with the same summed quantity in both sources is
                ' written once; otherwise it is written once per source.
                st_SQL = "SELECT CD_MATERIAL, DS_MATERIAL, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, DS_UNIDADE, CD_ENTIDADE " &
                         "FROM DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO_ITENS WHERE (" & st_Where & ") GROUP BY CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, CD_ENTIDADE " &
                         "UNION " &
                         "SELECT CD_MATERIAL, DS_MATERIAL, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, DS_UNIDADE, CD_ENTIDADE " &
                         "FROM DBO.SEL_EXPORTAR_BASF_NOTAS_EMITIDAS_ITENS    WHERE (" & st_Where & ") GROUP BY CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, CD_ENTIDADE"
                .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            End With

            st_SQL = String.Empty

            Loading_Inicia()

            If rs_Itens.RecordCount > 0 Then
                rs_Itens.MoveFirst()
                ProgressBar.Value = 0
                ProgressBar.Visible = True
                ProgressBar.Maximum = rs_Itens.RecordCount

                Do While Not rs_Itens.EOF

                    st_Status.Text = "Aguarde... Gerando Registro 20."
                    Application.DoEvents()

                    'Grava Registro 20 - Itens de Estoque.
                    Obj_Cria_Arquivo.Write("20") 'Código da Operação.
                    ' Each record 20 line describes one grouped item row. Code and unit are
                    ' padded, and the description is cut to 40 characters.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", rs_Itens.Fields("CD_MATERIAL").Value)) 'Código da Classe.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs_Itens.Fields("DS_MATERIAL").Value, 1, 40))) 'Descrição da Classe.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-15}", rs_Itens.Fields("DS_UNIDADE").Value)) 'Unidade.
                    Obj_Cria_Arquivo.Write(Space(10)) 'Nosso Número.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-15}", rs_Itens.Fields("CD_ENTIDADE").Value)) 'Código da cooperativa de origem do produto.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", "BASF")) 'Nome da Cooperativa.
                    Obj_Cria_Arquivo.Write("000000000000000000") 'CNPJ da Cooperativa.
                    ' The same summed quantity is written twice, as the quantity sold and as the
                    ' quantity available. Both use the 18-digit, three-implied-decimal form shown
                    ' for record 12.
                    Obj_Cria_Arquivo.Write(Replace(Format(CDbl(rs_Itens.Fields("NR_QUANTIDADE").Value), "000000000000000.000"), ",", "")) 'Qtde Produto Vendido.
                    Obj_Cria_Arquivo.Write(Replace(Format(CDbl(rs_Itens.Fields("NR_QUANTIDADE").Value), "000000000000000.000"), ",", "")) 'Qtde Produto Disponivel em Estoque.
                    Obj_Cria_Arquivo.Write("000000000000000000") 'Valor do Produto em Estoque.
                    Obj_Cria_Arquivo.WriteLine()

                    ProgressBar.Value = ProgressBar.Value + 1

                    ' nr_Tot_Produtos counts record 20 lines. It is written both in record 21 and
                    ' in record 40.
                    nr_Tot_Produtos = nr_Tot_Produtos + 1

                    rs_Itens.MoveNext()

                Loop

            End If

            st_Status.Text = "Aguarde... Gerando Registro 21."
            Application.DoEvents()

            'Grava Registro 21 - Totalizador Itens de Estoque.
            Obj_Cria_Arquivo.Write("21") 'Código da Operação.
            ' For example, 42 item lines give "00042".
            Obj_Cria_Arquivo.Write(Format(nr_Tot_Produtos, "00000")) 'Tot. Registros de Itens de Estoque.
            Obj_Cria_Arquivo.WriteLine()

            With rs_Exportar_Participantes
                st_Status.Text = "Aguarde... Pesquisando Registro 30."
                Application.DoEvents()
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                ' Participants are grouped by entity, address fields and DT_EMISSAO. An entity
                ' with notes on two different emission dates therefore yields two participant
                ' blocks, one per date, each with its own year in record 32.
                st_SQL = "SELECT DS_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DT_EMISSAO, DS_COMPLEMENTO_ENTIDADE, " &
                         "NR_NUMERO_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, NR_CEP_ENTIDADE FROM DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO " &
                         "WHERE (" & st_Where & ") GROUP BY DS_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DT_EMISSAO, DS_COMPLEMENTO_ENTIDADE, NR_NUMERO_ENTIDADE, " &
                         "DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, NR_CEP_ENTIDADE " &
                         "UNION " &
                         "SELECT DS_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DT_EMISSAO, DS_COMPLEMENTO_ENTIDADE, NR_NUMERO_ENTIDADE, DS_ENDERECO_ENTIDADE, " &
                         "DS_BAIRRO_ENTIDADE, NR_CEP_ENTIDADE FROM DBO.SEL_EXPORTAR_BASF_NOTAS_EMITIDAS    WHERE (" & st_Where & ") GROUP BY DS_ENTIDADE, " &
                         "NR_CPFCNPJ_ENTIDADE, DT_EMISSAO, DS_COMPLEMENTO_ENTIDADE, NR_NUMERO_ENTIDADE, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, NR_CEP_ENTIDADE"
                .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            End With

            st_SQL = String.Empty

            Loading_Inicia()

            If rs_Exportar_Participantes.RecordCount > 0 Then

                rs_Exportar_Participantes.MoveFirst()

                ProgressBar.Value = 0
                ProgressBar.Visible = True
                ProgressBar.Maximum = rs_Exportar_Participantes.RecordCount

                Do While Not rs_Exportar_Participantes.EOF

                    ' Here the slash is removed before the dash; the result is the same
                    ' digits-only string.
                    Dim CNPJ_Entidade As String = Replace(rs_Exportar_Participantes.Fields("NR_CPFCNPJ_ENTIDADE").Value, ".", "")

                    CNPJ_Entidade = Replace(CNPJ_Entidade, "/", "")

                    CNPJ_Entidade = Replace(CNPJ_Entidade, "-", "")

                    st_Status.Text = "Aguarde... Gerando Registro 30."
                    Application.DoEvents()

                    'Grava Registro 30 - Participantes.
                    Obj_Cria_Arquivo.Write("30") 'Código de Operação.
                    ' Unlike the record 10 and 11 fields, the document is not run through a zero
                    ' mask here. An 11-digit number is written with 3 trailing spaces to fill the
                    ' 14 columns.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-14}", CNPJ_Entidade)) 'Código do Participante.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs_Exportar_Participantes.Fields("DS_ENTIDADE").Value, 1, 40))) 'Razão Social do Participante.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-6}", "OUTROS")) 'Outras Atividades.
                    Obj_Cria_Arquivo.WriteLine()

                    st_Status.Text = "Aguarde... Gerando Registro 31."
                    Application.DoEvents()

                    'Grava Registro 31 - Endereço do Participante.
                    Obj_Cria_Arquivo.Write("31") 'Código de Operação.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs_Exportar_Participantes.Fields("DS_ENDERECO_ENTIDADE").Value, 1, 40))) 'Endereço do Participante.
                    ' The street number is cut to 6 characters. A null complement is replaced by
                    ' 10 spaces so that the later fields stay in their columns.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-6}", Mid(rs_Exportar_Participantes.Fields("NR_NUMERO_ENTIDADE").Value, 1, 6))) 'Número
                    If Not IsDBNull(rs_Exportar_Participantes.Fields("DS_COMPLEMENTO_ENTIDADE").Value) Then
                        Obj_Cria_Arquivo.Write(String.Format("{0,-10}", Mid(rs_Exportar_Participantes.Fields("DS_COMPLEMENTO_ENTIDADE").Value, 1, 10))) 'Complemento
                    Else
                        Obj_Cria_Arquivo.Write(Space(10))
                    End If
                    Obj_Cria_Arquivo.Write(String.Format("{0,-20}", Mid(rs_Exportar_Participantes.Fields("DS_BAIRRO_ENTIDADE").Value, 1, 20))) 'Bairro.
                    ' A width of "-09" is read as 9, left-aligned. The dash is removed first, so
                    ' "12345-678" takes 8 characters plus one space.
                    Obj_Cria_Arquivo.Write(String.Format("{0,-09}", Mid(Replace(rs_Exportar_Participantes.Fields("NR_CEP_ENTIDADE").Value, "-", ""), 1, 9))) 'CEP.
                    Obj_Cria_Arquivo.WriteLine()

                    st_Status.Text = "Aguarde... Gerando Registro 32."
                    Application.DoEvents()

                    'Grava Registro 32 - Ano.
                    Obj_Cria_Arquivo.Write("32") 'Código de Operação.
                    ' The year is written as the number Year returns, with no padding. A
                    ' four-digit year gives four characters.
                    Obj_Cria_Arquivo.Write(Year(rs_Exportar_Participantes.Fields("DT_EMISSAO").Value)) 'Ano.
                    Obj_Cria_Arquivo.WriteLine()

                    'Culturas.
                    Dim nr_Tot_Culturas As Long

                    With rs_Exportar_Basf_Culturas
                        st_Status.Text = "Aguarde... Pesquisando Registro 33."
                        Application.DoEvents()
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                        ' Cultures are filtered by the period and by the participant's unstripped
                        ' document as stored in the view. Appending "" turns a null into an empty
                        ' string, and each single quote is doubled so that it stays inside the SQL
                        ' literal.
                        st_SQL = "SELECT CD_CULTURA, DS_CULTURA, DS_AREA_TRATAR, NR_CPFCNPJ_ENTIDADE FROM DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO_CULTURAS " &
                                 "WHERE (" & st_Where & ") AND (NR_CPFCNPJ_ENTIDADE = '" & Replace(rs_Exportar_Participantes.Fields("NR_CPFCNPJ_ENTIDADE").Value & "", "'", "''") & "') GROUP BY CD_CULTURA, DS_CULTURA, DS_AREA_TRATAR, NR_CPFCNPJ_ENTIDADE " &
                                 "UNION " &
                                 "SELECT CD_CULTURA, DS_CULTURA, DS_AREA_TRATAR, NR_CPFCNPJ_ENTIDADE FROM DBO.SEL_EXPORTAR_BASF_NOTAS_EMITIDAS_CULTURAS    " &
                                 "WHERE (" & st_Where & ") AND (NR_CPFCNPJ_ENTIDADE = '" & Replace(rs_Exportar_Participantes.Fields("NR_CPFCNPJ_ENTIDADE").Value & "", "'", "''") & "') GROUP BY CD_CULTURA, DS_CULTURA, DS_AREA_TRATAR, NR_CPFCNPJ_ENTIDADE"
                        .Open(st_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    End With

                    st_SQL = String.Empty

                    Loading_Inicia()

                    ' Participants without cultures get neither record 33 nor record 34.
                    If rs_Exportar_Basf_Culturas.RecordCount > 0 Then

                        rs_Exportar_Basf_Culturas.MoveFirst()

                        nr_Tot_Culturas = 0
                        Do While Not rs_Exportar_Basf_Culturas.EOF

                            st_Status.Text = "Aguarde... Gerando Registro 33."
                            Application.DoEvents()

                            'Grava Registro 33 - Culturas.
                            Obj_Cria_Arquivo.Write("33") 'Código de Operação.
                            ' The culture code is padded with zeros to 15 digits. For example, 7
                            ' becomes "000000000000007".
                            Obj_Cria_Arquivo.Write(Format(CDbl(rs_Exportar_Basf_Culturas.Fields("CD_CULTURA").Value), "000000000000000")) 'Código da Cultura.
                            Obj_Cria_Arquivo.Write(String.Format("{0,-40}", Mid(rs_Exportar_Basf_Culturas.Fields("DS_CULTURA").Value, 1, 40))) 'Descrição.
                            ' The area is first rounded to two decimals by the "Standard" format
                            ' and converted back to a number. It is then rounded to a whole number
                            ' in 10 digits. For example, 1234.567 becomes 1234.57 and then
                            ' "0000001235".
                            Obj_Cria_Arquivo.Write(Format(CDbl(Format(CDbl(rs_Exportar_Basf_Culturas.Fields("DS_AREA_TRATAR").Value), "Standard")), "0000000000")) 'Área.
                            Obj_Cria_Arquivo.Write("MEDIA") 'Unidade de Medida da Área.
                            Obj_Cria_Arquivo.WriteLine()

                            nr_Tot_Culturas = nr_Tot_Culturas + 1

                            rs_Exportar_Basf_Culturas.MoveNext()

                        Loop

                        st_Status.Text = "Aguarde... Gerando Registro 34."
                        Application.DoEvents()

                        'Grava Registro 34 - Controle de Culturas.
                        Obj_Cria_Arquivo.Write("34") 'Código da Operação.
                        Obj_Cria_Arquivo.Write(Format(nr_Tot_Culturas, "00000")) 'Tot. Registros Culturas.
                        Obj_Cria_Arquivo.WriteLine()

                    End If

                    ' nr_Reg_11 counts participant blocks (records 30), not the record 11 lines
                    ' written per note. Its value is written in record 40.
                    nr_Reg_11 = nr_Reg_11 + 1

                    ProgressBar.Value = ProgressBar.Value + 1

                    rs_Exportar_Participantes.MoveNext()

                Loop

            End If

            st_Status.Text = "Aguarde... Gerando Registro 40."
            Application.DoEvents()

            'Grava Registro 40 - Controle Itens e Participantes.
            Obj_Cria_Arquivo.Write("40") 'Código da Operação.
            ' Record 40 holds three 5-digit totals in this order: notes from both sections, stock
            ' item lines and participant blocks.
            Obj_Cria_Arquivo.Write(Format(nr_Reg_10_Vendas, "00000")) 'Tot. Registros 10.
            Obj_Cria_Arquivo.Write(Format(nr_Tot_Produtos, "00000")) 'Tot. Registros de Itens de Estoque.
            Obj_Cria_Arquivo.Write(Format(nr_Reg_11, "00000")) 'Tot. Registros de Participantes.
            Obj_Cria_Arquivo.WriteLine()

            Dim Final_Time As Date = Now

            ' The elapsed time is measured from just before the first query to just after record
            ' 40 is written.
            Final = Final_Time.Subtract(Inicio)

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & st_Arquivo & ".txt")
            ' Both values are totals of the same span, so 90 seconds shows as "1.500000 minutos e
            ' 90.000000 segundos". The decimal separator follows the current culture.
            TreeView.Nodes.Add("Tempo decorrido: " & Final.TotalMinutes.ToString("0.000000") & " minutos e " &
                                                     Final.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            Inicio = Now

            Final = Inicio.Subtract(Inicio)

            Final = Nothing

            st_Arquivo = String.Empty
            st_Caminho_Arquivo = String.Empty

            'Fecha o Arquivo.
            Obj_Cria_Arquivo.Close()

            ' Each recordset is closed only if it is open, then released. On the success path the
            ' file has already been closed, which flushes the writer's buffer to disk.
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            rs = Nothing

            If rs_Itens.State = ADODB.ObjectStateEnum.adStateOpen Then rs_Itens.Close()
            rs_Itens = Nothing

            If rs_Exportar_Participantes.State = ADODB.ObjectStateEnum.adStateOpen Then rs_Exportar_Participantes.Close()
            rs_Exportar_Participantes = Nothing

            If rs_Exportar_Basf_Culturas.State = ADODB.ObjectStateEnum.adStateOpen Then rs_Exportar_Basf_Culturas.Close()
            rs_Exportar_Basf_Culturas = Nothing

            st_SQL = String.Empty
            st_Where = String.Empty
            st_Cidade = String.Empty

            ' The progress bar is hidden and Loading_Fim is called after the last section. This
            ' pairs with the Loading_Inicia calls made before each query's output.
            ProgressBar.Visible = False

            Loading_Fim()

            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' On any exception the writer is closed, so the records written so far stay in the
            ' file and a partial export remains on disk. Each recordset is checked for Nothing and
            ' for its open state before it is closed.
            Obj_Cria_Arquivo.Close()
            If rs IsNot Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            If rs_Itens IsNot Nothing AndAlso rs_Itens.State = ADODB.ObjectStateEnum.adStateOpen Then rs_Itens.Close()
            If rs_Exportar_Participantes IsNot Nothing AndAlso rs_Exportar_Participantes.State = ADODB.ObjectStateEnum.adStateOpen Then rs_Exportar_Participantes.Close()
            If rs_Exportar_Basf_Culturas IsNot Nothing AndAlso rs_Exportar_Basf_Culturas.State = ADODB.ObjectStateEnum.adStateOpen Then rs_Exportar_Basf_Culturas.Close()
            ProgressBar.Visible = False
            Loading_Fim()
            ' Trata_Erros receives the exception message followed by the name of the running
            ' method, Gerar_Arquivo_Basf, along with the form name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try


    End Sub

#End Region

End Class
