Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Xml.XPath
Imports Zennoza

''' <summary>
''' The object properties in the explorer's grids, their drop-down editors and lists, and
''' the snap-to-colour tool.
''' </summary>
Public Class PropertyGridTests
    Implements IDisposable

    ' A small language file with the texts these tests read. GetLanguageValue looks a text up
    ' under the language code followed by the id, so the code "*/en" finds <en149> under the root.
    Private Const LanguageXml As String = "<lang><en146>General</en146><en149>Note</en149>" &
        "<en137>Arrow</en137><en138>Cross</en138><en139>Own</en139><en140>Maps</en140><en141>All</en141>" &
        "<en188>No</en188><en189>End</en189><en190>Each leg</en190></lang>"

    ''' <summary>
    ''' The language setting and navigator in force before the test are kept here, so Dispose can
    ''' put them back.
    ''' </summary>
    Private ReadOnly P As cPublic = BehindTheGate.Start()
    Private ReadOnly Language As String = P.Settings.Language
    Private ReadOnly LanguageNav As XPathNavigator = P.XLangNav

    Public Sub New()
        P.Settings.Language = "*/en"
        P.XLangNav = New XPathDocument(New IO.StringReader(LanguageXml)).CreateNavigator
        DropLists()
    End Sub

    ''' <summary>
    ''' This restores the earlier language and navigator. It also drops the lists built with the
    ''' test texts, so later tests read their own texts.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        P.Settings.Language = Language
        P.XLangNav = LanguageNav
        DropLists()
    End Sub

    ''' <summary>The lists read their texts when they are made: drop those made with other texts.</summary>
    Private Shared Sub DropLists()
        ' TypeDescriptor.Refresh clears the type's cached descriptors, so its properties and
        ' converters are built afresh on the next GetProperties.
        TypeDescriptor.Refresh(GetType(cRoute))
        TypeDescriptor.Refresh(GetType(cMapScreen))
    End Sub

    ''' <summary>Stands for the grid's drop-down: it shows the control and lets the test act on it.</summary>
    Private Class DropDown
        Implements IWindowsFormsEditorService, IServiceProvider

        ''' <summary>
        ''' Act runs on whatever control the editor drops down. Closed records whether the editor
        ''' called CloseDropDown.
        ''' </summary>
        Public Act As Action(Of Control)
        Public Closed As Boolean

        Public Sub DropDownControl(control As Control) Implements IWindowsFormsEditorService.DropDownControl
            ' Button.PerformClick does nothing on a control that cannot be selected, so the
            ' control is made visible before Act clicks in it.
            control.Visible = True
            Act(control)
        End Sub

        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
            Closed = True
        End Sub

        Public Function ShowDialog(dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            ' No dialog is shown: an editor that asks for one always sees Cancel.
            Return DialogResult.Cancel
        End Function

        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            ' The editor asks its provider for the editor service. Only that service is offered;
            ' any other request gets Nothing.
            If serviceType Is GetType(IWindowsFormsEditorService) Then Return Me
            Return Nothing
        End Function
    End Class

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        ' Indexing the result with (0) throws when no control under the parent has the name.
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub PointPropertiesHaveNamesAndGroupsFromTheLanguageFile()
        Dim note As PropertyDescriptor = TypeDescriptor.GetProperties(New cPoint)("Note")

        ' The display name carries the language file's en149 text, which shows the test texts are
        ' in use.
        Assert.Equal("02. - Note", note.DisplayName)
        ' A category attribute reads its text once, and the type descriptor keeps its attributes for
        ' the run: a grid shown earlier (with BehindTheGate's empty language) fixed that text. The
        ' attribute is read afresh from the property.
        Dim category = DirectCast(Attribute.GetCustomAttribute(GetType(cPoint).GetProperty("Note"), GetType(CategoryAttribute)), CategoryAttribute)
        Assert.Equal("A. - General", category.Category)
    End Sub

    <Fact>
    Public Sub DirectionStyleListOffersTheStylesAndTheRouteDrawsTheChosenOne()
        Dim route As New cRoute
        Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(route)("ShowDirection")

        Dim values As ICollection = pd.Converter.GetStandardValues()
        ' These are the texts en188 to en190, in order. Exclusive means the grid offers only
        ' these, as a fixed list.
        Assert.Equal(New String() {"No", "End", "Each leg"}, values.Cast(Of String)())
        Assert.True(pd.Converter.GetStandardValuesExclusive())

        ' The third text, "Each leg", is stored, and StringToDirectionStyle turns it back into 2.
        pd.SetValue(route, values.Cast(Of String)().ElementAt(2))
        Assert.Equal(2, P.StringToDirectionStyle(route.ShowDirection))
    End Sub

    <Fact>
    Public Sub MouseCursorListOffersTheCursorsAndKeepsTheChosenOne()
        Dim screen As cMapScreen = P.MapScreen
        Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(screen)("MouseCursor")

        ' These are en137 to en139. ConvertFromString gives back the text itself, and the screen
        ' keeps it as the chosen cursor.
        Assert.Equal(New String() {"Arrow", "Cross", "Own"}, pd.Converter.GetStandardValues().Cast(Of String)())
        pd.SetValue(screen, pd.Converter.ConvertFromString("Cross"))
        Assert.Equal("Cross", screen.MouseCursor)
    End Sub

    <Fact>
    Public Sub MagnifierTypeListOffersTheTypesAndKeepsTheChosenOne()
        Dim screen As cMapScreen = P.MapScreen
        Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(screen)("MagnifierType")

        ' Only en140 and en141 are offered here.
        Assert.Equal(New String() {"Maps", "All"}, pd.Converter.GetStandardValues().Cast(Of String)())
        pd.SetValue(screen, pd.Converter.ConvertFromString("Maps"))
        Assert.Equal("Maps", screen.MagnifierType)
    End Sub

    <Fact>
    Public Sub FontExTypeConverterTakesTheTypedFontAsOneValue()
        Dim screen As cMapScreen = P.MapScreen
        Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(screen)("OSGridTextFont")

        Assert.IsType(Of FontExTypeConverter)(pd.Converter)
        ' With no sub-properties, the grid edits the font as one typed string.
        ' ConvertFromInvariantString parses its name, size and style.
        Assert.False(pd.Converter.GetPropertiesSupported())
        pd.SetValue(screen, pd.Converter.ConvertFromInvariantString("Tahoma, 12pt, style=Bold"))
        Assert.Equal(12.0F, screen.OSGridTextFont.Size)
        Assert.True(screen.OSGridTextFont.Bold)
    End Sub

    <Fact>
    Public Sub NoteEditorDropDownChangesTheNote()
        Dim point As New cPoint
        point.Note = "old"
        Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(point)("Note")
        Dim editor As UITypeEditor = CType(pd.GetEditor(GetType(UITypeEditor)), UITypeEditor)
        ' In DropDown style, EditValue hands its control to the service's DropDownControl, which
        ' runs Act.
        Assert.Equal(UITypeEditorEditStyle.DropDown, editor.GetEditStyle())

        ' Act checks that the box starts with the current note, types a new one and clicks Close.
        ' EditValue then returns the new text, which SetValue writes back.
        Dim service As New DropDown With {.Act = Sub(c)
                                                     Assert.Equal("old", Find(Of TextBox)(c, "txtNote").Text)
                                                     Find(Of TextBox)(c, "txtNote").Text = "new"
                                                     Find(Of Button)(c, "btnClose").PerformClick()
                                                 End Sub}
        pd.SetValue(point, editor.EditValue(service, pd.GetValue(point)))

        ' Clicking Close made the editor call CloseDropDown.
        Assert.True(service.Closed)
        Assert.Equal("new", point.Note)
    End Sub

    <Fact>
    Public Sub SnapToColourMovesTheMouseToThePickedHue()
        Dim f As New frmSyncMouseToColor
        ' rbBlack is checked first, so checking rbHue is a change even if rbHue starts out
        ' checked.
        Find(Of RadioButton)(f, "rbBlack").Checked = True
        Find(Of RadioButton)(f, "rbHue").Checked = True
        ' The hue window 110..130 takes in the spot's green (120) and leaves out the background's
        ' blue (240).
        Find(Of NumericUpDown)(f, "numMaxH").Value = 130
        Find(Of NumericUpDown)(f, "numMinH").Value = 110

        ' A blue map (hue 240) with a green 3 x 3 spot (hue 120) at 40..42, 30..32.
        Dim map As New Bitmap(60, 60)
        Using g As Graphics = Graphics.FromImage(map)
            g.Clear(Color.Blue)
            g.FillRectangle(Brushes.Lime, 40, 30, 3, 3)
        End Using
        ' The program's image set is kept here and put back at the end. Both the bitmap and its
        ' DIB copy are set to the test map.
        Dim images As cPublic.sImages = P.Img
        P.Img.Maps = map
        P.Img.MapsDib = New DIBitmap32(map)

        Dim x As Single = 35, y As Single = 28, percentage As Single
        ' Starting from (35, 28), the search lands on the green spot's centre, (41, 31): the
        ' middle of 40..42 and of 30..32.
        Assert.True(P.SyncMouseToColor(Nothing, x, y, percentage))
        Assert.Equal(41.0F, x)
        Assert.Equal(31.0F, y)
        P.Img = images
        f.Dispose()
    End Sub

End Class
