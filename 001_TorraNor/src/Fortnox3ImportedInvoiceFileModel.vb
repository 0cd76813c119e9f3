''' <summary>
''' Carries an imported invoice file as raw bytes, together with a company number and a document
''' number, through the IImportedInvoiceFileModel interface; either number may be Nothing because
''' both are nullable.
''' </summary>
Public Class Fortnox3ImportedInvoiceFileModel
    Implements MelroroService.Core.Services.ImportedInvoiceFile.IImportedInvoiceFileModel

    Public Property Company As Integer? Implements MelroroService.Core.Services.ImportedInvoiceFile.IImportedInvoiceFileModel.Company
    Public Property DocumentNo As Integer? Implements MelroroService.Core.Services.ImportedInvoiceFile.IImportedInvoiceFileModel.DocumentNo
    Public Property Invoice As Byte() Implements MelroroService.Core.Services.ImportedInvoiceFile.IImportedInvoiceFileModel.Invoice
End Class
