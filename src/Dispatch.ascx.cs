namespace Welnovel.DNN.Modules.DMX.CatShortlist
{
	///<summary>
	///	The module's view: loads the display template that the ControlToLoad setting names
	///</summary>
	public class Dispatch : Controls.PortalModuleBase
	{
		protected override void OnInit(System.EventArgs e)
		{
			base.OnInit(e);
			try
			{
				var template = (DotNetNuke.Entities.Modules.PortalModuleBase)LoadControl(AddonSettings.ControlToLoad);
				template.ModuleConfiguration = ModuleConfiguration;
				Controls.Add(template);
			}
			catch (System.Exception exc)
			{
				//Module failed to load
				DotNetNuke.Services.Exceptions.Exceptions.ProcessModuleLoadException(this, exc);
			}
		}
	}
}
