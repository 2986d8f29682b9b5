Imports System.Runtime.CompilerServices

''' <summary>
''' Small functions the till and the financial screens share that no other file declared.
''' </summary>
Partial Module Funcoes

    ''' <summary>
    ''' The name of the method that calls it, for the logs.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function GetCurrentMethodName() As String
        Return New StackTrace().GetFrame(1).GetMethod().Name
    End Function

    ''' <summary>
    ''' Cuts a value down to the given number of decimal places without rounding (12.349 with 2
    ''' places gives 12.34), the truncation the fiscal printers use when the indicator says so.
    ''' </summary>
    Public Function TruncarValor(ByVal Valor As Decimal, ByVal NumeroCasasDecimais As Integer) As Decimal
        Dim Fator As Decimal = CDec(Math.Pow(10, NumeroCasasDecimais))
        Return Math.Truncate(Valor * Fator) / Fator
    End Function

    ''' <summary>
    ''' A message that closes by itself after Milissegundos, so the till is not held by it; the
    ''' first of Botoes is the only button.
    ''' </summary>
    Public Sub MsgBoxTimer(ByVal Mensagem As String, ByVal Botoes() As String, ByVal Milissegundos As Integer)
        Dim Janela As New Form With {.Text = My.Application.Info.Title, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterScreen,
                                     .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
        Dim Texto As New Label With {.Text = Mensagem, .AutoSize = True, .Padding = New Padding(12), .Dock = DockStyle.Top}
        Dim Botao As New Button With {.Text = If(Botoes IsNot Nothing AndAlso Botoes.Length > 0, Botoes(0), "OK"), .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        Dim Relogio As New Timer With {.Interval = Math.Max(Milissegundos, 1)}
        AddHandler Relogio.Tick, Sub() Janela.Close()
        Janela.Controls.Add(Texto)
        Janela.Controls.Add(Botao)
        Janela.AcceptButton = Botao
        Relogio.Start()
        Janela.ShowDialog()
        Relogio.Dispose()
        Janela.Dispose()
    End Sub

    ''' <summary>
    ''' Whether the logged branch may sell to the entity: always, unless the settings validate the
    ''' customers' branch (X_Validar_Clientes_Filial) and the entity belongs to another branch.
    ''' </summary>
    Public Function FilialLogadaEstaPermitida(ByVal Cod_Entidade As Long, ByVal Cod_Filial As Long) As Boolean
        Try
            If Not Variaveis.X_Validar_Clientes_Filial Then Return True
            Dim Filial_Entidade As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_FILIAL", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cod_Entidade, "", "", False)
            Return Not IsNumeric(Filial_Entidade) OrElse CLng(Filial_Entidade) = Cod_Filial
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The customer's advance balance still open: what came in less what was used
    ''' (TBL_ENTIDADES_ADIANTAMENTOS, customer advances).
    ''' </summary>
    Public Function ObterValorAdiantamentoDisponivel(ByVal Cod_Entidade As Long) As Decimal
        Try
            Dim Saldo As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_SALDO", "TBL_ENTIDADES_ADIANTAMENTOS",
                                                     "CD_ENTIDADE = " & Cod_Entidade & " AND X_ADTO_CLIENTE = 1",
                                                     "SUM(ISNULL(VL_ENTRADA, 0) - ISNULL(VL_SAIDA, 0))", "", False)
            Return If(IsNumeric(Saldo), CDec(Saldo), 0D)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return 0D
        End Try
    End Function

    ''' <summary>
    ''' The customer's receivable account in the chart of accounts of the logged company, found by
    ''' the root of its CPF/CNPJ as the baixa screens do; 0 when it has none.
    ''' </summary>
    Public Function BuscaContaContabil(ByVal Cod_Entidade As String) As Long
        Try
            If Not IsNumeric(Cod_Entidade) Then Return 0
            Dim Documento As String = Mid(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CPFCNPJ", "TBL_ENTIDADES", "CD_ENTIDADE = " & CLng(Cod_Entidade), "", "", False), 1, 10)
            If Trim(Documento) = "" Then Return 0
            Dim Conta As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_CONTA", "TBL_CONTABIL_PLANO_CONTAS",
                                                     "NR_CPFCNPJ LIKE '%" & Replace(Documento, "'", "''") & "%' AND X_ATRIBUTO = 1 AND CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)
            Return If(IsNumeric(Conta), CLng(Conta), 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Whether a product controlled by the Federal Police may be sold to the entity: True when the
    ''' entity has no list of authorized products (TBL_ENTIDADES_PRODUTOS_AUTORIZADOS) or the product
    ''' is in it.
    ''' </summary>
    Public Function Verifica_Produto_Autorizados_PF(ByVal Cod_Entidade As String, ByVal Cod_Produto As String) As Boolean
        Try
            If Not IsNumeric(Cod_Entidade) Then Return True
            If Busca_Count("TBL_ENTIDADES_PRODUTOS_AUTORIZADOS", "CD_ENTIDADE = " & CLng(Cod_Entidade)) = 0 Then Return True
            Return IsNumeric(Cod_Produto) AndAlso
                   Busca_Count("TBL_ENTIDADES_PRODUTOS_AUTORIZADOS", "CD_ENTIDADE = " & CLng(Cod_Entidade) & " AND CD_MATERIAL = " & CLng(Cod_Produto)) > 0
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return False
        End Try
    End Function

End Module
