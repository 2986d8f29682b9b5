Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    'BANCO DE DADOS PRINCIPAL:
    Dim TbNotaEmitidaItens As New ADODB.Recordset
    Dim TbNotaEmitida_Total As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset

    'PADRAO - MELHOR CENARIO OU JULGO ACONSELHAVEL, MESMO NAO SENDO O ATUAL
    Dim Cod_Almoxarifado_Padrao As String = ""               'PADRAO -> Deixar em Branco, para ignorar esta Condicao de Pesquisa.
    Dim Ds_Almoxarifado_Padrao As String = ""                'PADRAO -> Deixar em Branco

    'REGRAS - PARA PERMITIR ALTERACOES NA TELA
    Dim X_Permitir_Usuario_Almoxarifado As Boolean = True    'PADRAO -> TRUE          -> Ainda não exige almoxarifado para iniciar o uso do pedido de venda..

    'PROMOCAO - SOMENTE PARA CONSULTA

    'CODIGO INTERNO PARA USO GERAL NA MANIPULACAO DE DADOS
    Dim Ds_Grade_Tributaria As New DataSet        'Esta "Dim", tambem serve para criar a tabela que irá manipular os dados da grade.
    Dim X_Cod_Identificacao_OBS As Boolean = False

    'CODIGO EXTERNO PARA BUSCAR OPCOES DE CONFIGURACOES NA TABELA DA EMPRESA
    'CODIGO EXTERNO PARA BUSCAR OPCOES GERAIS NA TABELA DE PONTO DE VENDA
    Dim Pr_Maximo_Desconto_Promocao As String = "0"
    Dim X_Bloquear_Edicao_Dados As Boolean = False
    Dim X_Usa_Grade_Tributaria As Boolean = False
    ''' <summary>
    ''' Unlike the "0" default of Pr_Maximo_Desconto_Promocao, this starts empty, so any numeric
    ''' conversion of it must accept "".
    ''' </summary>
    Dim Pr_Maximo_Desconto_Usuario As String = ""

    'CODIGO EXTERNO PARA BUSCAR OPÇÕES ESPECIFICAS DA TABELA DE CADASTRO DE ITEM
    Dim Cod_Tabela_Preco_Validar As String = ""

    'CODIGO EXTERNO PARA BUSCAR OPÇÕES ESPECIFICAS DA TABELA DE CADASTRO DE ITEM NOTA FISCAL NACIONAL
    Dim Al_PIS As String = "0"     'PADRAO - Nao Alterar
    Dim Al_COFINS As String = "0"     'PADRAO - Nao Alterar

    'CODIGO EXTERNO PARA BUSCAR OPÇÕES ESPECIFICAS DE OUTRAS TABELAS
    'PADRAO - TODAS AS OPCOES FICAM AQUI EM CIMA. CUIDADO AO INSERIR ALGO AQUI.
    Dim X_Utiliza_Abreviatura_Un_Conversao As String = ""


    'VARIVEIS LIGADAS DIRETAMENTE COM A VARIAVEL DO MODULO (VM)
    'NAO COLOCAR NENHUMA VARIAVEL A MAIS AQUI DE BAIXO.
    Dim X_Pesquisa_Cod_Identificacao_Vinculado As Boolean = False
    Dim X_Gerar_Observacao_Regra_Automatico As Boolean = False
    ''' <summary>
    ''' The (0) bound makes a one-slot array, not an empty one: Length is 1 and element 0 is Nothing
    ''' until assigned, so readers must allow for that.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String      'VM -> Deixar sempre com essa Inicializacao
    ''' <summary>
    ''' Same one-slot shape as Vetor_Dados_Atual, so both arrays start with matching bounds.
    ''' </summary>
    Dim Vetor_Dados_Anterior(0) As String   'VM -> Deixar sempre com essa Inicializacao

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed components are
            ' left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
