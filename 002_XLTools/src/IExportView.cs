/*
 * Declares view callbacks for an export that reports setup, progress and completion as plain text.
 */
using System;

namespace XL.Tools
{
    public interface IExportView
    {
        void InitializeView(string message);

        void DisplayItem(string message);

        void ScriptCompleted(string message);

        void ScriptFailed(Exception error);
    }
}
