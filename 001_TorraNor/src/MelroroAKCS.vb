''' <summary>
''' The dispatcher calls this key-cabinet handler for every row. The first commit holds nothing of
''' what it does (of the cabinet web service only the completed-event classes remain, without the
''' operations' parameters), so it acts on no resource type (see README).
''' </summary>
Module MelroroAKCS

    Public Sub syncHandlerAkcs()
    End Sub

End Module
