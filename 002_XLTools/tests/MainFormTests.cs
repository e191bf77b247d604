/*
 * Checks the main window: its three top menus, that its position and size carry over from one
 * instance to the next, and that the File menu holds the Test item only when a debugger is
 * attached.
 */
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using XL.Tools.Forms;

namespace XL.Tools.Tests
{
    public class MainFormTests
    {
        [Fact]
        public void J1_StartsWithItsMenusAndRestoresItsLastBounds()
        {
            using (MainForm form = new MainForm())
            {
                MenuStrip menu = form.Controls.OfType<MenuStrip>().Single();
                Assert.Equal(new[] { "&File", "&Tools", "&Help" }, menu.Items.Cast<ToolStripItem>().Select(i => i.Text));
                // The bounds are set on a shown form, and then the form is closed. The next
                // instance must start with the same bounds.
                form.Show();
                form.Location = new Point(40, 50);
                form.Size = new Size(700, 420);
                form.Close();
            }
            using (MainForm form = new MainForm())
            {
                Assert.Equal(new Point(40, 50), form.Location);
                Assert.Equal(new Size(700, 420), form.Size);
            }
        }

        [Fact]
        public void J11_TestMenuIsOfferedOnlyUnderADebugger()
        {
            using (MainForm form = new MainForm())
            {
                ToolStripMenuItem file = TestKit.Field<ToolStripMenuItem>(form, "myFileMenu");
                // The expected value is Debugger.IsAttached itself, so the check holds whether or
                // not the tests run under a debugger.
                Assert.Equal(Debugger.IsAttached, file.DropDownItems.Contains(TestKit.Field<ToolStripMenuItem>(form, "myTestMenu")));
                Assert.Contains(TestKit.Field<ToolStripMenuItem>(form, "myExitMenu"), file.DropDownItems.Cast<ToolStripItem>());
            }
        }
    }
}
