Option Strict On
Option Explicit On


Namespace Dynamics.Nav.Models.xml

    ''' <summary>
    ''' The type has no schema type name of its own. It describes the unnamed content of a project
    ''' element, so the enclosing element decides where it is found. Each public property binds to a
    ''' child element with exactly the same name, and on output elements are written in the order
    ''' the properties are declared here.
    ''' </summary>
    <System.Xml.Serialization.XmlType(AnonymousType:=True)>
    Public Class ProjectListProject

        ''' <summary>
        ''' Only the public properties take part in XML serialization. These backing fields can be
        ''' renamed freely, but renaming a property changes the element it binds to. An element with
        ''' no matching property is skipped on read, so its value is dropped without an error. No
        ''' constructor is declared, so the serializer relies on the implicit parameterless one. Any
        ''' constructor added with parameters needs a parameterless one kept beside it.
        ''' </summary>
        Private _No As String

        Private _SearchDescription As String

        ''' <summary>
        ''' Description and Description2 are stored separately and nothing here joins them. A caller
        ''' that shows one combined text must join the two itself and choose the separator.
        ''' </summary>
        Private _Description As String

        Private _Description2 As String

        Private _BillToCustomerNo As String

        ''' <summary>
        ''' Every backing field starts as Nothing, since no initializer or constructor assigns one.
        ''' A new instance written out before any property is set therefore produces a project
        ''' element with no child elements, because the serializer leaves out members whose value is
        ''' Nothing.
        ''' </summary>
        Private _CreationDate As String

        Private _PriceList As String

        ''' <summary>
        ''' StartingDate and EndingDate are not checked against each other. An ending date earlier
        ''' than the starting date, or one date present with the other missing, reaches callers
        ''' exactly as read.
        ''' </summary>
        Private _StartingDate As String

        Private _EndingDate As String

        ''' <summary>
        ''' Status is free text with no list of allowed values, so an unfamiliar status passes
        ''' through unchanged. With the default binary string comparison, "Open" and "open" are
        ''' different values, so callers must decide how to handle letter case.
        ''' </summary>
        Private _Status As String

        Private _PersonResponsible As String

        ''' <summary>
        ''' GlobalDimension1Code and GlobalDimension2Code are declared apart, with CustomerProspect
        ''' and InternalProject between their properties. Output therefore writes those two elements
        ''' between the dimension codes, and moving the properties next to each other changes the
        ''' element order that consumers see.
        ''' </summary>
        Private _GlobalDimension1Code As String

        Private _CustomerProspect As String

        Private _InternalProject As String

        Private _GlobalDimension2Code As String

        Private _JobPostingGroup As String

        ''' <summary>
        ''' Blocked is a single text value. Nothing here stops a blocked project from also holding
        ''' new amounts or dates, so any rule that depends on it must be applied by whoever reads or
        ''' sets these values.
        ''' </summary>
        Private _Blocked As String

        Private _LastDateModified As String

        ''' <summary>
        ''' Comment holds free text. The XML writer escapes characters such as an ampersand or a
        ''' less-than sign on output, and the reader turns them back into the same characters, so
        ''' callers neither escape nor unescape this value.
        ''' </summary>
        Private _Comment As String

        Private _CustomerDiscGroup As String

        Private _CustomerPriceGroup As String

        Private _LanguageCode As String

        Private _WIPMethodUsage As String

        ''' <summary>
        ''' The scheduled quantities for resources and resource groups are independent texts.
        ''' Nothing sums them or compares them with the budget quantities further down.
        ''' </summary>
        Private _ScheduledResQty As String

        Private _ScheduledResGrpQty As String

        ''' <summary>
        ''' The bill-to name, address, city, post code, country region code and contact fields form
        ''' one address block, but each binds to its own element. A partial block, such as a city
        ''' with no post code, is accepted as it stands.
        ''' </summary>
        Private _BillToName As String

        Private _BillToAddress As String

        Private _BillToAddress2 As String

        Private _BillToCity As String

        ''' <summary>
        ''' The element for this field is named County, with no bill-to prefix, although its
        ''' neighbours carry one. A sender that writes a prefixed element name is not matched and
        ''' the value is dropped.
        ''' </summary>
        Private _County As String

        Private _BillToPostCode As String

        Private _NoSeries As String

        Private _BillToCountryRegionCode As String

        Private _BillToName2 As String

        Private _Reserve As String

        Private _WIPMethod As String

        ''' <summary>
        ''' CurrencyCode and InvoiceCurrencyCode are separate texts, and none of the amount fields
        ''' carries a currency in its own text. Pairing an amount with the right code is left to the
        ''' caller, and either code may be missing.
        ''' </summary>
        Private _CurrencyCode As String

        Private _BillToContactNo As String

        Private _BillToContact As String

        ''' <summary>
        ''' Several amounts come in pairs, a plain amount and a GL amount, such as the total WIP
        ''' cost values here. Nothing compares the two or derives one from the other, so a
        ''' difference between them is kept exactly as sent.
        ''' </summary>
        Private _TotalWIPCostAmount As String

        Private _TotalWIPCostGLAmount As String

        Private _WIPEntriesExist As String

        Private _WIPPostingDate As String

        Private _WIPGLPostingDate As String

        Private _InvoiceCurrencyCode As String

        ''' <summary>
        ''' The two exchange calculation fields are texts like the rest. No currency conversion is
        ''' done anywhere in this class.
        ''' </summary>
        Private _ExchCalculationCost As String

        Private _ExchCalculationPrice As String

        Private _AllowScheduleContractLines As String

        Private _Complete As String

        ''' <summary>
        ''' The recognised sales and cost amounts, with their GL counterparts, are four independent
        ''' values. Setting one leaves the other three untouched.
        ''' </summary>
        Private _RecogSalesAmount As String

        Private _RecogSalesGLAmount As String

        Private _RecogCostsAmount As String

        Private _RecogCostsGLAmount As String

        Private _TotalWIPSalesAmount As String

        Private _TotalWIPSalesGLAmount As String

        Private _WIPCompletionCalculated As String

        Private _NextInvoiceDate As String

        Private _ApplyUsageLink As String

        Private _WIPWarnings As String

        Private _WIPPostingMethod As String

        Private _AppliedCostsGLAmount As String

        Private _AppliedSalesGLAmount As String

        ''' <summary>
        ''' TakstmannNr and Takstmann are two separate elements. Setting one does not change the
        ''' other, so the pair can disagree and must be checked together by callers that rely on
        ''' both.
        ''' </summary>
        Private _TakstmannNr As String

        Private _Takstmann As String

        ''' <summary>
        ''' The CalcRecog fields are stored beside the RecogSales and RecogCosts fields but are not
        ''' computed from them. The class only holds text and performs no calculation.
        ''' </summary>
        Private _CalcRecogSalesAmount As String

        Private _CalcRecogCostsAmount As String

        Private _CalcRecogSalesGLAmount As String

        Private _CalcRecogCostsGLAmount As String

        Private _WIPCompletionPosted As String

        ''' <summary>
        ''' Organization, IncidentManager, InsuranceType and JobType are plain texts. No lookup or
        ''' validation ties them to other records.
        ''' </summary>
        Private _Organization As String

        Private _IncidentManager As String

        Private _InsuranceType As String

        Private _JobType As String

        Private _FixedTurnover As String

        Private _ExpectedTurnover As String

        ''' <summary>
        ''' The Skadelidt fields, from the name through phone, e-mail, address, post code, country
        ''' region code and county, form one contact block with one element each. Phone numbers and
        ''' e-mail addresses are not validated in any way.
        ''' </summary>
        Private _Skadelidt As String

        Private _SkadelidtMobil As String

        Private _SkadelidtAddress1 As String

        Private _SkadelidtAddress2 As String

        Private _SkadelidtPostCode As String

        Private _SkadelidtPostSted As String

        ''' <summary>
        ''' The HMWork address fields mirror the Skadelidt address block but are stored
        ''' independently. Copying one block into the other is a caller's task.
        ''' </summary>
        Private _HMWorkAddress As String

        Private _HMWorkAddress2 As String

        Private _HMWorkPostCode As String

        Private _HMWorkCity As String

        Private _SkadelidtContactPerson As String

        Private _SkadelidtEMail As String

        Private _SkadelidtTelefonnummer As String

        Private _Skadenummer As String

        Private _Skadebehandler As String

        Private _Rekvirent As String

        Private _Egenandel As String

        Private _SkadelidtCountryRegionCode As String

        Private _SkadelidtCounty As String

        Private _HMWorkCountryRegionCode As String

        Private _HMWorkCounty As String

        Private _ExpectedTurnoverRemains As String

        Private _ExpectedTurnoverPercent As String

        ''' <summary>
        ''' The Prescriber fields form a third contact and address block with the same
        ''' one-element-per-value binding. They also carry no validation and no link to the other
        ''' blocks.
        ''' </summary>
        Private _PrescriberAddress As String

        Private _PrescriberAddress2 As String

        Private _PrescriberCountryRegionCode As String

        Private _PrescriberPostCode As String

        Private _PrescriberCity As String

        Private _PrescriberCounty As String

        Private _PrescriberPhoneNo As String

        Private _PrescriberEMail As String

        Private _CalculatedWIP As String

        Private _HMOnHoldProject As String

        ''' <summary>
        ''' FixedInvoiceAmountLCY is separate from FixedTurnover and ExpectedTurnover further up.
        ''' None of these is derived from another here.
        ''' </summary>
        Private _FixedInvoiceAmountLCY As String

        Private _SkadelidtNr As String

        Private _FinalInvoice As String

        Private _InvoiceReceiver As String

        Private _InvoiceCopy As String

        Private _InvoiceCopyReceiver As String

        Private _PaymentTermsCode As String

        Private _InvoiceType As String

        ''' <summary>
        ''' The four invoice and credit memo counts are unrelated texts. Nothing checks that a
        ''' posted count stays within the unposted count, or the other way round.
        ''' </summary>
        Private _NoOfInvoices As String

        Private _NoOfCreditMemos As String

        Private _NoOfPstdInvoices As String

        Private _NoOfPstdCreditMemos As String

        Private _PaymentTypeFilter2 As String

        Private _ProjectInvPriceInkBlokk As String

        Private _IncomeAdjustment As String

        Private _IncomeAdjustmentDate As String

        Private _IncomeAdjustmentComment As String

        Private _ProjectProFormaInvPrice As String

        Private _OldProjectNo As String

        ''' <summary>
        ''' AktivitetNr and TaskID are separate identifier texts, and In4moTaskID further down is a
        ''' third one. Each binds only to its own element name.
        ''' </summary>
        Private _AktivitetNr As String

        Private _TaskID As String

        Private _LastInvoiceReceiver As String

        Private _BlockUpdateFromHM As String

        Private _FinalInvoiceDate As String

        Private _BudgetAmount As String

        Private _NotApprovedCostAmount As String

        Private _BusinessArea As String

        Private _BusinessAreaDimension As String

        Private _VehicleDimension As String

        Private _ProjectUsageCostRN As String

        Private _AltVATRegistrationNo As String

        Private _CustomerSurveyNetigate As String

        Private _NetigateSurveyID As String

        Private _ExpectedProfitPct As String

        Private _ExtraWIPAmount As String

        ''' <summary>
        ''' The In4mo fields are grouped by name only. Their created and updated values are dates in
        ''' text form like the others, and their case ID and task ID are not tied to TaskID or any
        ''' other identifier here.
        ''' </summary>
        Private _In4moCaseID As String

        Private _In4moCreated As String

        Private _In4moUpdated As String

        Private _In4moStatus As String

        Private _In4moTaskID As String

        Private _SkadebehandlerNr As String

        Private _ResourceTaskPosting As String

        Private _ResourceInvoiceType As String

        Private _TotalPaymentValue As String

        Private _EstimatedDeliveryDate As String

        Private _ItemInvoiceType As String

        Private _ExpenseInvoiceType As String

        Private _StdMillageToCustomer As String

        Private _Pipeline As String

        Private _PipelineDescription As String

        ''' <summary>
        ''' The budgeted and usage cost, price and quantity fields are stored side by side. Nothing
        ''' here compares budget with usage, so a usage value above the budget passes through
        ''' unchanged.
        ''' </summary>
        Private _ProjectBudgetedCost As String

        Private _ProjectBudgetedPrice As String

        Private _ProjectUsageCost As String

        Private _ProjectUsagePrice As String

        Private _ProjectInvoicedPrice As String

        Private _RessGrpBudgetQuantity As String

        Private _RessBudgetQuantity As String

        Private _OverallCompletionPct As String

        Private _SalespersonCode As String

        Private _ProjectManager As String

        Private _WIPAmount As String

        Private _RecognitionAmount As String

        Private _CustomerProject As String

        Private _CustomerSplitPercent As String

        Private _UseCustomerSplit As String

        ''' <summary>
        ''' MainProjectNo refers to another project by its text alone. The class holds no reference
        ''' to a second instance, so a caller must look that project up itself, and it may be
        ''' missing or point back at this project.
        ''' </summary>
        Private _MainProjectNo As String

        Private _MainProjectTaskCode As String

        Private _ProjectBudgetedQty As String

        Private _ProjectUsageQty As String

        Private _ActiveBudgetVersionCreated As String

        Private _ExternalProjectNo As String

        Private _EstimatedCompletionPct As String

        Private _CalcCapitalization As String

        Private _CalcRecognition As String

        Private _EstWIPAmt As String

        Private _EstProjectUsagePosting As String

        ''' <summary>
        ''' ActiveBudgetVersion, QuoteBudgetVersion, BudgetVersionToBreakdown and
        ''' AnchorBudgetVersion name versions as separate texts. Nothing enforces that any two are
        ''' equal or different.
        ''' </summary>
        Private _ActiveBudgetVersion As String

        Private _PrivateProject As String

        Private _ConnectedToProject As String

        Private _ConnectToProjectBudgExp As String

        Private _ConnectToProjBudgPrice As String

        Private _ConnectToProjUsageExp As String

        Private _ConToProjUsagePrice As String

        Private _ConToProjInvoicedPrice As String

        Private _BudgetVerWIP As String

        Private _UseContractAmount As String

        Private _WIPChecked As String

        Private _WIPCheckedBy As String

        Private _WIPCheckedDate As String

        Private _SoldHours As String

        Private _SoldUnitPriceLCY As String

        Private _RemainingQty As String

        Private _ProjectType As String

        Private _NewUnitPriceLCY As String

        Private _HoursUpdated As String

        Private _HoursUpdatedBy As String

        Private _ResourceDiscountPct As String

        Private _ItemDiscountPct As String

        Private _ExpenseDiscountPct As String

        Private _HourBudget As String

        Private _ApplicationMethod As String

        Private _CompletionDate As String

        Private _ProjectUsagePosting As String

        Private _AdjustedPayInv As String

        Private _ResourceGroupDiscountPct As String

        Private _QuoteBudgetVersion As String

        Private _BudgetVersionToBreakdown As String

        Private _AnchorBudgetVersion As String

        Private _ResourceUsePostedCurrency As String

        Private _ExpenseUsePostedCurrency As String

        Private _ItemUsePostedCurrency As String

        Private _UseAdvanceWIP As String

        ''' <summary>
        ''' The WIP cost and sale price and usage budget values appear three times, once each for
        ''' items, resources and expenses. Each of the six is its own element, so a missing one does
        ''' not fall back to another.
        ''' </summary>
        Private _WIPCostSalePriceItem As String

        Private _WIPUsageBudgetItem As String

        Private _WIPCostSalePriceRes As String

        Private _WIPUsageBudgetRes As String

        Private _WIPCostSalePriceExp As String

        Private _WIPUsageBudgetExp As String

        Private _ItemEstimatedCompletionPct As String

        Private _ResEstimatedCompletionPct As String

        ''' <summary>
        ''' ExpEstimatedCompletion has no Pct ending, unlike the item and resource fields just above
        ''' it. Its element name is exactly that, so a sender using a Pct ending is not matched.
        ''' </summary>
        Private _ExpEstimatedCompletion As String

        Private _FilterEntryType As String

        ''' <summary>
        ''' The three exclude flags for resources, items and expenses are independent texts. The
        ''' class applies none of them to the WIP amounts it holds.
        ''' </summary>
        Private _ExcludeResWIP As String

        Private _ExcludeItemWIP As String

        Private _ExcludeExpWIP As String

        Private _WIPAmountBudget As String

        Private _RecognitionAmountBudget As String

        Private _PostedCapitalization As String

        Private _PostedRecognition As String

        Private _BudgetCostAmount As String

        Private _ToInvoicePriceLCY As String

        Private _ToInvoiceCostLCY As String

        ''' <summary>
        ''' Approved, ApprovedBy, ApprovedDate and the approved and not approved amounts are not
        ''' kept consistent with each other. An approved flag can arrive with no approver or date,
        ''' and the reverse.
        ''' </summary>
        Private _Approved As String

        Private _ApprovedBy As String

        Private _ApprovedDate As String

        Private _ApprovedAmount As String

        Private _NotApprovedAmount As String

        Private _HSOrderNumber As String

        Private _SentToHM As String

        Private _SentToHMUserID As String

        Private _CreatedOnHandyman As String

        ''' <summary>
        ''' This is the last field, and its property is also declared last. Its element is therefore
        ''' written last on output, while reading accepts it wherever it appears among its siblings.
        ''' </summary>
        Private _TerminatedWithoutFinalInvoice As String

        ''' <summary>
        ''' Every property is plain text and is neither checked nor converted in either direction.
        ''' An element absent from the input leaves the property Nothing, while an empty element
        ''' gives an empty string. Callers that treat both as "no value" must test for both. The
        ''' class does not override equality, so two instances holding identical text still compare
        ''' as different objects.
        ''' </summary>
        Public Property No As String
            Get
                ' The getter hands back the stored reference as it is, with no default. A missing
                ' element returns Nothing, so calling a string method such as Trim on the result
                ' throws a NullReferenceException. Strings cannot be changed in place, so the
                ' returned reference cannot alter what is stored.
                Return Me._No
            End Get
            Set
                ' The setter stores exactly what it receives, including Nothing, and does no
                ' trimming, length check or conversion. The serializer uses this setter when it
                ' reads the element, so any rule added here would also run during deserialization.
                Me._No = value
            End Set
        End Property

        ''' <summary>
        ''' A search on this text or any other property compares plain strings. The file sets no
        ''' Option Compare, so VB's default binary comparison applies and "= " is case-sensitive.
        ''' </summary>
        Public Property SearchDescription As String
            Get
                Return Me._SearchDescription
            End Get
            Set
                Me._SearchDescription = value
            End Set
        End Property

        ''' <summary>
        ''' Reading does not rely on element order. An element that appears earlier or later than
        ''' the declared order still binds to its property, while output always follows the declared
        ''' order.
        ''' </summary>
        Public Property Description As String
            Get
                Return Me._Description
            End Get
            Set
                Me._Description = value
            End Set
        End Property

        Public Property Description2 As String
            Get
                Return Me._Description2
            End Get
            Set
                Me._Description2 = value
            End Set
        End Property

        ''' <summary>
        ''' Identifier-like values stay text so leading zeros and letters survive. Turning "007"
        ''' into a number would give 7 and no longer match the source record.
        ''' </summary>
        Public Property BillToCustomerNo As String
            Get
                Return Me._BillToCustomerNo
            End Get
            Set
                Me._BillToCustomerNo = value
            End Set
        End Property

        ''' <summary>
        ''' Dates arrive in whatever text form the export writes, and nothing here parses them.
        ''' Comparing or sorting them as strings only gives date order when every value uses one
        ''' padded year-month-day layout. A day-first layout sorts wrongly as text.
        ''' </summary>
        Public Property CreationDate As String
            Get
                Return Me._CreationDate
            End Get
            Set
                Me._CreationDate = value
            End Set
        End Property

        ''' <summary>
        ''' PriceList is free text. Nothing checks it against a list of known price lists.
        ''' </summary>
        Public Property PriceList As String
            Get
                Return Me._PriceList
            End Get
            Set
                Me._PriceList = value
            End Set
        End Property

        Public Property StartingDate As String
            Get
                Return Me._StartingDate
            End Get
            Set
                Me._StartingDate = value
            End Set
        End Property

        ''' <summary>
        ''' Names are matched case-sensitively, as XML requires. An element spelled EndingDate binds
        ''' here, but one spelled endingDate does not and is dropped.
        ''' </summary>
        Public Property EndingDate As String
            Get
                Return Me._EndingDate
            End Get
            Set
                Me._EndingDate = value
            End Set
        End Property

        Public Property Status As String
            Get
                Return Me._Status
            End Get
            Set
                Me._Status = value
            End Set
        End Property

        Public Property PersonResponsible As String
            Get
                Return Me._PersonResponsible
            End Get
            Set
                Me._PersonResponsible = value
            End Set
        End Property

        ''' <summary>
        ''' The dimension codes are kept exactly as sent, including any surrounding spaces. The
        ''' setter never trims them, so a padded code fails a plain equality test against an
        ''' unpadded one.
        ''' </summary>
        Public Property GlobalDimension1Code As String
            Get
                Return Me._GlobalDimension1Code
            End Get
            Set
                Me._GlobalDimension1Code = value
            End Set
        End Property

        Public Property CustomerProspect As String
            Get
                Return Me._CustomerProspect
            End Get
            Set
                Me._CustomerProspect = value
            End Set
        End Property

        Public Property InternalProject As String
            Get
                Return Me._InternalProject
            End Get
            Set
                Me._InternalProject = value
            End Set
        End Property

        Public Property GlobalDimension2Code As String
            Get
                Return Me._GlobalDimension2Code
            End Get
            Set
                Me._GlobalDimension2Code = value
            End Set
        End Property

        ''' <summary>
        ''' JobPostingGroup is kept as text, and nothing checks it against known posting groups.
        ''' </summary>
        Public Property JobPostingGroup As String
            Get
                Return Me._JobPostingGroup
            End Get
            Set
                Me._JobPostingGroup = value
            End Set
        End Property

        ''' <summary>
        ''' Flag-like values are text too. Whatever words or digits the export uses for true and
        ''' false pass through unchanged and must be interpreted by the caller.
        ''' </summary>
        Public Property Blocked As String
            Get
                Return Me._Blocked
            End Get
            Set
                Me._Blocked = value
            End Set
        End Property

        Public Property LastDateModified As String
            Get
                Return Me._LastDateModified
            End Get
            Set
                Me._LastDateModified = value
            End Set
        End Property

        Public Property Comment As String
            Get
                Return Me._Comment
            End Get
            Set
                Me._Comment = value
            End Set
        End Property

        Public Property CustomerDiscGroup As String
            Get
                Return Me._CustomerDiscGroup
            End Get
            Set
                Me._CustomerDiscGroup = value
            End Set
        End Property

        Public Property CustomerPriceGroup As String
            Get
                Return Me._CustomerPriceGroup
            End Get
            Set
                Me._CustomerPriceGroup = value
            End Set
        End Property

        ''' <summary>
        ''' LanguageCode is not turned into a culture object. A code the caller does not recognise
        ''' arrives unchanged.
        ''' </summary>
        Public Property LanguageCode As String
            Get
                Return Me._LanguageCode
            End Get
            Set
                Me._LanguageCode = value
            End Set
        End Property

        Public Property WIPMethodUsage As String
            Get
                Return Me._WIPMethodUsage
            End Get
            Set
                Me._WIPMethodUsage = value
            End Set
        End Property

        Public Property ScheduledResQty As String
            Get
                Return Me._ScheduledResQty
            End Get
            Set
                Me._ScheduledResQty = value
            End Set
        End Property

        Public Property ScheduledResGrpQty As String
            Get
                Return Me._ScheduledResGrpQty
            End Get
            Set
                Me._ScheduledResGrpQty = value
            End Set
        End Property

        ''' <summary>
        ''' A value sent as an attribute on the project element is not bound to this or any other
        ''' property. Every property maps to a child element by default, so attributes are skipped
        ''' on read.
        ''' </summary>
        Public Property BillToName As String
            Get
                Return Me._BillToName
            End Get
            Set
                Me._BillToName = value
            End Set
        End Property

        Public Property BillToAddress As String
            Get
                Return Me._BillToAddress
            End Get
            Set
                Me._BillToAddress = value
            End Set
        End Property

        Public Property BillToAddress2 As String
            Get
                Return Me._BillToAddress2
            End Get
            Set
                Me._BillToAddress2 = value
            End Set
        End Property

        Public Property BillToCity As String
            Get
                Return Me._BillToCity
            End Get
            Set
                Me._BillToCity = value
            End Set
        End Property

        ''' <summary>
        ''' Only the element name decides where a value lands. Grouping by meaning, as with this
        ''' County and the bill-to fields around it, has no effect on binding.
        ''' </summary>
        Public Property County As String
            Get
                Return Me._County
            End Get
            Set
                Me._County = value
            End Set
        End Property

        Public Property BillToPostCode As String
            Get
                Return Me._BillToPostCode
            End Get
            Set
                Me._BillToPostCode = value
            End Set
        End Property

        Public Property NoSeries As String
            Get
                Return Me._NoSeries
            End Get
            Set
                Me._NoSeries = value
            End Set
        End Property

        ''' <summary>
        ''' Country region codes are kept as sent. Nothing upper-cases them or checks them against a
        ''' standard list.
        ''' </summary>
        Public Property BillToCountryRegionCode As String
            Get
                Return Me._BillToCountryRegionCode
            End Get
            Set
                Me._BillToCountryRegionCode = value
            End Set
        End Property

        Public Property BillToName2 As String
            Get
                Return Me._BillToName2
            End Get
            Set
                Me._BillToName2 = value
            End Set
        End Property

        Public Property Reserve As String
            Get
                Return Me._Reserve
            End Get
            Set
                Me._Reserve = value
            End Set
        End Property

        Public Property WIPMethod As String
            Get
                Return Me._WIPMethod
            End Get
            Set
                Me._WIPMethod = value
            End Set
        End Property

        ''' <summary>
        ''' When CurrencyCode is Nothing or empty, this class cannot say which currency the amounts
        ''' use. That choice belongs to whoever consumes the amounts.
        ''' </summary>
        Public Property CurrencyCode As String
            Get
                Return Me._CurrencyCode
            End Get
            Set
                Me._CurrencyCode = value
            End Set
        End Property

        Public Property BillToContactNo As String
            Get
                Return Me._BillToContactNo
            End Get
            Set
                Me._BillToContactNo = value
            End Set
        End Property

        Public Property BillToContact As String
            Get
                Return Me._BillToContact
            End Get
            Set
                Me._BillToContact = value
            End Set
        End Property

        ''' <summary>
        ''' Amounts keep the decimal and grouping separators the export wrote. Parse them with the
        ''' matching culture: reading "1,5" with a culture that treats the comma as a grouping
        ''' separator gives 15 instead of 1.5.
        ''' </summary>
        Public Property TotalWIPCostAmount As String
            Get
                Return Me._TotalWIPCostAmount
            End Get
            Set
                Me._TotalWIPCostAmount = value
            End Set
        End Property

        Public Property TotalWIPCostGLAmount As String
            Get
                Return Me._TotalWIPCostGLAmount
            End Get
            Set
                Me._TotalWIPCostGLAmount = value
            End Set
        End Property

        ''' <summary>
        ''' WIPEntriesExist is a flag held apart from the WIP amounts. A flag saying no entries
        ''' exist can sit beside non-empty WIP amounts, because nothing cross-checks them.
        ''' </summary>
        Public Property WIPEntriesExist As String
            Get
                Return Me._WIPEntriesExist
            End Get
            Set
                Me._WIPEntriesExist = value
            End Set
        End Property

        Public Property WIPPostingDate As String
            Get
                Return Me._WIPPostingDate
            End Get
            Set
                Me._WIPPostingDate = value
            End Set
        End Property

        Public Property WIPGLPostingDate As String
            Get
                Return Me._WIPGLPostingDate
            End Get
            Set
                Me._WIPGLPostingDate = value
            End Set
        End Property

        Public Property InvoiceCurrencyCode As String
            Get
                Return Me._InvoiceCurrencyCode
            End Get
            Set
                Me._InvoiceCurrencyCode = value
            End Set
        End Property

        Public Property ExchCalculationCost As String
            Get
                Return Me._ExchCalculationCost
            End Get
            Set
                Me._ExchCalculationCost = value
            End Set
        End Property

        Public Property ExchCalculationPrice As String
            Get
                Return Me._ExchCalculationPrice
            End Get
            Set
                Me._ExchCalculationPrice = value
            End Set
        End Property

        Public Property AllowScheduleContractLines As String
            Get
                Return Me._AllowScheduleContractLines
            End Get
            Set
                Me._AllowScheduleContractLines = value
            End Set
        End Property

        ''' <summary>
        ''' Complete is a flag held as text. Nothing stops amounts or dates from being changed on an
        ''' instance whose flag marks it complete.
        ''' </summary>
        Public Property Complete As String
            Get
                Return Me._Complete
            End Get
            Set
                Me._Complete = value
            End Set
        End Property

        Public Property RecogSalesAmount As String
            Get
                Return Me._RecogSalesAmount
            End Get
            Set
                Me._RecogSalesAmount = value
            End Set
        End Property

        Public Property RecogSalesGLAmount As String
            Get
                Return Me._RecogSalesGLAmount
            End Get
            Set
                Me._RecogSalesGLAmount = value
            End Set
        End Property

        Public Property RecogCostsAmount As String
            Get
                Return Me._RecogCostsAmount
            End Get
            Set
                Me._RecogCostsAmount = value
            End Set
        End Property

        Public Property RecogCostsGLAmount As String
            Get
                Return Me._RecogCostsGLAmount
            End Get
            Set
                Me._RecogCostsGLAmount = value
            End Set
        End Property

        Public Property TotalWIPSalesAmount As String
            Get
                Return Me._TotalWIPSalesAmount
            End Get
            Set
                Me._TotalWIPSalesAmount = value
            End Set
        End Property

        Public Property TotalWIPSalesGLAmount As String
            Get
                Return Me._TotalWIPSalesGLAmount
            End Get
            Set
                Me._TotalWIPSalesGLAmount = value
            End Set
        End Property

        Public Property WIPCompletionCalculated As String
            Get
                Return Me._WIPCompletionCalculated
            End Get
            Set
                Me._WIPCompletionCalculated = value
            End Set
        End Property

        ''' <summary>
        ''' NextInvoiceDate is not compared with FinalInvoiceDate or any other date. All of them
        ''' pass through independently.
        ''' </summary>
        Public Property NextInvoiceDate As String
            Get
                Return Me._NextInvoiceDate
            End Get
            Set
                Me._NextInvoiceDate = value
            End Set
        End Property

        Public Property ApplyUsageLink As String
            Get
                Return Me._ApplyUsageLink
            End Get
            Set
                Me._ApplyUsageLink = value
            End Set
        End Property

        Public Property WIPWarnings As String
            Get
                Return Me._WIPWarnings
            End Get
            Set
                Me._WIPWarnings = value
            End Set
        End Property

        Public Property WIPPostingMethod As String
            Get
                Return Me._WIPPostingMethod
            End Get
            Set
                Me._WIPPostingMethod = value
            End Set
        End Property

        Public Property AppliedCostsGLAmount As String
            Get
                Return Me._AppliedCostsGLAmount
            End Get
            Set
                Me._AppliedCostsGLAmount = value
            End Set
        End Property

        Public Property AppliedSalesGLAmount As String
            Get
                Return Me._AppliedSalesGLAmount
            End Get
            Set
                Me._AppliedSalesGLAmount = value
            End Set
        End Property

        ''' <summary>
        ''' A property added or removed in this list changes the set of elements bound on read and
        ''' written on output. Removing one silently drops that element from incoming data, because
        ''' unknown elements are skipped without an error.
        ''' </summary>
        Public Property TakstmannNr As String
            Get
                Return Me._TakstmannNr
            End Get
            Set
                Me._TakstmannNr = value
            End Set
        End Property

        Public Property Takstmann As String
            Get
                Return Me._Takstmann
            End Get
            Set
                Me._Takstmann = value
            End Set
        End Property

        Public Property CalcRecogSalesAmount As String
            Get
                Return Me._CalcRecogSalesAmount
            End Get
            Set
                Me._CalcRecogSalesAmount = value
            End Set
        End Property

        Public Property CalcRecogCostsAmount As String
            Get
                Return Me._CalcRecogCostsAmount
            End Get
            Set
                Me._CalcRecogCostsAmount = value
            End Set
        End Property

        Public Property CalcRecogSalesGLAmount As String
            Get
                Return Me._CalcRecogSalesGLAmount
            End Get
            Set
                Me._CalcRecogSalesGLAmount = value
            End Set
        End Property

        Public Property CalcRecogCostsGLAmount As String
            Get
                Return Me._CalcRecogCostsGLAmount
            End Get
            Set
                Me._CalcRecogCostsGLAmount = value
            End Set
        End Property

        Public Property WIPCompletionPosted As String
            Get
                Return Me._WIPCompletionPosted
            End Get
            Set
                Me._WIPCompletionPosted = value
            End Set
        End Property

        Public Property Organization As String
            Get
                Return Me._Organization
            End Get
            Set
                Me._Organization = value
            End Set
        End Property

        Public Property IncidentManager As String
            Get
                Return Me._IncidentManager
            End Get
            Set
                Me._IncidentManager = value
            End Set
        End Property

        Public Property InsuranceType As String
            Get
                Return Me._InsuranceType
            End Get
            Set
                Me._InsuranceType = value
            End Set
        End Property

        Public Property JobType As String
            Get
                Return Me._JobType
            End Get
            Set
                Me._JobType = value
            End Set
        End Property

        Public Property FixedTurnover As String
            Get
                Return Me._FixedTurnover
            End Get
            Set
                Me._FixedTurnover = value
            End Set
        End Property

        Public Property ExpectedTurnover As String
            Get
                Return Me._ExpectedTurnover
            End Get
            Set
                Me._ExpectedTurnover = value
            End Set
        End Property

        ''' <summary>
        ''' Skadelidt is the first field of its contact block. Setting it does not clear or fill any
        ''' of the related fields below.
        ''' </summary>
        Public Property Skadelidt As String
            Get
                Return Me._Skadelidt
            End Get
            Set
                Me._Skadelidt = value
            End Set
        End Property

        Public Property SkadelidtMobil As String
            Get
                Return Me._SkadelidtMobil
            End Get
            Set
                Me._SkadelidtMobil = value
            End Set
        End Property

        Public Property SkadelidtAddress1 As String
            Get
                Return Me._SkadelidtAddress1
            End Get
            Set
                Me._SkadelidtAddress1 = value
            End Set
        End Property

        Public Property SkadelidtAddress2 As String
            Get
                Return Me._SkadelidtAddress2
            End Get
            Set
                Me._SkadelidtAddress2 = value
            End Set
        End Property

        Public Property SkadelidtPostCode As String
            Get
                Return Me._SkadelidtPostCode
            End Get
            Set
                Me._SkadelidtPostCode = value
            End Set
        End Property

        Public Property SkadelidtPostSted As String
            Get
                Return Me._SkadelidtPostSted
            End Get
            Set
                Me._SkadelidtPostSted = value
            End Set
        End Property

        Public Property HMWorkAddress As String
            Get
                Return Me._HMWorkAddress
            End Get
            Set
                Me._HMWorkAddress = value
            End Set
        End Property

        Public Property HMWorkAddress2 As String
            Get
                Return Me._HMWorkAddress2
            End Get
            Set
                Me._HMWorkAddress2 = value
            End Set
        End Property

        Public Property HMWorkPostCode As String
            Get
                Return Me._HMWorkPostCode
            End Get
            Set
                Me._HMWorkPostCode = value
            End Set
        End Property

        Public Property HMWorkCity As String
            Get
                Return Me._HMWorkCity
            End Get
            Set
                Me._HMWorkCity = value
            End Set
        End Property

        Public Property SkadelidtContactPerson As String
            Get
                Return Me._SkadelidtContactPerson
            End Get
            Set
                Me._SkadelidtContactPerson = value
            End Set
        End Property

        Public Property SkadelidtEMail As String
            Get
                Return Me._SkadelidtEMail
            End Get
            Set
                Me._SkadelidtEMail = value
            End Set
        End Property

        ''' <summary>
        ''' The phone number text is kept exactly as sent, with any spaces, plus sign or leading
        ''' zeros. It is not normalised, so two spellings of one number compare as different
        ''' strings.
        ''' </summary>
        Public Property SkadelidtTelefonnummer As String
            Get
                Return Me._SkadelidtTelefonnummer
            End Get
            Set
                Me._SkadelidtTelefonnummer = value
            End Set
        End Property

        Public Property Skadenummer As String
            Get
                Return Me._Skadenummer
            End Get
            Set
                Me._Skadenummer = value
            End Set
        End Property

        Public Property Skadebehandler As String
            Get
                Return Me._Skadebehandler
            End Get
            Set
                Me._Skadebehandler = value
            End Set
        End Property

        Public Property Rekvirent As String
            Get
                Return Me._Rekvirent
            End Get
            Set
                Me._Rekvirent = value
            End Set
        End Property

        ''' <summary>
        ''' Egenandel is held as text like every other value. No sign or range rule applies, so a
        ''' negative or zero value reaches callers unchanged.
        ''' </summary>
        Public Property Egenandel As String
            Get
                Return Me._Egenandel
            End Get
            Set
                Me._Egenandel = value
            End Set
        End Property

        Public Property SkadelidtCountryRegionCode As String
            Get
                Return Me._SkadelidtCountryRegionCode
            End Get
            Set
                Me._SkadelidtCountryRegionCode = value
            End Set
        End Property

        Public Property SkadelidtCounty As String
            Get
                Return Me._SkadelidtCounty
            End Get
            Set
                Me._SkadelidtCounty = value
            End Set
        End Property

        Public Property HMWorkCountryRegionCode As String
            Get
                Return Me._HMWorkCountryRegionCode
            End Get
            Set
                Me._HMWorkCountryRegionCode = value
            End Set
        End Property

        Public Property HMWorkCounty As String
            Get
                Return Me._HMWorkCounty
            End Get
            Set
                Me._HMWorkCounty = value
            End Set
        End Property

        Public Property ExpectedTurnoverRemains As String
            Get
                Return Me._ExpectedTurnoverRemains
            End Get
            Set
                Me._ExpectedTurnoverRemains = value
            End Set
        End Property

        ''' <summary>
        ''' Percentages are stored as text like the amounts. No range is enforced, so values below
        ''' zero or above one hundred reach callers exactly as sent.
        ''' </summary>
        Public Property ExpectedTurnoverPercent As String
            Get
                Return Me._ExpectedTurnoverPercent
            End Get
            Set
                Me._ExpectedTurnoverPercent = value
            End Set
        End Property

        Public Property PrescriberAddress As String
            Get
                Return Me._PrescriberAddress
            End Get
            Set
                Me._PrescriberAddress = value
            End Set
        End Property

        Public Property PrescriberAddress2 As String
            Get
                Return Me._PrescriberAddress2
            End Get
            Set
                Me._PrescriberAddress2 = value
            End Set
        End Property

        Public Property PrescriberCountryRegionCode As String
            Get
                Return Me._PrescriberCountryRegionCode
            End Get
            Set
                Me._PrescriberCountryRegionCode = value
            End Set
        End Property

        Public Property PrescriberPostCode As String
            Get
                Return Me._PrescriberPostCode
            End Get
            Set
                Me._PrescriberPostCode = value
            End Set
        End Property

        Public Property PrescriberCity As String
            Get
                Return Me._PrescriberCity
            End Get
            Set
                Me._PrescriberCity = value
            End Set
        End Property

        Public Property PrescriberCounty As String
            Get
                Return Me._PrescriberCounty
            End Get
            Set
                Me._PrescriberCounty = value
            End Set
        End Property

        Public Property PrescriberPhoneNo As String
            Get
                Return Me._PrescriberPhoneNo
            End Get
            Set
                Me._PrescriberPhoneNo = value
            End Set
        End Property

        ''' <summary>
        ''' The e-mail text is stored without any format check. An empty element gives an empty
        ''' string here, not Nothing.
        ''' </summary>
        Public Property PrescriberEMail As String
            Get
                Return Me._PrescriberEMail
            End Get
            Set
                Me._PrescriberEMail = value
            End Set
        End Property

        Public Property CalculatedWIP As String
            Get
                Return Me._CalculatedWIP
            End Get
            Set
                Me._CalculatedWIP = value
            End Set
        End Property

        Public Property HMOnHoldProject As String
            Get
                Return Me._HMOnHoldProject
            End Get
            Set
                Me._HMOnHoldProject = value
            End Set
        End Property

        Public Property FixedInvoiceAmountLCY As String
            Get
                Return Me._FixedInvoiceAmountLCY
            End Get
            Set
                Me._FixedInvoiceAmountLCY = value
            End Set
        End Property

        Public Property SkadelidtNr As String
            Get
                Return Me._SkadelidtNr
            End Get
            Set
                Me._SkadelidtNr = value
            End Set
        End Property

        ''' <summary>
        ''' FinalInvoice and FinalInvoiceDate are separate values. A final invoice flag can arrive
        ''' without a date, and TerminatedWithoutFinalInvoice further down is not checked against
        ''' either.
        ''' </summary>
        Public Property FinalInvoice As String
            Get
                Return Me._FinalInvoice
            End Get
            Set
                Me._FinalInvoice = value
            End Set
        End Property

        Public Property InvoiceReceiver As String
            Get
                Return Me._InvoiceReceiver
            End Get
            Set
                Me._InvoiceReceiver = value
            End Set
        End Property

        ''' <summary>
        ''' InvoiceCopy is a flag and InvoiceCopyReceiver is text. The receiver is kept even when
        ''' the flag says no copy is wanted.
        ''' </summary>
        Public Property InvoiceCopy As String
            Get
                Return Me._InvoiceCopy
            End Get
            Set
                Me._InvoiceCopy = value
            End Set
        End Property

        Public Property InvoiceCopyReceiver As String
            Get
                Return Me._InvoiceCopyReceiver
            End Get
            Set
                Me._InvoiceCopyReceiver = value
            End Set
        End Property

        Public Property PaymentTermsCode As String
            Get
                Return Me._PaymentTermsCode
            End Get
            Set
                Me._PaymentTermsCode = value
            End Set
        End Property

        Public Property InvoiceType As String
            Get
                Return Me._InvoiceType
            End Get
            Set
                Me._InvoiceType = value
            End Set
        End Property

        ''' <summary>
        ''' Counts are text as well. A missing or empty element leaves Nothing or an empty string
        ''' here rather than "0", so a caller that needs a number must decide how to treat those
        ''' cases before parsing.
        ''' </summary>
        Public Property NoOfInvoices As String
            Get
                Return Me._NoOfInvoices
            End Get
            Set
                Me._NoOfInvoices = value
            End Set
        End Property

        Public Property NoOfCreditMemos As String
            Get
                Return Me._NoOfCreditMemos
            End Get
            Set
                Me._NoOfCreditMemos = value
            End Set
        End Property

        Public Property NoOfPstdInvoices As String
            Get
                Return Me._NoOfPstdInvoices
            End Get
            Set
                Me._NoOfPstdInvoices = value
            End Set
        End Property

        Public Property NoOfPstdCreditMemos As String
            Get
                Return Me._NoOfPstdCreditMemos
            End Get
            Set
                Me._NoOfPstdCreditMemos = value
            End Set
        End Property

        Public Property PaymentTypeFilter2 As String
            Get
                Return Me._PaymentTypeFilter2
            End Get
            Set
                Me._PaymentTypeFilter2 = value
            End Set
        End Property

        Public Property ProjectInvPriceInkBlokk As String
            Get
                Return Me._ProjectInvPriceInkBlokk
            End Get
            Set
                Me._ProjectInvPriceInkBlokk = value
            End Set
        End Property

        ''' <summary>
        ''' IncomeAdjustment, IncomeAdjustmentDate and IncomeAdjustmentComment bind to three
        ''' elements. Any one can be present without the others.
        ''' </summary>
        Public Property IncomeAdjustment As String
            Get
                Return Me._IncomeAdjustment
            End Get
            Set
                Me._IncomeAdjustment = value
            End Set
        End Property

        Public Property IncomeAdjustmentDate As String
            Get
                Return Me._IncomeAdjustmentDate
            End Get
            Set
                Me._IncomeAdjustmentDate = value
            End Set
        End Property

        Public Property IncomeAdjustmentComment As String
            Get
                Return Me._IncomeAdjustmentComment
            End Get
            Set
                Me._IncomeAdjustmentComment = value
            End Set
        End Property

        Public Property ProjectProFormaInvPrice As String
            Get
                Return Me._ProjectProFormaInvPrice
            End Get
            Set
                Me._ProjectProFormaInvPrice = value
            End Set
        End Property

        ''' <summary>
        ''' OldProjectNo is plain text. Nothing resolves it to another instance or checks that it
        ''' differs from No.
        ''' </summary>
        Public Property OldProjectNo As String
            Get
                Return Me._OldProjectNo
            End Get
            Set
                Me._OldProjectNo = value
            End Set
        End Property

        Public Property AktivitetNr As String
            Get
                Return Me._AktivitetNr
            End Get
            Set
                Me._AktivitetNr = value
            End Set
        End Property

        Public Property TaskID As String
            Get
                Return Me._TaskID
            End Get
            Set
                Me._TaskID = value
            End Set
        End Property

        Public Property LastInvoiceReceiver As String
            Get
                Return Me._LastInvoiceReceiver
            End Get
            Set
                Me._LastInvoiceReceiver = value
            End Set
        End Property

        ''' <summary>
        ''' BlockUpdateFromHM is a flag held as text. Nothing in this class reads it, so it blocks
        ''' no property setter here.
        ''' </summary>
        Public Property BlockUpdateFromHM As String
            Get
                Return Me._BlockUpdateFromHM
            End Get
            Set
                Me._BlockUpdateFromHM = value
            End Set
        End Property

        Public Property FinalInvoiceDate As String
            Get
                Return Me._FinalInvoiceDate
            End Get
            Set
                Me._FinalInvoiceDate = value
            End Set
        End Property

        Public Property BudgetAmount As String
            Get
                Return Me._BudgetAmount
            End Get
            Set
                Me._BudgetAmount = value
            End Set
        End Property

        Public Property NotApprovedCostAmount As String
            Get
                Return Me._NotApprovedCostAmount
            End Get
            Set
                Me._NotApprovedCostAmount = value
            End Set
        End Property

        Public Property BusinessArea As String
            Get
                Return Me._BusinessArea
            End Get
            Set
                Me._BusinessArea = value
            End Set
        End Property

        Public Property BusinessAreaDimension As String
            Get
                Return Me._BusinessAreaDimension
            End Get
            Set
                Me._BusinessAreaDimension = value
            End Set
        End Property

        Public Property VehicleDimension As String
            Get
                Return Me._VehicleDimension
            End Get
            Set
                Me._VehicleDimension = value
            End Set
        End Property

        Public Property ProjectUsageCostRN As String
            Get
                Return Me._ProjectUsageCostRN
            End Get
            Set
                Me._ProjectUsageCostRN = value
            End Set
        End Property

        Public Property AltVATRegistrationNo As String
            Get
                Return Me._AltVATRegistrationNo
            End Get
            Set
                Me._AltVATRegistrationNo = value
            End Set
        End Property

        ''' <summary>
        ''' The survey flag and the survey ID are independent elements. An ID can be present while
        ''' the flag is off, and the reverse.
        ''' </summary>
        Public Property CustomerSurveyNetigate As String
            Get
                Return Me._CustomerSurveyNetigate
            End Get
            Set
                Me._CustomerSurveyNetigate = value
            End Set
        End Property

        Public Property NetigateSurveyID As String
            Get
                Return Me._NetigateSurveyID
            End Get
            Set
                Me._NetigateSurveyID = value
            End Set
        End Property

        Public Property ExpectedProfitPct As String
            Get
                Return Me._ExpectedProfitPct
            End Get
            Set
                Me._ExpectedProfitPct = value
            End Set
        End Property

        Public Property ExtraWIPAmount As String
            Get
                Return Me._ExtraWIPAmount
            End Get
            Set
                Me._ExtraWIPAmount = value
            End Set
        End Property

        ''' <summary>
        ''' The In4mo values are ordinary text properties. A missing element leaves Nothing, exactly
        ''' as for any other property.
        ''' </summary>
        Public Property In4moCaseID As String
            Get
                Return Me._In4moCaseID
            End Get
            Set
                Me._In4moCaseID = value
            End Set
        End Property

        Public Property In4moCreated As String
            Get
                Return Me._In4moCreated
            End Get
            Set
                Me._In4moCreated = value
            End Set
        End Property

        Public Property In4moUpdated As String
            Get
                Return Me._In4moUpdated
            End Get
            Set
                Me._In4moUpdated = value
            End Set
        End Property

        Public Property In4moStatus As String
            Get
                Return Me._In4moStatus
            End Get
            Set
                Me._In4moStatus = value
            End Set
        End Property

        Public Property In4moTaskID As String
            Get
                Return Me._In4moTaskID
            End Get
            Set
                Me._In4moTaskID = value
            End Set
        End Property

        Public Property SkadebehandlerNr As String
            Get
                Return Me._SkadebehandlerNr
            End Get
            Set
                Me._SkadebehandlerNr = value
            End Set
        End Property

        Public Property ResourceTaskPosting As String
            Get
                Return Me._ResourceTaskPosting
            End Get
            Set
                Me._ResourceTaskPosting = value
            End Set
        End Property

        Public Property ResourceInvoiceType As String
            Get
                Return Me._ResourceInvoiceType
            End Get
            Set
                Me._ResourceInvoiceType = value
            End Set
        End Property

        Public Property TotalPaymentValue As String
            Get
                Return Me._TotalPaymentValue
            End Get
            Set
                Me._TotalPaymentValue = value
            End Set
        End Property

        Public Property EstimatedDeliveryDate As String
            Get
                Return Me._EstimatedDeliveryDate
            End Get
            Set
                Me._EstimatedDeliveryDate = value
            End Set
        End Property

        Public Property ItemInvoiceType As String
            Get
                Return Me._ItemInvoiceType
            End Get
            Set
                Me._ItemInvoiceType = value
            End Set
        End Property

        Public Property ExpenseInvoiceType As String
            Get
                Return Me._ExpenseInvoiceType
            End Get
            Set
                Me._ExpenseInvoiceType = value
            End Set
        End Property

        ''' <summary>
        ''' The mileage value is a text like the amounts. No unit is stored with it, so the unit
        ''' must be known from outside this class.
        ''' </summary>
        Public Property StdMillageToCustomer As String
            Get
                Return Me._StdMillageToCustomer
            End Get
            Set
                Me._StdMillageToCustomer = value
            End Set
        End Property

        Public Property Pipeline As String
            Get
                Return Me._Pipeline
            End Get
            Set
                Me._Pipeline = value
            End Set
        End Property

        Public Property PipelineDescription As String
            Get
                Return Me._PipelineDescription
            End Get
            Set
                Me._PipelineDescription = value
            End Set
        End Property

        Public Property ProjectBudgetedCost As String
            Get
                Return Me._ProjectBudgetedCost
            End Get
            Set
                Me._ProjectBudgetedCost = value
            End Set
        End Property

        Public Property ProjectBudgetedPrice As String
            Get
                Return Me._ProjectBudgetedPrice
            End Get
            Set
                Me._ProjectBudgetedPrice = value
            End Set
        End Property

        Public Property ProjectUsageCost As String
            Get
                Return Me._ProjectUsageCost
            End Get
            Set
                Me._ProjectUsageCost = value
            End Set
        End Property

        Public Property ProjectUsagePrice As String
            Get
                Return Me._ProjectUsagePrice
            End Get
            Set
                Me._ProjectUsagePrice = value
            End Set
        End Property

        Public Property ProjectInvoicedPrice As String
            Get
                Return Me._ProjectInvoicedPrice
            End Get
            Set
                Me._ProjectInvoicedPrice = value
            End Set
        End Property

        Public Property RessGrpBudgetQuantity As String
            Get
                Return Me._RessGrpBudgetQuantity
            End Get
            Set
                Me._RessGrpBudgetQuantity = value
            End Set
        End Property

        Public Property RessBudgetQuantity As String
            Get
                Return Me._RessBudgetQuantity
            End Get
            Set
                Me._RessBudgetQuantity = value
            End Set
        End Property

        Public Property OverallCompletionPct As String
            Get
                Return Me._OverallCompletionPct
            End Get
            Set
                Me._OverallCompletionPct = value
            End Set
        End Property

        Public Property SalespersonCode As String
            Get
                Return Me._SalespersonCode
            End Get
            Set
                Me._SalespersonCode = value
            End Set
        End Property

        Public Property ProjectManager As String
            Get
                Return Me._ProjectManager
            End Get
            Set
                Me._ProjectManager = value
            End Set
        End Property

        Public Property WIPAmount As String
            Get
                Return Me._WIPAmount
            End Get
            Set
                Me._WIPAmount = value
            End Set
        End Property

        Public Property RecognitionAmount As String
            Get
                Return Me._RecognitionAmount
            End Get
            Set
                Me._RecognitionAmount = value
            End Set
        End Property

        Public Property CustomerProject As String
            Get
                Return Me._CustomerProject
            End Get
            Set
                Me._CustomerProject = value
            End Set
        End Property

        ''' <summary>
        ''' CustomerSplitPercent is not tied to UseCustomerSplit. A percentage is kept even when the
        ''' flag is off, and nothing checks that splits across projects add up.
        ''' </summary>
        Public Property CustomerSplitPercent As String
            Get
                Return Me._CustomerSplitPercent
            End Get
            Set
                Me._CustomerSplitPercent = value
            End Set
        End Property

        Public Property UseCustomerSplit As String
            Get
                Return Me._UseCustomerSplit
            End Get
            Set
                Me._UseCustomerSplit = value
            End Set
        End Property

        ''' <summary>
        ''' MainProjectNo can equal this instance's own No. Nothing here prevents a project from
        ''' naming itself as its main project.
        ''' </summary>
        Public Property MainProjectNo As String
            Get
                Return Me._MainProjectNo
            End Get
            Set
                Me._MainProjectNo = value
            End Set
        End Property

        Public Property MainProjectTaskCode As String
            Get
                Return Me._MainProjectTaskCode
            End Get
            Set
                Me._MainProjectTaskCode = value
            End Set
        End Property

        Public Property ProjectBudgetedQty As String
            Get
                Return Me._ProjectBudgetedQty
            End Get
            Set
                Me._ProjectBudgetedQty = value
            End Set
        End Property

        Public Property ProjectUsageQty As String
            Get
                Return Me._ProjectUsageQty
            End Get
            Set
                Me._ProjectUsageQty = value
            End Set
        End Property

        Public Property ActiveBudgetVersionCreated As String
            Get
                Return Me._ActiveBudgetVersionCreated
            End Get
            Set
                Me._ActiveBudgetVersionCreated = value
            End Set
        End Property

        Public Property ExternalProjectNo As String
            Get
                Return Me._ExternalProjectNo
            End Get
            Set
                Me._ExternalProjectNo = value
            End Set
        End Property

        Public Property EstimatedCompletionPct As String
            Get
                Return Me._EstimatedCompletionPct
            End Get
            Set
                Me._EstimatedCompletionPct = value
            End Set
        End Property

        Public Property CalcCapitalization As String
            Get
                Return Me._CalcCapitalization
            End Get
            Set
                Me._CalcCapitalization = value
            End Set
        End Property

        Public Property CalcRecognition As String
            Get
                Return Me._CalcRecognition
            End Get
            Set
                Me._CalcRecognition = value
            End Set
        End Property

        Public Property EstWIPAmt As String
            Get
                Return Me._EstWIPAmt
            End Get
            Set
                Me._EstWIPAmt = value
            End Set
        End Property

        Public Property EstProjectUsagePosting As String
            Get
                Return Me._EstProjectUsagePosting
            End Get
            Set
                Me._EstProjectUsagePosting = value
            End Set
        End Property

        Public Property ActiveBudgetVersion As String
            Get
                Return Me._ActiveBudgetVersion
            End Get
            Set
                Me._ActiveBudgetVersion = value
            End Set
        End Property

        ''' <summary>
        ''' PrivateProject is a flag held as text. No property hides or masks other values because
        ''' of it.
        ''' </summary>
        Public Property PrivateProject As String
            Get
                Return Me._PrivateProject
            End Get
            Set
                Me._PrivateProject = value
            End Set
        End Property

        Public Property ConnectedToProject As String
            Get
                Return Me._ConnectedToProject
            End Get
            Set
                Me._ConnectedToProject = value
            End Set
        End Property

        Public Property ConnectToProjectBudgExp As String
            Get
                Return Me._ConnectToProjectBudgExp
            End Get
            Set
                Me._ConnectToProjectBudgExp = value
            End Set
        End Property

        Public Property ConnectToProjBudgPrice As String
            Get
                Return Me._ConnectToProjBudgPrice
            End Get
            Set
                Me._ConnectToProjBudgPrice = value
            End Set
        End Property

        Public Property ConnectToProjUsageExp As String
            Get
                Return Me._ConnectToProjUsageExp
            End Get
            Set
                Me._ConnectToProjUsageExp = value
            End Set
        End Property

        Public Property ConToProjUsagePrice As String
            Get
                Return Me._ConToProjUsagePrice
            End Get
            Set
                Me._ConToProjUsagePrice = value
            End Set
        End Property

        Public Property ConToProjInvoicedPrice As String
            Get
                Return Me._ConToProjInvoicedPrice
            End Get
            Set
                Me._ConToProjInvoicedPrice = value
            End Set
        End Property

        Public Property BudgetVerWIP As String
            Get
                Return Me._BudgetVerWIP
            End Get
            Set
                Me._BudgetVerWIP = value
            End Set
        End Property

        Public Property UseContractAmount As String
            Get
                Return Me._UseContractAmount
            End Get
            Set
                Me._UseContractAmount = value
            End Set
        End Property

        ''' <summary>
        ''' WIPChecked, WIPCheckedBy and WIPCheckedDate are set independently. Changing the flag
        ''' does not clear the user or the date.
        ''' </summary>
        Public Property WIPChecked As String
            Get
                Return Me._WIPChecked
            End Get
            Set
                Me._WIPChecked = value
            End Set
        End Property

        Public Property WIPCheckedBy As String
            Get
                Return Me._WIPCheckedBy
            End Get
            Set
                Me._WIPCheckedBy = value
            End Set
        End Property

        Public Property WIPCheckedDate As String
            Get
                Return Me._WIPCheckedDate
            End Get
            Set
                Me._WIPCheckedDate = value
            End Set
        End Property

        Public Property SoldHours As String
            Get
                Return Me._SoldHours
            End Get
            Set
                Me._SoldHours = value
            End Set
        End Property

        Public Property SoldUnitPriceLCY As String
            Get
                Return Me._SoldUnitPriceLCY
            End Get
            Set
                Me._SoldUnitPriceLCY = value
            End Set
        End Property

        Public Property RemainingQty As String
            Get
                Return Me._RemainingQty
            End Get
            Set
                Me._RemainingQty = value
            End Set
        End Property

        Public Property ProjectType As String
            Get
                Return Me._ProjectType
            End Get
            Set
                Me._ProjectType = value
            End Set
        End Property

        Public Property NewUnitPriceLCY As String
            Get
                Return Me._NewUnitPriceLCY
            End Get
            Set
                Me._NewUnitPriceLCY = value
            End Set
        End Property

        ''' <summary>
        ''' HoursUpdated and HoursUpdatedBy are not linked. Setting one leaves the other as it was.
        ''' </summary>
        Public Property HoursUpdated As String
            Get
                Return Me._HoursUpdated
            End Get
            Set
                Me._HoursUpdated = value
            End Set
        End Property

        Public Property HoursUpdatedBy As String
            Get
                Return Me._HoursUpdatedBy
            End Get
            Set
                Me._HoursUpdatedBy = value
            End Set
        End Property

        ''' <summary>
        ''' The discount percentages for resources, items, expenses and resource groups are
        ''' independent. Discounts are never applied to any amount here.
        ''' </summary>
        Public Property ResourceDiscountPct As String
            Get
                Return Me._ResourceDiscountPct
            End Get
            Set
                Me._ResourceDiscountPct = value
            End Set
        End Property

        Public Property ItemDiscountPct As String
            Get
                Return Me._ItemDiscountPct
            End Get
            Set
                Me._ItemDiscountPct = value
            End Set
        End Property

        Public Property ExpenseDiscountPct As String
            Get
                Return Me._ExpenseDiscountPct
            End Get
            Set
                Me._ExpenseDiscountPct = value
            End Set
        End Property

        Public Property HourBudget As String
            Get
                Return Me._HourBudget
            End Get
            Set
                Me._HourBudget = value
            End Set
        End Property

        Public Property ApplicationMethod As String
            Get
                Return Me._ApplicationMethod
            End Get
            Set
                Me._ApplicationMethod = value
            End Set
        End Property

        Public Property CompletionDate As String
            Get
                Return Me._CompletionDate
            End Get
            Set
                Me._CompletionDate = value
            End Set
        End Property

        Public Property ProjectUsagePosting As String
            Get
                Return Me._ProjectUsagePosting
            End Get
            Set
                Me._ProjectUsagePosting = value
            End Set
        End Property

        Public Property AdjustedPayInv As String
            Get
                Return Me._AdjustedPayInv
            End Get
            Set
                Me._AdjustedPayInv = value
            End Set
        End Property

        Public Property ResourceGroupDiscountPct As String
            Get
                Return Me._ResourceGroupDiscountPct
            End Get
            Set
                Me._ResourceGroupDiscountPct = value
            End Set
        End Property

        Public Property QuoteBudgetVersion As String
            Get
                Return Me._QuoteBudgetVersion
            End Get
            Set
                Me._QuoteBudgetVersion = value
            End Set
        End Property

        Public Property BudgetVersionToBreakdown As String
            Get
                Return Me._BudgetVersionToBreakdown
            End Get
            Set
                Me._BudgetVersionToBreakdown = value
            End Set
        End Property

        Public Property AnchorBudgetVersion As String
            Get
                Return Me._AnchorBudgetVersion
            End Get
            Set
                Me._AnchorBudgetVersion = value
            End Set
        End Property

        Public Property ResourceUsePostedCurrency As String
            Get
                Return Me._ResourceUsePostedCurrency
            End Get
            Set
                Me._ResourceUsePostedCurrency = value
            End Set
        End Property

        Public Property ExpenseUsePostedCurrency As String
            Get
                Return Me._ExpenseUsePostedCurrency
            End Get
            Set
                Me._ExpenseUsePostedCurrency = value
            End Set
        End Property

        Public Property ItemUsePostedCurrency As String
            Get
                Return Me._ItemUsePostedCurrency
            End Get
            Set
                Me._ItemUsePostedCurrency = value
            End Set
        End Property

        ''' <summary>
        ''' UseAdvanceWIP is held as text. It does not change how any of the WIP properties below
        ''' store or return their values.
        ''' </summary>
        Public Property UseAdvanceWIP As String
            Get
                Return Me._UseAdvanceWIP
            End Get
            Set
                Me._UseAdvanceWIP = value
            End Set
        End Property

        Public Property WIPCostSalePriceItem As String
            Get
                Return Me._WIPCostSalePriceItem
            End Get
            Set
                Me._WIPCostSalePriceItem = value
            End Set
        End Property

        Public Property WIPUsageBudgetItem As String
            Get
                Return Me._WIPUsageBudgetItem
            End Get
            Set
                Me._WIPUsageBudgetItem = value
            End Set
        End Property

        Public Property WIPCostSalePriceRes As String
            Get
                Return Me._WIPCostSalePriceRes
            End Get
            Set
                Me._WIPCostSalePriceRes = value
            End Set
        End Property

        Public Property WIPUsageBudgetRes As String
            Get
                Return Me._WIPUsageBudgetRes
            End Get
            Set
                Me._WIPUsageBudgetRes = value
            End Set
        End Property

        Public Property WIPCostSalePriceExp As String
            Get
                Return Me._WIPCostSalePriceExp
            End Get
            Set
                Me._WIPCostSalePriceExp = value
            End Set
        End Property

        Public Property WIPUsageBudgetExp As String
            Get
                Return Me._WIPUsageBudgetExp
            End Get
            Set
                Me._WIPUsageBudgetExp = value
            End Set
        End Property

        Public Property ItemEstimatedCompletionPct As String
            Get
                Return Me._ItemEstimatedCompletionPct
            End Get
            Set
                Me._ItemEstimatedCompletionPct = value
            End Set
        End Property

        Public Property ResEstimatedCompletionPct As String
            Get
                Return Me._ResEstimatedCompletionPct
            End Get
            Set
                Me._ResEstimatedCompletionPct = value
            End Set
        End Property

        Public Property ExpEstimatedCompletion As String
            Get
                Return Me._ExpEstimatedCompletion
            End Get
            Set
                Me._ExpEstimatedCompletion = value
            End Set
        End Property

        ''' <summary>
        ''' FilterEntryType is stored as text. No filtering of any kind takes place in this class.
        ''' </summary>
        Public Property FilterEntryType As String
            Get
                Return Me._FilterEntryType
            End Get
            Set
                Me._FilterEntryType = value
            End Set
        End Property

        Public Property ExcludeResWIP As String
            Get
                Return Me._ExcludeResWIP
            End Get
            Set
                Me._ExcludeResWIP = value
            End Set
        End Property

        Public Property ExcludeItemWIP As String
            Get
                Return Me._ExcludeItemWIP
            End Get
            Set
                Me._ExcludeItemWIP = value
            End Set
        End Property

        Public Property ExcludeExpWIP As String
            Get
                Return Me._ExcludeExpWIP
            End Get
            Set
                Me._ExcludeExpWIP = value
            End Set
        End Property

        Public Property WIPAmountBudget As String
            Get
                Return Me._WIPAmountBudget
            End Get
            Set
                Me._WIPAmountBudget = value
            End Set
        End Property

        Public Property RecognitionAmountBudget As String
            Get
                Return Me._RecognitionAmountBudget
            End Get
            Set
                Me._RecognitionAmountBudget = value
            End Set
        End Property

        ''' <summary>
        ''' The posted capitalization and recognition values sit beside the calculated ones but are
        ''' not compared with them, so a difference between calculated and posted amounts is kept as
        ''' sent.
        ''' </summary>
        Public Property PostedCapitalization As String
            Get
                Return Me._PostedCapitalization
            End Get
            Set
                Me._PostedCapitalization = value
            End Set
        End Property

        Public Property PostedRecognition As String
            Get
                Return Me._PostedRecognition
            End Get
            Set
                Me._PostedRecognition = value
            End Set
        End Property

        Public Property BudgetCostAmount As String
            Get
                Return Me._BudgetCostAmount
            End Get
            Set
                Me._BudgetCostAmount = value
            End Set
        End Property

        ''' <summary>
        ''' The to-invoice price and cost are separate texts. No margin or total is derived from
        ''' them here.
        ''' </summary>
        Public Property ToInvoicePriceLCY As String
            Get
                Return Me._ToInvoicePriceLCY
            End Get
            Set
                Me._ToInvoicePriceLCY = value
            End Set
        End Property

        Public Property ToInvoiceCostLCY As String
            Get
                Return Me._ToInvoiceCostLCY
            End Get
            Set
                Me._ToInvoiceCostLCY = value
            End Set
        End Property

        ''' <summary>
        ''' The Approved text is returned exactly as read. A caller that maps it to a boolean must
        ''' handle Nothing, an empty string and whatever spellings the export uses.
        ''' </summary>
        Public Property Approved As String
            Get
                Return Me._Approved
            End Get
            Set
                Me._Approved = value
            End Set
        End Property

        Public Property ApprovedBy As String
            Get
                Return Me._ApprovedBy
            End Get
            Set
                Me._ApprovedBy = value
            End Set
        End Property

        Public Property ApprovedDate As String
            Get
                Return Me._ApprovedDate
            End Get
            Set
                Me._ApprovedDate = value
            End Set
        End Property

        Public Property ApprovedAmount As String
            Get
                Return Me._ApprovedAmount
            End Get
            Set
                Me._ApprovedAmount = value
            End Set
        End Property

        Public Property NotApprovedAmount As String
            Get
                Return Me._NotApprovedAmount
            End Get
            Set
                Me._NotApprovedAmount = value
            End Set
        End Property

        ''' <summary>
        ''' HSOrderNumber is an identifier kept as text. It is not checked against any other number
        ''' on this instance.
        ''' </summary>
        Public Property HSOrderNumber As String
            Get
                Return Me._HSOrderNumber
            End Get
            Set
                Me._HSOrderNumber = value
            End Set
        End Property

        ''' <summary>
        ''' SentToHM and SentToHMUserID bind to separate elements. A user ID can be present while
        ''' the flag is empty.
        ''' </summary>
        Public Property SentToHM As String
            Get
                Return Me._SentToHM
            End Get
            Set
                Me._SentToHM = value
            End Set
        End Property

        Public Property SentToHMUserID As String
            Get
                Return Me._SentToHMUserID
            End Get
            Set
                Me._SentToHMUserID = value
            End Set
        End Property

        ''' <summary>
        ''' CreatedOnHandyman is a flag held as text, with no effect on any other property.
        ''' </summary>
        Public Property CreatedOnHandyman As String
            Get
                Return Me._CreatedOnHandyman
            End Get
            Set
                Me._CreatedOnHandyman = value
            End Set
        End Property

        ''' <summary>
        ''' This is the last property, so its element is written last on output. A property added
        ''' after it is written after it, and one added before it moves this element down by one
        ''' place.
        ''' </summary>
        Public Property TerminatedWithoutFinalInvoice As String
            Get
                Return Me._TerminatedWithoutFinalInvoice
            End Get
            Set
                ' Assigning Nothing here removes the element from the next output, while assigning
                ' an empty string writes an empty element. Readers of that output will see the
                ' same difference as described for the properties above.
                Me._TerminatedWithoutFinalInvoice = value
            End Set
        End Property
    End Class

End Namespace
