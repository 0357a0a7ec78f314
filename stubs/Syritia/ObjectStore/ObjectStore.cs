// Stand-in for the host framework "Syritia" (not in the repo): the object store's services, the solution and its
// events, transactions, undoable commands, the clipboard, the catalog registry and the store's configuration.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Serialization;
using Syritia.Components;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;

namespace Syritia.ObjectStore
{
	public interface IObjectStore
	{
		ISolution Solution { get; }
		IClipboardManager ClipboardManager { get; }
		ObjectStoreConfiguration Configuration { get; }
		/// <summary>The domain that records the changes made outside a running transaction and that commands use.</summary>
		ITransactionDomain CurrentTransactionDomain { get; set; }
		/// <summary>A transaction domain of its own (e.g. of an editor); changes made while it is current are recorded there.</summary>
		ITransactionDomain CreateTransactionDomain();
		ICatalogRegistry CatalogRegistry { get; }
		IMessageHandler MessageHandler { get; }
		IDomainObjectManager DomainObjectManager { get; }
		IObjectManager ObjectManager { get; }
		event EventHandler<ObjectStoreChangeEventArgs> ObjectStoreChanged;
		event EventHandler<EventArgs> TransactionDomainChanged;
		/// <summary>Checks that every object is held by its parent and that associations point to objects of the solution; repair mends what it finds.</summary>
		void Validate(bool repair);
	}

	public enum SolutionStates { None, IsOpen, IsModified }

	/// <summary>Where a catalog created in a solution is kept: in the solution file, or in a catalog file of its own.</summary>
	public enum CatalogMode { Embedded, External }

	public interface ISolution
	{
		bool IsOpen { get; }
		bool IsDirty { get; }
		/// <summary>True until the solution has been saved under a name of the user's.</summary>
		bool Unnamed { get; }
		/// <summary>The solution's file.</summary>
		string ConnectionString { get; }
		string DisplayName { get; }
		SolutionType SolutionType { get; }
		SolutionStates State { get; }
		ICatalog WorkingCatalog { get; }
		IProject WorkingProject { get; }
		IDictionary<string, IProject> Projects { get; }
		IDictionary<string, ICatalog> Catalogs { get; }

		void New();
		void NewCatalog();
		void NewClipboard();
		void NewLexicon();
		void Open(string file);
		void Save();
		void SaveAs(string file);
		/// <summary>Writes a read-only copy of the solution to the file; the solution keeps its own file.</summary>
		void Deploy(string file);
		void Close();
		/// <summary>Raises SolutionSaving; false when a handler cancels.</summary>
		bool OnSaving();
		void AddCatalog(string file);
		void AddLexicon(string file);
		void RemoveCatalog(ICatalog catalog);
		ICatalog CreateCatalog(string name, CatalogMode mode);
		void AddLanguage(CultureInfo language);
		bool Contains(CultureInfo language);

		event EventHandler<SolutionCancelEventArgs> SolutionCreating;
		event EventHandler<SolutionEventArgs> SolutionCreated;
		event EventHandler<EventArgs> SolutionOpened;
		event EventHandler<SolutionCancelEventArgs> SolutionSaving;
		event EventHandler<EventArgs> SolutionSaved;
		event EventHandler<SolutionCancelEventArgs> SolutionClosing;
		event EventHandler<EventArgs> SolutionClosed;
		event EventHandler<EventArgs> SolutionStateChanged;
		event EventHandler<SolutionVersionConflictEventArgs> SolutionVersionConflict;
		event EventHandler<MissingCatalogEventArgs> MissingCatalog;
		event EventHandler<CatalogEventArgs> CatalogAdded;
		event EventHandler<CatalogEventArgs> CatalogOpened;
		event EventHandler<CatalogEventArgs> CatalogRemoved;
		event EventHandler<ProjectEventArgs> ProjectAdded;
		event EventHandler<ProjectEventArgs> ProjectRemoved;
	}

	public class SolutionCancelEventArgs : CancelEventArgs { }

	public class SolutionEventArgs : EventArgs { }

	/// <summary>A solution file of another version; Cancel refuses to open it as it is.</summary>
	public class SolutionVersionConflictEventArgs : CancelEventArgs
	{
		public SolutionVersionConflictEventArgs(Version solutionVersion) { SolutionVersion = solutionVersion; }
		public Version SolutionVersion { get; private set; }
	}

	/// <summary>A catalog file named by the solution is missing; a handler may name another file, or Cancel to leave the catalog out.</summary>
	public class MissingCatalogEventArgs : CancelEventArgs
	{
		public MissingCatalogEventArgs(string catalogPath) { CatalogPath = catalogPath; }
		public string CatalogPath { get; private set; }
		public string AlternativeCatalogPath { get; set; }
	}

	public class CatalogEventArgs : EventArgs
	{
		public CatalogEventArgs(ICatalog catalog) { Catalog = catalog; }
		public ICatalog Catalog { get; private set; }
	}

	public class ProjectEventArgs : EventArgs
	{
		public ProjectEventArgs(IProject project) { Project = project; }
		public IProject Project { get; private set; }
	}

