Imports System.Linq
Imports System.Collections.Generic
Imports System.Data
Imports System.Web.UI.WebControls
Imports Cylaza.Sysatro.CAS.Domain
Imports System.IO
Imports System.Text
Imports Cylaza.Sysatro.CAS.Core

''' <summary>
''' Web page that renders one of three printable documents (an inpatient advance receipt, a petty
''' cash voucher or a discount voucher). Each one fills an HTML template from the Html folder and
''' places the result in PrintAreaDiv. The number-to-words helpers further down supply the
''' amount-in-words text.
''' </summary>
Public Class IP_PrintAdvance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each print method blanks spTitle, and PrintAreaDiv receives the finished HTML.
    ''' </summary>
    Protected WithEvents spTitle As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents PrintAreaDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Number of decimal places used by every FormatNumber call on this page. Page_Load sets it
    ''' from the hospital record before any print method runs, and the print methods depend on that
    ''' order.
    ''' </summary>
    Private decimalCount As Integer
    ''' <summary>
    ''' Shared helper used for the hospital header, for reading print table settings out of a
    ''' template, for date formatting and for error logging.
    ''' </summary>
    Private _genfun As New GenFunction


    ''' <summary>
    ''' Runs on every request. Hospital settings are read first, even on postback. The print routine
    ''' is then chosen from the ReqType value, but only on the first request. HttpRequest's indexer
    ''' searches the query string, form, cookies and server variables, so a caller may pass these
    ''' values in any of them. An unknown or missing ReqType leaves the print area empty.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim hcdto As HospitalDto
        Dim hcbll As New HospitalBLL
        Dim hccriteria As New Criteria
        ' Retrieves with empty criteria and takes the first element, so at least one hospital
        ' record must exist. This call sits outside any Try, so an empty result raises an
        ' exception that ends the request before anything is printed.
        hcdto = hcbll.Retrieve(hccriteria)(0)
        decimalCount = hcdto.HospitalDecimal
        ' Postbacks do not rebuild the document; only the initial request fills the print area.
        If (Not IsPostBack) Then
            Dim type As String = Request("ReqType")
            If (type = "IP_PrintBill") Then
                ' arslno identifies the advance receipt whose rows PrintAdvance returns.
                PrintIPAdvance(Request("arslno"))
            ElseIf (type = "IP_PettyCash") Then
                PrintPettyCash(Request("pccslno"))
            ElseIf (type = "IP_DiscountVoucher") Then
                ' The values passed here come from the same request keys that PrintDiscountVoucher
                ' also reads directly from Request, so both sources hold the same values.
                PrintDiscountVoucher(Request("dmcslno"), Request("ircslno"), Request("rctno"))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the discount voucher. It loads DiscountVoucher.htm, fills the patient, receipt and
    ''' doctor tokens, and renders the item table from column settings embedded in the template. It
    ''' then fills outlet and user, hands the HTML to the PDF generator, and shows the HTML on the
    ''' page only if generation reports no error. Any exception, including the one raised for a PDF
    ''' error, is logged here and the print area stays empty.
    ''' </summary>
    Private Sub PrintDiscountVoucher(ByVal dmcslno As String, ByVal ircslno As String, ByVal RctNo As String)
        Dim rsData As DataTable

        Dim htmlString As String = ""

        Dim objData As New IPAdmissionBLL

        Dim strbld As New StringBuilder
        Dim PanNo As String = ""
        Dim objBll As New RegistrationBLL
        Try
            spTitle.InnerText = ""
            ' Templates live in an Html folder under the application root. If the file is missing,
            ' OpenText throws FileNotFoundException, which the Catch below logs.
            Dim strpath As String = System.Web.HttpContext.Current.Server.MapPath("~") + "\Html\"
            Dim objfile As New FileInfo(strpath + "DiscountVoucher.htm")
            Dim st As StreamReader = objfile.OpenText
            ' The template is HTML-decoded before any token is replaced, so entity-encoded
            ' characters in the file become literal text and the bracketed tokens are searched in
            ' decoded form.
            htmlString = Server.HtmlDecode(st.ReadToEnd)
            st.Close()
            Dim objPrintTableList As PrintTableList
            Dim objPrintTable As PrintTable
            'Registration Information


            Dim patientdt As DataTable
            Dim patientbll As New PatientBLL
            ' The hospital header is handed to the shared helper before the record-specific tokens
            ' below are replaced.
            _genfun.HospitalInformation(htmlString)
            ' Only a Nothing table is guarded against. An empty table makes the Rows(0) reads
            ' below throw IndexOutOfRangeException, which the Catch logs and which leaves the page
            ' blank. The same first-row precondition applies to patientdt and ptpayabledt.
            rsData = objData.getirno(Request("ircslno").ToString())
            If (Not rsData Is Nothing) Then
                ' The patient lookup uses the PT_NO of the first receipt row, with "IP" and three
                ' empty strings as the remaining arguments.
                patientdt = patientbll.GetPatientById(rsData.Rows(0)("PT_NO").ToString, "IP", "", "", "")
                Dim ptpayabledt As DataTable
                ' ptpayabledt is read only by the PatPayable, Credit and Balance columns of the
                ' item table.
                ptpayabledt = objData.getbillnumber(Request("dmcslno").ToString)
                htmlString = htmlString.Replace("[Patient Id]", rsData.Rows(0)("PT_NO").ToString)
                htmlString = htmlString.Replace("[PatientName]", patientdt.Rows(0)("PTC_PTNAME").ToString())
                htmlString = htmlString.Replace("[Age]", patientdt.Rows(0)("PtAge").ToString())

                If _
                    patientdt.Rows(0)("PTC_LOADD1").ToString() <> "" And
                    patientdt.Rows(0)("PTC_LOADD2").ToString() <> "" Then
                    htmlString = htmlString.Replace("[Address]",
                                                    patientdt.Rows(0)("PTC_LOADD1").ToString() & "," &
                                                    patientdt.Rows(0)("PTC_LOADD2").ToString())
                Else
                    htmlString = htmlString.Replace("[Address]", patientdt.Rows(0)("PTC_LOADD1").ToString())
                End If
                htmlString = htmlString.Replace("[contactno]", patientdt.Rows(0)("PTC_MOBILE").ToString())
                htmlString = htmlString.Replace("[IPNo]", patientdt.Rows(0)("IP_No").ToString())
                ' The receipt number comes straight from the request and is HTML-encoded before
                ' insertion, as are the remarks below. The other patient fields are inserted as
                ' stored.
                htmlString = htmlString.Replace("[ReceiptNo]", Server.HtmlEncode(Request("rctno").ToString()))
                htmlString = htmlString.Replace("[DOCTOR]", patientdt.Rows(0)("doc_name").ToString())
                ' The extra PAN lookup runs only when the template contains the [PANCARD] token,
                ' so templates without it cost no query.
                If htmlString.IndexOf("[PANCARD]") <> -1 Then
                    PanNo = objBll.GetPANCardDetails(patientdt.Rows(0)("PT_NO").ToString)
                    htmlString = htmlString.Replace("[PANCARD]", PanNo)
                End If

                ' The receipt date round-trips through its string form. ToString and
                ' Convert.ToDateTime both use the current culture, and the output then uses a
                ' fixed 12-hour pattern with invariant AM/PM. For example, an hour of 14 prints as
                ' 02 followed by PM.
                htmlString =
                    htmlString.Replace("[ReceiptDate]",
                                       Convert.ToDateTime(rsData.Rows(0)("IRD_DATE").ToString).ToString(
                                           "dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture))
                'Table configuration
                objPrintTableList = _genfun.GetPrintTable(htmlString)

                htmlString = htmlString.Replace("[REMARKS]", Server.HtmlEncode(rsData.Rows(0)("IRC_DESC").ToString))

                ' Column settings for the [item List] token come from the print table parsed out
                ' of the template. The order of Fields sets the column order. A field with Visible
                ' false is skipped in both header and body, so the cells stay aligned.
                objPrintTable = objPrintTableList.GetPrintTable("[item List]")
                strbld.AppendLine("<table id='tblproList'  cellspacing='0' cellpadding='2' style='" & objPrintTable.TableStyle & "'>")

                strbld.AppendLine("<thead>")
                strbld.AppendLine("      <tr style='" & objPrintTable.HeaderRowStyle & "' >")

                For Each objProdetailField As PrintField In objPrintTable.Fields
                    If objProdetailField.Visible = True Then
                        ' The field's own style is written before the table default. In an inline
                        ' style the later declaration wins, so a property set in both places takes
                        ' the table default value.
                        strbld.AppendLine("<th style='" & objProdetailField.HeaderStyle & objPrintTable.HeaderDefaultCellStyle & "'>" & objProdetailField.Title & "</th>")
                    End If
                Next
                strbld.AppendLine("      </tr>")
                strbld.AppendLine("     </thead>")
                strbld.AppendLine("     <tbody >")
                ' One body row is written per receipt row, but every cell below reads Rows(0) of
                ' rsData or ptpayabledt rather than dr. With three receipt rows, the table
                ' therefore shows three identical lines holding the first record's values.
                For Each dr As DataRow In rsData.Select
                    strbld.AppendLine("<tr style='" & objPrintTable.ItemRowStyle & "' >")
                    For Each objProdetailField As PrintField In objPrintTable.Fields
                        If objProdetailField.Visible = True Then
                            ' A visible field whose Id matches none of these cases gets a header
                            ' cell but no body cell in that row.
                            Select Case objProdetailField.Id
                                Case "BillNo"
                                    strbld.AppendLine("<td style='" & objProdetailField.ItemStyle & objPrintTable.ItemDefaultCellStyle & "'>" & rsData.Rows(0)("DM_NO").ToString() & "</td>")
                                Case "Billdate"
                                    strbld.AppendLine("<td style='" & objProdetailField.ItemStyle & objPrintTable.ItemDefaultCellStyle & "'>" & _genfun.GetDateString(rsData.Rows(0)("Billdate"), "dd/MM/yyyy") & "</td>")
                                Case "BillAmount"
                                    ' A null total prints as zero with the configured decimals,
                                    ' for example "0.00" when decimalCount is 2. The Discount case
                                    ' below follows the same rule.
                                    If (Not IsDBNull(rsData.Rows(0)("IRN_TOTAL"))) Then
                                        strbld.AppendLine("<td style='" & objProdetailField.ItemStyle & objPrintTable.ItemDefaultCellStyle & "'> " & FormatNumber(rsData.Rows(0)("IRN_TOTAL"), decimalCount) & " </td>")
                                    Else
                                        strbld.AppendLine("<td style='" & objProdetailField.ItemStyle & objPrintTable.ItemDefaultCellStyle & "'> " & FormatNumber(0, decimalCount) & " </td>")
                                    End If
                                Case "Discount"
                                    If (Not IsDBNull(rsData.Rows(0)("IRN_DISCOUNT"))) Then
                                        strbld.AppendLine("<td style='" & objProdetailField.ItemStyle & objPrintTable.ItemDefaultCellStyle & "'>" & FormatNumber(rsData.Rows(0)("IRN_DISCOUNT"), decimalCount) & "</td>")
                                    Else
                                        strbld.AppendLine("<td style='" & objProdetailField.ItemStyle & objPrintTable.ItemDefaultCellStyle & "'>" & FormatNumber(0, decimalCount) & "</td>")
                                    End If
                                Case "PatPayable"
                                    Dim patpayable As String = (Math.Round(Convert.ToDouble(ptpayabledt.Rows(0)("DMN_finalPTPAYABLE")) + Convert.ToDouble(ptpayabledt.Rows(0)("ADVCH")), 2)).ToString("0.00")
                                    strbld.AppendLine("<td style='" & objProdetailField.ItemStyle & objPrintTable.ItemDefaultCellStyle & "'>" & FormatNumber(patpayable, decimalCount) & "</td>")

                                Case "Credit"
                                    ' Credit is converted to a string before formatting. A null
                                    ' DMN_CREDIT therefore becomes an empty string that
                                    ' FormatNumber cannot convert, and the resulting exception
                                    ' aborts the voucher.
                                    strbld.AppendLine("<td style='" & objProdetailField.ItemStyle & objPrintTable.ItemDefaultCellStyle & "'>" & FormatNumber(ptpayabledt.Rows(0)("DMN_CREDIT").ToString, decimalCount) & "</td>")

                                Case "Balance"
                                    ' Balance rounds each of the three amounts to 2 places before
                                    ' adding and subtracting, so it can differ from rounding the
                                    ' final result. With final payable 0.125, ADVCH 0.125 and
                                    ' nothing received, each rounds to 0.12 and the balance is
                                    ' 0.24, not 0.25. With whole values, 1000 + 500 - 1200 gives
                                    ' 300. The Decimal result is implicitly converted to a String,
                                    ' then parsed back by FormatNumber.
                                    Dim balance As String = ((Math.Round(Convert.ToDecimal(ptpayabledt.Rows(0)("DMN_finalPTPAYABLE").ToString), 2)) + (Math.Round(Convert.ToDecimal(ptpayabledt.Rows(0)("ADVCH").ToString), 2)) - (Math.Round(Convert.ToDecimal(ptpayabledt.Rows(0)("DMN_RECVD").ToString), 2)))
                                    strbld.AppendLine("<td style='" & objProdetailField.ItemStyle & objPrintTable.ItemDefaultCellStyle & "'>" & FormatNumber(balance, decimalCount) & "</td>")

                            End Select
                        End If
                    Next
                    strbld.AppendLine("</tr>")
                Next
                strbld.AppendLine("        </tbody>")
                strbld.AppendLine("</table>")
                ' Replace swaps every occurrence of the token, so a template that repeats [item
                ' List] gets the same table in each place.
                htmlString = htmlString.Replace("[item List]", strbld.ToString())

                '-------Outlet-----

                Dim outletdt As DataTable
                Dim OutletCode As String = ""
                Dim outletbll As New InPatientBLL
                ' The outlet comes from the session's HoCode. When no row is found, OutletCode
                ' stays empty and is still passed to GetOutlet, whose result fills [outlet].
                outletdt = outletbll.GetOutletIp(Session("HoCode"))
                If (outletdt.Rows.Count > 0) Then
                    OutletCode = outletdt.Rows(0)("OU_CODE").ToString
                End If
                Dim OutletName As String = New BillingBLL().GetOutlet(OutletCode)
                htmlString = htmlString.Replace("[outlet]", OutletName)
                ' The [user] value is the alias stored on the first receipt row, not the signed-in
                ' user.
                htmlString = htmlString.Replace("[user]", rsData.Rows(0)("USC_ALIAS").ToString())

                'Report generation
                Dim objPdfGenerator As New Cylaza.Sysatro.PdfGenerator.PDFGenerator()
                ' Every discount voucher PDF is produced under this one fixed file name.
                Dim fsName As String = "DiscountVoucherPrint.pdf"

                'Set the html string
                objPdfGenerator.SourceHtmlString = htmlString


                ' After generation, a non-empty ErrorString is the only failure signal checked.
                ' ErrorString must not be Nothing; otherwise reading its Length throws and the
                ' Catch logs that exception instead.
                objPdfGenerator.GenerateAndDownloadPdf(fsName, False, False)
                If (objPdfGenerator.ErrorString.Length > 0) Then
                    If (objPdfGenerator.DebugMode) Then
                        Dim fs As FileStream = Nothing
                        ' The log file name uses a 12-hour clock with no AM/PM marker. Failures at
                        ' the same clock time in the morning and evening therefore map to the same
                        ' file, and the second is appended to it. The folder is one level above
                        ' this page's folder.
                        Dim Errorfilename As String = Server.MapPath("../Errorlog/") & "DiscountVoucher_" & DateTime.Now.ToString("dd-MM-yyyy hh-mm-ss") & ".html"
                        If System.IO.File.Exists(Errorfilename) = False Then
                            fs = System.IO.File.Create(Errorfilename)
                        Else
                            fs = System.IO.File.Open(Errorfilename, FileMode.Append)
                        End If
                        Dim srr As StreamWriter = New StreamWriter(fs)
                        srr.Write(htmlString)
                        srr.Close()
                        fs.Dispose()
                    End If
                    ' The Catch of this same method catches this exception, so a PDF failure ends
                    ' as a log entry and the HTML is never shown.
                    Throw (New System.Exception(objPdfGenerator.ErrorString))
                End If
                ' Reached only when the generator reported no error.
                PrintAreaDiv.InnerHtml = htmlString
            End If
        Catch ex As Exception
            ' Errors are logged with the method name, message and raw URL, and are not rethrown. A
            ' failed print therefore reaches the user only as an empty print area.
            _genfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the inpatient advance receipt. It loads IPAdvance.htm and fills the hospital address,
    ''' patient and admission tokens from the first returned row. It then writes one payment line
    ''' per row with fixed styling and adds totals, print details and the amount in words. No return
    ''' value is assigned, so callers receive Nothing; Page_Load ignores it.
    ''' </summary>
    Public Function PrintIPAdvance(ByVal arslno As String) As Object
        Dim objDt As DataTable
        Dim hccriteria As Criteria
        Dim htmlString As String = ""
        Dim hcbll As HospitalBLL
        Dim hcdto As HospitalDto
        Dim i As Integer = 0
        Dim objData As New IPAdmissionBLL
        Dim strbld As New StringBuilder

        hcbll = New HospitalBLL()
        hccriteria = New Criteria()

        ' The hospital record is fetched again here, outside the Try. As in Page_Load, an empty
        ' hospital table throws before the template is read.
        hcdto = hcbll.Retrieve(hccriteria)(0)
        Try
            spTitle.InnerText = ""
            Dim strpath As String = Server.MapPath("~") & "\Html\"
            Dim objfile As New FileInfo(strpath & "IPAdvance.htm")
            Dim st As StreamReader = objfile.OpenText
            htmlString = Server.HtmlDecode(st.ReadToEnd)
            st.Close()

            Dim HosAddress As String = ""

            ' Each row drives one payment line. The patient, admission, remark and total tokens
            ' read only the first row, so those columns are expected to repeat across rows. With
            ' no rows, nothing is rendered and no error is logged.
            objDt = objData.PrintAdvance(arslno)

            If (objDt.Rows.Count > 0) Then

                htmlString = htmlString.Replace("[Hospital Name]", hcdto.HospitalName.ToString())

                ' VB string comparison treats a Nothing String as equal to "", so a Nothing
                ' address part fails the <> "" test and is skipped. And evaluates both sides,
                ' which changes nothing here.
                If (Not IsDBNull(hcdto.HospitalAddress1) And hcdto.HospitalAddress1 <> "") Then
                    HosAddress = hcdto.HospitalAddress1

                End If
                If (Not IsDBNull(hcdto.HospitalAddress2) And hcdto.HospitalAddress2 <> "") Then


                    ' Non-empty parts are joined with ", ". Because of the trimmed-length test, a
                    ' part holding only spaces is overwritten by the next part instead of being
                    ' followed by a separator. For parts "X", "", "Y", "" the result is "X, Y".
                    If (HosAddress.Trim.Length > 0) Then
                        HosAddress = HosAddress + ", " + hcdto.HospitalAddress2
                    Else
                        HosAddress = hcdto.HospitalAddress2
                    End If
                End If

                If (Not IsDBNull(hcdto.HospitalAddress3) And hcdto.HospitalAddress3 <> "") Then

                    If (HosAddress.Trim.Length > 0) Then
                        HosAddress = HosAddress + ", " + hcdto.HospitalAddress3
                    Else
                        HosAddress = hcdto.HospitalAddress3
                    End If

                End If

                If (Not IsDBNull(hcdto.HospitalAddress4) And hcdto.HospitalAddress4 <> "") Then

                    If (HosAddress.Trim.Length > 0) Then
                        HosAddress = HosAddress + ", " + hcdto.HospitalAddress4
                    Else
                        HosAddress = hcdto.HospitalAddress4
                    End If

                End If

                htmlString = htmlString.Replace("[HospitalAddress]", HosAddress)

                htmlString = htmlString.Replace("[Patient Id]", objDt.Rows(0)("PT_NO").ToString)
                ' StrConv ProperCase capitalises the first letter of each word and lowercases the
                ' rest, so "ABC DEF" becomes "Abc Def". The doctor name below is treated the same
                ' way.
                htmlString = htmlString.Replace("[PatientName]", StrConv(objDt.Rows(0)("PTC_NAME").ToString(), VbStrConv.ProperCase))
                htmlString = htmlString.Replace("[Age]", objDt.Rows(0)("Age").ToString())

                Dim address As String = ""
                ' Each non-empty part is followed by a comma, and parts two to four also put a
                ' space in front of the whole address built so far. For add1 "P", add2 "Q", add3
                ' empty and add4 "R", the steps give "P,", then " P,Q,", then "  P,Q,R". When add4
                ' is empty, the address ends with a comma.
                If (objDt.Rows(0)("add1").ToString() <> "") Then
                    address = objDt.Rows(0)("add1").ToString() & ","

                End If
                If (objDt.Rows(0)("add2").ToString() <> "") Then
                    address = " " & address & objDt.Rows(0)("add2").ToString() & ","
                End If
                If (objDt.Rows(0)("add3").ToString() <> "") Then
                    address = " " & address & objDt.Rows(0)("add3").ToString() & ","
                End If
                If (objDt.Rows(0)("add4").ToString() <> "") Then
                    address = " " & address & objDt.Rows(0)("add4").ToString()
                End If

                htmlString = htmlString.Replace("[Address]", address)
                htmlString = htmlString.Replace("[Advance No]", objDt.Rows(0)("AR_no").ToString())

                htmlString = htmlString.Replace("[Doctor]", StrConv(objDt.Rows(0)("DOC_NAME").ToString(), VbStrConv.ProperCase))
                htmlString = htmlString.Replace("[Department]", objDt.Rows(0)("DPC_DESC").ToString())
                htmlString = htmlString.Replace("[Bed]", objDt.Rows(0)("BDC_NO").ToString())
                htmlString = htmlString.Replace("[Ward]", objDt.Rows(0)("NSC_DESC").ToString())
                ' Admission and advance dates are inserted through the default string conversion
                ' of the column value, so their format follows the current culture, unlike the
                ' fixed pattern in the discount voucher.
                htmlString = htmlString.Replace("[Admitted Date]", objDt.Rows(0)("IPD_DATE").ToString())
                htmlString = htmlString.Replace("[Advance Date]", objDt.Rows(0)("ARD_DATE").ToString())
                htmlString = htmlString.Replace("[IPNo]", objDt.Rows(0)("IP_NO").ToString())


                ' Unlike the discount voucher, this table's columns and styles are fixed in code
                ' rather than read from the template.
                strbld.AppendLine("        <table id='tblproList' style='width:100%;'>")
                strbld.AppendLine("    <thead>")
                strbld.AppendLine("      <tr style='background-color :#4FCDFF ;height:5px;' >")
                strbld.AppendLine("        <th align='left' style='width:5%;color:white;'>Sl#</th>")
                strbld.AppendLine("        <th  align='left' style='width:15%;color:white;'>Payment Mode</th>")
                strbld.AppendLine("        <th  align='left' style='width:25%;color:white;'>Card/Cheq./Ref No.</th>")
                strbld.AppendLine("        <th  align='left' style='width:25%;color:white;'>Exp./Cheq./Transfer Date</th>")
                strbld.AppendLine("        <th  align='left' style='width:15%;color:white;'>Card Name</th>")
                strbld.AppendLine("        <th  align='right' style='width:15%;color:white;'> Amount</th>")
                strbld.AppendLine("      </tr>")
                strbld.AppendLine("     </thead>")
                strbld.AppendLine("     <tbody >")


                ' i numbers the payment lines from 1, in the order Select returns them.
                For Each dr As DataRow In objDt.Select
                    i += 1
                    strbld.AppendLine("<tr>")
                    strbld.AppendLine("<td style='width:5%;text-align:left;'>" & i & "</td>")
                    strbld.AppendLine("<td style='width:15%;text-align:left;'>" & dr("cashtype") & "</td>")
                    strbld.AppendLine("<td style='width:25%;text-align:left;'>" & dr("ARC_CHEQUNO") & "</td>")
                    strbld.AppendLine("<td style='width:25%;text-align:left;'>" & dr("ARC_CHEQDATE") & "</td>")
                    strbld.AppendLine("<td style='width:15%;text-align:left;'>" & dr("ARC_CARDNAME") & "</td>")
                    strbld.AppendLine("<td style='width:15%;text-align:right;'>" & FormatNumber(IIf(Convert.ToDouble(dr("total")) <> 0, Convert.ToDouble(dr("total").ToString), 0), decimalCount) & "</td>")

                    strbld.AppendLine("</tr>")

                Next

                strbld.AppendLine("        </tbody></table>")
                htmlString = htmlString.Replace("[item List]", strbld.ToString())
                htmlString = htmlString.Replace("[Remarks]", Server.HtmlEncode(objDt.Rows(0)("ARC_DESCRIPTION").ToString()))
                ' The total is the header-level ARN_AMOUNT of the first row, not a sum of the
                ' payment lines shown above.
                htmlString = htmlString.Replace("[Total]", FormatNumber(IIf(Convert.ToDouble(objDt.Rows(0)("ARN_AMOUNT").ToString) <> 0, objDt.Rows(0)("ARN_AMOUNT").ToString, 0), decimalCount))

                ' The date value is turned into text by VB's Date-to-String conversion, which
                ' omits a midnight time, so only the current culture's short date is printed.
                htmlString = htmlString.Replace("[PrintDate]", DateTime.Today())
                ' ToString fails if UserName is missing from the session, which aborts the
                ' receipt. The counter name below uses Convert.ToString instead, which yields an
                ' empty string for a missing value.
                htmlString = htmlString.Replace("[UserName]", Session("UserName").ToString())
                htmlString = htmlString.Replace("[counter]", StrConv(Convert.ToString(Session("CounterName")), VbStrConv.ProperCase))
                htmlString = htmlString.Replace("[user]", objDt.Rows(0)("USC_ALIAS").ToString)
                ' IIf returns either the amount string or 0 as an Object, which is implicitly
                ' converted to Decimal for NumberToWords using the current culture.
                Dim amt = NumberToWords(IIf(Convert.ToDouble(objDt.Rows(0)("ARN_AMOUNT").ToString) <> 0, objDt.Rows(0)("ARN_AMOUNT").ToString, 0))
                htmlString = htmlString.Replace("[rupees]", amt)
                PrintAreaDiv.InnerHtml = htmlString
            End If
        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
        End Try


    End Function
    ''' <summary>
    ''' Builds the petty cash voucher from OPPettyCash.htm. Header tokens come from the first row,
    ''' and each row becomes a numbered description-and-amount line. The total and its words come
    ''' from the sum of all rows. Errors are logged and leave the print area empty.
    ''' </summary>
    Private Sub PrintPettyCash(ByVal pccslno As String)
        Dim objDt As DataTable
        Dim htmlString As String = ""
        Dim i As Integer = 0
        Dim objData As New IPPettyCashBLL
        Dim strbld As New StringBuilder

        Try
            spTitle.InnerText = ""
            Dim strpath As String = System.Web.HttpContext.Current.Server.MapPath("~") + "\Html\"
            Dim objfile As New FileInfo(strpath + "OPPettyCash.htm")
            Dim st As StreamReader = objfile.OpenText
            htmlString = Server.HtmlDecode(st.ReadToEnd)
            st.Close()
            _genfun.HospitalInformation(htmlString)

            ' With no rows, nothing after this is rendered and no error is logged.
            objDt = objData.PettyCashPrint(pccslno)

            If (objDt.Rows.Count > 0) Then

                htmlString = htmlString.Replace("[pettycashno]", objDt.Rows(0)("PC_NO").ToString)

                htmlString = htmlString.Replace("[date]", _genfun.GetDateString(CDate(objDt.Rows(0)("PCD_DATE")), "dd/MM/yyy "))
                htmlString = htmlString.Replace("[Ptype]", objDt.Rows(0)("cashtype").ToString)
                ' A cancel flag of exactly "C" adds "(Cancelled)" to the voucher. Any other value,
                ' including null, leaves the token empty.
                htmlString = htmlString.Replace("[Cancel]", IIf(objDt.Rows(0)("PCC_CANCEL").ToString = "C", "(Cancelled)", ""))

                'Table configuration
                strbld.AppendLine("        <table id='tblproList' style='width:80%;margin-left: 8%;'>")
                strbld.AppendLine("    <thead>")
                strbld.AppendLine("      <tr style='background-color :#4FCDFF ;height:20px;' >")
                strbld.AppendLine("        <th align='left' style='width:2px;color:white;padding-top: .5em; padding-bottom: .5em;'>Sl#</th>")
                strbld.AppendLine("        <th  align='left' style='width:5px;color:white;;padding-top: .5em; padding-bottom: .5em;'>Description</th>")
                strbld.AppendLine("        <th  align='right' style='width:3px;color:white;;padding-top: .5em; padding-bottom: .5em;'> Amount</th>")
                strbld.AppendLine("      </tr>")
                strbld.AppendLine("     </thead>")
                strbld.AppendLine("     <tbody >")


                For Each dr As DataRow In objDt.Select
                    i += 1
                    strbld.AppendLine("<tr>")
                    strbld.AppendLine("<td style='width:2px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & i & "</td>")
                    ' Descriptions are HTML-encoded, so markup typed into a description prints as
                    ' text.
                    strbld.AppendLine("<td style='width:5px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & Server.HtmlEncode(dr("pcc_desc").ToString) & "</td>")
                    strbld.AppendLine("<td style='width:3px;text-align:right;padding-top: .5em; padding-bottom: .5em;'>" & FormatNumber(IIf(Convert.ToDouble(dr("totamt")) <> 0, Convert.ToDouble(dr("totamt").ToString), 0), decimalCount) & "</td>")
                    strbld.AppendLine("</tr>")
                Next

                strbld.AppendLine("        </tbody></table>")
                htmlString = htmlString.Replace("[item List]", strbld.ToString())
                Dim totamt As Object = objDt.Compute("SUM(totamt)", "")
                ' Unlike the advance receipt, this total is the sum of the lines shown. For
                ' example, lines of 150 and 75.5 give 225.50 with two decimals.
                htmlString = htmlString.Replace("[Total]", FormatNumber(IIf(Convert.ToDouble(totamt.ToString) <> 0, totamt.ToString, 0), decimalCount))

                htmlString = htmlString.Replace("[PrintDate]", DateTime.Today())
                ' Here [user] is the signed-in user name from the session. The advance receipt
                ' instead fills [UserName] from the session and [user] from the record.
                htmlString = htmlString.Replace("[user]", Session("UserName").ToString())
                htmlString = htmlString.Replace("[counter]", Convert.ToString(Session("CounterName")))
                Dim amt As String
                amt = NumberToWords(IIf(Convert.ToDouble(totamt.ToString) <> 0, totamt.ToString, 0))
                htmlString = htmlString.Replace("[rupees]", amt)
                PrintAreaDiv.InnerHtml = htmlString
            End If

        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
        End Try


    End Sub
    ''' <summary>
    ''' Spells a whole number in words according to its digit count. Each count has its own branch
    ''' that reads fixed digit positions with Mid. A pair of 20 or more becomes a tens word plus a
    ''' units word, a pair from 1 to 19 becomes a single word, and each non-zero part is followed by
    ''' a place word. For 1234567 the parts are 12, 34, 5 and 67, giving "Twelve Lakh Thirty Four
    ''' Thousand Five Hundred Sixty Seven Rupees only ".
    ''' </summary>
    Public Function GetInWords(ByVal num As Long) As String
        ' With On Error Resume Next, a runtime error in any statement is skipped and execution
        ' continues with the next statement. The function then returns whatever text was built
        ' rather than raising the error.
        On Error Resume Next
        ' The TextBox only holds the digit string; no control is added to the page.
        Dim txt As New TextBox
        Dim strtxt As String
        Dim x As Long
        strtxt = ""
        txt.Text = num.ToString()
        ' Numbers longer than 11 digits are split. Everything except the last nine digits is
        ' spelled by GetSubInWords, and the last nine digits, with leading zeros kept, then fall
        ' into the 9-digit branch below. For 123456789012, 123 becomes "One Hundred Twenty Three
        ' Billions And ", and 456789012 continues with "Forty Five Crores Sixty Seven Lakhs Eighty
        ' Nine Thousand Twelve Rupees only ".
        If Len(txt.Text) > 11 Then
            strtxt = GetSubInWords(CLng(Mid(txt.Text, 1, Len(txt.Text) - 9)))
            txt.Text = Mid(txt.Text, Len(txt.Text) - 9 + 1, 9)
        End If
        ' These length tests are separate Ifs, but the digit string has only one length, so
        ' exactly one branch runs for it.
        If Len(txt.Text) = 11 Then
            x = CLng(Mid(txt.Text, 1, 2))
            ' The x >= 20 path writes the tens word, a space and the units word. An exact multiple
            ' of ten such as 30 therefore leaves an extra space before the place word ("Thirty
            ' Billion").
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Billion "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Billion "
            End If
            x = CLng(Mid(txt.Text, 3, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Crores "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Crores "
            End If
            x = CLng(Mid(txt.Text, 5, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakhs "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakhs "
            End If
            x = CLng(Mid(txt.Text, 7, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            ' A single-digit position can never reach 20, so only the 1-to-9 path applies to the
            ' hundreds digit.
            x = CLng(Mid(txt.Text, 9, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 10, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            ' Every branch ends with " Rupees only ", even when all parts were zero. So 0 gives "
            ' Rupees only ". A negative number such as -5 has a two-character string whose value
            ' is not above zero, so it gives the same text.
            strtxt = strtxt & " Rupees only "
        End If
        If Len(txt.Text) = 10 Then
            x = CLng(Mid(txt.Text, 1, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Billion "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Billion "
            End If
            x = CLng(Mid(txt.Text, 2, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Crores "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Crores "
            End If
            x = CLng(Mid(txt.Text, 4, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakhs "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakhs "
            End If
            x = CLng(Mid(txt.Text, 6, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 8, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 9, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Rupees only "
        End If
        If Len(txt.Text) = 9 Then
            x = CLng(Mid(txt.Text, 1, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Crores "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Crores "
            End If
            x = CLng(Mid(txt.Text, 3, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakhs "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakhs "
            End If
            x = CLng(Mid(txt.Text, 5, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 7, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 8, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Rupees only "
        End If
        If Len(txt.Text) = 8 Then
            x = CLng(Mid(txt.Text, 1, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Crores "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Crores "
            End If
            x = CLng(Mid(txt.Text, 2, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                ' The 8-digit branch and shorter ones use "Lakh", while the 9-digit and longer
                ' ones use "Lakhs"; each branch writes its own word as shown.
                strtxt = strtxt & " Lakh "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakh "
            End If
            x = CLng(Mid(txt.Text, 4, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 6, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 7, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Rupees only "
        End If
        If Len(txt.Text) = 7 Then
            x = CLng(Mid(txt.Text, 1, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakh "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakh "
            End If
            x = CLng(Mid(txt.Text, 3, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 5, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 6, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Rupees only "
        End If
        If Len(txt.Text) = 6 Then
            x = CLng(Mid(txt.Text, 1, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakh "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakh "
            End If
            x = CLng(Mid(txt.Text, 2, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 4, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 5, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Rupees only "
        End If
        If Len(txt.Text) = 5 Then
            x = CLng(Mid(txt.Text, 1, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 3, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 4, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Rupees only "
        End If
        If Len(txt.Text) = 4 Then
            x = CLng(Mid(txt.Text, 1, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 2, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 3, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Rupees only "
        End If
        If Len(txt.Text) = 3 Then
            x = CLng(Mid(txt.Text, 1, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 2, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Rupees only "
        End If
        If Len(txt.Text) = 2 Or Len(txt.Text) = 1 Then
            x = CLng(Mid(txt.Text, 1, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Rupees only "
        End If
        If Len(txt.Text) = 0 Then
            strtxt = ""
        End If
        Return strtxt
    End Function

    ''' <summary>
    ''' Maps 0 to 19 to their words; 0 and any value outside that range give an empty string.
    ''' GetInWords and GetSubInWords use it for the units digit after a tens word and for whole
    ''' values below 20.
    ''' </summary>
    Public Function GetTens(ByVal num As Integer) As String
        Dim result As String

        On Error Resume Next

        Select Case num
            Case 0
                result = ""
            Case 1
                result = "One"
            Case 2
                result = "Two"
            Case 3
                result = "Three"
            Case 4
                result = "Four"
            Case 5
                result = "Five"
            Case 6
                result = "Six"
            Case 7
                result = "Seven"
            Case 8
                result = "Eight"
            Case 9
                result = "Nine"
            Case 10
                result = "Ten"
            Case 11
                result = "Eleven"
            Case 12
                result = "Twelve"
            Case 13
                result = "Thirteen"
            Case 14
                result = "Fourteen"
            Case 15
                result = "Fifteen"
            Case 16
                result = "Sixteen"
            Case 17
                result = "Seventeen"
            Case 18
                result = "Eighteen"
            Case 19
                result = "Nineteen"
            Case Else
                result = ""
        End Select
        Return result

    End Function

    '---------------------------------------------------------------------
    ' To get twenty, thirty,.........
    '----------------------------------------------------------------------
    Public Function GetTwenty(ByVal num As Integer) As String
        ' Maps a tens digit to its word. The callers pass only x \ 10 for x from 20 to 99, so only
        ' the 2-to-9 cases are reached from them.
        Dim result As String

        On Error Resume Next

        Select Case num
            Case 0
                result = ""
            Case 1
                result = "One"
            Case 2
                result = "Twenty"
            Case 3
                result = "Thirty"
            Case 4
                result = "Forty"
            Case 5
                result = "Fifty"
            Case 6
                result = "Sixty"
            Case 7
                result = "Seventy"
            Case 8
                result = "Eighty"
            Case 9
                result = "Ninety"
            Case Else
                result = ""
        End Select

        Return result

    End Function

    ''' <summary>
    ''' Uses the same digit-position spelling as GetInWords, but each branch ends with " Billions
    ''' And " instead of " Rupees only ". GetInWords uses it for the leading digits of numbers
    ''' longer than 11 digits and then continues with the remaining nine.
    ''' </summary>
    Public Function GetSubInWords(ByVal num As Long) As String
        On Error Resume Next
        Dim txt As New TextBox
        Dim strtxt As String
        Dim x As Long
        strtxt = ""
        txt.Text = num.ToString()

        If Len(txt.Text) = 11 Then
            x = CLng(Mid(txt.Text, 1, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Billion "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Billion "
            End If
            x = CLng(Mid(txt.Text, 3, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Crores "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Crores "
            End If
            x = CLng(Mid(txt.Text, 5, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakhs "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakhs "
            End If
            x = CLng(Mid(txt.Text, 7, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 9, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 10, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            ' This suffix is added even when the leading part spells as nothing.
            strtxt = strtxt & " Billions And "
        End If
        If Len(txt.Text) = 10 Then
            x = CLng(Mid(txt.Text, 1, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Billion "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Billion "
            End If
            x = CLng(Mid(txt.Text, 2, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Crores "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Crores "
            End If
            x = CLng(Mid(txt.Text, 4, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakhs "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakhs "
            End If
            x = CLng(Mid(txt.Text, 6, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 8, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 9, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Billions And "
        End If
        If Len(txt.Text) = 9 Then
            x = CLng(Mid(txt.Text, 1, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Crores "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Crores "
            End If
            x = CLng(Mid(txt.Text, 3, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakhs "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakhs "
            End If
            x = CLng(Mid(txt.Text, 5, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 7, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 8, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Billions And "
        End If
        If Len(txt.Text) = 8 Then
            x = CLng(Mid(txt.Text, 1, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Crores "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Crores "
            End If
            x = CLng(Mid(txt.Text, 2, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakh "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakh "
            End If
            x = CLng(Mid(txt.Text, 4, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 6, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 7, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Billions And "
        End If
        If Len(txt.Text) = 7 Then
            x = CLng(Mid(txt.Text, 1, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakh "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakh "
            End If
            x = CLng(Mid(txt.Text, 3, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 5, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 6, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Billions And "
        End If
        If Len(txt.Text) = 6 Then
            x = CLng(Mid(txt.Text, 1, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Lakh "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Lakh "
            End If
            x = CLng(Mid(txt.Text, 2, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 4, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 5, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Billions And "
        End If
        If Len(txt.Text) = 5 Then
            x = CLng(Mid(txt.Text, 1, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 3, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 4, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Billions And "
        End If
        If Len(txt.Text) = 4 Then
            x = CLng(Mid(txt.Text, 1, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Thousand "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Thousand "
            End If
            x = CLng(Mid(txt.Text, 2, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 3, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Billions And "
        End If
        If Len(txt.Text) = 3 Then
            x = CLng(Mid(txt.Text, 1, 1))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
                strtxt = strtxt & " Hundred "
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
                strtxt = strtxt & " Hundred "
            End If
            x = CLng(Mid(txt.Text, 2, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Billions And "
        End If
        If Len(txt.Text) = 2 Or Len(txt.Text) = 1 Then
            x = CLng(Mid(txt.Text, 1, 2))
            If x >= 20 Then
                strtxt = strtxt & GetTwenty(x \ 10)
                strtxt = strtxt & " " & GetTens(CInt(x Mod 10))
            ElseIf x > 0 Then
                strtxt = strtxt & GetTens(CInt(x))
            End If
            strtxt = strtxt & " Billions And "
        End If
        If Len(txt.Text) = 0 Then
            strtxt = ""
        End If
        Return strtxt

    End Function
    ''' <summary>
    ''' Spells an amount using lakh and crore grouping. The whole part is split into a 3-digit group
    ''' plus 2-digit thousand, lakh and crore groups. Each group is spelled as hundreds, teens or
    ''' tens plus units, followed by its place word. Paise are spelled by a recursive call and
    ''' joined with currency names read from the database. An amount without paise returns only the
    ''' spelled rupee words, with no currency name and no "Only".
    ''' </summary>
    Public Shared Function NumberToWords(ByVal Num As Decimal) As String
        Dim paisaswords As String
        Dim dt As DataTable
        Dim returnword As String
        Dim rupeesstring As New System.Text.StringBuilder

        ' FormatNumber rounds to 2 decimals without digit grouping, and the string is converted
        ' back to Decimal. For example, 1234.567 becomes "1234.57" and then 1234.57.
        Num = FormatNumber(Num, 2, TriState.False, TriState.UseDefault, TriState.False)
        ' Whole part of the amount. Assigning to Integer throws OverflowException for amounts
        ' above Integer.MaxValue, and nothing in this function catches it.
        Dim rupees As Integer = Math.Floor(Num)
        Dim hundreds As Integer
        ' The fraction times 100; for 1234.57 the paise are 57.
        Dim paise As Decimal = (Num - rupees) * 100

        ' The units table is indexed 0 to 9, with index 0 empty so that a zero units digit adds
        ' nothing.
        Dim rgUnits() As String = New String(9) {"", "One ", "Two ", "Three ", "Four ", "Five ", _
            "Six ", "Seven ", "Eight ", "Nine "}

        Dim rgTeens() As String = New String(9) {"Ten ", "Eleven ", "Twelve ", "Thirteen ", _
            "Fourteen ", "Fifteen ", "Sixteen ", "Seventeen ", "Eighteen ", "Nineteen "}

        Dim rgTwenty() As String = New String(7) {"Twenty ", "Thirty ", "Forty ", "Fifty ", _
            "Sixty ", "Seventy ", "Eighty ", "Ninety "}

        Dim rgPlace() As String = New String(2) {"Thousand ", "Lakh ", "Crore "}

        Dim firstGroup As Integer

        ' groups holds the last three digits, then thousands, lakhs and crores; index 4 is never
        ' used.
        Dim groups() As Integer = New Integer(4) {}

        firstGroup = 0

        ' A zero whole part returns "Zero" at once, so paise are not spelled: 0.50 gives "Zero".
        If rupees = 0 Then
            NumberToWords = "Zero"
            Exit Function
        End If

        'First will contain the last three digits
        groups(0) = rupees Mod 1000

        'Second will contain 3 digits to 5 digits
        groups(1) = CInt(Math.Floor(rupees / 1000))

        'Third will contain 6 digits to 7 digits   
        groups(2) = CInt(Math.Floor(rupees / 100000))

        groups(1) = groups(1) - 100 * groups(2)

        'Fourth will contain rest of the digits
        groups(3) = CInt(Math.Floor(rupees / 10000000))
        ' For 12345678: groups(0) = 678, groups(1) starts at 12345 and groups(2) at 123, so
        ' groups(1) becomes 12345 - 12300 = 45. Then groups(3) = 1, so groups(2) becomes 123 - 100
        ' = 23. The result is 1 crore, 23 lakh, 45 thousand and 678.
        groups(2) = groups(2) - 100 * groups(3)

        'Making of array complete

        Dim i As Integer
        ' Finds the highest non-zero group, searching from crores down. The whole part is above
        ' zero here, so one is always found.
        For i = 3 To firstGroup Step -1

            If groups(i) <> 0 Then
                'This is my first number in my given number
                firstGroup = i
                Exit For

            End If
        Next

        Dim j As Integer
        Dim units As Integer
        Dim tens As Integer

        For j = firstGroup To 0 Step -1

            ' An Integer used as a condition is true when non-zero, so empty groups add no words.
            If groups(j) Then

                'Get the this number's last digit
                units = groups(j) Mod 10

                'Get the this number's 10th digit
                tens = CInt(Math.Floor(groups(j) / 10))

                'Get the this number's 100 digit
                hundreds = CInt(Math.Floor(groups(j) / 100))

                'Get the this number's 10th digit
                tens = tens - 10 * hundreds


                ' In the running example, 678 has hundreds 6, tens 7 and units 8, so "Six Hundred
                ' " is written first.
                If hundreds > 0 Then

                    rupeesstring.Append(rgUnits(hundreds) & "Hundred ")

                End If

                If units > 0 Or tens > 0 Then

                    If hundreds > 0 Then

                        ' "Hundred " already ends in a space, so this leaves two spaces before
                        ' "and": 678 becomes "Six Hundred  and Seventy Eight ".
                        rupeesstring.Append(" and ")

                    End If

                    If tens = 0 Then

                        rupeesstring.Append(rgUnits(units))

                    ElseIf tens = 1 Then

                        rupeesstring.Append(rgTeens(units))

                    Else

                        ' rgTwenty starts at twenty, so tens digits 2 to 9 map to indexes 0 to 7.
                        rupeesstring.Append(rgTwenty(tens - 2) & rgUnits(units))

                    End If

                    ' For groups 1 to 3, the place word is added only inside the units-or-tens
                    ' test, so a group whose last two digits are zero gets none. For example, 100
                    ' crore leaves groups(3) = 100 and spells only "One Hundred ". Group 0 never
                    ' gets a place word.
                    If j Then

                        rupeesstring.Append(rgPlace(j - 1))

                    End If

                End If

            End If

        Next

        paisaswords = ""
        If paise > 0 Then
            ' Paise are spelled by calling this function on their value, so 50 paise becomes
            ' "Fifty ". Because the amount was rounded to 2 decimals, the paise value has no
            ' fraction, and the inner call does not recurse again.
            paisaswords = NumberToWords(paise)
        End If
        returnword = ""

        ' The currency table is read on every call, including the recursive one. Its first row is
        ' used only when paise are present, so an empty table causes a failure only for amounts
        ' with paise.
        Dim objbll As New Cylaza.Sysatro.CAS.Domain.PharmacyStoreBLL()
        dt = objbll.GetCurrency()
        If (paisaswords.Trim.Length > 0) Then
            ' With paise, 1234.50 gives "One Thousand Two Hundred  and Thirty Four ", then the
            ' CURRANCY value, " and ", "Fifty ", the COINNOTATION value and " Only".
            returnword = rupeesstring.ToString() & dt.Rows(0)("CURRANCY") & " and " & paisaswords & dt.Rows(0)("COINNOTATION") & " Only"
        Else
            returnword = rupeesstring.ToString()
        End If
        NumberToWords = returnword
    End Function


End Class
