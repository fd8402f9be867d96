Imports LorriNo

Public Class LorriNoTests

    <Fact>
    Public Sub SQLExecAndGetSelect_RunThroughTheDICompany()
        SBOTools.SBOcomp = NewDiCompany("LORRINO_S8")
        SBOTools.SQLExec("INSERT INTO OITM (ItemCode, ItemName) VALUES ('A1', 'Article 1')")
        Assert.Equal("Article 1", SBOTools.GetSelect("SELECT ItemName FROM OITM WHERE ItemCode = 'A1'"))
        Assert.Equal("", SBOTools.GetSelect("SELECT ItemName FROM OITM WHERE ItemCode = 'ZZ'"))
        Assert.Equal("Article 1", SBOTools.GetSelectFromWhere("ItemName", "OITM", "ItemCode", "'A1'"))
    End Sub
End Class
