/*
 * Connects the object store to the UI framework, and handles opening, creating, saving and closing
 * solutions. Initialize reads the configuration and the stored recent-file list, then waits for
 * the framework's StartupCompleted event. That event's handler resolves the UI framework, object
 * store and command manager services and subscribes to solution events. The public Open, New, Save
 * and Close methods look up a command by a name taken from configuration and run it, so they need
 * StartupCompleted to have run first. On shutdown the solution is closed, and the configuration
 * and recent files are saved only if closing succeeds.
 */
using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Windows.Forms;

using Syritia.Components;
using Syritia.Components.Design;
using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;
using Syritia.UIFramework;
using Syritia.ObjectStoreUI.Commands;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI
{
    [SyritiaComponentConfiguration("Syritia.ObjectStoreUI", typeof(ObjectStoreUIConfiguration))]
    public partial class ObjectStoreUIComponent : SyritiaComponent, IServiceProvider, IObjectStoreUI, ISyritiaCommandProvider
    {
        /// <summary>
        /// Configuration key for the recent-file list. Initialize reads it, and Terminating and
        /// RemoveRecentFile write the list back under it.
        /// </summary>
        private const string RECENTFILE_CONFIG = "Syritia.ObjectStoreUI.RecentFiles";

        /// <summary>
        /// Context names published for other components. The selected-object, solution, catalog,
        /// solution-object and catalog-object contexts are cleared here when their values are
        /// removed or the solution closes.
        /// </summary>
        public const string SelectedObjectContextName = "Syritia.UIFramework.SelectedObject";
        
        public const string SelectedSolutionObjectContextName = "Syritia.ObjectStore.SelectedSolutionObject";

        public const string SelectedSolutionContextName = "Syritia.ObjectStore.SelectedSolution";

        public const string SelectedCatalogContextName = "Syritia.ObjectStore.SelectedCatalog";

        public const string SelectedCatalogObjectContextName = "Syritia.ObjectStore.SelectedCatalogObject";

        /// <summary>
        /// This context is kept in two-way sync with the object store's current transaction domain.
        /// </summary>
        public const string SelectedTransactionDomainContextName = "Syritia.ObjectStoreUI.SelectedTransactionDomain";

        public const string CurrentDropTargetContextName = "Syritia.ObjectStoreUI.CurrentDropTarget";

        /// <summary>
        /// The object store, UI framework and command manager fields stay null until
        /// ComponentFramework_StartupCompleted resolves them. Any member that uses them fails if
        /// called before then.
        /// </summary>
        private IObjectStore objectStore;

        private IUIFramework uiFramework;

        private ISyritiaCommandManager commandManager;

        /// <summary>
        /// Built once, on the first read of Commands.
        /// </summary>
        private Command[] commands;

        private ObjectStoreUIConfiguration configuration;

        /// <summary>
        /// One shared instance that sits in the Commands array and is invalidated by
        /// StoreRecentFile and RemoveRecentFile. Whichever of these runs first creates it, so all
        /// three refer to the same object.
        /// </summary>
        private RecentFilesCollectionCommand recFilesCmd;

        /// <summary>
        /// Most recent entry first; StoreRecentFile keeps at most 9 entries.
        /// </summary>
        private List<RecentFileConfigurationItem> recentFiles = new List<RecentFileConfigurationItem>();

        /// <summary>
        /// Main form caption captured at the end of startup. Solution_SolutionStateChanged builds
        /// every title from it.
        /// </summary>
        private string initialTitle;

        /// <summary>
        /// Context that mirrors objectStore.CurrentTransactionDomain; it is assigned during
        /// startup.
        /// </summary>
        private IContext selectedTransactionDomain;
        
        public ObjectStoreUIComponent()
        {
            InitializeComponent();
        }

        public ObjectStoreUIComponent(System.ComponentModel.IContainer container)
        {
            // Registers with the container before the designer-created parts are built.
            container.Add(this);

            InitializeComponent();
        }

        /// <summary>
        /// Reads configuration here, but resolves services only in the StartupCompleted handler,
        /// because other components may not be available yet.
        /// </summary>
        public override void Initialize()
        {
            base.Initialize();
            configuration = ObjectStoreUIConfiguration.
                Read(ConfigurationService);

            // The "as" cast gives null when nothing is stored or the stored value has another
            // type. In either case the list starts empty.
            RecentFileConfigurationItem[] storedRecentFiles = ConfigurationService.ReadConfiguration(RECENTFILE_CONFIG) as RecentFileConfigurationItem[];
            recentFiles = new List<RecentFileConfigurationItem>();
            if (storedRecentFiles != null && storedRecentFiles.Length > 0)
                recentFiles.AddRange(storedRecentFiles);
 
            this.ComponentFramework.StartupCompleted += new EventHandler(ComponentFramework_StartupCompleted);
            this.ComponentFramework.Terminating += new System.ComponentModel.CancelEventHandler(ComponentFramework_Terminating);
            this.ComponentFramework.Terminated += new EventHandler(ComponentFramework_Terminated);
        }

        /// <summary>
        /// Looked up on every call, and null when no catalog registry service is registered.
        /// </summary>
        public ICatalogRegistry CatalogRegistry
        {
            get
            {
                return GetService(typeof(ICatalogRegistry)) as ICatalogRegistry;
            }
        }
       
        public IUIFramework UIFramework
        {
            get { return uiFramework; }
        }

        public IMessageHandler MessageHandler
        {
            get
            {
                return GetService(typeof(IMessageHandler))
                    as IMessageHandler;
            }
        }

        /// <summary>
        /// Read-only wrapper over the live list: callers see later additions and removals but
        /// cannot make them.
        /// </summary>
        public IList<RecentFileConfigurationItem> RecentFiles
        {
            get
            {
                return recentFiles.AsReadOnly();
            }
        }

        public ObjectStoreUIConfiguration Configuration
        {
            get { return configuration; }
        }

        public IObjectStore ObjectStore
        {
            get { return objectStore; }
        }

        public IContext SelectedTransactionDomain
        {
            get { return selectedTransactionDomain; }
        }

        /// <summary>
        /// Checks the name, then runs the configured open-solution command with the main form as
        /// owner and the file name as argument. The other Open methods follow the same path and
        /// differ only in which FileTypes check they apply.
        /// </summary>
        public void OpenSolution(string filename)
        {
            if (filename == null)
                throw new ArgumentNullException("filename");
            if (!FileTypes.IsValidFile(filename))
                throw new ArgumentException("Invalid filename.", "filename");

            CommandInfo cmd = commandManager.GetCommandInfo(Configuration.OpenSolutionCommand);
            cmd.Execute(string.Empty, uiFramework.MainForm, filename); 
        }
        
        public void OpenProjectSolution(string filename)
        {
            if (filename == null)
                throw new ArgumentNullException("filename");
            if (!FileTypes.IsValidProjectFile(filename))
                throw new ArgumentException("Invalid filename.", "filename");

            CommandInfo cmd = commandManager.GetCommandInfo(Configuration.OpenSolutionCommand);
            cmd.Execute(string.Empty, uiFramework.MainForm, filename);
        }
        
        public void OpenCatalogSolution(string filename)
        {
            if (filename == null)
                throw new ArgumentNullException("filename");
            if (!FileTypes.IsValidCatalogFile(filename))
                throw new ArgumentException("Invalid filename.", "filename");

            CommandInfo cmd = commandManager.GetCommandInfo(Configuration.OpenSolutionCommand);
            cmd.Execute(string.Empty, uiFramework.MainForm, filename); 
        }

        public void OpenClipboardSolution(string filename)
        {
            if (filename == null)
                throw new ArgumentNullException("filename");
            if (!FileTypes.IsValidCatalogFile(filename))
                throw new ArgumentException("Invalid filename.", "filename");

            CommandInfo cmd = commandManager.GetCommandInfo(Configuration.OpenSolutionCommand);
            cmd.Execute(string.Empty, uiFramework.MainForm, filename);
        }
        
        public void OpenLexiconSolution(string filename)
        {
            if (filename == null)
                throw new ArgumentNullException("filename");
            if (!FileTypes.IsValidLexiconFile(filename))
                throw new ArgumentException("Invalid filename.", "filename");

            CommandInfo cmd = commandManager.GetCommandInfo(Configuration.OpenSolutionCommand);
            cmd.Execute(string.Empty, uiFramework.MainForm, filename); 
        }

        /// <summary>
        /// Returns false without throwing when the stored path fails the file-type check or the
        /// file no longer exists. True only means the path was handed to OpenSolution.
        /// </summary>
        public bool OpenLastSolution()
        {
            string filename = configuration.LastOpenedSolution;

            if (FileTypes.IsValidFile(filename) && File.Exists(filename))
            {
                OpenSolution(filename);

                return true;
            }

            return false;
        }

        /// <summary>
        /// Runs the new-solution command with no solution type. The variants below run the same
        /// command with a SolutionType argument.
        /// </summary>
        public void NewSolution()
        {
            CommandInfo cmd = commandManager.GetCommandInfo(
                Configuration.NewSolutionCommand);
            cmd.Execute(string.Empty, uiFramework.MainForm);
        }

        public void NewProjectSolution()
        {
            CommandInfo cmd = commandManager.GetCommandInfo(
                Configuration.NewSolutionCommand);
            cmd.Execute(string.Empty, 
                uiFramework.MainForm, 
                SolutionType.Project);
        }
        
        public void NewCatalogSolution()
        {
            CommandInfo cmd = commandManager.GetCommandInfo(
                Configuration.NewSolutionCommand);
            cmd.Execute(string.Empty, 
                uiFramework.MainForm, 
                SolutionType.Catalog);

        }

        public void NewClipboardSolution()
        {
            CommandInfo cmd = commandManager.GetCommandInfo(
                Configuration.NewSolutionCommand);
            cmd.Execute(string.Empty,
                uiFramework.MainForm,
                SolutionType.Clipboard);
        }

        public void NewLexiconSolution()
        {
            CommandInfo cmd = commandManager.GetCommandInfo(
                Configuration.NewSolutionCommand);
            cmd.Execute(string.Empty, 
                uiFramework.MainForm, 
                SolutionType.Lexicon);
        }

        /// <summary>
        /// onClosing is passed straight to the save command, and its result is returned unchanged.
        /// </summary>
        public bool SaveSolution(bool onClosing)
        {
            CommandInfo cmd = commandManager.GetCommandInfo(Configuration.SaveSolutionCommand);
            IFileSaveCommand saveCommand = cmd.Command as IFileSaveCommand;
            return saveCommand.Save(onClosing);
        }

        public bool SaveSolutionAs()
        {
            CommandInfo cmd = commandManager.GetCommandInfo(Configuration.SaveSolutionAsCommand);
            IFileSaveAsCommand saveCommand = cmd.Command as IFileSaveAsCommand;
            return saveCommand.SaveAs();
        }

        /// <summary>
        /// Its result decides in ComponentFramework_Terminating whether shutdown may go on.
        /// </summary>
        public bool CloseSolution()
        {
            CommandInfo cmd = commandManager.GetCommandInfo(
                Configuration.CloseSolutionCommand);
            IFileCloseCommand closeCommand = cmd.Command as IFileCloseCommand;
            return closeCommand.Close();
        }

        /// <summary>
        /// Creates a new command on every call through a constructor that takes this component.
        /// IsSubclassOf is false for ObjectStoreUICommand itself, so passing the base type throws
        /// ArgumentException.
        /// </summary>
        public ObjectStoreUICommand GetCommand(Type type)
        {
            if (type == null)
                throw new ArgumentNullException("type");

            if (type.IsSubclassOf(typeof(ObjectStoreUICommand)) == false)
                throw new ArgumentException("Not derived from ObjectStoreUICommand.", "type");

            Type commandType = type;
            return Activator.CreateInstance(commandType, this)
                as ObjectStoreUICommand;
        }

        /// <summary>
        /// The array is built only once. recFilesCmd is created first so that the last entry is the
        /// same object that StoreRecentFile later invalidates.
        /// </summary>
        public override IEnumerable Commands
        {
            get
            {
                if (this.recFilesCmd == null)
                    this.recFilesCmd = new RecentFilesCollectionCommand(this);

                if (commands == null)
                    commands = new Command[] 
                    {
                        new FileNewCommand(this),
                        new FileNewCatalogCommand(this),
                        new FileNewClipboardCommand(this),
                        new FileOpenCommand(this),
                        new FileSaveCommand(this),
                        new FileSaveAsCommand(this),
                        new FileCloseCommand(this),
                        new FileDeployCommand(this),
                        new EditUndoCommand(this),
                        new EditRedoCommand(this),
                        new EditDeleteCommand(this),
                        new EditCopyCommand(this),
                        new EditPasteCommand(this),
                        new EditCutCommand(this),
                        new EditAddCatalogFolderCommand(this),
                        new AddNewCatalogCommand(this),
                        new AddCatalogCommand(this),
                        new AddLexiconCommand(this),
                        new RemoveCatalogCommand(this),
                        new ImportAssemblyCommand(this),
                        new HelpAboutCommand(this),
                        new RegisterCatalogCommand(this),
                        new RenameCommand(this),
                        new ValidateCommand(this),
                        new ValidateAndRepairCommand(this),
                        this.recFilesCmd
                    };
                return commands;
            }
        }

        /// <summary>
        /// Each of the three services is required, and ServiceNotFoundException is thrown when one
        /// is absent. The UI framework is resolved first because the Shown hook and the contexts
        /// depend on it.
        /// </summary>
        protected void ComponentFramework_StartupCompleted(
            object sender, EventArgs e)
        {
            uiFramework = GetService(typeof(IUIFramework)) as IUIFramework;
            if (uiFramework == null)
                throw new ServiceNotFoundException(typeof(IUIFramework).FullName);

            uiFramework.MainForm.Shown += new EventHandler(MainForm_Shown);

            objectStore = GetService(typeof(IObjectStore)) as IObjectStore;
            if (objectStore == null)
                throw new ServiceNotFoundException(typeof(IObjectStore).FullName);

            commandManager = GetService(typeof(ISyritiaCommandManager)) 
                as ISyritiaCommandManager;
            if (commandManager == null)
                throw new ServiceNotFoundException(typeof(ISyritiaCommandManager).FullName);

            // set up the current transaction domain

            selectedTransactionDomain = uiFramework.GetContext(SelectedTransactionDomainContextName);

            // The value is copied before ValueChanged is subscribed, so this first assignment is
            // not pushed back into the object store.
            selectedTransactionDomain.Value = objectStore.CurrentTransactionDomain;
            selectedTransactionDomain.ValueChanged += new ContextValueChangedEventHandler(selectedTransactionDomain_ValueChanged);

            this.ObjectStore.TransactionDomainChanged += new EventHandler<EventArgs>(ObjectStore_TransactionDomainChanged); 

            // setup solution events

            this.ObjectStore.ObjectStoreChanged += new EventHandler<ObjectStoreChangeEventArgs>(ObjectStore_ObjectStoreChanged);
            this.ObjectStore.Solution.SolutionClosing += new EventHandler<SolutionCancelEventArgs>(Solution_SolutionClosing);
            this.ObjectStore.Solution.SolutionOpened += new EventHandler<EventArgs>(Solution_SolutionOpened);
            this.ObjectStore.Solution.SolutionSaved += new EventHandler<EventArgs>(Solution_SolutionSaved);
            this.ObjectStore.Solution.SolutionCreating += new EventHandler<SolutionCancelEventArgs>(Solution_SolutionCreating);

            this.ObjectStore.Solution.CatalogRemoved += new EventHandler<CatalogEventArgs>(Solution_CatalogRemoved);
            
            // The title bar follows the solution state only when configuration does not suppress
            // it. The version-conflict and missing-catalog handlers below are also opt-in.
            if (configuration.SuppressTitleBarUpdate == false)
                this.ObjectStore.Solution.SolutionStateChanged += new EventHandler<EventArgs>(Solution_SolutionStateChanged);

            if (configuration.HandleSolutionVersionConflictEvent == true)
                this.ObjectStore.Solution.SolutionVersionConflict +=
                    new EventHandler<SolutionVersionConflictEventArgs>(Solution_SolutionVersionConflict);
            if (configuration.HandleMissingCatalogEvent == true)
                this.ObjectStore.Solution.MissingCatalog +=
                    new EventHandler<MissingCatalogEventArgs>(Solution_MissingCatalog);
            
            // The object store gets its default directories from this component's configuration.
            objectStore.Configuration.DefaultSolutionDirectory =
                configuration.DefaultSolutionDirectory;
            objectStore.Configuration.DefaultCatalogDirectory =
                configuration.DefaultCatalogDirectory;

            // Read last, after all handlers are attached, so it holds the caption before any
            // solution name is added.
            initialTitle = uiFramework.MainForm.Text;
        }

        /// <summary>
        /// Clears any of three selections (the framework's SelectedObject and the solution-object
        /// and catalog-object contexts) that points to an object just removed. Later commands then
        /// do not act on a deleted object.
        /// </summary>
        void ObjectStore_ObjectStoreChanged(object sender, ObjectStoreChangeEventArgs e)
        {
            IObject item = uiFramework.SelectedObject as IObject;
            if (item != null && e.RemovedObjects.Contains(item))
                uiFramework.SelectedObject = null;

            IContext context = uiFramework.GetContext(SelectedSolutionObjectContextName);
            item = context.Value as IObject;
            if (item != null && e.RemovedObjects.Contains(item))
                context.Value = null;

            context = uiFramework.GetContext(SelectedCatalogObjectContextName);
            item = context.Value as IObject;
            if (item != null && e.RemovedObjects.Contains(item))
                context.Value = null;
        }

        /// <summary>
        /// If the command line names an existing, valid file, it is opened and the configured
        /// startup behaviour is skipped. Otherwise the SolutionStartup setting decides.
        /// </summary>
        void MainForm_Shown(object sender, EventArgs e)
        {
            string[] args = Environment.GetCommandLineArgs();

            if (args != null && args.Length > 1)
            {
                // args[0] is the program path, so args[1] is the first real argument.
                string file = args[1];

                if (FileTypes.IsValidFile(file) == true &&
                    File.Exists(file) == true)
                {
                    OpenSolution(file);

                    return;
                }
            }

            switch (configuration.SolutionStartup)
            {
                case SolutionStartup.OpenLastOpenedSolutionOrNewSolution:
                    {
                        if (OpenLastSolution() == false)
                            NewSolution();
                        break;
                    }
                case SolutionStartup.OpenLastOpenedSolutionOrEmpty:
                    {
                        OpenLastSolution();
                        break;
                    }
                case SolutionStartup.Empty:
                    break;
                case SolutionStartup.NewSolution:
                // Any unrecognised SolutionStartup value also creates a new solution.
                default: 
                    {
                        NewSolution();
                        break;
                    }

            }
        }

        /// <summary>
        /// Pushes a context change into the object store. The store's change event is unsubscribed
        /// first so that the assignment does not echo back into the context. The finally block
        /// re-subscribes it even if the setter throws. Removal with a new delegate works because
        /// delegates compare equal by target and method.
        /// </summary>
        void selectedTransactionDomain_ValueChanged(
            object sender, ContextValueChangedEventArgs e)
        {
            this.ObjectStore.TransactionDomainChanged -= new EventHandler<EventArgs>(ObjectStore_TransactionDomainChanged); 
            try
            {
                // A context value that is not an ITransactionDomain becomes null after the "as"
                // cast.
                objectStore.CurrentTransactionDomain = 
                    selectedTransactionDomain.Value as ITransactionDomain;
            }
            finally
            {
                this.ObjectStore.TransactionDomainChanged += new EventHandler<EventArgs>(ObjectStore_TransactionDomainChanged); 
            }
        }

        /// <summary>
        /// Reverse direction of the sync: changes in the store are copied into the context.
        /// </summary>
        void ObjectStore_TransactionDomainChanged(object sender, EventArgs e)
        {
            selectedTransactionDomain.Value = objectStore.CurrentTransactionDomain;
        }

        /// <summary>
        /// Settings and recent files are written only when the solution closes. If closing is
        /// refused, for example when the user cancels a save prompt, termination is cancelled and
        /// nothing is written.
        /// </summary>
        void ComponentFramework_Terminating(
            object sender, 
            System.ComponentModel.CancelEventArgs e)
        {
            if (CloseSolution())
            {
                ObjectStoreUIConfiguration.Write(ConfigurationService, configuration);
                ConfigurationService.WriteConfiguration(RECENTFILE_CONFIG, recentFiles.ToArray()); 
            }
            else
                e.Cancel = true;
        }

        /// <summary>
        /// Closes the solution once more after termination has gone ahead.
        /// </summary>
        void ComponentFramework_Terminated(object sender, EventArgs e)
        {
            objectStore.Solution.Close();
        }

        /// <summary>
        /// Clears the selected-object, solution, catalog and solution-object contexts so that
        /// nothing keeps pointing into the closing solution. It never cancels the close.
        /// </summary>
        void Solution_SolutionClosing(
            object sender, SolutionCancelEventArgs e)
        {
            uiFramework.GetContext(SelectedObjectContextName).Value = null;

            uiFramework.GetContext(SelectedSolutionContextName).Value = null;
            uiFramework.GetContext(SelectedCatalogContextName).Value = null;
            uiFramework.GetContext(SelectedSolutionObjectContextName).Value = null;
        }

        /// <summary>
        /// Records the solution path as the last opened one and moves it to the top of the recent
        /// list. Saving does the same, so after Save As the new path becomes the last opened one.
        /// </summary>
        void Solution_SolutionOpened(
            object sender, EventArgs e)
        {
            configuration.LastOpenedSolution = 
                objectStore.Solution.ConnectionString;
            StoreRecentFile();
           
        }

        void Solution_SolutionSaved(
            object sender, EventArgs e)
        {            
            configuration.LastOpenedSolution =
               objectStore.Solution.ConnectionString;
            StoreRecentFile();
        }

        /// <summary>
        /// Cancels the conflict when any configured upgrade's Old version is greater than or equal
        /// to the solution's version. For example, Old 3 with solution version 2 cancels, while
        /// solution version 4 leaves the event untouched.
        /// </summary>
        void Solution_SolutionVersionConflict(object sender, SolutionVersionConflictEventArgs e)
        {
            if (configuration.Upgrades != null && configuration.Upgrades.Length > 0)
            {
                // We do not wish to downgrade
                foreach (UpgradeConfiguration upgrade in configuration.Upgrades)
                {
                    if (upgrade.Old != null && upgrade.Old >= e.SolutionVersion)
                    {
                        e.Cancel = true;
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Adds to a new solution each configured UI language that it does not already contain.
        /// CultureInfo.GetCultureInfo throws on an unknown culture name, and that exception leaves
        /// this handler.
        /// </summary>
        void Solution_SolutionCreating(object sender, SolutionCancelEventArgs e)
        {
            UILanguageConfiguration[] languages = 
                ConfigurationService.ReadConfiguration("Syritia.UIFramework.UILanguages") 
                    as UILanguageConfiguration[];

            if (languages != null)
            {
                CultureInfo cultureinfo;
                foreach (UILanguageConfiguration setting in languages)
                {
                    cultureinfo = CultureInfo.GetCultureInfo(setting.LanguageName);
                    if (objectStore.Solution.Contains(cultureinfo) == false)
                        objectStore.Solution.AddLanguage(cultureinfo);
                }
            }
        }

        /// <summary>
        /// Solution events may come from another thread. The handler then re-queues itself on the
        /// form's thread with BeginInvoke and returns, because the caption may only be changed
        /// there.
        /// </summary>
        void Solution_SolutionStateChanged(object sender, EventArgs e)
        {
            if (uiFramework.MainForm.InvokeRequired)
            {
                uiFramework.MainForm.BeginInvoke(
                    new EventHandler<EventArgs>(Solution_SolutionStateChanged), 
                    sender, e);
                return;
            }

            // Example: with initialTitle "Editor" and connection string "C:\work\a.sol", an open
            // solution shows "Editor - a.sol". A modified one shows "Editor - a.sol*", and any
            // other state shows just "Editor".
            string name = Path.GetFileName(objectStore.Solution.ConnectionString);

            if (objectStore.Solution.State == SolutionStates.IsOpen)
                uiFramework.MainForm.Text = 
                    string.Format("{0} - {1}", initialTitle, name);

            else if (objectStore.Solution.State == SolutionStates.IsModified)
                uiFramework.MainForm.Text = 
                    string.Format("{0} - {1}*", initialTitle, name);

            else uiFramework.MainForm.Text = initialTitle;
        }

        /// <summary>
        /// Clears the selected catalog only when it is the catalog just removed; values are
        /// compared with ==.
        /// </summary>
        void Solution_CatalogRemoved(object sender, CatalogEventArgs e)
        {
            IContext selectedCatalogContext = 
                uiFramework.GetContext(SelectedCatalogContextName);

            if (selectedCatalogContext.Value == e.Catalog)
                selectedCatalogContext.Value = null;
        }

        /// <summary>
        /// Keeps the dialog open unless the chosen file has the same name as the missing catalog,
        /// which is held in Tag. The comparison ignores case, so "Core.cat" accepts "core.CAT" but
        /// rejects "Other.cat".
        /// </summary>
        private void openMissingCatalog_FileOk(object sender, System.ComponentModel.CancelEventArgs e)
        {

            string alternative = Path.GetFileName(openMissingCatalog.FileName);
            if (String.Compare(alternative, openMissingCatalog.Tag as string, true) != 0)
                e.Cancel = true;
        }

        /// <summary>
        /// First looks for a file of the same name in the default catalog directory and uses it
        /// without prompting. Otherwise it asks the user, and the event is cancelled if the dialog
        /// is dismissed.
        /// </summary>
        private void Solution_MissingCatalog(object sender, MissingCatalogEventArgs e)
        {
            string name = Path.GetFileName(e.CatalogPath);

            #region Look in the DefaultCatalogFolder
            if (configuration != null)
            {
                try
                {
                    string folder = configuration.DefaultCatalogDirectory;

                    // An empty setting falls back to the executable's directory.
                    if (String.IsNullOrEmpty(folder))
                        folder = Path.GetDirectoryName(Application.ExecutablePath);

                    // A relative setting is resolved against the startup path. For example,
                    // "Catalogs" with startup path "C:\App" becomes "C:\App\Catalogs".
                    if (!Path.IsPathRooted(folder))
                        folder = Path.GetFullPath(Path.Combine(Application.StartupPath, folder));

                    folder = Path.Combine(folder, name);
                    if (File.Exists(folder))
                    {
                        e.AlternativeCatalogPath = folder;
                        return;
                    }
                }
                catch { }
            }

            #endregion Look in the DefaultCatalogFolder

            openMissingCatalog.Filter = FileTypes.FilterCatalog;
            openMissingCatalog.DefaultExt = FileTypes.Catalog;
            openMissingCatalog.FileName = name;
            // Tag carries the expected file name for the check in openMissingCatalog_FileOk.
            openMissingCatalog.Tag = name;
            openMissingCatalog.Title = string.Format(Resources.Title_MissingCatalog, name);

            if (openMissingCatalog.ShowDialog(uiFramework.MainForm)
                == DialogResult.OK)
                e.AlternativeCatalogPath = openMissingCatalog.FileName;
            else 
                e.Cancel = true;
        }

        /// <summary>
        /// Moves the current solution path to the front of the recent list and trims it to 9
        /// entries, then marks the menu command invalid so it is rebuilt. The list is only
        /// persisted later, in Terminating.
        /// </summary>
        private void StoreRecentFile()
        {
            string path = objectStore.Solution.ConnectionString;

            // remove an instance of this path
            for (int i = 0; i < recentFiles.Count; i++)
            {
                // Only the first match is removed before the loop stops. Null entries and entries
                // with a null path count as matches. Equals is case-sensitive, so paths that
                // differ only in case are kept as separate entries.
                if (recentFiles[i] == null ||
                    recentFiles[i].Path == null ||
                    recentFiles[i].Path.Equals(path))
                {
                    recentFiles.RemoveAt(i);
                    break;
                }
            }
            // add the path on top
            RecentFileConfigurationItem item = new RecentFileConfigurationItem(path);
            recentFiles.Insert(0, item);

            // keep limited number of recent files
            while (recentFiles.Count > 9)
            {
                recentFiles.RemoveAt(9);
            }

            // force new menu collection
            if (this.recFilesCmd == null)
                this.recFilesCmd = new RecentFilesCollectionCommand(this);
            this.recFilesCmd.Valid = false;
        }

        /// <summary>
        /// Removes the first entry whose path equals the argument. Unlike StoreRecentFile, it
        /// writes the list to configuration at once. When nothing matches, the unchanged list is
        /// still written and the menu is still invalidated.
        /// </summary>
        public void RemoveRecentFile(string path)
        {
            for (int i = 0; i < recentFiles.Count; i++)
            {
                if (recentFiles[i].Path.Equals(path))
                {
                    recentFiles.RemoveAt(i);
                    break;
                }

            }

            ConfigurationService.WriteConfiguration(RECENTFILE_CONFIG, recentFiles.ToArray());

            // force new menu collection
            if (this.recFilesCmd == null)
                this.recFilesCmd = new RecentFilesCollectionCommand(this);
            this.recFilesCmd.Valid = false;
        }

        /// <summary>
        /// Answers IObjectStoreUI with this component and hands every other request to the base
        /// class.
        /// </summary>
        protected override object GetService(Type serviceType)
        {
            if (serviceType.Equals(typeof(IObjectStoreUI)))
                return this;

            return base.GetService(serviceType);
        }

        /// <summary>
        /// The explicit interface form sends outside callers through the same override, so they
        /// also get this component back for IObjectStoreUI.
        /// </summary>
        object IServiceProvider.GetService(Type serviceType)
        {
            return GetService(serviceType);
        }

        /// <summary>
        /// Disposes the designer-created container before base disposal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
