/*
 * Supplies the tree structure for domain objects. A domain object or association role node lists
 * its container-composition and consumer-association properties. Each relation node lists the
 * objects held by that property. CreateNodeObject turns a raw object into the matching node kind.
 * Nodes subscribe to PropertyChanged or ListChanged only between OnAssignedToTag and
 * OnUnassignedFromTag, and they re-raise those events as list changes of the node. Drop checks
 * refuse anything whose root is read-only, then test multiplicity and interface type, and the
 * matching actions run object store commands instead of editing lists directly.
 */
#region Using directives

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

using Syritia.Aop;
using Syritia.Transactions;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;

#endregion

namespace Syritia.ObjectStoreUI.StructureProvider
{
	public class DomainObjectsProvider : NodeObjectStructureProvider
	{
		/// <summary>
		/// Registers the four relation overlay images under names that match the relation node
		/// kinds. The order of the Add calls sets their positions in the list.
		/// </summary>
		public DomainObjectsProvider()
		{
			OverlayImageList.Images.Add("SingleComposition", Properties.Resources.SingleComposition);
			OverlayImageList.Images.Add("MultipleComposition", Properties.Resources.MultipleComposition);
			OverlayImageList.Images.Add("SingleAssociation", Properties.Resources.SingleAssociation);
			OverlayImageList.Images.Add("MultipleAssociation", Properties.Resources.MultipleAssociation);
		}

		#region NodeObjectStructureProvider Members

		public override string GetDisplayName(NodeObject nodeObj)
		{
			return nodeObj.DisplayName;
		}

		public override bool IsLeaf(NodeObject nodeObj)
		{
			return !(nodeObj is RelationNode);
		}

		/// <summary>
		/// The role check comes first, so a DomainObjectNode wrapping a role object gets 0. Each
		/// relation node kind gets its own index from 1 to 4. Plain domain object nodes and any
		/// other node get -1, meaning no overlay.
		/// </summary>
		public override int GetOverlayImageIndex(NodeObject nodeObj)
		{
			DomainObjectNode domainObjectNode = nodeObj as DomainObjectNode;
			if (domainObjectNode != null && domainObjectNode.Object is IAssociationRoleObject)
				return 0;
			if (nodeObj is SingleComposition)
				return 1;
			if (nodeObj is MultipleComposition)
				return 2;
			if (nodeObj is SingleAssociation)
				return 3;
			if (nodeObj is MultipleAssociation)
				return 4;
			return -1;
		}

		/// <summary>
		/// IDomainObject is tested before IAssociationRoleObject, so an object implementing both
		/// becomes a plain domain node. A PropertyObject becomes the relation node that matches its
		/// Character. A PropertyObject with any other character, or any unrelated object, yields
		/// null.
		/// </summary>
		protected override NodeObject CreateNodeObject(object obj)
		{
			IDomainObject domainObj = obj as IDomainObject;
			if (domainObj != null)
				return new DomainObjectNode(this, domainObj);

			IAssociationRoleObject roleObject = obj as IAssociationRoleObject;
			if (roleObject != null)
				return new DomainObjectNode(this, roleObject);

			PropertyObject propertyObjectObj = obj as PropertyObject;
			if (propertyObjectObj != null)
			{
				if (propertyObjectObj.Character == PropertyCharacter.SingleComposition)
					return new SingleComposition(this, propertyObjectObj.Object, propertyObjectObj.Info);
				if (propertyObjectObj.Character == PropertyCharacter.MultipleComposition)
					return new MultipleComposition(this, propertyObjectObj.Object, propertyObjectObj.Info);
				if (propertyObjectObj.Character == PropertyCharacter.SingleAssociation)
					return new SingleAssociation(this, propertyObjectObj.Object, propertyObjectObj.Info);
				if (propertyObjectObj.Character == PropertyCharacter.MultipleAssociation)
					return new MultipleAssociation(this, propertyObjectObj.Object, propertyObjectObj.Info);
			}

			return null;
		}

		/// <summary>
		/// Wraps either a domain object or an association role object in one field typed
		/// INotifyPropertyChanged. Most members branch on which of the two it actually holds.
		/// </summary>
		private class DomainObjectNode : NodeObject
		{
			/// <summary>
			/// Property objects for this domain object's relation properties, rebuilt by
			/// UpdateInnerList. The list stays empty when the node wraps a role object.
			/// </summary>
			private readonly List<PropertyObject> innerList = new List<PropertyObject>();
			private readonly INotifyPropertyChanged obj;

			/// <summary>
			/// The domain object is stored through an as-cast to INotifyPropertyChanged, so the
			/// field is null if the object does not implement that interface.
			/// </summary>
			public DomainObjectNode(IStructureProvider provider, IDomainObject obj)
				: base(provider)
			{
				this.obj = obj as INotifyPropertyChanged;

				UpdateInnerList();
			}

			/// <summary>
			/// A role object is assigned directly. Its inner list stays empty because
			/// UpdateInnerList only fills entries for domain objects.
			/// </summary>
			public DomainObjectNode(IStructureProvider provider, IAssociationRoleObject obj)
				: base(provider)
			{
				this.obj = obj;

				UpdateInnerList();
			}

