''' <summary>
''' Selects kilograms (0) or pounds (1) as the unit of mass.
''' </summary>
Public Enum UnitsOfMass

	Kilograms = 0
	Pounds = 1

End Enum
