using System;
using System.Text;
using System.Text.RegularExpressions;
using Pririro.Fiscal;

namespace Pririro.Fiscal.ECF
{
    /// <summary>
    /// Rounding, truncation and fixed-width formatting of values for the printer, plus simple text
    /// checks.
    /// </summary>
    internal class Validacao
    {
        /// <summary>
        /// Separador de casas decimais (CurrentInfo.CurrencyDecimalSeparator)
        /// </summary>
        private static string decimalSeparator = System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator;

        #region Atributos

        private PririroException.OrigemException origem;
        private bool tresCasasDecimais;
        private bool truncamento;
        #endregion

        #region Construtores

        public Validacao()
        {
            this.origem = (PririroException.OrigemException) 0x30;
        }

        public Validacao(PririroException.OrigemException origem)
        {
            this.origem = (PririroException.OrigemException) 0x30;
            this.origem = origem;
        }

        public Validacao(bool truncamento, bool tresCasasDecimais)
        {
            this.origem = (PririroException.OrigemException) 0x30;
            this.tresCasasDecimais = tresCasasDecimais;
            this.truncamento = truncamento;
        }

        public Validacao(bool truncamento, bool tresCasasDecimais, PririroException.OrigemException origem)
        {
            this.origem = (PririroException.OrigemException) 0x30;
            this.tresCasasDecimais = tresCasasDecimais;
            this.truncamento = truncamento;
            this.origem = origem;
        }

        #endregion

        #region Metodos Publicos

        /// <summary>
        /// Returns 3 only when the value is above its two-place rounding. For example, 1.234 rounds
        /// to 1.23, which leaves 0.004, so the result is 3.
        /// </summary>
        public static short CasasDecimais(decimal valor)
        {
            if(valor - decimal.Parse(valor.ToString("#0.00")) > 0)
                return 3;
            else
                return 2;
        }

        /// <summary>
        /// Método responsável por truncar ou arredondar um valor
        /// </summary>
        /// <param name="valor">Valor a ser truncado ou arredondado</param>
        /// <returns>Valor truncado ou arredondado</returns>
        public decimal FormataCasasDecimais(decimal valor)
        {
            // Truncation uses decimal.Truncate, which drops the fraction toward zero. For example,
            // 12.3456 becomes 12345.6, then 12345, then 12.345 with three places, or 12.34 with
            // two. Rounding uses decimal.Round's default to-even rule, so 2.345 gives 2.34 and
            // 2.355 gives 2.36.
            if(this.tresCasasDecimais)
            {
                if(this.truncamento)
                {
                    valor = decimal.Truncate(valor*1000)/1000;
                    return valor;
                }
                valor = decimal.Round(valor, 3);
                return valor;
            }
            else
            {
                if(this.truncamento)
                {
                    valor = decimal.Truncate(valor*100)/100;
                    return valor;
                }
                valor = decimal.Round(valor, 2);
                return valor;
            }
        }

        /// <summary>
        /// Método responsável por truncar ou arredondar um valor
        /// </summary>
        /// <param name="valor">Valor a ser truncado ou arredondado</param>
        /// <param name="truncamento">Indicar se o valor será truncado ou arredondado</param>
        /// <param name="tresCasasDecimais">Indicador se o valor será truncado ou arredondado em 2 ou 3 casas decimais</param>
        /// <returns>Valor truncado ou arredondado</returns>
        public static decimal FormataCasasDecimais(decimal valor, bool truncamento, bool tresCasasDecimais)
        {
            // Same rules as the instance method, taking the flags as arguments, so keep both in
            // step.
            if(tresCasasDecimais)
            {
                if(truncamento)
                {
                    valor = decimal.Truncate(valor*1000)/1000;
                    return valor;
                }
                valor = decimal.Round(valor, 3);
                return valor;
            }
            else
            {
                if(truncamento)
                {
                    valor = decimal.Truncate(valor*100)/100;
                    return valor;
                }
                valor = decimal.Round(valor, 2);
                return valor;
            }
        }

        /// <summary>
        /// Método responsável por formatar um decimal para usar nos terminais da impressora fiscal<br>
        /// Ex: 15.23 para impressora fica 00000000001523
        /// </summary>
        /// <param name="valor">Valor a ser formatado</param>
        /// <returns>String de valor pronto para enviar para a impressora fiscal</returns>
        public string FormataValor(decimal valor)
        {
            return this.FormataValor(valor, 14);
        }

