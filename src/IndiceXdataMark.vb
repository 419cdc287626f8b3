''' <summary>
''' Assigns fixed indices 0 to 13, with entries 7 to 10 and 11 to 13 grouped together.
''' </summary>
Public Enum IndiceXdataMark

	AppName = 0

	MarkNumber = 1

	RebarHandle1 = 2

	IsVariable = 3
	RebarHandle2 = 4

	Description = 5

	Scale = 6

	n = 7
	a = 8
	b = 9
	Spacing = 10

	IsConnectedToDimension = 11
	Extension = 12
	DimensionHandle = 13

End Enum
