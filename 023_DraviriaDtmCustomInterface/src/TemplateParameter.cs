using System;

namespace Draviria.DtmCustomInterface
{
    /// <summary>One parameter of a user template as the DTM shows it: value text and number, unit, range, choices, quality.</summary>
    [Serializable]
    public struct TemplateParameter
    {
        public string ID;
        public string Name;
        public string Unit;
        public string DefaultValue;
        public string UserSettingValue;
        public string Range;
        public TemplateParameterDataType DataType;
        public string TemplateValue;
        public double TemplateValueNumber;
        public TemplateParameterValueQuality Quality;
        public bool WriteEnable;
        public string[] SelectableItems;
    }

    public enum TemplateParameterDataType
    {
        String,
        List,
        NUMERICAL,
    }

    public enum TemplateParameterValueQuality
    {
        OK,
        Valid,
        Invalid,
        Suspect,
        Error,
        OUT_OF_RANGE,
        NO_EFFECTIVE_DATA,
        NOT_CONFIRMED,
        INVALID_DATA,
    }
}
