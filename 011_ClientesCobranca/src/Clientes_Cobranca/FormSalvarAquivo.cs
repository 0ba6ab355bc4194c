using System.Windows.Forms;

namespace Clientes_Cobranca
{
    /// <summary>
    /// The save-file screen that FormGerar creates with itself; no step of the part opens it, so it
    /// holds nothing (the remittance is written by clsCobranca.GerarRemessa).
    /// </summary>
    public class FormSalvarAquivo : Form
    {
    }
}
