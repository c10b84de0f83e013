Option Strict Off
Option Explicit On

''' <summary>
''' The Descriptions of the menu commands that frmMain.ProcessKeyborad runs for their shortcut keys, as the
''' menu builders set them (rebuildMenuFile, rebuildMenuEdit, InitAboutToolsMenu, m_InitWindowsMenu,
''' m_InitViewMenu): each constant is the Description of the command that carries that key.
''' </summary>
Public NotInheritable Class MenuConst
    ' File menu
    Public Const FileNew As String = "str55448"                 'Ctrl+N
    Public Const FileOpen As String = "str55458"                'Ctrl+O
    Public Const FileOpenImage As String = "str55470"           'Ctrl+Shift+O
    Public Const FileSave As String = "str55504"                'Ctrl+S
    Public Const ImportCoordinates As String = "str22220"       'Ctrl+I
    Public Const ExportCoordinates As String = "str22546"       'Ctrl+E
    Public Const PrintDocument As String = "str37412"           'Ctrl+P
    Public Const PrintPreviewAllObjects As String = "str55516"  'Ctrl+Shift+A
    Public Const MnuOptions As String = "str39294"              'Ctrl+Q
    ' Edit menu
    Public Const MnuEditUndo As String = "str26890"             'Ctrl+Z
    Public Const MnuEditRedo As String = "str26902"             'Ctrl+Shift+Z
    Public Const MnuEditCut As String = "str26914"              'Ctrl+X
    Public Const MnuEditCopy As String = "str26924"             'Ctrl+C
    Public Const MnuEditPaste As String = "str26936"            'Ctrl+V
    Public Const MnuEditDelete As String = "str13748"           'Del
    Public Const MnuFileSave As String = "str55620"             'F12
    ' Help menu
    Public Const TopicHelp As String = "About"                  'F1
    ' Window menu
    Public Const MnuWindowSearch As String = "Shows or hides search form"                      'F3
    Public Const MnuWindowExplorer As String = "Shows or hides explorer tool window"           'F5
    Public Const MnuWindowNextClosable As String = "Makes the next tool window closable"       'F9
    Public Const MnuWindowCloseFocused As String = "Closes the focused tool window"            'F10
    ' View menu
    Public Const MnuViewFullScreen As String = "Switches to full screen view"                  'F11
End Class
