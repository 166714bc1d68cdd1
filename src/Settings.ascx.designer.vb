Option Strict On
Option Explicit On

Namespace Welnovel.DNN.Modules.DMX.CatShortlist
	Partial Public Class Settings

		'''<summary>
		'''plPageSize control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents plPageSize As Global.System.Web.UI.UserControl

		'''<summary>
		'''txtPageSize control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents txtPageSize As Global.System.Web.UI.WebControls.TextBox

		'''<summary>
		'''Comparevalidator1 control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents Comparevalidator1 As Global.System.Web.UI.WebControls.CompareValidator

		'''<summary>
		'''Requiredfieldvalidator1 control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents Requiredfieldvalidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

		'''<summary>
		'''plSort control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents plSort As Global.System.Web.UI.UserControl

		'''<summary>
		'''txtSort control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents txtSort As Global.System.Web.UI.WebControls.TextBox

		'''<summary>
		'''plShowRemarks control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents plShowRemarks As Global.System.Web.UI.UserControl

		'''<summary>
		'''chkShowRemarks control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents chkShowRemarks As Global.System.Web.UI.WebControls.CheckBox

		'''<summary>
		'''plControlToLoad control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents plControlToLoad As Global.System.Web.UI.UserControl

		'''<summary>
		'''ddControlToLoad control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents ddControlToLoad As Global.System.Web.UI.WebControls.DropDownList

		'''<summary>
		'''plServeBootstrap control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents plServeBootstrap As Global.System.Web.UI.UserControl

		'''<summary>
		'''chkServeBootstrap control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents chkServeBootstrap As Global.System.Web.UI.WebControls.CheckBox
	End Class
End Namespace
