/*
 * Formats each logged call, property access, return value or exception as one text line and writes
 * it to System.Diagnostics.Trace under the category "PririroFiscal". All state lives in static
 * fields, so every caller in the process shares one logging switch and one set of flags. Callers
 * such as Inicia log each public method on entry with LogMethod. ProgramarFormaPagamento sets
 * SkipClosing around its lookup, then logs the result with LogReturn. ClosePendingNodes is where a
 * low-paper notification held in FireEventOnClosing is finally raised.
 */
using System;
using System.Diagnostics;
using System.Text;

namespace Pririro.Fiscal.ECF
{
    /// <summary>
    /// Call log of the library (also named ImpressoraFiscal.Logger): every public method, property
    /// and exception is written as a line to System.Diagnostics.Trace while Loga is on. Nested
    /// calls keep their caller's entry open while SkipClosing is set.
    /// </summary>
    internal class Logger
    {
        /// <summary>
        /// Logging starts on, and setting Loga to false makes every log call return before any text
        /// is built.
        /// </summary>
        private static bool loga = true;
        private static bool skipClosing;
        private static bool fireEventOnClosing;
        private static bool checkOverload;

        internal static bool Loga
        {
            get { return loga; }
            set { loga = value; }
        }

        internal static bool SkipClosing
        {
            get { return skipClosing; }
            set { skipClosing = value; }
        }

        /// <summary>A low-paper event held back while SkipClosing was set.</summary>
        internal static bool FireEventOnClosing
        {
            get { return fireEventOnClosing; }
            set { fireEventOnClosing = value; }
        }

        internal static bool CheckOverload
        {
            get { return checkOverload; }
            set { checkOverload = value; }
        }

        internal static void LogMethod(object instancia, string metodo, params object[] parametros)
        {
            Escreve("Metodo", instancia, metodo, parametros);
        }

        internal static void LogProperty(object instancia, string propriedade, params object[] valores)
        {
            Escreve("Propriedade", instancia, propriedade, valores);
        }

        internal static void LogGet(object valor)
        {
            Escreve("Get", null, null, new object[] { valor });
        }

        internal static void LogReturn(object valor)
        {
            Escreve("Retorno", null, null, new object[] { valor });
        }

        internal static void LogException(Exception e)
        {
            Escreve("Excecao", e, e.Message, null);
        }

        internal static void LogaField(LogField campo)
        {
            Escreve(campo.Type == LogField.FieldType.Method ? "Metodo" : "Propriedade", campo.Instance, campo.FieldName, campo.Parameters);
        }

        /// <summary>
        /// Closes the entries still open after a command ended without error, and raises the
        /// low-paper event that was held back meanwhile.
        /// </summary>
        internal static void ClosePendingNodes(params string[] tipos)
        {
            // The flag is cleared before the event is raised, so a handler that leads back into
            // ClosePendingNodes does not raise it a second time; nothing is raised when no
            // ImpressoraFiscal instance exists.
            if (fireEventOnClosing)
            {
                fireEventOnClosing = false;
                ImpressoraFiscal impressora = ImpressoraFiscal.Instancia;
                if (impressora != null)
                    impressora.OnPoucoPapel(new EventArgs());
            }
        }

        /// <summary>
        /// A line is built as kind, type name, '.', name, then the values in parentheses; for
        /// example LogMethod(this, "ProgramarLinhasEntreCupons", (short)5) from Inicia writes
        /// "Metodo Inicia.ProgramarLinhasEntreCupons(5)", and LogReturn("03") writes "Retorno(03)".
        /// </summary>
        private static void Escreve(string tipo, object instancia, string nome, object[] valores)
        {
            if (!loga)
                return;
            StringBuilder linha = new StringBuilder(tipo);
            if (instancia != null)
                linha.Append(' ').Append(instancia.GetType().Name);
            if (nome != null)
                linha.Append('.').Append(nome);
            // A params call with no arguments passes an empty array, which still prints "()",
            // while LogException passes null and prints no parentheses.
            if (valores != null)
            {
                linha.Append('(');
                for (int i = 0; i < valores.Length; i++)
                {
                    if (i > 0)
                        linha.Append(", ");
                    linha.Append(Formata(valores[i]));
                }
                linha.Append(')');
            }
            Trace.WriteLine(linha.ToString(), "PririroFiscal");
        }

        private static string Formata(object valor)
        {
            if (valor == null)
                return "null";
            // Byte arrays print as hyphen-separated hex pairs, for example {0x1B, 0x07} as
            // "1B-07"; other values use their own ToString.
            byte[] bytes = valor as byte[];
            if (bytes != null)
                return BitConverter.ToString(bytes);
            return valor.ToString();
        }
    }
}
