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
    public interface IStructureProvider : IComponent, IDisposable
    {

        /// <summary>
        /// Holds the control this provider has been attached to.
        /// </summary>
        IStructureViewControl Control { get; set; }

        /// <summary>
        /// True if the structure provider can support ensure visible.
        /// </summary>
        /// <remarks>
        /// Internal and Can mostly be implemented by computing the path,
        /// from the root node to the target node, and call the Expand
        /// on each node.
        /// </remarks>
        bool SupportsEnsureVisible { get; }

        /// <summary>
        /// A reference to the objectstore beeing edited.
        /// </summary>
        IObjectStore ObjectStore { get; }

        /// <summary>
        /// The file/ivcon imagelist
        /// </summary>
        ImageList ImageList { get; set; }
        /// <summary>
        /// Images drawn over a node's icon. GetOverlayImageIndex returns an index into this list,
        /// or -1 for no overlay. Indices from GetImageIndex refer to ImageList instead, so the two
        /// lists are indexed independently and need not line up.
        /// </summary>
        ImageList OverlayImageList { get; set; }

        /// <summary>
        /// Returns a list of all children for a <paramref name="nodeObj"/>.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        IList GetChildren(object nodeObj);

        /// <summary>
        /// Retreives the string to add as node text.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        string GetDisplayName(object nodeObj);

        /// <summary>
        /// Retreives the string editing the node text.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns>A string, or null if editing is not allowed.</returns>
        string GetEditableDisplayName(object nodeObj);

        /// <summary>
        /// Sets the node text
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        string SetDisplayName(object nodeObj, string value);

        /// <summary>
        /// Returns the font to use for the specified node, or null to use the default font.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <param name="defaultFont"></param>
        /// <returns></returns>
        Font GetFont(object nodeObj, Font defaultFont);

        /// <summary>
        /// Returns the color to use for the specified node, or null to use the default color.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <param name="defaultColor"></param>
        /// <returns></returns>
        Color GetTextColor(object nodeObj, Color defaultColor);

        /// <summary>
        /// Returns true if the <paramref name="nodeObj"/> has children.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        /// <example><code>GetChildren(nodeObj).Count > 0</code></example>
        bool HasChildren(object nodeObj);

        /// <summary>
        /// True if the dataObject can be moved to the <paramref name="target"/>.
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        /// <returns></returns>
        bool CanMove(IDataObject dataObject, object target, InsertMode mode);

        /// <summary>
        /// True if the dataObject can be copied to the <paramref name="target"/>.
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        /// <returns></returns>
        bool CanCopy(IDataObject dataObject, object target, InsertMode mode);

        /// <summary>
        /// True if the dataObject can be linked to the <paramref name="target"/>.
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        /// <returns></returns>
        bool CanLink(IDataObject dataObject, object target, InsertMode mode);

        /// <summary>
        /// True if the <paramref name="nodeObj"/> can be deleted.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        bool CanDelete(object nodeObj);

        /// <summary>
        /// True if the <paramref name="nodeObj"/> can be renamed.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        bool CanRename(object nodeObj);

        /// <summary>
        /// Move <paramref name="dataObject"/> to <paramref name="target"/>.
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        bool Move(IDataObject dataObject, object target, InsertMode mode);

        /// <summary>
        /// Copy <paramref name="dataObject"/> to <paramref name="target"/>.
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        bool Copy(IDataObject dataObject, object target, InsertMode mode);

        /// <summary>
        /// Link <paramref name="dataObject"/> to <paramref name="target"/>
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        bool Link(IDataObject dataObject, object target, InsertMode mode);

        /// <summary>
        /// Delete <paramref name="nodeObj"/>
        /// </summary>
        /// <param name="nodeObj"></param>
        bool Delete(object nodeObj);

        /// <summary>
        /// The index of the icon for <paramref name="nodeObj"/>
        /// </summary>
        /// <remarks>
        /// Return an imageindex in the "ImageList" available at the root node,
        /// for example"file/ivcon "node imagelist.
        /// </remarks>
        /// <param name="nodeObj"></param>
        /// <returns>
        /// The imageindex or -1 if the default imageindex should be used.
        /// </returns>
        int GetImageIndex(object nodeObj);

        /// <summary>
        /// Gets the overlay imageindex for <paramref name="nodeObj"/>
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns>-1 if no overlay should be shown.</returns>
        int GetOverlayImageIndex(object nodeObj);

        /// <summary>
        /// Setups events etc on <paramref name="nodeObj"/>.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <param name="propertyChangedEventHandler"></param>
        /// <param name="listChangedEventHandler"></param>
        void NodeAdded(object nodeObj, PropertyChangedEventHandler propertyChangedEventHandler, ListChangedEventHandler listChangedEventHandler);

        /// <summary>
        /// Removes events etc on <paramref name="nodeObj"/>.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <param name="propertyChangedEventHandler"></param>
        /// <param name="listChangedEventHandler"></param>
        void NodeRemoved(object nodeObj, PropertyChangedEventHandler propertyChangedEventHandler, ListChangedEventHandler listChangedEventHandler);

        /// <summary>
        /// Gets the node object for <paramref name="obj"/> if it exists.
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        bool TryGetNodeObject(object obj, out object nodeObj);

        /// <summary>
        /// Returns the node object for <paramref name="obj"/>.
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        object GetNodeObject(object obj);

        /// <summary>
        /// Returns the backing object for <paramref name="nodeObj"/>.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns>Null if no match was found.</returns>
        object GetObject(object nodeObj);

        /// <summary>
        /// Returns the dataobject describing the node, or null if none is needed.
        /// </summary>
        /// <returns></returns>
        IDataObject GetDragData(object[] tags);

        /// <summary>
        /// Gets the check state.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        CheckState GetCheckState(object nodeObj);

        /// <summary>
        /// Determines if the <paramref name="nodeObj"/> is visible as a leaf
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        /// <remarks>
        /// A 'leaf' is a node with no children but maybe a childspot.
        /// </remarks>
        bool IsLeaf(object nodeObj);

        /// <summary>
        /// Ensures that item <paramref name="obj"/> is visible by expanding nodes
        /// and scrolling.
        /// </summary>
        /// <param name="obj"></param>
        void EnsureVisible(object obj);

        /// <summary>
        /// True if the <paramref name="nodeObj"/> is enabled, otherwise false.
        /// </summary>
        /// <remarks>
        /// This call will only be executed if the <see cref="IStructureViewControl"/> support this call.
        /// </remarks>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        bool Enabled(object nodeObj);

        /// <summary>
        /// Called when <paramref name="nodeObj"/> is double clicked.
        /// </summary>
        /// <param name="nodeObj"></param>
        void OnDoubleClick(object nodeObj);

        /// <summary>
        /// Gets the tooltip text for <paramref name="nodeObj"/>.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        string GetToolTipText(object nodeObj);

        /// <summary>
        /// Called when a new root node is set.
        /// </summary>
        /// <remarks>
        /// This call can be used to refresh the control to update for the new url.
        /// </remarks>
        void OnRootChanged();

        /// <summary>
        /// Receives the context menu prepared for nodeObj and returns the menu to use. Returning
        /// contextMenu itself leaves it as it is. An implementation can also add to it or hand back
        /// another ISyritiaContextMenu.
        /// </summary>
        ISyritiaContextMenu OnShowContextMenu(object nodeObj, ISyritiaContextMenu contextMenu);
    }

    /// <summary>
    /// Typed form of IStructureProvider for node objects of type T. Each member marked new hides
    /// the object-typed member of the same name, so an implementation has to provide both, usually
    /// with the object-typed ones implemented explicitly. Code that holds only an
    /// IStructureProvider, such as IStructureViewControl.StructureProvider, reaches the
    /// object-typed members. Those should forward to the typed ones with a cast to T; otherwise the
    /// two paths can answer differently for the same node. Only the node side is typed.
    /// TryGetNodeObject and GetNodeObject still accept any object, since the backing object is not
    /// a T. Members without a typed twin, such as GetDragData, EnsureVisible, OnRootChanged,
    /// SupportsEnsureVisible, ImageList and Control, are inherited unchanged.
    /// </summary>
    public interface IStructureProvider<T> : IStructureProvider, IComponent, IDisposable
    {
        /// <summary>
        /// Returns a list of all children for a <paramref name="nodeObj"/>.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        new IList<T> GetChildren(T nodeObj);

        /// <summary>
        /// Retreives the string to add as node text.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        new string GetDisplayName(T nodeObj);

        /// <summary>
        /// Retreives the string editing the node text.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns>A string, or null if editing is not allowed.</returns>
        new string GetEditableDisplayName(T nodeObj);

        /// <summary>
        /// Sets the node text
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        new string SetDisplayName(T nodeObj, string value);

        /// <summary>
        /// Returns the font to use for the specified node, or null to use the default font.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <param name="defaultFont"></param>
        /// <returns></returns>
        new Font GetFont(T nodeObj, Font defaultFont);

        /// <summary>
        /// Returns the color to use for the specified node, or null to use the default color.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <param name="defaultColor"></param>
        /// <returns></returns>
        new Color GetTextColor(T nodeObj, Color defaultColor);

        /// <summary>
        /// Returns true if the <paramref name="nodeObj"/> has children.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        /// <example><code>GetChildren(nodeObj).Count > 0</code></example>
        new bool HasChildren(T nodeObj);

        /// <summary>
        /// True if the dataObject can be moved to the <paramref name="target"/>.
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        /// <returns></returns>
        new bool CanMove(IDataObject dataObject, T target, InsertMode mode);

        /// <summary>
        /// True if the dataObject can be copied to the <paramref name="target"/>.
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        /// <returns></returns>
        new bool CanCopy(IDataObject dataObject, T target, InsertMode mode);

        /// <summary>
        /// True if the dataObject can be linked to the <paramref name="target"/>.
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        /// <returns></returns>
        new bool CanLink(IDataObject dataObject, T target, InsertMode mode);

        /// <summary>
        /// True if the <paramref name="nodeObj"/> can be deleted.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        new bool CanDelete(T nodeObj);

        /// <summary>
        /// True if the <paramref name="nodeObj"/> can be renamed.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        new bool CanRename(T nodeObj);

        /// <summary>
        /// Move <paramref name="dataObject"/> to <paramref name="target"/>.
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        new bool Move(IDataObject dataObject, T target, InsertMode mode);

        /// <summary>
        /// Copy <paramref name="dataObject"/> to <paramref name="target"/>.
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        new bool Copy(IDataObject dataObject, T target, InsertMode mode);

        /// <summary>
        /// Link <paramref name="dataObject"/> to <paramref name="target"/>
        /// </summary>
        /// <param name="dataObject"></param>
        /// <param name="target"></param>
        new bool Link(IDataObject dataObject, T target, InsertMode mode);

        /// <summary>
        /// Delete <paramref name="nodeObj"/>
        /// </summary>
        /// <param name="nodeObj"></param>
        new bool Delete(T nodeObj);

        /// <summary>
        /// The index of the icon for <paramref name="nodeObj"/>
        /// </summary>
        /// <remarks>
        /// Return an imageindex in the "ImageList" available at the root node,
        /// for example"file/ivcon "node imagelist.
        /// </remarks>
        /// <param name="nodeObj"></param>
        /// <returns>
        /// The imageindex or -1 if the default imageindex should be used.
        /// </returns>
        new int GetImageIndex(T nodeObj);

        /// <summary>
        /// Gets the overlay imageindex for <paramref name="nodeObj"/>
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns>-1 if no overlay should be shown.</returns>
        new int GetOverlayImageIndex(T nodeObj);

        /// <summary>
        /// Setups events etc on <paramref name="nodeObj"/>.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <param name="propertyChangedEventHandler"></param>
        /// <param name="listChangedEventHandler"></param>
        new void NodeAdded(T nodeObj, PropertyChangedEventHandler propertyChangedEventHandler, ListChangedEventHandler listChangedEventHandler);

        /// <summary>
        /// Removes events etc on <paramref name="nodeObj"/>.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <param name="propertyChangedEventHandler"></param>
        /// <param name="listChangedEventHandler"></param>
        new void NodeRemoved(T nodeObj, PropertyChangedEventHandler propertyChangedEventHandler, ListChangedEventHandler listChangedEventHandler);

        /// <summary>
        /// Gets the node object for <paramref name="obj"/> if it exists.
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        new bool TryGetNodeObject(object obj, out T nodeObj);

        /// <summary>
        /// Returns the node object for <paramref name="obj"/>.
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        new T GetNodeObject(object obj);

        /// <summary>
        /// Returns the backing object for <paramref name="nodeObj"/>.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns>Null if no match was found.</returns>
        new object GetObject(T nodeObj);

        /// <summary>
        /// Gets the check state.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        new CheckState GetCheckState(T nodeObj);

        /// <summary>
        /// Determines if the <paramref name="nodeObj"/> is visible as a leaf
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        /// <remarks>
        /// A 'leaf' is a node with no children but maybe a childspot.
        /// </remarks>
        new bool IsLeaf(T nodeObj);

        /// <summary>
        /// True if the <paramref name="nodeObj"/> is enabled, otherwise false.
        /// </summary>
        /// <remarks>
        /// This call will only be executed if the <see cref="IStructureViewControl"/> support this call.
        /// </remarks>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        new bool Enabled(T nodeObj);

        /// <summary>
        /// Called when <paramref name="nodeObj"/> is double clicked.
        /// </summary>
        /// <param name="nodeObj"></param>
        new void OnDoubleClick(T nodeObj);

        /// <summary>
        /// Gets the tooltip text for <paramref name="nodeObj"/>.
        /// </summary>
        /// <param name="nodeObj"></param>
        /// <returns></returns>
        new string GetToolTipText(T nodeObj);

        /// <summary>
        /// Typed counterpart of OnShowContextMenu. The object-typed member should pass nodeObj
        /// through as T so both give the same menu for the same node.
        /// </summary>
        new ISyritiaContextMenu OnShowContextMenu(T nodeObj, ISyritiaContextMenu contextMenu);
    }
}
