''' <summary>
''' Tests of what the library does for an application, through Language as the application calls
''' it, and of the rules it rests on. Language files are written by the tests for this test
''' assembly.
''' </summary>
Public Class LanguageTests
    ''' <summary>
    ''' The file name of the test assembly without extension; Sample writes it as the application
    ''' attribute, so a sample file matches the running test host unless a test asks for another
    ''' name.
    ''' </summary>
    Private ReadOnly _AppName As String = IO.Path.GetFileNameWithoutExtension(GetType(LanguageTests).Assembly.Location)
    ''' <summary>
    ''' Collects only the source name of each OnError raised by a Language made with NewLanguage;
    ''' xUnit creates a new instance of the class for each test, so every test starts with an empty
    ''' list.
    ''' </summary>
    Private ReadOnly _Errors As New List(Of String)

#Region " Helpers "
    ''' <summary>
    ''' Leaving out vApplication takes _AppName through If. The first form's name has spaces and
    ''' lower case on purpose, and the Parts form holds the entry that SetLanguageForControl needs
    ''' for TestUserControl.
    ''' </summary>
    Private Function Sample(Optional ByVal vApplication As String = Nothing, Optional ByVal vVersion As String = "1.0") As XElement
        Return _
            <language name="Deutsch" code="de" start="3000" application=<%= If(vApplication, _AppName) %> version=<%= vVersion %>>
                <Forms>
                    <Form name=" testform " usehelpprovider="true" showhelp="true">
                        <text>Testformular</text>
                        <control name="Label1">
                            <text>Beschriftung</text>
                            <tooltip>Hinweis</tooltip>
                            <size><Width>120</Width><Height>30</Height></size>
                            <location><X>5</X><Y>6</Y></location>
                        </control>
                        <control name="Panel1">
                            <control name="Button1"><text>Knopf</text></control>
                        </control>
                        <control name="Button2" usehelpprovider="true" showhelp="true" helpkeyword="kw" helpnavigator="Index">
                            <helpstring>Hilfe</helpstring>
                        </control>
                        <control name="ComboBox1" type="CT_ComboBox"><rtf><%= "Eins" & vbLf & "Zwei" & vbLf & "Drei" %></rtf></control>
                        <control name="RichTextBox1"><rtf>{\rtf1 Hallo}</rtf></control>
                        <control name="ToolStripButton1"><text>Speichern</text><tooltip>Datei speichern</tooltip></control>
                        <control name="Column1"><text>Spalte</text></control>
                    </Form>
                    <Form name="Parts">
                        <control name="TestUserControl">
                            <text>Nicht angewendet</text>
                            <control name="Label1"><text>Innen</text></control>
                        </control>
                    </Form>
                </Forms>
                <Messages>
                    <Message id="2125"><text><![CDATA[Kann die Sprachdatei nicht laden!]]></text></Message>
                    <Message id="2126"><text><![CDATA[Die Sprachdatei passt nicht.]]></text></Message>
                </Messages>
            </language>
    End Function

    Private Function WriteFile(ByVal vXml As XElement) As String
        ' GetTempFileName creates an empty file and returns its path; Save then overwrites it with
        ' the XML.
        Dim fileName As String = IO.Path.GetTempFileName()
        vXml.Save(fileName)
        Return fileName
    End Function

    Private Function NewLanguage(Optional ByVal vXml As XElement = Nothing) As Language
        Dim lang As New Language
        AddHandler lang.OnError, Sub(vError, vSourceName) _Errors.Add(vSourceName)
        ' Asserting the load here makes a later failure point at translation or lookup rather than
        ' at reading the file.
        If Not vXml Is Nothing Then Assert.True(lang.LoadLanguage(WriteFile(vXml)))
        Return lang
    End Function

    ''' <summary>
    ''' Runs vAction and returns the text of the message box it shows, closing the box; Nothing
    ''' when no box is shown.
    ''' </summary>
    Private Function MessageBoxTextOf(ByVal vAction As Action) As String
        Dim text As String = Nothing
        ' MessageBox.Show runs its own modal message loop on this thread, and this timer only
        ' ticks inside such a loop. If vAction shows no box, the timer never fires before it is
        ' disposed, and Nothing is returned.
        Using timer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    For Each openForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                        ' Mono's message box keeps its text in this field.
                        Dim textField As FieldInfo = openForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                        ' Forms without this field are passed over, so only a message box is read
                        ' and closed.
                        If Not textField Is Nothing Then
                            text = textField.GetValue(openForm)
                            ' Closing the box ends its modal loop, so the call inside vAction
                            ' returns and the Using block can finish.
                            openForm.Close()
                            Exit For
                        End If
                    Next
                End Sub
            timer.Start()
            vAction()
        End Using
        Return text
    End Function
