' Reads a supplier-invoice QR payload, written as a flat JSON-like object, into a keyed field
' store and exposes it through string properties. Parse extracts the object text, pulls keys and
' values with two separate regexes, pairs them by position and writes them into a new instance's
' dictionary. The short-named properties read and write that dictionary directly. The str_ and
' dec_ properties derive invoice values from them, such as the F/K invoice type, unsigned credit
' amounts and dashed dates.
Imports System.Text.RegularExpressions

Namespace SupplierInvoice
Public Class SupplierinvoiceQrData
    Inherits QrData

    ''' <summary>
    ''' Seeded with all 19 field names mapped to empty strings, so every property getter returns ""
    ''' for a field the payload lacked instead of throwing KeyNotFoundException. Keys not listed
    ''' here are still added by Parse, but no property reads them.
    ''' </summary>
    Private ReadOnly _qrFields As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
        {"uqr", ""},
        {"tp", ""},
        {"cc", ""},
        {"iref", ""},
        {"cr", ""},
        {"idt", ""},
        {"ddt", ""},
        {"due", ""},
        {"cur", ""},
        {"vat", ""},
        {"vh", ""},
        {"vm", ""},
        {"vl", ""},
        {"bc", ""},
        {"cid", ""},
        {"nme", ""},
        {"adr", ""},
        {"pt", ""},
        {"acc", ""}
    }

    ''' <summary>
    ''' Each of the short-named properties below passes through to the _qrFields entry of the same
    ''' lowercase name, so values stored by Parse appear here without further mapping.
    ''' </summary>
    Public Property Uqr As String
        Get
            Return _qrFields("uqr")
        End Get
        Set(ByVal value As String)
            _qrFields("uqr") = value
        End Set
    End Property

    Public Property tp As String
        Get
            Return _qrFields("tp")
        End Get
        Set(ByVal value As String)
            _qrFields("tp") = value
        End Set
    End Property

    Public Property Cc As String
        Get
            Return _qrFields("cc")
        End Get
        Set(ByVal value As String)
            _qrFields("cc") = value
        End Set
    End Property

    Public Property Iref As String
        Get
            Return _qrFields("iref")
        End Get
        Set(ByVal value As String)
            _qrFields("iref") = value
        End Set
    End Property

    Public Property Cr As String
        Get
            Return _qrFields("cr")
        End Get
        Set(ByVal value As String)
            _qrFields("cr") = value
        End Set
    End Property

    Public Property Idt As String
        Get
            Return _qrFields("idt")
        End Get
        Set(ByVal value As String)
            _qrFields("idt") = value
        End Set
    End Property

    Public Property Ddt As String
        Get
            Return _qrFields("ddt")
        End Get
        Set(ByVal value As String)
            _qrFields("ddt") = value
        End Set
    End Property

    Public Property Due As String
        Get
            Return _qrFields("due")
        End Get
        Set(ByVal value As String)
            _qrFields("due") = value
        End Set
    End Property

    Public Property Cur As String
        Get
            Return _qrFields("cur")
        End Get
        Set(ByVal value As String)
            _qrFields("cur") = value
        End Set
    End Property


    Public Property Vat As String
        Get
            Return _qrFields("vat")
        End Get
        Set(ByVal value As String)
            _qrFields("vat") = value
        End Set
    End Property

    Public Property Vh As String
        Get
            Return _qrFields("vh")
        End Get
        Set(ByVal value As String)
            _qrFields("vh") = value
        End Set
    End Property


    Public Property Vm As String
        Get
            Return _qrFields("vm")
        End Get
        Set(ByVal value As String)
            _qrFields("vm") = value
        End Set
    End Property

    Public Property Vl As String
        Get
            Return _qrFields("vl")
        End Get
        Set(ByVal value As String)
            _qrFields("vl") = value
        End Set
    End Property

    Public Property Bc As String
        Get
            Return _qrFields("bc")
        End Get
        Set(ByVal value As String)
            _qrFields("bc") = value
        End Set
    End Property
    Public Property Cid As String
        Get
            Return _qrFields("cid")
        End Get
        Set(ByVal value As String)
            _qrFields("cid") = value
        End Set
    End Property

    Public Property Nme As String
        Get
            Return _qrFields("nme")
        End Get
        Set(ByVal value As String)
            _qrFields("nme") = value
        End Set
    End Property

    Public Property Adr As String
        Get
            Return _qrFields("adr")
        End Get
        Set(ByVal value As String)
            _qrFields("adr") = value
        End Set
    End Property

    Public Property Pt As String
        Get
            Return _qrFields("pt")
        End Get
        Set(ByVal value As String)
            _qrFields("pt") = value
        End Set
    End Property

    Public Property Acc As String
        Get
            Return _qrFields("acc")
        End Get
        Set(ByVal value As String)
            _qrFields("acc") = value
        End Set
    End Property

    ''' <summary>
    ''' The str_ properties from here on rename raw fields into invoice terms; most return the field
    ''' unchanged.
    ''' </summary>
    Public ReadOnly Property str_payment_type As String
        Get
            Return Pt
        End Get
    End Property

    Public ReadOnly Property str_account As String
        Get
            Return Acc
        End Get
    End Property

    Public ReadOnly Property str_organisation_number As String
        Get
            Return Cid
        End Get
    End Property


    ''' <summary>
    ''' Maps the tp code: "1" gives "F", "2" gives "K", and anything else, including an empty tp,
    ''' gives "". dec_total and dec_vat_amount depend on the "K" result.
    ''' </summary>
    Public ReadOnly Property str_type_of_invoice As String
        Get
            If tp = "1" Then
                Return "F"
            ElseIf tp = "2" Then
                Return "K"


            Else
                Return ""


            End If
        End Get
    End Property


    ''' <summary>
    ''' Returns text, not a number. For a "K" invoice every minus sign is stripped from Due, so
    ''' "-1250.00" becomes "1250.00"; other types return Due with its sign as given.
    ''' </summary>
    Public ReadOnly Property dec_total As String

        Get
            If str_type_of_invoice = "K" Then
                Return Replace(Due, "-", "")
            Else
                Return Due
            End If


        End Get
    End Property


    ''' <summary>
    ''' Same rule as dec_total, applied to Vat: a "K" invoice with vat "-250.00" yields "250.00".
    ''' </summary>
    Public ReadOnly Property dec_vat_amount As String

        Get
            If str_type_of_invoice = "K" Then
                Return Replace(Vat, "-", "")
            Else
                Return Vat
            End If


        End Get
    End Property


    Public ReadOnly Property str_currency_code As String
        Get
            Return Cur
        End Get
    End Property


    Public ReadOnly Property str_invoice_number As String
        Get
            Return Iref
        End Get
    End Property


    Public ReadOnly Property str_credit_number As String
        Get
            Return Cr
        End Get
    End Property


    ''' <summary>
    ''' Values shorter than 8 characters, including the default "", pass through unchanged. Longer
    ''' ones are cut into groups of four, two and two from the first 8 characters (Mid is 1-based),
    ''' so "12345678" becomes "1234-56-78" and anything past the eighth character is dropped.
    ''' </summary>
    Public ReadOnly Property str_due_date As String
        Get
            If Ddt.Length() < 8 Then
                Return Ddt
            Else


                Return Mid(Ddt, 1, 4) & "-" & Mid(Ddt, 5, 2) & "-" & Mid(Ddt, 7, 2)
            End If
        End Get
    End Property


    ''' <summary>
    ''' Applies the same 8-character reformatting as str_due_date, here to Idt.
    ''' </summary>
    Public ReadOnly Property str_invoice_date As String

        Get
            If Idt.Length() < 8 Then
                Return Idt
            Else


                Return Mid(Idt, 1, 4) & "-" & Mid(Idt, 5, 2) & "-" & Mid(Idt, 7, 2)
            End If
        End Get
    End Property


    Public ReadOnly Property str_supplier_name As String
        Get
            Return Nme
        End Get
    End Property

    ''' <summary>
    ''' Builds and returns a fresh SupplierinvoiceQrData and leaves the instance it is called on
    ''' unchanged, so callers must use the return value. It can write the new object's private
    ''' _qrFields because private access applies per class.
    ''' </summary>
    Public Overrides Function Parse(qrString As String) As QrData
        Dim parsedQrData = New SupplierinvoiceQrData()
        ' Keeps only the brace-enclosed object; the greedy .* stretches the match to the last
        ' closing brace on the line. With no match, Value is "", so both arrays are empty and
        ' every field of the result stays blank.
        qrString = Regex.Match(qrString, "\{((""\w+"":""?.*""?)[,]?)+\}").Value
        ' Key names are word characters between quotes that are directly followed by a colon.
        Dim keys = (From match As Match In Regex.Matches(qrString, """(\w+)"":") Select match.Groups(1).Value).ToArray()
        ' Yields one match per colon: a signed integer or decimal, a quoted string, or just the
        ' colon when neither fits, so true or null values become "". Each match keeps its leading
        ' colon.
        Dim values = (From match As Match In Regex.Matches(qrString, "(:-?\d+(\.\d+)?|:""[^""]*""|:)") Select match.Groups(0).Value).ToArray()

        ' Keys and values are paired only by position, so unequal counts would misalign every
        ' later pair.
        If keys.Length <> values.Length Then
            Throw New ArgumentException(String.Format("Parameter string must contain equally many keys as values, {0}", qrString))
        End If

        For i = 0 To keys.Length - 1
            ' Strips the leading colon, then the surrounding quotes: ":-12.5" gives "-12.5" and
            ' :"SEK" gives SEK.
            Dim value = values(i).Trim(":"c).Trim(""""c)
            Dim key = keys(i)
            ' The indexer adds unknown keys and overwrites duplicates, so a repeated key keeps its
            ' last value.
            parsedQrData._qrFields(key) = value
        Next

        Return parsedQrData
    End Function

End Class
End Namespace
