' Holds one vendor record as a flat set of read/write values: identity and address text, posting
' and payment codes, money totals in two forms, document counts, bank-remittance settings, a group
' of D_x0026_B fields, filter strings and an ETag. Every property is a plain getter and setter
' over one private m_ field, with no validation, conversion, computation or events, so a value
' read back is exactly the last value written. No member reads or changes another, so an object
' can be filled in any order, partly or fully. Members never assigned keep the .NET defaults for
' their types.
Namespace Dynamics.Nav.Models
''' <summary>
''' No constructor is declared, so the implicit parameterless one leaves every field at its default:
''' Nothing for String, 0 for Integer and Decimal, False for Boolean and Date.MinValue for Date.
''' Instances are mutable and carry no locking, so code that writes one object from several threads
''' has to coordinate those writes itself. Friend keeps the type inside its own assembly.
''' </summary>
Friend Class VendorList
    ''' <summary>
    ''' Nothing here enforces that No is present or unique. Equals and GetHashCode are not
    ''' overridden, so two instances holding the same No are still different objects: reference
    ''' equality from Object decides, and a Dictionary keyed by VendorList will not merge them.
    ''' </summary>
    Public Property No() As String
        Get
            Return m_No
        End Get
        Set(value As String)
            m_No = value
        End Set
    End Property
    ''' <summary>
    ''' Each backing field is read and written only by its own property, and no code in the class
    ''' bypasses the setter. If a property's type changes, its m_ field has to change with it so
    ''' that getter and setter keep the same type.
    ''' </summary>
    Private m_No As String
    ''' <summary>
    ''' Name starts as Nothing on a fresh instance. Calling Name.Trim() right after New raises
    ''' NullReferenceException, so callers should test with String.IsNullOrEmpty or IsNothing first.
    ''' </summary>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property
    Private m_Name As String
    ''' <summary>
    ''' Search_Name is separate storage: assigning Name leaves it untouched. Code that expects the
    ''' two to match has to set both.
    ''' </summary>
    Public Property Search_Name() As String
        Get
            Return m_Search_Name
        End Get
        Set(value As String)
            m_Search_Name = value
        End Set
    End Property
    Private m_Search_Name As String
    Public Property Name_2() As String
        Get
            Return m_Name_2
        End Get
        Set(value As String)
            m_Name_2 = value
        End Set
    End Property
    Private m_Name_2 As String
    ''' <summary>
    ''' Address and Address_2 stay two separate values and are never joined or trimmed here. No
    ''' length limit is applied, so text longer than any target column passes through unchanged.
    ''' </summary>
    Public Property Address() As String
        Get
            Return m_Address
        End Get
        Set(value As String)
            m_Address = value
        End Set
    End Property
    Private m_Address As String
    Public Property Address_2() As String
        Get
            Return m_Address_2
        End Get
        Set(value As String)
            m_Address_2 = value
        End Set
    End Property
    Private m_Address_2 As String
    Public Property City() As String
        Get
            Return m_City
        End Get
        Set(value As String)
            m_City = value
        End Set
    End Property
    Private m_City As String
    Public Property Contact() As String
        Get
            Return m_Contact
        End Get
        Set(value As String)
            m_Contact = value
        End Set
    End Property
    Private m_Contact As String
    ''' <summary>
    ''' Phone_No is kept as text, so leading zeros, spaces and a plus sign survive exactly as
    ''' written. No format check is made.
    ''' </summary>
    Public Property Phone_No() As String
        Get
            Return m_Phone_No
        End Get
        Set(value As String)
            m_Phone_No = value
        End Set
    End Property
    Private m_Phone_No As String
    Public Property Vendor_Posting_Group() As String
        Get
            Return m_Vendor_Posting_Group
        End Get
        Set(value As String)
            m_Vendor_Posting_Group = value
        End Set
    End Property
    Private m_Vendor_Posting_Group As String
    ''' <summary>
    ''' Currency_Code is never used by the class. Each amount and its _LCY twin are stored exactly
    ''' as given and never converted. For example, Balance = 100 and Balance_LCY = 0 can sit side by
    ''' side with no error.
    ''' </summary>
    Public Property Currency_Code() As String
        Get
            Return m_Currency_Code
        End Get
        Set(value As String)
            m_Currency_Code = value
        End Set
    End Property
    Private m_Currency_Code As String
    Public Property Language_Code() As String
        Get
            Return m_Language_Code
        End Get
        Set(value As String)
            m_Language_Code = value
        End Set
    End Property
    Private m_Language_Code As String
    ''' <summary>
    ''' Statistics_Group is Integer while the neighbouring codes are String, so it cannot hold text.
    ''' The default 0 cannot be told apart from an explicitly assigned 0.
    ''' </summary>
    Public Property Statistics_Group() As Integer
        Get
            Return m_Statistics_Group
        End Get
        Set(value As Integer)
            m_Statistics_Group = value
        End Set
    End Property
    Private m_Statistics_Group As Integer
    Public Property Payment_Terms_Code() As String
        Get
            Return m_Payment_Terms_Code
        End Get
        Set(value As String)
            m_Payment_Terms_Code = value
        End Set
    End Property
    Private m_Payment_Terms_Code As String
    Public Property Purchaser_Code() As String
        Get
            Return m_Purchaser_Code
        End Get
        Set(value As String)
            m_Purchaser_Code = value
        End Set
    End Property
    Private m_Purchaser_Code As String
    Public Property Country_Region_Code() As String
        Get
            Return m_Country_Region_Code
        End Get
        Set(value As String)
            m_Country_Region_Code = value
        End Set
    End Property
    Private m_Country_Region_Code As String
    ''' <summary>
    ''' Blocked is a String, not a Boolean. Any text is accepted and nothing maps it to a flag, so
    ''' code deciding whether a vendor is blocked must read the text itself. The default Nothing
    ''' differs from any assigned value.
    ''' </summary>
    Public Property Blocked() As String
        Get
            Return m_Blocked
        End Get
        Set(value As String)
            m_Blocked = value
        End Set
    End Property
    Private m_Blocked As String
    ''' <summary>
    ''' Pay_to_Vendor_No is just text. The class does not check that another record with that No
    ''' exists, and it may equal this object's own No.
    ''' </summary>
    Public Property Pay_to_Vendor_No() As String
        Get
            Return m_Pay_to_Vendor_No
        End Get
        Set(value As String)
            m_Pay_to_Vendor_No = value
        End Set
    End Property
    Private m_Pay_to_Vendor_No As String
    ''' <summary>
    ''' An unassigned Last_Date_Modified reads as Date.MinValue, the earliest representable Date, so
    ''' checks for "not set" have to compare against Date.MinValue. The setter stores the whole
    ''' value, including any time of day and its Kind.
    ''' </summary>
    Public Property Last_Date_Modified() As Date
        Get
            Return m_Last_Date_Modified
        End Get
        Set(value As Date)
            m_Last_Date_Modified = value
        End Set
    End Property
    Private m_Last_Date_Modified As Date
    ''' <summary>
    ''' Decimal keeps amounts exact in base ten: 0.1D + 0.2D equals 0.3D, whereas the same sum in
    ''' Double does not. Totals across many records therefore add without binary rounding drift. A
    ''' new instance reads 0D here.
    ''' </summary>
    Public Property Balance() As Decimal
        Get
            Return m_Balance
        End Get
        Set(value As Decimal)
            m_Balance = value
        End Set
    End Property
    Private m_Balance As Decimal
    Public Property Balance_LCY() As Decimal
        Get
            Return m_Balance_LCY
        End Get
        Set(value As Decimal)
            m_Balance_LCY = value
        End Set
    End Property
    Private m_Balance_LCY As Decimal
    ''' <summary>
    ''' Net_Change is stored, never derived. With Invoice_Amounts = 500 and Payments = 200,
    ''' Net_Change still reads whatever was last assigned (0 on a new object), because no member
    ''' computes it from the others.
    ''' </summary>
    Public Property Net_Change() As Decimal
        Get
            Return m_Net_Change
        End Get
        Set(value As Decimal)
            m_Net_Change = value
        End Set
    End Property
    Private m_Net_Change As Decimal
    Public Property Net_Change_LCY() As Decimal
        Get
            Return m_Net_Change_LCY
        End Get
        Set(value As Decimal)
            m_Net_Change_LCY = value
        End Set
    End Property
    Private m_Net_Change_LCY As Decimal
    Public Property Purchases_LCY() As Decimal
        Get
            Return m_Purchases_LCY
        End Get
        Set(value As Decimal)
            m_Purchases_LCY = value
        End Set
    End Property
    Private m_Purchases_LCY As Decimal
    ''' <summary>
    ''' Balance_Due has no link to Balance. Either may be larger, and a caller that needs them
    ''' consistent must assign both from the same source.
    ''' </summary>
    Public Property Balance_Due() As Decimal
        Get
            Return m_Balance_Due
        End Get
        Set(value As Decimal)
            m_Balance_Due = value
        End Set
    End Property
    Private m_Balance_Due As Decimal
    Public Property Balance_Due_LCY() As Decimal
        Get
            Return m_Balance_Due_LCY
        End Get
        Set(value As Decimal)
            m_Balance_Due_LCY = value
        End Set
    End Property
    Private m_Balance_Due_LCY As Decimal
    ''' <summary>
    ''' Payments and Payments_LCY, like each amount and its _LCY twin below, are independent fields.
    ''' Updating one never touches the other.
    ''' </summary>
    Public Property Payments() As Decimal
        Get
            Return m_Payments
        End Get
        Set(value As Decimal)
            m_Payments = value
        End Set
    End Property
    Private m_Payments As Decimal
    Public Property Invoice_Amounts() As Decimal
        Get
            Return m_Invoice_Amounts
        End Get
        Set(value As Decimal)
            m_Invoice_Amounts = value
        End Set
    End Property
    Private m_Invoice_Amounts As Decimal
    Public Property Cr_Memo_Amounts() As Decimal
        Get
            Return m_Cr_Memo_Amounts
        End Get
        Set(value As Decimal)
            m_Cr_Memo_Amounts = value
        End Set
    End Property
    Private m_Cr_Memo_Amounts As Decimal
    Public Property Payments_LCY() As Decimal
        Get
            Return m_Payments_LCY
        End Get
        Set(value As Decimal)
            m_Payments_LCY = value
        End Set
    End Property
    Private m_Payments_LCY As Decimal
    ''' <summary>
    ''' The _LCY amounts for invoices and credit memos follow the same rule: stored as given, never
    ''' summed into Balance_LCY or Net_Change_LCY.
    ''' </summary>
    Public Property Inv_Amounts_LCY() As Decimal
        Get
            Return m_Inv_Amounts_LCY
        End Get
        Set(value As Decimal)
            m_Inv_Amounts_LCY = value
        End Set
    End Property
    Private m_Inv_Amounts_LCY As Decimal
    Public Property Cr_Memo_Amounts_LCY() As Decimal
        Get
            Return m_Cr_Memo_Amounts_LCY
        End Get
        Set(value As Decimal)
            m_Cr_Memo_Amounts_LCY = value
        End Set
    End Property
    Private m_Cr_Memo_Amounts_LCY As Decimal
    ''' <summary>
    ''' Application_Method is free text with no list of allowed values. A misspelt value is stored
    ''' without complaint.
    ''' </summary>
    Public Property Application_Method() As String
        Get
            Return m_Application_Method
        End Get
        Set(value As String)
            m_Application_Method = value
        End Set
    End Property
    Private m_Application_Method As String
    Public Property VAT_Registration_No() As String
        Get
            Return m_VAT_Registration_No
        End Get
        Set(value As String)
            m_VAT_Registration_No = value
        End Set
    End Property
    Private m_VAT_Registration_No As String
    Public Property Gen_Bus_Posting_Group() As String
        Get
            Return m_Gen_Bus_Posting_Group
        End Get
        Set(value As String)
            m_Gen_Bus_Posting_Group = value
        End Set
    End Property
    Private m_Gen_Bus_Posting_Group As String
    Public Property Post_Code() As String
        Get
            Return m_Post_Code
        End Get
        Set(value As String)
            m_Post_Code = value
        End Set
    End Property
    Private m_Post_Code As String
    Public Property E_Mail() As String
        Get
            Return m_E_Mail
        End Get
        Set(value As String)
            m_E_Mail = value
        End Set
    End Property
    Private m_E_Mail As String
    Public Property Home_Page() As String
        Get
            Return m_Home_Page
        End Get
        Set(value As String)
            m_Home_Page = value
        End Set
    End Property
    Private m_Home_Page As String
    Public Property VAT_Bus_Posting_Group() As String
        Get
            Return m_VAT_Bus_Posting_Group
        End Get
        Set(value As String)
            m_VAT_Bus_Posting_Group = value
        End Set
    End Property
    Private m_VAT_Bus_Posting_Group As String
    ''' <summary>
    ''' The document counts are Integer with no lower bound, so negative values are accepted.
    ''' No_of_Pstd_Invoices and No_of_Invoices are separate, and setting one never increments the
    ''' other.
    ''' </summary>
    Public Property No_of_Pstd_Invoices() As Integer
        Get
            Return m_No_of_Pstd_Invoices
        End Get
        Set(value As Integer)
            m_No_of_Pstd_Invoices = value
        End Set
    End Property
    Private m_No_of_Pstd_Invoices As Integer
    Public Property No_of_Pstd_Credit_Memos() As Integer
        Get
            Return m_No_of_Pstd_Credit_Memos
        End Get
        Set(value As Integer)
            m_No_of_Pstd_Credit_Memos = value
        End Set
    End Property
    Private m_No_of_Pstd_Credit_Memos As Integer
    Public Property No_of_Invoices() As Integer
        Get
            Return m_No_of_Invoices
        End Get
        Set(value As Integer)
            m_No_of_Invoices = value
        End Set
    End Property
    Private m_No_of_Invoices As Integer
    Public Property No_of_Credit_Memos() As Integer
        Get
            Return m_No_of_Credit_Memos
        End Get
        Set(value As Integer)
            m_No_of_Credit_Memos = value
        End Set
    End Property
    Private m_No_of_Credit_Memos As Integer
    Public Property Vendor_Chain() As String
        Get
            Return m_Vendor_Chain
        End Get
        Set(value As String)
            m_Vendor_Chain = value
        End Set
    End Property
    Private m_Vendor_Chain As String
    Public Property Chain_Classification() As String
        Get
            Return m_Chain_Classification
        End Get
        Set(value As String)
            m_Chain_Classification = value
        End Set
    End Property
    Private m_Chain_Classification As String
    Public Property Bank_Code() As String
        Get
            Return m_Bank_Code
        End Get
        Set(value As String)
            m_Bank_Code = value
        End Set
    End Property
    Private m_Bank_Code As String
    ''' <summary>
    ''' Remittance defaults to False, so an object whose flag was never assigned looks the same as
    ''' one explicitly set to False.
    ''' </summary>
    Public Property Remittance() As Boolean
        Get
            Return m_Remittance
        End Get
        Set(value As Boolean)
            m_Remittance = value
        End Set
    End Property
    Private m_Remittance As Boolean
    ''' <summary>
    ''' The remittance account, agreement and bank fields are kept even while Remittance is False.
    ''' Nothing clears them when the flag changes.
    ''' </summary>
    Public Property Remittance_Account_Code() As String
        Get
            Return m_Remittance_Account_Code
        End Get
        Set(value As String)
            m_Remittance_Account_Code = value
        End Set
    End Property
    Private m_Remittance_Account_Code As String
    Public Property Recipient_Bank_Account_No() As String
        Get
            Return m_Recipient_Bank_Account_No
        End Get
        Set(value As String)
            m_Recipient_Bank_Account_No = value
        End Set
    End Property
    Private m_Recipient_Bank_Account_No As String
    Public Property Remittance_Agreement_Code() As String
        Get
            Return m_Remittance_Agreement_Code
        End Get
        Set(value As String)
            m_Remittance_Agreement_Code = value
        End Set
    End Property
    Private m_Remittance_Agreement_Code As String
    Public Property BOLS_Text_Code() As String
        Get
            Return m_BOLS_Text_Code
        End Get
        Set(value As String)
            m_BOLS_Text_Code = value
        End Set
    End Property
    Private m_BOLS_Text_Code As String
    ''' <summary>
    ''' The three invoice reference slots and the three credit slots below are independent strings
    ''' with no fill order. Slot 2 may hold text while slot 1 is Nothing, and nothing shifts values
    ''' between slots.
    ''' </summary>
    Public Property Recipient_ref_1_inv() As String
        Get
            Return m_Recipient_ref_1_inv
        End Get
        Set(value As String)
            m_Recipient_ref_1_inv = value
        End Set
    End Property
    Private m_Recipient_ref_1_inv As String
    Public Property Recipient_ref_2_inv() As String
        Get
            Return m_Recipient_ref_2_inv
        End Get
        Set(value As String)
            m_Recipient_ref_2_inv = value
        End Set
    End Property
    Private m_Recipient_ref_2_inv As String
    Public Property Recipient_ref_3_inv() As String
        Get
            Return m_Recipient_ref_3_inv
        End Get
        Set(value As String)
            m_Recipient_ref_3_inv = value
        End Set
    End Property
    Private m_Recipient_ref_3_inv As String
    Public Property Recipient_ref_1_cred() As String
        Get
            Return m_Recipient_ref_1_cred
        End Get
        Set(value As String)
            m_Recipient_ref_1_cred = value
        End Set
    End Property
    Private m_Recipient_ref_1_cred As String
    Public Property Recipient_ref_2_cred() As String
        Get
            Return m_Recipient_ref_2_cred
        End Get
        Set(value As String)
            m_Recipient_ref_2_cred = value
        End Set
    End Property
    Private m_Recipient_ref_2_cred As String
    Public Property Recipient_ref_3_cred() As String
        Get
            Return m_Recipient_ref_3_cred
        End Get
        Set(value As String)
            m_Recipient_ref_3_cred = value
        End Set
    End Property
    Private m_Recipient_ref_3_cred As String
    ''' <summary>
    ''' Payment_Type_Code_Domestic and Payment_Type_Code_Abroad can both be set at once. The class
    ''' never picks one based on Country_Region_Code or any other member.
    ''' </summary>
    Public Property Payment_Type_Code_Domestic() As String
        Get
            Return m_Payment_Type_Code_Domestic
        End Get
        Set(value As String)
            m_Payment_Type_Code_Domestic = value
        End Set
    End Property
    Private m_Payment_Type_Code_Domestic As String
    Public Property Charges_Domestic() As String
        Get
            Return m_Charges_Domestic
        End Get
        Set(value As String)
            m_Charges_Domestic = value
        End Set
    End Property
    Private m_Charges_Domestic As String
    Public Property Warning_Notice() As String
        Get
            Return m_Warning_Notice
        End Get
        Set(value As String)
            m_Warning_Notice = value
        End Set
    End Property
    Private m_Warning_Notice As String
    Public Property Warning_Text() As String
        Get
            Return m_Warning_Text
        End Get
        Set(value As String)
            m_Warning_Text = value
        End Set
    End Property
    Private m_Warning_Text As String
    ''' <summary>
    ''' SWIFT is stored verbatim, with no check on length or characters. SWIFT_Remb_Bank is a
    ''' separate value and is not filled from it.
    ''' </summary>
    Public Property SWIFT() As String
        Get
            Return m_SWIFT
        End Get
        Set(value As String)
            m_SWIFT = value
        End Set
    End Property
    Private m_SWIFT As String
    Public Property Bank_Name() As String
        Get
            Return m_Bank_Name
        End Get
        Set(value As String)
            m_Bank_Name = value
        End Set
    End Property
    Private m_Bank_Name As String
    ''' <summary>
    ''' Bank_Address_1 to Bank_Address_3 are three unrelated slots. Any of them may be Nothing while
    ''' a later one has text.
    ''' </summary>
    Public Property Bank_Address_1() As String
        Get
            Return m_Bank_Address_1
        End Get
        Set(value As String)
            m_Bank_Address_1 = value
        End Set
    End Property
    Private m_Bank_Address_1 As String
    Public Property Bank_Address_2() As String
        Get
            Return m_Bank_Address_2
        End Get
        Set(value As String)
            m_Bank_Address_2 = value
        End Set
    End Property
    Private m_Bank_Address_2 As String
    Public Property Bank_Address_3() As String
        Get
            Return m_Bank_Address_3
        End Get
        Set(value As String)
            m_Bank_Address_3 = value
        End Set
    End Property
    Private m_Bank_Address_3 As String
    Public Property SWIFT_Remb_Bank() As String
        Get
            Return m_SWIFT_Remb_Bank
        End Get
        Set(value As String)
            m_SWIFT_Remb_Bank = value
        End Set
    End Property
    Private m_SWIFT_Remb_Bank As String
    ''' <summary>
    ''' Rcpt_Bank_Country_Region_Code is separate from Country_Region_Code and
    ''' Telex_Country_Region_Code. Setting one does not copy it to the others.
    ''' </summary>
    Public Property Rcpt_Bank_Country_Region_Code() As String
        Get
            Return m_Rcpt_Bank_Country_Region_Code
        End Get
        Set(value As String)
            m_Rcpt_Bank_Country_Region_Code = value
        End Set
    End Property
    Private m_Rcpt_Bank_Country_Region_Code As String
    Public Property Recipient_Confirmation() As String
        Get
            Return m_Recipient_Confirmation
        End Get
        Set(value As String)
            m_Recipient_Confirmation = value
        End Set
    End Property
    Private m_Recipient_Confirmation As String
    Public Property Telex_Country_Region_Code() As String
        Get
            Return m_Telex_Country_Region_Code
        End Get
        Set(value As String)
            m_Telex_Country_Region_Code = value
        End Set
    End Property
    Private m_Telex_Country_Region_Code As String
    Public Property Telex_Fax_No() As String
        Get
            Return m_Telex_Fax_No
        End Get
        Set(value As String)
            m_Telex_Fax_No = value
        End Set
    End Property
    Private m_Telex_Fax_No As String
    Public Property Recipient_Contact() As String
        Get
            Return m_Recipient_Contact
        End Get
        Set(value As String)
            m_Recipient_Contact = value
        End Set
    End Property
    Private m_Recipient_Contact As String
    Public Property Recipient_Ref_Abroad() As String
        Get
            Return m_Recipient_Ref_Abroad
        End Get
        Set(value As String)
            m_Recipient_Ref_Abroad = value
        End Set
    End Property
    Private m_Recipient_Ref_Abroad As String
    Public Property Payment_Type_Code_Abroad() As String
        Get
            Return m_Payment_Type_Code_Abroad
        End Get
        Set(value As String)
            m_Payment_Type_Code_Abroad = value
        End Set
    End Property
    Private m_Payment_Type_Code_Abroad As String
    Public Property Specification_Norges_Bank() As String
        Get
            Return m_Specification_Norges_Bank
        End Get
        Set(value As String)
            m_Specification_Norges_Bank = value
        End Set
    End Property
    Private m_Specification_Norges_Bank As String
    ''' <summary>
    ''' To_Own_Account and Own_Vendor_Recipient_Ref both default to False. As with Remittance, unset
    ''' and false cannot be told apart.
    ''' </summary>
    Public Property To_Own_Account() As Boolean
        Get
            Return m_To_Own_Account
        End Get
        Set(value As Boolean)
            m_To_Own_Account = value
        End Set
    End Property
    Private m_To_Own_Account As Boolean
    Public Property Charges_Abroad() As String
        Get
            Return m_Charges_Abroad
        End Get
        Set(value As String)
            m_Charges_Abroad = value
        End Set
    End Property
    Private m_Charges_Abroad As String
    Public Property Own_Vendor_Recipient_Ref() As Boolean
        Get
            Return m_Own_Vendor_Recipient_Ref
        End Get
        Set(value As Boolean)
            m_Own_Vendor_Recipient_Ref = value
        End Set
    End Property
    Private m_Own_Vendor_Recipient_Ref As Boolean
    ''' <summary>
    ''' Members with the D_x0026_B prefix form one group by name only. Nothing here treats them as a
    ''' unit, and each can be set or left at its default alone. Public names like this are what
    ''' callers bind to, so renaming one breaks every use of it.
    ''' </summary>
    Public Property D_x0026_B_Rating() As String
        Get
            Return m_D_x0026_B_Rating
        End Get
        Set(value As String)
            m_D_x0026_B_Rating = value
        End Set
    End Property
    Private m_D_x0026_B_Rating As String
    Public Property D_x0026_B_Rating_Description() As String
        Get
            Return m_D_x0026_B_Rating_Description
        End Get
        Set(value As String)
            m_D_x0026_B_Rating_Description = value
        End Set
    End Property
    Private m_D_x0026_B_Rating_Description As String
    ''' <summary>
    ''' D_x0026_B_Last_Updated and D_x0026_B_Monitoring_Updated follow the same Date.MinValue
    ''' default as Last_Date_Modified, so the same "not set" check applies.
    ''' </summary>
    Public Property D_x0026_B_Last_Updated() As Date
        Get
            Return m_D_x0026_B_Last_Updated
        End Get
        Set(value As Date)
            m_D_x0026_B_Last_Updated = value
        End Set
    End Property
    Private m_D_x0026_B_Last_Updated As Date
    ''' <summary>
    ''' D_x0026_B_Limit is Integer, unlike the Decimal amounts above, so it holds whole numbers
    ''' only, up to 2,147,483,647. A value converted with CInt before assignment rounds half to
    ''' even: 1500.5D becomes 1500 and 1501.5D becomes 1502.
    ''' </summary>
    Public Property D_x0026_B_Limit() As Integer
        Get
            Return m_D_x0026_B_Limit
        End Get
        Set(value As Integer)
            m_D_x0026_B_Limit = value
        End Set
    End Property
    Private m_D_x0026_B_Limit As Integer
    Public Property D_x0026_B_Duns_No() As String
        Get
            Return m_D_x0026_B_Duns_No
        End Get
        Set(value As String)
            m_D_x0026_B_Duns_No = value
        End Set
    End Property
    Private m_D_x0026_B_Duns_No As String
    ''' <summary>
    ''' D_x0026_B_Branch defaults to False, like the other Boolean members.
    ''' </summary>
    Public Property D_x0026_B_Branch() As Boolean
        Get
            Return m_D_x0026_B_Branch
        End Get
        Set(value As Boolean)
            m_D_x0026_B_Branch = value
        End Set
    End Property
    Private m_D_x0026_B_Branch As Boolean
    Public Property D_x0026_B_Topmost_Company() As String
        Get
            Return m_D_x0026_B_Topmost_Company
        End Get
        Set(value As String)
            m_D_x0026_B_Topmost_Company = value
        End Set
    End Property
    Private m_D_x0026_B_Topmost_Company As String
    Public Property D_x0026_B_Parent_Company() As String
        Get
            Return m_D_x0026_B_Parent_Company
        End Get
        Set(value As String)
            m_D_x0026_B_Parent_Company = value
        End Set
    End Property
    Private m_D_x0026_B_Parent_Company As String
    Public Property D_x0026_B_Monitoring_Profile_Code() As String
        Get
            Return m_D_x0026_B_Monitoring_Profile_Code
        End Get
        Set(value As String)
            m_D_x0026_B_Monitoring_Profile_Code = value
        End Set
    End Property
    Private m_D_x0026_B_Monitoring_Profile_Code As String
    Public Property D_x0026_B_Monitoring_Updated() As Date
        Get
            Return m_D_x0026_B_Monitoring_Updated
        End Get
        Set(value As Date)
            m_D_x0026_B_Monitoring_Updated = value
        End Set
    End Property
    Private m_D_x0026_B_Monitoring_Updated As Date
    Public Property D_x0026_B_Customer_Type() As String
        Get
            Return m_D_x0026_B_Customer_Type
        End Get
        Set(value As String)
            m_D_x0026_B_Customer_Type = value
        End Set
    End Property
    Private m_D_x0026_B_Customer_Type As String
    Public Property D_x0026_B_Internal_Reference() As String
        Get
            Return m_D_x0026_B_Internal_Reference
        End Get
        Set(value As String)
            m_D_x0026_B_Internal_Reference = value
        End Set
    End Property
    Private m_D_x0026_B_Internal_Reference As String
    ''' <summary>
    ''' D_x0026_B_Social_Security_No is plain text with no format check, like the other identifiers
    ''' here.
    ''' </summary>
    Public Property D_x0026_B_Social_Security_No() As String
        Get
            Return m_D_x0026_B_Social_Security_No
        End Get
        Set(value As String)
            m_D_x0026_B_Social_Security_No = value
        End Set
    End Property
    Private m_D_x0026_B_Social_Security_No As String
    ''' <summary>
    ''' D_x0026_B_No_of_Score_Profiles is a stored Integer, not a count the class takes from any
    ''' collection, so it can disagree with other data without error.
    ''' </summary>
    Public Property D_x0026_B_No_of_Score_Profiles() As Integer
        Get
            Return m_D_x0026_B_No_of_Score_Profiles
        End Get
        Set(value As Integer)
            m_D_x0026_B_No_of_Score_Profiles = value
        End Set
    End Property
    Private m_D_x0026_B_No_of_Score_Profiles As Integer
    ''' <summary>
    ''' The filter members hold filter expressions as text. Nothing here parses or applies them, and
    ''' changing one has no effect on the amounts stored in the same object.
    ''' </summary>
    Public Property Global_Dimension_1_Filter() As String
        Get
            Return m_Global_Dimension_1_Filter
        End Get
        Set(value As String)
            m_Global_Dimension_1_Filter = value
        End Set
    End Property
    Private m_Global_Dimension_1_Filter As String
    Public Property Global_Dimension_2_Filter() As String
        Get
            Return m_Global_Dimension_2_Filter
        End Get
        Set(value As String)
            m_Global_Dimension_2_Filter = value
        End Set
    End Property
    Private m_Global_Dimension_2_Filter As String
    Public Property Currency_Filter() As String
        Get
            Return m_Currency_Filter
        End Get
        Set(value As String)
            m_Currency_Filter = value
        End Set
    End Property
    Private m_Currency_Filter As String
    ''' <summary>
    ''' Date_Filter is a String, not a Date, so it can carry ranges or expressions that a single
    ''' Date could not. No conversion to Date happens here.
    ''' </summary>
    Public Property Date_Filter() As String
        Get
            Return m_Date_Filter
        End Get
        Set(value As String)
            m_Date_Filter = value
        End Set
    End Property
    Private m_Date_Filter As String
    ''' <summary>
    ''' ETag is opaque text that the class never compares or regenerates. After any amount is
    ''' changed, the object keeps its old ETag until a caller assigns a new one.
    ''' </summary>
    Public Property ETag() As String
        Get
            Return m_ETag
        End Get
        Set(value As String)
            m_ETag = value
        End Set
    End Property
    ''' <summary>
    ''' Last backing field. As with the others, the default Nothing stays until the property setter
    ''' is called.
    ''' </summary>
    Private m_ETag As String
End Class
End Namespace
