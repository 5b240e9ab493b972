/*
 * Shows how the install ended: a heading in black on success or red on failure, the two stored
 * outcome messages below it, and a single Close button.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace EvreMex
{
    /// <summary>
    /// Last step: the outcome set by ConfirmForm (Global.FinishSuccess, FinishMessage1/2).
    /// </summary>
    public class FinishedForm : Form
    {
        public FinishedForm()
        {
            WizardControls.Setup(this, "Finished");
            Label lblHeading = WizardControls.AddLabel(this, Global.FinishSuccess ? "The Install has completed successfully." : "The Install did not complete:", 95, 40);
            lblHeading.Font = new Font("Microsoft Sans Serif", 14F);
            lblHeading.ForeColor = Global.FinishSuccess ? Color.Black : Color.Red;

            foreach (string message in new[] { Global.FinishMessage1, Global.FinishMessage2 })
            {
                // The heading is the only control so far, so the first message goes at y 100; that
                // label makes the count 2, so the second message goes at y 200.
                Label lblMessage = WizardControls.AddLabel(this, message, 105, Controls.Count == 1 ? 100 : 200);
                // With AutoSize off, the fixed 680 by 95 box wraps long text instead of widening
                // the label.
                lblMessage.AutoSize = false;
                lblMessage.Size = new Size(680, 95);
            }

            // Passing null for Previous leaves only the Close button.
            WizardControls.AddNavigation(this, null, "Close", (s, e) => Close());
        }
    }
}
