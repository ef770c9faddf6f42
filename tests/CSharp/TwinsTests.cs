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
                if (i > 0) Assert.StartsWith("caption" + (i + 1), Ui.Shown.Single());
            }
        }

        [Theory]
        [InlineData(MessageBoxButtons.OK, MessageBoxDefaultButton.Button1, DialogResult.OK)]
        [InlineData(MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2, DialogResult.Cancel)]
        [InlineData(MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button1, DialogResult.Yes)]
        [InlineData(MessageBoxButtons.YesNoCancel, MessageBoxDefaultButton.Button2, DialogResult.No)]
        [InlineData(MessageBoxButtons.YesNoCancel, MessageBoxDefaultButton.Button3, DialogResult.Cancel)]
        public void EnterPressesTheDefaultButtonAndShowReturnsIt(MessageBoxButtons buttons, MessageBoxDefaultButton button, DialogResult expected)
        {
            Assert.Equal(expected, Ui.Answer(() => MessageBox.Show("?", "", buttons, MessageBoxIcon.Question, button)));
        }

        [Fact]
        public void TheIconCollectionDecidesWhetherAnIconIsShown()
        {
            System.Drawing.Image icon = null;
            System.Action<Form> look = f => { icon = Ui.Find<PictureBox>(f, "pbIcon").Image; f.Close(); };
            Ui.Answer(() => MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1,
                                            MessageBox.MessageBoxIconCollection.Colection6), look);
            Assert.NotNull(icon);
            Ui.Answer(() => MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1,
                                            (MessageBox.MessageBoxIconCollection)9), look);
            Assert.Null(icon);
        }
    }
}
