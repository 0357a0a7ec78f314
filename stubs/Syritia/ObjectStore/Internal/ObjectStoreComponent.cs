// Stand-in for the host framework "Syritia" (not in the repo): the object store component. It keeps the solution,
// the transaction domain that records every change for undo, the clipboard, the catalog registry and the store's
// configuration, and answers IObjectStore, IDomainObjectManager, IObjectManager, ICatalogRegistry and IMessageHandler.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using Syritia.Components;
using Syritia.Internal.ObjectStore.DomainObjects;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;

namespace Syritia.Internal.ObjectStore
{
	public class ObjectStoreComponent : SyritiaComponent, IObjectStore, IDomainObjectManager, IObjectManager, IServiceProvider
	{
		private Solution solution;
		private ClipboardManager clipboard;
		private ObjectStoreConfiguration configuration;
		private ITransactionDomain currentDomain;
		/// <summary>The store's own domain, current when no other is set.</summary>
		private ITransactionDomain defaultDomain;
		/// <summary>The class behind each domain object interface asked for.</summary>
		private readonly Dictionary<Type, Type> classes = new Dictionary<Type, Type>();
		private readonly IMessageHandler messageBoxes = new MessageBoxHandler();

		public event EventHandler<ObjectStoreChangeEventArgs> ObjectStoreChanged;
		public event EventHandler<EventArgs> TransactionDomainChanged;

		public override void Initialize()
		{
			configuration = ObjectStoreConfiguration.Read(ConfigurationService);
			Registry = new CatalogRegistry(ConfigurationService);
			currentDomain = defaultDomain = new TransactionDomain(this);
			solution = new Solution(this);
			clipboard = new ClipboardManager(this);
		}

		public ISolution Solution { get { return solution; } }
		public IClipboardManager ClipboardManager { get { return clipboard; } }
		public ObjectStoreConfiguration Configuration { get { return configuration; } }
		public ICatalogRegistry CatalogRegistry { get { return Registry; } }
		internal CatalogRegistry Registry { get; private set; }
		public IDomainObjectManager DomainObjectManager { get { return this; } }
		public IObjectManager ObjectManager { get { return this; } }

		/// <summary>The handler the framework offers, else message boxes.</summary>
		public IMessageHandler MessageHandler
		{
			get { return (Site == null ? null : Site.GetService(typeof(IMessageHandler)) as IMessageHandler) ?? messageBoxes; }
		}

		public ITransactionDomain CurrentTransactionDomain
		{
			get { return currentDomain; }
			set
			{
				value = value ?? defaultDomain;
				if (value == currentDomain) return;
				currentDomain = value;
				if (TransactionDomainChanged != null) TransactionDomainChanged(this, EventArgs.Empty);
			}
		}

		/// <summary>The domain whose transaction is running, if any.</summary>
		internal TransactionDomain Active { get; set; }
		/// <summary>True while an undo or redo plays changes back, which are not recorded again.</summary>
		internal bool Replaying { get; set; }

		internal void Record(Action undo, Action redo)
		{
			if (Replaying || !solution.IsOpen) return;
			TransactionDomain domain = Active ?? currentDomain as TransactionDomain;
			if (domain != null) domain.Record(undo, redo);
			solution.SetDirty();
		}

		internal void Changed()
		{
			solution.SetDirty();
		}

		internal void OnRemoved(DomainObject obj)
		{
			if (ObjectStoreChanged != null) ObjectStoreChanged(this, new ObjectStoreChangeEventArgs(obj.Descendants().Cast<IObject>().ToList()));
		}

		internal IEnumerable<DomainObject> AllObjects()
		{
			return solution.Roots.SelectMany(r => r.Descendants());
		}

		public ITransactionDomain CreateTransactionDomain()
		{
			return new TransactionDomain(this);
		}

		public IDomainProject WorkingProject
		{
			get { return solution.WorkingProject as IDomainProject; }
		}

		public IEnumerable<IDomainObject> SelectDescendants(IDomainObject obj, bool includeSelf)
		{
			return ((DomainObject)obj).Descendants().Where(o => includeSelf || o != obj).Cast<IDomainObject>().ToList();
		}

