// Stand-in for the host framework "Syritia" (not in the repo): the automation layer under the domain objects (their
// names, system path, mementos and factories), the field reader and writer that domain objects read and write their
// own fields with, and the composition lists that a domain object keeps by name.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Runtime.Serialization;
using System.Xml.Linq;
using Syritia.Internal.ObjectStore.DomainObjects;
using Syritia.ObjectStore.DomainObjects;

namespace Syritia.Internal.ObjectStore.Model
{
	public abstract class AutomationObject
	{
		public virtual string Name { get; set; }

		/// <summary>The names from the root down to the object.</summary>
		public virtual string[] SystemPath { get { return new[] { Name }; } }

		/// <summary>A memento of the object's own state.</summary>
		public virtual AutomationObject Clone() { return (AutomationObject)MemberwiseClone(); }

		/// <summary>Takes the state of a memento made by Clone.</summary>
		protected virtual void SetState(AutomationObject memento) { }

		public virtual AutomationObject Create(AutomationRoot root, AutomationComposite container, int instanceID, string name, int index, short switches, AutomationComposite parent)
		{
			return (AutomationObject)Activator.CreateInstance(GetType(), true);
		}

		public virtual AutomationObject Create(AutomationObject original, AutomationComposite parent, CopyArguments args)
		{
			return original.Clone();
		}

		public virtual AutomationObject Create(AutomationRoot root, string name, InitializeArgs args)
		{
			return (AutomationObject)Activator.CreateInstance(GetType(), true);
		}

		public virtual void GetObjectData(SerializationInfo info, StreamingContext context) { }
	}

	/// <summary>An automation object that holds others in named compositions.</summary>
	public abstract class AutomationComposite : AutomationObject { }

	/// <summary>The root of a tree of automation objects.</summary>
	public abstract class AutomationRoot : AutomationComposite { }

	public class InitializeArgs { }

	public class CopyArguments { }
}

namespace Syritia.Internal.ObjectStore.Model.Design
{
	/// <summary>Shows a system path as its names joined by '/'.</summary>
	public class SystemPathConverter : TypeConverter
	{
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			var path = value as string[];
			if (destinationType == typeof(string) && path != null) return string.Join("/", path);
			return base.ConvertTo(context, culture, value, destinationType);
		}
	}
}

namespace Syritia.Internal.ObjectStore.Data
{
	public interface IFieldReader
	{
		/// <summary>The stored value of the field, default(T) when the field was not written.</summary>
		T ReadValue<T>(string name);
	}

	public interface IFieldWriter
	{
		/// <summary>Writes the field; a null value writes nothing.</summary>
		void Write<T>(string name, T value);
	}

	/// <summary>Fields as Field elements of an object's element, in invariant text (byte arrays as Base64).</summary>
	internal class XmlFieldAccess : IFieldReader, IFieldWriter
	{
		private readonly XElement element;

		public XmlFieldAccess(XElement element)
		{
			this.element = element;
		}

		public void Write<T>(string name, T value)
		{
			if (value == null) return;
			object v = value;
			string text = v is byte[] ? Convert.ToBase64String((byte[])v) : TypeDescriptor.GetConverter(v.GetType()).ConvertToInvariantString(v);
			element.Add(new XElement("Field", new XAttribute("Name", name), text));
		}

		public T ReadValue<T>(string name)
		{
			object value = ReadValue(name, typeof(T));
			return value == null ? default(T) : (T)value;
		}

		public bool Contains(string name)
		{
			return Field(name) != null;
		}

		public object ReadValue(string name, Type type)
		{
			XElement field = Field(name);
			if (field == null) return null;
			if (type == typeof(byte[])) return Convert.FromBase64String(field.Value);
			if (type == typeof(object)) return field.Value;
			return TypeDescriptor.GetConverter(type).ConvertFromInvariantString(field.Value);
		}

		private XElement Field(string name)
		{
			return element.Elements("Field").FirstOrDefault(f => (string)f.Attribute("Name") == name);
		}
	}
}

namespace Syritia.Internal.ObjectStore.Data.Xml { internal class NamespaceDoc { } }
namespace Syritia.Internal.ObjectStore.Media { internal class NamespaceDoc { } }
namespace Syritia.Internal.ObjectStore.QueryObjects { internal class NamespaceDoc { } }
namespace Syritia.ObjectStore.QueryObjects { internal class NamespaceDoc { } }

