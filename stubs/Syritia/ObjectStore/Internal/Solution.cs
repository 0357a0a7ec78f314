// Stand-in for the host framework "Syritia" (not in the repo): a solution, kept in one XML file: its type, its
// projects, its catalogs (in the file, or named by the path of a catalog file of their own) and its languages.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Syritia.Internal.ObjectStore.DomainObjects;
using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;

namespace Syritia.Internal.ObjectStore
{
	internal class Solution : ISolution
	{
		internal static readonly Version PlatformVersion = new Version(1, 0);

		private readonly Dictionary<string, IProject> projects = new Dictionary<string, IProject>();
		private readonly Dictionary<string, ICatalog> catalogs = new Dictionary<string, ICatalog>();
		/// <summary>The file of each catalog that is kept in a file of its own.</summary>
		private readonly Dictionary<ICatalog, string> catalogFiles = new Dictionary<ICatalog, string>();
		private readonly List<CultureInfo> languages = new List<CultureInfo>();

		public event EventHandler<SolutionCancelEventArgs> SolutionCreating;
		public event EventHandler<SolutionEventArgs> SolutionCreated;
		public event EventHandler<EventArgs> SolutionOpened;
		public event EventHandler<SolutionCancelEventArgs> SolutionSaving;
		public event EventHandler<EventArgs> SolutionSaved;
		public event EventHandler<SolutionCancelEventArgs> SolutionClosing;
		public event EventHandler<EventArgs> SolutionClosed;
		public event EventHandler<EventArgs> SolutionStateChanged;
		public event EventHandler<SolutionVersionConflictEventArgs> SolutionVersionConflict;
		public event EventHandler<MissingCatalogEventArgs> MissingCatalog;
		public event EventHandler<CatalogEventArgs> CatalogAdded;
		public event EventHandler<CatalogEventArgs> CatalogOpened;
		public event EventHandler<CatalogEventArgs> CatalogRemoved;
		public event EventHandler<ProjectEventArgs> ProjectAdded;
		public event EventHandler<ProjectEventArgs> ProjectRemoved;

		public Solution(ObjectStoreComponent store)
		{
			Store = store;
		}

		internal ObjectStoreComponent Store { get; private set; }
		public bool IsOpen { get; private set; }
		public bool IsDirty { get; private set; }
		public bool Unnamed { get; private set; }
		public string ConnectionString { get; private set; }
		public SolutionType SolutionType { get; private set; }
		public ICatalog WorkingCatalog { get; private set; }
		public IProject WorkingProject { get; private set; }
		public IDictionary<string, IProject> Projects { get { return projects; } }
		public IDictionary<string, ICatalog> Catalogs { get { return catalogs; } }

		public string DisplayName
		{
			get { return Unnamed && WorkingProject != null ? ((IFolder)WorkingProject).DisplayName : Path.GetFileNameWithoutExtension(ConnectionString); }
		}

		public SolutionStates State
		{
			get { return !IsOpen ? SolutionStates.None : IsDirty ? SolutionStates.IsModified : SolutionStates.IsOpen; }
		}

		internal IEnumerable<DomainObject> Roots
		{
			get { return projects.Values.Concat<object>(catalogs.Values).Cast<DomainObject>(); }
		}

		public void New() { Create(SolutionType.Project); }
		public void NewCatalog() { Create(SolutionType.Catalog); }
		public void NewClipboard() { Create(SolutionType.Clipboard); }
		public void NewLexicon() { Create(SolutionType.Lexicon); }

		/// <summary>A new, unnamed solution: a project, or a working catalog ("clpcat" for a clipboard workspace).</summary>
		private void Create(SolutionType type)
		{
			Close();
			SolutionType = type;
			ConnectionString = Path.Combine(Path.GetTempPath(), "Solution" + Extension(type));
			Unnamed = IsOpen = true;
			IsDirty = false;
			if (type == SolutionType.Project)
			{
				var project = new Project { Owner = this };
				projects.Add(project.DisplayName, project);
				WorkingProject = project;
				if (Store.Configuration.UseProjectCatalog) AddCatalog(new Catalog("prjcat") { DisplayName = "Project catalog" }, null);
			}
			else
			{
				WorkingCatalog = AddCatalog(new Catalog(type == SolutionType.Clipboard ? "clpcat" : "Catalog"), null);
			}
			var e = new SolutionCancelEventArgs();
			if (SolutionCreating != null) SolutionCreating(this, e);
			if (e.Cancel)
			{
				Clear();
				return;
			}
			IsDirty = false;
			if (WorkingProject != null && ProjectAdded != null) ProjectAdded(this, new ProjectEventArgs(WorkingProject));
			foreach (ICatalog catalog in catalogs.Values.ToList())
				if (CatalogAdded != null) CatalogAdded(this, new CatalogEventArgs(catalog));
			if (SolutionCreated != null) SolutionCreated(this, new SolutionEventArgs());
			OnStateChanged();
		}

