' Loads an XML language file, or a byte buffer holding the default language, into this object and
' then applies its translated texts to live Windows Forms. Each load deserializes a new instance
' and copies its fields over this one, so the forms and messages lists are replaced together.
' LoadLanguage also requires the file's application name and major.minor version to match the
' calling assembly. SetLanguage and SetLanguageForControl walk the stored control tree. For each
' entry they use reflection to find the field of the same name on the live form and set its
' layout, text, combo items, tooltips and help settings. Exceptions inside these methods are
' reported through the OnError event rather than thrown.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Diagnostics
Imports System.Reflection
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Text

<Serializable()> _
<XmlRoot("language")> _
Public Class Language
    ''' <summary>
    ''' Raised only by RaiseLanguageChangedEvent. Loading a language does not raise it, so the
    ''' caller decides when open forms should reapply their texts.
    ''' </summary>
    Public Event ApplicationLanguageChanged()
    ''' <summary>
    ''' Raised by AddError with the exception message and a "Class.Method" source name. It is the
    ''' only error channel, because the public methods catch their own exceptions and return their
    ''' default results.
    ''' </summary>
    Public Event OnError(ByVal vError As String, ByVal vSourceName As String)

#Region " Private Members "
    Private _Name As String = "English"
    Private _Code As String = "en"
    ''' <summary>
    ''' Written as the "start" attribute and copied by both loaders, but the lookups in this class
    ''' do not use it.
    ''' </summary>
    Private _StringIDStartNumber As Int32 = 2000
    ''' <summary>
    ''' LoadLanguage compares this with the calling assembly's file name without extension, or with
    ''' its file description.
    ''' </summary>
    Private _Application As String = "Application"
    ''' <summary>
    ''' Compared as text with the assembly's "major.minor" product version. For example, "1.0"
    ''' matches product version 1.0.x.x, but "1.0.0" does not.
    ''' </summary>
    Private _Version As String = "1.0"
#End Region

#Region " Public Members "
    <XmlAttribute("name")> _
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    <XmlAttribute("code")> _
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(ByVal value As String)
            _Code = value
        End Set
    End Property

    <XmlAttribute("start")> _
    Public Property StringIDStartNumber() As Int32
        Get
            Return _StringIDStartNumber
        End Get
        Set(ByVal value As Int32)
            _StringIDStartNumber = value
        End Set
    End Property

    <XmlAttribute("application")> _
    Public Property Application() As String
        Get
            Return _Application
        End Get
        Set(ByVal value As String)
            _Application = value
        End Set
    End Property

    <XmlAttribute("version")> _
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property

    ''' <summary>
    ''' Form namespaces
    ''' </summary>
    Private _Forms As New List(Of Classes.Form)()
    ''' <summary>
    ''' Entries are matched by trimmed, case-insensitive Name in SetLanguage, GetFormByName and
    ''' GetControlByName. A load replaces this list reference with the deserialized one.
    ''' </summary>
    Public Property Forms() As List(Of Classes.Form)
        Get
            Return _Forms
        End Get
        Set(ByVal value As List(Of Classes.Form))
            _Forms = value
        End Set
    End Property

    ''' <summary>
    ''' List of messages
    ''' </summary>
    Private _Messages As New List(Of Classes.Message)()
    ''' <summary>
    ''' GetStringByID searches this list. A successful load replaces the reference wholesale.
    ''' </summary>
    Public Property Messages() As List(Of Classes.Message)
        Get
            Return _Messages
        End Get
        Set(ByVal value As List(Of Classes.Message))
            _Messages = value
        End Set
    End Property

    ''' <summary>
    ''' Maximum length (characters) of single line tooltip.
    ''' </summary>
    Private _MaximumSingleLineTooltipLength As Int32 = 100
    ''' <summary>
    ''' Neither loader copies this value, so it keeps its current setting across language switches.
    ''' </summary>
    Public Property MaximumSingleLineTooltipLength() As Int32
        Get
            Return _MaximumSingleLineTooltipLength
        End Get
        Set(ByVal value As Int32)
            _MaximumSingleLineTooltipLength = value
        End Set
    End Property
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Returns True only when the file exists, deserializes, and names this application at the same
    ''' major.minor version. In that case every serialized field except the tooltip length is copied
    ''' over this instance. A missing file returns False silently. A readable but non-matching file
    ''' shows a message box, built from messages 2125 and 2126, before returning False.
    ''' </summary>
    Public Function LoadLanguage(ByVal vFilename As String) As Boolean
        LoadLanguage = False
        Try
            Dim aLanguage As Classes.Language = Nothing
            Dim fs As FileStream = Nothing
            Dim xmlSer As XmlSerializer = Nothing
            Try
                ' The serializer is built from the runtime type, so the deserialized object has
                ' the same type as this instance.
                xmlSer = New XmlSerializer(Me.GetType)
                Dim nfo As New FileInfo(vFilename)
                If nfo.Exists Then
                    fs = nfo.OpenRead()
                    Dim settings As New XmlReaderSettings()
                    ' DTDs are refused and no resolver is set, so reading the file fetches no
                    ' external entities or documents.
                    settings.DtdProcessing = DtdProcessing.Prohibit
                    settings.XmlResolver = Nothing
                    aLanguage = xmlSer.Deserialize(XmlReader.Create(fs, settings))
                    ' Version info comes from the assembly that called LoadLanguage, so the call
                    ' must come from the application itself for the name and version checks to
                    ' match.
                    Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(Assembly.GetCallingAssembly().Location)
                    If Not aLanguage Is Nothing Then
                        ' Either form of the name is accepted. For example, an executable
                        ' "MyApp.exe" matches application="MyApp" as well as its file description.
                        If aLanguage.Application = Path.GetFileNameWithoutExtension(Assembly.GetCallingAssembly().Location) OrElse _
                        aLanguage.Application = vi.FileDescription Then
                            If aLanguage.Version.Trim() = String.Format("{0}.{1}", vi.ProductMajorPart, vi.ProductMinorPart).Trim() Then
                                Me._Application = aLanguage.Application
                                Me._Version = aLanguage.Version
                                Me._Name = aLanguage.Name
                                Me._Code = aLanguage.Code
                                Me._StringIDStartNumber = aLanguage.StringIDStartNumber
                                Me._Forms = aLanguage.Forms
                                Me._Messages = aLanguage.Messages
                                Return True
                            End If
                        End If
                        ' The messages are looked up before any field is replaced, so they come
                        ' from the language already loaded or fall back to the given English
                        ' texts.
                        MsgBox(Me.GetStringByID(2125, "Unable to load language file!") & vbCrLf & Me.GetStringByID(2126, "Language file is invalid or not compatible with current version."), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Else
                        MsgBox(Me.GetStringByID(2125, "Unable to load language file!") & vbCrLf & Me.GetStringByID(2126, "Language file is invalid or not compatible with current version."), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                End If
            Catch ex As Exception
                AddError(ex.Message, "Language.LoadLanguage")
            Finally
                ' Closes the stream on every path, including the early Return True and any
                ' exception.
                If Not fs Is Nothing Then fs.Close()
            End Try
        Catch ex As Exception
            AddError(ex.Message, "Language.LoadLanguage")
        End Try
    End Function

    ''' <summary>
    ''' Uses the same deserialization as LoadLanguage, but reads from bytes and skips the
    ''' application and version check and the message box. An empty buffer returns False. A Nothing
    ''' buffer throws on Length, is reported through OnError and also returns False.
    ''' </summary>
    Public Function LoadDefaultLanguage(ByVal vBuffer As Byte()) As Boolean
        LoadDefaultLanguage = False
        Try
            If vBuffer.Length > 0 Then
                Dim aLanguage As Classes.Language = Nothing
                Dim ms As MemoryStream = Nothing
                Dim xmlSer As XmlSerializer = Nothing
                Try
                    xmlSer = New XmlSerializer(Me.GetType)
                    ms = New MemoryStream(vBuffer)
                    Dim settings As New XmlReaderSettings()
                    settings.DtdProcessing = DtdProcessing.Prohibit
                    settings.XmlResolver = Nothing
                    aLanguage = xmlSer.Deserialize(XmlReader.Create(ms, settings))
                    If Not aLanguage Is Nothing Then
                        Me._Application = aLanguage.Application
                        Me._Version = aLanguage.Version
                        Me._Name = aLanguage.Name
                        Me._Code = aLanguage.Code
                        Me._StringIDStartNumber = aLanguage.StringIDStartNumber
                        Me._Forms = aLanguage.Forms
                        Me._Messages = aLanguage.Messages
                        Return True
                    End If
                Catch ex As Exception
                    AddError(ex.Message, "Language.LoadDefaultLanguage")
                Finally
                    If Not ms Is Nothing Then ms.Close()
                End Try
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.LoadDefaultLanguage")
        End Try
    End Function

    ''' <summary>
    ''' Lets callers announce a language switch to every ApplicationLanguageChanged handler.
    ''' </summary>
    Public Sub RaiseLanguageChangedEvent()
        RaiseEvent ApplicationLanguageChanged()
    End Sub

    ''' <summary>
    ''' Finds the entry whose name matches the form's Name, ignoring case and surrounding spaces,
    ''' and sets the caption if the entry has one. It then configures the form's help provider when
    ''' the entry asks for it and recursively applies the entry's controls. Forms without an entry
    ''' are left untouched.
    ''' </summary>
    Public Sub SetLanguage(ByRef vForm As System.Windows.Forms.Form)
        Try
            If Not vForm Is Nothing Then
                Dim frmName As String = vForm.Name.Trim.ToUpper
                Dim aForm As Classes.Form = Me._Forms.Find(Function(x) x.Name.Trim.ToUpper = frmName)
                If Not aForm Is Nothing Then
                    If Not String.IsNullOrEmpty(aForm.Text) Then vForm.Text = aForm.Text
                    If aForm.UseHelpProvider Then
                        ' Uses the reflection overload, so the form must hold a field named
                        ' "_HelpProvider1" (the default prefix), matched case-insensitively.
                        Dim objHelpProvider As Object = GetControlByName("HelpProvider1", vForm)
                        If Not objHelpProvider Is Nothing Then
                            With CType(objHelpProvider, HelpProvider)
                                .SetShowHelp(vForm, aForm.ShowHelp)
                                Dim hlpNamspace As String = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
                                hlpNamspace = Path.Combine(hlpNamspace, "Help")

                                ' Help files are looked up only in a "Help" folder beside the
                                ' executable. For example, HelpNamespace "main.chm" becomes
                                ' Help\main.chm there. The namespace stays unchanged if the folder
                                ' or the file is absent.
                                If Directory.Exists(hlpNamspace) Then

                                    hlpNamspace = Path.Combine(hlpNamspace, aForm.HelpNamespace)
                                    If File.Exists(hlpNamspace) Then .HelpNamespace = hlpNamspace

                                End If
                            End With
                        End If
                    End If
                    Me.SetControls(vForm, aForm.Controls)
                End If
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.SetLanguage")
        End Try
    End Sub

    ''' <summary>
    ''' Applies translations to a single control by finding a control entry with the same name and
    ''' applying that entry's children to vControl. If the control sits on a form, only the entry
    ''' with that form's name is searched. A control without a form is checked against every form
    ''' entry, and the first hit wins.
    ''' </summary>
    Public Sub SetLanguageForControl(ByRef vControl As System.Windows.Forms.Control)
        Try
            If Not vControl Is Nothing Then
                Dim ctrl As Control = Nothing
                For Each aForm In Me._Forms
                    If Not vControl.FindForm Is Nothing AndAlso vControl.FindForm.Name.ToUpper = aForm.Name.ToUpper Then
                        ctrl = Me.GetControlByName(aForm, vControl.Name)
                    ElseIf vControl.FindForm Is Nothing Then
                        ctrl = Me.GetControlByName(aForm, vControl.Name)
                    End If
                    If Not ctrl Is Nothing Then Exit For
                Next
                ' Only the children are applied, so the matched entry's own text and size are not
                ' set on vControl itself.
                If Not ctrl Is Nothing Then Me.SetControls(vControl, ctrl.Controls)
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.SetLanguageForControl")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored form entry, not a live form, matched by trimmed, case-insensitive name. A
    ''' Nothing name throws inside, is reported via OnError and yields Nothing.
    ''' </summary>
    Public Function GetFormByName(ByVal vFormName As String) As Form
        GetFormByName = Nothing
        Try
            Dim frmName As String = vFormName.Trim.ToUpper
            Return Me._Forms.Find(Function(x) x.Name.Trim.ToUpper = frmName)
        Catch ex As Exception
            AddError(ex.Message, "Language.GetFormByName")
        End Try
    End Function

    ''' <summary>
    ''' Resolves the live form's name to its entry, then searches that entry's whole control tree.
    ''' </summary>
    Public Function GetControlByName(ByVal vForm As System.Windows.Forms.Form, ByVal vControlName As String) As Control
        GetControlByName = Nothing
        Try
            If Not vForm Is Nothing AndAlso Not String.IsNullOrEmpty(vControlName) Then
                Dim frmName As String = vForm.Name.Trim.ToUpper
                Dim aForm As Classes.Form = Me._Forms.Find(Function(x) x.Name.Trim.ToUpper = frmName)
                If Not aForm Is Nothing Then Return Me.GetControlByName(aForm, vControlName)
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.GetControlByName")
        End Try
    End Function

    ''' <summary>
    ''' Searches the entry's nested controls depth-first. The result is a clone, so changing it
    ''' leaves the loaded language unchanged.
    ''' </summary>
    Public Function GetControlByName(ByVal vForm As Classes.Form, ByVal vControlName As String) As Control
        GetControlByName = Nothing
        Try
            If Not vForm Is Nothing AndAlso Not String.IsNullOrEmpty(vControlName) Then
                ' The function's own return variable is passed ByRef and filled in by the search.
                Me.FindControlInCollectionByName(vForm.Controls, vControlName, GetControlByName)
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.GetControlByName")
        End Try
    End Function

    ''' <summary>
    ''' Returns vDefault unless a message with the same trimmed, case-insensitive ID exists. Numeric
    ''' IDs such as 2125 arrive converted to the string "2125".
    ''' </summary>
    Public Function GetStringByID(ByVal vId As String, ByVal vDefault As String) As String
        GetStringByID = vDefault
        Try
            Dim aMessage As Classes.Message = Me.Messages.Find(Function(x) x.ID.Trim.ToUpper = vId.Trim.ToUpper)
            If Not aMessage Is Nothing Then Return aMessage.Text
        Catch ex As Exception
            AddError(ex.Message, "Language.GetStringByID")
        End Try
    End Function

    ''' <summary>
    ''' Adds vbCrLf to text that longer than MaximumSingleLineTooltipLength
    ''' </summary>
    ''' <param name="text">Original text for adding new lines.</param>
    ''' <returns>Modified text.</returns>
    Private Function AddNewLinesForTooltip(ByVal text As String) As String
        Try
            ' Texts over the limit are wrapped to a width derived from their own length, not a
            ' fixed width.
            If text.Length > _MaximumSingleLineTooltipLength Then
                Dim result As New StringBuilder
                ' The row width is twice the rounded square root of the length. For example, 150
                ' characters gives CInt(12.25) * 2 = 24, so a line breaks at the first whitespace
                ' once 24 characters have been written.
                Dim rowLength As Int32 = CInt(Math.Sqrt(text.Length)) * 2
                Dim curLineLength As Int32 = 0

                For i As Int32 = 0 To text.Length - 1
                    ' Lines break only at whitespace, so a word longer than the width stays whole
                    ' and its line runs on to the next space.
                    If curLineLength >= rowLength AndAlso Char.IsWhiteSpace(text(i)) Then
                        result.Append(Environment.NewLine)
                        curLineLength = 0
                    End If

                    'eat whitespace
                    If curLineLength = 0 Then
                        ' Advances the loop counter itself, so leading spaces and the space at
                        ' each break are dropped. The bound check on the next line covers text
                        ' that ends in whitespace.
                        While (i < text.Length AndAlso Char.IsWhiteSpace(text(i)))
                            i += 1
                        End While
                    End If

                    If i < text.Length Then result.Append(text(i))
                    curLineLength += 1
                Next
                Return result.ToString()
            End If
            Return text
        Catch ex As Exception
            AddError(ex.Message, "Language.AddNewLinesForTooltip")
            Return text
        End Try
    End Function

    ''' <summary>
    ''' Recursive depth-first search that stops once vControl is set. The caller must pass vControl
    ''' as Nothing, or nothing is searched. The first match in document order is cloned into
    ''' vControl, so callers test vControl rather than the Boolean result.
    ''' </summary>
    Private Function FindControlInCollectionByName(ByRef vControls As List(Of Control), ByVal vControlName As String, ByRef vControl As Control) As Boolean
        FindControlInCollectionByName = False
        Try
            If Not vControls Is Nothing AndAlso Not String.IsNullOrEmpty(vControlName) AndAlso vControl Is Nothing Then
                For Each ctrl As Control In vControls
                    ' Ends this level once a nested call has already found the control.
                    If Not vControl Is Nothing Then Exit For
                    If ctrl.Name.Trim.ToUpper = vControlName.Trim.ToUpper Then
                        vControl = CType(ctrl.Clone, Control)
                        Exit For
                    Else
                        Me.FindControlInCollectionByName(ctrl.Controls, vControlName, vControl)
                    End If
                Next
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.FindControlInCollectionByName")
        End Try
    End Function

    ''' <summary>
    ''' Reads an instance field named vPrefix &amp; vName from the live control, public or not,
    ''' ignoring case. For example, name "btnOk" reads field "_btnOk". Returns Nothing when no such
    ''' field exists. Exceptions, such as a Nothing vCurrentControl, are reported via OnError.
    ''' </summary>
    Public Function GetControlByName(ByVal vName As String, ByVal vCurrentControl As System.Windows.Forms.Control, Optional ByVal vPrefix As String = "_") As Object
        GetControlByName = Nothing
        Try
            Dim mi As FieldInfo = vCurrentControl.GetType().GetField(vPrefix & vName, System.Reflection.BindingFlags.IgnoreCase Or _
                System.Reflection.BindingFlags.Instance Or _
                System.Reflection.BindingFlags.Public Or _
                System.Reflection.BindingFlags.NonPublic)
            If mi Is Nothing Then Return Nothing
            Return mi.GetValue(vCurrentControl)
        Catch ex As Exception
            AddError(ex.Message, "Language.GetControlByName")
        End Try
    End Function
#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Walks the entry list and, for each named entry, finds the live field of that name on
    ''' vControl and copies layout, text, combo items, tooltip and help settings onto it. Each
    ''' property group has its own empty Catch, so one failing setting does not stop the rest.
    ''' Children are applied recursively against the same vControl, so nested controls are looked up
    ''' as fields of the form or user control, not of their container.
    ''' </summary>
    Private Sub SetControls(ByRef vControl As System.Windows.Forms.Control, ByRef vControls As List(Of Control))
        Try
            If Not vControl Is Nothing AndAlso Not vControls Is Nothing Then
                For Each ctrl As Control In vControls
                    If Not String.IsNullOrEmpty(ctrl.Name) Then
                        ' originalControl is typed Object, so the late-bound assignments below
                        ' resolve at run time against the field's actual type.
                        Dim originalControl As Object = Me.GetControlByName(ctrl.Name, vControl)
                        If Not originalControl Is Nothing Then
                            'Setup Size and Location
                            Try
                                ' Layout is overridden only for entries not marked AutoSize.
                                ' Size.Empty or Point.Empty means the live value is kept. Setting
                                ' a size turns AutoSize off so the new size is not recomputed from
                                ' the text.
                                If Not ctrl.AutoSize Then
                                    If ctrl.Size <> Size.Empty Then
                                        originalControl.AutoSize = False
                                        originalControl.Size = ctrl.Size
                                    End If
                                    If ctrl.Location <> Point.Empty Then
                                        originalControl.Location = ctrl.Location
                                    End If
                                End If
                            Catch ex2 As Exception
                            End Try
                            'Setup Text property
                            Try
                                ' The text goes to the first of Text, HeaderText or Caption that
                                ' the type exposes, which covers components without a Text
                                ' property.
                                If Not String.IsNullOrEmpty(ctrl.Text) Then
                                    Dim textProperty As System.Reflection.PropertyInfo = _
                                            originalControl.GetType().GetProperty("Text")
                                    Dim headerTextProperty As System.Reflection.PropertyInfo = _
                                            originalControl.GetType().GetProperty("HeaderText")
                                    Dim captionProperty As System.Reflection.PropertyInfo = _
                                            originalControl.GetType().GetProperty("Caption")
                                    If Not textProperty Is Nothing Then
                                        textProperty.SetValue(originalControl, ctrl.Text, Nothing)
                                    ElseIf Not headerTextProperty Is Nothing Then
                                        headerTextProperty.SetValue(originalControl, ctrl.Text, Nothing)
                                    ElseIf Not captionProperty Is Nothing Then
                                        captionProperty.SetValue(originalControl, ctrl.Text, Nothing)
                                    Else
                                        originalControl.Text = ctrl.Text
                                    End If
                                End If
                            Catch ex2 As Exception
                            End Try
                            'Setup Rtf property
                            Try
                                ' Holds rich text for controls with an Rtf property. For combo box
                                ' entries it instead holds the items, one per line, separated by
                                ' line feeds.
                                If Not String.IsNullOrEmpty(ctrl.Rtf) Then
                                    Dim rtfProperty As System.Reflection.PropertyInfo = _
                                            originalControl.GetType().GetProperty("Rtf")
                                    If Not rtfProperty Is Nothing Then
                                        rtfProperty.SetValue(originalControl, ctrl.Rtf, Nothing)
                                    ElseIf ctrl.Type = Control.CONTROL_TYPES.CT_ComboBox Then
                                        'Set ComboBox items
                                        Dim cmb As ComboBox = TryCast(originalControl, ComboBox)
                                        If Not cmb Is Nothing Then
                                            Dim rtfItems() As String = Split(ctrl.Rtf, vbLf)
                                            If rtfItems.Length > 0 Then
                                                ' Items are replaced only when the combo already has
                                                ' at least as many. For example, with 3 existing
                                                ' items, "Yes\nNo\nMaybe" replaces all three and
                                                ' restores a selected index of 1, while four lines
                                                ' would be skipped.
                                                If cmb.Items.Count >= rtfItems.Length Then
                                                    Dim cmbSelectedIndex As Int32 = cmb.SelectedIndex
                                                    cmb.Items.Clear()
                                                    cmb.Items.AddRange(rtfItems)
                                                    If cmbSelectedIndex <> -1 AndAlso cmbSelectedIndex < cmb.Items.Count Then cmb.SelectedIndex = cmbSelectedIndex
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex2 As Exception
                            End Try
                            'Setup ToolTip
                            Try
                                ' The tooltip is wrapped by AddNewLinesForTooltip, then set
                                ' through a ToolTip or ToolTipText property if the type has one.
                                ' Otherwise it goes through the top-level control's ToolTip1
                                ' field.
                                If Not String.IsNullOrEmpty(ctrl.ToolTip) Then
                                    Dim toolTipProperty As System.Reflection.PropertyInfo = _
                                        originalControl.GetType().GetProperty("ToolTip")
                                    Dim toolTipTextProperty As System.Reflection.PropertyInfo = _
                                        originalControl.GetType().GetProperty("ToolTipText")
                                    If Not toolTipProperty Is Nothing Then
                                        toolTipProperty.SetValue(originalControl, Me.AddNewLinesForTooltip(ctrl.ToolTip), Nothing)
                                    ElseIf Not toolTipTextProperty Is Nothing Then
                                        toolTipTextProperty.SetValue(originalControl, Me.AddNewLinesForTooltip(ctrl.ToolTip), Nothing)
                                    Else
                                        Dim objToolTip As Object = Me.GetControlByName("ToolTip1", vControl.TopLevelControl)
                                        If Not objToolTip Is Nothing Then CType(objToolTip, ToolTip).SetToolTip(originalControl, Me.AddNewLinesForTooltip(ctrl.ToolTip))
                                    End If
                                End If
                            Catch ex2 As Exception
                            End Try
                            'Setup HelpProvider
                            Try
                                ' Help settings go through the top-level control's HelpProvider1
                                ' field. If that field is absent, nothing is set.
                                If ctrl.UseHelpProvider Then
                                    Dim objHelpProvider As Object = Me.GetControlByName("HelpProvider1", vControl.TopLevelControl)
                                    If Not objHelpProvider Is Nothing Then
                                        With CType(objHelpProvider, HelpProvider)
                                            .SetHelpKeyword(originalControl, ctrl.HelpKeyword)
                                            .SetHelpNavigator(originalControl, ctrl.HelpNavigator)
                                            .SetHelpString(originalControl, ctrl.HelpString)
                                            .SetShowHelp(originalControl, ctrl.ShowHelp)
                                        End With
                                    End If
                                End If
                            Catch ex2 As Exception
                            End Try
                        End If
                    End If

                    ' Runs even for unnamed entries or entries whose field was not found, so their
                    ' children are still applied.
                    Me.SetControls(vControl, ctrl.Controls)
                Next
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.SetControls")
        End Try
    End Sub

    ''' <summary>
    ''' Swallows exceptions thrown by OnError handlers, so error reporting cannot escape the methods
    ''' that call it.
    ''' </summary>
    Private Sub AddError(ByVal vError As String, ByVal vSourceName As String)
        Try
            RaiseEvent OnError(vError, vSourceName)
        Catch ex As Exception
        End Try
    End Sub

#End Region
End Class
