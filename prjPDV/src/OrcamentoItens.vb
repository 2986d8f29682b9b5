' Copies the columns of the SEL_ORCAMENTOS_ITENS view into a flat set of typed properties, using
' an ADO Recordset opened over the connection held in ConexaoBd.CnBanco. Control starts in the
' private OnPropertyChange, which raises the change event and then passes a quote number to
' ObterItensOrcamento. That method queries the view and walks the rows, turning each column into
' its property's type after mapping null to a fixed default. The Recordset is created and closed
' within the one call, but the connection is shared and must already be open. Failures in both
' methods go to Trata_Erros instead of being thrown, and the loader first records the exception's
' own trace in _st.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Reflection
Imports jalneMex
''' <summary>
''' One line item of a sales quote, with one property per column of the SEL_ORCAMENTOS_ITENS view.
''' Loading is started through OnPropertyChange with the name Cd_Orcamento. Loading copies each row
''' of the quote over the same properties, so afterwards the object holds only the values of the
''' last row read.
''' </summary>
Public Class OrcamentoItens
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Captured with file and line information when the object is built. ObterItensOrcamento
    ''' replaces it with the trace of any exception it catches, so after a failure it describes that
    ''' exception rather than construction.
    ''' </summary>
    Private _st As StackTrace = New StackTrace(True)
    ''' <summary>
    ''' Each backing field matches a column of the same name in SEL_ORCAMENTOS_ITENS, read in
    ''' ObterItensOrcamento. A field added here is not loaded until a matching assignment is added
    ''' there.
    ''' </summary>
    Private _Cd_Orcamento As Integer
    ''' <summary>
    ''' Integer fields receive their column through Visual Basic's late-bound Integer conversion at
    ''' assignment. That conversion rounds a fraction half to even, so 2.5 loads as 2 and 3.5 as 4.
    ''' A value outside the Int32 range throws OverflowException, which ends the load part way
    ''' through a row.
    ''' </summary>
    Private _Cd_Item As Integer
    ''' <summary>
    ''' Holds only what the view returned. Nothing in this class looks up Ds_Material from this code
    ''' or the other way round, so a caller that changes one must keep the other in step itself.
    ''' </summary>
    Private _Cd_Material As Integer
    ''' <summary>
    ''' Cd_Usuario and Cd_Usuarioat come from separate columns, as do Ds_Login and Ds_Loginat. No
    ''' code here ties a user code to its login, so either pair can disagree if a caller sets only
    ''' one side.
    ''' </summary>
    Private _Cd_Usuario As Integer
    Private _Cd_Usuarioat As Integer
    ''' <summary>
    ''' Until a load reads at least one row, String fields such as this hold Nothing. After such a
    ''' load they hold text or String.Empty, so code that reads them before loading, or after a load
    ''' that found no rows, must allow for Nothing.
    ''' </summary>
    Private _Ds_Material As String
    Private _Ds_Unidade As String
    ''' <summary>
    ''' Before any load the Date fields hold Date.MinValue. A quote with no rows leaves them there
    ''' too, which is one way to tell an object that never received a row from a loaded one.
    ''' </summary>
    Private _Dt_Cadastro As Date
    Private _Dt_Atualizacao As Date
    ''' <summary>
    ''' Decimal fields take numeric columns through the late-bound Decimal conversion. A null column
    ''' arrives from IIf as the Integer 0 and is widened to 0D at assignment.
    ''' </summary>
    Private _Nr_Quantidade As Decimal
    Private _Vl_Unitario As Decimal
    ''' <summary>
    ''' No field in this class is derived from another. A row with quantity 3, unit value 10.00 and
    ''' a stored total of 25.00 loads 25.00 here, since nothing multiplies the first two.
    ''' </summary>
    Private _Vl_Total As Decimal
    Private _Al_Ipi As Decimal
    Private _Al_Icms As Decimal
    Private _Vl_Ipi As Decimal
    Private _Vl_Icms As Decimal
    Private _Ds_Login As String
    Private _Ds_Loginat As String
    Private _Cd_Id As Integer
    Private _Ds_Obs_Material As String
    Private _Cd_Identificacao As String
    Private _Cd_Importacao As String
    Private _Cd_Codbarra As String
    Private _Ds_Motivo_Vl_Unitario As String
    ''' <summary>
    ''' Cd_Lote and Ds_Lote are read from separate columns and never checked against each other. A
    ''' null CD_LOTE gives 0 even when DS_LOTE holds text.
    ''' </summary>
    Private _Cd_Lote As Integer
    Private _Ds_Lote As String
    Private _Cd_Frete As Integer
    Private _Vl_Frete As Decimal
    Private _Vl_Desconto As Decimal
    Private _Pr_Desconto As Decimal
    ''' <summary>
    ''' Free text, copied as stored with no trimming or length limit applied by this class.
    ''' </summary>
    Private _Ds_Obs As String
    Private _Nr_Peso_Bruto As Decimal
    Private _Nr_Peso_Liquido As Decimal
    Private _Nr_Percentual_Red_Icms As Decimal
    Private _Al_Ipi_Material As Decimal
    Private _Al_Icms_Dentro_Uf As Decimal
    Private _Vl_Custo_Reposicao As Decimal
    Private _Vl_Venda As Decimal
    Private _Vl_Custo_Final As Decimal
    Private _Vl_Custo_Gerencial As Decimal
    Private _Vl_Minimo_Venda As Decimal
    Private _Nr_Percentual_Comissao As Decimal
    Private _Nr_Indice As Decimal
    Private _Vl_Venda_Dois As Decimal
    Private _Cd_Ncm As String
    Private _Cd_Finame As String
    Private _Cd_Vendedor As Integer
    ''' <summary>
    ''' Boolean fields are False both before any load and when their column is null. A False value
    ''' therefore does not show whether a row was actually read.
    ''' </summary>
    Private _X_Promocao As Boolean
    Private _Cd_Tabela_Preco As Integer
    Private _Ds_Tabela_Preco As String
    Private _Vl_Desconto_Rateado As Decimal
    ''' <summary>
    ''' The query filters only on the quote number, so cancelled items are read like any other. A
    ''' cancelled item can be the row whose values remain in the properties.
    ''' </summary>
    Private _X_Cancelado As Boolean
    ''' <summary>
    ''' Changed only by the loader or by a caller's assignment. No setter in this class sets it when
    ''' another property changes, so it reflects the stored column and not edits made to this
    ''' object.
    ''' </summary>
    Private _X_Alterou_Dado_Banco As Boolean
    Private _Vl_Outras As Decimal
    Private _Vl_Frete_Item As Decimal
    ''' <summary>
    ''' Declared as String and loaded with String.Empty for null, unlike the Integer Cd_ fields
    ''' around it. Numeric text in the column keeps its exact digits.
    ''' </summary>
    Private _Cd_Integereligente As String
    Private _Cd_Cme As Integer
    Private _Ds_Cme As String
    Private _Al_Icms_Subst As Decimal
    Private _Al_Margem_Subst As Decimal
    Private _Al_Pis As Decimal
    Private _Al_Cofins As Decimal
    Private _Vl_Base_Icms As Decimal
    Private _Vl_Base_Icms_Subst As Decimal
    Private _Vl_Icms_Subst As Decimal
    Private _Vl_Base_Ipi As Decimal
    Private _Vl_Pis As Decimal
    Private _Vl_Cofins As Decimal
    Private _Vl_Base_Pis As Decimal
    Private _Vl_Base_Cofins As Decimal
    Private _Al_Icms_Antiga As Decimal
    Private _Vl_Seguro As Decimal
    Private _Pr_Reducao As Decimal
    Private _Pr_Reducao_St As Decimal
    Private _Pr_Comissao As Decimal
    Private _Vl_Comissao As Decimal
    Private _Vl_Pre_Emprego As Decimal
    Private _Vl_Margem_Calculada As Decimal
    Private _Pr_Margem_Calculada As Decimal
    Private _Pr_Lucro_Calculado As Decimal
    Private _Vl_Unitario_Liquido As Decimal
    Private _Vl_Total_Liquido As Decimal
    Private _Cd_Almoxarifado As Integer
    Private _Ds_Almoxarifado As String
    Private _Al_Pis_Dacon_Saida As Decimal
    Private _Al_Cofins_Dacon_Saida As Decimal
    Private _Al_Pis_Dacon_Entrada As Decimal
    Private _Al_Cofins_Dacon_Entrada As Decimal
    Private _Cd_Filial As Integer
    Private _Vl_Desconto_Calculado As Decimal
    Private _Pr_Desconto_Calculado As Decimal
    Private _Cd_Departamento As Integer
    Private _Ds_Departamento As String
    Private _Cd_Tipo_Embalagem As Integer
    Private _Ds_Tipo_Embalagem As String
    Private _Cd_Subdepartamento As Integer
    Private _Ds_Subdepartamento As String
    Private _Cd_Vendedor_Indicador As Integer
    Private _Dt_Entrega As Date
    Private _Cd_Tabela_Preco_Entidade As Integer
    Private _Cd_Entidade As Integer
    Private _Ds_Obs_Lote As String
    Private _X_Finalizacao As Boolean
    Private _Cd_Nome_Promocao As Integer
    Private _Dt_Inicio_Promocao As Date
    Private _Dt_Fim_Promocao As Date
    Private _Vl_Custo_Digitado As Decimal
    ''' <summary>
    ''' Kept as a string, so any text the column holds is carried as stored, with no numeric
    ''' conversion.
    ''' </summary>
    Private _Nr_Fci As String
    ''' <summary>
    ''' An Integer like the codes, so a fractional value in NR_INDICADOR_DESCONTO is rounded half to
    ''' even on load.
    ''' </summary>
    Private _Nr_Indicador_Desconto As Integer
    Private _Cd_Usuario_Autorizou_Desconto As Integer
    Private _Ds_Login_Autorizou_Desconto As String
    ''' <summary>
    ''' Height and width are held independently. This class computes no area from them and checks
    ''' them against neither Vl_M2 nor Nr_Metro_Quadrado_Minimo.
    ''' </summary>
    Private _Nr_Altura_Item As Decimal
    Private _Nr_Largura_Item As Decimal
    Private _Ds_Comando As String
    Private _Ds_Modelo As String
    Private _Vl_M2 As Decimal
    Private _Vl_M2_Calculado As Decimal
    Private _Nr_Metro_Quadrado_Minimo As Decimal
    ''' <summary>
    ''' Kept as a single string. The class does not split or parse it, so whatever separators the
    ''' column uses reach callers unchanged.
    ''' </summary>
    Private _Ds_Desconto_Cascata As String
    ''' <summary>
    ''' The Ds_Md5_* values are copied from the DS_MD5_* columns as stored. This class never
    ''' computes or checks them, so changing the matching item values here leaves them as they were.
    ''' </summary>
    Private _Ds_Md5_Cd_Orcamento As String
    Private _Ds_Md5_Dt_Cadastro As String
    Private _Ds_Md5_Cd_Item As String
    Private _Ds_Md5_Cd_Material As String
    Private _Ds_Md5_Ds_Material As String
    Private _Ds_Md5_Nr_Quantidade As String
    Private _Ds_Md5_Ds_Unidade As String
    Private _Ds_Md5_Vl_Unitario As String
    Private _Ds_Md5_Vl_Desconto As String
    Private _Ds_Md5_Vl_Acrescimo As String
    Private _Ds_Md5_Al_Icms As String
    Private _Ds_Md5_X_Cancelado As String
    Private _Ds_Md5_Sittributaria_Ecf As String
    Private _Ds_Md5_Vl_Total As String
    ''' <summary>
    ''' Like the other dates, this is set to the server time when its column is null. A default Date
    ''' value therefore never reaches this field from a load.
    ''' </summary>
    Private _Dt_Emissao As Date
    ''' <summary>
    ''' A String despite its Nr_ prefix, so the stored text, including any leading zeros or letters,
    ''' is kept without numeric conversion.
    ''' </summary>
    Private _Nr_Sittributaria_Ecf As String
    ''' <summary>
    ''' The Ds_Regra_ fields are text columns copied as stored. This class never evaluates them, and
    ''' changing one here affects none of the matching value fields.
    ''' </summary>
    Private _Ds_Regra_Obs_Item As String
    Private _Ds_Regra_Base_Icmsst As String
    Private _Ds_Regra_Valor_Icms As String
    Private _Ds_Regra_Valor_Icmsst As String
    Private _Ds_Regra_Base_Ipi As String
    Private _Ds_Regra_Valor_Ipi As String
    Private _Ds_Regra_Obs_Nf As String
    Private _Ds_Regra_Base_Icms As String
    Private _Ds_Regra_Valor_Cofins_Retido As String
    Private _Ds_Regra_Valor_Pis_Retido As String
    Private _Ds_Regra_Receita_Pis_Cofins As String
    Private _Ds_Regra_Base_Pis As String
    Private _Ds_Regra_Valor_Pis As String
    Private _Ds_Regra_Base_Cofins As String
    Private _Ds_Regra_Valor_Cofins As String
    Private _Vl_Valor_Pauta As Decimal
    Private _Pr_II As Decimal
    Private _Pr_Custo_Alocado_Markup As Decimal
    Private _Pr_Despesa_Alocada_Markup As Decimal
    Private _Nr_Margem_St_Cnae As Decimal
    Private _X_Icms_Total_Nf As Boolean
    Private _Cd_Empresa As Integer
    ''' <summary>
    ''' The _Moeda values are loaded beside Vl_Unitario and Vl_Total, but nothing here converts
    ''' between them or checks one against the other.
    ''' </summary>
    Private _Vl_Unitario_Moeda As Decimal
    Private _Vl_Total_Moeda As Decimal

    ''' <summary>
    ''' Setters in this class only store the value. None raise PropertyChanged or start a reload, so
    ''' assigning Cd_Orcamento directly does not load any items.
    ''' </summary>
    Public Property Cd_Orcamento As Integer
        Get
            ' After a load that reads rows, this equals the requested quote number, because the
            ' query keeps only rows with that CD_ORCAMENTO. After a load with no rows, it keeps
            ' whatever it held before.
            Return _Cd_Orcamento
        End Get
        Set(value As Integer)
            ' Storing a new number does not change the other properties. They still describe the
            ' row from the earlier load until OnPropertyChange loads again.
            _Cd_Orcamento = value
        End Set
    End Property
    ''' <summary>
    ''' With items 1, 2 and 3 in the result, this ends as whichever item the server returned last,
    ''' not necessarily 3.
    ''' </summary>
    Public Property Cd_Item As Integer
        Get
            Return _Cd_Item
        End Get
        Set(value As Integer)
            _Cd_Item = value
        End Set
    End Property
    Public Property Cd_Material As Integer
        Get
            Return _Cd_Material
        End Get
        Set(value As Integer)
            _Cd_Material = value
        End Set
    End Property
    Public Property Cd_Usuario As Integer
        Get
            Return _Cd_Usuario
        End Get
        Set(value As Integer)
            _Cd_Usuario = value
        End Set
    End Property
    Public Property Cd_Usuarioat As Integer
        Get
            Return _Cd_Usuarioat
        End Get
        Set(value As Integer)
            _Cd_Usuarioat = value
        End Set
    End Property
    ''' <summary>
    ''' A null DS_MATERIAL loads as String.Empty. A non-text column mapped here would pass through
    ''' the late-bound String conversion and load as its text form.
    ''' </summary>
    Public Property Ds_Material As String
        Get
            Return _Ds_Material
        End Get
        Set(value As String)
            _Ds_Material = value
        End Set
    End Property
    Public Property Ds_Unidade As String
        Get
            Return _Ds_Unidade
        End Get
        Set(value As String)
            _Ds_Unidade = value
        End Set
    End Property
    Public Property Dt_Cadastro As Date
        Get
            Return _Dt_Cadastro
        End Get
        Set(value As Date)
            _Dt_Cadastro = value
        End Set
    End Property
    Public Property Dt_Atualizacao As Date
        Get
            Return _Dt_Atualizacao
        End Get
        Set(value As Date)
            _Dt_Atualizacao = value
        End Set
    End Property
    ''' <summary>
    ''' Being Decimal, this keeps a fraction: a stored 2.5 stays 2.5 here. An Integer property would
    ''' round it to 2.
    ''' </summary>
    Public Property Nr_Quantidade As Decimal
        Get
            Return _Nr_Quantidade
        End Get
        Set(value As Decimal)
            _Nr_Quantidade = value
        End Set
    End Property
    Public Property Vl_Unitario As Decimal
        Get
            Return _Vl_Unitario
        End Get
        Set(value As Decimal)
            _Vl_Unitario = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the stored VL_TOTAL as loaded. Changing Nr_Quantidade or Vl_Unitario afterwards does
    ''' not update it.
    ''' </summary>
    Public Property Vl_Total As Decimal
        Get
            Return _Vl_Total
        End Get
        Set(value As Decimal)
            _Vl_Total = value
        End Set
    End Property
    Public Property Al_Ipi As Decimal
        Get
            Return _Al_Ipi
        End Get
        Set(value As Decimal)
            _Al_Ipi = value
        End Set
    End Property
    Public Property Al_Icms As Decimal
        Get
            Return _Al_Icms
        End Get
        Set(value As Decimal)
            _Al_Icms = value
        End Set
    End Property
    Public Property Vl_Ipi As Decimal
        Get
            Return _Vl_Ipi
        End Get
        Set(value As Decimal)
            _Vl_Ipi = value
        End Set
    End Property
    Public Property Vl_Icms As Decimal
        Get
            Return _Vl_Icms
        End Get
        Set(value As Decimal)
            _Vl_Icms = value
        End Set
    End Property
    Public Property Ds_Login As String
        Get
            Return _Ds_Login
        End Get
        Set(value As String)
            _Ds_Login = value
        End Set
    End Property
    Public Property Ds_Loginat As String
        Get
            Return _Ds_Loginat
        End Get
        Set(value As String)
            _Ds_Loginat = value
        End Set
    End Property
    ''' <summary>
    ''' After a load, 0 here means either a stored 0 or a null CD_ID, and the loader treats both
    ''' alike.
    ''' </summary>
    Public Property Cd_Id As Integer
        Get
            Return _Cd_Id
        End Get
        Set(value As Integer)
            _Cd_Id = value
        End Set
    End Property
    Public Property Ds_Obs_Material As String
        Get
            Return _Ds_Obs_Material
        End Get
        Set(value As String)
            _Ds_Obs_Material = value
        End Set
    End Property
    Public Property Cd_Identificacao As String
        Get
            Return _Cd_Identificacao
        End Get
        Set(value As String)
            _Cd_Identificacao = value
        End Set
    End Property
    Public Property Cd_Importacao As String
        Get
            Return _Cd_Importacao
        End Get
        Set(value As String)
            _Cd_Importacao = value
        End Set
    End Property
    Public Property Cd_Codbarra As String
        Get
            Return _Cd_Codbarra
        End Get
        Set(value As String)
            _Cd_Codbarra = value
        End Set
    End Property
    Public Property Ds_Motivo_Vl_Unitario As String
        Get
            Return _Ds_Motivo_Vl_Unitario
        End Get
        Set(value As String)
            _Ds_Motivo_Vl_Unitario = value
        End Set
    End Property
    ''' <summary>
    ''' The setter accepts any Integer, including negatives. The only rounding happens when the
    ''' loader converts a non-integer column value.
    ''' </summary>
    Public Property Cd_Lote As Integer
        Get
            Return _Cd_Lote
        End Get
        Set(value As Integer)
            _Cd_Lote = value
        End Set
    End Property
    Public Property Ds_Lote As String
        Get
            Return _Ds_Lote
        End Get
        Set(value As String)
            _Ds_Lote = value
        End Set
    End Property
    Public Property Cd_Frete As Integer
        Get
            Return _Cd_Frete
        End Get
        Set(value As Integer)
            _Cd_Frete = value
        End Set
    End Property
    ''' <summary>
    ''' Vl_Frete and Vl_Frete_Item come from different columns and are not reconciled here. A stored
    ''' freight of 30.00 on one and 10.00 on the other both load unchanged.
    ''' </summary>
    Public Property Vl_Frete As Decimal
        Get
            Return _Vl_Frete
        End Get
        Set(value As Decimal)
            _Vl_Frete = value
        End Set
    End Property
    ''' <summary>
    ''' Vl_Desconto and Pr_Desconto are loaded separately. A 10 percent discount on 50.00 is not
    ''' checked against a stored discount value of 5.00.
    ''' </summary>
    Public Property Vl_Desconto As Decimal
        Get
            Return _Vl_Desconto
        End Get
        Set(value As Decimal)
            _Vl_Desconto = value
        End Set
    End Property
    Public Property Pr_Desconto As Decimal
        Get
            Return _Pr_Desconto
        End Get
        Set(value As Decimal)
            _Pr_Desconto = value
        End Set
    End Property
    Public Property Ds_Obs As String
        Get
            Return _Ds_Obs
        End Get
        Set(value As String)
            _Ds_Obs = value
        End Set
    End Property
    Public Property Nr_Peso_Bruto As Decimal
        Get
            Return _Nr_Peso_Bruto
        End Get
        Set(value As Decimal)
            _Nr_Peso_Bruto = value
        End Set
    End Property
    Public Property Nr_Peso_Liquido As Decimal
        Get
            Return _Nr_Peso_Liquido
        End Get
        Set(value As Decimal)
            _Nr_Peso_Liquido = value
        End Set
    End Property
    Public Property Nr_Percentual_Red_Icms As Decimal
        Get
            Return _Nr_Percentual_Red_Icms
        End Get
        Set(value As Decimal)
            _Nr_Percentual_Red_Icms = value
        End Set
    End Property
    Public Property Al_Ipi_Material As Decimal
        Get
            Return _Al_Ipi_Material
        End Get
        Set(value As Decimal)
            _Al_Ipi_Material = value
        End Set
    End Property
    Public Property Al_Icms_Dentro_Uf As Decimal
        Get
            Return _Al_Icms_Dentro_Uf
        End Get
        Set(value As Decimal)
            _Al_Icms_Dentro_Uf = value
        End Set
    End Property
    Public Property Vl_Custo_Reposicao As Decimal
        Get
            Return _Vl_Custo_Reposicao
        End Get
        Set(value As Decimal)
            _Vl_Custo_Reposicao = value
        End Set
    End Property
    Public Property Vl_Venda As Decimal
        Get
            Return _Vl_Venda
        End Get
        Set(value As Decimal)
            _Vl_Venda = value
        End Set
    End Property
    Public Property Vl_Custo_Final As Decimal
        Get
            Return _Vl_Custo_Final
        End Get
        Set(value As Decimal)
            _Vl_Custo_Final = value
        End Set
    End Property
    Public Property Vl_Custo_Gerencial As Decimal
        Get
            Return _Vl_Custo_Gerencial
        End Get
        Set(value As Decimal)
            _Vl_Custo_Gerencial = value
        End Set
    End Property
    Public Property Vl_Minimo_Venda As Decimal
        Get
            Return _Vl_Minimo_Venda
        End Get
        Set(value As Decimal)
            _Vl_Minimo_Venda = value
        End Set
    End Property
    Public Property Nr_Percentual_Comissao As Decimal
        Get
            Return _Nr_Percentual_Comissao
        End Get
        Set(value As Decimal)
            _Nr_Percentual_Comissao = value
        End Set
    End Property
    Public Property Nr_Indice As Decimal
        Get
            Return _Nr_Indice
        End Get
        Set(value As Decimal)
            _Nr_Indice = value
        End Set
    End Property
    Public Property Vl_Venda_Dois As Decimal
        Get
            Return _Vl_Venda_Dois
        End Get
        Set(value As Decimal)
            _Vl_Venda_Dois = value
        End Set
    End Property
    Public Property Cd_Ncm As String
        Get
            Return _Cd_Ncm
        End Get
        Set(value As String)
            _Cd_Ncm = value
        End Set
    End Property
    Public Property Cd_Finame As String
        Get
            Return _Cd_Finame
        End Get
        Set(value As String)
            _Cd_Finame = value
        End Set
    End Property
    Public Property Cd_Vendedor As Integer
        Get
            Return _Cd_Vendedor
        End Get
        Set(value As Integer)
            _Cd_Vendedor = value
        End Set
    End Property
    ''' <summary>
    ''' True only when X_PROMOCAO is non-null and converts to True. A numeric column loads 0 as
    ''' False and any other number as True.
    ''' </summary>
    Public Property X_Promocao As Boolean
        Get
            Return _X_Promocao
        End Get
        Set(value As Boolean)
            _X_Promocao = value
        End Set
    End Property
    Public Property Cd_Tabela_Preco As Integer
        Get
            Return _Cd_Tabela_Preco
        End Get
        Set(value As Integer)
            _Cd_Tabela_Preco = value
        End Set
    End Property
    Public Property Ds_Tabela_Preco As String
        Get
            Return _Ds_Tabela_Preco
        End Get
        Set(value As String)
            _Ds_Tabela_Preco = value
        End Set
    End Property
    Public Property Vl_Desconto_Rateado As Decimal
        Get
            Return _Vl_Desconto_Rateado
        End Get
        Set(value As Decimal)
            _Vl_Desconto_Rateado = value
        End Set
    End Property
    ''' <summary>
    ''' Reflects X_CANCELADO from the last row read. Setting it here changes only this object, since
    ''' the class has no code that writes back.
    ''' </summary>
    Public Property X_Cancelado As Boolean
        Get
            Return _X_Cancelado
        End Get
        Set(value As Boolean)
            _X_Cancelado = value
        End Set
    End Property
    Public Property X_Alterou_Dado_Banco As Boolean
        Get
            Return _X_Alterou_Dado_Banco
        End Get
        Set(value As Boolean)
            _X_Alterou_Dado_Banco = value
        End Set
    End Property
    Public Property Vl_Outras As Decimal
        Get
            Return _Vl_Outras
        End Get
        Set(value As Decimal)
            _Vl_Outras = value
        End Set
    End Property
    Public Property Vl_Frete_Item As Decimal
        Get
            Return _Vl_Frete_Item
        End Get
        Set(value As Decimal)
            _Vl_Frete_Item = value
        End Set
    End Property
    ''' <summary>
    ''' Assigning Nothing is accepted and stored. Only the loader guarantees String.Empty in place
    ''' of a missing value.
    ''' </summary>
    Public Property Cd_Integereligente As String
        Get
            Return _Cd_Integereligente
        End Get
        Set(value As String)
            _Cd_Integereligente = value
        End Set
    End Property
    Public Property Cd_Cme As Integer
        Get
            Return _Cd_Cme
        End Get
        Set(value As Integer)
            _Cd_Cme = value
        End Set
    End Property
    Public Property Ds_Cme As String
        Get
            Return _Ds_Cme
        End Get
        Set(value As String)
            _Ds_Cme = value
        End Set
    End Property
    Public Property Al_Icms_Subst As Decimal
        Get
            Return _Al_Icms_Subst
        End Get
        Set(value As Decimal)
            _Al_Icms_Subst = value
        End Set
    End Property
    Public Property Al_Margem_Subst As Decimal
        Get
            Return _Al_Margem_Subst
        End Get
        Set(value As Decimal)
            _Al_Margem_Subst = value
        End Set
    End Property
    Public Property Al_Pis As Decimal
        Get
            Return _Al_Pis
        End Get
        Set(value As Decimal)
            _Al_Pis = value
        End Set
    End Property
    Public Property Al_Cofins As Decimal
        Get
            Return _Al_Cofins
        End Get
        Set(value As Decimal)
            _Al_Cofins = value
        End Set
    End Property
    Public Property Vl_Base_Icms As Decimal
        Get
            Return _Vl_Base_Icms
        End Get
        Set(value As Decimal)
            _Vl_Base_Icms = value
        End Set
    End Property
    Public Property Vl_Base_Icms_Subst As Decimal
        Get
            Return _Vl_Base_Icms_Subst
        End Get
        Set(value As Decimal)
            _Vl_Base_Icms_Subst = value
        End Set
    End Property
    Public Property Vl_Icms_Subst As Decimal
        Get
            Return _Vl_Icms_Subst
        End Get
        Set(value As Decimal)
            _Vl_Icms_Subst = value
        End Set
    End Property
    Public Property Vl_Base_Ipi As Decimal
        Get
            Return _Vl_Base_Ipi
        End Get
        Set(value As Decimal)
            _Vl_Base_Ipi = value
        End Set
    End Property
    Public Property Vl_Pis As Decimal
        Get
            Return _Vl_Pis
        End Get
        Set(value As Decimal)
            _Vl_Pis = value
        End Set
    End Property
    Public Property Vl_Cofins As Decimal
        Get
            Return _Vl_Cofins
        End Get
        Set(value As Decimal)
            _Vl_Cofins = value
        End Set
    End Property
    Public Property Vl_Base_Pis As Decimal
        Get
            Return _Vl_Base_Pis
        End Get
        Set(value As Decimal)
            _Vl_Base_Pis = value
        End Set
    End Property
    Public Property Vl_Base_Cofins As Decimal
        Get
            Return _Vl_Base_Cofins
        End Get
        Set(value As Decimal)
            _Vl_Base_Cofins = value
        End Set
    End Property
    Public Property Al_Icms_Antiga As Decimal
        Get
            Return _Al_Icms_Antiga
        End Get
        Set(value As Decimal)
            _Al_Icms_Antiga = value
        End Set
    End Property
    Public Property Vl_Seguro As Decimal
        Get
            Return _Vl_Seguro
        End Get
        Set(value As Decimal)
            _Vl_Seguro = value
        End Set
    End Property
    Public Property Pr_Reducao As Decimal
        Get
            Return _Pr_Reducao
        End Get
        Set(value As Decimal)
            _Pr_Reducao = value
        End Set
    End Property
    Public Property Pr_Reducao_St As Decimal
        Get
            Return _Pr_Reducao_St
        End Get
        Set(value As Decimal)
            _Pr_Reducao_St = value
        End Set
    End Property
    Public Property Pr_Comissao As Decimal
        Get
            Return _Pr_Comissao
        End Get
        Set(value As Decimal)
            _Pr_Comissao = value
        End Set
    End Property
    Public Property Vl_Comissao As Decimal
        Get
            Return _Vl_Comissao
        End Get
        Set(value As Decimal)
            _Vl_Comissao = value
        End Set
    End Property
    Public Property Vl_Pre_Emprego As Decimal
        Get
            Return _Vl_Pre_Emprego
        End Get
        Set(value As Decimal)
            _Vl_Pre_Emprego = value
        End Set
    End Property
    ''' <summary>
    ''' Despite its name, nothing in this class computes this value. It is read from
    ''' VL_MARGEM_CALCULADA and kept as given, like Pr_Margem_Calculada and Pr_Lucro_Calculado.
    ''' </summary>
    Public Property Vl_Margem_Calculada As Decimal
        Get
            Return _Vl_Margem_Calculada
        End Get
        Set(value As Decimal)
            _Vl_Margem_Calculada = value
        End Set
    End Property
    Public Property Pr_Margem_Calculada As Decimal
        Get
            Return _Pr_Margem_Calculada
        End Get
        Set(value As Decimal)
            _Pr_Margem_Calculada = value
        End Set
    End Property
    Public Property Pr_Lucro_Calculado As Decimal
        Get
            Return _Pr_Lucro_Calculado
        End Get
        Set(value As Decimal)
            _Pr_Lucro_Calculado = value
        End Set
    End Property
    Public Property Vl_Unitario_Liquido As Decimal
        Get
            Return _Vl_Unitario_Liquido
        End Get
        Set(value As Decimal)
            _Vl_Unitario_Liquido = value
        End Set
    End Property
    Public Property Vl_Total_Liquido As Decimal
        Get
            Return _Vl_Total_Liquido
        End Get
        Set(value As Decimal)
            _Vl_Total_Liquido = value
        End Set
    End Property
    Public Property Cd_Almoxarifado As Integer
        Get
            Return _Cd_Almoxarifado
        End Get
        Set(value As Integer)
            _Cd_Almoxarifado = value
        End Set
    End Property
    Public Property Ds_Almoxarifado As String
        Get
            Return _Ds_Almoxarifado
        End Get
        Set(value As String)
            _Ds_Almoxarifado = value
        End Set
    End Property
    Public Property Al_Pis_Dacon_Saida As Decimal
        Get
            Return _Al_Pis_Dacon_Saida
        End Get
        Set(value As Decimal)
            _Al_Pis_Dacon_Saida = value
        End Set
    End Property
    Public Property Al_Cofins_Dacon_Saida As Decimal
        Get
            Return _Al_Cofins_Dacon_Saida
        End Get
        Set(value As Decimal)
            _Al_Cofins_Dacon_Saida = value
        End Set
    End Property
    Public Property Al_Pis_Dacon_Entrada As Decimal
        Get
            Return _Al_Pis_Dacon_Entrada
        End Get
        Set(value As Decimal)
            _Al_Pis_Dacon_Entrada = value
        End Set
    End Property
    Public Property Al_Cofins_Dacon_Entrada As Decimal
        Get
            Return _Al_Cofins_Dacon_Entrada
        End Get
        Set(value As Decimal)
            _Al_Cofins_Dacon_Entrada = value
        End Set
    End Property
    Public Property Cd_Filial As Integer
        Get
            Return _Cd_Filial
        End Get
        Set(value As Integer)
            _Cd_Filial = value
        End Set
    End Property
    ''' <summary>
    ''' Read from VL_DESCONTO_CALCULADO, not computed from Vl_Desconto or Pr_Desconto here. After
    ''' setting those two, this still holds the loaded figure.
    ''' </summary>
    Public Property Vl_Desconto_Calculado As Decimal
        Get
            Return _Vl_Desconto_Calculado
        End Get
        Set(value As Decimal)
            _Vl_Desconto_Calculado = value
        End Set
    End Property
    Public Property Pr_Desconto_Calculado As Decimal
        Get
            Return _Pr_Desconto_Calculado
        End Get
        Set(value As Decimal)
            _Pr_Desconto_Calculado = value
        End Set
    End Property
    Public Property Cd_Departamento As Integer
        Get
            Return _Cd_Departamento
        End Get
        Set(value As Integer)
            _Cd_Departamento = value
        End Set
    End Property
    Public Property Ds_Departamento As String
        Get
            Return _Ds_Departamento
        End Get
        Set(value As String)
            _Ds_Departamento = value
        End Set
    End Property
    Public Property Cd_Tipo_Embalagem As Integer
        Get
            Return _Cd_Tipo_Embalagem
        End Get
        Set(value As Integer)
            _Cd_Tipo_Embalagem = value
        End Set
    End Property
    Public Property Ds_Tipo_Embalagem As String
        Get
            Return _Ds_Tipo_Embalagem
        End Get
        Set(value As String)
            _Ds_Tipo_Embalagem = value
        End Set
    End Property
    Public Property Cd_Subdepartamento As Integer
        Get
            Return _Cd_Subdepartamento
        End Get
        Set(value As Integer)
            _Cd_Subdepartamento = value
        End Set
    End Property
    Public Property Ds_Subdepartamento As String
        Get
            Return _Ds_Subdepartamento
        End Get
        Set(value As String)
            _Ds_Subdepartamento = value
        End Set
    End Property
    Public Property Cd_Vendedor_Indicador As Integer
        Get
            Return _Cd_Vendedor_Indicador
        End Get
        Set(value As Integer)
            _Cd_Vendedor_Indicador = value
        End Set
    End Property
    Public Property Dt_Entrega As Date
        Get
            Return _Dt_Entrega
        End Get
        Set(value As Date)
            _Dt_Entrega = value
        End Set
    End Property
    Public Property Cd_Tabela_Preco_Entidade As Integer
        Get
            Return _Cd_Tabela_Preco_Entidade
        End Get
        Set(value As Integer)
            _Cd_Tabela_Preco_Entidade = value
        End Set
    End Property
    Public Property Cd_Entidade As Integer
        Get
            Return _Cd_Entidade
        End Get
        Set(value As Integer)
            _Cd_Entidade = value
        End Set
    End Property
    Public Property Ds_Obs_Lote As String
        Get
            Return _Ds_Obs_Lote
        End Get
        Set(value As String)
            _Ds_Obs_Lote = value
        End Set
    End Property
    Public Property X_Finalizacao As Boolean
        Get
            Return _X_Finalizacao
        End Get
        Set(value As Boolean)
            _X_Finalizacao = value
        End Set
    End Property
    Public Property Cd_Nome_Promocao As Integer
        Get
            Return _Cd_Nome_Promocao
        End Get
        Set(value As Integer)
            _Cd_Nome_Promocao = value
        End Set
    End Property
    Public Property Dt_Inicio_Promocao As Date
        Get
            Return _Dt_Inicio_Promocao
        End Get
        Set(value As Date)
            _Dt_Inicio_Promocao = value
        End Set
    End Property
    Public Property Dt_Fim_Promocao As Date
        Get
            Return _Dt_Fim_Promocao
        End Get
        Set(value As Date)
            _Dt_Fim_Promocao = value
        End Set
    End Property
    Public Property Vl_Custo_Digitado As Decimal
        Get
            Return _Vl_Custo_Digitado
        End Get
        Set(value As Decimal)
            _Vl_Custo_Digitado = value
        End Set
    End Property
    Public Property Nr_Fci As String
        Get
            Return _Nr_Fci
        End Get
        Set(value As String)
            _Nr_Fci = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the integer from NR_INDICADOR_DESCONTO, or 0 when it is null. This class gives no
    ''' meaning to particular values.
    ''' </summary>
    Public Property Nr_Indicador_Desconto As Integer
        Get
            Return _Nr_Indicador_Desconto
        End Get
        Set(value As Integer)
            _Nr_Indicador_Desconto = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded separately from Ds_Login_Autorizou_Desconto. A row with a user code but a null login
    ''' yields a code with String.Empty beside it.
    ''' </summary>
    Public Property Cd_Usuario_Autorizou_Desconto As Integer
        Get
            Return _Cd_Usuario_Autorizou_Desconto
        End Get
        Set(value As Integer)
            _Cd_Usuario_Autorizou_Desconto = value
        End Set
    End Property
    Public Property Ds_Login_Autorizou_Desconto As String
        Get
            Return _Ds_Login_Autorizou_Desconto
        End Get
        Set(value As String)
            _Ds_Login_Autorizou_Desconto = value
        End Set
    End Property
    ''' <summary>
    ''' Accepts any Decimal, including 0 and negatives. Neither the setter nor the loader checks the
    ''' size.
    ''' </summary>
    Public Property Nr_Altura_Item As Decimal
        Get
            Return _Nr_Altura_Item
        End Get
        Set(value As Decimal)
            _Nr_Altura_Item = value
        End Set
    End Property
    Public Property Nr_Largura_Item As Decimal
        Get
            Return _Nr_Largura_Item
        End Get
        Set(value As Decimal)
            _Nr_Largura_Item = value
        End Set
    End Property
    Public Property Ds_Comando As String
        Get
            Return _Ds_Comando
        End Get
        Set(value As String)
            _Ds_Comando = value
        End Set
    End Property
    Public Property Ds_Modelo As String
        Get
            Return _Ds_Modelo
        End Get
        Set(value As String)
            _Ds_Modelo = value
        End Set
    End Property
    Public Property Vl_M2 As Decimal
        Get
            Return _Vl_M2
        End Get
        Set(value As Decimal)
            _Vl_M2 = value
        End Set
    End Property
    ''' <summary>
    ''' Read from VL_M2_CALCULADO, not derived from Vl_M2 or the item's height and width. Changing
    ''' those properties leaves this value as it was.
    ''' </summary>
    Public Property Vl_M2_Calculado As Decimal
        Get
            Return _Vl_M2_Calculado
        End Get
        Set(value As Decimal)
            _Vl_M2_Calculado = value
        End Set
    End Property
    ''' <summary>
    ''' Not compared with height times width here. An item of 0.5 by 0.4, giving 0.2, loads
    ''' unchanged even when this minimum is 1.
    ''' </summary>
    Public Property Nr_Metro_Quadrado_Minimo As Decimal
        Get
            Return _Nr_Metro_Quadrado_Minimo
        End Get
        Set(value As Decimal)
            _Nr_Metro_Quadrado_Minimo = value
        End Set
    End Property
    Public Property Ds_Desconto_Cascata As String
        Get
            Return _Ds_Desconto_Cascata
        End Get
        Set(value As String)
            _Ds_Desconto_Cascata = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the stored text, or String.Empty after a load where the column was null. Assigning a
    ''' new Cd_Orcamento does not update it.
    ''' </summary>
    Public Property Ds_Md5_Cd_Orcamento As String
        Get
            Return _Ds_Md5_Cd_Orcamento
        End Get
        Set(value As String)
            _Ds_Md5_Cd_Orcamento = value
        End Set
    End Property
    Public Property Ds_Md5_Dt_Cadastro As String
        Get
            Return _Ds_Md5_Dt_Cadastro
        End Get
        Set(value As String)
            _Ds_Md5_Dt_Cadastro = value
        End Set
    End Property
    Public Property Ds_Md5_Cd_Item As String
        Get
            Return _Ds_Md5_Cd_Item
        End Get
        Set(value As String)
            _Ds_Md5_Cd_Item = value
        End Set
    End Property
    Public Property Ds_Md5_Cd_Material As String
        Get
            Return _Ds_Md5_Cd_Material
        End Get
        Set(value As String)
            _Ds_Md5_Cd_Material = value
        End Set
    End Property
    Public Property Ds_Md5_Ds_Material As String
        Get
            Return _Ds_Md5_Ds_Material
        End Get
        Set(value As String)
            _Ds_Md5_Ds_Material = value
        End Set
    End Property
    Public Property Ds_Md5_Nr_Quantidade As String
        Get
            Return _Ds_Md5_Nr_Quantidade
        End Get
        Set(value As String)
            _Ds_Md5_Nr_Quantidade = value
        End Set
    End Property
    Public Property Ds_Md5_Ds_Unidade As String
        Get
            Return _Ds_Md5_Ds_Unidade
        End Get
        Set(value As String)
            _Ds_Md5_Ds_Unidade = value
        End Set
    End Property
    Public Property Ds_Md5_Vl_Unitario As String
        Get
            Return _Ds_Md5_Vl_Unitario
        End Get
        Set(value As String)
            _Ds_Md5_Vl_Unitario = value
        End Set
    End Property
    Public Property Ds_Md5_Vl_Desconto As String
        Get
            Return _Ds_Md5_Vl_Desconto
        End Get
        Set(value As String)
            _Ds_Md5_Vl_Desconto = value
        End Set
    End Property
    Public Property Ds_Md5_Vl_Acrescimo As String
        Get
            Return _Ds_Md5_Vl_Acrescimo
        End Get
        Set(value As String)
            _Ds_Md5_Vl_Acrescimo = value
        End Set
    End Property
    Public Property Ds_Md5_Al_Icms As String
        Get
            Return _Ds_Md5_Al_Icms
        End Get
        Set(value As String)
            _Ds_Md5_Al_Icms = value
        End Set
    End Property
    Public Property Ds_Md5_X_Cancelado As String
        Get
            Return _Ds_Md5_X_Cancelado
        End Get
        Set(value As String)
            _Ds_Md5_X_Cancelado = value
        End Set
    End Property
    Public Property Ds_Md5_Sittributaria_Ecf As String
        Get
            Return _Ds_Md5_Sittributaria_Ecf
        End Get
        Set(value As String)
            _Ds_Md5_Sittributaria_Ecf = value
        End Set
    End Property
    Public Property Ds_Md5_Vl_Total As String
        Get
            Return _Ds_Md5_Vl_Total
        End Get
        Set(value As String)
            _Ds_Md5_Vl_Total = value
        End Set
    End Property
    ''' <summary>
    ''' After a load with rows this is never Date.MinValue. A null DT_EMISSAO gives the server time
    ''' read during that row's load.
    ''' </summary>
    Public Property Dt_Emissao As Date
        Get
            Return _Dt_Emissao
        End Get
        Set(value As Date)
            _Dt_Emissao = value
        End Set
    End Property
    ''' <summary>
    ''' Text from NR_SITTRIBUTARIA_ECF, stored exactly as ADO returned it, with no trimming of
    ''' padding.
    ''' </summary>
    Public Property Nr_Sittributaria_Ecf As String
        Get
            Return _Nr_Sittributaria_Ecf
        End Get
        Set(value As String)
            _Nr_Sittributaria_Ecf = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the loaded rule text, or String.Empty for null. The class applies none of the
    ''' Ds_Regra_ values to any calculation.
    ''' </summary>
    Public Property Ds_Regra_Obs_Item As String
        Get
            Return _Ds_Regra_Obs_Item
        End Get
        Set(value As String)
            _Ds_Regra_Obs_Item = value
        End Set
    End Property
    Public Property Ds_Regra_Base_Icmsst As String
        Get
            Return _Ds_Regra_Base_Icmsst
        End Get
        Set(value As String)
            _Ds_Regra_Base_Icmsst = value
        End Set
    End Property
    Public Property Ds_Regra_Valor_Icms As String
        Get
            Return _Ds_Regra_Valor_Icms
        End Get
        Set(value As String)
            _Ds_Regra_Valor_Icms = value
        End Set
    End Property
    Public Property Ds_Regra_Valor_Icmsst As String
        Get
            Return _Ds_Regra_Valor_Icmsst
        End Get
        Set(value As String)
            _Ds_Regra_Valor_Icmsst = value
        End Set
    End Property
    Public Property Ds_Regra_Base_Ipi As String
        Get
            Return _Ds_Regra_Base_Ipi
        End Get
        Set(value As String)
            _Ds_Regra_Base_Ipi = value
        End Set
    End Property
    Public Property Ds_Regra_Valor_Ipi As String
        Get
            Return _Ds_Regra_Valor_Ipi
        End Get
        Set(value As String)
            _Ds_Regra_Valor_Ipi = value
        End Set
    End Property
    Public Property Ds_Regra_Obs_Nf As String
        Get
            Return _Ds_Regra_Obs_Nf
        End Get
        Set(value As String)
            _Ds_Regra_Obs_Nf = value
        End Set
    End Property
    Public Property Ds_Regra_Base_Icms As String
        Get
            Return _Ds_Regra_Base_Icms
        End Get
        Set(value As String)
            _Ds_Regra_Base_Icms = value
        End Set
    End Property
    Public Property Ds_Regra_Valor_Cofins_Retido As String
        Get
            Return _Ds_Regra_Valor_Cofins_Retido
        End Get
        Set(value As String)
            _Ds_Regra_Valor_Cofins_Retido = value
        End Set
    End Property
    Public Property Ds_Regra_Valor_Pis_Retido As String
        Get
            Return _Ds_Regra_Valor_Pis_Retido
        End Get
        Set(value As String)
            _Ds_Regra_Valor_Pis_Retido = value
        End Set
    End Property
    Public Property Ds_Regra_Receita_Pis_Cofins As String
        Get
            Return _Ds_Regra_Receita_Pis_Cofins
        End Get
        Set(value As String)
            _Ds_Regra_Receita_Pis_Cofins = value
        End Set
    End Property
    Public Property Ds_Regra_Base_Pis As String
        Get
            Return _Ds_Regra_Base_Pis
        End Get
        Set(value As String)
            _Ds_Regra_Base_Pis = value
        End Set
    End Property
    Public Property Ds_Regra_Valor_Pis As String
        Get
            Return _Ds_Regra_Valor_Pis
        End Get
        Set(value As String)
            _Ds_Regra_Valor_Pis = value
        End Set
    End Property
    Public Property Ds_Regra_Base_Cofins As String
        Get
            Return _Ds_Regra_Base_Cofins
        End Get
        Set(value As String)
            _Ds_Regra_Base_Cofins = value
        End Set
    End Property
    Public Property Ds_Regra_Valor_Cofins As String
        Get
            Return _Ds_Regra_Valor_Cofins
        End Get
        Set(value As String)
            _Ds_Regra_Valor_Cofins = value
        End Set
    End Property
    Public Property Vl_Valor_Pauta As Decimal
        Get
            Return _Vl_Valor_Pauta
        End Get
        Set(value As Decimal)
            _Vl_Valor_Pauta = value
        End Set
    End Property
    Public Property Pr_II As Decimal
        Get
            Return _Pr_II
        End Get
        Set(value As Decimal)
            _Pr_II = value
        End Set
    End Property
    Public Property Pr_Custo_Alocado_Markup As Decimal
        Get
            Return _Pr_Custo_Alocado_Markup
        End Get
        Set(value As Decimal)
            _Pr_Custo_Alocado_Markup = value
        End Set
    End Property
    Public Property Pr_Despesa_Alocada_Markup As Decimal
        Get
            Return _Pr_Despesa_Alocada_Markup
        End Get
        Set(value As Decimal)
            _Pr_Despesa_Alocada_Markup = value
        End Set
    End Property
    Public Property Nr_Margem_St_Cnae As Decimal
        Get
            Return _Nr_Margem_St_Cnae
        End Get
        Set(value As Decimal)
            _Nr_Margem_St_Cnae = value
        End Set
    End Property
    ''' <summary>
    ''' False when X_ICMS_TOTAL_NF is null. A caller cannot tell that case apart from a stored
    ''' False.
    ''' </summary>
    Public Property X_Icms_Total_Nf As Boolean
        Get
            Return _X_Icms_Total_Nf
        End Get
        Set(value As Boolean)
            _X_Icms_Total_Nf = value
        End Set
    End Property
    ''' <summary>
    ''' Taken from the row like the other codes. The query filters only on the quote number, so this
    ''' is whatever company value the last row carried.
    ''' </summary>
    Public Property Cd_Empresa As Integer
        Get
            Return _Cd_Empresa
        End Get
        Set(value As Integer)
            _Cd_Empresa = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded independently of Vl_Unitario. A stored pair such as 10.00 and 2.00 is kept as read,
    ''' with no ratio applied or checked.
    ''' </summary>
    Public Property Vl_Unitario_Moeda As Decimal
        Get
            Return _Vl_Unitario_Moeda
        End Get
        Set(value As Decimal)
            _Vl_Unitario_Moeda = value
        End Set
    End Property
    ''' <summary>
    ''' The last property written per row. It holds its new value only if every earlier assignment
    ''' in that row succeeded.
    ''' </summary>
    Public Property Vl_Total_Moeda As Decimal
        Get
            Return _Vl_Total_Moeda
        End Get
        Set(value As Decimal)
            _Vl_Total_Moeda = value
        End Set
    End Property

    ''' <summary>
    ''' Raised only from OnPropertyChange. Changes made through the property setters do not raise
    ''' it.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged for the given name and, for Cd_Orcamento only, reloads the quote's
    ''' items using propertyValue as the quote number. Other names only raise the event.
    ''' </summary>
    Private Sub OnPropertyChange(ByVal propertyName As String, ByVal propertyValue As Object)
        ' Raised before the reload, so handlers still see the values from before the load. This
        ' line is outside the Try, so an exception thrown by a handler goes to the caller and the
        ' reload does not run.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        ' Errors from the conversion or the reload are reported through Trata_Erros and not
        ' rethrown. The caller cannot tell that the load failed.
        Try
            ' Only one case exists. Another property meant to trigger a reload needs its own Case
            ' here, because raising the event alone loads nothing.
            Select Case propertyName
                ' NameOf ties the match to the property's name, so renaming the property keeps
                ' this case in step.
                Case NameOf(Cd_Orcamento)
                    ' The value goes through Int64 before CInt. Convert.ToInt64 returns 0 for
                    ' Nothing, which loads quote 0. It rounds a Decimal half to even, so 12.5
                    ' gives 12 and 13.5 gives 14. It throws on text that is not a whole number,
                    ' such as "12.7". A value such as 3000000000 fits Int64, but CInt then throws
                    ' OverflowException. Each of these exceptions ends in the Catch below.
                    Call ObterItensOrcamento(CInt(Convert.ToInt64(propertyValue)))
            End Select
        Catch ex As Exception
            ' GetCurrentMethod.Name yields "OnPropertyChange" here. The message names this method,
            ' not the loader that may have failed.
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Reads every row of the given quote from SEL_ORCAMENTOS_ITENS into this object. Null columns
    ''' become 0, String.Empty or False, and null dates become the server time. Each row overwrites
    ''' the last one, so the final row read is what remains.
    ''' </summary>
    Private Sub ObterItensOrcamento(Codigo_Orcamento As Integer)

        ' A new Recordset for each call, closed in Finally. Nothing opened here outlives the
        ' method.
        Dim Rs As New ADODB.Recordset
        ' Codigo_Orcamento is an Integer, so & turns it into plain digits with an optional minus
        ' sign. The value 42 gives "... CD_ORCAMENTO = 42", and the 0 produced from a Nothing
        ' argument gives "= 0".
        Dim SQLString As String

        ' There is no ORDER BY, so the order of the rows, and with it which row ends up in the
        ' properties, depends on the view and the server.
        SQLString = "SELECT * FROM SEL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Codigo_Orcamento
        ' Opening the Recordset is inside the Try. A failed Open, such as one on a closed CnBanco,
        ' is reported like a failed row, and in that case no property has been touched.
        Try
            ' The leading dots in this block refer to Rs, so .Fields, .EOF and .MoveNext all act
            ' on the Recordset created above.
            With Rs
                ' 1 is adStateOpen. A freshly created Recordset is closed, so this guard only acts
                ' if the object is reused.
                If .State = 1 Then .Close()
                ' Uses the shared connection in ConexaoBd.CnBanco. This method neither opens nor
                ' closes it, so it must already be open.
                .ActiveConnection = ConexaoBd.CnBanco
                ' Must be set before Open. With a client-side cursor, RecordCount gives the real
                ' row count. A server cursor can report -1, which would fail the check below and
                ' load nothing.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' With a client cursor, ADO supplies a static cursor even though a dynamic one is
                ' requested. The optimistic lock is never used, since the rows are only read.
                .Open(SQLString, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic,
       ADODB.LockTypeEnum.adLockOptimistic)
                ' On an empty result no property is touched, and the object keeps whatever values
                ' it had before the call.
                If .RecordCount > 0 Then
                    ' All properties are overwritten for each row. Nothing from earlier rows is
                    ' kept or summed.
                    While Not .EOF

                        ' This only stores the value, because the setter does not call
                        ' OnPropertyChange. If the setter started raising the reload, this line
                        ' would call the loader again from inside itself for every row.
                        Cd_Orcamento = (IIf(IsDBNull(.Fields!CD_ORCAMENTO.Value), 0, .Fields!CD_ORCAMENTO.Value))
                        ' Each column is found by name through Fields, so the column order of
                        ' SELECT * does not matter. A column renamed or dropped from the view
                        ' makes the lookup throw, which sends control to the Catch part way
                        ' through the row.
                        Cd_Item = (IIf(IsDBNull(.Fields!CD_ITEM.Value), 0, .Fields!CD_ITEM.Value))
                        ' Each Fields!NAME.Value is read twice, once by IsDBNull and once as the
                        ' IIf value. Both reads see the same current row, because nothing moves
                        ' the cursor between them.
                        Cd_Material = (IIf(IsDBNull(.Fields!CD_MATERIAL.Value), 0, .Fields!CD_MATERIAL.Value))
                        ' A stored 7.5 in CD_USUARIO would load as 8, and 6.5 as 6, through the
                        ' Integer conversion's half-to-even rounding.
                        Cd_Usuario = (IIf(IsDBNull(.Fields!CD_USUARIO.Value), 0, .Fields!CD_USUARIO.Value))
                        ' A column holding text that is not a number would throw
                        ' InvalidCastException here, ending this row and the loop.
                        Cd_Usuarioat = (IIf(IsDBNull(.Fields!CD_USUARIOAT.Value), 0, .Fields!CD_USUARIOAT.Value))
                        ' Null text columns become String.Empty, so string properties loaded here
                        ' are never Nothing.
                        Ds_Material = (IIf(IsDBNull(.Fields!DS_MATERIAL.Value), String.Empty, .Fields!DS_MATERIAL.Value))
                        ' Text is kept exactly as ADO returns it. A fixed-width column keeps any
                        ' trailing padding, so a comparison against unpadded text would fail.
                        Ds_Unidade = (IIf(IsDBNull(.Fields!DS_UNIDADE.Value), String.Empty, .Fields!DS_UNIDADE.Value))
                        ' IIf evaluates both of its arguments. Busca_DataHora_Servidor(4)
                        ' therefore runs for every date column on every row, even when the column
                        ' has a value. A null date becomes that server time instead of staying
                        ' empty.
                        Dt_Cadastro = (IIf(IsDBNull(.Fields!DT_CADASTRO.Value), Funcoes.Busca_DataHora_Servidor(4), .Fields!DT_CADASTRO.Value))
                        ' A date column returned as text goes through the late-bound Date
                        ' conversion, which throws on text it cannot read as a date.
                        Dt_Atualizacao = (IIf(IsDBNull(.Fields!DT_ATUALIZACAO.Value), Funcoes.Busca_DataHora_Servidor(4), .Fields!DT_ATUALIZACAO.Value))
                        ' IIf returns Object, and the value is converted to Decimal only on
                        ' assignment. A column value that cannot convert throws here, and the
                        ' Catch is reached with the earlier properties of this row already
                        ' overwritten.
                        Nr_Quantidade = (IIf(IsDBNull(.Fields!NR_QUANTIDADE.Value), 0, .Fields!NR_QUANTIDADE.Value))
                        ' A null VL_UNITARIO loads as 0, the same as a stored zero price.
                        Vl_Unitario = (IIf(IsDBNull(.Fields!VL_UNITARIO.Value), 0, .Fields!VL_UNITARIO.Value))
                        ' Loaded straight from VL_TOTAL. Nothing here checks it against
                        ' Nr_Quantidade times Vl_Unitario.
                        Vl_Total = (IIf(IsDBNull(.Fields!VL_TOTAL.Value), 0, .Fields!VL_TOTAL.Value))
                        Al_Ipi = (IIf(IsDBNull(.Fields!AL_IPI.Value), 0, .Fields!AL_IPI.Value))
                        Al_Icms = (IIf(IsDBNull(.Fields!AL_ICMS.Value), 0, .Fields!AL_ICMS.Value))
                        Vl_Ipi = (IIf(IsDBNull(.Fields!VL_IPI.Value), 0, .Fields!VL_IPI.Value))
                        Vl_Icms = (IIf(IsDBNull(.Fields!VL_ICMS.Value), 0, .Fields!VL_ICMS.Value))
                        ' DS_LOGIN and DS_LOGINAT are loaded in this order, but neither depends on
                        ' the other, so reordering these two lines changes nothing.
                        Ds_Login = (IIf(IsDBNull(.Fields!DS_LOGIN.Value), String.Empty, .Fields!DS_LOGIN.Value))
                        Ds_Loginat = (IIf(IsDBNull(.Fields!DS_LOGINAT.Value), String.Empty, .Fields!DS_LOGINAT.Value))
                        ' A null id becomes 0, so 0 cannot be told apart from a missing value
                        ' after loading.
                        Cd_Id = (IIf(IsDBNull(.Fields!CD_ID.Value), 0, .Fields!CD_ID.Value))
                        Ds_Obs_Material = (IIf(IsDBNull(.Fields!DS_OBS_MATERIAL.Value), String.Empty, .Fields!DS_OBS_MATERIAL.Value))
                        Cd_Identificacao = (IIf(IsDBNull(.Fields!CD_IDENTIFICACAO.Value), String.Empty, .Fields!CD_IDENTIFICACAO.Value))
                        Cd_Importacao = (IIf(IsDBNull(.Fields!CD_IMPORTACAO.Value), String.Empty, .Fields!CD_IMPORTACAO.Value))
                        Cd_Codbarra = (IIf(IsDBNull(.Fields!CD_CODBARRA.Value), String.Empty, .Fields!CD_CODBARRA.Value))
                        Ds_Motivo_Vl_Unitario = (IIf(IsDBNull(.Fields!DS_MOTIVO_VL_UNITARIO.Value), String.Empty, .Fields!DS_MOTIVO_VL_UNITARIO.Value))
                        ' Lot code and lot text are loaded from separate columns, so a null
                        ' CD_LOTE gives 0 beside whatever DS_LOTE holds.
                        Cd_Lote = (IIf(IsDBNull(.Fields!CD_LOTE.Value), 0, .Fields!CD_LOTE.Value))
                        Ds_Lote = (IIf(IsDBNull(.Fields!DS_LOTE.Value), String.Empty, .Fields!DS_LOTE.Value))
                        Cd_Frete = (IIf(IsDBNull(.Fields!CD_FRETE.Value), 0, .Fields!CD_FRETE.Value))
                        Vl_Frete = (IIf(IsDBNull(.Fields!VL_FRETE.Value), 0, .Fields!VL_FRETE.Value))
                        ' The discount value is taken as stored. It is not rebuilt from
                        ' PR_DESCONTO on the next line.
                        Vl_Desconto = (IIf(IsDBNull(.Fields!VL_DESCONTO.Value), 0, .Fields!VL_DESCONTO.Value))
                        Pr_Desconto = (IIf(IsDBNull(.Fields!PR_DESCONTO.Value), 0, .Fields!PR_DESCONTO.Value))
                        Ds_Obs = (IIf(IsDBNull(.Fields!DS_OBS.Value), String.Empty, .Fields!DS_OBS.Value))
                        Nr_Peso_Bruto = (IIf(IsDBNull(.Fields!NR_PESO_BRUTO.Value), 0, .Fields!NR_PESO_BRUTO.Value))
                        Nr_Peso_Liquido = (IIf(IsDBNull(.Fields!NR_PESO_LIQUIDO.Value), 0, .Fields!NR_PESO_LIQUIDO.Value))
                        Nr_Percentual_Red_Icms = (IIf(IsDBNull(.Fields!NR_PERCENTUAL_RED_ICMS.Value), 0, .Fields!NR_PERCENTUAL_RED_ICMS.Value))
                        Al_Ipi_Material = (IIf(IsDBNull(.Fields!AL_IPI_MATERIAL.Value), 0, .Fields!AL_IPI_MATERIAL.Value))
                        Al_Icms_Dentro_Uf = (IIf(IsDBNull(.Fields!AL_ICMS_DENTRO_UF.Value), 0, .Fields!AL_ICMS_DENTRO_UF.Value))
                        Vl_Custo_Reposicao = (IIf(IsDBNull(.Fields!VL_CUSTO_REPOSICAO.Value), 0, .Fields!VL_CUSTO_REPOSICAO.Value))
                        Vl_Venda = (IIf(IsDBNull(.Fields!VL_VENDA.Value), 0, .Fields!VL_VENDA.Value))
                        Vl_Custo_Final = (IIf(IsDBNull(.Fields!VL_CUSTO_FINAL.Value), 0, .Fields!VL_CUSTO_FINAL.Value))
                        Vl_Custo_Gerencial = (IIf(IsDBNull(.Fields!VL_CUSTO_GERENCIAL.Value), 0, .Fields!VL_CUSTO_GERENCIAL.Value))
                        Vl_Minimo_Venda = (IIf(IsDBNull(.Fields!VL_MINIMO_VENDA.Value), 0, .Fields!VL_MINIMO_VENDA.Value))
                        Nr_Percentual_Comissao = (IIf(IsDBNull(.Fields!NR_PERCENTUAL_COMISSAO.Value), 0, .Fields!NR_PERCENTUAL_COMISSAO.Value))
                        Nr_Indice = (IIf(IsDBNull(.Fields!NR_INDICE.Value), 0, .Fields!NR_INDICE.Value))
                        Vl_Venda_Dois = (IIf(IsDBNull(.Fields!VL_VENDA_DOIS.Value), 0, .Fields!VL_VENDA_DOIS.Value))
                        ' Loaded as text, so a stored value such as "0123" keeps its leading zero.
                        ' An Integer property would drop it.
                        Cd_Ncm = (IIf(IsDBNull(.Fields!CD_NCM.Value), String.Empty, .Fields!CD_NCM.Value))
                        Cd_Finame = (IIf(IsDBNull(.Fields!CD_FINAME.Value), String.Empty, .Fields!CD_FINAME.Value))
                        Cd_Vendedor = (IIf(IsDBNull(.Fields!CD_VENDEDOR.Value), 0, .Fields!CD_VENDEDOR.Value))
                        ' Null flags become False. A non-null value goes through Visual Basic's
                        ' Boolean conversion, which throws on values it cannot read as a Boolean.
                        X_Promocao = (IIf(IsDBNull(.Fields!X_PROMOCAO.Value), False, .Fields!X_PROMOCAO.Value))
                        Cd_Tabela_Preco = (IIf(IsDBNull(.Fields!CD_TABELA_PRECO.Value), 0, .Fields!CD_TABELA_PRECO.Value))
                        Ds_Tabela_Preco = (IIf(IsDBNull(.Fields!DS_TABELA_PRECO.Value), String.Empty, .Fields!DS_TABELA_PRECO.Value))
                        Vl_Desconto_Rateado = (IIf(IsDBNull(.Fields!VL_DESCONTO_RATEADO.Value), 0, .Fields!VL_DESCONTO_RATEADO.Value))
                        ' A null X_CANCELADO loads as not cancelled.
                        X_Cancelado = (IIf(IsDBNull(.Fields!X_CANCELADO.Value), False, .Fields!X_CANCELADO.Value))
                        ' A null X_ALTEROU_DADO_BANCO loads as False, the same as a stored False.
                        X_Alterou_Dado_Banco = (IIf(IsDBNull(.Fields!X_ALTEROU_DADO_BANCO.Value), False, .Fields!X_ALTEROU_DADO_BANCO.Value))
                        Vl_Outras = (IIf(IsDBNull(.Fields!VL_OUTRAS.Value), 0, .Fields!VL_OUTRAS.Value))
                        Vl_Frete_Item = (IIf(IsDBNull(.Fields!VL_FRETE_ITEM.Value), 0, .Fields!VL_FRETE_ITEM.Value))
                        ' Follows the string pattern with String.Empty for null, even though its
                        ' name starts with Cd_ like the Integer codes.
                        Cd_Integereligente = (IIf(IsDBNull(.Fields!CD_INTEGERELIGENTE.Value), String.Empty, .Fields!CD_INTEGERELIGENTE.Value))
                        Cd_Cme = (IIf(IsDBNull(.Fields!CD_CME.Value), 0, .Fields!CD_CME.Value))
                        Ds_Cme = (IIf(IsDBNull(.Fields!DS_CME.Value), String.Empty, .Fields!DS_CME.Value))
                        Al_Icms_Subst = (IIf(IsDBNull(.Fields!AL_ICMS_SUBST.Value), 0, .Fields!AL_ICMS_SUBST.Value))
                        Al_Margem_Subst = (IIf(IsDBNull(.Fields!AL_MARGEM_SUBST.Value), 0, .Fields!AL_MARGEM_SUBST.Value))
                        Al_Pis = (IIf(IsDBNull(.Fields!AL_PIS.Value), 0, .Fields!AL_PIS.Value))
                        Al_Cofins = (IIf(IsDBNull(.Fields!AL_COFINS.Value), 0, .Fields!AL_COFINS.Value))
                        Vl_Base_Icms = (IIf(IsDBNull(.Fields!VL_BASE_ICMS.Value), 0, .Fields!VL_BASE_ICMS.Value))
                        Vl_Base_Icms_Subst = (IIf(IsDBNull(.Fields!VL_BASE_ICMS_SUBST.Value), 0, .Fields!VL_BASE_ICMS_SUBST.Value))
                        Vl_Icms_Subst = (IIf(IsDBNull(.Fields!VL_ICMS_SUBST.Value), 0, .Fields!VL_ICMS_SUBST.Value))
                        Vl_Base_Ipi = (IIf(IsDBNull(.Fields!VL_BASE_IPI.Value), 0, .Fields!VL_BASE_IPI.Value))
                        Vl_Pis = (IIf(IsDBNull(.Fields!VL_PIS.Value), 0, .Fields!VL_PIS.Value))
                        Vl_Cofins = (IIf(IsDBNull(.Fields!VL_COFINS.Value), 0, .Fields!VL_COFINS.Value))
                        Vl_Base_Pis = (IIf(IsDBNull(.Fields!VL_BASE_PIS.Value), 0, .Fields!VL_BASE_PIS.Value))
                        Vl_Base_Cofins = (IIf(IsDBNull(.Fields!VL_BASE_COFINS.Value), 0, .Fields!VL_BASE_COFINS.Value))
                        Al_Icms_Antiga = (IIf(IsDBNull(.Fields!AL_ICMS_ANTIGA.Value), 0, .Fields!AL_ICMS_ANTIGA.Value))
                        Vl_Seguro = (IIf(IsDBNull(.Fields!VL_SEGURO.Value), 0, .Fields!VL_SEGURO.Value))
                        Pr_Reducao = (IIf(IsDBNull(.Fields!PR_REDUCAO.Value), 0, .Fields!PR_REDUCAO.Value))
                        Pr_Reducao_St = (IIf(IsDBNull(.Fields!PR_REDUCAO_ST.Value), 0, .Fields!PR_REDUCAO_ST.Value))
                        Pr_Comissao = (IIf(IsDBNull(.Fields!PR_COMISSAO.Value), 0, .Fields!PR_COMISSAO.Value))
                        Vl_Comissao = (IIf(IsDBNull(.Fields!VL_COMISSAO.Value), 0, .Fields!VL_COMISSAO.Value))
                        Vl_Pre_Emprego = (IIf(IsDBNull(.Fields!VL_PRE_EMPREGO.Value), 0, .Fields!VL_PRE_EMPREGO.Value))
                        Vl_Margem_Calculada = (IIf(IsDBNull(.Fields!VL_MARGEM_CALCULADA.Value), 0, .Fields!VL_MARGEM_CALCULADA.Value))
                        Pr_Margem_Calculada = (IIf(IsDBNull(.Fields!PR_MARGEM_CALCULADA.Value), 0, .Fields!PR_MARGEM_CALCULADA.Value))
                        Pr_Lucro_Calculado = (IIf(IsDBNull(.Fields!PR_LUCRO_CALCULADO.Value), 0, .Fields!PR_LUCRO_CALCULADO.Value))
                        Vl_Unitario_Liquido = (IIf(IsDBNull(.Fields!VL_UNITARIO_LIQUIDO.Value), 0, .Fields!VL_UNITARIO_LIQUIDO.Value))
                        Vl_Total_Liquido = (IIf(IsDBNull(.Fields!VL_TOTAL_LIQUIDO.Value), 0, .Fields!VL_TOTAL_LIQUIDO.Value))
                        ' Warehouse code and text are loaded independently of each other, with 0
                        ' and String.Empty when their columns are null.
                        Cd_Almoxarifado = (IIf(IsDBNull(.Fields!CD_ALMOXARIFADO.Value), 0, .Fields!CD_ALMOXARIFADO.Value))
                        Ds_Almoxarifado = (IIf(IsDBNull(.Fields!DS_ALMOXARIFADO.Value), String.Empty, .Fields!DS_ALMOXARIFADO.Value))
                        Al_Pis_Dacon_Saida = (IIf(IsDBNull(.Fields!AL_PIS_DACON_SAIDA.Value), 0, .Fields!AL_PIS_DACON_SAIDA.Value))
                        Al_Cofins_Dacon_Saida = (IIf(IsDBNull(.Fields!AL_COFINS_DACON_SAIDA.Value), 0, .Fields!AL_COFINS_DACON_SAIDA.Value))
                        Al_Pis_Dacon_Entrada = (IIf(IsDBNull(.Fields!AL_PIS_DACON_ENTRADA.Value), 0, .Fields!AL_PIS_DACON_ENTRADA.Value))
                        Al_Cofins_Dacon_Entrada = (IIf(IsDBNull(.Fields!AL_COFINS_DACON_ENTRADA.Value), 0, .Fields!AL_COFINS_DACON_ENTRADA.Value))
                        ' Integer rounding and range rules apply here as for every Cd_ code: a
                        ' value beyond Int32 throws and stops the load.
                        Cd_Filial = (IIf(IsDBNull(.Fields!CD_FILIAL.Value), 0, .Fields!CD_FILIAL.Value))
                        Vl_Desconto_Calculado = (IIf(IsDBNull(.Fields!VL_DESCONTO_CALCULADO.Value), 0, .Fields!VL_DESCONTO_CALCULADO.Value))
                        Pr_Desconto_Calculado = (IIf(IsDBNull(.Fields!PR_DESCONTO_CALCULADO.Value), 0, .Fields!PR_DESCONTO_CALCULADO.Value))
                        Cd_Departamento = (IIf(IsDBNull(.Fields!CD_DEPARTAMENTO.Value), 0, .Fields!CD_DEPARTAMENTO.Value))
                        Ds_Departamento = (IIf(IsDBNull(.Fields!DS_DEPARTAMENTO.Value), String.Empty, .Fields!DS_DEPARTAMENTO.Value))
                        Cd_Tipo_Embalagem = (IIf(IsDBNull(.Fields!CD_TIPO_EMBALAGEM.Value), 0, .Fields!CD_TIPO_EMBALAGEM.Value))
                        Ds_Tipo_Embalagem = (IIf(IsDBNull(.Fields!DS_TIPO_EMBALAGEM.Value), String.Empty, .Fields!DS_TIPO_EMBALAGEM.Value))
                        Cd_Subdepartamento = (IIf(IsDBNull(.Fields!CD_SUBDEPARTAMENTO.Value), 0, .Fields!CD_SUBDEPARTAMENTO.Value))
                        Ds_Subdepartamento = (IIf(IsDBNull(.Fields!DS_SUBDEPARTAMENTO.Value), String.Empty, .Fields!DS_SUBDEPARTAMENTO.Value))
                        Cd_Vendedor_Indicador = (IIf(IsDBNull(.Fields!CD_VENDEDOR_INDICADOR.Value), 0, .Fields!CD_VENDEDOR_INDICADOR.Value))
                        ' A null delivery date becomes the current server time, so after loading
                        ' it looks like a delivery due now.
                        Dt_Entrega = (IIf(IsDBNull(.Fields!DT_ENTREGA.Value), Funcoes.Busca_DataHora_Servidor(4), .Fields!DT_ENTREGA.Value))
                        Cd_Tabela_Preco_Entidade = (IIf(IsDBNull(.Fields!CD_TABELA_PRECO_ENTIDADE.Value), 0, .Fields!CD_TABELA_PRECO_ENTIDADE.Value))
                        ' A null CD_ENTIDADE loads as 0. Nothing here checks that it matches
                        ' Cd_Tabela_Preco_Entidade on the line above.
                        Cd_Entidade = (IIf(IsDBNull(.Fields!CD_ENTIDADE.Value), 0, .Fields!CD_ENTIDADE.Value))
                        Ds_Obs_Lote = (IIf(IsDBNull(.Fields!DS_OBS_LOTE.Value), String.Empty, .Fields!DS_OBS_LOTE.Value))
                        X_Finalizacao = (IIf(IsDBNull(.Fields!X_FINALIZACAO.Value), False, .Fields!X_FINALIZACAO.Value))
                        ' The promotion code is loaded even when X_PROMOCAO is False. Nothing here
                        ' clears it for rows that are not on promotion.
                        Cd_Nome_Promocao = (IIf(IsDBNull(.Fields!CD_NOME_PROMOCAO.Value), 0, .Fields!CD_NOME_PROMOCAO.Value))
                        ' When both promotion dates are null, start and end each get their own
                        ' server time call. The period collapses to about the moment of loading
                        ' instead of staying open.
                        Dt_Inicio_Promocao = (IIf(IsDBNull(.Fields!DT_INICIO_PROMOCAO.Value), Funcoes.Busca_DataHora_Servidor(4), .Fields!DT_INICIO_PROMOCAO.Value))
                        Dt_Fim_Promocao = (IIf(IsDBNull(.Fields!DT_FIM_PROMOCAO.Value), Funcoes.Busca_DataHora_Servidor(4), .Fields!DT_FIM_PROMOCAO.Value))
                        Vl_Custo_Digitado = (IIf(IsDBNull(.Fields!VL_CUSTO_DIGITADO.Value), 0, .Fields!VL_CUSTO_DIGITADO.Value))
                        ' Text, so a numeric-looking value keeps its exact form, including leading
                        ' zeros.
                        Nr_Fci = (IIf(IsDBNull(.Fields!NR_FCI.Value), String.Empty, .Fields!NR_FCI.Value))
                        ' A fractional NR_INDICADOR_DESCONTO is rounded half to even into this
                        ' Integer, so 1.5 becomes 2.
                        Nr_Indicador_Desconto = (IIf(IsDBNull(.Fields!NR_INDICADOR_DESCONTO.Value), 0, .Fields!NR_INDICADOR_DESCONTO.Value))
                        ' Loaded whether or not a discount exists on the row. A null
                        ' CD_USUARIO_AUTORIZOU_DESCONTO loads as 0.
                        Cd_Usuario_Autorizou_Desconto = (IIf(IsDBNull(.Fields!CD_USUARIO_AUTORIZOU_DESCONTO.Value), 0, .Fields!CD_USUARIO_AUTORIZOU_DESCONTO.Value))
                        Ds_Login_Autorizou_Desconto = (IIf(IsDBNull(.Fields!DS_LOGIN_AUTORIZOU_DESCONTO.Value), String.Empty, .Fields!DS_LOGIN_AUTORIZOU_DESCONTO.Value))
                        ' Height and width nulls both load as 0, so an item with no stored size
                        ' shows 0 by 0 and not a missing value.
                        Nr_Altura_Item = (IIf(IsDBNull(.Fields!NR_ALTURA_ITEM.Value), 0, .Fields!NR_ALTURA_ITEM.Value))
                        Nr_Largura_Item = (IIf(IsDBNull(.Fields!NR_LARGURA_ITEM.Value), 0, .Fields!NR_LARGURA_ITEM.Value))
                        Ds_Comando = (IIf(IsDBNull(.Fields!DS_COMANDO.Value), String.Empty, .Fields!DS_COMANDO.Value))
                        Ds_Modelo = (IIf(IsDBNull(.Fields!DS_MODELO.Value), String.Empty, .Fields!DS_MODELO.Value))
                        Vl_M2 = (IIf(IsDBNull(.Fields!VL_M2.Value), 0, .Fields!VL_M2.Value))
                        Vl_M2_Calculado = (IIf(IsDBNull(.Fields!VL_M2_CALCULADO.Value), 0, .Fields!VL_M2_CALCULADO.Value))
                        Nr_Metro_Quadrado_Minimo = (IIf(IsDBNull(.Fields!NR_METRO_QUADRADO_MINIMO.Value), 0, .Fields!NR_METRO_QUADRADO_MINIMO.Value))
                        ' Copied as one string, so a multi-step discount stays in its stored text
                        ' form and is not applied to Vl_Desconto.
                        Ds_Desconto_Cascata = (IIf(IsDBNull(.Fields!DS_DESCONTO_CASCATA.Value), String.Empty, .Fields!DS_DESCONTO_CASCATA.Value))
                        ' Null hash columns load as String.Empty, the same as a column that holds
                        ' an empty string.
                        Ds_Md5_Cd_Orcamento = (IIf(IsDBNull(.Fields!DS_MD5_CD_ORCAMENTO.Value), String.Empty, .Fields!DS_MD5_CD_ORCAMENTO.Value))
                        Ds_Md5_Dt_Cadastro = (IIf(IsDBNull(.Fields!DS_MD5_DT_CADASTRO.Value), String.Empty, .Fields!DS_MD5_DT_CADASTRO.Value))
                        Ds_Md5_Cd_Item = (IIf(IsDBNull(.Fields!DS_MD5_CD_ITEM.Value), String.Empty, .Fields!DS_MD5_CD_ITEM.Value))
                        Ds_Md5_Cd_Material = (IIf(IsDBNull(.Fields!DS_MD5_CD_MATERIAL.Value), String.Empty, .Fields!DS_MD5_CD_MATERIAL.Value))
                        Ds_Md5_Ds_Material = (IIf(IsDBNull(.Fields!DS_MD5_DS_MATERIAL.Value), String.Empty, .Fields!DS_MD5_DS_MATERIAL.Value))
                        Ds_Md5_Nr_Quantidade = (IIf(IsDBNull(.Fields!DS_MD5_NR_QUANTIDADE.Value), String.Empty, .Fields!DS_MD5_NR_QUANTIDADE.Value))
                        Ds_Md5_Ds_Unidade = (IIf(IsDBNull(.Fields!DS_MD5_DS_UNIDADE.Value), String.Empty, .Fields!DS_MD5_DS_UNIDADE.Value))
                        Ds_Md5_Vl_Unitario = (IIf(IsDBNull(.Fields!DS_MD5_VL_UNITARIO.Value), String.Empty, .Fields!DS_MD5_VL_UNITARIO.Value))
                        Ds_Md5_Vl_Desconto = (IIf(IsDBNull(.Fields!DS_MD5_VL_DESCONTO.Value), String.Empty, .Fields!DS_MD5_VL_DESCONTO.Value))
                        Ds_Md5_Vl_Acrescimo = (IIf(IsDBNull(.Fields!DS_MD5_VL_ACRESCIMO.Value), String.Empty, .Fields!DS_MD5_VL_ACRESCIMO.Value))
                        Ds_Md5_Al_Icms = (IIf(IsDBNull(.Fields!DS_MD5_AL_ICMS.Value), String.Empty, .Fields!DS_MD5_AL_ICMS.Value))
                        Ds_Md5_X_Cancelado = (IIf(IsDBNull(.Fields!DS_MD5_X_CANCELADO.Value), String.Empty, .Fields!DS_MD5_X_CANCELADO.Value))
                        Ds_Md5_Sittributaria_Ecf = (IIf(IsDBNull(.Fields!DS_MD5_SITTRIBUTARIA_ECF.Value), String.Empty, .Fields!DS_MD5_SITTRIBUTARIA_ECF.Value))
                        Ds_Md5_Vl_Total = (IIf(IsDBNull(.Fields!DS_MD5_VL_TOTAL.Value), String.Empty, .Fields!DS_MD5_VL_TOTAL.Value))
                        ' As with the other dates, a null DT_EMISSAO takes the value from
                        ' Busca_DataHora_Servidor(4), called for this row whether or not the
                        ' column is null.
                        Dt_Emissao = (IIf(IsDBNull(.Fields!DT_EMISSAO.Value), Funcoes.Busca_DataHora_Servidor(4), .Fields!DT_EMISSAO.Value))
                        ' Stored as text, so a code with letters or leading zeros loads unchanged.
                        Nr_Sittributaria_Ecf = (IIf(IsDBNull(.Fields!NR_SITTRIBUTARIA_ECF.Value), String.Empty, .Fields!NR_SITTRIBUTARIA_ECF.Value))
                        ' The Ds_Regra_ assignments that follow all map null to String.Empty and
                        ' copy any other value as text.
                        Ds_Regra_Obs_Item = (IIf(IsDBNull(.Fields!DS_REGRA_OBS_ITEM.Value), String.Empty, .Fields!DS_REGRA_OBS_ITEM.Value))
                        Ds_Regra_Base_Icmsst = (IIf(IsDBNull(.Fields!DS_REGRA_BASE_ICMSST.Value), String.Empty, .Fields!DS_REGRA_BASE_ICMSST.Value))
                        Ds_Regra_Valor_Icms = (IIf(IsDBNull(.Fields!DS_REGRA_VALOR_ICMS.Value), String.Empty, .Fields!DS_REGRA_VALOR_ICMS.Value))
                        Ds_Regra_Valor_Icmsst = (IIf(IsDBNull(.Fields!DS_REGRA_VALOR_ICMSST.Value), String.Empty, .Fields!DS_REGRA_VALOR_ICMSST.Value))
                        Ds_Regra_Base_Ipi = (IIf(IsDBNull(.Fields!DS_REGRA_BASE_IPI.Value), String.Empty, .Fields!DS_REGRA_BASE_IPI.Value))
                        Ds_Regra_Valor_Ipi = (IIf(IsDBNull(.Fields!DS_REGRA_VALOR_IPI.Value), String.Empty, .Fields!DS_REGRA_VALOR_IPI.Value))
                        Ds_Regra_Obs_Nf = (IIf(IsDBNull(.Fields!DS_REGRA_OBS_NF.Value), String.Empty, .Fields!DS_REGRA_OBS_NF.Value))
                        Ds_Regra_Base_Icms = (IIf(IsDBNull(.Fields!DS_REGRA_BASE_ICMS.Value), String.Empty, .Fields!DS_REGRA_BASE_ICMS.Value))
                        Ds_Regra_Valor_Cofins_Retido = (IIf(IsDBNull(.Fields!DS_REGRA_VALOR_COFINS_RETIDO.Value), String.Empty, .Fields!DS_REGRA_VALOR_COFINS_RETIDO.Value))
                        Ds_Regra_Valor_Pis_Retido = (IIf(IsDBNull(.Fields!DS_REGRA_VALOR_PIS_RETIDO.Value), String.Empty, .Fields!DS_REGRA_VALOR_PIS_RETIDO.Value))
                        Ds_Regra_Receita_Pis_Cofins = (IIf(IsDBNull(.Fields!DS_REGRA_RECEITA_PIS_COFINS.Value), String.Empty, .Fields!DS_REGRA_RECEITA_PIS_COFINS.Value))
                        Ds_Regra_Base_Pis = (IIf(IsDBNull(.Fields!DS_REGRA_BASE_PIS.Value), String.Empty, .Fields!DS_REGRA_BASE_PIS.Value))
                        Ds_Regra_Valor_Pis = (IIf(IsDBNull(.Fields!DS_REGRA_VALOR_PIS.Value), String.Empty, .Fields!DS_REGRA_VALOR_PIS.Value))
                        Ds_Regra_Base_Cofins = (IIf(IsDBNull(.Fields!DS_REGRA_BASE_COFINS.Value), String.Empty, .Fields!DS_REGRA_BASE_COFINS.Value))
                        Ds_Regra_Valor_Cofins = (IIf(IsDBNull(.Fields!DS_REGRA_VALOR_COFINS.Value), String.Empty, .Fields!DS_REGRA_VALOR_COFINS.Value))
                        ' A null VL_VALOR_PAUTA loads as 0, the same as a stored zero.
                        Vl_Valor_Pauta = (IIf(IsDBNull(.Fields!VL_VALOR_PAUTA.Value), 0, .Fields!VL_VALOR_PAUTA.Value))
                        Pr_II = (IIf(IsDBNull(.Fields!PR_II.Value), 0, .Fields!PR_II.Value))
                        Pr_Custo_Alocado_Markup = (IIf(IsDBNull(.Fields!PR_CUSTO_ALOCADO_MARKUP.Value), 0, .Fields!PR_CUSTO_ALOCADO_MARKUP.Value))
                        Pr_Despesa_Alocada_Markup = (IIf(IsDBNull(.Fields!PR_DESPESA_ALOCADA_MARKUP.Value), 0, .Fields!PR_DESPESA_ALOCADA_MARKUP.Value))
                        Nr_Margem_St_Cnae = (IIf(IsDBNull(.Fields!NR_MARGEM_ST_CNAE.Value), 0, .Fields!NR_MARGEM_ST_CNAE.Value))
                        ' A numeric X_ICMS_TOTAL_NF loads 0 as False and any other number as True.
                        X_Icms_Total_Nf = (IIf(IsDBNull(.Fields!X_ICMS_TOTAL_NF.Value), False, .Fields!X_ICMS_TOTAL_NF.Value))
                        ' The company code of this row replaces the previous row's value. Nothing
                        ' here checks that all rows of a quote share one company.
                        Cd_Empresa = (IIf(IsDBNull(.Fields!CD_EMPRESA.Value), 0, .Fields!CD_EMPRESA.Value))
                        ' The _MOEDA columns map null to 0 like the other amounts and are not
                        ' converted from or to VL_UNITARIO and VL_TOTAL.
                        Vl_Unitario_Moeda = (IIf(IsDBNull(.Fields!VL_UNITARIO_MOEDA.Value), 0, .Fields!VL_UNITARIO_MOEDA.Value))
                        ' The last column of the row. If this assignment throws, every earlier
                        ' property already holds this row's values and MoveNext is skipped.
                        Vl_Total_Moeda = (IIf(IsDBNull(.Fields!VL_TOTAL_MOEDA.Value), 0, .Fields!VL_TOTAL_MOEDA.Value))
                        ' Without this call the loop would never reach EOF.
                        .MoveNext()
                    End While
                End If
            End With
        Catch ex As Exception
            ' Keeps the trace of the exception itself, with file and line details, for the error
            ' report built below.
            _st = New StackTrace(ex, True)
            ' The error is passed to Erros.TratarErro and Trata_Erros and then swallowed.
            ' Properties set before the failure keep their new values.
            Trata_Erros(Erros.TratarErro(GetType(OrcamentoItens).Name,
                                 System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, _st), "", Nothing)
        Finally
            ' Runs after both success and failure, so an open Recordset is always closed before the
            ' method returns.
            If Rs.State = 1 Then Rs.Close()
            ' Drops the reference to the Recordset.
            Rs = Nothing
        End Try
    End Sub
End Class