#End Region

#Region " Loading "
    <Fact()>
    Public Sub LoadLanguage_TakesOverAFileForTheCallingApplication()
        Dim lang As Language = NewLanguage()
        Assert.True(lang.LoadLanguage(WriteFile(Sample())))
        ' 3000 comes from the start attribute, and the two counts from the two Form and two
        ' Message entries in Sample.
        Assert.Equal({"Deutsch", "de", "3000", "2", "2"}, {lang.Name, lang.Code, lang.StringIDStartNumber.ToString, lang.Forms.Count.ToString, lang.Messages.Count.ToString})
        Assert.Empty(_Errors)
    End Sub

    <Fact()>
    Public Sub LoadLanguage_RefusesAnotherApplicationOrVersionWithTheLoadedMessages()
        Dim lang As Language = NewLanguage(Sample())
        ' One file names another application; the other keeps this application's name but has
        ' version 9.9. Both must be refused.
        For Each other As XElement In {Sample("OtherApplication"), Sample(vVersion:="9.9")}
            Dim fileName As String = WriteFile(other)
            Dim result As Boolean = True
            Dim text As String = MessageBoxTextOf(Sub() result = lang.LoadLanguage(fileName))
            Assert.False(result)
            ' The expected text is messages 2125 and 2126 joined by CRLF, taken from the language
            ' that is already loaded, not from the refused file.
            Assert.Equal("Kann die Sprachdatei nicht laden!" & vbCrLf & "Die Sprachdatei passt nicht.", text)
        Next
        ' A refused file leaves the earlier language in place.
        Assert.Equal("Deutsch", lang.Name)
    End Sub

    <Fact()>
    Public Sub LoadLanguage_MissingFileGivesFalseAndNothingElse()
        Dim lang As Language = NewLanguage()
        Dim result As Boolean = True
        ' A missing file shows no box and raises no OnError; only the False result tells the
        ' caller.
        Assert.Null(MessageBoxTextOf(Sub() result = lang.LoadLanguage(IO.Path.Combine(IO.Path.GetTempPath(), "missing-language.xml"))))
        Assert.False(result)
        Assert.Empty(_Errors)
    End Sub

    <Fact()>
    Public Sub LoadDefaultLanguage_SkipsTheApplicationCheck()
        Dim lang As Language = NewLanguage()
        ' The bytes are the UTF-8 text of the XML. The lookup "TestForm" finds the entry stored as
        ' " testform ".
        Assert.True(lang.LoadDefaultLanguage(Text.Encoding.UTF8.GetBytes(Sample("OtherApplication", "9.9").ToString())))
        Assert.Equal("OtherApplication", lang.Application)
        Assert.Equal("Spalte", lang.GetControlByName(lang.GetFormByName("TestForm"), "Column1").Text)
    End Sub

    <Fact()>
    Public Sub LoadDefaultLanguage_EmptyBufferGivesFalseAndNothingRaisesOnError()
        Dim lang As Language = NewLanguage()
        ' An empty buffer gives False without an error event, while Nothing below raises OnError
        ' once, with the source name Language.LoadDefaultLanguage.
        Assert.False(lang.LoadDefaultLanguage(New Byte() {}))
        Assert.Empty(_Errors)
        Assert.False(lang.LoadDefaultLanguage(Nothing))
        Assert.Equal({"Language.LoadDefaultLanguage"}, _Errors)
    End Sub

    <Fact()>
    Public Sub OnError_ReportsUnreadableXml()
        Dim lang As Language = NewLanguage()
        Dim fileName As String = IO.Path.GetTempFileName()
        ' The XML is cut off after an opening tag, so it cannot be parsed.
        IO.File.WriteAllText(fileName, "<language><Forms>")
        Assert.False(lang.LoadLanguage(fileName))
        Assert.Equal({"Language.LoadLanguage"}, _Errors)
    End Sub
#End Region

