/*
 * Adds the two top-level domain objects a new project needs to the working project: a
 * configuration data object and a monitor collection data object, both created through the object
 * store's domain object manager. Execution fails with a traced InvalidOperationException when the
 * manager is missing, and does nothing when there is no working project.
 */
using System;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Draviria.IntegrationDomain;

namespace Draviria.Integration.Commands
{
    /// <summary>
    /// Command "新規プロジェクト" in "CommandManager.conf".
    /// </summary>
    public class CreateNewProjectCommand : CommandBase
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="CreateNewProjectCommand"/> class.
        /// </summary>
        public CreateNewProjectCommand(IObjectStore objectStore)
            : base(objectStore)
        {
        }

        /// <summary>
        /// Gets the name of the command.
        /// </summary>
        public override string CommandName
        {
            get
            {
                // Fixed name that identifies this command; it is the same for every instance.
                return "CreateNewProject";
            }
        }

        /// <summary>
        /// Create command-related objects.
        /// </summary>
        protected override void DoExecute()
        {
            IDomainObjectManager dom = ObjectStore.DomainObjectManager;
            // A missing manager is treated as a setup error, and the message is traced before
            // throwing so it is logged even if the caller catches the exception.
            if (dom == null)
            {
                string message = Properties.Messages.DomainObjectManagerIsNotAvailable;
                Tracing.TraceEventError(Tracing.TraceID.CreateNewProjectCommand,
                    message);
                throw new InvalidOperationException(message);
            }

            IDomainProject project = dom.WorkingProject;
            // Without a working project there is nowhere to add the objects, so the command
            // returns without error.
            if (project != null)
            {
                IConfigurationData configurationData
                    = (IConfigurationData)
                    dom.CreateDomainObject(typeof(IConfigurationData));
                // Each object is null-checked on its own, so if one creation yields null the other
                // object is still added.
                if (configurationData != null)
                {
                    project.Contents.Add(configurationData);
                }

                IMonitorCollectionData monitorColectionData
                   = (IMonitorCollectionData)
                   dom.CreateDomainObject(typeof(IMonitorCollectionData));
                if (monitorColectionData != null)
                {
                    project.Contents.Add(monitorColectionData);
                }
            }
        }
    }
}
