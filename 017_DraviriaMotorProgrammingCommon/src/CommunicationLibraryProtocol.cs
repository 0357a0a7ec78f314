// Empty namespace for the unused `using Draviria.CommunicationLibrary.Protocol;` in ProgrammingCommon.Compile.cs.
// No type from it is used here; the real namespace lives in another assembly not in this repo.
namespace Draviria.CommunicationLibrary.Protocol
{
}
