' The module's hooks into the framework's base-data and bill events (cleared by DisableRSGZScript).
Module ModRSGZ
    Public WithEvents BasicEvent As Easy.Win.EasyBase.EventHandler
    Public WithEvents BillEvent As Easy.Win.EasyBill.EventHandler

    ' Joins the module to the framework's event hubs; runs when an EasyRSGZ is made, before any connection is set.
    Public Sub Active()
        If DisableRSGZScript Then Exit Sub
        BasicEvent = EasyBase.EventHandler
        BillEvent = EasyBill.EventHandler
    End Sub
End Module
