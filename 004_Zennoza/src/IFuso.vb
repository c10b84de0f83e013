''' <summary>
''' Marks a window that shows the project's objects beside the map. Nothing calls through it, so it
''' carries no members.
''' </summary>
Public Interface IFuso
End Interface
