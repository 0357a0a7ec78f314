using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.StructureProvider
{
	/// <summary>
	/// Base of the providers whose nodes are NodeObjects: one NodeObject per object, made by the derived provider;
	/// names, images, children, renaming, deleting and dropping are asked of the node. Image 0 is the default image,
	/// overlay 0 the reference overlay.
	/// </summary>
	public abstract class NodeObjectStructureProvider : StructureProvider<NodeObject>
	{
		private readonly Dictionary<object, NodeObject> nodes = new Dictionary<object, NodeObject>();

		protected NodeObjectStructureProvider()
		{
			ImageList.Images.Add("Default", Resources.Default);
			OverlayImageList.Images.Add("ObjRef", Resources.ObjRef);
		}

		/// <summary>The node of an object, or null where the provider shows no node for it.</summary>
		protected abstract NodeObject CreateNodeObject(object obj);

		public override bool TryGetNodeObject(object obj, out NodeObject nodeObj)
		{
			nodeObj = obj as NodeObject;
			if (nodeObj != null || obj == null) return nodeObj != null;
			if (!nodes.TryGetValue(obj, out nodeObj))
			{
				nodeObj = CreateNodeObject(obj);
				if (nodeObj == null) return false;
				nodes[obj] = nodeObj;
				if (nodeObj.Object != null) nodes[nodeObj.Object] = nodeObj;
			}
			return true;
		}

		public override IList<NodeObject> GetChildren(NodeObject nodeObj)
		{
			var children = new List<NodeObject>();
			foreach (object child in nodeObj.Children)
			{
				NodeObject node = GetNodeObject(child);
				if (node != null) children.Add(node);
			}
			return children;
		}

		public override bool HasChildren(NodeObject nodeObj) { return nodeObj.HasChildren; }
		public override object GetObject(NodeObject nodeObj) { return nodeObj.Object; }
		public override string GetDisplayName(NodeObject nodeObj) { return nodeObj.DisplayName; }
		public override string GetEditableDisplayName(NodeObject nodeObj) { return nodeObj.EditableDisplayName; }
		public override bool CanRename(NodeObject nodeObj) { return nodeObj.AllowRename; }
		public override bool CanDelete(NodeObject nodeObj) { return nodeObj.CanDelete(); }
		public override bool Enabled(NodeObject nodeObj) { return nodeObj.Enabled; }

		public override string SetDisplayName(NodeObject nodeObj, string value)
		{
			if (value != null) nodeObj.DisplayName = value;
			return GetDisplayName(nodeObj);
		}

		public override bool Delete(NodeObject nodeObj)
		{
			nodeObj.Delete();
			return true;
		}

		/// <summary>The image of the node's object, added to the image list under its name the first time; else the default image.</summary>
		public override int GetImageIndex(NodeObject nodeObj)
		{
			object image = nodeObj.Image;
			string key = image == null ? "Default" : nodeObj.ImageName;
			if (!ImageList.Images.ContainsKey(key))
			{
				if (image is Icon) ImageList.Images.Add(key, (Icon)image);
				else ImageList.Images.Add(key, (Image)image);
			}
			return ImageList.Images.IndexOfKey(key);
		}

		public override void NodeAdded(NodeObject nodeObj, PropertyChangedEventHandler propertyChangedEventHandler, ListChangedEventHandler listChangedEventHandler)
		{
			nodeObj.PropertyChanged += propertyChangedEventHandler;
			nodeObj.ListChanged += listChangedEventHandler;
			nodeObj.AssignedToTag();
		}

		public override void NodeRemoved(NodeObject nodeObj, PropertyChangedEventHandler propertyChangedEventHandler, ListChangedEventHandler listChangedEventHandler)
		{
			nodeObj.PropertyChanged -= propertyChangedEventHandler;
			nodeObj.ListChanged -= listChangedEventHandler;
			nodeObj.UnassignedFromTag();
		}

		public override void OnRootChanged()
		{
			nodes.Clear();
		}

		public override bool CanMove(IDataObject dataObject, NodeObject target, InsertMode mode)
		{
			NodeObject node;
			int index;
			return Destination(target, mode, out node, out index) && node.CanMove(dataObject, index);
		}

		public override bool CanCopy(IDataObject dataObject, NodeObject target, InsertMode mode)
		{
			NodeObject node;
			int index;
			return Destination(target, mode, out node, out index) && node.CanAdd(dataObject, index);
		}

		public override bool CanLink(IDataObject dataObject, NodeObject target, InsertMode mode)
		{
			NodeObject node;
			int index;
			return Destination(target, mode, out node, out index) && node.CanLink(dataObject, index);
		}

		public override bool Move(IDataObject dataObject, NodeObject target, InsertMode mode)
		{
			NodeObject node;
			int index;
			if (!Destination(target, mode, out node, out index)) return false;
			node.Move(dataObject, index);
			return true;
		}

		public override bool Copy(IDataObject dataObject, NodeObject target, InsertMode mode)
		{
			NodeObject node;
			int index;
			if (!Destination(target, mode, out node, out index)) return false;
			node.Add(dataObject, index);
			return true;
		}

		public override bool Link(IDataObject dataObject, NodeObject target, InsertMode mode)
		{
			NodeObject node;
			int index;
			if (!Destination(target, mode, out node, out index)) return false;
			node.Link(dataObject, index);
			return true;
		}

		/// <summary>A drop as child goes to the end of the target; one beside a sibling goes to the sibling's parent, before or after it.</summary>
		private bool Destination(NodeObject target, InsertMode mode, out NodeObject node, out int index)
		{
			node = target;
			index = -1;
			if (mode == InsertMode.Child) return true;
			node = target.Parent == null ? null : GetNodeObject(target.Parent);
			if (node == null) return false;
			index = node.IndexOf(target.Object) + (mode == InsertMode.BelowSibling ? 1 : 0);
			return true;
		}
	}
}
