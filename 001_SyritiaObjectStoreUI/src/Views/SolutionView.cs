/*
 * Hosts one or more structure view controls that show the open object-store solution and keeps
 * them in step with shared UI-framework contexts. Initialize must run after the control is sited
 * and placed in its parent chain. It fetches contexts and services from Site, subscribes to
 * solution events, then for each matching SolutionViewConfiguration creates a provider by type
 * name and hands it to AddView. A single view sits directly in the control, and a second view
 * moves the first into a tab page and shows the tab control. Solution events reset the roots of
 * the views and publish the selection and working root; view selections flow out through
 * SetSelectedObject, and changes to the solution-object context flow back in.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Windows.Forms;

using Syritia.Components;
using Syritia.Components.Design;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.StructureProvider;
using Syritia.UIFramework;

namespace Syritia.ObjectStoreUI.Views
{
    [SyritiaComponentConfigurationAttribute("Syritia.ObjectStoreUI.SolutionViews", typeof(SolutionViewConfiguration))]
    public partial class SolutionView : UserControl, IControlBarControl
    {
        #region Fields

        private IObjectStore objectStore;
        private ICommonResourceService2 resourceService;
        /// <summary>
        /// Set only while exactly one view exists and there are no tab pages. Once a second view is
        /// added, this view moves into a tab and the field becomes null; from then on, every tab
        /// page's first control is a view, which is why the handlers branch on this field.
        /// </summary>
        private IStructureViewControl theView;
        /// <summary>
        /// Display name worked out for the single view, kept so its tab can be labelled when a
        /// second view forces it into a tab page.
        /// </summary>
        private string theDisplayName;
        private IContext selectedObjectContext;
        private IContext selectedSolutionObjectContext;
        private IContext solutionContext;
		private IContext currentDropTargetObject;


        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TabControl tabControl;
        private System.Windows.Forms.ImageList imageList;
        #endregion

        #region Constructors / Destructors
        public SolutionView()
        {
            InitializeComponent();
        }
        #endregion

        #region Initialization
        public void Initialize()
        {
            // Site must already be set, and each required service that is missing stops Initialize
            // with ServiceNotFoundException.
            IUIFramework uiFramework = Site.GetService(typeof(IUIFramework)) as IUIFramework;
            if (uiFramework == null)
            {
                throw new ServiceNotFoundException(typeof(IUIFramework).FullName);
            }
            selectedObjectContext = uiFramework.GetContext("Syritia.UIFramework.SelectedObject");
            selectedSolutionObjectContext = uiFramework.GetContext("Syritia.ObjectStore.SelectedSolutionObject");
            // Lets a selection published elsewhere into the solution-object context be shown and
            // revealed in these views.
            selectedSolutionObjectContext.ValueChanged += SelectedSolutionObjectContext_ValueChanged;
            currentDropTargetObject = uiFramework.GetContext("Syritia.ObjectStoreUI.CurrentDropTarget");
            solutionContext = uiFramework.GetContext("Syritia.ObjectStore.SelectedSolution");

            objectStore = Site.GetService(typeof(IObjectStore)) as IObjectStore;
            if (objectStore == null)
            {
                throw new ServiceNotFoundException(typeof(IObjectStore).FullName);
            }
            objectStore.Solution.SolutionOpened += Solution_SolutionOpened;
            objectStore.Solution.SolutionClosed += Solution_SolutionClosed;
            objectStore.Solution.ProjectAdded += Solution_ProjectAdded;
            objectStore.Solution.ProjectRemoved += Solution_ProjectRemoved;
            objectStore.Solution.CatalogAdded += Solution_CatalogAdded;

            ISyritiaConfigurationService syritiaConfiguration = Site.GetService(typeof(ISyritiaConfigurationService)) as ISyritiaConfigurationService;
            if (syritiaConfiguration == null)
            {
                throw new ServiceNotFoundException(typeof(ISyritiaConfigurationService).FullName);
            }
            resourceService = Site.GetService(typeof(ICommonResourceService2)) as ICommonResourceService2;
            if (resourceService == null)
            {
                throw new ServiceNotFoundException(typeof(ICommonResourceService2).FullName);
            }

            // With no stored configuration, one default-constructed SolutionViewConfiguration is
            // used, so at least one view is attempted.
            SolutionViewConfiguration[] config = syritiaConfiguration.ReadConfiguration("Syritia.ObjectStoreUI.SolutionViews") as SolutionViewConfiguration[];
            if(config == null || config.Length == 0)
            {
                config = new SolutionViewConfiguration[]{new SolutionViewConfiguration()};
            }

            foreach (SolutionViewConfiguration aConfig in config)
            {
                // A configuration with an empty SolutionViewName applies to every SolutionView;
                // otherwise MatchName must accept its path. The provider receives this control's
                // Site before AddView passes it to a view.
                if(string.IsNullOrEmpty(aConfig.SolutionViewName) || MatchName(aConfig.SolutionViewName))
                {
                    Type providerType = Type.GetType(aConfig.Provider);
                    IStructureProvider provider = (IStructureProvider)Activator.CreateInstance(providerType);
                    provider.Site = Site;
                    AddView(provider, aConfig);
                }
            }
        }
        #endregion

        #region IControlBarControl Members

        #region Properties 

        public IStructureViewControl StructureViewControl
        {
            // Returns the single view when there is one; otherwise it returns the selected tab's
            // first control as a view, or null when there is neither.
            get
            {
                if (theView != null)
                {
                    return theView;
                }
                if (tabControl != null && tabControl.SelectedTab != null)
                {
                    return tabControl.SelectedTab.Controls[0] as IStructureViewControl;
                }
                return null;
            }
        }

        #endregion

        #endregion

        #region Cleanup

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            // Removing these handlers stops the shared contexts and the solution events from
            // calling into, and holding references to, a disposed control.
            if (selectedSolutionObjectContext != null)
            {
                selectedSolutionObjectContext.ValueChanged -= SelectedSolutionObjectContext_ValueChanged;
            }
            
            if(objectStore != null && objectStore.Solution != null)
            {
                objectStore.Solution.SolutionOpened -= Solution_SolutionOpened;
                objectStore.Solution.SolutionClosed -= Solution_SolutionClosed;
                objectStore.Solution.ProjectAdded -= Solution_ProjectAdded;
                objectStore.Solution.ProjectRemoved -= Solution_ProjectRemoved;
                objectStore.Solution.CatalogAdded -= Solution_CatalogAdded;
            }

            if (theView != null)
            {
                theView.SelectedObjectChanged -= View_SelectedObjectChanged;
                theView.DropTargetSelected -= View_DropTargetSelected;
            }
            // Views in tab pages were subscribed in AddView as well, so each tab's first control
            // is unhooked the same way.
            if (tabControl.TabPages.Count > 0)
            {
                foreach (TabPage tabPage in tabControl.TabPages)
                {
                    IStructureViewControl aView = tabPage.Controls[0] as IStructureViewControl;
                    if (aView != null)
                    {
                        aView.SelectedObjectChanged -= View_SelectedObjectChanged;
                        aView.DropTargetSelected -= View_DropTargetSelected;
                    }
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Private Methods

        private void SelectedSolutionObjectContext_ValueChanged(object sender, ContextValueChangedEventArgs e)
        {
            // When the change arrives on a thread other than the control's own, the handler
            // re-runs itself there through Invoke and the first call returns.
            if (InvokeRequired)
            {
                Invoke(new ContextValueChangedEventHandler(SelectedSolutionObjectContext_ValueChanged), new object[] { sender, e });
                return;
            }

            // The object to show is the SelectedObject of an ISelectedObject. For a
            // multi-selection whose SelectedObject is null, it is the FocusedObject instead, and
            // any other non-null value is used as it is. A null result leaves the views untouched.
            ISelectedObject selection = e.NewValue as ISelectedObject;

            object selectedObject = null;
            if (selection != null)
            {
                if (selection.SelectedObject != null)
                {
                    selectedObject = selection.SelectedObject;
                }
                else if(selection.SelectedObjects != null)
                {
                    selectedObject = selection.FocusedObject;
                }
            }
            else
            {
                selectedObject = e.NewValue;
            }

            if (selectedObject == null)
            {
                return;
            }
            
            Syritia.ObjectStore.Model.IObject modelObject = null;
            // For an association role the root comes from its Supplier, while the role object
            // itself is still what gets revealed and selected.
            IAssociationRoleObject associationRole = selectedObject as IAssociationRoleObject;
            if (associationRole != null)
            {
                modelObject = associationRole.Supplier as Syritia.ObjectStore.Model.IObject;
            }
            else
            {
                modelObject = selectedObject as Syritia.ObjectStore.Model.IObject;
            }

            IRoot objectRoot = null;

            if (modelObject != null)
            {
                objectRoot = modelObject.Root;
            }

            // A view reveals the object only when its RootObject is that root, its provider
            // supports EnsureVisible and the object is not yet visible; every view then gets the
            // object as SelectedObject. If no model object was found, objectRoot stays null and
            // only views whose RootObject is also null take the reveal step.
            if (theView != null)
            {
                if (theView.RootObject == objectRoot && theView.StructureProvider.SupportsEnsureVisible)
                {
                    if (!theView.IsObjectVisible(selectedObject))
                    {
                        theView.StructureProvider.EnsureVisible(selectedObject);
                    }
                }
                theView.SelectedObject = selectedObject;
            }
            else
            {
                foreach (TabPage tabPage in tabControl.TabPages)
                {
                    IStructureViewControl aView = tabPage.Controls[0] as IStructureViewControl;
                    // A tab page whose first control is not a view breaks the layout AddView
                    // keeps, and this raises InvalidOperationException.
                    if (aView == null)
                    {
                        throw new System.InvalidOperationException();
                    }
                    if (aView.RootObject == objectRoot && aView.StructureProvider.SupportsEnsureVisible)
                    {
                        if (!aView.IsObjectVisible(selectedObject))
                        {
                            aView.StructureProvider.EnsureVisible(selectedObject);
                        }
                    }
                    aView.SelectedObject = selectedObject;
                }
            }
        }

        /// <summary>
        /// Compares the '/'-separated path, starting from its last segment, with the names of this
        /// control and its ancestors. For "Main/left/SolutionView", segment 2 is checked against
        /// this.Name, segment 1 against Parent.Name and segment 0 against the grandparent, and any
        /// mismatch returns false. If the path has more segments than there are ancestors, the loop
        /// ends at a null parent and returns true, and ancestors above the first segment are never
        /// checked.
        /// </summary>
        private bool MatchName(string name)
        {
            // check hierachy
            string[] nameList = name.Split('/');
            System.Windows.Forms.Control view = this;
            for (int i = nameList.Length - 1; i >= 0 && view != null; view = view.Parent, i--)
            {
                if (nameList[i] != view.Name)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>Set the selected object in the context storage.</summary>
        private void SetSelectedObject(object value)
        {
            // The global selected-object context is written only for a non-null value while this
            // control contains focus, so an unfocused SolutionView never overwrites it. The
            // solution-object context is written every time, null included, which is how closing a
            // solution clears it. If that write raises ValueChanged,
            // SelectedSolutionObjectContext_ValueChanged selects the same object in the views.
            if (value != null
                && selectedObjectContext != null
                && ContainsFocus)
            {
                selectedObjectContext.Value = value;
            }
            if (selectedSolutionObjectContext != null)
            {
                selectedSolutionObjectContext.Value = value;
            }
        }

        /// <summary>Set the working project context storage.</summary>
        private void SetWorkingRoot(IRoot root)
        {
            if (solutionContext != null)
            {
                solutionContext.Value = root;
            }
        }

        /// <summary>
        /// The first call, made with no view and no tabs, puts the view straight into the control
        /// with a 3D border and keeps the tab control hidden. The second call moves that view into
        /// a tab labelled theDisplayName, removes its border and clears theView, then adds the new
        /// view in its own tab; later calls only add tabs. A display name comes from the resource
        /// service keyed by DisplayName, with the key itself passed as the second argument. Failing
        /// that it is SolutionViewName, and failing both it is the provider's type name.
        /// </summary>
        private void AddView(IStructureProvider provider, SolutionViewConfiguration config)
        {
            IStructureViewControl aView;

            if (theView == null && tabControl.TabPages.Count == 0)
            {
                theView = aView = CreateStructureViewControl(config.StructureViewControl);
                theView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
                this.Controls.Add(theView as Control);
                tabControl.Visible = false;
                if (!string.IsNullOrEmpty(config.DisplayName))
                {
                    theDisplayName = resourceService.GetString(config.DisplayName, config.DisplayName);
                }
                else if (!string.IsNullOrEmpty(config.SolutionViewName))
                {
                    theDisplayName = config.SolutionViewName;
                }
                else
                {
                    theDisplayName = provider.GetType().Name;
                }
            }
            else
            {
                TabPage aTabPage;

                if (theView != null)
                {
                    aTabPage = new TabPage(theDisplayName);
                    aTabPage.ImageIndex = RegisterImage(config.IconName);
                    aTabPage.BorderStyle = BorderStyle.None;
                    aTabPage.Enter += page_Enter;
                    tabControl.TabPages.Add(aTabPage);
                    this.Controls.Remove(theView as Control);
                    aTabPage.Controls.Add(theView as Control);
                    theView.BorderStyle = BorderStyle.None;
                    theView = null;
                }

                string displayName;
                if (!string.IsNullOrEmpty(config.DisplayName))
                {
                    displayName = resourceService.GetString(config.DisplayName, config.DisplayName);
                }
                else if (!string.IsNullOrEmpty(config.SolutionViewName))
                {
                    displayName = config.SolutionViewName;
                }
                else
                {
                    displayName = provider.GetType().Name;
                }

                aView = CreateStructureViewControl(config.StructureViewControl);
                aTabPage = new TabPage(displayName);
                aTabPage.ImageIndex = RegisterImage(config.IconName);
                aTabPage.Enter += page_Enter;
                tabControl.TabPages.Add(aTabPage);
                aTabPage.Controls.Add(aView as Control);
                tabControl.Visible = true;
            }

            // Each new view is wired the same way whether it is alone or in a tab, and its Enter
            // handler publishes its selection when it gets focus.
            aView.Site = Site;
            aView.SelectionMode = config.SelectionMode;
            aView.Dock = DockStyle.Fill;
            aView.StructureProvider = provider;
            aView.Visible = true;
            aView.AllowDrop = config.AllowDrop;
            aView.ContextMenuName = config.ContextMenuName;
            aView.SelectedObjectChanged += View_SelectedObjectChanged;
            aView.DropTargetSelected += View_DropTargetSelected;
            aView.Enter += view_Enter;

            // An already open solution raises no SolutionOpened for this view, so its roots and
            // the contexts are set here. Any solution type other than the three handled below
            // leaves the new view without roots.
            if (objectStore.Solution.IsOpen)
            {
                // A General solution shows all of its projects as roots; three projects, for
                // example, give a three-element array copied from Projects.Values. An existing
                // global selection is shown in the new view; without one, the working project is
                // published as the selection.
                if (objectStore.Solution.SolutionType == SolutionType.General)
                {
                    IProject[] roots = new IProject[objectStore.Solution.Projects.Count];
                    objectStore.Solution.Projects.Values.CopyTo(roots, 0);

                    aView.RootObjects = roots;
                    if (selectedObjectContext.Value != null)
                    {
                        aView.SelectedObject = selectedObjectContext.Value;
                    }
                    else
                    {
                        SetSelectedObject(objectStore.Solution.WorkingProject);
                    }
                    SetWorkingRoot(objectStore.Solution.WorkingProject);
                }
                else if (objectStore.Solution.SolutionType == SolutionType.Repository ||
                         objectStore.Solution.SolutionType == SolutionType.Sql)
                {
                    // Repository and Sql solutions show only the working catalog and follow the
                    // same selection rule as above.
                    aView.RootObject = objectStore.Solution.WorkingCatalog;

                    if (selectedObjectContext.Value != null)
                    {
                        aView.SelectedObject = selectedObjectContext.Value;
                    }
                    else
                    {
                        SetSelectedObject(objectStore.Solution.WorkingCatalog);
                    }
                    SetWorkingRoot(objectStore.Solution.WorkingCatalog);
                }
            }
        }

        /// <summary>
        /// Moves focus from an entered tab page to its first control, the view. The static
        /// selecting flag is shared with SolutionView_Enter and with every other SolutionView, so
        /// an Enter that arrives during any of their Select calls is ignored.
        /// </summary>
        private static void page_Enter(object sender, EventArgs e)
        {
            TabPage tab = sender as TabPage;
            // Mono raises Enter again while the selection below is under way; the flag ends that loop.
            if (tab != null && tab.Controls.Count > 0 && !selecting)
            {
                selecting = true;
                try
                {
                    tab.Controls[0].Select();
                }
                finally
                {
                    selecting = false;
                }
            }
        }

        /// <summary>
        /// Publishes the view's existing selection to the global selected-object context when the
        /// view gains focus, without the ContainsFocus check that SetSelectedObject makes. A view
        /// with nothing selected leaves the context as it was.
        /// </summary>
        private void view_Enter(object sender, EventArgs e)
        {
            IStructureViewControl view = (IStructureViewControl) sender;
            if (view.SelectedObject != null)
            {
                selectedObjectContext.Value = view.SelectedObject;
            }
        }

        /// <summary>
        /// Passing true makes Type.GetType throw when the name cannot be resolved, and the cast
        /// throws InvalidCastException when the type is not an IStructureViewControl.
        /// </summary>
        private static IStructureViewControl CreateStructureViewControl(string typeName)
        {
            Type theType = Type.GetType(typeName, true);
            return (IStructureViewControl)Activator.CreateInstance(theType);
        }

        /// <summary>
        /// Returns the image-list index for a named icon, loading it once and then reusing it by
        /// key, and prefers an icon over an image of the same name. An empty name, or one the
        /// resource service knows neither as icon nor as image, gives index 0, the entry keyed
        /// "Solution.ico" in InitializeComponent.
        /// </summary>
        private int RegisterImage(string name)
        {
            if (!string.IsNullOrEmpty(name))
            {
                if (tabControl.ImageList.Images.ContainsKey(name))
                {
                    return tabControl.ImageList.Images.IndexOfKey(name);
                }
                Icon icon = resourceService.GetIcon(name);
                if (icon != null)
                {
                    tabControl.ImageList.Images.Add(name, icon);
                    return tabControl.ImageList.Images.IndexOfKey(name);
                }
                Image image = resourceService.GetImage(name);
                if (image != null)
                {
                    tabControl.ImageList.Images.Add(name, image);
                    return tabControl.ImageList.Images.IndexOfKey(name);
                }
            }
            return 0;
        }

        /// <summary>
        /// A selection change in any view goes through SetSelectedObject, so it reaches the global
        /// context only while this control has focus.
        /// </summary>
        private void View_SelectedObjectChanged(object sender, StructureViewEventArgs e)
        {
            IStructureViewControl view = (IStructureViewControl) sender;
            SetSelectedObject(view.SelectedObject);
        }

        /// <summary>
        /// Publishes the tag object of the drop target chosen in any view to the
        /// current-drop-target context.
        /// </summary>
        private void View_DropTargetSelected(object sender, StructureViewEventArgs e)
        {
            currentDropTargetObject.Value = e.TagObject;
        }

        /// <summary>
        /// In a General solution, each view gets the working project as its single root; in
        /// Repository and Sql solutions, each gets the working catalog. That same object then
        /// becomes the selection and the working root, and any other solution type changes nothing.
        /// </summary>
        private void Solution_SolutionOpened(object sender, EventArgs e)
        {
            if (InvokeRequired)
            {
                Invoke(new EventHandler<EventArgs>(Solution_SolutionOpened), sender, e);
                return;
            }

            if (objectStore.Solution.SolutionType == SolutionType.General)
            {
                if (theView != null)
                {
                    theView.RootObject = objectStore.Solution.WorkingProject;
                }
                else
                {
                    foreach (TabPage tabPage in tabControl.TabPages)
                    {
                        IStructureViewControl aView = (IStructureViewControl)tabPage.Controls[0];
                        aView.RootObject = objectStore.Solution.WorkingProject;
                    }
                }
                SetSelectedObject(objectStore.Solution.WorkingProject);
                SetWorkingRoot(objectStore.Solution.WorkingProject);
            }
            else if (objectStore.Solution.SolutionType == SolutionType.Repository ||
                     objectStore.Solution.SolutionType == SolutionType.Sql)
            {
                if (theView != null)
                {
                    theView.RootObject = objectStore.Solution.WorkingCatalog;
                }
                else
                {
                    foreach (TabPage tabPage in tabControl.TabPages)
                    {
                        IStructureViewControl aView = (IStructureViewControl)tabPage.Controls[0];
                        aView.RootObject = objectStore.Solution.WorkingCatalog;
                    }
                }
                SetSelectedObject(objectStore.Solution.WorkingCatalog);
                SetWorkingRoot(objectStore.Solution.WorkingCatalog);
            }
        }

        /// <summary>
        /// Both contexts are cleared first, and then every view loses its root and its provider.
        /// </summary>
        private void Solution_SolutionClosed(object sender, EventArgs e)
        {
            if (InvokeRequired)
            {
                Invoke(new EventHandler<EventArgs>(Solution_SolutionClosed), sender, e);
                return;
            }

            SetSelectedObject(null);
            SetWorkingRoot(null);

            if (theView != null)
            {
                theView.RootObject = null;
                theView.StructureProvider = null;
            }
            else
            {
                foreach (TabPage tabPage in tabControl.TabPages)
                {
                    IStructureViewControl aView = (IStructureViewControl)tabPage.Controls[0];
                    aView.RootObject = null;
                    aView.StructureProvider = null;
                }
            }

        }

        /// <summary>
        /// Every view is reset to the working project, which is then published again, whatever the
        /// solution type.
        /// </summary>
        private void Solution_ProjectAdded(object sender, ProjectEventArgs e)
        {
            if (InvokeRequired)
            {
                Invoke(new EventHandler<ProjectEventArgs>(Solution_ProjectAdded), sender, e);
                return;
            }

            if (theView != null)
            {
                theView.RootObject = objectStore.Solution.WorkingProject;
            }
            else
            {
                foreach (TabPage tabPage in tabControl.TabPages)
                {
                    IStructureViewControl aView = (IStructureViewControl)tabPage.Controls[0];
                    aView.RootObject = objectStore.Solution.WorkingProject;
                }
            }
            SetSelectedObject(objectStore.Solution.WorkingProject);
            SetWorkingRoot(objectStore.Solution.WorkingProject);
        }

        /// <summary>
        /// The views go back to the working project, which is null once the last project has gone.
        /// </summary>
        private void Solution_ProjectRemoved(object sender, ProjectEventArgs e)
        {
            if (InvokeRequired)
            {
                Invoke(new EventHandler<ProjectEventArgs>(Solution_ProjectRemoved), sender, e);
                return;
            }

            if (theView != null)
            {
                theView.RootObject = objectStore.Solution.WorkingProject;
            }
            else
            {
                foreach (TabPage tabPage in tabControl.TabPages)
                {
                    IStructureViewControl aView = (IStructureViewControl)tabPage.Controls[0];
                    aView.RootObject = objectStore.Solution.WorkingProject;
                }
            }
            SetSelectedObject(objectStore.Solution.WorkingProject);
            SetWorkingRoot(objectStore.Solution.WorkingProject);
        }

        /// <summary>
        /// Only the working catalog counts here, and the check runs before marshalling, so any
        /// other catalog returns at once on the thread that raised the event.
        /// </summary>
        private void Solution_CatalogAdded(object sender, CatalogEventArgs e)
        {
            if (e.Catalog == objectStore.Solution.WorkingCatalog)
            {

                if (InvokeRequired)
                {
                    Invoke(new EventHandler<CatalogEventArgs>(Solution_CatalogAdded), sender, e);
                    return;
                }

                if (theView != null)
                {
                    theView.RootObject = e.Catalog;
                }
                else
                {
                    foreach (TabPage tabPage in tabControl.TabPages)
                    {
                        IStructureViewControl aView = (IStructureViewControl)tabPage.Controls[0];
                        aView.RootObject = e.Catalog;
                    }
                }
                SetSelectedObject(e.Catalog);
                SetWorkingRoot(e.Catalog);
            }

        }

        
        /// <summary>
        /// Passes focus on to the current view, which is the single view or the view in the
        /// selected tab; InitializeComponent hooks this handler to Enter.
        /// </summary>
        private void SolutionView_Enter(object sender, EventArgs e)
        {
            // Mono raises Enter again while the selection below is under way; the flag ends that loop.
            Control control = this.StructureViewControl as Control;
            if (control != null && !selecting)
            {
                selecting = true;
                try
                {
                    control.Select();
                }
                finally
                {
                    selecting = false;
                }
            }
        }

        /// <summary>
        /// Static, so one guard against repeated entry covers every SolutionView and both Enter
        /// handlers.
        /// </summary>
        private static bool selecting;

        #endregion

        #region Component Designer generated code
        /// <summary>
        /// The tab control starts hidden and docked to fill, and it uses imageList, whose first
        /// image is keyed "Solution.ico" and serves as RegisterImage's fallback.
        /// </summary>
        [SuppressMessage("Microsoft.Maintainability","CA1502:AvoidExcessiveComplexity")]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SolutionView));
            this.tabControl = new System.Windows.Forms.TabControl();
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();
            // 
            // tabControl
            // 
            this.tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl.ImageList = this.imageList;
            this.tabControl.Location = new System.Drawing.Point(0, 0);
            this.tabControl.Name = "tabControl";
            this.tabControl.SelectedIndex = 0;
            this.tabControl.Size = new System.Drawing.Size(403, 279);
            this.tabControl.TabIndex = 0;
            this.tabControl.TabStop = false;
            this.tabControl.Visible = false;
            // 
            // imageList
            // 
            this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList.Images.SetKeyName(0, "Solution.ico");
            // 
            // SolutionView
            // 
            this.Controls.Add(this.tabControl);
            this.Name = "SolutionView";
            this.Size = new System.Drawing.Size(403, 279);
            this.Enter += new System.EventHandler(this.SolutionView_Enter);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
