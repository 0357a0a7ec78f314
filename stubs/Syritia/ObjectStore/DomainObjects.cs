// Stand-in for the host framework "Syritia" (not in the repo): the domain-object view of the objects in a solution,
// their lists, relation attributes (composition, association, persistent) and the reflection helpers over them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using Syritia.Components;

namespace Syritia.ObjectStore.DomainObjects
{
	public interface IDomainObject
	{
		/// <summary>The interface that describes the object's members and relations.</summary>
		Type InterfaceType { get; }
		IDomainObject Parent { get; }
		/// <summary>The system name: the holding composition's name, '#', and the object's id.</summary>
		string Name { get; }
		void Remove();
		string ToString(bool full);
	}

	public interface IDomainRoot : IDomainObject
	{
		bool ReadOnly { get; }
	}

	public interface IDomainProject : IDomainRoot
	{
		[Persistent, DefaultName] string DisplayName { get; set; }
		[Composition] IDomainObjectList<IDomainObject> Contents { get; }
	}

	public interface IDomainCatalogFolder : IDomainObject
	{
		[Persistent, DefaultName] string DisplayName { get; set; }
		[Composition] IDomainObjectList<IDomainCatalogFolder> SubFolders { get; }
		[Composition] IDomainObjectList<IDomainObject> Contents { get; }
		[Association] IDomainObjectList<IDomainObject> AssignedContents { get; }
	}

	public interface IDomainCatalog : IDomainRoot
	{
		[Persistent, DefaultName] string DisplayName { get; set; }
		[Composition] IDomainObjectList<IDomainCatalogFolder> SubFolders { get; }
		[Composition] IDomainObjectList<IDomainObject> Contents { get; }
		[Association] IDomainObjectList<IDomainObject> AssignedContents { get; }
	}

	/// <summary>The list behind a multiple composition or association of a domain object.</summary>
	public interface IDomainObjectList : IList
	{
		IDomainObject Context { get; }
		string Name { get; }
		Type InterfaceType { get; }
		int UpperMultiplicity { get; }
		bool CanAdd(Type interfaceType, int index);
		bool CanAdd(IDomainObject obj, int index);
		/// <summary>Whether the object can move into the destination list (any domain object list) at the index.</summary>
		bool CanMove(IDomainObject obj, IList destination, int index);
		bool CanMove(IDomainObject obj, IDomainObject destination, PropertyInfo property);
		void Move(IDomainObject obj, IList destination, int index);
		void Move(IDomainObject obj, IDomainObject destination, PropertyInfo property);
		event ListChangedEventHandler ListChanged;
	}

	/// <summary>The typed view of a domain object list (deliberately not derived from IDomainObjectList).</summary>
	public interface IDomainObjectList<T> : IList<T>, IList
	{
		new int Count { get; }
		Type InterfaceType { get; }
		bool CanAdd(Type interfaceType, int index);
		bool CanAdd(IDomainObject obj, int index);
		event ListChangedEventHandler ListChanged;
	}

	/// <summary>An association seen from its consumer: the supplier it points to through one property.</summary>
	public interface IAssociationRoleObject : INotifyPropertyChanged
	{
		IDomainObject Supplier { get; }
		IDomainObject Consumer { get; }
		PropertyInfo AssociationInfo { get; }
		string DisplayName { get; }
		object Image { get; }
		void Remove();
	}

	public interface IUpgrader
	{
		void Upgrade(IObjectStore objectStore, Version solutionVersion, string file, string server);
	}

	public enum PropertyCharacter { SingleComposition, MultipleComposition, SingleAssociation, MultipleAssociation }

	public enum CompositionRole { Container, Part }

	public enum AssociationRole { Consumer, Supplier }

	/// <summary>Marks a member whose value is kept in the solution file.</summary>
	[AttributeUsage(AttributeTargets.Property)]
	public class PersistentAttribute : Attribute { }

	/// <summary>Marks a member that holds (owns) other domain objects.</summary>
	[AttributeUsage(AttributeTargets.Property)]
	public class CompositionAttribute : Attribute
	{
		public CompositionAttribute() : this(0, int.MaxValue) { }
		public CompositionAttribute(int lower, int upper) { Lower = lower; Upper = upper; Role = CompositionRole.Container; }
		public int Lower { get; private set; }
		public int Upper { get; private set; }
		public CompositionRole Role { get; set; }
	}

	/// <summary>Marks a member that refers to domain objects held elsewhere.</summary>
	[AttributeUsage(AttributeTargets.Property)]
	public class AssociationAttribute : Attribute
	{
		public AssociationAttribute() { Upper = int.MaxValue; Role = AssociationRole.Consumer; }
		public int Upper { get; set; }
		public AssociationRole Role { get; set; }
	}

	/// <summary>An object of a domain object together with one of its relation properties.</summary>
	public class PropertyObject
	{
		public PropertyObject(IDomainObject obj, PropertyInfo info)
		{
			Object = obj;
			Info = info;
		}

		public IDomainObject Object { get; private set; }
		public PropertyInfo Info { get; private set; }

		public PropertyCharacter Character
		{
			get
			{
				bool multiple = typeof(IList).IsAssignableFrom(Info.PropertyType) || typeof(IEnumerable<IDomainObject>).IsAssignableFrom(Info.PropertyType);
				if (DomainObjectsHelper.IsComposition(Info))
					return multiple ? PropertyCharacter.MultipleComposition : PropertyCharacter.SingleComposition;
				return multiple ? PropertyCharacter.MultipleAssociation : PropertyCharacter.SingleAssociation;
			}
		}