	public class ObjectStoreChangeEventArgs : EventArgs
	{
		public ObjectStoreChangeEventArgs(ICollection<IObject> removedObjects) { RemovedObjects = removedObjects; }
		public ICollection<IObject> RemovedObjects { get; private set; }
	}

	public interface IDomainObjectManager
	{
		/// <summary>The project of the open solution.</summary>
		IDomainProject WorkingProject { get; }
		/// <summary>A new object of the class (of a loaded or configured domain object assembly) behind the interface.</summary>
		object CreateDomainObject(Type interfaceType);
		/// <summary>The objects that the object's compositions hold at any depth, and the object itself if includeSelf.</summary>
		IEnumerable<IDomainObject> SelectDescendants(IDomainObject obj, bool includeSelf);
		bool IsDescendant(IDomainObject ancestor, IDomainObject obj);
		/// <summary>Takes the object from the single composition that holds it and inserts it into the list.</summary>
		void Move(IDomainObject obj, IDomainObjectList destination, int index);
		/// <summary>Takes the object from the single composition that holds it and sets it into the parent's property.</summary>
		void Move(IDomainObject obj, IDomainObject parent, PropertyInfo property);
	}

	public interface IObjectManager
	{
		/// <summary>The object of the open solution with that id, else null.</summary>
		object GetObject(string id);
	}

	/// <summary>The catalog files known to the store, kept in the program's configuration.</summary>
	public interface ICatalogRegistry
	{
		IList<string> Catalogs { get; }
		void Save();
	}

	public interface IMessageHandler
	{
		void WriteError(string message);
		void WriteError(string message, Exception exception);
		void WriteInformation(string message);
	}

	/// <summary>Names an object of the solution or of the clipboard in drag and drop and clipboard data.</summary>
	public class ObjectDescriptor
	{
		public ObjectDescriptor(object obj)
		{
			Object = obj;
			ObjectType = obj.GetType();
			InterfaceType = obj is IDomainObject ? ((IDomainObject)obj).InterfaceType : obj is IAssociationRoleObject ? typeof(IAssociationRoleObject) : ObjectType;
		}

		public Type InterfaceType { get; private set; }
		public Type ObjectType { get; private set; }
		internal object Object { get; private set; }
	}

	public interface IClipboardManager
	{
		/// <summary>The objects that drag data or clipboard data names, else null.</summary>
		ObjectDescriptor[] GetDropData(IDataObject data);
		/// <summary>Drag data naming the objects.</summary>
		IDataObject GetDragData(object[] objects);
		/// <summary>The object itself.</summary>
		object GetObject(ObjectDescriptor descriptor);
		/// <summary>A new copy of the object, to be added under the root.</summary>
		object GetObject(ObjectDescriptor descriptor, IDomainRoot root);
		void ClearClipboard();
		void Copy(object data);
		void Cut(IObject[] objects);
		void Paste(IComposite target);
		bool IsSupported(object data);
		bool CanPaste(IComposite target);
	}

	public interface ITransaction
	{
		ITransactionDomain Domain { get; }
		string Name { get; }
		/// <summary>The command that ran in the transaction ("Change" for a change made outside one), else null.</summary>
		ICommand Command { get; }
	}

	public class UndoRedoEventArgs : EventArgs
	{
		public UndoRedoEventArgs(ITransaction transaction) { Transaction = transaction; }
		public ITransaction Transaction { get; private set; }
	}

	public interface ITransactionDomain
	{
		ITransaction NextUndo { get; }
		ITransaction NextRedo { get; }
		bool IsTransactionActive { get; }
		void StartTransaction(string name);
		/// <summary>Starts a transaction named by the command and kept on the undo list with it.</summary>
		void StartTransaction(ICommand command);
		/// <summary>Ends the innermost transaction; the outermost one goes onto the undo list.</summary>
		ITransaction CommitTransaction();
		void RollbackTransaction();
		void Undo();
		void Redo();
		void ClearTransactions();
		/// <summary>The undo list, the last one undone first.</summary>
		IList<ITransaction> UndoStack { get; }
		/// <summary>Undoes the transactions down to and including the one given.</summary>
		void Undo(ITransaction transaction);
		/// <summary>Clears the lists; the domain is no more used.</summary>
		void Close();
		event EventHandler<UndoRedoEventArgs> UndoneTransaction;
		event EventHandler<UndoRedoEventArgs> RedoneTransaction;
	}

	public interface ICommand
	{
		string CommandName { get; }
		string CommandDescription { get; }
		void Execute();
	}

	/// <summary>An undoable command: DoExecute runs in a transaction of the current transaction domain.</summary>
	public abstract class CommandBase : ICommand
	{
		protected CommandBase(IObjectStore objectStore)
		{
			ObjectStore = objectStore;
		}

		public IObjectStore ObjectStore { get; private set; }
		public abstract string CommandName { get; }
		public virtual string CommandDescription { get { return string.Empty; } }

		protected abstract void DoExecute();

