/*
 * When run, shows a message box with the product name on the first line and the version on the
 * second, both read from the Application class.
 */
using System.Windows.Forms;

namespace XL.Tools
{
    public class TestScript : ActionScript
    {
        private ISupervisorView mySupervisor;

        public TestScript(ISupervisorView supervisor)
        {
            mySupervisor = supervisor;
        }

        public override void Run()
        {
            string message = string.Format("{0}\n{1}", 
                Application.ProductName, 
                Application.ProductVersion);

            MessageBox.Show(message); 
        }
    }
}
