using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Syritia.ObjectStore;
using Syritia.UIFramework;

namespace Syritia.ObjectStoreUI.StructureProvider
{
	/// <summary>
	/// Base of the structure providers whose tree nodes are of type T: the untyped IStructureProvider members pass
	/// their node objects on to the typed ones. A node can do nothing until a derived provider says otherwise.
	/// </summary>
	public abstract class StructureProvider<T> : Component, IStructureProvider<T> where T : class
	{
		private ImageList imageList = new ImageList { ColorDepth = ColorDepth.Depth32Bit };
		private ImageList overlayImageList = new ImageList { ColorDepth = ColorDepth.Depth32Bit };

		public IStructureViewControl Control { get; set; }

		public virtual bool SupportsEnsureVisible
		{
			get { return false; }
		}

		/// <summary>The object store service of the provider's site.</summary>
		public IObjectStore ObjectStore
		{
			get { return (IObjectStore)GetService(typeof(IObjectStore)); }
		}

		public ImageList ImageList
		{
			get { return imageList; }
			set { imageList = value; }
		}

		public ImageList OverlayImageList
		{
			get { return overlayImageList; }
			set { overlayImageList = value; }
		}

		public abstract IList<T> GetChildren(T nodeObj);
		public abstract string GetDisplayName(T nodeObj);
		public abstract bool TryGetNodeObject(object obj, out T nodeObj);

		public virtual string GetEditableDisplayName(T nodeObj) { return GetDisplayName(nodeObj); }
		public virtual string SetDisplayName(T nodeObj, string value) { return GetDisplayName(nodeObj); }
		public virtual Font GetFont(T nodeObj, Font defaultFont) { return defaultFont; }
		public virtual Color GetTextColor(T nodeObj, Color defaultColor) { return Enabled(nodeObj) ? defaultColor : SystemColors.GrayText; }
		public virtual bool HasChildren(T nodeObj) { return GetChildren(nodeObj).Count > 0; }
		public virtual bool CanMove(IDataObject dataObject, T target, InsertMode mode) { return false; }
		public virtual bool CanCopy(IDataObject dataObject, T target, InsertMode mode) { return false; }
		public virtual bool CanLink(IDataObject dataObject, T target, InsertMode mode) { return false; }
		public virtual bool CanDelete(T nodeObj) { return false; }
		public virtual bool CanRename(T nodeObj) { return false; }
		public virtual bool Move(IDataObject dataObject, T target, InsertMode mode) { return false; }
		public virtual bool Copy(IDataObject dataObject, T target, InsertMode mode) { return false; }
		public virtual bool Link(IDataObject dataObject, T target, InsertMode mode) { return false; }
		public virtual bool Delete(T nodeObj) { return false; }
		public virtual int GetImageIndex(T nodeObj) { return -1; }
		public virtual int GetOverlayImageIndex(T nodeObj) { return -1; }
		public virtual void NodeAdded(T nodeObj, PropertyChangedEventHandler propertyChangedEventHandler, ListChangedEventHandler listChangedEventHandler) { }
		public virtual void NodeRemoved(T nodeObj, PropertyChangedEventHandler propertyChangedEventHandler, ListChangedEventHandler listChangedEventHandler) { }
		public virtual object GetObject(T nodeObj) { return nodeObj; }
		public virtual CheckState GetCheckState(T nodeObj) { return CheckState.Unchecked; }
		public virtual bool IsLeaf(T nodeObj) { return false; }
		public virtual bool Enabled(T nodeObj) { return true; }
		public virtual void OnDoubleClick(T nodeObj) { }
		public virtual string GetToolTipText(T nodeObj) { return null; }
		public virtual ISyritiaContextMenu OnShowContextMenu(T nodeObj, ISyritiaContextMenu contextMenu) { return contextMenu; }
		public virtual void EnsureVisible(object obj) { }
		public virtual void OnRootChanged() { }

		/// <summary>Drag data that names the objects of the nodes.</summary>
		public virtual IDataObject GetDragData(object[] tags)
		{
			return ObjectStore.ClipboardManager.GetDragData(Array.ConvertAll(tags, t => GetObject((T)t)));
		}

