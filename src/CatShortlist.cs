using DotNetNuke;
using System;
using System.Data;
using System.Web.UI.WebControls;

namespace Welnovel.DNN.Modules.DMX.CatShortlist
{

	using Welnovel.DNN.Modules.DMX.CatShortlist.Controls;
	///<summary>
	///	The CatShortlist class for the CatShortlist Module
	///</summary>
	public abstract class CatShortlist : Controls.PortalModuleBase
	{
		public CatShortlist()
		{
			this.Init += new System.EventHandler(Page_Init);
			this.Load += new System.EventHandler(Page_Load);
		}
		
		private void Page_Init(System.Object sender, System.EventArgs e)
		{
			//CODEGEN: This method call is required by the Web Form Designer
			//Do not modify it using the code editor.
			InitializeComponent();
		}
		
		public string ShowRemarks;
#region "Web Form Designer Generated Code"
		
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
		}
		
        private System.Web.UI.WebControls.DataGrid _dgFiles;
		
        protected virtual System.Web.UI.WebControls.DataGrid dgFiles
        {
            get
            {
                return _dgFiles;
            }
            set
            {
                _dgFiles = value;
            }
        }
		
		#endregion
		
		#region "support procedures"
		
		
		private void Page_Load(System.Object sender, System.EventArgs e)
		{
			try
			{
				// Gives a CSS display value, "block" or "none", that the markup uses to show or
				// hide remarks.
				ShowRemarks = AddonSettings.ShowRemarks ? "block" : "none";

				if (!this.IsPostBack)
				{
					// A page size of zero or less turns paging off and shows every matching row.
					if (AddonSettings.PageSize < 1)
					{
						dgFiles.AllowPaging = false;
					}
					else
					{
						dgFiles.PageSize = AddonSettings.PageSize;
					}
					ShowCategoriesContents(AddonSettings.CategoriesToShow);
				}

			}
			catch (Exception exc)
			{
				//Module failed to load
				DotNetNuke.Services.Exceptions.Exceptions.ProcessModuleLoadException(this, exc);
			}
		}
		
		public void FileGridPageCommand(object source, System.Web.UI.WebControls.DataGridPageChangedEventArgs e)
		{
			// The new page index is kept in ViewState so every later rebind, including on
			// postback, reuses it.
			this.ViewState["PageIndex"] = e.NewPageIndex;
			dgFiles.Controls.Clear();
			ShowCategoriesContents(AddonSettings.CategoriesToShow);
		}
		
		private void ShowCategoriesContents(string CategoryList)
		{
			string strSQL;
			DataTable dt;
			DataView dv;
			
			//id of the user for whom we retrieve the documents
			//superusers are mapped to the portal administrator:
			int iUserID = UserId;
			// Superusers have no portal-level identity, so the query runs as the portal
			// administrator.
			if (UserInfo.IsSuperUser)
			{
				iUserID = PortalSettings.AdministratorId;
			}
			
			strSQL = AddonSettings.BaseSQL;
			// The locale goes in as a quoted SQL literal with single quotes doubled, so "en-US"
			// becomes 'en-US'; the user id goes in as plain integer text.
			strSQL = strSQL.Replace("@Locale", "'" + Locale.ToString().Replace("'", "''") + "'").Replace("@UserId", iUserID.ToString());
			dt = DotNetNuke.Common.Globals.ConvertDataReaderToDataTable(DotNetNuke.Data.DataProvider.Instance().ExecuteSQL(strSQL));
			
			//create the dataview
			dv = new DataView(dt);
			
			//Set the row filter to narrow selection (Not Deleted)
			
			dv.RowFilter = "(NOT Deleted) AND IsApproved AND (Not IsCollection)";
			
			//Set the sort criteria
			
			try
			{
				// DataView throws if the sort names a missing column or is malformed; the grid
				// then falls back to sorting by Title.
				dv.Sort = AddonSettings.Sort;
			}
			catch (Exception)
			{
				//either the column doesn't exist, or a wrong item has been entered
				dv.Sort = "Title";
			}
			
			// ViewState holds no "PageIndex" on the first load, and Convert.ToInt32(null) gives 0,
			// so the grid starts on the first page.
			dgFiles.CurrentPageIndex = Convert.ToInt32(this.ViewState["PageIndex"]);
			dgFiles.DataSource = dv;
			
			dgFiles.DataBind();
			
			// When no rows are left after filtering, the grid is hidden.
			if (dgFiles.Items.Count == 0)
			{
				dgFiles.Visible = false;
			}
			
		}
		
		#endregion
		
	}
}
