/*
 * Reads a MethodInfo into display strings once, in the constructor, and returns them through
 * read-only overrides of the base properties. The name carries a parameter list, the return type
 * goes through a base formatting helper, scope comes from the static flag, and visibility joins
 * access flags into words such as Protected Internal. Later property reads only return the stored
 * fields.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

namespace XL.Tools.Reflection
{
    public class MethodInfoProbe : MemberAttributes
    {
        private string myName;
        private string myReturnTypeName;
        private string myScope;
        private string myVisibility;
        private bool? myIsSpecialName;

        public MethodInfoProbe(MethodInfo member)
            : base(member)
        {
            myName = GetMemberName(member);

            myReturnTypeName = GetFormattedNameForType(member.ReturnType);

            // Every method is either static or not, so an empty Undefined scope never comes from
            // this probe.
            myScope = (member.IsStatic) ? "Static" : "Instance";

            myVisibility = GetMemberVisibility(member);

            // Nullable only to fit the base property; a method probe always stores true or false
            // here.
            myIsSpecialName = member.IsSpecialName;
        }

        private string GetMemberName(MethodInfo member)
        {
            string name = member.Name;

            ParameterInfo[] parameters = null;

            // If GetParameters throws, parameters stays null and the name ends in (*), so one
            // unreadable signature does not stop the probe.
            try
            {
                parameters = member.GetParameters();
            }
            catch (Exception)
            {
                // ignore;
            }

            if (parameters == null)
            {
                return (name + @"(*)");
            }

            List<string> parameterNames = new List<string>();

            foreach (ParameterInfo pi in parameters)
            {
                parameterNames.Add(GetFormattedNameForParameter(pi));
            }

            // A method without parameters gives Name(), which is distinct from Name(*); parameters
            // are joined with a comma and a space.
            return (name + @"(" + String.Join(", ", parameterNames.ToArray()) + @")");
        }

        /// <summary>
        /// Checks run in order public, private, family, family-or-assembly, so the first flag that
        /// is set decides the base word.
        /// </summary>
        private string GetMemberVisibility(MethodInfo member)
        {
            if (member.IsPublic)
            {
                return (member.IsAssembly) ? "Public Internal" : "Public";
            }

            if (member.IsPrivate)
            {
                return (member.IsAssembly) ? "Private Internal" : "Private";
            }

            if (member.IsFamily)
            {
                return (member.IsAssembly) ? "Protected Internal" : "Protected";
            }

            // A protected internal method sets only IsFamilyOrAssembly.
            if (member.IsFamilyOrAssembly)
            {
                return "Protected Internal";
            }

            // A private protected method sets none of the flags checked above, so it falls through
            // to an empty string.
            return (member.IsAssembly) ? "Internal" : string.Empty;

        }

        public override string Name { get { return myName; } }

        public override string ReturnTypeName { get { return myReturnTypeName; } }

        public override string Scope { get { return myScope; } }

        public override string Visibility { get { return myVisibility; } }

        public override bool? IsSpecialName { get { return myIsSpecialName; } }
    }
}
