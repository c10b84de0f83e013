''' <summary>
''' Marks a tool window of the program that frmMain owns and that takes part in its messages (the
''' AllowShowAll, AllowHideAll and Receive... flags). The calls to it are late-bound, so it carries
''' no members.
''' </summary>
Public Interface IFreqity
End Interface