		private static string Extension(SolutionType type)
		{
			return type == SolutionType.Project ? FileTypes.Project : type == SolutionType.Lexicon ? FileTypes.Lexicon : FileTypes.Catalog;
		}

		public void Open(string file)
		{
			XElement root = Load(file);
			Close();
			SolutionType = (SolutionType)Enum.Parse(typeof(SolutionType), (string)root.Attribute("Type"));
			bool deployed = (bool?)root.Attribute("Deployed") ?? false;
			foreach (XElement element in root.Elements("Project"))
			{
				var project = (Project)ReadObject(element.Element("Object"));
				project.Owner = this;
				project.ReadOnly = deployed;
				projects.Add(project.DisplayName, project);
				WorkingProject = WorkingProject ?? project;
			}
			foreach (XElement element in root.Elements("Catalog"))
			{
				string path = (string)element.Attribute("Path");
				Catalog catalog = ReadCatalog(element, deployed, ref path);
				if (catalog == null) continue;
				AddCatalog(catalog, path);
				if ((bool?)element.Attribute("Working") ?? false) WorkingCatalog = catalog;
			}
			languages.AddRange(root.Elements("Language").Select(l => CultureInfo.GetCultureInfo((string)l.Attribute("Name"))));
			ConnectionString = file;
			Unnamed = false;
			IsDirty = false;
			IsOpen = true;
			foreach (ICatalog catalog in catalogs.Values.ToList())
				if (CatalogOpened != null) CatalogOpened(this, new CatalogEventArgs(catalog));
			if (SolutionOpened != null) SolutionOpened(this, EventArgs.Empty);
			OnStateChanged();
		}

		/// <summary>The root element of a solution file of this version (a handler of SolutionVersionConflict may accept another).</summary>
		private XElement Load(string file)
		{
			if (!File.Exists(file)) throw new FileNotFoundException(string.Format("The file {0} was not found.", file), file);
			XElement root = XDocument.Load(file).Root;
			if (root.Name != "Solution" || root.Attribute("Type") == null || root.Attribute("Version") == null)
				throw new InvalidDataException(string.Format("{0} is not a solution file.", file));
			var version = new Version((string)root.Attribute("Version"));
			if (version != PlatformVersion)
			{
				var e = new SolutionVersionConflictEventArgs(version);
				if (SolutionVersionConflict != null) SolutionVersionConflict(this, e);
				if (e.Cancel) throw new SolutionVersionException(Path.GetFileName(file), version, PlatformVersion);
			}
			return root;
		}

		/// <summary>A catalog kept in the solution file, or read from its own file; a missing file is looked for in the registry, then asked for through MissingCatalog.</summary>
		private Catalog ReadCatalog(XElement element, bool deployed, ref string path)
		{
			Catalog catalog;
			if (path == null) catalog = (Catalog)ReadObject(element.Element("Object"));
			else
			{
				if (!File.Exists(path))
				{
					string name = Path.GetFileName(path);
					string registered = Store.Registry.Catalogs.FirstOrDefault(c => string.Equals(Path.GetFileName(c), name, StringComparison.OrdinalIgnoreCase) && File.Exists(c));
					var e = new MissingCatalogEventArgs(path) { AlternativeCatalogPath = registered };
					if (registered == null && MissingCatalog != null) MissingCatalog(this, e);
					if (e.Cancel || e.AlternativeCatalogPath == null) return null;
					path = e.AlternativeCatalogPath;
				}
				catalog = ReadCatalogFile(path);
			}
			catalog.SetName((string)element.Attribute("Name"));
			catalog.ReadOnly |= deployed;
			return catalog;
		}

		/// <summary>The working catalog of a catalog (or lexicon) file; a deployed one is read-only.</summary>
		private Catalog ReadCatalogFile(string file)
		{
			XElement working = Load(file).Elements("Catalog").FirstOrDefault(c => (bool?)c.Attribute("Working") ?? false);
			if (working == null || working.Attribute("Path") != null) throw new InvalidDataException(string.Format("{0} is not a catalog file.", file));
			var catalog = (Catalog)ReadObject(working.Element("Object"));
			catalog.ReadOnly = ((bool?)working.Parent.Attribute("Deployed") ?? false);
			return catalog;
		}

		private static DomainObject ReadObject(XElement element)
		{
			var links = new List<Action>();
			DomainObject obj = DomainObject.Read(element, new Dictionary<string, DomainObject>(), links, false);
			links.ForEach(link => link());
			return obj;
		}

		public bool OnSaving()
		{
			var e = new SolutionCancelEventArgs();
			if (SolutionSaving != null) SolutionSaving(this, e);
			return !e.Cancel;
		}

		public void Save()
		{
			SaveAs(ConnectionString);
		}

