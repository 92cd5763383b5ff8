''' <summary>
''' Column data types; declaration order fixes each member's integer value.
''' </summary>
Public Enum GridDataType
	IntegerType
	StringType
	DateType
	DayType
	TimeType
	BooleanType
	DecimalType
	'can be both negative and positive (+,-)
	DigitType
	SortType
	DateApproxType
End Enum
