''' <summary>
''' Implements the _CMainCLASS contract with no behaviour: StartDoing and ShowDetails do nothing,
''' RpError always returns Nothing, and Parameters always reads as an empty string and discards any
''' value set.
''' </summary>
Friend Class CMainCLASS
    '
    Implements _CMainCLASS
    '
    '

    Public Sub StartDoing() Implements _CMainCLASS.StartDoing
        '
        '
    End Sub
    '
    '
    '
    Public Sub ShowDetails() Implements _CMainCLASS.ShowDetails
        '
    End Sub
    '
    '
    ReadOnly Property RpError() As CError Implements _CMainCLASS.RpError
        Get
            Return Nothing

        End Get
    End Property
    '
    '
    Public Property Parameters() As String Implements _CMainCLASS.Parameters
        Get
            Return ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    '
 
End Class
