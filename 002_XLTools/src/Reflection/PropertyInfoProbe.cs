/*
 * Captures display strings for one property when it is built: its name with any index parameters,
 * its formatted property type, and a scope and visibility taken from one of its accessors. The
 * getter is preferred, and the setter is used only when no getter exists. Public accessors are
 * searched first, then non-public ones. A property with no accessor found gets an empty scope and
 * visibility.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

namespace XL.Tools.Reflection {

    public class PropertyInfoProbe : MemberAttributes {
        
        private String   myName;
        private String   myReturnTypeName;
        private String   myScope;
        private String   myVisibility;
        private Boolean? myIsSpecialName;

        public PropertyInfoProbe(PropertyInfo member) : base(member) {

            this.myName            = GetMemberName(member);
            this.myReturnTypeName  = GetFormattedNameForType(member.PropertyType);
            this.myScope           = GetMemberScope(member);
            this.myVisibility      = GetMemberVisibility(member);
            this.myIsSpecialName   = member.IsSpecialName;

        }

        private String GetMemberName(PropertyInfo member) {

            String name               = member.Name;
            ParameterInfo[] arguments = null;

            // If reading the index parameters throws, the name gets a trailing "*". An ordinary
            // property with no index parameters keeps its bare name.
            try {
                arguments = member.GetIndexParameters();
            } catch (Exception) { }

            if (arguments == null) {
                name = name + "*";

            } else if (arguments.Length == 0) {
                // no op

            } else {
                var names = new List<String>();
                foreach (ParameterInfo arg in arguments) {
                    names.Add(GetFormattedNameForParameter(arg));
                }
                // Example: an indexer named Item taking (Int32 index) becomes "Item[Int32 index]";
                // two parameters are joined with ", ".
                name = name + "[" + String.Join(", ", names.ToArray()) + "]";
            }
            return name;
        }

        private String GetMemberScope(PropertyInfo member) {

            // Example: a property with a public getter and a private setter takes Instance or
            // Static from the getter; a write-only property falls back to its setter.
            MethodInfo accessor = GetTheGetAccessor(member);

            if (accessor == null) {
                accessor = GetTheSetAccessor(member);
            }

            if (accessor == null) {
                return "";
            } else if (!accessor.IsStatic) {
                return "Instance";
            } else {
                return "Static";
            }
        }

        private String GetMemberVisibility(PropertyInfo member) {

            // Because the getter wins, a property with a public getter and a private setter is
            // labelled "Public", and one with only a protected setter is labelled "Protected".
            MethodInfo accessor = GetTheGetAccessor(member);

            if (accessor == null) {
                accessor = GetTheSetAccessor(member);
            }
            if (accessor == null) {
                return String.Empty;
            }

            // Protected internal is the IsFamilyOrAssembly branch; an accessor matching none of
            // the checks gets an empty string.
            if (accessor.IsPublic) {
                if (!accessor.IsAssembly) {
                    return "Public";
                } else {
                    return "Public Internal";
                }
            } else if (accessor.IsPrivate) {
                if (!accessor.IsAssembly) {
                    return "Private";
                } else {
                    return "Private Internal";
                }
            } else if (accessor.IsFamily) {
                if (!accessor.IsAssembly) {
                    return "Protected";
                } else {
                    return "Protected Internal";
                }
            } else if (accessor.IsFamilyOrAssembly) {
                // Protected internal sets only IsFamilyOrAssembly.
                return "Protected Internal";
            } else if (accessor.IsAssembly) {
                return "Internal";
            } else {
                return String.Empty;
            }
        }

        private MethodInfo GetTheGetAccessor(PropertyInfo member) {

            // GetGetMethod() finds only a public getter, so a null result retries with nonPublic
            // true to include private, protected and internal ones. The result stays null only
            // when the property has no getter.
            MethodInfo accessor = member.GetGetMethod();

            if (accessor == null) {
                accessor = member.GetGetMethod(true);
            }

            return accessor;
        }
        private MethodInfo GetTheSetAccessor(PropertyInfo member) {

            // Uses the same two-step lookup as the getter: public first, then non-public, and null
            // when there is no setter.
            MethodInfo accessor = member.GetSetMethod();

            if (accessor == null) {
                accessor = member.GetSetMethod(true);
            }

            return accessor;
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
