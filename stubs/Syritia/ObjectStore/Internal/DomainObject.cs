// Stand-in for the host framework "Syritia" (not in the repo): the base of the domain objects kept in a solution.
// Its [Persistent] members, [Composition] children and [Association] references are written to and read from the
// solution file by reflection over the object's interface, or by the object's own OnWriting and OnReading; compositions
// are kept by name; every change is recorded for undo in the store.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Xml.Linq;
using Syritia.Internal.ObjectStore;
using Syritia.Internal.ObjectStore.Data;
using Syritia.Internal.ObjectStore.Model;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;

namespace Syritia.Internal.ObjectStore.DomainObjects
{
	public abstract class DomainObject : AutomationComposite, IDomainObject, IComposite, ISerializable
	{
		private DomainObject parent;
		private string name;
		/// <summary>The compositions kept by name (see CompositionList).</summary>
		private readonly Dictionary<string, DomainObjectList<IDomainObject>> compositions = new Dictionary<string, DomainObjectList<IDomainObject>>();
		/// <summary>The solution of a root object.</summary>
		internal Solution Owner;
		/// <summary>The list that holds the object, if one does.</summary>
		internal IDomainObjectList Container;

		public event PropertyChangedEventHandler PropertyChanged;

		protected DomainObject()
		{
			Id = Guid.NewGuid().ToString("N");
		}

		protected DomainObject(AutomationRoot root, AutomationComposite container, int id, string name, int index, short switches, AutomationComposite parent) : this() { }

		protected DomainObject(AutomationRoot root, string name, InitializeArgs args) : this() { }

		protected DomainObject(DomainObject original, AutomationComposite parent, CopyArguments args) : this() { }

		protected DomainObject(DomainObject original) : this() { }

		protected DomainObject(SerializationInfo info, StreamingContext context)
		{
			Id = info.GetString("Id");
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("Id", Id);
		}

		/// <summary>The composition of that name, made on first use.</summary>
		internal DomainObjectList<IDomainObject> GetComposition(string compositionName)
		{
			DomainObjectList<IDomainObject> list;
			if (!compositions.TryGetValue(compositionName, out list))
				compositions.Add(compositionName, list = new DomainObjectList<IDomainObject>(this, compositionName, true));
			return list;
		}

		public string Id { get; internal set; }

		public abstract Type InterfaceType { get; }

		public override string Name
		{
			get { return name ?? (Container == null ? InterfaceType.Name : Container.Name + "#" + Id); }
			set { name = value; }
		}

		public override string[] SystemPath
		{
			get { return parent == null ? new[] { Name } : parent.SystemPath.Concat(new[] { Name }).ToArray(); }
		}

		public DomainObject Parent
		{
			get { return parent; }
		}

		IDomainObject IDomainObject.Parent { get { return parent; } }
		IComposite IObject.Parent { get { return parent; } }
		IRoot IObject.Root { get { return RootObject as IRoot; } }

		internal DomainObject RootObject
		{
			get { return parent == null ? this : parent.RootObject; }
		}

		internal ObjectStoreComponent Store
		{
			get { Solution owner = RootObject.Owner; return owner == null ? null : owner.Store; }
		}

		/// <summary>The objects held by the object's compositions.</summary>
		public IList<IObject> Children
		{
			get { return Compositions().SelectMany(c => c.Cast<IObject>()).ToList(); }
		}

		public void Remove()
		{
			if (Container != null) Container.Remove(this);
			else if (parent != null) DomainObjectsHelper.GetParentProperty(this).SetValue(parent, null, null);
		}

		public override string ToString()
		{
			return DefaultNameAttribute.GetValue(this) ?? InterfaceType.Name;
		}

		public string ToString(bool full)
		{
			return full ? ToString() + " (" + InterfaceType.Name + ")" : ToString();
		}

		internal void SetParent(DomainObject value, IDomainObjectList container)
		{
			parent = value;
			Container = container;
		}

		/// <summary>Sets a field behind a property, raises PropertyChanged and records the change for undo.</summary>
		protected void SetField<T>(string name, ref T field, T value)
		{
			if (EqualityComparer<T>.Default.Equals(field, value)) return;
			T old = field;
			field = value;
			OnPropertyChanged(name);
			Record(() => SetProperty(name, old), () => SetProperty(name, value));
		}

		protected void OnPropertyChanged(string name)
		{
			if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs(name));
		}

