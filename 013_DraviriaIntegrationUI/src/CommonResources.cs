/*
 * Fetches an application name string and several icons from an ICommonResourceService2 supplied by
 * a service provider, giving an empty string or null when no such service is found. The service is
 * cached in a static field on its first successful lookup, so every instance and static helper
 * shares it and later providers are ignored. Each static Get method builds a throwaway instance
 * only to trigger that lookup, then reads one property.
 */
using Syritia.Components;
using System.Drawing;
using System.Globalization;

namespace Draviria.IntegrationUI
{
	internal class CommonResources
	{
		#region Constructors

		/// <summary>
		/// Only primes the shared static cache; the returned service is discarded, and a null
		/// provider leaves the cache unchanged.
		/// </summary>
		public CommonResources(System.IServiceProvider serviceProvider)
		{
			GetCommonResourceService(serviceProvider);
		}

		#endregion

		#region Properties

		public string ApplicationName
        {
            get
            {
                // Looked up in the current UI culture, so the text can differ if that culture
                // changes between calls.
                return (null == mCommonResourceService) ?
                    string.Empty : mCommonResourceService.GetString(ResourceIdApplicationName, CultureInfo.CurrentUICulture);
            }
        }

		public Icon ErrorIcon
		{
            // Each icon getter asks the service on every access; nothing here stores the icon.
            get { return (null == mCommonResourceService) ? null : mCommonResourceService.GetIcon(ResourceIdErrorIcon); }
        }

        public Icon WarningIcon
        {
            get { return (null == mCommonResourceService) ? null : mCommonResourceService.GetIcon(ResourceIdWarningIcon); }
        }

        public Icon ClosedFolderIcon
        {
            get { return (null == mCommonResourceService) ? null : mCommonResourceService.GetIcon(ResourceIdClosedFolderIcon); }
        }

        public Icon OpenFolderIcon
        {
            get { return (null == mCommonResourceService) ? null : mCommonResourceService.GetIcon(ResourceIdOpenFolderIcon); }
        }

		#endregion

		#region Static methods

		public static string GetApplicationName(System.IServiceProvider serviceProvider)
		{
			CommonResources resources = new CommonResources(serviceProvider);

			return resources.ApplicationName;
		}

		public static Icon GetErrorIcon(System.IServiceProvider serviceProvider)
		{
			CommonResources resources = new CommonResources(serviceProvider);

			return resources.ErrorIcon;
		}

        public static Icon GetWarningIcon(System.IServiceProvider serviceProvider)
        {
            CommonResources resources = new CommonResources(serviceProvider);

            return resources.WarningIcon;
        }

        public static Icon GetClosedFolderIcon(System.IServiceProvider serviceProvider)
        {
            CommonResources resources = new CommonResources(serviceProvider);

            return resources.ClosedFolderIcon;
        }

        public static Icon GetOpenFolderIcon(System.IServiceProvider serviceProvider)
        {
            CommonResources resources = new CommonResources(serviceProvider);

            return resources.OpenFolderIcon;
        }
		#endregion

		#region Private

        /// <summary>
        /// Queries the provider only while the cache is empty; if GetService returns null the field
        /// stays null, so a later call with a provider tries again.
        /// </summary>
        private static ICommonResourceService2 GetCommonResourceService(System.IServiceProvider serviceProvider)
        {
            if (null == mCommonResourceService && null != serviceProvider)
            {
                mCommonResourceService = (ICommonResourceService2)serviceProvider.GetService(typeof(ICommonResourceService2));
            }

            return mCommonResourceService;
        }
		#endregion

		#region Fields

		/// <summary>
		/// Static, so it is shared by all instances and kept for the life of the type.
		/// </summary>
		private static ICommonResourceService2 mCommonResourceService = null;

		#endregion

		#region Resource ID constants

		/// <summary>
		/// Each ID is passed to the service exactly as written, so editing the text changes which
		/// resource is fetched.
		/// </summary>
		const string ResourceIdApplicationName = "ApplicationName@Draviria.Resources.Strings";
		const string ResourceIdErrorIcon = "ErrorIcon@CommonResources.IconsAndImages";
		const string ResourceIdWarningIcon = "Warning1Icon@CommonResources.IconsAndImages";
		const string ResourceIdClosedFolderIcon = "ClosedFolderIcon@CommonResources.IconsAndImages";
		const string ResourceIdOpenFolderIcon = "OpenFolderIcon@CommonResources.IconsAndImages";

		#endregion

	}
}
