' Part of the Boleto class that prepares per-instance settings when it is built with a connection,
' and turns numeric codes read from bank return files into readable Portuguese descriptions. The
' connection constructor fills Cod_Formulario, Dt_Atual and X_Gera_Boleto_Saldo_Zero, which any
' other part of the partial class can then read. Each lookup function builds a fresh array of
' messages on every call, so nothing is cached between calls, and indexes that array with the code
' it receives. Occurrence functions take one code. Reason functions take two: one chooses which
' set of reasons is loaded and the other indexes it. On an exception, each function passes the
' message and the method name to Trata_Erros and returns an empty string.
Imports nMivorio.ServicosBancarios

Partial Public Class Boleto

    ''' <summary>
    ''' Dim at class level declares Private fields that every file of the partial class Boleto can
    ''' use; Carteira is created with the instance whichever constructor runs, because field
    ''' initializers run in both.
    ''' </summary>
    Dim Carteira As New Cobranca.CarteiraCobranca
    ''' <summary>
    ''' Starts empty, and neither constructor shown assigns it, so any other value must be set
    ''' elsewhere in the class.
    ''' </summary>
    Dim Nr_Modalidade_Cobranca As String = ""
    ''' <summary>
    ''' Holds, as text, whatever Busca_DataHora_Servidor returns in the connection constructor; it
    ''' stays empty with the parameterless constructor or when an earlier step throws.
    ''' </summary>
    Dim Dt_Atual As String = ""
    ''' <summary>
    ''' Code of the installment form record, kept as text; it becomes "0" when the lookup returns
    ''' something non-numeric.
    ''' </summary>
    Dim Cod_Formulario As String = ""
    ''' <summary>
    ''' Defaults to True and is overwritten only when the financial configuration returns at least
    ''' one row, so a missing configuration leaves it True.
    ''' </summary>
    Dim X_Gera_Boleto_Saldo_Zero As Boolean = True

    ''' <summary>
    ''' Backing field of the private property below; it starts empty and the setter applies no
    ''' validation, so any part of the class may store any string.
    ''' </summary>
    Private _Campo_Livre_CodBarras As String = ""
    ''' <summary>
    ''' Private, so only code inside Boleto reads or writes it; Get and Set pass the backing field
    ''' through unchanged.
    ''' </summary>
    Private Property Campo_Livre_CodBarras() As String
        Get
            Return _Campo_Livre_CodBarras
        End Get
        Set(ByVal Value As String)
            _Campo_Livre_CodBarras = Value
        End Set
    End Property

    ''' <summary>The slip rules alone (bar code, typeable line, check digits), for the bank classes of Boletos.Bancos.</summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Loads the per-instance settings in a fixed order: connect, read the form code, read the
    ''' server date, then read the financial configuration. The whole sequence shares one Try, so an
    ''' exception at any step skips the rest and leaves those fields at their declared defaults. The
    ''' object is still constructed, and the error only reaches Trata_Erros.
    ''' </summary>
    Sub New(ByVal _Conexao As Conexao)

        Try

            '---------- No formulário de Parcelas Receber, o código não é o de código de parcelas
            _Conexao.Conectar(True)

            ' The status text is set and Application.DoEvents is called before each lookup, so the
            ' message is painted before the next call runs on the UI thread.
            Variaveis.st_Status.Text = "Aguarde... Buscando Código do Formulário."
            Application.DoEvents()

            ' The filter is a fixed literal with no outside input; it selects the row whose
            ' DS_NOMEFORM names the installment receivables form.
            Cod_Formulario = Busca_Campo_Tabela("",
                    "CD_FORMULARIO",
                    "TBL_FORMULARIOS",
                    "DS_NOMEFORM = 'frm_Financeiro_Titulos_AReceber_Parcelas'",
                    "")

            ' Assigning the integer 0 to this String field stores the text "0" through implicit
            ' conversion, so an empty or non-numeric lookup result ends up as "0".
            If Not (IsNumeric(Cod_Formulario)) Then Cod_Formulario = 0

            Variaveis.st_Status.Text = "Aguarde... Buscando Data Atual do Servidor."
            Application.DoEvents()

            ' The date comes from the server rather than the local machine and is kept as a
            ' string.
            Dt_Atual = Busca_DataHora_Servidor(4)

            ' The new DataSet is replaced at once by the one that Get_Configuracoes_Financeiras
            ' returns.
            Dim dsConf As DataSet = New DataSet

            dsConf = Get_Configuracoes_Financeiras()

            ' Both checks guard the row access below: with no tables or no rows, the flag keeps
            ' its default True instead of throwing.
            If dsConf.Tables.Count > 0 Then

                If dsConf.Tables(0).Rows.Count > 0 Then
                    ' Only the first row is read. The column text is converted implicitly to
                    ' Boolean, so "True", "False" or numeric text work (for example "0" gives
                    ' False and "1" gives True). Any other text throws and is handled by the Catch
                    ' below, and so does a DBNull value, whose ToString is empty.
                    X_Gera_Boleto_Saldo_Zero = dsConf.Tables(0).Rows(0).Item("X_GERAR_BOLETOS_SALDO_ZERO").ToString
                End If

            End If

        Catch ex As Exception
            ' Reports the exception text together with the current method name; for a constructor,
            ' GetCurrentMethod().Name is ".ctor".
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Lista os nomes de todos os recursos incorporados nessa implementação.
    ''' </summary>
    ''' <returns>Um array de nomes de recursos</returns>
    Public Function GetEmbeddedResourceNames() As String()

        ' Reads the manifest of the assembly that contains this code, not the calling assembly, so
        ' the names come from wherever Boleto is compiled.
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Return asm.GetManifestResourceNames

    End Function

    ''' <summary>
    ''' Exibe uma caixa de mensagem com todos os nomes de recursos incorporados.
    ''' </summary>
    Public Sub ShowResourceNames()

        Dim names As String() = GetEmbeddedResourceNames()
        ' The capacity argument is the number of names, not characters; StringBuilder grows as
        ' needed, so this only sets its starting size.
        Dim sb As New Text.StringBuilder(names.Length)

        For Each name As String In names
            ' Each name is followed by CR+LF, so the message shows one name per line and ends with
            ' a line break; with no resources the box is empty.
            sb.AppendFormat("{0}{1}", name, vbCrLf)
        Next

        ' Shows the list in a modal box, so the call returns only after the user closes it.
        MessageBox.Show(sb.ToString())

    End Sub

#Region " Leitura do arquivo de RETORNO do BANCO "

    ''' <summary>
    ''' Maps an occurrence code from the return file to its description. Codes from 0 to 100 without
    ''' an entry return Nothing, not an empty string. Codes outside 0 to 100 throw inside the Try,
    ''' are reported and return "". Example: 6 gives "Liquidação normal" and 7 gives Nothing.
    ''' </summary>
    Public Function Get_Ocorrencia_AutBank(ByVal Nr_Posicao As Long) As String


        Try
            ' An upper bound of 100 gives 101 slots, indexes 0 through 100; the table is rebuilt
            ' on every call.
            Dim Msg_Comando(100) As String


            Msg_Comando(2) = "Entrada Confirmada"
            Msg_Comando(3) = "Entrada Rejeitada"
            Msg_Comando(5) = "Campo Livre Alterado"
            Msg_Comando(6) = "Liquidação normal"
            Msg_Comando(8) = "Liquidação em cartório"
            Msg_Comando(9) = "Baixa Automatica"
            Msg_Comando(10) = "Baixa por ter sido Liquidado"
            Msg_Comando(12) = "Confirma Abatimento"
            Msg_Comando(13) = "Abatimento Cancelado"
            Msg_Comando(14) = "Vencimento Alterado "
            Msg_Comando(15) = "Baixas Rejeitadas"
            Msg_Comando(16) = "Instruções Rejeitadas"
            Msg_Comando(19) = "Confirma Recebimento de Ordem de Protesto"
            Msg_Comando(20) = "Confirma recebimento de Ordem de Sustação"
            Msg_Comando(22) = "Seu Número Alterado"
            Msg_Comando(23) = "Título Enviado para Cartório"
            Msg_Comando(24) = "Confirma Recebimento de Ordem de não Protestar"
            Msg_Comando(40) = "Tarifa de Entrada (debitada na liquidação)"
            Msg_Comando(43) = "Baixado por ter sido Protestado"
            Msg_Comando(96) = "Tarifa sobre Instruções - Mês Anterior"
            Msg_Comando(97) = "Tarifa sobre Baixar - Mês Anterior"
            Msg_Comando(98) = "Tarifa sobre Entradas - Mês Anterior"
            Msg_Comando(99) = "Tarifa sobre Instruções de Protestor/Sustação- Mês Anterior"

            ' Assigning to the function name sets the return value. The Long index is narrowed to
            ' Integer for the array access, so a value beyond Integer range also ends in the
            ' Catch.
            Get_Ocorrencia_AutBank = Msg_Comando(Nr_Posicao)

        Catch ex As Exception
            ' In these lookups the Catch mainly fires for an index outside the array; the message
            ' joins the exception text and the method name.
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Ocorrencia_AutBank = ""
        End Try

    End Function
    ''' <summary>
    ''' Returns the reason code, a space and its text. Nr_Posicao chooses which set of reasons is
    ''' loaded (3, 15 or 16), and the string Comando is the index into it. Example: Nr_Posicao 3
    ''' with Comando "14" gives "14 Registro em duplicidade", while Nr_Posicao 15 with Comando "14"
    ''' gives "14 ", because that slot stays Nothing and concatenates as empty.
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_AutBank(ByVal Nr_Posicao As Long, Comando As String) As String


        Try
            ' Sized for indexes 0 to 5000; only the slots of the chosen case are filled.
            Dim Msg_Comando(5000) As String

            ' Any other occurrence code fills nothing, so the result is just the reason code
            ' followed by a space.
            Select Case Nr_Posicao


                ' Reasons for a rejected entry, which is occurrence 3 in the occurrence table
                ' above.
                Case 3

                    Msg_Comando(3) = "CEP inválido – Não temos cobrador – Cobrador não Localizado"
                    Msg_Comando(4) = "Sigla do Estado inválida"
                    Msg_Comando(5) = "Data de Vencimento inválida ou fora do prazo mínimo"
                    Msg_Comando(6) = "Código do Banco inválido"
                    Msg_Comando(7) = "Valor do Título é menor ou igual a zero"
                    Msg_Comando(8) = "Nome do sacado não informado"
                    Msg_Comando(10) = "Logradouro não informado"
                    Msg_Comando(14) = "Registro em duplicidade"
                    Msg_Comando(16) = "Valor de desconto informado e data não informada"
                    Msg_Comando(17) = "Data de desconto informada e valor não informado"
                    Msg_Comando(19) = "Data de desconto maior que a data de vencimento"
                    Msg_Comando(20) = "Valor de IOF não numérico"
                    Msg_Comando(22) = "Valor de desconto + abatimento maior que o valor do título"
                    Msg_Comando(24) = "Tipo de inscrição do sacado inválido (difere de 01 e 02)"
                    Msg_Comando(25) = "CGC ou CPF do sacado inválido (aceito com restrições)"
                    Msg_Comando(26) = "Espécies de documento inválida (difere de 01...10,13 e 99)"
                    Msg_Comando(27) = "Data de emissão do título inválida"
                    Msg_Comando(28) = "Seu número não informado"
                    Msg_Comando(29) = "CEP é igual a espaço ou zeros; ou não numérico"
                    Msg_Comando(30) = "Valor do título não numérico"
                    Msg_Comando(36) = "Valor de permanência não numérico"
                    Msg_Comando(37) = "Valor de permanência inconsistente, pois, dentro de um mês, será maior que o valor do título"
                    Msg_Comando(38) = "Valor de desconto não numérico"
                    Msg_Comando(39) = "Valor de abatimento não numérico"
                    Msg_Comando(41) = "Remessa de cobrança expressa sendo que a carteira não é de cobrança simples"
                    Msg_Comando(42) = "Título já existente em nossos registros. Nosso número não aceito"
                    Msg_Comando(43) = "Título enviado em duplicidade nesse movimento"
                    Msg_Comando(44) = "Título zerado ou em branco; ou não numérico em remessa de cobrança expressa"
                    Msg_Comando(45) = "DV do título inválido – Cobrança Expressa"
                    Msg_Comando(46) = "Título enviado fora da faixa de Nosso Número, estipulada para Cobrança Expressa (de 800.000 a 999.999)"
                    Msg_Comando(53) = "Prazo de vencimento do título excede ao da contratação"
                    Msg_Comando(54) = "Banco informado não e nosso correspondente 140-142"
                    Msg_Comando(55) = "Banco correspondente informado não cobra este CEP ou não possui faixas de CEP cadastradas"
                    Msg_Comando(56) = "Nosso número no correspondente não foi informado"
                    Msg_Comando(57) = "Remessa contendo duas instruções incompatíveis – não protesta e dias de protesto"
                    Msg_Comando(58) = "Entradas Rejeitadas – Cobrança Caucionada e Vinculada"
                    Msg_Comando(59) = "Título excede Prazo Máximo de Vencimento"
                    Msg_Comando(60) = "CGC/CPF do sacado inválido – título recusado"
                    '============================================================================================

                Case 15

                    ' Reasons for a rejected write-off, occurrence 15 in the occurrence table.
                    Msg_Comando(5) = "Solicitação de baixa para título já baixado ou liquidado"
                    Msg_Comando(6) = "Solicitação de baixa para título não registrado no sistema"
                    Msg_Comando(8) = "Solicitação de baixa para título em float"


                ' Reasons for rejected instructions, occurrence 16; slot 99 covers an unknown
                ' remittance occurrence.
                Case 16

                    Msg_Comando(4) = "Data de vencimento não numérica ou inválida"
                    Msg_Comando(14) = "Registro em duplicidade"
                    Msg_Comando(20) = "Campo livre não informado"
                    Msg_Comando(21) = "Título não registrado no sistema"
                    Msg_Comando(22) = "Título baixado ou liquidado"
                    Msg_Comando(27) = "Instrução não aceita, por não ter sido emitida ordem de protesto ao cartório"
                    Msg_Comando(28) = "Título tem instrução de cartório ativa"
                    Msg_Comando(29) = "Título não tem instrução de carteira ativa"
                    Msg_Comando(30) = "Existe instrução de não protestar, ativa para o título"
                    Msg_Comando(37) = "Título Descontado – Instrução não permitida para a carteira"
                    Msg_Comando(38) = "Valor do abatimento não numérico ou maior que a soma do valor do título + permanência + multa"
                    Msg_Comando(39) = "Título em cartório"
                    Msg_Comando(40) = "Instrução recusada – cobrança vinculada / caucionada"
                    Msg_Comando(99) = "Ocorrência desconhecida na remessa"


            End Select


            ' Comando is used directly as the array index, so it is converted implicitly from
            ' String to Integer, and "07" becomes 7. Non-numeric text or a value above 5000
            ' throws, reaches the Catch and yields "".
            Get_Motivo_Ocorrencia_AutBank = Comando & " " & Msg_Comando(Comando)


        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Motivo_Ocorrencia_AutBank = ""
        End Try

    End Function


    ''' <summary>
    ''' Uses the same code table and behaves the same way as the first occurrence function: unmapped
    ''' codes from 0 to 100 return Nothing, and out-of-range codes are reported and return "".
    ''' </summary>
    Public Function Get_Ocorrencia_Daycoval(ByVal Nr_Posicao As Long) As String


        Try
            ' Slots 0 to 100; the Long argument must also fit in Integer, or the access throws.
            Dim Msg_Comando(100) As String


            Msg_Comando(2) = "Entrada Confirmada"
            Msg_Comando(3) = "Entrada Rejeitada"
            Msg_Comando(5) = "Campo Livre Alterado"
            Msg_Comando(6) = "Liquidação normal"
            Msg_Comando(8) = "Liquidação em cartório"
            Msg_Comando(9) = "Baixa Automatica"
            Msg_Comando(10) = "Baixa por ter sido Liquidado"
            Msg_Comando(12) = "Confirma Abatimento"
            Msg_Comando(13) = "Abatimento Cancelado"
            Msg_Comando(14) = "Vencimento Alterado "
            Msg_Comando(15) = "Baixas Rejeitadas"
            Msg_Comando(16) = "Instruções Rejeitadas"
            Msg_Comando(19) = "Confirma Recebimento de Ordem de Protesto"
            Msg_Comando(20) = "Confirma recebimento de Ordem de Sustação"
            Msg_Comando(22) = "Seu Número Alterado"
            Msg_Comando(23) = "Título Enviado para Cartório"
            Msg_Comando(24) = "Confirma Recebimento de Ordem de não Protestar"
            Msg_Comando(40) = "Tarifa de Entrada (debitada na liquidação)"
            Msg_Comando(43) = "Baixado por ter sido Protestado"
            Msg_Comando(96) = "Tarifa sobre Instruções - Mês Anterior"
            Msg_Comando(97) = "Tarifa sobre Baixar - Mês Anterior"
            Msg_Comando(98) = "Tarifa sobre Entradas - Mês Anterior"
            Msg_Comando(99) = "Tarifa sobre Instruções de Protestor/Sustação- Mês Anterior"

            ' Codes such as 1, 4, 7 or 11 have no entry and return Nothing.
            Get_Ocorrencia_Daycoval = Msg_Comando(Nr_Posicao)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Ocorrencia_Daycoval = ""
        End Try

    End Function
    ''' <summary>
    ''' Same reason tables and result format as the reason function above. Example: Nr_Posicao 16
    ''' with Comando "40" gives "40 Instrução recusada – cobrança vinculada / caucionada".
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_Daycoval(ByVal Nr_Posicao As Long, Comando As String) As String

        ' The IsNumeric check comes first, so non-numeric text returns "" directly without
        ' reaching Trata_Erros, whereas the earlier reason function throws and reports it.
        If IsNumeric(Comando) Then

            Try
                Dim Msg_Comando(5000) As String

                ' Occurrence codes other than 3, 15 and 16 leave the table empty, so the result is
                ' the code and a space.
                Select Case Nr_Posicao


                    ' Rejected-entry reasons, identical to the first reason function.
                    Case 3

                        Msg_Comando(3) = "CEP inválido – Não temos cobrador – Cobrador não Localizado"
                        Msg_Comando(4) = "Sigla do Estado inválida"
                        Msg_Comando(5) = "Data de Vencimento inválida ou fora do prazo mínimo"
                        Msg_Comando(6) = "Código do Banco inválido"
                        Msg_Comando(7) = "Valor do Título é menor ou igual a zero"
                        Msg_Comando(8) = "Nome do sacado não informado"
                        Msg_Comando(10) = "Logradouro não informado"
                        Msg_Comando(14) = "Registro em duplicidade"
                        Msg_Comando(16) = "Valor de desconto informado e data não informada"
                        Msg_Comando(17) = "Data de desconto informada e valor não informado"
                        Msg_Comando(19) = "Data de desconto maior que a data de vencimento"
                        Msg_Comando(20) = "Valor de IOF não numérico"
                        Msg_Comando(22) = "Valor de desconto + abatimento maior que o valor do título"
                        Msg_Comando(24) = "Tipo de inscrição do sacado inválido (difere de 01 e 02)"
                        Msg_Comando(25) = "CGC ou CPF do sacado inválido (aceito com restrições)"
                        Msg_Comando(26) = "Espécies de documento inválida (difere de 01...10,13 e 99)"
                        Msg_Comando(27) = "Data de emissão do título inválida"
                        Msg_Comando(28) = "Seu número não informado"
                        Msg_Comando(29) = "CEP é igual a espaço ou zeros; ou não numérico"
                        Msg_Comando(30) = "Valor do título não numérico"
                        Msg_Comando(36) = "Valor de permanência não numérico"
                        Msg_Comando(37) = "Valor de permanência inconsistente, pois, dentro de um mês, será maior que o valor do título"
                        Msg_Comando(38) = "Valor de desconto não numérico"
                        Msg_Comando(39) = "Valor de abatimento não numérico"
                        Msg_Comando(41) = "Remessa de cobrança expressa sendo que a carteira não é de cobrança simples"
                        Msg_Comando(42) = "Título já existente em nossos registros. Nosso número não aceito"
                        Msg_Comando(43) = "Título enviado em duplicidade nesse movimento"
                        Msg_Comando(44) = "Título zerado ou em branco; ou não numérico em remessa de cobrança expressa"
                        Msg_Comando(45) = "DV do título inválido – Cobrança Expressa"
                        Msg_Comando(46) = "Título enviado fora da faixa de Nosso Número, estipulada para Cobrança Expressa (de 800.000 a 999.999)"
                        Msg_Comando(53) = "Prazo de vencimento do título excede ao da contratação"
                        Msg_Comando(54) = "Banco informado não e nosso correspondente 140-142"
                        Msg_Comando(55) = "Banco correspondente informado não cobra este CEP ou não possui faixas de CEP cadastradas"
                        Msg_Comando(56) = "Nosso número no correspondente não foi informado"
                        Msg_Comando(57) = "Remessa contendo duas instruções incompatíveis – não protesta e dias de protesto"
                        Msg_Comando(58) = "Entradas Rejeitadas – Cobrança Caucionada e Vinculada"
                        Msg_Comando(59) = "Título excede Prazo Máximo de Vencimento"
                        Msg_Comando(60) = "CGC/CPF do sacado inválido – título recusado"
                        '============================================================================================

                    Case 15

                        Msg_Comando(5) = "Solicitação de baixa para título já baixado ou liquidado"
                        Msg_Comando(6) = "Solicitação de baixa para título não registrado no sistema"
                        Msg_Comando(8) = "Solicitação de baixa para título em float"


                    Case 16

                        ' Rejected-instruction reasons for occurrence 16, with slot 99 for an
                        ' unknown remittance occurrence.
                        Msg_Comando(4) = "Data de vencimento não numérica ou inválida"
                        Msg_Comando(14) = "Registro em duplicidade"
                        Msg_Comando(20) = "Campo livre não informado"
                        Msg_Comando(21) = "Título não registrado no sistema"
                        Msg_Comando(22) = "Título baixado ou liquidado"
                        Msg_Comando(27) = "Instrução não aceita, por não ter sido emitida ordem de protesto ao cartório"
                        Msg_Comando(28) = "Título tem instrução de cartório ativa"
                        Msg_Comando(29) = "Título não tem instrução de carteira ativa"
                        Msg_Comando(30) = "Existe instrução de não protestar, ativa para o título"
                        Msg_Comando(37) = "Título Descontado – Instrução não permitida para a carteira"
                        Msg_Comando(38) = "Valor do abatimento não numérico ou maior que a soma do valor do título + permanência + multa"
                        Msg_Comando(39) = "Título em cartório"
                        Msg_Comando(40) = "Instrução recusada – cobrança vinculada / caucionada"
                        Msg_Comando(99) = "Ocorrência desconhecida na remessa"


                End Select


                ' Numeric text above 5000, or a negative value, still throws here and is reported
                ' through the Catch.
                Get_Motivo_Ocorrencia_Daycoval = Comando & " " & Msg_Comando(Comando)


            Catch ex As Exception
                Trata_Erros(ex.Message & vbNewLine & _
                            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                Get_Motivo_Ocorrencia_Daycoval = ""
            End Try

        Else

            ' Non-numeric Comando, including an empty string, ends here with an empty result.
            Get_Motivo_Ocorrencia_Daycoval = ""

        End If

    End Function


    ''' <summary>
    ''' Occurrence table in which each description carries its own two-digit code prefix, so 9 gives
    ''' "09-Baixa de Titulo". Unmapped codes from 0 to 100 return Nothing, and codes outside that
    ''' range are reported and return "".
    ''' </summary>
    Public Function Get_Ocorrencia_Viacred(ByVal Nr_Posicao As Long) As String

        Try
            Dim Msg_Comando(100) As String


            Msg_Comando(2) = "02-Confirmacao de Entrada de Título"
            Msg_Comando(3) = "03-Comando recusado /ver posicao 087/088/"
            Msg_Comando(5) = "05-Liquidado sem registro (carteira 17-tipo4)"
            Msg_Comando(6) = "06-Liquidacao Normal"
            Msg_Comando(7) = "07-Liquidacao por Conta"
            Msg_Comando(8) = "08-Liquidacao por Saldo"
            Msg_Comando(9) = "09-Baixa de Titulo"
            Msg_Comando(10) = "10-Baixa Solicitada"
            Msg_Comando(11) = "11-Titulos em Ser /constara somente do arquivo de existência de cobranca, fornecido " & _
                              "mediante solicitação do cliente"
            Msg_Comando(12) = "12-Abatimento Concedido"
            Msg_Comando(13) = "13-Abatimento Cancelado"
            Msg_Comando(14) = "14-Alteracao de Vencimento do título"
            Msg_Comando(15) = "15-Liquidacao em Cartorio"
            Msg_Comando(16) = "16-Confirmação de altyeração de juros de mora"
            Msg_Comando(19) = "19-Confirmacao de recebimento de instruções para protesto"
            Msg_Comando(20) = "20-Debito em Conta"
            Msg_Comando(21) = "21-Alteracao do Nome do Sacado"
            Msg_Comando(22) = "22-Alteracao do Endereco do Sacado"
            Msg_Comando(23) = "23-Indicacao de encaminhamento a cartório"
            Msg_Comando(24) = "24-Sustar Protesto"
            Msg_Comando(25) = "25-Dispensar Juros de mora"
            Msg_Comando(28) = "28-Manutencao de titulo vencido"
            Msg_Comando(31) = "31-Conceder desconto"
            Msg_Comando(32) = "32-Nao conceder desconto"
            Msg_Comando(33) = "33-Retificar desconto"
            Msg_Comando(34) = "34-Alterar data para desconto"
            Msg_Comando(35) = "35-Cobrar Multa"
            Msg_Comando(36) = "36-Dispensar Multa"
            Msg_Comando(37) = "37-Dispensar Indexador"
            Msg_Comando(38) = "38-Dispensar prazo limite para recebimento"
            Msg_Comando(39) = "39-Alterar prazo limite para recebimento"
            Msg_Comando(44) = "44-Título pago com cheque devolvido"
            Msg_Comando(46) = "46-Título pago com cheque, aguardando compensação"
            Msg_Comando(72) = "72-Alteracao de tipo de cobranca/específico para títulos das carteiras 11 e 17"
            Msg_Comando(96) = "96-Despesas de Protesto"
            Msg_Comando(97) = "97-Despesas de Sustacao de Protesto"
            Msg_Comando(98) = "98-Debito de Custas Antecipadas"


            ' Slots such as 1, 4, 17 and 18 were never set, so those codes return Nothing rather
            ' than text.
            Get_Ocorrencia_Viacred = Msg_Comando(Nr_Posicao)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Ocorrencia_Viacred = ""
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other reason functions, the set of reasons is chosen by Comando and the text is
    ''' looked up by Nr_Posicao, and the result is the stored text alone, already prefixed with its
    ''' code. Example: Comando "06" with Nr_Posicao 3 gives "03-liquidação por saldo", while Comando
    ''' "3" with Nr_Posicao 3 gives "03-valor dos juros por um dia inválido".
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_Viacred(ByVal Nr_Posicao As Long, Comando As String) As String


        Try
            ' Only indexes 0 to 100 exist, so an Nr_Posicao above 100 throws, is reported and
            ' returns "".
            Dim Msg_Comando(100) As String

            If IsNumeric(Comando) Then

                ' Converting through Double and back into the String parameter normalizes the
                ' text, so "05" becomes "5".
                Comando = CType(Comando, Double)

                ' The String is converted to a number for each numeric Case test, so only the
                ' whole codes listed below fill the table.
                Select Case Comando

                    ' Liquidation reasons, shared by occurrences 5, 6, 7, 8 and 15, which are all
                    ' kinds of liquidation in the occurrence table above.
                    Case 5, 6, 7, 8, 15
                        Msg_Comando(1) = "01-liquidação normal"
                        Msg_Comando(2) = "02-liquidação parcial"
                        Msg_Comando(3) = "03-liquidação por saldo"
                        Msg_Comando(4) = "04-liquidação com cheque a compensar"
                        Msg_Comando(5) = "05-liquidação de título sem registro (carteira 7 tipo 4)"
                        Msg_Comando(7) = "07-liquidação na apresentação"
                        Msg_Comando(9) = "09-liquidação em cartório"

                    ' Reasons for an entry confirmation, occurrence 2. Slot 0 holds real text
                    ' here, so reason 0 is a valid code and does not mean "missing".
                    Case 2
                        Msg_Comando(0) = "00-por meio magnético"
                        Msg_Comando(11) = "11-por via convencional"
                        Msg_Comando(16) = "16-por alteração do código do cedente"
                        Msg_Comando(17) = "17-por alteração da variação"
                        Msg_Comando(18) = "18-por alteração da carteira"

                    ' Reasons for occurrences 9, 10 and 20; the slots 46 and 47 carry the same
                    ' text.
                    Case 9, 10, 20
                        Msg_Comando(0) = "00-solicitada pelo cliente"
                        Msg_Comando(15) = "15-protestado"
                        Msg_Comando(18) = "18-por alteração da carteira"
                        Msg_Comando(19) = "19-débito automático"
                        Msg_Comando(31) = "31-liquidado anteriormente"
                        Msg_Comando(32) = "32-habilitado em processo"
                        Msg_Comando(33) = "33-incobrável por nosso intermédio"
                        Msg_Comando(34) = "34-transferido para créditos em liquidação"
                        Msg_Comando(46) = "46-por alteração da variação"
                        Msg_Comando(47) = "47-por alteração da variação"
                        Msg_Comando(51) = "51-acerto"
                        Msg_Comando(90) = "90-baixa automática"

                    ' Rejection reasons for occurrence 3. Gaps such as 66, 68 and 73 to 79 have no
                    ' entry and return Nothing.
                    Case 3

                        Msg_Comando(1) = "01-identificação inválida"
                        Msg_Comando(2) = "02-variação da carteira inválida"
                        Msg_Comando(3) = "03-valor dos juros por um dia inválido"
                        Msg_Comando(4) = "04-valor do desconto inválido"
                        Msg_Comando(5) = "05-espécie de título inválida para carteira/variação"
                        Msg_Comando(6) = "06-espécie de valor invariável inválido"
                        Msg_Comando(7) = "07-prefixo da agência usuária inválido"
                        Msg_Comando(8) = "08-valor do título/apólice inválido"
                        Msg_Comando(9) = "09-data de vencimento inválida"
                        Msg_Comando(10) = "10-fora do prazo/só admissível na carteira"
                        Msg_Comando(11) = "11-inexistência de margem para desconto"
                        Msg_Comando(12) = "12-o banco não tem agência na praça do sacado"
                        Msg_Comando(13) = "13-razões cadastrais"
                        Msg_Comando(14) = "14-sacado interligado com o sacador (só admissível em cobrança simples- " & _
                                                "cart. 11 e 17)"
                        Msg_Comando(15) = "15-Titulo sacado contra órgão do Poder Público (só admissível na carteira 11 e " & _
                                                "sem ordem de protesto)"
                        Msg_Comando(16) = "16-Titulo preenchido de forma irregular"
                        Msg_Comando(17) = "17-Titulo rasurado"
                        Msg_Comando(18) = "18-Endereco do sacado não localizado ou incompleto"
                        Msg_Comando(19) = "19-Codigo do cedente inválido"
                        Msg_Comando(20) = "20-Nome/endereço do cliente não informado (ECT)"
                        Msg_Comando(21) = "21-Carteira inválida"
                        Msg_Comando(22) = "22-Quantidade de valor variável inválida"
                        Msg_Comando(23) = "23-Faixa nosso-numero excedida"
                        Msg_Comando(24) = "24-Valor do abatimento inválido"
                        Msg_Comando(25) = "25-Novo numero do titulo dado pelo cedente inválido"
                        Msg_Comando(26) = "26-Valor do IOF de seguro inválido"
                        Msg_Comando(27) = "27-Nome do sacado/cedente inválido"
                        Msg_Comando(28) = "28-Data do novo vencimento inválida"
                        Msg_Comando(29) = "29-Endereco não informado"
                        Msg_Comando(30) = "30-Registro de título já liquidado (carteira 17-tipo 4)"
                        Msg_Comando(31) = "31-Numero do borderô inválido"
                        Msg_Comando(32) = "32-Nome da pessoa autorizada inválido"
                        Msg_Comando(33) = "33-Nosso número já existente"
                        Msg_Comando(34) = "34-Numero da prestação do contrato inválido"
                        Msg_Comando(35) = "35-percentual de desconto inválido"
                        Msg_Comando(36) = "36-Dias para fichamento de protesto inválido"
                        Msg_Comando(37) = "37-Data de emissão do título inválida"
                        Msg_Comando(38) = "38-Data do vencimento anterior à data da emissão do título"
                        Msg_Comando(39) = "39-Comando de alteração indevido para a carteira"
                        Msg_Comando(40) = "40-Tipo de moeda inválido"
                        Msg_Comando(41) = "41-Abatimento não permitido"
                        Msg_Comando(42) = "42-CEP/UF inválido/não compatíveis (ECT)"
                        Msg_Comando(43) = "43-Código de unidade variável incompatível com a data de emissão do título"
                        Msg_Comando(44) = "44-Dados para debito ao sacado inválidos"
                        Msg_Comando(45) = "45-Carteira/variacao encerrada"
                        Msg_Comando(46) = "46-Convenio encerrado"
                        Msg_Comando(47) = "47-Titulo tem valor diverso do informado"
                        Msg_Comando(48) = "48-Motivo de baixa invalido para a carteira"
                        Msg_Comando(49) = "49-Abatimento a cancelar não consta do título"
                        Msg_Comando(50) = "50-Comando incompatível com a carteira"
                        Msg_Comando(51) = "51-Codigo do convenente invalido"
                        Msg_Comando(52) = "52-Abatimento igual ou maior que o valor do titulo"
                        Msg_Comando(53) = "53-Titulo já se encontra na situação pretendida"
                        Msg_Comando(54) = "54-Titulo fora do prazo admitido para a conta 1"
                        Msg_Comando(55) = "55-Novo vencimento fora dos limites da carteira"
                        Msg_Comando(56) = "56-Titulo não pertence ao convenente"
                        Msg_Comando(57) = "57-Variacao incompatível com a carteira"
                        Msg_Comando(58) = "58-Impossivel a transferencia para a carteira indicada"
                        Msg_Comando(59) = "59-Titulo vencido em transferência para a carteira 51"
                        Msg_Comando(60) = "60-Titulo com prazo superior a 179 dias em transferencia para carteira 51"
                        Msg_Comando(61) = "61-Titulo já foi fichado para protesto"
                        Msg_Comando(62) = "62-Alteracao da situação de debito inválida para o código de responsabilidade"
                        Msg_Comando(63) = "63-DV do nosso número inválido"
                        Msg_Comando(64) = "64-Titulo não passível de débito/baixa - situação anormal"
                        Msg_Comando(65) = "65-Titulo com ordem de não protestar - não pode ser encaminhado a cartório"
                        Msg_Comando(67) = "67-Titulo/carne rejeitado"
                        Msg_Comando(69) = "69-Valor/Percentual de Juros Inválido"
                        Msg_Comando(70) = "70-Título já se encontra isento de juros"
                        Msg_Comando(71) = "71-Código de Juros Inválido"
                        Msg_Comando(72) = "72-Instrução de Protesto Recusada - Cartório/Cidade do Sacado não Protesta Títulos"
                        Msg_Comando(80) = "80-Nosso numero inválido"
                        Msg_Comando(81) = "81-Data para concessão do desconto inválida"
                        Msg_Comando(82) = "82-CEP do sacado inválido"
                        Msg_Comando(83) = "83-Carteira/variacao não localizada no cedente"
                        Msg_Comando(84) = "84-Titulo não localizado na existência"
                        Msg_Comando(99) = "99-Outros motivos"

                    ' Reasons for occurrence 72, the change of collection type.
                    Case 72
                        Msg_Comando(0) = "00-transferência de título de cobrança simples para descontada ou vice-versa"
                        Msg_Comando(52) = "52-reembolso de título vendor ou descontado, quando ocorrerem reembolsos de títulos " & _
                            "por falta de liquidação. Não há migração de carteira descontada para simples."
                End Select

            Else

                ' For non-numeric Comando only slot 0 is set, to "", so Nr_Posicao 0 returns ""
                ' and any other index up to 100 returns Nothing.
                Msg_Comando(0) = ""

            End If

            ' When a numeric Comando matches no Case, every slot is empty and the result is
            ' Nothing.
            Return Msg_Comando(Nr_Posicao)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ' Unlike the unmapped cases above, every reported error returns an empty string rather
            ' than Nothing.
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Same table, prefixes and range behavior as the previous occurrence function. Example: 72
    ''' gives "72-Alteracao de tipo de cobranca/específico para títulos das carteiras 11 e 17".
    ''' </summary>
    Public Function Get_Ocorrencia_Cecred(ByVal Nr_Posicao As Long) As String

        Try
            ' Slots 0 to 100; an index outside them, or a Long beyond Integer range, throws into
            ' the Catch.
            Dim Msg_Comando(100) As String


            Msg_Comando(2) = "02-Confirmacao de Entrada de Título"
            Msg_Comando(3) = "03-Comando recusado /ver posicao 087/088/"
            Msg_Comando(5) = "05-Liquidado sem registro (carteira 17-tipo4)"
            Msg_Comando(6) = "06-Liquidacao Normal"
            Msg_Comando(7) = "07-Liquidacao por Conta"
            Msg_Comando(8) = "08-Liquidacao por Saldo"
            Msg_Comando(9) = "09-Baixa de Titulo"
            Msg_Comando(10) = "10-Baixa Solicitada"
            Msg_Comando(11) = "11-Titulos em Ser /constara somente do arquivo de existência de cobranca, fornecido " & _
                              "mediante solicitação do cliente"
            Msg_Comando(12) = "12-Abatimento Concedido"
            Msg_Comando(13) = "13-Abatimento Cancelado"
            Msg_Comando(14) = "14-Alteracao de Vencimento do título"
            Msg_Comando(15) = "15-Liquidacao em Cartorio"
            Msg_Comando(16) = "16-Confirmação de altyeração de juros de mora"
            Msg_Comando(19) = "19-Confirmacao de recebimento de instruções para protesto"
            Msg_Comando(20) = "20-Debito em Conta"
            Msg_Comando(21) = "21-Alteracao do Nome do Sacado"
            Msg_Comando(22) = "22-Alteracao do Endereco do Sacado"
            Msg_Comando(23) = "23-Indicacao de encaminhamento a cartório"
            Msg_Comando(24) = "24-Sustar Protesto"
            Msg_Comando(25) = "25-Dispensar Juros de mora"
            Msg_Comando(28) = "28-Manutencao de titulo vencido"
            Msg_Comando(31) = "31-Conceder desconto"
            Msg_Comando(32) = "32-Nao conceder desconto"
            Msg_Comando(33) = "33-Retificar desconto"
            Msg_Comando(34) = "34-Alterar data para desconto"
            Msg_Comando(35) = "35-Cobrar Multa"
            Msg_Comando(36) = "36-Dispensar Multa"
            Msg_Comando(37) = "37-Dispensar Indexador"
            Msg_Comando(38) = "38-Dispensar prazo limite para recebimento"
            Msg_Comando(39) = "39-Alterar prazo limite para recebimento"
            Msg_Comando(44) = "44-Título pago com cheque devolvido"
            Msg_Comando(46) = "46-Título pago com cheque, aguardando compensação"
            Msg_Comando(72) = "72-Alteracao de tipo de cobranca/específico para títulos das carteiras 11 e 17"
            Msg_Comando(96) = "96-Despesas de Protesto"
            Msg_Comando(97) = "97-Despesas de Sustacao de Protesto"
            Msg_Comando(98) = "98-Debito de Custas Antecipadas"


            ' Assigning to the function name sets the return value; codes between 0 and 100 that
            ' were never set, such as 1, 4, 17 or 18, return Nothing.
            Get_Ocorrencia_Cecred = Msg_Comando(Nr_Posicao)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ' Reported errors end with an empty string instead of Nothing, so callers see two
            ' different empty results depending on the path taken.
            Get_Ocorrencia_Cecred = ""
        End Try
    End Function

#End Region

End Class