#Region " Translating "
    <Fact()>
    Public Sub SetLanguage_TranslatesTheForm()
        Dim lang As Language = NewLanguage(Sample())
        Using frm As New TestForm
            lang.SetLanguage(frm)
            Assert.Equal("Testformular", frm.Text)
            Assert.Equal("Beschriftung", frm.Label1.Text)
            Assert.Equal(New Size(120, 30), frm.Label1.Size)
            Assert.Equal(New Point(5, 6), frm.Label1.Location)
            Assert.Equal("Hinweis", frm.ToolTip1.GetToolTip(frm.Label1))
            Assert.Equal("Knopf", frm.Button1.Text)
            ' The three LF-separated lines of the rtf element replace the three items, and index 1
            ' stays selected, so "Zwei" takes the place of "Two".
            Assert.Equal({"Eins", "Zwei", "Drei"}, frm.ComboBox1.Items.Cast(Of String))
            Assert.Equal("Zwei", frm.ComboBox1.SelectedItem)
            ' The entry's rtf is loaded as rich text, so only its plain text is compared; Trim
            ' drops the line end the control may add.
            Assert.Equal("Hallo", frm.RichTextBox1.Text.Trim())
            ' ToolStripButton1 and Column1 are in no Controls collection; they are reached through
            ' the form's designer fields.
            Assert.Equal("Speichern", frm.ToolStripButton1.Text)
            Assert.Equal("Datei speichern", frm.ToolStripButton1.ToolTipText)
            Assert.Equal("Spalte", frm.Column1.HeaderText)
            Assert.True(frm.HelpProvider1.GetShowHelp(frm))
            Assert.Equal("kw", frm.HelpProvider1.GetHelpKeyword(frm.Button2))
            Assert.Equal(HelpNavigator.Index, frm.HelpProvider1.GetHelpNavigator(frm.Button2))
            Assert.Equal("Hilfe", frm.HelpProvider1.GetHelpString(frm.Button2))
        End Using
        Assert.Empty(_Errors)
    End Sub

    <Fact()>
    Public Sub SetLanguage_AutoSizeAndEmptySizeKeepTheDesignerLayout()
        Dim xml As XElement = Sample()
        ' The descendants query returns entries at every depth; First gives the top-level Label1
        ' entry.
        Dim label1 As XElement = xml...<control>.First(Function(x) x.@name = "Label1")
        label1.@autosize = "true"
        Dim button1 As XElement = xml...<control>.First(Function(x) x.@name = "Button1")
        button1.Add(<location><X>7</X><Y>8</Y></location>)
        Using frm As New TestForm
            Dim buttonSize As Size = frm.Button1.Size
            NewLanguage(xml).SetLanguage(frm)
            Assert.True(frm.Label1.AutoSize)
            Assert.Equal(New Point(1, 2), frm.Label1.Location)
            ' Button1's entry has no size element, so its designer size must survive while its new
            ' location (7, 8) is applied.
            Assert.Equal(buttonSize, frm.Button1.Size)
            Assert.Equal(New Point(7, 8), frm.Button1.Location)
        End Using
    End Sub

    <Fact()>
    Public Sub SetLanguage_ComboBoxTakesNoMoreLinesThanItHasItems()
        Dim xml As XElement = Sample()
        ' Four lines against three items: the expected result is that the whole list is left as
        ' the designer made it, not only the fourth line dropped.
        xml...<rtf>.First().Value = "Eins" & vbLf & "Zwei" & vbLf & "Drei" & vbLf & "Vier"
        Using frm As New TestForm
            NewLanguage(xml).SetLanguage(frm)
            Assert.Equal({"One", "Two", "Three"}, frm.ComboBox1.Items.Cast(Of String))
        End Using
    End Sub

    <Fact()>
    Public Sub SetLanguage_WrapsTooltipsLongerThanTheMaximum()
        Dim xml As XElement = Sample()
        ' Twelve words of 11 letters and 11 spaces make 143 characters.
        Dim words As String = String.Join(" ", Enumerable.Repeat("abcdefghijk", 12))
        xml...<tooltip>.First().Value = words
        Using frm As New TestForm
            Dim lang As Language = NewLanguage(xml)
            lang.SetLanguage(frm)
            ' 143 characters give lines of 24 characters or more, broken at the next space.
            Assert.Equal(String.Join(Environment.NewLine, Enumerable.Repeat("abcdefghijk abcdefghijk abcdefghijk", 4)), frm.ToolTip1.GetToolTip(frm.Label1))
            ' At 200 the 143 characters fit on one line. The second SetLanguage on the same form
            ' replaces the wrapped tooltip.
            lang.MaximumSingleLineTooltipLength = 200
            lang.SetLanguage(frm)
            Assert.Equal(words, frm.ToolTip1.GetToolTip(frm.Label1))
        End Using
    End Sub

    <Fact()>
    Public Sub SetLanguageForControl_TranslatesTheChildrenOfItsEntry()
        Dim lang As Language = NewLanguage(Sample())
        Using userControl As New TestUserControl
            ' The entry is found by the control's Name in the Parts form; only its child entries
            ' are applied, so the entry's own text "Nicht angewendet" never reaches the control.
            lang.SetLanguageForControl(userControl)
            Assert.Equal("Innen", userControl.Label1.Text)
            Assert.Empty(userControl.Text)
        End Using
    End Sub
