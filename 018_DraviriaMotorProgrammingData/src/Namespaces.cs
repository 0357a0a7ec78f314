// Empty namespace for the unused `using Syritia.ObjectStore.Model.Design;` in ProgrammingData.cs and
// ProgrammingRowData.cs: the host framework's stand-in has no such namespace and nothing is taken from it.
namespace Syritia.ObjectStore.Model.Design
{
}
