/*
 * Looks up the localized application name through an ICommonResourceService2 obtained from a
 * service provider. The service is cached in a static field shared by all instances. The first
 * provider that yields it fills the cache, and later providers are ignored. Without a service,
 * ApplicationName returns an empty string.
 */
using System;
using System.Text;
using System.Globalization;
using Syritia.Components;

namespace Draviria.Integration
{
	class CommonResources
	{
		//=======================================================
		// private variables.
		//=======================================================
		private const string ResourceIdApplicationName = "ApplicationName@Draviria.Resources.Strings";		// アプリケーション名
		
		//=======================================================
		// private static variables.
		//=======================================================
		private static ICommonResourceService2 mCommonResourceService;


		//=======================================================
		/// <summary>
		/// CommonResourcesのコンストラクタ
		/// </summary>
		/// <param name="serviceProvider"></param>
		//=======================================================
		public CommonResources( IServiceProvider serviceProvider )
		{
			// The return value is discarded; the call runs only to fill the static cache.
			GetCommonResourceService( serviceProvider );
		}


		//=======================================================
		/// <summary>
		/// 文字リソースから「アプリケーション名」を取得する。
		/// @Draviria.Resources.Strings.StringsResources
		/// 内の文字リソースを取得し、returnする。
		/// </summary>
		//=======================================================
		#region 　Property
		public string ApplicationName
		{
			get
			{
				if ( mCommonResourceService == null )
				{
					return string.Empty;
				}

				// The culture is read at each access, so a UI culture change applies to the next
				// lookup.
				return mCommonResourceService.GetString(ResourceIdApplicationName, CultureInfo.CurrentUICulture);
			}
		}
		#endregion


		//=======================================================
		// 文字リソースから「アプリケーション名」を取得する。
		//=======================================================
		public static string GetApplicationName(IServiceProvider serviceProvider)
		{
			CommonResources cr = new CommonResources(serviceProvider);
			return cr.ApplicationName;
		}


		//=======================================================
		/// <summary>
		/// GetCommonResourceService
		/// </summary>
		/// <param name="serviceProvider"></param>
		/// <returns></returns>
		//=======================================================
		private static ICommonResourceService2 GetCommonResourceService(IServiceProvider serviceProvider)
		{
			// Once cached, the service is never replaced. If the provider returns null, the field
			// stays null and a later call retries.
			if (mCommonResourceService == null && serviceProvider != null)
			{
				// The explicit cast throws InvalidCastException if the provider returns an object
				// that does not implement the interface.
				mCommonResourceService = (ICommonResourceService2)serviceProvider.GetService(typeof(ICommonResourceService2));
			}

			return mCommonResourceService;
		}
	}
}
