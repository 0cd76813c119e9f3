Option Strict Off
Option Explicit On

Namespace Infrastructure.Syncdata

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
    Public Class WorkorderSyncdata

        Private idField As UInteger

        Private int_project0Field As Byte

        Private int_project1Field As Byte

        Private int_project2Field As UShort

        Private int_companyField As Byte

        Private int_custom4Field As Byte

        Private str_workingsiteField As String

        Private str_commentField As Object

        Private int_statusField As Byte

        Private time_startField As Date

        Private time_endField As Object

        Private time_createdField As String

        Private time_modifiedField As String

        Private str_corporatenoField As Object

        Private str_assignerField As String

        Private str_invoicemarkingField As Object

        Private str_invoice_nameField As Object

        Private str_invoice_address1Field As Object

        Private str_invoice_address2Field As Object

        Private str_invoice_postcodeField As Object

        Private str_invoice_cityField As Object

        Private str_invoice_phoneField As Object

        Private str_invoice_mobileField As Object

        Private str_invoice_faxField As Object

        Private str_invoice_emailField As Object

        Private str_noField As Object

        Private str_descriptionField As String

        Private int_custom3Field As Byte

        Private int_custom2Field As Byte

        Private str_contactpersonField As String

        Private str_contactphoneField As Object

        Private int_debitmethodField As Byte

        Private int_priceField As Byte

        Private int_subcontentField As Object

        Private int_ordertypeField As Byte

        Private int_officeField As Byte

        Private int_salesmanField As UShort

        Private str_pricelistField As Byte

        Private str_timeField As Object

        Private str_buyernameField As Object

        Private str_buyerphoneField As Object

        Private str_cityField As Object

        Private str_customtext2Field As Object

        Private int_flagsField As Byte

        Private str_ordermarkingField As Object

        Private str_customtext3Field As Object

        Private int_preinvoiceField As Byte

        Private str_projectField As UInteger

        Private time_invoicedField As Object

        Private int_managerField As UShort

        Private str_contactemailField As Object

        Private str_buyeremailField As Object

        Private dec_latitudeField As Decimal

        Private dec_longitudeField As Decimal

        Private time_timestampField As Object

        Private dec_headingField As Object

        Private dec_speedField As Object

        Private time_receivedField As Object

        Private dec_accuracyField As Object

        Private int_custom1Field As Byte

        Private int_custom5Field As Byte

        Private str_customtext1Field As Object

        Private int_splitreferenceField As Object

        Private time_yearmonthField As String

        Private str_yearField As UShort

        Private int_scheme_existsField As Object

        Private str_xmlcodeField As Object

        Private str_corporateno_separateField As Object

        Private str_assigner_separateField As Object

        Private str_invoicemarking_separateField As Object

        Private str_invoice_name_separateField As Object

        Private str_invoice_address1_separateField As Object

        Private str_invoice_address2_separateField As Object

        Private str_invoice_postcode_separateField As Object

        Private str_invoice_city_separateField As Object

        Private str_invoice_phone_separateField As Object

        Private str_invoice_mobile_separateField As Object

        Private str_invoice_fax_separateField As Object

        Private str_invoice_email_separateField As Object

        Private str_no_separateField As Object

        Private str_pricelist_separateField As Object

        Private str_buyername_separateField As Object

        Private str_buyerphone_separateField As Object

        Private str_buyeremail_separateField As Object

        Private time_lasttimereportField As Object

        Private time_status0Field As String

        Private time_status1Field As Object

        Private time_status2Field As Object

        Private time_status3Field As Object

        Private time_status4Field As Object

        Private time_status5Field As Object

        Private time_status6Field As Object

        Private str_external_referenceField As Object

        Private int_custom6Field As Byte

        Private int_custom7Field As Byte

        Private int_custom8Field As Byte

        Private int_custom9Field As Byte

        Private str_customtext4Field As Object

        Private str_customtext5Field As Object

        Private str_customtext6Field As Object

        Private str_customtext7Field As Object

        Private str_customtext8Field As Object

        Private str_customtext9Field As Object

        Private str_assigner_actualField As String

        Private int_days_nyinkommen_pagaendeField As Byte

        Private int_days_nyinkommen_avslutadField As Object

        Private int_days_avslutad_faktureradField As Object

        Private int_days_nyinkommen_faktureradField As Object

        Private int_days_lasttimereport_faktureradField As Object

        Public Property id() As UInteger
            Get
                Return Me.idField
            End Get
            Set(value As UInteger)
                Me.idField = value
            End Set
        End Property

        Public Property int_project0() As Byte
            Get
                Return Me.int_project0Field
            End Get
            Set(value As Byte)
                Me.int_project0Field = value
            End Set
        End Property

        Public Property int_project1() As Byte
            Get
                Return Me.int_project1Field
            End Get
            Set(value As Byte)
                Me.int_project1Field = value
            End Set
        End Property

        Public Property int_project2() As UShort
            Get
                Return Me.int_project2Field
            End Get
            Set(value As UShort)
                Me.int_project2Field = value
            End Set
        End Property

        Public Property int_company() As Byte
            Get
                Return Me.int_companyField
            End Get
            Set(value As Byte)
                Me.int_companyField = value
            End Set
        End Property

        Public Property int_custom4() As Byte
            Get
                Return Me.int_custom4Field
            End Get
            Set(value As Byte)
                Me.int_custom4Field = value
            End Set
        End Property

        Public Property str_workingsite() As String
            Get
                Return Me.str_workingsiteField
            End Get
            Set(value As String)
                Me.str_workingsiteField = value
            End Set
        End Property

        Public Property str_comment() As Object
            Get
                Return Me.str_commentField
            End Get
            Set(value As Object)
                Me.str_commentField = value
            End Set
        End Property

        Public Property int_status() As Byte
            Get
                Return Me.int_statusField
            End Get
            Set(value As Byte)
                Me.int_statusField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property time_start() As Date
            Get
                Return Me.time_startField
            End Get
            Set(value As Date)
                Me.time_startField = value
            End Set
        End Property

        Public Property time_end() As Object
            Get
                Return Me.time_endField
            End Get
            Set(value As Object)
                Me.time_endField = value
            End Set
        End Property

        Public Property time_created() As String
            Get
                Return Me.time_createdField
            End Get
            Set(value As String)
                Me.time_createdField = value
            End Set
        End Property

        Public Property time_modified() As String
            Get
                Return Me.time_modifiedField
            End Get
            Set(value As String)
                Me.time_modifiedField = value
            End Set
        End Property

        Public Property str_corporateno() As Object
            Get
                Return Me.str_corporatenoField
            End Get
            Set(value As Object)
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

        Public Property str_invoicemarking() As Object
            Get
                Return Me.str_invoicemarkingField
            End Get
            Set(value As Object)
                Me.str_invoicemarkingField = value
            End Set
        End Property

        Public Property str_invoice_name() As Object
            Get
                Return Me.str_invoice_nameField
            End Get
            Set(value As Object)
                Me.str_invoice_nameField = value
            End Set
        End Property

        Public Property str_invoice_address1() As Object
            Get
                Return Me.str_invoice_address1Field
            End Get
            Set(value As Object)
                Me.str_invoice_address1Field = value
            End Set
        End Property

        Public Property str_invoice_address2() As Object
            Get
                Return Me.str_invoice_address2Field
            End Get
            Set(value As Object)
                Me.str_invoice_address2Field = value
            End Set
        End Property

        Public Property str_invoice_postcode() As Object
            Get
                Return Me.str_invoice_postcodeField
            End Get
            Set(value As Object)
                Me.str_invoice_postcodeField = value
            End Set
        End Property

        Public Property str_invoice_city() As Object
            Get
                Return Me.str_invoice_cityField
            End Get
            Set(value As Object)
                Me.str_invoice_cityField = value
            End Set
        End Property

        Public Property str_invoice_phone() As Object
            Get
                Return Me.str_invoice_phoneField
            End Get
            Set(value As Object)
                Me.str_invoice_phoneField = value
            End Set
        End Property

        Public Property str_invoice_mobile() As Object
            Get
                Return Me.str_invoice_mobileField
            End Get
            Set(value As Object)
                Me.str_invoice_mobileField = value
            End Set
        End Property

        Public Property str_invoice_fax() As Object
            Get
                Return Me.str_invoice_faxField
            End Get
            Set(value As Object)
                Me.str_invoice_faxField = value
            End Set
        End Property

        Public Property str_invoice_email() As Object
            Get
                Return Me.str_invoice_emailField
            End Get
            Set(value As Object)
                Me.str_invoice_emailField = value
            End Set
        End Property

        Public Property str_no() As Object
            Get
                Return Me.str_noField
            End Get
            Set(value As Object)
                Me.str_noField = value
            End Set
        End Property

        Public Property str_description() As String
            Get
                Return Me.str_descriptionField
            End Get
            Set(value As String)
                Me.str_descriptionField = value
            End Set
        End Property

        Public Property int_custom3() As Byte
            Get
                Return Me.int_custom3Field
            End Get
            Set(value As Byte)
                Me.int_custom3Field = value
            End Set
        End Property

        Public Property int_custom2() As Byte
            Get
                Return Me.int_custom2Field
            End Get
            Set(value As Byte)
                Me.int_custom2Field = value
            End Set
        End Property

        Public Property str_contactperson() As String
            Get
                Return Me.str_contactpersonField
            End Get
            Set(value As String)
                Me.str_contactpersonField = value
            End Set
        End Property

        Public Property str_contactphone() As Object
            Get
                Return Me.str_contactphoneField
            End Get
            Set(value As Object)
                Me.str_contactphoneField = value
            End Set
        End Property

        Public Property int_debitmethod() As Byte
            Get
                Return Me.int_debitmethodField
            End Get
            Set(value As Byte)
                Me.int_debitmethodField = value
            End Set
        End Property

        Public Property int_price() As Byte
            Get
                Return Me.int_priceField
            End Get
            Set(value As Byte)
                Me.int_priceField = value
            End Set
        End Property

        Public Property int_subcontent() As Object
            Get
                Return Me.int_subcontentField
            End Get
            Set(value As Object)
                Me.int_subcontentField = value
            End Set
        End Property

        Public Property int_ordertype() As Byte
            Get
                Return Me.int_ordertypeField
            End Get
            Set(value As Byte)
                Me.int_ordertypeField = value
            End Set
        End Property

        Public Property int_office() As Byte
            Get
                Return Me.int_officeField
            End Get
            Set(value As Byte)
                Me.int_officeField = value
            End Set
        End Property

        Public Property int_salesman() As UShort
            Get
                Return Me.int_salesmanField
            End Get
            Set(value As UShort)
                Me.int_salesmanField = value
            End Set
        End Property

        Public Property str_pricelist() As Byte
            Get
                Return Me.str_pricelistField
            End Get
            Set(value As Byte)
                Me.str_pricelistField = value
            End Set
        End Property

        Public Property str_time() As Object
            Get
                Return Me.str_timeField
            End Get
            Set(value As Object)
                Me.str_timeField = value
            End Set
        End Property

        Public Property str_buyername() As Object
            Get
                Return Me.str_buyernameField
            End Get
            Set(value As Object)
                Me.str_buyernameField = value
            End Set
        End Property

        Public Property str_buyerphone() As Object
            Get
                Return Me.str_buyerphoneField
            End Get
            Set(value As Object)
                Me.str_buyerphoneField = value
            End Set
        End Property

        Public Property str_city() As Object
            Get
                Return Me.str_cityField
            End Get
            Set(value As Object)
                Me.str_cityField = value
            End Set
        End Property

        Public Property str_customtext2() As Object
            Get
                Return Me.str_customtext2Field
            End Get
            Set(value As Object)
                Me.str_customtext2Field = value
            End Set
        End Property

        Public Property int_flags() As Byte
            Get
                Return Me.int_flagsField
            End Get
            Set(value As Byte)
                Me.int_flagsField = value
            End Set
        End Property

        Public Property str_ordermarking() As Object
            Get
                Return Me.str_ordermarkingField
            End Get
            Set(value As Object)
                Me.str_ordermarkingField = value
            End Set
        End Property

        Public Property str_customtext3() As Object
            Get
                Return Me.str_customtext3Field
            End Get
            Set(value As Object)
                Me.str_customtext3Field = value
            End Set
        End Property

        Public Property int_preinvoice() As Byte
            Get
                Return Me.int_preinvoiceField
            End Get
            Set(value As Byte)
                Me.int_preinvoiceField = value
            End Set
        End Property

        Public Property str_project() As UInteger
            Get
                Return Me.str_projectField
            End Get
            Set(value As UInteger)
                Me.str_projectField = value
            End Set
        End Property

        Public Property time_invoiced() As Object
            Get
                Return Me.time_invoicedField
            End Get
            Set(value As Object)
                Me.time_invoicedField = value
            End Set
        End Property

        Public Property int_manager() As UShort
            Get
                Return Me.int_managerField
            End Get
            Set(value As UShort)
                Me.int_managerField = value
            End Set
        End Property

        Public Property str_contactemail() As Object
            Get
                Return Me.str_contactemailField
            End Get
            Set(value As Object)
                Me.str_contactemailField = value
            End Set
        End Property

        Public Property str_buyeremail() As Object
            Get
                Return Me.str_buyeremailField
            End Get
            Set(value As Object)
                Me.str_buyeremailField = value
            End Set
        End Property

        Public Property dec_latitude() As Decimal
            Get
                Return Me.dec_latitudeField
            End Get
            Set(value As Decimal)
                Me.dec_latitudeField = value
            End Set
        End Property

        Public Property dec_longitude() As Decimal
            Get
                Return Me.dec_longitudeField
            End Get
            Set(value As Decimal)
                Me.dec_longitudeField = value
            End Set
        End Property

        Public Property time_timestamp() As Object
            Get
                Return Me.time_timestampField
            End Get
            Set(value As Object)
                Me.time_timestampField = value
            End Set
        End Property

        Public Property dec_heading() As Object
            Get
                Return Me.dec_headingField
            End Get
            Set(value As Object)
                Me.dec_headingField = value
            End Set
        End Property

        Public Property dec_speed() As Object
            Get
                Return Me.dec_speedField
            End Get
            Set(value As Object)
                Me.dec_speedField = value
            End Set
        End Property

        Public Property time_received() As Object
            Get
                Return Me.time_receivedField
            End Get
            Set(value As Object)
                Me.time_receivedField = value
            End Set
        End Property

        Public Property dec_accuracy() As Object
            Get
                Return Me.dec_accuracyField
            End Get
            Set(value As Object)
                Me.dec_accuracyField = value
            End Set
        End Property

        Public Property int_custom1() As Byte
            Get
                Return Me.int_custom1Field
            End Get
            Set(value As Byte)
                Me.int_custom1Field = value
            End Set
        End Property

        Public Property int_custom5() As Byte
            Get
                Return Me.int_custom5Field
            End Get
            Set(value As Byte)
                Me.int_custom5Field = value
            End Set
        End Property

        Public Property str_customtext1() As Object
            Get
                Return Me.str_customtext1Field
            End Get
            Set(value As Object)
                Me.str_customtext1Field = value
            End Set
        End Property

        Public Property int_splitreference() As Object
            Get
                Return Me.int_splitreferenceField
            End Get
            Set(value As Object)
                Me.int_splitreferenceField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="gYearMonth")> _
        Public Property time_yearmonth() As String
            Get
                Return Me.time_yearmonthField
            End Get
            Set(value As String)
                Me.time_yearmonthField = value
            End Set
        End Property

        Public Property str_year() As UShort
            Get
                Return Me.str_yearField
            End Get
            Set(value As UShort)
                Me.str_yearField = value
            End Set
        End Property

        Public Property int_scheme_exists() As Object
            Get
                Return Me.int_scheme_existsField
            End Get
            Set(value As Object)
                Me.int_scheme_existsField = value
            End Set
        End Property

        Public Property str_xmlcode() As Object
            Get
                Return Me.str_xmlcodeField
            End Get
            Set(value As Object)
                Me.str_xmlcodeField = value
            End Set
        End Property

        Public Property str_corporateno_separate() As Object
            Get
                Return Me.str_corporateno_separateField
            End Get
            Set(value As Object)
                Me.str_corporateno_separateField = value
            End Set
        End Property

        Public Property str_assigner_separate() As Object
            Get
                Return Me.str_assigner_separateField
            End Get
            Set(value As Object)
                Me.str_assigner_separateField = value
            End Set
        End Property

        Public Property str_invoicemarking_separate() As Object
            Get
                Return Me.str_invoicemarking_separateField
            End Get
            Set(value As Object)
                Me.str_invoicemarking_separateField = value
            End Set
        End Property

        Public Property str_invoice_name_separate() As Object
            Get
                Return Me.str_invoice_name_separateField
            End Get
            Set(value As Object)
                Me.str_invoice_name_separateField = value
            End Set
        End Property

        Public Property str_invoice_address1_separate() As Object
            Get
                Return Me.str_invoice_address1_separateField
            End Get
            Set(value As Object)
                Me.str_invoice_address1_separateField = value
            End Set
        End Property

        Public Property str_invoice_address2_separate() As Object
            Get
                Return Me.str_invoice_address2_separateField
            End Get
            Set(value As Object)
                Me.str_invoice_address2_separateField = value
            End Set
        End Property

        Public Property str_invoice_postcode_separate() As Object
            Get
                Return Me.str_invoice_postcode_separateField
            End Get
            Set(value As Object)
                Me.str_invoice_postcode_separateField = value
            End Set
        End Property

        Public Property str_invoice_city_separate() As Object
            Get
                Return Me.str_invoice_city_separateField
            End Get
            Set(value As Object)
                Me.str_invoice_city_separateField = value
            End Set
        End Property

        Public Property str_invoice_phone_separate() As Object
            Get
                Return Me.str_invoice_phone_separateField
            End Get
            Set(value As Object)
                Me.str_invoice_phone_separateField = value
            End Set
        End Property

        Public Property str_invoice_mobile_separate() As Object
            Get
                Return Me.str_invoice_mobile_separateField
            End Get
            Set(value As Object)
                Me.str_invoice_mobile_separateField = value
            End Set
        End Property

        Public Property str_invoice_fax_separate() As Object
            Get
                Return Me.str_invoice_fax_separateField
            End Get
            Set(value As Object)
                Me.str_invoice_fax_separateField = value
            End Set
        End Property

        Public Property str_invoice_email_separate() As Object
            Get
                Return Me.str_invoice_email_separateField
            End Get
            Set(value As Object)
                Me.str_invoice_email_separateField = value
            End Set
        End Property

        Public Property str_no_separate() As Object
            Get
                Return Me.str_no_separateField
            End Get
            Set(value As Object)
                Me.str_no_separateField = value
            End Set
        End Property

        Public Property str_pricelist_separate() As Object
            Get
                Return Me.str_pricelist_separateField
            End Get
            Set(value As Object)
                Me.str_pricelist_separateField = value
            End Set
        End Property

        Public Property str_buyername_separate() As Object
            Get
                Return Me.str_buyername_separateField
            End Get
            Set(value As Object)
                Me.str_buyername_separateField = value
            End Set
        End Property

        Public Property str_buyerphone_separate() As Object
            Get
                Return Me.str_buyerphone_separateField
            End Get
            Set(value As Object)
                Me.str_buyerphone_separateField = value
            End Set
        End Property

        Public Property str_buyeremail_separate() As Object
            Get
                Return Me.str_buyeremail_separateField
            End Get
            Set(value As Object)
                Me.str_buyeremail_separateField = value
            End Set
        End Property

        Public Property time_lasttimereport() As Object
            Get
                Return Me.time_lasttimereportField
            End Get
            Set(value As Object)
                Me.time_lasttimereportField = value
            End Set
        End Property

        Public Property time_status0() As String
            Get
                Return Me.time_status0Field
            End Get
            Set(value As String)
                Me.time_status0Field = value
            End Set
        End Property

        Public Property time_status1() As Object
            Get
                Return Me.time_status1Field
            End Get
            Set(value As Object)
                Me.time_status1Field = value
            End Set
        End Property

        Public Property time_status2() As Object
            Get
                Return Me.time_status2Field
            End Get
            Set(value As Object)
                Me.time_status2Field = value
            End Set
        End Property

        Public Property time_status3() As Object
            Get
                Return Me.time_status3Field
            End Get
            Set(value As Object)
                Me.time_status3Field = value
            End Set
        End Property

        Public Property time_status4() As Object
            Get
                Return Me.time_status4Field
            End Get
            Set(value As Object)
                Me.time_status4Field = value
            End Set
        End Property

        Public Property time_status5() As Object
            Get
                Return Me.time_status5Field
            End Get
            Set(value As Object)
                Me.time_status5Field = value
            End Set
        End Property

        Public Property time_status6() As Object
            Get
                Return Me.time_status6Field
            End Get
            Set(value As Object)
                Me.time_status6Field = value
            End Set
        End Property

        Public Property str_external_reference() As Object
            Get
                Return Me.str_external_referenceField
            End Get
            Set(value As Object)
                Me.str_external_referenceField = value
            End Set
        End Property

        Public Property int_custom6() As Byte
            Get
                Return Me.int_custom6Field
            End Get
            Set(value As Byte)
                Me.int_custom6Field = value
            End Set
        End Property

        Public Property int_custom7() As Byte
            Get
                Return Me.int_custom7Field
            End Get
            Set(value As Byte)
                Me.int_custom7Field = value
            End Set
        End Property

        Public Property int_custom8() As Byte
            Get
                Return Me.int_custom8Field
            End Get
            Set(value As Byte)
                Me.int_custom8Field = value
            End Set
        End Property

        Public Property int_custom9() As Byte
            Get
                Return Me.int_custom9Field
            End Get
            Set(value As Byte)
                Me.int_custom9Field = value
            End Set
        End Property

        Public Property str_customtext4() As Object
            Get
                Return Me.str_customtext4Field
            End Get
            Set(value As Object)
                Me.str_customtext4Field = value
            End Set
        End Property

        Public Property str_customtext5() As Object
            Get
                Return Me.str_customtext5Field
            End Get
            Set(value As Object)
                Me.str_customtext5Field = value
            End Set
        End Property

        Public Property str_customtext6() As Object
            Get
                Return Me.str_customtext6Field
            End Get
            Set(value As Object)
                Me.str_customtext6Field = value
            End Set
        End Property

        Public Property str_customtext7() As Object
            Get
                Return Me.str_customtext7Field
            End Get
            Set(value As Object)
                Me.str_customtext7Field = value
            End Set
        End Property

        Public Property str_customtext8() As Object
            Get
                Return Me.str_customtext8Field
            End Get
            Set(value As Object)
                Me.str_customtext8Field = value
            End Set
        End Property

        Public Property str_customtext9() As Object
            Get
                Return Me.str_customtext9Field
            End Get
            Set(value As Object)
                Me.str_customtext9Field = value
            End Set
        End Property

        Public Property str_assigner_actual() As String
            Get
                Return Me.str_assigner_actualField
            End Get
            Set(value As String)
                Me.str_assigner_actualField = value
            End Set
        End Property

        Public Property int_days_nyinkommen_pagaende() As Byte
            Get
                Return Me.int_days_nyinkommen_pagaendeField
            End Get
            Set(value As Byte)
                Me.int_days_nyinkommen_pagaendeField = value
            End Set
        End Property

        Public Property int_days_nyinkommen_avslutad() As Object
            Get
                Return Me.int_days_nyinkommen_avslutadField
            End Get
            Set(value As Object)
                Me.int_days_nyinkommen_avslutadField = value
            End Set
        End Property

        Public Property int_days_avslutad_fakturerad() As Object
            Get
                Return Me.int_days_avslutad_faktureradField
            End Get
            Set(value As Object)
                Me.int_days_avslutad_faktureradField = value
            End Set
        End Property

        Public Property int_days_nyinkommen_fakturerad() As Object
            Get
                Return Me.int_days_nyinkommen_faktureradField
            End Get
            Set(value As Object)
                Me.int_days_nyinkommen_faktureradField = value
            End Set
        End Property

        Public Property int_days_lasttimereport_fakturerad() As Object
            Get
                Return Me.int_days_lasttimereport_faktureradField
            End Get
            Set(value As Object)
                Me.int_days_lasttimereport_faktureradField = value
            End Set
        End Property
    End Class


End Namespace
