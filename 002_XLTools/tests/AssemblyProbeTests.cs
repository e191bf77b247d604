/*
 * Runs the member listing against this test assembly and reads back the sample types in the
 * Sample, Other and Edge namespaces. Probe builds the same AssemblyPathData the dialog produces
 * and passes it to AssemblyInfoScript.DoWork. Names turns each result into Class.Member, so whole
 * listings can be compared as arrays. The tests cover sort order, each filter, the dropping of
 * generated members, how visibility, scope and return types are written, and the rule that only
 * one AssemblyProbe may exist at a time.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using Xunit;
using XL.Tools.Data;
using XL.Tools.Reflection;
using XL.Tools.Scripts;

namespace XL.Tools.Tests
{
    public class AssemblyProbeTests
    {
        /// <summary>
        /// These are the same default flags the assembly dialog packs. Tests add NonPublic when
        /// they need private, internal or protected members.
        /// </summary>
        private const BindingFlags Declared = BindingFlags.DeclaredOnly | BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public;
        private static readonly string ThisAssembly = typeof(AssemblyProbeTests).Assembly.Location;

        private static List<MemberInfoProbe> Probe(BindingFlags flags, MemberTypes types, params string[] namespaces)
        {
            AssemblyPathData data = new AssemblyPathData { AssemblyPath = ThisAssembly, BindingFlagsFilter = flags, MemberTypesFilter = types };
            // When no namespace is given, only Sample is probed, which keeps the Other and Edge
            // types out of the listings.
            data.NamespaceFilter.AddRange(namespaces.Length > 0 ? namespaces : new[] { "XL.Tools.Tests.Sample" });
            return AssemblyInfoScript.DoWork(null, data);
        }

        private static string[] Names(List<MemberInfoProbe> members) { return members.Select(m => m.ClassName + "." + m.Name).ToArray(); }

        [Fact]
        public void J6_ListsTheMembersSortedByClassScopeKindAndName()
        {
            // Within Shape, instance members come before static ones. Inside each scope, members
            // are ordered by kind (Constructor, Event, Property, then Field, Method) and then by
            // name. The nested Corner follows as its own class, named with a plus sign.
            Assert.Equal(new[]
            {
                "Shape.ctor()", "Shape.ctor(Int32 sides)", "Shape.Changed", "Shape.Item[Int32 index]", "Shape.Sides",
                "Shape.Count", "Shape.Make(Int32 sides, String name)", "Shape+Corner.ctor()", "Shape+Corner.Turn()",
            }, Names(Probe(Declared, MemberTypes.All)));
        }

        [Fact]
        public void J6_AFileThatIsNoAssemblyFailsAndFreesTheProbe()
        {
            // TestKit writes the file's relative path into it as text, so loading it as an
            // assembly fails.
            string file = Path.Combine(TestKit.Tree("bogus.dll"), "bogus.dll");
            AssemblyPathData data = new AssemblyPathData { AssemblyPath = file, MemberTypesFilter = MemberTypes.All };
            Assert.Throws<BadImageFormatException>(() => AssemblyInfoScript.DoWork(null, data));
            // The probe made for the failed load must still be released when DoWork throws.
            // Otherwise the one-probe rule would block every later probe.
            Assert.Null(AssemblyProbe.CurrentProbe);
        }

        [Fact]
        public void Filters_BindingFlagsMemberTypesNestedTypesAndNamespaces()
        {
            // NonPublic brings in the private, internal and protected methods. NestedType in the
            // member filter is what lets Corner's members appear.
            string[] nonPublic = Names(Probe(Declared | BindingFlags.NonPublic, MemberTypes.Method | MemberTypes.NestedType));
            Assert.Equal(new[] { "Shape.Guard()", "Shape.Hide()", "Shape.Share()", "Shape.Make(Int32 sides, String name)", "Shape+Corner.Turn()" }, nonPublic);
            // Without Instance, only the static field Count remains. Make is a method and is left
            // out by the Field filter, and Corner's Turn is an instance method.
            Assert.Equal(new[] { "Shape.Count" }, Names(Probe(BindingFlags.DeclaredOnly | BindingFlags.Static | BindingFlags.Public, MemberTypes.Field | MemberTypes.NestedType)));
            // Taking NestedType out of the member filter removes every Corner member.
            Assert.DoesNotContain(Names(Probe(Declared, MemberTypes.All & ~MemberTypes.NestedType)), n => n.StartsWith("Shape+Corner"));
            // The namespace filter is given in lower case and still matches, so matching ignores
            // case.
            Assert.Equal(new[] { "Elsewhere.Here()" }, Names(Probe(Declared, MemberTypes.Method, "xl.tools.tests.other")));
            using (AssemblyProbe probe = new AssemblyProbe(ThisAssembly))
            {
                probe.NamespaceFilters.Add("XL.Tools.Tests.Other");
                // The list is assigned back to the property after Add, and GetTypes then returns
                // only the single type in that namespace.
                probe.NamespaceFilters = probe.NamespaceFilters;
                Assert.Equal(new[] { "Elsewhere" }, probe.GetTypes().Select(t => t.Name));
            }
        }

        [Fact]
        public void Filters_DropCompilerGeneratedMembersAndTypes()
        {
            string[] all = Names(Probe(Declared | BindingFlags.NonPublic, MemberTypes.All));
            // Backing fields, angle-bracketed generated names and property accessor methods must
            // not appear, while the property Sides itself still does.
            Assert.DoesNotContain(all, n => n.Contains("k__BackingField") || n.Contains("<") || n.Contains("get_"));
            Assert.Contains("Shape.Sides", all);
        }

        [Fact]
        public void OnlyOneProbeAtATime()
        {
            using (new AssemblyProbe(ThisAssembly))
            {
                // Creating a second probe while the first is alive throws.
                Assert.Throws<InvalidOperationException>(() => new AssemblyProbe(ThisAssembly));
            }
            // Once the first probe is disposed, a new one can be created, so Dispose frees the
            // slot.
            using (new AssemblyProbe(ThisAssembly)) { }
        }

        [Fact]
        public void MemberProbes_NameTypeScopeAndVisibility()
        {
            Dictionary<string, MemberInfoProbe> members = Probe(Declared | BindingFlags.NonPublic, MemberTypes.All).Where(m => m.ClassName == "Shape").ToDictionary(m => m.Name);
            // The four C# access levels come out as the words Private, Internal, Protected and
            // Public.
            Assert.Equal(new[] { "Private", "Internal", "Protected", "Public" }, new[] { "Hide()", "Share()", "Guard()", "Sides" }.Select(n => members[n].Visibility));
            Assert.Equal(new[] { "Static", "Static", "Instance" }, new[] { "Count", "Make(Int32 sides, String name)", "Changed" }.Select(n => members[n].Scope));
            // ReturnTypeName means different things per member kind: a method's return type, an
            // indexer's property type, an event's handler type, and a field's type. Generic types
            // are written in angle form, as in Func<Int32>.
            Assert.Equal(new[] { "Func<Int32>", "String", "EventHandler", "Int32" },
                new[] { "Make(Int32 sides, String name)", "Item[Int32 index]", "Changed", "Count" }.Select(n => members[n].ReturnTypeName));
            Assert.Equal("XL.Tools.Tests.Sample.Shape.Sides", members["Sides"].FullName);

            // Edge holds the harder cases: protected internal access, an array of a generic type,
            // a ref parameter and a type nested inside a generic class.
            Dictionary<string, MemberInfoProbe> edge = Probe(Declared | BindingFlags.NonPublic, MemberTypes.All, "XL.Tools.Tests.Edge").ToDictionary(m => m.ClassName + "." + m.Name);
            Assert.Equal(new[] { "Protected Internal" }, new[] { "Shelf.ctor(Int32 size)", "Shelf.Size", "Shelf.Label", "Shelf.Moved", "Shelf.Tidy()" }.Select(n => edge[n].Visibility).Distinct());
            Assert.Equal("List<Int32>[]", edge["Shelf.Rows"].ReturnTypeName);
            // A ref parameter keeps the trailing & of its by-reference type in the member name.
            Assert.Contains("Shelf.Fill(List<String>& names)", edge.Keys);
            // The struct nested in Box<T> is written with its parent's type parameter, Walker<T>,
            // both as a return type and as a class name.
            Assert.Equal("Walker<T>", edge["Box<T>.Walk()"].ReturnTypeName);
            Assert.Contains("Walker<T>.Next()", edge.Keys);
        }
    }
}
