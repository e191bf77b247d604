/*
 * A serializable record of a form's location, size and window state, so these can be stored and
 * applied again later.
 */
using System;

using System.Drawing;
using System.Windows.Forms;

namespace XL.Tools
{
    [Serializable]
    public class ViewState
    {
        public Point Location { get; set; }
        public int Height { get; set; }
        public int Width { get; set; }
        public FormWindowState WindowState { get; set; }
    }
}
