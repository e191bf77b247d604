using System;
using System.Collections.Generic;
using System.Reflection;

namespace XL.Tools.Reflection {

    /// <summary>
    /// Base for one reflected member, exposing its declaring class and namespace plus the name,
    /// type, scope and visibility each subclass supplies.
    /// </summary>
    public abstract class MemberAttributes {

        public abstract String  Name                            { get; }
        public abstract String  ReturnTypeName                  { get; }
        public abstract String  Scope                           { get; }
        public abstract String  Visibility                      { get; }
        public abstract Boolean?IsSpecialName                   { get; }

        internal const String UNKNOWN_NAME      = "**";                 // the name is unknown
        private  MemberTypes  myMemberType                      = 0;    // the type of member
        private  String       myNamespace                       = null; // the namespace
        private  String       myClassName                       = null; // the class name

        protected MemberAttributes(MemberInfo member) {
            this.myMemberType = member.MemberType;
            // A type in the global namespace has a null Namespace, stored here as empty so
            // FullName can test against String.Empty.
            this.myNamespace  = member.ReflectedType.Namespace ?? String.Empty;
            this.myClassName  = GetFormattedNameForType(member.ReflectedType);
        }

        public MemberTypes MemberType {
            get { return this.myMemberType; }
        }

        public String ClassName {
            get { return myClassName; }
        }

        public String Namespace {
            get { return myNamespace; }
        }

        public String FullName {
            // With no namespace the name is "Class.Member"; otherwise "Namespace.Class.Member".
            get { return (this.Namespace == String.Empty ? (this.ClassName + "." + this.Name) : (this.Namespace + "." + this.myClassName + "." + this.Name)); }
        }

        /// <summary>
        /// Generic types print as "Name&lt;Arg1, Arg2&gt;" using short names recursively, and
        /// arrays and by-ref types their element type's name with the suffix; other types print
        /// the last dot-separated part of FullName, so a type nested in "N.Outer+Inner" keeps
        /// "Outer+Inner".
        /// </summary>
        internal static String GetFormattedNameForType(Type type) {
            if (type.IsGenericType) {
                
                String baseName = type.GetGenericTypeDefinition().Name ?? UNKNOWN_NAME;
                Type[] innerTypes = null;
                
                try {
                    // If the arguments cannot be read the type still prints, with empty brackets.
                    innerTypes = type.GetGenericArguments();
                } catch (Exception) {
                    // ignore
                }

                var parameterNames = new List<String>();
                
                if (innerTypes != null) {
                    foreach (Type innerType in innerTypes) {
                        parameterNames.Add(GetFormattedNameForType(innerType));
                    }
                }

                // Generic definition names carry an arity suffix, e.g. "Dictionary`2" becomes
                // "Dictionary" before the brackets are added. A type nested in a generic class,
                // such as "Enumerator", has no suffix of its own.
                int injectIndex = baseName.IndexOf('`');              
                if (injectIndex >= 0) {
                    baseName = baseName.Remove(injectIndex);
                }

                return baseName + "<" + String.Join(", ", parameterNames.ToArray()) + ">";

            } else if (type.HasElementType) {

                // Arrays, by-ref and pointer types print their element type and their own suffix,
                // e.g. "List<Int32>[]", since FullName would hold assembly-qualified arguments.
                Type elementType = type.GetElementType();
                return GetFormattedNameForType(elementType) + type.Name.Substring(elementType.Name.Length);

            } else {

                String fullName = type.FullName;

                if (fullName == null) {
                    // FullName is null for generic parameters such as T, so the bare name is used.
                    return type.Name ?? UNKNOWN_NAME;
                } else {
                    return fullName.Substring(fullName.LastIndexOf(".") + 1);
                }

            }
        }

        internal static String GetFormattedNameForParameter(ParameterInfo parameter) {

            String paramName = parameter.Name ?? UNKNOWN_NAME;
            String paramType = GetFormattedNameForType(parameter.ParameterType);
            
            return paramType + " " + paramName;
        }

        /// <summary>
        /// Matches the attribute by its rendered text, so CustomAttributeData is read without
        /// instantiating the attributes.
        /// </summary>
        internal static Boolean IsMemberCompilerGenerated(MemberInfo member) {

            var sAttributes = new List<String>();
            IList<CustomAttributeData> attributes = CustomAttributeData.GetCustomAttributes(member);
            
            foreach (CustomAttributeData attribute in attributes) {
                sAttributes.Add(attribute.ToString());
            }

            return sAttributes.Contains("[System.Runtime.CompilerServices.CompilerGeneratedAttribute()]");
        }

    }

}
