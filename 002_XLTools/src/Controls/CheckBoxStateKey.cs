/*
 * Value type that bundles a check box's check state and visibility with whether its paired text
 * box has text and is validating. Each of the four fields has a plain read-write property, and the
 * constructor sets all of them at once.
 */
using System.Windows.Forms;

namespace XL.Tools.Controls
{
    public struct CheckBoxStateKey
    {
        /// <summary>
        /// Being a struct, setting a property on a copy leaves the original value unchanged.
        /// </summary>
        public CheckBoxStateKey
            (CheckState cbCheckState, bool cbVisible, bool tbHasText, bool tbValidating)
        {
            this.myCheckBoxCheckState = cbCheckState;
            this.myCheckBoxVisible = cbVisible;
            this.myTextBoxHasText = tbHasText;
            this.myTextBoxValidating = tbValidating;
        }

        public CheckState CheckState
        {
            set { myCheckBoxCheckState = value; }
            get { return myCheckBoxCheckState; }
        }
        public bool HasText
        {
            set { myTextBoxHasText = value; }
            get { return myTextBoxHasText; }
        }
        public bool Validating
        {
            set { myTextBoxValidating = value; }
            get { return myTextBoxValidating; }
        }
        public bool Visible
        {
            set { myCheckBoxVisible = value; }
            get { return myCheckBoxVisible; }
        }


        #region [Variable Declarations]

		private CheckState			myCheckBoxCheckState;
		private bool				myCheckBoxVisible;
		private bool				myTextBoxHasText;
		private bool				myTextBoxValidating;

		#endregion

    }
}
