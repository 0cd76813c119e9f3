''' <summary>
''' Fills an EDI order row from already split segments, where element 0 of each segment is its tag
''' and the later elements hold a qualifier and colon-separated data. Only the PIA, IMD, QTY and PRI
''' tags, matched against the EDI enum names, are read. Each of them sets one or two properties when
''' its qualifier matches, and any other tag is ignored.
''' </summary>
Public Class BevegoEdiRow
    Inherits MelroroEdiImport.EdiRow

    Sub New()
    End Sub

    Public Overrides Sub Parser(ByVal rowLines As List(Of String()))
        For Each rowLine As String() In rowLines

            Dim strLine As String = rowLine(0)


            Select Case strLine
                Case [Enum].GetName(GetType(EDI), EDI.PIA)
                    If rowLine.Length > 2 Then
                        ' Qualifier 5 selects the article number, which is kept as the part before
                        ' the first colon.
                        If rowLine(1) = "5" Then
                            Me.ArtNo = rowLine(2).Split(":")(0)
                        End If
                    End If
                Case [Enum].GetName(GetType(EDI), EDI.IMD)
                    If rowLine.Length > 3 Then
                        If rowLine(1) = "F" Then
                            Me.Description = rowLine(3).Split(":")(3)
                        End If
                    End If
                Case [Enum].GetName(GetType(EDI), EDI.QTY)
                    If rowLine.Length > 1 Then
                        ' For a segment element 21:10:PCE, Qty becomes 10 and Unit becomes PCE.
                        ' When the unit is missing, Unit keeps its earlier value.
                        If rowLine(1).StartsWith("21") Then
                            Dim subPieces As String() = rowLine(1).Split(":")
                            If subPieces.Length > 1 Then
                                Me.Qty = Trim(subPieces(1))
                            End If
                            If subPieces.Length > 2 Then
                                Me.Unit = Trim(subPieces(2))
                            End If
                        End If
                    End If
                Case [Enum].GetName(GetType(EDI), EDI.PRI)
                    If rowLine.Length > 1 Then
                        If rowLine(1).StartsWith("AAA") Then
                            Dim subPieces As String() = rowLine(1).Split(":")
                            If subPieces.Length > 1 Then
                                ' The decimal point is swapped for a comma, so AAA:12.50 gives a
                                ' Pricebuy of 12,50.
                                Me.Pricebuy = Replace(Trim(subPieces(1)), ".", ",")
                            End If
                        End If
                    End If
            End Select

        Next


    End Sub

    Public Overrides Sub Parser(rowLines As Xml.XmlNode)
        Throw New NotImplementedException()
    End Sub
End Class