		public object CreateDomainObject(Type interfaceType)
		{
			Type type;
			if (!classes.TryGetValue(interfaceType, out type))
			{
				foreach (string name in configuration.DomainObjectAssemblies ?? new string[0]) Assembly.Load(name);
				var candidates = AppDomain.CurrentDomain.GetAssemblies().SelectMany(Types)
					.Where(t => !t.IsAbstract && typeof(DomainObject).IsAssignableFrom(t) && interfaceType.IsAssignableFrom(t)).ToList();
				// The class whose InterfaceType is the interface, else one that implements it.
				type = candidates.FirstOrDefault(t => ((DomainObject)Activator.CreateInstance(t, true)).InterfaceType == interfaceType) ?? candidates.FirstOrDefault();
				if (type == null) throw new ArgumentException("No domain object class implements " + interfaceType.FullName + ".", "interfaceType");
				classes[interfaceType] = type;
			}
			return Activator.CreateInstance(type, true);
		}

		private static IEnumerable<Type> Types(Assembly assembly)
		{
			try { return assembly.GetTypes(); }
			catch (ReflectionTypeLoadException e) { return e.Types.Where(t => t != null); }
			catch (NotSupportedException) { return new Type[0]; }
		}

		public object GetObject(string id)
		{
			return AllObjects().FirstOrDefault(o => o.Id == id);
		}

		public bool IsDescendant(IDomainObject ancestor, IDomainObject obj)
		{
			for (; obj != null; obj = obj.Parent)
				if (obj == ancestor) return true;
			return false;
		}

		public void Move(IDomainObject obj, IDomainObjectList destination, int index)
		{
			Detach(obj);
			if (index < 0) destination.Add(obj);
			else destination.Insert(index, obj);
		}

		public void Move(IDomainObject obj, IDomainObject parent, PropertyInfo property)
		{
			Detach(obj);
			property.SetValue(parent, obj, null);
		}

		private static void Detach(IDomainObject obj)
		{
			var o = (DomainObject)obj;
			if (o.Container != null) o.Container.Remove(o);
			else if (o.Parent != null) DomainObjectsHelper.GetParentProperty(o).SetValue(o.Parent, null, null);
		}

		public void Validate(bool repair)
		{
			int problems = 0;
			var all = new HashSet<DomainObject>(AllObjects());
			foreach (DomainObject obj in all.ToList())
			{
				foreach (IEnumerable children in obj.Compositions())
					foreach (DomainObject child in children.Cast<DomainObject>().ToList())
						if (child.Parent != obj)
						{
							problems++;
							MessageHandler.WriteError(string.Format("{0} is held by {1} but names another parent.", child.ToString(true), obj.ToString(true)));
							if (repair) child.SetParent(obj, children as IDomainObjectList);
						}
				foreach (PropertyInfo info in obj.Members(DomainObjectsHelper.IsAssociation))
				{
					var list = info.GetValue(obj, null) as IList;
					foreach (DomainObject target in (list == null ? new[] { info.GetValue(obj, null) } : list.Cast<object>()).OfType<DomainObject>().ToList())
						if (!all.Contains(target))
						{
							problems++;
							MessageHandler.WriteError(string.Format("{0} refers to {1}, which is not in the solution.", obj.ToString(true), target.ToString(true)));
							if (!repair) continue;
							if (list != null) list.Remove(target);
							else info.SetValue(obj, null, null);
						}
				}
			}
			MessageHandler.WriteInformation(string.Format(repair ? "Validation: {0} problems found and repaired." : "Validation: {0} problems found.", problems));
		}

		object IServiceProvider.GetService(Type service)
		{
			if (service == typeof(IMessageHandler)) return messageBoxes;
			if (service == typeof(ICatalogRegistry)) return Registry;
			return null;
		}

