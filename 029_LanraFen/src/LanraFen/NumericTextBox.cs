using System.Windows.Forms;

namespace LanraFen
{
    /// <summary>A text box that takes digits only (control keys such as Backspace still work).</summary>
    public class NumericTextBox : TextBox
    {
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (!char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar))
                e.Handled = true;
            base.OnKeyPress(e);
        }
    }
}
