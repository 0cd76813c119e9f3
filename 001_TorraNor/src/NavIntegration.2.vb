' Parses the reply of a Dynamics NAV import web service, logs its transaction status, and throws
' when the status is FALSE; for posted purchase or sales invoice responses it returns the document
' number as an integer.
Imports System.Xml.XPath
Imports MelroroCommon
Imports JalraTor.DAL
Imports TorraNor.Client.Nav.Nav71Connect
Imports System.ServiceModel

Partial Module NavIntegration

    Private Function ParseTransactinResult(xDocRes As System.Xml.Linq.XDocument, resourceName As String, Optional valueIfParseFails As Integer = Nothing) As Integer
        Dim newId = valueIfParseFails

        '<return_value>
        Dim nsXResult As System.Xml.Linq.XNamespace = "urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav"
        ' The return_value element carries a second XML document as text, so that text is parsed
        ' again.
        Dim xDoc = System.Xml.Linq.XDocument.Parse(xDocRes.Descendants(nsXResult + "return_value").First.Value)

        Dim transStatus = xDoc.XPathSelectElement(String.Format("/{0}/TransactionStatus", resourceName)).Value


        log(String.Format("Timereport plus transaction status: {0}", transStatus))

        If (transStatus = "FALSE") Then
            Dim tMessages = xDoc.XPathSelectElements(String.Format("/{0}/Messages/Message", resourceName)).ToArray
            ' Only the first two messages, joined by line breaks, become the exception text.
            Dim toThrow = Join(tMessages.Select(Function(m) m.Value).Take(2).ToArray, vbNewLine)
            Throw New Exception(String.Format("{0}", toThrow))
        End If

        ' A missing or non-numeric DocumentNo is swallowed, so the fallback is returned; for
        ' example "PI-001" gives valueIfParseFails, which is 0 when omitted.
        Try
            If (resourceName = "PostPurchaseInvoiceResponse" Or resourceName = "PostSalesInvoiceResponse") Then
                Dim idNo = xDoc.XPathSelectElement(String.Format("/{0}/Header/DocumentNo", resourceName))?.Value.Trim

                newId = Integer.Parse(idNo)

            End If
        Catch ex As Exception

        End Try


        Return newId
    End Function


End Module
