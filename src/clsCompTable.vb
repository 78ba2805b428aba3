''' <summary>
''' Serializable record of three integers (orderValue, charValue, occurrence), each exposed through
''' a plain Friend property with no validation, so any Integer, including zero or negative values,
''' is stored unchanged.
''' </summary>
<Serializable()> Class clsCompTable
	Private mOrderValue As Integer
	Private mCharValue As Integer
	Private mOccurrence As Integer
	
	Friend Property orderValue() As Integer
		Get
			Return mOrderValue
		End Get
		Set(ByVal value As Integer)
			mOrderValue = value
		End Set
	End Property
	
	Friend Property charValue() As Integer
		Get
			Return mCharValue
		End Get
		Set(ByVal value As Integer)
			mCharValue = value
		End Set
	End Property
	
	Friend Property occurrence() As Integer
		Get
			Return mOccurrence
		End Get
		Set(ByVal value As Integer)
			mOccurrence = value
		End Set
	End Property
End Class
