' Asks the Visma ADK for variant information at the given API path and returns the child count it
' reports, logging any exception instead of throwing it.
Partial Module MelroroVisma
    Public Function getVismaVariant(sync_visma_api_path)

        Try
            Dim iVariantChilds As Integer
            Dim bGetChilds As Boolean
            Dim iVariantIndex As Integer
            Dim sMessage As String
            Dim lAdkError As AdkNetWrapper.Api.ADKERROR

            sMessage = ""
            lAdkError = AdkNetWrapper.Api.AdkGetVariant(iVariantChilds, bGetChilds, sMessage, iVariantIndex, sync_visma_api_path)

            ' A nonzero return code goes to handleAdkError, but execution continues and the child
            ' count is still returned.
            If lAdkError.lRc Then handleAdkError(lAdkError, AdkNetWrapper.Api.ADK_ERROR_TEXT_TYPE.elRc, "")

            getVismaVariant = iVariantChilds

        Catch ex As Exception
            ' After logging, the function returns Nothing because its result was never assigned.
            MelroroCommon.log("getVismaVariant error: " + ex.ToString)
        End Try
    End Function

End Module
