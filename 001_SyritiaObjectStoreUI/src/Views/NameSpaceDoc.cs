namespace Syritia.ObjectStoreUI.Views {
	internal class NamespaceDoc {
		/// <summary>
		/// Private constructor keeps the type from ever being instantiated.
		/// </summary>
		private NamespaceDoc() { } // hide ctor forever.
	}
}
