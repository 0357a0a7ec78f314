namespace Syritia.ObjectStoreUI.StructureProvider
{
    /// <summary>
    /// Specifies how an item is moved within a drag'n rag.
    /// </summary>
    public enum InsertMode
    {
        /// <summary>
        /// The insert is to be done as a child node.
        /// </summary>
        Child,

        /// <summary>
        /// The insert is to be done as a sibling node, above the current one.
        /// </summary>
        AboveSibling,

        /// <summary>
        /// The insert is to be done as a sibling node, below the current one.
        /// </summary>
        BelowSibling
    }
}