#End Region

#Region " Lookups and events "
    <Fact()>
    Public Sub GetStringByID_ReturnsTheMessageOrTheDefault()
        Dim lang As Language = NewLanguage(Sample())
        Assert.Equal("Die Sprachdatei passt nicht.", lang.GetStringByID(2126, "default"))
        ' Message 2127 is not in the file, so the given default comes back.
        Assert.Equal("default", lang.GetStringByID(2127, "default"))
    End Sub

    <Fact()>
    Public Sub GetFormAndControlByName_ReturnEntriesByTrimmedNameIgnoringCase()
        Dim lang As Language = NewLanguage(Sample())
        Dim aForm As Form = lang.GetFormByName("TESTFORM ")
        Assert.Equal("Testformular", aForm.Text)
        ' The leading space and lower case still match Panel1, and its single nested entry is
        ' Button1.
        Dim panel As Control = lang.GetControlByName(aForm, " panel1")
        Assert.Equal("Knopf", panel.Controls.Single().Text)
        ' Controls(1) is the Panel1 entry in the form's list; the entry returned is a copy of it,
        ' not the same object.
        Assert.NotSame(aForm.Controls(1), panel)
        Using frm As New TestForm
            ' This overload finds the form entry by the form's Name and searches nested entries,
            ' so Button1 is found inside Panel1.
            Assert.Equal("Knopf", lang.GetControlByName(frm, "BUTTON1").Text)
        End Using
        Assert.Null(lang.GetControlByName(aForm, "Missing"))
    End Sub

    <Fact()>
    Public Sub GetControlByName_ReadsTheDesignerField()
        Dim lang As Language = NewLanguage()
        Using frm As New TestForm
            ' No language is loaded; the object comes from the form's own field, here a component
            ' that is not a control, and the name's case is ignored.
            Assert.Same(frm.ToolTip1, lang.GetControlByName("tooltip1", frm))
            ' Visual Basic keeps each WithEvents member in a hidden field named with a leading
            ' underscore and exposes the name as a property. With an empty third argument, only
            ' "_Label1" names a field, so "Label1" below gives Nothing.
            Assert.Same(frm.Label1, lang.GetControlByName("_Label1", frm, ""))
            Assert.Null(lang.GetControlByName("Label1", frm, ""))
        End Using
    End Sub

    <Fact()>
    Public Sub RaiseLanguageChangedEvent_RaisesApplicationLanguageChanged()
        Dim lang As Language = NewLanguage()
        Dim raised As Boolean = False
        AddHandler lang.ApplicationLanguageChanged, Sub() raised = True
        lang.RaiseLanguageChangedEvent()
        Assert.True(raised)
    End Sub
#End Region

#Region " Serialization "
    <Fact()>
    Public Sub Message_WritesItsTextAsCDataAndClones()
        ' The characters < and & would be escaped in ordinary element text; the CDATA section
        ' carries them as they are.
        Dim msg As New Message With {.ID = "1", .Text = "a < b & c"}
        Dim writer As New IO.StringWriter
        Dim xmlSer As New Xml.Serialization.XmlSerializer(GetType(Message))
        xmlSer.Serialize(writer, msg)
        Assert.Contains("<text><![CDATA[a < b & c]]></text>", writer.ToString())
        ' The text is read back from CDATA and then cloned, so the copy must carry both fields
        ' unchanged.
        Dim copy As Message = CType(xmlSer.Deserialize(New IO.StringReader(writer.ToString())), Message).Clone()
        Assert.Equal({"1", "a < b & c"}, {copy.ID, copy.Text})
    End Sub

    <Fact()>
    Public Sub Language_ReadsBackWhatXmlSerializerWrites()
        Dim lang As Language = NewLanguage(Sample())
        Dim xmlSer As New Xml.Serialization.XmlSerializer(GetType(Language))
        Dim written As New IO.StringWriter
        xmlSer.Serialize(written, lang)
        Dim readBack As Language = xmlSer.Deserialize(New IO.StringReader(written.ToString()))
        Dim rewritten As New IO.StringWriter
        xmlSer.Serialize(rewritten, readBack)
        ' Equal output from both writes shows that everything written is read back into the same
        ' properties.
        Assert.Equal(written.ToString(), rewritten.ToString())
        Assert.Equal(New Point(5, 6), readBack.GetControlByName(readBack.Forms(0), "Label1").Location)
    End Sub
#End Region
End Class
