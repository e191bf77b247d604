/*
 * Wraps any reflected member in one probe that exposes its name, return type name, scope,
 * visibility and special-name flag. The constructor picks a type-specific probe by member kind,
 * reads its five values once and keeps them in fields, so the property getters only return those
 * stored values.
 */
using System.Reflection;

namespace XL.Tools.Reflection
{
    // =================================================================================================

    #region class MemberInfoProbe...

    public class MemberInfoProbe : MemberAttributes
    {
        // Defaults that ensure a successful initialization.
        private string myName = string.Empty;
        private string myReturnTypeName = string.Empty;
        private string myScope = string.Empty;
        private string myVisibility = string.Empty;
        private bool? myIsSpecialName = null;

        public MemberInfoProbe(MemberInfo member)
            : base(member)
        {
            // Defaults that ensure a successful initialization.
            MemberAttributes attribs = null;

            // Only constructors, methods, fields, properties and events are handled, and any other
            // kind, such as a nested type, leaves attribs null. Each cast relies on MemberType
            // matching the runtime type of member.
            switch (member.MemberType)
            {
                case MemberTypes.Constructor:
                    attribs = new ConstructorInfoProbe((ConstructorInfo)member);
                    break;

                case MemberTypes.Method:
                    attribs = new MethodInfoProbe((MethodInfo)member);
                    break;

                case MemberTypes.Field:
                    attribs = new FieldInfoProbe((FieldInfo)member);
                    break;

                case MemberTypes.Property:
                    attribs = new PropertyInfoProbe((PropertyInfo)member);
                    break;

                case MemberTypes.Event:
                    attribs = new EventInfoProbe((EventInfo)member);
                    break;
            }

            // When no probe was built, the fields keep their initial values of empty strings and a
            // null IsSpecialName.
            if (attribs != null)
            {
                myName = attribs.Name;
                myReturnTypeName = attribs.ReturnTypeName;
                myScope = attribs.Scope;
                myVisibility = attribs.Visibility;
                myIsSpecialName = attribs.IsSpecialName;
            }
        }

        // -----------------------------------------------------------------------

        #region Properties...

        public override string Name { get { return myName; } }
        public override string ReturnTypeName { get { return myReturnTypeName; } }
        public override string Scope { get { return myScope; } }
        public override string Visibility { get { return myVisibility; } }
        public override bool? IsSpecialName { get { return myIsSpecialName; } }

        #endregion
    }
    #endregion
}
