Imports LorriNo

Public Class LorriNoTests

    <Fact>
    Public Sub SQLExecAndGetSelect_RunThroughTheDICompany()
        ' SQLExec and GetSelect below are expected to run against the company assigned here, so
        ' this assignment comes before any query.
        SBOTools.SBOcomp = NewDiCompany("LORRINO_SQL")
        SBOTools.SQLExec("INSERT INTO OITM (ItemCode, ItemName) VALUES ('A1', 'Article 1')")
        Assert.Equal("Article 1", SBOTools.GetSelect("SELECT ItemName FROM OITM WHERE ItemCode = 'A1'"))
        ' A query that matches no row gives an empty string rather than an error.
        Assert.Equal("", SBOTools.GetSelect("SELECT ItemName FROM OITM WHERE ItemCode = 'ZZ'"))
        ' The value argument is passed already quoted ('A1'), so GetSelectFromWhere expects the
        ' caller to supply the SQL literal.
        Assert.Equal("Article 1", SBOTools.GetSelectFromWhere("ItemName", "OITM", "ItemCode", "'A1'"))
    End Sub

    <Fact>
    Public Sub CorrigeFormSizeRaisesTheMaximumToTheLastItemButTheGrid()
        Dim oGui As New SAPbouiCOM.SboGuiApi()
        oGui.Connect("test")
        Dim oApp As SAPbouiCOM.Application = oGui.GetApplication()
        ' The batch adds the form TAILLE at 200 by 100 with two items: an edit box and a 900 by
        ' 900 item of type 117.
        oApp.LoadBatchActions("<Application><forms><action type=""add""><form uid=""TAILLE"" FormType=""TAILLE"" client_width=""200"" client_height=""100""><items><action type=""add"">" &
            "<item uid=""e"" type=""" & CInt(SAPbouiCOM.BoFormItemTypes.it_EDIT) & """ left=""10"" top=""300"" width=""400"" height=""15""/>" &
            "<item uid=""g"" type=""117"" left=""0"" top=""0"" width=""900"" height=""900""/></action></items></form></action></forms></Application>")
        Dim oForm As SAPbouiCOM.Form = oApp.Forms.Item("TAILLE")
        SBOTools.UI.Forms.CorrigeFormSize(oForm)
        ' The expected maxima come from the edit item alone: 300 + 15 = 315 high and 10 + 400 =
        ' 410 wide, so the 900 by 900 item does not count toward them.
        Assert.Equal(315, oForm.MaxHeight)
        Assert.Equal(410, oForm.MaxWidth)
    End Sub
End Class
