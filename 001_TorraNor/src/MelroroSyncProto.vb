' The Briljant resource types that MelroroBriljant.syncHandlerBriljant selects on; the values are
' MelroroCommon's externalSyncImportBriljant*/externalSyncExportBriljant constants.
Module MelroroSyncProto
    ''' <summary>
    ''' Because each member takes its value from the same constant the config rows use, a Select
    ''' Case on this enum matches the raw int_resourcetype integers.
    ''' </summary>
    Public Enum resourcetypes As Integer
        BriljantArticle = MelroroCommon.externalSyncImportBriljantArticle
        BriljantCustomer = MelroroCommon.externalSyncImportBriljantCustomer
        BriljantInvoice = MelroroCommon.externalSyncImportBriljantInvoice
        BriljantPrice = MelroroCommon.externalSyncImportBriljantPrice
        BriljantPricelist = MelroroCommon.externalSyncImportBriljantPricelist
        BriljantSupplierinvoice = MelroroCommon.externalSyncImportBriljantSupplierinvoice
        BriljantVoucher = MelroroCommon.externalSyncImportBriljantVoucher
        ''' <summary>
        ''' The only export type here; every other member is an import.
        ''' </summary>
        BriljantExport = MelroroCommon.externalSyncExportBriljant
        BriljantToMelroroArticle = MelroroCommon.externalSyncImportBriljantMelroroArticle
        BriljantContact = MelroroCommon.externalSyncImportBriljantContacts
        BriljantSupplier = MelroroCommon.externalSyncImportBriljantSuppliers
        BriljantProfitCentre = MelroroCommon.externalSyncImportBriljantProfitCentres
        BriljantAccount = MelroroCommon.externalSyncImportBriljantAccounts
        BriljantCurrency = MelroroCommon.externalSyncImportBriljantCurrencies
        BriljantProject = MelroroCommon.externalSyncImportBriljantProjects
        BriljantDiscount = MelroroCommon.externalSyncImportBriljantDiscounts
        BriljantReadbackId = MelroroCommon.externalSyncImportBriljantReadbackId
        ''' <summary>
        ''' The _Remaining names map to the payment constants, so these members select the payment
        ''' imports.
        ''' </summary>
        BriljantInvoice_Remaining = MelroroCommon.externalSyncImportBriljantInvoicePayment
        BriljantSupplierinvoice_Remaining = MelroroCommon.externalSyncImportBriljantSupplierinvoicePayment
    End Enum
End Module
