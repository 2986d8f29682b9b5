/*
 * Creates a SolicitacaoConfirmacao for a transaction with the fixed code "NCN".
 */
namespace Pririro.Fiscal.TEF {
    public class SolicitacaoNaoConfirmacao : SolicitacaoConfirmacao {
        internal SolicitacaoNaoConfirmacao(Transacao transacao) : base(transacao, "NCN") {
        }
    }
}
