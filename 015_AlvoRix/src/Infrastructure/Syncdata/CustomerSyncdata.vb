' Holds one customer as a plain XML-serializable record: number, company, corporate number,
' assigner, invoice contact details and a comment. Each public property only reads or writes its
' private backing field. XmlSerializer maps each property to a child element of the same name when
' the record is read or written, and nothing validates or converts the values in between.
Namespace Infrastructure.Syncdata
	''' <summary>
	''' The type is marked anonymous for schema purposes, and the root element has an empty
	''' namespace and may not be nil. Documents must therefore use an unqualified root element that
	''' holds these elements.
	''' </summary>
	<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
	System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)>
	Public Class CustomerSyncdata

		Private str_noField As String

		''' <summary>
		''' This field is typed String despite its prefix, so the element text is kept as written
		''' and no number parsing happens on read.
		''' </summary>
		Private int_companyField As String

		Private str_corporatenoField As String

		Private str_assignerField As String

		Private str_invoice_nameField As String

		Private str_invoice_address1Field As String

		Private str_invoice_address2Field As String

		Private str_invoice_postcodeField As String

		Private str_invoice_cityField As String

		Private str_invoice_phoneField As String

		Private str_invoice_mobileField As String

		Private str_invoice_faxField As String

		Private str_invoice_emailField As String

		Private str_commentField As String

		''' <summary>
		''' Each property name matches its element name exactly, so renaming a property changes the
		''' XML it reads and writes.
		''' </summary>
		Public Property str_no() As String
			Get
				Return Me.str_noField
			End Get
			Set(value As String)
				Me.str_noField = value
			End Set
		End Property

		Public Property int_company() As String
			Get
				Return Me.int_companyField
			End Get
			Set(value As String)
				Me.int_companyField = value
			End Set
		End Property

		Public Property str_corporateno() As String
			Get
				Return Me.str_corporatenoField
			End Get
			Set(value As String)
				Me.str_corporatenoField = value
			End Set
		End Property

		Public Property str_assigner() As String
			Get
				Return Me.str_assignerField
			End Get
			Set(value As String)
				Me.str_assignerField = value
			End Set
		End Property

		Public Property str_invoice_name() As String
			Get
				Return Me.str_invoice_nameField
			End Get
			Set(value As String)
				Me.str_invoice_nameField = value
			End Set
		End Property

		Public Property str_invoice_address1() As String
			Get
				Return Me.str_invoice_address1Field
			End Get
			Set(value As String)
				Me.str_invoice_address1Field = value
			End Set
		End Property

		Public Property str_invoice_address2() As String
			Get
				Return Me.str_invoice_address2Field
			End Get
			Set(value As String)
				Me.str_invoice_address2Field = value
			End Set
		End Property

		Public Property str_invoice_postcode() As String
			Get
				Return Me.str_invoice_postcodeField
			End Get
			Set(value As String)
				Me.str_invoice_postcodeField = value
			End Set
		End Property

		Public Property str_invoice_city() As String
			Get
				Return Me.str_invoice_cityField
			End Get
			Set(value As String)
				Me.str_invoice_cityField = value
			End Set
		End Property

		Public Property str_invoice_phone() As String
			Get
				Return Me.str_invoice_phoneField
			End Get
			Set(value As String)
				Me.str_invoice_phoneField = value
			End Set
		End Property

		Public Property str_invoice_mobile() As String
			Get
				Return Me.str_invoice_mobileField
			End Get
			Set(value As String)
				Me.str_invoice_mobileField = value
			End Set
		End Property

		Public Property str_invoice_fax() As String
			Get
				Return Me.str_invoice_faxField
			End Get
			Set(value As String)
				Me.str_invoice_faxField = value
			End Set
		End Property

		Public Property str_invoice_email() As String
			Get
				Return Me.str_invoice_emailField
			End Get
			Set(value As String)
				Me.str_invoice_emailField = value
			End Set
		End Property

		''' <summary>
		''' If an element is missing from the input, its property is left as Nothing.
		''' </summary>
		Public Property str_comment() As String
			Get
				Return Me.str_commentField
			End Get
			Set(value As String)
				Me.str_commentField = value
			End Set
		End Property

	End Class
End Namespace
