/*
 * Wraps one ToolTip for plain captions and timed pop-ups, and watches registered group boxes for
 * the mouse entering a strip near their top edge. Each box is stored with an x limit. A mouse move
 * inside Y 1 to 9 and X 6 to that limit raises GroupBoxEvents once on entry. The in-strip flag,
 * shared by all boxes, stops repeats until the mouse leaves the strip or the box.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace XL.Tools.Controls {

    public class ToolTipManager {

        private ToolTip                   myToolTip    = null;
        private Dictionary<Object, Int32> myControls   = null;
        private Boolean                   myInTheBox   = false;

        public ToolTipManager() {
            this.myToolTip  = new ToolTip();
            this.myControls = new Dictionary<object, int>();
            this.myInTheBox = false;
        }

        public void SetToolTip(Control control, String caption) {
            this.myToolTip.SetToolTip(control, caption);
        }
        public void Show(String text, IWin32Window window, int x, int y, int duration) {
            this.myToolTip.Show(text, window, x, y, duration);
        }

        public event EventHandler GroupBoxEvents;

        public void RegisterGroupBox(GroupBox groupBox, Int32 xCoordinate) {
            // Dictionary.Add throws if the same group box is registered twice.
            this.myControls.Add(groupBox, xCoordinate);   // keep a reference
            groupBox.MouseMove += this.GroupBox_MouseMove;   // wire up handler
            groupBox.MouseLeave += (sender, e) => this.myInTheBox = false;   // left straight from the strip
        }

        private void GroupBox_MouseMove(Object sender, MouseEventArgs e) {

            Int32 width = this.myControls[sender];

            // Example with a limit of 120: a move at (50, 5) enters the strip and raises the
            // event; (60, 5) stays silent; (60, 12) leaves; returning to (60, 5) raises it again.
            if (this.myInTheBox) {

                if (e.Y < 1) {
                    this.myInTheBox = false;
                } else if (e.Y > 9) {
                    this.myInTheBox = false;
                } else if (e.X < 6) {
                    this.myInTheBox = false;
                } else if (e.X > width) {
                    this.myInTheBox = false;
                }

            } else {

                    if (e.Y < 1) {
                        // no op
                    } else if (e.Y > 9) {
                        // no op
                    } else if (e.X < 6) {
                        // no op
                    } else if (e.X > width) {
                        // no op
                    } else {
                        this.myInTheBox = true;
                        GroupBoxEvents?.Invoke(sender, e);
                    }
                }

        }

    }
}
