/*
 * Declares the view callbacks for listing assembly member probes: setup from a path, display of
 * each item, the finished list and a failure exception.
 */
using System;

using System.Collections.Generic;

using XL.Tools.Reflection;

namespace XL.Tools
{
    public interface IAssemblyInfoView
    {
        void DisplayItem(MemberInfoProbe member);

        void InitializeView(string path);

        void ScriptCompleted(List<MemberInfoProbe> results);

        void ScriptFailed(Exception error);
    }
}
