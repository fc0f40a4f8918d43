' Editor kinds keyed by fixed integers; 2 and 9–11 are unassigned.
Namespace Entities.Properties
	Public Enum EditType
		TextEdit = 0
		MaskEdit = 1
		PickEdit = 3
		CheckEdit = 4
		DateEdit = 5
		SpinEdit = 6
		TimeEdit = 7
		HyperlinkEdit = 8
		ColourEdit = 12
	End Enum
End Namespace
