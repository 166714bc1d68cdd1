Imports Welnovel.DNN.Modules.DMX.CatShortlist
Imports DotNetNuke.Entities
Imports DotNetNuke.Services.Exceptions
Imports DotNetNuke.Services.Localization
Imports DotNetNuke.Entities.Modules
Imports System.IO
Imports System.Web
Imports ComponentArt.Web.UI

Namespace Welnovel.DNN.Modules.DMX.CatShortlist
	Partial Public Class Settings
        Inherits Entities.Modules.ModuleSettingsBase

        Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

            Dim objModules As New DotNetNuke.Entities.Modules.ModuleController
            Dim objMod As DotNetNuke.Entities.Modules.ModuleInfo = objModules.GetModule(ModuleId, TabId)


        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' LoadSettings loads the settings from the Database and displays them
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub LoadSettings()
            Try
                ' Fill the controls on first load only, so that values an administrator has edited
                ' are not overwritten before UpdateSettings reads them on postback.
                If Not Page.IsPostBack Then

                    'Customise Settings page
                    Dim catShortlistSettings As ModuleSettings = ModuleSettings.GetSettings(ModuleConfiguration)

                    'Get available controls for dropdown
                    Dim di As DirectoryInfo = New DirectoryInfo(Server.MapPath(ResolveUrl("~/DesktopModules/Welnovel/DMX/Addons/CatShortlist/")))
                    ' Only the add-on folder itself is searched, not its subfolders. An empty
                    ' folder leaves the list empty, so an empty SelectedValue is saved.
                    Dim fi As FileInfo() = di.GetFiles("*.ascx")
                    ddControlToLoad.DataSource = fi
                    ddControlToLoad.DataBind()

                    ' The inner Try lets the fields below still load when the stored template is
                    ' not among the listed files.
                    Try
                        'if we are upgrading from older versions, these files may no longer be accessible so trap the error silently
                        ddControlToLoad.Items.Remove("Dispatch.ascx")
                        ddControlToLoad.Items.Remove("SelectCategories.ascx")
                        ddControlToLoad.Items.Remove("Settings.ascx")
                        ' FindByValue returns Nothing when ControlToLoad matches no listed item.
                        ' Setting Selected on it then throws, and the dropdown keeps its default
                        ' choice.
                        ddControlToLoad.Items.FindByValue(catShortlistSettings.ControlToLoad).Selected = True
                    Catch ex As Exception
                        'Do not fail as this is most likely due to the user manually changing ControlToLoad setting in module
                    End Try

                    txtPageSize.Text = catShortlistSettings.PageSize.ToString
                    txtSort.Text = catShortlistSettings.Sort
                    chkShowRemarks.Checked = catShortlistSettings.ShowRemarks
                    chkServeBootstrap.Checked = catShortlistSettings.ServeBootstrap

                End If
            Catch exc As Exception
                'Module failed to load
                Exceptions.ProcessModuleLoadException(Me, exc)
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' UpdateSettings saves the modified settings to the Database
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub UpdateSettings()
            Try

                Dim catShortlistSettings As ModuleSettings = ModuleSettings.GetSettings(ModuleConfiguration)
                ' This throws on empty, non-numeric or out-of-range text. The handler below then
                ' skips SaveSettings, so no setting is stored.
                catShortlistSettings.PageSize = Integer.Parse(txtPageSize.Text)
                catShortlistSettings.Sort = txtSort.Text
                catShortlistSettings.ShowRemarks = chkShowRemarks.Checked
                catShortlistSettings.ControlToLoad = ddControlToLoad.SelectedValue
                catShortlistSettings.ServeBootstrap = chkServeBootstrap.Checked

                'Save updated settings
                catShortlistSettings.SaveSettings(ModuleConfiguration)

            Catch exc As Exception
                'Module failed to load
                Exceptions.ProcessModuleLoadException(Me, exc)
            End Try
        End Sub

    End Class
End Namespace
