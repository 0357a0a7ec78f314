/*
 * Names the breakpoint request kinds, numbered 1 to 3, so zero has no member.
 */
namespace Draviria.MotorProgrammingUI
{
    public enum ProgramBreakPointReqTypes
    {
        BreakPointCancel = 2,
        BreakPointGet = 3,
        BreakPointSet = 1
    }
}
