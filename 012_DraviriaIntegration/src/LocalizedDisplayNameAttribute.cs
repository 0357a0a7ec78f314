using System.Text;
using System.ComponentModel;

namespace Draviria.Integration
{
    /// <summary>
    /// Represents localized display name.
    /// </summary>
    public class LocalizedDisplayNameAttribute : DisplayNameAttribute
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="LocalizedDisplayNameAttribute"/> class.
        /// </summary>
        public LocalizedDisplayNameAttribute()
            : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="LocalizedDisplayNameAttribute"/> class.
        /// </summary>
        /// <param name="displayName">Display name in English.</param>
        public LocalizedDisplayNameAttribute(string displayName)
            : base(displayName)
        {
        }

        /// <summary>
        /// Gets the display name for a property, event, or public void method that takes no arguments stored in this attribute.
        /// </summary>
        /// <returns>The display name.</returns>
        public override string DisplayName
        {
            get
            {
                // If a translated names exists in DisplayName.resx, return translated name.
                // Otherwise, return original back to invoker.
                string returnString;
                // The English name passed to the attribute is also used as the resource key in
                // DisplayNames.
                string displayName = base.DisplayName;
                try
                {
                    // A resource lookup that throws or returns null falls back to the untranslated
                    // name, so this getter never returns null because of a missing translation.
                    returnString =  Properties.DisplayNames.ResourceManager.GetString(displayName, Properties.DisplayNames.Culture);
                }
                catch
                {
                    returnString = displayName;
                }
                if (returnString == null)
                {
                    returnString = displayName;
                }
                return returnString;
            }
        }
    }
}