        /// <summary>
        /// Método responsável por formatar um decimal para usar nos terminais da impressora fiscal<br>
        /// Ex: 15.23 para impressora fica 00000000001523
        /// </summary>
        /// <param name="valor">Valor a ser formatado</param>
        /// <param name="tamanhoSaida">Tamanho do retorno, caso o valor exceda este tamanho, retorna vazio.</param>
        /// <returns>String de valor pronto para enviar para a impressora fiscal</returns>
        public string FormataValor(decimal valor, int tamanhoSaida)
        {
            // Applies the instance rounding or truncation first, then drops the separator
            // character. For example, 15.23 becomes "15.23", then "1523", then "00000000001523" at
            // width 14. With three places, 1.5 becomes "1500". A result longer than tamanhoSaida
            // gives an empty string, which callers must check.
            valor = FormataCasasDecimais(valor);
            string v;
            if(this.TresCasasDecimais)
            {
                v = valor.ToString("#0.000");
                v = v.Remove(v.Length - 4, 1);
            }
            else
            {
                v = valor.ToString("#0.00");
                v = v.Remove(v.Length - 3, 1);
            }
            return (v.Length > tamanhoSaida) ? string.Empty : v.PadLeft(tamanhoSaida, '0');
        }

        /// <summary>
        /// Método responsável por formatar um decimal para usar nos terminais da impressora fiscal<br>
        /// Ex: 15.23 para impressora fica 00000000001523
        /// </summary>
        /// <param name="valor">Valor a ser formatado</param>
        /// <param name="tamanhoSaida">Tamanho do retorno, caso o valor exceda este tamanho, retorna vazio.</param>
        /// <param name="tresCasasDecimais">Indicar o formato de casas decimais, se 2 ou 3</param>
        /// <returns>String de valor pronto para enviar para a impressora fiscal</returns>
        public static string FormataValor(decimal valor, int tamanhoSaida, bool tresCasasDecimais)
        {
            // Nothing is truncated beforehand, so extra digits are rounded by the format string.
            // Apply FormataCasasDecimais first when truncation is wanted.
            string v;
            if(tresCasasDecimais)
            {
                v = valor.ToString("#0.000");
                v = v.Remove(v.Length - 4, 1);
            }
            else
            {
                v = valor.ToString("#0.00");
                v = v.Remove(v.Length - 3, 1);
            }
            return (v.Length > tamanhoSaida) ? string.Empty : v.PadLeft(tamanhoSaida, '0');
        }

        /// <summary>
        /// Both bounds are inclusive.
        /// </summary>
        public bool Indice(int indice, int inicio, int fim)
        {
            return (indice >= inicio && indice <= fim);
        }

        /// <summary>
        /// True when the value has no fractional part.
        /// </summary>
        public static bool IsInteger(decimal valor)
        {
            return ((valor - decimal.Truncate(valor)) == 0);
        }

        /// <summary>
        /// Valide uma determinado valor com um expressão<br>
        /// Atenção! A expressão informada deve conter no inicio do padrão <code>^</code> e no final <code>$</code>
        /// </summary>
        /// <param name="valor">O valor a ser validado</param>
        /// <param name="regexValues">A expressao para utilizar como parâmetro de validação caso haja erro</param>
        /// <returns></returns>
        public static bool IsMatch(string valor, string regexValues)
        {
            // Without ^ and $, a match anywhere in the value is accepted.
            Regex r = new Regex(regexValues);
            return r.IsMatch(valor);
        }

        /// <summary>
        /// Verifica se a string informada contém somente números
        /// </summary>
        /// <param name="number">String com números</param>
        /// <returns>Se todos os caracteres da string são números </returns>
        public static bool IsNumber(string number)
        {
            // An empty string returns true. char.IsNumber also accepts Unicode numeric characters
            // outside 0–9.
            foreach(char c in number)
                if(!char.IsNumber(c))
                    return false;
            return true;
        }

        /// <summary>
        /// Retirar os caracteres de uma string e retorna somente os números
        /// </summary>
        /// <param name="origem">String de onde deve ser retirado os caracteres não numéricos</param>
        /// <returns>String númerica</returns>
        public string RetiraCaracterStringNumerica(string origem)
        {
            // Keeps the characters that char.IsNumber accepts, in their original order.
            StringBuilder retorno = new StringBuilder(origem.Length);

            for(int i = 0; i < origem.Length; i++)
            {
                if(char.IsNumber((origem), i))
                    retorno.Append(origem.Substring(i, 1));
            }

            return retorno.ToString();
        }

        /// <summary>
        /// Função que Trunca um valor para N casas decimais
        /// </summary>
        /// <param name="valor">Valor para truncar</param>
        /// <param name="CasasDecimais">Numero de casas decimais (N)</param>
        /// <returns>Valor Truncado</returns>
        public static decimal Truncar(decimal valor, int CasasDecimais)
        {
            decimal resultado;
            decimal n;

            // 10^CasasDecimais, computed as a double and converted to decimal. For example,
            // 3.14159 with 2 places becomes 314.159, then 314, then 3.14.
            n = Convert.ToDecimal(Math.Pow(10, CasasDecimais));
            resultado = decimal.Truncate(valor*n)/n;

            return resultado;
        }

        #endregion

        #region Propriedades

        /// <summary>
        /// Read by the instance FormataCasasDecimais and FormataValor.
        /// </summary>
        public bool TresCasasDecimais
        {
            get { return this.tresCasasDecimais; }
            set { this.tresCasasDecimais = value; }
        }

        public bool Truncamento
        {
            get { return this.truncamento; }
            set { this.truncamento = value; }
        }

        #endregion
    }
}
