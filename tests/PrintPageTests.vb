''' <summary>
''' Drives PrintAdvance.aspx over HTTP through the one site and database the class fixture shares
''' across all its tests, so rows persist between tests and each test keys its data by its own
''' serials. Each test seeds rows with RunSql, requests a ReqType with its serial, and checks the
''' HTML that PrintArea returns; AddDiscount seeds the patient, bill and receipt a discount voucher
''' reads. Amounts show three decimals because the fixture's hospital row sets HospitalDecimal to 3,
''' and the user and counter come from the session.
''' </summary>
Public Class PrintPageTests
    Implements IClassFixture(Of SiteFixture)

    Private ReadOnly Site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub AdvanceReceiptPrintsEachPaymentLineWithTheTotalInWords()
        ' 1,224,567.89 plus 10,000 gives the receipt amount 1,234,567.89; add3 is blank.
        RunSql(Site.Database, "INSERT INTO advance_receipt VALUES ('A1', 'AR-001', '2026-12-01', 'P100', 'anil kumar', '45 Y', 'House 7'," &
            " 'MG Road', '', 'Kochi', 'IP200', '2026-11-30', 'dr. meera', 'Cardiology', 'B-12', 'Ward A', 'Advance for <surgery>', 1234567.89, 'cashier1');" &
            "INSERT INTO advance_payment VALUES ('A1', 'Cash', '', '', '', 1224567.89);" &
            "INSERT INTO advance_payment VALUES ('A1', 'Card', '4111', '2028-01', 'VISA', 10000);")
        Dim area As String = Site.PrintArea("?ReqType=IP_PrintBill&arslno=A1")
        ' The blank address line drops out, and the two leading spaces are part of the expected
        ' markup.
        Assert.Contains("<td colspan=""3"">  House 7,MG Road,Kochi</td>", area)
        Assert.Contains("<td>Anil Kumar</td>", area)
        Assert.Contains("<h2 style=""text-align:center;margin:0;"">City Hospital</h2>", area)
        Assert.Contains("12 Main Road, Kochi, Kerala", area)
        ' Lines are numbered from 1 in payment order; the Cash line's three empty cheque and card
        ' fields still print as cells.
        Assert.Matches("<td[^>]*>1</td>\s*<td[^>]*>Cash</td>(\s*<td[^>]*></td>){3}\s*<td[^>]*>1,224,567.890</td>", area)
        Assert.Matches("<td[^>]*>2</td>\s*<td[^>]*>Card</td>\s*<td[^>]*>4111</td>\s*<td[^>]*>2028-01</td>\s*<td[^>]*>VISA</td>\s*<td[^>]*>10,000.000</td>", area)
        Assert.Contains("Total: 1,234,567.890", area)
        ' The expected words keep the double space before "and".
        Assert.Contains("Twelve Lakh Thirty Four Thousand Five Hundred  and Sixty Seven Rupees and Eighty Nine Paise Only", area)
        Assert.Contains("Remarks: Advance for &lt;surgery&gt;</p>", area)
        Assert.Contains("Received by: cashier1", area)
        Assert.Contains("Printed by: admin", area)
        ' The receipt title-cases the counter; the petty cash voucher prints it as stored.
        Assert.Contains("Counter: Main Counter", area)
    End Sub

    <Fact>
    Public Sub PettyCashVoucherPrintsItsLinesWithTheirSumAndMarksACancelledOne()
        ' C1 is flagged cancelled and has one line; C2's two lines, 75.25 and 24.5, total 99.75.
        RunSql(Site.Database, "INSERT INTO petty_cash VALUES ('C1', 'PC-001', '2026-12-02', 'Cash', 'C', 'Stationery', 340);" &
            "INSERT INTO petty_cash VALUES ('C2', 'PC-002', '2026-12-03', 'Cash', '', 'Tea', 75.25);" &
            "INSERT INTO petty_cash VALUES ('C2', 'PC-002', '2026-12-03', 'Cash', '', 'Pens <blue>', 24.5);")
        Dim cancelled As String = Site.PrintArea("?ReqType=IP_PettyCash&pccslno=C1")
        Assert.Contains("Petty Cash Voucher (Cancelled)", cancelled)
        Assert.Contains("12 Main Road, Kochi, Kerala", cancelled)
        Assert.Contains("<td>PC-001</td><td>Date</td><td>02/12/2026 </td>", cancelled)
        Assert.Matches("<td[^>]*>1</td>\s*<td[^>]*>Stationery</td>\s*<td[^>]*>340.000</td>", cancelled)
        Assert.Contains("Total: 340.000", cancelled)
        ' A whole amount gets no currency name in its words.
        Assert.Contains("Amount in words: Three Hundred  and Forty </p>", cancelled)
        Assert.Contains("Prepared by: admin", cancelled)
        Assert.Contains("Counter: main counter", cancelled)
        Dim kept As String = Site.PrintArea("?ReqType=IP_PettyCash&pccslno=C2")
        Assert.Contains("Petty Cash Voucher </h3>", kept)
        Assert.Matches("<td[^>]*>2</td>\s*<td[^>]*>Pens &lt;blue&gt;</td>\s*<td[^>]*>24.500</td>", kept)
        Assert.Contains("Total: 99.750", kept)
        Assert.Contains("Ninety Nine Rupees and Seventy Five Paise Only", kept)
    End Sub

    ''' <summary>
    ''' Values are spliced into the SQL text, so passing NULL stores database nulls; INSERT OR
    ''' IGNORE skips the patient row when a constraint rejects it as a repeat.
    ''' </summary>
    Private Sub AddDiscount(ByVal serial As String, ByVal total As String, ByVal discount As String)
        RunSql(Site.Database, "INSERT OR IGNORE INTO patient VALUES ('P100', 'Anil Kumar', '45 Y', 'House 7', 'MG Road', '9800000000', 'IP200', 'Dr. Meera', 'ABCDE1234F');" &
            "INSERT INTO bill VALUES ('" & serial & "', 9000, 1000, 500, 7500);" &
            "INSERT INTO ip_receipt VALUES ('" & serial & "', 'P100', '2026-12-03 15:45', 'Approved <by MD>', 'DM-001', '2026-12-03', " & total & ", " & discount & ", 'cashier1');")
    End Sub

    <Fact>
    Public Sub DiscountVoucherLaysOutTheBillByTheTemplatesTable()
        AddDiscount("D1", "10000", "1000")
        Dim area As String = Site.PrintArea("?ReqType=IP_DiscountVoucher&dmcslno=D1&ircslno=D1&rctno=R-9")
        ' R-9 comes from the rctno query value; 15:45 prints as 03:45:00 PM.
        Assert.Contains("<td>R-9</td><td>Receipt Date</td><td>03/12/2026 03:45:00 PM</td>", area)
        Assert.Contains("<td>House 7,MG Road</td><td>Contact No</td><td>9800000000</td>", area)
        Assert.Contains("<td>PAN</td><td>ABCDE1234F</td>", area)
        ' The seven headings come from the template's PrintTable config.
        Assert.Matches("(<th style='width:1[45]%;color:white;text-align:left;'>(Bill No|Bill Date|Bill Amount|Discount|Patient Payable|Credit|Balance)</th>\s*){7}</tr>", area)
        ' Bill row 9000, 1000, 500, 7500 with receipt total 10000 and discount 1000 print as Bill
        ' Amount 10,000, Discount 1,000, Patient Payable 10,000, Credit 500 and Balance 2,500.
        Assert.Matches(">DM-001</td>\s*<td[^>]*>03/12/2026</td>\s*<td[^>]*> 10,000.000 </td>\s*<td[^>]*>1,000.000</td>\s*" &
            "<td[^>]*>10,000.000</td>\s*<td[^>]*>500.000</td>\s*<td[^>]*>2,500.000</td>", area)
        Assert.Contains("Remarks: Approved &lt;by MD&gt;</p>", area)
        Assert.Contains("Prepared by: cashier1", area)
        Assert.Contains("Outlet: IP Billing Counter", area)
        Assert.DoesNotContain("PrintTable", area)
    End Sub

    <Fact>
    Public Sub DiscountVoucherLeavesOutHiddenFieldsAndPrintsEmptyAmountsAsZero()
        AddDiscount("D2", "NULL", "NULL")
        Dim template As String = Path.Combine(Site.Site, "Html", "DiscountVoucher.htm")
        Dim original As String = File.ReadAllText(template)
        Try
            ' Hides Credit in this fixture's copy of the template; Finally restores it for the
            ' class's later tests.
            File.WriteAllText(template, original.Replace("Title=""Credit"" Visible=""True""", "Title=""Credit"" Visible=""False"""))
            Dim area As String = Site.PrintArea("?ReqType=IP_DiscountVoucher&dmcslno=D2&ircslno=D2&rctno=R-10")
            Assert.DoesNotContain(">Credit</th>", area)
            ' The null total and discount print as 0.000, and with Credit gone Patient Payable
            ' runs straight into Balance.
            Assert.Matches(">DM-001</td>\s*<td[^>]*>03/12/2026</td>\s*<td[^>]*> 0.000 </td>\s*<td[^>]*>0.000</td>\s*" &
                "<td[^>]*>10,000.000</td>\s*<td[^>]*>2,500.000</td>", area)
        Finally
            File.WriteAllText(template, original)
        End Try
    End Sub

    <Fact>
    Public Sub PreviewShowsTheCloseScriptForTheCaller()
        Dim html As String = Site.GetPage("?CallFrom=PB&Page=Billing")
        Assert.Contains("<span id=""spTitle"">Print Preview</span>", html)
        Assert.Contains("<input type=""button"" id=""btnDialogClose"" value=""Close"" />", html)
        ' CallFrom is written into the close script; PB sends the browser to the advance page.
        Assert.Matches("if \(\('PB'\) == 'PB'\) \{\s*window.location.replace\(""../IP/IPAdvance.aspx\?CallFrom=PB""\);", html)
        Assert.Matches("if \('Billing' != ''\) \{\s*window.history.back\(\);", html)
        Assert.Contains("var CounterName = 'main counter';", html)
        Assert.Matches("<div id=""PrintAreaDiv"" style=""display:block"">\s*</div>", html)
        Assert.Equal(HttpStatusCode.OK, Site.GetStatus("/jqueryui/js/jquery-1.9.0.js"))
    End Sub

    <Fact>
    Public Sub FailedPrintsLeaveThePrintAreaEmptyAndAreLogged()
        ' Serial X finds no rows, so the area closes empty and the error is logged with the method
        ' and request path.
        Assert.Matches("^\s*</div>", Site.PrintArea("?ReqType=IP_DiscountVoucher&dmcslno=X&ircslno=X&rctno=1"))
        Assert.Contains("Method : PrintDiscountVoucher , Exception: There is no row at position 0. Exception Path : /IP/PrintAdvance.aspx?ReqType=IP_DiscountVoucher&dmcslno=X&ircslno=X&rctno=1", Site.ErrorLog())
        AddDiscount("D3", "1", "0")
        ' A request without rctno also fails and logs its path.
        Assert.Matches("^\s*</div>", Site.PrintArea("?ReqType=IP_DiscountVoucher&dmcslno=D3&ircslno=D3"))
        Assert.Contains("Exception Path : /IP/PrintAdvance.aspx?ReqType=IP_DiscountVoucher&dmcslno=D3&ircslno=D3", Site.ErrorLog())
        ' Markup in a query value draws a server error status.
        Assert.Equal(HttpStatusCode.InternalServerError, Site.GetStatus("/IP/PrintAdvance.aspx?CallFrom=%3Cscript%3E"))
    End Sub
End Class
