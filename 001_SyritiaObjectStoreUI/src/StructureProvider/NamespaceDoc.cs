/// <summary>
/// Define the <see cref="Syritia.ObjectStoreUI.StructureProvider"/> namespace.
/// </summary>
namespace Syritia.ObjectStoreUI.StructureProvider
{
    /// <summary>
    /// Holds the namespace summary; the private constructor prevents instances.
    /// </summary>
    class NamespaceDoc
    {
        private NamespaceDoc()
        {
        }
    }
}