		public override bool Equals(object other)
		{
			var o = other as PropertyObject;
			return o != null && o.Object == Object && o.Info == Info;
		}

		public override int GetHashCode()
		{
			return Object.GetHashCode() ^ Info.GetHashCode();
		}
	}

	public class AssociationRoleObject : IAssociationRoleObject
	{
		/// <summary>The supplier's changes (a renamed supplier renames the role).</summary>
		public event PropertyChangedEventHandler PropertyChanged
		{
			add { var n = Supplier as INotifyPropertyChanged; if (n != null) n.PropertyChanged += value; }
			remove { var n = Supplier as INotifyPropertyChanged; if (n != null) n.PropertyChanged -= value; }
		}

		public AssociationRoleObject(IDomainObject supplier, IDomainObject consumer, string role)
			: this(supplier, consumer, DomainObjectsHelper.GetProperty(consumer.InterfaceType, role), null) { }

		public AssociationRoleObject(IDomainObject supplier, IDomainObject consumer, PropertyInfo info, AssociationAttribute association)
		{
			Supplier = supplier;
			Consumer = consumer;
			AssociationInfo = info;
		}

		public IDomainObject Supplier { get; private set; }
		public IDomainObject Consumer { get; private set; }
		public PropertyInfo AssociationInfo { get; private set; }
		public string DisplayName { get { return Supplier.ToString(); } }
		public object Image { get { return DefaultImageAttribute.GetValue(Supplier); } }

		/// <summary>Takes the supplier out of the consumer's association; the supplier itself stays.</summary>
		public void Remove()
		{
			var list = AssociationInfo.GetValue(Consumer, null) as IList;
			if (list != null) list.Remove(Supplier);
			else AssociationInfo.SetValue(Consumer, null, null);
		}

		public override bool Equals(object other)
		{
			var o = other as AssociationRoleObject;
			return o != null && o.Supplier == Supplier && o.Consumer == Consumer && o.AssociationInfo == AssociationInfo;
		}

		public override int GetHashCode()
		{
			return Supplier.GetHashCode() ^ Consumer.GetHashCode();
		}

		public override string ToString()
		{
			return DisplayName;
		}
	}

	/// <summary>Reflection over the relation members of domain object interfaces.</summary>
	public static class DomainObjectsHelper
	{
		public static T GetAttribute<T>(PropertyInfo info) where T : Attribute
		{
			return info == null ? null : (T)Attribute.GetCustomAttribute(info, typeof(T), true);
		}

		/// <summary>The interface (or class) a domain object interface directly extends; null above IDomainObject.</summary>
		public static Type GetBaseType(Type type)
		{
			if (!type.IsInterface) return type.BaseType;
			foreach (Type candidate in type.GetInterfaces())
				if (typeof(IDomainObject).IsAssignableFrom(candidate)
					&& !Array.Exists(type.GetInterfaces(), other => other != candidate && candidate.IsAssignableFrom(other)))
					return candidate;
			return null;
		}

		/// <summary>The property of that name on the type or the interfaces it extends.</summary>
		public static PropertyInfo GetProperty(Type type, string name)
		{
			for (; type != null; type = GetBaseType(type))
			{
				PropertyInfo info = type.GetProperty(name);
				if (info != null) return info;
			}
			return null;
		}

		/// <summary>The property of the object's parent that holds the object.</summary>
		public static PropertyInfo GetParentProperty(IDomainObject obj)
		{
			if (obj.Parent == null) return null;
			foreach (PropertyInfo info in GetProperties(obj.Parent.InterfaceType))
			{
				if (!IsComposition(info)) continue;
				object value = info.GetValue(obj.Parent, null);
				if (value == obj || (value is IList && ((IList)value).Contains(obj))) return info;
			}
			return null;
		}

		/// <summary>The properties of a domain object interface and of the interfaces it extends, most derived first.</summary>
		public static IEnumerable<PropertyInfo> GetProperties(Type type)
		{
			for (; type != null; type = GetBaseType(type))
				foreach (PropertyInfo info in type.GetProperties())
					yield return info;
		}

		/// <summary>A text named "name@Resource.Base.Name", else null.</summary>
		public static string GetResourceString(string id)
		{
			return CommonResourceService.Find(id) as string;
		}

		public static IDomainRoot GetRoot(IDomainObject obj)
		{
			while (obj != null && !(obj is IDomainRoot)) obj = obj.Parent;
			return (IDomainRoot)obj;
		}

		public static bool IsAssociation(PropertyInfo info)
		{
			return GetAttribute<AssociationAttribute>(info) != null;
		}

		public static bool IsAssociation(PropertyInfo info, AssociationRole role)
		{
			AssociationAttribute attribute = GetAttribute<AssociationAttribute>(info);
			return attribute != null && attribute.Role == role;
		}

		public static bool IsComposition(PropertyInfo info)
		{
			return GetAttribute<CompositionAttribute>(info) != null;
		}

		public static bool IsComposition(PropertyInfo info, CompositionRole role)
		{
			CompositionAttribute attribute = GetAttribute<CompositionAttribute>(info);
			return attribute != null && attribute.Role == role;
		}

		public static bool IsSubinterfaceOf(Type type, Type baseType)
		{
			return type != baseType && baseType.IsAssignableFrom(type);
		}
	}
}
