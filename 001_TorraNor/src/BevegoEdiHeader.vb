' Reads the header of one EDIFACT-style order message, splitting elements on "+" and components on
' ":". It supplies the buyer and supplier line tests and the header fields that the base EdiHeader
' works with. The two predicates test raw NAD lines. Parser receives lines that are already split
' into elements and fills Date, OurMarking, OrderNumber and OurRef. File lines pass through
' pre-processing unchanged.
Imports System.Globalization

Public Class BevegoEdiHeader
    Inherits MelroroEdiImport.EdiHeader

    Public Sub New()

    End Sub

    ''' <summary>
    ''' True only for a NAD line whose second element is "BY" and whose third element starts with
    ''' the test value. For example, "NAD+BY+12345::9" matches "123". The length check stops short
    ''' lines from indexing past the array.
    ''' </summary>
    Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
        Dim match = False

        If Left(line, 3) = [Enum].GetName(GetType(MelroroEdiImport.EDI), MelroroEdiImport.EDI.NAD) Then
            Dim lp = line.Split("+")
            If lp.Length >= 3 AndAlso (lp(1) = "BY" And lp(2).StartsWith(customerNumberTest)) Then
                match = True
            End If
        End If

        Return match
    End Function

    Public Overrides Sub Parser(headerLines As System.Collections.Generic.List(Of String()))
        Dim ReferencesTemp = New List(Of String)

        For Each l In headerLines

            ' l(0) is the segment tag, compared with the name of the matching EDI enum member.
            Select Case l(0)
                Case [Enum].GetName(GetType(MelroroEdiImport.EDI), MelroroEdiImport.EDI.NAD)

                    ' Buyer
                    If l(1) = "BY" Then
                    End If

                Case [Enum].GetName(GetType(MelroroEdiImport.EDI), MelroroEdiImport.EDI.DTM)

                    Dim darr = l(1).Split(":")
                    Dim date1 As DateTime

                    ' Document/message date/time (137)
                    If darr(0) = "137" And DateTime.TryParseExact(darr(1), "yyyyMMdd", Nothing, DateTimeStyles.None, date1) Then
                        [Date] = date1
                    End If


                Case [Enum].GetName(GetType(MelroroEdiImport.EDI), MelroroEdiImport.EDI.CTA)

                    If l(1) = "PD" Then
                        ' Takes the second ":" component of the third element, so every "PD"
                        ' contact is collected in the order it appears.
                        ReferencesTemp.Add(l(2).Split(":")(1))
                    End If

                Case [Enum].GetName(GetType(MelroroEdiImport.EDI), MelroroEdiImport.EDI.RFF)

                    If l(1).StartsWith("CR") Then
                        OurMarking = l(1).Split(":")(1)
                    End If

                    If l(1).StartsWith("VN") Then
                        OrderNumber = l(1).Split(":")(1)
                    End If
            End Select

        Next

        ' Two contacts named A and B give "A, B". With none, OurRef becomes an empty string.
        OurRef = Join(ReferencesTemp.ToArray, ", ")

    End Sub

    Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
        Return fileLines
    End Function

    Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean

        Dim match = False

        If Left(line, 3) = [Enum].GetName(GetType(MelroroEdiImport.EDI), MelroroEdiImport.EDI.NAD) Then
            Dim lp = line.Split("+")
            ' The name test ignores case and matches anywhere inside the fifth element.
            If lp.Length >= 5 AndAlso (lp(1) = "SU" And lp(4).ToUpper.Contains(supplierNameTest.ToUpper)) Then
                match = True
            End If
        End If

        Return match
    End Function

End Class
