/*
 * Checks the About dialog from end to end. It checks the caption and both titles, checks that the
 * licence box holds the licence resource, checks that the Copy menu item puts the selected licence
 * on the clipboard, and checks that clicking the website label starts explorer with the web
 * address.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Xunit;
using XL.Tools.Forms;
using XL.Tools.Properties;

namespace XL.Tools.Tests
{
    public class AboutFormTests
    {
        [Fact]
        public void J10_ShowsTheProductCopiesTheLicenceAndHandsTheLinkToExplorer()
        {
            // An explorer.exe of the test's own, first on PATH, writes down what it was asked to open.
            string folder = TestKit.Tree("explorer.exe");
            string opened = Path.Combine(folder, "opened");
            // The script writes its arguments into the file named opened, which the test reads
            // back after the click.
            File.WriteAllText(Path.Combine(folder, "explorer.exe"), "#!/bin/sh\necho \"$*\" > '" + opened + "'\n");
            // Without the execute bit the shell will not run the script, so chmod has to finish
            // before the form tries to start it.
            Process.Start("chmod", "+x \"" + Path.Combine(folder, "explorer.exe") + "\"").WaitForExit();
            // Putting the folder first on PATH makes this explorer.exe the one that is found. The
            // change lasts for the rest of the test process.
            Environment.SetEnvironmentVariable("PATH", folder + Path.PathSeparator + Environment.GetEnvironmentVariable("PATH"));

            using (AboutForm about = new AboutForm())
            {
                Assert.Equal("About XL Tools", about.Text);
                Assert.Equal("X L   T O O L S ", TestKit.Field<Label>(about, "myLargeTitle").Text);
                Assert.Equal("XL Tools 1.0.0", TestKit.Field<Label>(about, "mySmallTitle").Text);
                RichTextBox licence = TestKit.Field<RichTextBox>(about, "myRichTextBox");
                Assert.Equal(Resources.License, licence.Text);

                // Copy acts only on the selection, so everything is selected first to get the
                // whole licence onto the clipboard.
                licence.SelectAll();
                TestKit.Field<ToolStripMenuItem>(about, "myCopyMenuItem").PerformClick();
                Assert.Equal(Resources.License, Clipboard.GetText());

                TestKit.Raise(TestKit.Field<Label>(about, "myWebsite"), "OnClick", EventArgs.Empty);
                // The launch may finish after the click returns, so the test polls up to 50 times
                // at 100 ms each, about five seconds, for the script's file to appear.
                for (int i = 0; i < 50 && !File.Exists(opened); i++) Thread.Sleep(100);
                Assert.Equal("http://almetec.com/about/", File.ReadAllText(opened).Trim());
            }
        }
    }
}
