''' <summary>
''' Calls the page's two number-to-words routines directly, without a site: NumberToWords through
''' the class, and GetInWords on an instance built without a constructor. The expected strings pin
''' exact wording and spacing, and the two routines word amounts differently.
''' </summary>
Public Class WordsTests
    ''' <summary>
    ''' Points DataDirectory at a new database whose currency row supplies the Rupees and Paise in
    ''' the expected words.
    ''' </summary>
    Shared Sub New()
        Dim folder As String = NewFolder()
        CreateDatabase(Path.Combine(folder, "CAS.db"))
        AppDomain.CurrentDomain.SetData("DataDirectory", folder)
    End Sub

    ''' <summary>
    ''' A page made outside a site swaps in System.Web's configuration, which does not read
    ''' Tests.dll.config; GetInWords needs nothing that the constructor sets.
    ''' </summary>
    Private Shared Function NewPage() As IP_PrintAdvance
        ' GetUninitializedObject runs no constructor or field initializer.
        Return CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(IP_PrintAdvance)), IP_PrintAdvance)
    End Function

    <Fact>
    Public Sub NumberToWordsSaysTheAmountWithTheCurrencyAndCoinNames()
        Assert.Equal("Fifteen Thousand Two Hundred  and Fifty Rupees and Fifty Paise Only", IP_PrintAdvance.NumberToWords(15250.5D))
    End Sub

    <Fact>
    Public Sub NumberToWordsNamesLakhAndCroreAndLeavesTheCurrencyOffAWholeAmount()
        Assert.Equal("One Crore Twenty Three Lakh Forty Five Thousand Six Hundred  and Seventy Eight ", IP_PrintAdvance.NumberToWords(12345678D))
        Assert.Equal("Zero", IP_PrintAdvance.NumberToWords(0D))
    End Sub

    <Fact>
    Public Sub GetInWordsSaysTheAmountInRupees()
        Assert.Equal("Twelve Lakh Thirty Four Thousand Five Hundred Sixty Seven Rupees only ", NewPage().GetInWords(1234567))
    End Sub

    <Fact>
    Public Sub GetInWordsPutsTheDigitsBeyondNineInBillionsAndTellsTeensFromTens()
        ' 123456789012 splits as 123 billions, 45 crores, 67 lakhs, 89 thousand and 12.
        Assert.Equal("One Hundred Twenty Three Billions And Forty Five Crores Sixty Seven Lakhs Eighty Nine Thousand Twelve Rupees only ",
            NewPage().GetInWords(123456789012))
        Assert.Equal("Fifteen Rupees only ", NewPage().GetInWords(15))
        Assert.Equal("Forty Five Rupees only ", NewPage().GetInWords(45))
    End Sub
End Class
