Namespace Welnovel.DNN.Modules.DMX.CatShortlist
    ''' <summary>
    ''' The module's settings, each a DotNetNuke module setting under its own name
    ''' </summary>
    Public Class ModuleSettings

        ''' <summary>
        ''' Each name must match a property below exactly, because CallByName finds the property by
        ''' this string. The constructor and SaveSettings both walk this one list, so a property
        ''' left out of it is neither loaded nor saved.
        ''' </summary>
        Private Shared ReadOnly SettingNames As String() = {"PageSize", "Sort", "ShowRemarks", "ControlToLoad", "ServeBootstrap", "CategoriesToShow", "BaseSQL"}

        Public Property PageSize As Integer = 10
        Public Property Sort As String = "Title"
        Public Property ShowRemarks As Boolean = False
        Public Property ControlToLoad As String = "CatShortlist.ascx"
        Public Property ServeBootstrap As Boolean = False
        Public Property CategoriesToShow As String = ""
        Public Property BaseSQL As String = ""

        ''' <summary>
        ''' Each property starts at its default, and only names found among the stored settings
        ''' overwrite it. CallByName's Let converts the stored value to the property's type, so a
        ''' value that cannot convert, such as "x" for PageSize, can throw here.
        ''' </summary>
        Public Sub New(ByVal moduleId As Integer, ByVal portalId As Integer)
            Dim stored As Hashtable = New ModuleController().GetModuleSettings(moduleId)
            For Each name As String In SettingNames
                If stored.ContainsKey(name) Then CallByName(Me, name, CallType.Let, stored(name))
            Next
        End Sub

        Public Shared Function GetSettings(ByVal objModule As ModuleInfo) As ModuleSettings
            Return New ModuleSettings(objModule.ModuleID, objModule.PortalID)
        End Function

        ''' <summary>
        ''' Stores every setting, and drops the list's cached copy so that it reads them anew
        ''' </summary>
        Public Sub SaveSettings(ByVal objModule As ModuleInfo)
            Dim objModules As New ModuleController
            For Each name As String In SettingNames
                ' Each value is stored as its string form, so True becomes "True" and 10 becomes
                ' "10". The constructor converts these back on the next load.
                objModules.UpdateModuleSetting(objModule.ModuleID, name, CStr(CallByName(Me, name, CallType.Get)))
            Next
            ' The key joins the module and portal ids. For example, module 304 in portal 0 gives
            ' "Settings4Module304inPortal0".
            System.Web.HttpRuntime.Cache.Remove("Settings4Module" & objModule.ModuleID & "inPortal" & objModule.PortalID)
        End Sub

    End Class
End Namespace
