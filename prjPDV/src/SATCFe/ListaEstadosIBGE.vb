' Maps each Brazilian state and the Federal District to its IBGE code, with an accented label in
' the Description attribute that this import supplies. Casting a member to Integer yields the
' code, so Sao_Paulo gives 35.
Imports System.ComponentModel

Namespace SATCFe

''' <summary>
''' Values are the two-digit IBGE state codes. They have gaps (18-20, 30, 34, 36-40, 44-49), so loop
''' with Enum.GetValues, not a numeric range. The accented display name is in Description.
''' </summary>
Public Enum ListaEstadosIBGE
   <Description("Rondônia")>
   Rondonia = 11
   <Description("Acre")>
   Acre = 12
   <Description("Amazonas")>
   Amazonas = 13
   <Description("Roraima")>
   Roraima = 14
   <Description("Pará")>
   Para = 15
   <Description("Amapá")>
   Amapa = 16
   <Description("Tocantins")>
   Tocantins = 17
   <Description("Maranhão")>
   Maranhao = 21
   <Description("Piauí")>
   Piaui = 22
   <Description("Ceará")>
   Ceara = 23
   ''' <summary>
   ''' Member names drop accents and use underscores for spaces, so ToString gives
   ''' Rio_Grande_Do_Norte rather than the Description text.
   ''' </summary>
   <Description("Rio Grande do Norte")>
   Rio_Grande_Do_Norte = 24
   <Description("Paraíba")>
   Paraiba = 25
   <Description("Pernambuco")>
   Pernambuco = 26
   <Description("Alagoas")>
   Alagoas = 27
   <Description("Sergipe")>
   Sergipe = 28
   <Description("Bahia")>
   Bahia = 29
   <Description("Minas Gerais")>
   Minas_Gerais = 31
   <Description("Espírito Santo")>
   Espirito_Santo = 32
   <Description("Rio de Janeiro")>
   Rio_de_Janeiro = 33
   <Description("São Paulo")>
   Sao_Paulo = 35
   <Description("Paraná")>
   Parana = 41
   <Description("Santa Catarina")>
   Santa_Catarina = 42
   <Description("Rio Grande do Sul")>
   Rio_Grande_Do_Sul = 43
   ''' <summary>
   ''' Mato_Grosso_Do_Sul is 50, below Mato_Grosso at 51, so sorting by value and sorting by label
   ''' give different orders.
   ''' </summary>
   <Description("Mato Grosso do Sul")>
   Mato_Grosso_Do_Sul = 50
   <Description("Mato Grosso")>
   Mato_Grosso = 51
   <Description("Goiás")>
   Goias = 52
   ''' <summary>
   ''' Distrito_Federal at 53 is the highest value. Casting any other Integer, including one in a
   ''' gap, raises no error but matches no member, so use Enum.IsDefined to check it.
   ''' </summary>
   <Description("Distrito Federal")>
   Distrito_Federal = 53
End Enum
End Namespace
