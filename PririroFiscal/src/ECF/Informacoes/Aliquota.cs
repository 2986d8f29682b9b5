using System;
using System.Text.RegularExpressions;
using System.Text;
using System.Globalization;

namespace Pririro.Fiscal.ECF.Informacoes
{
	/// <summary>
	/// Informações sobre uma alíquota do ECF. Não herda de ICloneable pois não faz sentido alguém desejar clona-la.
	/// </summary>
	public sealed class Aliquota
	{
		#region Tipos Internos

		/// <summary>
		/// Tipos de alíquota que a impressora fiscal pode ter
		/// </summary>
		public enum TipoAliquota : byte {
			/// <summary>
			/// Alíquotas ICMS incidentes
			/// </summary>
			ICMS = 0,
			/// <summary>
			/// Alíquotas ISS incidentes
			/// </summary>
			ISS = 1
		}

		#endregion

		#region Constantes

		/// <summary>
		/// Índices aceitos por ValidarAliquota no formato curto: só de 1 a 16, com os dois limites
		/// incluídos.
		/// </summary>
		const int indiceMinimoAliquota = 1;
		const int indiceMaximoAliquota = 16;
		/// <summary>
		/// Largura final do valor de uma alíquota sem vírgula. Exemplo: "7,5" vira "0750" e "18,00"
		/// vira "1800".
		/// </summary>
		const int tamanhoValorAliquota = 4;

		#endregion

		#region Membros de Dados

		/// <summary>
		/// Índice da alíquota
		/// </summary>
		internal int indice;

		/// <summary>
		/// Valor da alíquota
		/// </summary>
		internal decimal valor;

		/// <summary>
		/// Valor acumulado na alíquota, desde a última redução Z
		/// </summary>
		internal decimal valorAcumulado;

		/// <summary>
		/// Tipo da alíquota (ICMS ou ISS)
		/// </summary>
		internal TipoAliquota tipo;

		#endregion
		#region Construtores

		/// <summary>
		/// Construtor privado que evita a criação de instâncias da classe fora da assembly.
		/// </summary>
		internal Aliquota()
		{
		}

		#endregion
		#region Métodos

		/// <summary>
		/// Cria uma cópia desta instância da classe atual
		/// </summary>
		/// <returns>Retorna o clone desta instância</returns>
		public Object Clone() 
		{
			Aliquota aliquotaClonada = new Aliquota();
			
			aliquotaClonada.indice = this.indice;
			aliquotaClonada.valor = this.valor;
			aliquotaClonada.valorAcumulado = this.valorAcumulado;
			aliquotaClonada.tipo = this.tipo;

			return aliquotaClonada;
		}

		/// <summary>
		/// Converte uma alíquota para string
		/// </summary>
		/// <returns>Retorna a alíquota em formato string</returns>
		public override string ToString() 
		{
			// O tamanho total é 2 + 4 + 14 + 4 = 24 caracteres, que é a capacidade inicial do
			// StringBuilder. Quem lê esta string por posição depende dessas larguras.
			Validacao validador = new Validacao();
			
			StringBuilder parametros = new StringBuilder(24);

			//montando a string de parametros
			parametros.AppendFormat(CultureInfo.CurrentCulture, "{0:00}", this.indice);
			parametros.Append(validador.FormataValor(this.valor, 4));
			parametros.Append(validador.FormataValor(this.valorAcumulado, 14));
			// O enum é escrito pelo nome, alinhado à esquerda com 4 posições. Exemplo: "ISS " ou
			// "ICMS".
			parametros.AppendFormat(CultureInfo.CurrentCulture, "{0,-4:G}", this.tipo);

			return parametros.ToString();
		}

		/// <summary>
		/// Valida uma string para ser utilizada como alíquota. Retorna true caso o formato de entrada seja válido. Caso 2º parametro seja true, formata o primeiro conforme necessidade. 
		/// </summary>
		/// <param name="aliquota">string que representa a alíqota passada pela aplicação vinda. Obs.: passada por referência, ela sempre retorna formata, no caso do 2º parametro ser true.</param>
		/// <param name="formataAliquota">Indica se a alíquota deve ser formatada</param>
		/// <returns>Retorna true caso a string seja válida</returns> 
		internal static bool ValidarAliquota(ref string aliquota, bool formataAliquota) 
		{
			// Sem o terceiro argumento, vale o convênio novo, que também aceita SN, SI e SF.
			return ValidarAliquota(ref aliquota, formataAliquota, true); 
		}

