Option Strict On
Option Explicit On


Partial Public Class NewUserControl

	'''<summary>
	'''valSummary control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents valSummary As Global.System.Web.UI.WebControls.ValidationSummary

	'''<summary>
	'''lblErrorMessage control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblErrorMessage As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''lblUsername control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblUsername As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''inUsername control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents inUsername As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''val2Username control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents val2Username As Global.System.Web.UI.WebControls.RequiredFieldValidator

	'''<summary>
	'''valUsername control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents valUsername As Global.System.Web.UI.WebControls.RegularExpressionValidator

	'''<summary>
	'''lblPassword control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblPassword As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''inPassword control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents inPassword As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''val2password control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents val2password As Global.System.Web.UI.WebControls.RequiredFieldValidator

	'''<summary>
	'''valPassword control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents valPassword As Global.System.Web.UI.WebControls.RegularExpressionValidator

	'''<summary>
	'''inRememberMe control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents inRememberMe As Global.System.Web.UI.WebControls.CheckBox

	'''<summary>
	'''btnDoLogin control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents btnDoLogin As Global.System.Web.UI.WebControls.ImageButton

	'''<summary>
	'''DefaultButtons1 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents DefaultButtons1 As Global.MetaBuilders.WebControls.DefaultButtons

	'''<summary>
	'''inPassword2 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents inPassword2 As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''lblConfirmPassword control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblConfirmPassword As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''inFirstName control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents inFirstName As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''valFirstName control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents valFirstName As Global.System.Web.UI.WebControls.RequiredFieldValidator

	'''<summary>
	'''inLastName control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents inLastName As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''valComparePassword control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents valComparePassword As Global.System.Web.UI.WebControls.CompareValidator

	'''<summary>
	'''valConfirmPassword control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents valConfirmPassword As Global.System.Web.UI.WebControls.RequiredFieldValidator

	'''<summary>
	'''valLastName control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents valLastName As Global.System.Web.UI.WebControls.RequiredFieldValidator
End Class
