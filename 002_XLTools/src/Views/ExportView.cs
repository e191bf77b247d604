/*
 * Shows export progress in the status label of the supervisor's status strip, and reports a
 * failure both in the label and in a warning message box. InitializeView does nothing, so a
 * message passed to it is never shown.
 */
using System;

using XL.Tools;
using XL.Tools.Views;

using System.Windows.Forms;

namespace XL.Tools.Views
{
    public class ExportView : IExportView
    {
        /// <summary>
        /// Create an ExportView to display progress information while
        /// exporting to an Excel workbook.
        /// </summary>
        public ExportView(ISupervisorView supervisor)
        {
            mySupervisor = supervisor;
        }

        public void InitializeView(string message)
        {
        }

        public void DisplayItem(string message)       
        {
            mySupervisor.StatusLabel.Text = message;
            // Refresh repaints the strip at once, so each progress message is drawn before the
            // next export step runs.
            mySupervisor.StatusStrip.Refresh();
        }

        public void ScriptCompleted(string message)
        {
            mySupervisor.StatusLabel.Text = message;
        }

        public void ScriptFailed(Exception error)
        {
            mySupervisor.StatusLabel.Text = "An error occurred during script execution.";

            // When the error wraps another exception, the inner exception's type and message are
            // shown instead of the wrapper's. Only one level is unwrapped.
            Type type = (error.InnerException == null) ? error.GetType() : error.InnerException.GetType();
            string message = (error.InnerException == null) ? error.Message : error.InnerException.Message;
            const string caption = "Export to Excel";
            string text = type.FullName + " was thrown during script execution. " + message; 

            MessageBox.Show(text, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        ISupervisorView mySupervisor;
    }
}
