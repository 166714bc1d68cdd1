// Stand-in of the framework assembly that the module's base control derives from.
using System.Globalization;

namespace Welnovel.DNN.Modules.DMX.Framework
{
	public class ModuleBase : DotNetNuke.Entities.Modules.PortalModuleBase
	{
		// The culture of the request, which web.config's globalization culture="auto" sets.
		public CultureInfo Locale { get { return CultureInfo.CurrentCulture; } }
	}
}
