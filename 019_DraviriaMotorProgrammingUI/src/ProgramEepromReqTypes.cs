/*
 * Names the EEPROM request kinds; EepromLoad is zero and so is the default value.
 */
namespace Draviria.MotorProgrammingUI
{
    public enum ProgramEepromReqTypes
    {
        EepromClear = 2,
        EepromLoad = 0,
        EepromSave = 1
    }
}
