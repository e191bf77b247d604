using System;
using System.Threading;
using System.Windows.Forms;

using XL.Tools.Forms;
using XL.Tools.Properties;
using XL.Tools.Reflection;

namespace XL.Tools
{
    static class Program
    {
        [STAThread]
        static void Main()
        {

            // Force any thread exceptions to be hooked by the application.
            Application.ThreadException +=
                CatchThreadExceptions;

            // Force any unhandled exceptions to be hooked by the application.
            AppDomain.CurrentDomain.UnhandledException +=
                CatchUnhandledExceptions;

            // Add class-based type filters for CDebug's WriteLine method.
            CDebug.Filters.Add(typeof(TestScript));
            CDebug.Filters.Add(typeof(AssemblyProbe));

            // Start application in the normal fashion.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            // Run blocks until the main form closes. The Save call below then writes the view
            // state captured in FormClosing.
            Application.Run(new MainForm());

            // Save any setting changes on the way out.
            Settings.Default.Save();
        }

        private static void CatchThreadExceptions(Object sender,
                                                  ThreadExceptionEventArgs e)
        {
            // Thread exception handler(s) should be quite fast.  
            // Very slow process handler(s) can lead to application 
            // instability.  If the thread exception is 
            // logged, it must be quite fast since it will execute on
            // the UI thread.  
            TerminateProgram(e.Exception, "Thread Exception");
        }

        private static void CatchUnhandledExceptions(Object sender,
                                                     UnhandledExceptionEventArgs e)
        {
            // If the CLR is terminating then all bets are off! In this 
            // situation, attempts to log the exception may have issues.  Also, 
            // just because a background thread gets an exception does not 
            // mean that the CLR is terminating. In this case, a dialog should 
            // be displayed even it the application will linger on afterwards.
            TerminateProgram(e.ExceptionObject, "Unhandled Exception");
        }

        private static void TerminateProgram(object unhandled, string source)
        {
            Exception exception = unhandled as Exception;
            string message = (exception != null) ? exception.Message :
                unhandled.ToString();
            string caption = Application.ProductName + " - " + source;
            string text =
                "An unexpected error occurred during program execution. " +
                "The application will terminate.\n\n" +
                "[" + unhandled.GetType().FullName + "]  " + message;

            MessageBox.Show(
                text, 
                caption,
                MessageBoxButtons.OK, 
                MessageBoxIcon.Error
            );

            // Exit ends the process with code -1 without returning to Main, so settings changed
            // during this run are not saved.
            Environment.Exit(-1);
        }
    }
}
