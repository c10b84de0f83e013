' Sets up the explorer form and routes its input and edit commands. The constructor turns on
' double-buffered painting and gives the points grid white and AliceBlue alternating rows. Window
' messages and command keys go to frmMain first. The map-explorer members do nothing. Edit
' commands are handled by whichever control holds edit focus, goPublic.Edit.EditControl: the
' project tree or area grid, or the points grid. PrepareEdit enables commands from that control's
' selection count in goPublic, and DoEditAction ends any active map object before it dispatches
' cut, copy, paste or delete.
#Region "Imports"

Imports DravaRex
Imports System.ComponentModel
Imports FlexCell
Imports DevComponents
Imports GeoUtils

Imports DevComponents.Editors
Imports DevComponents.Editors.DateTimeAdv
Imports Zennoza.FormMain


#End Region

Partial Public Class frmExplorer
    Inherits System.Windows.Forms.Form


    Implements IMessageFilter

    Implements IFreqity
    Implements IMapExplorer
    Implements IEditor
    Implements IFuso

    Public AllowShowAll As Boolean = True
    Public AllowHideAll As Boolean = True
    Public ReceiveMapMessages As Boolean = False
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False
    Private mGridSettings As New cGridSettings
    Public SelectionInProgress As Boolean = False
    Private mIsLoaded As Boolean = False

    Public Sub New()

        ' Together these three styles make the form paint into an off-screen buffer only during
        ' WM_PAINT, which reduces flicker.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Two separate style objects give plain rows a white background and alternating rows
        ' AliceBlue, with the same 7-point Tahoma font and wrapped text in both.
        Dim c As New DataGridViewCellStyle

        c.BackColor = Color.White
        c.Font = New Font("Tahoma", 7, FontStyle.Regular)
        c.WrapMode = DataGridViewTriState.True

        DataGridPoints.DefaultCellStyle = c



        Dim d As New DataGridViewCellStyle

        d.BackColor = Color.AliceBlue
        d.Font = New Font("Tahoma", 7, FontStyle.Regular)
        d.WrapMode = DataGridViewTriState.True

        DataGridPoints.AlternatingRowsDefaultCellStyle = d

    End Sub


#Region "Application Messagess"


    ' Redefines WndProc to handle Windows messages.
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' frmMain sees each message first; the base call then keeps the form's normal message
        ' handling.
        frmMain.ProcessWindowMessage(Me, m)
        MyBase.WndProc(m)
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        ' The function has no Return, so it yields False, which lets the key carry on through
        ' normal processing after frmMain has handled it.
        frmMain.ProcessKeyborad(Me, msg, KeyData)
    End Function


#End Region


#Region "IMapExplorer"


    ''' <summary>
    ''' Left empty, so this form ignores map mouse messages.
    ''' </summary>
    Public Sub MapMessage(ByVal MouseAction As Integer, MouseButton As MouseButtons, ByVal MouseInfo As Object, ByVal g As System.Drawing.Graphics) Implements IMapExplorer.MapMessage

    End Sub

    ''' <summary>
    ''' Always False, so callers treat this form as never drawing.
    ''' </summary>
    Public Function IsDrawingActive() As Boolean Implements IMapExplorer.IsDrawingActive
        Return False
    End Function
#End Region


#Region "IEditor"


    Public Sub PrepareEdit() Implements IEditor.PrepareEdit
        ' With no edit control, all four flags go off and the method leaves before the Select
        ' reads Name, which would fail on Nothing.
        If goPublic.Edit.EditControl Is Nothing Then
            goPublic.Edit.EnableEdit(False, False, False, False)
            Exit Sub
        End If

        ' The project tree (its selection: groups, layers, areas and other map objects) and the
        ' points grid take edit commands; any other control falls to Case Else, all disabled.
        Select Case goPublic.Edit.EditControl.Name
            Case "DataGridAreas", treeProject.Name
                ' Paste keeps its current PasteEnabled state whatever the selection, so with zero
                ' selected items paste alone can stay enabled.
                If goPublic.SelectionProject.Count > 0 Then
                    goPublic.Edit.EnableEdit(True, True, goPublic.Edit.PasteEnabled, True)
                Else
                    goPublic.Edit.EnableEdit(False, False, goPublic.Edit.PasteEnabled, False)
                End If

            Case "DataGridPoints"
                If goPublic.SelectionPoints.Count > 0 Then
                    goPublic.Edit.EnableEdit(True, True, goPublic.Edit.PasteEnabled, True)
                Else
                    goPublic.Edit.EnableEdit(False, False, goPublic.Edit.PasteEnabled, False)
                End If

            Case Else

                goPublic.Edit.EnableEdit(False, False, False, False)
        End Select
    End Sub


    ''' <summary>
    ''' Expects goPublic.Edit.EditControl to be set, because its Name is read without a Nothing
    ''' check.
    ''' </summary>
    Public Sub DoEditAction(ByVal a As String) Implements IEditor.DoEditAction
        ' Any active map object is deactivated and cleared, and drawing is switched off, before
        ' the command runs, so no map edit stays active across a cut, paste or delete.
        If goPublic.ActiveMapObject IsNot Nothing Then goPublic.ActiveMapObject.Deactivate()
        goPublic.ActiveMapObject = Nothing
        goPublic.DrawingActive = False

        ' Only the project tree and the points grid act on edit commands. Any other control does nothing.
        Select Case goPublic.Edit.EditControl.Name
            Case "DataGridAreas", treeProject.Name

                Select Case a
                    Case EDIT_CUT
                        CutArea()
                    Case EDIT_COPY
                        CopyArea()
                    Case EDIT_PASTE
                        PasteObjects()
                    Case EDIT_DELETE
                        ' Its first two arguments differ from the DeleteArea call in CutArea
                        ' (True, False here and False, True there).
                        DeleteArea(True, False, False)


                End Select

            Case "DataGridPoints"

                Select Case a
                    Case EDIT_CUT
                        CutPoints()
                    Case EDIT_COPY
                        CopyPoints()
                    Case EDIT_PASTE
                        PasteObjects()
                    Case EDIT_DELETE
                        DeletePoints(True, False)

                End Select

        End Select

    End Sub


#End Region


    ''' <summary>
    ''' Copying comes first so the selection is copied while it still exists; reversing the order
    ''' would copy after the area was deleted.
    ''' </summary>
    Private Sub CutArea()
        CopyArea()

        DeleteArea(False, True, False)

    End Sub

End Class
