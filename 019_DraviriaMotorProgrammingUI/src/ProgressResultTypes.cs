/*
 * Names the progress states; Error is -1, and Non is zero, so Non is the default.
 */
namespace Draviria.MotorProgrammingUI
{
    public enum ProgressResultTypes
    {
        Canceled = 2,
        Error = -1,
        Finished = 3,
        Non = 0,
        Run = 1
    }
}
