using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStoreUI.StructureProvider;

namespace Draviria.IntegrationUI
{
	/// <summary>
	/// The structure that ProjectTreeView shows (the program's configuration names it for the project view): the
	/// objects themselves as nodes, the project's contents under the project, the objects of each composition under
	/// their holder, each named by its DisplayName.
	/// </summary>
	public class ProjectStructureProvider : StructureProvider<object>
	{
		public override bool TryGetNodeObject(object obj, out object nodeObj)
		{
			nodeObj = obj;
			return obj != null;
		}

		public override IList<object> GetChildren(object nodeObj)
		{
			List<object> children = new List<object>();
			IDomainProject project = nodeObj as IDomainProject;
			IDomainObject domainObject = nodeObj as IDomainObject;
			if (project != null)
			{
				children.AddRange(project.Contents);
			}
			else if (domainObject != null)
			{
				foreach (PropertyInfo property in domainObject.InterfaceType.GetProperties())
				{
					object value = property.IsDefined(typeof(CompositionAttribute), true) ? property.GetValue(nodeObj, null) : null;
					if (value is IDomainObject)
					{
						children.Add(value);
					}
					else if (value is IEnumerable && !(value is string))
					{
						foreach (object child in (IEnumerable)value)
						{
							children.Add(child);
						}
					}
				}
			}
			return children;
		}

		public override string GetDisplayName(object nodeObj)
		{
			PropertyInfo property = nodeObj.GetType().GetProperty("DisplayName");
			return property == null ? nodeObj.ToString() : (string)property.GetValue(nodeObj, null);
		}
	}
}
