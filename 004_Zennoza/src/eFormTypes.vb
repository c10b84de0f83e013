''' <summary>
''' The commands of the Window menu (frmMain.mnuWindowMenu_DropDown dispatches on them): show or
''' hide the explorer, the search window and the Google Maps window, show all tool windows
''' (MainForm), hide all (ToolForm), move them back beside the main window (ImageForm) and switch
''' the tool windows' transparency (QBrowserForm). Tool windows report their own kind as
''' ttt_FormType.
''' </summary>
Public Enum eFormTypes
    MainForm = 0
    ToolForm = 1
    ImageForm = 2
    QBrowserForm = 3
    ExplorerForm = 4
    SearchForm = 5
    GoogleMapsForm = 6
End Enum
