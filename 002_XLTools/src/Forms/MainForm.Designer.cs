namespace XL.Tools.Forms
{
    partial class MainForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.myMenuStrip = new System.Windows.Forms.MenuStrip();
            this.myFileMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.myTestMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.mySeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.myPrintToExcelMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.mySeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.myExitMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.myToolsMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.myDirectoryInfoMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.myAssemblyInfoMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.myHelpMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.myAboutMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.myToolStrip = new System.Windows.Forms.ToolStrip();
            this.myDirectoryInfoButton = new System.Windows.Forms.ToolStripButton();
            this.myAssemblyInfoButton = new System.Windows.Forms.ToolStripButton();
            this.myToolStripSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.myExportButton = new System.Windows.Forms.ToolStripButton();
            this.myStatusStrip = new System.Windows.Forms.StatusStrip();
            this.myStatusLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.myMenuStrip.SuspendLayout();
            this.myToolStrip.SuspendLayout();
            this.myStatusStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // myMenuStrip
            // 
            this.myMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.myFileMenu,
            this.myToolsMenu,
            this.myHelpMenu});
            this.myMenuStrip.Location = new System.Drawing.Point(0, 0);
            this.myMenuStrip.Name = "myMenuStrip";
            this.myMenuStrip.Size = new System.Drawing.Size(686, 24);
            this.myMenuStrip.TabIndex = 0;
            this.myMenuStrip.Text = "myMenuStrip";
            // 
            // myFileMenu
            // 
            this.myFileMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.myTestMenu,
            this.mySeparator1,
            this.myPrintToExcelMenu,
            this.mySeparator2,
            this.myExitMenu});
            this.myFileMenu.Name = "myFileMenu";
            this.myFileMenu.Size = new System.Drawing.Size(37, 20);
            this.myFileMenu.Text = "&File";
            // 
            // myTestMenu
            // 
            this.myTestMenu.Name = "myTestMenu";
            this.myTestMenu.Size = new System.Drawing.Size(142, 22);
            this.myTestMenu.Text = "&Test";
            // 
            // mySeparator1
            // 
            this.mySeparator1.Name = "mySeparator1";
            this.mySeparator1.Size = new System.Drawing.Size(139, 6);
            // 
            // myPrintToExcelMenu
            // 
            this.myPrintToExcelMenu.Enabled = false;
            this.myPrintToExcelMenu.Name = "myPrintToExcelMenu";
            this.myPrintToExcelMenu.Size = new System.Drawing.Size(142, 22);
            this.myPrintToExcelMenu.Text = "&Print to Excel";
            // 
            // mySeparator2
            // 
            this.mySeparator2.Name = "mySeparator2";
            this.mySeparator2.Size = new System.Drawing.Size(139, 6);
            // 
            // myExitMenu
            // 
            this.myExitMenu.Name = "myExitMenu";
            this.myExitMenu.Size = new System.Drawing.Size(142, 22);
            this.myExitMenu.Text = "E&xit";
            // 
            // myToolsMenu
            // 
            this.myToolsMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.myDirectoryInfoMenu,
            this.myAssemblyInfoMenu});
            this.myToolsMenu.Name = "myToolsMenu";
            this.myToolsMenu.Size = new System.Drawing.Size(48, 20);
            this.myToolsMenu.Text = "&Tools";
            // 
            // myDirectoryInfoMenu
            // 
            this.myDirectoryInfoMenu.Name = "myDirectoryInfoMenu";
            this.myDirectoryInfoMenu.Size = new System.Drawing.Size(195, 22);
            this.myDirectoryInfoMenu.Text = "&Directory Search";
            // 
            // myAssemblyInfoMenu
            // 
            this.myAssemblyInfoMenu.Name = "myAssemblyInfoMenu";
            this.myAssemblyInfoMenu.Size = new System.Drawing.Size(195, 22);
            this.myAssemblyInfoMenu.Text = "&Probe .NET Assemblies";
            // 
            // myHelpMenu
            // 
            this.myHelpMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.myAboutMenu});
            this.myHelpMenu.Name = "myHelpMenu";
            this.myHelpMenu.Size = new System.Drawing.Size(44, 20);
            this.myHelpMenu.Text = "&Help";
            // 
            // myAboutMenu
            // 
            this.myAboutMenu.Name = "myAboutMenu";
            this.myAboutMenu.Size = new System.Drawing.Size(107, 22);
            this.myAboutMenu.Text = "&About";
            // 
            // myToolStrip
            // 
            this.myToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.myDirectoryInfoButton,
            this.myAssemblyInfoButton,
            this.myToolStripSeparator,
            this.myExportButton});
            this.myToolStrip.Location = new System.Drawing.Point(0, 24);
            this.myToolStrip.Name = "myToolStrip";
            this.myToolStrip.Size = new System.Drawing.Size(686, 25);
            this.myToolStrip.TabIndex = 1;
            this.myToolStrip.Text = "myToolStrip";
            // 
            // myDirectoryInfoButton
            // 
            this.myDirectoryInfoButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.myDirectoryInfoButton.Image = ((System.Drawing.Image)(resources.GetObject("myDirectoryInfoButton.Image")));
            this.myDirectoryInfoButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.myDirectoryInfoButton.Name = "myDirectoryInfoButton";
            this.myDirectoryInfoButton.Size = new System.Drawing.Size(23, 22);
            this.myDirectoryInfoButton.Text = "Directory Search";
            // 
            // myAssemblyInfoButton
            // 
            this.myAssemblyInfoButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.myAssemblyInfoButton.Image = ((System.Drawing.Image)(resources.GetObject("myAssemblyInfoButton.Image")));
            this.myAssemblyInfoButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.myAssemblyInfoButton.Name = "myAssemblyInfoButton";
            this.myAssemblyInfoButton.Size = new System.Drawing.Size(23, 22);
            this.myAssemblyInfoButton.Text = "Probe .NET Assemblies";
            // 
            // myToolStripSeparator
            // 
            this.myToolStripSeparator.Name = "myToolStripSeparator";
            this.myToolStripSeparator.Size = new System.Drawing.Size(6, 25);
            // 
            // myExportButton
            // 
            this.myExportButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.myExportButton.Enabled = false;
            this.myExportButton.Image = ((System.Drawing.Image)(resources.GetObject("myExportButton.Image")));
            this.myExportButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.myExportButton.Name = "myExportButton";
            this.myExportButton.Size = new System.Drawing.Size(23, 22);
            this.myExportButton.Text = "Print to Excel";
            // 
            // myStatusStrip
            // 
            this.myStatusStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.myStatusLabel});
            this.myStatusStrip.Location = new System.Drawing.Point(0, 345);
            this.myStatusStrip.Name = "myStatusStrip";
            this.myStatusStrip.Size = new System.Drawing.Size(686, 22);
            this.myStatusStrip.TabIndex = 3;
            this.myStatusStrip.Text = "myStatusStrip";
            // 
            // myStatusLabel
            // 
            this.myStatusLabel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.myStatusLabel.Name = "myStatusLabel";
            this.myStatusLabel.Size = new System.Drawing.Size(0, 17);
            // 
            // MainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(686, 367);
            this.Controls.Add(this.myStatusStrip);
            this.Controls.Add(this.myToolStrip);
            this.Controls.Add(this.myMenuStrip);
            this.MainMenuStrip = this.myMenuStrip;
            this.Name = "MainForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "MainFormBase";
            this.myMenuStrip.ResumeLayout(false);
            this.myMenuStrip.PerformLayout();
            this.myToolStrip.ResumeLayout(false);
            this.myToolStrip.PerformLayout();
            this.myStatusStrip.ResumeLayout(false);
            this.myStatusStrip.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.MenuStrip myMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem myFileMenu;
        private System.Windows.Forms.ToolStripMenuItem myTestMenu;
        private System.Windows.Forms.ToolStripSeparator mySeparator1;
        private System.Windows.Forms.ToolStripMenuItem myPrintToExcelMenu;
        private System.Windows.Forms.ToolStripSeparator mySeparator2;
        private System.Windows.Forms.ToolStripMenuItem myExitMenu;
        private System.Windows.Forms.ToolStripMenuItem myToolsMenu;
        private System.Windows.Forms.ToolStripMenuItem myDirectoryInfoMenu;
        private System.Windows.Forms.ToolStripMenuItem myAssemblyInfoMenu;
        private System.Windows.Forms.ToolStripMenuItem myHelpMenu;
        private System.Windows.Forms.ToolStripMenuItem myAboutMenu;
        private System.Windows.Forms.ToolStrip myToolStrip;
        private System.Windows.Forms.ToolStripButton myAssemblyInfoButton;
        private System.Windows.Forms.ToolStripButton myDirectoryInfoButton;
        private System.Windows.Forms.ToolStripSeparator myToolStripSeparator;
        private System.Windows.Forms.ToolStripButton myExportButton;
        private System.Windows.Forms.StatusStrip myStatusStrip;
        private System.Windows.Forms.ToolStripStatusLabel myStatusLabel;
    }
}
