using System.Windows.Forms;

namespace CadastroCalreLia
{
    /// <summary>
    /// Flat button drawn without a border, as used on the program's screens.
    /// </summary>
    public class BorderlessButton : Button
    {
        public BorderlessButton()
        {
            FlatAppearance.BorderSize = 0;
        }
    }
}
