/*
 * Captures display strings for one constructor when it is built, on top of the namespace and class
 * name recorded by MemberAttributes. The name has the form "ctor(Type name, ...)", the return type
 * is always "Void", and the scope is Static or Instance, with a visibility label. The values are
 * computed once in the constructor, and the overriding properties only return them.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

namespace XL.Tools.Reflection {

    public class ConstructorInfoProbe : MemberAttributes {

        private String   myName;
        private String   myReturnTypeName;
        private String   myScope;
        private String   myVisibility;
        private Boolean? myIsSpecialName;

        public ConstructorInfoProbe(ConstructorInfo member) : base(member) {
            this.myName            = GetMemberName(member);
            this.myReturnTypeName  = "Void";
            this.myScope           = member.IsStatic ? "Static" : "Instance";
            this.myVisibility      = GetMemberVisibility(member);
            this.myIsSpecialName   = member.IsSpecialName;
        }

        private String GetMemberName(ConstructorInfo member) {

            String name               = "ctor";
            ParameterInfo[] arguments = null;

            // If reading the parameters throws, the name becomes "ctor(*)" instead of a parameter
            // list.
            try {
                arguments = member.GetParameters();
            } catch (Exception) { }

            if (arguments == null) {
                name = name + "(*)";

            } else {
                var names = new List<String>();
                foreach (ParameterInfo arg in arguments) {
                    names.Add(GetFormattedNameForParameter(arg));
                }
                // Example: parameters (String path, Int32 count) give "ctor(String path, Int32
                // count)"; no parameters give "ctor()".
                name = name + "(" + String.Join(", ", names.ToArray()) + ")";
            }
            return name;
        }

        private String GetMemberVisibility(ConstructorInfo member) {

            // The first true flag decides the label, tested in the order public, private,
            // protected, protected-or-internal, internal. A constructor matching none gets
            // String.Empty, so Visibility then shows an empty label.
            if (member.IsPublic) {
                if (!member.IsAssembly) {
                    return "Public";
                } else {
                    return "Public Internal";
                }
            } else if (member.IsPrivate) {
                if (!member.IsAssembly) {
                    return "Private";
                } else {
                    return "Private Internal";
                }
            } else if (member.IsFamily) {
                if (!member.IsAssembly) {
                    return "Protected";
                } else {
                    return "Protected Internal";
                }
            } else if (member.IsFamilyOrAssembly) {
                // Protected internal sets only IsFamilyOrAssembly.
                return "Protected Internal";
            } else if (member.IsAssembly) {
                return "Internal";
            } else {
                return String.Empty;
            }
        }

        public override String Name {
            get { return myName; }
        }

        public override String ReturnTypeName {
            get { return myReturnTypeName; }
        }

        public override String Scope {
            get { return myScope; }
        }

        public override String Visibility {
            get { return myVisibility; }
        }

        public override Boolean? IsSpecialName {
            get { return myIsSpecialName; }
        }
    }
}
