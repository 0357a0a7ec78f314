namespace Syritia.ObjectStoreUI
{
	/// <summary>
	/// Class that documents the namespace.
	/// </summary>
	/// <devdoc>
	/// This prevents the "missing doc comment" warning.
	/// </devdoc>
	class NamespaceDoc
	{
		/// <summary>
		/// Don't allow instance creation.
		/// </summary>
		private NamespaceDoc()
		{
		}
	}
}
