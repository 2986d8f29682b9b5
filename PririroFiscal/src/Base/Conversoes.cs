using System;
using System.Collections;
using System.Text;

namespace Pririro.Util
{
    /// <summary>
    /// Conversions between the printer's byte buffers and the library's strings and numbers.
    /// Printer text is single-byte (ISO-8859-1).
    /// </summary>
    public sealed class Conversoes
    {
        private static readonly Encoding codificacao = Encoding.GetEncoding("ISO-8859-1");

        private Conversoes()
        {
        }

        public static byte[] StringToArray(string texto)
        {
            if (texto == null)
                return null;
            return codificacao.GetBytes(texto);
        }

        /// <summary>Text of the buffer, without the NUL bytes that pad printer fields.</summary>
        public static string ArrayToString(byte[] buffer)
        {
            if (buffer == null)
                return null;
            return codificacao.GetString(buffer).Replace("\0", "");
        }

        /// <summary>The items of the list, one after the other.</summary>
        public static string ArrayListToString(ArrayList lista)
        {
            StringBuilder texto = new StringBuilder();
            foreach (object item in lista)
                texto.Append(item);
            return texto.ToString();
        }

        /// <summary>Only the digits of the text: "1.234,56" gives "123456".</summary>
        public static string StringAlphanumericToNumeric(string texto)
        {
            StringBuilder digitos = new StringBuilder();
            foreach (char c in texto)
                if (Char.IsDigit(c))
                    digitos.Append(c);
            return digitos.ToString();
        }

        /// <summary>A value in cents written as digits: "1050" gives 10.50.</summary>
        public static decimal StringNumericToDecimal(string texto)
        {
            string digitos = StringAlphanumericToNumeric(texto);
            if (digitos.Length == 0)
                return 0;
            return Decimal.Parse(digitos) / 100;
        }
    }
}

namespace Pririro.Util
{
    /// <summary>
    /// Number helpers shared by the libraries.
    /// </summary>
    public sealed class Validacao
    {
        private Validacao()
        {
        }

        /// <summary>Cuts the value to the given decimals without rounding: 1.239 to 2 gives 1.23.</summary>
        public static decimal Truncar(decimal valor, int casas)
        {
            decimal fator = 1;
            for (int i = 0; i < casas; i++)
                fator *= 10;
            return Decimal.Truncate(valor * fator) / fator;
        }
    }

    /// <summary>
    /// Encrypts and decrypts text (such as the printer's serial number) with the key of the
    /// current user on this machine (ProtectedData), as Base64 text.
    /// </summary>
    public class Criptografia
    {
        public string Encrypt(string texto)
        {
            byte[] dados = Encoding.UTF8.GetBytes(texto);
            return Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(dados, null, System.Security.Cryptography.DataProtectionScope.CurrentUser));
        }

        public string Decrypt(string texto)
        {
            byte[] dados = System.Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(texto), null, System.Security.Cryptography.DataProtectionScope.CurrentUser);
            return Encoding.UTF8.GetString(dados);
        }
    }
}
