' Gives the form two menu handlers: one calls EasyOA.UnExamine for the current project and period,
' the other fills fixed Year and Month parameters and opens the gz_Month_Total report with them.
Partial Friend Class frmPayMgr
    Inherits System.Windows.Forms.Form


    Private Sub cmdOAUnExamine_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' The period is Year and Month joined as text with no separator.
        Easy.Win.OA.EasyOA.UnExamine("Sys-PayProject-" & ProjID, Year & Month)

    End Sub

    Private Sub cmdShowPayTotalReport_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim ParamColl As New Easy.Win.EasyWhere.ParameterCollection

        ' Loads the report's parameters into ParamColl; "@Year" and "@Month" are looked up only
        ' after this.
        EasyWhere.SetInitParameter("gz_Month_Total", Easy.Win.EasyWhere.ParameterTypeEnum.FixValue, ParamColl)

        ParamColl("@Year").InputValue = Year
        ParamColl("@Month").InputValue = Month

        ' Value and Descript are both set, so the report gets the filter value and its display
        ' text.
        ParamColl("@Year").Value = ParamColl("@Year").InputValue
        ParamColl("@Month").Value = ParamColl("@Month").InputValue
        ParamColl("@Year").Descript = Year
        ParamColl("@Month").Descript = Month

        EasyReport.ShowReport("gz_Month_Total", , Me, Easy.Win.EasyReport.RetrieveAfterOpenEnum.RetrieveByEasyWhere, , , , , ParamColl)
        ParamColl = Nothing
    End Sub


End Class
