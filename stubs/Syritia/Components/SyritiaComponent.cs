// Stand-in for the host framework "Syritia" (not in the repo): the component base class.
using System;
using System.Collections;
using System.ComponentModel;

namespace Syritia.Components
{
	/// <summary>A component created from the program's configuration and sited in the framework.</summary>
	public abstract class SyritiaComponent : Component
	{
		public IComponentFramework ComponentFramework
		{
			get { return Site == null ? null : (IComponentFramework)Site.GetService(typeof(IComponentFramework)); }
		}

		public ISyritiaConfigurationService ConfigurationService
		{
			get { return (ISyritiaConfigurationService)GetService(typeof(ISyritiaConfigurationService)); }
		}

		public virtual void Initialize() { }

		public virtual IEnumerable Commands
		{
			get { return new Command[0]; }
		}

		protected override object GetService(Type service)
		{
			return base.GetService(service);
		}
	}

	public interface IComponentFramework
	{
		event EventHandler StartupCompleting;
		event EventHandler StartupCompleted;
		event CancelEventHandler Terminating;
		event EventHandler Terminated;
		SyritiaComponent GetComponent(string typeName);
	}

	public class ServiceNotFoundException : Exception
	{
		public ServiceNotFoundException(string service) : base("Service not found: " + service) { }
	}
}
