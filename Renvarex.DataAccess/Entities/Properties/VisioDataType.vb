' Property data types numbered zero to seven; brackets escape keyword names.
Namespace Entities.Properties
	Public Enum VisioDataType
		[String] = 0
		ListFix = 1
		Number = 2
		Bool = 3
		ListVar = 4
		[Date] = 5
		Duration = 6
		Currency = 7
	End Enum
End Namespace
