''' <summary>
''' A dialog where the user enters a voucher code for a layout size id and page count. Init must be
''' called before the dialog is shown, because it stores those values and resets the result to
''' Cancel. On load, the labels are filled from language entries using the size id, and the title
''' placeholder "%1" is removed. OK passes the code, size id and page count to PurchaseVaucher and
''' closes with OK only when that returns True; otherwise the dialog stays open for another try.
''' Cancel, the Escape key and the e-shop link all close with Cancel, and the link also calls
''' PrintLayoutEShopBuy after closing. The link is shown only when the e-shop is enabled. FormClosed
''' copies the stored result into DialogResult so the caller can read it.
''' </summary>
Public Class frmAdvancedPrintVaucher

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub Init(ByVal iMapAreaMM As Single, ByVal iSizeId As String, ByVal iNumOfPages As Integer)
        mMapAreaMM = iMapAreaMM
        mSizeId = iSizeId
        mNumOfPages = iNumOfPages
        mModalResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private mMapAreaMM As Single = 0
    Private mSizeId As String = Nothing
    Private mNumOfPages As Integer = 0
    Private mModalResult As Windows.Forms.DialogResult = Windows.Forms.DialogResult.Cancel

    Private Sub oFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = goPublic.GetLanguageValue(1638, "", "", "", "", "", "%1", "").Replace("%1", "").Trim
        lbInfo1.Text = goPublic.GetLanguageValue(1703, mSizeId, "", "", "", "", "", "")
        lbInfo2.Text = goPublic.GetLanguageValue(1704, mSizeId, "", "", "", "", "", "")
        linkEShop.Text = goPublic.GetLanguageValue(1705, "", "", "", "", "", "", "")
        btnOK.Text = goPublic.GetLanguageValue(384, "", "", "", "", "", "", "")
        btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")
        linkEShop.Enabled = CBool(goPublic.Script.EShopEnabled)
        linkEShop.Visible = CBool(goPublic.Script.EShopEnabled)

        goPublic.PrepareFixedSizeFormAutoScroll(Me)

        oFormResize(sender, e)
    End Sub

    Private Sub oFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.DialogResult = mModalResult
    End Sub

    Private Sub oFormKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            btnCancel_Click(sender, e)
        End If
    End Sub

    Private Sub oFormResize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    End Sub

    Private Sub linkEShop_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkEShop.LinkClicked
        mModalResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
        goPublic.Script.PrintLayoutEShopBuy()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If GMap.Script.PurchaseVaucher(txtVaucher.Text, mSizeId, mNumOfPages) = True Then
            mModalResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        mModalResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