			#region NodeObject Members

			protected override IList InnerList
			{
				get { return innerList; }
			}

			public override int Capacity
			{
				get { return innerList.Count; }
			}

			public override object Object
			{
				get { return obj; }
			}

			/// <summary>
			/// Returns a PropertyObject naming the slot that holds this object. For a role, that is
			/// the consumer and its association property. For a domain object under a root or
			/// catalog folder, it is the parent's SubFolders property (for folders) or its Contents
			/// property. Otherwise it is the parent property named by the part of Name before the
			/// first '#'. A domain object without a parent falls to the else branch and returns
			/// null.
			/// </summary>
			public override object Parent
			{
				get
				{
					PropertyInfo info;
					IAssociationRoleObject roleObject = obj as IAssociationRoleObject;
					if (roleObject != null)
					{
						return new PropertyObject(roleObject.Consumer, roleObject.AssociationInfo);
					}
					else
					{
						IDomainObject domObj = (IDomainObject)obj;
						if (domObj.Parent is IDomainRoot || domObj.Parent is IDomainCatalogFolder)
						{
							if (domObj is IDomainCatalogFolder)
							{
								info = DomainObjectsHelper.GetProperty(domObj.Parent.InterfaceType, "SubFolders");
							}
							else
							{
								info = DomainObjectsHelper.GetProperty(domObj.Parent.InterfaceType, "Contents");
							}
						}
						else
						{
							if (domObj.Parent == null)
								return null;

							// With Name "Items#3", element 0 is "Items", which is looked up on the
							// parent's interface type. A name without '#' is used whole.
							string[] splitName = domObj.Name.Split(new char[] { '#' });

							info = DomainObjectsHelper.GetProperty(domObj.Parent.InterfaceType, splitName[0]);
						}

						return new PropertyObject(domObj.Parent, info);
					}
				}
			}

			public override object Image
			{
				get
				{
					IAssociationRoleObject roleObject = obj as IAssociationRoleObject;
					if (roleObject != null)
						return roleObject.Image;
					return base.Image;
				}
			}

			/// <summary>
			/// For a role, the display text is the supplier's ToString(true). For a domain object,
			/// it is ToString plus " : " plus the runtime type name. The setter writes through
			/// DefaultNameAttribute and ignores role objects.
			/// </summary>
			public override string DisplayName
			{
				get
				{
					IAssociationRoleObject roleObject = obj as IAssociationRoleObject;
					if (roleObject != null)
					{
						return roleObject.Supplier.ToString(true);
					}
					else
					{
						IDomainObject domObj = obj as IDomainObject;
						if (domObj != null)
							return domObj.ToString() + " : " + domObj.GetType().Name;
						return null;
					}
				}
				set
				{
					IDomainObject domObj = obj as IDomainObject;
					if (domObj != null)
					{
						DefaultNameAttribute.SetValue(domObj, value);
					}
				}
			}

			/// <summary>
			/// Leaves out the type suffix, so rename editing starts from the bare name. Roles use
			/// their own DisplayName.
			/// </summary>
			public override string EditableDisplayName
			{
				get
				{
					IAssociationRoleObject roleObject = obj as IAssociationRoleObject;
					if (roleObject != null)
					{
						return roleObject.DisplayName;
					}
					else
					{
						IDomainObject domObj = obj as IDomainObject;
						if (domObj != null)
							return domObj.ToString();
						return null;
					}
				}
			}

			/// <summary>
			/// Rename and delete both depend on IsReadOnly, so they are allowed or refused
			/// together.
			/// </summary>
			public override bool AllowRename
			{
				get { return !IsReadOnly(); }
			}

			public override bool CanDelete()
			{
				return !IsReadOnly();
			}

			/// <summary>
			/// Deletion runs a store command. A role removes its association link, and a domain
			/// object removes itself. The two checks are independent, so an object implementing
			/// both interfaces would run both commands.
			/// </summary>
			public override void Delete()
			{
				IAssociationRoleObject roleObject = obj as IAssociationRoleObject;
				if (roleObject != null)
				{
					RemoveAssociationCommand command = new RemoveAssociationCommand(Provider.ObjectStore);
					command.Association = roleObject;
					command.Execute();
				}

				IDomainObject domObj = obj as IDomainObject;
				if (domObj != null)
				{
					RemoveDomainObjectCommand command = new RemoveDomainObjectCommand(Provider.ObjectStore);
					command.Object = domObj;
					command.Execute();
				}
			}

			/// <summary>
			/// The subscription lives only while the node is assigned to a tag. OnUnassignedFromTag
			/// removes the same handler, since delegates compare by target and method.
			/// </summary>
			protected override void OnAssignedToTag()
			{
				obj.PropertyChanged += new PropertyChangedEventHandler(obj_PropertyChanged);
			}

			protected override void OnUnassignedFromTag()
			{
				obj.PropertyChanged -= new PropertyChangedEventHandler(obj_PropertyChanged);
			}

