/*
 * Names the load operations; no member is zero, so default(LoadDataTypes) has no name.
 */
namespace Draviria.MotorProgrammingUI
{
    public enum LoadDataTypes
    {
        Clear = 3,
        DownLoad = 1,
        UpLoad = 2
    }
}
