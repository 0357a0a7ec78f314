namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// How a parameter value is shown.
    /// </summary>
    public enum DisplayKindType
    {
        /// <summary>
        /// SignedValue and UnsignedValue are numeric. The menu kinds list choices, and Menu labels
        /// are prefixed with their number.
        /// </summary>
        SignedValue = 0,
        UnsignedValue = 1,
        Menu = 2,
        MenuOnly = 3
    }
}
