namespace Draviria.Inverter
{
    /// <summary>
    /// The drive models, one bit each (moved here from 014's Const.vb so that the interface can
    /// name it; 014 keeps using it as Draviria.Inverter.InvType).
    /// </summary>
    [System.Flags]
    public enum InvType
    {
        WJ200 = 0x1,
        SJ700 = 0x2,
        L700 = 0x4,
        SJ700B = 0x8,
        X200 = 0x10,
        NES1 = 0x20,
        SJ700D = 0x40,
        SJH700 = 0x80,
        WL200 = 0x100,
        SJP1 = 0x200,
        NES1V2 = 0x400,
        WJC1 = 0x800,
        Unspecified = 0
    }
}
