''' <summary>
''' Checks that the receipt and petty cash prints still render when the session has no CounterName.
''' SiteWithoutCounterFixture passes that key to SiteFixture's protected constructor, which deletes
''' it from the copied web.config. The counter then prints empty while UserName still shows.
''' </summary>
Public Class SiteWithoutCounterFixture
    Inherits SiteFixture

    Public Sub New()
        MyBase.New("CounterName")
    End Sub
End Class

Public Class SessionTests
    Implements IClassFixture(Of SiteWithoutCounterFixture)

    Private ReadOnly Site As SiteFixture

    Public Sub New(ByVal site As SiteWithoutCounterFixture)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub PrintsShowWithNoCounterNameInTheSession()
        ' Only the key columns and amounts are set; every other column stays null.
        RunSql(Site.Database, "INSERT INTO advance_receipt (ARSLNO, ARN_AMOUNT) VALUES ('A1', 100);" &
            "INSERT INTO advance_payment (ARSLNO, total) VALUES ('A1', 100);" &
            "INSERT INTO petty_cash (PCCSLNO, PCD_DATE, pcc_desc, totamt) VALUES ('C1', '2026-12-02', 'Tea', 75.25);")
        Dim receipt As String = Site.PrintArea("?ReqType=IP_PrintBill&arslno=A1")
        Assert.Contains("Total: 100.000", receipt)
        Assert.Contains("Printed by: admin | Counter:  |", receipt)
        Assert.Contains("Prepared by: admin | Counter:  |", Site.PrintArea("?ReqType=IP_PettyCash&pccslno=C1"))
    End Sub
End Class
