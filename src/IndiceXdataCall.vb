''' <summary>
''' Assigns fixed indices 0 to 7, with four Display entries at 1 to 4.
''' </summary>
Public Enum IndiceXdataCall

	AppName = 0

	DisplayD = 1
	DisplayN = 2
	DisplayL = 3
	DisplayE = 4

	DisplayNotes = 5

	MarkHandle = 6

	Scale = 7

End Enum