		/// <summary>Writes the solution, and every catalog it keeps in a file of its own, unless a SolutionSaving handler cancels.</summary>
		public void SaveAs(string file)
		{
			if (!OnSaving()) return;
			foreach (KeyValuePair<ICatalog, string> catalog in catalogFiles)
				if (!catalog.Key.IsReadOnly) WriteCatalogFile(catalog.Key, catalog.Value);
			Write(file, false);
			ConnectionString = file;
			Unnamed = false;
			IsDirty = false;
			if (SolutionSaved != null) SolutionSaved(this, EventArgs.Empty);
			OnStateChanged();
		}

		public void Deploy(string file)
		{
			Write(file, true);
		}

		private void Write(string file, bool deployed)
		{
			var root = new XElement("Solution", new XAttribute("Version", PlatformVersion), new XAttribute("Type", SolutionType));
			if (deployed) root.Add(new XAttribute("Deployed", true));
			root.Add(projects.Values.Select(p => new XElement("Project", ((DomainObject)p).Write())));
			foreach (ICatalog catalog in catalogs.Values)
			{
				string path;
				var element = new XElement("Catalog", new XAttribute("Name", catalog.Name));
				if (catalog == WorkingCatalog) element.Add(new XAttribute("Working", true));
				if (catalogFiles.TryGetValue(catalog, out path)) element.Add(new XAttribute("Path", path));
				else element.Add(((DomainObject)catalog).Write());
				root.Add(element);
			}
			root.Add(languages.Select(l => new XElement("Language", new XAttribute("Name", l.Name))));
			new XDocument(root).Save(file);
		}

		private static void WriteCatalogFile(ICatalog catalog, string file)
		{
			new XDocument(new XElement("Solution", new XAttribute("Version", PlatformVersion), new XAttribute("Type", SolutionType.Catalog),
				new XElement("Catalog", new XAttribute("Name", catalog.Name), new XAttribute("Working", true), ((DomainObject)catalog).Write()))).Save(file);
		}

		public void Close()
		{
			if (!IsOpen) return;
			var e = new SolutionCancelEventArgs();
			if (SolutionClosing != null) SolutionClosing(this, e);
			if (e.Cancel) return;
			Clear();
			if (SolutionClosed != null) SolutionClosed(this, EventArgs.Empty);
			OnStateChanged();
		}

		private void Clear()
		{
			IsOpen = IsDirty = false;
			projects.Clear();
			catalogs.Clear();
			catalogFiles.Clear();
			languages.Clear();
			WorkingProject = null;
			WorkingCatalog = null;
			Store.CurrentTransactionDomain.ClearTransactions();
		}

		public void AddCatalog(string file)
		{
			Catalog catalog = ReadCatalogFile(file);
			if (catalogs.ContainsKey(catalog.Name)) throw new InvalidOperationException(string.Format("The solution already has a catalog named {0}.", catalog.Name));
			AddCatalog(catalog, file);
			SetDirty();
			if (CatalogAdded != null) CatalogAdded(this, new CatalogEventArgs(catalog));
		}

		public void AddLexicon(string file)
		{
			AddCatalog(file);
		}

		public ICatalog CreateCatalog(string name, CatalogMode mode)
		{
			if (string.IsNullOrEmpty(name) || catalogs.ContainsKey(name)) throw new ArgumentException(string.Format("The solution already has a catalog named {0}.", name), "name");
			var catalog = new Catalog(name);
			string file = null;
			if (mode == CatalogMode.External)
			{
				string folder = Store.Configuration.DefaultCatalogDirectory;
				file = Path.Combine(string.IsNullOrEmpty(folder) ? Path.GetDirectoryName(ConnectionString) : folder, name + FileTypes.Catalog);
				WriteCatalogFile(catalog, file);
			}
			AddCatalog(catalog, file);
			SetDirty();
			if (CatalogAdded != null) CatalogAdded(this, new CatalogEventArgs(catalog));
			return catalog;
		}

		private Catalog AddCatalog(Catalog catalog, string file)
		{
			catalog.Owner = this;
			catalogs.Add(catalog.Name, catalog);
			if (file != null) catalogFiles.Add(catalog, file);
			return catalog;
		}

		public void RemoveCatalog(ICatalog catalog)
		{
			if (!catalogs.Remove(catalog.Name)) throw new ArgumentException(string.Format("The solution has no catalog named {0}.", catalog.Name), "catalog");
			catalogFiles.Remove(catalog);
			((DomainObject)catalog).Owner = null;
			SetDirty();
			if (CatalogRemoved != null) CatalogRemoved(this, new CatalogEventArgs(catalog));
		}

		public void AddLanguage(CultureInfo language)
		{
			if (!languages.Contains(language)) languages.Add(language);
		}

		public bool Contains(CultureInfo language)
		{
			return languages.Contains(language);
		}

		internal void SetDirty()
		{
			if (!IsOpen || IsDirty) return;
			IsDirty = true;
			OnStateChanged();
		}

		private void OnStateChanged()
		{
			if (SolutionStateChanged != null) SolutionStateChanged(this, EventArgs.Empty);
		}
	}
}
