// Stand-in for the host framework "Syritia" (not in the repo): creates the configured components, sites them,
// hands out services and raises the start and end events.
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Syritia.Components
{
	public class SyritiaComponentFramework : IComponentFramework, IServiceProvider
	{
		public delegate void UnexpectedExceptionEventHandler(object sender, UnexpectedExceptionEventArgs e);

		public class UnexpectedExceptionEventArgs : EventArgs
		{
			public UnexpectedExceptionEventArgs(Exception exception, string message) { Exception = exception; Message = message; }
			public Exception Exception { get; private set; }
			public string Message { get; private set; }
		}

		public event EventHandler StartupCompleting;
		public event EventHandler StartupCompleted;
		public event CancelEventHandler Terminating;
		public event EventHandler Terminated;
		public event UnexpectedExceptionEventHandler UnexpectedException;

		private readonly List<SyritiaComponent> components = new List<SyritiaComponent>();
		private readonly Dictionary<Type, object> services = new Dictionary<Type, object>();
		[ThreadStatic] private static List<Type> resolving;

		public SyritiaComponentFramework(string configurationFile)
		{
			services[typeof(IComponentFramework)] = this;
			services[typeof(ISyritiaConfigurationService)] = new XmlConfigurationService(configurationFile);
			services[typeof(ICommonResourceService2)] = new CommonResourceService();
		}

		public ISyritiaConfigurationService ConfigurationService
		{
			get { return (ISyritiaConfigurationService)services[typeof(ISyritiaConfigurationService)]; }
		}

		public IList<SyritiaComponent> Components
		{
			get { return components.AsReadOnly(); }
		}

		/// <summary>Creates and initializes the components that configuration section "Syritia.Components" names.</summary>
		public void Startup()
		{
			var list = ConfigurationService.ReadConfiguration("Syritia.Components") as ComponentsConfiguration;
			foreach (string typeName in list == null ? new string[0] : list.Components)
			{
				try
				{
					AddComponent((SyritiaComponent)Activator.CreateInstance(Type.GetType(typeName, true)));
				}
				catch (Exception e)
				{
					OnUnexpectedException(e, "The component " + typeName + " could not be started: " + e.Message);
				}
			}
			OnEvent(StartupCompleting);
			OnEvent(StartupCompleted);
		}

		public void AddComponent(SyritiaComponent component)
		{
			component.Site = new ComponentSite(this, component);
			components.Add(component);
			// A component that could not be started is not kept: its commands and services would fail later.
			try { component.Initialize(); }
			catch { components.Remove(component); throw; }
		}

		/// <summary>
		/// Asks the components whether the program may end, the last created first (those that build on others
		/// ask before those they build on close anything); false when one cancels.
		/// </summary>
		public bool Terminate()
		{
			var e = new CancelEventArgs();
			Delegate[] handlers = Terminating == null ? new Delegate[0] : Terminating.GetInvocationList();
			for (int i = handlers.Length - 1; i >= 0 && !e.Cancel; i--) ((CancelEventHandler)handlers[i])(this, e);
			if (e.Cancel) return false;
			OnEvent(Terminated);
			return true;
		}

		public void OnUnexpectedException(Exception exception, string message)
		{
			if (UnexpectedException == null) throw exception;
			UnexpectedException(this, new UnexpectedExceptionEventArgs(exception, message));
		}

		private void OnEvent(EventHandler handler)
		{
			if (handler != null) handler(this, EventArgs.Empty);
		}

		public SyritiaComponent GetComponent(string typeName)
		{
			return components.Find(c => c.GetType().FullName == typeName);
		}

		public void AddService(Type type, object service)
		{
			services[type] = service;
		}

		/// <summary>A registered service, else the first component of that type or that serves it.</summary>
		public object GetService(Type serviceType)
		{
			object service;
			if (services.TryGetValue(serviceType, out service)) return service;
			service = components.Find(serviceType.IsInstanceOfType);
			if (service != null) return service;
			if (resolving == null) resolving = new List<Type>();
			if (resolving.Contains(serviceType)) return null;
			resolving.Add(serviceType);
			try
			{
				foreach (SyritiaComponent c in components)
				{
					var provider = c as IServiceProvider;
					service = provider == null ? null : provider.GetService(serviceType);
					if (service != null) return service;
				}
				return null;
			}
			finally { resolving.Remove(serviceType); }
		}

		private class ComponentSite : ISite
		{
			private readonly SyritiaComponentFramework framework;
			public ComponentSite(SyritiaComponentFramework framework, IComponent component) { this.framework = framework; Component = component; }
			public IComponent Component { get; private set; }
			public IContainer Container { get { return null; } }
			public bool DesignMode { get { return false; } }
			public string Name { get; set; }
			public object GetService(Type serviceType) { return framework.GetService(serviceType); }
		}
	}
}
