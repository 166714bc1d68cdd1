// Stand-in of DotNetNuke: the members that the module calls, data in SQLite, and the host page.
using System;
using System.Collections;
using System.Configuration;
using System.Data;
using System.IO;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Mono.Data.Sqlite;
using DotNetNuke.Entities.Modules;
using DotNetNuke.Entities.Portals;
using DotNetNuke.Entities.Users;

namespace DotNetNuke.Entities.Users
{
	public class UserInfo
	{
		public int UserID;
		public bool IsSuperUser;
	}
}

namespace DotNetNuke.Entities.Portals
{
	public class PortalSettings
	{
		public int AdministratorId;
	}
}

namespace DotNetNuke.Entities.Modules
{
	public class ModuleInfo
	{
		public int ModuleID { get; set; }
		public int PortalID { get; set; }
		public int TabID { get; set; }
	}

	public class PortalModuleBase : UserControl
	{
		public ModuleInfo ModuleConfiguration { get; set; }
		public int ModuleId => ModuleConfiguration.ModuleID;
		public int PortalId => ModuleConfiguration.PortalID;
		public int TabId => ModuleConfiguration.TabID;
		/// <summary>
		/// UserInfo and PortalSettings come from the request items that DefaultPage sets, so
		/// outside that page they are null and UserId throws; DotNetNuke looks them up itself.
		/// </summary>
		public UserInfo UserInfo => (UserInfo)Context.Items["UserInfo"];
		public int UserId => UserInfo.UserID;
		public PortalSettings PortalSettings => (PortalSettings)Context.Items["PortalSettings"];
	}

	public class ModuleSettingsBase : PortalModuleBase
	{
		public virtual void LoadSettings() { }
		public virtual void UpdateSettings() { }
	}

	public class ModuleController
	{
		// The site holds one portal, 0.
		public ModuleInfo GetModule(int moduleId, int tabId) => new ModuleInfo { ModuleID = moduleId, TabID = tabId };

		public Hashtable GetModuleSettings(int moduleId)
		{
			var settings = new Hashtable();
			using (var reader = DotNetNuke.Data.DataProvider.Instance().ExecuteSQL("SELECT SettingName, SettingValue FROM ModuleSettings WHERE ModuleID = @p0", moduleId))
				while (reader.Read())
					settings[reader.GetString(0)] = reader.GetString(1);
			return settings;
		}

		public void UpdateModuleSetting(int moduleId, string settingName, string settingValue)
		{
			DotNetNuke.Data.DataProvider.Instance().ExecuteSQL("INSERT OR REPLACE INTO ModuleSettings VALUES (@p0, @p1, @p2)", moduleId, settingName, settingValue).Close();
		}
	}
}

namespace DotNetNuke.Data
{
	public class DataProvider
	{
		/// <summary>
		/// A new provider on each call, where DotNetNuke returns one shared instance; this one
		/// keeps no state.
		/// </summary>
		public static DataProvider Instance() => new DataProvider();

		// Runs the SQL on the site's database, created from App_Data/Setup.sql when it holds no
		// table; the reader closes the connection.
		public IDataReader ExecuteSQL(string sql, params object[] values)
		{
			var connection = new SqliteConnection(ConfigurationManager.ConnectionStrings["SiteSqlServer"].ConnectionString);
			connection.Open();
			var command = connection.CreateCommand();
			command.CommandText = "SELECT count(*) FROM sqlite_master";
			if (Convert.ToInt32(command.ExecuteScalar()) == 0)
			{
				command.CommandText = File.ReadAllText(HttpRuntime.AppDomainAppPath + "App_Data/Setup.sql");
				command.ExecuteNonQuery();
			}
			command.CommandText = sql;
			for (int i = 0; i < values.Length; i++)
				command.Parameters.AddWithValue("@p" + i, values[i]);
			return command.ExecuteReader(CommandBehavior.CloseConnection);
		}
	}
}

namespace DotNetNuke.Common
{
	public static class Globals
	{
		public static DataTable ConvertDataReaderToDataTable(IDataReader reader)
		{
			var table = new DataTable();
			using (reader)
				table.Load(reader);
			return table;
		}
	}
}

namespace DotNetNuke.Services.Exceptions
{
	public static class Exceptions
	{
		/// <summary>
		/// Only swaps the control's content for the message; DotNetNuke also logs the exception.
		/// </summary>
		public static void ProcessModuleLoadException(Control control, Exception exc)
		{
			control.Controls.Clear();
			control.Controls.Add(new LiteralControl("<div class=\"ModuleLoadError\">Error: the module failed to load. " + HttpUtility.HtmlEncode(exc.Message) + "</div>"));
		}
	}
}

namespace DotNetNuke.Framework
{
	// The host page: puts the portal and the signed-in user (the sign-in stand-in takes ?userid=
	// and ?superuser=true) in the request, and loads the module ?mid= into its form: its view, or
	// with ?ctl=Settings its Settings control with an Update button.
	public class DefaultPage : Page
	{
		private PortalModuleBase module;

		protected override void OnInit(EventArgs e)
		{
			base.OnInit(e);
			Context.Items["PortalSettings"] = new PortalSettings { AdministratorId = int.Parse(ConfigurationManager.AppSettings["AdministratorId"]) };
			Context.Items["UserInfo"] = new UserInfo { UserID = int.Parse(Request.QueryString["userid"] ?? "-1"), IsSuperUser = Request.QueryString["superuser"] == "true" };
			bool settings = Request.QueryString["ctl"] == "Settings";
			module = (PortalModuleBase)LoadControl("~/DesktopModules/Welnovel/DMX/Addons/CatShortlist/" + (settings ? "Settings.ascx" : "Dispatch.ascx"));
			module.ModuleConfiguration = new ModuleController().GetModule(int.Parse(Request.QueryString["mid"] ?? "1"), 1);
			Form.Controls.Add(module);
			if (settings)
			{
				var update = new Button { ID = "cmdUpdate", Text = "Update" };
				update.Click += Update;
				Form.Controls.Add(update);
			}
			else
				Form.Controls.Add(new HyperLink { NavigateUrl = "Default.aspx?ctl=Settings&" + Request.QueryString, Text = "Settings" });
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			var settings = module as ModuleSettingsBase;
			if (settings != null)
				settings.LoadSettings();
		}

		private void Update(object sender, EventArgs e)
		{
			if (!IsValid)
				return;
			((ModuleSettingsBase)module).UpdateSettings();
			Response.Redirect(Request.RawUrl.Replace("ctl=Settings&", ""));
		}
	}
}
