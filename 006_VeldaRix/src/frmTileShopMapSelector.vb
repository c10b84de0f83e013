' Lets the user pick a tile shop map from a list read out of TileShopData.xml. Init must be called
' before the form is shown: it clears the combo box, adds one cListItem per Map element and
' selects the first entry. The display text for each entry comes from the child node named by the
' current language. On OK, the selected item's four values are copied into the public Map fields
' and DialogResult becomes OK; Cancel or Escape sets Cancel and leaves those fields as they were.
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO

Public Class frmTileShopMapSelector
    Private Sub InitLanguage()
        Me.Text = Host.CLng(1133)
        Me.btnOK.Text = Host.CLng(384)
        Me.btnCancel.Text = Host.CLng(374)
        Me.lbInfo1.Text = Host.CLng(1134)
        Me.lbInfo2.Text = Host.CLng(1025)
    End Sub
    Public Function Init(ByVal TileShopDataPath As String) As Boolean

        Dim xmlMapData As System.IO.FileStream = Nothing
        Try
            Me.cmbTileShopMap.Items.Clear()

            xmlMapData = New FileStream(TileShopDataPath + "\TileShopData.xml", FileMode.Open, FileAccess.Read)

            ' DTDs are parsed, but with XmlResolver set to Nothing no external DTD or entity is
            ' fetched.
            Dim xpMapData As XPath.XPathDocument = New XPathDocument(XmlReader.Create(xmlMapData, New XmlReaderSettings() With {.DtdProcessing = DtdProcessing.Parse, .XmlResolver = Nothing}))
            Dim xnMapData As XPath.XPathNavigator = xpMapData.CreateNavigator()
            Dim xniMapData As XPath.XPathNodeIterator = xnMapData.Select("/Maps/Map")
            Dim xniItemFinder As XPathNodeIterator = Nothing

            Dim text As String = ""
            Dim Key As String = ""
            Dim TileFile As String = ""
            Dim TileFolder As String = ""

            ' XPath positions start at 1, so the loop runs from 1 to Count and looks up each map's
            ' child nodes by its position.
            For mapIndex As Integer = 1 To xniMapData.Count
                xniItemFinder = xnMapData.Select("/Maps/Map[" & mapIndex.ToString() & "]/" + Host.Language.NodeName)
                xniItemFinder.MoveNext()
                text = xniItemFinder.Current.Value

                xniItemFinder = xnMapData.Select("/Maps/Map[" & mapIndex.ToString() & "]/Key")
                xniItemFinder.MoveNext()
                Key = xniItemFinder.Current.Value

                xniItemFinder = xnMapData.Select("/Maps/Map[" & mapIndex.ToString() & "]/TileFile")
                xniItemFinder.MoveNext()
                TileFile = xniItemFinder.Current.Value

                xniItemFinder = xnMapData.Select("/Maps/Map[" & mapIndex.ToString() & "]/TileFolder")
                xniItemFinder.MoveNext()
                TileFolder = xniItemFinder.Current.Value

                Me.cmbTileShopMap.Items.Add(New cListItem(text, Key, TileFile, TileFolder))
            Next

            xmlMapData.Close()
            xmlMapData.Dispose()
            xmlMapData = Nothing

            ' On an empty list this assignment throws, so a file with no Map elements makes Init
            ' return False.
            Me.cmbTileShopMap.SelectedIndex = 0

            Return True
        Catch before As Exception
            ' The stream is closed only if it was opened; the failure is logged together with the
            ' data path.
            If xmlMapData IsNot Nothing Then xmlMapData.Close()
            Host.PrintException(Host.ErrorLog.Source, Host.ErrorLog.Target, "QSTSMS6", "frmTileShopMapSelector", "Init", before.Message, TileShopDataPath, False)
            Return False
        End Try
    End Function
    Private Sub frmTileShopMapSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.InitLanguage()
        Host.Make(Me)
    End Sub
    Private Sub frmTileShopMapSelector_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape reuses the Cancel handler, so both paths close the dialog the same way.
            Me.btnCancel_Click(sender, e)
        End If
    End Sub

#Region "BUTTON"
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' With nothing selected, OK does nothing and the dialog stays open.
        If Not Me.cmbTileShopMap.SelectedItem Is Nothing Then
            Dim item As cListItem = CType(Me.cmbTileShopMap.SelectedItem, cListItem)
            Me.MapName = item.Name
            Me.MapKey = item.Key
            Me.MapTileFile = item.TileFile
            Me.MapTileFolder = item.TileFolder
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
    ''' <summary>
    ''' These are filled only by btnOK_Click; the caller reads them after getting DialogResult.OK.
    ''' </summary>
    Public MapName As String = ""
    Public MapKey As String = ""
    Public MapTileFile As String = ""
    Public MapTileFolder As String = ""
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
#End Region
End Class

''' <summary>
''' Holds one map entry; ToString returns Name, so the combo box shows the localized name.
''' </summary>
Public Class cListItem
    Public Name As String
    Public Key As String
    Public TileFile As String
    Public TileFolder As String
    Public Sub New(ByVal iName As String, ByVal iKey As String, ByVal iTileFile As String, ByVal iTileFolder As String)
        Me.Name = iName
        Me.Key = iKey
        Me.TileFile = iTileFile
        Me.TileFolder = iTileFolder
    End Sub
    Public Overrides Function ToString() As String
        Return Me.Name
    End Function
End Class
