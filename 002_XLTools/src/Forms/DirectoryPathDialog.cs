/*
 * Shows a modal form where the user picks a directory to search, edits up to five directory-name,
 * five file-name and seven extension filters plus four option toggles, and gets the result back as
 * a DirectoryPathData. The constructor builds the controls, pairs every filter text box with a
 * hidden three-state check box, attaches handlers and then loads the given configuration through
 * Unpack. Unpack runs last because it fires the same TextChanged handlers the user's typing does.
 * While the user edits, each text change or validation builds a CheckBoxStateKey from the row's
 * check state, its visibility, whether there is text and which event fired. That key is looked up
 * in CheckBoxCheckStateMap, and ChangeCheckBoxState shows, hides or resets the check box. Clicking
 * OK runs Pack, which turns each non-empty row into a FileFilter whose include, exclude or
 * disabled mode comes from its check box, then closes with DialogResult.OK.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

using XL.Tools.Controls;
using XL.Tools.Data;
using XL.Tools.IO;

namespace XL.Tools.Forms
{
    /// <summary>
    /// Modal dialog; the caller reads DirectoryPathData after ShowDialog returns OK, because that
    /// property is assigned only when OK is clicked and stays null after Cancel.
    /// </summary>
    public class DirectoryPathDialog
        : Form
    {
        /// <summary>
        /// Holds the search root; its text decides whether OK is enabled and is rewritten to an
        /// absolute path when focus leaves it.
        /// </summary>
        private Label myDirectoryPathLabel;
        private TextBox myDirectoryPathTextBox;
        /// <summary>
        /// Opens a FolderBrowserDialog seeded with the current path text.
        /// </summary>
        private Button myOpenFolderDialogButton;

        /// <summary>
        /// Each group box holds its check boxes before its text boxes in Controls order, and Unpack
        /// relies on that order to pair row i's check box with row i's text box.
        /// </summary>
        internal GroupBox myDirectoryNameGroupBox;
        /// <summary>
        /// Filter check boxes start hidden, do not auto-check and are three-state: Checked means
        /// include, Indeterminate means exclude on match, Unchecked means the filter is kept but
        /// disabled. One is shown only while its row has text.
        /// </summary>
        internal CheckBox myDirectoryNameCheckBox1;
        internal CheckBox myDirectoryNameCheckBox2;
        internal CheckBox myDirectoryNameCheckBox3;
        internal CheckBox myDirectoryNameCheckBox4;
        internal CheckBox myDirectoryNameCheckBox5;
        /// <summary>
        /// Free-text filter values; Pack skips rows left empty.
        /// </summary>
        internal TextBox myDirectoryNameFilter1;
        internal TextBox myDirectoryNameFilter2;
        internal TextBox myDirectoryNameFilter3;
        internal TextBox myDirectoryNameFilter4;
        internal TextBox myDirectoryNameFilter5;

        internal GroupBox myFileNameGroupBox;
        internal CheckBox myFileNameCheckBox1;
        internal CheckBox myFileNameCheckBox2;
        internal CheckBox myFileNameCheckBox3;
        internal CheckBox myFileNameCheckBox4;
        internal CheckBox myFileNameCheckBox5;
        internal TextBox myFileNameFilter1;
        internal TextBox myFileNameFilter2;
        internal TextBox myFileNameFilter3;
        internal TextBox myFileNameFilter4;
        internal TextBox myFileNameFilter5;

        /// <summary>
        /// Seven extension rows whose text is kept without a leading period and in upper case; Pack
        /// puts the period back.
        /// </summary>
        internal GroupBox myFileExtensionGroupBox;
        internal CheckBox myFileExtensionCheckBox1;
        internal CheckBox myFileExtensionCheckBox2;
        internal CheckBox myFileExtensionCheckBox3;
        internal CheckBox myFileExtensionCheckBox4;
        internal CheckBox myFileExtensionCheckBox5;
        internal CheckBox myFileExtensionCheckBox6;
        internal CheckBox myFileExtensionCheckBox7;
        internal TextBox myFileExtensionFilter1;
        internal TextBox myFileExtensionFilter2;
        internal TextBox myFileExtensionFilter3;
        internal TextBox myFileExtensionFilter4;
        internal TextBox myFileExtensionFilter5;
        internal TextBox myFileExtensionFilter6;
        internal TextBox myFileExtensionFilter7;

        /// <summary>
        /// These four radio buttons have AutoCheck off and are flipped one at a time by
        /// RadioButton_Click, so they act as independent on/off options rather than one exclusive
        /// group.
        /// </summary>
        private RadioButton myExcludeHiddenAndSystemFiles;
        private RadioButton myExcludeFilesWithoutExtensions;
        private RadioButton myAllowPartialMatch;
        private RadioButton myMatchStartOfText;

        /// <summary>
        /// Styled as a blue underlined link; clicking it clears every filter and option.
        /// </summary>
        private Label myHyperTextLabel;
        /// <summary>
        /// Created in InitializeToolTips, not by the designer code.
        /// </summary>
        private ToolTipManager myToolTipManager;

        /// <summary>
        /// Starts disabled and is enabled only while the path text names an existing directory.
        /// </summary>
        private Button myOkayButton;
        /// <summary>
        /// Its DialogResult of Cancel closes the dialog without running Pack, so DirectoryPathData
        /// is left unset.
        /// </summary>
        private Button myCancelButton;

        private System.ComponentModel.IContainer components;


        /// <summary>
        /// Disposes the designer container only on an explicit dispose with a container present,
        /// then lets Form release the rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }


        /// <summary>
        /// Designer layout: creates and positions every control, with the filter check boxes hidden
        /// and three-state, OK disabled, and Enter and Escape bound to OK and Cancel. No handlers
        /// are attached here; InitializeEventHandlers does that afterwards.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DirectoryPathDialog));
            this.myDirectoryPathLabel = new System.Windows.Forms.Label();
            this.myDirectoryPathTextBox = new System.Windows.Forms.TextBox();
            this.myOpenFolderDialogButton = new System.Windows.Forms.Button();
            this.myDirectoryNameGroupBox = new System.Windows.Forms.GroupBox();
            this.myDirectoryNameCheckBox1 = new System.Windows.Forms.CheckBox();
            this.myDirectoryNameCheckBox2 = new System.Windows.Forms.CheckBox();
            this.myDirectoryNameCheckBox3 = new System.Windows.Forms.CheckBox();
            this.myDirectoryNameCheckBox4 = new System.Windows.Forms.CheckBox();
            this.myDirectoryNameCheckBox5 = new System.Windows.Forms.CheckBox();
            this.myDirectoryNameFilter1 = new System.Windows.Forms.TextBox();
            this.myDirectoryNameFilter2 = new System.Windows.Forms.TextBox();
            this.myDirectoryNameFilter3 = new System.Windows.Forms.TextBox();
            this.myDirectoryNameFilter4 = new System.Windows.Forms.TextBox();
            this.myDirectoryNameFilter5 = new System.Windows.Forms.TextBox();
            this.myFileNameGroupBox = new System.Windows.Forms.GroupBox();
            this.myFileNameCheckBox1 = new System.Windows.Forms.CheckBox();
            this.myFileNameCheckBox2 = new System.Windows.Forms.CheckBox();
            this.myFileNameCheckBox3 = new System.Windows.Forms.CheckBox();
            this.myFileNameCheckBox4 = new System.Windows.Forms.CheckBox();
            this.myFileNameCheckBox5 = new System.Windows.Forms.CheckBox();
            this.myFileNameFilter1 = new System.Windows.Forms.TextBox();
            this.myFileNameFilter2 = new System.Windows.Forms.TextBox();
            this.myFileNameFilter3 = new System.Windows.Forms.TextBox();
            this.myFileNameFilter4 = new System.Windows.Forms.TextBox();
            this.myFileNameFilter5 = new System.Windows.Forms.TextBox();
            this.myFileExtensionGroupBox = new System.Windows.Forms.GroupBox();
            this.myFileExtensionCheckBox1 = new System.Windows.Forms.CheckBox();
            this.myFileExtensionCheckBox2 = new System.Windows.Forms.CheckBox();
            this.myFileExtensionCheckBox3 = new System.Windows.Forms.CheckBox();
            this.myFileExtensionCheckBox4 = new System.Windows.Forms.CheckBox();
            this.myFileExtensionCheckBox5 = new System.Windows.Forms.CheckBox();
            this.myFileExtensionCheckBox6 = new System.Windows.Forms.CheckBox();
            this.myFileExtensionCheckBox7 = new System.Windows.Forms.CheckBox();
            this.myFileExtensionFilter1 = new System.Windows.Forms.TextBox();
            this.myFileExtensionFilter2 = new System.Windows.Forms.TextBox();
            this.myFileExtensionFilter3 = new System.Windows.Forms.TextBox();
            this.myFileExtensionFilter4 = new System.Windows.Forms.TextBox();
            this.myFileExtensionFilter5 = new System.Windows.Forms.TextBox();
            this.myFileExtensionFilter6 = new System.Windows.Forms.TextBox();
            this.myFileExtensionFilter7 = new System.Windows.Forms.TextBox();
            this.myExcludeHiddenAndSystemFiles = new System.Windows.Forms.RadioButton();
            this.myExcludeFilesWithoutExtensions = new System.Windows.Forms.RadioButton();
            this.myAllowPartialMatch = new System.Windows.Forms.RadioButton();
            this.myMatchStartOfText = new System.Windows.Forms.RadioButton();
            this.myHyperTextLabel = new System.Windows.Forms.Label();
            this.myOkayButton = new System.Windows.Forms.Button();
            this.myCancelButton = new System.Windows.Forms.Button();
            this.myDirectoryNameGroupBox.SuspendLayout();
            this.myFileNameGroupBox.SuspendLayout();
            this.myFileExtensionGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // myDirectoryPathLabel
            // 
            this.myDirectoryPathLabel.AutoSize = true;
            this.myDirectoryPathLabel.Location = new System.Drawing.Point(11, 12);
            this.myDirectoryPathLabel.Name = "myDirectoryPathLabel";
            this.myDirectoryPathLabel.Size = new System.Drawing.Size(69, 13);
            this.myDirectoryPathLabel.TabIndex = 0;
            this.myDirectoryPathLabel.Text = "Search Path:";
            // 
            // myDirectoryPathTextBox
            // 
            this.myDirectoryPathTextBox.Location = new System.Drawing.Point(80, 9);
            this.myDirectoryPathTextBox.Name = "myDirectoryPathTextBox";
            this.myDirectoryPathTextBox.Size = new System.Drawing.Size(410, 20);
            this.myDirectoryPathTextBox.TabIndex = 1;
            // 
            // myOpenFolderDialogButton
            // 
            this.myOpenFolderDialogButton.Image = global::XL.Tools.Properties.Resources.OpenHS;
            this.myOpenFolderDialogButton.Location = new System.Drawing.Point(494, 7);
            this.myOpenFolderDialogButton.Name = "myOpenFolderDialogButton";
            this.myOpenFolderDialogButton.Size = new System.Drawing.Size(34, 23);
            this.myOpenFolderDialogButton.TabIndex = 2;
            this.myOpenFolderDialogButton.UseVisualStyleBackColor = true;
            // 
            // myDirectoryNameGroupBox
            // 
            this.myDirectoryNameGroupBox.Controls.Add(this.myDirectoryNameCheckBox1);
            this.myDirectoryNameGroupBox.Controls.Add(this.myDirectoryNameCheckBox2);
            this.myDirectoryNameGroupBox.Controls.Add(this.myDirectoryNameCheckBox3);
            this.myDirectoryNameGroupBox.Controls.Add(this.myDirectoryNameCheckBox4);
            this.myDirectoryNameGroupBox.Controls.Add(this.myDirectoryNameCheckBox5);
            this.myDirectoryNameGroupBox.Controls.Add(this.myDirectoryNameFilter1);
            this.myDirectoryNameGroupBox.Controls.Add(this.myDirectoryNameFilter2);
            this.myDirectoryNameGroupBox.Controls.Add(this.myDirectoryNameFilter3);
            this.myDirectoryNameGroupBox.Controls.Add(this.myDirectoryNameFilter4);
            this.myDirectoryNameGroupBox.Controls.Add(this.myDirectoryNameFilter5);
            this.myDirectoryNameGroupBox.Location = new System.Drawing.Point(5, 40);
            this.myDirectoryNameGroupBox.Name = "myDirectoryNameGroupBox";
            this.myDirectoryNameGroupBox.Size = new System.Drawing.Size(240, 153);
            this.myDirectoryNameGroupBox.TabIndex = 3;
            this.myDirectoryNameGroupBox.TabStop = false;
            this.myDirectoryNameGroupBox.Text = "Directory Name Filters";
            // 
            // myDirectoryNameCheckBox1
            // 
            this.myDirectoryNameCheckBox1.AutoCheck = false;
            this.myDirectoryNameCheckBox1.AutoSize = true;
            this.myDirectoryNameCheckBox1.Location = new System.Drawing.Point(9, 22);
            this.myDirectoryNameCheckBox1.Name = "myDirectoryNameCheckBox1";
            this.myDirectoryNameCheckBox1.Size = new System.Drawing.Size(15, 14);
            this.myDirectoryNameCheckBox1.TabIndex = 0;
            this.myDirectoryNameCheckBox1.TabStop = false;
            this.myDirectoryNameCheckBox1.ThreeState = true;
            this.myDirectoryNameCheckBox1.UseVisualStyleBackColor = true;
            this.myDirectoryNameCheckBox1.Visible = false;
            // 
            // myDirectoryNameCheckBox2
            // 
            this.myDirectoryNameCheckBox2.AutoCheck = false;
            this.myDirectoryNameCheckBox2.AutoSize = true;
            this.myDirectoryNameCheckBox2.Location = new System.Drawing.Point(9, 48);
            this.myDirectoryNameCheckBox2.Name = "myDirectoryNameCheckBox2";
            this.myDirectoryNameCheckBox2.Size = new System.Drawing.Size(15, 14);
            this.myDirectoryNameCheckBox2.TabIndex = 1;
            this.myDirectoryNameCheckBox2.TabStop = false;
            this.myDirectoryNameCheckBox2.ThreeState = true;
            this.myDirectoryNameCheckBox2.UseVisualStyleBackColor = true;
            this.myDirectoryNameCheckBox2.Visible = false;
            // 
            // myDirectoryNameCheckBox3
            // 
            this.myDirectoryNameCheckBox3.AutoCheck = false;
            this.myDirectoryNameCheckBox3.AutoSize = true;
            this.myDirectoryNameCheckBox3.Location = new System.Drawing.Point(9, 74);
            this.myDirectoryNameCheckBox3.Name = "myDirectoryNameCheckBox3";
            this.myDirectoryNameCheckBox3.Size = new System.Drawing.Size(15, 14);
            this.myDirectoryNameCheckBox3.TabIndex = 2;
            this.myDirectoryNameCheckBox3.TabStop = false;
            this.myDirectoryNameCheckBox3.ThreeState = true;
            this.myDirectoryNameCheckBox3.UseVisualStyleBackColor = false;
            this.myDirectoryNameCheckBox3.Visible = false;
            // 
            // myDirectoryNameCheckBox4
            // 
            this.myDirectoryNameCheckBox4.AutoCheck = false;
            this.myDirectoryNameCheckBox4.AutoSize = true;
            this.myDirectoryNameCheckBox4.Location = new System.Drawing.Point(9, 100);
            this.myDirectoryNameCheckBox4.Name = "myDirectoryNameCheckBox4";
            this.myDirectoryNameCheckBox4.Size = new System.Drawing.Size(15, 14);
            this.myDirectoryNameCheckBox4.TabIndex = 3;
            this.myDirectoryNameCheckBox4.TabStop = false;
            this.myDirectoryNameCheckBox4.ThreeState = true;
            this.myDirectoryNameCheckBox4.UseVisualStyleBackColor = true;
            this.myDirectoryNameCheckBox4.Visible = false;
            // 
            // myDirectoryNameCheckBox5
            // 
            this.myDirectoryNameCheckBox5.AutoCheck = false;
            this.myDirectoryNameCheckBox5.AutoSize = true;
            this.myDirectoryNameCheckBox5.Location = new System.Drawing.Point(9, 126);
            this.myDirectoryNameCheckBox5.Name = "myDirectoryNameCheckBox5";
            this.myDirectoryNameCheckBox5.Size = new System.Drawing.Size(15, 14);
            this.myDirectoryNameCheckBox5.TabIndex = 4;
            this.myDirectoryNameCheckBox5.TabStop = false;
            this.myDirectoryNameCheckBox5.ThreeState = true;
            this.myDirectoryNameCheckBox5.UseVisualStyleBackColor = true;
            this.myDirectoryNameCheckBox5.Visible = false;
            // 
            // myDirectoryNameFilter1
            // 
            this.myDirectoryNameFilter1.Location = new System.Drawing.Point(29, 19);
            this.myDirectoryNameFilter1.Name = "myDirectoryNameFilter1";
            this.myDirectoryNameFilter1.Size = new System.Drawing.Size(201, 20);
            this.myDirectoryNameFilter1.TabIndex = 0;
            // 
            // myDirectoryNameFilter2
            // 
            this.myDirectoryNameFilter2.Location = new System.Drawing.Point(29, 45);
            this.myDirectoryNameFilter2.Name = "myDirectoryNameFilter2";
            this.myDirectoryNameFilter2.Size = new System.Drawing.Size(201, 20);
            this.myDirectoryNameFilter2.TabIndex = 1;
            // 
            // myDirectoryNameFilter3
            // 
            this.myDirectoryNameFilter3.Location = new System.Drawing.Point(29, 71);
            this.myDirectoryNameFilter3.Name = "myDirectoryNameFilter3";
            this.myDirectoryNameFilter3.Size = new System.Drawing.Size(201, 20);
            this.myDirectoryNameFilter3.TabIndex = 2;
            // 
            // myDirectoryNameFilter4
            // 
            this.myDirectoryNameFilter4.Location = new System.Drawing.Point(29, 97);
            this.myDirectoryNameFilter4.Name = "myDirectoryNameFilter4";
            this.myDirectoryNameFilter4.Size = new System.Drawing.Size(201, 20);
            this.myDirectoryNameFilter4.TabIndex = 3;
            // 
            // myDirectoryNameFilter5
            // 
            this.myDirectoryNameFilter5.Location = new System.Drawing.Point(29, 123);
            this.myDirectoryNameFilter5.Name = "myDirectoryNameFilter5";
            this.myDirectoryNameFilter5.Size = new System.Drawing.Size(201, 20);
            this.myDirectoryNameFilter5.TabIndex = 4;
            // 
            // myFileNameGroupBox
            // 
            this.myFileNameGroupBox.Controls.Add(this.myFileNameCheckBox1);
            this.myFileNameGroupBox.Controls.Add(this.myFileNameCheckBox2);
            this.myFileNameGroupBox.Controls.Add(this.myFileNameCheckBox3);
            this.myFileNameGroupBox.Controls.Add(this.myFileNameCheckBox4);
            this.myFileNameGroupBox.Controls.Add(this.myFileNameCheckBox5);
            this.myFileNameGroupBox.Controls.Add(this.myFileNameFilter1);
            this.myFileNameGroupBox.Controls.Add(this.myFileNameFilter2);
            this.myFileNameGroupBox.Controls.Add(this.myFileNameFilter3);
            this.myFileNameGroupBox.Controls.Add(this.myFileNameFilter4);
            this.myFileNameGroupBox.Controls.Add(this.myFileNameFilter5);
            this.myFileNameGroupBox.Location = new System.Drawing.Point(250, 40);
            this.myFileNameGroupBox.Name = "myFileNameGroupBox";
            this.myFileNameGroupBox.Size = new System.Drawing.Size(180, 153);
            this.myFileNameGroupBox.TabIndex = 4;
            this.myFileNameGroupBox.TabStop = false;
            this.myFileNameGroupBox.Text = "File Name Filters";
            // 
            // myFileNameCheckBox1
            // 
            this.myFileNameCheckBox1.AutoCheck = false;
            this.myFileNameCheckBox1.AutoSize = true;
            this.myFileNameCheckBox1.Location = new System.Drawing.Point(9, 22);
            this.myFileNameCheckBox1.Name = "myFileNameCheckBox1";
            this.myFileNameCheckBox1.Size = new System.Drawing.Size(15, 14);
            this.myFileNameCheckBox1.TabIndex = 0;
            this.myFileNameCheckBox1.TabStop = false;
            this.myFileNameCheckBox1.ThreeState = true;
            this.myFileNameCheckBox1.UseVisualStyleBackColor = true;
            this.myFileNameCheckBox1.Visible = false;
            // 
            // myFileNameCheckBox2
            // 
            this.myFileNameCheckBox2.AutoCheck = false;
            this.myFileNameCheckBox2.AutoSize = true;
            this.myFileNameCheckBox2.Location = new System.Drawing.Point(9, 48);
            this.myFileNameCheckBox2.Name = "myFileNameCheckBox2";
            this.myFileNameCheckBox2.Size = new System.Drawing.Size(15, 14);
            this.myFileNameCheckBox2.TabIndex = 1;
            this.myFileNameCheckBox2.TabStop = false;
            this.myFileNameCheckBox2.ThreeState = true;
            this.myFileNameCheckBox2.UseVisualStyleBackColor = true;
            this.myFileNameCheckBox2.Visible = false;
            // 
            // myFileNameCheckBox3
            // 
            this.myFileNameCheckBox3.AutoCheck = false;
            this.myFileNameCheckBox3.AutoSize = true;
            this.myFileNameCheckBox3.Location = new System.Drawing.Point(9, 74);
            this.myFileNameCheckBox3.Name = "myFileNameCheckBox3";
            this.myFileNameCheckBox3.Size = new System.Drawing.Size(15, 14);
            this.myFileNameCheckBox3.TabIndex = 2;
            this.myFileNameCheckBox3.TabStop = false;
            this.myFileNameCheckBox3.ThreeState = true;
            this.myFileNameCheckBox3.UseVisualStyleBackColor = false;
            this.myFileNameCheckBox3.Visible = false;
            // 
            // myFileNameCheckBox4
            // 
            this.myFileNameCheckBox4.AutoCheck = false;
            this.myFileNameCheckBox4.AutoSize = true;
            this.myFileNameCheckBox4.Location = new System.Drawing.Point(9, 100);
            this.myFileNameCheckBox4.Name = "myFileNameCheckBox4";
            this.myFileNameCheckBox4.Size = new System.Drawing.Size(15, 14);
            this.myFileNameCheckBox4.TabIndex = 3;
            this.myFileNameCheckBox4.TabStop = false;
            this.myFileNameCheckBox4.ThreeState = true;
            this.myFileNameCheckBox4.UseVisualStyleBackColor = true;
            this.myFileNameCheckBox4.Visible = false;
            // 
            // myFileNameCheckBox5
            // 
            this.myFileNameCheckBox5.AutoCheck = false;
            this.myFileNameCheckBox5.AutoSize = true;
            this.myFileNameCheckBox5.Location = new System.Drawing.Point(9, 126);
            this.myFileNameCheckBox5.Name = "myFileNameCheckBox5";
            this.myFileNameCheckBox5.Size = new System.Drawing.Size(15, 14);
            this.myFileNameCheckBox5.TabIndex = 4;
            this.myFileNameCheckBox5.TabStop = false;
            this.myFileNameCheckBox5.ThreeState = true;
            this.myFileNameCheckBox5.UseVisualStyleBackColor = true;
            this.myFileNameCheckBox5.Visible = false;
            // 
            // myFileNameFilter1
            // 
            this.myFileNameFilter1.Location = new System.Drawing.Point(29, 19);
            this.myFileNameFilter1.Name = "myFileNameFilter1";
            this.myFileNameFilter1.Size = new System.Drawing.Size(142, 20);
            this.myFileNameFilter1.TabIndex = 0;
            // 
            // myFileNameFilter2
            // 
            this.myFileNameFilter2.Location = new System.Drawing.Point(29, 45);
            this.myFileNameFilter2.Name = "myFileNameFilter2";
            this.myFileNameFilter2.Size = new System.Drawing.Size(142, 20);
            this.myFileNameFilter2.TabIndex = 1;
            // 
            // myFileNameFilter3
            // 
            this.myFileNameFilter3.Location = new System.Drawing.Point(29, 71);
            this.myFileNameFilter3.Name = "myFileNameFilter3";
            this.myFileNameFilter3.Size = new System.Drawing.Size(142, 20);
            this.myFileNameFilter3.TabIndex = 2;
            // 
            // myFileNameFilter4
            // 
            this.myFileNameFilter4.Location = new System.Drawing.Point(29, 97);
            this.myFileNameFilter4.Name = "myFileNameFilter4";
            this.myFileNameFilter4.Size = new System.Drawing.Size(142, 20);
            this.myFileNameFilter4.TabIndex = 3;
            // 
            // myFileNameFilter5
            // 
            this.myFileNameFilter5.Location = new System.Drawing.Point(29, 123);
            this.myFileNameFilter5.Name = "myFileNameFilter5";
            this.myFileNameFilter5.Size = new System.Drawing.Size(142, 20);
            this.myFileNameFilter5.TabIndex = 4;
            // 
            // myFileExtensionGroupBox
            // 
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionCheckBox1);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionCheckBox2);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionCheckBox3);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionCheckBox4);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionCheckBox5);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionCheckBox6);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionCheckBox7);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionFilter1);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionFilter2);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionFilter3);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionFilter4);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionFilter5);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionFilter6);
            this.myFileExtensionGroupBox.Controls.Add(this.myFileExtensionFilter7);
            this.myFileExtensionGroupBox.Location = new System.Drawing.Point(435, 40);
            this.myFileExtensionGroupBox.Name = "myFileExtensionGroupBox";
            this.myFileExtensionGroupBox.Size = new System.Drawing.Size(95, 205);
            this.myFileExtensionGroupBox.TabIndex = 5;
            this.myFileExtensionGroupBox.TabStop = false;
            this.myFileExtensionGroupBox.Text = "File Extensions";
            // 
            // myFileExtensionCheckBox1
            // 
            this.myFileExtensionCheckBox1.AutoCheck = false;
            this.myFileExtensionCheckBox1.AutoSize = true;
            this.myFileExtensionCheckBox1.Location = new System.Drawing.Point(9, 22);
            this.myFileExtensionCheckBox1.Name = "myFileExtensionCheckBox1";
            this.myFileExtensionCheckBox1.Size = new System.Drawing.Size(15, 14);
            this.myFileExtensionCheckBox1.TabIndex = 0;
            this.myFileExtensionCheckBox1.TabStop = false;
            this.myFileExtensionCheckBox1.ThreeState = true;
            this.myFileExtensionCheckBox1.UseVisualStyleBackColor = true;
            this.myFileExtensionCheckBox1.Visible = false;
            // 
            // myFileExtensionCheckBox2
            // 
            this.myFileExtensionCheckBox2.AutoCheck = false;
            this.myFileExtensionCheckBox2.AutoSize = true;
            this.myFileExtensionCheckBox2.Location = new System.Drawing.Point(9, 48);
            this.myFileExtensionCheckBox2.Name = "myFileExtensionCheckBox2";
            this.myFileExtensionCheckBox2.Size = new System.Drawing.Size(15, 14);
            this.myFileExtensionCheckBox2.TabIndex = 1;
            this.myFileExtensionCheckBox2.TabStop = false;
            this.myFileExtensionCheckBox2.ThreeState = true;
            this.myFileExtensionCheckBox2.UseVisualStyleBackColor = true;
            this.myFileExtensionCheckBox2.Visible = false;
            // 
            // myFileExtensionCheckBox3
            // 
            this.myFileExtensionCheckBox3.AutoCheck = false;
            this.myFileExtensionCheckBox3.AutoSize = true;
            this.myFileExtensionCheckBox3.Location = new System.Drawing.Point(9, 74);
            this.myFileExtensionCheckBox3.Name = "myFileExtensionCheckBox3";
            this.myFileExtensionCheckBox3.Size = new System.Drawing.Size(15, 14);
            this.myFileExtensionCheckBox3.TabIndex = 2;
            this.myFileExtensionCheckBox3.TabStop = false;
            this.myFileExtensionCheckBox3.ThreeState = true;
            this.myFileExtensionCheckBox3.UseVisualStyleBackColor = false;
            this.myFileExtensionCheckBox3.Visible = false;
            // 
            // myFileExtensionCheckBox4
            // 
            this.myFileExtensionCheckBox4.AutoCheck = false;
            this.myFileExtensionCheckBox4.AutoSize = true;
            this.myFileExtensionCheckBox4.Location = new System.Drawing.Point(9, 100);
            this.myFileExtensionCheckBox4.Name = "myFileExtensionCheckBox4";
            this.myFileExtensionCheckBox4.Size = new System.Drawing.Size(15, 14);
            this.myFileExtensionCheckBox4.TabIndex = 3;
            this.myFileExtensionCheckBox4.TabStop = false;
            this.myFileExtensionCheckBox4.ThreeState = true;
            this.myFileExtensionCheckBox4.UseVisualStyleBackColor = true;
            this.myFileExtensionCheckBox4.Visible = false;
            // 
            // myFileExtensionCheckBox5
            // 
            this.myFileExtensionCheckBox5.AutoCheck = false;
            this.myFileExtensionCheckBox5.AutoSize = true;
            this.myFileExtensionCheckBox5.Location = new System.Drawing.Point(9, 126);
            this.myFileExtensionCheckBox5.Name = "myFileExtensionCheckBox5";
            this.myFileExtensionCheckBox5.Size = new System.Drawing.Size(15, 14);
            this.myFileExtensionCheckBox5.TabIndex = 4;
            this.myFileExtensionCheckBox5.TabStop = false;
            this.myFileExtensionCheckBox5.ThreeState = true;
            this.myFileExtensionCheckBox5.UseVisualStyleBackColor = true;
            this.myFileExtensionCheckBox5.Visible = false;
            // 
            // myFileExtensionCheckBox6
            // 
            this.myFileExtensionCheckBox6.AutoCheck = false;
            this.myFileExtensionCheckBox6.AutoSize = true;
            this.myFileExtensionCheckBox6.Location = new System.Drawing.Point(9, 152);
            this.myFileExtensionCheckBox6.Name = "myFileExtensionCheckBox6";
            this.myFileExtensionCheckBox6.Size = new System.Drawing.Size(15, 14);
            this.myFileExtensionCheckBox6.TabIndex = 5;
            this.myFileExtensionCheckBox6.TabStop = false;
            this.myFileExtensionCheckBox6.ThreeState = true;
            this.myFileExtensionCheckBox6.UseVisualStyleBackColor = true;
            this.myFileExtensionCheckBox6.Visible = false;
            // 
            // myFileExtensionCheckBox7
            // 
            this.myFileExtensionCheckBox7.AutoCheck = false;
            this.myFileExtensionCheckBox7.AutoSize = true;
            this.myFileExtensionCheckBox7.Location = new System.Drawing.Point(9, 178);
            this.myFileExtensionCheckBox7.Name = "myFileExtensionCheckBox7";
            this.myFileExtensionCheckBox7.Size = new System.Drawing.Size(15, 14);
            this.myFileExtensionCheckBox7.TabIndex = 6;
            this.myFileExtensionCheckBox7.TabStop = false;
            this.myFileExtensionCheckBox7.ThreeState = true;
            this.myFileExtensionCheckBox7.UseVisualStyleBackColor = true;
            this.myFileExtensionCheckBox7.Visible = false;
            // 
            // myFileExtensionFilter1
            // 
            this.myFileExtensionFilter1.Location = new System.Drawing.Point(28, 19);
            this.myFileExtensionFilter1.Name = "myFileExtensionFilter1";
            this.myFileExtensionFilter1.Size = new System.Drawing.Size(59, 20);
            this.myFileExtensionFilter1.TabIndex = 0;
            // 
            // myFileExtensionFilter2
            // 
            this.myFileExtensionFilter2.Location = new System.Drawing.Point(28, 45);
            this.myFileExtensionFilter2.Name = "myFileExtensionFilter2";
            this.myFileExtensionFilter2.Size = new System.Drawing.Size(59, 20);
            this.myFileExtensionFilter2.TabIndex = 1;
            // 
            // myFileExtensionFilter3
            // 
            this.myFileExtensionFilter3.Location = new System.Drawing.Point(28, 71);
            this.myFileExtensionFilter3.Name = "myFileExtensionFilter3";
            this.myFileExtensionFilter3.Size = new System.Drawing.Size(59, 20);
            this.myFileExtensionFilter3.TabIndex = 2;
            // 
            // myFileExtensionFilter4
            // 
            this.myFileExtensionFilter4.Location = new System.Drawing.Point(28, 97);
            this.myFileExtensionFilter4.Name = "myFileExtensionFilter4";
            this.myFileExtensionFilter4.Size = new System.Drawing.Size(59, 20);
            this.myFileExtensionFilter4.TabIndex = 3;
            // 
            // myFileExtensionFilter5
            // 
            this.myFileExtensionFilter5.Location = new System.Drawing.Point(28, 123);
            this.myFileExtensionFilter5.Name = "myFileExtensionFilter5";
            this.myFileExtensionFilter5.Size = new System.Drawing.Size(59, 20);
            this.myFileExtensionFilter5.TabIndex = 4;
            // 
            // myFileExtensionFilter6
            // 
            this.myFileExtensionFilter6.Location = new System.Drawing.Point(28, 149);
            this.myFileExtensionFilter6.Name = "myFileExtensionFilter6";
            this.myFileExtensionFilter6.Size = new System.Drawing.Size(59, 20);
            this.myFileExtensionFilter6.TabIndex = 10;
            // 
            // myFileExtensionFilter7
            // 
            this.myFileExtensionFilter7.Location = new System.Drawing.Point(28, 175);
            this.myFileExtensionFilter7.Name = "myFileExtensionFilter7";
            this.myFileExtensionFilter7.Size = new System.Drawing.Size(59, 20);
            this.myFileExtensionFilter7.TabIndex = 12;
            // 
            // myExcludeHiddenAndSystemFiles
            // 
            this.myExcludeHiddenAndSystemFiles.AutoCheck = false;
            this.myExcludeHiddenAndSystemFiles.AutoSize = true;
            this.myExcludeHiddenAndSystemFiles.Location = new System.Drawing.Point(16, 202);
            this.myExcludeHiddenAndSystemFiles.Name = "myExcludeHiddenAndSystemFiles";
            this.myExcludeHiddenAndSystemFiles.Size = new System.Drawing.Size(175, 17);
            this.myExcludeHiddenAndSystemFiles.TabIndex = 6;
            this.myExcludeHiddenAndSystemFiles.Text = "Exclude hidden and system files";
            this.myExcludeHiddenAndSystemFiles.UseVisualStyleBackColor = true;
            // 
            // myExcludeFilesWithoutExtensions
            // 
            this.myExcludeFilesWithoutExtensions.AutoCheck = false;
            this.myExcludeFilesWithoutExtensions.AutoSize = true;
            this.myExcludeFilesWithoutExtensions.Location = new System.Drawing.Point(16, 223);
            this.myExcludeFilesWithoutExtensions.Name = "myExcludeFilesWithoutExtensions";
            this.myExcludeFilesWithoutExtensions.Size = new System.Drawing.Size(174, 17);
            this.myExcludeFilesWithoutExtensions.TabIndex = 7;
            this.myExcludeFilesWithoutExtensions.Text = "Exclude files without extensions";
            this.myExcludeFilesWithoutExtensions.UseVisualStyleBackColor = true;
            // 
            // myAllowPartialMatch
            // 
            this.myAllowPartialMatch.AutoCheck = false;
            this.myAllowPartialMatch.AutoSize = true;
            this.myAllowPartialMatch.Location = new System.Drawing.Point(260, 202);
            this.myAllowPartialMatch.Name = "myAllowPartialMatch";
            this.myAllowPartialMatch.Size = new System.Drawing.Size(113, 17);
            this.myAllowPartialMatch.TabIndex = 8;
            this.myAllowPartialMatch.Text = "Allow partial match";
            this.myAllowPartialMatch.UseVisualStyleBackColor = true;
            // 
            // myMatchStartOfText
            // 
            this.myMatchStartOfText.AutoCheck = false;
            this.myMatchStartOfText.AutoSize = true;
            this.myMatchStartOfText.Location = new System.Drawing.Point(260, 223);
            this.myMatchStartOfText.Name = "myMatchStartOfText";
            this.myMatchStartOfText.Size = new System.Drawing.Size(110, 17);
            this.myMatchStartOfText.TabIndex = 9;
            this.myMatchStartOfText.Text = "Match start of text";
            this.myMatchStartOfText.UseVisualStyleBackColor = true;
            // 
            // myHyperTextLabel
            // 
            this.myHyperTextLabel.AutoSize = true;
            this.myHyperTextLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.myHyperTextLabel.ForeColor = System.Drawing.Color.Blue;
            this.myHyperTextLabel.Location = new System.Drawing.Point(33, 256);
            this.myHyperTextLabel.Name = "myHyperTextLabel";
            this.myHyperTextLabel.Size = new System.Drawing.Size(71, 13);
            this.myHyperTextLabel.TabIndex = 10;
            this.myHyperTextLabel.Text = "Clear all filters";
            // 
            // myOkayButton
            // 
            this.myOkayButton.Enabled = false;
            this.myOkayButton.Location = new System.Drawing.Point(357, 253);
            this.myOkayButton.Name = "myOkayButton";
            this.myOkayButton.Size = new System.Drawing.Size(75, 23);
            this.myOkayButton.TabIndex = 11;
            this.myOkayButton.Text = "OK";
            this.myOkayButton.UseVisualStyleBackColor = true;
            // 
            // myCancelButton
            // 
            this.myCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.myCancelButton.Location = new System.Drawing.Point(450, 253);
            this.myCancelButton.Name = "myCancelButton";
            this.myCancelButton.Size = new System.Drawing.Size(75, 23);
            this.myCancelButton.TabIndex = 12;
            this.myCancelButton.Text = "Cancel";
            this.myCancelButton.UseVisualStyleBackColor = true;
            // 
            // DirectoryPathDialog
            // 
            this.AcceptButton = this.myOkayButton;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.myCancelButton;
            this.ClientSize = new System.Drawing.Size(535, 285);
            this.Controls.Add(this.myDirectoryPathLabel);
            this.Controls.Add(this.myDirectoryPathTextBox);
            this.Controls.Add(this.myOpenFolderDialogButton);
            this.Controls.Add(this.myDirectoryNameGroupBox);
            this.Controls.Add(this.myFileNameGroupBox);
            this.Controls.Add(this.myFileExtensionGroupBox);
            this.Controls.Add(this.myExcludeHiddenAndSystemFiles);
            this.Controls.Add(this.myExcludeFilesWithoutExtensions);
            this.Controls.Add(this.myAllowPartialMatch);
            this.Controls.Add(this.myMatchStartOfText);
            this.Controls.Add(this.myHyperTextLabel);
            this.Controls.Add(this.myOkayButton);
            this.Controls.Add(this.myCancelButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DirectoryPathDialog";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Directory Search";
            this.myDirectoryNameGroupBox.ResumeLayout(false);
            this.myDirectoryNameGroupBox.PerformLayout();
            this.myFileNameGroupBox.ResumeLayout(false);
            this.myFileNameGroupBox.PerformLayout();
            this.myFileExtensionGroupBox.ResumeLayout(false);
            this.myFileExtensionGroupBox.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }


        /// <summary>
        /// Maps every combination of check state, visibility, has-text and is-validating (3 × 2 × 2
        /// × 2 = 24 keys) to an action number from 1 to 24 for ChangeCheckBoxState. Lookups use
        /// freshly built keys, so CheckBoxStateKey must compare by its four values.
        /// </summary>
        internal Dictionary<CheckBoxStateKey, int> CheckBoxCheckStateMap { get; set; }

        /// <summary>
        /// Pairs each of the 17 filter text boxes with the check box on its row; the filter
        /// handlers index it directly, so a text box missing from it would throw
        /// KeyNotFoundException.
        /// </summary>
        internal Dictionary<TextBox, CheckBox> TextBoxToCheckBoxMap { get; set; }

        /// <summary>
        /// Assigned only in OkayButton_Click, so it is null until the user confirms.
        /// </summary>
        public DirectoryPathData DirectoryPathData { get; private set; }


        /// <summary>
        /// The order matters: the maps must exist before any handler that reads them runs, and
        /// handlers must be attached before Unpack so that loading text reveals the row check boxes
        /// and evaluates the path for the OK button.
        /// </summary>
        public DirectoryPathDialog(DirectoryPathData configuration)
        {
            InitializeComponent();
            InitializeMaps();
            InitializeEventHandlers();
            InitializeToolTips();
            // Setting texts here fires TextChanged, which enables OK if the stored path exists and
            // makes each loaded filter's check box visible.
            Unpack(configuration);
        }

        private void InitializeMaps()
        {
            CheckBoxCheckStateMap = CreateMap_CheckBoxInputOutputMap();
            TextBoxToCheckBoxMap = CreateMap_TextBoxToCheckBoxMap(this);
        }

        private void InitializeEventHandlers()
        {
            // Re-evaluates OK on every keystroke, while Validated normalises the path once focus
            // leaves.
            myDirectoryPathTextBox.TextChanged += DirectoryPathTextBox_TextChanged;
            myDirectoryPathTextBox.Validated += DirectoryPathTextBox_Validated;
            myOpenFolderDialogButton.Click += OpenFolderDialogButton_Click;
            myOkayButton.Click += OkayButton_Click;
            // All four options share one handler, which also enforces the partial-match
            // dependency.
            myExcludeHiddenAndSystemFiles.Click += RadioButton_Click;
            myExcludeFilesWithoutExtensions.Click += RadioButton_Click;
            myAllowPartialMatch.Click += RadioButton_Click;
            myMatchStartOfText.Click += RadioButton_Click;
            myHyperTextLabel.Click += HyperTextLabel_Click;
            myHyperTextLabel.MouseEnter += HyperTextLabel_MouseEnter;
            myHyperTextLabel.MouseLeave += HyperTextLabel_MouseLeave;
            // These helpers walk the group boxes' Controls and attach by type, so any check box or
            // text box placed in a filter group box is wired too.
            SetEventHandlers_CheckBoxClick(this, FilterCheckBox_Click);
            SetEventHandlers_CheckBoxPaint(this, FilterCheckBox_Paint);
            SetEventHandlers_TextBoxTextChanged(this, FilterTextBox_TextChanged);
            // Validating sets check-box visibility when focus leaves a filter; Validated, attached
            // only to extension boxes, normalises their text.
            SetEventHandlers_TextBoxValidating(this, FilterTextBox_Validating);
            SetEventHandlers_TextBoxValidated(this, FilterTextBox_Validated);
        }

        private void InitializeToolTips()
        {
            // The manager raises GroupBoxEvents for the group boxes registered below, and
            // ToolTipManager_GroupBoxEnter picks the message for each.
            myToolTipManager = new ToolTipManager();
            myToolTipManager.GroupBoxEvents += this.ToolTipManager_GroupBoxEnter;
            myToolTipManager.RegisterGroupBox(myDirectoryNameGroupBox, 110);
            myToolTipManager.RegisterGroupBox(myFileNameGroupBox, 90);
            myToolTipManager.RegisterGroupBox(myFileExtensionGroupBox, 80);
            // Only the first check box of each group carries the colour hint.
            myToolTipManager.SetToolTip(myDirectoryNameCheckBox1, "Blude to include. Red to exclude.");
            myToolTipManager.SetToolTip(myFileNameCheckBox1, "Blude to include. Red to exclude.");
            myToolTipManager.SetToolTip(myFileExtensionCheckBox1, "Blude to include. Red to exclude.");
            myToolTipManager.SetToolTip(myOpenFolderDialogButton, "Browse for Folder");
            myToolTipManager.SetToolTip(myOkayButton, "Start the Search");
        }


        /// <summary>
        /// Identifies the group box by reference and shows its hint; a sender that is none of the
        /// three shows nothing.
        /// </summary>
        private void ToolTipManager_GroupBoxEnter(object sender, System.EventArgs e)
        {
            GroupBox groupBox = (GroupBox)sender;
            if (groupBox == myDirectoryNameGroupBox)
            {
                string toolTipText = "Filter by directory names.";
                myToolTipManager.Show(toolTipText, groupBox, 20, 25, 1200);
            }
            else if (groupBox == myFileNameGroupBox)
            {
                string toolTipText = "Filter by file names.";
                myToolTipManager.Show(toolTipText, groupBox, 20, 25, 1200);
            }
            else if (groupBox == myFileExtensionGroupBox)
            {
                string toolTipText = "Filter by file extentions.";
                myToolTipManager.Show(toolTipText, groupBox, 20, 25, 1500);
            }
        }

        private void DirectoryPathTextBox_TextChanged(object sender, System.EventArgs e)
        {
            // Directory.Exists is false for empty, malformed or missing paths, so any of those
            // keeps OK disabled.
            bool isValid = Directory.Exists(myDirectoryPathTextBox.Text);
            if (isValid)
            {
                myOkayButton.Enabled = true;
            }
            else
            {
                myOkayButton.Enabled = false;
            }
        }

        private void DirectoryPathTextBox_Validated(object sender, EventArgs e)
        {
            // Rewrites an existing path to its absolute FullName: a root such as C:\ keeps its
            // separator, while C:\Temp\ loses its trailing separators and becomes C:\Temp. The
            // assignment fires TextChanged again, which checks the same directory once more.
            string text = myDirectoryPathTextBox.Text;
            bool isValid = Directory.Exists(text);
            if (isValid)
            {
                DirectoryInfo cleaner = new DirectoryInfo(text);
                // A root keeps its separator because trimming C:\ to C: would name the current
                // directory on that drive instead.
                if (cleaner.FullName == cleaner.Root.FullName)
                {
                    myDirectoryPathTextBox.Text = cleaner.FullName;
                }
                else
                {
                    string temp = cleaner.FullName;
                    // Strips every trailing separator, not just one, so a path ending in two
                    // separators is also cleaned.
                    while (temp.EndsWith(Path.DirectorySeparatorChar.ToString()))
                    {
                        temp = temp.Substring(0, temp.Length - 1);
                    }
                    myDirectoryPathTextBox.Text = temp;
                }
            }
        }

        /// <summary>
        /// Resets all four options and empties every filter text box; each emptied box fires
        /// TextChanged, which hides its check box but keeps its state (actions 4 to 6).
        /// </summary>
        private void HyperTextLabel_Click(object sender, EventArgs e)
        {
            myExcludeFilesWithoutExtensions.Checked = false;
            myExcludeHiddenAndSystemFiles.Checked = false;
            myAllowPartialMatch.Checked = false;
            myMatchStartOfText.Checked = false;
            foreach (Control control in myDirectoryNameGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    (control as TextBox).Text = null;
                }
            }
            foreach (Control control in myFileNameGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    (control as TextBox).Text = null;
                }
            }
            foreach (Control control in myFileExtensionGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    (control as TextBox).Text = null;
                }
            }
            // Forces Validating on the child controls, so hidden boxes that were Checked or
            // Indeterminate fall back to Unchecked (actions 14 and 15), leaving every row blank
            // and disabled.
            this.ValidateChildren();
        }

        private void HyperTextLabel_MouseEnter(object sender, System.EventArgs e)
        {
            this.Cursor = Cursors.Hand;
        }

        private void HyperTextLabel_MouseLeave(object sender, System.EventArgs e)
        {
            this.Cursor = Cursors.Default;
        }

        private void OkayButton_Click(object sender, EventArgs e)
        {
            // Pack runs before Close so the caller can read the result once ShowDialog returns OK.
            DirectoryPathData = Pack();
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Seeds the browser with the current text and writes the chosen folder back only on OK;
        /// that write fires TextChanged, which then enables the OK button.
        /// </summary>
        private void OpenFolderDialogButton_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
            folderBrowserDialog.Description = "Please select a directory to search. This utility will generate a list of files that match all given filters.";
            folderBrowserDialog.RootFolder = Environment.SpecialFolder.Desktop;
            folderBrowserDialog.ShowNewFolderButton = false;
            folderBrowserDialog.SelectedPath = myDirectoryPathTextBox.Text;
            DialogResult result = folderBrowserDialog.ShowDialog();
            if (result == DialogResult.OK)
            {
                myDirectoryPathTextBox.Text = folderBrowserDialog.SelectedPath;
            }
            folderBrowserDialog.Dispose();
        }

        private void RadioButton_Click(object sender, System.EventArgs e)
        {
            RadioButton radioButton = (RadioButton)sender;
            // Mono's RadioButton toggles itself on a click even with AutoCheck off.
            if (Type.GetType("Mono.Runtime") == null)
            {
                // Here the button does not change itself, so the click flips it; this is what lets
                // an option be turned off again.
                radioButton.Checked = !radioButton.Checked;
            }
            // Match start of text depends on partial match: clearing partial also clears start,
            // and checking start also checks partial, so a click never leaves start on by itself.
            if (radioButton == myAllowPartialMatch && !myAllowPartialMatch.Checked)
            {
                myMatchStartOfText.Checked = false;
            }
            if (radioButton == myMatchStartOfText && myMatchStartOfText.Checked)
            {
                myAllowPartialMatch.Checked = true;
            }
        }

        /// <summary>
        /// Cycles on each click: Unchecked (disabled) to Checked (include, blue) to Indeterminate
        /// (exclude, red) and back to Unchecked. AutoCheck is off, so this handler is the only way
        /// a click changes the state.
        /// </summary>
        private void FilterCheckBox_Click(object sender, System.EventArgs e)
        {
            CheckBox checkBox = (CheckBox)sender;
            var state = checkBox.CheckState;
            if (state == CheckState.Unchecked)
            {
                checkBox.CheckState = CheckState.Checked;
            }
            else if (state == CheckState.Checked)
            {
                checkBox.CheckState = CheckState.Indeterminate;
            }
            else
            {
                checkBox.CheckState = CheckState.Unchecked;
            }
        }

        /// <summary>
        /// Draws a filled square over the standard glyph so Checked shows blue and Indeterminate
        /// red; Unchecked keeps the default look.
        /// </summary>
        private void FilterCheckBox_Paint(object sender, PaintEventArgs e)
        {
            CheckBox checkBox = (CheckBox)sender;
            var state = checkBox.CheckState;
            if (state == CheckState.Checked)
            {
                PaintCheckBoxBlue(e.Graphics, e.ClipRectangle);
            }
            else if (state == CheckState.Indeterminate)
            {
                PaintCheckBoxRed(e.Graphics, e.ClipRectangle);
            }
        }

        /// <summary>
        /// Example: typing the first character into an empty row whose check box is hidden and
        /// Unchecked gives the key (Unchecked, hidden, has text, not validating), which is action 7
        /// and shows the box as Checked. Deleting the last character later gives action 4, 5 or 6,
        /// which hides the box while keeping its state.
        /// </summary>
        private void FilterTextBox_TextChanged(object sender, EventArgs e)
        {
            TextBox textBox = (TextBox)sender;
            CheckBox checkBox = TextBoxToCheckBoxMap[textBox];
            CheckBoxStateKey key = new CheckBoxStateKey(checkBox.CheckState, checkBox.Visible, (textBox.TextLength > 0), false);
            int newCheckBoxState = CheckBoxCheckStateMap[key];
            ChangeCheckBoxState(checkBox, newCheckBoxState);
        }

        /// <summary>
        /// Runs for extension text boxes only: ".txt" becomes "TXT" and "..Cs" becomes "CS".
        /// </summary>
        private void FilterTextBox_Validated(object sender, System.EventArgs e)
        {
            TextBox textBox = (TextBox)sender;
            if (textBox.TextLength == 0) // nothing to remove or make uppercase
            {
                return;
            }
            string text = textBox.Text;
            string modified = text;
            // IndexOf with start 0 and count 1 looks at the first character only; the length check
            // stops the loop once a text made only of periods is used up.
            while (modified.Length > 0 && modified.IndexOf(".", 0, 1) == 0) // remove all leading periods
            {
                modified = modified.Remove(0, 1);
            }
            modified = modified.ToUpperInvariant();

            if (modified == text) // no change, avoid potential recursion
            {
                return;
            }
            // Assigning fires TextChanged, so text made only of periods, such as "..", becomes
            // empty and hides its check box.
            textBox.Text = modified;
        }

        /// <summary>
        /// Runs when focus leaves any filter text box. With no text it hides the box and resets it
        /// to Unchecked (actions 16 to 18, or 14 and 15 if already hidden). With text it shows the
        /// box, and a visible Unchecked box becomes Checked (action 22). It never sets e.Cancel, so
        /// focus always moves on.
        /// </summary>
        private void FilterTextBox_Validating(object sender, CancelEventArgs e)
        {
            TextBox textBox = (TextBox)sender;
            CheckBox checkBox = TextBoxToCheckBoxMap[textBox];
            CheckBoxStateKey key = new CheckBoxStateKey(checkBox.CheckState, checkBox.Visible, (textBox.TextLength > 0), true);
            int newCheckBoxState = CheckBoxCheckStateMap[key];
            ChangeCheckBoxState(checkBox, newCheckBoxState);
        }

        /// <summary>
        /// Interprets the action numbers from CheckBoxCheckStateMap. Numbers 4 to 12 come from
        /// TextChanged keys and 13 to 24 from Validating keys, while 1 to 3, 11 to 13, 23 and 24
        /// match no branch and leave the box unchanged.
        /// </summary>
        private void ChangeCheckBoxState(CheckBox checkBox, int state)
        {
            if (state == 4 || state == 5 || state == 6)
            {
                // Text became empty: hide the box but keep its check state.
                checkBox.Visible = false;
            }
            else if (state == 7)
            {
                // Text appeared beside a hidden Unchecked box: show it and start it as an include
                // filter.
                checkBox.Visible = true;
                checkBox.CheckState = CheckState.Checked;
            }
            else if (state == 8 || state == 9)
            {
                // A hidden box that still holds an include or exclude state is revealed unchanged.
                checkBox.Visible = true;
            }
            else if (state == 10)
            {
                // Editing the text of a visible Unchecked row turns it back into an include
                // filter.
                checkBox.CheckState = CheckState.Checked;
            }
            else if (state == 14 || state == 15)
            {
                // Hidden and empty on validation: clear any leftover include or exclude state.
                checkBox.CheckState = CheckState.Unchecked;
            }
            else if (state == 16)
            {
                checkBox.Visible = false;
            }
            else if (state == 17 || state == 18)
            {
                // Empty when focus leaves: hide and reset, unlike the TextChanged case, which
                // keeps the state.
                checkBox.Visible = false;
                checkBox.CheckState = CheckState.Unchecked;
            }
            else if (state == 19)
            {
                checkBox.Visible = true;
                checkBox.CheckState = CheckState.Checked;
            }
            else if (state == 20 || state == 21)
            {
                checkBox.Visible = true;
            }
            else if (state == 22)
            {
                checkBox.CheckState = CheckState.Checked;
            }
        }


        /// <summary>
        /// Reads the controls into a new DirectoryPathData. Rows are visited in Controls order and
        /// empty text boxes are skipped, so text only in rows 2 and 4 yields two filters in that
        /// order. The row's check box picks the mode: Unchecked sets Enabled false, Indeterminate
        /// sets ExcludeOnMatch, and Checked keeps the FileFilter defaults.
        /// </summary>
        internal DirectoryPathData Pack()
        {
            var data = new DirectoryPathData();
            data.DirectoryPath = myDirectoryPathTextBox.Text;
            data.ExcludeHiddenOrSystemFiles = myExcludeHiddenAndSystemFiles.Checked;
            data.ExcludeFilesWithoutExtensions = myExcludeFilesWithoutExtensions.Checked;
            data.AllowPartialMatch = myAllowPartialMatch.Checked;
            data.MatchStartOfText = myMatchStartOfText.Checked;
            foreach (Control control in myDirectoryNameGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    TextBox textBox = (TextBox)control;
                    // An empty row produces no filter, whatever its check state.
                    if (textBox.TextLength > 0)
                    {
                        FileFilter filter = new FileFilter(FilterBy.DirectoryName, textBox.Text);
                        var state = TextBoxToCheckBoxMap[textBox].CheckState;
                        if (state == CheckState.Unchecked)
                        {
                            filter.Enabled = false;
                        }
                        else if (state == CheckState.Indeterminate)
                        {
                            filter.ExcludeOnMatch = true;
                        }
                        data.DirectoryNameFilters.Add(filter);
                    }
                }
            }
            foreach (Control control in myFileNameGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    TextBox textBox = (TextBox)control;
                    if (textBox.TextLength > 0)
                    {
                        FileFilter filter = new FileFilter(FilterBy.FileName, textBox.Text);
                        var state = TextBoxToCheckBoxMap[textBox].CheckState;
                        if (state == CheckState.Unchecked)
                        {
                            filter.Enabled = false;
                        }
                        else if (state == CheckState.Indeterminate)
                        {
                            filter.ExcludeOnMatch = true;
                        }
                        data.FileNameFilters.Add(filter);
                    }
                }
            }
            foreach (Control control in myFileExtensionGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    TextBox textBox = (TextBox)control;
                    if (textBox.TextLength > 0)
                    {
                        // Extension text is kept without its period, so "TXT" is stored as ".TXT".
                        FileFilter filter = new FileFilter(FilterBy.Extension, "." + textBox.Text);
                        var state = TextBoxToCheckBoxMap[textBox].CheckState;
                        if (state == CheckState.Unchecked)
                        {
                            filter.Enabled = false;
                        }
                        else if (state == CheckState.Indeterminate)
                        {
                            filter.ExcludeOnMatch = true;
                        }
                        data.FileExtensionFilters.Add(filter);
                    }
                }
            }
            return data;
        }

        /// <summary>
        /// Loads a configuration into the controls; the option flags are copied as stored, since
        /// the partial-match rule in RadioButton_Click applies only to clicks. Each filter list
        /// fills the first N rows of its group in list order, and a list longer than the group's 5,
        /// 5 or 7 rows empties the queue, so Dequeue throws InvalidOperationException.
        /// </summary>
        internal void Unpack(DirectoryPathData data)
        {
            // Fires DirectoryPathTextBox_TextChanged, enabling OK when the stored path still
            // exists.
            myDirectoryPathTextBox.Text = data.DirectoryPath;
            myExcludeHiddenAndSystemFiles.Checked = data.ExcludeHiddenOrSystemFiles;
            myExcludeFilesWithoutExtensions.Checked = data.ExcludeFilesWithoutExtensions;
            myAllowPartialMatch.Checked = data.AllowPartialMatch;
            myMatchStartOfText.Checked = data.MatchStartOfText;

            Queue<CheckBox> checkBoxes = new Queue<CheckBox>();
            Queue<TextBox> textBoxes = new Queue<TextBox>();
            // Controls holds the check boxes before the text boxes, so each queue receives rows 1
            // to N of its kind in matching order.
            foreach (Control control in myDirectoryNameGroupBox.Controls)
            {
                if (control is CheckBox && checkBoxes.Count < data.DirectoryNameFilters.Count)
                {
                    checkBoxes.Enqueue((CheckBox)control);
                }
                else if (control is TextBox && textBoxes.Count < data.DirectoryNameFilters.Count)
                {
                    textBoxes.Enqueue((TextBox)control);
                }
            }
            foreach (var filter in data.DirectoryNameFilters)
            {
                CheckBox checkBox = checkBoxes.Dequeue();
                TextBox textBox = textBoxes.Dequeue();
                // Assigning text fires TextChanged, which shows the row's check box as Checked
                // (action 7); the branch below then sets the stored mode.
                textBox.Text = filter.FilterText;
                // ExcludeOnMatch takes precedence over Enabled, reversing Pack's mapping from
                // check state to flags.
                if (filter.ExcludeOnMatch)
                {
                    checkBox.CheckState = CheckState.Indeterminate;
                }
                else if (filter.Enabled)
                {
                    checkBox.CheckState = CheckState.Checked;
                }
                else
                {
                    checkBox.CheckState = CheckState.Unchecked;
                }
            }

            // The queues are reused for the next group; one element was dequeued per filter, so
            // the clear only matters if a group had spare rows enqueued.
            checkBoxes.Clear();
            textBoxes.Clear();
            foreach (Control control in myFileNameGroupBox.Controls)
            {
                if (control is CheckBox && checkBoxes.Count < data.FileNameFilters.Count)
                {
                    checkBoxes.Enqueue((CheckBox)control);
                }
                else if (control is TextBox && textBoxes.Count < data.FileNameFilters.Count)
                {
                    textBoxes.Enqueue((TextBox)control);
                }
            }
            foreach (var filter in data.FileNameFilters)
            {
                CheckBox checkBox = checkBoxes.Dequeue();
                TextBox textBox = textBoxes.Dequeue();
                textBox.Text = filter.FilterText;
                if (filter.ExcludeOnMatch)
                {
                    checkBox.CheckState = CheckState.Indeterminate;
                }
                else if (filter.Enabled)
                {
                    checkBox.CheckState = CheckState.Checked;
                }
                else
                {
                    checkBox.CheckState = CheckState.Unchecked;
                }
            }

            checkBoxes.Clear();
            textBoxes.Clear();
            foreach (Control control in myFileExtensionGroupBox.Controls)
            {
                if (control is CheckBox && checkBoxes.Count < data.FileExtensionFilters.Count)
                {
                    checkBoxes.Enqueue((CheckBox)control);
                }
                else if (control is TextBox && textBoxes.Count < data.FileExtensionFilters.Count)
                {
                    textBoxes.Enqueue((TextBox)control);
                }
            }
            foreach (var filter in data.FileExtensionFilters)
            {
                CheckBox checkBox = checkBoxes.Dequeue();
                TextBox textBox = textBoxes.Dequeue();
                textBox.Text = filter.FilterText;
                // Stored extensions carry the period Pack added, so ".TXT" is shown as "TXT"; the
                // direct call is needed because Validated fires only on focus changes.
                FilterTextBox_Validated(textBox, System.EventArgs.Empty); // strip leading periods and make uppercase
                if (filter.ExcludeOnMatch)
                {
                    checkBox.CheckState = CheckState.Indeterminate;
                }
                else if (filter.Enabled)
                {
                    checkBox.CheckState = CheckState.Checked;
                }
                else
                {
                    checkBox.CheckState = CheckState.Unchecked;
                }
            }
        }


        /// <summary>
        /// Insets from the clip rectangle's corner; for a full 15 × 14 repaint this fills a 9 × 9
        /// square at (2, 2).
        /// </summary>
        private static void PaintCheckBoxBlue(Graphics graphics, Rectangle surface)
        {
            Rectangle rectangle = new Rectangle(surface.X + 2, surface.Y + 2, surface.Width - 6, surface.Height - 5);
            graphics.FillRectangle(Brushes.Blue, rectangle);
        }

        /// <summary>
        /// Same geometry as the blue square, in red.
        /// </summary>
        private static void PaintCheckBoxRed(Graphics graphics, Rectangle surface)
        {
            Rectangle rectangle = new Rectangle(surface.X + 2, surface.Y + 2, surface.Width - 6, surface.Height - 5);
            graphics.FillRectangle(Brushes.Red, rectangle);
        }


        /// <summary>
        /// Keys come in blocks of three check states, and visible, has-text and validating act as
        /// binary digits worth 1, 2 and 4. So the value is the state's position (1 to 3) plus 3 ×
        /// (visible + 2 × hasText + 4 × validating). Example: (Checked, visible, no text,
        /// validating) = 2 + 3 × (1 + 0 + 4) = 17.
        /// </summary>
        private static Dictionary<CheckBoxStateKey, int> CreateMap_CheckBoxInputOutputMap()
        {
            var map = new Dictionary<CheckBoxStateKey, int>();
            map.Add(new CheckBoxStateKey(CheckState.Unchecked, false, false, false), 1);
            map.Add(new CheckBoxStateKey(CheckState.Checked, false, false, false), 2);
            map.Add(new CheckBoxStateKey(CheckState.Indeterminate, false, false, false), 3);

            map.Add(new CheckBoxStateKey(CheckState.Unchecked, true, false, false), 4);
            map.Add(new CheckBoxStateKey(CheckState.Checked, true, false, false), 5);
            map.Add(new CheckBoxStateKey(CheckState.Indeterminate, true, false, false), 6);

            map.Add(new CheckBoxStateKey(CheckState.Unchecked, false, true, false), 7);
            map.Add(new CheckBoxStateKey(CheckState.Checked, false, true, false), 8);
            map.Add(new CheckBoxStateKey(CheckState.Indeterminate, false, true, false), 9);

            map.Add(new CheckBoxStateKey(CheckState.Unchecked, true, true, false), 10);
            map.Add(new CheckBoxStateKey(CheckState.Checked, true, true, false), 11);
            map.Add(new CheckBoxStateKey(CheckState.Indeterminate, true, true, false), 12);

            map.Add(new CheckBoxStateKey(CheckState.Unchecked, false, false, true), 13);
            map.Add(new CheckBoxStateKey(CheckState.Checked, false, false, true), 14);
            map.Add(new CheckBoxStateKey(CheckState.Indeterminate, false, false, true), 15);

            map.Add(new CheckBoxStateKey(CheckState.Unchecked, true, false, true), 16);
            map.Add(new CheckBoxStateKey(CheckState.Checked, true, false, true), 17);
            map.Add(new CheckBoxStateKey(CheckState.Indeterminate, true, false, true), 18);

            map.Add(new CheckBoxStateKey(CheckState.Unchecked, false, true, true), 19);
            map.Add(new CheckBoxStateKey(CheckState.Checked, false, true, true), 20);
            map.Add(new CheckBoxStateKey(CheckState.Indeterminate, false, true, true), 21);

            map.Add(new CheckBoxStateKey(CheckState.Unchecked, true, true, true), 22);
            map.Add(new CheckBoxStateKey(CheckState.Checked, true, true, true), 23);
            map.Add(new CheckBoxStateKey(CheckState.Indeterminate, true, true, true), 24);
            return map;
        }

        /// <summary>
        /// Row i's text box pairs with row i's check box in each group; every filter handler
        /// depends on this one-to-one table.
        /// </summary>
        private static Dictionary<TextBox, CheckBox> CreateMap_TextBoxToCheckBoxMap(DirectoryPathDialog form)
        {
            var map = new Dictionary<TextBox, CheckBox>();
            map.Add(form.myDirectoryNameFilter1, form.myDirectoryNameCheckBox1);
            map.Add(form.myDirectoryNameFilter2, form.myDirectoryNameCheckBox2);
            map.Add(form.myDirectoryNameFilter3, form.myDirectoryNameCheckBox3);
            map.Add(form.myDirectoryNameFilter4, form.myDirectoryNameCheckBox4);
            map.Add(form.myDirectoryNameFilter5, form.myDirectoryNameCheckBox5);

            map.Add(form.myFileNameFilter1, form.myFileNameCheckBox1);
            map.Add(form.myFileNameFilter2, form.myFileNameCheckBox2);
            map.Add(form.myFileNameFilter3, form.myFileNameCheckBox3);
            map.Add(form.myFileNameFilter4, form.myFileNameCheckBox4);
            map.Add(form.myFileNameFilter5, form.myFileNameCheckBox5);

            map.Add(form.myFileExtensionFilter1, form.myFileExtensionCheckBox1);
            map.Add(form.myFileExtensionFilter2, form.myFileExtensionCheckBox2);
            map.Add(form.myFileExtensionFilter3, form.myFileExtensionCheckBox3);
            map.Add(form.myFileExtensionFilter4, form.myFileExtensionCheckBox4);
            map.Add(form.myFileExtensionFilter5, form.myFileExtensionCheckBox5);
            map.Add(form.myFileExtensionFilter6, form.myFileExtensionCheckBox6);
            map.Add(form.myFileExtensionFilter7, form.myFileExtensionCheckBox7);
            return map;
        }

        /// <summary>
        /// Attaches by type across all three group boxes, so the click cycle applies to every
        /// filter check box.
        /// </summary>
        private static void SetEventHandlers_CheckBoxClick(DirectoryPathDialog form, EventHandler handler)
        {
            foreach (Control control in form.myDirectoryNameGroupBox.Controls)
            {
                if (control is CheckBox)
                {
                    (control as CheckBox).Click += handler;
                }
            }
            foreach (Control control in form.myFileNameGroupBox.Controls)
            {
                if (control is CheckBox)
                {
                    (control as CheckBox).Click += handler;
                }
            }
            foreach (Control control in form.myFileExtensionGroupBox.Controls)
            {
                if (control is CheckBox)
                {
                    (control as CheckBox).Click += handler;
                }
            }
        }


        /// <summary>
        /// Every filter check box gets the custom colour painting.
        /// </summary>
        private static void SetEventHandlers_CheckBoxPaint(DirectoryPathDialog form, PaintEventHandler handler)
        {
            foreach (Control control in form.myDirectoryNameGroupBox.Controls)
            {
                if (control is CheckBox)
                {
                    (control as CheckBox).Paint += handler;
                }
            }
            foreach (Control control in form.myFileNameGroupBox.Controls)
            {
                if (control is CheckBox)
                {
                    (control as CheckBox).Paint += handler;
                }
            }
            foreach (Control control in form.myFileExtensionGroupBox.Controls)
            {
                if (control is CheckBox)
                {
                    (control as CheckBox).Paint += handler;
                }
            }
        }


        /// <summary>
        /// TextChanged on all 17 filter text boxes feeds the state table.
        /// </summary>
        private static void SetEventHandlers_TextBoxTextChanged(DirectoryPathDialog form, EventHandler handler)
        {
            foreach (Control control in form.myDirectoryNameGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    (control as TextBox).TextChanged += handler;
                }
            }
            foreach (Control control in form.myFileNameGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    (control as TextBox).TextChanged += handler;
                }
            }
            foreach (Control control in form.myFileExtensionGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    (control as TextBox).TextChanged += handler;
                }
            }
        }


        /// <summary>
        /// Only extension boxes get the Validated normaliser; directory and file-name text keeps
        /// its case and periods.
        /// </summary>
        private static void SetEventHandlers_TextBoxValidated(DirectoryPathDialog form, EventHandler handler)
        {
            foreach (Control control in form.myFileExtensionGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    (control as TextBox).Validated += handler;
                }
            }
        }

        /// <summary>
        /// Validating is attached in all three groups, so leaving any filter text box updates its
        /// row's check box.
        /// </summary>
        private static void SetEventHandlers_TextBoxValidating(DirectoryPathDialog form, CancelEventHandler handler)
        {
            foreach (Control control in form.myDirectoryNameGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    (control as TextBox).Validating += handler;
                }
            }
            foreach (Control control in form.myFileNameGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    (control as TextBox).Validating += handler;
                }
            }
            foreach (Control control in form.myFileExtensionGroupBox.Controls)
            {
                if (control is TextBox)
                {
                    (control as TextBox).Validating += handler;
                }
            }
        }
    }
}
