''' <summary>
''' Holds the per-run settings for detail logging of a recount: a text protocol object for
''' per-document detail lines and a flag that turns that logging on.
''' </summary>
Friend Class CblvToolRecProps
    Private mobjCntProt As New CDatTxtProtocol
    Private mblnDoDetProt As Boolean
    Public ReadOnly Property CntDetailProt() As CDatTxtProtocol
        Get
            Return mobjCntProt
        End Get
    End Property
    Public Property DoDetProt() As Boolean
        Get
            Return mblnDoDetProt
        End Get
        Set(value As Boolean)
            mblnDoDetProt = value
        End Set
    End Property
End Class