		/// <summary>
		/// Valida uma string para ser utilizada como alíquota. Retorna true caso o formato de entrada seja válido. Caso 2º parametro seja true, formata o primeiro conforme necessidade. 
		/// </summary>
		/// <param name="aliquota">string que representa a alíqota passada pela aplicação vinda. Obs.: passada por referência, ela sempre retorna formata, no caso do 2º parametro ser true.</param>
		/// <param name="formataAliquota">Indica se a alíquota deve ser formatada</param>
		/// <param name="convenioNovo">1 - atual, 0 - antigo</param>
		/// <returns>Retorna true caso a string seja válida</returns> 
		internal static bool ValidarAliquota(ref string aliquota, bool formataAliquota, bool convenioNovo) 
		{
			// Uma alíquota nula lança exceção já na leitura de Length. A string só é alterada
			// quando formataAliquota é true e a validação passa.
			int valorAliquota;

			//caso o indice seja de 1 caracter, ela pode ter o valor direto para 01, 02...
			if(aliquota.Length <= 2) {
				// Com até dois caracteres, a entrada é tratada como índice ou código especial,
				// nunca como valor. Por isso "17" é o índice 17, fica fora da faixa e é rejeitado.
				if(String.Compare(aliquota, "NN") == 0 || String.Compare(aliquota, "II") == 0 || String.Compare(aliquota, "FF") == 0) {
					return true;
				} else if (convenioNovo)
				{
					if(String.Compare(aliquota, "SN") == 0 || String.Compare(aliquota, "SI") == 0 || String.Compare(aliquota, "SF") == 0) {
						return true;
					}
				}
				valorAliquota = 0;
				try {
					// Uma string vazia ou não numérica lança FormatException e resulta em false.
					// Com dois caracteres não há overflow. "-1" é lido, mas fica fora da faixa.
					valorAliquota = int.Parse(aliquota);
					if(valorAliquota >= Aliquota.indiceMinimoAliquota && valorAliquota <= Aliquota.indiceMaximoAliquota) {
						if(formataAliquota) {
							// Exemplo: "3" vira "03". "03" já tem dois caracteres e não muda.
							aliquota = aliquota.PadLeft(2, '0');
						}
						return true;
					}
				} catch(FormatException) {
					;
				}
				return false;
			} else {

				//formata a string de alíquota segundo uma máscara, 4 caracteres onde o último pode ser separado por , do resto
				Regex regex_virgula = new Regex("[^0-9,]");
				// Aceita apenas dígitos e vírgula. Ponto, espaço ou sinal invalidam a entrada.
				if(regex_virgula.IsMatch(aliquota)) {
					return false;
				} else {
					string aliquotaCorrigida = aliquota;
					// Só a primeira vírgula é usada como separador. Com uma segunda vírgula,
					// "1,2,3" tem 3 casas depois dela e é rejeitado.
					int indexSep = aliquota.IndexOf(',');
					if(indexSep != -1) {
						//caso seja com vírgula tem que ter as casas laterais exatamente
						int totalDecimais = aliquota.Substring(indexSep+1).Length; 
						// Exemplos: "7,5" tem 1 casa, "17,50" tem 2, "17," tem 0 e é rejeitado, e
						// "7,555" tem 3 e é rejeitado.
						if(totalDecimais < 1 || totalDecimais > 2) { //sempre tem uma casa decimal Ex.: 7%, 7,5%, 17%
							return false;
						}
						if(totalDecimais == 1) {
							//coloca o 0 pra ficar 7,50%
							aliquotaCorrigida += '0';
						}
						// Depois desta linha o valor fica em centésimos. "7,5" passou por "7,50" e
						// agora é "750".
						aliquotaCorrigida = aliquotaCorrigida.Replace(",","");
					}
					// O PadLeft só completa, nunca corta. Por isso a verificação seguinte rejeita
					// entradas longas como "18000" ou "123,45".
					aliquotaCorrigida = aliquotaCorrigida.PadLeft(tamanhoValorAliquota, '0');
					if(aliquotaCorrigida.Length != tamanhoValorAliquota){ 
						return false;
					}
					if(formataAliquota) {
						// Exemplo: ",5" passa na validação e é devolvido como "0050".
						aliquota = aliquotaCorrigida;
					}
				}
				return true;
			}
		}

		#endregion

		#region Membros Acessadores

		/// <summary>
		/// Obtém o índice da alíquota
		/// </summary>
		public int Indice 
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this, "Indice", this.indice);
				return this.indice;
			}
		}

		/// <summary>
		/// Obtém o tipo de alíquota
		/// </summary>
		public TipoAliquota Tipo 
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this, "Tipo", this.tipo);
				return this.tipo;
			}
		}

		/// <summary>
		/// Obtém o valor da alíquota
		/// </summary>
		public decimal Valor 
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this, "Valor", this.valor);
				return this.valor;
			}
		}

		/// <summary>
		/// Obtém o valor acumulado nesta alíquota desde a última redução Z
		/// </summary>
		public decimal ValorAcumulado 
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this, "ValorAcumulado", this.valorAcumulado);
				return this.valorAcumulado;
			}
		}
		#endregion
	}
}
