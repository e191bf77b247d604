/*
 * Drives the two path dialogs the way a user would and reads back what Pack returns. The directory
 * dialog is built from data that has been through Serialize and Deserialize, so saved choices must
 * survive the XML round trip. The test then changes controls, checks that OK follows whether the
 * folder exists, and checks that the clear link empties the filters and options. The assembly
 * dialog test starts from Deserialize(null), changes settings, and feeds the packed data into a
 * new dialog. Malformed XML must give empty defaults rather than throw.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using XL.Tools.Data;
using XL.Tools.Forms;
using XL.Tools.IO;

namespace XL.Tools.Tests
{
    public class DialogTests
    {
        [Fact]
        public void J2_DirectoryDialogKeepsTheChoicesAndEnablesOkForAnExistingFolder()
        {
            string root = TestKit.Tree("a.txt");
            // The folder exists, so OK has to be enabled as soon as the dialog opens.
            DirectoryPathData saved = new DirectoryPathData { DirectoryPath = root, ExcludeHiddenOrSystemFiles = true };
            // The filter starts as an enabled exclusion. Check-box clicks cycle include, exclude,
            // off, so the single click below turns it off.
            saved.FileNameFilters.Add(new FileFilter(FilterBy.FileName, "beta", true, true));
            // The extension is saved in lower case, and Pack returns it upper-cased as .TXT, still
            // enabled and inclusive.
            saved.FileExtensionFilters.Add(new FileFilter(FilterBy.Extension, ".txt"));

            using (DirectoryPathDialog dialog = new DirectoryPathDialog(DirectoryPathData.Deserialize(DirectoryPathData.Serialize(saved))))
            {
                Button ok = TestKit.Field<Button>(dialog, "myOkayButton");
                Assert.True(ok.Enabled);
                // The saved data had partial matching off, yet after this click Pack reports both
                // start-of-text and partial matching as on.
                TestKit.Field<RadioButton>(dialog, "myMatchStartOfText").PerformClick();
                // Raising OnClick runs the check box's own click handling, just as a mouse click
                // would.
                TestKit.Raise(dialog.myFileNameCheckBox1, "OnClick", EventArgs.Empty);

                DirectoryPathData data = dialog.Pack();
                Assert.Equal(root, data.DirectoryPath);
                Assert.True(data.ExcludeHiddenOrSystemFiles && data.MatchStartOfText && data.AllowPartialMatch);
                Assert.False(data.ExcludeFilesWithoutExtensions);
                Assert.Equal("beta", data.FileNameFilters[0].FilterText);
                Assert.False(data.FileNameFilters[0].Enabled);
                Assert.Equal(".TXT", data.FileExtensionFilters[0].FilterText);
                Assert.True(data.FileExtensionFilters[0].Enabled && !data.FileExtensionFilters[0].ExcludeOnMatch);

                // Pointing the path at a folder that does not exist disables OK at once, without
                // calling Pack.
                TestKit.Field<TextBox>(dialog, "myDirectoryPathTextBox").Text = Path.Combine(root, "missing");
                Assert.False(ok.Enabled);

                // The hyperlink label clears every filter and every option, as the Pack that
                // follows shows.
                TestKit.Raise(TestKit.Field<Label>(dialog, "myHyperTextLabel"), "OnClick", EventArgs.Empty);
                data = dialog.Pack();
                Assert.Empty(data.FileNameFilters);
                Assert.Empty(data.FileExtensionFilters);
                Assert.False(data.ExcludeHiddenOrSystemFiles || data.MatchStartOfText || data.AllowPartialMatch);
            }
        }

        [Fact]
        public void FilterCheckBox_CyclesIncludeExcludeOff()
        {
            using (DirectoryPathDialog dialog = new DirectoryPathDialog(new DirectoryPathData()))
            {
                // Typing text into a filter box checks its check box, which means include. Each
                // click after that moves it to exclude and then to off.
                dialog.myDirectoryNameFilter1.Text = "bin";
                Assert.Equal(CheckState.Checked, dialog.myDirectoryNameCheckBox1.CheckState);
                TestKit.Raise(dialog.myDirectoryNameCheckBox1, "OnClick", EventArgs.Empty);
                Assert.True(dialog.Pack().DirectoryNameFilters[0].ExcludeOnMatch);
                TestKit.Raise(dialog.myDirectoryNameCheckBox1, "OnClick", EventArgs.Empty);
                Assert.False(dialog.Pack().DirectoryNameFilters[0].Enabled);
            }
        }

        [Fact]
        public void J5_AssemblyDialogStartsFromDefaultsAndKeepsTheChoices()
        {
            string file = typeof(DialogTests).Assembly.Location;
            AssemblyPathData data;
            // Deserialize(null) has no assembly path, so OK starts disabled.
            using (AssemblyPathDialog dialog = new AssemblyPathDialog(AssemblyPathData.Deserialize(null)))
            {
                Button ok = TestKit.Field<Button>(dialog, "myOkayButton");
                Assert.False(ok.Enabled);
                data = dialog.Pack();
                Assert.Equal(BindingFlags.DeclaredOnly | BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public, data.BindingFlagsFilter);
                // Deserialize gives zero member types for null input (see the last test), yet Pack
                // returns this full set, so the dialog supplies these defaults.
                Assert.Equal(MemberTypes.Constructor | MemberTypes.Event | MemberTypes.Field | MemberTypes.Method | MemberTypes.NestedType | MemberTypes.Property, data.MemberTypesFilter);

                TestKit.Field<TextBox>(dialog, "myAssemblyPathTextBox").Text = file;
                Assert.True(ok.Enabled);
                TestKit.Field<RadioButton>(dialog, "myNonPublicRadioButton").PerformClick();
                // Clicking the Field option clears Field from the member types, as the check after
                // the round trip shows.
                TestKit.Field<RadioButton>(dialog, "myFieldRadioButton").PerformClick();
                // Only the third namespace box is filled, and the two empty boxes contribute
                // nothing to NamespaceFilter.
                TestKit.Field<TextBox>(dialog, "myNamespaceFilter3").Text = "XL.Tools.Tests.Sample";
                data = dialog.Pack();
            }
            using (AssemblyPathDialog dialog = new AssemblyPathDialog(AssemblyPathData.Deserialize(AssemblyPathData.Serialize(data))))
            {
                AssemblyPathData again = dialog.Pack();
                Assert.Equal(file, again.AssemblyPath);
                Assert.True((again.BindingFlagsFilter & BindingFlags.NonPublic) != 0);
                Assert.Equal(0, (int)(again.MemberTypesFilter & MemberTypes.Field));
                Assert.Equal(new[] { "XL.Tools.Tests.Sample" }, again.NamespaceFilter);
            }
        }

        [Fact]
        public void PathData_FallsBackToDefaultsOnBadXml()
        {
            // The cases are null, empty text, broken XML and well-formed XML of the wrong shape.
            // Each one must produce empty paths, no filters and zero member types.
            foreach (string xml in new[] { null, "", "<not xml", "<ViewState />" })
            {
                Assert.Equal(string.Empty, DirectoryPathData.Deserialize(xml).DirectoryPath);
                Assert.Empty(DirectoryPathData.Deserialize(xml).FileNameFilters);
                Assert.Equal(string.Empty, AssemblyPathData.Deserialize(xml).AssemblyPath);
                Assert.Equal((MemberTypes)0, AssemblyPathData.Deserialize(xml).MemberTypesFilter);
            }
        }
    }
}
