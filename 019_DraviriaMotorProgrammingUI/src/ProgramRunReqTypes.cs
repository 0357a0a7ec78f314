/*
 * Names the program run requests, numbered 0 to 6; ProgramStop is zero, so it is the default.
 */
namespace Draviria.MotorProgrammingUI
{
    public enum ProgramRunReqTypes
    {
        ProgramContinue = 2,
        ProgramRun = 1,
        ProgramSingleStep = 3,
        ProgramStepOut = 5,
        ProgramStepOver = 4,
        ProgramStop = 0,
        ProgramStopCheck = 6
    }
}
