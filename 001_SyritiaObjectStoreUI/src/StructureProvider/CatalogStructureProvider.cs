/*
 * Supplies the tree-view structure for a domain catalog: CreateNodeObject turns each object into
 * one of four node kinds (catalog, folder, plain content, or assigned content shown through an
 * association role), or into no node when none fits. Catalog and folder nodes flatten their three
 * child lists (sub-folders, contents, assigned contents) into one ordered inner list. They listen
 * for changes on each list and shift list-local indices into that combined order before handing
 * them to UpdateList. Drag-and-drop is split by target: adds and moves of ordinary items go to the
 * contents list, while role moves and links go to the assigned-contents list, each run as a
 * command on the object store. Nodes subscribe when assigned to a tag and unsubscribe when
 * unassigned, so those two calls must pair up.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using System.Drawing;

using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStore.DomainObjects;


namespace Syritia.ObjectStoreUI.StructureProvider
{
	public class CatalogStructureProvider : NodeObjectStructureProvider
	{
		/// <summary>
		/// Filled on a read of Catalog; it stays null while Control is null or the control's root
		/// object is not a catalog, so the lookup is retried on later reads.
		/// </summary>
		private IDomainCatalog catalog;
		protected IDomainCatalog Catalog
		{
			get
			{
				if (catalog == null && this.Control != null)
					catalog = base.Control.RootObject as IDomainCatalog;

				return catalog;
			}
		}

		#region NodeObjectStructureProvider implementation
		/// <summary>
		/// Returns overlay 0 for association-role items and -1 for everything else.
		/// </summary>
		public override int GetOverlayImageIndex(NodeObject nodeObj)
		{
			// Note: the nodeObj != null test is required by nodes created
			// for nested catalogs (e.g. enums), which are not recognized
			// as catalogs
			if (nodeObj != null && (nodeObj.Object is IAssociationRoleObject))
				return 0; // 0 - assigned overlay

			return -1;
		}
		#endregion

		#region ISupportsEnsureVisible Members
		/// <summary>
		/// Expands the path from the top of the object's parent chain down to the object, one
		/// parent/child pair at a time. Nothing happens when there is no catalog, the object is not
		/// a domain object, or it is not a descendant of the catalog.
		/// </summary>
		public override void EnsureVisible(object obj)
		{
			if (obj == null)
				throw new ArgumentNullException("obj");

			if (Catalog != null)
			{
				IDomainObject child = obj as IDomainObject;
				if (child != null)
				{
					if(ObjectStore.DomainObjectManager.IsDescendant(Catalog, child))
					{
						Stack<IDomainObject> stack = new Stack<IDomainObject>();
						IDomainObject item;
						for(item = child; item != null; item = item.Parent)
							stack.Push(item);

						// The topmost object only serves as the first parent and is never passed
						// as a child.
						IDomainObject prev = stack.Pop();
						while(stack.Count > 0)
						{
							IDomainObject current = stack.Pop();
							this.Control.EnsureVisible(prev, current);
							prev = current;
						}
					}
				}
			}
		}

		public override bool SupportsEnsureVisible
		{
			get { return true; }
		}
		#endregion

		/// <summary>
		/// The order of tests matters: catalogs and folders are matched before the general
		/// domain-object case, which yields a ContentNode only when the direct parent is a catalog
		/// or folder. Any other object falls through to the role test and, failing that, gets no
		/// node.
		/// </summary>
		protected override NodeObject CreateNodeObject(object obj)
		{
			IDomainCatalog dc = obj as IDomainCatalog;
			if(dc != null)
				return new CatalogNode(this, dc);

			IDomainCatalogFolder dcf = obj as IDomainCatalogFolder;
			if (dcf != null)
				return new FolderNode(this, dcf);

			IDomainObject d = obj as IDomainObject;
			if (d != null && d.Parent != null)
			{
				if (d.Parent is IDomainCatalog || d.Parent is IDomainCatalogFolder)
					return new ContentNode(this, d);
			}

			IAssociationRoleObject role = obj as IAssociationRoleObject;
			if (role != null)
				return new AssignedContentNode(this, role);

			return null;
		}

		#region CatalogNode
		protected class CatalogNode : NodeObject
		{
			private readonly IDomainCatalog catalog;
			public IDomainCatalog Catalog
			{
				get {return catalog;}
			}

			/// <summary>
			/// The catalog's three child lists, cast once at construction. OnAssignedToTag and
			/// OnUnassignedFromTag hook and unhook these same instances, and UpdateInnerList and
			/// FillList read them in folder, content, assigned order.
			/// </summary>
			private readonly IDomainObjectList<IDomainCatalogFolder> subFolders;
			private readonly IDomainObjectList<IDomainObject> contents;
			private readonly IDomainObjectList<IDomainObject> assignedContents;

			public override object Object
			{
				get	{return this.catalog;}
			}

			public override object Parent
			{
				get {return catalog.Parent;}
			}

			public override string DisplayName
			{
				get {return catalog.DisplayName;}
				set {catalog.DisplayName = value;}
			}

			public CatalogNode(IStructureProvider provider, IDomainCatalog catalog) : base(provider)
			{
				this.catalog = catalog;

				subFolders = this.catalog.SubFolders as IDomainObjectList<IDomainCatalogFolder>;
				contents = this.catalog.Contents as IDomainObjectList<IDomainObject>;
				assignedContents = this.catalog.AssignedContents as IDomainObjectList<IDomainObject>;

				// The inner list is built at once, so the node has children before any list change
				// arrives.
				UpdateInnerList();
			}

			#region NodeObject Members
			public override bool AllowRename
			{
				get {return !catalog.ReadOnly;}
			}

			/// <summary>
			/// Accepts a drop only when the catalog is writable, the data yields object
			/// descriptors, and the contents list accepts each descriptor's interface type at the
			/// index. An empty descriptor array passes.
			/// </summary>
			public override bool CanAdd(IDataObject dataObject, int index)
			{
				if (catalog.ReadOnly)
					return false;

				ObjectDescriptor[] objectDescriptors = Provider.ObjectStore.ClipboardManager.GetDropData(dataObject);
				if (objectDescriptors == null)
					return false;

				foreach (ObjectDescriptor objectDescriptor in objectDescriptors)
				{
					if (!contents.CanAdd(objectDescriptor.InterfaceType, index))
						return false;
				}

				return true;
			}

			public override void Add(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				// Dropped items always go into contents, never into sub-folders or assigned
				// contents.
				AddChildrenCommand cmd = new AddChildrenCommand(Provider.ObjectStore, Provider.ObjectStore.ClipboardManager.GetDropData(dataObject), contents, index);
				cmd.Execute();
			}

			public override bool CanMove(IDataObject dataObject, int index)
			{
				if (catalog.ReadOnly)
					return false;

				ObjectDescriptor[] objectDescriptors = Provider.ObjectStore.ClipboardManager.GetDropData(dataObject);
				if (objectDescriptors == null)
					return false;

				// roles counts association-role items and others counts all other items. A drop that mixes
				// both kinds is refused, because it would have to go to two different lists.
				int roles = 0, others = 0;
				foreach (ObjectDescriptor objectDescriptor in objectDescriptors)
				{
					if (objectDescriptor.InterfaceType == typeof(IAssociationRoleObject))
						roles++;
					else
						others++;
				}

				if (roles > 0 && others > 0)
					return false;

				// Each dropped object is checked against whatever currently owns it, so that
				// owner's list decides whether the move is allowed. Objects that are neither
				// domain objects nor roles are not checked and do not block the move.
				IClipboardManager cm = Provider.ObjectStore.ClipboardManager;
				foreach (ObjectDescriptor objectDescriptor in objectDescriptors)
				{
					object obj = cm.GetObject(objectDescriptor);
					IDomainObject node = obj as IDomainObject;
					if (node != null)
					{
						// The parent property is found by reflection and read on the node's parent
						// to get the owning value; without such a property the drop is refused.
						PropertyInfo pi = DomainObjectsHelper.GetParentProperty(node);
						if (pi == null)
							return false;

						object oldParent = pi.GetValue(node.Parent, null);

						IDomainObjectList list = oldParent as IDomainObjectList;
						if (list != null)
						{
							if (!list.CanMove(node, contents, index))
								return false;
						}
						else
						{
							// When the owner is not a domain list, the node's interface type must
							// equal the contents item type or be a subinterface of it.
							Type type = node.InterfaceType;
							Type listType = contents.InterfaceType;

							if (type != listType && !DomainObjectsHelper.IsSubinterfaceOf(type, listType))
								return false;
						}
					}
					else
					{
						IAssociationRoleObject role = obj as IAssociationRoleObject;
						if (role != null)
						{
							// For a role, the owning value is the association property read on the
							// consumer, and it is the supplier, not the role, that would move into
							// assigned contents.
							object oldParent = role.AssociationInfo.GetValue(role.Consumer, null);

							IDomainObjectList list = oldParent as IDomainObjectList;
							if (list != null)
							{
								if (!list.CanMove(role.Supplier, assignedContents, index))
									return false;
							}
							else
							{
								Type type = role.Supplier.InterfaceType;
								Type listType = assignedContents.InterfaceType;

								if (type != listType && !DomainObjectsHelper.IsSubinterfaceOf(type, listType))
									return false;
							}
						}
					}
				}

				return true;
			}

			/// <summary>
			/// Repeats the CanMove split. Role items go to assigned contents through
			/// MoveSuppliersCommand, and all other items go to contents through
			/// MoveChildrenCommand. An empty drop does nothing, and a mixed drop throws an
			/// ArgumentException rather than being split.
			/// </summary>
			public override void Move(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				IClipboardManager cm = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] objectDescriptors = cm.GetDropData(dataObject);

				int roles = 0, others = 0;
				foreach (ObjectDescriptor objectDescriptor in objectDescriptors)
				{
					if (objectDescriptor.InterfaceType == typeof(IAssociationRoleObject))
						roles++;
					else
						others++;
				}

				if (roles > 0 && others > 0)
					throw new ArgumentException("Invalid items.", "dataObject");

				if (roles > 0)
				{
					MoveSuppliersCommand cmd = new MoveSuppliersCommand(Provider.ObjectStore, objectDescriptors, assignedContents, index);
					cmd.Execute();
				}
				else if (others > 0)
				{
					MoveChildrenCommand cmd = new MoveChildrenCommand(Provider.ObjectStore, objectDescriptors, contents, index);
					cmd.Execute();
				}
			}

			/// <summary>
			/// Linking targets assigned contents. Each dropped object must resolve to a domain
			/// object, with a role standing for its supplier, and assigned contents must accept it
			/// at the index; any other object refuses the whole drop.
			/// </summary>
			public override bool CanLink(IDataObject dataObject, int index)
			{
				if (catalog.ReadOnly)
					return false;

				IClipboardManager cm = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] objectDescriptors = cm.GetDropData(dataObject);
				if (objectDescriptors == null)
					return false;

				foreach (ObjectDescriptor objectDescriptor in objectDescriptors)
				{
					object obj = cm.GetObject(objectDescriptor);
					IDomainObject node = obj as IDomainObject;
					if (node == null)
					{
						IAssociationRoleObject role = obj as IAssociationRoleObject;
						if (role != null)
							node = role.Supplier;
					}

                    if (node == null)
                    {
                        return false;
                    }

					if (!assignedContents.CanAdd(node, index))
						return false;
				}

				return true;
			}

			public override void Link(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				// Adds the dropped items' suppliers to assigned contents as one command.
				AddSuppliersCommand cmd = new AddSuppliersCommand(Provider.ObjectStore, Provider.ObjectStore.ClipboardManager.GetDropData(dataObject), assignedContents, index);
				cmd.Execute();
			}
			#endregion

			#region TreeNodeTag Members
			/// <summary>
			/// These subscriptions forward catalog property changes and re-sync the children on
			/// changes to any of the three lists; they stay live until OnUnassignedFromTag runs.
			/// </summary>
			protected override void OnAssignedToTag()
			{
				(catalog as INotifyPropertyChanged).PropertyChanged += new PropertyChangedEventHandler(folder_PropertyChanged);

				subFolders.ListChanged += new ListChangedEventHandler(SubFolders_ListChanged);
				contents.ListChanged += new ListChangedEventHandler(Contents_ListChanged);
				assignedContents.ListChanged += new ListChangedEventHandler(AssignedContents_ListChanged);
			}

			/// <summary>
			/// Removal uses new delegate instances, which still detach the handlers because
			/// delegates with the same target and method compare equal.
			/// </summary>
			protected override void OnUnassignedFromTag()
			{
				(catalog as INotifyPropertyChanged).PropertyChanged -= new PropertyChangedEventHandler(folder_PropertyChanged);

				subFolders.ListChanged -= new ListChangedEventHandler(SubFolders_ListChanged);
				contents.ListChanged -= new ListChangedEventHandler(Contents_ListChanged);
				assignedContents.ListChanged -= new ListChangedEventHandler(AssignedContents_ListChanged);
			}

			private readonly List<object> innerList = new List<object>();
			protected override IList InnerList
			{
				get	{return this.innerList;}
			}

			/// <summary>
			/// The position is found by an equality lookup in the freshly built list.
			/// </summary>
			protected override int GetNewIndex(IList list, object obj)
			{
				return list.IndexOf(obj);
			}

			/// <summary>
			/// Rebuilds the children in a fixed order: visible sub-folders, visible contents, then
			/// each assigned item wrapped as an association role on the catalog's AssignedContents
			/// property. The offsets in the list-change handlers depend on this order.
			/// </summary>
			protected override void UpdateInnerList()
			{
				innerList.Clear();

				foreach(IDomainCatalogFolder folder in subFolders)
				{
					if (IsVisible(folder))
						innerList.Add(folder);
				}

				foreach(IDomainObject obj in contents)
				{
					if (IsVisible(obj))
						innerList.Add(obj);
				}

				foreach(IDomainObject obj in assignedContents)
				{
					// A new wrapper is made for each item on every rebuild, and visibility is
					// tested on the wrapper rather than on the raw object.
					AssociationRoleObject aro = new AssociationRoleObject(obj, catalog, "AssignedContents");
					if (IsVisible(aro))
						innerList.Add(aro);
				}
			}

			/// <summary>
			/// Uses the same ordering as UpdateInnerList but writes into a new list and leaves
			/// innerList untouched. The change handlers pass the event sender in place of the list
			/// that changed.
			/// </summary>
			private IList FillList(IList subFolders, IList contents, IList assignedContents)
			{
				ArrayList list = new ArrayList();

				foreach(IDomainCatalogFolder folder in subFolders)
				{
					if (IsVisible(folder))
						list.Add(folder);
				}

				foreach(IDomainObject obj in contents)
				{
					if (IsVisible(obj))
						list.Add(obj);
				}

				foreach(IDomainObject obj in assignedContents)
				{
					AssociationRoleObject aro = new AssociationRoleObject(obj, catalog, "AssignedContents");
					if (IsVisible(aro))
						list.Add(aro);
				}

				return list;
			}

			/// <summary>
			/// Shifts the assigned-contents index past every sub-folder and content. Example: 2
			/// sub-folders and 3 contents turn an insert at assigned index 1 into index 6 of the
			/// combined list. The offset uses the full counts, hidden items included.
			/// </summary>
			private void AssignedContents_ListChanged(object sender, ListChangedEventArgs e)
			{
				IList list = FillList(subFolders, contents, sender as IList);
				int contentsOffset = subFolders.Count + contents.Count;

				ListChangedEventArgs e2;
				// Only ItemMoved carries an old index to shift; other change kinds keep the
				// property descriptor instead.
				if (e.ListChangedType == ListChangedType.ItemMoved)
					e2 = new ListChangedEventArgs(e.ListChangedType, e.NewIndex + contentsOffset, e.OldIndex + contentsOffset);
				else
					e2 = new ListChangedEventArgs(e.ListChangedType, e.NewIndex + contentsOffset, e.PropertyDescriptor);

				UpdateList(list, e2);
			}

			/// <summary>
			/// Contents follow the sub-folders, so only the sub-folder count is added: with 2
			/// sub-folders, content index 0 becomes 2.
			/// </summary>
			private void Contents_ListChanged(object sender, ListChangedEventArgs e)
			{
				IList list = FillList(subFolders, sender as IList, assignedContents);
				int subFoldersOffset = subFolders.Count;

				ListChangedEventArgs e2;
				if (e.ListChangedType == ListChangedType.ItemMoved)
					e2 = new ListChangedEventArgs(e.ListChangedType, e.NewIndex + subFoldersOffset, e.OldIndex + subFoldersOffset);
				else
					e2 = new ListChangedEventArgs(e.ListChangedType, e.NewIndex + subFoldersOffset, e.PropertyDescriptor);

				UpdateList(list, e2);
			}

			/// <summary>
			/// Sub-folders start the combined list, so the event passes through unshifted.
			/// </summary>
			private void SubFolders_ListChanged(object sender, ListChangedEventArgs e)
			{
				IList list = FillList(sender as IList, contents, assignedContents);
				UpdateList(list, e);
			}

			/// <summary>
			/// Re-raises the change with the node as sender, so listeners see the node rather than
			/// the catalog.
			/// </summary>
			private void folder_PropertyChanged(object sender, PropertyChangedEventArgs e)
			{
				OnPropertyChanged(this, e);
			}

			#endregion
		}
		#endregion

		#region ContentNode
		/// <summary>
		/// Leaf node for an object held directly by a catalog or folder. It has no children and
		/// follows the object's property changes when the object supports them.
		/// </summary>
		private class ContentNode : NodeObject
		{
			private IDomainObject obj;

			public ContentNode(IStructureProvider provider, IDomainObject obj) : base(provider)
			{
				this.obj = obj;
			}

			protected override IList InnerList
			{
				// Returns a new empty array on each read.
				get	{return new object[0];}
			}

			public override object Parent
			{
				get {return obj.Parent;}
			}

			public override string DisplayName
			{
				// The shown name comes from ToString, while a rename is written through
				// DefaultNameAttribute.
				get {return obj.ToString();}
				set {DefaultNameAttribute.SetValue(obj, value);}
			}

			public override object Object
			{
				get	{return obj;}
			}

			public override bool AllowRename
			{
				// Renaming depends on the read-only flag of the object's root, not of its direct
				// parent.
				get {return !DomainObjectsHelper.GetRoot(obj).ReadOnly;}
			}

			#region TreeNodeTag Members
			protected override void OnAssignedToTag()
			{
				// An object without change notification is shown but is not refreshed by this
				// node.
				INotifyPropertyChanged npc = obj as INotifyPropertyChanged;
				if(npc != null)
					npc.PropertyChanged += new PropertyChangedEventHandler(obj_PropertyChanged);
			}

			protected override void OnUnassignedFromTag()
			{
				INotifyPropertyChanged npc = obj as INotifyPropertyChanged;
				if(npc != null)
					npc.PropertyChanged -= new PropertyChangedEventHandler(obj_PropertyChanged);
			}

			private void obj_PropertyChanged(object sender, PropertyChangedEventArgs e)
			{
				OnPropertyChanged(this, e);
			}
			#endregion
		}
		#endregion

		#region FolderNode
		/// <summary>
		/// Works like CatalogNode but for a folder. Writability comes from the folder's root, and
		/// assigned items are wrapped on the folder.
		/// </summary>
		protected class FolderNode : NodeObject
		{
			private IDomainCatalogFolder folder;
			public IDomainCatalogFolder Folder
			{
				get {return folder;}
			}

			private IDomainObjectList<IDomainCatalogFolder> subFolders;
			private IDomainObjectList<IDomainObject> contents;
			private IDomainObjectList<IDomainObject> assignedContents;

			public override object Object
			{
				get	{return this.folder;}
			}

			public override object Parent
			{
				get {return this.folder.Parent;}
			}

			public override string DisplayName
			{
				get {return this.folder.DisplayName;}
				set {this.folder.DisplayName = value;}
			}

			public FolderNode(IStructureProvider provider, IDomainCatalogFolder folder) : base(provider)
			{
				this.folder = folder;

				subFolders = this.folder.SubFolders as IDomainObjectList<IDomainCatalogFolder>;
				contents = this.folder.Contents as IDomainObjectList<IDomainObject>;
				assignedContents = this.folder.AssignedContents as IDomainObjectList<IDomainObject>;

				UpdateInnerList();
			}

			#region NodeObject Members
			public override bool AllowRename
			{
				get {return !DomainObjectsHelper.GetRoot(folder).ReadOnly;}
			}

			public override bool CanAdd(IDataObject dataObject, int index)
			{
				// A folder is writable only when its root is, so every drop test starts there.
				if (DomainObjectsHelper.GetRoot(folder).ReadOnly)
					return false;

				ObjectDescriptor[] objectDescriptors = Provider.ObjectStore.ClipboardManager.GetDropData(dataObject);
				if (objectDescriptors == null)
					return false;

				foreach (ObjectDescriptor objectDescriptor in objectDescriptors)
				{
					if (!contents.CanAdd(objectDescriptor.InterfaceType, index))
						return false;
				}

				return true;
			}

			public override void Add(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				AddChildrenCommand cmd = new AddChildrenCommand(Provider.ObjectStore, Provider.ObjectStore.ClipboardManager.GetDropData(dataObject), contents, index);
				cmd.Execute();
			}

			public override bool CanMove(IDataObject dataObject, int index)
			{
				if (DomainObjectsHelper.GetRoot(folder).ReadOnly)
					return false;

				IClipboardManager cm = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] objectDescriptors = cm.GetDropData(dataObject);
				if (objectDescriptors == null)
					return false;

				int roles = 0, others = 0;
				foreach (ObjectDescriptor objectDescriptor in objectDescriptors)
				{
					if (objectDescriptor.InterfaceType == typeof(IAssociationRoleObject))
						roles++;
					else
						others++;
				}

				if (roles > 0 && others > 0)
					return false;

				// Uses the same owner-based checks as CatalogNode.CanMove: the current owning list
				// decides, or else the interface type must match the target list's item type.
				foreach (ObjectDescriptor objectDescriptor in objectDescriptors)
				{
					object obj = cm.GetObject(objectDescriptor);
					IDomainObject node = obj as IDomainObject;
					if (node != null)
					{
						PropertyInfo pi = DomainObjectsHelper.GetParentProperty(node);
						if (pi == null)
							return false;

						object oldParent = pi.GetValue(node.Parent, null);

						IDomainObjectList list = oldParent as IDomainObjectList;
						if (list != null)
						{
							if (!list.CanMove(node, contents, index))
								return false;
						}
						else
						{
							Type type = node.InterfaceType;
							Type listType = contents.InterfaceType;

							if (type != listType && !DomainObjectsHelper.IsSubinterfaceOf(type, listType))
								return false;
						}
					}
					else
					{
						IAssociationRoleObject role = obj as IAssociationRoleObject;
						if (role != null)
						{
							object oldParent = role.AssociationInfo.GetValue(role.Consumer, null);

							IDomainObjectList list = oldParent as IDomainObjectList;
							if (list != null)
							{
								if (!list.CanMove(role.Supplier, assignedContents, index))
									return false;
							}
							else
							{
								Type type = role.Supplier.InterfaceType;
								Type listType = assignedContents.InterfaceType;

								if (type != listType && !DomainObjectsHelper.IsSubinterfaceOf(type, listType))
									return false;
							}
						}
					}
				}

				return true;
			}

			/// <summary>
			/// Role items move to assigned contents and others to contents; a mixed drop throws.
			/// </summary>
			public override void Move(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				IClipboardManager cm = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] objectDescriptors = cm.GetDropData(dataObject);

				int roles = 0, others = 0;
				foreach (ObjectDescriptor objectDescriptor in objectDescriptors)
				{
					if (objectDescriptor.InterfaceType == typeof(IAssociationRoleObject))
						roles++;
					else
						others++;
				}

				if (roles > 0 && others > 0)
					throw new ArgumentException("Invalid items.", "dataObject");

				if (roles > 0)
				{
					MoveSuppliersCommand cmd = new MoveSuppliersCommand(Provider.ObjectStore, objectDescriptors, assignedContents, index);
					cmd.Execute();
				}
				else if (others > 0)
				{
					MoveChildrenCommand cmd = new MoveChildrenCommand(Provider.ObjectStore, objectDescriptors, contents, index);
					cmd.Execute();
				}
			}

			public override bool CanLink(IDataObject dataObject, int index)
			{
				if (DomainObjectsHelper.GetRoot(folder).ReadOnly)
					return false;

				IClipboardManager cm = Provider.ObjectStore.ClipboardManager;
				ObjectDescriptor[] objectDescriptors = cm.GetDropData(dataObject);
				if (objectDescriptors == null)
					return false;

				// A role links its supplier; anything that is neither a domain object nor a role
				// refuses the drop.
				foreach (ObjectDescriptor objectDescriptor in objectDescriptors)
				{
					object obj = cm.GetObject(objectDescriptor);
					IDomainObject node = obj as IDomainObject;
					if (node == null)
					{
						IAssociationRoleObject role = obj as IAssociationRoleObject;
						if (role != null)
							node = role.Supplier;
					}

                    if (node == null)
                    {
                        return false;
                    }

					if (!assignedContents.CanAdd(node, index))
						return false;
				}

				return true;
			}

			public override void Link(IDataObject dataObject, int index)
			{
				if (dataObject == null)
					throw new ArgumentNullException("dataObject");

				AddSuppliersCommand cmd = new AddSuppliersCommand(Provider.ObjectStore, Provider.ObjectStore.ClipboardManager.GetDropData(dataObject), assignedContents, index);
				cmd.Execute();
			}
			#endregion

			#region TreeNodeTag Members
			/// <summary>
			/// Hooks the folder and its three lists; OnUnassignedFromTag undoes exactly these
			/// subscriptions.
			/// </summary>
			protected override void OnAssignedToTag()
			{
				(folder as INotifyPropertyChanged).PropertyChanged += new PropertyChangedEventHandler(folder_PropertyChanged);

				subFolders.ListChanged += new ListChangedEventHandler(SubFolders_ListChanged);
				contents.ListChanged += new ListChangedEventHandler(Contents_ListChanged);
				assignedContents.ListChanged += new ListChangedEventHandler(AssignedContents_ListChanged);
			}

			protected override void OnUnassignedFromTag()
			{
				(folder as INotifyPropertyChanged).PropertyChanged -= new PropertyChangedEventHandler(folder_PropertyChanged);

				subFolders.ListChanged -= new ListChangedEventHandler(SubFolders_ListChanged);
				contents.ListChanged -= new ListChangedEventHandler(Contents_ListChanged);
				assignedContents.ListChanged -= new ListChangedEventHandler(AssignedContents_ListChanged);
			}

			private List<object> innerList = new List<object>();
			protected override IList InnerList
			{
				get	{return innerList;}
			}

			protected override int GetNewIndex(IList list, object obj)
			{
				return list.IndexOf(obj);
			}

			/// <summary>
			/// Uses the same order as CatalogNode: sub-folders, contents, then assigned items
			/// wrapped on the folder's AssignedContents property.
			/// </summary>
			protected override void UpdateInnerList()
			{
				innerList.Clear();

				foreach(IDomainCatalogFolder subFolder in subFolders)
				{
					if (IsVisible(subFolder))
						innerList.Add(subFolder);
				}

				foreach(IDomainObject obj in contents)
				{
					if (IsVisible(obj))
						innerList.Add(obj);
				}

				foreach(IDomainObject obj in assignedContents)
				{
					AssociationRoleObject aro = new AssociationRoleObject(obj, folder, "AssignedContents");
					if (IsVisible(aro))
						innerList.Add(aro);
				}
			}

			private IList FillList(IList subFolders, IList contents, IList assignedContents)
			{
				ArrayList list = new ArrayList();

				foreach(IDomainCatalogFolder folder in subFolders)
				{
					if (IsVisible(folder))
						list.Add(folder);
				}

				foreach(IDomainObject obj in contents)
				{
					if (IsVisible(obj))
						list.Add(obj);
				}

				foreach(IDomainObject obj in assignedContents)
				{
					AssociationRoleObject aro = new AssociationRoleObject(obj, folder, "AssignedContents");
					if (IsVisible(aro))
						list.Add(aro);
				}

				return list;
			}

			/// <summary>
			/// Unlike CatalogNode, this handler always uses the two-index constructor, so the old
			/// index is shifted for every change kind and no property descriptor is passed on.
			/// Example: with 1 sub-folder and 4 contents, moving assigned item 0 to 2 becomes a
			/// move from 5 to 7.
			/// </summary>
			private void AssignedContents_ListChanged(object sender, ListChangedEventArgs e)
			{
				IList list = FillList(subFolders, contents, sender as IList);
				int contentsOffset = subFolders.Count + contents.Count;

				UpdateList(list, new ListChangedEventArgs(e.ListChangedType, e.NewIndex + contentsOffset, e.OldIndex + contentsOffset));
			}

			/// <summary>
			/// The offset is the sub-folder count: with 3 sub-folders, a content change at index 1
			/// becomes index 4.
			/// </summary>
			private void Contents_ListChanged(object sender, ListChangedEventArgs e)
			{
				IList list = FillList(subFolders, sender as IList, assignedContents);
				int subFoldersOffset = subFolders.Count;

				UpdateList(list, new ListChangedEventArgs(e.ListChangedType, e.NewIndex + subFoldersOffset, e.OldIndex + subFoldersOffset));
			}

			private void SubFolders_ListChanged(object sender, ListChangedEventArgs e)
			{
				// Sub-folders lead the combined list, so their indices need no shift.
				IList list = FillList(sender as IList, contents, assignedContents);
				UpdateList(list, e);
			}

			private void folder_PropertyChanged(object sender, PropertyChangedEventArgs e)
			{
				OnPropertyChanged(this, e);
			}
			#endregion
		}
		#endregion

		#region AssignedContentNode
		/// <summary>
		/// Leaf node for an association role shown under a catalog or folder. It cannot be renamed
		/// and takes its name and image from the role.
		/// </summary>
		private class AssignedContentNode : NodeObject
		{
			private readonly IAssociationRoleObject obj;

			public AssignedContentNode(IStructureProvider provider, IAssociationRoleObject obj) : base(provider)
			{
				this.obj = obj;
			}
			protected override IList InnerList
			{
				get	{return new object[0];}
			}

			public override object Object
			{
				get	{return this.obj;}
			}

			public override bool AllowRename
			{
				get {return false;}
			}

			public override object Parent
			{
				// The tree parent is the role's consumer, the object that holds the association.
				get {return obj.Consumer;}
			}

			public override string DisplayName
			{
				get {return obj.DisplayName;}
				// The setter ignores the value, which matches AllowRename returning false.
				set {}
			}

			public override object Image
			{
				get {return obj.Image;}
			}

			#region TreeNodeTag Members
			protected override void OnAssignedToTag()
			{
				// Unlike ContentNode, there is no type test here, because the role type itself
				// exposes PropertyChanged.
				obj.PropertyChanged += new PropertyChangedEventHandler(obj_PropertyChanged);
			}

			protected override void OnUnassignedFromTag()
			{
				obj.PropertyChanged -= new PropertyChangedEventHandler(obj_PropertyChanged);
			}

			private void obj_PropertyChanged(object sender, PropertyChangedEventArgs e)
			{
				OnPropertyChanged(this, e);
			}
			#endregion
		}
		#endregion
	}
}
