Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>The filter rules, the header decoder, copies, and what setting.bin and gui.bin keep.</summary>
Public Class ModelTests

    ''' <summary>
    ''' Builds a MailItem directly from raw header lines, without decoding, so that the filters are
    ''' tested on fixed input.
    ''' </summary>
    Private Shared Function Mail(ByVal ParamArray headers() As String) As MailItem
        Dim item As New MailItem()
        item.HeaderText = New ArrayList(headers)
        Return item
    End Function

    ''' <summary>
    ''' Exist set to False turns the condition into "the header does not contain the text", as
    ''' NotContainsAndRegex shows.
    ''' </summary>
    Private Shared Function Condition(ByVal header As String, ByVal text As String, Optional ByVal exist As Boolean = True) As MailFilter
        Dim filter As New MailFilter()
        filter.HeaderName = header
        filter.TargetString = text
        filter.Exist = exist
        Return filter
    End Function

    ''' <summary>
    ''' The upper-case address in news, together with lower-case header names and texts in the
    ''' conditions, shows that matching ignores case.
    ''' </summary>
    Private ReadOnly news As MailItem = Mail("From: News <NEWS@lists.example.com>", "Subject: Weekly sale")
    Private ReadOnly friend1 As MailItem = Mail("From: friend@example.org", "Subject: Lunch")

    <Fact>
    Public Sub AnEmptyTreeFiltersNothing()
        ' A filter with no children never matches, so a new filter hides nothing.
        Assert.False(New MailFilter().Verify(news))
    End Sub

    <Fact>
    Public Sub SiblingsAreOrAndChildrenAreAnd()
        ' The root's two children are alternatives (OR), and fromNews's own child must also hold
        ' (AND). news passes through From plus "sale", and friend1 passes through "lunch". Once
        ' the child is changed to "daily", neither branch matches news.
        Dim root As New MailFilter()
        Dim fromNews As MailFilter = Condition("from", "news@")
        fromNews.Add(Condition("Subject", "sale"))
        root.Add(fromNews)
        root.Add(Condition("Subject", "lunch"))
        Assert.True(root.Verify(news))
        Assert.True(root.Verify(friend1))
        CType(fromNews.GetFilterArray()(0), MailFilter).TargetString = "daily"
        Assert.False(root.Verify(news))
    End Sub

    <Fact>
    Public Sub NotContainsAndRegex()
        Dim root As New MailFilter()
        ' The From of news contains "example.com", so the negated condition fails for it. The From
        ' of friend1 ends in "example.org" and passes.
        root.Add(Condition("From", "example.com", False))
        Assert.False(root.Verify(news))
        Assert.True(root.Verify(friend1))
        Dim regex As New MailFilter()
        ' The anchored pattern matches against the header value without its "Subject: " prefix,
        ' and case is ignored here too.
        Dim byPattern As MailFilter = Condition("Subject", "^weekly\s")
        byPattern.UseRegex = True
        regex.Add(byPattern)
        Assert.True(regex.Verify(news))
        Assert.False(regex.Verify(friend1))
    End Sub

    <Fact>
    Public Sub ADisabledBranchOrRootFiltersNothing()
        ' A disabled child is skipped, so fromNews matches by itself. A disabled branch or a
        ' disabled root matches nothing.
        Dim root As New MailFilter()
        Dim fromNews As MailFilter = Condition("From", "news@")
        fromNews.Add(Condition("Subject", "daily"))
        root.Add(fromNews)
        Assert.False(root.Verify(news))
        CType(fromNews.GetFilterArray()(0), MailFilter).Enable = False
        Assert.True(root.Verify(news))
        fromNews.Enable = False
        Assert.False(root.Verify(news))
        fromNews.Enable = True
        root.Enable = False
        Assert.False(root.Verify(news))
    End Sub

    <Fact>
    Public Sub ACloneEditedLeavesItsOriginal()
        Dim root As New MailFilter()
        Dim fromNews As MailFilter = Condition("From", "news@")
        root.Add(fromNews)
        ' The clone must be deep. Editing the copy's child or adding a child to the copy leaves
        ' the original untouched, and the same holds for AccountSetting's HideUidList and fields.
        Dim copy As MailFilter = CType(root.Clone(), MailFilter)
        CType(copy.GetFilterArray()(0), MailFilter).TargetString = "other"
        copy.Add(New MailFilter())
        Assert.Equal("news@", fromNews.TargetString)
        Assert.Single(root.GetFilterArray())

        Dim account As New AccountSetting()
        account.HideUidList.Add("1")
        Dim accountCopy As AccountSetting = account.Clone()
        accountCopy.HideUidList.Add("2")
        accountCopy.Server = "other"
        Assert.Equal(New Object() {"1"}, account.HideUidList.ToArray())
        Assert.Equal("", account.Server)
    End Sub

    <Fact>
    Public Sub HeadersAreUnfoldedAndDecoded()
        ' The From value and the X-Plain value are folded onto lines that start with whitespace.
        ' The expected values show that decoding joins each folded header into one line. Text
        ' between two adjacent encoded words is dropped, and a single space is kept before plain
        ' text.
        Dim lines As New ArrayList(New String() {
            "Subject: =?ISO-2022-JP?B?GyRCRnxLXDhsJE43b0w+JEckORsoQg==?=",
            "From: =?UTF-8?Q?Caf=C3=A9_=E6=97=A5?=",
            "  =?utf-8?b?5pys?= <cafe@example.jp>",
            "X-Plain: a",
            " b"})
        Dim item As New MailItem()
        item.HeaderText = New MailDecoder().GetDecordedArray(lines)
        ' Header lookup ignores case, and a missing header gives "" rather than Nothing.
        Assert.Equal("日本語の件名です", item.GetHeader("SUBJECT"))
        Assert.Equal("Café 日本 <cafe@example.jp>", item.GetHeader("From"))
        Assert.Equal("a b", item.GetHeader("X-Plain"))
        Assert.Equal("", item.GetHeader("Cc"))
    End Sub

    ''' <summary>
    ''' Serializes and deserializes in memory with BinaryFormatter, the same formatter the tests use
    ''' to read gui.bin.
    ''' </summary>
    Private Shared Function RoundTrip(ByVal value As Object) As Object
        Using stream As New MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, value)
            stream.Position = 0
            Return formatter.Deserialize(stream)
        End Using
    End Function

    <Fact>
    Public Sub SettingKeepsAccountsAndFilterButNoUnsavedPassword()
        Dim value As New Setting()
        Dim kept As AccountSetting = Account("kept", AccountSetting.ProtocolName.Imap)
        kept.HideUidList.Add("7")
        Dim asked As AccountSetting = Account("asked", AccountSetting.ProtocolName.Pop3)
        ' With NoSavePassword set, the password does not survive serialization. The other account
        ' keeps its password, protocol and hidden UIDs, and the filter still matches after the
        ' round trip.
        asked.NoSavePassword = True
        value.Account.Add(kept.Title, kept)
        value.Account.Add(asked.Title, asked)
        value.Filter.Add(Condition("From", "news@"))
        Dim copy As Setting = CType(RoundTrip(value), Setting)
        Dim keptCopy As AccountSetting = CType(copy.Account("kept"), AccountSetting)
        Assert.Equal(AccountSetting.ProtocolName.Imap, keptCopy.Protocol)
        Assert.Equal("secret", keptCopy.Password)
        Assert.True(keptCopy.IsHideUid("7"))
        Assert.Equal("", CType(copy.Account("asked"), AccountSetting).Password)
        Assert.True(copy.Filter.Verify(news))
    End Sub

    <Fact>
    Public Sub GuiSettingHasDefaultsAndSurvivesItsStream()
        Dim gui As New NemchiCore.GUISetting()
        ' The defaults are a 520 by 80 list and three column widths of 50, 100 and 200.
        Assert.Equal(New Drawing.Size(520, 80), gui.ListSize)
        Assert.Equal(New Object() {50, 100, 200}, gui.ListColumn.ColumnWidthes.ToArray())
        gui.ListPos = New Drawing.Point(30, 40)
        gui.ListColumn.ColumnWidthes = New ArrayList(New Integer() {1, 2, 3})
        Dim copy As NemchiCore.GUISetting = CType(RoundTrip(gui), NemchiCore.GUISetting)
        Assert.Equal(New Drawing.Point(30, 40), copy.ListPos)
        Assert.Equal(New Object() {1, 2, 3}, copy.ListColumn.ColumnWidthes.ToArray())
    End Sub

    <Fact>
    Public Sub AValueMissingFromTheStreamFallsBackToItsDefault()
        ' The deserialization constructor gets only ListPos. Every missing entry then takes its
        ' default instead of throwing.
        Dim info As New SerializationInfo(GetType(NemchiCore.GUISetting), New FormatterConverter())
        info.AddValue("ListPos", New Drawing.Point(5, 6))
        Dim gui As New NemchiCore.GUISetting(info, New StreamingContext())
        Assert.Equal(New Drawing.Point(5, 6), gui.ListPos)
        Assert.Equal(New Drawing.Size(520, 80), gui.ListSize)
        Assert.Equal(3, gui.ListColumn.ColumnWidthes.Count)
    End Sub

    <Fact>
    Public Sub TheWidthsMustMatchTheColumns()
        Dim gui As New NemchiCore.GUISetting()
        ' The setter accepts only a list with exactly three widths, and rejects a shorter list or
        ' Nothing with ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() gui.ListColumn.ColumnWidthes = New ArrayList(New Integer() {1, 2}))
        Assert.Throws(Of ArgumentException)(Sub() gui.ListColumn.ColumnWidthes = Nothing)
    End Sub

End Class
