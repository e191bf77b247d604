/*
 * Captures an event's name, handler type name, scope, visibility and special-name flag once in the
 * constructor and serves them through overridden read-only properties. Scope and visibility are
 * read from the add accessor, or from the remove accessor when no add accessor is found; if
 * neither exists, both are empty strings.
 */
using System.Reflection;

namespace XL.Tools.Reflection
{
	public class EventInfoProbe : MemberAttributes
	{
		private string myName;
		private string myReturnTypeName;
		private string myScope;
		private string myVisibility;
		/// <summary>
		/// Nullable, but the constructor always sets it from the event.
		/// </summary>
		private bool? myIsSpecialName;
		
		public EventInfoProbe(EventInfo member) : base(member)
		{
			myName = member.Name;
			// ReturnTypeName reports the event's handler delegate type.
			myReturnTypeName = GetFormattedNameForType(member.EventHandlerType);
			myScope = GetMemberScope(member);
			myVisibility = GetMemberVisibility(member);
			myIsSpecialName = member.IsSpecialName;
		}
		
		private string GetMemberScope(EventInfo member)
		{
			var  accessor = GetTheAddAccessor(member);
			
			if (accessor == null)
				accessor = GetTheRemoveAccessor(member);
			
			if (accessor == null)
				return "";
			else if (accessor.IsStatic)
				return "Static";
			else
				return "Instance";
		}

		private string GetMemberVisibility(EventInfo member)
		{
			var  accessor = GetTheAddAccessor(member);
			
			if (accessor == null)
				accessor = GetTheRemoveAccessor(member);
			
			// The checks run in order, so the first matching access flag wins; a
			// family-or-assembly accessor reads as "Protected Internal".
			if (accessor == null)
				return string.Empty;
			else if (accessor.IsPublic)
				return accessor.IsAssembly ? "Public Internal" : "Public";
			else if (accessor.IsPrivate)
				return accessor.IsAssembly ? "Private Internal" : "Private";
			else if (accessor.IsFamily)
				return accessor.IsAssembly ? "Protected Internal" : "Protected";
			else if (accessor.IsFamilyOrAssembly)
				return "Protected Internal";
			else if (accessor.IsAssembly)
				return "Internal";
			else
				return string.Empty;
		}
		
		private MethodInfo GetTheAddAccessor(EventInfo member)
		{
			// The call without arguments finds only a public accessor; the retry with true also
			// finds non-public ones.
			var addMethod = member.GetAddMethod();
			
			if (addMethod == null)
				addMethod = member.GetAddMethod(true);
			
			return addMethod;
		}

		private MethodInfo GetTheRemoveAccessor(EventInfo member)
		{
			var removeMethod = member.GetRemoveMethod();
			
			if (removeMethod == null)
				removeMethod = member.GetRemoveMethod(true);
			
			return removeMethod;
		}
		
		public override string Name
		{ get { return myName; } }
		
		public override string ReturnTypeName
		{ get { return myReturnTypeName; } }
		
		public override string Scope
		{ get { return myScope; } }
		
		public override string Visibility
		{ get { return myVisibility; } }
		
		public override bool? IsSpecialName
		{ get { return myIsSpecialName; } }
	}
}
