using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using XL.Tools.Scripts;
using XL.Tools.Controls;
using XL.Tools.Properties;
using XL.Tools.Reporting;
using XL.Tools.Views;
using System.Drawing;

namespace XL.Tools.Forms
{
    public partial class MainForm : Form
    {
        #region Controls and Variables 

        #region Display Controls

        private BufferedListView myDirectoryInfoListView;
        private BufferedListView myAssemblyInfoListView;
       
        #endregion

        #region Script Member Variables

        private TestScript myTestingScript;
        private AssemblyInfoScript myAssemblyInfoScript;
        private DirectoryInfoScript myDirectoryInfoScript;
        private AssemblyInfoExportScript myAssemblyInfoExportScript;
        private DirectoryInfoExportScript myDirectoryInfoExportScript;

        #endregion

        #endregion

        public MainForm()
        {
            // The list views must exist before InitializeScripts, because every Supervisor
            // captures a list view reference when it is built. InitializeViewState runs last so
            // the restored bounds override the designer size.
            InitializeComponent();
            AddBufferedListViews();
            InitializeMenus();
            InitializeToolBar();
            InitializeScripts();
            InitializeViewState();

            Text = Application.ProductName;
            Icon = Resources.MyIcon;
        }
        
        #region Form Initialization

        /// <summary>
        /// Both list views get the same bounds from CreateBufferedListView, so they sit on top of
        /// each other in the same client area.
        /// </summary>
        private void AddBufferedListViews()
        {
            myAssemblyInfoListView = CreateBufferedListView();
            myDirectoryInfoListView = CreateBufferedListView();
            Controls.Add(myAssemblyInfoListView);
            Controls.Add(myDirectoryInfoListView);
        }

        private void InitializeMenus()
        {
            // Attach event handlers 
            myTestMenu.Click += Process_TestMenuClick;
            myExitMenu.Click += Process_ExitMenuClick;
            myPrintToExcelMenu.Click += Process_ExportMenuClick;
            myDirectoryInfoMenu.Click += Process_DirectoryInfoMenuClick;
            myAssemblyInfoMenu.Click += Process_AssemblyInfoMenuClick;
            myAboutMenu.Click += Process_AboutMenuClick;

            // Initialize toolstrip menu images
            myAssemblyInfoMenu.Image = Resources.VSObject_Class;
            myAssemblyInfoMenu.ImageTransparentColor = Color.Magenta;
            myDirectoryInfoMenu.Image = Resources.SearchFolder;
            myDirectoryInfoMenu.ImageTransparentColor = Color.Magenta;
            myPrintToExcelMenu.Image = Resources.Print;
            myPrintToExcelMenu.ImageTransparentColor = Color.Magenta;
            myTestMenu.Image = Resources.GreenArrow;
            myTestMenu.ImageTransparentColor = Color.Magenta;

            // Hide testing related menu items if not executing within IDE 
            if (System.Diagnostics.Debugger.IsAttached == false)
            {
                // Outside a debugger the Test item and its separator are removed. The Click
                // handler stays attached, but no menu entry can raise it.
                myFileMenu.DropDownItems.Remove(myTestMenu);
                myFileMenu.DropDownItems.Remove(mySeparator1);
            }
        }

        private void InitializeToolBar()
        {            
            // Attach event handlers
            myDirectoryInfoButton.Click += Process_DirectoryInfoMenuClick;
            myAssemblyInfoButton.Click += Process_AssemblyInfoMenuClick;
            myExportButton.Click += Process_ExportMenuClick;

            // Initialize toolstrip menu images
            myAssemblyInfoButton.Image = Resources.VSObject_Class;
            myAssemblyInfoButton.ImageTransparentColor = Color.Magenta;
            myDirectoryInfoButton.Image = Resources.SearchFolder;
            myDirectoryInfoButton.ImageTransparentColor = Color.Magenta;
            myExportButton.Image = Resources.Print;
            myExportButton.ImageTransparentColor = Color.Magenta;

            // Remove [Export], starting position 
            myToolStrip.Items.Remove(myToolStripSeparator);
            myToolStrip.Items.Remove(myExportButton);
        }