		internal void Record(Action undo, Action redo)
		{
			ObjectStoreComponent store = Store;
			if (store != null) store.Record(undo, redo);
		}

		private void SetProperty(string name, object value)
		{
			(GetType().GetProperty(name) ?? DomainObjectsHelper.GetProperty(InterfaceType, name)).SetValue(this, value, null);
		}

		/// <summary>The object and every object its compositions hold, at any depth.</summary>
		internal IEnumerable<DomainObject> Descendants()
		{
			yield return this;
			foreach (IEnumerable list in Compositions())
				foreach (DomainObject child in list)
					foreach (DomainObject d in child.Descendants())
						yield return d;
		}

		/// <summary>The values of the composition members, a single child as a list of one.</summary>
		internal IEnumerable<IEnumerable> Compositions()
		{
			foreach (PropertyInfo info in Members(DomainObjectsHelper.IsComposition))
			{
				object value = info.GetValue(this, null);
				if (value is string) continue;
				if (value is IEnumerable) yield return (IEnumerable)value;
				else if (value != null) yield return new[] { value };
			}
		}

		internal IEnumerable<PropertyInfo> Members(Func<PropertyInfo, bool> kind)
		{
			return DomainObjectsHelper.GetProperties(InterfaceType).Where(kind).GroupBy(p => p.Name).Select(g => g.First());
		}

		private static bool IsPersistent(PropertyInfo info)
		{
			return Attribute.IsDefined(info, typeof(PersistentAttribute), true);
		}

		/// <summary>Writes the object's fields; by default its [Persistent] members.</summary>
		protected virtual void OnWriting(IFieldWriter writer)
		{
			if (Overrides("OnWriting")) return;
			foreach (PropertyInfo info in Members(IsPersistent))
				writer.Write(info.Name, info.GetValue(this, null));
		}

		/// <summary>Reads the object's fields; by default its [Persistent] members.</summary>
		protected virtual void OnReading(IFieldReader reader)
		{
			if (Overrides("OnReading")) return;
			var fields = (XmlFieldAccess)reader;
			foreach (PropertyInfo info in Members(IsPersistent))
				if (fields.Contains(info.Name)) info.SetValue(this, fields.ReadValue(info.Name, info.PropertyType), null);
		}

