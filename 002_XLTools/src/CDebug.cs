using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;

namespace XL.Tools
{
    // ===============================================================================
    // Debugging...
    // -------------------------------------------------------------------------------
    // This version derives from the CDebug version that allows filtering on a type
    // basis.  Unlike the version presented in "Visual C# Cookbook", this version does
    // not employ a singleton design.
    // -------------------------------------------------------------------------------
    // <summary>
    /// <see cref="CDebug"/> provides a static debugging utility that prefixes
    /// a time stamp and the calling member name to traced messages.
    /// Add types to <see cref="CDebug.Filters"/> to turn on debug filtering.
    /// </summary>
    /// <example>
    /// // -------------------------------------------------------------------------------
    /// // Filtering...
    /// 
    ///     // Apply a filter in the preprocessing phase of your application...
    ///     CDebug.Filters.Add(typeof(ClassMgr.MainControl));
    ///     CDebug.Filters.Add(typeof(ClassMgr.Entity));
    /// 
    ///     // Print something...
    ///     CDebug.WriteLine("This is a test.");
    /// 
    /// // -------------------------------------------------------------------------------
    /// // Blocks...
    /// 
    ///     CDebug.WriteBlock(
    ///         "+---------------------------+" + Environment.NewLine +
    ///         "|                           |" + Environment.NewLine +
    ///         "|          Hello!           |" + Environment.NewLine +
    ///         "|                           |" + Environment.NewLine +
    ///         "+---------------------------+");
    /// </example>
    // ===============================================================================
    public static class CDebug
    {
        /// <summary>
        /// This string is the symbol used by the Conditional attributes below, so calls to those
        /// methods are removed from builds that do not define DEBUG.
        /// </summary>
        private const string DEBUG = "DEBUG";

        private static readonly Stopwatch myStopwatch;
        private static readonly HashSet<Type> myFilters;

        // ----------------------------------
        static CDebug()
        {
            // Started once in the static constructor, so timestamps count milliseconds since
            // CDebug was first used.
            myStopwatch = Stopwatch.StartNew();
            // The set starts empty, and an empty set means every type is traced.
            myFilters = new HashSet<Type>();
        }

        // -----------------------------------------------------------------------

        #region Properties...

        /// <summary>
        /// Gets the HashSet collection used to filter debugging to a type (class) basis.
        /// </summary>
        public static HashSet<Type> Filters
        {
            get { return myFilters; }
        }
        #endregion

        // -----------------------------------------------------------------------

        #region Message Writer...

        /// <summary>
        /// Traces a message block for the calling method.
        /// </summary>
        [Conditional(DEBUG)]
        public static void WriteBlock(string block)
        {
            // Frame 0 is GetExecutingMethodAtFrame, frame 1 is this method and frame 2 is its
            // caller. Inlining by the JIT can shift these frames.
            MethodBase method = GetExecutingMethodAtFrame(2);

            // If the stack is shallower than two frames, method is null and this line throws.
            Type type = method.DeclaringType;

            if (DoNotTrace(type))
            {
                return;
            }
        }

        /// <summary>
        /// Traces a blank line.
        /// </summary>
        [Conditional(DEBUG)]
        public static void WriteLine()
        {
        }

        /// <summary>
        /// Traces a message for the calling method.
        /// </summary>
        /// <param name="message">The object to be written.</param>
        [Conditional(DEBUG)]
        public static void WriteLine(object message)
        {
            // ----------------------------------
            MethodBase method = GetExecutingMethodAtFrame(2);

            // ----------------------------------
            Type type = method.DeclaringType;

            // The filter compares the exact declaring type, so calls from nested types, derived
            // types or compiler-generated closure types are skipped unless those types are added
            // too.
            if (DoNotTrace(type))
            {
                return;
            }

            // ----------------------------------
            string output = ConvertToFriendlyName(method);
            // The format pads to at least six digits with group separators; for example 1234 ms
            // gives "[001,234] ".
            string timestamp = "[" + myStopwatch.ElapsedMilliseconds.ToString("#,000,000") + "] ";
        }
        #endregion
        // --------------------------------------------------------------------

        #region Helpers...

        internal static bool DoNotTrace(Type type)
        {
            // Are we tracing at all?
            if (myFilters.Count == 0)
            {
                // Without filters, all types are traced.
                return false;
            }

            // This type should be traced..
            if (myFilters.Contains(type))
            {
                return false;
            }

            // If we reach here, don't do any tracing...
            return true;
        }

        /// <summary>
        /// Acquires a MethodBase object for the method or property at the specified frame.
        /// </summary>
        /// <param name="frame">Indicates the number of steps from the current method</param>
        /// <returns></returns>
        /// <remarks>
        /// A frame equal to two indicates the method which called this method.
        /// </remarks>
        internal static MethodBase GetExecutingMethodAtFrame(int frame)
        {
            // Build a stack trace object...
            StackTrace trace = new StackTrace();

            // Get the next stack frame in the StackTrace object...
            StackFrame stackframe = (trace == null) ? null : trace.GetFrame(frame);

            // If the stack frame is not null then get it's method so we can get its name...
            MethodBase method = (stackframe == null) ? null : stackframe.GetMethod();
            // This returns null when the frame index is past the end of the stack.
            return method;
        }

        /// <summary>
        /// Converts a <see cref="MethodBase"/> object to a more friendlier
        /// user understandable string..
        /// </summary>
        /// <param name="method">The <see cref="MethodBase"/> object to process..</param>
        /// <returns>
        /// Returns a user friendly string representation of the MethodBase object
        /// argument.
        /// </returns>
        /// <example>
        /// result = MyClass.name;
        /// result = MyClass.MyMethod();
        /// result = MyClass.<anonymous>();
        /// result = MyStruct.name;
        /// result = MyStruct.MyMethod();
        /// result = MyStruct.<anonymous>();
        /// </example>
        internal static string ConvertToFriendlyName(MethodBase method)
        {
            if (method == null)
            {
                return string.Empty;
            }

            string name = method.Name;

            // Instance and static constructors are both shown as New().
            if (name == ".ctor")
            {
                name = "New()";
            }
            else if (name == ".cctor")
            {
                name = "New()";
            }
            else if (name.IndexOf("get_") == 0)
            {
                // The get_ or set_ prefix is removed, so properties show as a bare name without
                // parentheses. The match is case-sensitive.
                name = name.Substring(4);
            }
            else if (name.IndexOf("set_") == 0)
            {
                name = name.Substring(4);
            }
            else
            {
                name += "()";
            }

            // ReflectedType can be null for global module methods, and then this throws.
            return method.ReflectedType.Name + "." + name;
        }
        #endregion
    }
    // ===============================================================================
}
