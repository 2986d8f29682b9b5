using System;

namespace Pririro.Fiscal.ECF
{
   /// <summary>
   /// Exceção disparada sempre que um erro for encontrado na impressora fiscal ou no
   /// seu driver.
   /// </summary>
   public class FiscalException : PririroException
   {
      /// <summary>
      /// The extended code is set inside the assembly and defaults to 0 when never assigned.
      /// </summary>
      internal short codigoExtendido;

      /// <summary>
      /// Construtor do tipo <c>Exception</c>.
      /// </summary>
      /// <param name="origem">Origem da exceção.</param>
      /// <param name="codigo">Codigo da exceção.</param>
      internal FiscalException(OrigemException origem, CodigoErro codigo) : base("")
      {
         // Origin and code are kept in the base class fields so callers can tell printer faults
         // from driver faults.
         this.m_origem = origem;
         this.m_codigo = codigo;
			ECF.ImpressoraFiscal.Logger.LogException(this);
      }
 
      /// <summary>
      /// Construtor do tipo <c>Exception</c>.
      /// </summary>
      /// <param name="origem">Origem da exceção.</param>
      /// <param name="codigo">Codigo da exceção.</param>
      /// <param name="mensagem">Mensagem dentro da Exceção.</param>
      internal FiscalException(OrigemException origem, CodigoErro codigo, string mensagem) : base(mensagem)
      {
         this.m_origem = origem;
         this.m_codigo = codigo;
			ECF.ImpressoraFiscal.Logger.LogException(this);
      }
 
      /// <summary>
      /// Construtor do tipo <c>Exception</c>.
      /// </summary>
      /// <param name="origem">Origem da exceção.</param>
      /// <param name="codigo">Codigo da exceção.</param>
      /// <param name="mensagem">Mensagem dentro da Exceção.</param>
      /// <param name="inner">Informações adicionais sobre a exceção.</param>
      internal FiscalException(OrigemException origem, CodigoErro codigo, string mensagem, System.Exception inner) : base(mensagem, inner)
      {
         this.m_origem = origem;
         this.m_codigo = codigo;
			ECF.ImpressoraFiscal.Logger.LogException(this);
      }
		
		/// <summary>
		/// Retorna o Codigo Extendido da exceção.
		/// </summary>
		public short CodigoExtendido
		{
			get
			{
				return this.codigoExtendido;
			}
		}
	}
}
