Partial Public Class Promotions_Promotion_Level

	'''<summary>
	'''lb99 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lb99 As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''lb3 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lb3 As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''lb4 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lb4 As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''lb5 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lb5 As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''lb1 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lb1 As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''PromotionPriceName control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents PromotionPriceName As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''lb2 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lb2 As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''hpPromotion control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents hpPromotion As Global.System.Web.UI.WebControls.HyperLink

	'''<summary>
	'''Result control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents Result As Global.System.Web.UI.WebControls.GridView

	'''<summary>
	'''errorMsg control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents errorMsg As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''updateMessage control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents updateMessage As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''PromotonLink control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents PromotonLink As Global.System.Web.UI.HtmlControls.HtmlForm

	'''<summary>
	'''LangList control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents LangList As Global.System.Web.UI.WebControls.Label
End Class
