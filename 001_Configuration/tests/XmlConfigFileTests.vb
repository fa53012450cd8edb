''' <summary>
''' One test a job of XmlConfigFile, then the rules those jobs rest on. Every file is made here, in a
''' folder of the test's own, so that no MsgBox is reached.
''' </summary>
Public Class XmlConfigFileTests
    ''' <summary>
    ''' The field initializer runs once per test, because xUnit builds a new instance for each one,
    ''' so every test writes into its own fresh folder named by a 32-digit GUID; nothing here
    ''' deletes it afterwards.
    ''' </summary>
    Private ReadOnly m_Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "config-" & Guid.NewGuid().ToString("N"))).FullName

    ''' <summary>
    ''' Section S holds two "name" keys (one with no id, one with id 2), an id-less "count" and a
    ''' "flag" with id 3; section T holds one key, so id handling and multi-section listing can be
    ''' tested.
    ''' </summary>
    Private Const Sample As String =
        "<configuration><S>" &
        "<name>first</name><name id=""2"">second</name><count>42</count><flag id=""3"">1</flag>" &
        "</S><T><other>x</other></T></configuration>"

    ''' <summary>
    ''' Each call writes to a new GUID-named file, so a test can call Open more than once without
    ''' the files sharing state.
    ''' </summary>
    Private Function Open(xml As String) As XmlConfigFile
        Dim filePath As String = Path.Combine(m_Folder, Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(filePath, xml)
        Return New XmlConfigFile(filePath)
    End Function

    ''' <summary>
    ''' A second instance on the same path reads only what was saved, so asserts made after it prove
    ''' that a write reached the disk.
    ''' </summary>
    Private Function Reopen(config As XmlConfigFile) As XmlConfigFile
        Return New XmlConfigFile(config.FilePath)
    End Function

    ''' <summary>
    ''' Cast(Of ConfigItem) keeps list order and duplicates, so asserts can compare exact sequences.
    ''' </summary>
    Private Shared Function Keys(list As ConfigList) As String()
        Return list.Cast(Of ConfigItem)().Select(Function(item) item.Key).ToArray()
    End Function

    Private Shared Function Ids(list As ConfigList) As Integer()
        Return list.Cast(Of ConfigItem)().Select(Function(item) item.KeyId).ToArray()
    End Function

    Private Shared Function Values(list As ConfigList) As String()
        Return list.Cast(Of ConfigItem)().Select(Function(item) CStr(item.Value)).ToArray()
    End Function

    ''' <summary>
    ''' CreateConfigFile is called on the type and seeds one section "section" with one key "key".
    ''' </summary>
    <Fact>
    Public Sub CreateConfigFileGivesAFileThatOpensAndLists()
        Dim filePath As String = Path.Combine(m_Folder, "new.xml")

        Assert.True(XmlConfigFile.CreateConfigFile(filePath))

        Dim config As New XmlConfigFile(filePath)
        Assert.True(config.FileExist)
        Assert.Equal({"section"}, config.GetSectionNames().Cast(Of ConfigItem)().Select(Function(item) item.Section).ToArray())
        Assert.Equal({"key"}, Keys(config.GetKeyNames("section")))
    End Sub

    <Fact>
    Public Sub ReadsStringIntegerAndBooleanWithAndWithoutIdOrTheDefault()
        Dim config As XmlConfigFile = Open(Sample)

        ' With no id, the first "name" in file order is read; it is the one without an id
        ' attribute.
        Assert.Equal("first", config.GetString("S", "name", "d"))
        Assert.Equal("second", config.GetString("S", "name", 2, "d"))
        Assert.Equal(42, config.GetInteger("S", "count", 0))
        ' "count" has no id attribute, so asking for id 9 finds nothing and the default 7 comes
        ' back.
        Assert.Equal(7, config.GetInteger("S", "count", 9, 7))
        ' The class overload with no id still finds "flag", although that key carries id 3, and
        ' its stored "1" reads as True.
        Assert.True(config.GetBoolean("S", "flag", False))
        Assert.True(config.GetBoolean("S", "flag", 3, False))
        Assert.Equal("d", config.GetString("Missing", "name", "d"))
        Assert.Equal(5, config.GetInteger("S", "missing", 5))
        Assert.True(config.GetBoolean("S", "missing", True))
    End Sub

    <Fact>
    Public Sub WritesMakeTheSectionAndKeyAndStoreTrueAsOne()
        Dim config As XmlConfigFile = Open("<configuration />")

        ' Writing to an empty root creates the section and the key on first use.
        Assert.True(config.WriteString("New", "text", "v"))
        Assert.True(config.WriteInteger("New", "number", 5))
        Assert.True(config.WriteBoolean("New", "flag", True))
        ' Writing with id 4 adds a second key next to the id-less one, because after reopening
        ' both "v" and "w" are read back.
        Assert.True(config.WriteString("New", "text", 4, "w"))
        Assert.True(config.WriteInteger("New", "number", 4, 6))
        Assert.True(config.WriteBoolean("New", "flag", 4, False))

        config = Reopen(config)
        Assert.Equal("v", config.GetString("New", "text", ""))
        Assert.Equal(5, config.GetInteger("New", "number", 0))
        Assert.Equal("1", config.GetString("New", "flag", ""))
        Assert.True(config.GetBoolean("New", "flag", False))
        Assert.Equal("w", config.GetString("New", "text", 4, ""))
        Assert.Equal(6, config.GetInteger("New", "number", 4, 0))
        Assert.Equal("0", config.GetString("New", "flag", 4, ""))
    End Sub

    <Fact>
    Public Sub DeletesKeysSectionsAndAll()
        Dim config As XmlConfigFile = Open(Sample)

        ' With no id, the class overload removes both "name" keys; "flag" goes only because id 3
        ' is given.
        Assert.True(config.DeleteKey("S", "name"))
        Assert.True(config.DeleteKey("S", "flag", 3))
        Assert.Equal({"count"}, Keys(Reopen(config).GetKeyNames("S")))

        Assert.True(config.DeleteSection("S"))
        Assert.Equal({"T"}, Reopen(config).GetSectionNames().Cast(Of ConfigItem)().Select(Function(item) item.Section).ToArray())

        Assert.True(config.DeleteAll())
        Assert.Equal(0, Reopen(config).GetSectionNames().Count)
    End Sub

    <Fact>
    Public Sub ListsSectionsKeysAndValues()
        Dim config As XmlConfigFile = Open(Sample)

        Assert.Equal(2, config.GetSectionNames().Count)
        ' Names come back in file order with duplicates kept, one entry for each key element.
        Assert.Equal({"name", "name", "count", "flag"}, Keys(config.GetKeyNames("S")))
        Assert.Equal({"first", "second", "42", "1"}, Values(config.GetSection("S")))
        Assert.Equal({"first"}, Values(config.GetKey("S", "name")))
        Dim all As ConfigList = config.GetAll()
        Assert.Equal({"S", "S", "S", "S", "T"}, all.Cast(Of ConfigItem)().Select(Function(item) item.Section).ToArray())
        ' A key without an id attribute reports KeyId -1; those with id="2" and id="3" report
        ' their numbers.
        Assert.Equal({-1, 2, -1, 3, -1}, Ids(all))

        ' a comment in the file is neither a section nor a key
        config = Open("<configuration><!-- c --><S><!-- c --><k>v</k></S></configuration>")
        ' XML comment nodes are skipped both when sections are listed and when keys are listed.
        Assert.Equal({"k"}, Keys(config.GetKeyNames("S")))
        Assert.Equal({"v"}, Values(config.GetAll()))
    End Sub

    <Fact>
    Public Sub GroupWritesStoreAListOrASection()
        Dim config As XmlConfigFile = Open(Sample)
        Dim list As New ConfigList
        list.Add("A", "k", 1, "a")
        list.Add("A", "k", 2, "b")

        ' True clears the file first, so S and T from Sample are gone and only A remains.
        Assert.True(config.WriteAll(list, True))
        ' WriteSection stores the items under "B" although they name "A", and it keeps their ids 1
        ' and 2.
        Assert.True(config.WriteSection("B", list, False))

        config = Reopen(config)
        Assert.Equal(2, config.GetSectionNames().Count)
        Assert.Equal({"a", "b"}, Values(config.GetSection("A")))
        Assert.Equal({"a", "b"}, Values(config.GetSection("B")))
        Assert.Equal({1, 2}, Ids(config.GetSection("B")))
    End Sub

    <Fact>
    Public Sub SectionAndKeyAttributesAreWrittenReadAndDeleted()
        Dim config As XmlConfigFile = Open(Sample)

        Assert.True(config.WriteSectionAttribute("S", "kind", "main"))
        ' A section attribute name containing a space still round-trips.
        Assert.True(config.WriteSectionAttribute("S", "display name", "Main"))
        Assert.True(config.WriteKeyAttribute("S", "count", "unit", "kg"))
        Assert.True(config.WriteKeyAttribute("S", "name", 2, "unit", "lb"))
        config = Reopen(config)
        Assert.Equal("main", config.GetSectionAttribute("S", "kind", "d"))
        Assert.Equal("Main", config.GetSectionAttribute("S", "display name", "d"))
        Assert.Equal("kg", config.GetKeyAttribute("S", "count", "unit", "d"))
        ' The attribute goes only onto the "name" key with id 2.
        Assert.Equal("lb", config.GetKeyAttribute("S", "name", 2, "unit", "d"))
        ' Without an id, the first "name" is read; it has no unit, so the default comes back.
        Assert.Equal("d", config.GetKeyAttribute("S", "name", "unit", "d"))

        Assert.True(config.DeleteSectionAttribute("S", "kind"))
        Assert.True(config.DeleteSectionAttribute("S", "display name"))
        Assert.True(config.DeleteKeyAttribute("S", "count", "unit"))
        Assert.True(config.DeleteKeyAttribute("S", "name", 2, "unit"))
        config = Reopen(config)
        Assert.Equal("d", config.GetSectionAttribute("S", "kind", "d"))
        Assert.Equal("d", config.GetSectionAttribute("S", "display name", "d"))
        Assert.Equal("d", config.GetKeyAttribute("S", "count", "unit", "d"))
        Assert.Equal("d", config.GetKeyAttribute("S", "name", 2, "unit", "d"))
    End Sub

    <Fact>
    Public Sub NamesWithSpacesAmpersandsParenthesesOrALeadingDigitAreEncoded()
        Dim config As XmlConfigFile = Open("<configuration />")

        Assert.True(config.WriteString("Site (A) & B", "1st key", "v"))

        Assert.Equal("v", Reopen(config).GetString("Site (A) & B", "1st key", ""))
        ' Characters not allowed in an XML name, including a leading digit, become _xHHHH_ with
        ' the hex code point.
        Assert.Equal("_x0031_st_x0020_key", XmlConvert.TitleEncode("1st key"))
        Assert.Equal("Site_x0020__x0028_A_x0029__x0020__x0026__x0020_B", XmlConvert.TitleEncode("Site (A) & B"))
        Assert.Equal("Site (A) & B", XmlConvert.TitleDecode(XmlConvert.TitleEncode("Site (A) & B")))
        ' An ampersand already written as "&amp;" is left as it is, while the spaces around it are
        ' still encoded.
        Assert.Equal("a_x0020_&amp;_x0020_b", XmlConvert.TitleEncode("a &amp; b"))
    End Sub

    <Fact>
    Public Sub KeyIdMinusOneMeansEveryKeyEmptyTheFirstAndANumberThatKey()
        Dim config As XmlConfigFile = Open(Sample)
        Dim asInterface As IConfigFile = config

        ' Id -1 finds no single key, so the default is returned although two "name" keys exist.
        Assert.Equal("d", config.GetString("S", "name", -1, "d"))
        ' The interface form with no id changes only the first "name", leaving "second" as it was.
        Assert.True(asInterface.WriteString("S", "name", "only first"))
        Assert.Equal({"only first", "second"}, Values(Reopen(config).GetSection("S")).Take(2).ToArray())
        Assert.True(config.WriteString("S", "name", 2, "only two"))
        Assert.Equal({"only first", "only two"}, Values(Reopen(config).GetSection("S")).Take(2).ToArray())
        ' The class overload with no id rewrites every "name" key.
        Assert.True(config.WriteString("S", "name", "every"))
        Assert.Equal({"every", "every"}, Values(Reopen(config).GetSection("S")).Take(2).ToArray())

        ' Only the key with id 2 is removed; the interface delete below then removes the id-less
        ' one.
        Assert.True(config.DeleteKey("S", "name", 2))
        Assert.Equal({"name", "count", "flag"}, Keys(Reopen(config).GetKeyNames("S")))
        Assert.True(asInterface.DeleteKey("S", "name"))
        Assert.Equal({"count", "flag"}, Keys(Reopen(config).GetKeyNames("S")))
    End Sub

    <Fact>
    Public Sub InterfaceFormsListUniqueNamesAndFirstValuesWithoutIds()
        Dim config As XmlConfigFile = Open(Sample)
        Dim asInterface As IConfigFile = config

        ' Through the interface, duplicate names collapse to one entry, and GetSection keeps the
        ' first value of each name.
        Assert.Equal({"name", "count", "flag"}, Keys(asInterface.GetKeyNames("S")))
        Assert.Equal({"first", "42", "1"}, Values(asInterface.GetSection("S")))
        ' Four items come back, three from S and one from T, all without ids.
        Assert.Equal({-1, -1, -1, -1}, Ids(asInterface.GetAll()))
        Assert.Equal({"first", "42", "1", "x"}, Values(asInterface.GetAll()))
    End Sub

    <Fact>
    Public Sub InterfaceWritesAreIniCompatible()
        Dim config As XmlConfigFile = Open("<configuration />")
        Dim asInterface As IConfigFile = config
        Dim list As New ConfigList
        list.Add("A", "k", 1, "a")
        list.Add("A", "k", 2, "b")

        ' Both items share section and key, so the interface keeps one key and the later value "b"
        ' wins, as an INI file would.
        Assert.True(asInterface.WriteAll(list, False))
        Assert.True(asInterface.WriteString("B", "k", "v"))
        Assert.True(config.WriteString("C", "k", "v"))

        config = Reopen(config)
        Assert.Equal({"b"}, Values(config.GetSection("A")))
        ' An interface write stores no id attribute, so it reads back as -1.
        Assert.Equal({-1}, Ids(config.GetSection("B")))
        ' The class write to a new key stores id 1.
        Assert.Equal({1}, Ids(config.GetSection("C")))
    End Sub

    <Fact>
    Public Sub ClearFileAndClearSectionDropWhatTheListLacks()
        Dim list As New ConfigList
        ' An item added without an id.
        list.Add("S", "count", "7")

        Dim config As XmlConfigFile = Open(Sample)
        ' False keeps sections the list lacks, so T survives next to S.
        Assert.True(config.WriteAll(list, False))
        Assert.Equal(2, Reopen(config).GetSectionNames().Count)
        ' True clears S down to the list's single key, but T is left alone.
        Assert.True(config.WriteSection("S", list, True))
        Assert.Equal({"7"}, Values(Reopen(config).GetSection("S")))
        Assert.Equal(2, Reopen(config).GetSectionNames().Count)

        config = Open(Sample)
        ' With True, WriteAll drops every section the list lacks, leaving only S.
        Assert.True(config.WriteAll(list, True))
        config = Reopen(config)
        Assert.Equal(1, config.GetSectionNames().Count)
        Assert.Equal({"7"}, Values(config.GetSection("S")))
    End Sub
End Class
