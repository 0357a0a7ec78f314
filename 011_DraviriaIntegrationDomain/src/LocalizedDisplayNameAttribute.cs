namespace Draviria.IntegrationDomain
{
    using System.ComponentModel;
    using System.Resources;
    using Draviria.IntegrationDomain.Properties;

    /// <summary>
    /// The class for proper display of the property name of the object of each culture.
    /// </summary>
    public class LocalizedDisplayNameAttribute : DisplayNameAttribute
    {
        /// <summary>
        /// Initializes a new instance of the LocalizedDisplayNameAttribute class.
        /// </summary>
        public LocalizedDisplayNameAttribute()
            : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the LocalizedDisplayNameAttribute class.
        /// </summary>
        /// <param name="displayName">Display names.</param>
        public LocalizedDisplayNameAttribute(string displayName)
            : base(displayName)
        {
        }

        /// <summary>
        /// Gets its display name resources for the current culture object.
        /// </summary>
        public override string DisplayName
        {
            get
            {
                string result;
                // The key passed to the constructor, or the base default when the parameterless
                // constructor was used.
                string original = base.DisplayName;

                try
                {
                    // Looks the key up in the culture set on DisplayNames. A key that is absent
                    // from the resources makes GetString return null rather than throw, so the
                    // catch is not reached in that case.
                    result = DisplayNames.ResourceManager.GetString(original, DisplayNames.Culture);
                }
                catch
                {
                    // Falls back to the raw key only when the lookup throws, for example if the
                    // resources cannot be loaded.
                    result = original;
                }

                return result;
            }
        }
    }
}
