''' <summary>
''' Names the fixed integer indices 0 to 10, one per named entry.
''' </summary>
Public Enum indiceXdataBarra
	NomeApplicazione = 0
	Diameter_ud = 1
	Modality = 2
	IncludeLocalDimensions = 3
	Scale = 4
	Direction = 5
	Hide45 = 6
	Hide90 = 7
	Hide135 = 8
	SpecialEnd1 = 9
	SpecialEnd2 = 10
End Enum
