' Exports one queued sync item to a remote web service or, when not live, to an XML file in the
' upload folder. Configuration columns come from rs1 (credentials, endpoint, live flag, company)
' and the queued item from rs2 (XML fragment, object type, write-back id). The code branches on
' int_objecttype: 1 project, 8 time report, 2 sales invoice, 3 supplier invoice, 10 article order.
' Each branch maps the data through an Export instance, serializes it without namespace
' declarations, and then either posts it with MakeRequest and checks the reply with
' ParseTransactinResult, or writes a file. Afterwards document numbers are written back and
' external_sync is stamped completed; any exception instead records the error there and, for
' invoices, on the source row.
Imports System.IO
Imports System.Xml.Serialization
Imports JalraTor.Models
Imports AlvoRix.Dynamics.Nav
Imports AlvoRix.Dynamics.Nav.Actions
Imports AlvoRix.Dynamics.Nav.Models.xml
Imports AlvoRix.Infrastructure.Syncdata
Imports AlvoRix.Infrastructure.Utilities

Partial Module NavIntegration

	Sub processEntryNav()
		' Collects every serialized request and reply text; it is saved to
		' external_sync.str_debugdata on success and on failure, so output produced before an
		' error is kept.
		Dim debugData As String = ""

		Dim setting As JalraTor.external_sync_config

		' This lookup runs before the Try below, so a database failure here reaches the caller
		' without any error being recorded on external_sync.
		Using db As New MelroroContext(dsn)

			Dim id As Integer = rs1("id")
			' SingleOrDefault yields Nothing when no row matches and throws when several do; the
			' result is only used by the time report branch, which passes it to
			' HandleSynkException.
			setting = db.external_sync_config.SingleOrDefault(Function(o) o.id = id)

		End Using

		Try

			If sync_debug Then log("Entering processEntryNav")

			Dim str_data As String = rs2("str_data")
			Dim int_writebackid = rs2("int_writebackid")

			' str_data is wrapped in a root element so that a run of sibling elements parses as
			' one document; a parse failure goes straight to the final Catch.
			Dim xDataSyncData = XDocument.Parse($"<syncdata>{str_data}</syncdata>")
			Dim str_parameter1 = rs1("str_parameter1")
			Dim str_parameter2 = rs1("str_parameter2")
			Dim str_parameter3 = rs1("str_parameter3")
			' Only the exact string "1" turns on live posting; any other value, including an empty
			' one, writes files to the upload folder instead.
			Dim isLive = rs1("str_parameter4") = "1"
			Dim str_parameter5 = rs1("str_parameter5")

			Dim int_company As Integer = rs1("int_company")

			Dim int_objecttype = rs2("int_objecttype")

			' Stays 0 unless the invoice, supplier invoice or article order branch parses a number
			' from the reply; for types 2 and 3 it is written back to the source row.
			Dim int_documentno = 0

			If int_objecttype = 1 Then

				Dim UPLOAD_FOLDER As String = MelroroCommon.UPLOAD_FOLDER
				Dim sync As ProjectSyncData

				Try
					' The root element is named after the type so that it matches the root element
					' XmlSerializer expects when it deserializes into ProjectSyncData.
					Dim xProjectSyncData = XDocument.Parse($"<ProjectSyncData>{str_data}</ProjectSyncData>")
					Dim serializerSyncData As New XmlSerializer(GetType(ProjectSyncData))

					Dim readerSyncData = xProjectSyncData.CreateReader()
					sync = CType(serializerSyncData.Deserialize(readerSyncData), ProjectSyncData)

				Catch ex As Exception
					log($"Error on parsing propject sync data to xml {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}")
					' This Try is outside the project export Try below, so the rethrown parse
					' error goes directly to the final handler without the "Error exporting
					' project" prefix.
					Throw
				End Try

				Try
					Dim custId = ""
					Using db As New MelroroContext(MelroroCommon.dsn)
						' If no company matches, FirstOrDefault returns Nothing and reading
						' str_trashcustomerno throws; the outer project Catch wraps that.
						custId = db.company.FirstOrDefault(Function(c) c.id = int_company).str_trashcustomerno
					End Using

					' str_parameter2 holds "domain/user": "CORP/svc" gives Domain "CORP" and
					' UserName "svc"; parts after a second slash are ignored, and a value without
					' a slash throws when index 1 is read.
					Dim nav As New Export(AddressOf log) With {.Domain = str_parameter2.Split("/")(0), .UserName = str_parameter2.Split("/")(1), .Password = str_parameter3}

					Dim project As New ProjectList With {.Project = nav.WorkorderMapping(sync, custId)}
					project.Project.BillToName = toHTML(project.Project.BillToName)
					Try
						Dim statusnumber As String = sync.int_status
						' States that denotes that a project is terminated
						Dim newstatus As Boolean = False
						' Worked cases: status 1, 2 or 6 gives FinalInvoice False; 5 gives
						' FinalInvoice True and TerminatedWithoutFinalInvoice 1; 4 gives True and
						' copies int_terminatedwithoutfinalinvoice; any other status leaves False
						' and the field unset. A non-numeric status makes CInt throw, which is
						' wrapped below.
						If {1, 2, 6}.Contains(CInt(statusnumber)) Then
							' Active or in warranty
							newstatus = False
						ElseIf {4, 5}.Contains(CInt(statusnumber)) Then
							newstatus = True

							If statusnumber = 4 Then
								' Final invoice means that the project is terminated and invoiced
								project.Project.TerminatedWithoutFinalInvoice = toSQLint(sync.int_terminatedwithoutfinalinvoice)
							Else
								' The project is terminated but not invoiced
								project.Project.TerminatedWithoutFinalInvoice = 1 ' True
							End If
						End If
						' The exported Status is always 2 whatever the incoming status; the
						' incoming status reaches the target only through FinalInvoice and
						' TerminatedWithoutFinalInvoice.
						project.Project.Status = 2
						project.Project.FinalInvoice = newstatus
					Catch ex As Exception
						Throw New Exception("Error on custom mappings for project", ex)
					End Try

					' One timestamp per export names the file; with the pattern yyyyMMddHmmssFFFF
					' the hour has no leading zero (hour 9 gives "9", hour 14 gives "14") and
					' trailing zero fractions are dropped.
					Dim dt As System.DateTime = DateTime.Now
					Try
						Dim serializer As New XmlSerializer(GetType(ProjectList))
						Dim namespaces As New XmlSerializerNamespaces()
						' Mapping the empty prefix to the empty namespace stops XmlSerializer from
						' adding its default xsi and xsd declarations to the root element.
						namespaces.Add("", "")
						Dim text As String = ""

						Dim textWriter = New StringWriter

						Try
							Using writer As XmlTextWriterFull = New XmlTextWriterFull(textWriter)
								serializer.Serialize(writer, project, namespaces)

								' The string taken here is both the request body and the debug
								' text; the file branch below serializes again instead of reusing
								' it.
								text = textWriter.ToString()
								debugData &= text
							End Using
						Catch e As Exception
							' The error is logged and rethrown, so no request or file is made from
							' the partial text.
							log($"Error on serializing xmldata to string")
							Throw
						End Try

						If isLive Then
							Dim reply As String = ""
							Try
								' str_parameter1 is the endpoint and the last argument names the
								' service action; if the call throws, reply is still empty, so the
								' message below shows an empty response.
								reply = nav.MakeRequest(str_parameter1, text, "PostProjectXml")
								debugData &= vbNewLine & "Response:" & vbNewLine & reply
							Catch ex As Exception
								' The original exception is not attached as inner exception; its
								' message, inner message and stack trace are copied into the text
								' instead.
								Throw New Exception($"Error on web request. response: {reply} message: {ex.Message} - inner message: {ex.InnerException?.Message} - Stack trace: {ex.StackTrace}")
							End Try

							Try
								' The returned value is discarded for projects; only an exception
								' from parsing or checking the reply stops the export.
								ParseTransactinResult(XDocument.Parse(reply), "PostProjectResponse", 0)
							Catch ex As Exception
								log($"Error parsing response, {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}")
								Throw
							End Try

						Else
							' The file name combines the trimmed write-back id and the timestamp,
							' for example Project-42-<timestamp>.xml.
							Using fileWriter As New StreamWriter(Path.Combine(UPLOAD_FOLDER, $"Project-{rs2("int_writebackid").Trim()}-{dt:yyyyMMddHmmssFFFF}.xml"))

								serializer.Serialize(fileWriter, project, namespaces)
							End Using
						End If

					Catch ex As Exception
						log($"Error createing files for project {ex.Message}")
						' Each nesting level prefixes its own text, so the message stored in
						' external_sync.str_error reads like "Error exporting project Error
						' creating files for project ...".
						Throw New Exception($"Error creating files for project {ex.Message}", ex)
					End Try

				Catch ex As Exception
					log($"Error exporting project {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}")
					Throw New Exception($"Error exporting project {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)
				End Try

			ElseIf int_objecttype = 8 Then
				Dim UPLOAD_FOLDER As String = MelroroCommon.UPLOAD_FOLDER

				' Same "domain/user" split as for projects; it runs outside any inner Try, so a
				' malformed value goes to the final handler.
				Dim nav As New Export(AddressOf log) With {.Domain = str_parameter2.Split("/")(0), .UserName = str_parameter2.Split("/")(1), .Password = str_parameter3}

				Dim sync = xDataSyncData
				' Both current and previous int_status must read "1" after trimming; if either
				' element is missing, the comparison against Nothing is False and the
				' status-change branch at the Else handles the item.
				If sync.Root.Element("int_status")?.Value.Trim = $"{1}" AndAlso
					sync.Root.Element("int_status_previous")?.Value.Trim = $"{1}" Then
					' A project that appears without a previous project means the hours move onto
					' a project, so only a plus post is made.
					If sync.Root.Element("str_project") IsNot Nothing AndAlso
						   sync.Root.Element("str_project_previous") Is Nothing Then
						log($"Time report on order moved to project {sync.Root.Element("str_project")?.Value}")

						Try
							debugData &= $"plus post{vbNewLine}"
							' The "plus" mode asks TimereportMapping for lines booked against the
							' current project.
							Dim xData As TimeTransaction = nav.TimereportMapping(xDataSyncData, "plus")

							Dim namespaces As New XmlSerializerNamespaces()
							namespaces.Add("", "")
							Dim serializer1 As New XmlSerializer(GetType(TimeTransaction))
							Dim dt As System.DateTime = DateTime.Now
							Dim text As String = ""

							Dim textWriter = New StringWriter

							Using writer As XmlTextWriterFull = New XmlTextWriterFull(textWriter)
								serializer1.Serialize(writer, xData, namespaces)

								text = textWriter.ToString()
								debugData &= text
							End Using

							If isLive Then
								Dim reply As String = ""
								Try
									reply = nav.MakeRequest(str_parameter1, text, "PostProjectJournalLineXml")
									debugData &= vbNewLine & "Response:" & vbNewLine & reply & vbNewLine
								Catch ex As Exception
									Throw New Exception($"Error on web request. response: {reply} message: {ex.Message} - inner message: {ex.InnerException?.Message} - Stack trace: {ex.StackTrace}")
								End Try

								Try
									ParseTransactinResult(XDocument.Parse(reply), "ProjectJournalLineAnswer", 0)
								Catch ex As Exception
									log($"Error, {ex.Message}")
									Throw
								End Try
							Else


								Using fileWriter As New StreamWriter(Path.Combine(UPLOAD_FOLDER, $"TimeReport-Plus-{rs2("int_writebackid").Trim()}-{dt:yyyyMMddHmmssFFFF}.xml"))
									serializer1.Serialize(fileWriter, xData, namespaces)
								End Using

							End If

						Catch ex As Exception
							' Errors here go to HandleSynkException with the loaded setting
							' instead of being rethrown, so processing continues and the item can
							' still be marked completed.
							HandleSynkException(setting, $"Error creating plus post: ${ex.Message} ${ex.InnerException?.Message} ${ex.StackTrace}")
						End Try

					End If

					' Project and previous project both present means a move between projects,
					' handled as a reversing minus post followed by a plus post; when str_project
					' is absent, neither If matches and nothing is exported.
					If sync.Root.Element("str_project") IsNot Nothing AndAlso
							sync.Root.Element("str_project_previous") IsNot Nothing Then

						log($"Time report moved from project: {sync.Root.Element("str_project_previous")?.Value} to project: {sync.Root.Element("str_project")?.Value}")

						Try
							Dim dt As System.DateTime = DateTime.Now
							Dim text As String = ""

							Dim namespaces As New XmlSerializerNamespaces()
							namespaces.Add("", "")
							Dim serializer1 As New XmlSerializer(GetType(TimeTransaction))

							Dim textWriter = New StringWriter

							debugData &= $"minus post{vbNewLine}"
							Try
								Dim xData As TimeTransaction = nav.TimereportMapping(xDataSyncData, "minus")
								' Every mapped line is flagged NegativeTime so the hours are
								' reversed on the previous project; Array.ForEach throws if
								' JobJournalLine is Nothing, which the Catch below hands to
								' HandleSynkException.
								Array.ForEach(Of TimeTransactionJobJournalLine)(xData.JobJournalLine, Sub(line) line.NegativeTime = "true")

								Using writer As XmlTextWriterFull = New XmlTextWriterFull(textWriter)
									serializer1.Serialize(writer, xData, namespaces)


									text = textWriter.ToString()
									debugData &= text
								End Using

								If isLive Then
									Dim reply As String = ""
									Try
										reply = nav.MakeRequest(str_parameter1, text, "PostProjectJournalLineXml")
										debugData &= vbNewLine & "Response:" & vbNewLine & reply & vbNewLine
									Catch ex As Exception
										Throw New Exception($"Error on web request. response: {reply} message: {ex.Message} - inner message: {ex.InnerException?.Message} - Stack trace: {ex.StackTrace}")
									End Try

									Try
										ParseTransactinResult(XDocument.Parse(reply), "ProjectJournalLineAnswer", 0)
									Catch ex As Exception
										log($"Error, {ex.Message}")
										Throw
									End Try

								Else

									Using fileWriter As New StreamWriter(Path.Combine(UPLOAD_FOLDER, $"TimeReport-Minus-{rs2("int_writebackid").Trim()}-{dt:yyyyMMddHmmssFFFF}.xml"))
										serializer1.Serialize(fileWriter, xData, namespaces)
									End Using

								End If

							Catch ex As Exception
								HandleSynkException(setting, $"Error creating minus post: ${ex.Message} ${ex.InnerException?.Message} ${ex.StackTrace}")
							End Try

							' The plus post has its own Catch, so it still runs when the minus
							' post failed.
							debugData &= $"plus post{vbNewLine}"
							Try
								Dim xData As TimeTransaction = nav.TimereportMapping(xDataSyncData, "plus")

								' A new timestamp and StringWriter keep the plus text from being
								' appended to the minus text and give the plus file its own name;
								' the serializer and namespaces are reused.
								dt = DateTime.Now
								textWriter = New StringWriter
								Using writer As XmlTextWriterFull = New XmlTextWriterFull(textWriter)
									serializer1.Serialize(writer, xData, namespaces)

									text = textWriter.ToString()
									debugData &= text
								End Using

								If isLive Then
									Dim reply As String = ""
									Try
										reply = nav.MakeRequest(str_parameter1, text, "PostProjectJournalLineXml")
										debugData &= vbNewLine & "Response:" & vbNewLine & reply & vbNewLine
									Catch ex As Exception
										Throw New Exception($"Error on web request. response: {reply} message: {ex.Message} - inner message: {ex.InnerException?.Message} - Stack trace: {ex.StackTrace}")
									End Try

									Try
										ParseTransactinResult(XDocument.Parse(reply), "ProjectJournalLineAnswer", 0)
									Catch ex As Exception
										log($"Error, {ex.Message}")
										Throw
									End Try


								Else

									Using fileWriter As New StreamWriter(Path.Combine(UPLOAD_FOLDER, $"TimeReport-Plus-{rs2("int_writebackid").Trim()}-{dt:yyyyMMddHmmssFFFF}.xml"))
										serializer1.Serialize(fileWriter, xData, namespaces)
									End Using

								End If

							Catch ex As Exception
								HandleSynkException(setting, $"Error creating plus post: ${ex.Message} ${ex.InnerException?.Message} ${ex.StackTrace}")
							End Try

						Catch ex As Exception
							' Reached only when setup before the inner Try blocks fails or
							' HandleSynkException itself throws.
							Throw New Exception($"Error exporting time report {ex.Message} - {ex.InnerException?.Message}", ex)
						End Try
					End If
				Else

					Dim selfattest1 As Boolean = False
					' An item whose data has no int_status_previous tag counts as a first sync.
					If str_data.Contains("<int_status_previous>") = False Then
						selfattest1 = True
					End If

					Dim selfattest2 As Integer = 0

					Try
						' The previous status defaults to 0 when absent or unparsable; the parse
						' error is only logged.
						If selfattest1 = False Then selfattest2 = Integer.Parse(sync.Descendants("int_status_previous").Value)

					Catch ex As Exception
						log($"Error on setting selfattest 2 {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}")
					End Try


					If IsNothing(sync.Root.Element("int_status").Value) = False Then
						Try

							Dim selfattest3 As Integer = sync.Root.Descendants("int_status").Value
							' And binds tighter than Or, and Not applies to the whole comparison.
							' Worked cases: previous 2 and current 1 gives a plus post; previous 1
							' and current 2 gives a minus post; no previous and current 1 gives a
							' plus post; both 1, or neither 1, gives no post.
							Dim plusm As Boolean = selfattest3 = 1 AndAlso Not selfattest2 = 1 Or (selfattest1 AndAlso selfattest3 = 1)
							Dim minusm As Boolean = selfattest2 = 1 AndAlso Not selfattest3 = 1
							Dim dt As DateTime
							Dim text As String
							Dim namespaces As XmlSerializerNamespaces
							Dim serializer1 As XmlSerializer
							Dim textWriter As StringWriter
							Dim xData As TimeTransaction

							If plusm Then

								debugData &= $"plus post{vbNewLine}"
								xData = nav.TimereportMapping(xDataSyncData, "plus")

								namespaces = New XmlSerializerNamespaces()
								namespaces.Add("", "")
								serializer1 = New XmlSerializer(GetType(TimeTransaction))
								dt = DateTime.Now
								text = ""

								textWriter = New StringWriter

								Using writer As XmlTextWriterFull = New XmlTextWriterFull(textWriter)
									serializer1.Serialize(writer, xData, namespaces)

									text = textWriter.ToString()
									debugData &= text
								End Using

								If isLive Then
									Dim reply As String = ""
									Try
										reply = nav.MakeRequest(str_parameter1, text, "PostProjectJournalLineXml")
										debugData &= vbNewLine & "Response:" & vbNewLine & reply & vbNewLine
									Catch ex As Exception
										Throw New Exception($"Error on web request. response: {reply} message: {ex.Message} - inner message: {ex.InnerException?.Message} - Stack trace: {ex.StackTrace}")
									End Try

									Try
										ParseTransactinResult(XDocument.Parse(reply), "ProjectJournalLineAnswer", 0)
									Catch ex As Exception
										log($"Error, {ex.Message}")
										Throw
									End Try

								Else
									Using Writer1 As New StreamWriter(Path.Combine(UPLOAD_FOLDER, $"TimeReport-Plus-{rs2("int_writebackid").Trim()}-{dt:yyyyMMddHmmssFFFF}.xml"))

										serializer1.Serialize(Writer1, xData, namespaces)
									End Using
								End If
							End If
							' Plus needs current status 1 and minus needs it not to be 1, so at
							' most one of the two runs per item.
							If minusm Then

								debugData &= $"minus post{vbNewLine}"
								xData = nav.TimereportMapping(xDataSyncData, "minus")

								namespaces = New XmlSerializerNamespaces()
								namespaces.Add("", "")
								serializer1 = New XmlSerializer(GetType(TimeTransaction))
								dt = DateTime.Now
								text = ""

								textWriter = New StringWriter
								Using writer As XmlTextWriterFull = New XmlTextWriterFull(textWriter)
									serializer1.Serialize(writer, xData, namespaces)

									text = textWriter.ToString()
									debugData &= text
								End Using

								If isLive Then
									Dim reply As String = ""
									Try
										reply = nav.MakeRequest(str_parameter1, text, "PostProjectJournalLineXml")
										debugData &= vbNewLine & "Response:" & vbNewLine & reply & vbNewLine
									Catch ex As Exception
										Throw New Exception($"Error on web request. response: {reply} message: {ex.Message} - inner message: {ex.InnerException?.Message} - Stack trace: {ex.StackTrace}")
									End Try

									Try
										ParseTransactinResult(XDocument.Parse(reply), "ProjectJournalLineAnswer", 0)
									Catch ex As Exception
										log($"Error, {ex.Message}")
										Throw
									End Try

								Else

									Using Writer1 As TextWriter = New StreamWriter(Path.Combine(UPLOAD_FOLDER, $"TimeReport-Minus-{rs2("int_writebackid").Trim()}-{dt:yyyyMMddHmmssFFFF}.xml"))

										serializer1.Serialize(Writer1, xData, namespaces)
									End Using

								End If

							End If

						Catch ex As Exception
							' Unlike the project-move posts above, failures in this branch are
							' rethrown and end up in external_sync.str_error.
							Throw New Exception($"Error exporting time report {ex.Message} - {ex.InnerException?.Message}", ex)
						End Try
					End If
				End If

			ElseIf int_objecttype = 2 Then
				Dim UPLOAD_FOLDER As String = MelroroCommon.UPLOAD_FOLDER
				' The root element name is what InvoiceMapping receives along with the write-back
				' id.
				Dim sync = XDocument.Parse($"<InvoiceSyncdata>{str_data}</InvoiceSyncdata>")

				Try
					Dim nav As New Export(AddressOf log) With {.Domain = str_parameter2.Split("/")(0), .UserName = str_parameter2.Split("/")(1), .Password = str_parameter3}

					Dim xData = nav.InvoiceMapping(sync, rs2("int_writebackid"))
					' The salesman from the queued item overrides whatever SalespersonCode the
					' mapping produced.
					xData.SalesInvoiceHeader.SalespersonCode = rs2("int_salesman")

					Dim dt As System.DateTime = DateTime.Now
					Try
						Dim serializer As New XmlSerializer(GetType(SalesInvoiceList))
						Dim namespaces As New XmlSerializerNamespaces()
						namespaces.Add("", "")
						Dim text As String = ""

						Dim textWriter = New StringWriter
						Using writer As XmlTextWriterFull = New XmlTextWriterFull(textWriter)
							serializer.Serialize(writer, xData, namespaces)

							text = textWriter.ToString()
							debugData &= text
						End Using

						If isLive Then
							Dim reply As String = ""
							Try
								reply = nav.MakeRequest(str_parameter1, text, "PostSalesInvoiceXml")
								debugData &= vbNewLine & "Response:" & vbNewLine & reply & vbNewLine

							Catch ex As Exception
								Throw New Exception($"Error on web request. response: {reply} message: {ex.Message} - inner message: {ex.InnerException?.Message} - Stack trace: {ex.StackTrace}")
							End Try

							Try
								' The number parsed from the reply becomes int_documentno, which
								' the write-back stores on the preinvoice row.
								int_documentno = ParseTransactinResult(XDocument.Parse(reply), "PostSalesInvoiceResponse", 0)
							Catch ex As Exception
								log($"Error parsing response, {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}")
								Throw
							End Try

						Else
							Using fileWriter As New StreamWriter(Path.Combine(UPLOAD_FOLDER, $"Invoice-{rs2("int_writebackid").Trim()}-{dt:yyyyMMddHmmssFFFF}.xml"))

								serializer.Serialize(fileWriter, xData, namespaces)
							End Using

						End If
					Catch ex As Exception
						Throw New Exception($"Error createing files for invoice {ex.Message}", ex)
					End Try
				Catch ex As Exception
					Throw New Exception($"Error exporting invoice {ex.Message}", ex)
				End Try


			ElseIf int_objecttype = 3 Then
				Dim UPLOAD_FOLDER As String = MelroroCommon.UPLOAD_FOLDER

				' Deserialized into a typed object so that int_status can be compared numerically
				' below.
				Dim sync = Utils.CreateSyncData(Of SupplierinvoiceSyncdata)(XDocument.Parse($"<SupplierinvoiceSyncdata>{str_data}</SupplierinvoiceSyncdata>"))

				Try

					' Items with status below 2 are not exported, yet the write-back still runs:
					' supplierinvoice gets int_documentno 0 and a cleared str_exporterror, and
					' external_sync is marked completed.
					If sync.int_status >= 2 Then

						Dim nav As New Export(AddressOf log) With {.Domain = str_parameter2.Split("/")(0), .UserName = str_parameter2.Split("/")(1), .Password = str_parameter3}

						Dim xData = nav.SupplierinvoiceMapping(sync, int_writebackid, 3, 4)

						Dim dt As System.DateTime = DateTime.Now
						Try

							Dim serializer As New XmlSerializer(GetType(PurchaseInvoice))
							Dim namespaces As New XmlSerializerNamespaces()
							namespaces.Add("", "")
							Dim text As String = ""

							Dim textWriter = New StringWriter
							Using writer As XmlTextWriterFull = New XmlTextWriterFull(textWriter)
								serializer.Serialize(writer, xData, namespaces)

								text = textWriter.ToString()
								debugData &= text
							End Using

							If isLive Then
								Dim reply As String = ""
								Try
									reply = nav.MakeRequest(str_parameter1, text, "PostPurchaseInvoiceXml")
									debugData &= vbNewLine & "Response:" & vbNewLine & reply & vbNewLine
								Catch ex As Exception
									Throw New Exception($"Error on web request. response: {reply} message: {ex.Message} - inner message: {ex.InnerException?.Message} - Stack trace: {ex.StackTrace}")
								End Try

								Try
									' Unlike the other replies, this one passes the item's
									' str_updateid converted by toSQLint as the third argument.
									int_documentno = ParseTransactinResult(XDocument.Parse(reply), "PostPurchaseInvoiceResponse", toSQLint(rs2("str_updateid")))
								Catch ex As Exception
									log($"Error parsing response, {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}")
									Throw
								End Try
							Else
								Using fileWriter As New StreamWriter(Path.Combine(UPLOAD_FOLDER, $"Supplierinvoice-{rs2("int_writebackid").Trim()}-{dt:yyyyMMddHmmssFFFF}.xml"))
									serializer.Serialize(fileWriter, xData, namespaces)
								End Using

							End If

						Catch ex As Exception
							Dim err As String = $"Error createing files for supplierinvoice {ex.Message}"
							log(err)
							Throw New Exception(err, ex)
						End Try
					End If
				Catch ex As Exception
					Throw New Exception($"Error exporting supplierinvoice {ex.Message}", ex)
				End Try

			ElseIf int_objecttype = 10 Then

				Dim UPLOAD_FOLDER As String = MelroroCommon.UPLOAD_FOLDER

				Dim sync = XDocument.Parse($"<ArticleorderSyncdata>{str_data}</ArticleorderSyncdata>")

				Try

					Dim nav As New Export(AddressOf log) With {.Domain = str_parameter2.Split("/")(0), .UserName = str_parameter2.Split("/")(1), .Password = str_parameter3}

					Dim xData = nav.ArticleorderMapping(xDataSyncData)

					Dim dt As System.DateTime = DateTime.Now
					Try

						' The article order mapping result is serialized with the TimeTransaction
						' serializer and posted with the journal line action; in non-live mode its
						' file uses the Invoice- prefix.
						Dim serializer As New XmlSerializer(GetType(TimeTransaction))
						Dim namespaces As New XmlSerializerNamespaces()
						namespaces.Add("", "")
						Dim text As String = ""

						Dim textWriter = New StringWriter
						Using writer As XmlTextWriterFull = New XmlTextWriterFull(textWriter)
							serializer.Serialize(writer, xData, namespaces)

							text = textWriter.ToString()
							debugData &= text
						End Using

						If isLive Then
							Dim reply As String = ""
							Try
								reply = nav.MakeRequest(str_parameter1, text, "PostProjectJournalLineXml")
								debugData &= vbNewLine & "Response:" & vbNewLine & reply & vbNewLine
							Catch ex As Exception
								Throw New Exception($"Error on web request. response: {reply} message: {ex.Message} - inner message: {ex.InnerException?.Message} - Stack trace: {ex.StackTrace}")
							End Try

							Try
								int_documentno = ParseTransactinResult(XDocument.Parse(reply), "ProjectJournalLineAnswer", 0)
							Catch ex As Exception
								log($"Error parsing response, {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}")
								Throw
							End Try

						Else
							Using fileWriter As New StreamWriter(Path.Combine(UPLOAD_FOLDER, $"Invoice-{rs2("int_writebackid").Trim()}-{dt:yyyyMMddHmmssFFFF}.xml"))

								serializer.Serialize(fileWriter, xData, namespaces)
							End Using

						End If
					Catch ex As Exception
						Throw New Exception($"Error createing files for articleorder {ex.Message}", ex)
					End Try
				Catch ex As Exception
					Throw New Exception($"Error exporting articleorder {ex.Message}", ex)
				End Try

			End If

			' A missing write-back id skips all source-row updates; only object types 2 and 3
			' write anything back.
			If Not IsDBNull(rs2("int_writebackid")) Then

				Select Case rs2("int_objecttype")

					Case 2
						' Storing the document number and clearing str_exporterror together
						' removes the error left by an earlier failed attempt.
						query = New SqlClient.SqlCommand("update preinvoice set int_documentno = @int_documentno, str_exporterror = '' where id = @id", conn3)
						query.Parameters.AddWithValue("@int_documentno", int_documentno)
						query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
						query.ExecuteNonQuery()

					Case 3

						Dim sqlWriteBack As String = ""

						' The status is read from the raw str_data; when it is "3", status 3 is
						' stored with the document number, otherwise only the number and the
						' cleared error are written.
						If nodeContent(rs2("str_data"), "int_status", vbNullChar) = CStr(3) Then
							sqlWriteBack = "update supplierinvoice set int_status = " & 3 & ", int_documentno = @int_documentno, str_exporterror = '' where id = @id"
						Else
							sqlWriteBack = "update supplierinvoice set int_documentno = @int_documentno, str_exporterror = '' where id = @id"
						End If
						query = New SqlClient.SqlCommand(sqlWriteBack, conn3)
						query.Parameters.AddWithValue("@int_documentno", int_documentno)
						query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
						query.ExecuteNonQuery()
				End Select

			End If

			' time_completed comes from the database clock through getdate(), and the collected
			' debug text is stored with it.
			query = New SqlClient.SqlCommand("update external_sync set time_completed = getdate(), str_debugdata = @str_debugdata where id = @id", conn3)
			query.Parameters.AddWithValue("@str_debugdata", debugData)
			query.Parameters.AddWithValue("@id", id)
			query.ExecuteNonQuery()
		Catch ex As Exception

			' The error path leaves time_completed unset; str_error receives the outermost
			' message, which already contains the nested prefixes.
			query = New SqlClient.SqlCommand("update external_sync set str_error = @str_error, str_debugdata = @str_debugdata where id = @id", conn3)
			query.Parameters.AddWithValue("@str_error", ex.Message)
			query.Parameters.AddWithValue("@str_debugdata", debugData)
			query.Parameters.AddWithValue("@id", id)
			query.ExecuteNonQuery()


			' For sales invoices the failure message is also stored on the preinvoice row.
			If Not IsDBNull(rs2("int_writebackid")) And rs2("int_objecttype") = 2 Then

				log("Setting exporterror on preinvoice with id " & rs2("int_writebackid"))

				Dim qry As String = "update preinvoice set str_exporterror = @str_exporterror where id = @id"
				query = New SqlClient.SqlCommand(qry, conn3)
				query.Parameters.AddWithValue("@str_exporterror", ex.Message)
				query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
				query.ExecuteNonQuery()
			End If

			If Not IsDBNull(rs2("int_writebackid")) And rs2("int_objecttype") = 3 Then

				log("Setting exporterror and status on supplierinvoice with id " & rs2("int_writebackid"))

				' Worked cases: a row at status 2 with a document number of 0 or NULL returns to
				' 1, a row at 2 with a number stays 2, a row at 3 becomes 6, and other statuses
				' are kept.
				Dim qry As String = "update supplierinvoice set str_exporterror = @str_exporterror, int_status = (case when int_status = 2 and isnull(int_documentno, 0) = 0 then 1 when int_status = 3 then 6 else int_status end) where id = @id"
				query = New SqlClient.SqlCommand(qry, conn3)
				query.Parameters.AddWithValue("@str_exporterror", ex.Message)
				query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
				query.ExecuteNonQuery()
			End If
		End Try

	End Sub




End Module
