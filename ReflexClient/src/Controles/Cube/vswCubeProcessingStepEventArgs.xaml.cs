/*
 * Event data for one processing step: a percentage and a text, both fixed at construction, plus a
 * writable Cancel flag.
 */
using System;

namespace ReflexClient.Controles.Cube
{
    public class vswCubeProcessingStepEventArgs : EventArgs
    {
        string _StepText;
        int _StepPourcent;
        bool _Cancel;

        public vswCubeProcessingStepEventArgs(int StepPourcent, string StepText)
        {
            _StepPourcent = StepPourcent;
            _StepText = StepText;
        }

        public string StepText
        {
            get { return _StepText; }
        }

        public int StepPourcent
        {
            get { return _StepPourcent; }
        }

        /// <summary>
        /// Starts false, and is the only member that can change after construction.
        /// </summary>
        public bool Cancel
        {
            get { return _Cancel; }
            set { _Cancel = value; }
        }
    }
}