			/// <summary>
			/// Walks from the interface type up through GetBaseType, collecting properties that are
			/// compositions in the container role or associations in the consumer role.
			/// addedProperties records names so a property seen again on a base interface is listed
			/// once. Derived types are visited first, so their declaration is the one kept.
			/// </summary>
			protected override void UpdateInnerList()
			{
				IDomainObject domObj = obj as IDomainObject;
				if (domObj != null)
				{
					innerList.Clear();

					Dictionary<string, object> addedProperties = new Dictionary<string, object>();

					for (Type type = domObj.InterfaceType; type != null; type = DomainObjectsHelper.GetBaseType(type))
					{
						foreach (PropertyInfo info in type.GetProperties())
						{
							if (!addedProperties.ContainsKey(info.Name))
							{
								if (DomainObjectsHelper.IsComposition(info, CompositionRole.Container) ||
									DomainObjectsHelper.IsAssociation(info, AssociationRole.Consumer))
								{
									PropertyObject propObject = new PropertyObject(domObj, info);
									innerList.Add(propObject);
									addedProperties.Add(info.Name, null);
								}
							}
						}
					}
				}
			}

			/// <summary>
			/// The node counts as read-only when there is no domain object (for a role, no
			/// supplier), or when that object's root is read-only.
			/// </summary>
			private bool IsReadOnly()
			{
				IDomainObject domain = obj as IDomainObject;
				if (domain == null)
				{
					IAssociationRoleObject roleObject = obj as IAssociationRoleObject;
					if (roleObject != null)
						domain = roleObject.Supplier;
				}
				return domain == null || DomainObjectsHelper.GetRoot(domain).ReadOnly;
			}

			/// <summary>
			/// Re-raises the wrapped object's property changes with this node as the sender.
			/// </summary>
			private void obj_PropertyChanged(object sender, PropertyChangedEventArgs e)
			{
				OnPropertyChanged(this, e);
			}

			#endregion
		}

		/// <summary>
		/// Base for nodes representing one relation property of a domain object. Equality and hash
		/// use only the owner object and the PropertyInfo, so two nodes for the same property on
		/// the same object compare equal.
		/// </summary>
		private abstract class RelationNode : NodeObject
		{
			private readonly string displayName;
			private readonly PropertyInfo info;
			private readonly IDomainObject obj;

			/// <summary>
			/// A DisplayNameAttribute value is first tried as a resource key. If that lookup
			/// returns null or throws, the attribute text is used as it is. Without the attribute,
			/// or with a null DisplayName, the property name is used.
			/// </summary>
			protected RelationNode(IStructureProvider provider, IDomainObject obj, PropertyInfo info)
				: base(provider)
			{
				this.obj = obj;
				this.info = info;

				DisplayNameAttribute displayNameAttr = DomainObjectsHelper.GetAttribute<DisplayNameAttribute>(info);
				if (displayNameAttr != null && displayNameAttr.DisplayName != null)
				{
					try
					{
						displayName = DomainObjectsHelper.GetResourceString(displayNameAttr.DisplayName) ?? displayNameAttr.DisplayName;
					}
					catch
					{
						displayName = displayNameAttr.DisplayName;
					}
				}
				if (displayName == null)
					displayName = info.Name;
			}

			/// <summary>
			/// Reads the property through reflection on every access, so it always gives the
			/// current value rather than a cached one.
			/// </summary>
			protected object Value
			{
				get { return info.GetValue(obj, null); }
			}

			public PropertyInfo Info
			{
				get { return info; }
			}

			/// <summary>
			/// A new RelationObject is created on each call, so callers comparing results rely on
			/// RelationObject equality rather than reference identity.
			/// </summary>
			public override object Object
			{
				get { return new RelationObject(obj, info); }
			}

			public IDomainObject DomainObject
			{
				get { return obj; }
			}

			public override object Parent
			{
				get { return obj; }
			}

			/// <summary>
			/// The setter discards the value, in line with AllowRename returning false.
			/// </summary>
			public override string DisplayName
			{
				get { return displayName; }
				set { }
			}

			public override bool AllowRename
			{
				get { return false; }
			}

			/// <summary>
			/// Every relation node shares the default image and image key of the IProperty type.
			/// </summary>
			public override object Image
			{
				get { return DefaultImageAttribute.GetValue(typeof(IProperty)); }
			}

			public override string ImageName
			{
				get { return typeof(IProperty).FullName; }
			}

			public override int GetHashCode()
			{
				return obj.GetHashCode() ^ info.GetHashCode();
			}

			public override bool Equals(object other)
			{
				if (object.ReferenceEquals(this, other))
					return true;
				RelationNode otherNode = other as RelationNode;
				if (otherNode == null)
					return false;
				return obj == otherNode.obj && info == otherNode.info;
			}

			public override string ToString()
			{
				return String.Format("{0}, Property = {1}", obj, info);
			}
		}