		public virtual void Committed(ITransaction transaction) { }

		public void Execute()
		{
			Execute(ObjectStore.CurrentTransactionDomain);
		}

		/// <summary>Runs the command in a transaction of the given domain.</summary>
		public void Execute(ITransactionDomain domain)
		{
			domain.StartTransaction(this);
			try
			{
				DoExecute();
			}
			catch
			{
				domain.RollbackTransaction();
				throw;
			}
			Committed(domain.CommitTransaction());
		}
	}

	public enum RecorderStates { Stopped, Recording, Playing }

	public class CommandEventArgs : EventArgs
	{
		public CommandEventArgs(ICommand command) { Command = command; }
		public ICommand Command { get; private set; }
	}

	public class CommandCancelEventArgs : CancelEventArgs
	{
		public CommandCancelEventArgs(ICommand command) { Command = command; }
		public ICommand Command { get; private set; }
	}

	/// <summary>Records executed commands for playing them again.</summary>
	public interface IRecorder : IEnumerable
	{
		RecorderStates State { get; }
		bool IsEmpty { get; }
		event EventHandler<CommandEventArgs> CommandExecuted;
		event EventHandler<CommandCancelEventArgs> CommandExecuting;
		void Start();
		void Stop();
		void Play();
		void Save(string file);
		void Load(string file);
	}

	/// <summary>Section "Syritia.ObjectStore" of the program's configuration.</summary>
	[XmlRoot("ObjectStore")]
	public class ObjectStoreConfiguration : SyritiaComponentConfiguration
	{
		public const string SectionName = "Syritia.ObjectStore";

		[XmlAttribute] public string DefaultSolutionDirectory { get; set; }
		[XmlAttribute] public string DefaultCatalogDirectory { get; set; }
		/// <summary>A new solution gets a catalog of its own ("prjcat").</summary>
		[XmlAttribute, DefaultValue(false)] public bool UseProjectCatalog { get; set; }
		/// <summary>Assemblies of domain object classes that nothing references (CreateDomainObject looks in them too).</summary>
		[XmlElement("DomainObjectAssembly")] public string[] DomainObjectAssemblies { get; set; }
		/// <summary>The file extension of project solutions.</summary>
		[XmlIgnore] public string ProjectExtension { get { return FileTypes.Project; } }

		public static ObjectStoreConfiguration Read(ISyritiaConfigurationService service)
		{
			return service.ReadConfiguration(SectionName) as ObjectStoreConfiguration ?? new ObjectStoreConfiguration();
		}

		public static void Write(ISyritiaConfigurationService service, ObjectStoreConfiguration configuration)
		{
			if (service == null) throw new ArgumentNullException("service");
			service.WriteConfiguration(SectionName, configuration);
		}
	}

	/// <summary>Marks the member that holds an object's name.</summary>
	[AttributeUsage(AttributeTargets.Property)]
	public class DefaultNameAttribute : Attribute
	{
		public static string GetValue(object obj)
		{
			PropertyInfo info = Find(obj);
			object value = info == null ? null : info.GetValue(obj, null);
			return value == null ? null : value.ToString();
		}

		public static void SetValue(object obj, string value)
		{
			PropertyInfo info = Find(obj);
			// An object whose name member is missing or read-only keeps its name.
			if (info != null && info.CanWrite) info.SetValue(obj, value, null);
		}

		private static PropertyInfo Find(object obj)
		{
			if (obj == null) return null;
			var types = new List<Type> { obj.GetType() };
			types.AddRange(obj.GetType().GetInterfaces());
			foreach (Type type in types)
				foreach (PropertyInfo info in type.GetProperties())
					if (IsDefined(info, typeof(DefaultNameAttribute), true)) return info;
			return null;
		}
	}

	/// <summary>Names the image of a class or interface as "name@Resource.Base.Name".</summary>
	[AttributeUsage(AttributeTargets.Class | AttributeTargets.Interface)]
	public class DefaultImageAttribute : Attribute
	{
		public DefaultImageAttribute(string name) { Name = name; }
		public string Name { get; private set; }

		/// <summary>The Image or Icon of the object's type (or of the type given), else null.</summary>
		public static object GetValue(object obj)
		{
			DefaultImageAttribute attribute = Find(obj as Type ?? (obj == null ? null : obj.GetType()));
			return attribute == null ? null : CommonResourceService.Find(attribute.Name);
		}

		public static string GetName(object obj)
		{
			Type type = obj as Type ?? (obj == null ? null : obj.GetType());
			DefaultImageAttribute attribute = Find(type);
			return attribute != null ? attribute.Name : type == null ? null : type.FullName;
		}

		private static DefaultImageAttribute Find(Type type)
		{
			if (type == null) return null;
			var attribute = (DefaultImageAttribute)GetCustomAttribute(type, typeof(DefaultImageAttribute), true);
			foreach (Type i in type.GetInterfaces())
				attribute = attribute ?? (DefaultImageAttribute)GetCustomAttribute(i, typeof(DefaultImageAttribute), true);
			return attribute;
		}
	}
}