        /// <summary>
        /// Each export script is given a Supervisor over the same list view as its matching info
        /// script, so an export reads the list that view filled. The test script shares the assembly
        /// view's list view.
        /// </summary>
        private void InitializeScripts()
        {
            // Prepare the information -> view component by injecting supervisor.
            myAssemblyInfoScript = new AssemblyInfoScript(
                new AssemblyInfoView(
                    new Supervisor(this, myAssemblyInfoListView)
                )
            );

            myDirectoryInfoScript = new DirectoryInfoScript(
                new DirectoryInfoView(
                    new Supervisor(this, myDirectoryInfoListView)
                )
            );

            myAssemblyInfoExportScript =
                new AssemblyInfoExportScript(
                    new ExportView(
                        new Supervisor(this, myAssemblyInfoListView)
                    )
                );

            myDirectoryInfoExportScript =
                new DirectoryInfoExportScript(
                    new ExportView(
                        new Supervisor(this, myDirectoryInfoListView)
                    )
                );

            myTestingScript = new TestScript(
                new Supervisor(this, myAssemblyInfoListView)
            );
        }

        private void InitializeViewState()
        {
            // Any failure, such as an empty or malformed setting, falls back to centering the
            // window. The designer sets StartPosition to Manual, so the restored Location takes
            // effect on success.
            try
            {
                Serializer<ViewState> serializer =
                        new Serializer<ViewState>();

                string xml = Settings.Default.ViewState;
                ViewState viewState = serializer.Deserialize(xml);

                Location = viewState.Location;
                Height = viewState.Height;
                Width = viewState.Width;
                WindowState = viewState.WindowState;
            }
            catch (Exception)
            {
                StartPosition = FormStartPosition.CenterScreen;
            }

            // Subscribed only after the restore, so closing always records the current bounds.
            // They reach disk only when Program.Main calls Settings.Default.Save after Run
            // returns.
            FormClosing += Process_FormClosing;
        }

        /// <summary>
        /// This event subscriber saves the last known dimensions and view state 
        /// of the form when the application is closing. These settings can be 
        /// maintained between invocations. This allows the program to start
        /// the form up in the last known good state.
        /// </summary>
        private void Process_FormClosing(object sender, 
                                         FormClosingEventArgs e)
        {
            try
            {
                // When the window is maximized, RestoreBounds holds the normal size and position,
                // so un-maximizing after the next start returns to that size. If saving fails, the
                // previously stored value is left in place.
                ViewState viewState = new ViewState();

                // Container for all serialized viewState information
                
                // If the form is maximized, then its current location, width
                // and height are those of the maximized window.
                // 
                // Therefore, the restore bounds (e.g. 
                // position, width, and height) need to be 
                // captured to permit the maximized form to be 
                // subsequently restored with the same dimensions.
                // A minimized window is saved the same way, and comes back in its normal state.
                if (WindowState != FormWindowState.Normal)
                {
                    viewState.Location = new Point(
                        RestoreBounds.X,
                        RestoreBounds.Y);
                    viewState.Height = RestoreBounds.Height;
                    viewState.Width = RestoreBounds.Width;
                    viewState.WindowState = WindowState == FormWindowState.Minimized ? FormWindowState.Normal : WindowState;
                }
                else
                {
                    viewState.Location = Location;
                    viewState.Height = Height;
                    viewState.Width = Width;
                    viewState.WindowState = WindowState;
                }

                // Serialize information 
                string xml = Serializer.Serialize(viewState);
                Settings.Default.ViewState = xml;
            }
            catch (Exception)
            {
            }
        }

        #endregion

        #region Toolbar/Menu Event Handlers Section
        #region Help

        private void Process_AboutMenuClick(object sender, EventArgs e)
        {
            AboutForm form = new AboutForm();
            form.ShowDialog();
        }

        #endregion

        #region View

        private void Process_AssemblyInfoMenuClick(object sender, EventArgs e)
        {
            myAssemblyInfoScript.Run();
        }

        private void Process_DirectoryInfoMenuClick(object sender, EventArgs e)
        {
            myDirectoryInfoScript.Run();
        }

        #endregion

        #region File

        private void Process_ExitMenuClick(object sender, EventArgs e)
        {
            Close();
        }

        private void Process_ExportMenuClick(object sender, EventArgs e)
        {
            // Dispatch depends on the type of the current view. When no view has been set yet, or
            // the view is another type, nothing is exported.
            if (myCurrentView is AssemblyInfoView)
            {
                myAssemblyInfoExportScript.Run();
            }
            else if (myCurrentView is DirectoryInfoView)
            {
                myDirectoryInfoExportScript.Run();
            }
        }


