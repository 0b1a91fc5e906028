''' <summary>
''' The vendor's web pages, opened in the browser through subExecute.
''' </summary>
Module mUrl

    Public Const PURCHASE_PAGE As String = "https://www.peldenor.example/purchase/"
    Public Const HOME_PAGE As String = "https://www.peldenor.example/"

    ''' <summary>
    ''' Opens the purchase page ("Buy now" of the licence dialog).
    ''' </summary>
    Public Sub PurchaseUrl()
        subExecute(PURCHASE_PAGE)
    End Sub

    Public Sub GotoPurchasePage()
        PurchaseUrl()
    End Sub

    Public Sub GotoHomePage()
        subExecute(HOME_PAGE)
    End Sub

End Module
