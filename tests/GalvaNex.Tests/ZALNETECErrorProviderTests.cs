/*
 * Puts a ZALNETECErrorProvider on a form beside a text box, a rich text box and a two-item list
 * box. The tests check that its ValidateReq methods set or clear an error per control, with or
 * without a message. HasErrors reports whether any control is still in error: setting one control
 * twice and clearing it once leaves none, and ClearAll removes every error.
 */
using System.Windows.Forms;
using GalvaNex;
using Xunit;

namespace GalvaNex.Tests
{
    public class ZALNETECErrorProviderTests
    {
        readonly Form form = new Form();
        readonly ZALNETECErrorProvider provider = new ZALNETECErrorProvider();
        readonly TextBox text = new TextBox();
        readonly RichTextBox rich = new RichTextBox();
        readonly ListBox list = new ListBox();

        public ZALNETECErrorProviderTests()
        {
            // The provider is added to the same form as the controls it checks.
            form.Controls.AddRange(new Control[] { provider, text, rich, list });
            list.Items.AddRange(new object[] { "one", "two" });
        }

        [Fact]
        public void RequiredValidatorsMarkBlankFieldsAndClearFilledOnes()
        {
            provider.ValidateReqTextControl(text);
            provider.ValidateReqRTFControl(rich, "Notes are required.");
            Assert.True(provider.HasErrors());

            text.Text = "x";
            provider.ValidateReqTextControl(text, "Name is required.");
            // The text box passes now, but the rich text box is still in error from the first
            // step.
            Assert.True(provider.HasErrors());
            // A single space is enough for the rich text check to pass.
            rich.Text = " ";
            provider.ValidateReqRTFControl(rich);
            Assert.False(provider.HasErrors());
        }

        [Fact]
        public void NumericValidatorAcceptsOnlyNumbers()
        {
            text.Text = "12abc";
            provider.ValidateReqNumericControl(text);
            Assert.True(provider.HasErrors());

            // Signed decimals are accepted; the empty box below fails, so the numeric check also
            // requires a value.
            text.Text = "-12.5";
            provider.ValidateReqNumericControl(text, "Amount must be a number.");
            Assert.False(provider.HasErrors());

            text.Text = "";
            provider.ValidateReqNumericControl(text, "Amount must be a number.");
            Assert.True(provider.HasErrors());
        }

        [Fact]
        public void ListValidatorNeedsASelection()
        {
            // Nothing is selected yet, so the list is in error.
            provider.ValidateReqListControl(list);
            Assert.True(provider.HasErrors());

            list.SelectedIndex = 1;
            provider.ValidateReqListControl(list, "Pick one.");
            Assert.False(provider.HasErrors());
        }

        [Fact]
        public void EachControlCountsOnceAndClearAllForgetsThem()
        {
            provider.SetError(text, "a");
            provider.SetError(text, "b");
            provider.ClearError(text);
            Assert.False(provider.HasErrors());

            provider.SetError(text, "a");
            provider.SetError(list, "b");
            // The text box is still in error, so HasErrors stays true whatever the null message
            // does for the list.
            provider.SetError(list, null);
            Assert.True(provider.HasErrors());
            provider.ClearAll();
            Assert.False(provider.HasErrors());
        }
    }
}
