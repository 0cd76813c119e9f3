' Wraps the ADK API used to move data between ADK records and SQL: writing a typed value into a
' data handle, reading a field back as SQL literal text, collecting all field values, positioning
' a handle on changed records, and opening a company path. Each ADK call returns an error struct
' whose lRc is checked, and a nonzero code is turned into an exception by handleAdkError. Module
' state is shared across calls: open_visma_path and companyopencounter track the open company, and
' getAdkRecords uses query and conn2 for SQL deletes.
Imports JalraTor
Imports AdkNetWrapper.Api

Partial Module MelroroVisma

    ''' <summary>
    ''' Copies the ADK error text into a 200-character buffer and always throws, so callers treat a
    ''' call to it as never returning.
    ''' </summary>
    Public Sub handleAdkError(ByVal adkError, ByVal adkErrtype, Optional ByVal message = "")
        Dim sText As String = New String(" ", 200)
        AdkGetErrorText(adkError, CInt(adkErrtype), sText, 200)
        Throw New Exception("ADK: Fel #" & adkError.lRc & ", " & sText & ", " & message)
    End Sub

    ''' <summary>
    ''' A value that is exactly one null character skips the field and returns an empty string
    ''' without touching the record. Otherwise it looks up the field's name and type, writes the
    ''' value with the matching typed setter, and returns a "name=value" line ending in a newline.
    ''' </summary>
    Public Function setAdkField(ByVal pData, ByVal databaseId, ByVal fieldId, ByVal fieldValue)
        If CStr(fieldValue) = vbNullChar Then
            Return ""
        End If
        Dim adkError As ADKERROR

        Dim fieldName As String = New String(" ", 200)
        adkError = AdkGetFieldName(databaseId, fieldId, fieldName, 200)
        If adkError.lRc <> 0 Then
            handleAdkError(adkError, 0)
        End If

        Dim fieldType As ADK_FIELD_TYPE
        adkError = AdkGetType(pData, fieldId, fieldType)
        If adkError.lRc <> 0 Then
            handleAdkError(adkError, 0)
        End If
        If sync_debug Then
            MelroroCommon.log("setfield " & (fieldName & "[") & fieldId & "] = " & fieldValue)
        End If

        Select Case fieldType
            Case ADK_FIELD_TYPE.ADK_BOOL
                adkError = AdkSetBool(pData, fieldId, CInt(fieldValue))
            Case ADK_FIELD_TYPE.ADK_STR
                Dim bufferSize As Integer
                adkError = AdkGetLength(pData, fieldId, bufferSize)
                If adkError.lRc <> 0 Then
                    handleAdkError(adkError, 0)
                End If

                ' Strings are cut to the field's length: with length 10, "Stockholm Centrum" is
                ' stored as "Stockholm ". Because fieldValue is reassigned, the returned line
                ' shows the cut value too.
                fieldValue = Left(fieldValue, bufferSize)
                adkError = AdkSetStr(pData, fieldId, CStr(fieldValue))
            Case ADK_FIELD_TYPE.ADK_NUM
                adkError = AdkSetDouble(pData, fieldId, fieldValue)
            Case ADK_FIELD_TYPE.ADK_DATE
                Dim lngDate As Long

                ' The date arrives as text and must be converted to ADK's Long form before
                ' AdkSetDate can store it.
                adkError = AdkDateToLong(CStr(fieldValue), lngDate)
                If adkError.lRc <> 0 Then
                    handleAdkError(adkError, 0)
                End If

                adkError = AdkSetDate(pData, fieldId, lngDate)
        End Select

        ' A type outside the four cases writes nothing, and adkError still holds the
        ' already-checked AdkGetType result, so this check passes.
        If adkError.lRc <> 0 Then
            handleAdkError(adkError, 0)
        End If

        Return fieldName & "=" & fieldValue & vbNewLine
    End Function

    ''' <summary>
    ''' Returns the field as SQL literal text. Strings and dates are escaped with toSQLstr and
    ''' wrapped in single quotes unless wrapStrings is False. Most read errors are checked only at
    ''' the end, where throwexceptiononerror chooses a bare "ADK Error" over the detailed ADK
    ''' message.
    ''' </summary>
    Public Function getAdkValue(ByVal pData As Integer, ByVal field As String, Optional ByVal throwexceptiononerror As Boolean = False, Optional ByVal wrapStrings As Boolean = True)
        Dim fieldValue As Object = ""
        Dim ADKERR As AdkNetWrapper.Api.ADKERROR
        Dim nDataLen As Integer = 0
        Dim fieldType As AdkNetWrapper.Api.ADK_FIELD_TYPE
        ADKERR = AdkNetWrapper.Api.AdkGetType(pData, field, fieldType)

        Select Case fieldType
            Case ADK_FIELD_TYPE.ADK_STR
                ADKERR = AdkNetWrapper.Api.AdkGetLength(pData, field, nDataLen) : If ADKERR.lRc <> 0 Then handleAdkError(ADKERR, 0)
                Dim fld_value As String = New String(" ", nDataLen)
                ADKERR = AdkNetWrapper.Api.AdkGetStr(pData, field, fld_value, nDataLen)
                fieldValue = IIf(wrapStrings, "'" & MelroroCommon.toSQLstr(fld_value) & "'", MelroroCommon.toSQLstr(fld_value))

            Case ADK_FIELD_TYPE.ADK_NUM, ADK_FIELD_TYPE.ADK_BOOL
                Dim fld_value As Double
                If fieldType = ADK_FIELD_TYPE.ADK_NUM Then ADKERR = AdkNetWrapper.Api.AdkGetDouble(pData, field, fld_value)
                If fieldType = ADK_FIELD_TYPE.ADK_BOOL Then ADKERR = AdkNetWrapper.Api.AdkGetBool(pData, field, fld_value)
                ' Numbers and booleans are both read as Double, and commas become dots, so a
                ' locale-formatted "12,5" becomes 12.5 in SQL.
                fieldValue = Replace(MelroroCommon.toSQLstr(fld_value), ",", ".")

            Case ADK_FIELD_TYPE.ADK_DATE
                ADKERR = AdkNetWrapper.Api.AdkGetLength(pData, field, nDataLen) : If ADKERR.lRc <> 0 Then handleAdkError(ADKERR, 0)
                Dim fld_value As String
                Dim dat As Long
                ' A length of 8 is read as a date only, into an 11-character buffer; any other
                ' length is read as a date-time into a 20-character buffer.
                If nDataLen = 8 Then
                    fld_value = New String(" ", 11)
                    ADKERR = AdkNetWrapper.Api.AdkGetDate(pData, field, dat)
                    AdkNetWrapper.Api.AdkLongToDate(dat, fld_value, 11)
                Else
                    fld_value = New String(" ", 20)
                    ADKERR = AdkNetWrapper.Api.AdkGetDate(pData, field, dat)
                    AdkNetWrapper.Api.AdkLongToDateTime(dat, fld_value, 20)
                End If
                ' A blank conversion yields the unquoted SQL keyword null rather than an empty
                ' quoted string.
                If Trim(fld_value) = "" Then
                    fieldValue = "null"
                Else
                    fieldValue = IIf(wrapStrings, "'" & MelroroCommon.toSQLstr(fld_value) & "'", MelroroCommon.toSQLstr(fld_value))
                End If
        End Select

        If ADKERR.lRc <> 0 Then
            If throwexceptiononerror = True Then Throw New Exception("ADK Error") Else handleAdkError(ADKERR, 0)
        End If
        Return fieldValue
    End Function

    ''' <summary>
    ''' Reads field ids 0 through 500. The first exception silently ends the loop, so the result
    ''' holds the values gathered before the failing id.
    ''' </summary>
    Public Function getAllAdkFieldValues(ByVal pData As Integer) As Dictionary(Of Integer, Object)
        Dim ret As New Dictionary(Of Integer, Object)
        Dim value As Object
        Try
            For i = 0 To 500
                value = getAdkValue(pData, CStr(i))
                ret.Add(i, value)
            Next
        Catch ex As Exception
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Creates a new data handle in pData and positions it either on the first record or at the
    ''' sync time. The positioning error is returned for the caller to inspect rather than thrown;
    ''' earlier setup errors throw.
    ''' </summary>
    Public Function getAdkRecords(ByRef pData, ByVal objType, ByVal time_sync, ByVal resync, ByVal table, ByVal int_company, ByRef timestampField, ByVal yearid, Optional ByVal timeOffset = -30) As ADKERROR
        Dim ADKERR As ADKERROR
        Dim ltime As Long
        pData = AdkCreateData(objType)

        ' For ADK_COMVER, field 0 is set to yearid before sorting or positioning.
        If objType = ADK_DATABASE.ADK_COMVER Then ADKERR = AdkSetStr(pData, 0, yearid) : If ADKERR.lRc <> 0 Then handleAdkError(ADKERR, 0)

        ' A resync first deletes the company's rows from the local table, keeping rows whose
        ' int_nodelete flag is set. ADK_COMVER and the "article" table are never cleared.
        If resync AndAlso (objType <> ADK_DATABASE.ADK_COMVER And table <> "article") Then
            query = New SqlClient.SqlCommand("delete from " & table & " where isnull(int_nodelete, 0) = 0 and int_company = @int_company", conn2)
            query.Parameters.AddWithValue("@int_company", int_company)
            query.ExecuteNonQuery()
        End If

        ' timestampField is passed back to the caller; for ADK_COMVER the creation-date field is
        ' swapped for the send date.
        ADKERR = AdkGetTimestampField(pData, timestampField) : If timestampField = ADK_FIELD.ADKFLD_COMVERCRT_DATE Then timestampField = ADK_FIELD.ADKFLD_COMVERSENDSIE_DATE

        If ADKERR.lRc <> 0 Then handleAdkError(ADKERR, 0)

        ADKERR = AdkSetSortOrder(pData, ADK_SORT_ORDER.ADK_SORT_SEND_BOTH)

        If ADKERR.lRc <> 0 Then handleAdkError(ADKERR, 0)

        If IsDBNull(time_sync) Or resync Then
            ADKERR = AdkFirst(pData)
        Else
            ' The epoch value is replaced by a fixed 2000 start. Any other time is shifted by
            ' timeOffset minutes, so with the default of -30 a stored 12:10 searches from 11:40.
            If time_sync = "1970-01-01 01:00:00" Then
                time_sync = "2000-01-01 01:00:00"
            Else
                Dim tsync As DateTime = DateTime.Parse(time_sync)
                tsync = tsync.AddMinutes(timeOffset)
                time_sync = tsync.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
            End If
            ADKERR = AdkDateTimeToLong(time_sync, ltime) : If ADKERR.lRc <> 0 Then handleAdkError(ADKERR, 0)
            ADKERR = AdkSetDate(pData, timestampField, ltime) : If ADKERR.lRc <> 0 Then handleAdkError(ADKERR, 0)
            ADKERR = AdkFind2(pData, -1)
        End If
        Return ADKERR
    End Function

    ''' <summary>
    ''' Keeps one company open at a time. If a different path is open, it clears open_visma_path
    ''' before calling AdkClose. It opens with the username and password only when login is
    ''' activated, records the path only on success, and returns whether the requested path is now
    ''' open.
    ''' </summary>
    Public Function openVismaPath(ByVal sync_visma_api_path, ByVal str_visma_path, ByVal str_visma_username, ByVal str_visma_password)
        Dim nLoginActivated As Integer = 0
        Dim ADKERR As AdkNetWrapper.Api.ADKERROR
        Dim open As Object = (open_visma_path = str_visma_path)
        If Not open Then
            If open_visma_path <> "" Then
                MelroroCommon.log("Closing company")
                open_visma_path = ""
                AdkClose()
                MelroroCommon.log("Company closed")
            End If

            companyopencounter += 1
            MelroroCommon.log("Opening company #" & companyopencounter)
            MelroroCommon.log("Company path: " & str_visma_path)

            ADKERR = AdkIsLoginActivated(sync_visma_api_path, str_visma_path, nLoginActivated) : If ADKERR.lRc <> 0 Then handleAdkError(ADKERR, 0)
            MelroroCommon.log("loginactivated: " & nLoginActivated)
            If nLoginActivated = 1 Then
                ADKERR = AdkOpen2(sync_visma_api_path, str_visma_path, str_visma_username, str_visma_password)
            Else
                ADKERR = AdkOpen(sync_visma_api_path, str_visma_path)
            End If

            If ADKERR.lRc <> 0 Then
                handleAdkError(ADKERR, 0)
            Else
                open_visma_path = str_visma_path
                MelroroCommon.log("Company opened")
            End If
        End If

        ' Because a failed open throws in handleAdkError, reaching this line means the requested
        ' path is open, so the function returns True.
        open = (open_visma_path = str_visma_path)
        Return open
    End Function

End Module
