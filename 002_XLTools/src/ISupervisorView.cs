/*
 * Describes the main window: a caption, a swappable current view with a change event, list and
 * status controls, and script outcome callbacks.
 */
using System;

using System.Windows.Forms;

namespace XL.Tools
{
    public interface ISupervisorView
    {
        string Caption { get; set; }

        object CurrentView { get; set; }

        ListView ListView { get; }

        ToolStripStatusLabel StatusLabel { get; }

        StatusStrip StatusStrip { get; }

        event EventHandler CurrentViewChanged;

        void ScriptCompleted(object script);

        void ScriptFailed(object script);
    }
}
