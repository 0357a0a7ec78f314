using System;
using System.Windows.Forms;
using System.Drawing;

namespace Syritia.ObjectStoreUI.Views {
	/// <summary>
	/// This class is designed to allow application to decide what to do with a context menu. It was
	/// felt that only the application will know what items should be in the context meu, for example showing 
	/// filter depends on the view mode etc.
	/// To enable context menus, after receiving this event application is expected to call the <see cref="ContextMenuStrip.Show()"/> 
	/// method of the context menu.
	/// </summary>
	[Obsolete] // seems like we really don't want this
	public class ShowContextMenuEventArgs : EventArgs {

		/// <summary>
		/// All three values are fixed at construction. Handlers can read them but cannot redirect
		/// the menu through this object.
		/// </summary>
		private object currentObject;
		private Control control;
		private Point position;

		/// <summary>
		/// Tells the application what the system believes the context to be. Very useful if
		/// application want to show details about the thing the context menu is for.
		/// </summary>
		public object CurrentObject {
			get { return currentObject; }
		}

		/// <summary>
		/// The control on which the context menu was shown.
		/// </summary>
		public Control CurrentControl {
			get { return control; }
		}

		/// <summary>  
		/// The Screen coordinates of where the context menu should be shown.
		/// </summary> 
		/// <remarks>  
		/// If passed to a context meny's show method the position will be correct; it is
		/// the same coordinates as expected by that method if no control is passed.
		/// </remarks>
		public Point Position {
			// The point is in screen coordinates, not relative to CurrentControl. Use
			// PointToClient on that control before passing it to anything expecting client
			// coordinates.
			get { return position; }
		}

		/// <summary>
		/// Initialises an instance of <see cref="ShowContextMenuEventArgs"/>
		/// </summary>
		/// <param name="currentObject">what the current context is</param>
		/// <param name="control">control to which the menu should be shown</param>
		/// <param name="position">position to show the context menu</param>
		public ShowContextMenuEventArgs(object currentObject, Control control, Point position) {
			// Arguments are stored as given, with no checks. Handlers should be prepared for a
			// null object or control.
			this.currentObject = currentObject;
			this.control = control;
			this.position = position;
		}
	}
}
