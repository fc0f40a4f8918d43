' Numbered choices for combining values: sum, average, maximum, minimum, concatenation.
Namespace Entities.Properties
	Public Enum AggregationMethod
		Sum = 0
		Average = 1
		Max = 2
		Min = 3
		Concatenate = 4
	End Enum
End Namespace
