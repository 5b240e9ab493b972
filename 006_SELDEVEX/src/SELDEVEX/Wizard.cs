using System;
using System.Collections.Generic;
using System.Linq;

namespace SELDEVEX
{
    /// <summary>
    /// A multi-step wizard. Only steps marked as used are counted.
    /// </summary>
    public class Wizard
    {
        public string WizardTitle { get; set; }
        public List<WizardStep> WizardSteps { get; set; }
        public bool ShowCancelWizard { get; set; }
        public string JSCancelWizardMethod { get; set; }

        public int StepCount()
        {
            // Throws when WizardSteps is null.
            return  WizardSteps.Where(a => a.StepUsed == true).Count();
        }

        public double StepProgressBarWidth()
        {
            // Each used step gets an equal share of the bar, e.g. 4 steps gives 25.0 each. With
            // zero used steps this is infinity.
            return 100.0 / StepCount();
        }

    }


    public class WizardStep
    {
        /// <summary>
        /// Steps count as used unless switched off.
        /// </summary>
        private bool _StepUsed = true;
        public bool StepUsed
        {
            get { return _StepUsed; }
            set { _StepUsed = value; }
        }
        public string StepTitle { get; set; }
        public int StepNumber { get; set; }
        public string StepName { get; set; }
        public string JSLoadMethod { get; set; } //Method to call when loading this step of the wizard
        public string JSValidateMethod { get; set; } //Method to call when validating this step of wizard
        public string DivToLoad { get; set; } //Div to load this step of wizard in
        public bool JSLoadMethodIsAjax { get; set; }
        public bool ReloadOnPrevious { get; set; }
    }

}
