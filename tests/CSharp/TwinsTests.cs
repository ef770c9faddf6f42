/*
 * Drives Twins.MessageBox, which the alias below puts in place of the WinForms MessageBox. The
 * tests check that each Show overload puts its text and caption on the box, that the default
 * button decides the answer, that only the requested buttons appear, and that the icon collection
 * argument controls whether an icon is drawn.
 */
using System.Linq;
using System.Windows.Forms;
using Xunit;
using Twins;
using MessageBox = Twins.MessageBox;

namespace Tests
{
    public class TwinsTests
    {
        [Fact]
        public void EachShowOpensTheBoxWithItsTextAndCaption()
        {
            // Each call adds one argument to the call before it, so text1 goes to the text-only
            // overload and text6 to the overload that also takes an icon collection.
            var shows = new System.Func<DialogResult>[]
            {
                () => MessageBox.Show("text1"),
                () => MessageBox.Show("text2", "caption2"),
                () => MessageBox.Show("text3", "caption3", MessageBoxButtons.YesNo),
                () => MessageBox.Show("text4", "caption4", MessageBoxButtons.OK, MessageBoxIcon.Question),
                () => MessageBox.Show("text5", "caption5", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1),
                () => MessageBox.Show("text6", "caption6", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1,
                                      MessageBox.MessageBoxIconCollection.Colection2)
            };
            for (int i = 0; i < shows.Length; i++)
            {
                Ui.Answer(shows[i]);
                Assert.Contains("text" + (i + 1), Ui.Shown.Single());
                // The first overload takes no caption, so captions are checked from the second
                // call on. At i = 1 the entry must start with "caption2".
                if (i > 0) Assert.StartsWith("caption" + (i + 1), Ui.Shown.Single());
            }
        }

        [Theory]
        [InlineData(MessageBoxButtons.OK, MessageBoxDefaultButton.Button1, DialogResult.OK)]
        [InlineData(MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2, DialogResult.Cancel)]
        [InlineData(MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button1, DialogResult.Yes)]
        [InlineData(MessageBoxButtons.YesNoCancel, MessageBoxDefaultButton.Button2, DialogResult.No)]
        [InlineData(MessageBoxButtons.YesNoCancel, MessageBoxDefaultButton.Button3, DialogResult.Cancel)]
        [InlineData(MessageBoxButtons.AbortRetryIgnore, MessageBoxDefaultButton.Button2, DialogResult.Retry)]
        public void EnterPressesTheDefaultButtonAndShowReturnsIt(MessageBoxButtons buttons, MessageBoxDefaultButton button, DialogResult expected)
        {
            // Each row pairs a button set and a default button with the expected result. For
            // example, YesNoCancel with Button2 gives No, the second of Yes, No and Cancel.
            Assert.Equal(expected, Ui.Answer(() => MessageBox.Show("?", "", buttons, MessageBoxIcon.Question, button)));
        }

        [Theory]
        [InlineData(MessageBoxButtons.AbortRetryIgnore, 3)]
        [InlineData(MessageBoxButtons.RetryCancel, 2)]
        public void TheBoxHoldsOnlyTheAskedButtonsAndShowReturnsThePressedOne(MessageBoxButtons buttons, int count)
        {
            Button[] shown = null;
            var result = Ui.Answer(() => MessageBox.Show("1\n2\n3\n4\n5\n6\n7", "", buttons), f =>
            {
                // Only buttons inside Panel controls directly on the form are collected, so the
                // count covers just those.
                shown = f.Controls.OfType<Panel>().SelectMany(p => p.Controls.OfType<Button>()).ToArray();
                var retry = shown.FirstOrDefault(b => b.DialogResult == DialogResult.Retry);
                // If no Retry button exists, the form is closed so the box does not stay open.
                // Both rows include Retry, so the click path is the one taken.
                if (retry == null) f.Close(); else retry.PerformClick();
            });
            Assert.Equal(count, shown.Length);
            Assert.Equal(DialogResult.Retry, result);
        }

        [Fact]
        public void TheIconCollectionDecidesWhetherAnIconIsShown()
        {
            System.Drawing.Image icon = null;
            System.Action<Form> look = f => { icon = Ui.Find<PictureBox>(f, "pbIcon").Image; f.Close(); };
            Ui.Answer(() => MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1,
                                            MessageBox.MessageBoxIconCollection.Colection6), look);
            // Colection6 with Warning puts an image in pbIcon, while the value 9 leaves it empty.
            // Because look reassigns icon on each call, the second assertion sees only the second
            // box.
            Assert.NotNull(icon);
            Ui.Answer(() => MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1,
                                            (MessageBox.MessageBoxIconCollection)9), look);
            Assert.Null(icon);
        }
    }
}
