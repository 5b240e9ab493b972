using System;
using System.Drawing;
using System.Windows.Forms;

namespace EvreMex
{
    /// <summary>
    /// Layout shared by the wizard steps that are built in code, and the hand-over from one step to
    /// the next (hide this one, show the next, close this one when the next one closes).
    /// </summary>
    static class WizardControls
    {
        public static void Setup(Form form, string title)
        {
            form.Text = "OneGradePlus Installer - " + title;
            form.Font = new Font("Microsoft Sans Serif", 10F);
            form.ClientSize = new Size(820, 460);
            form.FormBorderStyle = FormBorderStyle.FixedDialog;
            form.MaximizeBox = false;
            form.StartPosition = FormStartPosition.CenterScreen;
        }

        public static Label AddLabel(Form form, string text, int x, int y)
        {
            Label label = new Label { Text = text, Location = new Point(x, y), AutoSize = true };
            form.Controls.Add(label);
            return label;
        }

        public static TextBox AddTextBox(Form form, string caption, int y, string text)
        {
            AddLabel(form, caption, 60, y + 3);
            TextBox textBox = new TextBox { Text = text, Location = new Point(300, y), Width = 440 };
            form.Controls.Add(textBox);
            return textBox;
        }

        public static RadioButton AddRadioButton(Form form, string text, int x, int y)
        {
            RadioButton radio = new RadioButton { Text = text, Location = new Point(x, y), AutoSize = true };
            form.Controls.Add(radio);
            return radio;
        }

        /// <summary>Previous (left) and Next or Finish (right) along the bottom of the form.</summary>
        public static void AddNavigation(Form form, EventHandler previous, string nextText, EventHandler next)
        {
            if (previous != null)
            {
                Button btnPrev = new Button { Text = "Previous", Location = new Point(10, 410), Size = new Size(125, 36) };
                btnPrev.Click += previous;
                form.Controls.Add(btnPrev);
            }
            Button btnNext = new Button { Text = nextText, Location = new Point(685, 410), Size = new Size(125, 36) };
            btnNext.Click += next;
            form.Controls.Add(btnNext);
            form.AcceptButton = btnNext;
        }

        public static void ShowNext(Form current, Form next)
        {
            current.Hide();
            next.Closed += (s, args) => current.Close();
            next.Show();
        }
    }
}
