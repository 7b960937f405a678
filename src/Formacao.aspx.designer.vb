Partial Public Class Formacao

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''UserImg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UserImg As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''UserNomeTxt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UserNomeTxt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SairBt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SairBt As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''CursoDroLst control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CursoDroLst As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''FormadorDrpLst control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FormadorDrpLst As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''FormacaoDt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FormacaoDt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VagasNum control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents VagasNum As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LocalTxt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LocalTxt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LongitudeTxt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LongitudeTxt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LatitudeTxt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LatitudeTxt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CriarBt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CriarBt As Global.System.Web.UI.WebControls.Button
End Class
