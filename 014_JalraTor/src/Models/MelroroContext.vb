' Entity Framework 6 context that gives the program one set per table or view and fixes how some
' of their columns are typed in the database. Both constructors turn off database initialization,
' so EF never creates or changes the schema and the tables must already exist. When the model is
' first built, OnModelCreating sets decimal precision and scale on money, quantity, rate and
' position columns, marks some text columns as non-Unicode, and marks one column as fixed-length.
' The model is then cached for the context type, so these settings hold for every instance.
Imports System.Data.Entity

Namespace Models
Public Class MelroroContext
    Inherits DbContext
    ''' <summary>
    ''' The base constructor is called implicitly here, so EF finds the connection by its own
    ''' convention from the context's type name rather than from a string passed in.
    ''' </summary>
    Public Sub New()
        ' Passing Nothing means no initializer runs: EF does not check, create or migrate the
        ' database, and a missing table only fails when a query touches it. The setting is global
        ' for the context type, not per instance.
        Database.SetInitializer(Of MelroroContext)(Nothing)
    End Sub
    Public Sub New(dsn As String)
        ' "MelroroContext" is looked up as a named connection string. The connection string set on
        ' the next line replaces it, so it must be set before the first query opens the
        ' connection.
        MyBase.New("MelroroContext")
        Database.Connection.ConnectionString = dsn
        ' Repeated here so a context built with an explicit connection string also skips
        ' initialization, whichever constructor runs first.
        Database.SetInitializer(Of MelroroContext)(Nothing)
    End Sub

    ''' <summary>
    ''' EF fills each of these DbSet properties when the context is constructed, because each has a
    ''' setter; the setters are not meant to be assigned by callers.
    ''' </summary>
    Public Overridable Property projectview() As DbSet(Of projectview)
    Public Overridable Property workorderview() As DbSet(Of workorderview)
    Public Overridable Property supplier_fraud_list() As DbSet(Of supplier_fraud_list)
    Public Overridable Property company() As DbSet(Of company)
    Public Overridable Property meta_setting() As DbSet(Of meta_setting)
    Public Overridable Property object_property() As DbSet(Of object_property)
    Public Overridable Property object_value() As DbSet(Of object_value)
    Public Overridable Property external_sync() As DbSet(Of external_sync)
    Public Overridable Property external_sync_config() As DbSet(Of external_sync_config)
    Public Overridable Property edinote() As DbSet(Of edinote)
    Public Overridable Property edinote_line() As DbSet(Of edinote_line)
    Public Overridable Property project() As DbSet(Of project)
    Public Overridable Property workorder() As DbSet(Of workorder)
    Public Overridable Property article() As DbSet(Of article)
    Public Overridable Property article_imported_link() As DbSet(Of article_imported_link)
    Public Overridable Property supplierinvoice() As DbSet(Of supplierinvoice)
    Public Overridable Property supplierinvoice_gram() As DbSet(Of supplierinvoice_gram)
    Public Overridable Property supplierinvoice_model() As DbSet(Of supplierinvoice_model)
    Public Overridable Property imported_account() As DbSet(Of imported_account)
    Public Overridable Property imported_article() As DbSet(Of imported_article)
    Public Overridable Property imported_contact() As DbSet(Of imported_contact)
    Public Overridable Property imported_currency() As DbSet(Of imported_currency)
    Public Overridable Property imported_customer() As DbSet(Of imported_customer)
    Public Overridable Property imported_discount() As DbSet(Of imported_discount)
    Public Overridable Property imported_invoice() As DbSet(Of imported_invoice)
    Public Overridable Property imported_invoice_file() As DbSet(Of imported_invoice_file)
    Public Overridable Property imported_invoice_payment() As DbSet(Of imported_invoice_payment)
    Public Overridable Property imported_price() As DbSet(Of imported_price)
    Public Overridable Property imported_pricecondition() As DbSet(Of imported_pricecondition)
    Public Overridable Property imported_pricelist() As DbSet(Of imported_pricelist)
    Public Overridable Property imported_project() As DbSet(Of imported_project)
    Public Overridable Property imported_supplier() As DbSet(Of imported_supplier)
    Public Overridable Property imported_supplierinvoice() As DbSet(Of imported_supplierinvoice)
    Public Overridable Property imported_supplierinvoice_payment() As DbSet(Of imported_supplierinvoice_payment)
    Public Overridable Property imported_voucher() As DbSet(Of imported_voucher)

    ''' <summary>
    ''' HasPrecision(p, s) allows p digits in total, with s of them after the point, so p minus s
    ''' digits remain for the whole part; values with more decimals than s do not keep them once
    ''' saved.
    ''' </summary>
    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
        'edinote_line
        modelBuilder.Entity(Of edinote_line)().Property(Function(e) e.dec_quantity).HasPrecision(8, 2)
        ' (8,2) allows at most 999999.99 for quantities and discounts, while (14,2) allows prices
        ' up to 999999999999.99.
        modelBuilder.Entity(Of edinote_line)().Property(Function(e) e.dec_pricebuy).HasPrecision(14, 2)
        modelBuilder.Entity(Of edinote_line)().Property(Function(e) e.dec_discount).HasPrecision(8, 2)
        modelBuilder.Entity(Of edinote_line)().Property(Function(e) e.dec_price).HasPrecision(14, 2)
        modelBuilder.Entity(Of edinote_line)().Property(Function(e) e.dec_invoicequantity).HasPrecision(8, 2)
        'project
        modelBuilder.Entity(Of project)().Property(Function(e) e.dec_latitude).HasPrecision(8, 5)
        modelBuilder.Entity(Of project)().Property(Function(e) e.dec_longitude).HasPrecision(8, 5)
        modelBuilder.Entity(Of project)().Property(Function(e) e.dec_heading).HasPrecision(8, 5)
        modelBuilder.Entity(Of project)().Property(Function(e) e.dec_speed).HasPrecision(8, 5)
        ' The two-argument HasPrecision exists only for decimal properties, so this property is a
        ' Decimal despite its prefix. At (8,2) a value such as 12.50 is stored exactly.
        modelBuilder.Entity(Of project)().Property(Function(e) e.int_supplierinvoicechargepercent).HasPrecision(8, 2)
        modelBuilder.Entity(Of project)().Property(Function(e) e.dec_temperature).HasPrecision(8, 5)

        'workorder
        modelBuilder.Entity(Of workorder)().Property(Function(w) w.dec_latitude).HasPrecision(8, 5)
        modelBuilder.Entity(Of workorder)().Property(Function(w) w.dec_longitude).HasPrecision(8, 5)
        modelBuilder.Entity(Of workorder)().Property(Function(w) w.dec_heading).HasPrecision(8, 5)
        modelBuilder.Entity(Of workorder)().Property(Function(w) w.dec_speed).HasPrecision(8, 5)
        modelBuilder.Entity(Of workorder)().Property(Function(w) w.dec_temperature).HasPrecision(8, 5)

        'article
        modelBuilder.Entity(Of article)().Property(Function(a) a.dec_pricebuy).HasPrecision(14, 2)
        modelBuilder.Entity(Of article)().Property(Function(a) a.dec_price).HasPrecision(14, 2)
        modelBuilder.Entity(Of article)().Property(Function(a) a.dec_consumption).HasPrecision(14, 2)
        modelBuilder.Entity(Of article)().Property(Function(a) a.dec_latitude).HasPrecision(8, 5)
        modelBuilder.Entity(Of article)().Property(Function(a) a.dec_longitude).HasPrecision(8, 5)
        modelBuilder.Entity(Of article)().Property(Function(a) a.dec_heading).HasPrecision(8, 5)
        modelBuilder.Entity(Of article)().Property(Function(a) a.dec_speed).HasPrecision(8, 5)

        'supplierinvoice
        modelBuilder.Entity(Of supplierinvoice)().Property(Function(a) a.dec_total).HasPrecision(14, 2)
        ' (10,2) caps cargo fees at 99999999.99, which is lower than the 14-digit cap used for the
        ' invoice totals.
        modelBuilder.Entity(Of supplierinvoice)().Property(Function(a) a.dec_cargo_fee).HasPrecision(10, 2)
        modelBuilder.Entity(Of supplierinvoice)().Property(Function(a) a.dec_vat_amount).HasPrecision(14, 2)
        ' (12,6) keeps six decimals for exchange rates, e.g. 10.123456, and allows up to six whole
        ' digits.
        modelBuilder.Entity(Of supplierinvoice)().Property(Function(a) a.dec_currency_rate).HasPrecision(12, 6)
        modelBuilder.Entity(Of supplierinvoice)().Property(Function(a) a.dec_auto_total).HasPrecision(14, 2)
        modelBuilder.Entity(Of supplierinvoice)().Property(Function(a) a.dec_auto_cargo_fee).HasPrecision(10, 2)
        modelBuilder.Entity(Of supplierinvoice)().Property(Function(a) a.dec_auto_vat_amount).HasPrecision(14, 2)
        modelBuilder.Entity(Of supplierinvoice)().Property(Function(a) a.dec_auto_currency_rate).HasPrecision(12, 6)
        ' The _old columns use the same (14,2) as dec_auto_total and dec_auto_vat_amount, so
        ' copying a value into them loses no digits.
        modelBuilder.Entity(Of supplierinvoice)().Property(Function(a) a.dec_auto_total_old).HasPrecision(14, 2)
        modelBuilder.Entity(Of supplierinvoice)().Property(Function(a) a.dec_auto_vat_amount_old).HasPrecision(14, 2)
        'imported_invoice
        modelBuilder.Entity(Of imported_invoice)().Property(Function(e) e.dec_sum).HasPrecision(14, 2)
        ' Scale 0 stores whole numbers only, so unlike dec_sum and dec_invoice_total no fractional
        ' part of this total is kept.
        modelBuilder.Entity(Of imported_invoice)().Property(Function(e) e.dec_total).HasPrecision(18, 0)
        modelBuilder.Entity(Of imported_invoice)().Property(Function(e) e.dec_invoice_total).HasPrecision(14, 2)

        'imported_invoice_payment
        modelBuilder.Entity(Of imported_invoice_payment)().Property(Function(e) e.dec_sum).HasPrecision(14, 2)

        'imported_price
        modelBuilder.Entity(Of imported_price)().Property(Function(e) e.dec_price).HasPrecision(14, 2)

        'imported_supplierinvoice_payment
        modelBuilder.Entity(Of imported_supplierinvoice_payment)().Property(Function(e) e.dec_sum).HasPrecision(14, 2)

        ' IsUnicode(False) maps the column as non-Unicode text, so EF sends string parameters
        ' compared against it as non-Unicode too. The precisions below repeat those set for
        ' project so values read through the view have the same scale.
        modelBuilder.Entity(Of projectview)().Property(Function(e) e.str_project).IsUnicode(False)
        modelBuilder.Entity(Of projectview)().Property(Function(e) e.dec_latitude).HasPrecision(8, 5)
        modelBuilder.Entity(Of projectview)().Property(Function(e) e.dec_longitude).HasPrecision(8, 5)
        modelBuilder.Entity(Of projectview)().Property(Function(e) e.dec_heading).HasPrecision(8, 5)
        modelBuilder.Entity(Of projectview)().Property(Function(e) e.dec_speed).HasPrecision(8, 5)
        ' Uses the same decimal (8,2) as project.int_supplierinvoicechargepercent.
        modelBuilder.Entity(Of projectview)().Property(Function(e) e.int_supplierinvoicechargepercent).HasPrecision(8, 2)

        modelBuilder.Entity(Of workorderview)().Property(Function(e) e.str_project).IsUnicode(False)
        modelBuilder.Entity(Of workorderview)().Property(Function(e) e.dec_latitude).HasPrecision(8, 5)
        modelBuilder.Entity(Of workorderview)().Property(Function(e) e.dec_longitude).HasPrecision(8, 5)
        modelBuilder.Entity(Of workorderview)().Property(Function(e) e.dec_heading).HasPrecision(8, 5)
        modelBuilder.Entity(Of workorderview)().Property(Function(e) e.dec_speed).HasPrecision(8, 5)
        ' IsUnicode applies only to string properties, so time_yearmonth is a String despite its
        ' prefix.
        modelBuilder.Entity(Of workorderview)().Property(Function(e) e.time_yearmonth).IsUnicode(False)
        modelBuilder.Entity(Of workorderview)().Property(Function(e) e.str_year).IsUnicode(False)

        ' IsFixedLength applies only to string or binary properties, so int_writebackid is one of
        ' those and maps to a fixed-length column. Values shorter than the column come back
        ' padded, with spaces for text or zero bytes for binary.
        modelBuilder.Entity(Of external_sync)().Property(Function(e) e.int_writebackid).IsFixedLength()
    End Sub

End Class
End Namespace
