/*
 * Holds display words for member scope, with Undefined as an empty string.
 */
#region Using statements


#endregion

namespace XL.Tools.Reflection
{
    public static class CodeScope
    {
        public const string Instance = "Instance";
        public const string Static = "Static";
        public const string Undefined = "";
    }


}
