/*
 * Supplies module controls with a settings object that is loaded lazily, taken from the cache when
 * present, or else built and cached.
 */
using DotNetNuke.Entities.Users;

namespace Welnovel.DNN.Modules.DMX.CatShortlist.Controls
{
	public class PortalModuleBase : Welnovel.DNN.Modules.DMX.Framework.ModuleBase
	{
		private ModuleSettings _settings;

		public PortalModuleBase():base()
		{
		}

		public ModuleSettings AddonSettings
		{
			get
			{
				if (this._settings == null)
				{
					// The key is built from both module and portal ids, so module 5 in portal 0
					// uses "Settings4Module5inPortal0".
					string key = "Settings4Module" + this.ModuleId.ToString() + "inPortal" + this.PortalId.ToString();
					try
					{
						// If the cast throws, _settings stays null and a new object is built
						// below.
						this._settings = (ModuleSettings)this.Cache[key];
					}
					catch
					{
					}
					if (this._settings == null)
					{
						this._settings = new ModuleSettings(this.ModuleId, this.PortalId);
						this.Cache.Insert(key, this._settings);
					}
				}
				return this._settings;
			}
			set
			{
				this._settings = value;
			}
		}
	}
}
