using System.Linq;
using System.Windows.Forms;
using Xunit;
using XL.Tools.Forms;

namespace XL.Tools.Tests
{
    public class MainFormTests
    {
        [Fact]
        public void J1_MainFormStartsWithItsMenus()
        {
            using (MainForm form = new MainForm())
            {
                MenuStrip menu = form.Controls.OfType<MenuStrip>().Single();
                Assert.Equal(new[] { "&File", "&Tools", "&Help" }, menu.Items.Cast<ToolStripItem>().Select(i => i.Text));
            }
        }
    }
}
