''' <summary>
''' Groups pixel positions (down, current, origin), local coordinates, altitude, a text field and
''' WGS X/Y as public fields; being a structure, it is copied on assignment.
''' </summary>
Public Structure MouseInfo
	Public CKey As Single
	Public DownXpix As Int32
	Public DownYpix As Int32
	Public Xpix As Int32
	Public Ypix As Int32
	Public LocalX As Double
	Public LocalY As Double
	Public OrgXpix As Int32
	Public OrgYpix As Int32
	Public OrgLocalX As Double
	Public OrgLocalY As Double
	Public Altitude As Double
	Public DmtInfo As String
	Public PointOnPosWgsX As Double
	Public PointOnPosWgsY As Double
End Structure
