namespace Syritia.ObjectStoreUI.StructureProvider
{
    /// <summary>
    /// Specifies whether only a single item can be selected, multiple items on
    /// the same level or on all levels can be selected within a <see cref="StructureViewControl"/>.
    /// </summary>
    public enum StructureViewSelectionMode
    {
        /// <summary>
        /// Only a single item can be selected.
        /// </summary>
        Single,

        /// <summary>
        /// Multiple items on the same level can be selected.
        /// </summary>
        MultiSelectSameLevel,

        /// <summary>
        /// Multiple items on any level can be selected.
        /// </summary>
        MultiSelectAll
    }
}