		/// <summary>Whether a class below DomainObject reads or writes its own fields.</summary>
		private bool Overrides(string method)
		{
			return GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).DeclaringType != typeof(DomainObject);
		}

		/// <summary>The object as XML: its type and id, its persistent fields, its children and its references.</summary>
		internal XElement Write()
		{
			var element = new XElement("Object", new XAttribute("Type", GetType().FullName + ", " + GetType().Assembly.GetName().Name), new XAttribute("Id", Id));
			OnWriting(new XmlFieldAccess(element));
			foreach (PropertyInfo info in Members(DomainObjectsHelper.IsComposition))
				element.Add(new XElement("Composition", new XAttribute("Name", info.Name), Items(info).Select(o => o.Write())));
			foreach (PropertyInfo info in Members(DomainObjectsHelper.IsAssociation))
				element.Add(new XElement("Association", new XAttribute("Name", info.Name), Items(info).Select(o => new XElement("Ref", new XAttribute("Id", o.Id)))));
			return element;
		}

		private IEnumerable<DomainObject> Items(PropertyInfo info)
		{
			object value = info.GetValue(this, null);
			return value is IEnumerable ? ((IEnumerable)value).OfType<DomainObject>() : value is DomainObject ? new[] { (DomainObject)value } : new DomainObject[0];
		}

		/// <summary>
		/// Makes the object that Write wrote. References are set once all objects are read, through resolve; newIds gives
		/// the objects new ids (a copy), references inside the copy following them.
		/// </summary>
		internal static DomainObject Read(XElement element, Dictionary<string, DomainObject> read, List<Action> links, bool newIds)
		{
			var obj = (DomainObject)Activator.CreateInstance(Type.GetType((string)element.Attribute("Type"), true), true);
			string id = (string)element.Attribute("Id");
			if (!newIds) obj.Id = id;
			read[id] = obj;
			obj.OnReading(new XmlFieldAccess(element));
			foreach (XElement composition in element.Elements("Composition"))
			{
				PropertyInfo info = obj.Member((string)composition.Attribute("Name"));
				foreach (XElement child in composition.Elements("Object"))
				{
					DomainObject item = Read(child, read, links, newIds);
					object value = info.GetValue(obj, null);
					var list = value as IList ?? (value is ICompositionList ? (IList)((ICompositionList)value).List : null);
					if (list != null) list.Add(item);
					else info.SetValue(obj, item, null);
				}
			}
			foreach (XElement association in element.Elements("Association"))
			{
				PropertyInfo info = obj.Member((string)association.Attribute("Name"));
				foreach (XElement reference in association.Elements("Ref"))
				{
					string target = (string)reference.Attribute("Id");
					links.Add(() =>
					{
						DomainObject supplier;
						if (!read.TryGetValue(target, out supplier)) return;
						var list = info.GetValue(obj, null) as IList;
						if (list != null) list.Add(supplier);
						else info.SetValue(obj, supplier, null);
					});
				}
			}
			return obj;
		}

		private PropertyInfo Member(string name)
		{
			return GetType().GetProperty(name) ?? DomainObjectsHelper.GetProperty(InterfaceType, name);
		}
	}

	/// <summary>The list behind a multiple composition (holding its objects) or association (referring to them).</summary>
	public class DomainObjectList<T> : IDomainObjectList<T>, IDomainObjectList where T : class, IDomainObject
	{
		private readonly List<T> items = new List<T>();
		private readonly DomainObject owner;
		private readonly bool composition;

		public event ListChangedEventHandler ListChanged;

		public DomainObjectList(DomainObject owner, string name, bool composition)
		{
			this.owner = owner;
			this.composition = composition;
			Name = name;
		}

		public IDomainObject Context { get { return owner; } }
		public string Name { get; private set; }
		public Type InterfaceType { get { return typeof(T); } }

		public int UpperMultiplicity
		{
			get
			{
				PropertyInfo info = DomainObjectsHelper.GetProperty(owner.InterfaceType, Name);
				var c = DomainObjectsHelper.GetAttribute<CompositionAttribute>(info);
				var a = DomainObjectsHelper.GetAttribute<AssociationAttribute>(info);
				return c != null ? c.Upper : a != null ? a.Upper : int.MaxValue;
			}
		}

		public int Count { get { return items.Count; } }
		public bool IsReadOnly { get { return false; } }
		bool IList.IsFixedSize { get { return false; } }
		object ICollection.SyncRoot { get { return items; } }
		bool ICollection.IsSynchronized { get { return false; } }

		public T this[int index]
		{
			get { return items[index]; }
			set { RemoveAt(index); Insert(index, value); }
		}

		object IList.this[int index]
		{
			get { return items[index]; }
			set { this[index] = (T)value; }
		}

		public void Add(T item) { Insert(items.Count, item); }
		int IList.Add(object value) { Add((T)value); return items.Count - 1; }

		public void Insert(int index, T item)
		{
			items.Insert(index, item);
			if (composition) ((DomainObject)(object)item).SetParent(owner, this);
			OnListChanged(ListChangedType.ItemAdded, index);
			owner.Record(() => RemoveAt(index), () => Insert(index, item));
		}

		void IList.Insert(int index, object value) { Insert(index, (T)value); }

		public void RemoveAt(int index)
		{
			T item = items[index];
			items.RemoveAt(index);
			if (composition) ((DomainObject)(object)item).SetParent(null, null);
			OnListChanged(ListChangedType.ItemDeleted, index);
			owner.Record(() => Insert(index, item), () => RemoveAt(index));
			ObjectStoreComponent store = owner.Store;
			if (composition && store != null) store.OnRemoved((DomainObject)(object)item);
		}

		public bool Remove(T item)
		{
			int index = items.IndexOf(item);
			if (index >= 0) RemoveAt(index);
			return index >= 0;
		}

		void IList.Remove(object value) { Remove(value as T); }

		public void Clear()
		{
			while (items.Count > 0) RemoveAt(items.Count - 1);
		}

		public int IndexOf(T item) { return items.IndexOf(item); }
		int IList.IndexOf(object value) { return items.IndexOf(value as T); }
		public bool Contains(T item) { return items.Contains(item); }
		bool IList.Contains(object value) { return items.Contains(value as T); }
		public void CopyTo(T[] array, int index) { items.CopyTo(array, index); }
		void ICollection.CopyTo(Array array, int index) { ((ICollection)items).CopyTo(array, index); }
		public IEnumerator<T> GetEnumerator() { return items.GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }

		public bool CanAdd(Type interfaceType, int index)
		{
			return interfaceType != null && typeof(T).IsAssignableFrom(interfaceType) && items.Count < UpperMultiplicity;
		}

		public bool CanAdd(IDomainObject obj, int index)
		{
			return obj != null && !items.Contains(obj as T) && CanAdd(obj.InterfaceType, index);
		}

		public bool CanMove(IDomainObject obj, IList destination, int index)
		{
			var list = (IDomainObjectList)destination;
			if (!Contains(obj as T)) return false;
			if (list == this) return true;
			for (IDomainObject o = list.Context; o != null; o = o.Parent)
				if (composition && o == obj) return false;
			return list.CanAdd(obj.InterfaceType, index);
		}

		public bool CanMove(IDomainObject obj, IDomainObject destination, PropertyInfo property)
		{
			return Contains(obj as T) && property.PropertyType.IsAssignableFrom(obj.InterfaceType) && property.GetValue(destination, null) == null;
		}

		/// <summary>Moves the object to the index of the destination; the index counts the object where it still is.</summary>
		public void Move(IDomainObject obj, IList destination, int index)
		{
			int old = items.IndexOf((T)obj);
			RemoveAt(old);
			if (destination == this && index > old) index--;
			if (index < 0 || index > destination.Count) destination.Add(obj);
			else destination.Insert(index, obj);
		}

		public void Move(IDomainObject obj, IDomainObject destination, PropertyInfo property)
		{
			Remove((T)obj);
			property.SetValue(destination, obj, null);
		}

		private void OnListChanged(ListChangedType type, int index)
		{
			if (ListChanged != null) ListChanged(this, new ListChangedEventArgs(type, index));
		}
	}

	/// <summary>A project: the root of a project solution's objects.</summary>
	public class Project : DomainObject, IDomainProject, IProject, IFolder
	{
		private string displayName = "Project";
		private readonly DomainObjectList<IDomainObject> contents;

		public Project()
		{
			contents = new DomainObjectList<IDomainObject>(this, "Contents", true);
		}

		public override Type InterfaceType { get { return typeof(IDomainProject); } }

		public string DisplayName
		{
			get { return displayName; }
			set { SetField("DisplayName", ref displayName, value); }
		}

		public IDomainObjectList<IDomainObject> Contents { get { return contents; } }
		public bool ReadOnly { get; internal set; }
		bool IRoot.IsReadOnly { get { return ReadOnly; } }

		public IFolder AddFolder()
		{
			var folder = new CatalogFolder();
			contents.Add(folder);
			return folder;
		}
	}

	/// <summary>A folder of a catalog: sub-folders, contents, and assigned contents (references to objects held elsewhere).</summary>
	public class CatalogFolder : DomainObject, IDomainCatalogFolder, ICatalogFolder
	{
		private string displayName = "New Folder";
		private readonly DomainObjectList<IDomainCatalogFolder> subFolders;
		private readonly DomainObjectList<IDomainObject> contents;
		private readonly DomainObjectList<IDomainObject> assignedContents;

		public CatalogFolder()
		{
			subFolders = new DomainObjectList<IDomainCatalogFolder>(this, "SubFolders", true);
			contents = new DomainObjectList<IDomainObject>(this, "Contents", true);
			assignedContents = new DomainObjectList<IDomainObject>(this, "AssignedContents", false);
		}

		public override Type InterfaceType { get { return typeof(IDomainCatalogFolder); } }

		public string DisplayName
		{
			get { return displayName; }
			set { SetField("DisplayName", ref displayName, value); }
		}

		public IDomainObjectList<IDomainCatalogFolder> SubFolders { get { return subFolders; } }
		public IDomainObjectList<IDomainObject> Contents { get { return contents; } }
		public IDomainObjectList<IDomainObject> AssignedContents { get { return assignedContents; } }

		public IFolder AddFolder()
		{
			var folder = new CatalogFolder();
			subFolders.Add(folder);
			return folder;
		}
	}

	/// <summary>A catalog: a named root with folders, kept in the solution file or in a catalog file of its own.</summary>
	public class Catalog : CatalogFolder, IDomainCatalog, ICatalog
	{
		private string name;

		internal Catalog() : this("Catalog") { }

		internal Catalog(string name)
		{
			this.name = name;
			DisplayName = name;
		}

		public override Type InterfaceType { get { return typeof(IDomainCatalog); } }
		public override string Name { get { return name; } }
		internal void SetName(string value) { name = value; }
		public bool ReadOnly { get; internal set; }
		bool IRoot.IsReadOnly { get { return ReadOnly; } }
	}
}