		public T GetNodeObject(object obj)
		{
			T nodeObj;
			return TryGetNodeObject(obj, out nodeObj) ? nodeObj : null;
		}

		IList IStructureProvider.GetChildren(object nodeObj) { IList<T> children = GetChildren((T)nodeObj); return children as IList ?? new List<T>(children); }
		string IStructureProvider.GetDisplayName(object nodeObj) { return GetDisplayName((T)nodeObj); }
		string IStructureProvider.GetEditableDisplayName(object nodeObj) { return GetEditableDisplayName((T)nodeObj); }
		string IStructureProvider.SetDisplayName(object nodeObj, string value) { return SetDisplayName((T)nodeObj, value); }
		Font IStructureProvider.GetFont(object nodeObj, Font defaultFont) { return GetFont((T)nodeObj, defaultFont); }
		Color IStructureProvider.GetTextColor(object nodeObj, Color defaultColor) { return GetTextColor((T)nodeObj, defaultColor); }
		bool IStructureProvider.HasChildren(object nodeObj) { return HasChildren((T)nodeObj); }
		bool IStructureProvider.CanMove(IDataObject dataObject, object target, InsertMode mode) { return CanMove(dataObject, (T)target, mode); }
		bool IStructureProvider.CanCopy(IDataObject dataObject, object target, InsertMode mode) { return CanCopy(dataObject, (T)target, mode); }
		bool IStructureProvider.CanLink(IDataObject dataObject, object target, InsertMode mode) { return CanLink(dataObject, (T)target, mode); }
		bool IStructureProvider.CanDelete(object nodeObj) { return CanDelete((T)nodeObj); }
		bool IStructureProvider.CanRename(object nodeObj) { return CanRename((T)nodeObj); }
		bool IStructureProvider.Move(IDataObject dataObject, object target, InsertMode mode) { return Move(dataObject, (T)target, mode); }
		bool IStructureProvider.Copy(IDataObject dataObject, object target, InsertMode mode) { return Copy(dataObject, (T)target, mode); }
		bool IStructureProvider.Link(IDataObject dataObject, object target, InsertMode mode) { return Link(dataObject, (T)target, mode); }
		bool IStructureProvider.Delete(object nodeObj) { return Delete((T)nodeObj); }
		int IStructureProvider.GetImageIndex(object nodeObj) { return GetImageIndex((T)nodeObj); }
		int IStructureProvider.GetOverlayImageIndex(object nodeObj) { return GetOverlayImageIndex((T)nodeObj); }
		void IStructureProvider.NodeAdded(object nodeObj, PropertyChangedEventHandler p, ListChangedEventHandler l) { NodeAdded((T)nodeObj, p, l); }
		void IStructureProvider.NodeRemoved(object nodeObj, PropertyChangedEventHandler p, ListChangedEventHandler l) { NodeRemoved((T)nodeObj, p, l); }
		bool IStructureProvider.TryGetNodeObject(object obj, out object nodeObj) { T node; bool found = TryGetNodeObject(obj, out node); nodeObj = node; return found; }
		object IStructureProvider.GetNodeObject(object obj) { return GetNodeObject(obj); }
		object IStructureProvider.GetObject(object nodeObj) { return GetObject((T)nodeObj); }
		CheckState IStructureProvider.GetCheckState(object nodeObj) { return GetCheckState((T)nodeObj); }
		bool IStructureProvider.IsLeaf(object nodeObj) { return IsLeaf((T)nodeObj); }
		bool IStructureProvider.Enabled(object nodeObj) { return Enabled((T)nodeObj); }
		void IStructureProvider.OnDoubleClick(object nodeObj) { OnDoubleClick((T)nodeObj); }
		string IStructureProvider.GetToolTipText(object nodeObj) { return GetToolTipText((T)nodeObj); }
		ISyritiaContextMenu IStructureProvider.OnShowContextMenu(object nodeObj, ISyritiaContextMenu contextMenu) { return OnShowContextMenu((T)nodeObj, contextMenu); }
	}
}