namespace Syritia.Internal.ObjectStore.DomainObjects
{
	internal interface ICompositionList
	{
		IDomainObjectList List { get; }
	}

	/// <summary>
	/// A typed view of the owner's composition of that name; the objects stay in the owner. Views of the structure
	/// (001's providers) see it as the composition's domain object list.
	/// </summary>
	public class CompositionList<T> : IList<T>, ICompositionList, IDomainObjectList where T : class
	{
		private readonly DomainObjectList<IDomainObject> list;

		public CompositionList(Model.AutomationComposite owner, string compositionName)
		{
			list = ((DomainObject)owner).GetComposition(compositionName);
		}

		IDomainObjectList ICompositionList.List { get { return list; } }

		public T this[int index]
		{
			get { return (T)(object)list[index]; }
			set { list[index] = (IDomainObject)value; }
		}

		public int Count { get { return list.Count; } }
		public bool IsReadOnly { get { return false; } }
		public void Add(T item) { list.Add((IDomainObject)item); }
		public void Insert(int index, T item) { list.Insert(index, (IDomainObject)item); }
		public bool Remove(T item) { return list.Remove(item as IDomainObject); }
		public void RemoveAt(int index) { list.RemoveAt(index); }
		public void Clear() { list.Clear(); }
		public int IndexOf(T item) { return list.IndexOf(item as IDomainObject); }
		public bool Contains(T item) { return list.Contains(item as IDomainObject); }
		public void CopyTo(T[] array, int index) { list.Cast<T>().ToList().CopyTo(array, index); }
		public IEnumerator<T> GetEnumerator() { return list.Cast<T>().GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }

		/// <summary>Moves the item into the target at the index, the index counting the item where it still is.</summary>
		public void Move(T item, CompositionList<T> target, int insertIndex)
		{
			list.Move((IDomainObject)item, target.list, insertIndex);
		}

		private IDomainObjectList Inner { get { return list; } }
		IDomainObject IDomainObjectList.Context { get { return Inner.Context; } }
		string IDomainObjectList.Name { get { return Inner.Name; } }
		Type IDomainObjectList.InterfaceType { get { return typeof(T); } }
		int IDomainObjectList.UpperMultiplicity { get { return Inner.UpperMultiplicity; } }
		bool IDomainObjectList.CanAdd(Type interfaceType, int index) { return typeof(T).IsAssignableFrom(interfaceType) && Inner.CanAdd(interfaceType, index); }
		bool IDomainObjectList.CanAdd(IDomainObject obj, int index) { return obj is T && Inner.CanAdd(obj, index); }
		bool IDomainObjectList.CanMove(IDomainObject obj, IList destination, int index) { return Inner.CanMove(obj, Unwrap(destination), index); }
		bool IDomainObjectList.CanMove(IDomainObject obj, IDomainObject destination, System.Reflection.PropertyInfo property) { return Inner.CanMove(obj, destination, property); }
		void IDomainObjectList.Move(IDomainObject obj, IList destination, int index) { Inner.Move(obj, Unwrap(destination), index); }
		void IDomainObjectList.Move(IDomainObject obj, IDomainObject destination, System.Reflection.PropertyInfo property) { Inner.Move(obj, destination, property); }
		event ListChangedEventHandler IDomainObjectList.ListChanged { add { Inner.ListChanged += value; } remove { Inner.ListChanged -= value; } }
		private static IList Unwrap(IList destination) { ICompositionList view = destination as ICompositionList; return view == null ? destination : view.List; }
		object IList.this[int index] { get { return list[index]; } set { list[index] = (IDomainObject)value; } }
		bool IList.IsFixedSize { get { return false; } }
		int IList.Add(object value) { Add((T)value); return Count - 1; }
		bool IList.Contains(object value) { return Contains(value as T); }
		int IList.IndexOf(object value) { return IndexOf(value as T); }
		void IList.Insert(int index, object value) { Insert(index, (T)value); }
		void IList.Remove(object value) { Remove(value as T); }
		void ICollection.CopyTo(Array array, int index) { ((ICollection)list).CopyTo(array, index); }
		bool ICollection.IsSynchronized { get { return false; } }
		object ICollection.SyncRoot { get { return Inner.SyncRoot; } }
	}
}
