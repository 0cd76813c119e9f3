' Holds the process-wide state and helpers shared by the rest of the program. It defines numeric
' status and sync-type codes, public connection and configuration fields that
' ReadSystemConfiguration fills from the meta_setting table, and sanitizers that turn loose input
' into text for hand-built SQL. It also parses and formats project numbers, handles light XML and
' HTML text, pulls base64 attachments out of raw mail files, wraps FTP calls and writes log files.
' ReadSystemConfiguration must run before the project-number helpers, because getProjectSegments,
' getProjectString and isProject read the project_format_* fields it loads. The database helpers
' open their own connections from dsn, which is empty until it is assigned. All state lives in
' public module fields with no locking, except that the three log writers serialize on the module
' type.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Net
Imports JalraTor
Imports JalraTor.Models

Public Module MelroroCommon
    ' Ändra versionen i javascript-fältet i databasen också
    Public Const melroroServiceVersion As String = "2.03"

    Public Const simplekey As String = "YOUR_SIMPLE_KEY"
    Public Const updatesharedsecret As String = "YOUR_UPDATE_SHARED_SECRET"
    ''' <summary>
    ''' These reader, command and connection slots are plain shared module fields with no locking,
    ''' so every thread that touches them shares the same instance.
    ''' </summary>
    Public rs1 As System.Data.SqlClient.SqlDataReader
    Public rs2 As System.Data.SqlClient.SqlDataReader
    Public query As System.Data.SqlClient.SqlCommand
    Public pData As Integer
    Public rData As Integer
    ''' <summary>
    ''' The SQL Server and OLE DB connection slots below are only declared here. The helpers in this
    ''' module open their own local connections from dsn instead, and getProjectSegments,
    ''' isWorkorder and isProject use a local named conn that hides the module-level conn.
    ''' </summary>
    Public treeconn As SqlConnection
    Public conn As SqlConnection
    Public conn1 As SqlConnection
    Public conn2 As SqlConnection
    Public conn3 As SqlConnection
    Public conn4 As SqlConnection
    Public connbl As System.Data.OleDb.OleDbConnection
    Public connbl2 As System.Data.OleDb.OleDbConnection
    Public connBriljant As System.Data.OleDb.OleDbConnection
    Public connBriljant2 As System.Data.OleDb.OleDbConnection
    Public connBriljant3 As System.Data.OleDb.OleDbConnection

    'report status
    Public Const reportStatusNew = 0
    Public Const reportStatusProcessing = 1
    Public Const reportStatusSuccess = 2
    Public Const reportStatusFailed = 3

    ' SUPPLIER INVOICE

    ' Används i grids i Melroro. Statusar:
    Public Const supplierinvoiceStatusInlast = 0 ' Inläst externt, används ej internt
    Public Const supplierinvoiceStatusTolkad = 1 ' Inläst och grundläggande metadata är extraherad, används ej internt
    Public Const supplierinvoiceStatusAnkomstregistrerad = 2
    Public Const supplierinvoiceStatusDefinitivbokad = 3
    Public Const supplierinvoiceStatusMakulerad = 4
    Public Const supplierinvoiceStatusVantande = 5
    Public Const supplierinvoiceStatusAttesterad = 6
    Public Const supplierinvoiceStatusUnderkand = 7

    Public Const supplierinvoiceStatusVerifiering = 8 ' Ofärdiginbox, innan attest
    Public Const supplierinvoiceStatusVerifierad = 9 ' Inboxfaktura efter verifiering, före attest
    Public Const supplierinvoiceStatusOCR = 10  ' Alla som ligger i verifieringssteget men som saknar resultat från OCR-läsning

    ' Betalningsuppgiftsdagar
    Public Const DEFAULT_DUE_DAYS as Integer = 30

    ' IMPORT TYPES
    Public Const externalSyncImportVismaArticle = 1
    ''' <summary>
    ''' The sync-type codes are grouped by external system, but their values do not follow
    ''' declaration order. Codes from 100 upward are scattered among the groups, and 102 sits inside
    ''' the block that ends at 41. VB accepts two named constants with the same value, so check
    ''' every value in this list before adding a code.
    ''' </summary>
    Public Const externalSyncImportVismaCustomer = 2
    Public Const externalSyncImportVismaInvoice = 3
    Public Const externalSyncImportVismaPrice = 4
    Public Const externalSyncImportVismaPricelist = 5
    Public Const externalSyncImportVismaSupplierinvoice = 6
    Public Const externalSyncImportVismaVoucher = 7
    Public Const externalSyncExportVisma = 8
    Public Const externalSyncImportVismaMelroroArticle = 9
    Public Const externalSyncExportOcabskadorProjects = 10
    Public Const externalSyncExportOcabskadorFiles = 11
    Public Const externalSyncImportVismaContacts = 12
    Public Const externalSyncImportRapid = 13
    Public Const externalSyncImportVismaSuppliers = 14
    Public Const externalSyncImportVismaProfitCentres = 15
    Public Const externalSyncImportVismaAccounts = 16
    Public Const externalSyncImportVismaCurrencies = 17
    Public Const externalSyncImportVismaProjects = 18

    Public Const externalSyncExportPyramidSupplierinvoice = 19
    Public Const externalSyncImportPyramidSupplier = 20
    Public Const externalSyncImportPyramidAccount = 21
    Public Const externalSyncImportPyramidProfitcentre = 22
    Public Const externalSyncImportPyramidProject = 23
    Public Const externalSyncImportPyramidSupplierinvoice = 24

    Public Const externalSyncImportSupplierinvoice = 25

    Public Const externalSyncImportBLArticle = 26
    Public Const externalSyncImportBLCustomer = 27
    Public Const externalSyncImportBLInvoice = 28
    Public Const externalSyncImportBLPrice = 29
    Public Const externalSyncImportBLPricelist = 30
    Public Const externalSyncImportBLSupplierinvoice = 31
    Public Const externalSyncImportBLVoucher = 32
    Public Const externalSyncExportBL = 33
    Public Const externalSyncImportBLMelroroArticle = 34
    Public Const externalSyncImportBLContacts = 35
    Public Const externalSyncImportBLSuppliers = 36
    Public Const externalSyncImportBLProfitCentres = 37
    Public Const externalSyncImportBLAccounts = 38
    Public Const externalSyncImportBLCurrencies = 39
    Public Const externalSyncImportBLProjects = 40
    Public Const externalSyncImportBLDiscounts = 41

    ''' <summary>
    ''' Value 102 breaks the run of the block above it, so the next free code cannot be found by
    ''' adding one to the last entry of a block.
    ''' </summary>
    Public Const externalSyncImportBLCostobject = 102

    Public Const externalSyncImportSupplierinvoiceAutostore = 42

    Public Const externalSyncImportVismaMelroroProject = 43

    Public Const externalSyncImportFortnoxArticle = 44
    Public Const externalSyncImportFortnoxCustomer = 45
    Public Const externalSyncImportFortnoxInvoice = 46
    Public Const externalSyncImportFortnoxPrice = 47
    Public Const externalSyncImportFortnoxPricelist = 48
    Public Const externalSyncImportFortnoxSupplierinvoice = 49
    Public Const externalSyncImportFortnoxVoucher = 50
    Public Const externalSyncExportFortnox = 51
    Public Const externalSyncImportFortnoxMelroroArticle = 52
    Public Const externalSyncImportFortnoxContacts = 53
    Public Const externalSyncImportFortnoxSuppliers = 54
    Public Const externalSyncImportFortnoxProfitCentres = 55
    Public Const externalSyncImportFortnoxAccounts = 56
    Public Const externalSyncImportFortnoxCurrencies = 57
    Public Const externalSyncImportFortnoxProjects = 58
    Public Const externalSyncImportFortnoxMelroroProject = 59
    Public Const externalSyncImportFraudSupplier = 60
    Public Const externalSyncUploadToFtp = 61
    Public Const externalSyncScheduler = 62
    Public Const externalSyncMailreminders = 63
    Public Const externalSyncGeneralScript = 64

    Public Const externalSyncImportContractAutostore = 65

    Public Const externalSyncImportFortnox3Article = 66
    Public Const externalSyncImportFortnox3Customer = 67
    Public Const externalSyncImportFortnox3Invoice = 68
    Public Const externalSyncImportFortnox3Price = 69
    Public Const externalSyncImportFortnox3Pricelist = 70
    Public Const externalSyncImportFortnox3Supplierinvoice = 71
    Public Const externalSyncImportFortnox3Voucher = 72
    Public Const externalSyncExportFortnox3 = 73
    Public Const externalSyncImportFortnox3MelroroArticle = 74
    Public Const externalSyncImportFortnox3Contacts = 75
    Public Const externalSyncImportFortnox3Suppliers = 76
    Public Const externalSyncImportFortnox3ProfitCentres = 77
    Public Const externalSyncImportFortnox3Accounts = 78
    Public Const externalSyncImportFortnox3Currencies = 79
    Public Const externalSyncImportFortnox3Projects = 80
    Public Const externalSyncImportFortnox3MelroroProject = 81

    Public Const externalSyncExportExchange = 82
    Public Const externalSyncExportGoogleCalendar = 83

    Public Const externalSyncImportBriljantArticle = 84
    Public Const externalSyncImportBriljantCustomer = 85
    Public Const externalSyncImportBriljantInvoice = 86
    Public Const externalSyncImportBriljantPrice = 87
    Public Const externalSyncImportBriljantPricelist = 88
    Public Const externalSyncImportBriljantSupplierinvoice = 89
    Public Const externalSyncImportBriljantVoucher = 90
    Public Const externalSyncExportBriljant = 91
    Public Const externalSyncImportBriljantMelroroArticle = 92
    Public Const externalSyncImportBriljantContacts = 93
    Public Const externalSyncImportBriljantSuppliers = 94
    Public Const externalSyncImportBriljantProfitCentres = 95
    Public Const externalSyncImportBriljantAccounts = 96
    Public Const externalSyncImportBriljantCurrencies = 97
    Public Const externalSyncImportBriljantProjects = 98
    Public Const externalSyncImportBriljantDiscounts = 99
    Public Const externalSyncImportBriljantReadbackId = 101

    ''' <summary>
    ''' This block starts at 224, while the parallel block starts at 84. Because that block skips
    ''' 100, its readback code is 101 and this one is 239. The offset between matching entries is
    ''' therefore 140 for most pairs and 138 for the readback pair.
    ''' </summary>
    Public Const externalSyncImportBriljantASPArticle = 224
    Public Const externalSyncImportBriljantASPCustomer = 225
    Public Const externalSyncImportBriljantASPInvoice = 226
    Public Const externalSyncImportBriljantASPPrice = 227
    Public Const externalSyncImportBriljantASPPricelist = 228
    Public Const externalSyncImportBriljantASPSupplierinvoice = 229
    Public Const externalSyncImportBriljantASPVoucher = 230
    Public Const externalSyncImportBriljantASPMelroroArticle = 231
    Public Const externalSyncImportBriljantASPContacts = 232
    Public Const externalSyncImportBriljantASPSuppliers = 233
    Public Const externalSyncImportBriljantASPProfitCentres = 234
    Public Const externalSyncImportBriljantASPAccounts = 235
    Public Const externalSyncImportBriljantASPCurrencies = 236
    Public Const externalSyncImportBriljantASPProjects = 237
    Public Const externalSyncImportBriljantASPDiscounts = 238
    Public Const externalSyncImportBriljantASPReadbackId = 239

    Public Const externalSyncImportBriljantASPInvoicePayment = 240
    Public Const externalSyncImportBriljantASPSupplierinvoicePayment = 241

    Public Const externalSyncExternalScript = 100

    Public Const externalSyncExportLoxtore = 103
    Public Const externalSyncImportLoxtore = 104

    Public Const externalSyncImportJalnevexArticle = 105
    Public Const externalSyncImportJalnevexCustomer = 106
    Public Const externalSyncImportJalnevexInvoice = 107
    Public Const externalSyncImportJalnevexPrice = 108
    Public Const externalSyncImportJalnevexPricelist = 109
    Public Const externalSyncImportJalnevexSupplierinvoice = 110
    Public Const externalSyncImportJalnevexVoucher = 111
    Public Const externalSyncExportJalnevex = 112
    Public Const externalSyncImportJalnevexMelroroArticle = 113
    Public Const externalSyncImportJalnevexContacts = 114
    Public Const externalSyncImportJalnevexSuppliers = 115
    Public Const externalSyncImportJalnevexProfitCentres = 116
    Public Const externalSyncImportJalnevexAccounts = 117
    Public Const externalSyncImportJalnevexCurrencies = 118
    Public Const externalSyncImportJalnevexProjects = 119
    Public Const externalSyncImportJalnevexDiscounts = 120

    Public Const externalSyncImportVismaeEkonomiArticle = 121
    Public Const externalSyncImportVismaeEkonomiCustomer = 122
    Public Const externalSyncImportVismaeEkonomiInvoice = 123
    Public Const externalSyncImportVismaeEkonomiPrice = 124
    Public Const externalSyncImportVismaeEkonomiPricelist = 125
    Public Const externalSyncImportVismaeEkonomiSupplierinvoice = 126
    Public Const externalSyncImportVismaeEkonomiVoucher = 127
    Public Const externalSyncExportVismaeEkonomi = 128
    Public Const externalSyncImportVismaeEkonomiMelroroArticle = 129
    Public Const externalSyncImportVismaeEkonomiContacts = 130
    Public Const externalSyncImportVismaeEkonomiSuppliers = 131
    Public Const externalSyncImportVismaeEkonomiProfitCentres = 132
    Public Const externalSyncImportVismaeEkonomiAccounts = 133
    Public Const externalSyncImportVismaeEkonomiCurrencies = 134
    Public Const externalSyncImportVismaeEkonomiProjects = 135
    Public Const externalSyncImportVismaeEkonomiDiscounts = 136

    Public Const externalSyncImportVismaeEkonomiMelroroProject = 137

    Public Const externalSyncImportVismaDiscount = 138

    ''' <summary>
    ''' The price-import codes are not contiguous: 139 to 146, then 152, 159, 171, 172, 176, 247 and
    ''' 248. The gaps are taken by other groups.
    ''' </summary>
    Public Const externalSyncImportPriceAhlsell = 139
    Public Const externalSyncImportPriceCopiax = 140
    Public Const externalSyncImportPriceElectroscandia = 141
    Public Const externalSyncImportPriceFagerhult = 142
    Public Const externalSyncImportPriceMalmbergs = 143
    Public Const externalSyncImportPriceSelga = 144
    Public Const externalSyncImportPriceSolar = 145
    Public Const externalSyncImportPriceDahl = 146
    Public Const externalSyncImportPriceStorel = 152
    Public Const externalSyncImportPriceSymbrio = 159
    Public Const externalSyncImportPriceCarpings = 171
    Public Const externalSyncImportPriceOnninen = 172
    Public Const externalSyncImportPriceLundagrossisten = 176
    Public Const externalSyncImportPriceBeijer = 247
    Public Const externalSyncImportPriceBevego = 248

    Public Const externalSyncImportFtpFiles = 173
    Public Const externalSyncExportFtpFiles = 174

    Public Const externalSyncImportInvoiceFile = 175

    Public Const externalSyncImportSupplieDevoIT = 147

    Public Const externalSyncImportEdiDahl = 148
    Public Const externalSyncImportEdiAhlsell = 149
    Public Const externalSyncImportEdiSolar = 150

    Public Const externalSyncImportEdiElektroskandia = 157
    Public Const externalSyncImportEdiSymbrio = 158
    Public Const externalSyncImportEdiLindab = 169

    Public Const externalSyncImportEdiSelga = 197
    Public Const externalSyncImportEdiCopiax = 198

    Public Const externalSyncImportEdiLundagrossiten = 221
    Public Const externalSyncImportEdiBeijerByggmaterial = 222

    Public Const externalSyncImportEdiOnninen = 242
    Public Const externalSyncImportEdiBevego = 245

    Public Const externalSyncImportMail = 151

    Public Const externalSyncImportFortnox3InvoicePayment = 153
    Public Const externalSyncImportFortnox3SupplierinvoicePayment = 154

    Public Const externalSyncImportVismaInvoicePayment = 155
    Public Const externalSyncImportVismaSupplierinvoicePayment = 156

    Public Const externalSyncImportBriljantInvoicePayment = 160
    Public Const externalSyncImportBriljantSupplierinvoicePayment = 161

    Public Const externalSyncImportBLInvoicePayment = 162
    Public Const externalSyncImportBLSupplierinvoicePayment = 163

    Public Const externalSyncExportSymbrioMainProject = 164
    Public Const externalSyncExportSymbrioProject = 165
    Public Const externalSyncExportSymbrioWorkorder = 166

    Public Const externalSyncImportSymbrioArticle = 167
    Public Const externalSyncImportSymbrioSupplierinvoice = 168

    Public Const externalSyncImportSymbrioOrder = 220

    Public Const externalSyncExportDeDu = 170

    Public Const externalSyncImportDynamicsNavCustomer = 177
    Public Const externalSyncImportDynamicsNavArticle = 178
    Public Const externalSyncImportDynamicsNavInvoice = 179
    Public Const externalSyncImportDynamicsNavSupplierinvoice = 180
    Public Const externalSyncImportDynamicsNavVoucher = 181
    Public Const externalSyncImportDynamicsNavProjects = 182
    Public Const externalSyncImportDynamicsNavMelroroArticle = 183
    Public Const externalSyncImportDynamicsNavContacts = 184
    Public Const externalSyncImportDynamicsNavSuppliers = 185
    Public Const externalSyncImportDynamicsNavProfitCentres = 186
    Public Const externalSyncImportDynamicsNavAccounts = 187
    Public Const externalSyncImportDynamicsNavCurrencies = 188

    ''' <summary>
    ''' The price and pricelist codes 191 and 192 come numerically after the export code 189 and the
    ''' customer-import code 190 that follow them in the source.
    ''' </summary>
    Public Const externalSyncImportDynamicsNavPrice = 191
    Public Const externalSyncImportDynamicsNavPricelist = 192

    Public Const externalSyncExportDynamicsNav = 189

    Public Const externalSyncImportDynamicsNavInvoicePayment = 195
    Public Const externalSyncImportDynamicsNavSupplierinvoicePayment = 196

    Public Const externalSyncImportCRMFromCustomer = 190

    Public Const externalSyncImportGeneralFile = 193
    Public Const externalSyncExportGeneralFileWorkorder = 194

    ' EXCHANGE VERSION
    Public Const exchangeVersion_Exchange2007_SP1 = 0
    Public Const exchangeVersion_Exchange2010 = 1
    Public Const exchangeVersion_Exchange2010_SP1 = 2
    Public Const exchangeVersion_Exchange2010_SP2 = 3
    Public Const exchangeVersion_Exchange2013 = 4

    ' STATUS
    Public Const externalSyncStatusInactive = 0
    ''' <summary>
    ''' resetSyncStatusesInGroup matches rows on this Active value and writes the Idle activity
    ''' value. Renumbering either constant changes which rows it touches and what it writes.
    ''' </summary>
    Public Const externalSyncStatusActive = 1
    Public Const externalSyncStatusResync = 2

    ' ACTIVITY
    Public Const externalSyncActivityIdle = 0
    ''' <summary>
    ''' These are the only two activity states. resetSyncStatusesInGroup sets Working rows back to
    ''' Idle (0).
    ''' </summary>
    Public Const externalSyncActivityWorking = 1

    ' OBJECTTYPE
    Public Const externalSyncObjecttypeCustomer = 0
    Public Const externalSyncObjecttypeProject = 1
    Public Const externalSyncObjecttypeInvoice = 2
    Public Const externalSyncObjecttypeSupplierinvoice = 3
    ''' <summary>
    ''' The object-type names mix the "Sync" and "Synk" spellings, but the values run from 0 to 10
    ''' with no gaps.
    ''' </summary>
    Public Const externalSynkObjectTypeSupplier = 4
    Public Const externalSynkObjectTypeAkcsOwner = 5
    Public Const externalSynkObjectTypeAccrual = 6
    Public Const externalSyncObjectTypeWorkorder = 7
    Public Const externalSyncObjectTypeTimereport = 8
    Public Const externalSyncObjectTypeVoucher = 9
    Public Const externalSyncObjectTypeArticleorder = 10

    ' TASK
    Public Const externalSyncTaskInsert = 0
    Public Const externalSyncTaskUpdate = 1
    Public Const externalSyncTaskDelete = 2

    ' PREINVOICE STATUS
    Public Const preinvoiceStatusPaborjad = 0
    Public Const preinvoiceStatusInlamnad = 1
    Public Const preinvoiceStatusAttesterad = 2
    Public Const preinvoiceStatusUnderkand = 3
    Public Const preinvoiceStatusFakturerad = 4
    Public Const preinvoiceStatusMakulerad = 5
    Public Const preinvoiceStatusForfakturerad = 6
    Public Const preinvoiceStatusEjdebiterbar = 7

    ' ARTICLE PRODUCTTYPE
    Public Const articleProducttypeForbrukning = 2

    ' PROJECT STATUS
    Public Const projectStatusPagaende = 1
    ''' <summary>
    ''' The project status values are not in order (1, 2, 5, 4, 6), and 3 is not defined. Compare
    ''' against the named constants rather than assuming any ordering.
    ''' </summary>
    Public Const projectStatusAvslutad = 2
    Public Const projectStatusMakulerad = 5
    Public Const projectStatusFakturerad = 4
    Public Const projectStatusFakturering = 6

    Public Const matterStatusNyinkommen = 0

    ' WORKORDER STATUS
    Public Const workorderStatusPagaende = 0
    Public Const workorderStatusVilande = 1
    Public Const workorderStatusAvslutad = 2
    Public Const workorderStatusFakturering = 3
    Public Const workorderStatusFakturerad = 4
    Public Const workorderStatusMakulerad = 5
    Public Const workorderStatusNyinkommen = 6

    ' TIMEREPORT STATUS
    Public Const timereportStatusInlamnad = 0
    ''' <summary>
    ''' VB identifiers are case-insensitive, so this lower-case name is the same identifier however
    ''' callers spell it.
    ''' </summary>
    Public Const timereportstatusattesterad = 1
    Public Const timereportStatusUnderkand = 2
    Public Const timereportStatusPaborjad = 3
    Public Const timereportStatusMakulerad = 4
    Public Const timereportStatusVantande = 5

    ' COMMENT TYPE
    Public Const commentTypeSupplierinvoice = 0
    Public Const commentTypeTimereport = 1
    Public Const commentTypeSalaryreport = 2
    Public Const commentTypePreinvoice = 3
    Public Const commentTypeKeycard = 4
    Public Const commentTypeVehicle = 5
    Public Const commentTypeGPSUnit = 6
    Public Const commentTypeContract = 7
    Public Const commentTypeWorkorder = 8
    Public Const commentTypeProject = 9
    Public Const commentTypeCrmEvent = 10
    Public Const commentTypeCrmEventExternal = 11

    ' EDINote status
    Public Const edinotestatusnew = 0

    ''' <summary>
    ''' Sets the timeout of every request made through this client to 300000 ms, which is five
    ''' minutes, in place of the WebRequest default of 100 seconds. Nothing else about the request
    ''' is changed.
    ''' </summary>
    Public Class MelroroWebClient
        Inherits WebClient
        Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
            Dim rp = MyBase.GetWebRequest(address)
            rp.Timeout = 300000
            Return rp
        End Function
    End Class

    ''' <summary>
    ''' int_attempts and id are declared without an As clause, so they are Object. The same applies
    ''' to reportId and reportScheduleHistoryId below. In reportQuery's declaration the trailing As
    ''' String covers both names, so reportQuery is a String.
    ''' </summary>
    Public objReader As StreamReader
    Public int_attempts, id

    'reports
    Public report_max_workers As Integer
    ''' <summary>
    ''' ReadSystemConfiguration assigns these from the str_value text by implicit conversion. A
    ''' non-numeric setting throws InvalidCastException there, and a missing row leaves the value at
    ''' 0.
    ''' </summary>
    Public report_query_timeout As Integer
    Public reportId, reportScheduleHistoryId
    Public reportQuery, report_result_path As String

    'system
    Public system_base_full_url As String
    Public system_hash As String

    ''' <summary>
    ''' These fields drive the project-number helpers. When project_format_without_dash is non-zero,
    ''' a dashless number is cut into segment 0 of project_format_0_length digits, then segment 1 of
    ''' project_format_1_length digits, and the remaining digits form segment 2.
    ''' </summary>
    Public project_format_0_length As Integer
    Public project_format_1_length As Integer
    Public project_format_without_dash As Integer

    'supplier invoice email setting
    Public supplierinvoice_email_pop3server As String
    Public supplierinvoice_email_username As String
    Public supplierinvoice_email_password As String

    'system basepaths
    Public system_basepath_web As String

    Public int_group = 1
    ''' <summary>
    ''' This is the connection string for every helper that opens its own SqlConnection. It starts
    ''' empty and nothing in this module assigns it. Until it is set, getProjectSegments returns 0
    ''' and isWorkorder and isProject throw when they open the connection.
    ''' </summary>
    Public dsn As String = ""
    Public system_name As String = ""
    Public system_only_lan As String = ""
    Public system_first_year As String

    Public smtpserver As String = ""
    Public smtpserver_username As String = ""
    Public smtpserver_password As String = ""
    Public adminEmail As String = ""
    Public adminEmailSystemManager As String = ""
    Public syncStatus As Boolean = False
    ''' <summary>
    ''' This stays True until ReadSystemConfiguration finds a sync_debug row. Then only the exact
    ''' text "1" keeps it True, and any other value sets it False.
    ''' </summary>
    Public sync_debug As Boolean = True
    Public customer_default_pricelist As String
    Public filemanagerbasepath As String = ""
    Public systemid As String
    ''' <summary>
    ''' ReadSystemConfiguration fills this from sync_force_invoice_due_days through toSQLint, so a
    ''' missing row or non-numeric text leaves it at 0.
    ''' </summary>
    Public TvingaFörfalloDatum As Integer = 0
    Public system_last_registration As String

    Public FileSerial As Integer = 0
    Public activeWorkers As Integer = 0

    Public default_article_type As Integer
    Public default_article_category As Integer
    Public web_version As String

    ''' <summary>
    ''' getJustThePdfs throws this when a mail file has more than 100000 lines. The three
    ''' constructors simply pass their arguments through to Exception.
    ''' </summary>
    Public Class MailFileLengthException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public open_visma_path As String = ""

    Public companyopencounter As Integer = 0

    Public dbname As String = ""

    ''' <summary>
    ''' AppDomain.BaseDirectory normally ends with a directory separator, and the folder paths below
    ''' rely on that when they append names. Module fields are initialized in declaration order, so
    ''' those paths must stay below this line.
    ''' </summary>
    Public PROGRAM_FOLDER As String = AppDomain.CurrentDomain.BaseDirectory
    Public UPLOAD_FOLDER As String = PROGRAM_FOLDER & "upload\"
    Public DOWNLOAD_FOLDER As String = PROGRAM_FOLDER & "download\"
    Public TEMP_FOLDER As String = PROGRAM_FOLDER & "temp\"
    Public ERROR_FOLDER As String = PROGRAM_FOLDER & "error\"
    Public LOG_FOLDER As String = PROGRAM_FOLDER & "logs\"

    ''' <summary>
    ''' Appends one timestamped line to a file per day, named with the VB DateString value. After
    ''' each write it deletes every *.log file in LOG_FOLDER whose creation time is more than 90
    ''' days old, so the folder is scanned on every call. GetFiles looks only at the top level, so
    ''' logWebRequest's per-id subfolders are never pruned. Every exception is swallowed, so logging
    ''' never throws to the caller.
    ''' </summary>
    Public Sub log(logtext)
        Try
            ' All three log writers lock the same Type object. Lines from concurrent threads
            ' therefore never interleave inside a file, and the cleanup cannot delete a file while
            ' another thread is appending to it.
            SyncLock GetType(MelroroCommon)
                If Not Directory.Exists(LOG_FOLDER) Then
                    Directory.CreateDirectory(LOG_FOLDER)
                End If
                Dim fileWriter As StreamWriter = File.AppendText(LOG_FOLDER & "rekylservice-" & DateString & ".log")
                fileWriter.WriteLine(CStr(Now) & " - " & logtext)
                fileWriter.Close()

                'Delete all log files older than 90 days
                For Each logFile In New IO.DirectoryInfo(LOG_FOLDER).GetFiles("*.log")
                    ' TimeSpan.Days counts whole days only. A file that is 90 days and 23 hours
                    ' old survives, and a file is deleted once it is at least 91 whole days old.
                    If (Now - logFile.CreationTime).Days > 90 Then logFile.Delete()
                Next
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes " ||| " and the text with no line break. Because log ends each entry with WriteLine,
    ''' the fragment lands at the start of the next line, and the next log call writes its timestamp
    ''' after it on that same line. For example, calling log("A"), then logNoNewline("x"), then
    ''' log("B") gives the lines "time - A" and " ||| xtime - B".
    ''' </summary>
    Public Sub logNoNewline(logtext)
        Try
            SyncLock GetType(MelroroCommon)
                If Not Directory.Exists(LOG_FOLDER) Then
                    Directory.CreateDirectory(LOG_FOLDER)
                End If
                Dim fileWriter As StreamWriter = File.AppendText(LOG_FOLDER & "rekylservice-" & DateString & ".log")
                fileWriter.Write(" ||| " & logtext)
                fileWriter.Close()
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes to a separate folder and file for each id, using a .log.html extension. The text is
    ''' written as given, without any encoding, and log's 90-day cleanup never reaches these files.
    ''' </summary>
    Public Sub logWebRequest(logtext As String, id As String)
        Try
            SyncLock GetType(MelroroCommon)
                ' Webrequests loggar
                If Not Directory.Exists(LOG_FOLDER) Then
                    Directory.CreateDirectory(LOG_FOLDER)
                End If
                ' The existence check joins LOG_FOLDER and the id with "/", while the file path
                ' appends the id straight onto LOG_FOLDER, which already ends in a separator.
                ' Windows accepts both separators, so both refer to the same folder.
                If Not Directory.Exists(LOG_FOLDER & "/" & id) Then
                    Directory.CreateDirectory(LOG_FOLDER & "/" & id)
                End If
                Dim fileWriter As StreamWriter = File.AppendText(LOG_FOLDER & id & "/rekylserviceWebRequest-" & id & "-" & DateString & ".log.html")
                fileWriter.WriteLine(CStr(Now) & " - " & logtext)
                fileWriter.Close()
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' literal in concatenated SQL.
    ''' It does not add the surrounding quotes. DBNull, Nothing and any conversion failure all give
    ''' "".
    ''' </summary>
    Public Function toSQLstr(indata)
        Try
            If IsDBNull(indata) Or IsNothing(indata) Then
                toSQLstr = ""
            Else
                toSQLstr = Replace(indata, "'", "''")
            End If
        Catch ex As Exception
            toSQLstr = ""
        End Try
    End Function

    ''' <summary>
    ''' Keeps only the digits of the input and makes the result negative if a "-" appears anywhere
    ''' in it. For example, "12-3" becomes -123, "1.5" becomes 15 because the point is dropped, and
    ''' "abc" becomes 0. Any exception also gives 0.
    ''' </summary>
    Public Function toSQLint(indata)
        Try
            If IsDBNull(indata) Then
                toSQLint = 0
            Else
                ' The sign test looks at the whole string, not just the first character, so "5-"
                ' is read as -5.
                Dim negative As Boolean = (InStr(indata, "-") > 0)
                toSQLint = numbers(indata)
                If toSQLint = "" Then
                    toSQLint = 0
                End If
                ' Digit strings above Int32.MaxValue come back as a Double. For example,
                ' "9999999999" gives the Double 9999999999 and not a Long. Smaller values go
                ' through CLng and come back as a Long.
                If CDbl(toSQLint) > 2147483647 Then
                    If negative Then
                        toSQLint = -CDbl(toSQLint)
                    Else
                        toSQLint = CDbl(toSQLint)
                    End If
                Else
                    If negative Then
                        toSQLint = 0 - CLng(toSQLint)
                    Else
                        toSQLint = CLng(toSQLint)
                    End If
                End If
            End If
        Catch ex As Exception
            toSQLint = 0
        End Try
    End Function

    ''' <summary>
    ''' Builds a numeric string for direct SQL use rather than a number. Commas become points, and
    ''' the filter keeps digits, a "-" only in the first position, and only the first point. For
    ''' example, "-12,5kr" gives "-12.5" and "1.2.3" gives "1.23". If nothing but an optional point
    ''' survives, the result is the Integer 0. DBNull and any exception also give 0.
    ''' </summary>
    Public Function toSQLdec(indata) As Object
        Try
            If IsDBNull(indata) Then
                toSQLdec = 0
            Else
                indata = Replace(indata, ",", ".")
                toSQLdec = ""
                For i = 1 To Len(indata)
                    Dim tmp = Mid(indata, i, 1)
                    If (tmp >= "0" And tmp <= "9") Or (tmp = "-" And i = 1) Or (tmp = "." And InStr(toSQLdec, ".") = 0) Then
                        toSQLdec = toSQLdec & tmp
                    End If
                Next
                If toSQLdec = "" Or toSQLdec = "." Then
                    toSQLdec = 0
                End If
            End If
        Catch ex As Exception
            toSQLdec = 0
        End Try
    End Function

    ''' <summary>
    ''' Parses amounts written with spaces, commas or points as separators and returns 0 for any
    ''' other characters, including currency text and the empty string. A leading "-" is removed
    ''' first and applied at the end. The separators only decide how many decimal digits are
    ''' assumed, and the final value is built from the digits alone.
    ''' </summary>
    Function moneyToDecimal(indata As String) As Decimal
        Dim negative = indata.StartsWith("-")
        If negative Then
            indata = indata.Substring(1)
        End If

        If Not Regex.IsMatch(indata, "^[\s,\.\d]+$") Then
            Return 0
        End If

        ' result är indata uppdelad på . eller ,
        Dim result = Regex.Split(indata, "[\s,\.]")

        ' om count result är 1 - inget kommatecken
        Dim decstring As String
        ' With no separator, the whole input is the integer part, so "100" becomes "100.00".
        If result.Count = 1 Then
            decstring = String.Format("{0}.00", result(0))
            ' eller om count = 2
        ElseIf result.Count = 2 Then
            ' With one separator, a last group of one or two digits is read as decimals and
            ' padded. For example, "12,5" becomes "12.50" and gives 12.5, and "12," becomes
            ' "12.00".
            If result.Last.Length < 3 Then
                ' om det bara är t.ex. .5
                decstring = String.Format("{0}.{1}", result(0), result(1).PadRight(2, "0"c))
            Else
                ' A last group of three or more digits is read as a thousands group. For example,
                ' "12.500" becomes "12,500.00" and gives 12500.
                decstring = String.Format("{0},{1}.00", result(0), result(1))
            End If
        Else
            ' om result.count > 2 
            Dim formatstring = ""
            ' With several separators and a short last group, every separator but the last is
            ' treated as a thousands separator and the last as the decimal point. For example,
            ' "1.234,5" is split into 1, 234 and 5, padded to "50", formatted as "1,234.50" and
            ' gives 1234.5.
            If result.Last.Length < 3 Then
                ' sista strängen är inte kr
                result(result.Count - 1) = result.Last.PadRight(2, "0"c)
                Dim count = 0
                For Each r In result
                    formatstring &= "{" & count & "}"
                    If count < result.Count - 2 Then
                        ' alla ord som kommer innan två sist med , sen
                        formatstring &= ","
                    ElseIf count = result.Count - 2 Then
                        ' näst sist ord med . efter
                        formatstring &= "."
                    End If
                    count += 1
                Next
                ' String.Format receives the groups in their original order, so the number of
                ' placeholders always matches the number of array elements.
                decstring = String.Format(formatstring, result.ToArray)
            Else
                ' det är hela tal, i storleksordningen miljoner eller så
                Dim count = 0
                For Each r In result
                    formatstring &= "{" & count & "}"
                    If count < result.Count - 1 Then
                        formatstring &= ","
                    Else
                        formatstring &= ".00"
                    End If
                    count += 1
                Next
                ' When every group has three or more digits, all separators are treated as
                ' thousands separators. For example, "1 234 567" becomes "1,234,567.00".
                decstring = String.Format(formatstring, result.ToArray)
            End If
        End If


        ' Every branch above ends decstring with exactly two digits after its last separator. This
        ' loop reads only the digits, right to left, so the two rightmost digits always become
        ' hundredths and every other separator is ignored.
        Dim resultdec As Decimal = 0
        Dim multi = 0
        For Each c In decstring.Reverse()
            If Regex.IsMatch(c, "^\d") Then
                Dim v = Int32.Parse(c)
                ' The ^ operator yields a Double, which is converted for the Decimal sum. Tracing
                ' "12.50": the digits read right to left are 0, 5, 2 and 1, giving 0×0.01 + 5×0.1
                ' + 2×1 + 1×10 = 12.5.
                resultdec += v * 10 ^ (multi - 2)
                multi += 1
            End If
        Next

        If negative Then
            resultdec *= -1
        End If

        Return resultdec
    End Function

    ''' <summary>
    ''' Trims the value, pads it with spaces on the right and cuts it to padlength. For example,
    ''' pad(" ab ", 4) gives "ab  " and pad("abcdef", 4) gives "abcd".
    ''' </summary>
    Public Function pad(indata, padlength)
        pad = Left(Trim(indata) & Space(padlength), padlength)
    End Function

    Public Function padcurrency(indata, padlength)
        ' Turns points into commas before FormatNumber, formats with four decimals, removes
        ' non-breaking spaces, turns commas into points and then pads. FormatNumber follows the
        ' current culture, so the separators in the result depend on the machine's regional
        ' settings.
        padcurrency = pad(Replace(Replace(FormatNumber(Replace(indata, ".", ","), 4), Chr(160), ""), ",", "."), padlength)
    End Function

    ''' <summary>
    ''' Keeps only the ASCII digits 0 to 9 (codes 48 to 57), so "12-3a" gives "123". When no digit
    ''' is present it returns "", which toSQLint and intSafeSQL then treat as 0.
    ''' </summary>
    Public Function numbers(data)
        Dim c As String
        numbers = ""
        For i = 1 To Len(CStr(data))
            c = Mid(data, i, 1)
            If Asc(c) >= 48 And Asc(c) <= 57 Then
                numbers = numbers & c
            End If
        Next
    End Function

    ''' <summary>
    ''' Only DBNull is replaced. Nothing and empty strings pass through unchanged.
    ''' </summary>
    Public Function isnull(value, nullvalue)
        If IsDBNull(value) Then
            isnull = nullvalue
        Else
            isnull = value
        End If
    End Function

    ''' <summary>
    ''' Returns "" when number is 0 or negative, because the loop body never runs.
    ''' </summary>
    Public Function repeat(indata, number)
        repeat = ""
        For i = 1 To number
            repeat = repeat & indata
        Next i
    End Function

    ''' <summary>
    ''' Keeps the last digits characters of a zero-prefixed string. For example, zeroFill(7, 3)
    ''' gives "007", while zeroFill(12345, 3) gives "345" because leading digits are cut.
    ''' </summary>
    Public Function zeroFill(number, digits)
        zeroFill = Right(repeat("0", digits) & number, digits)
    End Function

    ''' <summary>
    ''' Returns one segment (0, 1 or 2) of a project number. In dashless mode it cuts the digits by
    ''' the configured lengths, and otherwise it splits on dashes. It always opens a connection from
    ''' dsn first, even when only string parsing is needed, and any failure, including an
    ''' unreachable database, returns 0.
    ''' </summary>
    Public Function getProjectSegments(str_project As String, segmentnumber As Integer)
        Try
            Using conn = New SqlConnection(dsn)
            conn.Open()

            Dim int_project0 As Integer = 0
            Dim int_project1 As Integer = 0
            Dim int_project2 As Integer = 0

            ' In dashless mode, an input that still contains a dash is not parsed at all, so every
            ' segment stays 0.
            If project_format_without_dash <> 0 Then
                If InStr(str_project, "-") = 0 Then
                    ' With project_format_0_length = 2 and project_format_1_length = 3, the input
                    ' "12345678" gives segment 1 = 345 from digits 3 to 5, segment 2 = 678 from
                    ' the rest, and segment 0 = 12.
                    int_project1 = toSQLint(Mid(numbers(str_project), 1 + project_format_0_length, project_format_1_length))
                    int_project2 = toSQLint(Mid(numbers(str_project), 1 + project_format_0_length + project_format_1_length))
                    ' When segment 0 has no digits of its own, it and segment 1 are looked up from
                    ' an existing project that has the same later segments. This lookup is done
                    ' only when segment 0 is the one requested.
                    If project_format_0_length = 0 And segmentnumber = 0 Then
                        ' "top 1" without ORDER BY returns any one matching row. If several
                        ' projects share these segments, the segment-0 value returned is not
                        ' fixed.
                        Dim rs As SqlDataReader = New SqlCommand("select top 1 int_project0, int_project1 from project with(nolock) where " & _
                                            IIf(project_format_1_length = 0, "", "int_project1 = " & int_project1 & " and ") & _
                                            "int_project2 = " & int_project2, conn).ExecuteReader
                        If rs.Read Then
                            int_project0 = rs("int_project0")
                            int_project1 = rs("int_project1")
                        End If
                        rs.Close()
                    Else
                        int_project0 = toSQLint(Left(numbers(str_project), project_format_0_length))
                    End If
                End If

            Else
                ' The dashed form is split on "-". Missing segments stay 0 and anything after the
                ' third segment is ignored. For example, "12-345" gives 12, 345 and 0.
                Dim segments As String() = Split(Trim(str_project), "-")
                If UBound(segments) >= 0 Then int_project0 = toSQLint(segments(0))
                If UBound(segments) >= 1 Then int_project1 = toSQLint(segments(1))
                If UBound(segments) >= 2 Then int_project2 = toSQLint(segments(2))
            End If

            ' Any segmentnumber other than 0 or 1 returns segment 2.
            Select Case segmentnumber
                Case 0 : getProjectSegments = int_project0
                Case 1 : getProjectSegments = int_project1
                Case Else : getProjectSegments = int_project2
            End Select
            conn.Close()
            End Using
        Catch ex As Exception
            getProjectSegments = 0
        End Try
    End Function

    ''' <summary>
    ''' Builds the display form from three segments. It returns "" when segment 0 is zero. In
    ''' dashless mode the first two segments are zero-filled to their configured lengths, and
    ''' otherwise the text is "p0-p1-". Segment 2 is appended unpadded only when it is non-zero, so
    ''' (12, 345, 0) gives "12-345-" in dashed mode.
    ''' </summary>
    Public Function getProjectString(int_project0, int_project1, int_project2)
        If (toSQLint(int_project0) = 0) Then
            getProjectString = ""

        Else

            ' This tests for exactly 1, while getProjectSegments treats any non-zero value as
            ' dashless. A setting of 2, for example, parses as dashless but formats with dashes.
            If project_format_without_dash = 1 Then
                getProjectString = zeroFill(int_project0, project_format_0_length) & _
                    zeroFill(int_project1, project_format_1_length)
            Else
                getProjectString = int_project0 & "-" & int_project1 & "-"
            End If
            If toSQLint(int_project2) <> 0 Then getProjectString = getProjectString & int_project2
        End If
    End Function

    ''' <summary>
    ''' VB evaluates both branch arguments before the call, unlike the If() operator, so side
    ''' effects and exceptions in either branch always happen.
    ''' </summary>
    Public Function inlineIf(condition, iftrue, iffalse)
        If condition Then
            inlineIf = iftrue
        Else
            inlineIf = iffalse
        End If
    End Function

    ''' <summary>
    ''' Adds the character code of the key character at the same position to each character code,
    ''' modulo 256. The key repeats as needed. For example, code 250 with key code 10 gives 260 mod
    ''' 256 = 4, and simpleDecrypt turns it back into 250.
    ''' </summary>
    Public Function simpleEncrypt(str, key)
        Dim i As Integer
        simpleEncrypt = ""
        For i = 0 To Len(str) - 1
            simpleEncrypt = simpleEncrypt & Chr((Asc(Mid(str, i + 1, 1)) + Asc(Mid(key, (i Mod Len(key)) + 1, 1))) Mod 256)
        Next i
    End Function

    Public Function simpleDecrypt(str, key)
        Dim i As Integer
        simpleDecrypt = ""

        For i = 0 To Len(str) - 1
            ' VB Mod keeps the sign of the dividend, so 256 is added before taking the remainder.
            ' With stored code 4 and key code 10, this gives (256 + 4 - 10) mod 256 = 250.
            simpleDecrypt = simpleDecrypt & Chr(((256 + (Asc(Mid(str, i + 1, 1)) - Asc(Mid(key, (i Mod Len(key)) + 1, 1)))) Mod 256))
        Next i
    End Function

    ''' <summary>
    ''' Finds text inside XML by plain string search along a slash-separated path such as
    ''' "a/b[1]/c". An optional zero-based [n] on a step picks its nth occurrence at that level. It
    ''' returns returnvalueontagnotfound (Chr(0) by default) when a step is not found, so a missing
    ''' element can be told apart from an empty one, which returns "".
    ''' </summary>
    Public Function nodeContent(content As Object, nodepath As Object, Optional ByVal returnvalueontagnotfound As Object = Chr(0))
        nodeContent = returnvalueontagnotfound
        Dim nodes() As String = Split(nodepath, "/")
        Dim nodeindex As Integer = 0
        ' A step written as "item[2]" sets nodeindex to 2, and the loop then runs three times to
        ' reach the third occurrence.
        If UBound(Split(nodes(0), "[")) = 1 Then nodeindex = Split(Split(nodes(0), "[")(1), "]")(0)
        Dim i, e1, e2 As Integer
        Dim t As String
        Dim startindex As Integer = 0
        For i = 0 To nodeindex
            ' An exact "<tag>" match is preferred, then "<tag " with attributes, and only then a
            ' bare prefix match. Because e1 wins whenever it exists, a later "<tag>" is chosen
            ' over an earlier "<tag attr=...>".
            e1 = InStr(startindex + 1, CStr(content), "<" & Split(nodes(0), "[")(0) & ">")
            e2 = InStr(startindex + 1, CStr(content), "<" & Split(nodes(0), "[")(0) & " ")
            startindex = InStr(startindex + 1, CStr(content), "<" & Split(nodes(0), "[")(0))

            If e1 > 0 Then
                startindex = e1
            ElseIf e2 > 0 Then
                startindex = e2
            End If

            If startindex = 0 Then Exit For
        Next
        Dim endindex As Integer = 0
        ' The element's content ends at the first closing tag of that name after the opening tag,
        ' so a nested element with the same name closes the search early.
        endindex = InStr(startindex + 1, CStr(content), "</" & Split(nodes(0), "[")(0))
        If startindex > 0 And endindex > startindex Then
            ' The content starts after the first ">" that follows the opening tag, which skips
            ' past any attributes.
            Dim ondstart As Integer = InStr(startindex, CStr(content), ">") + 1
            If UBound(nodes) > 0 Then 'fler noder kvar
                ' The remaining path is sliced off the current step and matched only inside this
                ' element's content, so every later step is searched within the element found by
                ' the step before it.
                nodeContent = nodeContent(Mid(content, ondstart, endindex - ondstart), Mid(nodepath, Len(nodes(0)) + 2), returnvalueontagnotfound)
            Else 'sista noden
                t = Mid(content, ondstart, endindex - ondstart)
                ' Only &amp;, &gt; and &lt; are decoded in the final value.
                nodeContent = Replace(Replace(Replace(t, "&amp;", "&"), "&gt;", ">"), "&lt;", "<")
            End If
        End If
    End Function

    ''' <summary>
    ''' Counts overlapping matches, because the search restarts one character after each hit. For
    ''' example, "aaa" contains "aa" twice.
    ''' </summary>
    Public Function occurrences(haystack, needle)
        occurrences = 0
        Dim startpos = 1
        While (InStr(startpos, haystack, needle) > 0)
            occurrences = occurrences + 1
            startpos = InStr(startpos, haystack, needle) + 1
        End While
    End Function

    ''' <summary>
    ''' Works like toSQLint but without the Try block or the Double branch. Digit strings beyond the
    ''' Long range make CLng throw OverflowException to the caller, while non-digit text never
    ''' throws because numbers filters it out.
    ''' </summary>
    Function intSafeSQL(indata)
        If IsDBNull(indata) Then
            intSafeSQL = 0
        Else
            Dim negative As Boolean = (InStr(indata, "-") > 0)
            intSafeSQL = numbers(indata)
            If intSafeSQL = "" Then intSafeSQL = 0
            If negative Then
                intSafeSQL = 0 - CLng(intSafeSQL)
            Else
                intSafeSQL = CLng(intSafeSQL)
            End If
        End If
    End Function

    ''' <summary>
    ''' Inserts dashes after the fourth and sixth characters, so "yyyymmdd" becomes "yyyy-mm-dd".
    ''' Anything beyond the sixth character goes into the last part.
    ''' </summary>
    Public Function addDateDashes(indate)
        addDateDashes = Mid(indate, 1, 4) & "-" & Mid(indate, 5, 2) & "-" & Mid(indate, 7)
    End Function

    ''' <summary>
    ''' Only doubles single quotes. Unlike toSQLstr, it has no DBNull, Nothing or error handling.
    ''' </summary>
    Function StrSafeSQL(str)
        StrSafeSQL = Replace(str, "'", "''")
    End Function

    ''' <summary>
    ''' Prepares a value for HTML output. Decimals are first rounded to two places, angle brackets
    ''' are escaped, tabs become spaces and line breaks become &lt;br&gt;. CRLF is replaced before a
    ''' lone LF so that each Windows line break yields one &lt;br&gt; rather than leaving a stray
    ''' carriage return.
    ''' </summary>
    Public Function encode(indata)
        encode = indata
        If VarType(encode) = vbDecimal Then
            encode = Math.Round(encode, 2)
        End If
        If Not IsDBNull(encode) Then
            encode = Replace(encode, "<", "&lt;")
            encode = Replace(encode, ">", "&gt;")
            encode = Replace(encode, vbTab, " ")
            encode = Replace(encode, vbCrLf, "<br>")
            encode = Replace(encode, vbLf, "<br>")
        End If
    End Function

    ''' <summary>
    ''' Luhn check. Every second digit counted from the right is doubled, 9 is subtracted from any
    ''' result above 9, and the total must be divisible by 10. For example, "18" doubles the 1 to 2
    ''' and adds 8 to reach 10, which is valid. A non-digit character makes the arithmetic
    ''' conversion throw.
    ''' </summary>
    Public Function luhn10(indata) As Object
        Dim result As Integer = 0
        Dim current As String
        For i As Integer = 1 To Len(indata)
            current = Mid(indata, i, 1)
            ' Comparing against (length + 1) Mod 2 picks the positions that are an even distance
            ' from the right-hand end. For a length of 4, positions 1 and 3 are doubled.
            If i Mod 2 = (Len(indata) + 1) Mod 2 Then current = current * 2
            If current > 9 Then current = current - 9
            result = result + current
        Next
        Return result Mod 10 = 0
    End Function

    ''' <summary>
    ''' Returns a new dictionary holding only the entries whose values pass luhn10, under their
    ''' original keys. A value containing a non-digit throws out of the whole call.
    ''' </summary>
    Public Function luhn10filter(numbers As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For Each kvp In numbers
            If CBool(luhn10(kvp.Value)) Then
                result.Add(kvp.Key, kvp.Value)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns every substring of the given size, moving one character at a time, so the pieces
    ''' overlap. For example, "abcd" with size 2 gives "ab", "bc" and "cd". A size larger than the
    ''' string gives an empty list, and size 0 gives length + 1 empty strings.
    ''' </summary>
    Public Function chunks(s As String, size As Integer) As List(Of String)
        Dim result As New List(Of String)
        Dim cursor As Integer = 0
        Dim nextchunk As String = ""
        While (cursor <= s.Length - size)
            nextchunk = s.Substring(cursor, size)
            result.Add(nextchunk)
            cursor += 1
        End While
        Return result
    End Function

    ''' <summary>
    ''' Uploads a local file with FTP STOR in passive, binary mode and returns the server's status
    ''' text, or "" if anything fails, in which case the error is logged. The whole file is read
    ''' into memory first so that ContentLength can be set.
    ''' </summary>
    Public Function FTPUpload(source As String, target As String, credential As System.Net.NetworkCredential)
        log("FTPUpload")
        Dim sResult As String = ""
        Dim ftpStream As Stream = Nothing
        Dim request As System.Net.FtpWebRequest = Nothing

        Dim reader As FileStream = Nothing
        Dim response As System.Net.FtpWebResponse = Nothing
        Try
            ' Create FTP Connection
            ' Open stream
            request = DirectCast(System.Net.WebRequest.Create(target), System.Net.FtpWebRequest)

            ' method STOR
            request.Method = System.Net.WebRequestMethods.Ftp.UploadFile
            ' set credentials
            request.Credentials = credential
            request.UsePassive = True
            request.UseBinary = True

            ' Read the contents of a file and write it to a stream
            reader = New FileStream(source, FileMode.Open)
            ' The upper bound is Length - 1, so the array holds exactly Length bytes. An empty
            ' file gives an empty array.
            Dim buffer As Byte() = New Byte(Convert.ToInt32(reader.Length - 1)) {}
            reader.Read(buffer, 0, buffer.Length)
            reader.Close()
            ' set COntent length of the file to be uploaded
            request.ContentLength = buffer.Length

            ftpStream = request.GetRequestStream()
            'foreach buffer stream and write to the request
            ftpStream.Write(buffer, 0, buffer.Length)
            ' close stream
            ftpStream.Close()

            ' do a request and get Response
            response = DirectCast(request.GetResponse(), System.Net.FtpWebResponse)

            sResult = response.StatusDescription

            response.Close()
        Catch ex As Exception
            log("FTPupload error: " & ex.Message)
        End Try
        ' Each clean-up step has its own Try, so a failure in one still lets the later streams,
        ' the request and the response be released.
        Try
            If ftpStream IsNot Nothing Then
                ftpStream.Dispose()
            End If
        Catch ex As Exception
            log("Error FTPUpload ftpStream.Dispose()")
        End Try
        Try
            If request IsNot Nothing Then
                request.Abort()
            End If
        Catch ex As Exception
            log("Error FTPUpload request.Abort()")
        End Try
        Try
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        Catch ex As Exception
            log("Error FTPUpload reader.Dispose()")
        End Try
        Try
            If response IsNot Nothing Then
                response.Close()
            End If
        Catch ex As Exception
            log("Error FTPUpload response.Close()")
        End Try
        Return sResult
    End Function

    ''' <summary>
    ''' Sends an FTP DELE. It returns True when a response arrives and False, after logging, on any
    ''' error. Creating the request is outside the Try, so a malformed target throws to the caller.
    ''' </summary>
    Public Function FTPDelete(target As String, credential As System.Net.NetworkCredential) As Boolean
        Dim request As System.Net.FtpWebRequest = Nothing
        request = CType(System.Net.WebRequest.Create(target), System.Net.FtpWebRequest)
        request.Method = System.Net.WebRequestMethods.Ftp.DeleteFile
        request.Credentials = credential
        Try
            Dim response = DirectCast(request.GetResponse(), FtpWebResponse)
            response.Close()
        Catch ex As Exception
            log("Error FTPDelete function - request: " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Uses an FTP SIZE request as an existence test. Only a 550 "file unavailable" reply returns
    ''' False. Every other outcome returns True, including other WebExceptions, which are not
    ''' logged, and other exceptions, which are logged.
    ''' </summary>
    Public Function FTPFileExists(target As String, credential As System.Net.NetworkCredential) As Boolean
        Dim request As System.Net.FtpWebRequest = Nothing
        request = CType(System.Net.WebRequest.Create(target), System.Net.FtpWebRequest)
        request.Method = System.Net.WebRequestMethods.Ftp.GetFileSize
        request.Credentials = credential
        Try
            Dim response = DirectCast(request.GetResponse(), FtpWebResponse)
            response.Close()
        Catch e As WebException
            '550 filen finns inte
            If e.Response IsNot Nothing AndAlso DirectCast(e.Response, FtpWebResponse).StatusCode = System.Net.FtpStatusCode.ActionNotTakenFileUnavailable Then
                Return False
            End If
        Catch ex As Exception
            log("Error FTPREname function - request: " & ex.Message)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Renames the target to renameto and returns the server's status text. If building the request
    ''' or getting the response fails, the error is logged and the function returns Nothing.
    ''' </summary>
    Public Function FTPRename(renameto As String, target As String, credential As System.Net.NetworkCredential)
        Dim request As System.Net.FtpWebRequest = Nothing
        Try
            request = CType(System.Net.WebRequest.Create(target), System.Net.FtpWebRequest)
            request.Method = System.Net.WebRequestMethods.Ftp.Rename
            ' set credentials
            request.Credentials = credential
            request.RenameTo = renameto
        Catch ex As Exception
            log("Error FTPREname function - request: " & ex.Message)
        End Try
        Dim response As System.Net.FtpWebResponse = Nothing
        Try
            response = CType(request.GetResponse(), System.Net.FtpWebResponse)
        Catch ex As Exception
            log("Error FTPREname function - response: " & ex.Message)
        End Try
        If response IsNot Nothing Then
            FTPRename = response.StatusDescription
            response.Close()
        End If
    End Function

    ''' <summary>
    ''' Returns a SQL boolean expression that is true when the salesman holds the named access,
    ''' either directly or through an access group, counting only links that are not deleted and
    ''' fall within their time windows. A resource of 0 matches every access, and a null start or
    ''' end leaves that side of the window open.
    ''' </summary>
    Public Function salesmanAccessSQL(int_salesman_accesssql, str_access_accesssql)
        ' An argument containing a point is inserted as raw SQL, for use as a column reference
        ' such as s.id. Otherwise the access name is quoted and escaped and the salesman id is
        ' filtered to digits. For example, (5, "view_x") compares al.int_salesman = 5 and
        ' a.str_name = 'view_x'.
        If InStr(str_access_accesssql, ".") = 0 And Left(str_access_accesssql, 1) <> "'" Then str_access_accesssql = "'" & toSQLstr(str_access_accesssql) & "'"
        If InStr(int_salesman_accesssql, ".") = 0 Then int_salesman_accesssql = toSQLint(int_salesman_accesssql)
        salesmanAccessSQL = "( " & _
        "select count(*) " & _
        "from access_link al with(nolock), access a with(nolock) " & _
        "where al.int_salesman = " & int_salesman_accesssql & " " & _
        "and al.int_deleted = 0 " & _
        "and al.int_property = (select top 1 id from object_property with(nolock) where str_name = 'access_name') " & _
        "and (al.int_resource = a.id or al.int_resource = 0) " & _
        "and (al.time_start is null or al.time_start <= getdate()) " & _
        "and (al.time_end is null or al.time_end >= getdate()) " & _
        "and (a.str_name = " & str_access_accesssql & ") " & _
        ") + ( " & _
        "select count(*) " & _
        "from access_link al1 with(nolock), access_link al2 with(nolock), access a with(nolock), accessgroup ag with(nolock) " & _
        "where al1.int_salesman = " & int_salesman_accesssql & " " & _
        "and al1.int_deleted = 0 " & _
        "and al1.int_property = (select top 1 id from object_property with(nolock) where str_name = 'accessgroup_name') " & _
        "and al1.int_resource = al2.int_accessgroup " & _
        "and (al1.time_start is null or al1.time_start <= getdate()) " & _
        "and (al1.time_end is null or al1.time_end >= getdate()) " & _
        "and al2.int_deleted = 0 " & _
        "and al2.int_accessgroup = ag.id " & _
        "and al2.int_property = (select top 1 id from object_property with(nolock) where str_name = 'access_name') " & _
        "and (al2.int_resource = a.id or al2.int_resource = 0) " & _
        "and (al2.time_start is null or al2.time_start <= getdate()) " & _
        "and (al2.time_end is null or al2.time_end >= getdate()) " & _
        "and (a.str_name = " & str_access_accesssql & ") " & _
        ") > 0"
    End Function

    ''' <summary>
    ''' Returns the response to a GET with the given timeout in milliseconds. The caller must close
    ''' it. GetResponse throws WebException for error status codes and for timeouts.
    ''' </summary>
    Function HttpRequest(url As String, timeOut As Integer) As System.Net.HttpWebResponse
        Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
        request.Timeout = timeOut
        Return request.GetResponse()
    End Function

    ''' <summary>
    ''' Swaps rows (separated by LF) and columns (separated by tab). Pass n emits column n of every
    ''' row that has one, and a pass that finds no row with that column still adds a final empty
    ''' line. For example, "a⇥b" then "c" gives "a⇥c⇥", then "b⇥", then an empty line. Rows without
    ''' a column are skipped, so the values after them shift left.
    ''' </summary>
    Public Function transpose(data As String) As String
        Dim out As String = ""
        Dim [partial] As Boolean = True
        Dim columncount As Integer = 0
        While [partial]
            [partial] = False
            For Each row In Split(data, vbLf)
                Dim aRow As String() = Split(row, vbTab)
                If UBound(aRow) >= columncount Then
                    out &= aRow(columncount) & vbTab
                    [partial] = True
                End If
            Next
            out &= vbLf
            columncount += 1
        End While
        Return out
    End Function

    ''' <summary>
    ''' Accepts dates written either year first or year last, with -, space, . or : as separators,
    ''' or with no separators at all. It writes the normalized YYYY-MM-DD form to output and returns
    ''' True only if that date exists and its year is the current year or the one before. output may
    ''' already be filled when a later check returns False.
    ''' </summary>
    Function validDate(text As String, Optional ByRef output As String = "") As Boolean
        validDate = False
        Dim valid As Boolean = False
        If text.Length > 5 Then
            ' The first alternative is a year of 2 to 4 digits followed by two 2-digit parts. The
            ' second is two 2-digit parts followed by a 4-digit year.
            Dim datepattern As String = "^\d{2,4}([-\s\.:]?\d{2}){2}$|^(\d{2}[-\s\.:]?){2}\d{4}$"
            If Regex.IsMatch(text.Trim(), datepattern) Then
                ' A 7-character match is ambiguous (for example, three digits followed by two
                ' 2-digit parts), so it is rejected.
                If text.Length = 7 Then
                    Return False
                End If

                ' Resulterande sträng ska ha format YYYY-MM-DD
                Dim m = Regex.Match(text, "[-\s\.:]")

                If m.Success Then
                    Dim separators = Regex.Matches(text, "[-\s\.:]").Count
                    ' Exactly two separators are needed. The split then uses whichever separator
                    ' character was found first.
                    If separators <> 2 Then
                        Return False
                    End If
                    Dim parts = Split(text, m.Value.ToString())
                    ' A 4-digit last part means day first, so the parts are reversed: DD-MM-YYYY
                    ' becomes YYYY, MM, DD.
                    If parts(2).Length = 4 Then
                        parts = parts.Reverse().ToArray()
                    End If
                    ' A 2-digit year is always placed in the 2000s, so the first part of
                    ' "yy.mm.dd" becomes "20yy".
                    If parts(0).Length = 2 Then
                        output = "20" & parts(0) & "-" & parts(1) & "-" & parts(2)
                    Else
                        output = parts(0) & "-" & parts(1) & "-" & parts(2)
                    End If
                Else
                    ' Without separators, 6 characters are read as yyMMdd and anything longer as
                    ' yyyyMMdd.
                    If text.Length = 6 Then
                        output = "20" & text.Substring(0, 2) & "-" & text.Substring(2, 2) & "-" & text.Substring(4, 2)
                    Else
                        output = text.Substring(0, 4) & "-" & text.Substring(4, 2) & "-" & text.Substring(6, 2)
                    End If
                End If

                Dim y = 0
                Dim m2 As Integer = 0
                Dim d = 0
                Dim tempArray = Split(output, "-")
                Try
                    y = Int32.Parse(tempArray(0))
                    m2 = Int32.Parse(tempArray(1))
                    d = Int32.Parse(tempArray(2))
                Catch ex As Exception
                    Return False
                End Try

                Dim today As Date = Now()

                Dim future As Object
                Try
                    ' This serves as a parse check: a combination that Date.Parse rejects returns
                    ' False.
                    future = Date.Parse(y & "-" & m2 & "-" & d)
                    Dim diff As Object = DateDiff(DateInterval.Month, today, future)
                Catch ex As Exception
                    Return False
                End Try

                Try
                    ' The month must be 1 to 12, and the day must run from 1 to the real length of
                    ' that month, so February 29 passes only in leap years.
                    valid = y <= Year(today) And y >= Year(today) - 1 And (m2 <= 12 And m2 >= 1) And (d >= 1) And (d <= Date.DaysInMonth(y, m2))
                Catch ex As Exception
                    Return False
                End Try
            End If
        End If
        validDate = valid
    End Function

    Function toXML(indata As String) As String
        If IsNothing(indata) Then
            Return ""
        Else
            ' "&" must be replaced first, or the ampersands of "&lt;" and "&gt;" would be escaped
            ' a second time. Quotes are not escaped here; toHTML also escapes double quotes.
            toXML = Replace(
                Replace(
            Replace(indata, "&", "&amp;"), "<", "&lt;"), ">", "&gt;"
                )
        End If
        Return toXML
    End Function

    ''' <summary>
    ''' Replaces &amp; first, so the entities added afterwards are not escaped again. Double quotes
    ''' are escaped but single quotes are not. Nothing gives "".
    ''' </summary>
    Function toHTML(indata As String) As String
        If IsNothing(indata) Then
            Return ""
        Else
            toHTML = Replace(
                        Replace(
                        Replace(
                Replace(indata, "&", "&amp;"), Chr(34), "&quot;"), "<", "&lt;"), ">", "&gt;"
                )
        End If
        Return toHTML
    End Function

    ''' <summary>
    ''' Decodes named entities for the Latin-1 range, &lt;br&gt; variants and decimal references,
    ''' and decodes &amp;amp; last. Nothing gives "".
    ''' </summary>
    Function fromHTML(indata As String) As String
        If IsNothing(indata) Then
            Return ""
        Else
            fromHTML = indata
            fromHTML = Replace(fromHTML, "&quot;", Chr(34))
            ' &apos; is decoded here even though toHTML never produces it.
            fromHTML = Replace(fromHTML, "&apos;", "'")
            fromHTML = Replace(fromHTML, "&lt;", "<")
            fromHTML = Replace(fromHTML, "&gt;", ">")
            ' &nbsp; is removed, not turned into a space.
            fromHTML = Replace(fromHTML, "&nbsp;", "")
            fromHTML = Replace(fromHTML, "&iexcl;", "¡")
            fromHTML = Replace(fromHTML, "&cent;", "¢")
            fromHTML = Replace(fromHTML, "&pound;", "£")
            fromHTML = Replace(fromHTML, "&curren;", "¤")
            fromHTML = Replace(fromHTML, "&yen;", "¥")
            fromHTML = Replace(fromHTML, "&brvbar;", "¦")
            fromHTML = Replace(fromHTML, "&sect;", "§")
            fromHTML = Replace(fromHTML, "&uml;", "¨")
            fromHTML = Replace(fromHTML, "&copy;", "©")
            fromHTML = Replace(fromHTML, "&ordf;", "ª")
            fromHTML = Replace(fromHTML, "&laquo;", "«")
            fromHTML = Replace(fromHTML, "&not;", "¬")
            fromHTML = Replace(fromHTML, "&shy;", ChrW(&HAD))
            fromHTML = Replace(fromHTML, "&reg;", "®")
            fromHTML = Replace(fromHTML, "&macr;", "¯")
            fromHTML = Replace(fromHTML, "&deg;", "°")
            fromHTML = Replace(fromHTML, "&plusmn;", "±")
            fromHTML = Replace(fromHTML, "&sup2;", "²")
            fromHTML = Replace(fromHTML, "&sup3;", "³")
            fromHTML = Replace(fromHTML, "&acute;", "´")
            fromHTML = Replace(fromHTML, "&micro;", "µ")
            fromHTML = Replace(fromHTML, "&para;", "¶")
            fromHTML = Replace(fromHTML, "&middot;", "·")
            fromHTML = Replace(fromHTML, "&cedil;", "¸")
            fromHTML = Replace(fromHTML, "&sup1;", "¹")
            fromHTML = Replace(fromHTML, "&ordm;", "º")
            fromHTML = Replace(fromHTML, "&raquo;", "»")
            fromHTML = Replace(fromHTML, "&frac14;", "¼")
            fromHTML = Replace(fromHTML, "&frac12;", "½")
            fromHTML = Replace(fromHTML, "&frac34;", "¾")
            fromHTML = Replace(fromHTML, "&iquest;", "¿")
            fromHTML = Replace(fromHTML, "&times;", "×")
            fromHTML = Replace(fromHTML, "&divide;", "÷")
            fromHTML = Replace(fromHTML, "&Agrave;", "À")
            fromHTML = Replace(fromHTML, "&Aacute;", "Á")
            fromHTML = Replace(fromHTML, "&Acirc;", "Â")
            fromHTML = Replace(fromHTML, "&Atilde;", "Ã")
            fromHTML = Replace(fromHTML, "&Auml;", "Ä")
            fromHTML = Replace(fromHTML, "&Aring;", "Å")
            fromHTML = Replace(fromHTML, "&AElig;", "Æ")
            fromHTML = Replace(fromHTML, "&Ccedil;", "Ç")
            fromHTML = Replace(fromHTML, "&Egrave;", "È")
            fromHTML = Replace(fromHTML, "&Eacute;", "É")
            fromHTML = Replace(fromHTML, "&Ecirc;", "Ê")
            fromHTML = Replace(fromHTML, "&Euml;", "Ë")
            fromHTML = Replace(fromHTML, "&Igrave;", "Ì")
            fromHTML = Replace(fromHTML, "&Iacute;", "Í")
            fromHTML = Replace(fromHTML, "&Icirc;", "Î")
            fromHTML = Replace(fromHTML, "&Iuml;", "Ï")
            fromHTML = Replace(fromHTML, "&ETH;", "Ð")
            fromHTML = Replace(fromHTML, "&Ntilde;", "Ñ")
            fromHTML = Replace(fromHTML, "&Ograve;", "Ò")
            fromHTML = Replace(fromHTML, "&Oacute;", "Ó")
            fromHTML = Replace(fromHTML, "&Ocirc;", "Ô")
            fromHTML = Replace(fromHTML, "&Otilde;", "Õ")
            fromHTML = Replace(fromHTML, "&Ouml;", "Ö")
            fromHTML = Replace(fromHTML, "&Oslash;", "Ø")
            fromHTML = Replace(fromHTML, "&Ugrave;", "Ù")
            fromHTML = Replace(fromHTML, "&Uacute;", "Ú")
            fromHTML = Replace(fromHTML, "&Ucirc;", "Û")
            fromHTML = Replace(fromHTML, "&Uuml;", "Ü")
            fromHTML = Replace(fromHTML, "&Yacute;", "Ý")
            fromHTML = Replace(fromHTML, "&THORN;", "Þ")
            fromHTML = Replace(fromHTML, "&szlig;", "ß")
            fromHTML = Replace(fromHTML, "&agrave;", "à")
            fromHTML = Replace(fromHTML, "&aacute;", "á")
            fromHTML = Replace(fromHTML, "&acirc;", "â")
            fromHTML = Replace(fromHTML, "&atilde;", "ã")
            fromHTML = Replace(fromHTML, "&auml;", "ä")
            fromHTML = Replace(fromHTML, "&aring;", "å")
            fromHTML = Replace(fromHTML, "&aelig;", "æ")
            fromHTML = Replace(fromHTML, "&ccedil;", "ç")
            fromHTML = Replace(fromHTML, "&egrave;", "è")
            fromHTML = Replace(fromHTML, "&eacute;", "é")
            fromHTML = Replace(fromHTML, "&ecirc;", "ê")
            fromHTML = Replace(fromHTML, "&euml;", "ë")
            fromHTML = Replace(fromHTML, "&igrave;", "ì")
            fromHTML = Replace(fromHTML, "&iacute;", "í")
            fromHTML = Replace(fromHTML, "&icirc;", "î")
            fromHTML = Replace(fromHTML, "&iuml;", "ï")
            fromHTML = Replace(fromHTML, "&eth;", "ð")
            fromHTML = Replace(fromHTML, "&ntilde;", "ñ")
            fromHTML = Replace(fromHTML, "&ograve;", "ò")
            fromHTML = Replace(fromHTML, "&oacute;", "ó")
            fromHTML = Replace(fromHTML, "&ocirc;", "ô")
            fromHTML = Replace(fromHTML, "&otilde;", "õ")
            fromHTML = Replace(fromHTML, "&ouml;", "ö")
            fromHTML = Replace(fromHTML, "&oslash;", "ø")
            fromHTML = Replace(fromHTML, "&ugrave;", "ù")
            fromHTML = Replace(fromHTML, "&uacute;", "ú")
            fromHTML = Replace(fromHTML, "&ucirc;", "û")
            fromHTML = Replace(fromHTML, "&uuml;", "ü")
            fromHTML = Replace(fromHTML, "&yacute;", "ý")
            fromHTML = Replace(fromHTML, "&thorn;", "þ")
            fromHTML = Replace(fromHTML, "&yuml;", "ÿ")
            ' VB string literals have no escape sequences, so every <br> form becomes the two
            ' characters backslash and n, not a line break.
            fromHTML = Replace(fromHTML, "<br>", "\n")
            fromHTML = Replace(fromHTML, "<br/>", "\n")
            fromHTML = Replace(fromHTML, "<br />", "\n")
            fromHTML = Replace(fromHTML, "<BR>", "\n")
            fromHTML = Replace(fromHTML, "<BR/>", "\n")
            fromHTML = Replace(fromHTML, "<BR />", "\n")

            Dim i As Integer = 1
            ' Decimal references &#1; to &#255; become Chr(i), which maps through the current code
            ' page. Larger and hex references are left as they are.
            Do
                fromHTML = Replace(fromHTML, "&#" & i & ";", Chr(i))
                i += 1
            Loop While i <= 255
            ' Decoding &amp; last means "&amp;lt;" ends as the literal text "&lt;" rather than
            ' "<".
            fromHTML = Replace(fromHTML, "&amp;", "&")
        End If
        Return fromHTML
    End Function

    ''' <summary>
    ''' Reads a raw mail file line by line with a small state machine. State 0 looks for a
    ''' Content-Type header of one of the listed types and records its name. State 1 skips headers
    ''' until a blank line. State 2 collects base64 lines until a blank line or one starting with
    ''' "--", then decodes them. No case handles state 3, so at most one attachment is returned,
    ''' keyed by its file name.
    ''' </summary>
    Function getJustThePdfs(pathToMailFile As String) As Dictionary(Of String, Byte())
        ' A blank line, or a line of two or more dashes such as a MIME boundary, marks the end of
        ' the base64 body.
        Dim crashedmailWithoutAttachment = New Regex("^\s*$|^-{2,}", RegexOptions.Compiled)

        log("getJustThePdfs Start")
        Dim lines As String() = System.IO.File.ReadAllLines(pathToMailFile)
        log("Number of rows in mail: " & lines.Length.ToString())

        ' The limit is checked after the whole file has been read into memory. Files over it raise
        ' MailFileLengthException instead of returning.
        If lines.Length > 100000 Then
            Throw New MailFileLengthException("Mail file exceeds 10000 rows")
        End If

        Dim status As Integer = 0
        ' Besides PDFs, octet-stream and zip parts are also collected, so the bytes returned need
        ' not be PDF data.
        Dim inTags As New List(Of String) From {"application/octet-stream", "application/pdf", "application/x-zip-compressed"}

        Dim outfiledatas = New Dictionary(Of String, Byte())
        Dim pdfbuilder = ""
        Dim fileTag = ""
        Dim filename = ""

        For i As Integer = 0 To lines.Length - 1
            Dim line As String = lines(i)
            Select Case status
                Case 0
                    If Regex.IsMatch(line, "^Content-Type:") Then
                        fileTag = Regex.Match(line, "^Content-Type:\s+(.+);").Groups.Item(1).Value
                        If Regex.IsMatch(line, "^Content-Type:\s+(.+);\s+name=("")?([^""]+)("")?") Then
                            filename = Regex.Match(line, "^Content-Type:\s+(.+);\s+name=("")?([^""]+)("")?").Groups(3).Value
                        Else
                            ' Om "Content-Type"-raden är för lång så kommer name-attributet på nästa rad, istället.
                            filename = Regex.Match(line & lines(i + 1), "^Content-Type:\s+(.+);[\s\r\n\t]+name=("")?([^""]+)("")?").Groups(3).Value
                        End If
                        ' The header's type is lower-cased before the lookup, so "Application/PDF"
                        ' matches too.
                        If inTags.Contains(fileTag.ToLower()) Then
                            status = 1
                            log("status is set to 1")
                        End If
                    End If
                Case 1
                    If Regex.IsMatch(line, "^\s*$") Then
                        status = 2
                        log("status is set to 2")
                    End If
                Case 2
                    If crashedmailWithoutAttachment.IsMatch(line) Then
                        ' Line "-----" matches the expression, ie is the blank line or there has suddenly begun a new doc "----- new document -----"
                        ' ie previous document has ended
                        status = 3
                        log("status is set to 3")
                        ' The collected lines are joined without separators and decoded in one
                        ' call. Invalid base64 makes Convert throw FormatException out of the
                        ' function.
                        Dim pdfbytes = Convert.FromBase64String(pdfbuilder)
                        ' If two parts share a file name, only the first is kept.
                        If Not outfiledatas.ContainsKey(filename) Then
                            outfiledatas.Add(filename, pdfbytes)
                        End If
                    Else
                        ' Line is base64 encoded data
                        If i Mod 10000 = 0 Then
                            log("Rows harvested: " & i.ToString())
                        End If
                        pdfbuilder = pdfbuilder & line
                    End If
            End Select
        Next

        log("getJustThePdfs END")
        Return outfiledatas
    End Function

    ''' <summary>
    ''' Returns True only when the file exists and cannot be opened for read-write with no sharing.
    ''' Any failure counts as in use, including missing permissions or a read-only file. A path that
    ''' does not exist gives False.
    ''' </summary>
    Function FileInUse(ByVal sFile As String) As Boolean
        FileInUse = False 'Assume file is not in use by default
        'Check to see if the file exists
        If System.IO.File.Exists(sFile) Then
            Try
                'Try to open the file exclusively
                Using fs As New FileStream(sFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                    'Nothing to do
                End Using
            Catch
                'Error generated. The file is in use.
                FileInUse = True
            End Try
        End If
    End Function

    ''' <summary>
    ''' Drops every character from "&lt;" to the next "&gt;", so "a&lt;b&gt;c" gives "ac". A "&lt;"
    ''' with no closing "&gt;" drops the rest of the string, and a stray "&gt;" is itself removed.
    ''' </summary>
    Function StripTags(source As String) As String
        Dim chars(source.Length) As Char
        Dim arrayIndex As Integer = 0
        Dim inside As Boolean = False

        If source.Length = 0 Then
            Return source
        End If

        For i As Integer = 0 To source.Length - 1
            Dim [let] As Char = source(i)
            If [let] = "<" Then
                inside = True
                Continue For
            ElseIf [let] = ">" Then
                inside = False
                Continue For
            End If
            If Not inside Then
                chars(arrayIndex) = [let]
                arrayIndex += 1
            End If
        Next
        Return New String(chars, 0, arrayIndex)
    End Function

    ''' <summary>
    ''' Loads each meta_setting row into its module field, plus the system user's quicklogin hash
    ''' from salesman. A missing row leaves the field at its previous value. The connection is
    ''' opened if needed and always closed at the end, even if the caller passed it in already open.
    ''' </summary>
    Public Sub ReadSystemConfiguration(conn As SqlConnection)

        If conn.State <> ConnectionState.Open Then conn.Open()
        Dim rs As SqlClient.SqlDataReader = New SqlCommand("select * from meta_setting where str_property = 'system_only_lan'", conn).ExecuteReader
        If rs.Read Then
            system_only_lan = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'system_name'", conn).ExecuteReader
        If rs.Read Then
            system_name = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'sync_debug'", conn).ExecuteReader
        If rs.Read Then
            ' Only the exact text "1" enables sync debugging.
            sync_debug = CStr(rs("str_value")) = "1"
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'smtpserver'", conn).ExecuteReader
        If rs.Read Then
            smtpserver = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'smtpserver_username'", conn).ExecuteReader
        If rs.Read Then
            smtpserver_username = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'smtpserver_password'", conn).ExecuteReader
        If rs.Read Then
            smtpserver_password = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'admin_email'", conn).ExecuteReader
        If rs.Read Then
            adminEmail = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'admin_email_system_manager'", conn).ExecuteReader
        If rs.Read Then
            adminEmailSystemManager = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'filemanagerbasepath'", conn).ExecuteReader
        If rs.Read Then
            filemanagerbasepath = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'report_result_path'", conn).ExecuteReader
        If rs.Read Then
            report_result_path = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'report_max_workers'", conn).ExecuteReader
        If rs.Read Then
            ' Integer fields take str_value by implicit conversion, so non-numeric text throws
            ' here and the remaining settings are not read.
            report_max_workers = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'report_query_timeout'", conn).ExecuteReader
        If rs.Read Then
            report_query_timeout = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select * from meta_setting where str_property = 'system_base_full_url'", conn).ExecuteReader
        If rs.Read Then
            system_base_full_url = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_quicklogin_hash from salesman where str_username = 'system'", conn).ExecuteReader
        If rs.Read Then
            system_hash = rs("str_quicklogin_hash")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'sync_force_invoice_due_days'", conn).ExecuteReader
        If rs.Read Then
            ' Unlike the other integer settings, this one goes through toSQLint, so bad text
            ' becomes 0 instead of throwing.
            TvingaFörfalloDatum = toSQLint(rs("str_value"))
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'project_format_0_length'", conn).ExecuteReader
        If rs.Read Then
            project_format_0_length = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'project_format_1_length'", conn).ExecuteReader
        If rs.Read Then
            project_format_1_length = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'project_format_without_dash'", conn).ExecuteReader
        If rs.Read Then
            project_format_without_dash = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'supplierinvoice_email_pop3server'", conn).ExecuteReader
        If rs.Read Then
            supplierinvoice_email_pop3server = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'supplierinvoice_email_username'", conn).ExecuteReader
        If rs.Read Then
            supplierinvoice_email_username = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'supplierinvoice_email_password'", conn).ExecuteReader
        If rs.Read Then
            supplierinvoice_email_password = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'system_basepath_web'", conn).ExecuteReader
        If rs.Read Then
            system_basepath_web = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'system_first_year'", conn).ExecuteReader
        If rs.Read Then
            system_first_year = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'customer_default_pricelist'", conn).ExecuteReader
        If rs.Read Then
            customer_default_pricelist = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'systemid'", conn).ExecuteReader
        If rs.Read Then
            systemid = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'default_article_type'", conn).ExecuteReader
        If rs.Read Then
            default_article_type = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'default_article_category'", conn).ExecuteReader
        If rs.Read Then
            default_article_category = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'version'", conn).ExecuteReader
        If rs.Read Then
            web_version = rs("str_value")
        End If
        rs.Close()

        rs = New SqlCommand("select str_value from meta_setting where str_property = 'system_last_registration'", conn).ExecuteReader
        If rs.Read Then
            system_last_registration = rs("str_value")
        End If
        rs.Close()

        conn.Close()
    End Sub

    ''' <summary>
    ''' Sets every Active sync config in the group back to the Idle activity, for example to clear
    ''' Working flags left over from an interrupted run. The connection is closed afterwards
    ''' whatever its state was on entry.
    ''' </summary>
    Sub resetSyncStatusesInGroup(conn As SqlConnection, int_group As Integer)
        Dim command As SqlCommand
        If conn.State <> ConnectionState.Open Then
            conn.Open()

        End If
        command = New SqlCommand(String.Format("update external_sync_config set int_activity = {0} where int_group = {1} and int_status = {2}", externalSyncActivityIdle, toSQLint(int_group), externalSyncStatusActive), conn)
        command.ExecuteNonQuery()

        conn.Close()

    End Sub

    ''' <summary>
    ''' True only when the text parses as an Int32 and workorderview has exactly one row with that
    ''' id.
    ''' </summary>
    Function isWorkorder(s As String) As Boolean
        Dim id As Integer
        If Not Integer.TryParse(s, id) Then
            Return False
        End If

        Dim result As Boolean = False
        Using conn As SqlConnection = New SqlConnection(dsn)
            ' Skapa connection att köra mot.
            conn.Open()
            Dim command = "select count(id) from workorderview where id = @id"
            Dim check As SqlCommand = New SqlCommand(command, conn)
            check.Parameters.AddWithValue("@id", id)

            If check.ExecuteScalar() = 1 Then
                result = True
            End If
        End Using
        Return result

    End Function

    ''' <summary>
    ''' Splits the text with getProjectSegments, which opens a connection three times, and checks
    ''' that exactly one projectview row has all three segments. Text that fails to parse gives 0, 0
    ''' and 0, which matches only a project stored with zeros.
    ''' </summary>
    Function isProject(s As String) As Boolean
        Dim p0 = getProjectSegments(s, 0)
        Dim p1 = getProjectSegments(s, 1)
        Dim p2 = getProjectSegments(s, 2)

        Dim result As Boolean = False
        Using conn As SqlConnection = New SqlConnection(dsn)
            ' Skapa connection att köra mot.
            conn.Open()
            Dim command = "select count(id) from projectview where int_project0 = @p0 and int_project1 = @p1 and int_project2 = @p2"
            Dim check As SqlCommand = New SqlCommand(command, conn)
            check.Parameters.AddWithValue("@p0", p0)
            check.Parameters.AddWithValue("@p1", p1)
            check.Parameters.AddWithValue("@p2", p2)

            If check.ExecuteScalar() = 1 Then
                result = True
            End If
        End Using
        Return result
    End Function

    ''' <summary>
    ''' DBNull gives "". Otherwise this is a plain Replace, so with an empty needle it returns
    ''' indata unchanged.
    ''' </summary>
    Function replacenull(indata, needle, haystack)
        If IsDBNull(indata) Then
            replacenull = ""
        Else
            replacenull = Replace(indata, needle, haystack)
        End If
    End Function

    ''' <summary>
    ''' Replaces each %%name%% marker with the value of field name from indatars, which can be any
    ''' object indexed by a string, with DBNull becoming "". For example, "Nr %%id%%" with id 42
    ''' gives "Nr 42". Markers must come in pairs, and because the loop rescans the whole result, a
    ''' value that itself contains "%%" is processed again.
    ''' </summary>
    Function insertvalues(indata, indatars)
        insertvalues = indata
        While InStr(insertvalues, "%%") > 0
            Dim i = InStr(insertvalues, "%%")
            Dim j = InStr(i + 2, insertvalues, "%%")
            Dim s = "[" & Mid(insertvalues, i + 2, j - i - 2) & " saknas]"
            s = replacenull(indatars(Mid(insertvalues, i + 2, j - i - 2)), "", "")
            insertvalues = Left(insertvalues, i - 1) & s & Mid(insertvalues, j + 2)
        End While
    End Function

    ''' <summary>
    ''' Logs the message, then attaches the config to a new context and puts the message in front of
    ''' the stored error text before saving. Because the text is cut to its first 400 characters,
    ''' the newest messages are kept and the oldest are dropped from the end.
    ''' </summary>
    Public Sub HandleSynkException(syncConfig As external_sync_config, message As String)
        log(message)
        Using context = New MelroroContext(dsn)
            syncConfig = context.external_sync_config.Attach(syncConfig)
            syncConfig.str_syncerror = String.Format("{0} {1}", message, syncConfig.str_syncerror)
            If syncConfig.str_syncerror.Length > 400 Then
                Dim a As String = Left(syncConfig.str_syncerror, 400)
                syncConfig.str_syncerror = (a)
            End If
            context.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Turns four cryptographically random bytes into an unsigned 32-bit value divided by 2^32,
    ''' giving a number spread evenly between 0 and 1.
    ''' </summary>
    Private Function secureRnd() As Single
        Dim bytes(3) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
            rng.GetBytes(bytes)
        End Using
        Return CSng(BitConverter.ToUInt32(bytes, 0) / 4294967296.0)
    End Function

    ''' <summary>
    ''' Builds a password of chars characters drawn from the allowed counts of upper-case letters,
    ''' lower-case letters and digits. The loop only ends once the text is long enough, so the three
    ''' counts must add up to at least chars.
    ''' </summary>
    Function generatePassword(chars, uppercase, lowercase, numbers)
        generatePassword = ""
        While Len(generatePassword) < chars
            ' CInt rounds half to even, so 0 comes up for random values up to 0.25, 1 for values
            ' between 0.25 and 0.75, and 2 from 0.75 upward. Lower-case letters are therefore
            ' tried about half the time.
            Select Case CInt(secureRnd() * 2)
                Case 0
                    If uppercase > 0 Then
                        ' A random value times 25 plus 65, rounded by Chr's Integer conversion,
                        ' gives codes 65 to 90, which are the ASCII letters A to Z. The lower-case
                        ' branch does the same with 97 to 122.
                        generatePassword = generatePassword & Chr(secureRnd() * 25 + 65)
                        uppercase = uppercase - 1
                    End If
                Case 1
                    If lowercase > 0 Then
                        generatePassword = generatePassword & Chr(secureRnd() * 25 + 97)
                        lowercase = lowercase - 1
                    End If
                Case 2
                    If numbers > 0 Then
                        ' CInt of a value from 0 to 9 appends one digit, from 0 to 9.
                        generatePassword = generatePassword & CInt(secureRnd() * 9)
                        numbers = numbers - 1
                    End If
            End Select
        End While
    End Function

    Public Function valueIfContainsKey(dict As Dictionary(Of String, String), key As String, otherwise As String) As String
        If (dict.ContainsKey(key)) Then
            Return dict(key)
        End If
        Return otherwise
    End Function

    ''' <summary>
    ''' Returns the value of the first parameter named prop, after turning &amp;amp; into &amp; so
    ''' that HTML-escaped query strings split correctly. The value is the text between the first and
    ''' second "=", with no URL decoding. For example, "a=1&amp;amp;b=x=y" with prop "b" gives "x".
    ''' A missing parameter or DBNull gives "".
    ''' </summary>
    Public Function querystringValue(querystring, prop)
        querystringValue = ""
        If Not IsDBNull(querystring) Then
            Dim params As String() = Split(Replace(querystring, "&amp;", "&"), "&")
            Dim aParam As String()

            For Each kvp In params
                aParam = Split(kvp, "=")
                If UBound(aParam) > 0 AndAlso aParam(0) = prop Then
                    querystringValue = aParam(1)
                    Exit For
                End If
            Next
        End If
    End Function

End Module
