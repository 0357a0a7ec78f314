/*
 * Holds only an empty class with a private constructor, so it cannot be instantiated.
 */
namespace Syritia.ObjectStoreUI.Commands;

class NamespaceDoc
{
    private NamespaceDoc() { }
}
