/*
 * ListView subclass that turns on double buffering when constructed, reducing redraw flicker.
 */
using System.Windows.Forms;

namespace XL.Tools.Controls
{

	public class BufferedListView : ListView
	{

		public BufferedListView()
		{
			DoubleBuffered = true;
		}

	}
}
