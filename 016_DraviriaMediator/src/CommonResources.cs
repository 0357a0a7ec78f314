/*
 * Looks up the application name through a resource service found on a component's site, and caches
 * that service in a static field shared by every caller.
 */
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Windows.Forms;
using Syritia.Components;

namespace Draviria.Mediator
{
    static class CommonResources
    {
        public static string GetApplicationName(System.ComponentModel.Component component)
        {
            ICommonResourceService2 service = GetCommonResourceService(component);
            // Without a service the name is an empty string, not null.
            string name = service == null ? string.Empty :
                service.GetString("ApplicationName@Draviria.Resources.Strings", System.Globalization.CultureInfo.CurrentUICulture);
            return name;
        }

        private static ICommonResourceService2 GetCommonResourceService(System.ComponentModel.Component component)
        {
            // The lookup repeats only while nothing is cached. Once a site yields a service, later
            // calls ignore their component argument. A null component or site leaves the cache
            // empty, so the next call tries again.
            if (mCommonResourceService == null)
            {
                System.ComponentModel.ISite site = component == null ? null : component.Site;
                if (site != null)
                {
                    mCommonResourceService = (ICommonResourceService2)site.GetService(typeof(ICommonResourceService2));
                }
            }
            return mCommonResourceService;
        }

        private static ICommonResourceService2 mCommonResourceService;
    }
}
