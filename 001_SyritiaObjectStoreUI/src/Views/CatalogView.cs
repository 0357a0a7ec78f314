/*
 * Shows each open catalog of the object store's solution, except the working catalog, in its own
 * structure view control, and keeps those views in step with shared UI contexts. While one catalog
 * is shown, its view sits directly on this control in theView. When a second catalog arrives,
 * AddView moves the first view into a tab page and gives each later catalog its own page.
 * RemoveView goes back to a bare view once only one page is left. Initialize must run after the
 * control is sited, because it fetches services and contexts, subscribes to solution and context
 * events, filters configurations and builds views for catalogs already open. Selection flows both
 * ways: view events write the catalog, object and drop-target contexts, and context changes pick
 * the tab and the selected object in the views.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.Components.Design;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStore.Persistence;
using Syritia.ObjectStoreUI.StructureProvider;
using Syritia.UIFramework;

namespace Syritia.ObjectStoreUI.Views {
	/// <summary>
	/// View that displays a catalog.
	/// </summary>
	[SyritiaComponentConfiguration("Syritia.ObjectStoreUI.CatalogViews", typeof(CatalogViewConfiguration))]
	public class CatalogView : UserControl, IControlBarControl {

		/// <summary>
		/// Set in Initialize; its Solution supplies the catalogs and the add, open, remove and
		/// close events this view reacts to.
		/// </summary>
		IObjectStore objectStore;
		/// <summary>
		/// Non-null only while exactly one catalog view sits directly on this control; while it is
		/// null, the views live on tabControl pages, or there are none.
		/// </summary>
		IStructureViewControl theView;

		/// <summary>
		/// The global selection; it is written only while focus is inside this control, by
		/// view_Enter and the SelectedCatalogObject setter.
		/// </summary>
		IContext selectedObjectContext;
		/// <summary>
		/// Written by SetSelectedCatalog and also observed through ValueChanged, so this control
		/// both drives and follows the selected catalog.
		/// </summary>
		IContext selectedCatalogContext;
		IContext selectedCatalogObjectContext;

		/// <summary>
		/// Receives the TagObject of each DropTargetSelected event from any view.
		/// </summary>
		IContext currentDropTargetObject;

		/// <summary>
		/// Holds only the configurations whose view name is empty or matches this control's parent
		/// chain; GetConfiguration searches it per catalog.
		/// </summary>
		private CatalogViewConfiguration[] configurations;
		private ISyritiaConfigurationService configService;
		private ICommonResourceService2 resourceService;

		/// <summary>
		/// Constructor.
		/// </summary>
		public CatalogView() {
			InitializeComponent();
		}

		/// <summary>
		/// Cleanup any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing) {
			if (disposing && components != null) {
				components.Dispose();
			}
			// Runs even when disposing is false, so the solution, contexts and views drop their
			// handlers pointing into this control.
			UnregisterEventListeners();
			base.Dispose(disposing);
		}


		#region IControlBarControl Members

		/// <summary>
		/// Initializes this view.
		/// </summary>
		public void Initialize() {
			// Site must already be set here; every service and context below comes from it, and a
			// missing service throws ServiceNotFoundException.
			IUIFramework uim = this.Site.GetService(typeof(IUIFramework)) as IUIFramework;
			if (uim == null) {
				throw new ServiceNotFoundException(typeof(IUIFramework).FullName);
			}

			this.selectedObjectContext = uim.GetContext("Syritia.UIFramework.SelectedObject");
			this.selectedCatalogContext = uim.GetContext("Syritia.ObjectStore.SelectedCatalog");
			this.currentDropTargetObject = uim.GetContext("Syritia.ObjectStoreUI.CurrentDropTarget");
			this.selectedCatalogContext.ValueChanged += new ContextValueChangedEventHandler(SelectedCatalogContext_ValueChanged);
			this.selectedCatalogObjectContext = uim.GetContext("Syritia.ObjectStore.SelectedCatalogObject");
			this.selectedCatalogObjectContext.ValueChanged += new ContextValueChangedEventHandler(SelectedCatalogObjectContext_ValueChanged);

			objectStore = this.Site.GetService(typeof(IObjectStore)) as IObjectStore;
			if (objectStore == null) {
				throw new ServiceNotFoundException(typeof(IObjectStore).FullName);
			}
			objectStore.Solution.SolutionClosed += new EventHandler<EventArgs>(Solution_SolutionClosed);
			objectStore.Solution.CatalogAdded += new EventHandler<CatalogEventArgs>(Solution_CatalogAdded);
			// CatalogOpened shares the CatalogAdded handler, so opening an existing catalog and
			// adding a new one both build a view.
			objectStore.Solution.CatalogOpened += new EventHandler<CatalogEventArgs>(Solution_CatalogAdded);
			objectStore.Solution.CatalogRemoved += new EventHandler<CatalogEventArgs>(Solution_CatalogRemoved);

			configService = this.Site.GetService(typeof(ISyritiaConfigurationService)) as ISyritiaConfigurationService;
			if (configService == null) {
				throw new ServiceNotFoundException(typeof(ISyritiaConfigurationService).FullName);
			}
			resourceService = this.Site.GetService(typeof(ICommonResourceService2)) as ICommonResourceService2;
			if (resourceService == null) {
				throw new ServiceNotFoundException(typeof(ICommonResourceService2).FullName);
			}

			CatalogViewConfiguration[] configs = configService.ReadConfiguration("Syritia.ObjectStoreUI.CatalogViews") as CatalogViewConfiguration[];
			// With nothing configured, one newly constructed configuration is used, so the filter
			// below still has an entry to judge.
			if ((configs == null) || (configs.Length == 0)) {
				configs = new CatalogViewConfiguration[] { new CatalogViewConfiguration() };
			}

			//
			// Filter by name
			//

			List<CatalogViewConfiguration> listConfigs = new List<CatalogViewConfiguration>();
			foreach (CatalogViewConfiguration config in configs) {

				// A configuration without a view name applies to every CatalogView; otherwise
				// MatchName checks its slash-separated path against this control's name chain.
				if (string.IsNullOrEmpty(config.CatalogViewName) || this.MatchName(config.CatalogViewName)) {
					listConfigs.Add(config);
				}
			}
			this.configurations = listConfigs.ToArray();

			//
			// Add views for the open catalogs
			//

			if (objectStore.Solution.IsOpen) {

				// The control is hidden while views are built and shown again only if it was
				// visible before, so it never becomes visible just because Initialize ran.
				bool visible = this.Visible;
				if (this.Visible) {
					this.Visible = false;
				}

				foreach (ICatalog catalog in objectStore.Solution.Catalogs.Values) {
					// The working catalog never gets a view; AddView repeats this check for
					// catalogs that arrive later through events.
					if (catalog != objectStore.Solution.WorkingCatalog) {
						AddView(catalog, GetConfiguration(catalog.Name));
					}
				}

				if (visible != this.Visible) {
					this.Visible = true;
				}
			}
		}

		/// <summary>
		/// Each removal builds a new delegate that compares equal to the one added, because
		/// delegates compare by target and method. Every field touched is null-checked, so this can
		/// run before Initialize or more than once.
		/// </summary>
		public void UnregisterEventListeners() {
			if (selectedCatalogContext != null) {
				selectedCatalogContext.ValueChanged -= new ContextValueChangedEventHandler(SelectedCatalogContext_ValueChanged);
			}
			if (selectedCatalogObjectContext != null) {
				selectedCatalogObjectContext.ValueChanged -= new ContextValueChangedEventHandler(SelectedCatalogObjectContext_ValueChanged);
			}
			if ((objectStore != null) && (objectStore.Solution != null)) {
				objectStore.Solution.SolutionClosed -= new EventHandler<EventArgs>(Solution_SolutionClosed);
				objectStore.Solution.CatalogAdded -= new EventHandler<CatalogEventArgs>(Solution_CatalogAdded);
				objectStore.Solution.CatalogOpened -= new EventHandler<CatalogEventArgs>(Solution_CatalogAdded);
				objectStore.Solution.CatalogRemoved -= new EventHandler<CatalogEventArgs>(Solution_CatalogRemoved);
			}

			// Remove any remaining callbacks
			if (theView != null) {

				theView.SelectedObjectChanged -= new EventHandler<StructureViewEventArgs>(View_SelectedObjectChanged);
				theView.DropTargetSelected -= new EventHandler<StructureViewEventArgs>(View_DropTargetSelected);
				theView.ObjectChecked -= new EventHandler<StructureViewEventArgs>(View_ObjectChecked);
				theView.Load -= new EventHandler(CatalogView_Load);
				theView.Enter -= new EventHandler(view_Enter);
			}
			if (tabControl.TabPages.Count > 0) {
				foreach (TabPage page in tabControl.TabPages) {
					page.Enter -= new EventHandler(page_Enter);
					IStructureViewControl view = page.Controls[0] as IStructureViewControl;
					if (view != null) {
						view.SelectedObjectChanged -= new EventHandler<StructureViewEventArgs>(View_SelectedObjectChanged);
						view.DropTargetSelected -= new EventHandler<StructureViewEventArgs>(View_DropTargetSelected);
						view.ObjectChecked -= new EventHandler<StructureViewEventArgs>(View_ObjectChecked);
						view.Load -= new EventHandler(CatalogView_Load);
						view.Enter -= new EventHandler(view_Enter);
					}
				}
			}
		}

		/// <summary>
		/// Gets the view controls that represent the catalog.
		/// </summary>
		public IList<IStructureViewControl> StructureViewControls {
			// Returns either the single bare view or the view on each tab page, in tab order,
			// wrapped read-only so callers cannot change the list.
			get {
				List<IStructureViewControl> views = new List<IStructureViewControl>();
				if (theView != null) {
					views.Add(theView);
				}
				else {
					foreach (TabPage page in tabControl.TabPages) {
						IStructureViewControl view = page.Controls[0] as IStructureViewControl;
						if (view != null) {
							views.Add(view);
						}
					}
				}
				return views.AsReadOnly();
			}
		}

		/// <summary>
		/// Gets the current view control for this view.
		/// </summary>
		public IStructureViewControl StructureViewControl {
			// In tabbed mode, this is the view on the selected tab; it is null when there is
			// neither a bare view nor a selected tab.
			get {
				if (theView != null) {
					return theView;
				}
				else if ((tabControl != null) && (tabControl.TabCount > 0) && (tabControl.SelectedTab != null)) {
					return tabControl.SelectedTab.Controls[0] as IStructureViewControl;
				}
				return null;
			}
		}

		/// <summary>
		/// Compares path segments from the last one backwards with this control, then its parent,
		/// and so on. For example, "MainForm/CatalogView" matches only when this control is named
		/// CatalogView and its parent MainForm. Segments beyond the top of the parent chain are not
		/// checked.
		/// </summary>
		private bool MatchName(string name) {
			string[] parts = name.Split('/');
			Control parent = this;

			for (int n = parts.Length - 1; (n >= 0) && (parent != null); parent = parent.Parent, n--) {
				if (parts[n] != parent.Name) {
					return false;
				}
			}
			return true;
		}

		#endregion

		#region protected members

		/// <summary>
		/// Setting the value raises ValueChanged, which comes back into
		/// SelectedCatalogContext_ValueChanged and selects the matching tab.
		/// </summary>
		void SetSelectedCatalog(ICatalog value) {
			if (this.selectedCatalogContext != null) {
				this.selectedCatalogContext.Value = value;
			}
		}

		/// <summary>
		/// Handles the layout transitions. With catalog A first, A's view becomes theView and the
		/// tabs stay hidden. When B is added, A's view moves into a new page "A", theView becomes
		/// null and B gets its own page. When C is added, only a page for C is added.
		/// </summary>
		private void AddView(ICatalog catalog, CatalogViewConfiguration config) {
			// Nothing is added for the working catalog or for a configuration marked Hidden.
			if ((catalog == objectStore.Solution.WorkingCatalog) || config.Hidden) {
				return;
			}

			IStructureProvider provider = CreateProvider(config.Provider);
			IStructureViewControl view;
			if ((theView == null) && (tabControl.TabPages.Count == 0)) {
				theView = view = CreateStructureViewControl(config.StructureViewControl);
				theView.BorderStyle = BorderStyle.Fixed3D;
				this.Controls.Add(theView as Control);

				tabControl.Visible = false;
			}
			else {
				TabPage page;
				if (theView != null) {
					// The bare view's root was set to a catalog when it was added, so the cast
					// holds here.
					ICatalog theCatalog = (ICatalog)theView.RootObject;
					page = new TabPage(theCatalog.DisplayName);
					page.BorderStyle = BorderStyle.None;
					page.ImageIndex = RegisterImage(theCatalog, config.IconName);
					page.Enter += new EventHandler(page_Enter);
					tabControl.TabPages.Add(page);

					// The control changes parent from this control to the page and drops its 3D
					// border, because the tab page now frames it.
					this.Controls.Remove(theView as Control);
					page.Controls.Add(theView as Control);

					theView.BorderStyle = BorderStyle.None;
					theView = null;
				}

				// After this point, view refers to the new control in both branches, so the setup
				// below applies to whichever one was created.
				view = CreateStructureViewControl(config.StructureViewControl);
				page = new TabPage(catalog.DisplayName);
				page.ImageIndex = RegisterImage(catalog, config.IconName);
				page.Enter += new EventHandler(page_Enter);
				tabControl.TabPages.Add(page);

				page.Controls.Add(view as Control);

				tabControl.Visible = true;
			}

			view.Site = this.Site;
			view.SelectionMode = config.SelectionMode;
			view.Dock = DockStyle.Fill;
			view.StructureProvider = provider;
			view.Visible = true;
			view.ShowCheckBoxes = config.ShowCheckBoxes;
			view.AllowDrop = config.AllowDrop;
			view.ContextMenuName = config.ContextMenuName;

			view.ObjectChecked += new EventHandler<StructureViewEventArgs>(View_ObjectChecked);
			view.SelectedObjectChanged += new EventHandler<StructureViewEventArgs>(View_SelectedObjectChanged);
			view.DropTargetSelected += new EventHandler<StructureViewEventArgs>(View_DropTargetSelected);
			view.Load += new EventHandler(CatalogView_Load);
			view.Enter += new EventHandler(view_Enter);

			// RootObject is assigned only after the site, provider, settings and handlers are in
			// place.
			view.RootObject = catalog;

			// The new catalog becomes the selected catalog; through the context handler, this also
			// brings its tab to the front.
			SetSelectedCatalog(catalog);
		}

		/// <summary>
		/// Static because it uses only the sender and the static selecting flag; that flag is
		/// shared with CatalogView_Enter and with every instance.
		/// </summary>
		private static void page_Enter(object sender, EventArgs e) {
			TabPage page = sender as TabPage;
			if (page != null) {
				// Mono raises Enter again while the selection below is under way; the flag ends that loop.
				if (page.Controls.Count > 0 && !selecting) {
					selecting = true;
					try {
						// Moves focus from the tab page to the structure view it holds.
						page.Controls[0].Select();
					}
					finally {
						selecting = false;
					}
				}
			}
		}

		/// <summary>
		/// When focus enters a view, its current selection becomes the global selected object; a
		/// view with nothing selected leaves the context as it was.
		/// </summary>
		private void view_Enter(object sender, EventArgs e) {
			IStructureViewControl view = (IStructureViewControl)sender;
			if (view.SelectedObject != null) {
				this.selectedObjectContext.Value = view.SelectedObject;
			}
		}

		/// <summary>
		/// Looks up the configuration by the view's catalog name and resolves each EnsureVisible id
		/// through the object manager. Ids that resolve to nothing are skipped, and the first
		/// resolved object becomes the selection. For example, with ids "a" and "b" where only "b"
		/// resolves, b is expanded and selected; if none resolve, the selection is set to null.
		/// </summary>
		void CatalogView_Load(object sender, EventArgs e) {
			IStructureViewControl view = (IStructureViewControl)sender;
			CatalogViewConfiguration config = GetConfiguration(((ICatalog)view.RootObject).Name);
			if ((config.EnsureVisible != null) && (config.EnsureVisible.Length > 0)) {
				object objectToEnsureVisible = null;


				foreach (string id in config.EnsureVisible) {

					object ensureVisibleObject = objectStore.ObjectManager.GetObject(id);
					if (ensureVisibleObject != null) {

						view.StructureProvider.EnsureVisible(ensureVisibleObject);
						if (objectToEnsureVisible == null) {
							objectToEnsureVisible = ensureVisibleObject;
						}
					}
				}

				view.SelectedObject = objectToEnsureVisible;
			}
		}

		/// <summary>
		/// Creates a new structure view control.
		/// </summary>
		/// <param name="typeName">Assembly-qualified type name of the control to be created.</param>
		private static IStructureViewControl CreateStructureViewControl(string typeName) {
			// With throwOnError set to true, an unknown type name throws instead of returning
			// null.
			Type t = Type.GetType(typeName, true);
			return (IStructureViewControl)Activator.CreateInstance(t);
		}

		/// <summary>
		/// Tries, in order, a resource image by name, then a resource icon by name, then the
		/// catalog's DefaultImageAttribute value keyed by the catalog's name. It returns the
		/// ImageList index of the added entry, or -1 when no image was found, which leaves the tab
		/// without an icon.
		/// </summary>
		private int RegisterImage(ICatalog obj, string name) {
			// first try to find the image from the resource service
			if (!string.IsNullOrEmpty(name)) {
				Image image = resourceService.GetImage(name);
				if (image != null) {
					this.tabControl.ImageList.Images.Add(name, image);
					return this.tabControl.ImageList.Images.IndexOfKey(name);
				}

				Icon icon = resourceService.GetIcon(name);
				if (icon != null) {
					this.tabControl.ImageList.Images.Add(name, icon);
					return this.tabControl.ImageList.Images.IndexOfKey(name);
				}
			}

			object resource = DefaultImageAttribute.GetValue(obj);
			Image img = resource as Image;
			if (img != null) {
				this.tabControl.ImageList.Images.Add(obj.Name, img);
				return this.tabControl.ImageList.Images.IndexOfKey(obj.Name);
			}
			Icon ico = resource as Icon;
			if (ico != null) {
				this.tabControl.ImageList.Images.Add(obj.Name, ico);
				return this.tabControl.ImageList.Images.IndexOfKey(obj.Name);
			}
			return -1;
		}

		/// <summary>
		/// Detaches every handler and clears root and provider before the page goes. If exactly one
		/// page remains afterwards, its view is lifted back onto this control as theView with a 3D
		/// border. For example, three pages become two and stay tabbed, while two pages become one
		/// and collapse to a bare view.
		/// </summary>
		private void RemoveView(TabPage page) {
			IStructureViewControl view = (IStructureViewControl)page.Controls[0];

			view.SelectedObjectChanged -= new EventHandler<StructureViewEventArgs>(View_SelectedObjectChanged);
			view.DropTargetSelected -= new EventHandler<StructureViewEventArgs>(View_DropTargetSelected);
			view.ObjectChecked -= new EventHandler<StructureViewEventArgs>(View_ObjectChecked);
			view.Load -= new EventHandler(CatalogView_Load);
			view.Enter -= new EventHandler(view_Enter);
			view.RootObject = null;
			view.StructureProvider = null;

			page.Enter -= new EventHandler(page_Enter);
			tabControl.TabPages.Remove(page);
			if (tabControl.TabPages.Count == 1) {
				TabPage childPage = tabControl.TabPages[0];
				theView = (IStructureViewControl)childPage.Controls[0];
				childPage.Controls.Remove(theView as Control);
				childPage.Enter -= new EventHandler(page_Enter);
				tabControl.TabPages.Remove(childPage);

				tabControl.Visible = false;

				theView.BorderStyle = BorderStyle.Fixed3D;
				this.Controls.Add(theView as Control);
			}
		}

		/// <summary>
		/// An exact CatalogName match is returned at once. Otherwise the last configuration with an
		/// empty CatalogName is used. If there is none, a new one is built that names
		/// CatalogStructureProvider. For example, with configurations named "" and "Main", the
		/// catalog "Main" gets the second one and "Other" gets the first.
		/// </summary>
		private CatalogViewConfiguration GetConfiguration(string catalogName) {
			CatalogViewConfiguration defaultConfig = null;
			if (this.configurations != null) {
				foreach (CatalogViewConfiguration config in this.configurations) {
					if (config.CatalogName == catalogName) {
						return config;
					}
					if (string.IsNullOrEmpty(config.CatalogName)) {
						defaultConfig = config;
					}
				}
			}
			if (defaultConfig == null) {
				defaultConfig = new CatalogViewConfiguration();
				Type t = typeof(CatalogStructureProvider);
				// Formatted as "FullName, AssemblyName", which Type.GetType in CreateProvider can
				// resolve.
				defaultConfig.Provider = String.Format("{0}, {1}", t.FullName, t.Assembly.GetName().Name);
			}
			return defaultConfig;
		}

		IStructureProvider CreateProvider(string typeName) {
			// Type.GetType returns null for an unresolvable name, and Activator.CreateInstance
			// then throws ArgumentNullException.
			Type type = Type.GetType(typeName);
			IStructureProvider provider = (IStructureProvider)Activator.CreateInstance(type);
			provider.Site = this.Site;
			return provider;
		}

		/// <summary>
		/// Matches by reference equality between the view's RootObject and the catalog; it returns
		/// null when no page holds that catalog.
		/// </summary>
		private TabPage GetPage(ICatalog catalog) {
			foreach (TabPage page in this.tabControl.TabPages) {
				IStructureViewControl view = (IStructureViewControl)page.Controls[0];
				if ((view != null) && (view.RootObject == catalog)) {
					return page;
				}
			}
			return null;
		}

		#endregion

		#region eventhandler

		void View_SelectedObjectChanged(object sender, StructureViewEventArgs e) {
			IStructureViewControl view = (IStructureViewControl)sender;
			// Goes through the SelectedCatalogObject setter, which ignores null and writes the
			// global selection only when this control has focus.
			this.SelectedCatalogObject = view.SelectedObject;
		}

		void View_DropTargetSelected(object sender, StructureViewEventArgs e) {
			this.currentDropTargetObject.Value = e.TagObject;
		}

		void View_ObjectChecked(object sender, StructureViewEventArgs e) {
			// Forwards the check with this control as the sender, so subscribers see the
			// CatalogView rather than the inner view.
			if (ObjectCkecked != null) {
				ObjectCkecked(this, e);
			}
		}

		/// <summary>
		/// Switching tabs makes the catalog shown on the new tab the selected catalog.
		/// </summary>
		private void tabControl_Selected(object sender, TabControlEventArgs e) {
			if ((tabControl.SelectedTab != null) && (tabControl.SelectedTab.Controls.Count > 0)) {
				IStructureViewControl view = (IStructureViewControl)tabControl.SelectedTab.Controls[0];
				ICatalog catalog = view.RootObject as ICatalog;
				if (catalog != null) {
					SetSelectedCatalog(catalog);
				}
			}
		}
		#endregion

		#region Catalog Events

		private void Solution_CatalogRemoved(object sender, CatalogEventArgs e) {
			// Solution events may arrive on another thread, so the handler re-runs itself on the
			// UI thread through Invoke.
			if (this.InvokeRequired) {
				this.Invoke(new EventHandler<CatalogEventArgs>(Solution_CatalogRemoved), sender, e);
				return;
			}

			// In bare-view mode, only the catalog that view shows is removed, which leaves no view
			// and hidden tabs; a different catalog is ignored.
			if (this.theView != null) {
				if (this.theView.RootObject == e.Catalog) {
					this.theView.RootObject = null;

					this.Controls.Remove((Control)theView);
					this.theView = null;
					return;
				}
			}
			else {
				TabPage page = GetPage(e.Catalog);
				if (page != null) {
					RemoveView(page);
				}
			}
		}

		private void Solution_CatalogAdded(object sender, CatalogEventArgs e) {
			if (this.InvokeRequired) {
				this.Invoke(new EventHandler<CatalogEventArgs>(Solution_CatalogAdded), sender, e);
				return;
			}

			CatalogViewConfiguration config = GetConfiguration(e.Catalog.Name);
			// AddView itself skips the working catalog and catalogs whose configuration is Hidden.
			AddView(e.Catalog, config);
		}

		private void Solution_SolutionClosed(object sender, EventArgs e) {
			if (this.InvokeRequired) {
				this.Invoke(new EventHandler<EventArgs>(Solution_SolutionClosed), sender, e);
				return;
			}

			// The selected catalog is cleared first; then every view is detached, disposed and
			// removed, and the tab control is hidden.
			SetSelectedCatalog(null);

			if (this.theView != null) {
				this.theView.SelectedObjectChanged -= new EventHandler<StructureViewEventArgs>(View_SelectedObjectChanged);
				this.theView.RootObject = null;
				this.theView.StructureProvider = null;
				this.Controls.Remove(theView as Control);
				this.theView.Dispose();
				this.theView = null;
			}
			else {
				foreach (TabPage page in this.tabControl.TabPages) {
					page.Enter -= new EventHandler(page_Enter);
					IStructureViewControl view = (IStructureViewControl)page.Controls[0];
					view.SelectedObjectChanged -= new EventHandler<StructureViewEventArgs>(View_SelectedObjectChanged);
					view.RootObject = null;
					view.StructureProvider = null;
					view.Dispose();
				}
				this.tabControl.TabPages.Clear();
				this.tabControl.Visible = false;
			}
		}

		#endregion

		#region Context Events

		void SelectedCatalogContext_ValueChanged(object sender, ContextValueChangedEventArgs e) {
			// NOTE: We need this in order to support async views.
			if (this.InvokeRequired) {
				this.Invoke(new ContextValueChangedEventHandler(SelectedCatalogContext_ValueChanged), sender, e);
				return;
			}

			// An ISelectedObject is reduced to its SelectedObject, or to its FocusedObject when
			// only a multi-selection list exists; any other value is used as it is.
			ISelectedObject selectedObject = e.NewValue as ISelectedObject;
			object selected = null;
			if (selectedObject != null) {
				if (selectedObject.SelectedObject != null) {
					selected = selectedObject.SelectedObject;
				}
				else if (selectedObject.SelectedObjects != null) {
					selected = selectedObject.FocusedObject;
				}
			}
			else {
				selected = e.NewValue;
			}

			// Only tabbed mode reacts; changing SelectedTab raises tabControl_Selected, which
			// writes this catalog back to the context.
			if (this.theView == null) {
				foreach (TabPage page in tabControl.TabPages) {
					IStructureViewControl view = page.Controls[0] as IStructureViewControl;
					if (view == null) {
						throw new InvalidOperationException();
					}
					if (view.RootObject == selected) {
						if (this.tabControl.SelectedTab != page) {
							this.tabControl.SelectedTab = page;
						}
						return;
					}
				}
			}
		}

		void SelectedCatalogObjectContext_ValueChanged(object sender, ContextValueChangedEventArgs e) {
			// NOTE: We need this in order to support async views.
			if (this.InvokeRequired) {
				this.Invoke(new ContextValueChangedEventHandler(SelectedCatalogObjectContext_ValueChanged), sender, e);
				return;
			}

			ISelectedObject selectedObject = e.NewValue as ISelectedObject;
			object selected = null;
			if (selectedObject != null) {
				if (selectedObject.SelectedObject != null) {
					selected = selectedObject.SelectedObject;
				}
				else if (selectedObject.SelectedObjects != null) {
					selected = selectedObject.FocusedObject;
				}
			}
			else {
				selected = e.NewValue;
			}

			// For an association role object, the supplier's root decides which view matches,
			// while the role object itself stays the object to select.
			IAssociationRoleObject relObject = selected as IAssociationRoleObject;
			IObject obj;
			if (relObject != null) {
				obj = relObject.Supplier as IObject;
			}
			else {
				obj = selected as IObject;
			}
			IRoot root = null;
			if (obj != null) {
				root = obj.Root;
			}

			// The bare view expands to the object only when it shows the object's root and its
			// provider supports EnsureVisible; the selection is set in either case.
			if (this.theView != null) {
				if ((theView.RootObject == root) && (theView.StructureProvider.SupportsEnsureVisible) && (!theView.IsObjectVisible(selected))) {
					theView.StructureProvider.EnsureVisible(selected);
				}

				this.theView.SelectedObject = selected;
			}
			else {
				// Every tab's view receives the selection, not only the one whose root matches;
				// only the matching view also updates the selected catalog and expands to the
				// object.
				foreach (TabPage page in tabControl.TabPages) {
					IStructureViewControl view = page.Controls[0] as IStructureViewControl;
					if (view == null) {
						throw new InvalidOperationException();
					}
					if (view.RootObject == root) {
						SetSelectedCatalog(root as ICatalog);
						if ((view.StructureProvider.SupportsEnsureVisible) && (!view.IsObjectVisible(selected))) {
							view.StructureProvider.EnsureVisible(selected);
						}
					}
					view.SelectedObject = selected;
				}
			}
		}

		#endregion

		#region other event handling

		/// <summary>
		/// Passes focus on to the current structure view, so entering this control reaches the
		/// view's Enter handler.
		/// </summary>
		private void CatalogView_Enter(object sender, EventArgs e) {
			// Mono raises Enter again while the selection below is under way; the flag ends that loop.
			Control view = this.StructureViewControl as Control;
			if (view != null && !selecting) {
				selecting = true;
				try {
					view.Select();
				}
				finally {
					selecting = false;
				}
			}
		}

		/// <summary>
		/// Static, so one flag guards CatalogView_Enter and page_Enter across every CatalogView
		/// instance.
		/// </summary>
		private static bool selecting;

		/// <summary>
		/// On becoming visible, this control re-publishes the catalog of its current view as the
		/// selected catalog.
		/// </summary>
		private void CatalogView_VisibleChanged(object sender, EventArgs e) {
			if (this.Visible) {
				IStructureViewControl view = this.StructureViewControl;
				if (view != null) {
					SetSelectedCatalog(view.RootObject as ICatalog);
				}
			}
		}

		public event EventHandler<StructureViewEventArgs> ObjectCkecked;

		#endregion

		/// <summary>
		/// Gets or sets the selected catalog or catalog object.
		/// </summary>
		object SelectedCatalogObject {
			get {
				if (this.selectedCatalogObjectContext != null) {
					return this.selectedCatalogObjectContext.Value;
				}
				return null;
			}
			// Null values are ignored, so clearing a view's selection leaves both contexts as they
			// were.
			set {
				if ((value != null) && (selectedCatalogObjectContext != null)) {
					selectedCatalogObjectContext.Value = value;
				}

				// Only set selected object if focus is on this view.
				if ((value != null) && (this.ContainsFocus)) {
					this.selectedObjectContext.Value = value;
				}
			}
		}

		#region designer support

		/// <summary>
		/// The tab control uses imageList, which RegisterImage fills, and tabControl_Selected and
		/// this control's Enter and VisibleChanged handlers are wired here.
		/// </summary>
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Syritia.ObjectStoreUI.Views.CatalogView));
			this.tabControl = new System.Windows.Forms.TabControl();
			this.imageList = new System.Windows.Forms.ImageList(this.components);
			this.SuspendLayout();
			// 
			// tabControl
			// 
			resources.ApplyResources(this.tabControl, "tabControl");
			this.tabControl.ImageList = this.imageList;
			this.tabControl.Name = "tabControl";
			this.tabControl.SelectedIndex = 0;
			this.tabControl.TabStop = false;
			this.tabControl.Selected += new System.Windows.Forms.TabControlEventHandler(this.tabControl_Selected);
			// 
			// imageList
			// 
			this.imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
			resources.ApplyResources(this.imageList, "imageList");
			this.imageList.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// CatalogView
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tabControl);
			this.Name = "CatalogView";
			this.VisibleChanged += new System.EventHandler(this.CatalogView_VisibleChanged);
			this.Enter += new System.EventHandler(this.CatalogView_Enter);
			this.ResumeLayout(false);

		}

		/// <summary>
		/// Created in InitializeComponent and always present, which is why the event code reads its
		/// pages without a null check.
		/// </summary>
		private System.Windows.Forms.TabControl tabControl;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ImageList imageList;
		#endregion
	}
}
