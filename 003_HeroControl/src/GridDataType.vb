''' <summary>
''' Lists the kinds of data a grid column can hold: ten base members numbered 0 through 9 in
''' declaration order, plus many alias spellings that reuse those numbers. Because an alias shares
''' its base member's value, any spelling compares equal to that base member, so code testing a
''' column's type needs only the base names. Turning an aliased value back into text yields one of
''' its names, not necessarily the base one. Note that [Long] maps to DayType, not IntegerType.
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
	' The other spellings the client's forms use, each sharing the value of the type it means.
	[Integer] = IntegerType : Numeric = IntegerType : NumericInteger = IntegerType : intCount = IntegerType : LongType = IntegerType : Quantity = IntegerType : EditNum = IntegerType : Phone = IntegerType : Mask = IntegerType : Percentage = IntegerType : Unknown = IntegerType
	[String] = StringType : Text = StringType : AlphaNumeric = StringType : Character = StringType : strString = StringType : gdtString = StringType : TextType = StringType : hroTextType = StringType : Code = StringType : Alpha = StringType : EditText = StringType : eString = StringType : tString = StringType : IsCharacter = StringType : [Char] = StringType : Varchar = StringType
	[Date] = DateType : dtmDate = DateType : hroDateType = DateType : _Date = DateType : tShortDate = DateType : gdtDate = DateType : ItemDate = DateType : DateSel = DateType : DateTime = DateType
	Day = DayType : [Long] = DayType
	Time = TimeType : hroTimeType = TimeType : ItemTime = TimeType
	[Boolean] = BooleanType : YesOrNo = BooleanType : CheckBox = BooleanType : CheckBoxType = BooleanType : SelectOne = BooleanType : Status = BooleanType
	[Decimal] = DecimalType : AmountLarge = DecimalType : Money = DecimalType : Currency = DecimalType : tCurrency = DecimalType
	LookUpCode = DigitType
	SortData = SortType
	PartialDate = DateApproxType
End Enum
