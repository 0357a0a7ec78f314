using Draviria.SafetyUI.resources;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// Texts of TextId from the resource assembly Draviria.SafetyUIresources. Its keys are the
    /// ids without the kind letter of messages: M001Q -> M001, M0036E -> M0036, G010 -> G010.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public static class ResourceTextMapping
    {
        public static string GetText(TextId id)
        {
            if (id == TextId.Unspecified) return "";
            string key = id.ToString();
            if (key.StartsWith("M") && char.IsLetter(key[key.Length - 1]))
            {
                key = key.Substring(0, key.Length - 1);
            }
            string text = ResourceAccess.GetMessageString(key);
            return text ?? key;
        }
    }
}
