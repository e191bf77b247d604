/*
 * Types with a fixed set of members, which the probe, export and view tests read from this
 * assembly. Adding, removing or changing any member here changes the listings those tests expect.
 */
using System;
using System.Collections.Generic;

// Types that the assembly probe tests read back from this test assembly.
namespace XL.Tools.Tests.Sample
{
    public class Shape
    {
        public Shape() { }
        public Shape(int sides) { Sides = sides; }
        public int Sides { get; set; }
        /// <summary>
        /// Only the indexer's signature is listed, so its body just returns null.
        /// </summary>
        public string this[int index] { get { return null; } }
        public event EventHandler Changed;
        public static int Count;
        private void Hide() { }
        internal void Share() { }
        protected void Guard() { }
        /// <summary>
        /// The return type is expected to be listed as Func&lt;Int32&gt;, and the two parameters
        /// give the method its listed name Make(Int32 sides, String name).
        /// </summary>
        public static Func<int> Make(int sides, string name) { return () => sides + Count; }
        public class Corner { public void Turn() { } }
    }
}

namespace XL.Tools.Tests.Other
{
    public class Elsewhere { public void Here() { } }
}

namespace XL.Tools.Tests.Edge
{
    /// <summary>
    /// Every member except Rows and Fill is protected internal, and the tests expect each one shown
    /// as Protected Internal.
    /// </summary>
    public class Shelf
    {
        protected internal Shelf(int size) { }
        protected internal int Size;
        protected internal string Label { get; set; }
        protected internal event EventHandler Moved;
        protected internal void Tidy() { }
        public List<int>[] Rows;
        public void Fill(ref List<string> names) { }
    }

    public class Box<T>
    {
        /// <summary>
        /// A struct nested in a generic class, listed by the probe as Walker&lt;T&gt;.
        /// </summary>
        public struct Walker { public void Next() { } }
        public Walker Walk() { return new Walker(); }
    }
}
