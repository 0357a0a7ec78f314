/*
 * Abstract base for a tree node that wraps one object and keeps a filtered child list, InnerList,
 * in step with a source list. Its name and image are read from attribute helpers applied to
 * Object. Subclasses supply Object, Parent, InnerList and the tag hooks; AssignedToTag and
 * UnassignedFromTag just forward to those hooks. UpdateList turns a change in the source list into
 * an edit of InnerList and raises ListChanged with indexes counted in InnerList. Delete, add, link
 * and move are refused, doing nothing, unless a subclass overrides them.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.CompilerServices;
using Syritia.ObjectStore;


namespace Syritia.ObjectStoreUI.StructureProvider
{
	public abstract class NodeObject : INotifyPropertyChanged
	{
		public abstract object Object { get; }
		public abstract object Parent { get; }
		protected abstract IList InnerList { get; }
		readonly IStructureProvider provider;
		/// <summary>
		/// Backing delegates for the explicit events below; the synchronized accessors lock the
		/// instance while adding or removing, but raising reads the field without that lock.
		/// </summary>
		PropertyChangedEventHandler propChanged;
		ListChangedEventHandler listChanged;
		
		public event PropertyChangedEventHandler PropertyChanged
		{
				[MethodImpl(MethodImplOptions.Synchronized)]
				add { propChanged += value; }
				[MethodImpl(MethodImplOptions.Synchronized)]
				remove { propChanged -= value; }
		}
		
		public event ListChangedEventHandler ListChanged
		{
				[MethodImpl(MethodImplOptions.Synchronized)]
				add { listChanged += value; }
				[MethodImpl(MethodImplOptions.Synchronized)]
				remove { listChanged -= value; }
		}
		
		// Properties
		
		public virtual bool Enabled
		{
			get { return true; }
		}
		
		public virtual int Count
		{
			get { return InnerList.Count; }
		}
		
		public virtual int Capacity
		{
			get { return int.MaxValue; }
		}
		
		public virtual bool HasChildren
		{
			get { return InnerList.Count > 0; }
		}
		
		public virtual IList Children
		{
			get { return InnerList; }
		}
		
		public virtual string DisplayName
		{
			get { return DefaultNameAttribute.GetValue(Object); }
			// Writes the new name straight onto the wrapped Object through the attribute helper,
			// so a null Object reaches that helper unchanged.
			set { DefaultNameAttribute.SetValue(Object, value); }
		}
		
		public virtual string EditableDisplayName
		{
			get { return DisplayName; }
		}

		public virtual object Image
		{
			get { return DefaultImageAttribute.GetValue(Object); }
		}
		
		public virtual string ImageName
		{
			get { return DefaultImageAttribute.GetName(Object); }
		}
		
		public virtual bool AllowRename
		{
			get { return true; }
		}
		
		public IStructureProvider Provider
		{
			get { return provider; }
		}
		
		// Constructors
		
		protected NodeObject(IStructureProvider provider)
		{
			this.provider = provider;
		}
		
		// Methods
		
		public virtual bool CanDelete() { return false; }
		public virtual void Delete() {}
		public virtual bool CanAdd(IDataObject dataObject, int index) { return false; }
		public virtual void Add(IDataObject dataObject, int index) {}
		public virtual bool CanLink(IDataObject dataObject, int index) { return false; }
		public virtual void Link(IDataObject dataObject, int index) {}
		public virtual bool CanMove(IDataObject dataObject, int index) { return false; }
		public virtual void Move(IDataObject dataObject, int index) {}
		/// <summary>
		/// The index is a position in the filtered InnerList, not in the source list.
		/// </summary>
		public virtual int IndexOf(object obj) { return InnerList.IndexOf(obj); }
		
		public override string ToString()
		{
			if(Object == null)
				return base.ToString();
			
			return Object.ToString();
		}
		internal void AssignedToTag()
		{
			OnAssignedToTag();
		}
		
		internal void UnassignedFromTag()
		{
			OnUnassignedFromTag();
		}
		
		// Protected methods
		
		protected abstract void OnAssignedToTag();
		protected abstract void OnUnassignedFromTag();
		
		protected void OnPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			// With no subscribers the delegate is null, so raising does nothing.
			if(propChanged != null)
				propChanged(sender, e);
		}
		
		protected void OnListChanged(object sender, ListChangedEventArgs e)
		{
			if(listChanged != null)
				listChanged(sender, e);
		}
		
		protected virtual bool IsVisible(object obj)
		{
			return true;
		}
		
		protected virtual void UpdateInnerList()
		{}
		
		/// <summary>
		/// Returns obj's position among the visible items of list, or -1 if obj is hidden or not
		/// found by reference. Example: list [a, b (hidden), c] with obj c counts only a, so it
		/// returns 1.
		/// </summary>
		protected virtual int GetNewIndex(IList list, object obj)
		{
			if(IsVisible(obj)) {
				int j = 0;

				foreach(object i in list) {
					if(i == obj)
						return j;

					if(IsVisible(i))
						++j;
				}
			}
			
			return -1;
		}
		
		protected virtual void UpdateList(IList list, ListChangedEventArgs e)
		{
			// An added item goes in at its visible position; a null or hidden item leaves
			// InnerList alone and raises nothing.
			if(e.ListChangedType == ListChangedType.ItemAdded) {
				object obj = list[e.NewIndex];
				
				if(obj != null) {
					int index = GetNewIndex(list, obj);
					
					if(index >= 0) {
						InnerList.Insert(index, obj);
						OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemAdded, index));
						return;
					}
				}
			}
			else if(e.ListChangedType == ListChangedType.ItemDeleted) {
				// Only the first InnerList item missing from the source is removed per event; the
				// break also stops enumerating a list that was just modified.
				foreach(object i in InnerList) {
					if(!list.Contains(i)) {
						int index = InnerList.IndexOf(i);

						if(index < 0)
							break;

						InnerList.RemoveAt(index);
						OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemDeleted, index));
						break;
					}
				}
			}
			else if(e.ListChangedType == ListChangedType.ItemChanged) {
				// A changed item already in InnerList is forwarded with its property descriptor;
				// otherwise it is taken as a replacement and overwrites the first InnerList item
				// the source no longer holds.
				object obj = list[e.NewIndex];
				
				if(obj != null) {
					int index = InnerList.IndexOf(obj);
					
					if(index >= 0) {
						OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemChanged, index, e.PropertyDescriptor));
						return;
					}
					else {
						foreach(object i in InnerList) {
							if(!list.Contains(i)) {
								index = InnerList.IndexOf(i);

								if(index < 0)
									break;

								InnerList[index] = obj;
								OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemChanged, index));
								break;
							}
						}
					}
				}
			}
			else if(e.ListChangedType == ListChangedType.ItemMoved) {
				// The target index comes from the source list, so computing it before the removal
				// is correct; the event reports the new and old positions.
				object obj = list[e.NewIndex];
				
				if(obj != null) {
					int oldIndex = InnerList.IndexOf(obj);
					int index = GetNewIndex(list, obj);
					if(oldIndex >= 0 && index >= 0) {
						InnerList.RemoveAt(oldIndex);
						InnerList.Insert(index, obj);
						OnListChanged(this, new ListChangedEventArgs(ListChangedType.ItemMoved, index, oldIndex));
					}
					return;
				}
			}
			else {
				// Any other change type rebuilds the list through UpdateInnerList, which does
				// nothing by default, then raises Reset.
				UpdateInnerList();
				OnListChanged(this, new ListChangedEventArgs(ListChangedType.Reset, 0));
			}
		}
	}
}
