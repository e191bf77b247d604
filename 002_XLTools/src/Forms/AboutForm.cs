/*
 * About dialog whose layout is built by InitializeComponent and then filled in at run time from
 * the application's product name and version and an embedded license resource. The constructor
 * must call InitializeComponent before InitializeTheClass, because the latter sets text on, and
 * attaches click handlers to, controls the former creates. The OK button closes the form, and the
 * Copy context item copies from the license box. Clicking the site label starts explorer with a
 * web address and shows a warning box if that fails.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using XL.Tools.Properties;

namespace XL.Tools.Forms
{

	public class AboutForm : Form
	{

		public AboutForm()
		{
			InitializeComponent();
			InitializeTheClass();
		}


		///<summary>
		///Initializes members of this instance.
		///</summary>
		private void InitializeTheClass()
		{
			Icon						= Resources.MyIcon;
			Text						= "About " + Application.ProductName;
			string spaceOutCharacters	= string.Empty;

			// Builds a spaced-out capital title: a product name "Tools" yields "T O O L S " with a
			// trailing space.
			foreach (char ch in Application.ProductName.ToUpper().ToCharArray())
			{
				spaceOutCharacters	+= ch + " ";
			}
			myLargeTitle.Text		= spaceOutCharacters;
			mySmallTitle.Text		= Application.ProductName + " " + Application.ProductVersion;
			myDescription.Text		= "A program to demonstrate \"Simply Excel\" (a .NET library).";
			myWebsite.Text			= "www.AlmeTec.com";
			myWebsite.Click			+= myWebsite_Click;
			myRichTextBox.Text		= Resources.License;
			// Selecting all text first applies the 2-pixel indent to the whole license, and
			// deselecting afterwards leaves nothing highlighted.
			myRichTextBox.SelectAll();
			myRichTextBox.SelectionIndent	= 2;
			myRichTextBox.DeselectAll();
			myCopyMenuItem.Click	+= myCopyMenuItem_Click;
			// Gives the OK button initial focus instead of the read-only license box.
			myOkayButton.Select();
			myOkayButton.Click		+= myOkayButton_Click;
		}
		///<summary><see cref="RichTextBox.Copy"/></summary>
		private void myCopyMenuItem_Click(object sender, EventArgs e)
		{
			this.myRichTextBox.Copy();
		}
		///<summary><see cref="Form.Close"/></summary>
		private void myOkayButton_Click(object sender, EventArgs e)
		{
			Close();
		}
		private void myWebsite_Click(object sender, EventArgs e)
		{
			try
			{
				Process.Start("explorer.exe", "http://almetec.com/about/");
			}
			catch (Exception ex)
			{
				string caption = Application.ProductName;
				string message = "An error occurred opening '" + myWebsite.Text + "'.  " + ex.Message;
				MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// components owns the context menu strip created in InitializeComponent, so disposing
			// it also releases that menu.
			if( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.myMainPanel = new System.Windows.Forms.Panel();
			this.myLargeTitle = new System.Windows.Forms.Label();
			this.mySmallTitle = new System.Windows.Forms.Label();
			this.myDescription = new System.Windows.Forms.Label();
			this.myWebsite = new System.Windows.Forms.Label();
			this.myTopDivider = new System.Windows.Forms.Panel();
			this.myRichTextBox = new System.Windows.Forms.RichTextBox();
			this.myBottomDivider = new System.Windows.Forms.Panel();
			this.myOkayButton = new System.Windows.Forms.Button();
			this.myContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.myCopyMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.myMainPanel.SuspendLayout();
			this.myContextMenu.SuspendLayout();
			this.SuspendLayout();
			// 
			// myMainPanel
			// 
			this.myMainPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.myMainPanel.BackColor = System.Drawing.Color.Navy;
			this.myMainPanel.Controls.Add(this.myLargeTitle);
			this.myMainPanel.Location = new System.Drawing.Point(0, 0);
			this.myMainPanel.Name = "myMainPanel";
			this.myMainPanel.Size = new System.Drawing.Size(450, 80);
			this.myMainPanel.TabIndex = 0;
			// 
			// myLargeTitle
			// 
			this.myLargeTitle.AutoSize = true;
			this.myLargeTitle.Font = new System.Drawing.Font("Calibri", 27.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.myLargeTitle.ForeColor = System.Drawing.SystemColors.Window;
			this.myLargeTitle.Location = new System.Drawing.Point(10, 33);
			this.myLargeTitle.Name = "myLargeTitle";
			this.myLargeTitle.Size = new System.Drawing.Size(205, 45);
			this.myLargeTitle.TabIndex = 0;
			this.myLargeTitle.Text = "LARGE TITLE";
			// 
			// mySmallTitle
			// 
			this.mySmallTitle.AutoSize = true;
			this.mySmallTitle.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.mySmallTitle.Location = new System.Drawing.Point(18, 98);
			this.mySmallTitle.Name = "mySmallTitle";
			this.mySmallTitle.Size = new System.Drawing.Size(65, 15);
			this.mySmallTitle.TabIndex = 1;
			this.mySmallTitle.Text = "Small Title";
			// 
			// myDescription
			// 
			this.myDescription.AutoSize = true;
			this.myDescription.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.myDescription.Location = new System.Drawing.Point(18, 115);
			this.myDescription.Name = "myDescription";
			this.myDescription.Size = new System.Drawing.Size(67, 15);
			this.myDescription.TabIndex = 2;
			this.myDescription.Text = "Description";
			// 
			// myWebsite
			// 
			this.myWebsite.AutoSize = true;
			this.myWebsite.Cursor = System.Windows.Forms.Cursors.Hand;
			this.myWebsite.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.myWebsite.ForeColor = System.Drawing.Color.Blue;
			this.myWebsite.Location = new System.Drawing.Point(18, 140);
			this.myWebsite.Name = "myWebsite";
			this.myWebsite.Size = new System.Drawing.Size(104, 15);
			this.myWebsite.TabIndex = 3;
			this.myWebsite.Text = "www.website.com";
			// 
			// myTopDivider
			// 
			this.myTopDivider.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.myTopDivider.Location = new System.Drawing.Point(0, 175);
			this.myTopDivider.Name = "myTopDivider";
			this.myTopDivider.Size = new System.Drawing.Size(450, 1);
			this.myTopDivider.TabIndex = 4;
			// 
			// myRichTextBox
			// 
			this.myRichTextBox.BackColor = System.Drawing.SystemColors.Window;
			this.myRichTextBox.ContextMenuStrip = this.myContextMenu;
			this.myRichTextBox.DetectUrls = false;
			this.myRichTextBox.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.myRichTextBox.Location = new System.Drawing.Point(10, 182);
			this.myRichTextBox.Name = "myRichTextBox";
			this.myRichTextBox.ReadOnly = true;
			this.myRichTextBox.Size = new System.Drawing.Size(430, 111);
			this.myRichTextBox.TabIndex = 5;
			this.myRichTextBox.Text = "Blah. Blah. Blah.";
			// 
			// myBottomDivider
			// 
			this.myBottomDivider.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.myBottomDivider.Location = new System.Drawing.Point(0, 298);
			this.myBottomDivider.Name = "myBottomDivider";
			this.myBottomDivider.Size = new System.Drawing.Size(450, 1);
			this.myBottomDivider.TabIndex = 6;
			// 
			// myOkayButton
			// 
			this.myOkayButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.myOkayButton.Location = new System.Drawing.Point(345, 312);
			this.myOkayButton.Name = "myOkayButton";
			this.myOkayButton.Size = new System.Drawing.Size(90, 26);
			this.myOkayButton.TabIndex = 7;
			this.myOkayButton.Text = "OK";
			this.myOkayButton.UseVisualStyleBackColor = true;
			// 
			// myContextMenu
			// 
			this.myContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.myCopyMenuItem});
			this.myContextMenu.Name = "myContextMenu";
			this.myContextMenu.Size = new System.Drawing.Size(103, 26);
			// 
			// myCopyMenuItem
			// 
			this.myCopyMenuItem.Image = global::XL.Tools.Properties.Resources.CopyHS;
			this.myCopyMenuItem.Name = "myCopyMenuItem";
			this.myCopyMenuItem.Size = new System.Drawing.Size(102, 22);
			this.myCopyMenuItem.Text = "Copy";
			// 
			// AboutForm
			// 
			this.AcceptButton = this.myOkayButton;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.myOkayButton;
			this.ClientSize = new System.Drawing.Size(450, 350);
			this.Controls.Add(this.myOkayButton);
			this.Controls.Add(this.myBottomDivider);
			this.Controls.Add(this.myRichTextBox);
			this.Controls.Add(this.myTopDivider);
			this.Controls.Add(this.myWebsite);
			this.Controls.Add(this.myDescription);
			this.Controls.Add(this.mySmallTitle);
			this.Controls.Add(this.myMainPanel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AboutForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "About";
			this.myMainPanel.ResumeLayout(false);
			this.myMainPanel.PerformLayout();
			this.myContextMenu.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#region [Variable Declarations]

		private System.Windows.Forms.Panel		myMainPanel;
		private System.Windows.Forms.Label		myLargeTitle;
		private System.Windows.Forms.Label		mySmallTitle;
		private System.Windows.Forms.Label		myDescription;
		private System.Windows.Forms.Label		myWebsite;
		private System.Windows.Forms.Panel		myTopDivider;
		private System.Windows.Forms.RichTextBox myRichTextBox;
		private System.Windows.Forms.Panel		myBottomDivider;
		private System.Windows.Forms.Button		myOkayButton;
		private System.Windows.Forms.ContextMenuStrip myContextMenu;
		private System.Windows.Forms.ToolStripMenuItem myCopyMenuItem;
		private System.ComponentModel.IContainer components;

		#endregion

	}
}
