/*
 * Gives callers static Show overloads with the parameter lists of
 * System.Windows.Forms.MessageBox.Show, plus one more that also chooses a
 * MessageBoxIconCollection. Each overload only builds a MessageBoxForm and passes it to ShowForm,
 * so the modal display and the disposal of the form happen in one place. The value returned is
 * whatever DialogResult that form's ShowDialog produces.
 */
using System.Windows.Forms;

namespace Twins
{
    /// <summary>
    /// Right-to-left replacement for System.Windows.Forms.MessageBox: each Show builds the
    /// MessageBoxForm constructor with the same arguments and returns the button pressed.
    /// </summary>
    public static class MessageBox
    {
        /// <summary>The numbered image sets of Properties.Resources that an icon is taken from.</summary>
        public enum MessageBoxIconCollection
        {
            Colection1 = 1,
            Colection2 = 2,
            Colection3 = 3,
            Colection4 = 4,
            Colection5 = 5,
            Colection6 = 6
        }

        public static DialogResult Show(string text)
        {
            return ShowForm(new MessageBoxForm(text));
        }

        public static DialogResult Show(string text, string caption)
        {
            return ShowForm(new MessageBoxForm(text, caption));
        }

        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons)
        {
            return ShowForm(new MessageBoxForm(text, caption, buttons));
        }

        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return ShowForm(new MessageBoxForm(text, caption, buttons, icon));
        }

        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon,
                                        MessageBoxDefaultButton defaultButton)
        {
            return ShowForm(new MessageBoxForm(text, caption, buttons, icon, defaultButton));
        }

        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon,
                                        MessageBoxDefaultButton defaultButton, MessageBoxIconCollection iconCollection)
        {
            return ShowForm(new MessageBoxForm(text, caption, buttons, icon, defaultButton, iconCollection));
        }

        /// <summary>
        /// A form shown with ShowDialog is hidden rather than disposed when it closes, so the using
        /// block disposes it as soon as ShowDialog returns. Callers get only the DialogResult and
        /// never the form, so nothing can touch the form after it is disposed.
        /// </summary>
        private static DialogResult ShowForm(MessageBoxForm form)
        {
            using (form)
                return form.ShowDialog();
        }
    }
}
