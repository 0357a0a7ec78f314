using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;
using Syritia.UIFramework;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI
{
	/// <summary>
	/// A command base class for working with an ObjectStore. Provides
	/// handy protected properties for accessing often-used objects.
	/// </summary>
	public abstract class ObjectStoreUICommand : Command
	{
		#region Members
		/// <summary>
		/// A reference back to the ObjectStoreUI service.
		/// </summary>
		private IObjectStoreUI service;

		#endregion

		#region Constructors

		/// <summary>
		/// Protected constructor called by derived classes.
		/// </summary>
		/// <param name="service">
		/// The ObjectStoreUI service to use for the command.
		/// </param>
		protected ObjectStoreUICommand(IObjectStoreUI service)
		{
			// Both the service and its object store are required up front, because every property
			// below reads service.ObjectStore without a further null check.
			if (service == null)
				throw new ArgumentNullException("service");

			if (service.ObjectStore == null)
				throw new ArgumentException("IObjectStore service is null.", "service");

			// Only the service is stored; the object store, solution and registry are read through
			// it on each access, so they always reflect what the service currently holds.
			this.service = service;
		}

		#endregion

		#region Properties

		/// <summary>
		/// The ObjectStoreUI service.
		/// </summary>
		public IObjectStoreUI Service
		{
			get { return service; }
		}

		/// <summary>
		/// The ObjectStore this object belongs to.
		/// </summary>
		public IObjectStore ObjectStore
		{
			get { return service.ObjectStore; }
		}

		/// <summary>
		/// The solution we are using.
		/// </summary>
		public ISolution Solution
		{
			get { return service.ObjectStore.Solution; }
		}

		/// <summary>
		/// The current catalog registry
		/// </summary>
		public ICatalogRegistry CatalogRegistry
		{
			get { return service.ObjectStore.CatalogRegistry; }
		}

		/// <summary>
		/// Retrieves the object currently selected in the UI.
		/// </summary>
		public object SelectedObject
		{
			get { return service.UIFramework.GetContext("Syritia.UIFramework.SelectedObject").Value; }
		}

		/// <summary>
		/// Retrieves the Catalog currently selected in the UI.
		/// </summary>
		public ICatalog SelectedCatalog
		{
			get { return service.UIFramework.GetContext("Syritia.ObjectStore.SelectedCatalog").Value as ICatalog; }
		}

		/// <summary>
		/// Retrieves the Project currently selected in the UI.
		/// </summary>
		public IProject SelectedProject
		{
			// Reads the selected-solution context; the result is null whenever that value is not
			// an IProject.
			get { return service.UIFramework.GetContext("Syritia.ObjectStore.SelectedSolution").Value as IProject; }
		}

		/// <summary>
		/// Retrieves the object currently selected in the UI.
		/// </summary>
		public object SelectedProjectObject
		{
			get { return service.UIFramework.GetContext("Syritia.ObjectStore.SelectedSolutionObject").Value; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Conveience helper method for retrieving a list of selected objects.
		/// </summary>
		/// <param name="objects">
		/// The list to add any IObject items.
		/// </param>
		/// <param name="associations">
		/// The list to add any IAssociationRoleObject items.
		/// </param>
		/// <remarks>
		/// This method doesn't assume to know how things are hooked up in the
		/// UI to retrieve a selection. This method should know how to query
		/// the ISelectedObject context that most UIs use. However, you could
		/// be querying some other context for the selection objects, and if
		/// so you will need to override this method and find the selected
		/// objects as best you know how (subclassing from ObjectStoreUICommand
		/// should enable that access.
		/// </remarks>
		protected void GetSelectedObjects(List<IObject> objects, List<IAssociationRoleObject> associations)
		{
			// Here the local name service stands for the selection context, not the ObjectStoreUI
			// service field. When the selected value implements ISelectedObject, its single
			// SelectedObject takes precedence over the SelectedObjects collection; otherwise the
			// raw selected value is classified directly.
			ISelectedObject service = SelectedObject as ISelectedObject;
			if (service != null)
			{
				if (service.SelectedObject != null)
				{
					object selectedObject = service.SelectedObject;

					IObject storeObject = selectedObject as IObject;
					if (storeObject != null)
						objects.Add(storeObject);
					else
					{
						IAssociationRoleObject association = selectedObject as IAssociationRoleObject;
						if (association != null)
							associations.Add(association);
					}
				}
				else
				{
					// Items that are neither IObject nor IAssociationRoleObject are skipped
					// silently. Both lists are only appended to, never cleared, so anything
					// already in them is kept.
					foreach (object item in service.SelectedObjects)
					{
						IObject storeObject = item as IObject;
						if (storeObject != null)
							objects.Add(storeObject);
						else
						{
							IAssociationRoleObject association = item as IAssociationRoleObject;
							if (association != null)
								associations.Add(association);
						}
					}
				}
			}
			else
			{
				object selectedObject = SelectedObject;
				
				IObject storeObject = selectedObject as IObject;
				if (storeObject != null)
					objects.Add(storeObject);
				else
				{
					IAssociationRoleObject association = selectedObject as IAssociationRoleObject;
					if (association != null)
						associations.Add(association);
				}
			}
		}

		/// <summary>
		/// Conveience helper method for retrieving a list of selected objects.
		/// </summary>
		protected IObject[] GetSelectedObjects()
		{
			// Same selection rules as the overload above, but association-role objects are
			// dropped; with nothing usable selected the result is an empty array, never null.
			List<IObject> objects = new List<IObject>();

			ISelectedObject service = SelectedObject as ISelectedObject;
			if (service != null)
			{
				if (service.SelectedObject != null)
				{
					object selectedObject = service.SelectedObject;

					IObject storeObject = selectedObject as IObject;
					if (storeObject != null)
						objects.Add(storeObject);
				}
				else
				{
					foreach (object item in service.SelectedObjects)
					{
						IObject storeObject = item as IObject;
						if (storeObject != null)
							objects.Add(storeObject);
					}
				}
			}
			else
			{
				object selectedObject = SelectedObject;

				IObject storeObject = selectedObject as IObject;
				if (storeObject != null)
					objects.Add(storeObject);
			}

			return objects.ToArray();
		}

		/// <summary>
		/// Converts any relative paths into rooted paths - based on the
		/// application start up folder.
		/// </summary>
		/// <param name="path">The path to root.</param>
		/// <returns></returns>
		protected static string GetRootedPath(string path)
		{
			// A null or empty path yields the current working directory, while relative paths are
			// resolved against the startup folder; the two need not be the same folder.
			if (string.IsNullOrEmpty(path))
				return Environment.CurrentDirectory;

			// GetFullPath also collapses ".." segments, so ..\data with a startup folder of C:\App
			// becomes C:\data.
			if (!Path.IsPathRooted(path))
				path = Path.GetFullPath(Path.Combine(Application.StartupPath, path));

			return path;
		}

		/// <summary>
		/// Default error handling. Writes error information to the message
		/// pump.
		/// </summary>
		/// <param name="format">
		/// The format of the error to submit.
		/// </param>
		/// <param name="exc">
		/// The exception to submit.
		/// </param>
		/// <param name="args">
		/// Any additional arguments to give the error.
		/// </param>
		protected void WriteError(string format, Exception exc, params object[] args)
		{
			// Messages are dropped without notice when no message handler is registered.
			IMessageHandler handler = service.MessageHandler;
			if (handler != null)
				handler.WriteError(string.Format(format, args), exc);
		}

		/// <summary>
		/// Writes a message to the message pump window.
		/// </summary>
		/// <param name="format">
		/// The format of the error to submit.
		/// </param>
		/// <param name="args">
		/// Any additional arguments to give the error.
		/// </param>
		protected void WriteError(string format, params object[] args)
		{
			// Braces in format must match args, or string.Format throws a FormatException before
			// anything is written.
			IMessageHandler handler = service.MessageHandler;
			if (handler != null)
				handler.WriteError(string.Format(format, args));
		}

		/// <summary>
		/// Writes a message to the message pump window.
		/// </summary>
		/// <param name="message">The message to submit.</param>
		protected void WriteError(string message)
		{
			// The message is passed through unformatted, so any braces in it are kept literally.
			IMessageHandler handler = service.MessageHandler;
			if (handler != null)
				handler.WriteError(message);
		}

		/// <summary>
		/// Writes a informational message to the message pump window.
		/// </summary>
		/// <param name="format">
		/// The format of the error to submit.
		/// </param>
		/// <param name="args">
		/// Any additional arguments to give the error.
		/// </param>
		protected void WriteInfo(string format, params object[] args)
		{
			IMessageHandler handler = service.MessageHandler;
			if (handler != null)
				handler.WriteInformation(string.Format(format, args));
		}

		#endregion
	}
}
