using Pririro.Fiscal.ECF;
using System.Text;

namespace Pririro.Fiscal.ECF.Informacoes
{
	// Summary:
	//     Representa um departamento cadastrado na impressora fiscal, tendo: contador
	//     de operações, índice e descrição.
	public sealed class Departamento
	{
		internal int contador;

		internal string descricao;

		internal int indice;

		internal decimal valorAcumulado;

		internal Departamento()
		{
		}

		// Summary:
		//     Realiza uma cópia deste objeto.
		//
		// Returns:
		//     Cópia deste objeto.
		public object Clone()
		{
			// Every field is a value or a string, so a field-by-field copy gives an independent
			// object.
			Departamento departamento = new Departamento();
			departamento.indice = indice;
			departamento.descricao = descricao;
			departamento.valorAcumulado = valorAcumulado;
			departamento.contador = contador;
			return departamento;
		}

		//
		// Summary:
		//     Retorna uma representação deste objeto para impressão.
		//
		// Returns:
		//     Representação deste objeto para impressão, com "Tamanho Fixo" igual a 30.
		public override string ToString()
		{
			Validacao validacao = new Validacao();
			StringBuilder stringBuilder = new StringBuilder(30);
			// The printed line is the two-digit index, the counter in 4 columns, the description
			// left-aligned in 10 columns and the accumulated value in 14 columns, which is the
			// fixed width of 30.
			stringBuilder.AppendFormat(System.Globalization.CultureInfo.CurrentCulture, "{0:00}", indice);
			stringBuilder.Append(validacao.FormataValor((decimal)contador, 4));
			// A description longer than 10 characters is not cut here, so it would push the
			// accumulated value past column 30.
			stringBuilder.AppendFormat(System.Globalization.CultureInfo.CurrentCulture, "{0,-10:G}", descricao);
			stringBuilder.Append(validacao.FormataValor(valorAcumulado, 14));
			return stringBuilder.ToString();
		}

		// Summary:
		//     Contador associado ao departamento.
		public int Contador
		{
			get
			{
				Logger.LogProperty(this, "Contador", contador);
				return contador;
			}
		}

		// Summary:
		//     Descrição associada ao departamento.
		public string Descricao
		{
			get
			{
				Logger.LogProperty(this, "Descricao", descricao);
				return descricao;
			}
		}

		// Summary:
		//     Índice do departamento
		public int Indice
		{
			get
			{
				Logger.LogProperty(this, "Indice", indice);
				return indice;
			}
		}

		// Summary:
		//     Valor acumulado associado ao departamento.
		public decimal ValorAcumulado
		{
			get
			{
				Logger.LogProperty(this, "ValorAcumulado", valorAcumulado);
				return valorAcumulado;
			}
		}
	}
}