        private void Process_TestMenuClick(object sender, EventArgs e)
        {
            myTestingScript.Run();
        }
        #endregion
        #endregion

        #region CreateBufferedListView

        internal static BufferedListView CreateBufferedListView()
        {
            BufferedListView view = new BufferedListView();
            view.Anchor =
                AnchorStyles.Top |
                AnchorStyles.Bottom |
                AnchorStyles.Left |
                AnchorStyles.Right;
            // Location and Size fit the designer layout. Y 49 is the menu (24) plus the tool strip
            // (25), and height 296 is the client height 367 minus 49 minus the status strip (22).
            view.Font = new Font("Tahoma", 8.25F, FontStyle.Regular,
                GraphicsUnit.Point, ((byte)(0)));
            view.FullRowSelect = true;
            view.Location = new Point(0, 49);
            view.MultiSelect = false;
            view.Name = "listview";
            view.Size = new Size(686, 296);
            view.TabIndex = 2;
            view.UseCompatibleStateImageBehavior = false;
            view.View = View.Details;
            return view;
        }

        #endregion 

        #region Supervisor

        /// <summary>
        /// Connects a script's view to this form. It exposes the caption, status strip, current
        /// view and one list view, and it toggles the export controls.
        /// </summary>
        internal class Supervisor : ISupervisorView
        {
            public Supervisor(MainForm form, 
                              ListView listview)
            {
                myForm = form;
                myListView = listview;
            }

            public string Caption
            {
                get { return myForm.Text; }
                set { myForm.Text = value; }
            }
            
            public void ScriptCompleted(object script)
            {
                myForm.myPrintToExcelMenu.Enabled = true;
                myForm.myExportButton.Enabled = true;

                // If myToolStrip does not contain a tool strip separator, add
                // the tool strip separator into the list of elements viewable 
                // in the toolbar.
                if (myForm.myToolStrip.Items.Contains(
                    myForm.myToolStripSeparator) == false)
                {
                    myForm.myToolStrip.Items.Add(
                        myForm.myToolStripSeparator);
                }

                // If myToolStrip does not contain the export button, add
                // the button into the list of elements viewable in the toolbar.
                if (myForm.myToolStrip.Items.Contains(
                    myForm.myExportButton) == false)
                {
                    myForm.myToolStrip.Items.Add(
                        myForm.myExportButton);
                }
            }

            public void ScriptFailed(object script)
            {
                myForm.myPrintToExcelMenu.Enabled = false;
                myForm.myExportButton.Enabled = false;

                // If myToolStrip does contains a tool strip separator,
                // remove the tool strip separator from the list of toolbar
                // elements.
                if (myForm.myToolStrip.Items.Contains(
                    myForm.myToolStripSeparator) == true)
                {
                    myForm.myToolStrip.Items.Remove(
                        myForm.myToolStripSeparator);
                }

                // If myToolStrip contains the export button, then remove
                // it from the list of elements viewable in the toolbar.
                if (myForm.myToolStrip.Items.Contains(
                    myForm.myExportButton) == true)
                {
                    myForm.myToolStrip.Items.Remove(
                        myForm.myExportButton);
                }

            }

            public object CurrentView
            {
                get { return myForm.myCurrentView; }
                set
                {
                    // The field is assigned before the event is raised, so handlers reading
                    // CurrentView see the new value.
                    myForm.myCurrentView = value;
                    myForm.myViewChanged(this, EventArgs.Empty);
                }
            }

            public System.Windows.Forms.ListView ListView
            {
                get { return myListView; }
            }

            public ToolStripStatusLabel StatusLabel
            {
                get { return myForm.myStatusLabel; }
            }

            public StatusStrip StatusStrip
            {
                get { return myForm.myStatusStrip; }
            }

            /// <summary>Occurs whenever the current view is changed.</summary>
            public event EventHandler CurrentViewChanged
            {
                // Subscriptions go to the form's single event, so a handler added through any
                // Supervisor fires for view changes made through every Supervisor.
                add     { myForm.myViewChanged += value; }
                remove  { myForm.myViewChanged -= value; }
            }

            MainForm myForm;
            ListView myListView;
        }

        #endregion 

        /// <summary>
        /// The empty delegate means the event can be raised without a null check, even when no
        /// handler is attached.
        /// </summary>
        event EventHandler myViewChanged = delegate { };
        object myCurrentView;
    }
}
