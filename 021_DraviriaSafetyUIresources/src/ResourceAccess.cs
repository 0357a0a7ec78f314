/*
 * Looks up localized message text by resource id.
 */
namespace Draviria.SafetyUI.resources {
	public static class ResourceAccess {
		public static string GetMessageString(string id) {
			// Returns null when no resource matches the id.
			return Properties.Messages.ResourceManager.GetString(id, Properties.Messages.Culture);
		}
	}
}
