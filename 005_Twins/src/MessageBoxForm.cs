/*
 * A right-to-left modal message box whose constructors take the same arguments as the WinForms
 * MessageBox (text, caption, buttons, icon, default button) plus an icon collection. Each
 * constructor builds the designer controls and runs label1_TextChanged, which wraps long lines at
 * spaces and sizes panel1 and the form. After that it keeps one of four prebuilt button panels and
 * removes the rest, then centres the kept panel under panel1 and tries to copy the first open
 * form's back color. The kept panel's buttons carry DialogResult values, so ShowDialog returns the
 * clicked one; AbortRetryIgnore and RetryCancel reuse the three- and two-button panels after
 * RelabelButtons changes their texts and results. Every key press on the form or a button is
 * appended to a shared digit buffer that MessageBoxForm_KeyPress checks.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic.Devices;
using Twins.Properties;
using Application = System.Windows.Forms.Application;

namespace Twins
{
    internal class MessageBoxForm : Form
    {
        /// <summary>
        /// Holds the label and the icon; label1_TextChanged resizes it, and its size then sets the
        /// form size and the button panel's position.
        /// </summary>
        private System.Windows.Forms.Panel panel1;
        private Label label1;
        /// <summary>
        /// The four pnlButtonsN panels hold one, two, two and three buttons. Each constructor keeps
        /// one in Controls and removes the rest.
        /// </summary>
        private System.Windows.Forms.Panel pnlButtons2;
        private Button btnCancel2;
        private Button btnOk2;
        private System.Windows.Forms.Panel pnlButtons3;
        private Button btnNo3;
        private Button btnYes3;
        private System.Windows.Forms.Panel pnlButtons1;
        private Button btnOK1;
        private System.Windows.Forms.Panel pnlButtons4;
        private Button btnCancel4;
        private Button btnNo4;
        private Button btnYes4;
        private PictureBox pbIcon;
        /// <summary>
        /// Starts as the empty designer panel and is reassigned to the chosen pnlButtonsN.
        /// label1_TextChanged and the placement code in every constructor act on whatever it points
        /// to at that moment.
        /// </summary>
        private System.Windows.Forms.Panel pnlButtons;

        private IContainer components = null;

        /// <summary>
        /// Holds the decimal character codes of every key pressed on the form or its buttons,
        /// appended one after another and matched as a digit string in MessageBoxForm_KeyPress.
        /// </summary>
        private string pressedKeyCodes = "";

        /// <summary>
        /// With disposing true, the designer container is released when present; base.Dispose then
        /// disposes the form and its child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// label1.TextChanged is wired to label1_TextChanged here, so every later assignment to label1.Text
        /// re-wraps the text and resizes the form. All key presses are routed to MessageBoxForm_KeyPress, and
        /// each button's DialogResult closes a modal ShowDialog with that result.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.pbIcon = new System.Windows.Forms.PictureBox();
            this.label1 = new System.Windows.Forms.Label();
            this.pnlButtons2 = new System.Windows.Forms.Panel();
            this.btnCancel2 = new System.Windows.Forms.Button();
            this.btnOk2 = new System.Windows.Forms.Button();
            this.pnlButtons3 = new System.Windows.Forms.Panel();
            this.btnNo3 = new System.Windows.Forms.Button();
            this.btnYes3 = new System.Windows.Forms.Button();
            this.pnlButtons1 = new System.Windows.Forms.Panel();
            this.btnOK1 = new System.Windows.Forms.Button();
            this.pnlButtons4 = new System.Windows.Forms.Panel();
            this.btnCancel4 = new System.Windows.Forms.Button();
            this.btnNo4 = new System.Windows.Forms.Button();
            this.btnYes4 = new System.Windows.Forms.Button();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbIcon)).BeginInit();
            this.pnlButtons2.SuspendLayout();
            this.pnlButtons3.SuspendLayout();
            this.pnlButtons1.SuspendLayout();
            this.pnlButtons4.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.panel1.BackColor = System.Drawing.SystemColors.Control;
            this.panel1.Controls.Add(this.pbIcon);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Location = new System.Drawing.Point(233, 89);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(426, 122);
            this.panel1.TabIndex = 0;
            // 
            // pbIcon
            // 
            this.pbIcon.Location = new System.Drawing.Point(363, 42);
            this.pbIcon.Name = "pbIcon";
            this.pbIcon.Size = new System.Drawing.Size(55, 55);
            this.pbIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pbIcon.TabIndex = 1;
            this.pbIcon.TabStop = false;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("B Nazanin", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(178)));
            this.label1.Location = new System.Drawing.Point(3, 9);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(0, 26);
            this.label1.TabIndex = 0;
            this.label1.TextChanged += new System.EventHandler(this.label1_TextChanged);
            // 
            // pnlButtons2
            // 
            this.pnlButtons2.Controls.Add(this.btnCancel2);
            this.pnlButtons2.Controls.Add(this.btnOk2);
            this.pnlButtons2.Location = new System.Drawing.Point(158, 245);
            this.pnlButtons2.Name = "pnlButtons2";
            this.pnlButtons2.Size = new System.Drawing.Size(196, 68);
            this.pnlButtons2.TabIndex = 2;
            // 
            // btnCancel2
            // 
            this.btnCancel2.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel2.Font = new System.Drawing.Font("B Nazanin", 13.25F, System.Drawing.FontStyle.Bold);
            this.btnCancel2.Location = new System.Drawing.Point(20, 20);
            this.btnCancel2.Name = "btnCancel2";
            this.btnCancel2.Size = new System.Drawing.Size(75, 38);
            this.btnCancel2.TabIndex = 1;
            this.btnCancel2.Text = "انصراف";
            this.btnCancel2.UseVisualStyleBackColor = true;
            this.btnCancel2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.MessageBoxForm_KeyPress);
            // 
            // btnOk2
            // 
            this.btnOk2.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOk2.Font = new System.Drawing.Font("B Nazanin", 13.25F, System.Drawing.FontStyle.Bold);
            this.btnOk2.Location = new System.Drawing.Point(101, 20);
            this.btnOk2.Name = "btnOk2";
            this.btnOk2.Size = new System.Drawing.Size(75, 38);
            this.btnOk2.TabIndex = 1;
            this.btnOk2.Text = "تائید";
            this.btnOk2.UseVisualStyleBackColor = true;
            this.btnOk2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.MessageBoxForm_KeyPress);
            // 
            // pnlButtons3
            // 
            this.pnlButtons3.Controls.Add(this.btnNo3);
            this.pnlButtons3.Controls.Add(this.btnYes3);
            this.pnlButtons3.Location = new System.Drawing.Point(354, 245);
            this.pnlButtons3.Name = "pnlButtons3";
            this.pnlButtons3.Size = new System.Drawing.Size(205, 68);
            this.pnlButtons3.TabIndex = 3;
            // 
            // btnNo3
            // 
            this.btnNo3.DialogResult = System.Windows.Forms.DialogResult.No;
            this.btnNo3.Font = new System.Drawing.Font("B Nazanin", 13.25F, System.Drawing.FontStyle.Bold);
            this.btnNo3.Location = new System.Drawing.Point(24, 20);
            this.btnNo3.Name = "btnNo3";
            this.btnNo3.Size = new System.Drawing.Size(75, 38);
            this.btnNo3.TabIndex = 1;
            this.btnNo3.Text = "خیر";
            this.btnNo3.UseVisualStyleBackColor = true;
            this.btnNo3.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.MessageBoxForm_KeyPress);
            // 
            // btnYes3
            // 
            this.btnYes3.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.btnYes3.Font = new System.Drawing.Font("B Nazanin", 13.25F, System.Drawing.FontStyle.Bold);
            this.btnYes3.Location = new System.Drawing.Point(105, 20);
            this.btnYes3.Name = "btnYes3";
            this.btnYes3.Size = new System.Drawing.Size(75, 38);
            this.btnYes3.TabIndex = 1;
            this.btnYes3.Text = "بله";
            this.btnYes3.UseVisualStyleBackColor = true;
            this.btnYes3.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.MessageBoxForm_KeyPress);
            // 
            // pnlButtons1
            // 
            this.pnlButtons1.Controls.Add(this.btnOK1);
            this.pnlButtons1.Location = new System.Drawing.Point(39, 245);
            this.pnlButtons1.Name = "pnlButtons1";
            this.pnlButtons1.Size = new System.Drawing.Size(119, 68);
            this.pnlButtons1.TabIndex = 1;
            // 
            // btnOK1
            // 
            this.btnOK1.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK1.Font = new System.Drawing.Font("B Nazanin", 13.25F, System.Drawing.FontStyle.Bold);
            this.btnOK1.Location = new System.Drawing.Point(22, 20);
            this.btnOK1.Name = "btnOK1";
            this.btnOK1.Size = new System.Drawing.Size(75, 38);
            this.btnOK1.TabIndex = 0;
            this.btnOK1.Text = "تائید";
            this.btnOK1.UseVisualStyleBackColor = true;
            this.btnOK1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.MessageBoxForm_KeyPress);
            // 
            // pnlButtons4
            // 
            this.pnlButtons4.Controls.Add(this.btnCancel4);
            this.pnlButtons4.Controls.Add(this.btnNo4);
            this.pnlButtons4.Controls.Add(this.btnYes4);
            this.pnlButtons4.Location = new System.Drawing.Point(559, 245);
            this.pnlButtons4.Name = "pnlButtons4";
            this.pnlButtons4.Size = new System.Drawing.Size(270, 68);
            this.pnlButtons4.TabIndex = 4;
            // 
            // btnCancel4
            // 
            this.btnCancel4.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel4.Font = new System.Drawing.Font("B Nazanin", 13.25F, System.Drawing.FontStyle.Bold);
            this.btnCancel4.Location = new System.Drawing.Point(18, 20);
            this.btnCancel4.Name = "btnCancel4";
            this.btnCancel4.Size = new System.Drawing.Size(75, 38);
            this.btnCancel4.TabIndex = 1;
            this.btnCancel4.Text = "انصراف";
            this.btnCancel4.UseVisualStyleBackColor = true;
            this.btnCancel4.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.MessageBoxForm_KeyPress);
            // 
            // btnNo4
            // 
            this.btnNo4.DialogResult = System.Windows.Forms.DialogResult.No;
            this.btnNo4.Font = new System.Drawing.Font("B Nazanin", 13.25F, System.Drawing.FontStyle.Bold);
            this.btnNo4.Location = new System.Drawing.Point(99, 20);
            this.btnNo4.Name = "btnNo4";
            this.btnNo4.Size = new System.Drawing.Size(75, 38);
            this.btnNo4.TabIndex = 1;
            this.btnNo4.Text = "خیر";
            this.btnNo4.UseVisualStyleBackColor = true;
            this.btnNo4.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.MessageBoxForm_KeyPress);
            // 
            // btnYes4
            // 
            this.btnYes4.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.btnYes4.Font = new System.Drawing.Font("B Nazanin", 13.25F, System.Drawing.FontStyle.Bold);
            this.btnYes4.Location = new System.Drawing.Point(180, 20);
            this.btnYes4.Name = "btnYes4";
            this.btnYes4.Size = new System.Drawing.Size(75, 38);
            this.btnYes4.TabIndex = 1;
            this.btnYes4.Text = "بله";
            this.btnYes4.UseVisualStyleBackColor = true;
            this.btnYes4.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.MessageBoxForm_KeyPress);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Location = new System.Drawing.Point(635, 170);
            this.pnlButtons.Name = "pnlButtons";
            this.pnlButtons.Size = new System.Drawing.Size(200, 40);
            this.pnlButtons.TabIndex = 3;
            // 
            // MessageBoxForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(880, 364);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.pnlButtons1);
            this.Controls.Add(this.pnlButtons2);
            this.Controls.Add(this.pnlButtons3);
            this.Controls.Add(this.pnlButtons4);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MessageBox";
            this.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.RightToLeftLayout = true;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.TopMost = true;
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.MessageBoxForm_KeyPress);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbIcon)).EndInit();
            this.pnlButtons2.ResumeLayout(false);
            this.pnlButtons3.ResumeLayout(false);
            this.pnlButtons1.ResumeLayout(false);
            this.pnlButtons4.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// With no text given, nothing raises TextChanged, so the explicit label1_TextChanged call is what
        /// sizes the empty box.
        /// </summary>
        public MessageBoxForm()
        {
            InitializeComponent();
            label1_TextChanged(null, null);

            // The no-argument, text and text-plus-caption overloads always show the single OK
            // panel and drop the other three from Controls.
            pnlButtons = pnlButtons1;
            Controls.Remove(pnlButtons2);
            Controls.Remove(pnlButtons3);
            Controls.Remove(pnlButtons4);
            // Centres the button panel under panel1 with integer division. Example: panel1 450
            // wide and pnlButtons1 119 wide give X = 331/2 = 165.
            int X = (panel1.Width - pnlButtons.Width)/2;
            // The panel starts 20 pixels above panel1's bottom edge. Its buttons sit at y 20
            // inside it, so they begin level with panel1's bottom edge.
            int Y = panel1.Height - 20;
            pnlButtons.Location = new Point(X, Y);
            Controls.Add(pnlButtons);

            // If OpenForms holds no form, the index 0 lookup throws and the empty catch keeps the
            // default colors.
            try
            {
                BackColor = Application.OpenForms[0].BackColor;
                // Only the direct children are repainted: panel1 and the button panel still in
                // Controls. Their inner controls are not touched by this loop.
                for (int i = 0; i < Controls.Count; i++)
                    if (Controls[i] is System.Windows.Forms.Panel) Controls[i].BackColor = BackColor;
            }
            catch
            {
            }
        }

        public MessageBoxForm(string text)
        {
            InitializeComponent();
            // This assignment already runs label1_TextChanged through TextChanged. The explicit call below
            // runs it a second time on the already wrapped text.
            label1.Text = text;
            label1_TextChanged(null, null);

            // Same layout tail as the no-argument overload, now using the panel1 size produced by
            // the wrapped text.
            pnlButtons = pnlButtons1;
            Controls.Remove(pnlButtons2);
            Controls.Remove(pnlButtons3);
            Controls.Remove(pnlButtons4);
            int X = (panel1.Width - pnlButtons.Width)/2;
            int Y = panel1.Height - 20;
            pnlButtons.Location = new Point(X, Y);
            Controls.Add(pnlButtons);

            try
            {
                BackColor = Application.OpenForms[0].BackColor;
                for (int i = 0; i < Controls.Count; i++)
                    if (Controls[i] is System.Windows.Forms.Panel) Controls[i].BackColor = BackColor;
            }
            catch
            {
            }
        }

        public MessageBoxForm(string text, string caption)
        {
            InitializeComponent();
            label1.Text = text;
            // Sets the title bar. It does not touch label1, so it raises no TextChanged.
            Text = caption;
            // The text assignment above has already wrapped and sized once through the event. This
            // call repeats the work on the wrapped text before the buttons are placed.
            label1_TextChanged(null, null);

            pnlButtons = pnlButtons1;
            Controls.Remove(pnlButtons2);
            Controls.Remove(pnlButtons3);
            Controls.Remove(pnlButtons4);
            int X = (panel1.Width - pnlButtons.Width)/2;
            int Y = panel1.Height - 20;
            pnlButtons.Location = new Point(X, Y);
            Controls.Add(pnlButtons);

            try
            {
                BackColor = Application.OpenForms[0].BackColor;
                for (int i = 0; i < Controls.Count; i++)
                    if (Controls[i] is System.Windows.Forms.Panel) Controls[i].BackColor = BackColor;
            }
            catch
            {
            }
        }

        public MessageBoxForm(string text, string caption, MessageBoxButtons buttons)
        {
            InitializeComponent();
            label1.Text = text;
            Text = caption;
            label1_TextChanged(null, null);

            // AbortRetryIgnore and RetryCancel take the button set with as many buttons.
            switch (buttons)
            {
                // Each case keeps one panel and removes the other three. A value outside these six
                // cases removes nothing, and pnlButtons stays the empty designer panel that the
                // code below moves and adds.
                case MessageBoxButtons.OK:
                    pnlButtons = pnlButtons1;
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons3);
                    Controls.Remove(pnlButtons4);
                    break;
                case MessageBoxButtons.OKCancel:
                    pnlButtons = pnlButtons2;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons3);
                    Controls.Remove(pnlButtons4);
                    break;
                case MessageBoxButtons.YesNo:
                    pnlButtons = pnlButtons3;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons4);
                    break;
                case MessageBoxButtons.YesNoCancel:
                    pnlButtons = pnlButtons4;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons3);
                    break;
                // RelabelButtons first rewrites the YesNoCancel buttons, then control jumps to
                // that case to keep pnlButtons4.
                case MessageBoxButtons.AbortRetryIgnore:
                    RelabelButtons(buttons);
                    goto case MessageBoxButtons.YesNoCancel;
                // RelabelButtons turns the OK button of the OK/Cancel set into Retry, then the
                // OKCancel case keeps pnlButtons2.
                case MessageBoxButtons.RetryCancel:
                    RelabelButtons(buttons);
                    goto case MessageBoxButtons.OKCancel;
            }

            // Runs after the switch because the button panel's width depends on which set was
            // chosen.
            int X = (panel1.Width - pnlButtons.Width)/2;
            int Y = panel1.Height - 20;
            pnlButtons.Location = new Point(X, Y);
            Controls.Add(pnlButtons);

            try
            {
                BackColor = Application.OpenForms[0].BackColor;
                for (int i = 0; i < Controls.Count; i++)
                    if (Controls[i] is System.Windows.Forms.Panel) Controls[i].BackColor = BackColor;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Same as the three-argument overload, plus an icon taken from the fourth resource set.
        /// </summary>
        public MessageBoxForm(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon Icons)
        {
            InitializeComponent();
            label1.Text = text;
            Text = caption;
            label1_TextChanged(null, null);

            switch (buttons)
            {
                case MessageBoxButtons.OK:
                    pnlButtons = pnlButtons1;
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons3);
                    Controls.Remove(pnlButtons4);
                    break;
                case MessageBoxButtons.OKCancel:
                    pnlButtons = pnlButtons2;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons3);
                    Controls.Remove(pnlButtons4);
                    break;
                case MessageBoxButtons.YesNo:
                    pnlButtons = pnlButtons3;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons4);
                    break;
                case MessageBoxButtons.YesNoCancel:
                    pnlButtons = pnlButtons4;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons3);
                    break;
                case MessageBoxButtons.AbortRetryIgnore:
                    RelabelButtons(buttons);
                    goto case MessageBoxButtons.YesNoCancel;
                case MessageBoxButtons.RetryCancel:
                    RelabelButtons(buttons);
                    goto case MessageBoxButtons.OKCancel;
            }

            // Error and Stop share Hand's enum value, Information shares Asterisk and Warning
            // shares Exclamation, so those names also match. Any other value leaves pbIcon without
            // an image.
            switch (Icons)
            {
                case MessageBoxIcon.Hand:
                    pbIcon.Image = Resources.ErrorHandStop4;
                    break;
                case MessageBoxIcon.Asterisk:
                    pbIcon.Image = Resources.AsteriskInformation4;
                    break;
                case MessageBoxIcon.Exclamation:
                    pbIcon.Image = Resources.WarningExclamation4;
                    break;
                case MessageBoxIcon.None:
                    pbIcon.Image = null;
                    break;
                case MessageBoxIcon.Question:
                    pbIcon.Image = Resources.Question4;
                    break;
            }

            int X = (panel1.Width - pnlButtons.Width)/2;
            int Y = panel1.Height - 20;
            pnlButtons.Location = new Point(X, Y);
            Controls.Add(pnlButtons);

            try
            {
                BackColor = Application.OpenForms[0].BackColor;
                for (int i = 0; i < Controls.Count; i++)
                    if (Controls[i] is System.Windows.Forms.Panel) Controls[i].BackColor = BackColor;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Only from this overload on is a default button applied.
        /// </summary>
        public MessageBoxForm(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon Icons,
                              MessageBoxDefaultButton DefaultButton)
        {
            InitializeComponent();
            label1.Text = text;
            Text = caption;
            label1_TextChanged(null, null);

            switch (buttons)
            {
                case MessageBoxButtons.OK:
                    pnlButtons = pnlButtons1;
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons3);
                    Controls.Remove(pnlButtons4);
                    // Button1 is the only case here; btnOK1 already has TabIndex 0, so only
                    // AcceptButton changes. Enter then clicks that button.
                    switch (DefaultButton)
                    {
                        case MessageBoxDefaultButton.Button1:
                            AcceptButton = btnOK1;
                            btnOK1.TabIndex = 0;
                            break;
                    }

                    break;
                case MessageBoxButtons.OKCancel:
                    pnlButtons = pnlButtons2;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons3);
                    Controls.Remove(pnlButtons4);
                    // Whichever button is chosen becomes AcceptButton and gets TabIndex 0, so it
                    // comes before its sibling (TabIndex 1) in the panel's tab order. A value with
                    // no case here, such as Button3, sets no AcceptButton.
                    switch (DefaultButton)
                    {
                        case MessageBoxDefaultButton.Button1:
                            AcceptButton = btnOk2;
                            btnOk2.TabIndex = 0;
                            break;
                        case MessageBoxDefaultButton.Button2:
                            AcceptButton = btnCancel2;
                            btnCancel2.TabIndex = 0;
                            break;
                    }

                    break;
                case MessageBoxButtons.YesNo:
                    pnlButtons = pnlButtons3;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons4);
                    switch (DefaultButton)
                    {
                        case MessageBoxDefaultButton.Button1:
                            AcceptButton = btnYes3;
                            btnYes3.TabIndex = 0;
                            break;
                        case MessageBoxDefaultButton.Button2:
                            AcceptButton = btnNo3;
                            btnNo3.TabIndex = 0;
                            break;
                    }

                    break;
                case MessageBoxButtons.YesNoCancel:
                    pnlButtons = pnlButtons4;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons3);
                    // Only this set has a third button, so Button3 is honoured here alone.
                    switch (DefaultButton)
                    {
                        case MessageBoxDefaultButton.Button1:
                            AcceptButton = btnYes4;
                            btnYes4.TabIndex = 0;
                            break;
                        case MessageBoxDefaultButton.Button2:
                            AcceptButton = btnNo4;
                            btnNo4.TabIndex = 0;
                            break;
                        case MessageBoxDefaultButton.Button3:
                            AcceptButton = btnCancel4;
                            btnCancel4.TabIndex = 0;
                            break;
                    }

                    break;
                // The jump lands in the YesNoCancel case above, so Button1 to Button3 pick the
                // relabelled Abort, Retry and Ignore buttons. For RetryCancel, Button1 picks Retry
                // and Button2 picks Cancel.
                case MessageBoxButtons.AbortRetryIgnore:
                    RelabelButtons(buttons);
                    goto case MessageBoxButtons.YesNoCancel;
                case MessageBoxButtons.RetryCancel:
                    RelabelButtons(buttons);
                    goto case MessageBoxButtons.OKCancel;
            }

            switch (Icons)
            {
                case MessageBoxIcon.Hand:
                    pbIcon.Image = Resources.ErrorHandStop4;
                    break;
                case MessageBoxIcon.Asterisk:
                    pbIcon.Image = Resources.AsteriskInformation4;
                    break;
                case MessageBoxIcon.Exclamation:
                    pbIcon.Image = Resources.WarningExclamation4;
                    break;
                case MessageBoxIcon.None:
                    pbIcon.Image = null;
                    break;
                case MessageBoxIcon.Question:
                    pbIcon.Image = Resources.Question4;
                    break;
            }

            int X = (panel1.Width - pnlButtons.Width)/2;
            int Y = panel1.Height - 20;
            pnlButtons.Location = new Point(X, Y);
            Controls.Add(pnlButtons);

            try
            {
                BackColor = Application.OpenForms[0].BackColor;
                for (int i = 0; i < Controls.Count; i++)
                    if (Controls[i] is System.Windows.Forms.Panel) Controls[i].BackColor = BackColor;
            }
            catch
            {
            }
        }


        /// <summary>
        /// Same as the five-argument overload, but the icon set is chosen by IconCollection instead
        /// of being fixed.
        /// </summary>
        public MessageBoxForm(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon Icons,
                              MessageBoxDefaultButton DefaultButton, MessageBox.MessageBoxIconCollection IconCollection)
        {
            InitializeComponent();
            label1.Text = text;
            Text = caption;
            label1_TextChanged(null, null);

            switch (buttons)
            {
                case MessageBoxButtons.OK:
                    pnlButtons = pnlButtons1;
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons3);
                    Controls.Remove(pnlButtons4);
                    switch (DefaultButton)
                    {
                        case MessageBoxDefaultButton.Button1:
                            AcceptButton = btnOK1;
                            btnOK1.TabIndex = 0;
                            break;
                    }

                    break;
                case MessageBoxButtons.OKCancel:
                    pnlButtons = pnlButtons2;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons3);
                    Controls.Remove(pnlButtons4);
                    switch (DefaultButton)
                    {
                        case MessageBoxDefaultButton.Button1:
                            AcceptButton = btnOk2;
                            btnOk2.TabIndex = 0;
                            break;
                        case MessageBoxDefaultButton.Button2:
                            AcceptButton = btnCancel2;
                            btnCancel2.TabIndex = 0;
                            break;
                    }

                    break;
                case MessageBoxButtons.YesNo:
                    pnlButtons = pnlButtons3;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons4);
                    switch (DefaultButton)
                    {
                        case MessageBoxDefaultButton.Button1:
                            AcceptButton = btnYes3;
                            btnYes3.TabIndex = 0;
                            break;
                        case MessageBoxDefaultButton.Button2:
                            AcceptButton = btnNo3;
                            btnNo3.TabIndex = 0;
                            break;
                    }

                    break;
                case MessageBoxButtons.YesNoCancel:
                    pnlButtons = pnlButtons4;
                    Controls.Remove(pnlButtons1);
                    Controls.Remove(pnlButtons2);
                    Controls.Remove(pnlButtons3);
                    switch (DefaultButton)
                    {
                        case MessageBoxDefaultButton.Button1:
                            AcceptButton = btnYes4;
                            btnYes4.TabIndex = 0;
                            break;
                        case MessageBoxDefaultButton.Button2:
                            AcceptButton = btnNo4;
                            btnNo4.TabIndex = 0;
                            break;
                        case MessageBoxDefaultButton.Button3:
                            AcceptButton = btnCancel4;
                            btnCancel4.TabIndex = 0;
                            break;
                    }

                    break;
                case MessageBoxButtons.AbortRetryIgnore:
                    RelabelButtons(buttons);
                    goto case MessageBoxButtons.YesNoCancel;
                case MessageBoxButtons.RetryCancel:
                    RelabelButtons(buttons);
                    goto case MessageBoxButtons.OKCancel;
            }
            // Colection1 to Colection6 choose the resource images with the matching digit, and
            // Colection4 gives the same images as the five-argument overload. A value outside
            // these six cases leaves pbIcon without an image.
            switch (IconCollection)
            {
                case MessageBox.MessageBoxIconCollection.Colection1:
                    switch (Icons)
                    {
                        case MessageBoxIcon.Hand:
                            pbIcon.Image = Resources.ErrorHandStop1;
                            break;
                        case MessageBoxIcon.Asterisk:
                            pbIcon.Image = Resources.AsteriskInformation1;
                            break;
                        case MessageBoxIcon.Exclamation:
                            pbIcon.Image = Resources.WarningExclamation1;
                            break;
                        case MessageBoxIcon.None:
                            pbIcon.Image = null;
                            break;
                        case MessageBoxIcon.Question:
                            pbIcon.Image = Resources.Question1;
                            break;
                    }
                    break;
                case MessageBox.MessageBoxIconCollection.Colection2:
                    switch (Icons)
                    {
                        case MessageBoxIcon.Hand:
                            pbIcon.Image = Resources.ErrorHandStop2;
                            break;
                        case MessageBoxIcon.Asterisk:
                            pbIcon.Image = Resources.AsteriskInformation2;
                            break;
                        case MessageBoxIcon.Exclamation:
                            pbIcon.Image = Resources.WarningExclamation2;
                            break;
                        case MessageBoxIcon.None:
                            pbIcon.Image = null;
                            break;
                        case MessageBoxIcon.Question:
                            pbIcon.Image = Resources.Question2;
                            break;
                    }
                    break;
                case MessageBox.MessageBoxIconCollection.Colection3:
                    switch (Icons)
                    {
                        case MessageBoxIcon.Hand:
                            pbIcon.Image = Resources.ErrorHandStop3;
                            break;
                        case MessageBoxIcon.Asterisk:
                            pbIcon.Image = Resources.AsteriskInformation3;
                            break;
                        case MessageBoxIcon.Exclamation:
                            pbIcon.Image = Resources.WarningExclamation3;
                            break;
                        case MessageBoxIcon.None:
                            pbIcon.Image = null;
                            break;
                        case MessageBoxIcon.Question:
                            pbIcon.Image = Resources.Question3;
                            break;
                    }
                    break;
                case MessageBox.MessageBoxIconCollection.Colection4:
                    switch (Icons)
                    {
                        case MessageBoxIcon.Hand:
                            pbIcon.Image = Resources.ErrorHandStop4;
                            break;
                        case MessageBoxIcon.Asterisk:
                            pbIcon.Image = Resources.AsteriskInformation4;
                            break;
                        case MessageBoxIcon.Exclamation:
                            pbIcon.Image = Resources.WarningExclamation4;
                            break;
                        case MessageBoxIcon.None:
                            pbIcon.Image = null;
                            break;
                        case MessageBoxIcon.Question:
                            pbIcon.Image = Resources.Question4;
                            break;
                    }
                    break;
                case MessageBox.MessageBoxIconCollection.Colection5:
                    switch (Icons)
                    {
                        case MessageBoxIcon.Hand:
                            pbIcon.Image = Resources.ErrorHandStop5;
                            break;
                        case MessageBoxIcon.Asterisk:
                            pbIcon.Image = Resources.AsteriskInformation5;
                            break;
                        case MessageBoxIcon.Exclamation:
                            pbIcon.Image = Resources.WarningExclamation5;
                            break;
                        case MessageBoxIcon.None:
                            pbIcon.Image = null;
                            break;
                        case MessageBoxIcon.Question:
                            pbIcon.Image = Resources.Question5;
                            break;
                    }
                    break;
                case MessageBox.MessageBoxIconCollection.Colection6:
                    switch (Icons)
                    {
                        case MessageBoxIcon.Hand:
                            pbIcon.Image = Resources.ErrorHandStop6;
                            break;
                        case MessageBoxIcon.Asterisk:
                            pbIcon.Image = Resources.AsteriskInformation6;
                            break;
                        case MessageBoxIcon.Exclamation:
                            pbIcon.Image = Resources.WarningExclamation6;
                            break;
                        case MessageBoxIcon.None:
                            pbIcon.Image = null;
                            break;
                        case MessageBoxIcon.Question:
                            pbIcon.Image = Resources.Question6;
                            break;
                    }
                    break;
            }


            int X = (panel1.Width - pnlButtons.Width)/2;
            int Y = panel1.Height - 20;
            pnlButtons.Location = new Point(X, Y);
            Controls.Add(pnlButtons);

            try
            {
                BackColor = Application.OpenForms[0].BackColor;
                for (int i = 0; i < Controls.Count; i++)
                    if (Controls[i] is System.Windows.Forms.Panel) Controls[i].BackColor = BackColor;
            }
            catch
            {
            }
        }

        /// <summary>
        /// AbortRetryIgnore and RetryCancel have no button set of their own, so the set with as many
        /// buttons takes their texts and results: Yes/No/Cancel becomes Abort/Retry/Ignore and
        /// OK/Cancel becomes Retry/Cancel.
        /// </summary>
        private void RelabelButtons(MessageBoxButtons buttons)
        {
            // Any value other than AbortRetryIgnore takes the else branch. The constructors only
            // call this method with AbortRetryIgnore or RetryCancel.
            if (buttons == MessageBoxButtons.AbortRetryIgnore)
            {
                btnYes4.Text = "لغو";
                // The DialogResult is changed together with the text, so ShowDialog returns Abort,
                // Retry or Ignore instead of Yes, No or Cancel.
                btnYes4.DialogResult = DialogResult.Abort;
                btnNo4.Text = "تکرار";
                btnNo4.DialogResult = DialogResult.Retry;
                btnCancel4.Text = "نادیده";
                btnCancel4.DialogResult = DialogResult.Ignore;
            }
            else
            {
                // btnCancel2 keeps its Cancel text and DialogResult.Cancel, which already fits
                // RetryCancel's second button.
                btnOk2.Text = "تکرار";
                btnOk2.DialogResult = DialogResult.Retry;
            }
        }

        /// <summary>
        /// Wraps label1's text and then lays out the label, panel1, the form and the icon. It runs
        /// from TextChanged and from explicit calls in the constructors, and it must run before the
        /// constructors read panel1's size to place the buttons.
        /// </summary>
        private void label1_TextChanged(object sender, EventArgs e)
        {
            // The handler assigns label1.Text several times below. Unhooking it first stops those
            // assignments from calling it again, and it is hooked back only after the last
            // assignment.
            label1.TextChanged -= label1_TextChanged;
            // Computer.Screen is the primary display, so the row length follows that screen's
            // working area whichever monitor the form opens on.
            Computer MyComputer = new Computer();
            // Two thirds of the working-area width divided by 8. Example: width 1920 gives 1920/3
            // = 640, then (1920 - 640)/8 = 160 characters per row.
            int TextLengthForEachRow = (MyComputer.Screen.WorkingArea.Width - MyComputer.Screen.WorkingArea.Width/3)/8;
            string[] strs = label1.Text.Split('\n');
            for (int i = 0; i < strs.Length; i++)
            {
                // Starts at the row length and moves one character at a time until it reaches a
                // space. A line with no space after that index is left unbroken, however long it
                // is.
                for (int j = TextLengthForEachRow; j < strs[i].Length;)
                {
                    if (strs[i][j] == ' ')
                    {
                        // The break is inserted before the space, so the space stays at the start
                        // of the next row. The next search starts one row length past the break;
                        // with 160, the next space checked is at least 160 characters further on.
                        strs[i] = strs[i].Insert(j, "\n");
                        j += TextLengthForEachRow;
                    }
                    else
                        j++;
                }
            }
            // Rebuilds the text by joining the lines with "\n". Each line gets a trailing "\n", so
            // the result is never empty, and the last-character check on the next line cannot
            // index out of range.
            label1.Text = "";

            for (int i = 0; i < strs.Length; i++)
                label1.Text += strs[i] + "\n";
            // Removes only the one "\n" added after the last line. Example: "" becomes "\n" and
            // then ""; "a\n" splits into "a" and "", is rebuilt as "a\n\n" and returns to "a\n",
            // so line breaks the caller supplied are kept.
            if (label1.Text[label1.Text.Length - 1] == '\n') label1.Text = label1.Text.Remove(label1.Text.Length - 1);
            label1.TextChanged += label1_TextChanged;
            // label1 has AutoSize set, so its size already fits the new text. The panel adds 150
            // pixels of width for margins and the icon, and 70 of height.
            panel1.Size = new Size(label1.Width + 150, label1.Height + 70);
            label1.Location = new Point(50, 35);
            Width = panel1.Width;
            // Height is the outer height, so the 80 extra pixels must hold the title bar, the
            // borders and the button row placed at panel1.Height - 20.
            Height = panel1.Height + 80;
            panel1.Location = new Point(0, 0);
            // Places the icon 93 pixels in from panel1's far edge and centres it vertically.
            // Example: panel 450×122 with the 55-pixel icon gives (357, 61 - 27 = 34).
            pbIcon.Location = new Point(panel1.Width - 93, (panel1.Height)/2 - pbIcon.Height/2);
            // In the constructors this runs before pnlButtons is reassigned, so here it acts on
            // the panel pnlButtons points to at that moment.
            pnlButtons.BringToFront();
            btnYes3.BringToFront();
            btnYes4.BringToFront();
            btnOk2.BringToFront();
            btnOK1.BringToFront();
            btnNo4.BringToFront();
            btnNo3.BringToFront();
            btnCancel4.BringToFront();
            btnCancel2.BringToFront();
        }

        /// <summary>
        /// Handles KeyPress for the form and every button.
        /// </summary>
        private void MessageBoxForm_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Convert.ToInt32 gives the character's decimal code, which is appended with no
            // separator. Example: 'a' then 'b' adds "97" and "98", giving "9798". Different key
            // sequences can therefore give the same digits.
            pressedKeyCodes += Convert.ToInt32(e.KeyChar);
            // IndexOf finds the fixed digit sequence anywhere in the buffer, so earlier key
            // presses before it do not stop a match.
            if (pressedKeyCodes.IndexOf("11597109114105118101114115") > -1)
            {
                // Builds the message text from repeated fixed characters around a fixed name,
                // ending in three spaces (code 32).
                string bs = Convert.ToChar(4412).ToString() + Convert.ToChar(4412).ToString() +
                            Convert.ToChar(4412).ToString() + Convert.ToChar(4412).ToString() +
                            Convert.ToChar(4412).ToString() + Convert.ToChar(4412).ToString() +
                            Convert.ToChar(4412).ToString() + Convert.ToChar(4412).ToString() +
                            Convert.ToChar(4412).ToString() + "Sam Rivers" +
                            Convert.ToChar(4414).ToString() + Convert.ToChar(4414).ToString() +
                            Convert.ToChar(4414).ToString() + Convert.ToChar(4414).ToString() +
                            Convert.ToChar(4414).ToString() + Convert.ToChar(4414).ToString() +
                            Convert.ToChar(4414).ToString() + Convert.ToChar(4414).ToString() +
                            Convert.ToChar(32).ToString() + Convert.ToChar(32).ToString() +
                            Convert.ToChar(32).ToString();
                // MessageBox here resolves inside the Twins namespace, which also defines
                // MessageBox.MessageBoxIconCollection. The box is shown with an OK button and the
                // Asterisk icon.
                MessageBox.Show(bs, "Sam Rivers", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                // Clearing the buffer means the sequence must be typed again in full before the
                // box shows a second time.
                pressedKeyCodes = "";
            }
        }
    }
}