		/// <summary>
		/// Caches the property's AssociationAttribute at construction. It is null when the property
		/// has no such attribute.
		/// </summary>
		private abstract class AssociationNode : RelationNode
		{
			private readonly AssociationAttribute association;

			protected AssociationNode(IStructureProvider provider, IDomainObject obj, PropertyInfo info)
				: base(provider, obj, info)
			{
				association = DomainObjectsHelper.GetAttribute<AssociationAttribute>(info);
			}

			public AssociationAttribute Association
			{
				get { return association; }
			}
		}

		/// <summary>
		/// Its children are role wrappers, one per supplier in the association list. innerList
		/// mirrors domList index for index, and domList_ListChanged keeps the two in step.
		/// </summary>
		private sealed class MultipleAssociation : AssociationNode
		{
			private readonly IDomainObjectList domList;
			private readonly List<IAssociationRoleObject> innerList = new List<IAssociationRoleObject>();

			public MultipleAssociation(IStructureProvider provider, IDomainObject parent, PropertyInfo info)
				: base(provider, parent, info)
			{
				// The list is read only once. If the property was null at that moment, domList
				// stays null, the node has no children and it never subscribes.
				domList = (IDomainObjectList)Info.GetValue(parent, null); // list might not ye exist

				UpdateInnerList();
			}

			#region AssociationNode Members

			protected override IList InnerList
			{
				get { return innerList; }
			}

			/// <summary>
			/// Reports the attribute's upper bound, not the current number of suppliers.
			/// </summary>
			public override int Capacity
			{
				get { return Association.Upper; }
			}

			/// <summary>
			/// Each dropped item is resolved to a supplier: a domain object directly, or a role's
			/// supplier. The first supplier found while the list is below UpperMultiplicity decides
			/// through domList.CanAdd, and later descriptors are not consulted. If no supplier
			/// qualifies, or the list is full or missing, the result is false.
			/// </summary>
			public override bool CanLink(IDataObject dataObject, int index)
			{
				if (dataObject == null || DomainObjectsHelper.GetRoot(DomainObject).ReadOnly)
					return false;

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null)
					return false;

				foreach (ObjectDescriptor descriptor in descriptors)
				{
					object obj = clipboard.GetObject(descriptor);
					IDomainObject supplierObject = obj as IDomainObject;
					if (supplierObject == null)
					{
						IAssociationRoleObject roleObject = obj as IAssociationRoleObject;
						if (roleObject != null)
							supplierObject = roleObject.Supplier;
					}

					if (supplierObject != null && domList != null && domList.Count < domList.UpperMultiplicity)
						return domList.CanAdd(supplierObject, index);
				}

				return false;
			}

			/// <summary>
			/// Passes every drop descriptor to AddSuppliersCommand with the target list and index.
			/// Only a null dataObject is rejected here.
			/// </summary>
			public override void Link(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				AddSuppliersCommand command = new AddSuppliersCommand(Provider.ObjectStore, Provider.ObjectStore.ClipboardManager.GetDropData(dataObject), domList, index);
				command.Execute();
			}

			/// <summary>
			/// Every dropped item must be a role object. If its current association property holds
			/// a list, that list decides whether the supplier may move into this list at index.
			/// Otherwise the supplier's interface type must equal or derive from this list's
			/// interface type. One failing item refuses the whole drop, and an empty descriptor
			/// array passes.
			/// </summary>
			public override bool CanMove(IDataObject dataObject, int index)
			{
				if (dataObject == null || DomainObjectsHelper.GetRoot(DomainObject).ReadOnly)
					return false;

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null)
					return false;

				foreach (ObjectDescriptor descriptor in descriptors)
				{
					IAssociationRoleObject roleObject = clipboard.GetObject(descriptor) as IAssociationRoleObject;
					if (roleObject == null)
						return false;

					object currentTarget = roleObject.AssociationInfo.GetValue(roleObject.Consumer, null);
					IDomainObjectList domList = currentTarget as IDomainObjectList;
					if (domList != null)
					{
						if (!domList.CanMove(roleObject.Supplier, this.domList, index))
							return false;
					}
					else
					{
						Type objType = roleObject.Supplier.InterfaceType;
						Type listType = this.domList.InterfaceType;
						if (objType != listType && !DomainObjectsHelper.IsSubinterfaceOf(objType, listType))
							return false;
					}
				}

				return true;
			}

			public override void Move(IDataObject dataObject, int index)
			{
				MoveSuppliersCommand command = new MoveSuppliersCommand(Provider.ObjectStore, Provider.ObjectStore.ClipboardManager.GetDropData(dataObject), domList, index);
				command.Execute();
			}

			/// <summary>
			/// Looks up the position by supplier in domList, which shares its indices with
			/// innerList.
			/// </summary>
			public override int IndexOf(object obj)
			{
				IAssociationRoleObject roleObject = obj as IAssociationRoleObject;
				return domList.IndexOf(roleObject.Supplier);
			}

			protected override void OnAssignedToTag()
			{
				if (domList != null)
					domList.ListChanged += new ListChangedEventHandler(domList_ListChanged);
			}

