using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace XL.Tools.Tests
{
    /// <summary>Reaches the forms' private controls and handlers, and lays out test folders.</summary>
    internal static class TestKit
    {
        public static T Field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        /// <summary>Raises a control's event as the user's action would, e.g. "OnClick".</summary>
        public static void Raise(Control control, string method, EventArgs e)
        {
            control.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { e });
        }

        /// <summary>A fresh folder holding the given files (relative paths, "/"-separated).</summary>
        public static string Tree(params string[] files)
        {
            string root = Path.Combine(Path.GetTempPath(), "xltools-" + Guid.NewGuid().ToString("N").Substring(0, 8));
            foreach (string file in files)
            {
                string path = Path.Combine(root, file.Replace('/', Path.DirectorySeparatorChar));
                Directory.CreateDirectory(Path.GetDirectoryName(path));
                File.WriteAllText(path, file);
            }
            return root;
        }

        /// <summary>What the action writes to standard output, where the Excel stand-in prints.</summary>
        public static string Output(Action action)
        {
            TextWriter saved = Console.Out;
            StringWriter writer = new StringWriter();
            Console.SetOut(writer);
            try { action(); }
            finally { Console.SetOut(saved); }
            return writer.ToString();
        }
    }
}
