/*
 * Captures display strings for one field when it is built: its plain name, its type as formatted
 * by MemberAttributes.GetFormattedNameForType, Static or Instance scope, and a visibility label.
 * The values are fixed at construction, and the overriding properties return them unchanged.
 */
using System;
using System.Reflection;

namespace XL.Tools.Reflection {

    public class FieldInfoProbe : MemberAttributes {

        private String   myName;
        private String   myReturnTypeName;
        private String   myScope;
        private String   myVisibility;
        private Boolean? myIsSpecialName;

        public FieldInfoProbe(FieldInfo member) : base(member) {
            // Field names are used as reflected, with no parameter list, unlike constructors and
            // indexers.
            this.myName            = member.Name;
            // Example: a field of type Dictionary<String, List<Int32>> reports "Dictionary<String,
            // List<Int32>>", with namespaces dropped at each level.
            this.myReturnTypeName  = GetFormattedNameForType(member.FieldType);
            this.myScope           = member.IsStatic ? "Static" : "Instance";
            this.myVisibility      = GetMemberVisibility(member);
            this.myIsSpecialName   = member.IsSpecialName;
        }

        private String GetMemberVisibility(FieldInfo member) {

            // Flags are tested public, private, protected, protected-or-internal, then internal,
            // and the first true one decides; a field matching none gets an empty label.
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