		private class MessageBoxHandler : IMessageHandler
		{
			public void WriteError(string message)
			{
				MessageBox.Show(Form.ActiveForm, message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			public void WriteError(string message, Exception exception)
			{
				WriteError(message + Environment.NewLine + exception.Message);
			}

			public void WriteInformation(string message)
			{
				MessageBox.Show(Form.ActiveForm, message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
		}
	}

	/// <summary>Undo and redo lists of transactions; a change made outside a transaction is a transaction of its own.</summary>
	internal class TransactionDomain : ITransactionDomain
	{
		private class Transaction : ITransaction
		{
			public readonly List<Action> Undo = new List<Action>(), Redo = new List<Action>();
			public Transaction(ITransactionDomain domain, string name) { Domain = domain; Name = name; }
			public ITransactionDomain Domain { get; private set; }
			public string Name { get; private set; }
			public ICommand Command { get; set; }
		}

		/// <summary>The command of a change made outside any transaction (a rename in a tree): named "Change", it runs nothing.</summary>
		private class ChangeCommand : ICommand
		{
			public string CommandName { get { return "Change"; } }
			public string CommandDescription { get { return string.Empty; } }
			public void Execute() { }
		}

		private readonly ObjectStoreComponent store;
		/// <summary>The undo and redo lists, the last entry undone or redone first.</summary>
		private readonly List<ITransaction> undo = new List<ITransaction>(), redo = new List<ITransaction>();
		/// <summary>For each running (nested) transaction, the number of changes recorded before it started.</summary>
		private readonly Stack<int> levels = new Stack<int>();
		private Transaction active;
		/// <summary>The domain whose transaction ran when this one's started (a domain of its own used inside a command).</summary>
		private TransactionDomain outer;

		public event EventHandler<UndoRedoEventArgs> UndoneTransaction;
		public event EventHandler<UndoRedoEventArgs> RedoneTransaction;

		public TransactionDomain(ObjectStoreComponent store)
		{
			this.store = store;
		}

		public ITransaction NextUndo { get { return undo.Count > 0 ? undo[undo.Count - 1] : null; } }
		public ITransaction NextRedo { get { return redo.Count > 0 ? redo[redo.Count - 1] : null; } }
		public bool IsTransactionActive { get { return levels.Count > 0; } }
		public IList<ITransaction> UndoStack { get { return undo.AsReadOnly(); } }

		public void StartTransaction(string name)
		{
			if (active == null) active = new Transaction(this, name);
			if (levels.Count == 0) outer = store.Active;
			levels.Push(active.Undo.Count);
			store.Active = this;
		}

		/// <summary>The command is kept with the outermost transaction.</summary>
		public void StartTransaction(ICommand command)
		{
			StartTransaction(command.CommandName);
			if (active.Command == null) active.Command = command;
		}

		public ITransaction CommitTransaction()
		{
			if (levels.Count == 0) throw new InvalidOperationException("No transaction is running.");
			levels.Pop();
			Transaction t = active;
			if (levels.Count == 0)
			{
				store.Active = outer;
				End(t);
			}
			return t;
		}

		public void RollbackTransaction()
		{
			if (levels.Count == 0) throw new InvalidOperationException("No transaction is running.");
			int start = levels.Pop();
			Transaction t = active;
			Play(t.Undo.Skip(start).Reverse());
			t.Undo.RemoveRange(start, t.Undo.Count - start);
			t.Redo.RemoveRange(start, t.Redo.Count - start);
			if (levels.Count == 0)
			{
				active = null;
				store.Active = outer;
			}
		}

		private void End(Transaction t)
		{
			active = null;
			if (t.Undo.Count == 0 && t.Command == null) return;
			undo.Add(t);
			redo.Clear();
		}

		internal void Record(Action undoAction, Action redoAction)
		{
			Transaction t = active ?? new Transaction(this, "Change") { Command = new ChangeCommand() };
			t.Undo.Add(undoAction);
			t.Redo.Add(redoAction);
			if (active == null) End(t);
		}

		public void Undo()
		{
			var t = (Transaction)undo[undo.Count - 1];
			undo.RemoveAt(undo.Count - 1);
			Play(Enumerable.Reverse(t.Undo));
			redo.Add(t);
			if (UndoneTransaction != null) UndoneTransaction(this, new UndoRedoEventArgs(t));
		}

		public void Undo(ITransaction transaction)
		{
			if (!undo.Contains(transaction)) return;
			while (redo.Count == 0 || redo[redo.Count - 1] != transaction) Undo();
		}

		public void Redo()
		{
			var t = (Transaction)redo[redo.Count - 1];
			redo.RemoveAt(redo.Count - 1);
			Play(t.Redo);
			undo.Add(t);
			if (RedoneTransaction != null) RedoneTransaction(this, new UndoRedoEventArgs(t));
		}

		private void Play(IEnumerable<Action> actions)
		{
			store.Replaying = true;
			try
			{
				foreach (Action action in actions.ToList()) action();
			}
			finally
			{
				store.Replaying = false;
			}
			store.Changed();
		}

		public void ClearTransactions()
		{
			undo.Clear();
			redo.Clear();
		}

		public void Close()
		{
			ClearTransactions();
		}
	}

	/// <summary>Copies of the copied or cut objects, pasted as new copies; drag data names the dragged objects themselves.</summary>
	internal class ClipboardManager : IClipboardManager
	{
		private const string Format = "Syritia.ObjectStore.ObjectDescriptors";
		private readonly ObjectStoreComponent store;
		private readonly List<XElement> items = new List<XElement>();
		private readonly List<Type> types = new List<Type>();

		public ClipboardManager(ObjectStoreComponent store)
		{
			this.store = store;
		}

		public ObjectDescriptor[] GetDropData(IDataObject data)
		{
			return data != null && data.GetDataPresent(Format) ? data.GetData(Format) as ObjectDescriptor[] : null;
		}

		public IDataObject GetDragData(object[] objects)
		{
			return new DataObject(Format, Array.ConvertAll(objects, o => new ObjectDescriptor(o)));
		}

		public object GetObject(ObjectDescriptor descriptor)
		{
			return descriptor.Object;
		}

		public object GetObject(ObjectDescriptor descriptor, IDomainRoot root)
		{
			var obj = descriptor.Object as DomainObject;
			return obj == null ? descriptor.Object : Copy(obj.Write());
		}

		private static DomainObject Copy(XElement element)
		{
			var read = new Dictionary<string, DomainObject>();
			var links = new List<Action>();
			DomainObject copy = DomainObject.Read(element, read, links, true);
			links.ForEach(link => link());
			return copy;
		}

		/// <summary>The domain objects (not roots) that the data is or holds; role objects stand for their suppliers.</summary>
		private static List<DomainObject> Objects(object data)
		{
			IEnumerable all = data is IEnumerable && !(data is DomainObject) ? (IEnumerable)data : new[] { data };
			var objects = new List<DomainObject>();
			foreach (object o in all)
			{
				var obj = (o is IAssociationRoleObject ? ((IAssociationRoleObject)o).Supplier : o) as DomainObject;
				if (obj == null || obj is IDomainRoot) return new List<DomainObject>();
				objects.Add(obj);
			}
			return objects;
		}

		public bool IsSupported(object data)
		{
			return Objects(data).Count > 0;
		}

		public void Copy(object data)
		{
			List<DomainObject> objects = Objects(data);
			if (objects.Count == 0) return;
			items.Clear();
			types.Clear();
			items.AddRange(objects.Select(o => o.Write()));
			types.AddRange(objects.Select(o => o.InterfaceType));
		}

		public void Cut(IObject[] objects)
		{
			Copy(objects);
			foreach (IObject obj in objects) obj.Remove();
		}

		public void Paste(IComposite target)
		{
			for (int i = 0; i < items.Count; i++) Target(target, types[i]).Add(Copy(items[i]));
		}

		public bool CanPaste(IComposite target)
		{
			var obj = target as DomainObject;
			return items.Count > 0 && obj != null && !((IObject)obj).Root.IsReadOnly && types.All(t => Target(target, t) != null);
		}

		/// <summary>The first composition list of the target that takes objects of the type.</summary>
		private static IDomainObjectList Target(IComposite target, Type type)
		{
			return ((DomainObject)target).Compositions().OfType<IDomainObjectList>().FirstOrDefault(l => l.CanAdd(type, -1));
		}

		public void ClearClipboard()
		{
			items.Clear();
			types.Clear();
		}
	}

	/// <summary>The registered catalog files, section "Syritia.ObjectStore.CatalogRegistry" of the program's configuration.</summary>
	internal class CatalogRegistry : ICatalogRegistry
	{
		private const string SectionName = "Syritia.ObjectStore.CatalogRegistry";
		private readonly ISyritiaConfigurationService configuration;

		public CatalogRegistry(ISyritiaConfigurationService configuration)
		{
			this.configuration = configuration;
			Catalogs = new List<string>(configuration.ReadConfiguration(SectionName) as string[] ?? new string[0]);
		}

		public IList<string> Catalogs { get; private set; }

		public void Save()
		{
			configuration.WriteConfiguration(SectionName, Catalogs.ToArray());
		}
	}
}