			protected override void OnUnassignedFromTag()
			{
				if (domList != null)
					domList.ListChanged -= new ListChangedEventHandler(domList_ListChanged);
			}

			/// <summary>
			/// Rebuilds one role wrapper per supplier, in list order.
			/// </summary>
			protected override void UpdateInnerList()
			{
				innerList.Clear();
				if (domList != null)
					foreach (IDomainObject domObj in domList)
						innerList.Add(new AssociationRoleObject(domObj, DomainObject, Info, Association));
			}

			/// <summary>
			/// Translates list events by index: ItemAdded inserts a wrapper at NewIndex,
			/// ItemDeleted removes at NewIndex, ItemChanged replaces the wrapper there, and
			/// ItemMoved relocates the existing wrapper. Any other type rebuilds everything and
			/// raises Reset. For example, ItemMoved from OldIndex 0 to NewIndex 2 on [A,B,C]
			/// removes A to give [B,C], then inserts at 2 to give [B,C,A]. New items are read from
			/// the sender, which must be the list that raised the event.
			/// </summary>
			private void domList_ListChanged(object sender, ListChangedEventArgs e)
			{
				IList innerObjects = sender as IList;

				if (e.ListChangedType == ListChangedType.ItemAdded)
				{
					IDomainObject obj = innerObjects[e.NewIndex] as IDomainObject;
					innerList.Insert(e.NewIndex, new AssociationRoleObject(obj, DomainObject, Info, Association));
					OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemAdded, e.NewIndex));
				}
				else if (e.ListChangedType == ListChangedType.ItemDeleted)
				{
					innerList.RemoveAt(e.NewIndex);
					OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemDeleted, e.NewIndex));
				}
				else if (e.ListChangedType == ListChangedType.ItemChanged)
				{
					IDomainObject obj = innerObjects[e.NewIndex] as IDomainObject;
					innerList[e.NewIndex] = new AssociationRoleObject(obj, DomainObject, Info, Association);
					OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemChanged, e.NewIndex, e.PropertyDescriptor));
				}
				else if (e.ListChangedType == ListChangedType.ItemMoved)
				{
					IAssociationRoleObject roleObj = innerList[e.OldIndex];
					innerList.RemoveAt(e.OldIndex);
					innerList.Insert(e.NewIndex, roleObj);
					OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemMoved, e.NewIndex, e.OldIndex));
				}
				else
				{
					innerList.Clear();
					foreach (IDomainObject obj in domList)
						innerList.Add(new AssociationRoleObject(obj, DomainObject, Info, Association));
					OnListChanged(this, new ListChangedEventArgs(ListChangedType.Reset, 0));
				}
			}

			#endregion
		}

		/// <summary>
		/// Caches the property's CompositionAttribute at construction.
		/// </summary>
		private abstract class CompositionNode : RelationNode
		{
			private readonly CompositionAttribute composition;

			protected CompositionNode(IStructureProvider provider, IDomainObject obj, PropertyInfo info)
				: base(provider, obj, info)
			{
				composition = DomainObjectsHelper.GetAttribute<CompositionAttribute>(info);
			}

			public CompositionAttribute Composition
			{
				get { return composition; }
			}
		}

		/// <summary>
		/// Uses the domain list itself as its children, so it keeps no mirror list and forwards
		/// ListChanged events unchanged.
		/// </summary>
		private sealed class MultipleComposition : CompositionNode
		{
			private IDomainObjectList innerList;

			public MultipleComposition(IStructureProvider provider, IDomainObject obj, PropertyInfo info)
				: base(provider, obj, info)
			{
				innerList = (IDomainObjectList)info.GetValue(obj, null); // list might not ye exist
			}

			#region CompositionNode Members

			protected override IList InnerList
			{
				get { return innerList; }
			}

			public override int Capacity
			{
				get { return Composition.Upper; }
			}

			/// <summary>
			/// The check uses Count + 1, so with Count 3 and UpperMultiplicity 3 the drop is
			/// refused because 3 &lt; 4. When the list does not exist every descriptor passes, and
			/// an empty descriptor array also returns true.
			/// </summary>
			public override bool CanAdd(IDataObject dataObject, int index)
			{
				if (dataObject == null || DomainObjectsHelper.GetRoot(DomainObject).ReadOnly)
					return false;

				ObjectDescriptor[] descriptors = Provider.ObjectStore.ClipboardManager.GetDropData(dataObject);
				if (descriptors == null)
					return false;

				foreach (ObjectDescriptor descriptor in descriptors)
				{
					// When the list exists, the drop is refused if the list is at its upper
					// multiplicity or the list rejects the type.
					if (innerList != null && (innerList.UpperMultiplicity < innerList.Count + 1 || !innerList.CanAdd(descriptor.InterfaceType, index)))
						return false;
				}

				return true;
			}

			/// <summary>
			/// Passes every drop descriptor to AddChildrenCommand with the list and index.
			/// </summary>
			public override void Add(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				AddChildrenCommand command = new AddChildrenCommand(Provider.ObjectStore, Provider.ObjectStore.ClipboardManager.GetDropData(dataObject), innerList, index);
				command.Execute();
			}

			/// <summary>
			/// Each dragged item must be a domain object with a parent, and GetParentProperty must
			/// find the property holding it. If that property holds a list, that list decides the
			/// move into this list. If it is a single slot, the object's interface type must equal
			/// or derive from this list's type.
			/// </summary>
			public override bool CanMove(IDataObject dataObject, int index)
			{
				if (dataObject == null || DomainObjectsHelper.GetRoot(DomainObject).ReadOnly)
					return false;

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null)
					return false;

				foreach (ObjectDescriptor descriptor in descriptors)
				{
					IDomainObject domObj = clipboard.GetObject(descriptor) as IDomainObject;
					if (domObj == null || domObj.Parent == null)
						return false;

					PropertyInfo info = DomainObjectsHelper.GetParentProperty(domObj);
					if (info == null)
						return false;
					object currentTarget = info.GetValue(domObj.Parent, null);
					IDomainObjectList domList = currentTarget as IDomainObjectList;
					if (domList != null)
					{
						if (!domList.CanMove(domObj, innerList, index))
							return false;
					}
					else
					{
						Type objType = domObj.InterfaceType;
						Type listType = innerList.InterfaceType;
						if (objType != listType && !DomainObjectsHelper.IsSubinterfaceOf(objType, listType))
							return false;
					}
				}

				return true;
			}

			/// <summary>
			/// Every descriptor must resolve to a domain object, otherwise ArgumentException is
			/// thrown before the command runs. The command itself receives the raw descriptors.
			/// </summary>
			public override void Move(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				List<IDomainObject> domObjs = new List<IDomainObject>(descriptors.Length);
				foreach (ObjectDescriptor descriptor in descriptors)
				{
					IDomainObject domObj = clipboard.GetObject(descriptor) as IDomainObject;
					if (domObj == null)
						throw new ArgumentException("Invalid descriptor.", "dataObject");
					domObjs.Add(domObj);
				}

				MoveChildrenCommand command = new MoveChildrenCommand(Provider.ObjectStore, descriptors, innerList, index);
				command.Execute();
			}

			protected override void OnAssignedToTag()
			{
				if (innerList != null)
					innerList.ListChanged += new ListChangedEventHandler(innerList_ListChanged);
			}

			protected override void OnUnassignedFromTag()
			{
				if (innerList != null)
					innerList.ListChanged -= new ListChangedEventHandler(innerList_ListChanged);
			}

			/// <summary>
			/// Forwards list events unchanged, with this node as the sender.
			/// </summary>
			private void innerList_ListChanged(object sender, ListChangedEventArgs e)
			{
				OnListChanged(this, e);
			}

			#endregion
		}

		public class RelationObject
		{
			private readonly IDomainObject obj;
			private readonly PropertyInfo property;

			[Browsable(false)]
			public IDomainObject Object
			{
				get { return obj; }
			}

			[Browsable(false)]
			public PropertyInfo Property
			{
				get { return property; }
			}

			public string Source
			{
				get
				{
					if (obj == null)
						return "<none>";
					return obj.ToString();
				}
			}

			public string Target
			{
				get
				{
					if (obj != null && property != null)
					{
						object val = property.GetValue(obj, null);
						if (val != null)
							return val.ToString();
					}

					return "<none>";
				}
			}

			public string Name
			{
				get
				{
					if (property == null)
						return String.Empty;

					return property.Name;
				}
			}

			internal RelationObject(IDomainObject obj, PropertyInfo property)
			{
				this.obj = obj;
				this.property = property;
			}

			/// <summary>
			/// Requires the exact RelationObject type, then compares obj and property with static
			/// Equals, so two pairs of nulls are equal. GetHashCode uses 0 for a null part, which
			/// keeps it consistent with this.
			/// </summary>
			public override bool Equals(object other)
			{
				if (ReferenceEquals(null, other))
					return false;
				if (ReferenceEquals(this, other))
					return true;
				return other.GetType() == typeof(RelationObject) && Equals((RelationObject)other);
			}

			public bool Equals(RelationObject other)
			{
				if (ReferenceEquals(null, other))
					return false;
				if (ReferenceEquals(this, other))
					return true;
				return Equals(other.obj, obj) && Equals(other.property, property);
			}

			public override int GetHashCode()
			{
				return (obj != null ? obj.GetHashCode() : 0) ^ (property != null ? property.GetHashCode() : 0);
			}

			/// <summary>
			/// Both operators route through static object.Equals, which handles null operands
			/// before calling the overridden Equals.
			/// </summary>
			public static bool operator ==(RelationObject left, RelationObject right)
			{
				return Equals(left, right);
			}

			public static bool operator !=(RelationObject left, RelationObject right)
			{
				return !Equals(left, right);
			}

			public override string ToString()
			{
				return String.Format("{0}, Property = {1}", obj, property);
			}
		}

		/// <summary>
		/// Holds zero or one role wrapper for the property's current value. The wrapper is
		/// refreshed from the owner's PropertyChanged events, filtered by property name.
		/// </summary>
		private sealed class SingleAssociation : AssociationNode
		{
			private readonly List<IAssociationRoleObject> innerList = new List<IAssociationRoleObject>(1);

			public SingleAssociation(IStructureProvider provider, IDomainObject obj, PropertyInfo info)
				: base(provider, obj, info)
			{
				UpdateInnerList();
			}

			#region AssociationNode Members

			protected override IList InnerList
			{
				get { return innerList; }
			}

			public override int Capacity
			{
				get { return 1; }
			}

			/// <summary>
			/// Accepts exactly one dropped item, resolved to a supplier as in the multiple case.
			/// The property must carry an association attribute in the consumer role, and the
			/// supplier's interface type must equal or derive from the property type.
			/// </summary>
			public override bool CanLink(IDataObject dataObject, int index)
			{
				if (dataObject == null || DomainObjectsHelper.GetRoot(DomainObject).ReadOnly)
					return false;

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null || descriptors.Length != 1)
					return false;

				object obj = clipboard.GetObject(descriptors[0]);
				IDomainObject supplierObject = obj as IDomainObject;
				if (supplierObject == null)
				{
					IAssociationRoleObject roleObject = obj as IAssociationRoleObject;
					if (roleObject != null)
						supplierObject = roleObject.Supplier;
				}

				if (supplierObject != null)
				{
					Type objType = supplierObject.InterfaceType;
					Type propType = Info.PropertyType;
					return Association != null && Association.Role == AssociationRole.Consumer && (objType == propType || DomainObjectsHelper.IsSubinterfaceOf(objType, propType));
				}

				return false;
			}

			/// <summary>
			/// Uses the single-descriptor AddSuppliersCommand overload, which targets the owner and
			/// property rather than a list.
			/// </summary>
			public override void Link(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null || descriptors.Length != 1)
					throw new ArgumentException("Invalid length.", "dataObject");
				AddSuppliersCommand command = new AddSuppliersCommand(Provider.ObjectStore, descriptors[0], DomainObject, Info);
				command.Execute();
			}

			/// <summary>
			/// Accepts a single role object. If its current association is list-valued, that list
			/// decides the move. Otherwise the supplier's type must equal or derive from the
			/// property type. An existing value here does not block the move.
			/// </summary>
			public override bool CanMove(IDataObject dataObject, int index)
			{
				if (dataObject == null || DomainObjectsHelper.GetRoot(DomainObject).ReadOnly)
					return false;

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null || descriptors.Length != 1)
					return false;

				IAssociationRoleObject roleObject = clipboard.GetObject(descriptors[0]) as IAssociationRoleObject;
				if (roleObject == null)
					return false;

				object currentTarget = roleObject.AssociationInfo.GetValue(roleObject.Consumer, null);
				IDomainObjectList domList = currentTarget as IDomainObjectList;
				if (domList != null)
				{
					return domList.CanMove(roleObject.Supplier, DomainObject, Info);
				}
				else
				{
					Type objType = roleObject.Supplier.InterfaceType;
					Type propType = Info.PropertyType;
					return objType == propType || DomainObjectsHelper.IsSubinterfaceOf(objType, propType);
				}
			}

			public override void Move(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null || descriptors.Length != 1)
					throw new ArgumentException("Invalid contents.", "dataObject");

				MoveSuppliersCommand command = new MoveSuppliersCommand(Provider.ObjectStore, descriptors[0], DomainObject, Info);
				command.Execute();
			}

			protected override void OnAssignedToTag()
			{
				INotifyPropertyChanged change = DomainObject as INotifyPropertyChanged;
				if (change != null)
					change.PropertyChanged += new PropertyChangedEventHandler(obj_PropertyChanged);
			}

			protected override void OnUnassignedFromTag()
			{
				INotifyPropertyChanged change = DomainObject as INotifyPropertyChanged;
				if (change != null)
					change.PropertyChanged -= new PropertyChangedEventHandler(obj_PropertyChanged);
			}

			/// <summary>
			/// A null property value leaves the list empty.
			/// </summary>
			protected override void UpdateInnerList()
			{
				innerList.Clear();
				IDomainObject obj = (IDomainObject)Value;
				if (obj != null)
					innerList.Add(new AssociationRoleObject(obj, DomainObject, Info, Association));
			}

			/// <summary>
			/// Only changes to this property count. They map to list events at index 0: no value to
			/// a value is ItemAdded, a value to a value is ItemChanged with the wrapper replaced, a
			/// value to none is ItemDeleted, and none to none raises nothing.
			/// </summary>
			private void obj_PropertyChanged(object sender, PropertyChangedEventArgs e)
			{
				if (e.PropertyName == Info.Name)
				{
					IDomainObject obj = (IDomainObject)Value;

					if (obj != null)
					{
						if (innerList.Count == 0)
						{
							innerList.Add(new AssociationRoleObject(obj, DomainObject, Info, Association));
							OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemAdded, 0));
						}
						else
						{
							innerList[0] = new AssociationRoleObject(obj, DomainObject, Info, Association);
							OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemChanged, 0));
						}
					}
					else
					{
						if (innerList.Count != 0)
						{
							innerList.Clear();
							OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemDeleted, 0));
						}
					}
				}
			}

			#endregion
		}

		/// <summary>
		/// Its child is the property's current object itself, held directly rather than wrapped, so
		/// the list has zero or one entries.
		/// </summary>
		private sealed class SingleComposition : CompositionNode
		{
			private readonly List<IDomainObject> innerList = new List<IDomainObject>(1);

			public SingleComposition(IStructureProvider provider, IDomainObject obj, PropertyInfo info)
				: base(provider, obj, info)
			{
				UpdateInnerList();
			}

			#region CompositionNode Members

			protected override IList InnerList
			{
				get { return innerList; }
			}

			public override int Capacity
			{
				get { return 1; }
			}

			/// <summary>
			/// Hides the base Value and returns it cast to IDomainObject.
			/// </summary>
			public IDomainObject Value
			{
				get { return (IDomainObject)base.Value; }
			}

			/// <summary>
			/// Adding is allowed only into an empty slot and with exactly one descriptor. The
			/// descriptor's interface type must equal or derive from the property type, and it is
			/// checked without resolving the object.
			/// </summary>
			public override bool CanAdd(IDataObject dataObject, int index)
			{
				if (dataObject == null || Value != null || DomainObjectsHelper.GetRoot(DomainObject).ReadOnly)
					return false;

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null || descriptors.Length != 1)
					return false;

				Type objType = descriptors[0].InterfaceType;
				Type propType = Info.PropertyType;
				return objType == propType || DomainObjectsHelper.IsSubinterfaceOf(objType, propType);
			}

			public override void Add(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null || descriptors.Length != 1)
					throw new ArgumentException("Invalid contents.", "dataObject");
				AddChildrenCommand command = new AddChildrenCommand(Provider.ObjectStore, descriptors[0], DomainObject, Info);
				command.Execute();
			}

			/// <summary>
			/// A move also needs an empty slot. The dragged object must have a parent and a parent
			/// property. A source list decides the move if there is one; otherwise the type check
			/// against this property decides.
			/// </summary>
			public override bool CanMove(IDataObject dataObject, int index)
			{
				if (dataObject == null || Value != null || DomainObjectsHelper.GetRoot(DomainObject).ReadOnly)
					return false;

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null || descriptors.Length != 1)
					return false;

				IDomainObject domObj = clipboard.GetObject(descriptors[0]) as IDomainObject;
				if (domObj == null || domObj.Parent == null)
					return false;

				PropertyInfo info = DomainObjectsHelper.GetParentProperty(domObj);
				if (info == null)
					return false;
				object currentTarget = info.GetValue(domObj.Parent, null);
				IDomainObjectList domList = currentTarget as IDomainObjectList;
				if (domList != null)
				{
					return domList.CanMove(domObj, DomainObject, Info);
				}
				else
				{
					Type objType = domObj.InterfaceType;
					Type propType = Info.PropertyType;
					return objType == propType || DomainObjectsHelper.IsSubinterfaceOf(objType, propType);
				}
			}

			/// <summary>
			/// Uses the single-descriptor MoveChildrenCommand overload, which targets the owner and
			/// property.
			/// </summary>
			public override void Move(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				IClipboardManager clipboard = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] descriptors = clipboard.GetDropData(dataObject);
				if (descriptors == null || descriptors.Length != 1)
					throw new ArgumentException("Invalid contents.", "dataObject");

				MoveChildrenCommand command = new MoveChildrenCommand(Provider.ObjectStore, descriptors[0], DomainObject, Info);
				command.Execute();
			}

			protected override void OnAssignedToTag()
			{
				INotifyPropertyChanged change = DomainObject as INotifyPropertyChanged;
				if (change != null)
					change.PropertyChanged += new PropertyChangedEventHandler(DomainObject_PropertyChanged);
			}

			protected override void OnUnassignedFromTag()
			{
				INotifyPropertyChanged change = DomainObject as INotifyPropertyChanged;
				if (change != null)
					change.PropertyChanged -= new PropertyChangedEventHandler(DomainObject_PropertyChanged);
			}

			protected override void UpdateInnerList()
			{
				innerList.Clear();
				IDomainObject obj = Value;
				if (obj != null)
					innerList.Add(obj);
			}

			/// <summary>
			/// Any change to this property rebuilds the zero-or-one list and raises Reset rather
			/// than a specific add or delete event.
			/// </summary>
			private void DomainObject_PropertyChanged(object sender, PropertyChangedEventArgs e)
			{
				if (e.PropertyName == Info.Name)
				{
					IDomainObject obj = Value;
					innerList.Clear();
					if (obj != null)
						innerList.Add(obj);
					OnListChanged(this, new ListChangedEventArgs(ListChangedType.Reset, 0));
				}
			}

			#endregion
		}

		#endregion
	}
}
