/*
 * Each message turns itself into the bytes to print for a printer model. Mensagens keeps messages
 * in the order they were added, and PreparaMsgs joins their bytes into one buffer. TextoFormatado
 * turns its text into ISO-8859-1 bytes and places ESC/POS codes around it. The codes for
 * alignment, small size and expanded or bold style go before the text, and the codes that undo
 * them come after it, in reverse order.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using Pririro.Util;

namespace Pririro.Texto
{
    /// <summary>
    /// A message that turns itself into the bytes a printer model prints.
    /// </summary>
    public interface IMensagem
    {
        byte[] Preparar(ModeloImpressora modelo);
    }

    /// <summary>
    /// Messages printed one after the other.
    /// </summary>
    public class Mensagens : IEnumerable
    {
        private readonly List<IMensagem> itens = new List<IMensagem>();

        public void Adicionar(IMensagem mensagem)
        {
            itens.Add(mensagem);
        }

        public int Count
        {
            get { return itens.Count; }
        }

        public IEnumerator GetEnumerator()
        {
            return itens.GetEnumerator();
        }

        /// <summary>The prepared bytes of every message, in order.</summary>
        public byte[] PreparaMsgs(ModeloImpressora modelo)
        {
            List<byte> buffer = new List<byte>();
            // Bytes are appended in the order the messages were added, and an empty list gives an
            // empty array.
            foreach (IMensagem mensagem in itens)
                buffer.AddRange(mensagem.Preparar(modelo));
            return buffer.ToArray();
        }
    }

    /// <summary>
    /// Text printed with a character size, style and alignment: the text is wrapped in the
    /// ESC/POS codes that turn them on and back off.
    /// </summary>
    public class TextoFormatado : IMensagem
    {
        public enum TamanhoCaracter { Normal, Pequeno }

        public enum FormatoCaracter { Normal, Expandido, Negrito }

        public enum TipoAlinhamento { Esquerda, Centralizado, Direita }

        private const byte ESC = 0x1B;
        private const byte SI = 0x0F;
        private const byte DC2 = 0x12;

        private readonly string texto;
        private readonly TamanhoCaracter tamanho;
        private readonly FormatoCaracter formato;
        private readonly TipoAlinhamento alinhamento;

        /// <summary>
        /// Uses normal size, normal style and left alignment.
        /// </summary>
        public TextoFormatado(string texto) : this(texto, TamanhoCaracter.Normal)
        {
        }

        public TextoFormatado(string texto, TamanhoCaracter tamanho)
            : this(texto, tamanho, FormatoCaracter.Normal, TipoAlinhamento.Esquerda)
        {
        }

        public TextoFormatado(string texto, TamanhoCaracter tamanho, FormatoCaracter formato, TipoAlinhamento alinhamento)
        {
            this.texto = texto;
            this.tamanho = tamanho;
            this.formato = formato;
            this.alinhamento = alinhamento;
        }

        public string Texto
        {
            get { return texto; }
        }

        public byte[] Preparar(ModeloImpressora modelo)
        {
            List<byte> buffer = new List<byte>();
            // The ESC a argument is the alignment's enum value, so Centralizado sends 1 and
            // Direita sends 2. Esquerda sends no alignment code at all.
            if (alinhamento != TipoAlinhamento.Esquerda)
                buffer.AddRange(new byte[] { ESC, (byte)'a', (byte)alinhamento });
            if (tamanho == TamanhoCaracter.Pequeno)
                buffer.Add(SI);
            // Expanded and bold exclude each other, and only one of them is ever sent.
            if (formato == FormatoCaracter.Expandido)
                buffer.AddRange(new byte[] { ESC, (byte)'W', 1 });
            else if (formato == FormatoCaracter.Negrito)
                buffer.AddRange(new byte[] { ESC, (byte)'E' });

            buffer.AddRange(Conversoes.StringToArray(texto));

            // The codes are undone in reverse order. For example, centered, small, bold "A" gives
            // ESC a 1, SI, ESC E, 'A', ESC F, DC2, ESC a 0.
            if (formato == FormatoCaracter.Expandido)
                buffer.AddRange(new byte[] { ESC, (byte)'W', 0 });
            else if (formato == FormatoCaracter.Negrito)
                buffer.AddRange(new byte[] { ESC, (byte)'F' });
            if (tamanho == TamanhoCaracter.Pequeno)
                buffer.Add(DC2);
            // Alignment is set back to 0 (left), so a following message without an alignment code
            // prints left-aligned.
            if (alinhamento != TipoAlinhamento.Esquerda)
                buffer.AddRange(new byte[] { ESC, (byte)'a', 0 });
            return buffer.ToArray();
        }

        public override string ToString()
        {
            return texto;
        }
    }
}
