using System;

namespace Draviria.DtmCustomInterface
{
    /// <summary>Header of a user template: its id, name, description, the model it was made for and when it was applied.</summary>
    [Serializable]
    public struct TemplateInfo
    {
        public string ID;
        public string Name;
        public string Description;
        public DateTime AppliedTime;
        public int SuffixNumber;
        public string Model;
        public string Region;
        public string ModelCode;
        public string Version;
        public string FileName;
    }
}
