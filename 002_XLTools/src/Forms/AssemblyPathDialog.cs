/*
 * A modal Windows Forms dialog that collects an assembly file path, a set of BindingFlags, a set
 * of MemberTypes and up to six namespace strings, and returns them as an AssemblyPathData. The
 * constructor builds the controls, wires the handlers and tool tips, and then copies the given
 * configuration onto the controls with Unpack. If the path comes out empty, the reset defaults are
 * used instead. The radio buttons act as independent on/off toggles, so any combination of flags
 * can be chosen. OK is enabled only while the path text names an existing file; clicking it reads
 * the controls back with Pack, stores the result and closes with DialogResult.OK.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using XL.Tools.Controls;
using XL.Tools.Data;

namespace XL.Tools.Forms
{
    public class AssemblyPathDialog : Form
    {
        private Label myAssemblyPathLabel;
        private TextBox myAssemblyPathTextBox;
        private Button myOpenFileDialogButton;
        /// <summary>
        /// Unpack casts every child of this group to RadioButton, so the group must contain only
        /// radio buttons.
        /// </summary>
        private GroupBox myBindingFlagsGroupBox;
        private RadioButton myDeclaredOnlyRadioButton;
        private RadioButton myInstanceRadioButton;
        private RadioButton myStaticRadioButton;
        private RadioButton myPublicRadioButton;
        private RadioButton myNonPublicRadioButton;
        private RadioButton myFlattenHierarchyRadioButton;
        private GroupBox myMemberTypesGroupBox;
        private RadioButton myConstructorRadioButton;
        private RadioButton myEventRadioButton;
        private RadioButton myFieldRadioButton;
        private RadioButton myMethodRadioButton;
        private RadioButton myPropertyRadioButton;
        private RadioButton myNestedTypeRadioButton;
        /// <summary>
        /// Pack and Unpack cast every child of this group to TextBox, and Pack reads them in the
        /// order they were added, from filter 1 to filter 6.
        /// </summary>
        private GroupBox myNamespaceFilters;
        private Label myHyperTextLabel;
        private Button myOkayButton;
        private System.ComponentModel.IContainer components = null;
        private ToolTipManager myToolTipManager;
        private TextBox myNamespaceFilter1;
        private TextBox myNamespaceFilter2;
        private TextBox myNamespaceFilter3;
        private TextBox myNamespaceFilter4;
        private TextBox myNamespaceFilter5;
        private TextBox myNamespaceFilter6;
        private Button myCancelButton;
        /// <summary>
        /// Assigned only by the OK handler, so it keeps its earlier value, null for a new dialog,
        /// when the dialog is cancelled or closed another way.
        /// </summary>
        public AssemblyPathData AssemblyPathData { get; private set; }

        protected override void Dispose(bool disposing)
          {
            if ((disposing) && (components != null)) { components.Dispose(); }
            base.Dispose(disposing);
          }
        #region Windows Form Designer generated code

        /// <summary>
        /// Every radio button has AutoCheck set to false, so a click changes Checked only through
        /// Process_RadioButtonClick. OK starts disabled until a path naming an existing file is
        /// entered, and Enter and Escape map to OK and Cancel through AcceptButton and
        /// CancelButton.
        /// </summary>
        private void InitializeComponent()
          {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AssemblyPathDialog));
            this.myAssemblyPathLabel = new System.Windows.Forms.Label();
            this.myAssemblyPathTextBox = new System.Windows.Forms.TextBox();
            this.myOpenFileDialogButton = new System.Windows.Forms.Button();
            this.myBindingFlagsGroupBox = new System.Windows.Forms.GroupBox();
            this.myDeclaredOnlyRadioButton = new System.Windows.Forms.RadioButton();
            this.myFlattenHierarchyRadioButton = new System.Windows.Forms.RadioButton();
            this.myInstanceRadioButton = new System.Windows.Forms.RadioButton();
            this.myNonPublicRadioButton = new System.Windows.Forms.RadioButton();
            this.myPublicRadioButton = new System.Windows.Forms.RadioButton();
            this.myStaticRadioButton = new System.Windows.Forms.RadioButton();
            this.myMemberTypesGroupBox = new System.Windows.Forms.GroupBox();
            this.myConstructorRadioButton = new System.Windows.Forms.RadioButton();
            this.myEventRadioButton = new System.Windows.Forms.RadioButton();
            this.myFieldRadioButton = new System.Windows.Forms.RadioButton();
            this.myMethodRadioButton = new System.Windows.Forms.RadioButton();
            this.myNestedTypeRadioButton = new System.Windows.Forms.RadioButton();
            this.myPropertyRadioButton = new System.Windows.Forms.RadioButton();
            this.myNamespaceFilters = new System.Windows.Forms.GroupBox();
            this.myNamespaceFilter1 = new System.Windows.Forms.TextBox();
            this.myNamespaceFilter2 = new System.Windows.Forms.TextBox();
            this.myNamespaceFilter3 = new System.Windows.Forms.TextBox();
            this.myNamespaceFilter4 = new System.Windows.Forms.TextBox();
            this.myNamespaceFilter5 = new System.Windows.Forms.TextBox();
            this.myNamespaceFilter6 = new System.Windows.Forms.TextBox();
            this.myHyperTextLabel = new System.Windows.Forms.Label();
            this.myOkayButton = new System.Windows.Forms.Button();
            this.myCancelButton = new System.Windows.Forms.Button();
            this.myBindingFlagsGroupBox.SuspendLayout();
            this.myMemberTypesGroupBox.SuspendLayout();
            this.myNamespaceFilters.SuspendLayout();
            this.SuspendLayout();
            // 
            // myAssemblyPathLabel
            // 
            this.myAssemblyPathLabel.AutoSize = true;
            this.myAssemblyPathLabel.Location = new System.Drawing.Point(10, 12);
            this.myAssemblyPathLabel.Name = "myAssemblyPathLabel";
            this.myAssemblyPathLabel.Size = new System.Drawing.Size(54, 13);
            this.myAssemblyPathLabel.TabIndex = 0;
            this.myAssemblyPathLabel.Text = "Assembly:";
            // 
            // myAssemblyPathTextBox
            // 
            this.myAssemblyPathTextBox.Location = new System.Drawing.Point(62, 9);
            this.myAssemblyPathTextBox.Name = "myAssemblyPathTextBox";
            this.myAssemblyPathTextBox.Size = new System.Drawing.Size(398, 20);
            this.myAssemblyPathTextBox.TabIndex = 1;
            // 
            // myOpenFileDialogButton
            // 
            this.myOpenFileDialogButton.Image = XL.Tools.Properties.Resources.OpenHS;
            this.myOpenFileDialogButton.Location = new System.Drawing.Point(464, 7);
            this.myOpenFileDialogButton.Name = "myOpenFileDialogButton";
            this.myOpenFileDialogButton.Size = new System.Drawing.Size(30, 22);
            this.myOpenFileDialogButton.TabIndex = 2;
            this.myOpenFileDialogButton.UseVisualStyleBackColor = true;
            // 
            // myBindingFlagsGroupBox
            // 
            this.myBindingFlagsGroupBox.Controls.Add(this.myDeclaredOnlyRadioButton);
            this.myBindingFlagsGroupBox.Controls.Add(this.myFlattenHierarchyRadioButton);
            this.myBindingFlagsGroupBox.Controls.Add(this.myInstanceRadioButton);
            this.myBindingFlagsGroupBox.Controls.Add(this.myNonPublicRadioButton);
            this.myBindingFlagsGroupBox.Controls.Add(this.myPublicRadioButton);
            this.myBindingFlagsGroupBox.Controls.Add(this.myStaticRadioButton);
            this.myBindingFlagsGroupBox.Location = new System.Drawing.Point(12, 39);
            this.myBindingFlagsGroupBox.Name = "myBindingFlagsGroupBox";
            this.myBindingFlagsGroupBox.Size = new System.Drawing.Size(126, 184);
            this.myBindingFlagsGroupBox.TabIndex = 3;
            this.myBindingFlagsGroupBox.TabStop = false;
            this.myBindingFlagsGroupBox.Text = "Binding Flags";
            // 
            // myDeclaredOnlyRadioButton
            // 
            this.myDeclaredOnlyRadioButton.AutoCheck = false;
            this.myDeclaredOnlyRadioButton.AutoSize = true;
            this.myDeclaredOnlyRadioButton.Location = new System.Drawing.Point(13, 20);
            this.myDeclaredOnlyRadioButton.Name = "myDeclaredOnlyRadioButton";
            this.myDeclaredOnlyRadioButton.Size = new System.Drawing.Size(89, 17);
            this.myDeclaredOnlyRadioButton.TabIndex = 0;
            this.myDeclaredOnlyRadioButton.Text = "DeclaredOnly";
            this.myDeclaredOnlyRadioButton.UseVisualStyleBackColor = true;
            // 
            // myFlattenHierarchyRadioButton
            // 
            this.myFlattenHierarchyRadioButton.AutoCheck = false;
            this.myFlattenHierarchyRadioButton.AutoSize = true;
            this.myFlattenHierarchyRadioButton.Location = new System.Drawing.Point(13, 43);
            this.myFlattenHierarchyRadioButton.Name = "myFlattenHierarchyRadioButton";
            this.myFlattenHierarchyRadioButton.Size = new System.Drawing.Size(102, 17);
            this.myFlattenHierarchyRadioButton.TabIndex = 1;
            this.myFlattenHierarchyRadioButton.Text = "FlattenHierarchy";
            this.myFlattenHierarchyRadioButton.UseVisualStyleBackColor = true;
            // 
            // myInstanceRadioButton
            // 
            this.myInstanceRadioButton.AutoCheck = false;
            this.myInstanceRadioButton.AutoSize = true;
            this.myInstanceRadioButton.Location = new System.Drawing.Point(13, 66);
            this.myInstanceRadioButton.Name = "myInstanceRadioButton";
            this.myInstanceRadioButton.Size = new System.Drawing.Size(66, 17);
            this.myInstanceRadioButton.TabIndex = 2;
            this.myInstanceRadioButton.Text = "Instance";
            this.myInstanceRadioButton.UseVisualStyleBackColor = true;
            // 
            // myNonPublicRadioButton
            // 
            this.myNonPublicRadioButton.AutoCheck = false;
            this.myNonPublicRadioButton.AutoSize = true;
            this.myNonPublicRadioButton.Location = new System.Drawing.Point(13, 89);
            this.myNonPublicRadioButton.Name = "myNonPublicRadioButton";
            this.myNonPublicRadioButton.Size = new System.Drawing.Size(74, 17);
            this.myNonPublicRadioButton.TabIndex = 3;
            this.myNonPublicRadioButton.Text = "NonPublic";
            this.myNonPublicRadioButton.UseVisualStyleBackColor = true;
            // 
            // myPublicRadioButton
            // 
            this.myPublicRadioButton.AutoCheck = false;
            this.myPublicRadioButton.AutoSize = true;
            this.myPublicRadioButton.Location = new System.Drawing.Point(13, 112);
            this.myPublicRadioButton.Name = "myPublicRadioButton";
            this.myPublicRadioButton.Size = new System.Drawing.Size(54, 17);
            this.myPublicRadioButton.TabIndex = 4;
            this.myPublicRadioButton.Text = "Public";
            this.myPublicRadioButton.UseVisualStyleBackColor = true;
            // 
            // myStaticRadioButton
            // 
            this.myStaticRadioButton.AutoCheck = false;
            this.myStaticRadioButton.AutoSize = true;
            this.myStaticRadioButton.Location = new System.Drawing.Point(13, 135);
            this.myStaticRadioButton.Name = "myStaticRadioButton";
            this.myStaticRadioButton.Size = new System.Drawing.Size(52, 17);
            this.myStaticRadioButton.TabIndex = 5;
            this.myStaticRadioButton.Text = "Static";
            this.myStaticRadioButton.UseVisualStyleBackColor = true;
            // 
            // myMemberTypesGroupBox
            // 
            this.myMemberTypesGroupBox.Controls.Add(this.myConstructorRadioButton);
            this.myMemberTypesGroupBox.Controls.Add(this.myEventRadioButton);
            this.myMemberTypesGroupBox.Controls.Add(this.myFieldRadioButton);
            this.myMemberTypesGroupBox.Controls.Add(this.myMethodRadioButton);
            this.myMemberTypesGroupBox.Controls.Add(this.myNestedTypeRadioButton);
            this.myMemberTypesGroupBox.Controls.Add(this.myPropertyRadioButton);
            this.myMemberTypesGroupBox.Location = new System.Drawing.Point(144, 39);
            this.myMemberTypesGroupBox.Name = "myMemberTypesGroupBox";
            this.myMemberTypesGroupBox.Size = new System.Drawing.Size(119, 184);
            this.myMemberTypesGroupBox.TabIndex = 4;
            this.myMemberTypesGroupBox.TabStop = false;
            this.myMemberTypesGroupBox.Text = "MemberTypes";
            // 
            // myConstructorRadioButton
            // 
            this.myConstructorRadioButton.AutoCheck = false;
            this.myConstructorRadioButton.AutoSize = true;
            this.myConstructorRadioButton.Location = new System.Drawing.Point(17, 20);
            this.myConstructorRadioButton.Name = "myConstructorRadioButton";
            this.myConstructorRadioButton.Size = new System.Drawing.Size(79, 17);
            this.myConstructorRadioButton.TabIndex = 0;
            this.myConstructorRadioButton.Text = "Constructor";
            this.myConstructorRadioButton.UseVisualStyleBackColor = true;
            // 
            // myEventRadioButton
            // 
            this.myEventRadioButton.AutoCheck = false;
            this.myEventRadioButton.AutoSize = true;
            this.myEventRadioButton.Location = new System.Drawing.Point(17, 43);
            this.myEventRadioButton.Name = "myEventRadioButton";
            this.myEventRadioButton.Size = new System.Drawing.Size(53, 17);
            this.myEventRadioButton.TabIndex = 1;
            this.myEventRadioButton.Text = "Event";
            this.myEventRadioButton.UseVisualStyleBackColor = true;
            // 
            // myFieldRadioButton
            // 
            this.myFieldRadioButton.AutoCheck = false;
            this.myFieldRadioButton.AutoSize = true;
            this.myFieldRadioButton.Location = new System.Drawing.Point(17, 66);
            this.myFieldRadioButton.Name = "myFieldRadioButton";
            this.myFieldRadioButton.Size = new System.Drawing.Size(47, 17);
            this.myFieldRadioButton.TabIndex = 2;
            this.myFieldRadioButton.Text = "Field";
            this.myFieldRadioButton.UseVisualStyleBackColor = true;
            // 
            // myMethodRadioButton
            // 
            this.myMethodRadioButton.AutoCheck = false;
            this.myMethodRadioButton.AutoSize = true;
            this.myMethodRadioButton.Location = new System.Drawing.Point(17, 89);
            this.myMethodRadioButton.Name = "myMethodRadioButton";
            this.myMethodRadioButton.Size = new System.Drawing.Size(61, 17);
            this.myMethodRadioButton.TabIndex = 3;
            this.myMethodRadioButton.Text = "Method";
            this.myMethodRadioButton.UseVisualStyleBackColor = true;
            // 
            // myNestedTypeRadioButton
            // 
            this.myNestedTypeRadioButton.AutoCheck = false;
            this.myNestedTypeRadioButton.AutoSize = true;
            this.myNestedTypeRadioButton.Location = new System.Drawing.Point(17, 112);
            this.myNestedTypeRadioButton.Name = "myNestedTypeRadioButton";
            this.myNestedTypeRadioButton.Size = new System.Drawing.Size(83, 17);
            this.myNestedTypeRadioButton.TabIndex = 4;
            this.myNestedTypeRadioButton.Text = "NestedType";
            this.myNestedTypeRadioButton.UseVisualStyleBackColor = true;
            // 
            // myPropertyRadioButton
            // 
            this.myPropertyRadioButton.AutoCheck = false;
            this.myPropertyRadioButton.AutoSize = true;
            this.myPropertyRadioButton.Location = new System.Drawing.Point(17, 135);
            this.myPropertyRadioButton.Name = "myPropertyRadioButton";
            this.myPropertyRadioButton.Size = new System.Drawing.Size(64, 17);
            this.myPropertyRadioButton.TabIndex = 5;
            this.myPropertyRadioButton.Text = "Property";
            this.myPropertyRadioButton.UseVisualStyleBackColor = true;
            // 
            // myNamespaceFilters
            // 
            this.myNamespaceFilters.Controls.Add(this.myNamespaceFilter1);
            this.myNamespaceFilters.Controls.Add(this.myNamespaceFilter2);
            this.myNamespaceFilters.Controls.Add(this.myNamespaceFilter3);
            this.myNamespaceFilters.Controls.Add(this.myNamespaceFilter4);
            this.myNamespaceFilters.Controls.Add(this.myNamespaceFilter5);
            this.myNamespaceFilters.Controls.Add(this.myNamespaceFilter6);
            this.myNamespaceFilters.Location = new System.Drawing.Point(269, 39);
            this.myNamespaceFilters.Name = "myNamespaceFilters";
            this.myNamespaceFilters.Size = new System.Drawing.Size(225, 183);
            this.myNamespaceFilters.TabIndex = 5;
            this.myNamespaceFilters.TabStop = false;
            this.myNamespaceFilters.Text = "Namespace Filters";
            // 
            // myNamespaceFilter1
            // 
            this.myNamespaceFilter1.Location = new System.Drawing.Point(16, 17);
            this.myNamespaceFilter1.Name = "myNamespaceFilter1";
            this.myNamespaceFilter1.Size = new System.Drawing.Size(200, 20);
            this.myNamespaceFilter1.TabIndex = 0;
            // 
            // myNamespaceFilter2
            // 
            this.myNamespaceFilter2.Location = new System.Drawing.Point(16, 43);
            this.myNamespaceFilter2.Name = "myNamespaceFilter2";
            this.myNamespaceFilter2.Size = new System.Drawing.Size(200, 20);
            this.myNamespaceFilter2.TabIndex = 1;
            // 
            // myNamespaceFilter3
            // 
            this.myNamespaceFilter3.Location = new System.Drawing.Point(16, 68);
            this.myNamespaceFilter3.Name = "myNamespaceFilter3";
            this.myNamespaceFilter3.Size = new System.Drawing.Size(200, 20);
            this.myNamespaceFilter3.TabIndex = 2;
            // 
            // myNamespaceFilter4
            // 
            this.myNamespaceFilter4.Location = new System.Drawing.Point(16, 94);
            this.myNamespaceFilter4.Name = "myNamespaceFilter4";
            this.myNamespaceFilter4.Size = new System.Drawing.Size(200, 20);
            this.myNamespaceFilter4.TabIndex = 3;
            // 
            // myNamespaceFilter5
            // 
            this.myNamespaceFilter5.Location = new System.Drawing.Point(16, 120);
            this.myNamespaceFilter5.Name = "myNamespaceFilter5";
            this.myNamespaceFilter5.Size = new System.Drawing.Size(200, 20);
            this.myNamespaceFilter5.TabIndex = 4;
            // 
            // myNamespaceFilter6
            // 
            this.myNamespaceFilter6.Location = new System.Drawing.Point(16, 146);
            this.myNamespaceFilter6.Name = "myNamespaceFilter6";
            this.myNamespaceFilter6.Size = new System.Drawing.Size(200, 20);
            this.myNamespaceFilter6.TabIndex = 5;
            // 
            // myHyperTextLabel
            // 
            this.myHyperTextLabel.AutoSize = true;
            this.myHyperTextLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.myHyperTextLabel.ForeColor = System.Drawing.Color.Blue;
            this.myHyperTextLabel.Location = new System.Drawing.Point(12, 233);
            this.myHyperTextLabel.Name = "myHyperTextLabel";
            this.myHyperTextLabel.Size = new System.Drawing.Size(186, 13);
            this.myHyperTextLabel.TabIndex = 6;
            this.myHyperTextLabel.Text = "Clear and reset filters to default values";
            // 
            // myOkayButton
            // 
            this.myOkayButton.Enabled = false;
            this.myOkayButton.Location = new System.Drawing.Point(323, 228);
            this.myOkayButton.Name = "myOkayButton";
            this.myOkayButton.Size = new System.Drawing.Size(75, 23);
            this.myOkayButton.TabIndex = 7;
            this.myOkayButton.Text = "OK";
            this.myOkayButton.UseVisualStyleBackColor = true;
            // 
            // myCancelButton
            // 
            this.myCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.myCancelButton.Location = new System.Drawing.Point(419, 229);
            this.myCancelButton.Name = "myCancelButton";
            this.myCancelButton.Size = new System.Drawing.Size(75, 23);
            this.myCancelButton.TabIndex = 8;
            this.myCancelButton.Text = "Cancel";
            this.myCancelButton.UseVisualStyleBackColor = true;
            // 
            // AssemblyPathDialog
            // 
            this.AcceptButton = this.myOkayButton;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.myCancelButton;
            this.ClientSize = new System.Drawing.Size(507, 256);
            this.Controls.Add(this.myCancelButton);
            this.Controls.Add(this.myOkayButton);
            this.Controls.Add(this.myHyperTextLabel);
            this.Controls.Add(this.myNamespaceFilters);
            this.Controls.Add(this.myMemberTypesGroupBox);
            this.Controls.Add(this.myBindingFlagsGroupBox);
            this.Controls.Add(this.myOpenFileDialogButton);
            this.Controls.Add(this.myAssemblyPathTextBox);
            this.Controls.Add(this.myAssemblyPathLabel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AssemblyPathDialog";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Probe .NET Assemblies";
            this.myBindingFlagsGroupBox.ResumeLayout(false);
            this.myBindingFlagsGroupBox.PerformLayout();
            this.myMemberTypesGroupBox.ResumeLayout(false);
            this.myMemberTypesGroupBox.PerformLayout();
            this.myNamespaceFilters.ResumeLayout(false);
            this.myNamespaceFilters.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        public AssemblyPathDialog(AssemblyPathData configuration)
        {
            // Handlers are wired before Unpack runs, so setting the path text raises TextChanged
            // and OK is enabled at once when the stored path still exists.
            this.InitializeComponent();
            this.InitializeEventHandlers();
            this.InitializeToolTips();
            this.Unpack(configuration);
            // With no path, the stored filters are replaced by the reset defaults: the empty path
            // is kept, the four default binding flags are set, all six member-type boxes are
            // checked and the namespace boxes are cleared.
            if ((this.myAssemblyPathTextBox.Text == null) || (this.myAssemblyPathTextBox.Text.Length == 0))
            {
                this.HyperTextLabel_Click(this, EventArgs.Empty);
            }
        }

        private void InitializeEventHandlers()
          {
            // All twelve toggles share one click handler, which flips the clicked button alone and
            // leaves the rest of its group unchanged.
            myDeclaredOnlyRadioButton.Click          += new System.EventHandler(this.Process_RadioButtonClick);
            myFlattenHierarchyRadioButton.Click      += new System.EventHandler(this.Process_RadioButtonClick);
            myInstanceRadioButton.Click              += new System.EventHandler(this.Process_RadioButtonClick);
            myNonPublicRadioButton.Click             += new System.EventHandler(this.Process_RadioButtonClick);
            myPublicRadioButton.Click                += new System.EventHandler(this.Process_RadioButtonClick);
            myStaticRadioButton.Click                += new System.EventHandler(this.Process_RadioButtonClick);

            myConstructorRadioButton.Click           += new System.EventHandler(this.Process_RadioButtonClick);
            myEventRadioButton.Click                 += new System.EventHandler(this.Process_RadioButtonClick);
            myFieldRadioButton.Click                 += new System.EventHandler(this.Process_RadioButtonClick);
            myMethodRadioButton.Click                += new System.EventHandler(this.Process_RadioButtonClick);
            myNestedTypeRadioButton.Click            += new System.EventHandler(this.Process_RadioButtonClick);
            myPropertyRadioButton.Click              += new System.EventHandler(this.Process_RadioButtonClick);
            
            myHyperTextLabel.Click                   += new System.EventHandler(this.HyperTextLabel_Click);
            myHyperTextLabel.MouseEnter              += new System.EventHandler(this.HyperTextLabel_MouseEnter);
            myHyperTextLabel.MouseLeave              += new System.EventHandler(this.HyperTextLabel_MouseLeave);
            
            myOpenFileDialogButton.Click             += new System.EventHandler(this.Process_OpenFileDialogButtonClick);
            myOkayButton.Click                       += new System.EventHandler(this.Process_OkayButtonClick);

            // This keeps the enabled state of OK in step with every edit to the path, whether it
            // comes from typing, browsing or Unpack.
            myAssemblyPathTextBox.TextChanged        += new System.EventHandler(this.AssemblyPathTextBox_TextChanged);
          }

        private void InitializeToolTips()
          {
            myToolTipManager = new ToolTipManager();
            // Group-box hints come from ToolTipManager_GroupBoxEnter, which receives the group box
            // as the sender of GroupBoxEvents.
            myToolTipManager.GroupBoxEvents          += new EventHandler(this.ToolTipManager_GroupBoxEnter);

            myToolTipManager.RegisterGroupBox(myBindingFlagsGroupBox, 69);
            myToolTipManager.RegisterGroupBox(myMemberTypesGroupBox,  74);
            myToolTipManager.RegisterGroupBox(myNamespaceFilters,     94);
            
            myToolTipManager.SetToolTip(myDeclaredOnlyRadioButton,     "Exclude inherited members");
            myToolTipManager.SetToolTip(myFlattenHierarchyRadioButton, "Include public or protected static members up the hierarchy");
            myToolTipManager.SetToolTip(myInstanceRadioButton,         "Include instance members");
            myToolTipManager.SetToolTip(myNonPublicRadioButton,        "Include private, protected, internal members");
            myToolTipManager.SetToolTip(myPublicRadioButton,           "Include public members");
            myToolTipManager.SetToolTip(myStaticRadioButton,           "Include static members");
 
            myToolTipManager.SetToolTip(myConstructorRadioButton,      "Include constructors");
            myToolTipManager.SetToolTip(myEventRadioButton,            "Include events");
            myToolTipManager.SetToolTip(myFieldRadioButton,            "Include fields");
            myToolTipManager.SetToolTip(myMethodRadioButton,           "Include methods");
            myToolTipManager.SetToolTip(myNestedTypeRadioButton,       "Include nested types");
            myToolTipManager.SetToolTip(myPropertyRadioButton,         "Include properties");
            
            myToolTipManager.SetToolTip(myOpenFileDialogButton,        "Browse for file");
            myToolTipManager.SetToolTip(myOkayButton,                  "Begin probing the assembly");
          }

        private void ToolTipManager_GroupBoxEnter(Object sender, EventArgs e)
          {
            // The sender must be a GroupBox, or the cast throws. A group box other than the three
            // shown here gets no hint.
            GroupBox groupBox = (GroupBox)sender;
            if (groupBox == myBindingFlagsGroupBox)
              {
                String toolTip = "Use this to filter results by BindingFlags";
                this.myToolTipManager.Show(toolTip, groupBox, 20, 25, 1200);
              }
            else if (groupBox == myMemberTypesGroupBox)
              {
                String toolTip = "Use this to filter results by MemberTypes";
                this.myToolTipManager.Show(toolTip, groupBox, 20, 25, 1200);
              }
            else if (groupBox == myNamespaceFilters)
              {
                String toolTip = "Use this to filter results by namespaces";
                this.myToolTipManager.Show(toolTip, groupBox, 20, 25, 1500);
              }
          }

        private void AssemblyPathTextBox_TextChanged(Object sender, EventArgs e)
          {
            // File.Exists returns false for an empty string, an invalid path or the path of a
            // directory. For example, typing a folder path leaves OK disabled until a file name is
            // appended.
            Boolean exists = File.Exists(this.myAssemblyPathTextBox.Text);

            if (exists == true)      { this.myOkayButton.Enabled = true;   }
            else                     { this.myOkayButton.Enabled = false;  }
          }

        private void Process_OkayButtonClick(Object sender, EventArgs e)
          {
            // Pack takes a fresh snapshot of the controls, so later changes to the controls do not
            // affect the stored result.
            this.AssemblyPathData = this.Pack();

            this.DialogResult     = DialogResult.OK;
            this.Close();
          }

        private void Process_OpenFileDialogButtonClick(Object sender, EventArgs e)
          {
            // The file dialog is disposed explicitly once its result has been read.
            OpenFileDialog dialog       = new OpenFileDialog();
            dialog.CheckFileExists      = true;
            dialog.Filter               = "Assemblies (*.dll,*.exe)|*.dll;*.exe";
            dialog.Multiselect          = false;
            dialog.Title                = "Select a .NET Assembly";

            // Browsing starts in the folder of the current file when the text names an existing
            // file. Otherwise it starts on the desktop.
            dialog.InitialDirectory     = File.Exists(this.myAssemblyPathTextBox.Text) == true ? Path.GetDirectoryName(this.myAssemblyPathTextBox.Text) : Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);
            DialogResult result         = dialog.ShowDialog();

            // Assigning the chosen file name raises TextChanged, which enables OK. A cancelled
            // browse leaves the text and the OK state as they were.
            if (result == DialogResult.OK)   { this.myAssemblyPathTextBox.Text = dialog.FileName;  }
            dialog.Dispose();

            // Focus moves to OK after every browse, even a cancelled one, so Enter can confirm at
            // once.
            this.myOkayButton.Focus();
          }

        /// <summary>
        /// With AutoCheck off, this toggle is the only way a click changes a button. Because of
        /// this, several buttons in the same group can be checked together, unlike normal radio
        /// button behaviour.
        /// </summary>
        private void Process_RadioButtonClick(Object sender, EventArgs e)
          {
            RadioButton button = (RadioButton)sender;
            // Mono's RadioButton toggles itself on a click even with AutoCheck off.
            if (Type.GetType("Mono.Runtime") == null) { button.Checked = !button.Checked; }
          }

        /// <summary>
        /// Resets every filter to its default but keeps the current path, so it serves both the
        /// link label and the constructor's fallback for an empty path.
        /// </summary>
        private void HyperTextLabel_Click(Object sender, EventArgs e)
          {
            AssemblyPathData configuration   = new AssemblyPathData();
            configuration.AssemblyPath       = this.myAssemblyPathTextBox.Text;
            configuration.BindingFlagsFilter = BindingFlags.DeclaredOnly | BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public;
            // MemberTypes.All contains the six member kinds shown here and further bits as well.
            // Unpack checks the six boxes, so a later Pack returns just Constructor, Event, Field,
            // Method, NestedType and Property, not All.
            configuration.MemberTypesFilter  = MemberTypes.All;
            configuration.NamespaceFilter.Clear();
            this.Unpack(configuration);

            this.myOkayButton.Focus();
          }

        private void HyperTextLabel_MouseEnter(Object sender, EventArgs e)
          {
            this.Cursor = Cursors.Hand;
          }

        private void HyperTextLabel_MouseLeave(Object sender, EventArgs e)
          {
            this.Cursor = Cursors.Default;
          }

        /// <summary>
        /// Rebuilds an AssemblyPathData from scratch, taking every value from the current state of
        /// the controls. It works as the inverse of Unpack for the six flags, the six member kinds
        /// and the non-empty namespace boxes.
        /// </summary>
        internal AssemblyPathData Pack()
          {
            AssemblyPathData data   = new AssemblyPathData();
            data.AssemblyPath      = this.myAssemblyPathTextBox.Text;
            
            // Flags start at Default, which is zero, and one bit is ORed in for each checked box.
            // For example, if DeclaredOnly and Public are checked, the result is DeclaredOnly |
            // Public. If no box is checked, the result stays Default.
            BindingFlags flags     = BindingFlags.Default;
            if (this.myDeclaredOnlyRadioButton.Checked == true)     { flags = flags | BindingFlags.DeclaredOnly;     }
            if (this.myFlattenHierarchyRadioButton.Checked == true) { flags = flags | BindingFlags.FlattenHierarchy; }
            if (this.myInstanceRadioButton.Checked == true)         { flags = flags | BindingFlags.Instance;         }
            if (this.myNonPublicRadioButton.Checked == true)        { flags = flags | BindingFlags.NonPublic;        }
            if (this.myPublicRadioButton.Checked == true)           { flags = flags | BindingFlags.Public;           }
            if (this.myStaticRadioButton.Checked == true)           { flags = flags | BindingFlags.Static;           }
            data.BindingFlagsFilter                = flags;

            // When no member-type box is checked, the filter stays zero, meaning no member kind is
            // selected.
            MemberTypes types     = 0;
            if (this.myConstructorRadioButton.Checked == true)      { types |= MemberTypes.Constructor; }
            if (this.myEventRadioButton.Checked == true)            { types |= MemberTypes.Event;       }
            if (this.myFieldRadioButton.Checked == true)            { types |= MemberTypes.Field;       }
            if (this.myMethodRadioButton.Checked == true)           { types |= MemberTypes.Method;      }
            if (this.myNestedTypeRadioButton.Checked == true)       { types |= MemberTypes.NestedType;  }
            if (this.myPropertyRadioButton.Checked == true)         { types |= MemberTypes.Property;    }
            data.MemberTypesFilter                 = types;

            // Blank boxes are skipped, so the list is compacted. For example, text in boxes 2 and
            // 5 gives a two-item list, and a later Unpack shows those items in boxes 1 and 2.
            foreach (var control in this.myNamespaceFilters.Controls)
              {
                TextBox filter     = (TextBox)control;
                if ((filter.Text != null) && (filter.Text.Length != 0)) { data.NamespaceFilter.Add(filter.Text); }
              }

            return data;
          }

        /// <summary>
        /// Every toggle and every namespace box is cleared first, so nothing from a previous state
        /// survives. Only the parts of data that map to controls are shown. The data and its
        /// NamespaceFilter list must not be null.
        /// </summary>
        internal void Unpack(AssemblyPathData data)
          {
            // Setting the path here raises TextChanged, which recomputes whether OK is enabled.
            this.myAssemblyPathTextBox.Text = data.AssemblyPath;
            
            foreach (var control in this.myBindingFlagsGroupBox.Controls)    { ((RadioButton)control).Checked      = false;               }
            foreach (var control in this.myMemberTypesGroupBox.Controls)     { ((RadioButton)control).Checked      = false;               }
            foreach (var control in this.myNamespaceFilters.Controls)        { ((TextBox)control).Text             = String.Empty;        }

            // Each bit is tested on its own. Binding flags that have no box, such as IgnoreCase,
            // are ignored, and a later Pack drops them.
            if ((data.BindingFlagsFilter & BindingFlags.DeclaredOnly) == BindingFlags.DeclaredOnly)         { this.myDeclaredOnlyRadioButton.Checked     = true;    }
            if ((data.BindingFlagsFilter & BindingFlags.FlattenHierarchy) == BindingFlags.FlattenHierarchy) { this.myFlattenHierarchyRadioButton.Checked = true;    }
            if ((data.BindingFlagsFilter & BindingFlags.Instance) == BindingFlags.Instance)                 { this.myInstanceRadioButton.Checked         = true;    }
            if ((data.BindingFlagsFilter & BindingFlags.NonPublic) == BindingFlags.NonPublic)               { this.myNonPublicRadioButton.Checked        = true;    }
            if ((data.BindingFlagsFilter & BindingFlags.Public) == BindingFlags.Public)                     { this.myPublicRadioButton.Checked           = true;    }
            if ((data.BindingFlagsFilter & BindingFlags.Static) == BindingFlags.Static)                     { this.myStaticRadioButton.Checked           = true;    }

            // The member-type bits are tested the same way, so MemberTypes.All checks all six
            // boxes, and any other bits in the value have no box.
            if ((data.MemberTypesFilter & MemberTypes.Constructor) == MemberTypes.Constructor)       { this.myConstructorRadioButton.Checked     = true;   }
            if ((data.MemberTypesFilter & MemberTypes.Event) == MemberTypes.Event)                   { this.myEventRadioButton.Checked           = true;   }
            if ((data.MemberTypesFilter & MemberTypes.Field) == MemberTypes.Field)                   { this.myFieldRadioButton.Checked           = true;   }
            if ((data.MemberTypesFilter & MemberTypes.Method) == MemberTypes.Method)                 { this.myMethodRadioButton.Checked          = true;   }
            if ((data.MemberTypesFilter & MemberTypes.NestedType) == MemberTypes.NestedType)         { this.myNestedTypeRadioButton.Checked      = true;   }
            if ((data.MemberTypesFilter & MemberTypes.Property) == MemberTypes.Property)             { this.myPropertyRadioButton.Checked        = true;   }

            // Only the first six namespace entries can be shown. Any further entries do not appear
            // and are lost if Pack is called afterwards.
            if (data.NamespaceFilter.Count >= 1)   { this.myNamespaceFilter1.Text = data.NamespaceFilter[0];   }
            if (data.NamespaceFilter.Count >= 2)   { this.myNamespaceFilter2.Text = data.NamespaceFilter[1];   }
            if (data.NamespaceFilter.Count >= 3)   { this.myNamespaceFilter3.Text = data.NamespaceFilter[2];   }
            if (data.NamespaceFilter.Count >= 4)   { this.myNamespaceFilter4.Text = data.NamespaceFilter[3];   }
            if (data.NamespaceFilter.Count >= 5)   { this.myNamespaceFilter5.Text = data.NamespaceFilter[4];   }
            if (data.NamespaceFilter.Count >= 6)   { this.myNamespaceFilter6.Text = data.NamespaceFilter[5];   }
          }
    }
}
