''' <summary>
''' Lets a user choose which shops a question record, identified by the QDDID query-string value, is
''' linked to. On first load it fills a checkbox list with shops that are neither deleted nor master
''' shops, then ticks those already linked in QuestionShopLink. Saving rewrites the link rows for
''' every listed shop to match the ticks, then reloads the list. One connection is opened per
''' request in Page_Load and closed in Page_Unload.
''' </summary>
Public Class Questions_Question_ShopLink
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Dim objDB As New POSMySQL.POSControl.CDBUtil
    Dim objCnn As New MySql.Data.MySqlClient.MySqlConnection
    Dim ContentID As Integer
    Dim INVC As Globalization.CultureInfo

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If CInt(User.Identity.IsAuthenticated) <= 0 Then
            objCnn = objDB.EstablishConnection
            INVC = Globalization.CultureInfo.InvariantCulture
            msgResult.InnerHtml = ""
            ' Only the first load binds and ticks the list; on a postback the user's ticks must
            ' survive so btnSave_Click can read them.
            If Not Page.IsPostBack Then
                GetShop()
                CheckShopLink()
            End If
        End If
    End Sub
    Sub GetShop()
        Dim dt As DataTable
        dt = objDB.List("select productlevelid,concat(productlevelcode ,':',productlevelname)as shopname from productlevel where deleted=0 and mastershop <>1", objCnn)
        ckShop.DataTextField = "shopname"
        ckShop.DataValueField = "ProductlevelID"
        ckShop.DataSource = dt
        ckShop.DataBind()
    End Sub

    Sub CheckShopLink()
        Dim data As DataRow()
        Dim dt As New DataTable
        Dim search As String = ""
        dt = ListShopLink(CInt(Request.QueryString("QDDID")))
        For i As Integer = 0 To ckShop.Items.Count - 1
            search = "ShopID=" & ckShop.Items(i).Value
            data = dt.Select(search)
            ' An empty match array has an upper bound of -1, so the shop is ticked only when at
            ' least one link row exists for it.
            If data.GetUpperBound(0) >= 0 Then
                ckShop.Items.Item(i).Selected = True
            End If
        Next
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub
    Private Sub DeleteShopLink(QDDID As Integer, ShopID As Integer)
        objDB.sqlExecute("DELETE FROM QuestionShopLink WHERE QDDID=" & QDDID & " AND ShopID=" & ShopID, objCnn)
    End Sub
    Private Sub InsertShopLink(QDDID As Integer, ShopID As Integer)
        objDB.sqlExecute("INSERT INTO QuestionShopLink(QDDID,ShopID)VALUES(" & QDDID & "," & ShopID & ")", objCnn)
    End Sub
    Private Function ListShopLink(QDDID As Integer) As DataTable
        Return objDB.List("SELECT * FROM QuestionShopLink WHERE QDDID=" & QDDID, objCnn)
    End Function

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Dim select1 As Boolean = False
            For i As Integer = 0 To ckShop.Items.Count - 1
                If ckShop.Items(i).Selected = True Then
                    select1 = True
                    Exit For
                End If
            Next
            ' With nothing ticked, no rows are touched and only the warning is shown.
            If select1 = True Then
                ' Each listed shop's link is deleted, then added again if ticked, so no duplicates
                ' arise. For example, with shops 3 and 5 listed and only 5 ticked, one row (QDDID,
                ' 5) remains. Links to shops not in the list stay as they are.
                For j As Integer = 0 To ckShop.Items.Count - 1
                    DeleteShopLink(CInt(Request.QueryString("QDDID")), CInt(ckShop.Items(j).Value))
                    If ckShop.Items(j).Selected = True Then
                        InsertShopLink(CInt(Request.QueryString("QDDID")), CInt(ckShop.Items(j).Value))
                    End If
                Next
                GetShop()
                CheckShopLink()
                msgResult.InnerHtml = "บันทึกข้อมูลเรียบร้อยแล้ว"
            Else
                msgResult.InnerHtml = "ต้องเลือกอยากน้อย 1 สาขา"
            End If
        Catch ex As Exception
            msgResult.InnerHtml = "บันทึกข้อมูลไม่สำเร็จ"
        End Try

    End Sub
End Class
