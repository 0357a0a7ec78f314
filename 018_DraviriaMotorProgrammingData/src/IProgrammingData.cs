// Written from the callers (019 ProgrammingEditor, SetProgrammingValueCommand) and the classes that implement them.
using System.Collections.Generic;
using Syritia.ObjectStore.DomainObjects;
using Draviria.IntegrationDomain;

namespace Draviria.MotorProgrammingData
{
    /// <summary>A drive program kept in the project.</summary>
    public interface IProgrammingData : IProgramData
    {
        [Composition()]
        IList<IProgrammingRowData> Rows { get; }
    }

    /// <summary>One row of a drive program.</summary>
    public interface IProgrammingRowData : IDomainObject
    {
        [Persistent()]
        string UserData { get; set; }
    }
}
