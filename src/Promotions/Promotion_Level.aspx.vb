Imports MySql.Data.MySqlClient
Imports System.Globalization
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports POSMySQL.GlobalFunctions
Imports POSMySQL.GlobalFunctions.FormatText
Imports POSMySQL.GlobalFunctions.MyDateTime
Imports System.IO
Imports System.Web.HttpServerUtility
Imports pRoMiSeLanguage
Imports BackOfficeClass.Configuration
Imports POSMySQL.POSControl
Imports System.Drawing
Imports System.Web

Partial Class Promotions_Promotion_Level
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Lists the promotion levels of the price group named by the PriceGroupID query value, and
    ''' carries out delete and activation requests that arrive as query-string actions. Page_Load
    ''' opens the connection kept in objCnn, applies the session language, fills label texts through
    ''' SetLanguage, then binds the grid through ViewReport on first load. Result_RowDataBound
    ''' builds each row's status, settings link and edit, delete and activate URLs. Those URLs point
    ''' back at this page or the edit page, so each row action becomes a new GET request handled in
    ''' Page_Load. SetLanguage must run before binding because lb3, lb4 and lb5 supply the row
    ''' button and link captions.
    ''' </summary>
    Dim objCnn As New MySqlConnection
    Dim objDB As New CDBUtil
    Dim INVC As CultureInfo
    ''' <summary>
    ''' Counts the data rows bound in this request and is written into each row's CommandArgument
    ''' values. It starts at 0 for every page instance and advances only for rows whose PriceGroupID
    ''' is not null.
    ''' </summary>
    Dim Index As Integer = 0
    Dim Util As New UtilityFunction
    Dim getPageText As New DefaultText
    Dim getInfo As New CCategory
    Dim DateTimeUtil As New MyDateTime
    Dim getProp As New CPreferences
    Dim FormatDocNumber As New FormatText
    Dim i As Integer
    Dim z As Integer
    Dim a As String()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Strng As String
        ' Needs both an authenticated user and a true Promotion_Setup session flag; otherwise the
        ' page only shows "Access Denied" and touches no data.
        If User.Identity.IsAuthenticated = True And Session("Promotion_Setup") Then
            Try
                objCnn = objDB.EstablishConnection

                Dim Lang As DataTable = getProp.PropertyInfo(1, objCnn)

                ' A numeric ToLangID replaces the session LangID, which then drives the culture
                ' lookup and every label text below.
                If Not Request.QueryString("ToLangID") Is Nothing Then
                    If IsNumeric(Request.QueryString("ToLangID")) Then
                        Session("LangID") = Request.QueryString("ToLangID")
                    End If
                End If

                Strng = Util.GetCultureByLangID(CInt(Session("LangID")), objCnn)
                Dim RootPath1 As String = System.IO.Path.GetFileName(Request.ServerVariables("SCRIPT_NAME"))
                Dim LangName1 As String = "", strLangName As String
                ' The current page name plus its ID, Order, GroupID, PriceGroupID and
                ' NPromotionBaseOn values is passed in, and LangName1 is then shown in LangList.
                Dim objLang1 As DataTable = getProp.GetLang(LangName1, Nothing, RootPath1 & "?ID=" & Request.QueryString("ID") & "&Order=" & Request.QueryString("Order") & "&GroupID=" & Request.QueryString("GroupID") & "&PriceGroupID=" & Request.QueryString("PriceGroupID") & "&NPromotionBaseOn=" & Request.QueryString("NPromotionBaseOn"), 0, 1, -1, Request, objCnn)
                strLangName = "lang" & Session("LangID").ToString
                LangList.Text = LangName1
                SetLanguage()

                ' The group name and the delete and activation actions are handled only when
                ' PriceGroupID is numeric.
                If IsNumeric(Request.QueryString("PriceGroupID")) Then

                    hpPromotion.NavigateUrl = "../Promotions/Promotion_Level_Edit.aspx?PriceGroupID=" & Request.QueryString("PriceGroupID") & "&NPromotionBaseOn=" & Request.QueryString("NPromotionBaseOn")

                    Dim dtName As New DataTable
                    ' Rows(0) expects the group to exist; if no row comes back, the exception
                    ' lands in the Catch and its message is shown in errorMsg.
                    dtName = objDB.List("SELECT PromotionPriceName FROM PromotionPriceGroup WHERE PriceGroupID=" & CInt(Request.QueryString("PriceGroupID")), objCnn)
                    If Not IsDBNull(dtName.Rows(0).Item("PromotionPriceName")) Then
                        PromotionPriceName.InnerHtml = CStr(dtName.Rows(0).Item("PromotionPriceName"))
                    End If

                    ' Delete links from Result_RowDataBound arrive here. The redirect drops action
                    ' and SubPriceGroupID from the URL, so refreshing the page does not repeat the
                    ' change.
                    If Request.QueryString("action") = "delete" Then 'ลบ
                        ClsPromotions.ClsPromotion.DeletePromotion(objCnn, objDB, CInt(Request.QueryString("SubPriceGroupID")))
                        Response.Redirect("../Promotions/Promotion_Level.aspx?PriceGroupID=" & Request.QueryString("PriceGroupID") & "&NPromotionBaseOn=" & Request.QueryString("NPromotionBaseOn") & "")
                    ElseIf Request.QueryString("action") = "activation" And IsNumeric(Request.QueryString("ChangeActivateValue")) Then 'ปรับสถานะการใช้งาน
                        ClsPromotions.ClsPromotion.ActivatePromotion(objCnn, objDB, CInt(Request.QueryString("SubPriceGroupID")), CInt(Request.QueryString("ChangeActivateValue")))
                        Response.Redirect("../Promotions/Promotion_Level.aspx?PriceGroupID=" & Request.QueryString("PriceGroupID") & "&NPromotionBaseOn=" & Request.QueryString("NPromotionBaseOn") & "")
                    End If

                End If

                ' The grid is bound only on the first request; postbacks keep the rows from view
                ' state.
                If Me.Page.IsPostBack = False Then
                    ViewReport()
                End If

            Catch ex As Exception
                errorMsg.InnerHtml = ex.Message
            Finally
                ' Runs on every path, including Response.Redirect, which ends the request by
                ' raising an exception.
                objCnn.Close()
            End Try
        Else
            updateMessage.InnerHtml = "Access Denied"
        End If

    End Sub

    ''' <summary>
    ''' Reads Resources\Language02.xml under the application root and fills labels from entries
    ''' picked by group and id for the session language. Any failure leaves the remaining labels at
    ''' their markup defaults.
    ''' </summary>
    Sub SetLanguage()
        'Set Default Language
        Try
            Dim xmlDOM1 As New List(Of Language_Data)
            Dim FileName As String = "Language02.xml"
            Dim mPath As String
            mPath = Request.PhysicalApplicationPath
            mPath &= "\Resources\"
            mPath &= FileName
            xmlDOM1 = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10001, 999, -1, CInt(Session("LangID")), mPath)
            lb99.Text = xmlDOM1.Item(0).Lang

            xmlDOM1 = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10005, 1, -1, CInt(Session("LangID")), mPath)
            'Set lang Reference Menu 
            For z = 0 To xmlDOM1.Count - 1
                ' The menu labels are named lb0, lb1 and so on, one per entry. A missing label
                ' raises inside the inner Try, which skips only that entry.
                Dim mLb As Label = CType(PromotonLink.FindControl("lb" & z), Label)
                Try
                    Dim strng As String = ""
                    strng = xmlDOM1.Item(z).Lang.ToString
                    mLb.Text = "" & strng
                Catch ex As Exception
                End Try
            Next

            xmlDOM1 = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10005, 3, -1, CInt(Session("LangID")), mPath)
            'Set Lang Result Data Grid
            For r As Integer = 0 To Result.Columns.Count - 1
                Result.Columns(r).HeaderText = xmlDOM1.Item(r).Lang
            Next
            xmlDOM1 = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10005, 1, -1, CInt(Session("LangID")), mPath)
            lb2.Text = xmlDOM1.Item(0).Lang

            ' lb3 becomes the button text for inactive rows, lb4 the text for active rows, and lb5
            ' the caption of the settings link.
            xmlDOM1 = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10005, 33, -1, CInt(Session("LangID")), mPath)
            lb3.Text = xmlDOM1.Item(0).Lang
            lb4.Text = xmlDOM1.Item(1).Lang
            lb5.Text = xmlDOM1.Item(2).Lang

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Skips the placeholder row added by ShowNoResultFound, because its PriceGroupID is DBNull.
    ''' </summary>
    Protected Sub Result_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles Result.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            If Not IsDBNull(DataBinder.Eval(e.Row.DataItem, "PriceGroupID")) Then
                Dim AmountType As Integer = CInt(DataBinder.Eval(e.Row.DataItem, "AmountType"))

                Dim ActivationUrl, DeleteAction, DeleteUrl, SettingLink As String
                Dim ActiveBtn As LinkButton = CType(e.Row.Cells(0).FindControl("lbnActivePro"), LinkButton)
                Dim DeleteBtn As ImageButton = CType(e.Row.Cells(0).FindControl("LnkDeleted"), ImageButton)
                Dim EditBtn As ImageButton = CType(e.Row.Cells(0).FindControl("LnkEdit"), ImageButton)

                Dim Status As Label = CType(e.Row.Cells(0).FindControl("lbStatus"), Label)

                Dim PromoSetting As Label = CType(e.Row.Cells(0).FindControl("lbPromoSetting"), Label)
                Dim Activated As Integer = CInt(DataBinder.Eval(e.Row.DataItem, "Activated"))

                ' A promotion with a PriceToDate before today shows a red "Expired" whatever its
                ' Activated value. For example, a row ending yesterday with Activated 1 shows
                ' Expired, not the check icon. Otherwise 1 shows a check, 0 a cross, and any other
                ' value leaves the label empty.
                If IsDate(DataBinder.Eval(e.Row.DataItem, "PriceToDate")) Then 'ถ้าเป็นชนิดวันที่ซึ่งแสดงถึงว่า เป็นโปรโมชั่นแบบกำหนดระยะเวลา
                    Dim ToDate As Date = CType(DataBinder.Eval(e.Row.DataItem, "PriceToDate"), Date)
                    If ToDate < Today.Date Then 'check ค่าวันที่หาก น้อยกว่า วันที่ปัจจุบัน
                        Status.ForeColor = Color.Red
                        Status.Text = "Expired"
                    ElseIf Activated = 1 Then
                        Status.Text = "<img src=""../Images/checkbl.gif"" />"
                    ElseIf Activated = 0 Then
                        Status.Text = "<img src=""../Images/crossbl.gif"" />"
                    End If
                ElseIf Activated = 1 Then
                    Status.Text = "<img src=""../Images/checkbl.gif"" />"
                ElseIf Activated = 0 Then
                    Status.Text = "<img src=""../Images/crossbl.gif"" />"
                End If

                ' AmountType 100 or 0 shows N/A, and 4 gives a link that opens select_products in
                ' a pop-up with the row's PriceGroupID and TypeID=6. Other types leave the label
                ' unchanged.
                If AmountType = 100 Or AmountType = 0 Then 'ถ้าไม่ระบุ ,Normal Price
                    PromoSetting.Text = "N/A"
                ElseIf AmountType = 4 Then
                    SettingLink = "<a href=""JavaScript: newWindow = window.open( '../Promotions/select_products.aspx?LinkID=" & DataBinder.Eval(e.Row.DataItem, "PriceGroupID").ToString & "&TypeID=6&EditID=1', '', 'width=700,height=550,toolbar=0,location=0,directories=0,status=0,menuBar=0,scrollBars=1,resizable=1' ); newWindow.focus()"">" & lb5.Text & "</a>"
                    PromoSetting.Text = SettingLink
                End If

                ' Edit carries the page's PriceGroupID together with the row's SubPriceGroupID and
                ' PromotionLevelID.
                EditBtn.PostBackUrl = "promotion_Level_Edit.aspx?PriceGroupID=" & Request.QueryString("PriceGroupID") & "&SubPriceGroupID=" & DataBinder.Eval(e.Row.DataItem, "SubPriceGroupID").ToString & "&PromotionLevelID=" & DataBinder.Eval(e.Row.DataItem, "PromotionLevelID").ToString & "&NPromotionBaseOn=" & Request.QueryString("NPromotionBaseOn")
                EditBtn.CommandArgument = Index.ToString

                DeleteAction = "Do you want to remove promotions"
                DeleteUrl = "promotion_Level.aspx?action=delete&PriceGroupID=" & Request.QueryString("PriceGroupID") & "&SubPriceGroupID=" & DataBinder.Eval(e.Row.DataItem, "SubPriceGroupID").ToString & "&NPromotionBaseOn=" & Request.QueryString("NPromotionBaseOn")
                DeleteBtn.PostBackUrl = DeleteUrl
                ' Cancelling the browser confirm returns false, so no request reaches the delete
                ' handling in Page_Load.
                DeleteBtn.OnClientClick = "if (!confirm('" & DeleteAction & "')) return false;"
                DeleteBtn.CommandArgument = Index.ToString

                ' Passes the row's ActivePermission as the value the activation handling in
                ' Page_Load applies.
                ActivationUrl = "promotion_Level.aspx?action=activation&PriceGroupID=" & Request.QueryString("PriceGroupID") & "&ChangeActivateValue=" & DataBinder.Eval(e.Row.DataItem, "ActivePermission").ToString & "&SubPriceGroupID=" & DataBinder.Eval(e.Row.DataItem, "SubPriceGroupID").ToString & "&NPromotionBaseOn=" & Request.QueryString("NPromotionBaseOn") & ""
                ActiveBtn.PostBackUrl = ActivationUrl

                If Activated = 1 Then
                    ActiveBtn.Text = lb4.Text
                ElseIf Activated = 0 Then
                    ActiveBtn.Text = lb3.Text
                End If

                ActiveBtn.CommandArgument = Index.ToString
                Index += 1
            End If

        End If
    End Sub


    Sub ViewReport()

        Dim dt As New DataTable
        ' The rows are read with this page's PriceGroupID; an empty result goes to
        ' ShowNoResultFound.
        dt = ClsPromotions.ClsPromotion.GetPromotionLevels(objCnn, objDB, CInt(Request.QueryString("PriceGroupID")), -1)

        If dt.Rows.Count > 0 Then ' If found data
            Result.DataSource = dt
            Result.DataBind()
        Else
            ShowNoResultFound(dt, Result)
        End If

    End Sub

    ''' <summary>
    ''' Adds one blank row to the table so the grid still renders its headers. It then replaces that
    ''' row's cells with one red, centred cell spanning every column. The caller's table is changed
    ''' by the added row.
    ''' </summary>
    Private Sub ShowNoResultFound(ByVal source As DataTable, ByVal gv As GridView)
        source.Rows.Add(source.NewRow()) ' create a new blank row to the DataTable
        gv.DataSource = source ' Bind the DataTable which contain a blank row to the GridView
        gv.DataBind()
        Dim columnsCount As Integer = gv.Columns.Count
        gv.Rows(0).Cells.Clear()
        ' Clear all the cells in the row 
        gv.Rows(0).Cells.Add(New TableCell())
        ' Add new TableCell to the GridView Row
        gv.Rows(0).Cells(0).ColumnSpan = columnsCount
        ' Merge the columns count defined 
        gv.Rows(0).Cells(0).HorizontalAlign = HorizontalAlign.Center
        gv.Rows(0).Cells(0).ForeColor = Color.Red
        ' A fixed message that does not come from the language file, so it does not follow LangID.
        gv.Rows(0).Cells(0).Text = "ไม่พบโปรโมชั่น !!!"
    End Sub

End Class
